' Reads the output caching configuration of one named application or virtual directory in a chosen
' IIS site on a remote server, and passes it to a reporting data collector that writes through an
' open database connection. It connects with ServerManager, finds the site by ID, and then walks
' either the site's applications or each application's virtual directories, depending on
' _IsApplicationLevel. Progress and cancel requests go through processStatusUpdater. On a
' confirmed cancel, one of three mode flags on the class is set before the connection is closed.
' _serverName, _mdbPath and the mode flags must be set before the call.
Option Explicit On

Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports System.Resources

Imports Pelvera.Office.Excel
Imports System.Windows.Forms
Imports probe = Pelvera.Office.Application.ProbeManager
Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Application.Logging

#Region "Imports Microsoft Web References"
Imports Microsoft.Web.Administration
#End Region

Partial Public Class Common
#Region "Interfaces Methods"
    Implements Pelvera.ARKIIS.Common.ISchedule
    Implements Pelvera.ARKIIS.Common.ICustomReports
    Implements System.IDisposable
#End Region


#Region "Global Variable declaration"
#End Region

#Region "Method for collecting the output caching data of the virtual direectory nodes"
    ''' <summary>
    ''' selectedWebsiteID is compared as text with each site's numeric Id, and dirName is compared
    ''' with a path after StripStartTags. Only entries equal to dirName are collected, but every
    ''' non-root entry still moves the progress bar.
    ''' </summary>
    Private Sub CollectVirDirCatchingData(ByVal selectedWebsiteID As String, ByVal dirName As String)
        Dim iisServerManager As ServerManager = Nothing
        Dim oConfig As Microsoft.Web.Administration.Configuration
        oConfig = Nothing
        Dim iLoop As Integer
        Dim appcount As Integer
        Dim vDirCount As Integer
        Dim index As Integer
        Dim obj As Object
        Dim cache As ConfigurationSection = Nothing
        Dim dataCollObject As Object = Nothing
        Dim WebSiteID As String = String.Empty
        Dim WebsiteName As String = String.Empty
        obj = Nothing
        Dim objDatabase As Pelvera.ARKIIS.Common.DataBase = Nothing
        ' Opens a ServerManager connection to _serverName.
        iisServerManager = ServerManager.OpenRemote(_serverName)
        ' The DataBase object exists before the Try block so that both the Catch and Finally
        ' blocks can reach it. The connection itself is opened only after a matching site is
        ' found.
        objDatabase = New Pelvera.ARKIIS.Common.DataBase
        Try
            Dim items As Integer
            items = 1
            ' Sites are walked by index. The method returns as soon as the first site with a
            ' matching ID has been handled, so any later sites are never read.
            iLoop = iisServerManager.Sites.Count
            For ind As Integer = 0 To iLoop - 1
                Dim currentSite As Site = iisServerManager.Sites(ind)
                WebSiteID = CStr(currentSite.Id)
                WebsiteName = currentSite.Name
                If selectedWebsiteID = WebSiteID Then
                    ' obj carries the open connection into CloseConnection and into each
                    ' collector's getCachingProperties. If OpenConnection fails, nothing is
                    ' collected, but CloseConnection still runs at the end of the site.
                    If objDatabase.OpenConnection(obj, _mdbPath) Then
                        ' Application level reads each application's own configuration path.
                        ' Otherwise the method looks one level down, at the virtual directories
                        ' inside every application, including the root one.
                        If _IsApplicationLevel = True Then
                            For Each objApplication As Microsoft.Web.Administration.Application In currentSite.Applications
                                Dim strSelectedNode As String
                                appcount = currentSite.Applications.Count - 1
                                strSelectedNode = objApplication.Path
                                ' Root application paths are skipped. They produce no collection
                                ' and no progress update, which keeps appcount, being Count - 1,
                                ' in step with the updates.
                                If Not strSelectedNode = "/" Then
                                    strSelectedNode = mVariables.StripStartTags(strSelectedNode)
                                    Dim virDirPath As String = currentSite.Name & objApplication.Path
                                    If dirName = strSelectedNode Then
                                        ' The configuration path is the site name followed by the
                                        ' application path, for example "Default Web Site/shop",
                                        ' and the caching section is read from that level.
                                        oConfig = iisServerManager.GetWebConfiguration(virDirPath)
                                        cache = oConfig.GetSection("system.webServer/caching")
                                        ' This call differs from the one in the virtual directory
                                        ' branch only in the fifth argument (False here) and the
                                        ' tenth (True here).
                                        dataCollObject = New Pelvera.ARKIIS.Reporting.dataCollector(cache, _serverName, WebsiteName, WebSiteID, False, virDirPath, strSelectedNode, False, False, True, False)
                                        dataCollObject.getCachingProperties(obj)
                                    End If
                                    ' index counts the applications before this one, so the
                                    ' first non-root application reports 1 / appcount. For
                                    ' example, index 2 of appcount 3 gives 100. appcount leaves
                                    ' out the root application, which is never counted here.
                                    processStatusUpdater.OnProcessStatusUpdate("Processing Output Caching data for '" + strSelectedNode + "'", CInt((CDbl(index + 1) / CDbl(appcount)) * 100))
                                    index = index + 1
                                    dataCollObject = Nothing
                                End If
                                If processStatusUpdater.IsCancelRequested Then
                                    ' The process was interuppted by the user.
                                    processStatusUpdater.CancelProcess()
                                    ' CancelProcess runs first, and the mode flags are set only if
                                    ' isCanceled is then true. Otherwise the loop continues. Power
                                    ' export takes precedence over comparison reports, which take
                                    ' precedence over the plain collection flag.
                                    If isCanceled Then
                                        If Me.ISPowerExport = True Then
                                            Me.IsCancelPowerExportScheduling = True
                                        ElseIf Me.IsComparisonReports = True Then
                                            Me.IsCancelComparisonReports = True
                                        Else
                                            Me.IscancelVirCollection = True
                                        End If
                                        objDatabase.CloseConnection(obj)
                                        Return
                                    End If
                                End If
                            Next
                        Else
                            For Each objApplication As Microsoft.Web.Administration.Application In currentSite.Applications
                                ' A virtual directory path is relative to its application, so "/"
                                ' marks the application's own root directory. Subtracting one
                                ' leaves out that entry.
                                vDirCount = objApplication.VirtualDirectories.Count - 1
                                ' items restarts for each application, so the progress value
                                ' climbs to 100 once per application rather than once for the
                                ' whole site.
                                items = 1
                                For Each objvirtualDirectory As Microsoft.Web.Administration.VirtualDirectory In objApplication.VirtualDirectories
                                    Dim strSelectedNode As String
                                    strSelectedNode = objvirtualDirectory.Path
                                    If Not strSelectedNode = "/" Then
                                        strSelectedNode = mVariables.StripStartTags(strSelectedNode)
                                        Dim virDirPath As String = currentSite.Name & objvirtualDirectory.Path
                                        If dirName = strSelectedNode Then
                                            ' The application path loses its trailing slash before
                                            ' the directory path is added. For example, "/" plus
                                            ' "/img" gives "Site/img", and "/shop" plus "/img"
                                            ' gives "Site/shop/img". virDirPath on its own omits
                                            ' the application path.
                                            oConfig = iisServerManager.GetWebConfiguration(currentSite.Name & objApplication.Path.TrimEnd("/"c) & objvirtualDirectory.Path)
                                            cache = oConfig.GetSection("system.webServer/caching")
                                            dataCollObject = New Pelvera.ARKIIS.Reporting.dataCollector(cache, _serverName, WebsiteName, WebSiteID, True, virDirPath, strSelectedNode, False, False, False, False)
                                            dataCollObject.getCachingProperties(obj)
                                        End If
                                        ' For example, an application with a root directory and
                                        ' two others has vDirCount 2, so the updates report 50 and
                                        ' then 100.
                                        processStatusUpdater.OnProcessStatusUpdate("Processing Output Caching data for '" + strSelectedNode + "'", CInt((CDbl(items) / CDbl(vDirCount)) * 100))
                                        items = items + 1
                                        dataCollObject = Nothing
                                    End If
                                    ' Cancellation is checked after each directory, whether or not
                                    ' it was collected, so a cancel request is answered before the
                                    ' next configuration read.
                                    If processStatusUpdater.IsCancelRequested Then
                                        ' The process was interuppted by the user.
                                        processStatusUpdater.CancelProcess()
                                        If isCanceled Then
                                            If Me.ISPowerExport = True Then
                                                Me.IsCancelPowerExportScheduling = True
                                            ElseIf Me.IsComparisonReports = True Then
                                                Me.IsCancelComparisonReports = True
                                            Else
                                                Me.IscancelVirCollection = True
                                            End If
                                            objDatabase.CloseConnection(obj)
                                            Return
                                        End If
                                    End If
                                Next

                                ' A second check follows each application, so a cancel is seen
                                ' even when the inner loop had no directories to step through.
                                If processStatusUpdater.IsCancelRequested Then
                                    ' The process was interuppted by the user.
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        If Me.ISPowerExport = True Then
                                            Me.IsCancelPowerExportScheduling = True
                                        ElseIf Me.IsComparisonReports = True Then
                                            Me.IsCancelComparisonReports = True
                                        Else
                                            Me.IscancelVirCollection = True
                                        End If
                                        objDatabase.CloseConnection(obj)
                                        Return
                                    End If
                                End If
                            Next
                        End If

                    End If
                    ' This is reached for the matching site whether or not the connection opened,
                    ' and it ends the method without looking at the remaining sites.
                    objDatabase.CloseConnection(obj)

                    Return
                End If
            Next
        Catch ex As Exception
            ' An error anywhere in the walk is logged with only its message and is not rethrown.
            ' The connection is then closed, and the caller sees a normal return.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirCatchingData", ex.Message)
            objDatabase.CloseConnection(obj)
        Finally
            oConfig = Nothing
            cache = Nothing
            ' Disposing the ServerManager here releases the remote connection on every path out of
            ' the Try block, including the early returns on cancel.
            iisServerManager.Dispose()
            iisServerManager = Nothing
            objDatabase = Nothing
        End Try
    End Sub
#End Region

End Class

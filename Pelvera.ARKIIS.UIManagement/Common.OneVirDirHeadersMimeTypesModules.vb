' Collects IIS configuration data for one named application or virtual directory of one site on a
' remote server and passes it to a data collector that writes it through an open database
' connection. Three private routines take the same path: open a ServerManager for _serverName,
' find the site whose Id equals the given ID, open the connection to _mdbPath, then walk either
' the site's applications or every application's virtual directories, as _IsApplicationLevel
' decides. Only entries whose stripped path equals dirName are read, as HTTP headers, the
' system.webServer/staticContent section or the system.webServer/modules section, but every
' non-root entry reports progress to processStatusUpdater. Cancellation is polled during the walk
' and sets one of three shared cancel flags, chosen by ISPowerExport and IsComparisonReports,
' before returning early. Each routine handles at most one site and disposes the server manager in
' its Finally block.
Imports Pelvera.ARKIIS.Common
Imports Pelvera.ReportViewer.Manager.Reports
Imports Pelvera.ReportViewer.Manager
Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Application.UI.Components
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Common.IO
Imports System.IO
Imports Pelvera.ARKIIS.Reporting
Imports Pelvera.Common.Logic
Imports Pelvera.ReportViewer.Manager.Reports.ReportBuilder
Imports Pelvera.ReportViewer.Manager.Reports.ReportBuilder.Reports
Imports Microsoft.Web.Administration
Imports System.Data.OleDb

Partial Public Class Common

#Region "Variables"
#End Region

#Region "Collect HTTP Headers Information - Virtual Directory Level"
    ''' <summary>
    ''' Reads HTTP header settings for the application or virtual directory named dirName in the
    ''' site whose Id equals selectedWebsiteID. The ID is compared as a string with the site Id, so
    ''' it must be in the same text form. If no site matches, the database is never opened and the
    ''' method returns once the server manager is disposed. Errors inside the Try are logged and not
    ''' rethrown.
    ''' </summary>
    Private Sub CollectVirDirHTTPHeadersData(selectedWebsiteID As String, dirName As String)

        Dim oServerManager As ServerManager = Nothing
        Dim oConfig As Configuration = Nothing
        Dim oDBHelper As DataBase
        Dim iSelectedLibId As Integer

        Dim intCount, intRec As Integer
        Dim intRecCount As Integer = 0
        Dim websiteName As String = String.Empty
        Dim websiteid As String = String.Empty
        ' Declared as Object, so the getter calls made on it are late bound and resolved only when
        ' each call runs.
        Dim vdataCollector As Object = Nothing
        Dim mdbConn As Object = Nothing

        oDBHelper = Nothing
        ' Every configuration read below goes through this remote manager for _serverName.
        oServerManager = ServerManager.OpenRemote(_serverName)
        oDBHelper = New DataBase
        ' The server manager and database helper are created before the Try, so an exception from
        ' OpenRemote or the DataBase constructor goes to the caller instead of being logged.
        Try
            ' Progress counter for the virtual-directory walk. It starts at 1 and is set
            ' back to 1 for each application of the site.
            iSelectedLibId = 1
            intCount = oServerManager.Sites.Count

            ' Sites are scanned by index. websiteName and websiteid are overwritten for each site
            ' visited, so at the match they hold that site's values.
            For intRec = 0 To intCount - 1

                Dim oSite As Site = oServerManager.Sites(intRec)
                websiteName = oSite.Name
                websiteid = oSite.Id

                If selectedWebsiteID = websiteid Then

                    ' If OpenConnection returns False, both walks are skipped, but CloseConnection
                    ' below is still called before the method returns.
                    If oDBHelper.OpenConnection(mdbConn, _mdbPath) = True Then

                        Dim iCount As Integer
                        Dim iSelectedAppId As Integer

                        ' True compares dirName with application paths. False compares it with the
                        ' virtual directory paths of every application, the root application
                        ' included.
                        If _IsApplicationLevel = True Then

                            For Each oApplication As Application In oSite.Applications
                                ' This count leaves out the root application "/", which is
                                ' skipped below.
                                iCount = oSite.Applications.Count - 1
                                Dim oapplicationPath = oApplication.Path

                                ' The root application is neither read nor counted, but the cancel
                                ' check after this If still runs for it.
                                If oapplicationPath <> "/" Then

                                    ' dirName is compared with the stripped path, while
                                    ' strPathName keeps the unstripped application path for the
                                    ' configuration lookup.
                                    oapplicationPath = StripStartTags(oapplicationPath)
                                    Dim strPathName As String = oSite.Name + oApplication.Path

                                    ' If more than one application strips to the same path, each
                                    ' one is read and recorded.
                                    If dirName = oapplicationPath Then

                                        oConfig = oServerManager.GetWebConfiguration(strPathName)

                                        ' The boolean after websiteid is False here and True in
                                        ' the virtual-directory branch. The trailing flags also
                                        ' differ between the two constructor calls.
                                        vdataCollector = New Reporting.dataCollector(_serverName, websiteName, websiteid, False, strPathName, oapplicationPath, False, True, False)

                                        ' The collector gets the whole configuration object
                                        ' together with the connection. The MIME and module
                                        ' routines instead pass a single section to the
                                        ' constructor.
                                        vdataCollector.getHTTPHeadersProperties(oConfig, mdbConn)

                                    End If

                                    ' Progress is reported for every non-root application, not
                                    ' only the matching one. VB "/" divides as Double and
                                    ' iSelectedAppId starts at 0, so with 4 applications the
                                    ' three non-root ones report 33, 67 and 100.
                                    Call processStatusUpdater.OnProcessStatusUpdate("Processing HTTP Headers data for '" + oapplicationPath + "'", ((iSelectedAppId + 1) / iCount * 100))
                                    iSelectedAppId = iSelectedAppId + 1
                                    vdataCollector = Nothing

                                End If

                                ' Polled after every application, root included. CancelProcess
                                ' runs on each request, but the method returns only if isCanceled
                                ' is then True; otherwise the walk goes on.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled = True Then
                                        ' Exactly one flag is set, in order of precedence: power
                                        ' export first, then comparison reports, otherwise the
                                        ' virtual-directory collection flag.
                                        If Me.ISPowerExport = True Then
                                            IsCancelPowerExportScheduling = True
                                        ElseIf Me.IsComparisonReports = True Then
                                            IsCancelComparisonReports = True
                                        Else
                                            IscancelVirCollection = True
                                        End If
                                        ' The connection is closed before the early return. The
                                        ' Finally block still disposes the server manager
                                        ' afterwards.
                                        oDBHelper.CloseConnection(mdbConn)
                                        Exit Sub
                                    End If
                                End If

                            Next

                        Else

                            For Each oApplication As Application In oSite.Applications
                                ' With a root virtual directory "/" plus two others, intRecCount
                                ' is 2, and the two non-root directories report 1/2*100 = 50 and
                                ' 2/2*100 = 100.
                                intRecCount = oApplication.VirtualDirectories.Count - 1
                                iSelectedLibId = 1

                                For Each ovirtualdir As VirtualDirectory In oApplication.VirtualDirectories
                                    Dim ovirtualdirpath = ovirtualdir.Path
                                    ' Root virtual directories are skipped, so no application's
                                    ' root directory is ever read at this level.
                                    If ovirtualdirpath <> "/" Then

                                        ovirtualdirpath = StripStartTags(ovirtualdirpath)

                                        ' strPathName joins the site name with the virtual
                                        ' directory path only. It leaves out the application path
                                        ' that the configuration lookup below includes.
                                        Dim strPathName As String = oSite.Name + ovirtualdir.Path
                                        ' Example: site "Default", application "/app" and
                                        ' directory "/images" give the lookup path
                                        ' "Default/app/images" but strPathName "Default/images".
                                        ' For the root application, TrimEnd leaves an empty
                                        ' string, so both are "Default/images". The configuration
                                        ' is fetched for every non-root directory, before the name
                                        ' test.
                                        oConfig = oServerManager.GetWebConfiguration(oSite.Name + oApplication.Path.TrimEnd("/"c) + ovirtualdir.Path)

                                        If dirName = ovirtualdirpath Then
                                            ' The collector is given the configuration already
                                            ' fetched above for this directory.
                                            vdataCollector = New Reporting.dataCollector(_serverName, websiteName, websiteid, True, strPathName, ovirtualdirpath, False, False, False)
                                            vdataCollector.getHTTPHeadersProperties(oConfig, mdbConn)
                                        End If

                                        ' Reported for every non-root directory of the
                                        ' application, whether it matched or not.
                                        Call processStatusUpdater.OnProcessStatusUpdate("Processing HTTP Headers data for '" + ovirtualdirpath + "'", (iSelectedLibId / intRecCount * 100))

                                        iSelectedLibId = iSelectedLibId + 1
                                        vdataCollector = Nothing

                                    End If

                                    ' Checked after each virtual directory, root included, so a
                                    ' request is seen before the next directory is handled.
                                    If processStatusUpdater.IsCancelRequested Then
                                        processStatusUpdater.CancelProcess()
                                        If isCanceled = True Then
                                            If Me.ISPowerExport = True Then
                                                IsCancelPowerExportScheduling = True
                                            ElseIf Me.IsComparisonReports = True Then
                                                IsCancelComparisonReports = True
                                            Else
                                                IscancelVirCollection = True
                                            End If
                                            oDBHelper.CloseConnection(mdbConn)
                                            Exit Sub
                                        End If
                                    End If
                                Next

                                ' Checked again after each application's directory loop. This also
                                ' polls for applications whose loop had no directories to visit.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled = True Then
                                        If Me.ISPowerExport = True Then
                                            IsCancelPowerExportScheduling = True
                                        ElseIf Me.IsComparisonReports = True Then
                                            IsCancelComparisonReports = True
                                        Else
                                            IscancelVirCollection = True
                                        End If
                                        oDBHelper.CloseConnection(mdbConn)
                                        Exit Sub
                                    End If
                                End If
                            Next

                        End If

                    End If

                    ' Reached when the matched site's walk ends or when the connection failed to
                    ' open. Returning here means later sites are never examined.
                    oDBHelper.CloseConnection(mdbConn)
                    Exit Sub
                End If

            Next


        Catch ex As Exception
            ' Only ex.Message is written, tagged with this method's name, and the method then
            ' returns normally to its caller.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirHTTPHeadersData", ex.Message)
            ' mdbConn is still Nothing if the failure came before OpenConnection assigned it; the
            ' call is made either way.
            oDBHelper.CloseConnection(mdbConn)

        Finally
            ' The server manager is disposed; the others only drop references.
            oConfig = Nothing
            ' Runs on every path that entered the Try, including the early returns on
            ' cancellation.
            oServerManager.Dispose()
            oServerManager = Nothing
            oDBHelper = Nothing
        End Try

    End Sub
#End Region


#Region "Virtual directory level MIME Types information"

    ''' <summary>
    ''' Reads the MIME entries of the system.webServer/staticContent section for the application or
    ''' virtual directory named dirName in the site selectedWebsiteID. The site search, the two
    ''' walks, progress and cancellation work the same way as in the HTTP header routine.
    ''' </summary>
    Private Sub CollectVirDirMIMETypeData(selectedWebsiteID As String, dirName As String)

        Dim oServerManager As ServerManager = Nothing
        Dim oConfig As Configuration = Nothing
        Dim oDBHelper As DataBase
        Dim iSelectedLibId As Integer
        ' Holds the section handed to the collector. It is cleared in Finally along with oConfig.
        Dim oconfigSec As ConfigurationSection = Nothing
        Dim intCount, intRec As Integer
        Dim intRecCount As Integer = 0
        Dim websiteid As String = String.Empty
        Dim websiteName As String = String.Empty
        Dim vdataCollector As Object = Nothing
        Dim mdbConn As Object = Nothing

        oDBHelper = Nothing
        oServerManager = ServerManager.OpenRemote(_serverName)
        oDBHelper = New DataBase
        Try
            iSelectedLibId = 1
            intCount = oServerManager.Sites.Count

            For intRec = 0 To intCount - 1

                Dim oSite As Site = oServerManager.Sites(intRec)
                websiteid = oSite.Id
                websiteName = oSite.Name

                If selectedWebsiteID = websiteid Then

                    ' A failed OpenConnection skips both walks, but the connection is still closed
                    ' and the method returns.
                    If oDBHelper.OpenConnection(mdbConn, _mdbPath) = True Then

                        Dim iCount As Integer
                        Dim iSelectedAppId As Integer

                        If _IsApplicationLevel = True Then

                            For Each oApplication As Application In oSite.Applications
                                ' The root application is left out of this count, as it is
                                ' skipped.
                                iCount = oSite.Applications.Count - 1
                                Dim oapplicationPath = oApplication.Path

                                ' The root application is skipped, but cancellation is still
                                ' polled for it below.
                                If oapplicationPath <> "/" Then

                                    oapplicationPath = StripStartTags(oapplicationPath)
                                    Dim strPathName As String = oSite.Name + oApplication.Path

                                    If dirName = oapplicationPath Then

                                        ' The configuration is fetched only for a matching
                                        ' application, so any other application costs only a
                                        ' progress update.
                                        oConfig = oServerManager.GetWebConfiguration(strPathName)
                                        oconfigSec = oConfig.GetSection("system.webServer/staticContent")
                                        ' The section, not the configuration, goes to the
                                        ' constructor, so getMIMETypePropeties needs only the
                                        ' connection.
                                        vdataCollector = New Reporting.dataCollector(oconfigSec, _serverName, websiteName, websiteid, False, strPathName, oapplicationPath, False, False, True, False)
                                        vdataCollector.getMIMETypePropeties(mdbConn)

                                    End If

                                    ' As in the HTTP header method, every non-root application
                                    ' reports progress, ending at 100 percent.
                                    Call processStatusUpdater.OnProcessStatusUpdate("Processing MIME data for '" + oapplicationPath + "'", ((iSelectedAppId + 1) / iCount * 100))
                                    iSelectedAppId = iSelectedAppId + 1
                                    vdataCollector = Nothing

                                End If

                                ' CancelProcess runs on each request. The method returns only if
                                ' isCanceled is then True, with the flag chosen by ISPowerExport,
                                ' then IsComparisonReports.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled = True Then
                                        If Me.ISPowerExport = True Then
                                            IsCancelPowerExportScheduling = True
                                        ElseIf Me.IsComparisonReports = True Then
                                            IsCancelComparisonReports = True
                                        Else
                                            IscancelVirCollection = True
                                        End If
                                        oDBHelper.CloseConnection(mdbConn)
                                        Exit Sub
                                    End If
                                End If

                            Next

                        Else

                            For Each oApplication As Application In oSite.Applications
                                ' Reset per application to its virtual directory count minus
                                ' one, and iSelectedLibId restarts at 1 for each
                                ' application.
                                intRecCount = oApplication.VirtualDirectories.Count - 1
                                iSelectedLibId = 1

                                For Each ovirtualdir As VirtualDirectory In oApplication.VirtualDirectories
                                    Dim ovirtualdirpath = ovirtualdir.Path
                                    ' Root virtual directories are left out of reading and
                                    ' progress but still reach the cancel check.
                                    If ovirtualdirpath <> "/" Then

                                        ovirtualdirpath = StripStartTags(ovirtualdirpath)

                                        ' As in the header routine, strPathName leaves out the
                                        ' application path, while the lookup below includes it.
                                        Dim strPathName As String = oSite.Name + ovirtualdir.Path

                                        If dirName = ovirtualdirpath Then
                                            ' Unlike the header routine, the configuration is
                                            ' fetched only for the matching directory. The path
                                            ' joins the site name, the application path without
                                            ' its trailing slash and the directory path.
                                            oConfig = oServerManager.GetWebConfiguration(oSite.Name + oApplication.Path.TrimEnd("/"c) + ovirtualdir.Path)
                                            oconfigSec = oConfig.GetSection("system.webServer/staticContent")
                                            vdataCollector = New Reporting.dataCollector(oconfigSec, _serverName, websiteName, websiteid, True, strPathName, ovirtualdirpath, False, False, False, False)
                                            vdataCollector.getMIMETypePropeties(mdbConn)
                                        End If

                                        ' With a root directory plus three others, intRecCount is
                                        ' 3, and progress runs about 33, 67 and 100 percent.
                                        Call processStatusUpdater.OnProcessStatusUpdate("Processing MIME data for '" + ovirtualdirpath + "'", (iSelectedLibId / intRecCount * 100))

                                        iSelectedLibId = iSelectedLibId + 1
                                        vdataCollector = Nothing

                                    End If

                                    If processStatusUpdater.IsCancelRequested Then
                                        processStatusUpdater.CancelProcess()
                                        If isCanceled = True Then
                                            If Me.ISPowerExport = True Then
                                                IsCancelPowerExportScheduling = True
                                            ElseIf Me.IsComparisonReports = True Then
                                                IsCancelComparisonReports = True
                                            Else
                                                IscancelVirCollection = True
                                            End If

                                            oDBHelper.CloseConnection(mdbConn)
                                            Exit Sub
                                        End If
                                    End If
                                Next

                                ' A second check per application, which also covers applications
                                ' whose directory loop had nothing to visit.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled = True Then
                                        If Me.ISPowerExport = True Then
                                            IsCancelPowerExportScheduling = True
                                        ElseIf Me.IsComparisonReports = True Then
                                            IsCancelComparisonReports = True
                                        Else
                                            IscancelVirCollection = True
                                        End If
                                        oDBHelper.CloseConnection(mdbConn)
                                        Exit Sub
                                    End If
                                End If
                            Next

                        End If

                    End If

                    ' Only the first site with a matching Id is processed; the scan stops here.
                    oDBHelper.CloseConnection(mdbConn)
                    Exit Sub
                End If
            Next


        Catch ex As Exception
            ' Logs the message under this method's name, closes the connection and returns
            ' normally.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirMIMETypeData", ex.Message)
            oDBHelper.CloseConnection(mdbConn)

        Finally
            oConfig = Nothing
            oconfigSec = Nothing
            ' Disposed on every path through the Try, including cancellation returns.
            oServerManager.Dispose()
            oServerManager = Nothing
            oDBHelper = Nothing
        End Try

    End Sub
#End Region


#Region "Virtual directory level  Collect Module details"

    ''' <summary>
    ''' Reads the system.webServer/modules section for the application or virtual directory named
    ''' dirName in the site selectedWebsiteID. It follows the same site search, walks, progress and
    ''' cancellation handling as the MIME routine and differs only in the section read and the
    ''' collector getter called.
    ''' </summary>
    Private Sub CollectVirDirModuleData(selectedWebsiteID As String, dirName As String)

        Dim oServerManager As ServerManager = Nothing
        Dim oConfig As Configuration = Nothing
        Dim oDBHelper As DataBase
        Dim iSelectedLibId As Integer
        Dim oconfigSec As ConfigurationSection = Nothing
        Dim intCount, intRec As Integer
        Dim intRecCount As Integer = 0
        Dim websiteid As String = String.Empty
        Dim websiteName As String = String.Empty
        Dim vdataCollector As Object = Nothing
        Dim mdbConn As Object = Nothing

        oDBHelper = Nothing
        oServerManager = ServerManager.OpenRemote(_serverName)
        oDBHelper = New DataBase
        Try
            iSelectedLibId = 1
            intCount = oServerManager.Sites.Count

            For intRec = 0 To intCount - 1

                Dim oSite As Site = oServerManager.Sites(intRec)
                websiteid = oSite.Id
                websiteName = oSite.Name

                If selectedWebsiteID = websiteid Then

                    ' A failed OpenConnection skips the walk, but CloseConnection still runs
                    ' before the return below.
                    If oDBHelper.OpenConnection(mdbConn, _mdbPath) = True Then

                        Dim iCount As Integer
                        Dim iSelectedAppId As Integer

                        If _IsApplicationLevel = True Then

                            For Each oApplication As Application In oSite.Applications
                                ' The root application, which is skipped, is left out of the
                                ' denominator.
                                iCount = oSite.Applications.Count - 1
                                Dim oapplicationPath = oApplication.Path

                                ' The root application is not read or counted, but the cancel
                                ' check below still runs for it.
                                If oapplicationPath <> "/" Then

                                    oapplicationPath = StripStartTags(oapplicationPath)
                                    Dim strPathName As String = oSite.Name + oApplication.Path

                                    If dirName = oapplicationPath Then

                                        ' The lookup uses the unstripped site-relative path, while
                                        ' the match above used the stripped one.
                                        oConfig = oServerManager.GetWebConfiguration(strPathName)
                                        oconfigSec = oConfig.GetSection("system.webServer/modules")
                                        ' The section is passed to the constructor, so
                                        ' getModuleCollectionProperties needs only the open
                                        ' connection.
                                        vdataCollector = New Reporting.dataCollector(oconfigSec, _serverName, websiteName, websiteid, False, strPathName, oapplicationPath, False, False, True, False)
                                        vdataCollector.getModuleCollectionProperties(mdbConn)

                                    End If

                                    ' Every non-root application reports progress, ending at
                                    ' 100 percent.
                                    Call processStatusUpdater.OnProcessStatusUpdate("Processing Modules data for '" + oapplicationPath + "'", ((iSelectedAppId + 1) / iCount * 100))
                                    iSelectedAppId = iSelectedAppId + 1
                                    vdataCollector = Nothing

                                End If

                                ' Returns only when isCanceled is True after CancelProcess;
                                ' otherwise the walk goes on to the next application.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled = True Then
                                        If Me.ISPowerExport = True Then
                                            IsCancelPowerExportScheduling = True
                                        ElseIf Me.IsComparisonReports = True Then
                                            IsCancelComparisonReports = True
                                        Else
                                            IscancelVirCollection = True
                                        End If
                                        oDBHelper.CloseConnection(mdbConn)
                                        Exit Sub
                                    End If
                                End If

                            Next

                        Else

                            For Each oApplication As Application In oSite.Applications
                                ' One less than this application's virtual directory count,
                                ' reset per application, and iSelectedLibId restarts at 1 for
                                ' each of them.
                                intRecCount = oApplication.VirtualDirectories.Count - 1
                                iSelectedLibId = 1

                                For Each ovirtualdir As VirtualDirectory In oApplication.VirtualDirectories
                                    Dim ovirtualdirpath = ovirtualdir.Path
                                    ' Root virtual directories are not read or counted but still
                                    ' reach the cancel check.
                                    If ovirtualdirpath <> "/" Then

                                        ovirtualdirpath = StripStartTags(ovirtualdirpath)
                                        Dim strPathName As String = oSite.Name + ovirtualdir.Path

                                        If dirName = ovirtualdirpath Then
                                            ' Fetched only for the matching directory. For
                                            ' application "/app" and directory "/bin" in site
                                            ' "Default", the path is "Default/app/bin".
                                            oConfig = oServerManager.GetWebConfiguration(oSite.Name + oApplication.Path.TrimEnd("/"c) + ovirtualdir.Path)
                                            oconfigSec = oConfig.GetSection("system.webServer/modules")
                                            vdataCollector = New Reporting.dataCollector(oconfigSec, _serverName, websiteName, websiteid, True, strPathName, ovirtualdirpath, False, False, False, False)

                                            vdataCollector.getModuleCollectionProperties(mdbConn)
                                        End If

                                        ' Example: one root directory plus one other gives
                                        ' intRecCount 1, so the single non-root directory reports
                                        ' 1/1*100 = 100.
                                        Call processStatusUpdater.OnProcessStatusUpdate("Processing Modules data for '" + ovirtualdirpath + "'", (iSelectedLibId / intRecCount * 100))

                                        iSelectedLibId = iSelectedLibId + 1
                                        vdataCollector = Nothing

                                    End If

                                    If processStatusUpdater.IsCancelRequested Then
                                        processStatusUpdater.CancelProcess()
                                        If isCanceled = True Then
                                            If Me.ISPowerExport = True Then
                                                IsCancelPowerExportScheduling = True
                                            ElseIf Me.IsComparisonReports = True Then
                                                IsCancelComparisonReports = True
                                            Else
                                                IscancelVirCollection = True
                                            End If
                                            oDBHelper.CloseConnection(mdbConn)
                                            Exit Sub
                                        End If
                                    End If
                                Next

                                ' Polled once more after each application's directories, so
                                ' applications whose directory loop had nothing to visit are also
                                ' covered.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled = True Then
                                        If Me.ISPowerExport = True Then
                                            IsCancelPowerExportScheduling = True
                                        ElseIf Me.IsComparisonReports = True Then
                                            IsCancelComparisonReports = True
                                        Else
                                            IscancelVirCollection = True
                                        End If
                                        oDBHelper.CloseConnection(mdbConn)
                                        Exit Sub
                                    End If
                                End If
                            Next

                        End If

                    End If

                    ' Reached after the matched site is done or the connection failed to open; no
                    ' later site is examined.
                    oDBHelper.CloseConnection(mdbConn)
                    Exit Sub
                End If
            Next


        Catch ex As Exception
            ' Logs only the message under this method's name, closes the connection and returns
            ' normally.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirModuleData", ex.Message)
            oDBHelper.CloseConnection(mdbConn)

        Finally
            oConfig = Nothing
            oconfigSec = Nothing
            ' The server manager is disposed on every path that entered the Try.
            oServerManager.Dispose()
            oServerManager = Nothing
            oDBHelper = Nothing
        End Try

    End Sub
#End Region

End Class

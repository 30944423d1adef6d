' Collects IIS settings for one website on a remote server, either per application or per virtual
' directory, and passes each entry to a data collector together with an open database connection.
' Each of the three methods follows the same steps. It opens a ServerManager on _serverName and
' scans the sites by index for the one whose Id matches the requested id. It then opens a
' connection to _mdbPath and walks that site's applications or their virtual directories, building
' one dataCollector per entry. Progress goes to processStatusUpdater after each entry, and a
' cancel request checked after each entry can end the walk early with IscancelVirCollection set.
Imports System.IO
Imports System.Data.OleDb
Imports System.Web
Imports System.Runtime
Imports System.Security.Principal
Imports System.XML.XPath
Imports System.Xml.Xsl
Imports System.Reflection
Imports System.Reflection.Assembly
Imports System.ServiceProcess
Imports System.Threading.Thread
Imports System.Runtime.InteropServices
Imports Microsoft.Web.Administration
Imports System.Web.UI.WebControls
Imports Microsoft.Win32
Imports System.Management
Imports Pelvera.Office.Application.Logging
Imports Microsoft.Web.Administration.ServerManager
Imports Microsoft.Web.Administration.Application
Imports Microsoft.Web.Administration.Site
Imports Microsoft.Web.Administration.ConfigurationSection
Imports Pelvera.ARKIIS.Common
Imports Pelvera.ARKIIS.Reporting
Imports Pelvera.ARKIIS.Common.Utility
Imports Pelvera.ARKIIS.Common.XMLOperations
Imports Pelvera.Office.Application.UI


Partial Public Class Common
    Implements ISchedule
    Implements ICustomReports


    ''' <summary>
    ''' Reads the system.webServer/defaultDocument section of the chosen site: per application when
    ''' _IsApplicationLevel is set, otherwise per virtual directory of every application. If no site
    ''' id matches selectedWebsiteID, the loop simply ends and nothing is collected.
    ''' </summary>
    Private Sub CollectVirDirDefaultDocData(ByVal selectedWebsiteID As String)
        Dim mgr As ServerManager = Nothing
        Dim appHostConfig As Microsoft.Web.Administration.Configuration = Nothing
        Dim appsCount, sitesCount, vdirCount As Integer
        ' conn starts as Nothing and holds whatever OpenConnection puts in it; the same object is
        ' then handed to each collector and finally to CloseConnection.
        Dim conn As Object
        Dim sectionName As ConfigurationSection = Nothing
        ' Declared as Object, so getDefaultDocument and the other collector calls are late-bound
        ' and resolved only at run time.
        Dim dataCollectorObj As Object = Nothing
        Dim matchWebsiteID As String = String.Empty
        Dim matchWebsiteName As String = String.Empty
        ' counter is advanced only after a collector call succeeds, so an application whose
        ' section fails to load does not move the progress figure.
        Dim counter As Integer
        Dim vdircounter As Integer
        conn = Nothing
        Dim dbInstance As DataBase = Nothing
        ' Binds to the remote server's configuration. All
        ' site and configuration reads below go through it.
        mgr = ServerManager.OpenRemote(_serverName)
        ' DataBase is created, and OpenRemote called, before the Try begins, so an exception from
        ' either reaches the caller without the Finally block running.
        dbInstance = New DataBase
        Try

            Dim currentApplication As Microsoft.Web.Administration.Application
            Dim appNameNew As String
            Dim appPathNew As String


            Dim currentVirtualDirectory As Microsoft.Web.Administration.VirtualDirectory
            Dim applicationDefaultDocNameNew As String

            Dim universalVirDir As String

            Try
                vdircounter = 1
                counter = 1
                sitesCount = mgr.Sites.Count
                ' Sites are read by index so the same index can pick this site's Applications
                ' collection later; the id and name are copied out for the comparison and for
                ' building configuration paths.
                For tempCount As Integer = 0 To sitesCount - 1
                    With mgr.Sites(tempCount)
                        matchWebsiteID = .Id
                        matchWebsiteName = .Name
                    End With
                    ' The Exit Sub at the end of this block means only the first matching site is
                    ' processed and later sites are never examined.
                    If selectedWebsiteID = matchWebsiteID Then
                        ' If the connection cannot be opened, control still reaches the Exit Sub
                        ' below, so nothing is collected and nothing is logged.
                        If dbInstance.OpenConnection(conn, _mdbPath) Then
                            If _IsApplicationLevel Then
                                For Each currentApplication In mgr.Sites(tempCount).Applications
                                    ' Reassigned on every pass with the same value; only the
                                    ' progress calculation reads it.
                                    appsCount = mgr.Sites(tempCount).Applications.Count - 1
                                    appNameNew = currentApplication.Path
                                    ' The root application, path "/", is skipped, so only
                                    ' applications below the site root are collected.
                                    If appNameNew <> "/" Then
                                        ' Keeps the text after the last slash as the entry name:
                                        ' for "/shop/cart" InStrRev returns 6, Mid starts at 7 and
                                        ' gives "cart", and "/shop" gives "shop".
                                        appNameNew = Mid(appNameNew, InStrRev(appNameNew, "/") + 1)
                                        ' Application paths begin with a slash, so the join gives
                                        ' a configuration path such as "Default Web Site/shop",
                                        ' which GetWebConfiguration resolves to that application's
                                        ' configuration.
                                        appPathNew = matchWebsiteName & currentApplication.Path
                                        appHostConfig = mgr.GetWebConfiguration(appPathNew)
                                        ' A failure for one application is logged and written to
                                        ' debug output, and the loop moves on to the next
                                        ' application.
                                        Try
                                            sectionName = appHostConfig.GetSection("system.webServer/defaultDocument")
                                            ' The fifth argument is False here and True in the
                                            ' virtual-directory branch, and the tenth is True only
                                            ' in this branch.
                                            dataCollectorObj = New dataCollector(sectionName, _serverName, matchWebsiteName, matchWebsiteID, False, appPathNew, appNameNew, False, False, True, False)
                                            dataCollectorObj.getDefaultDocument(conn)
                                            ' appsCount leaves out the root application, which is
                                            ' skipped above. With four applications the updates
                                            ' therefore read 33, 67 and 100. CInt rounds halves to
                                            ' even, so 2.5 gives 2.
                                            processStatusUpdater.OnProcessStatusUpdate("Processing '" & appNameNew & "'", CInt((counter / appsCount) * 100))
                                            counter = counter + 1
                                            dataCollectorObj = Nothing
                                        Catch ex As Exception
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
                                            sectionName = Nothing
                                            System.Diagnostics.Debug.WriteLine(ex.ToString)
                                        End Try
                                    End If
                                    ' The cancel check runs after every application, including the
                                    ' skipped root, so a request is noticed within one
                                    ' application's work.
                                    If processStatusUpdater.IsCancelRequested Then
                                        processStatusUpdater.CancelProcess()
                                        ' The method leaves only if isCanceled is True after
                                        ' CancelProcess; otherwise the walk carries on. The
                                        ' connection is closed here because the Finally block does
                                        ' not close it.
                                        If isCanceled = True Then
                                            IscancelVirCollection = True
                                            dbInstance.CloseConnection(conn)
                                            Exit Sub
                                        End If
                                    End If
                                Next
                            Else
                                ' To Handle vertual directories under Applications
                                For Each currentApplication In mgr.Sites(tempCount).Applications
                                    vdirCount = currentApplication.VirtualDirectories.Count - 1
                                    vdircounter = 1
                                    For Each currentVirtualDirectory In currentApplication.VirtualDirectories
                                        universalVirDir = currentVirtualDirectory.Path
                                        ' The root virtual directory "/" of every application is
                                        ' skipped, so only directories below an application root
                                        ' are collected.
                                        If universalVirDir <> "/" Then
                                            ' Same last-segment rule as for applications:
                                            ' "/images/icons" becomes "icons".
                                            universalVirDir = Mid(universalVirDir, InStrRev(universalVirDir, "/") + 1)
                                            ' The recorded name joins the site name with the
                                            ' directory path alone, for example "Default Web
                                            ' Site/img", while the configuration path on the next
                                            ' line also includes the application path.
                                            applicationDefaultDocNameNew = matchWebsiteName & currentVirtualDirectory.Path
                                            ' Directory paths are relative to their application,
                                            ' so the application path is inserted with its
                                            ' trailing slash trimmed. Application "/shop" with
                                            ' directory "/img" gives "Default Web Site/shop/img";
                                            ' the root application "/" trims to empty and gives
                                            ' "Default Web Site/img".
                                            appHostConfig = mgr.GetWebConfiguration(matchWebsiteName & currentApplication.Path.TrimEnd("/"c) & currentVirtualDirectory.Path)
                                            Try
                                                sectionName = appHostConfig.GetSection("system.webServer/defaultDocument")
                                                dataCollectorObj = New dataCollector(sectionName, _serverName, matchWebsiteName, matchWebsiteID, True, applicationDefaultDocNameNew, universalVirDir, False, False, False, False)
                                                dataCollectorObj.getDefaultDocument(conn)
                                                ' vdirCount leaves out one directory per
                                                ' application, and vdircounter restarts for
                                                ' each application in the site. For a single
                                                ' application holding the root and two more
                                                ' directories, the updates read 50 and 100.
                                                processStatusUpdater.OnProcessStatusUpdate("Processing '" & universalVirDir & "'", (CInt((vdircounter / vdirCount) * 100)))
                                                vdircounter = vdircounter + 1
                                                dataCollectorObj = Nothing
                                            Catch ex As Exception
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
                                                sectionName = Nothing
                                                System.Diagnostics.Debug.WriteLine(ex.ToString)
                                            End Try
                                        End If
                                        If processStatusUpdater.IsCancelRequested Then
                                            processStatusUpdater.CancelProcess()
                                            If isCanceled = True Then
                                                IscancelVirCollection = True
                                                dbInstance.CloseConnection(conn)
                                                Exit Sub
                                            End If
                                        End If
                                    Next
                                    ' This check also covers an application whose
                                    ' VirtualDirectories collection is empty, where the inner
                                    ' check never runs.
                                    If processStatusUpdater.IsCancelRequested Then
                                        processStatusUpdater.CancelProcess()
                                        If isCanceled = True Then
                                            IscancelVirCollection = True
                                            dbInstance.CloseConnection(conn)
                                            Exit Sub
                                        End If
                                    End If
                                Next
                            End If
                            ' Normal completion closes the connection once after all entries. The
                            ' cancel exits and the outer Catch each close it too, so every exit
                            ' after a successful open closes it.
                            dbInstance.CloseConnection(conn)
                        End If
                        Exit Sub
                    End If
                Next

            Catch ex As Exception
                ' Errors outside the per-entry handlers, such as reading the site list, end the
                ' whole walk. They are logged under "WebSites" with a fixed method name, while the
                ' per-entry handlers use the current method's name.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirDefaultDocData", ex.Message)
                dbInstance.CloseConnection(conn)
            End Try
        Finally
            ' Finally also runs on each Exit Sub inside the Try, so the ServerManager opened by
            ' OpenRemote is disposed on every exit from it.
            appHostConfig = Nothing
            sectionName = Nothing
            mgr.Dispose()
            mgr = Nothing
            dbInstance = Nothing
        End Try
    End Sub


    ''' <summary>
    ''' Follows the same walk, counters and cancel handling as CollectVirDirDefaultDocData; it
    ''' differs only in reading system.webServer/directoryBrowse, calling getDirectoryBrowsing and
    ''' the name written to the outer log.
    ''' </summary>
    Private Sub CollectVirDirBrowsingData(ByVal selectedWebsiteID As String)
        Dim mgr As ServerManager = Nothing
        Dim appHostConfig As Microsoft.Web.Administration.Configuration = Nothing

        Dim appsCount, sitesCount, vdirCount As Integer
        Dim conn As Object
        Dim sectionName As ConfigurationSection = Nothing
        Dim dataCollectorObj As Object = Nothing
        Dim matchWebsiteID As String = String.Empty

        Dim counter As Integer
        Dim vdircounter As Integer
        conn = Nothing
        Dim dbInstance As DataBase = Nothing
        mgr = ServerManager.OpenRemote(_serverName)
        dbInstance = New DataBase
        Try

            Dim currentApplication As Microsoft.Web.Administration.Application
            Dim appNameNew As String
            Dim matchWebsiteName As String = String.Empty
            Dim appPathNew As String


            Dim currentVirtualDirectory As Microsoft.Web.Administration.VirtualDirectory
            Dim applicationDefaultDocNameNew As String

            Dim universalVirDir As String

            Try
                vdircounter = 1
                counter = 1
                sitesCount = mgr.Sites.Count
                For tempCount As Integer = 0 To sitesCount - 1
                    With mgr.Sites(tempCount)
                        ' Id is converted to text on assignment, so selectedWebsiteID must be the
                        ' site id in plain decimal form, such as "1", not the site name.
                        matchWebsiteID = .Id
                        matchWebsiteName = .Name
                    End With
                    If selectedWebsiteID = matchWebsiteID Then
                        ' An unopened connection skips all collection and falls through to the
                        ' Exit Sub below.
                        If dbInstance.OpenConnection(conn, _mdbPath) Then
                            If _IsApplicationLevel Then
                                For Each currentApplication In mgr.Sites(tempCount).Applications
                                    appsCount = mgr.Sites(tempCount).Applications.Count - 1
                                    appNameNew = currentApplication.Path
                                    If appNameNew <> "/" Then
                                        appNameNew = Mid(appNameNew, InStrRev(appNameNew, "/") + 1)
                                        appPathNew = matchWebsiteName & currentApplication.Path
                                        appHostConfig = mgr.GetWebConfiguration(appPathNew)
                                        Try
                                            sectionName = appHostConfig.GetSection("system.webServer/directoryBrowse")
                                            dataCollectorObj = New dataCollector(sectionName, _serverName, matchWebsiteName, matchWebsiteID, False, appPathNew, appNameNew, False, False, True, False)
                                            dataCollectorObj.getDirectoryBrowsing(conn)
                                            ' With the root and two more applications, appsCount
                                            ' is 2 and the updates read 50 and 100.
                                            processStatusUpdater.OnProcessStatusUpdate("Processing '" & appNameNew & "'", CInt((counter / appsCount) * 100))
                                            counter = counter + 1
                                            dataCollectorObj = Nothing
                                        Catch ex As Exception
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
                                            sectionName = Nothing
                                            System.Diagnostics.Debug.WriteLine(ex.ToString)
                                        End Try
                                    End If
                                    If processStatusUpdater.IsCancelRequested Then
                                        processStatusUpdater.CancelProcess()
                                        ' As in the default-document method, the walk stops only
                                        ' when isCanceled is True after CancelProcess, and the
                                        ' connection is closed before leaving.
                                        If isCanceled = True Then
                                            IscancelVirCollection = True
                                            dbInstance.CloseConnection(conn)
                                            Exit Sub
                                        End If
                                    End If
                                Next
                            Else
                                ' To Handle vertual directories under Applications
                                For Each currentApplication In mgr.Sites(tempCount).Applications
                                    vdirCount = currentApplication.VirtualDirectories.Count - 1
                                    vdircounter = 1
                                    For Each currentVirtualDirectory In currentApplication.VirtualDirectories
                                        universalVirDir = currentVirtualDirectory.Path
                                        If universalVirDir <> "/" Then
                                            universalVirDir = Mid(universalVirDir, InStrRev(universalVirDir, "/") + 1)
                                            applicationDefaultDocNameNew = matchWebsiteName & currentVirtualDirectory.Path
                                            ' Same path rule as the default-document method: the
                                            ' application path without its trailing slash sits
                                            ' between the site name and the directory path.
                                            appHostConfig = mgr.GetWebConfiguration(matchWebsiteName & currentApplication.Path.TrimEnd("/"c) & currentVirtualDirectory.Path)
                                            Try
                                                sectionName = appHostConfig.GetSection("system.webServer/directoryBrowse")
                                                dataCollectorObj = New dataCollector(sectionName, _serverName, matchWebsiteName, matchWebsiteID, True, applicationDefaultDocNameNew, universalVirDir, False, False, False, False)
                                                dataCollectorObj.getDirectoryBrowsing(conn)
                                                ' An application holding the root directory and one
                                                ' other has vdirCount 1, so its single update reads
                                                ' 100.
                                                processStatusUpdater.OnProcessStatusUpdate("Processing '" & universalVirDir & "'", (CInt((vdircounter / vdirCount) * 100)))
                                                vdircounter = vdircounter + 1
                                                dataCollectorObj = Nothing
                                            Catch ex As Exception
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
                                                sectionName = Nothing
                                                System.Diagnostics.Debug.WriteLine(ex.ToString)
                                            End Try
                                        End If
                                        If processStatusUpdater.IsCancelRequested Then
                                            processStatusUpdater.CancelProcess()
                                            If isCanceled = True Then
                                                IscancelVirCollection = True
                                                dbInstance.CloseConnection(conn)
                                                Exit Sub
                                            End If
                                        End If
                                    Next
                                    ' Covers applications with no virtual directories, where the
                                    ' inner check never runs.
                                    If processStatusUpdater.IsCancelRequested Then
                                        processStatusUpdater.CancelProcess()
                                        If isCanceled = True Then
                                            IscancelVirCollection = True
                                            dbInstance.CloseConnection(conn)
                                            Exit Sub
                                        End If
                                    End If
                                Next
                            End If
                            dbInstance.CloseConnection(conn)
                        End If
                        Exit Sub
                    End If
                Next
            Catch ex As Exception
                ' Logged under the fixed name "CollectVirDirBrowsingData"; the per-entry Catch
                ' blocks above use the current method's name instead.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirBrowsingData", ex.Message)
                dbInstance.CloseConnection(conn)
            End Try
        Finally
            appHostConfig = Nothing
            sectionName = Nothing
            ' Disposing here releases the remote connection on every exit from the Try, including
            ' cancellations and the early Exit Sub.
            mgr.Dispose()
            mgr = Nothing
            dbInstance = Nothing
        End Try
    End Sub


    ''' <summary>
    ''' Measures every virtual directory below the application roots of the chosen site through
    ''' GetWebSiteOrVirtualDirectoriesSize, with no application-level option. The collector receives
    ''' the VirtualDirectory object itself instead of a configuration section.
    ''' </summary>
    Private Sub CollectVirtualDirectorySize(ByVal selectedWebsiteID As String)
        Dim mgr As ServerManager = Nothing
        Dim sitesCount, vdirCount As Integer
        Dim conn As Object
        Dim dataCollectorObj As Object = Nothing
        Dim vdircounter As Integer
        Dim matchWebsiteID As String = String.Empty
        Dim matchWebsiteName As String = String.Empty

        conn = Nothing
        Dim dbInstance As DataBase = Nothing
        ' No configuration section is read in this method; the ServerManager only enumerates
        ' sites, applications and directories.
        mgr = ServerManager.OpenRemote(_serverName)
        dbInstance = New DataBase

        Dim currentApplication As Microsoft.Web.Administration.Application
        Dim currentVirtualDirectory As Microsoft.Web.Administration.VirtualDirectory
        Dim universalVirDir As String
        Dim applicationDefaultDocNameNew As String
        ' There is no Try around each directory here: an exception from one collector ends the
        ' whole walk, and the Catch below logs it and closes the connection.
        Try

            vdircounter = 1
            sitesCount = mgr.Sites.Count
            For tempCount As Integer = 0 To sitesCount - 1
                With mgr.Sites(tempCount)
                    matchWebsiteID = .Id
                    matchWebsiteName = .Name
                End With
                If selectedWebsiteID = matchWebsiteID Then
                    If dbInstance.OpenConnection(conn, _mdbPath) Then
                        For Each currentApplication In mgr.Sites(tempCount).Applications
                            ' One directory per application is left out of the count for the
                            ' skipped root, matching the progress figures of the other two
                            ' methods.
                            vdirCount = currentApplication.VirtualDirectories.Count - 1
                            vdircounter = 1
                            For Each currentVirtualDirectory In currentApplication.VirtualDirectories
                                universalVirDir = currentVirtualDirectory.Path
                                ' Root directories "/" are skipped here too, so an application
                                ' holding only its root produces no update and no division.
                                If universalVirDir <> "/" Then
                                    universalVirDir = Mid(universalVirDir, InStrRev(universalVirDir, "/") + 1)
                                    applicationDefaultDocNameNew = matchWebsiteName & currentVirtualDirectory.Path
                                    ' Unlike the other two methods, no configuration path is
                                    ' built; the directory object carries what the size collector
                                    ' needs.
                                    dataCollectorObj = New dataCollector(currentVirtualDirectory, _serverName, matchWebsiteName, matchWebsiteID, True, applicationDefaultDocNameNew, universalVirDir, False, False, False, False)
                                    dataCollectorObj.GetWebSiteOrVirtualDirectoriesSize(conn)
                                    ' vdircounter restarts at 1 for each application, so progress
                                    ' returns to a low figure whenever a new application begins.
                                    processStatusUpdater.OnProcessStatusUpdate("Processing '" & universalVirDir & "'", (CInt((vdircounter / vdirCount) * 100)))
                                    vdircounter = vdircounter + 1
                                    dataCollectorObj = Nothing
                                End If
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled = True Then
                                        IscancelVirCollection = True
                                        dbInstance.CloseConnection(conn)
                                        Exit Sub
                                    End If
                                End If
                            Next
                            ' Catches a cancel request for an application with no virtual
                            ' directories, where the inner check never runs.
                            If processStatusUpdater.IsCancelRequested Then
                                processStatusUpdater.CancelProcess()
                                If isCanceled = True Then
                                    IscancelVirCollection = True
                                    dbInstance.CloseConnection(conn)
                                    Exit Sub
                                End If
                            End If
                        Next
                        dbInstance.CloseConnection(conn)
                    End If
                    ' Only the first matching site is measured, whether or not the connection
                    ' opened.
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            ' Logged under "WebSites" with the name "CollectVirdirSize", which differs from the
            ' method's own name.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirdirSize", ex.Message)
            dbInstance.CloseConnection(conn)
        Finally
            ' Only the ServerManager and DataBase need releasing here, since this method holds no
            ' configuration or section objects.
            mgr.Dispose()
            mgr = Nothing
            dbInstance = Nothing
        End Try
    End Sub

End Class

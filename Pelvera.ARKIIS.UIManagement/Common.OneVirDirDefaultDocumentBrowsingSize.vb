' These methods read IIS settings for one application or virtual directory from the server in
' _serverName and pass them to a Reporting dataCollector, which writes them through the database
' connection opened from _mdbPath. Each method opens a remote ServerManager and looks for the site
' whose Id matches selectedWebsiteID. It then opens one connection and walks that site's
' applications, or their virtual directories, building a collector for each entry whose stripped
' path equals dirName. After each non-root entry, progress is reported to processStatusUpdater,
' and cancellation is checked as the walk goes. On cancellation the connection is closed and
' exactly one cancel flag is set, chosen by ISPowerExport and IsComparisonReports; the
' ServerManager is disposed in Finally on every exit from the Try block.
Imports System.IO
Imports Microsoft.Web.Administration
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.ServiceProcess
Imports System.Data.OleDb
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.Logging.ErrorLog
Imports Pelvera.ARKIIS.Common

Partial Public Class Common
    Implements System.IDisposable
    Implements ISchedule
    Implements ICustomReports

    ''' <summary>
    ''' Collects the system.webServer/defaultDocument section for dirName. _IsApplicationLevel
    ''' chooses whether dirName is matched against application paths or against virtual-directory
    ''' paths inside each application, and the two branches build the collector with different flag
    ''' arguments.
    ''' </summary>
    Private Sub CollectVirDirDefaultDocData(ByVal selectedWebsiteID As String, ByVal dirName As String)
        Dim site As Site
        Dim app As Microsoft.Web.Administration.Application
        Dim virdir As VirtualDirectory
        Dim vdname As String
        Dim vdpath As String
        Dim sm As ServerManager = Nothing
        Dim config As Microsoft.Web.Administration.Configuration = Nothing
        Dim documentsSection As Microsoft.Web.Administration.ConfigurationSection = Nothing
        Dim i As Integer
        Dim j As Integer
        Dim directoryNumber As Integer
        Dim appIndex As Integer
        Dim dc As Object = Nothing
        Dim siteID As String = String.Empty
        Dim siteName As String = String.Empty
        Dim oConnection As Object = Nothing
        Dim ObjDb As DataBase = Nothing
        ' OpenRemote and the DataBase constructor run before the Try block, so a failure to reach
        ' the server goes to the caller unlogged; once past this line, sm is non-null and Finally
        ' can dispose it.
        sm = ServerManager.OpenRemote(_serverName)
        ObjDb = New DataBase
        Try
            'Export can be done for application also.
            directoryNumber = 1
            ' Sites are read by index, and the scan ends at the first site whose Id equals
            ' selectedWebsiteID because of the Exit Sub below. If no site matches, the loop
            ' finishes without opening a connection or reporting anything.
            Dim totCount As Integer = (sm.Sites.Count)
            For i = 0 To totCount - 1
                site = sm.Sites(i)
                siteID = site.Id
                siteName = site.Name
                If selectedWebsiteID = siteID Then
                    ' When OpenConnection returns False, nothing is collected and the method
                    ' leaves through the Exit Sub below, with no log entry.
                    If ObjDb.OpenConnection(oConnection, _mdbPath) = True Then
                        If _IsApplicationLevel Then
                            For Each app In site.Applications
                                ' The count leaves out the root application, which is skipped
                                ' below. With 4 applications appIndex runs 0, 1, 2, so
                                ' progress reads 33, 67 and 100.
                                Dim appCount As Integer = site.Applications.Count - 1
                                ' The root application "/" is skipped for collection and progress,
                                ' so it does not advance appIndex, but the cancel check below
                                ' still runs for it.
                                vdpath = app.Path
                                If vdpath <> "/" Then
                                    ' The match against dirName is made after StripStartTags, so
                                    ' callers must pass dirName in that stripped form rather than
                                    ' as the raw IIS path.
                                    vdpath = StripStartTags(vdpath)
                                    ' The configuration path is the site name joined to the raw
                                    ' application path, for example site "Default" and path
                                    ' "/shop" give "Default/shop".
                                    vdname = site.Name & app.Path
                                    If dirName = vdpath Then
                                        config = sm.GetWebConfiguration(vdname)
                                        documentsSection = config.GetSection("system.webServer/defaultDocument")
                                        ' dc is typed Object, so getDefaultDocument is bound at
                                        ' run time against whatever the dataCollector instance
                                        ' exposes.
                                        dc = New Pelvera.ARKIIS.Reporting.dataCollector(documentsSection, _serverName, siteName, siteID, False, vdname, vdpath, False, False, True, False)
                                        dc.getDefaultDocument(oConnection)
                                    End If
                                    ' Progress is reported for every non-root application, matched
                                    ' or not, so the bar moves across the whole site even though
                                    ' only dirName is collected. Visual Basic "/" divides as
                                    ' floating point before CInt rounds.
                                    processStatusUpdater.OnProcessStatusUpdate("Processing Default Document data for '" & vdpath & "'", CInt(((appIndex + 1) / appCount) * 100))
                                    appIndex = appIndex + 1
                                    ' Drops the collector reference before the next application;
                                    ' unmatched entries reach this with dc still Nothing.
                                    dc = Nothing
                                End If
                                ' CancelProcess runs first and isCanceled is read afterwards; if
                                ' isCanceled is still False, the loop simply continues with the
                                ' next application.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        ObjDb.CloseConnection(oConnection)
                                        ' Only one cancel flag is set, with power export taking
                                        ' priority over comparison reports, and the general
                                        ' virtual-directory flag as the fallback. Return still
                                        ' passes through Finally, so sm is disposed.
                                        If ISPowerExport Then
                                            IsCancelPowerExportScheduling = True
                                            Return
                                        ElseIf IsComparisonReports Then
                                            IsCancelComparisonReports = True
                                            Return
                                        Else
                                            IscancelVirCollection = True
                                            Return
                                        End If

                                    End If
                                End If
                            Next
                        Else
                            ' Virtual-directory mode looks inside every application of the site,
                            ' so a directory named dirName under more than one application is
                            ' collected once per match.
                            For Each app In site.Applications
                                ' j is one less than this application's directory count. For
                                ' example, three directories give j = 2, so a directoryNumber of 1
                                ' reports 50.
                                j = app.VirtualDirectories.Count - 1
                                ' Counting restarts per application, so progress climbs to 100
                                ' within each application rather than across the whole site.
                                directoryNumber = 1
                                For Each virdir In app.VirtualDirectories
                                    vdpath = virdir.Path
                                    ' Each application's own root virtual directory "/" is
                                    ' skipped, which is why j is one less than the directory
                                    ' count.
                                    If vdpath <> "/" Then
                                        vdpath = StripStartTags(vdpath)
                                        ' vdname omits the application path while the
                                        ' configuration path below includes it. For site
                                        ' "Default", application "/shop" and directory "/img",
                                        ' vdname is "Default/img" but the configuration is read
                                        ' from "Default/shop/img". For the root application,
                                        ' TrimEnd turns "/" into an empty string, giving
                                        ' "Default/img" for both.
                                        vdname = site.Name & virdir.Path
                                        If dirName = vdpath Then
                                            config = sm.GetWebConfiguration(site.Name & app.Path.TrimEnd("/"c) & virdir.Path)
                                            documentsSection = config.GetSection("system.webServer/defaultDocument")
                                            dc = New Pelvera.ARKIIS.Reporting.dataCollector(documentsSection, _serverName, siteName, siteID, True, vdname, vdpath, False, False, False, False)
                                            dc.getDefaultDocument(oConnection)
                                        End If
                                        processStatusUpdater.OnProcessStatusUpdate("Processing Default Document data for '" & vdpath & "'", CInt(directoryNumber / j * 100))
                                        directoryNumber = directoryNumber + 1
                                        dc = Nothing
                                    End If
                                    If processStatusUpdater.IsCancelRequested Then
                                        processStatusUpdater.CancelProcess()
                                        If isCanceled Then
                                            ObjDb.CloseConnection(oConnection)
                                            If ISPowerExport Then
                                                IsCancelPowerExportScheduling = True
                                                Return
                                            ElseIf IsComparisonReports Then
                                                IsCancelComparisonReports = True
                                                Return
                                            Else
                                                IscancelVirCollection = True
                                                Return
                                            End If

                                        End If
                                    End If
                                Next
                                ' This second check also runs for an application with no virtual
                                ' directories, where the inner loop and its own check never
                                ' execute.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        ObjDb.CloseConnection(oConnection)
                                        If ISPowerExport Then
                                            IsCancelPowerExportScheduling = True
                                            Return
                                        ElseIf IsComparisonReports Then
                                            IsCancelComparisonReports = True
                                            Return
                                        Else
                                            IscancelVirCollection = True
                                            Return
                                        End If

                                    End If
                                End If
                            Next app
                        End If
                        ' Normal completion closes the connection here; every cancel path closes
                        ' it before returning, so it is closed once on either route.
                        ObjDb.CloseConnection(oConnection)
                    End If
                    ' Leaves after the selected site is handled, whether or not the connection
                    ' opened, so later sites are never visited.
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            ' Errors are logged with only the message, under the "WebSites" category and this
            ' method's name, and are not rethrown. To the caller, a failed collection looks like a
            ' normal return.
            ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirDefaultDocData", ex.Message)
            ObjDb.CloseConnection(oConnection)
            Exit Sub
        Finally
            config = Nothing
            documentsSection = Nothing
            ' Finally runs after the Returns and Exit Subs above as well, so the remote
            ' ServerManager is released on every path that got past its creation.
            sm.Dispose()
            sm = Nothing
            ObjDb = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the default-document collector step for step but reads
    ''' system.webServer/directoryBrowse and calls getDirectoryBrowsing. Matching, progress,
    ''' cancellation and cleanup follow the same rules, including the first-matching-site exit and
    ''' the swallowed exceptions.
    ''' </summary>
    Private Sub CollectVirDirBrowsingData(ByVal selectedWebsiteID As String, ByVal dirName As String)
        Dim site As Site
        Dim app As Microsoft.Web.Administration.Application
        Dim virdir As VirtualDirectory
        Dim vdname As String
        Dim vdpath As String
        Dim sm As ServerManager = Nothing
        Dim config As Microsoft.Web.Administration.Configuration = Nothing
        Dim documentsSection As Microsoft.Web.Administration.ConfigurationSection = Nothing
        Dim i As Integer
        Dim j As Integer
        Dim directoryNumber As Integer
        Dim appIndex As Integer
        Dim dc As Object = Nothing
        Dim siteID As String = String.Empty
        Dim oConnection As Object = Nothing
        Dim ObjDb As DataBase = Nothing
        sm = ServerManager.OpenRemote(_serverName)
        ObjDb = New DataBase
        Try
            directoryNumber = 1
            Dim totCount As Integer = (sm.Sites.Count)
            For i = 0 To totCount - 1
                site = sm.Sites(i)
                siteID = site.Id
                Dim siteName As String = site.Name
                If selectedWebsiteID = siteID Then
                    ' A False result skips all collection and falls through to the Exit Sub, with
                    ' nothing logged.
                    If ObjDb.OpenConnection(oConnection, _mdbPath) = True Then
                        If _IsApplicationLevel Then
                            For Each app In site.Applications
                                ' The root application, skipped below, is left out of this
                                ' count. With 3 applications progress reads 50 and 100.
                                Dim appcount As Integer = site.Applications.Count - 1
                                ' As in the default-document walk, only non-root applications are
                                ' compared with dirName, and appIndex starts at zero for the first
                                ' one counted.
                                vdpath = app.Path
                                If vdpath <> "/" Then
                                    vdpath = StripStartTags(vdpath)
                                    vdname = site.Name & app.Path
                                    If dirName = vdpath Then
                                        ' The configuration path is the site name plus the raw
                                        ' application path, while dirName is compared with the
                                        ' stripped path.
                                        config = sm.GetWebConfiguration(vdname)
                                        documentsSection = config.GetSection("system.webServer/directoryBrowse")

                                        ' Same argument pattern as the application-level
                                        ' default-document collector; only the configuration
                                        ' section read and the collector method called differ.
                                        dc = New Pelvera.ARKIIS.Reporting.dataCollector(documentsSection, _serverName, siteName, siteID, False, vdname, vdpath, False, False, True, False)
                                        dc.getDirectoryBrowsing(oConnection)
                                    End If
                                    ' appcount comes from the existing count comment above; the
                                    ' message text is the only difference from the
                                    ' default-document progress call.
                                    processStatusUpdater.OnProcessStatusUpdate("Processing Directory Browsing data for '" & vdpath & "'", CInt(((appIndex + 1) / appcount) * 100))
                                    appIndex = appIndex + 1
                                    dc = Nothing
                                End If
                                ' Checked after every application, including the skipped root, so
                                ' cancellation can be seen before any collection starts.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        ObjDb.CloseConnection(oConnection)
                                        If ISPowerExport Then
                                            IsCancelPowerExportScheduling = True
                                            Return
                                        ElseIf IsComparisonReports Then
                                            IsCancelComparisonReports = True
                                            Return
                                        Else
                                            IscancelVirCollection = True
                                            Return
                                        End If

                                    End If
                                End If
                            Next
                        Else
                            For Each app In site.Applications
                                ' j is the directory count minus one. directoryNumber starts at 1
                                ' again for each application.
                                j = app.VirtualDirectories.Count - 1
                                directoryNumber = 1
                                For Each virdir In app.VirtualDirectories
                                    vdpath = virdir.Path
                                    ' The root virtual directory of each application is skipped
                                    ' and neither compared nor counted toward directoryNumber.
                                    If vdpath <> "/" Then
                                        vdpath = StripStartTags(vdpath)
                                        vdname = site.Name & virdir.Path
                                        If dirName = vdpath Then
                                            ' The configuration path joins site, application and
                                            ' directory paths, while vdname passed to the
                                            ' collector joins only site and directory path.
                                            config = sm.GetWebConfiguration(site.Name & app.Path.TrimEnd("/"c) & virdir.Path)
                                            documentsSection = config.GetSection("system.webServer/directoryBrowse")

                                            dc = New Pelvera.ARKIIS.Reporting.dataCollector(documentsSection, _serverName, siteName, siteID, True, vdname, vdpath, False, False, False, False)
                                            dc.getDirectoryBrowsing(oConnection)
                                        End If
                                        ' With three directories in an application, j is 2 and the
                                        ' two non-root entries report 50 and then 100.
                                        processStatusUpdater.OnProcessStatusUpdate("Processing Directory Browsing data for '" & vdpath & "'", CInt(directoryNumber / j * 100))
                                        directoryNumber = directoryNumber + 1
                                        dc = Nothing
                                    End If
                                    If processStatusUpdater.IsCancelRequested Then
                                        processStatusUpdater.CancelProcess()
                                        If isCanceled Then
                                            ObjDb.CloseConnection(oConnection)
                                            If ISPowerExport Then
                                                IsCancelPowerExportScheduling = True
                                                Return
                                            ElseIf IsComparisonReports Then
                                                IsCancelComparisonReports = True
                                                Return
                                            Else
                                                IscancelVirCollection = True
                                                Return
                                            End If

                                        End If
                                    End If
                                Next
                                ' Repeats the cancel check after each application so an
                                ' application with no virtual directories still lets a pending
                                ' cancellation stop the walk.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        ObjDb.CloseConnection(oConnection)
                                        If ISPowerExport Then
                                            IsCancelPowerExportScheduling = True
                                            Return
                                        ElseIf IsComparisonReports Then
                                            IsCancelComparisonReports = True
                                            Return
                                        Else
                                            IscancelVirCollection = True
                                            Return
                                        End If

                                    End If
                                End If
                            Next app
                        End If
                        ' Reached only when the walk finishes without cancellation; the early
                        ' returns have already closed the connection themselves.
                        ObjDb.CloseConnection(oConnection)
                    End If
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            ' Logged with the "WebSites" category and this method's name; the exception is
            ' swallowed after the connection is closed.
            ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirBrowsingData", ex.Message)
            ObjDb.CloseConnection(oConnection)
            Exit Sub
        Finally
            config = Nothing
            documentsSection = Nothing
            sm.Dispose()
            sm = Nothing
            ObjDb = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Collects size data for virtual directories matching dirName. Unlike the two settings
    ''' collectors, it ignores _IsApplicationLevel and always walks virtual directories, and it
    ''' hands the collector the VirtualDirectory object itself instead of reading a configuration
    ''' section.
    ''' </summary>
    Private Sub CollectVirtualDirectorySize(ByVal selectedWebsiteID As String, ByVal dirName As String)
        Dim site As Site
        Dim app As Microsoft.Web.Administration.Application
        Dim virdir As VirtualDirectory
        Dim vdname As String
        Dim vdpath As String
        Dim sm As ServerManager = Nothing
        Dim i As Integer
        Dim j As Integer
        Dim directoryNumber As Integer
        Dim dc As Object = Nothing
        Dim siteID As String = String.Empty
        Dim siteName As String = String.Empty
        Dim oConnection As Object = Nothing
        Dim ObjDb As DataBase = Nothing
        sm = ServerManager.OpenRemote(_serverName)
        ObjDb = New DataBase
        Try
            directoryNumber = 1
            Dim totCount As Integer = (sm.Sites.Count)
            For i = 0 To totCount - 1
                site = sm.Sites(i)
                siteID = site.Id
                siteName = site.Name
                If selectedWebsiteID = siteID Then
                    If ObjDb.OpenConnection(oConnection, _mdbPath) = True Then
                        ' Every application of the selected site is searched, so a matching
                        ' directory under several applications is measured once for each.
                        For Each app In site.Applications
                            ' j excludes the root directory that is skipped below, so the last
                            ' non-root entry of an application reports 100 when the root is one of
                            ' its directories.
                            j = app.VirtualDirectories.Count - 1
                            directoryNumber = 1
                            For Each virdir In app.VirtualDirectories
                                vdpath = virdir.Path
                                If vdpath <> "/" Then
                                    vdpath = StripStartTags(vdpath)
                                    vdname = site.Name & virdir.Path
                                    If dirName = vdpath Then
                                        ' The VirtualDirectory object is passed where the other
                                        ' collectors pass a ConfigurationSection, and no
                                        ' GetWebConfiguration call is made, so this path does not
                                        ' read the directory's configuration.
                                        dc = New Pelvera.ARKIIS.Reporting.dataCollector(virdir, _serverName, siteName, siteID, True, vdname, vdpath, False, False, False, False)
                                        dc.GetWebSiteOrVirtualDirectoriesSize(oConnection)
                                    End If
                                    ' The extra parentheses do not change the value; it is the
                                    ' same directoryNumber over j ratio used by the other
                                    ' virtual-directory walks.
                                    processStatusUpdater.OnProcessStatusUpdate("Processing Virtual Directorie(s) for '" & vdpath & "'", CInt((directoryNumber / j) * 100))
                                    directoryNumber = directoryNumber + 1
                                    dc = Nothing
                                End If
                                ' Cancellation handling matches the other collectors: close the
                                ' connection, set the one flag chosen by export or comparison
                                ' mode, and return through Finally.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        ObjDb.CloseConnection(oConnection)
                                        If ISPowerExport Then
                                            IsCancelPowerExportScheduling = True
                                            Return
                                        ElseIf IsComparisonReports Then
                                            IsCancelComparisonReports = True
                                            Return
                                        Else
                                            IscancelVirCollection = True
                                            Return
                                        End If

                                    End If
                                End If
                            Next
                            ' Runs once per application after its directories, covering
                            ' applications whose directory loop never runs.
                            If processStatusUpdater.IsCancelRequested Then
                                processStatusUpdater.CancelProcess()
                                If isCanceled Then
                                    ObjDb.CloseConnection(oConnection)
                                    If ISPowerExport Then
                                        IsCancelPowerExportScheduling = True
                                        Return
                                    ElseIf IsComparisonReports Then
                                        IsCancelComparisonReports = True
                                        Return
                                    Else
                                        IscancelVirCollection = True
                                        Return
                                    End If

                                End If
                            End If
                        Next
                        ObjDb.CloseConnection(oConnection)
                    End If
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            ' The log entry is written under the name "CollectVirdirSize", which differs from this
            ' method's name, so searches of the error log need that spelling.
            ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirdirSize", ex.Message)
            ObjDb.CloseConnection(oConnection)
            Exit Sub
        Finally
            ' No configuration objects are held here, so cleanup only disposes the ServerManager
            ' and drops the DataBase reference.
            sm.Dispose()
            sm = Nothing
            ObjDb = Nothing
        End Try
    End Sub

End Class

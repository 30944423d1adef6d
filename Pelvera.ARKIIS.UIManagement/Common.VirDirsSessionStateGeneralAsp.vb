' Collects settings for one IIS website over a remote ServerManager connection and hands each item
' to a late-bound dataCollector, which writes it through the connection opened from _mdbPath. The
' three methods share one shape. Each one opens the server and scans the sites until an Id
' matches, then opens the connection. It then walks either the applications (when
' _IsApplicationLevel is set) or every virtual directory of every application, skipping "/" paths.
' After each item the methods report progress through processStatusUpdater and poll for
' cancellation; a confirmed cancel sets IscancelVirCollection, closes the connection and returns.
' They differ only in what they read: the system.web/sessionState section, the Application or
' VirtualDirectory object itself, or the system.webServer/asp section.
Option Explicit On

Imports Microsoft.Web.Administration
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKIIS.Common
Imports Pelvera.ARKIIS.Reporting

Partial Public Class Common
    Implements Pelvera.ARKIIS.Common.ISchedule
    Implements Pelvera.ARKIIS.Common.ICustomReports
    Implements IDisposable

#Region "Get Host Info"

#End Region
#Region "COM Interop"

    ''' <summary>
    ''' Stores session state settings for the site whose Id equals selectedWebsiteID. A failure
    ''' while reading or storing one path is logged and that path is skipped, so the remaining paths
    ''' are still collected. Other failures are logged under "WebSites" and end the collection.
    ''' </summary>
    Private Sub CollectVirDirSessionStateData(ByVal selectedWebsiteID As String)
        Dim sm As ServerManager = Nothing
        Dim config As Configuration = Nothing
        Dim section As ConfigurationSection = Nothing
        Dim SessionStateProperties As Object = Nothing
        Dim connection As Object = Nothing
        Dim websiteID As String = String.Empty
        Dim websiteName As String = String.Empty
        Dim db As DataBase = Nothing
        ' Counters start at 1 and are incremented only after a successful report, so the first
        ' stored item reports 1 divided by the divisor.
        Dim virDirCount As Integer = 1
        Dim appCount As Integer = 1
        Dim webSiteCount As Integer = 0
        ' This call sits outside the Try, so an exception raised by OpenRemote itself goes to the
        ' caller instead of the Catch below.
        sm = ServerManager.OpenRemote(_serverName)
        db = New DataBase
        Try
            Dim websiteCollection As SiteCollection = sm.Sites
            webSiteCount = websiteCollection.Count
            Dim app As Application
            Dim sitenum As Integer
            Dim virdir As VirtualDirectory
            ' currentSite.Id is numeric and is assigned to a String, so the match below is a plain
            ' string comparison: "2" selects site 2 but "02" selects nothing.
            For sitenum = 0 To webSiteCount - 1
                Dim currentSite As Site = sm.Sites(sitenum)
                websiteID = currentSite.Id
                websiteName = currentSite.Name

                If selectedWebsiteID = websiteID Then
                    ' If the connection cannot be opened, nothing is collected, and the Exit For
                    ' below still stops the scan of the other sites.
                    If db.OpenConnection(connection, _mdbPath) Then
                        If _IsApplicationLevel Then
                            For Each app In currentSite.Applications
                                ' This count leaves out the root application, which is skipped
                                ' below; with three applications, the two stored ones report
                                ' 50 and 100 percent.
                                Dim currentAppCount As Integer = currentSite.Applications.Count - 1
                                'note:I'm not taking all directory at application level,Just first level virtual dir alone
                                Dim virDpath As String = app.Path
                                ' The root application's path is "/" and is skipped. Any other
                                ' path is cut to its last segment: for "/shop/images", InStrRev
                                ' returns 6 and Mid from 7 gives "images".
                                If virDpath <> "/" Then
                                    virDpath = Mid(virDpath, InStrRev(virDpath, "/") + 1)
                                    Dim path As String = currentSite.Name & app.Path
                                    ' Configuration is read at the site-qualified application
                                    ' path, for example "S/shop" for site "S". The same string is
                                    ' passed to the collector as the stored path.
                                    config = sm.GetWebConfiguration(path)
                                    Try
                                        section = config.GetSection("system.web/sessionState")
                                        ' The collector is held in an Object variable, so
                                        ' getSessionStateProperties is resolved at run time, and
                                        ' any failure it raises is caught just below.
                                        SessionStateProperties = New dataCollector(section, _serverName, websiteName, websiteID, False, path, virDpath, True, False, True, False)
                                        SessionStateProperties.getSessionStateProperties(connection)
                                        ' VB's / on two Integers yields a Double, so the
                                        ' percentage is fractional and not truncated.
                                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & virDpath & "'", ((appCount / currentAppCount) * 100))
                                        appCount = appCount + 1
                                        SessionStateProperties = Nothing
                                    Catch ex As Exception
                                        ' A path whose section cannot be read or stored is left
                                        ' out. appCount is not advanced for it, so later items
                                        ' report lower percentages.
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
                                        section = Nothing
                                    End Try

                                End If
                                ' Polled after every application, including the skipped root.
                                ' CancelProcess runs first, and only if isCanceled is then true
                                ' does the method mark the collection cancelled, close the
                                ' connection and return; otherwise the walk continues.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        IscancelVirCollection = True
                                        db.CloseConnection(connection)
                                        Exit Sub
                                    End If
                                End If
                            Next
                        Else
                            ' Every virtual directory of every application is visited here, not
                            ' just first-level ones.
                            For Each app In currentSite.Applications       ''it collect complete list of virtual directory for all application
                                Dim VirDirenum As Integer
                                VirDirenum = app.VirtualDirectories.Count - 1
                                ' The counter is reset for each application, so progress restarts
                                ' per application. With directories "/", "/a" and "/b", the
                                ' divisor is 2 and the two stored directories report 50 and 100
                                ' percent.
                                virDirCount = 1
                                For Each virdir In app.VirtualDirectories
                                    Dim virDpath As String = virdir.Path
                                    Dim path As String
                                    ' Within an application the root virtual directory has path
                                    ' "/" and is skipped, which is why the divisor above is Count
                                    ' - 1.
                                    If virDpath <> "/" Then
                                        virDpath = Mid(virDpath, InStrRev(virDpath, "/") + 1)
                                        ' The stored path leaves out the application path.
                                        ' Directory "/img" under application "/shop" of site "S"
                                        ' is therefore stored as "S/img", the same as "/img" under
                                        ' the root application.
                                        path = currentSite.Name & virdir.Path
                                        ' The configuration path does include the application.
                                        ' TrimEnd removes the root application's lone slash so no
                                        ' doubled slash appears: app "/" gives "S/img", while app
                                        ' "/shop" gives "S/shop/img".
                                        config = sm.GetWebConfiguration(currentSite.Name & app.Path.TrimEnd("/"c) & virdir.Path)
                                        Try
                                            section = config.GetSection("system.web/sessionState")
                                            ' Compared with the application-level call, the fifth
                                            ' argument is True here and the tenth is False.
                                            SessionStateProperties = New dataCollector(section, _serverName, websiteName, websiteID, True, path, virDpath, True, False, False, False)
                                            SessionStateProperties.getSessionStateProperties(connection)
                                            processStatusUpdater.OnProcessStatusUpdate("Processing '" & virDpath & "'", ((virDirCount / VirDirenum) * 100))
                                            virDirCount = virDirCount + 1
                                            SessionStateProperties = Nothing
                                        Catch ex As Exception
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
                                            section = Nothing
                                        End Try

                                    End If
                                    If processStatusUpdater.IsCancelRequested Then
                                        processStatusUpdater.CancelProcess()
                                        If isCanceled Then
                                            IscancelVirCollection = True
                                            db.CloseConnection(connection)
                                            Exit Sub
                                        End If
                                    End If
                                Next
                                ' This second poll also runs for an application whose
                                ' VirtualDirectories collection is empty, where the inner check
                                ' never executes.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        IscancelVirCollection = True
                                        db.CloseConnection(connection)
                                        Exit Sub
                                    End If
                                End If
                            Next
                        End If
                        ' Reached only after a full walk; each cancel path closes the connection
                        ' itself before Exit Sub.
                        db.CloseConnection(connection)
                    End If
                    ' Only the first site with a matching Id is processed, whether or not the
                    ' connection opened.
                    Exit For
                End If
            Next
        Catch ex As Exception
            ' Reached for failures outside the per-item blocks, such as enumerating sites or
            ' applications, and it ends the whole collection.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirSessionStateData", ex.Message)
            db.CloseConnection(connection)
        Finally
            config = Nothing
            section = Nothing
            ' Finally runs on every exit from the Try, including each Exit Sub taken on cancel, so
            ' the remote server manager is disposed there.
            sm.Dispose()
            sm = Nothing
            db = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Follows the same walk as the session state method, but the collector receives the
    ''' Application or VirtualDirectory object itself, so no configuration section is read. There is
    ''' no per-item Try: an exception from getGeneralProperties goes to the outer Catch and ends the
    ''' collection for the site.
    ''' </summary>
    Private Sub CollectVirdirGeneralData(ByVal selectedWebsiteID As String)
        Dim sm As ServerManager = Nothing
        Dim db As DataBase = Nothing
        Dim vgendata As Object = Nothing
        Dim websiteID As String = String.Empty
        Dim websiteName As String = String.Empty
        Dim virdirCount As Integer = 1
        Dim appCount As Integer = 1
        Dim webSiteCount As Integer = 0

        sm = ServerManager.OpenRemote(_serverName)
        Dim connection As Object = Nothing
        db = New DataBase
        Try
            Dim websiteCollection As SiteCollection = sm.Sites
            webSiteCount = websiteCollection.Count
            Dim app As Application
            Dim sitenum As Integer
            Dim virdir As VirtualDirectory
            For sitenum = 0 To webSiteCount - 1
                Dim currentSite As Site = sm.Sites(sitenum)
                websiteID = currentSite.Id
                websiteName = currentSite.Name
                ' Site Id, which is numeric, is compared as a string here too, and only the first
                ' match is processed.
                If selectedWebsiteID = websiteID Then
                    If db.OpenConnection(connection, _mdbPath) Then
                        If _IsApplicationLevel Then
                            For Each app In currentSite.Applications
                                'note:I'm not taking all directory at application level,Just first level virtual dir  alone
                                Dim appnum As Integer
                                ' As in the session state and ASP methods, this divides by
                                ' Count - 1; with three applications including the root, the
                                ' two stored ones report 50 and 100 percent.
                                appnum = currentSite.Applications.Count - 1
                                Dim virdpath As String = app.Path

                                If virdpath <> "/" Then
                                    virdpath = Mid(virdpath, InStrRev(virdpath, "/") + 1)
                                    Dim path As String = currentSite.Name & app.Path
                                    ' At application level the collector gets the Application with
                                    ' the fifth argument False. The virtual-directory branch
                                    ' passes the VirtualDirectory with True.
                                    vgendata = New dataCollector(app, _serverName, websiteName, websiteID, False, path, virdpath, False, False, True, False)
                                    vgendata.getGeneralProperties(connection)
                                    ' Integer / Integer yields a Double, so the reported
                                    ' percentage keeps its fraction.
                                    processStatusUpdater.OnProcessStatusUpdate("Processing '" & virdpath & "'", ((appCount / appnum) * 100))
                                    appCount = appCount + 1
                                    vgendata = Nothing
                                End If
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        IscancelVirCollection = True
                                        db.CloseConnection(connection)
                                        Exit Sub
                                    End If
                                End If
                            Next
                        Else
                            For Each app In currentSite.Applications       ''it collect complete list of virtual directory for all application
                                Dim VirDirenum As Integer
                                VirDirenum = app.VirtualDirectories.Count - 1
                                ' Reset for each application, so a directory's percentage is
                                ' relative to its own application's directory count.
                                virdirCount = 1
                                For Each virdir In app.VirtualDirectories
                                    Dim virdpath As String = virdir.Path
                                    If virdpath <> "/" Then
                                        virdpath = Mid(virdpath, InStrRev(virdpath, "/") + 1)
                                        ' As in the session state method, the stored path joins
                                        ' the site name and the directory path without the
                                        ' application path.
                                        Dim path As String = currentSite.Name & virdir.Path
                                        vgendata = New dataCollector(virdir, _serverName, websiteName, websiteID, True, path, virdpath, False, False, False, False)
                                        vgendata.getGeneralProperties(connection)
                                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & virdpath & "'", ((virdirCount / VirDirenum) * 100))

                                        virdirCount = virdirCount + 1
                                        vgendata = Nothing
                                    End If
                                    ' Same cancel protocol as the other methods: CancelProcess
                                    ' first, and the method returns only when isCanceled is then
                                    ' set.
                                    If processStatusUpdater.IsCancelRequested Then
                                        processStatusUpdater.CancelProcess()
                                        If isCanceled Then
                                            IscancelVirCollection = True
                                            db.CloseConnection(connection)
                                            Exit Sub
                                        End If
                                    End If
                                Next
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        IscancelVirCollection = True
                                        db.CloseConnection(connection)
                                        Exit Sub
                                    End If
                                End If
                            Next
                        End If
                        ' Closed here on a full walk; cancel paths close it before returning.
                        db.CloseConnection(connection)
                    End If
                    Exit For
                End If
            Next

        Catch ex As Exception
            ' Logged under "WebSites" with a fixed method name; the connection is closed here as
            ' well.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirdirGeneralData", ex.Message)
            db.CloseConnection(connection)
        Finally
            ' Disposed on every exit from the Try, including the cancel returns.
            sm.Dispose()
            sm = Nothing
            db = Nothing
        End Try
    End Sub


    ''' <summary>
    ''' Mirrors the session state method: it reads system.webServer/asp and calls getASPSettings. A
    ''' failure on one path is logged under "Common" with this method's name, and that path is
    ''' skipped.
    ''' </summary>
    Private Sub CollectVirDirASPSettingData(ByVal selectedWebsiteID As String)
        Dim sm As ServerManager = Nothing
        Dim config As Configuration = Nothing
        Dim section As ConfigurationSection = Nothing
        Dim aspSettingocl As Object = Nothing
        Dim connection As Object = Nothing
        Dim websiteID As String = String.Empty
        Dim websiteName As String = String.Empty
        Dim db As DataBase = Nothing
        Dim virDirCount As Integer = 1
        Dim appCount As Integer = 1
        Dim webSiteCount As Integer = 0
        sm = ServerManager.OpenRemote(_serverName)
        db = New DataBase
        Try
            Dim websiteCollection As SiteCollection = sm.Sites
            webSiteCount = websiteCollection.Count
            Dim app As Application
            Dim sitenum As Integer
            Dim virdir As VirtualDirectory
            For sitenum = 0 To webSiteCount - 1
                Dim currentSite As Site = sm.Sites(sitenum)
                websiteID = currentSite.Id
                websiteName = currentSite.Name

                If selectedWebsiteID = websiteID Then
                    If db.OpenConnection(connection, _mdbPath) Then
                        If _IsApplicationLevel Then
                            For Each app In currentSite.Applications
                                ' Recomputed on each pass, although the value never changes within
                                ' a site. As in the session state method, the root application is
                                ' excluded from the divisor.
                                Dim currentAppCount As Integer = currentSite.Applications.Count - 1
                                'note:I'm not taking all directory at application level,Just first level virtual dir alone
                                Dim virDpath As String = app.Path
                                ' The root application is skipped; other paths are cut to their
                                ' last segment for display and storage.
                                If virDpath <> "/" Then
                                    virDpath = Mid(virDpath, InStrRev(virDpath, "/") + 1)
                                    Dim path As String = currentSite.Name & app.Path
                                    config = sm.GetWebConfiguration(path)
                                    Try
                                        section = config.GetSection("system.webServer/asp")
                                        ' Here the eighth argument is False, where the session
                                        ' state call passes True; the other arguments match that
                                        ' call.
                                        aspSettingocl = New dataCollector(section, _serverName, websiteName, websiteID, False, path, virDpath, False, False, True, False)
                                        aspSettingocl.getASPSettings(connection)
                                        ' Fractional percentage, because VB's / on Integers
                                        ' returns a Double.
                                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & virDpath & "'", ((appCount / currentAppCount) * 100))
                                        appCount = appCount + 1
                                        aspSettingocl = Nothing
                                    Catch ex As Exception
                                        ' Here an exception can also come from GetSection, so a
                                        ' path without a readable asp section is skipped without
                                        ' advancing appCount.
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
                                        section = Nothing
                                    End Try

                                End If
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        IscancelVirCollection = True
                                        db.CloseConnection(connection)
                                        Exit Sub
                                    End If
                                End If
                            Next
                        Else
                            For Each app In currentSite.Applications       ''it collect complete list of virtual directory for all application
                                Dim VirDirenum As Integer
                                ' One less than the directory count, because the "/" directory of
                                ' each application is skipped below.
                                VirDirenum = app.VirtualDirectories.Count - 1
                                virDirCount = 1
                                For Each virdir In app.VirtualDirectories
                                    Dim virDpath As String = virdir.Path
                                    Dim path As String
                                    If virDpath <> "/" Then
                                        ' The last path segment is the name shown in the progress
                                        ' message and passed to the collector.
                                        virDpath = Mid(virDpath, InStrRev(virDpath, "/") + 1)
                                        path = currentSite.Name & virdir.Path
                                        ' Application-qualified configuration path, built as in
                                        ' the session state method; the stored path above omits
                                        ' the application.
                                        config = sm.GetWebConfiguration(currentSite.Name & app.Path.TrimEnd("/"c) & virdir.Path)
                                        Try
                                            section = config.GetSection("system.webServer/asp")
                                            ' The arguments match the session state
                                            ' virtual-directory call except the eighth, which is
                                            ' False here.
                                            aspSettingocl = New dataCollector(section, _serverName, websiteName, websiteID, True, path, virDpath, False, False, False, False)
                                            aspSettingocl.getASPSettings(connection)
                                            processStatusUpdater.OnProcessStatusUpdate("Processing '" & virDpath & "'", ((virDirCount / VirDirenum) * 100))
                                            virDirCount = virDirCount + 1
                                            aspSettingocl = Nothing
                                        Catch ex As Exception
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
                                            section = Nothing
                                        End Try

                                    End If
                                    ' Cancellation is polled after each directory, including the
                                    ' skipped "/" one.
                                    If processStatusUpdater.IsCancelRequested Then
                                        processStatusUpdater.CancelProcess()
                                        If isCanceled Then
                                            IscancelVirCollection = True
                                            db.CloseConnection(connection)
                                            Exit Sub
                                        End If
                                    End If
                                Next
                                ' Also polled after each application, which covers applications
                                ' with no virtual directories.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        IscancelVirCollection = True
                                        db.CloseConnection(connection)
                                        Exit Sub
                                    End If
                                End If
                            Next
                        End If
                        ' Closed after a complete walk; the cancel paths have already closed it
                        ' before returning.
                        db.CloseConnection(connection)
                    End If
                    ' Stops after the matching site even if the connection failed to open.
                    Exit For
                End If
            Next
        Catch ex As Exception
            ' Failures outside the per-item Try end the ASP collection for the site after logging.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirASPSettingData", ex.Message)
            db.CloseConnection(connection)
        Finally
            config = Nothing
            section = Nothing
            ' The remote server manager is disposed in Finally on every exit, including the cancel
            ' returns.
            sm.Dispose()
            sm = Nothing
            db = Nothing
        End Try
    End Sub
#End Region
End Class

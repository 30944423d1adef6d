' Gathers ASP.NET configuration for the virtual directories of one IIS website and passes it to
' the report database, one configuration section per method: globalization, profile, trust,
' appSettings and connectionStrings. Each method opens a ServerManager on the server in
' _serverName, finds the site whose Id equals the given ID, opens the database at _mdbPath, and
' walks every application and each of its virtual directories except the root one. For each
' directory it loads the web configuration at that directory, takes the one section, and hands it
' to a new dataCollector along with the open connection. Progress goes to processStatusUpdater per
' application, and a cancel request ends the method early after closing the connection and setting
' IscancelVirCollection. Errors are logged, not thrown, and the ServerManager is disposed on every
' exit from the Try block.
Imports System.Drawing.Drawing2D
Imports System.Resources


Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Application.Excel

Imports Pelvera.ReportViewer.Manager

Imports Microsoft.Web.Administration


Imports Pelvera.ARKIIS.Common
Imports Pelvera.ARKIIS.Reporting


Partial Public Class WebSites
    Inherits System.Windows.Forms.Form
    Implements IToolBarUpdate
    Implements IWebSitesInfo
    Implements IFavoriteGroupsInfo

#Region "Private Constants and Variables"

#End Region

#Region "Property Declarations"

#End Region

    ''' <summary>
    ''' Collects globalization settings of the virtual directories of the selected website
    ''' </summary>
    Private Sub CollectVirDirGlobalizationData(ByVal selectedWebsiteID As String)

        Dim objServerManager As ServerManager = Nothing
        Dim webConfig As Configuration = Nothing
        Dim wsDataCollector As ConfigurationSection = Nothing
        Dim wsCount As Integer
        ' Declared As Object, so the get...Properties call made on it below is bound by name at
        ' run time rather than checked at compile time.
        Dim objDataCollector As Object = Nothing
        Dim webSiteID As String = String.Empty
        Dim webSiteName As String = String.Empty
        Dim oConnection As Object = Nothing
        Dim count As Integer
        Dim objDB As DataBase = Nothing

        'initialize variables
        objServerManager = ServerManager.OpenRemote(_serverName)
        objDB = New DataBase()

        ' ServerManager.OpenRemote runs before this Try, so a failure to reach the server is not
        ' logged here and goes to the caller, and the Finally block is not entered in that case.
        Try
            ' This value is replaced before it is used, because count restarts at 1 for every
            ' application below.
            count = 1

            ' The site count is read once, and sites are visited by index in the order
            ' ServerManager lists them.
            Dim numOfSites As Integer = objServerManager.Sites.Count
            For wsCount = 0 To numOfSites - 1  'for each website
                Dim webSite As Site

                webSite = objServerManager.Sites(wsCount)
                webSiteID = webSite.Id
                webSiteName = webSite.Name


                ' Only the first site whose Id matches is processed, because the Return at the end
                ' of this block stops the scan. If no site matches, the loop ends without opening
                ' the database.
                If selectedWebsiteID = webSiteID Then

                    ''Open report file to add data
                    If objDB.OpenConnection(oConnection, _mdbPath) Then

                        Dim app As Microsoft.Web.Administration.Application
                        Dim virDir As Microsoft.Web.Administration.VirtualDirectory
                        Dim numOfApplications As Integer
                        ' Progress is tracked per application, so the bar starts again from the
                        ' beginning for each one.
                        For Each app In webSite.Applications

                            ' The root directory "/" is counted here but never reported, so the
                            ' divisor leaves it out. For example, with "/", "/images" and
                            ' "/scripts", the value is 2, and the reports show 1/2*100 = 50 and
                            ' then 2/2*100 = 100.
                            numOfApplications = (app.VirtualDirectories.Count - 1)
                            count = 1

                            ' The cancel check below runs for every directory, the skipped root
                            ' included.
                            For Each virDir In app.VirtualDirectories
                                Dim Path As String = virDir.Path

                                ' The application's own root directory, whose path is "/", is not
                                ' collected. Only the directories below it are.
                                If Path <> "/" Then


                                    ' InStrRev finds the last slash, and Mid keeps what follows
                                    ' it. For "/images/icons" the slash is at position 8, so Path
                                    ' becomes "icons". For "/images" it becomes "images".
                                    Path = Mid(Path, InStrRev(Path, "/") + 1)
                                    ' The site name followed by the virtual directory path is
                                    ' passed to the collector as the directory's identity, e.g.
                                    ' "Default Web Site" + "/images". The configuration is read
                                    ' with the application path (empty for the root application)
                                    ' between them, as the directory's path is relative to it.
                                    Dim pathForDirectory As String = webSite.Name + virDir.Path

                                    ' For a site "Shop", application "/app" and directory
                                    ' "/images", this reads "Shop/app/images".
                                    webConfig = objServerManager.GetWebConfiguration(webSite.Name + app.Path.TrimEnd("/"c) + virDir.Path)

                                    wsDataCollector = webConfig.GetSection("system.web/globalization")
                                    ' The collector gets the section, the server, the site name
                                    ' and Id, the full directory identity and the short name. The
                                    ' Boolean flags are the same in all five methods here.
                                    objDataCollector = New dataCollector(wsDataCollector, _serverName, webSiteName, webSiteID, True, pathForDirectory, Path, True, False, False, False)
                                    ' The open connection is passed in, so every directory of the
                                    ' site shares one database connection.
                                    objDataCollector.getGlobalizationProperties(oConnection)
                                    'ProcessStatus update
                                    processStatusUpdater.OnProcessStatusUpdate("Processing '" & Path & "'", count / numOfApplications * 100)
                                    ' count only advances for directories that were reported,
                                    ' which keeps it in step with numOfApplications.
                                    count = count + 1
                                    ' A new collector is built for each directory, and the
                                    ' reference is dropped once its section has been handled.
                                    objDataCollector = Nothing
                                End If

                                If processStatusUpdater.IsCancelRequested Then
                                    ' The request is passed to CancelProcess first. The method
                                    ' only stops if isCanceled is set afterward. Otherwise it
                                    ' carries on with the next directory.
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        ' This flag records that the virtual-directory collection
                                        ' stopped before it was complete.
                                        IscancelVirCollection = True
                                        objDB.CloseConnection(oConnection)
                                        ' Returning from inside Try still runs the Finally block,
                                        ' so the ServerManager is disposed on this path too.
                                        Return
                                    End If
                                End If

                            Next
                            ' A second check after each application catches a request that arrived
                            ' while its last directory was being processed.
                            If processStatusUpdater.IsCancelRequested Then
                                processStatusUpdater.CancelProcess()
                                If isCanceled Then
                                    IscancelVirCollection = True
                                    objDB.CloseConnection(oConnection)
                                    Return
                                End If
                            End If
                        Next

                        'Close report file connection
                        objDB.CloseConnection(oConnection)
                    End If
                    ' Returns whether or not OpenConnection succeeded. If it failed, nothing is
                    ' collected for the site.
                    Return
                End If

            Next

        Catch ex As Exception
            ' Only the class name, the method name and the message are logged, and the exception
            ' is not passed on. Any directories and applications after the failing one are not
            ' processed.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirGlobalizationData", ex.Message)
            ' Closes the report connection so it is not left open after the failure.
            objDB.CloseConnection(oConnection)

        Finally
            ' Clearing these locals lets the configuration objects go out of use before the
            ' ServerManager that produced them is disposed.
            webConfig = Nothing
            wsDataCollector = Nothing

            'The ServerManager class creates ApplicationHostWritableAdminManager class that holds a lock on configuration files. Since we no longer need a lock, set this object to null.
            If objServerManager IsNot Nothing Then objServerManager.Dispose()
            objServerManager = Nothing
            ' DataBase itself is not disposed. Only the connection it opened is closed, on each
            ' path that opened it.
            objDB = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' Collects profile settings of the virtual directories of the selected website
    ''' </summary>
    Private Sub CollectVirDirProfileData(ByVal selectedWebsiteID As String)

        Dim objServerManager As ServerManager = Nothing
        Dim webConfig As Configuration = Nothing
        Dim wsDataCollector As ConfigurationSection = Nothing
        Dim wsCount As Integer
        ' As in the globalization method, this is late bound, so getProfileProperties is resolved
        ' by name at run time.
        Dim objDataCollector As Object = Nothing
        Dim webSiteID As String
        Dim webSiteName As String = String.Empty
        webSiteID = String.Empty
        Dim oConnection As Object = Nothing
        Dim count As Integer
        Dim objDB As DataBase = Nothing

        'initialize variables
        objServerManager = ServerManager.OpenRemote(_serverName)
        objDB = New DataBase()

        Try
            count = 1

            Dim numOfSites As Integer = objServerManager.Sites.Count
            For wsCount = 0 To numOfSites - 1  'for each website
                Dim webSite As Site

                webSite = objServerManager.Sites(wsCount)
                webSiteID = webSite.Id
                webSiteName = webSite.Name


                ' A non-matching site is skipped without touching the database. Only the matching
                ' site's applications are walked.
                If selectedWebsiteID = webSiteID Then

                    ''Open report file to add data
                    If objDB.OpenConnection(oConnection, _mdbPath) Then

                        Dim app As Microsoft.Web.Administration.Application
                        Dim virDir As Microsoft.Web.Administration.VirtualDirectory
                        Dim numOfApplications As Integer
                        For Each app In webSite.Applications

                            ' With only "/" and "/members" in an application, this is 1, and the
                            ' single report shows 1/1*100 = 100.
                            numOfApplications = (app.VirtualDirectories.Count - 1)
                            count = 1

                            For Each virDir In app.VirtualDirectories
                                Dim Path As String = virDir.Path

                                If Path <> "/" Then


                                    ' For "/members/data" InStrRev returns 9, so Mid from 10 gives
                                    ' "data", which is used in the progress text.
                                    Path = Mid(Path, InStrRev(Path, "/") + 1)
                                    Dim pathForDirectory As String = webSite.Name + virDir.Path

                                    ' The application path has its trailing slash trimmed. The
                                    ' root application "/" then adds nothing between the site name
                                    ' and the directory path.
                                    webConfig = objServerManager.GetWebConfiguration(webSite.Name + app.Path.TrimEnd("/"c) + virDir.Path)

                                    ' Reads the profile section in effect at this directory,
                                    ' including values inherited from higher levels.
                                    wsDataCollector = webConfig.GetSection("system.web/profile")
                                    objDataCollector = New dataCollector(wsDataCollector, _serverName, webSiteName, webSiteID, True, pathForDirectory, Path, True, False, False, False)
                                    ' Same collector setup as the other methods. Only this call
                                    ' and the section name differ.
                                    objDataCollector.getProfileProperties(oConnection)
                                    'ProcessStatus update
                                    processStatusUpdater.OnProcessStatusUpdate("Processing '" & Path & "'", count / numOfApplications * 100)
                                    count = count + 1
                                    objDataCollector = Nothing
                                End If

                                ' Cancel handling is identical in all five methods. Each closes
                                ' the connection before returning.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        IscancelVirCollection = True
                                        objDB.CloseConnection(oConnection)
                                        Return
                                    End If
                                End If

                            Next
                            If processStatusUpdater.IsCancelRequested Then
                                processStatusUpdater.CancelProcess()
                                If isCanceled Then
                                    IscancelVirCollection = True
                                    objDB.CloseConnection(oConnection)
                                    Return
                                End If
                            End If
                        Next

                        'Close report file connection
                        objDB.CloseConnection(oConnection)
                    End If
                    ' Ends the method after the selected site, leaving any later sites unvisited.
                    Return
                End If
            Next

        Catch ex As Exception
            ' The method name in the log entry identifies which section's collection failed.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirProfileData", ex.Message)
            objDB.CloseConnection(oConnection)

        Finally
            webConfig = Nothing
            wsDataCollector = Nothing

            'The ServerManager class creates ApplicationHostWritableAdminManager class that holds a lock on configuration files. Since we no longer need a lock, set this object to null.
            If objServerManager IsNot Nothing Then objServerManager.Dispose()
            objServerManager = Nothing
            objDB = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' collect Trust data.
    ''' </summary>
    Private Sub CollectVirDirTrustData(ByVal selectedWebsiteID As String)

        Dim objServerManager As ServerManager = Nothing
        Dim webConfig As Configuration = Nothing
        Dim wsDataCollector As ConfigurationSection = Nothing
        Dim wsCount As Integer
        Dim objDataCollector As Object = Nothing
        Dim webSiteID As String
        Dim webSiteName As String = String.Empty
        webSiteID = String.Empty
        Dim oConnection As Object = Nothing
        Dim count As Integer
        Dim objDB As DataBase = Nothing

        'initialize variables
        objServerManager = ServerManager.OpenRemote(_serverName)
        objDB = New DataBase()

        Try
            count = 1

            ' Sites are matched by Id, not by name, so a renamed site is still found.
            Dim numOfSites As Integer = objServerManager.Sites.Count
            For wsCount = 0 To numOfSites - 1  'for each website
                Dim webSite As Site

                webSite = objServerManager.Sites(wsCount)
                webSiteID = webSite.Id
                webSiteName = webSite.Name


                If selectedWebsiteID = webSiteID Then

                    ''Open report file to add data
                    If objDB.OpenConnection(oConnection, _mdbPath) Then

                        Dim app As Microsoft.Web.Administration.Application
                        Dim virDir As Microsoft.Web.Administration.VirtualDirectory
                        Dim numOfApplications As Integer
                        For Each app In webSite.Applications

                            ' The divisor excludes the root directory, which is never reported, so
                            ' the last reported directory reaches 100 percent.
                            numOfApplications = (app.VirtualDirectories.Count - 1)
                            count = 1

                            For Each virDir In app.VirtualDirectories
                                Dim Path As String = virDir.Path

                                If Path <> "/" Then


                                    ' Path now holds only the last segment, while pathForDirectory
                                    ' keeps the full site-relative identity.
                                    Path = Mid(Path, InStrRev(Path, "/") + 1)
                                    Dim pathForDirectory As String = webSite.Name + virDir.Path

                                    ' Each directory gets its own Configuration object from the
                                    ' same ServerManager.
                                    webConfig = objServerManager.GetWebConfiguration(webSite.Name + app.Path.TrimEnd("/"c) + virDir.Path)

                                    ' Reads the trust section, which is the only difference from
                                    ' the other methods besides the collector call.
                                    wsDataCollector = webConfig.GetSection("system.web/trust")
                                    objDataCollector = New dataCollector(wsDataCollector, _serverName, webSiteName, webSiteID, True, pathForDirectory, Path, True, False, False, False)
                                    ' The trust values for this directory are given the shared
                                    ' open connection.
                                    objDataCollector.getTrustProperties(oConnection)
                                    'ProcessStatus update
                                    processStatusUpdater.OnProcessStatusUpdate("Processing '" & Path & "'", count / numOfApplications * 100)
                                    count = count + 1
                                    objDataCollector = Nothing
                                End If

                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        IscancelVirCollection = True
                                        objDB.CloseConnection(oConnection)
                                        Return
                                    End If
                                End If

                            Next

                            ' The check after the application loop repeats the one inside it, so a
                            ' request is noticed at either level.
                            If processStatusUpdater.IsCancelRequested Then
                                processStatusUpdater.CancelProcess()
                                If isCanceled Then
                                    IscancelVirCollection = True
                                    objDB.CloseConnection(oConnection)
                                    Return
                                End If
                            End If

                        Next

                        'Close report file connection
                        objDB.CloseConnection(oConnection)
                    End If
                    Return
                End If
            Next

        Catch ex As Exception
            ' Logged with this method's name, and not rethrown, so the caller continues as if
            ' collection had ended.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirTrustData", ex.Message)
            objDB.CloseConnection(oConnection)

        Finally
            webConfig = Nothing
            wsDataCollector = Nothing

            'The ServerManager class creates ApplicationHostWritableAdminManager class that holds a lock on configuration files. Since we no longer need a lock, set this object to null.
            If objServerManager IsNot Nothing Then objServerManager.Dispose()
            objServerManager = Nothing
            objDB = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' collect ApplicationSetting data.
    ''' </summary>
    Private Sub CollectVirDirApplicationSetting(ByVal selectedWebsiteID As String)

        Dim objServerManager As ServerManager = Nothing
        Dim webConfig As Configuration = Nothing
        Dim wsDataCollector As ConfigurationSection = Nothing
        Dim wsCount As Integer
        Dim objDataCollector As Object = Nothing
        Dim webSiteID As String
        Dim webSiteName As String = String.Empty
        webSiteID = String.Empty
        Dim oConnection As Object = Nothing
        Dim count As Integer
        Dim objDB As DataBase = Nothing

        'initialize variables
        objServerManager = ServerManager.OpenRemote(_serverName)
        objDB = New DataBase()

        Try
            count = 1

            Dim numOfSites As Integer = objServerManager.Sites.Count
            For wsCount = 0 To numOfSites - 1  'for each website
                Dim webSite As Site

                webSite = objServerManager.Sites(wsCount)
                webSiteID = webSite.Id
                webSiteName = webSite.Name


                If selectedWebsiteID = webSiteID Then

                    ''Open report file to add data
                    If objDB.OpenConnection(oConnection, _mdbPath) Then

                        Dim app As Microsoft.Web.Administration.Application
                        Dim virDir As Microsoft.Web.Administration.VirtualDirectory
                        Dim numOfApplications As Integer
                        For Each app In webSite.Applications

                            ' Recomputed for each application, because directory counts differ
                            ' from one application to the next.
                            numOfApplications = (app.VirtualDirectories.Count - 1)
                            count = 1

                            For Each virDir In app.VirtualDirectories
                                Dim Path As String = virDir.Path

                                If Path <> "/" Then


                                    ' A path with no slash left after the first segment still
                                    ' works. "/docs" yields "docs".
                                    Path = Mid(Path, InStrRev(Path, "/") + 1)
                                    Dim pathForDirectory As String = webSite.Name + virDir.Path

                                    ' Configuration is read at the directory's own location, so
                                    ' appSettings defined in a web.config there or above are
                                    ' included.
                                    webConfig = objServerManager.GetWebConfiguration(webSite.Name + app.Path.TrimEnd("/"c) + virDir.Path)

                                    ' Uses the top-level appSettings section rather than a
                                    ' system.web subsection.
                                    wsDataCollector = webConfig.GetSection("appSettings")
                                    objDataCollector = New dataCollector(wsDataCollector, _serverName, webSiteName, webSiteID, True, pathForDirectory, Path, True, False, False, False)
                                    ' Application settings for the directory are handed over
                                    ' through the open connection.
                                    objDataCollector.getApplicationSettingProperties(oConnection)
                                    'ProcessStatus update
                                    processStatusUpdater.OnProcessStatusUpdate("Processing '" & Path & "'", count / numOfApplications * 100)
                                    count = count + 1
                                    objDataCollector = Nothing
                                End If

                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        IscancelVirCollection = True
                                        objDB.CloseConnection(oConnection)
                                        Return
                                    End If
                                End If

                            Next

                            ' After each application, a pending cancel request is honored before
                            ' the next application starts.
                            If processStatusUpdater.IsCancelRequested Then
                                processStatusUpdater.CancelProcess()
                                If isCanceled Then
                                    IscancelVirCollection = True
                                    objDB.CloseConnection(oConnection)
                                    Return
                                End If
                            End If

                        Next


                        'Close report file connection
                        objDB.CloseConnection(oConnection)
                    End If
                    ' Reached once the matched site's applications are all done or the connection
                    ' could not be opened.
                    Return
                End If
            Next

        Catch ex As Exception
            ' Any failure in one directory ends the whole collection for the site, after logging.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirApplicationSetting", ex.Message)
            objDB.CloseConnection(oConnection)

        Finally
            webConfig = Nothing
            wsDataCollector = Nothing

            'The ServerManager class creates ApplicationHostWritableAdminManager class that holds a lock on configuration files. Since we no longer need a lock, set this object to null.
            If objServerManager IsNot Nothing Then objServerManager.Dispose()
            objServerManager = Nothing
            objDB = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' collect ConnectionStrings data.
    ''' </summary>
    Private Sub CollectVirDirConnectionStringsData(ByVal selectedWebsiteID As String)

        Dim objServerManager As ServerManager = Nothing
        Dim webConfig As Configuration = Nothing
        Dim wsDataCollector As ConfigurationSection = Nothing
        Dim wsCount As Integer
        Dim objDataCollector As Object = Nothing
        Dim webSiteID As String
        Dim webSiteName As String = String.Empty
        webSiteID = String.Empty
        Dim oConnection As Object = Nothing
        Dim count As Integer
        Dim objDB As DataBase = Nothing

        'initialize variables
        objServerManager = ServerManager.OpenRemote(_serverName)
        objDB = New DataBase()

        Try
            count = 1

            Dim numOfSites As Integer = objServerManager.Sites.Count
            For wsCount = 0 To numOfSites - 1  'for each website
                Dim webSite As Site

                webSite = objServerManager.Sites(wsCount)
                webSiteID = webSite.Id
                webSiteName = webSite.Name


                If selectedWebsiteID = webSiteID Then

                    ''Open report file to add data
                    If objDB.OpenConnection(oConnection, _mdbPath) Then

                        Dim app As Microsoft.Web.Administration.Application
                        Dim virDir As Microsoft.Web.Administration.VirtualDirectory
                        Dim numOfApplications As Integer
                        For Each app In webSite.Applications

                            ' For example, an application with "/", "/a", "/b" and "/c" gives 3,
                            ' so the reports show 33.3, 66.7 and 100 percent.
                            numOfApplications = (app.VirtualDirectories.Count - 1)
                            count = 1

                            For Each virDir In app.VirtualDirectories
                                Dim Path As String = virDir.Path

                                If Path <> "/" Then


                                    ' Only the last segment is kept for display, so "/a/b" and
                                    ' "/c/b" both show as "b".
                                    Path = Mid(Path, InStrRev(Path, "/") + 1)
                                    Dim pathForDirectory As String = webSite.Name + virDir.Path

                                    ' Directories are addressed through their application, so a
                                    ' directory in application "/api" is read at site + "/api" +
                                    ' its path.
                                    webConfig = objServerManager.GetWebConfiguration(webSite.Name + app.Path.TrimEnd("/"c) + virDir.Path)

                                    ' Reads the connectionStrings section, a top-level section
                                    ' like appSettings.
                                    wsDataCollector = webConfig.GetSection("connectionStrings")
                                    objDataCollector = New dataCollector(wsDataCollector, _serverName, webSiteName, webSiteID, True, pathForDirectory, Path, True, False, False, False)
                                    ' Connection string entries for the directory are handed to
                                    ' the collector with the open report connection.
                                    objDataCollector.getConnectionStringsProperties(oConnection)
                                    'ProcessStatus update
                                    processStatusUpdater.OnProcessStatusUpdate("Processing '" & Path & "'", count / numOfApplications * 100)
                                    count = count + 1
                                    objDataCollector = Nothing
                                End If

                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        IscancelVirCollection = True
                                        objDB.CloseConnection(oConnection)
                                        Return
                                    End If
                                End If

                            Next

                            ' As in the other methods, a cancel is only honored if isCanceled is
                            ' set after CancelProcess.
                            If processStatusUpdater.IsCancelRequested Then
                                processStatusUpdater.CancelProcess()
                                If isCanceled Then
                                    IscancelVirCollection = True
                                    objDB.CloseConnection(oConnection)
                                    Return
                                End If
                            End If
                        Next

                        'Close report file connection
                        objDB.CloseConnection(oConnection)
                    End If
                    Return
                End If
            Next

        Catch ex As Exception
            ' The entry names this method, so failures in connection-string collection can be told
            ' apart from the other sections.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirConnectionStringsData", ex.Message)
            ' Closes the report connection on failure, as every exit path that opened it does.
            objDB.CloseConnection(oConnection)

        Finally
            webConfig = Nothing
            wsDataCollector = Nothing

            'The ServerManager class creates ApplicationHostWritableAdminManager class that holds a lock on configuration files. Since we no longer need a lock, set this object to null.
            If objServerManager IsNot Nothing Then objServerManager.Dispose()
            objServerManager = Nothing
            objDB = Nothing

        End Try

    End Sub
End Class

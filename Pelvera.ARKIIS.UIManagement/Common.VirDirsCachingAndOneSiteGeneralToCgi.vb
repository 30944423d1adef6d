' Reads IIS configuration from a remote server through Microsoft.Web.Administration and stores it
' through dataCollector objects into the database at _mdbPath. Each method opens its own
' ServerManager with OpenRemote(_serverName) and its own DataBase connection, then finds one site.
' It hands that site, or one of its configuration sections, to a dataCollector together with the
' open connection. After that it reports progress through processStatusUpdater and checks for
' cancellation. A cancellation sets one flag, chosen by ISPowerExport, comparison-report mode or
' _isgroupNameSelected. Progress for the per-site methods is read from the class fields
' CountSelectedSite and SiteCountForSelectedSite rather than computed here.
Imports Microsoft.Web.Administration
Imports Pelvera.ARKIIS.Common
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKIIS.Reporting

Partial Public Class Common
    Implements IDisposable, ISchedule, ICustomReports

#Region "Constructors and Declarations"

#End Region

#Region "Collect Virtual Directory Data"

    ''' <summary>
    ''' Finds the site whose Id, as a string, equals selectedWebsiteID and reads its
    ''' system.webServer/caching section. There are two modes. When _IsApplicationLevel is set, it
    ''' reads the section once per application. Otherwise it reads the section for every virtual
    ''' directory of every application. Root paths ("/") are skipped in both modes. Only the first
    ''' matching site is processed, because the method returns as soon as it has handled it.
    ''' </summary>
    Private Sub CollectVirDirCatchingData(ByVal selectedWebsiteID As String)
        Dim objServerManager As ServerManager = Nothing
        Dim config As Configuration = Nothing
        Dim SiteCount As Integer
        Dim VirtualDirectoryCount As Integer
        Dim TotalVirtualDirectories As Integer
        Dim configSection As ConfigurationSection = Nothing
        Dim AppCount As Integer
        Dim count As Integer
        Dim WebsiteID As String = String.Empty
        Dim WebsiteName As String = String.Empty
        Dim conn As Object = Nothing
        Dim objDataBase As DataBase = Nothing
        Dim objDataCollector As Object = Nothing
        ' The manager and the DataBase are created before the Try. A failure to reach the remote
        ' server therefore propagates to the caller instead of being logged, and the Finally block
        ' never runs for it.
        objServerManager = ServerManager.OpenRemote(_serverName)
        objDataBase = New DataBase()
        Try
            VirtualDirectoryCount = 1
            count = 1
            SiteCount = objServerManager.Sites.Count
            ' The loop variables are declared once and shared by both the application-level branch
            ' and the virtual-directory branch.
            Dim app As Microsoft.Web.Administration.Application
            Dim v_dir As VirtualDirectory
            For siteIndex As Integer = 0 To SiteCount - 1
                Dim site As Site = objServerManager.Sites.Item(siteIndex)
                WebsiteID = site.Id
                WebsiteName = site.Name

                ' site.Id is converted to a string for this comparison, so selectedWebsiteID must
                ' be in its plain decimal form, such as "1". A padded value such as "01" never
                ' matches.
                If selectedWebsiteID = WebsiteID Then
                    ' If the connection cannot be opened, nothing is collected or logged, and
                    ' control reaches the Return below the If.
                    If objDataBase.OpenConnection(conn, _mdbPath) Then
                        If _IsApplicationLevel Then
                            For Each app In site.Applications
                                ' This is recomputed on every pass but always gives the same value
                                ' for the site.
                                AppCount = site.Applications.Count - 1
                                Dim strVirtualDirPath As String = app.Path
                                If strVirtualDirPath <> "/" Then
                                    ' Keeps only the last path segment as a display name. For
                                    ' "/shop/api", InStrRev returns 6, so Mid starts at 7 and
                                    ' gives "api".
                                    strVirtualDirPath = Mid(strVirtualDirPath, InStrRev(strVirtualDirPath, "/") + 1)
                                    ' Site name plus application path, for example "Default Web
                                    ' Site" & "/shop" gives "Default Web Site/shop". This is the
                                    ' configuration path form that GetWebConfiguration accepts.
                                    ' The same string is also passed to the collector as its
                                    ' identifier.
                                    Dim AppName As String = site.Name & app.Path
                                    config = objServerManager.GetWebConfiguration(AppName)
                                    Try
                                        configSection = config.GetSection("system.webServer/caching")
                                        ' Differs from the virtual-directory call below only in
                                        ' the fifth argument (False here, True there) and the
                                        ' tenth argument (True here, False there).
                                        objDataCollector = New dataCollector(configSection, _serverName, WebsiteName, WebsiteID, False, AppName, strVirtualDirPath, False, False, True, False)
                                        objDataCollector.getCachingProperties(conn)
                                        ' The percentage is count / AppCount * 100, and AppCount
                                        ' leaves out the root application, which is skipped. For
                                        ' example, with three applications, the first non-root one
                                        ' reports 1 / 2 * 100 = 50. A failed read does not
                                        ' advance count.
                                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & strVirtualDirPath & "'", (count / AppCount) * 100)
                                        count = count + 1
                                        objDataCollector = Nothing
                                    Catch ex As Exception
                                        ' A failure for one application is logged, and the loop
                                        ' goes on to the next application.
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
                                        configSection = Nothing
                                    End Try
                                End If
                                ' Cancellation is checked after every application, including the
                                ' skipped root and any failed ones. CancelProcess is always
                                ' called, but the method stops only when isCanceled is then true.
                                ' It closes the connection itself because the outer Finally does
                                ' not.
                                If (processStatusUpdater.IsCancelRequested) Then
                                    processStatusUpdater.CancelProcess()
                                    If (isCanceled) Then
                                        IscancelVirCollection = True
                                        objDataBase.CloseConnection(conn)
                                        Exit Sub
                                    End If
                                End If
                            Next
                            ' Application-level mode ends here and never reaches the
                            ' per-virtual-directory branch.
                            objDataBase.CloseConnection(conn)
                            Return
                        End If

                        For Each app In site.Applications
                            ' The root directory is left out of this total. For an application
                            ' with "/", "/img" and "/docs" the total is 2, so "/img" reports 50
                            ' and "/docs" reports 100.
                            TotalVirtualDirectories = app.VirtualDirectories.Count - 1
                            VirtualDirectoryCount = 1
                            For Each v_dir In app.VirtualDirectories

                                Dim strVirtualDirPath As String = v_dir.Path
                                If strVirtualDirPath <> "/" Then
                                    strVirtualDirPath = Mid(strVirtualDirPath, InStrRev(strVirtualDirPath, "/") + 1)
                                    ' This identifier omits the application path. It differs from
                                    ' the configuration path built on the next line whenever the
                                    ' application is not the site root.
                                    Dim AppName As String = site.Name & v_dir.Path
                                    ' Builds site name, application path without its trailing
                                    ' slash, and directory path. Site "S", application "/shop" and
                                    ' directory "/img" give "S/shop/img". For the root
                                    ' application, "/" is trimmed to "", which gives "S/img".
                                    config = objServerManager.GetWebConfiguration(site.Name & app.Path.TrimEnd("/"c) & v_dir.Path)
                                    Try
                                        configSection = config.GetSection("system.webServer/caching")
                                        objDataCollector = New dataCollector(configSection, _serverName, WebsiteName, WebsiteID, True, AppName, strVirtualDirPath, False, False, False, False)
                                        objDataCollector.getCachingProperties(conn)
                                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & strVirtualDirPath & "'", (VirtualDirectoryCount / TotalVirtualDirectories) * 100)
                                        ' This counter is reset to 1 for each application, and
                                        ' it only advances when a directory's section was read
                                        ' without error.
                                        VirtualDirectoryCount = VirtualDirectoryCount + 1
                                        objDataCollector = Nothing
                                    Catch ex As Exception
                                        ' A failure for one directory is logged, and the loop
                                        ' continues with the next directory in the same
                                        ' application.
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
                                        configSection = Nothing
                                    End Try
                                End If
                                ' Cancellation is checked after every virtual directory, whether
                                ' or not it was processed.
                                If (processStatusUpdater.IsCancelRequested) Then
                                    processStatusUpdater.CancelProcess()
                                    If (isCanceled) Then
                                        IscancelVirCollection = True
                                        objDataBase.CloseConnection(conn)
                                        Exit Sub
                                    End If
                                End If
                            Next
                            ' This second check runs after each application. It catches a cancel
                            ' request that arrives once an application's last directory is done.
                            If (processStatusUpdater.IsCancelRequested) Then
                                processStatusUpdater.CancelProcess()
                                If (isCanceled) Then
                                    IscancelVirCollection = True
                                    objDataBase.CloseConnection(conn)
                                    Exit Sub
                                End If
                            End If
                        Next
                        ' Closed only after every application of the matched site has been walked.
                        objDataBase.CloseConnection(conn)
                    End If
                    ' Returns after the matched site, whether or not the connection opened, so
                    ' later sites are never scanned.
                    Return
                End If
            Next
        Catch ex As Exception
            ' Only failures outside the inner per-item handlers reach this point. The connection
            ' is closed here because the normal paths close it themselves and the Finally block
            ' does not.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirCatchingData", ex.Message)
            objDataBase.CloseConnection(conn)
        Finally
            config = Nothing
            configSection = Nothing
            ' The Finally block disposes the remote manager on every exit that got past
            ' OpenRemote, including the Exit Sub paths taken on cancellation.
            objServerManager.Dispose()
            objServerManager = Nothing
            objDataBase = Nothing
        End Try
    End Sub

#End Region

#Region "Collect Web Site General Properties"

    ''' <summary>
    ''' Looks up a site by name and has a dataCollector store its general properties.
    ''' isComparisonReports is passed to the collector as its last argument. It also decides which
    ''' cancel flag is set.
    ''' </summary>
    Public Sub CollectWebSitesGeneralData(ByVal selectedWebSite As String, Optional ByVal isComparisonReports As Boolean = False)
        Dim objServerManager As ServerManager = Nothing
        Dim conn As Object = Nothing
        Dim objDataBase As DataBase = Nothing
        Dim objDataCollector As dataCollector = Nothing
        Dim siteobject As Site = Nothing
        Dim siteName As String = String.Empty
        Dim siteID As String = String.Empty
        Dim lockObj As New Object()
        ' OpenRemote runs before the Try, so a failure to connect is not caught by this method.
        objServerManager = ServerManager.OpenRemote(_serverName)
        objDataBase = New DataBase()
        Try
            If objDataBase.OpenConnection(conn, _mdbPath) Then

                Try
                    ' If the lookup throws, the error is logged and the method exits. Leaving the
                    ' outer Try this way still runs its Finally, which closes the connection and
                    ' disposes the manager.
                    siteobject = objServerManager.Sites.Item(selectedWebSite)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectWebSitesGeneralData- " & selectedWebSite, ex.Message)
                    Exit Sub
                End Try


                Try
                    SyncLock lockObj
                        siteName = siteobject.Name
                        siteID = siteobject.Id
                        objDataCollector = New dataCollector(siteobject, _serverName, siteName, siteID, False, "", "", False, False, False, isComparisonReports)
                        objDataCollector.getGeneralProperties(conn)

                        ' The cancel flag is chosen in priority order: power export first, then
                        ' comparison reports, then favorites, the last only when a group name is
                        ' selected. If none of these apply, no flag is set, although CancelProcess
                        ' has still been called.
                        If (processStatusUpdater.IsCancelRequested) Then
                            processStatusUpdater.CancelProcess()
                            If (isCanceled) Then
                                If (ISPowerExport) Then
                                    IsCancelPowerExportScheduling = True
                                Else
                                    If (isComparisonReports) Then
                                        IsCancelComparisonReports = True
                                    Else
                                        If _isgroupNameSelected Then
                                            IsCancelFavoritesReports = True
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End SyncLock
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectWebSitesGeneralData- " & siteName, ex.Message)
                Finally
                    ' Runs in the Finally block, so progress is reported even when collection
                    ' fails. siteName stays empty if the failure came before it was assigned. For
                    ' example, with CountSelectedSite = 2 and SiteCountForSelectedSite = 4, this
                    ' reports 50.
                    processStatusUpdater.OnProcessStatusUpdate("Processing General data for '" & siteName & "'", CountSelectedSite / SiteCountForSelectedSite * 100)
                    objDataCollector = Nothing
                    siteobject = Nothing
                End Try
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectWebSitesGeneralData", ex.Message)
            ' On an outer failure, the connection is closed here and conn is cleared. The Finally
            ' block below then calls CloseConnection again with Nothing.
            objDataBase.CloseConnection(conn)
            conn = Nothing
        Finally
            objDataBase.CloseConnection(conn)
            conn = Nothing
            objServerManager.Dispose()
            objServerManager = Nothing
            objDataBase = Nothing
        End Try
    End Sub

#End Region

#Region "Get the Size of the Website"

    ''' <summary>
    ''' Computes the size of one site, found by name, through the collector's
    ''' GetWebSiteOrVirtualDirectoriesSize. Lookup failures are logged, and the method exits without
    ''' storing anything.
    ''' </summary>
    Private Sub CollectWebSiteSize(ByVal selectedWebSite As String)
        Dim objServerManager As ServerManager = Nothing
        Dim conn As Object = Nothing
        Dim objDataBase As DataBase = Nothing
        Dim objDataCollector As dataCollector = Nothing
        Dim siteobject As Site = Nothing
        Dim siteName As String = String.Empty
        Dim siteID As String = String.Empty
        objServerManager = ServerManager.OpenRemote(_serverName)
        objDataBase = New DataBase()
        Try

            If objDataBase.OpenConnection(conn, _mdbPath) Then

                Try
                    siteobject = objServerManager.Sites(selectedWebSite)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectWebSitesSize- " & selectedWebSite, ex.Message)
                    Exit Sub
                End Try

                Try
                    siteName = siteobject.Name
                    siteID = siteobject.Id

                    ' The size is collected only when the found site's Name equals
                    ' selectedWebSite. Otherwise only the cancellation check and the progress
                    ' report run.
                    If siteName = selectedWebSite Then
                        objDataCollector = New dataCollector(siteobject, _serverName, siteName, siteID, False, "", "", False, False, False, False)
                        objDataCollector.GetWebSiteOrVirtualDirectoriesSize(conn)
                    End If

                    If (processStatusUpdater.IsCancelRequested) Then
                        processStatusUpdater.CancelProcess()
                        If (isCanceled) Then
                            If (ISPowerExport) Then
                                IsCancelPowerExportScheduling = True
                            Else
                                ' Unlike the general-data method, this one reads the class member
                                ' IsComparisonReports, because it has no parameter for it.
                                If (IsComparisonReports) Then
                                    IsCancelComparisonReports = True
                                Else
                                    If _isgroupNameSelected Then
                                        IsCancelFavoritesReports = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectWebSitesSize- " & siteName, ex.Message)
                Finally
                    ' Reported from the Finally block, so each call advances progress once, using
                    ' the same shared counters as the other per-site methods.
                    processStatusUpdater.OnProcessStatusUpdate("Processing Web Site(s) size for '" & siteName & "'", CountSelectedSite / SiteCountForSelectedSite * 100)
                    objDataCollector = Nothing
                    siteobject = Nothing
                End Try
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectWebSitesSize", ex.Message)
        Finally
            ' This is the only place the connection is closed, so every exit path, including the
            ' Exit Sub after a failed lookup, releases it here.
            objDataBase.CloseConnection(conn)
            objServerManager.Dispose()
            objServerManager = Nothing
            objDataBase = Nothing
        End Try
    End Sub

#End Region

#Region "Collect ASP Data"

    ''' <summary>
    ''' Stores the site-level system.webServer/asp section of one site, found by name. The site is
    ''' found through the outer manager. The section is read through a second manager that is opened
    ''' separately and looks the site up again by its name.
    ''' </summary>
    Private Sub CollectASPData(ByVal selectedWebSite As String)
        Dim objServerManager As ServerManager
        Dim conn As Object = Nothing
        Dim objDataBase As DataBase = Nothing
        Dim sites As SiteCollection = Nothing
        Dim siteobject As Site = Nothing
        Dim siteName As String = String.Empty
        Dim siteID As String = String.Empty
        objServerManager = ServerManager.OpenRemote(_serverName)
        objDataBase = New DataBase()
        Try
            If objDataBase.OpenConnection(conn, _mdbPath) Then

                Try
                    siteobject = objServerManager.Sites.Item(selectedWebSite)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CollectASPData - " & selectedWebSite, ex.Message)
                    Exit Sub
                End Try

                Dim configSection As ConfigurationSection = Nothing
                Dim objDataCollector As dataCollector = Nothing
                Dim serverManagerObj As ServerManager = Nothing
                Try
                    siteName = siteobject.Name
                    siteID = siteobject.Id
                    serverManagerObj = ServerManager.OpenRemote(_serverName)
                    ' GetWebConfiguration() with no path returns the configuration at the site's
                    ' root, so only site-level ASP settings are read, not settings for individual
                    ' applications.
                    configSection = serverManagerObj.Sites(siteName).GetWebConfiguration().GetSection("system.webServer/asp")
                    objDataCollector = New dataCollector(configSection, _serverName, siteName, siteID, False, "", "", False, False, False, False)
                    objDataCollector.getASPSettings(conn)
                    If (processStatusUpdater.IsCancelRequested) Then
                        processStatusUpdater.CancelProcess()
                        If (isCanceled) Then
                            If (ISPowerExport) Then
                                IsCancelPowerExportScheduling = True
                            Else
                                If (IsComparisonReports) Then
                                    IsCancelComparisonReports = True
                                Else
                                    If _isgroupNameSelected Then
                                        IsCancelFavoritesReports = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CollectASPData - " & siteName, ex.Message)
                    ' These are cleared again in the Finally block, so resetting them here has no
                    ' further effect on the result.
                    configSection = Nothing
                    objDataCollector = Nothing
                Finally
                    processStatusUpdater.OnProcessStatusUpdate("Processing ASP data for '" & siteName & "'", CountSelectedSite / SiteCountForSelectedSite * 100)
                    objDataCollector = Nothing
                    configSection = Nothing
                    siteobject = Nothing
                    ' The inner Finally releases the second manager on every path. The outer
                    ' Finally disposes the first manager and closes the connection.
                    If serverManagerObj IsNot Nothing Then serverManagerObj.Dispose()
                    serverManagerObj = Nothing
                End Try
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectASPData", ex.Message)
        Finally
            sites = Nothing
            objServerManager.Dispose()
            objServerManager = Nothing
            objDataBase.CloseConnection(conn)
            objDataBase = Nothing
        End Try
    End Sub

#End Region

#Region "Collect Authentication Data"

    ''' <summary>
    ''' Stores the authentication settings of one site, found by name. Unlike the ASP and CGI
    ''' methods, it passes the whole site Configuration to the collector method instead of a single
    ''' section.
    ''' </summary>
    Private Sub CollectAuthenticationData(ByVal selectedWebSite As String)
        Dim objServerManager As ServerManager = Nothing
        Dim conn As Object = Nothing
        Dim objDataBase As DataBase = Nothing
        Dim siteobject As Site = Nothing
        Dim siteName As String = String.Empty
        Dim siteID As String = String.Empty
        objServerManager = ServerManager.OpenRemote(_serverName)
        objDataBase = New DataBase()
        Try
            If objDataBase.OpenConnection(conn, _mdbPath) Then

                Try
                    siteobject = objServerManager.Sites.Item(selectedWebSite)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CollectAuthenticationData- " & selectedWebSite, ex.Message)
                    Exit Sub
                End Try
                Dim config As Configuration = Nothing
                Dim objDataCollector As Object = Nothing
                Dim serverManagerObj As ServerManager = Nothing
                Try
                    siteName = siteobject.Name
                    siteID = siteobject.Id
                    serverManagerObj = ServerManager.OpenRemote(_serverName)
                    config = serverManagerObj.Sites(siteName).GetWebConfiguration()
                    ' Uses the dataCollector constructor that takes no section or site object. The
                    ' configuration is supplied later, as the first argument to
                    ' getAuthenticationProperties.
                    objDataCollector = New dataCollector(_serverName, siteName, siteID, False, "", "", False, False, False)
                    objDataCollector.getAuthenticationProperties(config, conn)

                    ' Uses the same cancellation rule as the other per-site methods: power export,
                    ' then comparison reports, then favorites when a group name is selected.
                    If (processStatusUpdater.IsCancelRequested) Then
                        processStatusUpdater.CancelProcess()
                        If (isCanceled) Then
                            If (ISPowerExport) Then
                                IsCancelPowerExportScheduling = True
                            Else
                                If (IsComparisonReports) Then
                                    IsCancelComparisonReports = True
                                Else
                                    If _isgroupNameSelected Then
                                        IsCancelFavoritesReports = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CollectAuthenticationData- " & siteName, ex.Message)
                Finally
                    ' Progress is reported even when reading the configuration or storing it
                    ' failed.
                    processStatusUpdater.OnProcessStatusUpdate("Processing Authentication data for '" & siteName & "'", CountSelectedSite / SiteCountForSelectedSite * 100)
                    objDataCollector = Nothing
                    siteobject = Nothing
                    config = Nothing
                    If serverManagerObj IsNot Nothing Then serverManagerObj.Dispose()
                    serverManagerObj = Nothing
                End Try
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CollectAuthenticationData", ex.Message)
        Finally
            ' Closed in the outer Finally block, so the Exit Sub after a failed lookup also
            ' releases the connection.
            objDataBase.CloseConnection(conn)
            objServerManager.Dispose()
            objServerManager = Nothing
            objDataBase = Nothing
        End Try
    End Sub

#End Region

#Region "Collect CGI Data"

    ''' <summary>
    ''' Stores the site-level system.webServer/cgi section of one site, found by name. It follows
    ''' the same steps as the ASP method: a separate manager reads the section, and the collector
    ''' writes it through the shared connection.
    ''' </summary>
    Private Sub CollectCGIData(ByVal selectedWebSite As String)
        Dim objServerManager As ServerManager = Nothing
        Dim conn As Object = Nothing
        Dim objDataBase As DataBase = Nothing
        Dim siteobject As Site = Nothing
        Dim siteName As String = String.Empty
        Dim siteID As String = String.Empty
        objServerManager = ServerManager.OpenRemote(_serverName)
        objDataBase = New DataBase()
        Try
            If objDataBase.OpenConnection(conn, _mdbPath) Then

                Try
                    siteobject = objServerManager.Sites.Item(selectedWebSite)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CollectCGIData - " & selectedWebSite, ex.Message)
                    Exit Sub
                End Try
                Dim configSection As ConfigurationSection = Nothing
                Dim objDataCollector As Object = Nothing
                Dim serverManagerObj As ServerManager = Nothing
                Try
                    siteName = siteobject.Name
                    siteID = siteobject.Id
                    serverManagerObj = ServerManager.OpenRemote(_serverName)
                    ' The site is looked up again by name on the second manager. A site renamed or
                    ' removed between the two lookups makes this throw, which is logged by the
                    ' Catch block below.
                    configSection = serverManagerObj.Sites(siteName).GetWebConfiguration().GetSection("system.webServer/cgi")
                    objDataCollector = New dataCollector(configSection, _serverName, siteName, siteID, False, "", "", False, False, False, False)
                    objDataCollector.getCGIProperties(conn)
                    If (processStatusUpdater.IsCancelRequested) Then
                        processStatusUpdater.CancelProcess()
                        If (isCanceled) Then
                            If (ISPowerExport) Then
                                IsCancelPowerExportScheduling = True
                            Else
                                If (IsComparisonReports) Then
                                    IsCancelComparisonReports = True
                                Else
                                    If _isgroupNameSelected Then
                                        IsCancelFavoritesReports = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CollectCGIData - " & siteName, ex.Message)
                Finally
                    processStatusUpdater.OnProcessStatusUpdate("Processing CGI data for '" & siteName & "'", CountSelectedSite / SiteCountForSelectedSite * 100)
                    objDataCollector = Nothing
                    siteobject = Nothing
                    configSection = Nothing
                    ' Disposed here so that each call releases both of the managers it opened.
                    If serverManagerObj IsNot Nothing Then serverManagerObj.Dispose()
                    serverManagerObj = Nothing
                End Try
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CollectCGIData", ex.Message)
        Finally
            ' The outer manager is disposed before the connection is closed. Both steps run on
            ' every exit that got past OpenRemote.
            objServerManager.Dispose()
            objServerManager = Nothing
            objDataBase.CloseConnection(conn)
            objDataBase = Nothing
        End Try
    End Sub

#End Region

End Class

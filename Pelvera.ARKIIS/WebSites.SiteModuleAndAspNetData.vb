' Reads seven IIS and ASP.NET configuration sections from each site on the server named by
' _serverName: modules, output caching, compilation, globalization, profile, trust and
' appSettings. Each section is handed to a dataCollector, which writes its properties through the
' database connection opened on _mdbPath. Every Collect method follows the same order: open one
' remote ServerManager to list the sites, open the database, then for each site open a second
' ServerManager, fetch the section by site name, run the matching collector call, report progress
' and check for cancellation. Failures for one site are logged and that site is skipped. A failure
' outside the loop is logged and ends that method. The methods depend only on the class members
' _serverName, _mdbPath, processStatusUpdater and isCanceled, and none of them calls another.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms.TreeNode
Imports ARK.UI.Office
Imports VB = Microsoft.VisualBasic
Imports Pelvera.ARKIIS.Common
Imports Microsoft.Web.Administration
Imports System.Windows.Forms
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.UI
Imports Pelvera.ARKIIS.Reporting

Partial Public Class WebSites

    Inherits System.Windows.Forms.Form
    Implements Pelvera.ARKIIS.Common.IToolBarUpdate
    Implements Pelvera.ARKIIS.Common.IWebSitesInfo
    Implements Pelvera.ARKIIS.Common.IFavoriteGroupsInfo

#Region "Variable Declarations"

#End Region

#Region "Methods"

#Region "Data Collection Methods"

    ''' <summary>
    ''' Walks every site on _serverName, reads its system.webServer/modules section and has
    ''' getModuleCollectionProperties store it through the open database connection.
    ''' </summary>
    Private Sub CollectModuleData()
        Dim siteCount As Integer
        Dim connectionMDB As Object = Nothing
        Dim count As Integer
        Dim serverMgr As ServerManager
        Dim sitesCollection As SiteCollection
        Dim currentSite As Site
        Dim strSiteName As String : strSiteName = String.Empty
        Dim strSiteID As String : strSiteID = String.Empty
        Dim dbConnection As DataBase = Nothing
        Dim blockObj As ConfigurationSection
        ' Declared As Object, so the collector call below is late bound and resolved at run time,
        ' which Option Strict Off allows; a misspelt method name would only fail when reached,
        ' inside the per-site Try, and would be logged like any other site error.
        Dim dcObj As Object
        Dim svrMgr As ServerManager

        ' Opened before the Try, so failing to reach the server propagates to the caller instead
        ' of being logged here; this manager only lists the sites and supplies the count.
        serverMgr = ServerManager.OpenRemote(_serverName)

        dbConnection = New DataBase

        Try
            ' If the connection does not open, no site is processed, but the Finally still
            ' disposes serverMgr and passes the unopened connection object to CloseConnection.
            If dbConnection.OpenConnection(connectionMDB, _mdbPath) Then

                ' Read before the loop as the progress denominator; with zero sites the loop body
                ' never runs, so the division below is never reached.
                siteCount = serverMgr.Sites.Count
                count = 0
                sitesCollection = serverMgr.Sites
                For Each currentSite In sitesCollection
                    ' Incremented before the Try, so a site whose read fails still advances the
                    ' progress figure.
                    count = count + 1
                    blockObj = Nothing
                    dcObj = Nothing
                    svrMgr = Nothing
                    Try
                        strSiteName = currentSite.Name
                        strSiteID = currentSite.Id
                        ' A separate manager for this site alone, disposed in the Finally below;
                        ' the section is looked up through it by name instead of through
                        ' currentSite.
                        svrMgr = ServerManager.OpenRemote(_serverName)
                        ' The section is read at the site's root configuration path, so nested
                        ' applications and virtual directories are not visited.
                        blockObj = svrMgr.Sites(strSiteName).GetWebConfiguration.GetSection("system.webServer/modules")
                        ' Four-argument form, shared with the caching collector; the system.web
                        ' and appSettings collectors further down pass an extra True.
                        dcObj = New dataCollector(blockObj, _serverName, strSiteName, strSiteID)
                        dcObj.getModuleCollectionProperties(connectionMDB)
                        ' Checked only after the collector call returns, so a cancel requested
                        ' mid-site takes effect between sites.
                        If processStatusUpdater.IsCancelRequested Then
                            processStatusUpdater.CancelProcess()
                            ' The loop stops only if isCanceled is True after CancelProcess runs;
                            ' otherwise collection carries on with the next site.
                            If isCanceled Then
                                Exit For
                            End If
                        End If
                    Catch ex As Exception
                        ' Tagged with the site name so the failing site can be identified; the
                        ' exception is swallowed and the loop moves to the next site.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectModuleData - " & strSiteName, ex.Message)
                    Finally
                        ' Runs after success, failure or Exit For alike. With 3 sites, count /
                        ' siteCount * 100 gives 33.3, 66.7 and 100, which CInt turns into 33, 67
                        ' and 100.
                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & strSiteName & "'", CInt((count / siteCount * 100)))
                        dcObj = Nothing
                        blockObj = Nothing : currentSite = Nothing
                        ' svrMgr is still Nothing if OpenRemote itself threw, hence the check
                        ' before Dispose.
                        If svrMgr IsNot Nothing Then svrMgr.Dispose()
                        svrMgr = Nothing
                    End Try
                Next
            End If

        Catch ex As Exception
            ' Reached only by failures outside the per-site Try, such as opening the database or
            ' reading Sites; remaining sites are not processed.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectModuleData", ex.Message)
        Finally

            sitesCollection = Nothing
            ' No Nothing check is needed: serverMgr was assigned before the Try, and if OpenRemote
            ' had thrown, this Finally would never have been entered.
            serverMgr.Dispose()
            serverMgr = Nothing
            ' Called whether or not OpenConnection succeeded.
            dbConnection.CloseConnection(connectionMDB)
            dbConnection = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Same per-site walk as CollectModuleData, reading system.webServer/caching and storing it
    ''' through getCachingProperties.
    ''' </summary>
    Private Sub CollectOutputCachingData()
        Dim siteCount As Integer
        Dim connectionMDB As Object = Nothing
        Dim count As Integer
        Dim serverMgr As ServerManager
        Dim sitesCollection As SiteCollection
        Dim currentSite As Site
        Dim strSiteName As String : strSiteName = String.Empty
        Dim strSiteID As String : strSiteID = String.Empty
        Dim dbConnection As DataBase = Nothing
        Dim blockObj As ConfigurationSection
        Dim dcObj As Object
        Dim svrMgr As ServerManager

        ' Outside the Try, so a connection failure here escapes this method unlogged.
        serverMgr = ServerManager.OpenRemote(_serverName)

        dbConnection = New DataBase

        Try
            If dbConnection.OpenConnection(connectionMDB, _mdbPath) Then

                siteCount = serverMgr.Sites.Count
                count = 0
                sitesCollection = serverMgr.Sites
                For Each currentSite In sitesCollection
                    count = count + 1
                    blockObj = Nothing
                    dcObj = Nothing
                    svrMgr = Nothing
                    Try
                        strSiteName = currentSite.Name
                        strSiteID = currentSite.Id
                        svrMgr = ServerManager.OpenRemote(_serverName)
                        ' If the fresh manager does not resolve the site by name, or the section
                        ' cannot be read, the error lands in the Catch below and only this site is
                        ' skipped.
                        blockObj = svrMgr.Sites(strSiteName).GetWebConfiguration.GetSection("system.webServer/caching")
                        dcObj = New dataCollector(blockObj, _serverName, strSiteName, strSiteID)
                        ' Late bound through dcObj, like every collector call in this class.
                        dcObj.getCachingProperties(connectionMDB)
                        If processStatusUpdater.IsCancelRequested Then
                            processStatusUpdater.CancelProcess()
                            ' The loop continues unless isCanceled has become True.
                            If isCanceled Then
                                Exit For
                            End If
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectOutputCachingData - " & strSiteName, ex.Message)
                    Finally
                        ' With 4 sites the progress values are 25, 50, 75 and 100.
                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & strSiteName & "'", CInt((count / siteCount * 100)))
                        dcObj = Nothing
                        blockObj = Nothing : currentSite = Nothing
                        If svrMgr IsNot Nothing Then svrMgr.Dispose()
                        svrMgr = Nothing
                    End Try
                Next
            End If

        Catch ex As Exception
            ' Logged without a site name, since the failure happened outside the per-site loop.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectOutputCachingData", ex.Message)
        Finally

            sitesCollection = Nothing
            serverMgr.Dispose()
            serverMgr = Nothing
            ' Closes the connection even when the loop exited early through cancellation.
            dbConnection.CloseConnection(connectionMDB)
            dbConnection = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Per-site walk over system.web/compilation, stored through getCompilationProperties; this is
    ''' the first collector here to use the eight-argument form.
    ''' </summary>
    Private Sub CollectCompilationData()
        Dim siteCount As Integer
        Dim connectionMDB As Object = Nothing
        Dim count As Integer
        Dim serverMgr As ServerManager
        Dim sitesCollection As SiteCollection
        Dim currentSite As Site
        Dim strSiteName As String : strSiteName = String.Empty
        Dim strSiteID As String : strSiteID = String.Empty
        Dim dbConnection As DataBase = Nothing
        Dim blockObj As ConfigurationSection
        Dim dcObj As Object
        Dim svrMgr As ServerManager

        serverMgr = ServerManager.OpenRemote(_serverName)

        dbConnection = New DataBase

        Try
            If dbConnection.OpenConnection(connectionMDB, _mdbPath) Then

                siteCount = serverMgr.Sites.Count
                count = 0
                sitesCollection = serverMgr.Sites
                For Each currentSite In sitesCollection
                    count = count + 1
                    blockObj = Nothing
                    dcObj = Nothing
                    svrMgr = Nothing
                    Try
                        strSiteName = currentSite.Name
                        strSiteID = currentSite.Id
                        svrMgr = ServerManager.OpenRemote(_serverName)
                        blockObj = svrMgr.Sites(strSiteName).GetWebConfiguration.GetSection("system.web/compilation")
                        ' True goes in the eighth position, and positions five to seven are left
                        ' empty so they take their declared defaults; globalization, profile,
                        ' trust and appSettings use this same form.
                        dcObj = New dataCollector(blockObj, _serverName, strSiteName, strSiteID, , , , True)
                        dcObj.getCompilationProperties(connectionMDB)
                        ' A cancel is acted on only between sites, after this site's compilation
                        ' data has been handed to the collector.
                        If processStatusUpdater.IsCancelRequested Then
                            processStatusUpdater.CancelProcess()
                            If isCanceled Then
                                Exit For
                            End If
                        End If
                    Catch ex As Exception
                        ' The site name is added so one bad site can be found among many.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectCompilationData - " & strSiteName, ex.Message)
                    Finally
                        ' CInt rounds halves to even: with 8 sites, 12.5 becomes 12 while 37.5
                        ' becomes 38.
                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & strSiteName & "'", CInt((count / siteCount * 100)))
                        dcObj = Nothing
                        blockObj = Nothing : currentSite = Nothing
                        ' Releases this site's remote connection before the next iteration opens
                        ' another.
                        If svrMgr IsNot Nothing Then svrMgr.Dispose()
                        svrMgr = Nothing
                    End Try
                Next
            End If

        Catch ex As Exception
            ' Any error here ends compilation collection for all remaining sites.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectCompilationData", ex.Message)
        Finally

            sitesCollection = Nothing
            serverMgr.Dispose()
            serverMgr = Nothing
            dbConnection.CloseConnection(connectionMDB)
            dbConnection = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Per-site walk over system.web/globalization, stored through getGlobalizationProperties with
    ''' the eight-argument collector form.
    ''' </summary>
    Private Sub CollectGlobalizationData()
        Dim siteCount As Integer
        Dim connectionMDB As Object = Nothing
        Dim count As Integer
        Dim serverMgr As ServerManager
        Dim sitesCollection As SiteCollection
        Dim currentSite As Site
        Dim strSiteName As String : strSiteName = String.Empty
        Dim strSiteID As String : strSiteID = String.Empty
        Dim dbConnection As DataBase = Nothing
        Dim blockObj As ConfigurationSection
        Dim dcObj As Object
        Dim svrMgr As ServerManager

        ' The enumerating manager stays open for the whole loop and is released only in the outer
        ' Finally.
        serverMgr = ServerManager.OpenRemote(_serverName)

        dbConnection = New DataBase

        Try
            If dbConnection.OpenConnection(connectionMDB, _mdbPath) Then

                siteCount = serverMgr.Sites.Count
                count = 0
                sitesCollection = serverMgr.Sites
                For Each currentSite In sitesCollection
                    count = count + 1
                    blockObj = Nothing
                    dcObj = Nothing
                    svrMgr = Nothing
                    Try
                        strSiteName = currentSite.Name
                        strSiteID = currentSite.Id
                        svrMgr = ServerManager.OpenRemote(_serverName)
                        ' Read at the site root; the result reflects that path's configuration
                        ' only.
                        blockObj = svrMgr.Sites(strSiteName).GetWebConfiguration.GetSection("system.web/globalization")
                        dcObj = New dataCollector(blockObj, _serverName, strSiteName, strSiteID, , , , True)
                        ' Passes the shared connection, so every site's rows are written through
                        ' the same open database.
                        dcObj.getGlobalizationProperties(connectionMDB)
                        If processStatusUpdater.IsCancelRequested Then
                            processStatusUpdater.CancelProcess()
                            If isCanceled Then
                                Exit For
                            End If
                        End If
                    Catch ex As Exception
                        ' Site-level failure is logged and swallowed; the loop goes on.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectGlobalizationData - " & strSiteName, ex.Message)
                    Finally
                        ' With 5 sites the values are 20, 40, 60, 80 and 100.
                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & strSiteName & "'", CInt((count / siteCount * 100)))
                        dcObj = Nothing
                        blockObj = Nothing : currentSite = Nothing
                        If svrMgr IsNot Nothing Then svrMgr.Dispose()
                        svrMgr = Nothing
                    End Try
                Next
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectGlobalizationData", ex.Message)
        Finally

            sitesCollection = Nothing
            ' Disposed after the loop whether it finished, was cancelled or failed.
            serverMgr.Dispose()
            serverMgr = Nothing
            dbConnection.CloseConnection(connectionMDB)
            dbConnection = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Per-site walk over system.web/profile, stored through getProfileProperties.
    ''' </summary>
    Private Sub CollectProfileData()
        Dim siteCount As Integer
        Dim connectionMDB As Object = Nothing
        Dim count As Integer
        Dim serverMgr As ServerManager
        Dim sitesCollection As SiteCollection
        Dim currentSite As Site
        Dim strSiteName As String : strSiteName = String.Empty
        Dim strSiteID As String : strSiteID = String.Empty
        Dim dbConnection As DataBase = Nothing
        Dim blockObj As ConfigurationSection
        Dim dcObj As Object
        Dim svrMgr As ServerManager

        serverMgr = ServerManager.OpenRemote(_serverName)

        dbConnection = New DataBase

        Try
            If dbConnection.OpenConnection(connectionMDB, _mdbPath) Then

                siteCount = serverMgr.Sites.Count
                count = 0
                sitesCollection = serverMgr.Sites
                For Each currentSite In sitesCollection
                    count = count + 1
                    blockObj = Nothing
                    dcObj = Nothing
                    svrMgr = Nothing
                    Try
                        strSiteName = currentSite.Name
                        strSiteID = currentSite.Id
                        svrMgr = ServerManager.OpenRemote(_serverName)
                        ' A site whose profile section cannot be read is logged in the Catch and
                        ' skipped; the other sites are still processed.
                        blockObj = svrMgr.Sites(strSiteName).GetWebConfiguration.GetSection("system.web/profile")
                        dcObj = New dataCollector(blockObj, _serverName, strSiteName, strSiteID, , , , True)
                        dcObj.getProfileProperties(connectionMDB)
                        If processStatusUpdater.IsCancelRequested Then
                            processStatusUpdater.CancelProcess()
                            ' Exit For here still runs the Finally, so this site's progress is
                            ' reported and its manager disposed before the loop ends.
                            If isCanceled Then
                                Exit For
                            End If
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectProfileData - " & strSiteName, ex.Message)
                    Finally
                        ' With 6 sites the second site gives 2 / 6 * 100 = 33.3, reported as 33.
                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & strSiteName & "'", CInt((count / siteCount * 100)))
                        dcObj = Nothing
                        blockObj = Nothing : currentSite = Nothing
                        If svrMgr IsNot Nothing Then svrMgr.Dispose()
                        svrMgr = Nothing
                    End Try
                Next
            End If

        Catch ex As Exception
            ' Covers database open and site enumeration errors for this method only; the other
            ' Collect methods are unaffected.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectProfileData", ex.Message)
        Finally

            sitesCollection = Nothing
            serverMgr.Dispose()
            serverMgr = Nothing
            dbConnection.CloseConnection(connectionMDB)
            dbConnection = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Per-site walk over system.web/trust, stored through getTrustProperties.
    ''' </summary>
    Private Sub CollectTrustData()
        Dim siteCount As Integer
        Dim connectionMDB As Object = Nothing
        Dim count As Integer
        Dim serverMgr As ServerManager
        Dim sitesCollection As SiteCollection
        Dim currentSite As Site
        Dim strSiteName As String : strSiteName = String.Empty
        Dim strSiteID As String : strSiteID = String.Empty
        Dim dbConnection As DataBase = Nothing
        Dim blockObj As ConfigurationSection
        Dim dcObj As Object
        Dim svrMgr As ServerManager

        serverMgr = ServerManager.OpenRemote(_serverName)

        dbConnection = New DataBase

        Try
            If dbConnection.OpenConnection(connectionMDB, _mdbPath) Then

                siteCount = serverMgr.Sites.Count
                count = 0
                sitesCollection = serverMgr.Sites
                For Each currentSite In sitesCollection
                    count = count + 1
                    blockObj = Nothing
                    dcObj = Nothing
                    svrMgr = Nothing
                    Try
                        strSiteName = currentSite.Name
                        strSiteID = currentSite.Id
                        svrMgr = ServerManager.OpenRemote(_serverName)
                        ' The trust section is fetched from a manager opened just for this site
                        ' and released in the Finally below.
                        blockObj = svrMgr.Sites(strSiteName).GetWebConfiguration.GetSection("system.web/trust")
                        dcObj = New dataCollector(blockObj, _serverName, strSiteName, strSiteID, , , , True)
                        ' Called on the Object-typed collector, so binding happens when this line
                        ' runs.
                        dcObj.getTrustProperties(connectionMDB)
                        If processStatusUpdater.IsCancelRequested Then
                            processStatusUpdater.CancelProcess()
                            If isCanceled Then
                                Exit For
                            End If
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectTrustData - " & strSiteName, ex.Message)
                    Finally
                        ' Reported even when the trust read failed, so the bar still reaches 100
                        ' once the last site is handled.
                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & strSiteName & "'", CInt((count / siteCount * 100)))
                        dcObj = Nothing
                        blockObj = Nothing : currentSite = Nothing
                        If svrMgr IsNot Nothing Then svrMgr.Dispose()
                        svrMgr = Nothing
                    End Try
                Next
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectTrustData", ex.Message)
        Finally

            sitesCollection = Nothing
            serverMgr.Dispose()
            serverMgr = Nothing
            ' Closing follows disposal of serverMgr, matching the other Collect methods.
            dbConnection.CloseConnection(connectionMDB)
            dbConnection = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Per-site walk over the appSettings section, stored through getApplicationSettingProperties.
    ''' </summary>
    Private Sub CollectApplicationSettingData()
        Dim siteCount As Integer
        Dim connectionMDB As Object = Nothing
        Dim count As Integer
        Dim serverMgr As ServerManager
        Dim sitesCollection As SiteCollection
        Dim currentSite As Site
        Dim strSiteName As String : strSiteName = String.Empty
        Dim strSiteID As String : strSiteID = String.Empty
        Dim dbConnection As DataBase = Nothing
        Dim blockObj As ConfigurationSection
        Dim dcObj As Object
        Dim svrMgr As ServerManager

        serverMgr = ServerManager.OpenRemote(_serverName)

        dbConnection = New DataBase

        Try
            If dbConnection.OpenConnection(connectionMDB, _mdbPath) Then

                siteCount = serverMgr.Sites.Count
                count = 0
                sitesCollection = serverMgr.Sites
                For Each currentSite In sitesCollection
                    count = count + 1
                    blockObj = Nothing
                    dcObj = Nothing
                    svrMgr = Nothing
                    Try
                        strSiteName = currentSite.Name
                        strSiteID = currentSite.Id
                        svrMgr = ServerManager.OpenRemote(_serverName)
                        ' appSettings is a top-level section name with no system.web or
                        ' system.webServer prefix.
                        blockObj = svrMgr.Sites(strSiteName).GetWebConfiguration.GetSection("appSettings")
                        ' Uses the same eight-argument form, with True, as the system.web
                        ' collectors.
                        dcObj = New dataCollector(blockObj, _serverName, strSiteName, strSiteID, , , , True)
                        dcObj.getApplicationSettingProperties(connectionMDB)
                        If processStatusUpdater.IsCancelRequested Then
                            processStatusUpdater.CancelProcess()
                            If isCanceled Then
                                Exit For
                            End If
                        End If
                    Catch ex As Exception
                        ' Logged per site; the remaining sites are still collected.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectApplicationSettingData - " & strSiteName, ex.Message)
                    Finally
                        ' With 2 sites the values reported are 50 and 100.
                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & strSiteName & "'", CInt((count / siteCount * 100)))
                        dcObj = Nothing
                        blockObj = Nothing : currentSite = Nothing
                        If svrMgr IsNot Nothing Then svrMgr.Dispose()
                        svrMgr = Nothing
                    End Try
                Next
            End If

        Catch ex As Exception
            ' An outer failure here stops appSettings collection for every remaining site.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectApplicationSettingData", ex.Message)
        Finally

            sitesCollection = Nothing
            serverMgr.Dispose()
            serverMgr = Nothing
            ' Releases the database connection used by getApplicationSettingProperties for all
            ' sites.
            dbConnection.CloseConnection(connectionMDB)
            dbConnection = Nothing
        End Try

    End Sub
#End Region

#End Region

End Class

Imports System.Data.OleDb
Imports Pelvera.ARKIIS.Common
Imports Pelvera.ARKIIS.Common.Utility
Imports Pelvera.ARKIIS.Common.Utility.CheckUtility
Imports Pelvera.ARKIIS.Common.Utility.ConfigUtility
Imports Pelvera.ARKIIS.Common.Utility.DBUtility
Imports Pelvera.ARKIIS.Common.Utility.ErrorUtility
Imports Pelvera.ARKIIS.Common.Utility.FileUtility
Imports Pelvera.ARKIIS.Common.Utility.RegistryUtility
Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKIIS.Resources
Imports Pelvera.ARKIIS.Reporting
Imports VREP = Pelvera.ARKIIS.UIManagement.ReportManager
Imports VCOMM = Pelvera.ARKIIS.UIManagement.ConfigurationManager

Imports Microsoft.Web.Administration
Imports Microsoft.Web.Administration.ConfigurationManager

Imports System.Runtime.InteropServices

Partial Public Class Common
    Implements ISchedule, ICustomReports, IDisposable

#Region "CollectMIMETypeData"
    ''' <summary>
    ''' Reads system.webServer/staticContent for each site on _serverName and stores it through
    ''' dataCollector. A site that throws is logged and skipped, and the remaining sites are still
    ''' processed.
    ''' </summary>
    Private Sub CollectMIMETypeData()
        ' manager is the ServerManager whose Sites collection drives the loop; it stays open for
        ' the whole run and is disposed only in the outer Finally, after the last site.
        Dim manager As ServerManager = Nothing
        Dim arkDB As DataBase

        ' index counts sites started, not sites stored, so failed sites still move progress
        ' forward; totalCount is the denominator for every progress report in this method.
        Dim totalCount, index As Integer

        ' siteName and siteID are declared outside the loop, so each holds the value last read;
        ' the per-site log text, the progress message and the outer Catch all use that last value.
        Dim siteName As String = String.Empty
        Dim siteID As String = String.Empty

        ' The one connection object is handed to OpenConnection, to every store call in the loop
        ' and to CloseConnection, so all sites of a run are written through the same connection.
        Dim connection As Object = Nothing
        ' front is set to Nothing at the start and at the end of each site, so a dataCollector
        ' never carries over from one site to the next.
        Dim front As Object

        Dim sitecoll As SiteCollection
        Dim eachSite As Site

        arkDB = Nothing
        eachSite = Nothing
        sitecoll = Nothing

        ' This call is outside the Try, so a failure to reach the server goes to the caller and no
        ' database connection is opened.
        manager = ServerManager.OpenRemote(_serverName)

        ' The DataBase object is created only once OpenRemote has returned, and the Try begins
        ' after this line, so manager and arkDB are both set whenever the outer Finally runs.
        arkDB = New DataBase


        Try
            ' When OpenConnection returns False, no site is read and no progress is reported, but
            ' the Finally block still calls CloseConnection.
            If arkDB.OpenConnection(connection, _mdbPath) Then

                ' The count is taken once, before the loop. With zero sites the loop body never
                ' runs, so the progress division never divides by zero.
                totalCount = manager.Sites.Count
                index = 0

                ' sitecoll is the same collection that totalCount was taken from, so index reaches
                ' totalCount on the last site when no cancel occurs.
                sitecoll = manager.Sites

                For Each eachSite In sitecoll
                    ' index is raised before the inner Try, so the first site reports 1 /
                    ' totalCount and the last reports 100; a site that throws still counts.
                    index = index + 1
                    Dim sSection As ConfigurationSection = Nothing
                    front = Nothing
                    ' These three locals are given Nothing explicitly on every pass. In VB a Dim
                    ' inside a loop body without an initializer keeps its value from the previous
                    ' pass, so without "= Nothing" the Finally could see the previous site's
                    ' manager.
                    Dim tempManager As ServerManager = Nothing

                    Try
                        siteName = eachSite.Name
                        ' Site.Id is numeric and this assignment turns it into its decimal text; a
                        ' site with Id 3 gives "3".
                        siteID = eachSite.Id

                        ' The section is read through a separate ServerManager opened for this
                        ' site, with the site looked up again by name instead of read through
                        ' eachSite. That manager is disposed in the Finally block before the next
                        ' site.
                        tempManager = ServerManager.OpenRemote(_serverName)
                        ' The section is read from the configuration that applies at the site's
                        ' root; any failure in the lookup or in GetSection goes to the Catch
                        ' below, and only this site is skipped.
                        sSection = tempManager.Sites(siteName).GetWebConfiguration().GetSection("system.webServer/staticContent")
                        ' The eighth argument is False for the system.webServer sections and True
                        ' for the system.web sections read by the later Collect methods.
                        front = New dataCollector(sSection, _serverName, siteName, siteID, False, "", "", False, False, False, False)

                        ' front is typed Object, so this call is bound at run time. A member name
                        ' that dataCollector lacks fails only when reached, and is then logged as
                        ' this site's error.
                        front.getMIMETypePropeties(connection)


                        ' This is checked only after a site has been stored. If storing throws,
                        ' the check is skipped until the next site, so a cancel never interrupts a
                        ' site midway.
                        If processStatusUpdater.IsCancelRequested Then
                            ' CancelProcess is called before isCanceled is tested, so whatever
                            ' CancelProcess does runs even when the loop then continues.
                            processStatusUpdater.CancelProcess()
                            ' The loop leaves only if isCanceled is True once CancelProcess
                            ' returns. None of these methods assigns isCanceled itself.
                            If isCanceled Then
                                ' Leaving here skips the remaining sites, but the inner Finally
                                ' and then the outer Finally still run, so the manager is disposed
                                ' and the connection closed.
                                Exit For
                            End If

                        End If
                    Catch err As Exception
                        ' Errors here are logged under "Common", while the other Collect methods
                        ' log under "WebSites".
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CollectMIMETypeData - " + siteName, err.Message)
                    Finally
                        ' This runs in Finally, so progress advances for failed sites and for the
                        ' site at which Exit For leaves. VB "/" divides in floating point: the 3rd
                        ' of 8 sites gives 3 / 8 * 100 = 37.5.
                        processStatusUpdater.OnProcessStatusUpdate("Processing '" + siteName + "'", (index / totalCount) * 100)
                        ' Clearing these references ends this site's use of the dataCollector and
                        ' the section before the next site is read.
                        front = Nothing
                        sSection = Nothing

                        ' Setting eachSite to Nothing does not disturb the For Each, because the
                        ' loop moves on through the collection's enumerator, not through this
                        ' variable.
                        eachSite = Nothing
                        ' tempManager is still Nothing when this site failed before or during
                        ' OpenRemote, so the check keeps Dispose from being called on a manager
                        ' that was never opened.
                        If tempManager IsNot Nothing Then tempManager.Dispose()
                        tempManager = Nothing
                    End Try


                Next
            End If
        Catch ex As Exception
            ' Catches failures in opening the database or enumerating the sites. Per-site errors
            ' are caught inside the loop and never reach here.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CollectMIMETypeData", ex.Message)
        Finally
            sitecoll = Nothing

            ' Disposing manager after the loop also ends use of sitecoll, which came from it;
            ' sitecoll is cleared first and no site is read after this point.
            manager.Dispose()
            manager = Nothing

            ' CloseConnection is called even when OpenConnection returned False or threw, so it
            ' receives the connection in whatever state OpenConnection left it.
            arkDB.CloseConnection(connection)
            arkDB = Nothing

        End Try

    End Sub
#End Region

#Region "CollectModuleData"

    ''' <summary>
    ''' Same flow as CollectMIMETypeData, for system.webServer/modules, stored by
    ''' getModuleCollectionProperties.
    ''' </summary>
    Private Sub CollectModuleData()
        ' Each Collect method keeps its own ServerManager, DataBase and connection in locals; they
        ' share only the fields _serverName, _mdbPath, processStatusUpdater and isCanceled.
        Dim manager As ServerManager = Nothing
        Dim arkDB As DataBase

        Dim totalCount, index As Integer

        Dim siteName As String = String.Empty
        Dim siteID As String = String.Empty

        Dim connection As Object = Nothing
        Dim front As Object

        Dim sitecoll As SiteCollection
        Dim eachSite As Site

        arkDB = Nothing
        eachSite = Nothing
        sitecoll = Nothing

        ' As in CollectMIMETypeData, a failure here reaches the caller before any connection is
        ' opened.
        manager = ServerManager.OpenRemote(_serverName)

        arkDB = New DataBase

        Try
            ' If the database cannot be opened, no site is read and no progress is reported for
            ' modules.
            If arkDB.OpenConnection(connection, _mdbPath) Then

                totalCount = manager.Sites.Count
                index = 0

                sitecoll = manager.Sites

                ' Sites are visited in the order the collection returns them, and progress
                ' messages follow that order.
                For Each eachSite In sitecoll
                    index = index + 1
                    Dim sSection As ConfigurationSection = Nothing
                    front = Nothing
                    Dim tempManager As ServerManager = Nothing

                    Try
                        siteName = eachSite.Name
                        siteID = eachSite.Id

                        tempManager = ServerManager.OpenRemote(_serverName)
                        ' The modules section is read from the site's own configuration, through a
                        ' manager opened just for this site.
                        sSection = tempManager.Sites(siteName).GetWebConfiguration().GetSection("system.webServer/modules")
                        ' As for staticContent, the eighth argument is False for this
                        ' system.webServer section.
                        front = New dataCollector(sSection, _serverName, siteName, siteID, False, "", "", False, False, False, False)

                        ' This store call is late bound like the others; a failure while storing
                        ' this site's modules is logged below and the loop goes on.
                        front.getModuleCollectionProperties(connection)


                        ' A cancel seen here stops the module pass only; the remaining sites for
                        ' this section are not read.
                        If processStatusUpdater.IsCancelRequested Then
                            processStatusUpdater.CancelProcess()
                            If isCanceled Then
                                Exit For
                            End If
                        End If

                    Catch err As Exception
                        ' Module errors are logged under "WebSites", with the site name appended
                        ' so each failing site can be told apart in the log.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectModuleData - " + siteName, err.Message)
                    Finally
                        ' With 4 sites, the progress values are 25, 50, 75 and 100 in turn,
                        ' whether or not each site succeeded.
                        processStatusUpdater.OnProcessStatusUpdate("Processing '" + siteName + "'", (index / totalCount) * 100)
                        front = Nothing
                        sSection = Nothing

                        eachSite = Nothing
                        ' The per-site manager is disposed before the next site opens a new one,
                        ' so at most two managers are open at once: this one and manager.
                        If tempManager IsNot Nothing Then tempManager.Dispose()
                        tempManager = Nothing
                    End Try


                Next
            End If
        Catch ex As Exception
            ' Reached only for failures outside the per-site Try, such as opening the connection
            ' or reading the site count.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectModuleData", ex.Message)
        Finally
            sitecoll = Nothing

            ' By this point the loop has finished or been left, so disposing the shared manager
            ' cannot cut a site short.
            manager.Dispose()
            manager = Nothing

            ' The connection is closed last, after every site's store call has returned.
            arkDB.CloseConnection(connection)
            arkDB = Nothing

        End Try


    End Sub
#End Region

#Region "CollectOutputCachingData"

    ''' <summary>
    ''' Same flow as CollectMIMETypeData, for system.webServer/caching, stored by
    ''' getCachingProperties.
    ''' </summary>
    Private Sub CollectOutputCachingData()
        Dim manager As ServerManager = Nothing
        Dim arkDB As DataBase

        Dim totalCount, index As Integer

        Dim siteName As String = String.Empty
        Dim siteID As String = String.Empty

        Dim connection As Object = Nothing
        Dim front As Object

        Dim sitecoll As SiteCollection
        Dim eachSite As Site

        arkDB = Nothing
        eachSite = Nothing
        sitecoll = Nothing

        ' Each Collect method opens its own ServerManager to the server; none reuses another's
        ' manager.
        manager = ServerManager.OpenRemote(_serverName)

        arkDB = New DataBase

        Try
            ' _mdbPath is the same field in every Collect method, so all sections go to the same
            ' database, through a connection opened fresh for this pass.
            If arkDB.OpenConnection(connection, _mdbPath) Then

                totalCount = manager.Sites.Count
                index = 0

                sitecoll = manager.Sites

                For Each eachSite In sitecoll
                    index = index + 1
                    Dim sSection As ConfigurationSection = Nothing
                    front = Nothing
                    Dim tempManager As ServerManager = Nothing

                    Try
                        siteName = eachSite.Name
                        siteID = eachSite.Id

                        tempManager = ServerManager.OpenRemote(_serverName)
                        ' The caching section is read with the same per-site pattern: the site is
                        ' looked up by name in a fresh manager.
                        sSection = tempManager.Sites(siteName).GetWebConfiguration().GetSection("system.webServer/caching")
                        front = New dataCollector(sSection, _serverName, siteName, siteID, False, "", "", False, False, False, False)

                        ' getCachingProperties receives only the connection; the section and site
                        ' it stores were given to the dataCollector constructor on the line above.
                        front.getCachingProperties(connection)


                        If processStatusUpdater.IsCancelRequested Then
                            processStatusUpdater.CancelProcess()
                            If isCanceled Then
                                Exit For
                            End If
                        End If

                    Catch err As Exception
                        ' The logged text names the failing site, as "CollectOutputCachingData - "
                        ' followed by that site's name.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectOutputCachingData - " + siteName, err.Message)
                    Finally
                        ' Reported even when this site failed or the run was cancelled here. For
                        ' example, 5 of 20 sites gives 25.
                        processStatusUpdater.OnProcessStatusUpdate("Processing '" + siteName + "'", (index / totalCount) * 100)
                        front = Nothing
                        sSection = Nothing

                        eachSite = Nothing
                        If tempManager IsNot Nothing Then tempManager.Dispose()
                        tempManager = Nothing
                    End Try

                Next
            End If
        Catch ex As Exception
            ' A failure here means no further caching data is stored in this run; the Finally
            ' still releases the manager and the connection.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectOutputCachingData", ex.Message)
        Finally
            sitecoll = Nothing

            manager.Dispose()
            manager = Nothing

            ' Closed after the manager is disposed, the same order as in the other Collect
            ' methods.
            arkDB.CloseConnection(connection)
            arkDB = Nothing

        End Try


    End Sub
#End Region

#Region "CollectCompilationData"

    ''' <summary>
    ''' Same flow as CollectMIMETypeData, for system.web/compilation, stored by
    ''' getCompilationProperties.
    ''' </summary>
    Private Sub CollectCompilationData()
        Dim manager As ServerManager = Nothing
        Dim arkDB As DataBase

        Dim totalCount, index As Integer

        Dim siteName As String = String.Empty
        Dim siteID As String = String.Empty

        Dim connection As Object = Nothing
        Dim front As Object

        Dim sitecoll As SiteCollection
        Dim eachSite As Site

        arkDB = Nothing
        eachSite = Nothing
        sitecoll = Nothing

        ' A failure to reach the server is not logged here; it goes to the caller, and no
        ' compilation data is stored.
        manager = ServerManager.OpenRemote(_serverName)

        arkDB = New DataBase

        Try
            If arkDB.OpenConnection(connection, _mdbPath) Then

                ' As in the other passes, zero sites means the loop is skipped and no progress is
                ' reported.
                totalCount = manager.Sites.Count
                index = 0

                sitecoll = manager.Sites

                For Each eachSite In sitecoll
                    index = index + 1
                    Dim sSection As ConfigurationSection = Nothing
                    front = Nothing
                    Dim tempManager As ServerManager = Nothing

                    Try
                        siteName = eachSite.Name
                        siteID = eachSite.Id

                        tempManager = ServerManager.OpenRemote(_serverName)
                        ' Compilation, globalization, profile and trust are the system.web
                        ' sections read in this class; their paths start with "system.web/" rather
                        ' than "system.webServer/".
                        sSection = tempManager.Sites(siteName).GetWebConfiguration().GetSection("system.web/compilation")
                        ' The eighth argument is True here, as in the globalization, profile and
                        ' trust collectors, unlike the system.webServer collectors.
                        front = New dataCollector(sSection, _serverName, siteName, siteID, False, "", "", True, False, False, False)

                        ' Stores the compilation settings through the connection opened above; an
                        ' error here is logged and the next site is tried.
                        front.getCompilationProperties(connection)


                        If processStatusUpdater.IsCancelRequested Then
                            processStatusUpdater.CancelProcess()
                            If isCanceled Then
                                Exit For
                            End If
                        End If

                    Catch err As Exception
                        ' The message carries the method name and the site name, so a failure can
                        ' be traced to this section and site.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectCompilationData - " + siteName, err.Message)
                    Finally
                        ' Each site, stored or not, moves progress forward by 100 / totalCount;
                        ' with 3 sites the values are about 33.3, 66.7 and 100.
                        processStatusUpdater.OnProcessStatusUpdate("Processing '" + siteName + "'", (index / totalCount) * 100)
                        front = Nothing
                        sSection = Nothing

                        eachSite = Nothing
                        If tempManager IsNot Nothing Then tempManager.Dispose()
                        tempManager = Nothing
                    End Try


                Next
            End If
        Catch ex As Exception
            ' Logged under "WebSites" like the other failures outside the loop, with no site name
            ' added.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectCompilationData", ex.Message)
        Finally
            sitecoll = Nothing

            manager.Dispose()
            manager = Nothing

            ' Runs whether or not the connection was opened, as in every other Collect method
            ' here.
            arkDB.CloseConnection(connection)
            arkDB = Nothing

        End Try


    End Sub
#End Region

#Region "CollectGlobalizationData"
    ''' <summary>
    ''' Same flow as CollectMIMETypeData, for system.web/globalization, stored by
    ''' getGlobalizationProperties.
    ''' </summary>
    Private Sub CollectGlobalizationData()
        Dim manager As ServerManager = Nothing
        Dim arkDB As DataBase

        Dim totalCount, index As Integer

        Dim siteName As String = String.Empty
        Dim siteID As String = String.Empty

        Dim connection As Object = Nothing
        Dim front As Object

        Dim sitecoll As SiteCollection
        Dim eachSite As Site

        arkDB = Nothing
        eachSite = Nothing
        sitecoll = Nothing

        ' Opened before the database, so if the server cannot be reached the database is never
        ' touched.
        manager = ServerManager.OpenRemote(_serverName)

        arkDB = New DataBase

        Try
            If arkDB.OpenConnection(connection, _mdbPath) Then

                ' Counting here fixes the denominator for the whole pass; sites are not counted
                ' again while the loop runs.
                totalCount = manager.Sites.Count
                index = 0

                sitecoll = manager.Sites

                For Each eachSite In sitecoll
                    index = index + 1
                    Dim sSection As ConfigurationSection = Nothing
                    front = Nothing
                    Dim tempManager As ServerManager = Nothing

                    Try
                        siteName = eachSite.Name
                        siteID = eachSite.Id

                        tempManager = ServerManager.OpenRemote(_serverName)
                        ' The globalization section is read per site, in a fresh manager, as for
                        ' compilation.
                        sSection = tempManager.Sites(siteName).GetWebConfiguration().GetSection("system.web/globalization")
                        ' The argument list matches the one used for compilation, profile and
                        ' trust; only the section passed in differs.
                        front = New dataCollector(sSection, _serverName, siteName, siteID, False, "", "", True, False, False, False)

                        ' Stores this site's globalization settings; nothing is stored for a site
                        ' whose section lookup threw.
                        front.getGlobalizationProperties(connection)


                        If processStatusUpdater.IsCancelRequested Then
                            processStatusUpdater.CancelProcess()
                            If isCanceled Then
                                Exit For
                            End If
                        End If

                    Catch err As Exception
                        ' A failing site is logged and skipped; the others in this pass are still
                        ' stored.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectGlobalizationData - " + siteName, err.Message)
                    Finally
                        ' Because this is in Finally, a site whose read failed still gets a
                        ' progress report; the 2nd of 5 sites gives 40.
                        processStatusUpdater.OnProcessStatusUpdate("Processing '" + siteName + "'", (index / totalCount) * 100)
                        front = Nothing
                        sSection = Nothing

                        eachSite = Nothing
                        If tempManager IsNot Nothing Then tempManager.Dispose()
                        tempManager = Nothing
                    End Try


                Next
            End If
        Catch ex As Exception
            ' Failures before or around the loop end up here; the method then returns without
            ' rethrowing.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectGlobalizationData", ex.Message)
        Finally
            sitecoll = Nothing

            manager.Dispose()
            manager = Nothing

            ' The connection is closed and released whether the pass finished, was cancelled or
            ' failed.
            arkDB.CloseConnection(connection)
            arkDB = Nothing

        End Try


    End Sub
#End Region

#Region "CollectProfileData"

    ''' <summary>
    ''' Same flow as CollectMIMETypeData, for system.web/profile, stored by getProfileProperties.
    ''' </summary>
    Private Sub CollectProfileData()
        Dim manager As ServerManager = Nothing
        Dim arkDB As DataBase

        Dim totalCount, index As Integer

        Dim siteName As String = String.Empty
        Dim siteID As String = String.Empty

        Dim connection As Object = Nothing
        Dim front As Object

        Dim sitecoll As SiteCollection
        Dim eachSite As Site

        arkDB = Nothing
        eachSite = Nothing
        sitecoll = Nothing

        ' The same call outside the Try as in the other passes; an unreachable server ends the
        ' method before any database work.
        manager = ServerManager.OpenRemote(_serverName)

        arkDB = New DataBase

        Try
            If arkDB.OpenConnection(connection, _mdbPath) Then

                ' A totalCount of zero leaves the progress calculation unused, since the loop body
                ' never runs.
                totalCount = manager.Sites.Count
                index = 0

                sitecoll = manager.Sites

                For Each eachSite In sitecoll
                    index = index + 1
                    Dim sSection As ConfigurationSection = Nothing
                    front = Nothing
                    Dim tempManager As ServerManager = Nothing

                    Try
                        siteName = eachSite.Name
                        siteID = eachSite.Id

                        tempManager = ServerManager.OpenRemote(_serverName)
                        ' Profile settings are read from the site's configuration through the
                        ' per-site manager.
                        sSection = tempManager.Sites(siteName).GetWebConfiguration().GetSection("system.web/profile")
                        ' Same constructor arguments as the other system.web collectors.
                        front = New dataCollector(sSection, _serverName, siteName, siteID, False, "", "", True, False, False, False)

                        ' Late bound, so a call that cannot be made fails only when a site reaches
                        ' it, and is logged for that site.
                        front.getProfileProperties(connection)


                        If processStatusUpdater.IsCancelRequested Then
                            processStatusUpdater.CancelProcess()
                            If isCanceled Then
                                Exit For
                            End If
                        End If

                    Catch err As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectProfileData - " + siteName, err.Message)
                    Finally
                        ' For the only site on a server, index / totalCount is 1 / 1, so progress
                        ' goes straight to 100.
                        processStatusUpdater.OnProcessStatusUpdate("Processing '" + siteName + "'", (index / totalCount) * 100)
                        front = Nothing
                        sSection = Nothing

                        eachSite = Nothing
                        If tempManager IsNot Nothing Then tempManager.Dispose()
                        tempManager = Nothing
                    End Try


                Next
            End If
        Catch ex As Exception
            ' Nothing is rethrown; callers learn of a failure here only from the log.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectProfileData", ex.Message)
        Finally
            sitecoll = Nothing

            manager.Dispose()
            manager = Nothing

            ' Closed after the shared manager is disposed.
            arkDB.CloseConnection(connection)
            arkDB = Nothing

        End Try


    End Sub
#End Region

#Region "CollectTrustData"

    ''' <summary>
    ''' Same flow as CollectMIMETypeData, for system.web/trust, stored by getTrustProperties.
    ''' </summary>
    Private Sub CollectTrustData()
        Dim manager As ServerManager = Nothing
        Dim arkDB As DataBase

        Dim totalCount, index As Integer

        Dim siteName As String = String.Empty
        Dim siteID As String = String.Empty

        Dim connection As Object = Nothing
        Dim front As Object

        Dim sitecoll As SiteCollection
        Dim eachSite As Site

        arkDB = Nothing
        eachSite = Nothing
        sitecoll = Nothing

        ' This pass follows the same opening order as the others: server first, then database.
        manager = ServerManager.OpenRemote(_serverName)

        arkDB = New DataBase

        Try
            If arkDB.OpenConnection(connection, _mdbPath) Then

                ' The count is taken once before the loop, as in every pass.
                totalCount = manager.Sites.Count
                index = 0

                sitecoll = manager.Sites

                For Each eachSite In sitecoll
                    index = index + 1
                    Dim sSection As ConfigurationSection = Nothing
                    front = Nothing
                    Dim tempManager As ServerManager = Nothing

                    Try
                        siteName = eachSite.Name
                        siteID = eachSite.Id

                        tempManager = ServerManager.OpenRemote(_serverName)
                        ' The trust section is read per site through its own manager.
                        sSection = tempManager.Sites(siteName).GetWebConfiguration().GetSection("system.web/trust")
                        ' Same argument pattern as compilation, globalization and profile.
                        front = New dataCollector(sSection, _serverName, siteName, siteID, False, "", "", True, False, False, False)

                        ' Stores this site's trust settings through the shared connection.
                        front.getTrustProperties(connection)

                        ' As in the other collectors, a cancel is honoured only between sites,
                        ' after this site's data has been stored.
                        If processStatusUpdater.IsCancelRequested Then
                            processStatusUpdater.CancelProcess()
                            If isCanceled Then
                                Exit For
                            End If
                        End If

                    Catch err As Exception
                        ' Trust errors go under "WebSites", with the site name in the text.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectTrustData - " + siteName, err.Message)
                    Finally
                        ' Progress is reported for every site reached; the 7th of 10 sites gives
                        ' 70.
                        processStatusUpdater.OnProcessStatusUpdate("Processing '" + siteName + "'", (index / totalCount) * 100)
                        front = Nothing
                        sSection = Nothing

                        eachSite = Nothing
                        If tempManager IsNot Nothing Then tempManager.Dispose()
                        tempManager = Nothing
                    End Try


                Next
            End If
        Catch ex As Exception
            ' Failures outside the per-site Try are logged here and not rethrown.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectTrustData", ex.Message)
        Finally
            sitecoll = Nothing

            manager.Dispose()
            manager = Nothing

            ' The last step of the pass: the connection is closed after every site has been
            ' handled or the loop was left.
            arkDB.CloseConnection(connection)
            arkDB = Nothing

        End Try


    End Sub
#End Region


End Class

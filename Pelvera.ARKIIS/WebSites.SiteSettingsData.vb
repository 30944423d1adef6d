' Gathers per-site IIS configuration from the server named by _serverName and saves it into the
' client database at _mdbPath, with one configuration area per method. Each Collect method follows
' the same path. It opens a ServerManager to count and enumerate the sites and opens the database
' connection. Then, for each site, it opens a second ServerManager, reads one part of the site's
' web configuration and passes it to a dataCollector along with the server, site name and site id,
' and that collector writes into the shared connection. Progress and cancellation go through the
' form's processStatusUpdater and isCanceled members. Errors are written to the error log instead
' of being raised, both per site and per method.
Imports System.text
Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKIIS.UIManagement.Modules
Imports Microsoft.Web.Administration
Imports Pelvera.ARKIIS.Common
Imports System.Data.OleDb
Imports Pelvera.ARKIIS.Reporting
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.Form
Imports Pelvera.ARKIIS.UIManagement

Partial Public Class WebSites
    Inherits System.Windows.Forms.Form
    Implements IToolBarUpdate
    Implements IWebSitesInfo
    Implements IFavoriteGroupsInfo

#Region "Variable Declarations Starts"


#End Region 'Variable Declarations Ends

#Region "Utility Functions Starts"

    ''' <summary>
    ''' Reads the directoryBrowse section of each site, which holds the IIS directory browsing
    ''' settings, and stores it through getDirectoryBrowsing. The five methods below repeat this
    ''' skeleton and differ only in the section read and the collector method called, so a change to
    ''' the loop, progress or cleanup logic here usually has to be repeated in all of them.
    ''' </summary>
    Private Sub CollectDirectoryBrowsingData()
        Dim _sourceServerManager As Microsoft.Web.Administration.ServerManager = Nothing
        Dim _mdbConnection As Common.DataBase = Nothing
        Dim _itemsCount As Integer
        ' Passed to OpenConnection and then to every per-site collector call, so all sites write
        ' through the one connection that the outer Finally closes.
        Dim _oconnection As Object = Nothing
        Dim _processCount As Integer
        Dim _siteCollection As Microsoft.Web.Administration.SiteCollection = Nothing
        Dim _eachSite As Microsoft.Web.Administration.Site = Nothing
        ' These live outside the loop, so the Catch and Finally blocks use whatever the current
        ' iteration last assigned. If reading the name fails, the log entry and progress text
        ' carry the previous site's name, or an empty one on the first site.
        Dim _siteName As String = String.Empty
        Dim _siteId As String = String.Empty

        ' OpenRemote is called before the Try, so a failure here propagates to the caller without
        ' being logged, and the outer Finally is never entered.
        _sourceServerManager = Microsoft.Web.Administration.ServerManager.OpenRemote(_serverName)
        _mdbConnection = New Common.DataBase
        Try
            ' Nothing is collected unless OpenConnection reports success; on False the method goes
            ' straight to the outer Finally.
            If (_mdbConnection.OpenConnection(_oconnection, _mdbPath)) Then
                ' Get the count of Websites
                _itemsCount = _sourceServerManager.Sites.Count
                ' Counts sites visited, failed ones included; together with _itemsCount it gives
                ' the percentage reported for each site.
                _processCount = 0
                _siteCollection = _sourceServerManager.Sites

                ' Enumerates the same collection that was counted above, so the last site reports
                ' 100 percent. With no sites the body never runs and the division in the Finally
                ' is never reached.
                For Each _eachSite In _siteCollection
                    _processCount += 1
                    Dim _dataSection As Microsoft.Web.Administration.ConfigurationSection = Nothing
                    Dim _clsdataCollector As Object = Nothing
                    Dim _sourceServerManagerRemote As Microsoft.Web.Administration.ServerManager = Nothing
                    ' Each site has its own Try, so one site's failure is logged under its name
                    ' and the loop moves on to the next site.
                    Try
                        ' Get the properties of current site
                        _siteName = _eachSite.Name
                        _siteId = _eachSite.Id
                        ' A separate ServerManager opened to the same server reads this site's
                        ' configuration; the outer one only supplies the site list. This one is
                        ' disposed in the Finally of every iteration, including failed and
                        ' cancelled ones.
                        _sourceServerManagerRemote = Microsoft.Web.Administration.ServerManager.OpenRemote(_serverName)
                        ' The site is looked up again by name in the new manager, and
                        ' GetWebConfiguration returns the configuration at the site's root, so
                        ' only root-level directory browsing settings are read.
                        _dataSection = _sourceServerManagerRemote.Sites(_siteName).GetWebConfiguration().GetSection("system.webServer/directoryBrowse")
                        ' The collector is typed Object, so the call below is late bound. A
                        ' misnamed or mismatched member is only found at run time, and the
                        ' per-site Catch logs it.
                        _clsdataCollector = New dataCollector(_dataSection, _serverName, _siteName, _siteId)
                        ' Save the properties of current site in Client Db
                        _clsdataCollector.getDirectoryBrowsing(_oconnection)
                        ' Cancellation is checked only after the current site has been handed to
                        ' the collector, so a stop request still lets the site in hand finish. If
                        ' that site threw first, the check waits for the next site that succeeds.
                        If processStatusUpdater.IsCancelRequested Then
                            processStatusUpdater.CancelProcess()
                            ' After CancelProcess, the isCanceled field decides the outcome: True
                            ' leaves the loop, and False goes on to the next site.
                            If isCanceled Then
                                Exit For
                            Else
                                Continue For
                            End If
                        End If
                    Catch ex As Exception
                        ' Write Error in log file
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectDirectoryBrowsingData - " + _siteName, ex.Message)
                    Finally
                        ' Runs for every site, including ones that failed or hit Exit For. VB's /
                        ' on Integers yields a Double, so with 4 sites the third reports 3 / 4 *
                        ' 100 = 75 rather than 0.
                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & _siteName & "'", _processCount / _itemsCount * 100)
                        _clsdataCollector = Nothing
                        _dataSection = Nothing
                        ' Clearing the loop variable does not disturb enumeration, because the
                        ' next iteration of For Each assigns it again.
                        _eachSite = Nothing
                        ' The guard covers iterations where OpenRemote itself threw and left the
                        ' variable Nothing.
                        If _sourceServerManagerRemote IsNot Nothing Then _sourceServerManagerRemote.Dispose()
                        _sourceServerManagerRemote = Nothing
                    End Try
                Next
            End If
        Catch ex As Exception
            ' Write Error in log file
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectDirectoryBrowsingData", ex.Message)
        Finally
            ' Runs whether the loop completed, was left through cancellation or was cut short by
            ' an exception caught above. CloseConnection is called even when OpenConnection
            ' returned False.
            _siteCollection = Nothing
            _sourceServerManager.Dispose()
            _sourceServerManager = Nothing
            _mdbConnection.CloseConnection(_oconnection)
            _mdbConnection = Nothing
        End Try
    End Sub


    ''' <summary>
    ''' Same skeleton as CollectDirectoryBrowsingData, reading the httpErrors section, which holds
    ''' the IIS custom error page settings, and saving it through getErrorPageProperties.
    ''' </summary>
    Private Sub CollectErrorPageData()
        Dim _sourceServerManager As Microsoft.Web.Administration.ServerManager = Nothing
        Dim _mdbConnection As Common.DataBase = Nothing
        Dim _itemsCount As Integer
        Dim _oconnection As Object = Nothing
        Dim _processCount As Integer
        Dim _siteCollection As Microsoft.Web.Administration.SiteCollection = Nothing
        Dim _eachSite As Microsoft.Web.Administration.Site = Nothing
        Dim _siteName As String = String.Empty
        Dim _siteId As String = String.Empty

        _sourceServerManager = Microsoft.Web.Administration.ServerManager.OpenRemote(_serverName)
        _mdbConnection = New Common.DataBase
        Try
            ' If the database cannot be opened, no site is read and the progress bar is never
            ' updated by this method.
            If (_mdbConnection.OpenConnection(_oconnection, _mdbPath)) Then
                ' Get the count of Websites
                _itemsCount = _sourceServerManager.Sites.Count
                _processCount = 0
                _siteCollection = _sourceServerManager.Sites

                For Each _eachSite In _siteCollection
                    _processCount += 1
                    Dim _dataSection As Microsoft.Web.Administration.ConfigurationSection = Nothing
                    Dim _clsdataCollector As Object = Nothing
                    Dim _sourceServerManagerRemote As Microsoft.Web.Administration.ServerManager = Nothing
                    Try
                        ' Get the properties of current site
                        _siteName = _eachSite.Name
                        _siteId = _eachSite.Id
                        _sourceServerManagerRemote = Microsoft.Web.Administration.ServerManager.OpenRemote(_serverName)
                        ' Only the site-root configuration is read, so error pages defined on
                        ' child applications are not collected by this call.
                        _dataSection = _sourceServerManagerRemote.Sites(_siteName).GetWebConfiguration().GetSection("system.webServer/httpErrors")
                        _clsdataCollector = New dataCollector(_dataSection, _serverName, _siteName, _siteId)
                        ' Save the properties of current site in Client Db
                        _clsdataCollector.getErrorPageProperties(_oconnection)
                        ' Acted on only after the current site's error pages have been passed to
                        ' the collector.
                        If processStatusUpdater.IsCancelRequested Then
                            processStatusUpdater.CancelProcess()
                            If isCanceled Then
                                Exit For
                            Else
                                Continue For
                            End If
                        End If
                    Catch ex As Exception
                        ' Write Error in log file
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectErrorPageData - " + _siteName, ex.Message)
                    Finally
                        ' With a single site the only iteration reports 1 / 1 * 100 = 100, and the
                        ' status text names that site even when it failed.
                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & _siteName & "'", _processCount / _itemsCount * 100)
                        _dataSection = Nothing
                        _eachSite = Nothing
                        _clsdataCollector = Nothing
                        ' The per-site manager is released before the next iteration opens a new
                        ' one, so at most two managers are open at once.
                        If _sourceServerManagerRemote IsNot Nothing Then _sourceServerManagerRemote.Dispose()
                        _sourceServerManagerRemote = Nothing
                    End Try

                Next
            End If
        Catch ex As Exception
            ' Write Error in log file
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectErrorPageData", ex.Message)
        Finally
            ' The outer manager is disposed only here, after the loop no longer needs its Sites
            ' collection.
            _siteCollection = Nothing
            _sourceServerManager.Dispose()
            _sourceServerManager = Nothing
            _mdbConnection.CloseConnection(_oconnection)
            _mdbConnection = Nothing
        End Try
    End Sub


    ''' <summary>
    ''' Collects failed request tracing rules from each site's tracing/traceFailedRequests section
    ''' and saves them through getFailedRequestTracing, following the same per-site open, read,
    ''' save, check and report sequence.
    ''' </summary>
    Private Sub CollectFRTracingData()

        Dim _sourceServerManager As Microsoft.Web.Administration.ServerManager = Nothing
        Dim _mdbConnection As Common.DataBase = Nothing
        Dim _itemsCount As Integer
        Dim _oconnection As Object = Nothing
        Dim _processCount As Integer
        Dim _siteCollection As Microsoft.Web.Administration.SiteCollection = Nothing
        Dim _eachSite As Microsoft.Web.Administration.Site = Nothing
        Dim _siteName As String = String.Empty
        Dim _siteId As String = String.Empty

        _sourceServerManager = Microsoft.Web.Administration.ServerManager.OpenRemote(_serverName)
        _mdbConnection = New Common.DataBase
        Try
            ' The whole collection depends on this connection; when it fails, the method only runs
            ' its cleanup.
            If (_mdbConnection.OpenConnection(_oconnection, _mdbPath)) Then
                ' Get the count of Websites
                _itemsCount = _sourceServerManager.Sites.Count
                _processCount = 0
                _siteCollection = _sourceServerManager.Sites

                For Each _eachSite In _siteCollection
                    _processCount += 1
                    Dim _dataSection As Microsoft.Web.Administration.ConfigurationSection = Nothing
                    Dim _clsdataCollector As Object = Nothing
                    Dim _sourceServerManagerRemote As Microsoft.Web.Administration.ServerManager = Nothing
                    Try
                        ' Get the properties of current site
                        _siteName = _eachSite.Name
                        _siteId = _eachSite.Id
                        _sourceServerManagerRemote = Microsoft.Web.Administration.ServerManager.OpenRemote(_serverName)
                        ' The section path is nested two levels under system.webServer. Any
                        ' exception from the lookup or GetSection is logged under
                        ' CollectFRTracingData together with the site name.
                        _dataSection = _sourceServerManagerRemote.Sites(_siteName).GetWebConfiguration().GetSection("system.webServer/tracing/traceFailedRequests")
                        _clsdataCollector = New dataCollector(_dataSection, _serverName, _siteName, _siteId)
                        ' Save the properties of current site in Client Db
                        _clsdataCollector.getFailedRequestTracing(_oconnection)
                        ' A cancel request is acted on only after getFailedRequestTracing has
                        ' returned for the current site.
                        If processStatusUpdater.IsCancelRequested Then
                            processStatusUpdater.CancelProcess()
                            If isCanceled Then
                                Exit For
                            Else
                                Continue For
                            End If
                        End If
                    Catch ex As Exception
                        ' Write Error in log file
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectFRTracingData - " + _siteName, ex.Message)
                    Finally
                        ' For example, with 5 sites the second iteration reports 2 / 5 * 100 = 40
                        ' percent, whether or not its tracing rules were saved.
                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & _siteName & "'", _processCount / _itemsCount * 100)
                        _clsdataCollector = Nothing
                        _dataSection = Nothing
                        _eachSite = Nothing
                        If _sourceServerManagerRemote IsNot Nothing Then _sourceServerManagerRemote.Dispose()
                        _sourceServerManagerRemote = Nothing
                    End Try
                Next
            End If
        Catch ex As Exception
            ' Write Error in log file
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectFRTracingData", ex.Message)
        Finally
            _siteCollection = Nothing
            ' Disposing here ends the outer manager whose Sites collection supplied the loop and
            ' the item count.
            _sourceServerManager.Dispose()
            _sourceServerManager = Nothing
            _mdbConnection.CloseConnection(_oconnection)
            _mdbConnection = Nothing
        End Try
    End Sub


    ''' <summary>
    ''' Reads each site's handlers section, which lists the IIS handler mappings, and saves it
    ''' through getHandlerMappingProperties, using the same skeleton as the methods above.
    ''' </summary>
    Private Sub CollectHandlerMappingData()

        Dim _sourceServerManager As Microsoft.Web.Administration.ServerManager = Nothing
        Dim _mdbConnection As Common.DataBase = Nothing
        Dim _itemsCount As Integer
        Dim _oconnection As Object = Nothing
        Dim _processCount As Integer
        Dim _siteCollection As Microsoft.Web.Administration.SiteCollection = Nothing
        Dim _eachSite As Microsoft.Web.Administration.Site = Nothing
        Dim _siteName As String = String.Empty
        Dim _siteId As String = String.Empty

        _sourceServerManager = Microsoft.Web.Administration.ServerManager.OpenRemote(_serverName)
        _mdbConnection = New Common.DataBase
        Try
            If (_mdbConnection.OpenConnection(_oconnection, _mdbPath)) Then
                ' Get the count of Websites
                _itemsCount = _sourceServerManager.Sites.Count
                _processCount = 0
                _siteCollection = _sourceServerManager.Sites

                For Each _eachSite In _siteCollection
                    _processCount += 1
                    Dim _dataSection As Microsoft.Web.Administration.ConfigurationSection = Nothing
                    Dim _clsdataCollector As Object = Nothing
                    Dim _sourceServerManagerRemote As Microsoft.Web.Administration.ServerManager = Nothing
                    Try
                        ' Get the properties of current site
                        _siteName = _eachSite.Name
                        _siteId = _eachSite.Id
                        _sourceServerManagerRemote = Microsoft.Web.Administration.ServerManager.OpenRemote(_serverName)
                        ' The handler list comes from the site root; a failure in the name lookup
                        ' or section read skips only this site.
                        _dataSection = _sourceServerManagerRemote.Sites(_siteName).GetWebConfiguration().GetSection("system.webServer/handlers")
                        _clsdataCollector = New dataCollector(_dataSection, _serverName, _siteName, _siteId)
                        ' Save the properties of current site in Client Db
                        _clsdataCollector.getHandlerMappingProperties(_oconnection)
                        If processStatusUpdater.IsCancelRequested Then
                            processStatusUpdater.CancelProcess()
                            If isCanceled Then
                                Exit For
                            Else
                                Continue For
                            End If
                        End If
                    Catch ex As Exception
                        ' Write Error in log file
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectHandlerMappingData - " + _siteName, ex.Message)
                    Finally
                        ' With 8 sites the sixth iteration reports 6 / 8 * 100 = 75, including
                        ' when an exception skipped the save.
                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & _siteName & "'", _processCount / _itemsCount * 100)
                        _clsdataCollector = Nothing
                        _dataSection = Nothing
                        _eachSite = Nothing
                        If _sourceServerManagerRemote IsNot Nothing Then _sourceServerManagerRemote.Dispose()
                        _sourceServerManagerRemote = Nothing
                    End Try
                Next
            End If
        Catch ex As Exception
            ' Write Error in log file
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectHandlerMappingData", ex.Message)
        Finally
            _siteCollection = Nothing
            _sourceServerManager.Dispose()
            _sourceServerManager = Nothing
            ' The connection is closed only after every site, or the cancelled portion of them,
            ' has been processed.
            _mdbConnection.CloseConnection(_oconnection)
            _mdbConnection = Nothing
        End Try
    End Sub


    ''' <summary>
    ''' Differs from its siblings in what it passes on. The whole site Configuration, not one
    ''' section, goes to getHTTPHeadersProperties, and dataCollector is built with the
    ''' three-argument constructor that takes no section, so the collector chooses which sections to
    ''' read.
    ''' </summary>
    Private Sub CollectHTTPHeadersData()

        Dim _sourceServerManager As Microsoft.Web.Administration.ServerManager = Nothing
        Dim _mdbConnection As Common.DataBase = Nothing
        Dim _itemsCount As Integer
        Dim _oconnection As Object = Nothing
        Dim _processCount As Integer
        Dim _siteCollection As Microsoft.Web.Administration.SiteCollection = Nothing
        Dim _eachSite As Microsoft.Web.Administration.Site = Nothing
        Dim _siteName As String = String.Empty
        Dim _siteId As String = String.Empty

        _sourceServerManager = Microsoft.Web.Administration.ServerManager.OpenRemote(_serverName)
        _mdbConnection = New Common.DataBase
        Try
            If (_mdbConnection.OpenConnection(_oconnection, _mdbPath)) Then
                ' Get the count of Websites
                _itemsCount = _sourceServerManager.Sites.Count
                _processCount = 0
                _siteCollection = _sourceServerManager.Sites

                For Each _eachSite In _siteCollection
                    _processCount += 1
                    ' Typed Configuration rather than ConfigurationSection because it holds the
                    ' result of GetWebConfiguration itself.
                    Dim _dataSection As Microsoft.Web.Administration.Configuration = Nothing
                    Dim _clsdataCollector As Object = Nothing
                    Dim _sourceServerManagerRemote As Microsoft.Web.Administration.ServerManager = Nothing
                    Try
                        ' Get the properties of current site
                        _siteName = _eachSite.Name
                        _siteId = _eachSite.Id
                        _sourceServerManagerRemote = Microsoft.Web.Administration.ServerManager.OpenRemote(_serverName)
                        ' No GetSection call here, so a missing section cannot fail at this point;
                        ' any such failure surfaces inside the collector and is logged by the
                        ' per-site Catch.
                        _dataSection = _sourceServerManagerRemote.Sites(_siteName).GetWebConfiguration()
                        _clsdataCollector = New dataCollector(_serverName, _siteName, _siteId)
                        ' Save the properties of current site in Client Db
                        _clsdataCollector.getHTTPHeadersProperties(_dataSection, _oconnection)
                        If processStatusUpdater.IsCancelRequested Then
                            processStatusUpdater.CancelProcess()
                            If isCanceled Then
                                Exit For
                            Else
                                Continue For
                            End If
                        End If
                    Catch ex As Exception
                        ' Write Error in log file
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectHTTPHeadersData - " + _siteName, ex.Message)
                    Finally
                        ' Reported after each site exactly as in the other methods, so progress
                        ' for this area advances at the same pace.
                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & _siteName & "'", _processCount / _itemsCount * 100)
                        _clsdataCollector = Nothing
                        _dataSection = Nothing
                        _eachSite = Nothing
                        If _sourceServerManagerRemote IsNot Nothing Then _sourceServerManagerRemote.Dispose()
                        _sourceServerManagerRemote = Nothing
                    End Try

                Next
            End If
        Catch ex As Exception
            ' Write Error in log file
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectHTTPHeadersData", ex.Message)
        Finally
            _siteCollection = Nothing
            _sourceServerManager.Dispose()
            _sourceServerManager = Nothing
            ' Same cleanup order as the other methods: release the remote manager, then close the
            ' database connection.
            _mdbConnection.CloseConnection(_oconnection)
            _mdbConnection = Nothing
        End Try
    End Sub


    ''' <summary>
    ''' Reads each site's isapiFilters section, which lists the ISAPI filters registered in IIS, and
    ''' saves it through getIsAPIFilterProperties, using the same per-site sequence.
    ''' </summary>
    Private Sub CollectISAPIFiltersData()
        Dim _sourceServerManager As Microsoft.Web.Administration.ServerManager = Nothing
        Dim _mdbConnection As Common.DataBase = Nothing
        Dim _itemsCount As Integer
        Dim _oconnection As Object = Nothing
        Dim _processCount As Integer
        Dim _siteCollection As Microsoft.Web.Administration.SiteCollection = Nothing
        Dim _eachSite As Microsoft.Web.Administration.Site = Nothing
        Dim _siteName As String = String.Empty
        Dim _siteId As String = String.Empty

        _sourceServerManager = Microsoft.Web.Administration.ServerManager.OpenRemote(_serverName)
        _mdbConnection = New Common.DataBase
        Try
            If (_mdbConnection.OpenConnection(_oconnection, _mdbPath)) Then
                ' Get the count of Websites
                _itemsCount = _sourceServerManager.Sites.Count
                _processCount = 0
                _siteCollection = _sourceServerManager.Sites

                For Each _eachSite In _siteCollection
                    _processCount += 1
                    Dim _dataSection As Microsoft.Web.Administration.ConfigurationSection = Nothing
                    Dim _clsdataCollector As Object = Nothing
                    Dim _sourceServerManagerRemote As Microsoft.Web.Administration.ServerManager = Nothing
                    Try
                        ' Get the properties of current site
                        _siteName = _eachSite.Name
                        _siteId = _eachSite.Id
                        _sourceServerManagerRemote = Microsoft.Web.Administration.ServerManager.OpenRemote(_serverName)
                        ' Only the filters visible in the site-root configuration are read.
                        _dataSection = _sourceServerManagerRemote.Sites(_siteName).GetWebConfiguration().GetSection("system.webServer/isapiFilters")
                        _clsdataCollector = New dataCollector(_dataSection, _serverName, _siteName, _siteId)
                        ' Save the properties of current site in Client Db
                        _clsdataCollector.getIsAPIFilterProperties(_oconnection)
                        If processStatusUpdater.IsCancelRequested Then
                            processStatusUpdater.CancelProcess()
                            If isCanceled Then
                                Exit For
                            Else
                                Continue For
                            End If
                        End If
                    Catch ex As Exception
                        ' Write Error in log file
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectISAPIFiltersData - " + _siteName, ex.Message)
                    Finally
                        ' With 10 sites the first iteration reports 1 / 10 * 100 = 10 percent.
                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & _siteName & "'", _processCount / _itemsCount * 100)
                        _clsdataCollector = Nothing
                        _dataSection = Nothing
                        _eachSite = Nothing
                        If _sourceServerManagerRemote IsNot Nothing Then _sourceServerManagerRemote.Dispose()
                        _sourceServerManagerRemote = Nothing
                    End Try
                Next
            End If
        Catch ex As Exception
            ' Write Error in log file
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectISAPIFiltersData", ex.Message)
        Finally
            _siteCollection = Nothing
            _sourceServerManager.Dispose()
            _sourceServerManager = Nothing
            ' CloseConnection receives the same object that every per-site call wrote through.
            _mdbConnection.CloseConnection(_oconnection)
            _mdbConnection = Nothing
        End Try
    End Sub


    ''' <summary>
    ''' Reads each site's staticContent section, which holds the IIS MIME type mappings, and saves
    ''' it through getMIMETypePropeties, using the same skeleton as the other Collect methods.
    ''' </summary>
    Private Sub CollectMIMETypeData()
        Dim _sourceServerManager As Microsoft.Web.Administration.ServerManager = Nothing
        Dim _mdbConnection As Common.DataBase = Nothing
        Dim _itemsCount As Integer
        Dim _oconnection As Object = Nothing
        Dim _processCount As Integer
        Dim _siteCollection As Microsoft.Web.Administration.SiteCollection = Nothing
        Dim _eachSite As Microsoft.Web.Administration.Site = Nothing
        Dim _siteName As String = String.Empty
        Dim _siteId As String = String.Empty

        _sourceServerManager = Microsoft.Web.Administration.ServerManager.OpenRemote(_serverName)
        _mdbConnection = New Common.DataBase
        Try
            If (_mdbConnection.OpenConnection(_oconnection, _mdbPath)) Then
                ' Get the count of Websites
                _itemsCount = _sourceServerManager.Sites.Count
                _processCount = 0
                _siteCollection = _sourceServerManager.Sites

                For Each _eachSite In _siteCollection
                    _processCount += 1
                    Dim _dataSection As Microsoft.Web.Administration.ConfigurationSection = Nothing
                    Dim _clsdataCollector As Object = Nothing
                    Dim _sourceServerManagerRemote As Microsoft.Web.Administration.ServerManager = Nothing
                    Try
                        ' Get the properties of current site
                        _siteName = _eachSite.Name
                        _siteId = _eachSite.Id
                        _sourceServerManagerRemote = Microsoft.Web.Administration.ServerManager.OpenRemote(_serverName)
                        ' staticContent is read at the site root, and each site gets its own
                        ' freshly opened manager for the read.
                        _dataSection = _sourceServerManagerRemote.Sites(_siteName).GetWebConfiguration().GetSection("system.webServer/staticContent")
                        _clsdataCollector = New dataCollector(_dataSection, _serverName, _siteName, _siteId)
                        ' Save the properties of current site in Client Db
                        _clsdataCollector.getMIMETypePropeties(_oconnection)
                        If processStatusUpdater.IsCancelRequested Then
                            processStatusUpdater.CancelProcess()
                            If isCanceled Then
                                Exit For
                            Else
                                Continue For
                            End If
                        End If
                    Catch ex As Exception
                        ' Write Error in log file
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectMIMETypeData - " + _siteName, ex.Message)
                    Finally
                        ' Runs even when this site threw, so the bar still advances to 100 percent
                        ' once the last site is visited.
                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & _siteName & "'", _processCount / _itemsCount * 100)
                        _clsdataCollector = Nothing
                        _dataSection = Nothing
                        _eachSite = Nothing
                        If _sourceServerManagerRemote IsNot Nothing Then _sourceServerManagerRemote.Dispose()
                        _sourceServerManagerRemote = Nothing
                    End Try
                Next
            End If
        Catch ex As Exception
            ' Write Error in log file
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectMIMETypeData", ex.Message)
        Finally
            _siteCollection = Nothing
            _sourceServerManager.Dispose()
            _sourceServerManager = Nothing
            ' Closing here ends the shared connection for this configuration area; each Collect
            ' method opens and closes its own.
            _mdbConnection.CloseConnection(_oconnection)
            _mdbConnection = Nothing
        End Try
    End Sub

#End Region 'Utility Functions Ends
End Class

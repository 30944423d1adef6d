' Reads one IIS configuration area for a single named website on the server in _serverName and
' passes it to a dataCollector, together with a connection to the database at _mdbPath. All six
' methods follow the same path. Each opens a ServerManager and the database, then looks the site
' up by name. It then opens a second ServerManager to read the site-level section (or, for HTTP
' headers, the whole site configuration) and calls one dataCollector get method. Last, it checks
' whether the user asked to cancel. Each reports progress from the shared CountSelectedSite and
' SiteCountForSelectedSite counters, and its Finally blocks dispose both managers and close the
' database connection on every path past the first OpenRemote.
Imports Microsoft.Web.Administration
Imports Pelvera.ARKIIS.Common
Imports Pelvera.ARKIIS.Reporting
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.UI

Partial Public Class Common
    Implements ISchedule, ICustomReports, IDisposable

    ''' <summary>
    ''' Collects the urlCompression section for one site. Exceptions raised inside the Try blocks
    ''' are logged under "WebSites" and do not reach the caller, which must rely on the error log to
    ''' learn of a failure.
    ''' </summary>
    Private Sub CollectCompressionData(ByVal selectedWebSite As String)
        Dim sm As ServerManager = Nothing
        Dim dbObject As DataBase
        Dim mdbConnection As Object
        Dim currentSite As Site
        Dim webSiteName As String = String.Empty
        Dim webSiteID As String = String.Empty
        mdbConnection = Nothing
        dbObject = Nothing
        currentSite = Nothing
        'Open the server
        sm = ServerManager.OpenRemote(_serverName)
        ' The ServerManager is opened before the Try, so a failure to reach _serverName leaves
        ' this method unlogged. Once past that point, sm is never Nothing, which is why the outer
        ' Finally can dispose it without a check.
        dbObject = New DataBase
        ' When OpenConnection returns anything but True, no site is read and control goes straight
        ' to the outer Finally, which still calls CloseConnection.
        Try
            'Open connection for DB
            If dbObject.OpenConnection(mdbConnection, _mdbPath) = True Then
                'Collect Compression information for the selected WebSite
                Try
                    ' The site is found by the name passed in. If the lookup throws, the error is
                    ' logged with that name and Exit Sub leaves the method, but VB still runs the
                    ' outer Finally, so sm is disposed and the connection closed.
                    currentSite = sm.Sites.Item(selectedWebSite)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectCompressionData - " + selectedWebSite, ex.Message)
                    Exit Sub
                End Try
                Dim SectionInfo As ConfigurationSection = Nothing
                Dim mySection As Object = Nothing
                Dim mySectionSM As ServerManager = Nothing
                Try
                    webSiteName = currentSite.Name
                    webSiteID = currentSite.Id
                    ' A second manager is opened and the site is fetched again from it by
                    ' currentSite.Name. The first manager's Site object only supplies the name and
                    ' ID. This manager is disposed in the inner Finally, before the outer one
                    ' disposes sm.
                    mySectionSM = ServerManager.OpenRemote(_serverName)
                    ' GetWebConfiguration with no path reads the configuration at the site root,
                    ' so the urlCompression values are those in effect there, inherited ones
                    ' included.
                    SectionInfo = mySectionSM.Sites(webSiteName).GetWebConfiguration().GetSection("system.webServer/urlCompression")
                    'Collect Compression Properties
                    mySection = New dataCollector(SectionInfo, _serverName, webSiteName, webSiteID, False, "", "", False, False, False, False)
                    ' mySection is typed Object, so this call is late-bound. The member is found
                    ' by name at run time, and a missing or misspelled one raises an exception
                    ' that the Catch below logs.
                    mySection.getCompressionProperties(mdbConnection)
                    ' Cancellation is polled only after the collector returns, so a request made
                    ' during the read takes effect once this site's section has been processed.
                    If processStatusUpdater.IsCancelRequested Then
                        processStatusUpdater.CancelProcess()

                        ' isCanceled is tested after CancelProcess, and only then is a report-type
                        ' flag raised. The checks run in order: power export, comparison reports,
                        ' then a selected favorites group. If several modes are on, only the first
                        ' one matched is marked.
                        If isCanceled = True Then

                            If ISPowerExport Then
                                IsCancelPowerExportScheduling = True
                            ElseIf IsComparisonReports Then
                                IsCancelComparisonReports = True
                            ElseIf _isgroupNameSelected Then
                                IsCancelFavoritesReports = True
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectCompressionData - " + webSiteName, ex.Message)
                Finally
                    ' Runs after success, error or cancel alike. With CountSelectedSite 3 and
                    ' SiteCountForSelectedSite 12, the value is 3 / 12.0 * 100 = 25. Because the
                    ' division is floating-point, a zero total gives Infinity or NaN rather than
                    ' an exception.
                    processStatusUpdater.OnProcessStatusUpdate("Processing Compression data for '" + webSiteName + "'", CountSelectedSite / CDbl(SiteCountForSelectedSite) * 100)

                    mySection = Nothing
                    currentSite = Nothing
                    SectionInfo = Nothing
                    ' The guard matters because an exception before OpenRemote leaves mySectionSM
                    ' as Nothing.
                    If mySectionSM IsNot Nothing Then mySectionSM.Dispose()
                    mySectionSM = Nothing
                End Try
            End If
        Catch ex As Exception
            ' Catches failures from OpenConnection and from the inner Finally. Errors from the
            ' section read are already logged by the inner Catch and do not reach here.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectCompressionData", ex.Message)
        Finally
            ' Also runs after the Exit Sub above, so the manager and the connection are released
            ' whether the site was found or not.
            sm.Dispose()
            sm = Nothing
            dbObject.CloseConnection(mdbConnection)
            dbObject = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as CollectCompressionData, but reads system.webServer/defaultDocument and calls
    ''' getDefaultDocument. Only the section path, the collector method, the log label and the
    ''' progress text differ, so a change to the shared steps has to be made in all six Collect
    ''' methods here.
    ''' </summary>
    Private Sub CollectDefaultDocumentData(ByVal selectedWebSite As String)
        Dim sm As ServerManager = Nothing
        Dim dbObject As DataBase
        Dim mdbConnection As Object
        Dim currentSite As Site
        Dim webSiteName As String = String.Empty
        Dim webSiteID As String = String.Empty
        mdbConnection = Nothing
        dbObject = Nothing
        currentSite = Nothing
        'Open the server
        sm = ServerManager.OpenRemote(_serverName)
        dbObject = New DataBase
        Try
            'Open connection for DB
            If dbObject.OpenConnection(mdbConnection, _mdbPath) = True Then
                'Collect Default Document information for the selected WebSite
                Try
                    ' A site name that makes the lookup throw is logged with the caller's string,
                    ' and the early exit still passes through the outer Finally.
                    currentSite = sm.Sites.Item(selectedWebSite)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectDefaultDocumentData - " + selectedWebSite, ex.Message)
                    Exit Sub
                End Try
                Dim SectionInfo As ConfigurationSection = Nothing
                Dim mySection As Object = Nothing
                Dim mySectionSM As ServerManager = Nothing
                Try
                    webSiteName = currentSite.Name
                    webSiteID = currentSite.Id
                    mySectionSM = ServerManager.OpenRemote(_serverName)
                    ' The site is looked up a second time by name in mySectionSM, so the name used
                    ' here is currentSite.Name, not the selectedWebSite argument.
                    SectionInfo = mySectionSM.Sites(webSiteName).GetWebConfiguration().GetSection("system.webServer/defaultDocument")
                    'Collect DefaultDocument Properties
                    mySection = New dataCollector(SectionInfo, _serverName, webSiteName, webSiteID, False, "", "", False, False, False, False)
                    ' The collector gets the open connection, but only this method's outer Finally
                    ' closes it, after the collector has returned.
                    mySection.getDefaultDocument(mdbConnection)
                    If processStatusUpdater.IsCancelRequested Then
                        processStatusUpdater.CancelProcess()

                        ' The flags are set only when isCanceled is True after CancelProcess, with
                        ' power export taking precedence, then comparison reports, then favorites.
                        If isCanceled = True Then

                            If ISPowerExport Then
                                IsCancelPowerExportScheduling = True
                            ElseIf IsComparisonReports Then
                                IsCancelComparisonReports = True
                            ElseIf _isgroupNameSelected Then
                                IsCancelFavoritesReports = True
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectDefaultDocumentData - " + webSiteName, ex.Message)
                Finally
                    ' The counters are only read here, never advanced, so the caller must update
                    ' CountSelectedSite between sites for the reported percentage to move.
                    processStatusUpdater.OnProcessStatusUpdate("Processing Default Document data for '" + webSiteName + "'", CountSelectedSite / CDbl(SiteCountForSelectedSite) * 100)
                    mySection = Nothing
                    currentSite = Nothing
                    SectionInfo = Nothing
                    If mySectionSM IsNot Nothing Then mySectionSM.Dispose()
                    mySectionSM = Nothing
                End Try
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectDefaultDocumentData", ex.Message)
        Finally
            sm.Dispose()
            sm = Nothing
            dbObject.CloseConnection(mdbConnection)
            dbObject = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as the other Collect methods, reading the directoryBrowse section and handing it
    ''' to getDirectoryBrowsing with the open connection.
    ''' </summary>
    Private Sub CollectDirectoryBrowsingData(ByVal selectedWebSite As String)
        Dim sm As ServerManager = Nothing
        Dim dbObject As DataBase
        Dim mdbConnection As Object
        Dim currentSite As Site
        Dim webSiteName As String = String.Empty
        Dim webSiteID As String = String.Empty
        mdbConnection = Nothing
        dbObject = Nothing
        currentSite = Nothing
        'Open the server
        sm = ServerManager.OpenRemote(_serverName)
        dbObject = New DataBase
        Try
            'Open connection for DB
            If dbObject.OpenConnection(mdbConnection, _mdbPath) = True Then
                'Collect DirectoryBrowsing information for the selected WebSite
                Try
                    currentSite = sm.Sites.Item(selectedWebSite)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectDirectoryBrowsingData - " + selectedWebSite, ex.Message)
                    Exit Sub
                End Try
                Dim SectionInfo As ConfigurationSection = Nothing
                Dim mySection As Object = Nothing
                Dim mySectionSM As ServerManager = Nothing
                Try
                    webSiteName = currentSite.Name
                    webSiteID = currentSite.Id
                    mySectionSM = ServerManager.OpenRemote(_serverName)
                    ' The section is read at the site root only; no virtual directory path is
                    ' passed to GetWebConfiguration.
                    SectionInfo = mySectionSM.Sites(webSiteName).GetWebConfiguration().GetSection("system.webServer/directoryBrowse")
                    'Collect DirectoryBrowsing Properties
                    mySection = New dataCollector(SectionInfo, _serverName, webSiteName, webSiteID, False, "", "", False, False, False, False)
                    mySection.getDirectoryBrowsing(mdbConnection)
                    If processStatusUpdater.IsCancelRequested Then
                        processStatusUpdater.CancelProcess()

                        ' Cancellation marks at most one of the three report flags, chosen in the
                        ' same order as the other Collect methods.
                        If isCanceled = True Then

                            If ISPowerExport Then
                                IsCancelPowerExportScheduling = True
                            ElseIf IsComparisonReports Then
                                IsCancelComparisonReports = True
                            ElseIf _isgroupNameSelected Then
                                IsCancelFavoritesReports = True
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectDirectoryBrowsingData - " + webSiteName, ex.Message)
                Finally
                    ' Posted even when the read failed. If the failure came before webSiteName was
                    ' set, the text shows empty quotes.
                    processStatusUpdater.OnProcessStatusUpdate("Processing Directory browsing data for '" + webSiteName + "'", CountSelectedSite / CDbl(SiteCountForSelectedSite) * 100)

                    mySection = Nothing
                    SectionInfo = Nothing
                    currentSite = Nothing
                    ' Disposal of the second manager comes first, because the outer Finally that
                    ' releases sm and the connection runs only after this block.
                    If mySectionSM IsNot Nothing Then mySectionSM.Dispose()
                    mySectionSM = Nothing
                End Try
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectDirectoryBrowsingData", ex.Message)
        Finally
            sm.Dispose()
            sm = Nothing
            dbObject.CloseConnection(mdbConnection)
            dbObject = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as the other Collect methods, reading the httpErrors section and handing it to
    ''' getErrorPageProperties.
    ''' </summary>
    Private Sub CollectErrorPageData(ByVal selectedWebSite As String)
        Dim sm As ServerManager = Nothing
        Dim dbObject As DataBase
        Dim mdbConnection As Object
        Dim currentSite As Site
        Dim webSiteName As String = String.Empty
        Dim webSiteID As String = String.Empty
        mdbConnection = Nothing
        dbObject = Nothing
        currentSite = Nothing
        'Open the server
        sm = ServerManager.OpenRemote(_serverName)
        dbObject = New DataBase
        Try
            'Open connection for DB
            If dbObject.OpenConnection(mdbConnection, _mdbPath) = True Then
                'Collect ErrorPage information for the selected WebSite
                Try
                    currentSite = sm.Sites.Item(selectedWebSite)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectErrorPageData - " + selectedWebSite, ex.Message)
                    ' The early exit skips the inner block, so no progress update is posted for a
                    ' site whose lookup failed.
                    Exit Sub
                End Try
                Dim SectionInfo As ConfigurationSection = Nothing
                Dim mySection As Object = Nothing
                Dim mySectionSM As ServerManager = Nothing
                Try
                    webSiteName = currentSite.Name
                    webSiteID = currentSite.Id
                    mySectionSM = ServerManager.OpenRemote(_serverName)
                    ' Read from the second manager at the site root, so inherited error settings
                    ' are part of what the collector sees.
                    SectionInfo = mySectionSM.Sites(webSiteName).GetWebConfiguration().GetSection("system.webServer/httpErrors")
                    'Collect ErrorPage Properties
                    mySection = New dataCollector(SectionInfo, _serverName, webSiteName, webSiteID, False, "", "", False, False, False, False)
                    mySection.getErrorPageProperties(mdbConnection)
                    If processStatusUpdater.IsCancelRequested Then
                        processStatusUpdater.CancelProcess()

                        If isCanceled = True Then

                            If ISPowerExport Then
                                IsCancelPowerExportScheduling = True
                            ElseIf IsComparisonReports Then
                                IsCancelComparisonReports = True
                            ElseIf _isgroupNameSelected Then
                                IsCancelFavoritesReports = True
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectErrorPageData - " + webSiteName, ex.Message)
                Finally
                    ' The percentage uses the same shared counters as every other Collect method,
                    ' so all sections for one site report the same value.
                    processStatusUpdater.OnProcessStatusUpdate("Processing Error Page data for '" + webSiteName + "'", CountSelectedSite / CDbl(SiteCountForSelectedSite) * 100)
                    SectionInfo = Nothing
                    currentSite = Nothing
                    mySection = Nothing
                    ' The order of clearing these locals does not matter; only the Dispose call
                    ' releases the remote manager.
                    If mySectionSM IsNot Nothing Then mySectionSM.Dispose()
                    mySectionSM = Nothing
                End Try
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectErrorPageData", ex.Message)
        Finally
            sm.Dispose()
            sm = Nothing
            dbObject.CloseConnection(mdbConnection)
            dbObject = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as the other Collect methods, reading the failed-request tracing rules and handing
    ''' them to getFailedRequestTracing.
    ''' </summary>
    Private Sub CollectFRTracingData(ByVal selectedWebSite As String)
        Dim sm As ServerManager = Nothing
        Dim dbObject As DataBase
        Dim mdbConnection As Object
        Dim currentSite As Site
        Dim webSiteName As String = String.Empty
        Dim webSiteID As String = String.Empty
        mdbConnection = Nothing
        dbObject = Nothing
        currentSite = Nothing
        'Open the server
        sm = ServerManager.OpenRemote(_serverName)
        dbObject = New DataBase
        Try
            'Open connection for DB
            If dbObject.OpenConnection(mdbConnection, _mdbPath) = True Then
                'Collect FRTracing information for the selected WebSite
                Try
                    currentSite = sm.Sites.Item(selectedWebSite)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectFRTracingData - " + selectedWebSite, ex.Message)
                    Exit Sub
                End Try
                Dim SectionInfo As ConfigurationSection = Nothing
                Dim mySection As Object = Nothing
                Dim mySectionSM As ServerManager = Nothing
                Try
                    webSiteName = currentSite.Name
                    webSiteID = currentSite.Id
                    mySectionSM = ServerManager.OpenRemote(_serverName)
                    ' The nested group is addressed with a slash, as tracing/traceFailedRequests
                    ' under system.webServer.
                    SectionInfo = mySectionSM.Sites(webSiteName).GetWebConfiguration().GetSection("system.webServer/tracing/traceFailedRequests")
                    'Collect FRTracing Properties
                    mySection = New dataCollector(SectionInfo, _serverName, webSiteName, webSiteID, False, "", "", False, False, False, False)
                    mySection.getFailedRequestTracing(mdbConnection)
                    If processStatusUpdater.IsCancelRequested Then
                        processStatusUpdater.CancelProcess()

                        If isCanceled = True Then

                            If ISPowerExport Then
                                IsCancelPowerExportScheduling = True
                            ElseIf IsComparisonReports Then
                                IsCancelComparisonReports = True
                            ElseIf _isgroupNameSelected Then
                                IsCancelFavoritesReports = True
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ' Logged with the site name, then the inner Finally still posts progress and
                    ' releases the second manager.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectFRTracingData - " + webSiteName, ex.Message)
                Finally
                    ' Runs whether or not cancellation was requested above, so a cancelled run
                    ' still posts one last update for this site.
                    processStatusUpdater.OnProcessStatusUpdate("Processing Failed Request Tracing Rules data for '" + webSiteName + "'", CountSelectedSite / CDbl(SiteCountForSelectedSite) * 100)
                    mySection = Nothing
                    SectionInfo = Nothing
                    currentSite = Nothing
                    If mySectionSM IsNot Nothing Then mySectionSM.Dispose()
                    mySectionSM = Nothing
                End Try
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectFRTracingData", ex.Message)
        Finally
            sm.Dispose()
            sm = Nothing
            dbObject.CloseConnection(mdbConnection)
            dbObject = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as the other Collect methods, reading the handlers section and handing it to
    ''' getHandlerMappingProperties.
    ''' </summary>
    Private Sub CollectHandlerMappingData(ByVal selectedWebSite As String)
        Dim sm As ServerManager = Nothing
        Dim dbObject As DataBase
        Dim mdbConnection As Object
        Dim currentSite As Site
        Dim webSiteName As String = String.Empty
        Dim webSiteID As String = String.Empty
        mdbConnection = Nothing
        dbObject = Nothing
        currentSite = Nothing
        'Open the server
        sm = ServerManager.OpenRemote(_serverName)
        dbObject = New DataBase
        Try
            'Open connection for DB
            If dbObject.OpenConnection(mdbConnection, _mdbPath) = True Then
                'Collect HandlerMapping information for the selected WebSite
                Try
                    currentSite = sm.Sites.Item(selectedWebSite)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectHandlerMappingData - " + selectedWebSite, ex.Message)
                    Exit Sub
                End Try
                Dim SectionInfo As ConfigurationSection = Nothing
                Dim mySection As Object = Nothing
                Dim mySectionSM As ServerManager = Nothing
                Try
                    webSiteName = currentSite.Name
                    webSiteID = currentSite.Id
                    mySectionSM = ServerManager.OpenRemote(_serverName)
                    ' The handlers section is taken from the site-root configuration of the second
                    ' manager, not from the first manager's Site object.
                    SectionInfo = mySectionSM.Sites(webSiteName).GetWebConfiguration().GetSection("system.webServer/handlers")
                    'Collect HandlerMapping Properties
                    mySection = New dataCollector(SectionInfo, _serverName, webSiteName, webSiteID, False, "", "", False, False, False, False)
                    ' Late-bound like the other collector calls, so a wrong member name only shows
                    ' up at run time, as a logged exception.
                    mySection.getHandlerMappingProperties(mdbConnection)
                    If processStatusUpdater.IsCancelRequested Then
                        processStatusUpdater.CancelProcess()

                        If isCanceled = True Then

                            If ISPowerExport Then
                                IsCancelPowerExportScheduling = True
                            ElseIf IsComparisonReports Then
                                IsCancelComparisonReports = True
                            ElseIf _isgroupNameSelected Then
                                IsCancelFavoritesReports = True
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectHandlerMappingData - " + webSiteName, ex.Message)
                Finally
                    processStatusUpdater.OnProcessStatusUpdate("Processing Handler Mappings data for '" + webSiteName + "'", CountSelectedSite / CDbl(SiteCountForSelectedSite) * 100)
                    mySection = Nothing
                    SectionInfo = Nothing
                    currentSite = Nothing
                    If mySectionSM IsNot Nothing Then mySectionSM.Dispose()
                    mySectionSM = Nothing
                End Try
            End If
        Catch ex As Exception
            ' Reached only by failures outside the section read, such as OpenConnection throwing.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectHandlerMappingData", ex.Message)
        Finally
            sm.Dispose()
            sm = Nothing
            dbObject.CloseConnection(mdbConnection)
            dbObject = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Differs from the other Collect methods in what the collector receives: the whole site
    ''' configuration instead of one section. Opening, cancellation, progress and cleanup are the
    ''' same.
    ''' </summary>
    Private Sub CollectHTTPHeadersData(ByVal selectedWebSite As String)
        Dim sm As ServerManager = Nothing
        Dim dbObject As DataBase
        Dim mdbConnection As Object
        Dim currentSite As Site
        Dim webSiteName As String = String.Empty
        Dim webSiteID As String = String.Empty
        mdbConnection = Nothing
        dbObject = Nothing
        currentSite = Nothing
        'Open the server
        sm = ServerManager.OpenRemote(_serverName)
        dbObject = New DataBase
        Try
            'Open connection for DB
            If dbObject.OpenConnection(mdbConnection, _mdbPath) = True Then
                'Collect HTTPHeaders information for the selected WebSite
                Try
                    currentSite = sm.Sites.Item(selectedWebSite)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectHTTPHeadersData - " + selectedWebSite, ex.Message)
                    Exit Sub
                End Try
                ' Typed Configuration rather than ConfigurationSection, because the full site
                ' configuration is passed on and the choice of sections is left to
                ' getHTTPHeadersProperties.
                Dim SectionInfo As Configuration = Nothing
                Dim mySection As Object = Nothing
                Dim mySectionSM As ServerManager = Nothing
                Try
                    webSiteName = currentSite.Name
                    webSiteID = currentSite.Id
                    mySectionSM = ServerManager.OpenRemote(_serverName)
                    SectionInfo = mySectionSM.Sites(webSiteName).GetWebConfiguration()
                    'Collect HTTPHeaders Properties
                    mySection = New dataCollector(_serverName, webSiteName, webSiteID, False, "", "", False, False, False)
                    mySection.getHTTPHeadersProperties(SectionInfo, mdbConnection)
                    If processStatusUpdater.IsCancelRequested Then
                        processStatusUpdater.CancelProcess()

                        ' As elsewhere, only the first matching mode flag is raised, in the order
                        ' power export, comparison reports, favorites group.
                        If isCanceled = True Then
                            If ISPowerExport Then
                                IsCancelPowerExportScheduling = True
                            ElseIf IsComparisonReports Then
                                IsCancelComparisonReports = True
                            ElseIf _isgroupNameSelected Then
                                IsCancelFavoritesReports = True
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectHTTPHeadersData - " + webSiteName, ex.Message)
                Finally
                    ' Reported even when the headers read failed, using the shared counters
                    ' unchanged.
                    processStatusUpdater.OnProcessStatusUpdate("Processing HTTP Headers data for '" + webSiteName + "'", CountSelectedSite / CDbl(SiteCountForSelectedSite) * 100)
                    mySection = Nothing
                    SectionInfo = Nothing
                    currentSite = Nothing
                    If mySectionSM IsNot Nothing Then mySectionSM.Dispose()
                    mySectionSM = Nothing
                End Try
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectHTTPHeadersData", ex.Message)
        Finally
            ' Releases sm and closes the connection on every path that got past OpenRemote,
            ' including the early exit after a failed site lookup.
            sm.Dispose()
            sm = Nothing
            dbObject.CloseConnection(mdbConnection)
            dbObject = Nothing
        End Try
    End Sub
End Class

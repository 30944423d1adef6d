' Copies per-site IIS configuration from the server named in _serverName into the database at
' _mdbPath, one configuration area per method. Each method opens one database connection and one
' ServerManager for the whole run, then walks every site. For each site it reads that site's web
' configuration through a second ServerManager, which it opens and disposes per site. It then
' hands the configuration, together with the open connection, to a late-bound dataCollector
' method. The HTTP headers method differs in passing the whole site Configuration instead of one
' section. A failure on one site is logged and the walk goes on, and progress is reported after
' every site.
Imports System.Security
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports Microsoft.Web.Administration
Imports Pelvera.ReportViewer.Manager
Imports Pelvera.ARKIIS.Common
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.Logging
Imports System.Net.Mail
Imports Pelvera.ARKIIS.Reporting

Partial Public Class Common
    Implements ISchedule, ICustomReports, IDisposable

#Region "Global Variables"
#End Region


#Region "Methods - Data collector methods for customized reports"
    ''' <summary>
    ''' Reads the system.webServer/defaultDocument section of every site and passes each to
    ''' dataCollector.getDefaultDocument. The other Collect methods below follow this same shape, so
    ''' the notes here hold for them as well.
    ''' </summary>
    Private Sub CollectDefaultDocumentData()
        Dim mnger As ServerManager = Nothing
        Dim dgu As DataBase
        Dim totalSitesLocdocument As Integer
        Dim dbcn As Object
        Dim Sitename As String = String.Empty
        Dim SiteId As String = String.Empty
        dbcn = Nothing
        dgu = Nothing
        Dim site As Site = Nothing
        Dim siteCol As SiteCollection = Nothing
        ' Opened before the Try, so an exception from OpenRemote goes straight to the caller and
        ' neither Finally block runs. This manager only enumerates the sites and is disposed in
        ' the outer Finally.
        mnger = ServerManager.OpenRemote(_serverName)
        dgu = New DataBase
        Try

            ' When OpenConnection returns False, nothing is collected and nothing is logged. The
            ' outer Finally still disposes the manager and calls CloseConnection on the unopened
            ' connection.
            If dgu.OpenConnection(dbcn, _mdbPath) = True Then
                ' Taken once before the loop as the progress denominator. With zero sites the loop
                ' body never runs, so the division in the progress report is never reached.
                totalSitesLocdocument = mnger.Sites.Count
                Dim count As Integer = 0
                siteCol = mnger.Sites
                For Each site In siteCol
                    ' Incremented before the Try, so a site that fails still advances progress.
                    ' With 4 sites the reports are 25, 50, 75 and 100. Because VB "/" divides as
                    ' Double, 1 of 3 sites gives 33.33.
                    count = count + 1
                    Dim section As ConfigurationSection = Nothing
                    Dim DataCollector As Object = Nothing
                    Dim mngerloc As ServerManager = Nothing
                    Try
                        Sitename = site.Name
                        ' Site.Id is numeric and is converted implicitly to its decimal text here,
                        ' so 1 becomes "1".
                        SiteId = site.Id
                        ' The section is read through a fresh ServerManager opened for this site
                        ' alone, with the site looked up again by name, not through the outer
                        ' manager that drives the enumeration. It is disposed in the inner Finally
                        ' whether or not the read succeeds.
                        mngerloc = ServerManager.OpenRemote(_serverName)
                        ' GetWebConfiguration gives the site's root-level configuration, and
                        ' GetSection throws if the server does not know the section path. Either
                        ' failure lands in the per-site Catch.
                        section = mngerloc.Sites(Sitename).GetWebConfiguration().GetSection("system.webServer/defaultDocument")
                        DataCollector = New dataCollector(section, _serverName, Sitename, SiteId, False, "", "", False, False, False, False)

                        ' DataCollector is typed As Object, so this call is bound by name at run
                        ' time. A missing or misnamed member surfaces as an exception that is
                        ' logged for this site only.
                        DataCollector.getDefaultDocument(dbcn)
                        ' Cancellation is checked only after this site's collection succeeded; a
                        ' site that threw skips the check. The loop stops only if isCanceled is
                        ' True after CancelProcess. Exit For still runs the Finally, so the site
                        ' just finished still reports progress.
                        If Me.processStatusUpdater.IsCancelRequested Then
                            Me.processStatusUpdater.CancelProcess()
                            If isCanceled Then Exit For
                        End If
                    Catch ex As Exception
                        ' Logging here instead of rethrowing keeps one bad site from stopping the
                        ' walk. The site name appended to the source tag tells the entries apart.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CollectDefaultDocumentData - " + Sitename, ex.Message)
                    Finally
                        Me.processStatusUpdater.OnProcessStatusUpdate("Processing '" + Sitename + "'", (count / totalSitesLocdocument) * 100)
                        DataCollector = Nothing
                        ' Clearing the loop variable does not disturb the For Each, because the
                        ' enumerator assigns the next site on the next pass.
                        site = Nothing
                        section = Nothing
                        ' The per-site manager is still Nothing if reading site.Name or site.Id
                        ' threw before it was opened, hence the check.
                        If mngerloc IsNot Nothing Then mngerloc.Dispose()
                        mngerloc = Nothing
                    End Try
                Next

            End If

        Catch ex As Exception
            ' Catches failures outside the per-site Try, such as opening the connection or
            ' enumerating Sites. The method then returns normally, and the log entry has no site
            ' name.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CollectDefaultDocumentData", ex.Message)
        Finally
            siteCol = Nothing
            mnger.Dispose()
            mnger = Nothing
            ' Runs after the manager is disposed and whether or not OpenConnection succeeded.
            Call dgu.CloseConnection(dbcn)
            dgu = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Same walk as CollectDefaultDocumentData, reading system.webServer/directoryBrowse for each
    ''' site and passing it to getDirectoryBrowsing.
    ''' </summary>
    Private Sub CollectDirectoryBrowsingData()
        Dim mnger As ServerManager = Nothing
        Dim dgu As DataBase
        Dim totalSitesDirB As Integer
        Dim dbcn As Object
        Dim Sitename As String = String.Empty
        Dim SiteId As String = String.Empty

        dbcn = Nothing
        dgu = Nothing
        Dim site As Site = Nothing
        Dim siteCol As SiteCollection = Nothing
        mnger = ServerManager.OpenRemote(_serverName)
        dgu = New DataBase
        Try

            If dgu.OpenConnection(dbcn, _mdbPath) = True Then
                totalSitesDirB = mnger.Sites.Count
                Dim count As Integer = 0
                siteCol = mnger.Sites
                ' Each pass opens and disposes its own ServerManager, so a run over N sites opens
                ' N + 1 remote connections in total.
                For Each site In siteCol
                    count = count + 1
                    Dim section As ConfigurationSection = Nothing
                    Dim DataCollector As Object = Nothing
                    Dim mngerloc As ServerManager = Nothing
                    Try
                        Sitename = site.Name
                        SiteId = site.Id
                        mngerloc = ServerManager.OpenRemote(_serverName)
                        ' Only the section path and the collector method differ from the other
                        ' section-based Collect methods; the dataCollector constructor arguments
                        ' are the same in all of them.
                        section = mngerloc.Sites(Sitename).GetWebConfiguration().GetSection("system.webServer/directoryBrowse")
                        DataCollector = New dataCollector(section, _serverName, Sitename, SiteId, False, "", "", False, False, False, False)
                        DataCollector.getDirectoryBrowsing(dbcn)
                        If Me.processStatusUpdater.IsCancelRequested Then
                            Me.processStatusUpdater.CancelProcess()
                            If isCanceled Then Exit For
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CollectDirectoryBrowsingData - " + Sitename, ex.Message)
                    Finally
                        ' With 5 sites, the second pass reports (2 / 5) * 100 = 40, whether that
                        ' site succeeded or failed.
                        Me.processStatusUpdater.OnProcessStatusUpdate("Processing '" + Sitename + "'", (count / totalSitesDirB) * 100)
                        DataCollector = Nothing
                        section = Nothing
                        site = Nothing
                        If mngerloc IsNot Nothing Then mngerloc.Dispose()
                        mngerloc = Nothing
                    End Try
                Next

            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CollectDirectoryBrowsingData", ex.Message)
        Finally
            siteCol = Nothing
            mnger.Dispose()
            mnger = Nothing

            ' The connection is opened and closed once per method call, so every site's rows go
            ' through the same dbcn.
            Call dgu.CloseConnection(dbcn)
            dgu = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Same walk, reading each site's system.webServer/httpErrors section and passing it to
    ''' getErrorPageProperties.
    ''' </summary>
    Private Sub CollectErrorPageData()
        Dim mnger As ServerManager = Nothing
        Dim dgu As DataBase
        Dim totalSitesErrorPage As Integer
        Dim dbcn As Object
        Dim Sitename As String = String.Empty
        Dim SiteId As String = String.Empty
        dbcn = Nothing
        dgu = Nothing
        Dim site As Site = Nothing
        Dim siteCol As SiteCollection = Nothing
        mnger = ServerManager.OpenRemote(_serverName)
        dgu = New DataBase
        Try

            If dgu.OpenConnection(dbcn, _mdbPath) = True Then
                totalSitesErrorPage = mnger.Sites.Count

                Dim count As Integer = 0

                siteCol = mnger.Sites
                For Each site In siteCol
                    count = count + 1
                    Dim section As ConfigurationSection = Nothing
                    Dim DataCollector As Object = Nothing
                    Dim mngerloc As ServerManager = Nothing
                    Try
                        Sitename = site.Name
                        SiteId = site.Id
                        mngerloc = ServerManager.OpenRemote(_serverName)
                        section = mngerloc.Sites(Sitename).GetWebConfiguration().GetSection("system.webServer/httpErrors")
                        DataCollector = New dataCollector(section, _serverName, Sitename, SiteId, False, "", "", False, False, False, False)
                        ' The collector receives the open connection and the section it was built
                        ' with; it reads nothing else from this method.
                        DataCollector.getErrorPageProperties(dbcn)
                        If Me.processStatusUpdater.IsCancelRequested Then
                            Me.processStatusUpdater.CancelProcess()
                            If isCanceled Then Exit For
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CollectErrorPageData - " + Sitename, ex.Message)
                    Finally
                        ' Reported from the Finally, so a site whose httpErrors section could not
                        ' be read still moves the bar forward.
                        Me.processStatusUpdater.OnProcessStatusUpdate("Processing '" + Sitename + "'", (count / totalSitesErrorPage) * 100)
                        section = Nothing
                        site = Nothing
                        DataCollector = Nothing
                        If mngerloc IsNot Nothing Then mngerloc.Dispose()
                        mngerloc = Nothing
                    End Try
                Next

            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CollectErrorPageData", ex.Message)
        Finally
            siteCol = Nothing
            mnger.Dispose()
            mnger = Nothing
            Call dgu.CloseConnection(dbcn)
            dgu = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Same walk, reading each site's failed-request tracing configuration and passing it to
    ''' getFailedRequestTracing.
    ''' </summary>
    Private Sub CollectFRTracingData()
        Dim mnger As ServerManager = Nothing
        Dim dgu As DataBase
        Dim totalSitesFRTracing As Integer
        Dim dbcn As Object
        Dim Sitename As String = String.Empty
        Dim SiteId As String = String.Empty
        dbcn = Nothing
        dgu = Nothing
        Dim site As Site = Nothing
        Dim siteCol As SiteCollection = Nothing
        mnger = ServerManager.OpenRemote(_serverName)
        dgu = New DataBase
        Try

            If dgu.OpenConnection(dbcn, _mdbPath) = True Then
            totalSitesFRTracing = mnger.Sites.Count
            Dim count As Integer = 0
            siteCol = mnger.Sites

                For Each site In siteCol
                    count = count + 1
                    Dim section As ConfigurationSection = Nothing
                    Dim DataCollector As Object = Nothing
                    Dim mngerloc As ServerManager = Nothing
                    Try
                        Sitename = site.Name
                        SiteId = site.Id
                        mngerloc = ServerManager.OpenRemote(_serverName)
                        ' The path is nested: traceFailedRequests is requested as its own section
                        ' under system.webServer/tracing, not as a child element of the tracing
                        ' section.
                        section = mngerloc.Sites(Sitename).GetWebConfiguration().GetSection("system.webServer/tracing/traceFailedRequests")
                        DataCollector = New dataCollector(section, _serverName, Sitename, SiteId, False, "", "", False, False, False, False)
                        DataCollector.getFailedRequestTracing(dbcn)
                        If Me.processStatusUpdater.IsCancelRequested Then
                            Me.processStatusUpdater.CancelProcess()
                            ' After a confirmed cancel, the outer Finally still disposes the
                            ' enumerating manager and closes the connection.
                            If isCanceled Then Exit For
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CollectFRTracingData - " + Sitename, ex.Message)
                    Finally
                        Me.processStatusUpdater.OnProcessStatusUpdate("Processing '" + Sitename + "'", (count / totalSitesFRTracing) * 100)
                        DataCollector = Nothing
                        section = Nothing
                        site = Nothing
                        If mngerloc IsNot Nothing Then mngerloc.Dispose()
                        mngerloc = Nothing
                    End Try
                Next


            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CollectFRTracingData", ex.Message)
        Finally
            siteCol = Nothing
            mnger.Dispose()
            mnger = Nothing
            Call dgu.CloseConnection(dbcn)
            dgu = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Same walk, reading each site's system.webServer/handlers section and passing it to
    ''' getHandlerMappingProperties.
    ''' </summary>
    Private Sub CollectHandlerMappingData()
        Dim mnger As ServerManager = Nothing
        Dim dgu As DataBase
        Dim totalSitesHandlerMap As Integer
        Dim dbcn As Object
        Dim Sitename As String = String.Empty
        Dim SiteId As String = String.Empty
        dbcn = Nothing
        dgu = Nothing
        Dim site As Site = Nothing
        Dim siteCol As SiteCollection = Nothing

        mnger = ServerManager.OpenRemote(_serverName)
        dgu = New DataBase
        Try

            If dgu.OpenConnection(dbcn, _mdbPath) = True Then
                totalSitesHandlerMap = mnger.Sites.Count
                Dim count As Integer = 0
                siteCol = mnger.Sites

                For Each site In siteCol
                    count = count + 1
                    Dim section As ConfigurationSection = Nothing
                    Dim DataCollector As Object = Nothing
                    Dim mngerloc As ServerManager = Nothing
                    Try
                        Sitename = site.Name
                        SiteId = site.Id
                        mngerloc = ServerManager.OpenRemote(_serverName)
                        ' The site is fetched by name from the per-site manager, so the name read
                        ' from the outer collection must match a site on the same server.
                        section = mngerloc.Sites(Sitename).GetWebConfiguration().GetSection("system.webServer/handlers")
                        DataCollector = New dataCollector(section, _serverName, Sitename, SiteId, False, "", "", False, False, False, False)

                        DataCollector.getHandlerMappingProperties(dbcn)
                        If Me.processStatusUpdater.IsCancelRequested Then
                            Me.processStatusUpdater.CancelProcess()
                            If isCanceled Then Exit For
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CollectHandlerMappingData - " + Sitename, ex.Message)
                    Finally
                        Me.processStatusUpdater.OnProcessStatusUpdate("Processing '" + Sitename + "'", (count / totalSitesHandlerMap) * 100)
                        DataCollector = Nothing
                        section = Nothing
                        site = Nothing
                        If mngerloc IsNot Nothing Then mngerloc.Dispose()
                        mngerloc = Nothing
                    End Try
                Next

            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CollectHandlerMappingData", ex.Message)
        Finally
            siteCol = Nothing
            mnger.Dispose()
            mnger = Nothing

            Call dgu.CloseConnection(dbcn)
            dgu = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Walks every site like the others, but gives the collector the site's whole web
    ''' Configuration, so the collector itself chooses which sections to read.
    ''' </summary>
    Private Sub CollectHTTPHeadersData()
        Dim mnger As ServerManager = Nothing
        Dim dgu As DataBase
        Dim totalHeader As Integer
        Dim dbcn As Object
        Dim Sitename As String = String.Empty
        Dim SiteId As String = String.Empty
        dbcn = Nothing
        dgu = Nothing
        Dim site As Site = Nothing
        Dim siteCol As SiteCollection = Nothing
        mnger = ServerManager.OpenRemote(_serverName)
        dgu = New DataBase
        Try

            If dgu.OpenConnection(dbcn, _mdbPath) = True Then
                totalHeader = mnger.Sites.Count
                Dim count As Integer = 0
                siteCol = mnger.Sites
                For Each site In siteCol
                    count = count + 1
                    ' Despite its name, this holds a Configuration object, not a
                    ' ConfigurationSection.
                    Dim section As Microsoft.Web.Administration.Configuration = Nothing
                    Dim DataCollector As Object = Nothing
                    Dim mngerloc As ServerManager = Nothing
                    Try
                        Sitename = site.Name
                        SiteId = site.Id
                        mngerloc = ServerManager.OpenRemote(_serverName)
                        section = mngerloc.Sites(Sitename).GetWebConfiguration()

                        ' Uses the nine-argument constructor, which takes no section; the
                        ' configuration is supplied with the method call instead.
                        DataCollector = New dataCollector(_serverName, Sitename, SiteId, False, "", "", False, False, False)

                        ' Both the configuration and the open connection are passed here. The
                        ' configuration belongs to mngerloc, which is disposed in the Finally
                        ' right after this call.
                        DataCollector.getHTTPHeadersProperties(section, dbcn)
                        If Me.processStatusUpdater.IsCancelRequested Then
                            Me.processStatusUpdater.CancelProcess()
                            If isCanceled Then Exit For
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CollectHTTPHeadersData - " + Sitename, ex.Message)
                    Finally
                        Me.processStatusUpdater.OnProcessStatusUpdate("Processing '" + Sitename + "'", (count / totalHeader) * 100)
                        DataCollector = Nothing
                        section = Nothing
                        site = Nothing
                        If mngerloc IsNot Nothing Then mngerloc.Dispose()
                        mngerloc = Nothing
                    End Try
                Next

            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CollectHTTPHeadersData", ex.Message)
        Finally
            siteCol = Nothing
            mnger.Dispose()
            mnger = Nothing
            Call dgu.CloseConnection(dbcn)
            dgu = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Same walk, reading each site's system.webServer/isapiFilters section and passing it to
    ''' getIsAPIFilterProperties.
    ''' </summary>
    Private Sub CollectISAPIFiltersData()
        Dim mnger As ServerManager = Nothing
        Dim dgu As DataBase
        Dim totaliSAPI As Integer
        Dim dbcn As Object
        Dim Sitename As String = String.Empty
        Dim SiteId As String = String.Empty
        dbcn = Nothing
        dgu = Nothing
        Dim site As Site = Nothing
        Dim siteCol As SiteCollection = Nothing
        mnger = ServerManager.OpenRemote(_serverName)
        dgu = New DataBase
        Try

            If dgu.OpenConnection(dbcn, _mdbPath) = True Then
                totaliSAPI = mnger.Sites.Count
                Dim count As Integer = 0
                siteCol = mnger.Sites
                For Each site In siteCol
                    count = count + 1
                    Dim section As ConfigurationSection = Nothing
                    Dim DataCollector As Object = Nothing
                    Dim mngerloc As ServerManager = Nothing
                    Try
                        Sitename = site.Name
                        SiteId = site.Id
                        mngerloc = ServerManager.OpenRemote(_serverName)
                        ' Like the other section paths, a failure here is logged under this
                        ' method's name with the site name appended, and the walk continues.
                        section = mngerloc.Sites(Sitename).GetWebConfiguration().GetSection("system.webServer/isapiFilters")
                        DataCollector = New dataCollector(section, _serverName, Sitename, SiteId, False, "", "", False, False, False, False)

                        DataCollector.getIsAPIFilterProperties(dbcn)
                        If Me.processStatusUpdater.IsCancelRequested Then
                            Me.processStatusUpdater.CancelProcess()
                            ' As in the other methods, nothing in the loop resets isCanceled. Once
                            ' it is True the loop ends at the first site whose collection
                            ' succeeds.
                            If isCanceled Then Exit For
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CollectISAPIFiltersData - " + Sitename, ex.Message)
                    Finally
                        Me.processStatusUpdater.OnProcessStatusUpdate("Processing '" + Sitename + "'", (count / totaliSAPI) * 100)
                        DataCollector = Nothing
                        section = Nothing
                        site = Nothing
                        If mngerloc IsNot Nothing Then mngerloc.Dispose()
                        mngerloc = Nothing
                    End Try
                Next


            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CollectISAPIFiltersData", ex.Message)
        Finally
            siteCol = Nothing
            ' Disposed only after the loop ends or is exited, because siteCol was enumerated from
            ' this manager.
            mnger.Dispose()
            mnger = Nothing
            Call dgu.CloseConnection(dbcn)
            dgu = Nothing
        End Try
    End Sub

#End Region

End Class

Imports System.Reflection
Imports Microsoft.Web.Administration
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKIIS.Common

Partial Public Class Common : Implements ISchedule, ICustomReports, IDisposable

#Region "WebSite - Excel Details"

    ''' <summary>
    ''' Function to get the data required for reports and save it to the database.
    ''' </summary>
    Private Sub CollectVirDirErrorPageData(ByVal selectedWebsiteID As String)
        Dim website As Site
        Dim application As Microsoft.Web.Administration.Application
        Dim virtualDirectory As VirtualDirectory
        ' ierrocount is the 1-based position of the next application to report in the
        ' application-level walk. errocount does the same for directories within one application
        ' and is reset for each application.
        Dim ierrocount As Integer
        Dim errocount As Integer
        Dim format As String
        Dim webconfig As Configuration = Nothing
        ' Declared outside the Try so the Finally can dispose it. Its assignment also sits outside
        ' the Try, so a failed OpenRemote leaves the method before any Try is entered.
        Dim iisMgr As ServerManager = Nothing
        Dim appPath As String
        Dim count As Integer
        Dim virdircount As Integer
        Dim dirCount As Integer
        Dim httpErrorsSection As ConfigurationSection = Nothing
        Dim i As Integer
        ' Typed as Object, so the getErrorPageProperties call on it is bound at run time rather
        ' than checked when compiled.
        Dim dataCollector As Object = Nothing
        Dim webSiteID As String = String.Empty
        Dim webSITEName As String = String.Empty
        ' The same connection object goes to OpenConnection, to every collector call and to
        ' CloseConnection, so one connection serves the whole walk of a site.
        Dim conn As Object = Nothing
        Dim db As Pelvera.ARKIIS.Common.DataBase = Nothing
        ' OpenRemote creates the manager, so every site, application and
        ' configuration read below targets the server named by _serverName.
        iisMgr = ServerManager.OpenRemote(_serverName)
        ' This line and OpenRemote both run before the Try, so an exception from either is not
        ' logged here and skips the Finally.
        db = New Pelvera.ARKIIS.Common.DataBase
        Try
            ' Counters start at 1 so the first processed item already reports a share. Example: 4
            ' applications besides the root report 25 after the first.
            ierrocount = 1
            errocount = 1
            ' The site count is read once. The index loop then walks sites in collection order
            ' until one matches.
            count = iisMgr.Sites.Count
            For i = 0 To count - 1
                website = iisMgr.Sites(i)
                webSiteID = website.Id
                webSITEName = website.Name
                ' The numeric site Id was assigned to a String, so this is a string match. "1"
                ' matches, "01" does not.
                If selectedWebsiteID = webSiteID Then
                    ' If the database cannot be opened, nothing is collected, and the Exit Sub
                    ' below still ends the search.
                    If db.OpenConnection(conn, _mdbPath) Then
                        If _IsApplicationLevel Then
                            ' Application-level walk: one collection pass for each application
                            ' other than the site root.
                            For Each application In website.Applications
                                ' This count leaves out the root application, which is skipped
                                ' without advancing ierrocount. Example: root plus three
                                ' applications gives 3, so progress reads 33, 67, 100.
                                virdircount = website.Applications.Count - 1
                                appPath = application.Path
                                ' "/" is the site root; only child applications and directories
                                ' are collected.
                                If appPath <> "/" Then
                                    ' Keeps the last path segment: "/shop/api" has its last "/" at
                                    ' 6, so Mid from 7 gives "api".
                                    appPath = Mid(appPath, InStrRev(appPath, "/") + 1)
                                    ' Configuration path is site name plus full path, e.g.
                                    ' "Default Web Site/shop/api".
                                    format = website.Name + application.Path
                                    ' This call is outside the inner Try. If it throws, the outer
                                    ' Catch ends the whole run, not just this application.
                                    webconfig = iisMgr.GetWebConfiguration(format)
                                    ' A failure reading or storing one section is logged and
                                    ' skipped. The progress counter is not advanced for it.
                                    Try
                                        httpErrorsSection = webconfig.GetSection("system.webServer/httpErrors")
                                        ' Application-level call: fifth argument False, tenth
                                        ' True. The virtual directory branch passes True and False
                                        ' instead.
                                        dataCollector = New Pelvera.ARKIIS.Reporting.dataCollector(httpErrorsSection, _serverName, webSITEName, webSiteID, False, format, appPath, False, False, True, False)
                                        ' getErrorPageProperties receives the open connection, so
                                        ' anything it writes shares this run's connection.
                                        dataCollector.getErrorPageProperties(conn)
                                        ' In Visual Basic, / is floating-point division, and CInt
                                        ' rounds halves to even. So item 1 of 8 gives 12.5,
                                        ' reported as 12, and item 3 of 8 gives 37.5, reported as
                                        ' 38.
                                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & appPath & "'", CInt((ierrocount / virdircount) * 100))
                                        ierrocount += 1
                                        dataCollector = Nothing
                                    Catch ex As Exception
                                        ' Only the exception message is logged, under the running
                                        ' method's name, so the application path that failed is
                                        ' not part of this entry.
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", MethodBase.GetCurrentMethod.Name, ex.Message)
                                        httpErrorsSection = Nothing
                                    End Try
                                End If
                                ' Checked after every application, including the skipped root, so
                                ' a cancel request is seen even when nothing was collected.
                                If processStatusUpdater.IsCancelRequested Then
                                    ' CancelProcess is called first, and the method leaves only if
                                    ' isCanceled is True afterwards. Otherwise the walk goes on
                                    ' and the request is checked again after the next item.
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled = True Then
                                        IscancelVirCollection = True
                                        ' The Finally does not close conn, so each early exit must
                                        ' close it here before leaving.
                                        db.CloseConnection(conn)
                                        Exit Sub
                                    End If
                                End If
                            Next
                        Else
                            ' Directory-level walk, chosen when _IsApplicationLevel is False.
                            ' Every application, including the root one, has its virtual
                            ' directories visited.
                            For Each application In website.Applications

                                ' The minus one leaves out the application's own "/" directory,
                                ' which is skipped. Example: 3 directories give 2, so progress
                                ' reads 50, 100. With only "/", nothing is processed and no
                                ' division happens.
                                dirCount = application.VirtualDirectories.Count - 1
                                ' Reset for each application, so progress restarts for each one.
                                ' Example: an application with 2 collected directories reports 50
                                ' then 100, and the next application starts again from its first
                                ' directory.
                                errocount = 1
                                For Each virtualDirectory In application.VirtualDirectories
                                    appPath = virtualDirectory.Path
                                    If appPath <> "/" Then
                                        ' Same last-segment extraction as in the application
                                        ' branch: "/img" becomes "img".
                                        appPath = Mid(appPath, InStrRev(appPath, "/") + 1)
                                        ' Built from the virtual directory's own Path joined to
                                        ' the site name.
                                        format = website.Name + virtualDirectory.Path
                                        ' The configuration path joins the application path,
                                        ' without its trailing slash, to the directory path.
                                        ' Application "/shop" with directory "/img" gives "Default
                                        ' Web Site/shop/img", while format stays "Default Web
                                        ' Site/img". Under the root application "/", TrimEnd
                                        ' leaves an empty string, so the two are equal.
                                        webconfig = iisMgr.GetWebConfiguration(website.Name + application.Path.TrimEnd("/"c) + virtualDirectory.Path)
                                        Try
                                            httpErrorsSection = webconfig.GetSection("system.webServer/httpErrors")
                                            dataCollector = New Pelvera.ARKIIS.Reporting.dataCollector(httpErrorsSection, _serverName, webSITEName, webSiteID, True, format, appPath, False, False, False, False)
                                            dataCollector.getErrorPageProperties(conn)
                                            ' The share is within the current application only, so
                                            ' the reported value can drop back to a low number
                                            ' when the next application begins.
                                            processStatusUpdater.OnProcessStatusUpdate("Processing '" & appPath & "'", CInt((errocount / dirCount) * 100))
                                            errocount += 1
                                            dataCollector = Nothing
                                        Catch ex As Exception
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", MethodBase.GetCurrentMethod.Name, ex.Message)
                                            httpErrorsSection = Nothing
                                        End Try
                                    End If
                                    ' Checked after every directory, including the skipped "/"
                                    ' entry, so a request is seen between any two directories.
                                    If processStatusUpdater.IsCancelRequested Then
                                        processStatusUpdater.CancelProcess()
                                        If isCanceled = True Then
                                            IscancelVirCollection = True
                                            db.CloseConnection(conn)
                                            Exit Sub
                                        End If
                                    End If

                                Next
                                ' Second check between applications, so cancellation is also seen
                                ' after an application that has no virtual directories.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled = True Then
                                        IscancelVirCollection = True
                                        db.CloseConnection(conn)
                                        Exit Sub
                                    End If
                                End If
                            Next
                        End If
                        ' Reached only when the walk finishes without cancellation or an outer
                        ' exception.
                        db.CloseConnection(conn)
                    End If
                    ' Only the first site whose Id matches is processed; later sites are not
                    ' examined.
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            ' Any failure not caught per item, such as GetWebConfiguration or iterating the
            ' collections, ends the run here.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", "CollectVirDirErrorPageData", ex.Message)
            ' conn may still be Nothing here if the failure came before OpenConnection ran.
            ' CloseConnection is called either way.
            db.CloseConnection(conn)
        Finally
            ' Runs on normal completion, on exception and on every cancel Exit Sub.
            webconfig = Nothing
            httpErrorsSection = Nothing
            ' iisMgr is always set at this point, because OpenRemote ran before the Try.
            iisMgr.Dispose()
            iisMgr = Nothing
            db = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Function to get the data required for reports and save it to the database.
    ''' </summary>
    Private Sub CollectVirDirFailedRequestData(ByVal selectedWebsiteID As String)
        Dim website As Site
        Dim application As Microsoft.Web.Administration.Application
        Dim virtualDirectory As VirtualDirectory
        Dim ierrocount As Integer
        Dim errocount As Integer
        Dim format As String
        Dim webconfig As Configuration = Nothing
        Dim iisMgr As ServerManager = Nothing
        Dim appPath As String
        Dim count As Integer
        Dim virdircount As Integer
        Dim dirCount As Integer
        Dim traceFailedRequestsSection As ConfigurationSection = Nothing
        Dim i As Integer
        Dim dataCollector As Object = Nothing
        Dim webSiteID As String = String.Empty
        Dim webSITEName As String = String.Empty
        Dim conn As Object = Nothing
        Dim db As Pelvera.ARKIIS.Common.DataBase = Nothing
        ' Same walk as CollectVirDirErrorPageData, reading the failed request tracing section
        ' instead.
        iisMgr = ServerManager.OpenRemote(_serverName)
        db = New Pelvera.ARKIIS.Common.DataBase
        Try
            ' Progress counters follow the same 1-based scheme as in CollectVirDirErrorPageData.
            ierrocount = 1
            errocount = 1
            count = iisMgr.Sites.Count
            For i = 0 To count - 1
                website = iisMgr.Sites(i)
                webSiteID = website.Id
                webSITEName = website.Name
                ' The match is a string comparison against the site Id. Only the first matching
                ' site is walked, and the Exit Sub after it ends the search.
                If selectedWebsiteID = webSiteID Then
                    If db.OpenConnection(conn, _mdbPath) Then
                        If _IsApplicationLevel Then
                            For Each application In website.Applications
                                ' Leaves the skipped root application out of the progress
                                ' denominator. Example: 4 applications in all give 3.
                                virdircount = website.Applications.Count - 1
                                appPath = application.Path
                                If appPath <> "/" Then
                                    appPath = Mid(appPath, InStrRev(appPath, "/") + 1)
                                    format = website.Name + application.Path
                                    ' As in the other methods, a GetWebConfiguration failure here
                                    ' is outside the per-item Try, so it ends the whole run
                                    ' through the outer Catch.
                                    webconfig = iisMgr.GetWebConfiguration(format)
                                    Try
                                        ' Failed request tracing rules for this application path.
                                        traceFailedRequestsSection = webconfig.GetSection("system.webServer/tracing/traceFailedRequests")
                                        dataCollector = New Pelvera.ARKIIS.Reporting.dataCollector(traceFailedRequestsSection, _serverName, webSITEName, webSiteID, False, format, appPath, False, False, True, False)
                                        ' Because dataCollector is typed Object,
                                        ' getFailedRequestTracing is bound at run time. A missing
                                        ' member would surface as an exception, caught just below
                                        ' and logged for this item only.
                                        dataCollector.getFailedRequestTracing(conn)
                                        ' With 3 collected applications the reports read 33, 67
                                        ' and 100. A failed application is not counted in
                                        ' ierrocount, so the last report can stay below 100.
                                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & appPath & "'", CInt((ierrocount / virdircount) * 100))
                                        ierrocount += 1
                                        dataCollector = Nothing
                                    Catch ex As Exception
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", MethodBase.GetCurrentMethod.Name, ex.Message)
                                        traceFailedRequestsSection = Nothing
                                    End Try
                                End If
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    ' This method sets IscancelVirCollection only on a cancel exit
                                    ' and never sets it back to False.
                                    If isCanceled = True Then
                                        IscancelVirCollection = True
                                        db.CloseConnection(conn)
                                        Exit Sub
                                    End If
                                End If
                            Next
                        Else
                            ' Directory-level walk, chosen when _IsApplicationLevel is False.
                            For Each application In website.Applications

                                dirCount = application.VirtualDirectories.Count - 1
                                ' Restarts the progress count for each application's directories.
                                errocount = 1
                                For Each virtualDirectory In application.VirtualDirectories
                                    appPath = virtualDirectory.Path
                                    If appPath <> "/" Then
                                        appPath = Mid(appPath, InStrRev(appPath, "/") + 1)
                                        format = website.Name + virtualDirectory.Path
                                        ' Reads configuration at the nested
                                        ' application-plus-directory path, while format on the
                                        ' line above leaves out the application path.
                                        webconfig = iisMgr.GetWebConfiguration(website.Name + application.Path.TrimEnd("/"c) + virtualDirectory.Path)
                                        Try
                                            ' Failed request tracing rules for this virtual
                                            ' directory path.
                                            traceFailedRequestsSection = webconfig.GetSection("system.webServer/tracing/traceFailedRequests")
                                            dataCollector = New Pelvera.ARKIIS.Reporting.dataCollector(traceFailedRequestsSection, _serverName, webSITEName, webSiteID, True, format, appPath, False, False, False, False)
                                            dataCollector.getFailedRequestTracing(conn)
                                            ' Example: an application with directories "/", "/a"
                                            ' and "/b" has dirCount 2, so "a" reports 50 and "b"
                                            ' reports 100.
                                            processStatusUpdater.OnProcessStatusUpdate("Processing '" & appPath & "'", CInt((errocount / dirCount) * 100))
                                            errocount += 1
                                            dataCollector = Nothing
                                        Catch ex As Exception
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", MethodBase.GetCurrentMethod.Name, ex.Message)
                                            traceFailedRequestsSection = Nothing
                                        End Try
                                    End If
                                    If processStatusUpdater.IsCancelRequested Then
                                        processStatusUpdater.CancelProcess()
                                        If isCanceled = True Then
                                            IscancelVirCollection = True
                                            db.CloseConnection(conn)
                                            Exit Sub
                                        End If
                                    End If

                                Next
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled = True Then
                                        IscancelVirCollection = True
                                        db.CloseConnection(conn)
                                        Exit Sub
                                    End If
                                End If
                            Next
                        End If
                        ' The normal-completion close. The Finally then only drops references and
                        ' disposes the manager.
                        db.CloseConnection(conn)
                    End If
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            ' Logged under "WebSites" as the source, unlike the per-item catches, which use
            ' "Common".
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirFailedRequestData", ex.Message)
            db.CloseConnection(conn)
        Finally
            webconfig = Nothing
            traceFailedRequestsSection = Nothing
            ' Disposes the remote manager on every exit from the Try, including the cancel exits
            ' inside the loops.
            iisMgr.Dispose()
            iisMgr = Nothing
            db = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Function to get the data required for reports and save it to the database.
    ''' </summary>
    Private Sub CollectVirDirHandlerMappingData(ByVal selectedWebsiteID As String)
        Dim website As Site
        Dim application As Microsoft.Web.Administration.Application
        Dim virtualDirectory As VirtualDirectory
        Dim ierrocount As Integer
        Dim errocount As Integer
        Dim format As String
        Dim webconfig As Configuration = Nothing
        Dim iisMgr As ServerManager = Nothing
        Dim appPath As String
        Dim count As Integer
        Dim virdircount As Integer
        Dim dirCount As Integer
        Dim handlersSection As ConfigurationSection = Nothing
        Dim i As Integer
        Dim dataCollector As Object = Nothing
        Dim webSiteID As String = String.Empty
        Dim webSITEName As String = String.Empty
        Dim conn As Object = Nothing
        Dim db As Pelvera.ARKIIS.Common.DataBase = Nothing
        ' Same walk as CollectVirDirErrorPageData, reading the handler mappings section instead.
        iisMgr = ServerManager.OpenRemote(_serverName)
        db = New Pelvera.ARKIIS.Common.DataBase
        Try
            ' Progress counters work as in the other two methods. ierrocount is never reset,
            ' because only one site is walked.
            ierrocount = 1
            errocount = 1
            count = iisMgr.Sites.Count
            For i = 0 To count - 1
                website = iisMgr.Sites(i)
                webSiteID = website.Id
                webSITEName = website.Name
                If selectedWebsiteID = webSiteID Then
                    If db.OpenConnection(conn, _mdbPath) Then
                        If _IsApplicationLevel Then
                            For Each application In website.Applications
                                ' Recomputed on each pass, although the application count does not
                                ' change during the loop.
                                virdircount = website.Applications.Count - 1
                                appPath = application.Path
                                If appPath <> "/" Then
                                    appPath = Mid(appPath, InStrRev(appPath, "/") + 1)
                                    format = website.Name + application.Path
                                    ' Configuration for the application path, for example "Default
                                    ' Web Site/shop".
                                    webconfig = iisMgr.GetWebConfiguration(format)
                                    Try
                                        ' Handler mappings as seen at this application path,
                                        ' including inherited entries the section exposes.
                                        handlersSection = webconfig.GetSection("system.webServer/handlers")
                                        dataCollector = New Pelvera.ARKIIS.Reporting.dataCollector(handlersSection, _serverName, webSITEName, webSiteID, False, format, appPath, False, False, True, False)
                                        ' Same constructor arguments as the application branches
                                        ' of the other two methods. Only the collector call
                                        ' differs: here it is getHandlerMappingProperties.
                                        dataCollector.getHandlerMappingProperties(conn)
                                        ' Same rounding as elsewhere. With 2 collected
                                        ' applications the reports read 50 and 100.
                                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & appPath & "'", CInt((ierrocount / virdircount) * 100))
                                        ierrocount += 1
                                        dataCollector = Nothing
                                    Catch ex As Exception
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", MethodBase.GetCurrentMethod.Name, ex.Message)
                                        ' Clearing the section reference means a later failure
                                        ' cannot leave this item's section in place. dataCollector
                                        ' is simply replaced when the next item is built.
                                        handlersSection = Nothing
                                    End Try
                                End If
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled = True Then
                                        IscancelVirCollection = True
                                        db.CloseConnection(conn)
                                        Exit Sub
                                    End If
                                End If
                            Next
                        Else
                            For Each application In website.Applications

                                ' An application with only its "/" directory gives 0 here. The
                                ' loop then skips that entry, so no division by zero occurs.
                                dirCount = application.VirtualDirectories.Count - 1
                                errocount = 1
                                For Each virtualDirectory In application.VirtualDirectories
                                    appPath = virtualDirectory.Path
                                    If appPath <> "/" Then
                                        appPath = Mid(appPath, InStrRev(appPath, "/") + 1)
                                        format = website.Name + virtualDirectory.Path
                                        ' Same nested configuration path as the other directory
                                        ' branches, for example "Default Web Site/shop/img".
                                        webconfig = iisMgr.GetWebConfiguration(website.Name + application.Path.TrimEnd("/"c) + virtualDirectory.Path)
                                        Try
                                            ' Handler mappings as seen at this virtual directory
                                            ' path.
                                            handlersSection = webconfig.GetSection("system.webServer/handlers")
                                            ' Same argument pattern as the directory branches of
                                            ' the other two methods: fifth argument True, tenth
                                            ' False.
                                            dataCollector = New Pelvera.ARKIIS.Reporting.dataCollector(handlersSection, _serverName, webSITEName, webSiteID, True, format, appPath, False, False, False, False)
                                            dataCollector.getHandlerMappingProperties(conn)
                                            ' Example: 4 directories besides "/" report 25, 50, 75
                                            ' and 100, unless one fails and is left uncounted.
                                            processStatusUpdater.OnProcessStatusUpdate("Processing '" & appPath & "'", CInt((errocount / dirCount) * 100))
                                            errocount += 1
                                            dataCollector = Nothing
                                        Catch ex As Exception
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", MethodBase.GetCurrentMethod.Name, ex.Message)
                                            handlersSection = Nothing
                                        End Try
                                    End If
                                    If processStatusUpdater.IsCancelRequested Then
                                        processStatusUpdater.CancelProcess()
                                        If isCanceled = True Then
                                            IscancelVirCollection = True
                                            db.CloseConnection(conn)
                                            Exit Sub
                                        End If
                                    End If

                                Next
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled = True Then
                                        IscancelVirCollection = True
                                        db.CloseConnection(conn)
                                        Exit Sub
                                    End If
                                End If
                            Next
                        End If
                        db.CloseConnection(conn)
                    End If
                    ' Ends after the matching site, whether or not the connection opened.
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            ' Only the message is logged. A failure that reaches here drops every remaining
            ' application or directory of the site.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirHandlerMappingData", ex.Message)
            db.CloseConnection(conn)
        Finally
            ' References are dropped here on every exit from the Try, including the cancel exits
            ' from inside the loops.
            webconfig = Nothing
            handlersSection = Nothing
            db = Nothing
            ' Disposing closes this method's remote ServerManager before the reference is dropped,
            ' as in the other two methods.
            iisMgr.Dispose()
            iisMgr = Nothing
        End Try
    End Sub
#End Region

End Class

Option Strict Off
Option Explicit On

Imports Microsoft.Web.Administration
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.UI
Imports Pelvera.ARKIIS.Common
Imports Pelvera.ARKIIS.Reporting

Partial Public Class Common
    Implements ISchedule, ICustomReports, IDisposable


    ''' <summary>
    ''' Collects error page data for a selected website.
    ''' </summary>
    Private Sub CollectVirDirErrorPageData(ByVal selectedWebsiteID As String, ByVal dirName As String)
        ' Starts as Nothing. The remote ServerManager opened below serves every site lookup and
        ' every GetWebConfiguration call in this method, and only the Finally block disposes it.
        Dim ServerManagerObject As ServerManager = Nothing
        Dim virtualdirectoryCount As Integer
        Dim virtualdirectoryObject As Microsoft.Web.Administration.VirtualDirectory
        Dim clientVirrDirCount As Integer
        Dim applicationCount As Integer
        ' Counts the non-root applications reported so far in the application-level walk. As a
        ' local Integer it starts at 0 on each call and is not reset between applications.
        Dim countValue As Integer
        Dim applicationCount1 As Integer
        Dim virtualdirectoryCount1 As Integer
        Dim countValue1 As Integer
        Dim applicationCollectionObject1 As Microsoft.Web.Administration.ApplicationCollection
        Dim virtualdirectoryCollectionObject1 As Microsoft.Web.Administration.VirtualDirectoryCollection
        Dim applicationCollectionObject As Microsoft.Web.Administration.ApplicationCollection
        Dim count As Integer
        Dim applicationObject As Microsoft.Web.Administration.Application
        Dim websiteObject As Microsoft.Web.Administration.Site
        Dim webconfiguration As Microsoft.Web.Administration.Configuration = Nothing
        Dim HttpErrorsSection As Microsoft.Web.Administration.ConfigurationSection = Nothing
        Dim siteIndex As Integer
        ' Typed as Object so the dataCollector is reached through late binding. It is set back to
        ' Nothing after each visited non-root entry.
        Dim errorpages As Object = Nothing
        ' Overwritten for every site visited, so when a match is found siteid and sitename hold
        ' that site's Id text and name, and these go to each collector.
        Dim siteid As String = String.Empty
        Dim sitename As String = String.Empty
        Dim path1 As String
        Dim siteName1 As String
        Dim path As String
        ' Starts as Nothing and is handed to OpenConnection, to every collector call and to each
        ' CloseConnection, so one handle serves the whole matched site.
        Dim dbConnection As Object = Nothing
        Dim databaseObject As DataBase = Nothing
        Dim virtualdirectoryObject1 As Microsoft.Web.Administration.VirtualDirectory

        ' The 1-based position of the current non-root virtual directory within its application.
        ' It is the numerator of the progress percentage in the virtual-directory walk.
        Dim directoryCounter As Integer

        ' All sites and configuration below are read from this remote connection, not from the
        ' local server.
        ServerManagerObject = ServerManager.OpenRemote(_serverName)
        ' Created before the Try so the Catch and Finally blocks can always refer to it. The
        ' connection itself is opened only once a site matches.
        databaseObject = New DataBase()
        Try
            ' Set again for each application in the virtual-directory walk before it is first
            ' used, so this starting value is not what progress reads.
            directoryCounter = 1
            ' The site count is read once and used as the loop bound. Sites are then fetched by
            ' position, not looked up by Id.
            count = ServerManagerObject.Sites.Count
            ' Sites are compared as strings, so Id 1 matches "1" but not "01". Only the first
            ' matching site is processed.
            For siteIndex = 0 To count - 1
                websiteObject = ServerManagerObject.Sites(siteIndex)
                ' Site.Id is a Long, so an Id of 2 becomes the text "2" for the comparison with
                ' selectedWebsiteID.
                siteid = CStr(websiteObject.Id)
                sitename = websiteObject.Name
                If selectedWebsiteID = siteid Then
                    ' If the database does not open, nothing is collected and the method still
                    ' returns at the Exit Sub below without trying other sites.
                    If databaseObject.OpenConnection(dbConnection, _mdbPath) Then
                        ' Chooses one of two walks. In application-level mode dirName is matched
                        ' against application paths. Otherwise it is matched against every virtual
                        ' directory of every application. Only one walk runs per call.
                        If _IsApplicationLevel = True Then
                            ' Enumerates the applications in collection order, the root
                            ' application at "/" included.
                            For Each applicationObject In websiteObject.Applications
                                ' Counts only the non-root applications, matching countValue. With
                                ' the root plus 3 applications, progress goes 33, 67, 100.
                                applicationCount = websiteObject.Applications.Count - 1
                                ' Holds the raw application path, such as "/app", before
                                ' stripping. The raw form is what goes into siteName1 and the
                                ' configuration path.
                                path1 = applicationObject.Path
                                ' The root application is skipped, and it neither advances
                                ' progress nor sends a status update.
                                If path1 <> "/" Then
                                    ' dirName is compared with the stripped path, while the
                                    ' configuration path below keeps the unstripped one.
                                    path1 = mVariables.StripStartTags(path1)
                                    ' Builds the configuration path GetWebConfiguration expects,
                                    ' for example "Default Web Site" + "/app" gives "Default Web
                                    ' Site/app".
                                    siteName1 = websiteObject.Name + applicationObject.Path
                                    ' Only the matching entry is written, but progress and cancel
                                    ' checks still run for every entry.
                                    If dirName = path1 Then
                                        ' Opens the configuration at the site/application path, so
                                        ' the section read next is the one in effect for that
                                        ' application.
                                        webconfiguration = ServerManagerObject.GetWebConfiguration(siteName1)
                                        HttpErrorsSection = webconfiguration.GetSection("system.webServer/httpErrors")
                                        ' The collector is late-bound (Option Strict Off), so
                                        ' getErrorPageProperties is resolved at run time. The
                                        ' fifth and tenth flags differ from the virtual-directory
                                        ' branch.
                                        errorpages = New Pelvera.ARKIIS.Reporting.dataCollector(HttpErrorsSection, _serverName, sitename, siteid, False, siteName1, path1, False, False, True, False)
                                        ' The connection opened above is the one passed here.
                                        ' Every matching entry reuses it, and no separate
                                        ' connection is opened per entry.
                                        errorpages.getErrorPageProperties(dbConnection)
                                    End If
                                    ' Reported with the current entry counted, so the last status
                                    ' shows 100 percent.
                                    processStatusUpdater.OnProcessStatusUpdate("Processing Error Pages data for '" & path1 & "'", CInt(((countValue + 1) / applicationCount) * 100))
                                    ' Advanced only for non-root applications, so it tracks the
                                    ' same set that applicationCount counts.
                                    countValue = countValue + 1
                                    ' Dropped after every non-root application, whether or not a
                                    ' collector was created for it.
                                    errorpages = Nothing
                                End If
                                ' Checked after every application, the root one included.
                                If processStatusUpdater.IsCancelRequested Then
                                    ' CancelProcess is called on every request, even when
                                    ' isCanceled turns out False and the walk carries on.
                                    processStatusUpdater.CancelProcess()

                                    ' isCanceled is read only after CancelProcess has run. When it
                                    ' is False the request is ignored and the loop moves on to the
                                    ' next application.
                                    If isCanceled = True Then

                                        ' Power export takes precedence over comparison reports.
                                        ' Exiting here skips CloseConnection after the loops, so
                                        ' the connection is closed first.
                                        databaseObject.CloseConnection(dbConnection)
                                        ' Exactly one of the three cancel flags is set.
                                        ' ISPowerExport is tested first, then IsComparisonReports,
                                        ' and IscancelVirCollection is the fallback.
                                        If ISPowerExport Then
                                            IsCancelPowerExportScheduling = True
                                            Exit Sub
                                        ElseIf IsComparisonReports Then
                                            IsCancelComparisonReports = True
                                            Exit Sub
                                        Else
                                            IscancelVirCollection = True
                                            Exit Sub
                                        End If
                                    Else


                                    End If

                                End If

                            Next
                        Else
                            ' Visits every application of the site, the root one included, because
                            ' virtual directories are held per application.
                            For Each applicationObject In websiteObject.Applications
                                ' Recomputed for each application, and directoryCounter restarts
                                ' at 1 for each one. For an application with the root
                                ' and 2 other virtual directories, the divisor is 2, so progress
                                ' reads 50 then 100.
                                virtualdirectoryCount = applicationObject.VirtualDirectories.Count - 1
                                ' Starts each application's progress from its first non-root
                                ' directory, so a new application's first report does not continue
                                ' from the previous one's total.
                                directoryCounter = 1
                                ' Each application's collection includes its own root virtual
                                ' directory "/", which the next check skips.
                                For Each virtualdirectoryObject1 In applicationObject.VirtualDirectories
                                    ' Virtual directory paths are relative to their application.
                                    ' "/img" under application "/app" and "/img" under the root
                                    ' application read the same here.
                                    path = virtualdirectoryObject1.Path
                                    If path <> "/" Then
                                        path = mVariables.StripStartTags(path)
                                        ' Joins the site name with the virtual directory's own
                                        ' path; the application path is not added.
                                        siteName1 = websiteObject.Name + virtualdirectoryObject1.Path
                                        ' The match uses only the stripped virtual directory path.
                                        ' Directories with the same path under different
                                        ' applications therefore all match, and each is collected
                                        ' in turn.
                                        If dirName = path Then
                                            ' Builds the full configuration path. TrimEnd turns
                                            ' the root application's "/" into an empty string, so
                                            ' "Default Web Site" + "" + "/img" gives "Default Web
                                            ' Site/img", while application "/app" gives "Default
                                            ' Web Site/app/img".
                                            webconfiguration = ServerManagerObject.GetWebConfiguration(websiteObject.Name + applicationObject.Path.TrimEnd("/"c) + virtualdirectoryObject1.Path)
                                            HttpErrorsSection = webconfiguration.GetSection("system.webServer/httpErrors")
                                            ' The fifth and tenth flags are set the other way from
                                            ' the application branch.
                                            errorpages = New Pelvera.ARKIIS.Reporting.dataCollector(HttpErrorsSection, _serverName, sitename, siteid, True, siteName1, path, False, False, False, False)
                                            ' Handed the same open connection as every other match
                                            ' for this site.
                                            errorpages.getErrorPageProperties(dbConnection)
                                        End If
                                        ' CInt rounds to the nearest integer, so 1/3 gives 33.
                                        processStatusUpdater.OnProcessStatusUpdate("Processing Error Pages data for '" & path & "'", CInt((directoryCounter / virtualdirectoryCount) * 100))
                                        ' Counts only non-root directories, matching the divisor.
                                        ' The last directory of each application therefore reports
                                        ' 100 before the next application starts again at its
                                        ' first step.
                                        directoryCounter = directoryCounter + 1
                                        ' Released after every non-root directory, whether or not
                                        ' dirName matched it.
                                        errorpages = Nothing
                                    End If
                                    ' Cancel is checked after each virtual directory and again
                                    ' after each application.
                                    If processStatusUpdater.IsCancelRequested Then
                                        ' As in the application walk, CancelProcess runs before
                                        ' isCanceled is consulted.
                                        processStatusUpdater.CancelProcess()

                                        If isCanceled = True Then

                                            ' Each cancel exit closes the connection itself,
                                            ' because leaving here bypasses the CloseConnection
                                            ' that follows the loops.
                                            databaseObject.CloseConnection(dbConnection)
                                            If ISPowerExport Then
                                                IsCancelPowerExportScheduling = True
                                                Exit Sub
                                            ElseIf IsComparisonReports Then
                                                IsCancelComparisonReports = True
                                                Exit Sub
                                            Else
                                                IscancelVirCollection = True
                                                Exit Sub
                                            End If
                                        Else


                                        End If

                                    End If

                                Next
                                ' Checked again once an application's directories are done. If
                                ' IsCancelRequested is still True after a request was ignored,
                                ' CancelProcess runs a second time here.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()

                                    If isCanceled = True Then

                                        ' Same close-then-flag sequence as the inner check. Only
                                        ' one flag is set before leaving.
                                        databaseObject.CloseConnection(dbConnection)
                                        If ISPowerExport Then
                                            IsCancelPowerExportScheduling = True
                                            Exit Sub
                                        ElseIf IsComparisonReports Then
                                            IsCancelComparisonReports = True
                                            Exit Sub
                                        Else
                                            IscancelVirCollection = True
                                            Exit Sub
                                        End If
                                    Else


                                    End If

                                End If
                            Next
                        End If
                        ' Reached only when every loop finishes without a cancel.
                        databaseObject.CloseConnection(dbConnection)
                    End If
                    ' Leaves after the first site whose Id matches, whether or not the database
                    ' opened.
                    Exit Sub
                End If
            Next siteIndex
        Catch ex As System.Exception
            ' Only the message is logged, and the exception is not rethrown, so callers see a
            ' normal return.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirErrorPageData", ex.Message)
            ' Closes the connection on failure too, since the normal close above is skipped.
            databaseObject.CloseConnection(dbConnection)
        Finally
            ' Clears references and disposes the remote ServerManager.
            webconfiguration = Nothing

            HttpErrorsSection = Nothing

            ' Finally also runs when the Try is left by Exit Sub. The cancel exits and the return
            ' after the matching site therefore dispose the ServerManager too.
            ServerManagerObject.Dispose()
            ServerManagerObject = Nothing
            databaseObject = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Collects failed request tracing data for a selected website.
    ''' </summary>
    Private Sub CollectVirDirFailedRequestData(ByVal selectedWebsiteID As String, ByVal dirName As String)
        Dim ServerManagerObject As ServerManager = Nothing
        Dim virtualdirectoryCount As Integer
        Dim virtualdirectoryObject As Microsoft.Web.Administration.VirtualDirectory
        Dim clientVirrDirCount As Integer
        Dim applicationCount As Integer
        Dim countValue As Integer
        Dim applicationCount1 As Integer
        Dim virtualdirectoryCount1 As Integer
        Dim countValue1 As Integer
        Dim applicationCollectionObject1 As Microsoft.Web.Administration.ApplicationCollection
        Dim virtualdirectoryCollectionObject1 As Microsoft.Web.Administration.VirtualDirectoryCollection
        Dim applicationCollectionObject As Microsoft.Web.Administration.ApplicationCollection
        Dim count As Integer
        Dim applicationObject As Microsoft.Web.Administration.Application
        Dim websiteObject As Microsoft.Web.Administration.Site
        Dim webconfiguration As Microsoft.Web.Administration.Configuration = Nothing
        ' Holds the traceFailedRequests section read at the matched path. It is cleared in
        ' Finally.
        Dim failedRequestConfigurationSection As Microsoft.Web.Administration.ConfigurationSection = Nothing
        Dim siteIndex As Integer
        ' Typed as Object so the dataCollector is called through late binding. It is reset to
        ' Nothing after each visited non-root entry.
        Dim tr As Object = Nothing
        Dim siteid As String = String.Empty
        Dim sitename As String = String.Empty
        Dim path As String
        Dim path1 As String
        Dim siteName1 As String
        Dim dbConnection As Object = Nothing
        Dim databaseObject As DataBase = Nothing
        Dim virtualdirectoryObject1 As Microsoft.Web.Administration.VirtualDirectory
        Dim directoryCounter As Integer

        ' OpenRemote runs before the Try. A failure to reach _serverName leaves the method as an
        ' exception that is not logged here, and the Finally cleanup does not run.
        ServerManagerObject = ServerManager.OpenRemote(_serverName)
        ' Created before the Try so the Catch and Finally blocks can use it.
        databaseObject = New DataBase()
        Try
            directoryCounter = 1
            ' The loop bound is taken once. Sites are fetched by index and compared by Id text, as
            ' in the error page collection.
            count = ServerManagerObject.Sites.Count
            For siteIndex = 0 To count - 1
                websiteObject = ServerManagerObject.Sites(siteIndex)
                siteid = CStr(websiteObject.Id)
                sitename = websiteObject.Name
                If selectedWebsiteID = siteid Then
                    ' If OpenConnection returns False, nothing is collected or logged, and the
                    ' method still returns after this site.
                    If databaseObject.OpenConnection(dbConnection, _mdbPath) Then
                        ' Selects either the application walk or the virtual-directory walk. Only
                        ' one runs per call.
                        If _IsApplicationLevel = True Then
                            For Each applicationObject In websiteObject.Applications
                                ' Leaves out the root application, so progress ends at 100.
                                ' See the error page collection for the numbers.
                                applicationCount = websiteObject.Applications.Count - 1
                                ' The raw path keeps its original form for siteName1, while the
                                ' stripped copy below is what dirName is compared with.
                                path1 = applicationObject.Path
                                If path1 <> "/" Then
                                    path1 = mVariables.StripStartTags(path1)
                                    siteName1 = websiteObject.Name + applicationObject.Path
                                    ' Entries that do not equal dirName are still counted for
                                    ' progress and still pass through the cancel check.
                                    If dirName = path1 Then
                                        webconfiguration = ServerManagerObject.GetWebConfiguration(siteName1)
                                        ' Applies to the whole site/path scope, so the result
                                        ' reflects inherited configuration as well.
                                        failedRequestConfigurationSection = webconfiguration.GetSection("system.webServer/tracing/traceFailedRequests")
                                        ' Same argument pattern as the application-level error
                                        ' page collector, with the traceFailedRequests section in
                                        ' place of httpErrors.
                                        tr = New Pelvera.ARKIIS.Reporting.dataCollector(failedRequestConfigurationSection, _serverName, sitename, siteid, False, siteName1, path1, False, False, True, False)
                                        ' Late-bound call that writes through the open database
                                        ' connection.
                                        tr.getFailedRequestTracing(dbConnection)
                                    End If
                                    ' With the root plus 2 applications the divisor is 2, so the
                                    ' first non-root application reports 50 and the second reports
                                    ' 100.
                                    processStatusUpdater.OnProcessStatusUpdate("Processing Failed Request Tracing Rules data for '" & path1 & "'", CInt(((countValue + 1) / applicationCount) * 100))
                                    ' Advanced only for non-root applications, in step with the
                                    ' divisor.
                                    countValue = countValue + 1
                                    tr = Nothing
                                End If
                                If processStatusUpdater.IsCancelRequested Then
                                    ' Runs on every request, whether or not isCanceled then allows
                                    ' the method to stop.
                                    processStatusUpdater.CancelProcess()

                                    ' Stops only when isCanceled is True. The cancel flag set
                                    ' depends on which report mode is active.
                                    If isCanceled = True Then

                                        databaseObject.CloseConnection(dbConnection)
                                        ' ISPowerExport wins over IsComparisonReports. If neither
                                        ' is set, the virtual-directory cancel flag is used.
                                        If ISPowerExport Then
                                            IsCancelPowerExportScheduling = True
                                            Exit Sub
                                        ElseIf IsComparisonReports Then
                                            IsCancelComparisonReports = True
                                            Exit Sub
                                        Else
                                            IscancelVirCollection = True
                                            Exit Sub
                                        End If
                                    Else


                                    End If

                                End If

                            Next
                        Else
                            ' Visits each application, the root included, and then each of its
                            ' virtual directories.
                            For Each applicationObject In websiteObject.Applications
                                ' Divisor and directoryCounter are per application, as in the
                                ' error page collection.
                                virtualdirectoryCount = applicationObject.VirtualDirectories.Count - 1
                                ' Restarted for each application, so progress is measured per
                                ' application and not across the site.
                                directoryCounter = 1
                                ' Includes the application's root directory "/", which is skipped
                                ' just below.
                                For Each virtualdirectoryObject1 In applicationObject.VirtualDirectories
                                    path = virtualdirectoryObject1.Path
                                    If path <> "/" Then
                                        path = mVariables.StripStartTags(path)
                                        ' siteName1 is the site name plus the virtual directory's
                                        ' own path. The configuration path below also inserts the
                                        ' application path.
                                        siteName1 = websiteObject.Name + virtualdirectoryObject1.Path
                                        If dirName = path Then
                                            ' Uses the application path with its trailing "/"
                                            ' trimmed. The root application adds nothing, and
                                            ' "/app" adds "/app" before the directory path.
                                            webconfiguration = ServerManagerObject.GetWebConfiguration(websiteObject.Name + applicationObject.Path.TrimEnd("/"c) + virtualdirectoryObject1.Path)
                                            failedRequestConfigurationSection = webconfiguration.GetSection("system.webServer/tracing/traceFailedRequests")
                                            ' Same flag pattern as the error page
                                            ' virtual-directory branch.
                                            tr = New Pelvera.ARKIIS.Reporting.dataCollector(failedRequestConfigurationSection, _serverName, sitename, siteid, True, siteName1, path, False, False, False, False)
                                            ' Every matching directory across all applications
                                            ' reuses this one open connection.
                                            tr.getFailedRequestTracing(dbConnection)
                                        End If
                                        ' For an application with the root and 4 other directories
                                        ' the divisor is 4, giving 25, 50, 75 and 100.
                                        processStatusUpdater.OnProcessStatusUpdate("Processing Failed Request Tracing Rules data for '" & path & "'", CInt((directoryCounter / virtualdirectoryCount) * 100))
                                        directoryCounter = directoryCounter + 1
                                        tr = Nothing
                                    End If
                                    ' Checked after every virtual directory, the skipped root
                                    ' directory included.
                                    If processStatusUpdater.IsCancelRequested Then
                                        processStatusUpdater.CancelProcess()

                                        If isCanceled = True Then

                                            databaseObject.CloseConnection(dbConnection)
                                            If ISPowerExport Then
                                                IsCancelPowerExportScheduling = True
                                                Exit Sub
                                            ElseIf IsComparisonReports Then
                                                IsCancelComparisonReports = True
                                                Exit Sub
                                            Else
                                                IscancelVirCollection = True
                                                Exit Sub
                                            End If
                                        Else


                                        End If

                                    End If

                                Next
                                ' Repeats the check after all of the application's directories
                                ' have been visited.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()

                                    If isCanceled = True Then

                                        ' Closed before leaving, since the close after the loops
                                        ' is bypassed by Exit Sub.
                                        databaseObject.CloseConnection(dbConnection)
                                        If ISPowerExport Then
                                            IsCancelPowerExportScheduling = True
                                            Exit Sub
                                        ElseIf IsComparisonReports Then
                                            IsCancelComparisonReports = True
                                            Exit Sub
                                        Else
                                            IscancelVirCollection = True
                                            Exit Sub
                                        End If
                                    Else


                                    End If

                                End If
                            Next
                        End If
                        ' Skipped by any cancel exit; the Finally block does not close the
                        ' connection.
                        databaseObject.CloseConnection(dbConnection)
                    End If
                    ' Returns after the first site with a matching Id.
                    Exit Sub
                End If
            Next siteIndex
        Catch ex As System.Exception
            ' Logged under this method's name; the exception is swallowed.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirFailedRequestData", ex.Message)
            ' Closes on the error path too, because an exception bypasses the close after the
            ' loops.
            databaseObject.CloseConnection(dbConnection)
        Finally
            webconfiguration = Nothing

            failedRequestConfigurationSection = Nothing

            ' Reached after normal completion, after every cancel exit and after the Catch, since
            ' Finally runs however the Try is left.
            ServerManagerObject.Dispose()
            ServerManagerObject = Nothing
            databaseObject = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Collects handler mapping data for a selected website.
    ''' </summary>
    Private Sub CollectVirDirHandlerMappingData(ByVal selectedWebsiteID As String, ByVal dirName As String)
        Dim ServerManagerObject As ServerManager = Nothing
        Dim virtualdirectoryCount As Integer
        Dim virtualdirectoryObject As Microsoft.Web.Administration.VirtualDirectory
        Dim clientVirrDirCount As Integer
        Dim applicationCount As Integer
        Dim countValue As Integer
        Dim applicationCount1 As Integer
        Dim virtualdirectoryCount1 As Integer
        Dim countValue1 As Integer
        Dim applicationCollectionObject1 As Microsoft.Web.Administration.ApplicationCollection
        Dim virtualdirectoryCollectionObject1 As Microsoft.Web.Administration.VirtualDirectoryCollection
        Dim applicationCollectionObject As Microsoft.Web.Administration.ApplicationCollection
        Dim count As Integer
        Dim applicationObject As Microsoft.Web.Administration.Application
        Dim websiteObject As Microsoft.Web.Administration.Site
        Dim webconfiguration As Microsoft.Web.Administration.Configuration = Nothing
        ' Holds the system.webServer/handlers section read at the matched path. It is cleared in
        ' Finally.
        Dim handlermappingSection As Microsoft.Web.Administration.ConfigurationSection = Nothing
        Dim siteIndex As Integer
        ' Late-bound collector reference. It is set back to Nothing after each visited non-root
        ' entry.
        Dim tr As Object = Nothing
        Dim siteid As String = String.Empty
        Dim sitename As String = String.Empty
        Dim path As String
        Dim path1 As String
        Dim siteName1 As String
        Dim dbConnection As Object = Nothing
        Dim databaseObject As DataBase = Nothing
        Dim virtualdirectoryObject1 As Microsoft.Web.Administration.VirtualDirectory

        ' The per-application position of the current non-root virtual directory, used as the
        ' numerator of the progress percentage.
        Dim directoryCounter As Integer
        ' Opened outside the Try. If the remote connection fails, the exception goes to the
        ' caller, and neither the Catch nor the Finally here runs.
        ServerManagerObject = ServerManager.OpenRemote(_serverName)
        ' Created before the Try so the Catch and Finally blocks can refer to it.
        databaseObject = New DataBase()
        Try
            ' Set again for each application in the virtual-directory walk before it is used.
            directoryCounter = 1
            ' Read once as the loop bound. Sites are fetched by position.
            count = ServerManagerObject.Sites.Count
            For siteIndex = 0 To count - 1
                websiteObject = ServerManagerObject.Sites(siteIndex)
                ' An Id of 3 becomes "3" for the text comparison with selectedWebsiteID.
                siteid = CStr(websiteObject.Id)
                sitename = websiteObject.Name
                If selectedWebsiteID = siteid Then
                    ' A False result means nothing is collected, and the method returns after this
                    ' site without logging.
                    If databaseObject.OpenConnection(dbConnection, _mdbPath) Then
                        ' Only one of the two walks runs per call.
                        If _IsApplicationLevel = True Then
                            ' The root application at "/" is enumerated too, and the path check
                            ' below skips it.
                            For Each applicationObject In websiteObject.Applications
                                ' Leaves out the root application, which is skipped below, so the
                                ' final percentage is 100.
                                applicationCount = websiteObject.Applications.Count - 1
                                path1 = applicationObject.Path
                                If path1 <> "/" Then
                                    ' dirName is compared with this stripped form, while siteName1
                                    ' on the next line keeps the raw path.
                                    path1 = mVariables.StripStartTags(path1)
                                    siteName1 = websiteObject.Name + applicationObject.Path
                                    If dirName = path1 Then
                                        ' Opens configuration at the site/application scope, so
                                        ' the handlers list read next is the one in effect there.
                                        webconfiguration = ServerManagerObject.GetWebConfiguration(siteName1)
                                        ' Handler mappings are read from the effective
                                        ' configuration at this path.
                                        handlermappingSection = webconfiguration.GetSection("system.webServer/handlers")
                                        ' Same argument pattern as the application-level
                                        ' collectors in the other two methods.
                                        tr = New Pelvera.ARKIIS.Reporting.dataCollector(handlermappingSection, _serverName, sitename, siteid, False, siteName1, path1, False, False, True, False)
                                        ' Late-bound call that writes through the open database
                                        ' connection.
                                        tr.getHandlerMappingProperties(dbConnection)
                                    End If
                                    ' Root plus 4 applications gives a divisor of 4, so progress
                                    ' reads 25, 50, 75 and 100.
                                    processStatusUpdater.OnProcessStatusUpdate("Processing Handler Mappings data for '" & path1 & "'", CInt(((countValue + 1) / applicationCount) * 100))
                                    ' Advanced only for non-root applications, in step with
                                    ' applicationCount.
                                    countValue = countValue + 1
                                    ' Released after every non-root application, matched or not.
                                    tr = Nothing
                                End If
                                ' Runs after every application, the skipped root included.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()

                                    ' A cancel request has no effect unless isCanceled is True.
                                    If isCanceled = True Then

                                        ' Closed here because this exit bypasses the close after
                                        ' the loops.
                                        databaseObject.CloseConnection(dbConnection)
                                        ' The first true flag among ISPowerExport and
                                        ' IsComparisonReports decides which cancel flag is set.
                                        ' Otherwise IscancelVirCollection is set.
                                        If ISPowerExport Then
                                            IsCancelPowerExportScheduling = True
                                            Exit Sub
                                        ElseIf IsComparisonReports Then
                                            IsCancelComparisonReports = True
                                            Exit Sub
                                        Else
                                            IscancelVirCollection = True
                                            Exit Sub
                                        End If
                                    Else


                                    End If

                                End If

                            Next
                        Else
                            ' Walks every application, the root included, and then each virtual
                            ' directory inside it.
                            For Each applicationObject In websiteObject.Applications
                                ' Per-application divisor, paired with a counter that is reset
                                ' for each application.
                                virtualdirectoryCount = applicationObject.VirtualDirectories.Count - 1
                                ' Restarts progress for each application.
                                directoryCounter = 1
                                ' Each application's collection includes its own root directory
                                ' "/".
                                For Each virtualdirectoryObject1 In applicationObject.VirtualDirectories
                                    path = virtualdirectoryObject1.Path
                                    If path <> "/" Then
                                        ' dirName is matched against this stripped path. The same
                                        ' path under several applications therefore matches each
                                        ' time.
                                        path = mVariables.StripStartTags(path)
                                        ' Uses only the site name and the directory path. The
                                        ' configuration path on the next lines also includes the
                                        ' application path.
                                        siteName1 = websiteObject.Name + virtualdirectoryObject1.Path
                                        If dirName = path Then
                                            ' Example: site "Default Web Site", application "/app"
                                            ' and directory "/bin" give "Default Web
                                            ' Site/app/bin", while under the root application they
                                            ' give "Default Web Site/bin".
                                            webconfiguration = ServerManagerObject.GetWebConfiguration(websiteObject.Name + applicationObject.Path.TrimEnd("/"c) + virtualdirectoryObject1.Path)
                                            handlermappingSection = webconfiguration.GetSection("system.webServer/handlers")
                                            ' Same flag pattern as the other virtual-directory
                                            ' branches.
                                            tr = New Pelvera.ARKIIS.Reporting.dataCollector(handlermappingSection, _serverName, sitename, siteid, True, siteName1, path, False, False, False, False)
                                            ' Every match across all applications reuses the same
                                            ' open connection.
                                            tr.getHandlerMappingProperties(dbConnection)
                                        End If
                                        ' For an application with the root and 2 other directories
                                        ' the divisor is 2, so progress reads 50 then 100.
                                        processStatusUpdater.OnProcessStatusUpdate("Processing Handler Mappings data for '" & path & "'", CInt((directoryCounter / virtualdirectoryCount) * 100))
                                        directoryCounter = directoryCounter + 1
                                        tr = Nothing
                                    End If
                                    ' Checked after each virtual directory, including the skipped
                                    ' root.
                                    If processStatusUpdater.IsCancelRequested Then
                                        processStatusUpdater.CancelProcess()

                                        If isCanceled = True Then

                                            ' Each cancel exit closes the connection itself before
                                            ' setting its flag.
                                            databaseObject.CloseConnection(dbConnection)
                                            If ISPowerExport Then
                                                IsCancelPowerExportScheduling = True
                                                Exit Sub
                                            ElseIf IsComparisonReports Then
                                                IsCancelComparisonReports = True
                                                Exit Sub
                                            Else
                                                IscancelVirCollection = True
                                                Exit Sub
                                            End If
                                        Else


                                        End If

                                    End If

                                Next
                                ' Checked once more after an application's directories are done.
                                ' If IsCancelRequested is still True after an ignored request,
                                ' CancelProcess is called again.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()

                                    If isCanceled = True Then

                                        ' Same close-then-flag sequence as the other cancel exits.
                                        databaseObject.CloseConnection(dbConnection)
                                        If ISPowerExport Then
                                            IsCancelPowerExportScheduling = True
                                            Exit Sub
                                        ElseIf IsComparisonReports Then
                                            IsCancelComparisonReports = True
                                            Exit Sub
                                        Else
                                            IscancelVirCollection = True
                                            Exit Sub
                                        End If
                                    Else


                                    End If

                                End If
                            Next
                        End If
                        ' Reached only on normal completion; cancel exits skip it.
                        databaseObject.CloseConnection(dbConnection)
                    End If
                    ' Returns after the first site with a matching Id.
                    Exit Sub
                End If
            Next siteIndex
        Catch ex As System.Exception
            ' Logged under this method's name; the exception is swallowed.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirHandlerMappingData", ex.Message)
            ' Closes on the error path as well, since an exception bypasses the close after the
            ' loops.
            databaseObject.CloseConnection(dbConnection)
        Finally
            webconfiguration = Nothing

            handlermappingSection = Nothing

            ' The clean-up order here differs from the other two collectors. None of these steps
            ' reads a value another one clears.
            databaseObject = Nothing
            ' This collector disposes the remote ServerManager before clearing the reference. It
            ' is reached on normal return, cancel and error, because it sits in Finally.
            ServerManagerObject.Dispose()
            ServerManagerObject = Nothing
        End Try
    End Sub
End Class

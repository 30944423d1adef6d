' Reads ASP.NET configuration sections of one IIS site on the server named by _serverName and
' stores them through a database connection opened on _mdbPath, with one method per section kind:
' trust, appSettings, connectionStrings, machineKey, pages, providers and sessionState. Each
' method opens a remote ServerManager and the database, resolves the site by name, then opens a
' second ServerManager to read the site's web configuration and hands the result, with the open
' connection, to a late-bound dataCollector. Afterwards it checks processStatusUpdater for a
' cancel request, raises the matching cancel flag, and reports progress computed from
' CountSelectedSite and SiteCountForSelectedSite. Failures are written to ErrorLog under
' "WebSites" and not rethrown, except those raised before the outer Try.
Imports System.Data.OleDb

Imports Microsoft.Web.Administration

Imports Pelvera.ARKIIS.Common
Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKIIS.Reporting

Partial Public Class Common
    Implements ISchedule
    Implements ICustomReports
    Implements IDisposable

#Region "Variable Declarations"

#End Region

#Region "Sites"

#Region "For giving trust value data collection"

    ''' <summary>
    ''' Collects the system.web/trust section of the site whose IIS name is selectedWebSite. The
    ''' caller learns of success or failure only through the log and the progress message, since
    ''' nothing is returned or thrown from inside the Try blocks.
    ''' </summary>
    Private Sub CollectTrustData(ByVal selectedWebSite As String)
        Dim DB As DataBase
        Dim iisObj As ServerManager = Nothing
        ' cnDB starts as Nothing and is handed to OpenConnection; the same variable then goes to
        ' the collector and finally to CloseConnection, so all three calls work on one connection
        ' value.
        Dim cnDB As Object
        Dim siteObj As Site
        Dim siteId As String
        Dim siteName As String = String.Empty
        siteId = String.Empty
        cnDB = Nothing
        DB = Nothing
        siteObj = Nothing

        ' OpenRemote and the DataBase constructor run before the Try, so an exception from either
        ' reaches the caller unlogged, and neither Dispose nor CloseConnection in the outer
        ' Finally runs.
        iisObj = ServerManager.OpenRemote(_serverName)
        DB = New DataBase
        Try
            ' When OpenConnection returns False, no site is looked up, nothing is collected and no
            ' progress is reported, but the outer Finally still disposes iisObj and calls
            ' CloseConnection.
            If DB.OpenConnection(cnDB, _mdbPath) = True Then
                Try
                    ' iisObj serves only to resolve the site and read its Name and Id; the
                    ' configuration itself is read through the separate manager opened below.
                    siteObj = iisObj.Sites.Item(selectedWebSite)
                Catch ex As Exception
                    ' A failed site lookup is logged and returns before the inner Try is
                    ' entered, so no progress update is sent for that site. The outer
                    ' Finally still disposes iisObj and closes the database connection.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectTrustData - " + selectedWebSite, ex.Message)
                    Return
                End Try
                Dim trustSection As ConfigurationSection = Nothing
                Dim trustCollector As System.Object = Nothing
                Dim Sman As ServerManager = Nothing
                Try
                    ' If reading Name fails, siteName is still String.Empty, so both the log entry
                    ' and the progress message show an empty site name.
                    siteName = siteObj.Name
                    ' Site.Id is numeric and is converted implicitly to String here, so a site
                    ' with Id 3 is passed to the collector as "3".
                    siteId = siteObj.Id
                    ' A fresh ServerManager is opened and the site is looked up again by the Name
                    ' just read, so the section object belongs to Sman rather than iisObj; Sman is
                    ' disposed in the inner Finally.
                    Sman = ServerManager.OpenRemote(_serverName)
                    ' GetWebConfiguration returns the configuration at the site's root, and
                    ' GetSection picks system.web/trust from it; the collector receives this
                    ' section object, not the raw file.
                    trustSection = Sman.Sites(siteName).GetWebConfiguration.GetSection("system.web/trust")
                    ' trustCollector is declared as Object, so the call below is late-bound and
                    ' resolved at run time; if the member is missing, the error appears only when
                    ' the line is reached and is logged by the inner Catch.
                    trustCollector = New dataCollector(trustSection, _serverName, siteName, siteId, False, "", "", True, False, False, False)
                    ' The collector writes through the connection opened above; it is still open
                    ' here because CloseConnection runs only in the outer Finally.
                    trustCollector.getTrustProperties(cnDB)
                    ' The cancel check comes after the section is stored, so a cancel requested
                    ' during collection still lets this site's trust data be written.
                    If processStatusUpdater.IsCancelRequested Then
                        processStatusUpdater.CancelProcess()
                        ' isCanceled is read after CancelProcess returns. At most one flag is
                        ' raised, in this order of priority: power export, then comparison
                        ' reports, then a selected favourites group; if none of these modes is
                        ' active, no flag changes. Either way the method goes on through both
                        ' Finally blocks.
                        If (isCanceled = True) Then
                            If ISPowerExport = True Then
                                IsCancelPowerExportScheduling = True
                            ElseIf IsComparisonReports = True Then
                                IsCancelComparisonReports = True
                            ElseIf _isgroupNameSelected = True Then
                                IsCancelFavoritesReports = True
                            End If

                        End If
                    End If
                Catch ex As Exception
                    ' Any failure while reading or collecting is logged with the site name and
                    ' swallowed, so the method still completes normally for its caller.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectTrustData - " + siteName, ex.Message)
                Finally
                    ' Progress is reported for every site that was found, whether collection
                    ' succeeded or not. VB's / does not truncate, and CType rounds half to even: 1
                    ' of 8 sites gives 12.5 and reports 12, while 3 of 8 gives 37.5 and reports
                    ' 38. Neither counter changes here, so each section method run for the same
                    ' site reports the same percentage.
                    processStatusUpdater.OnProcessStatusUpdate("Processing Trust data for '" + siteName + "'", CType((CountSelectedSite / SiteCountForSelectedSite) * 100, Int32))
                    trustCollector = Nothing
                    trustSection = Nothing
                    siteObj = Nothing
                    ' Sman is Nothing when OpenRemote was not reached, hence the check. An
                    ' exception earlier in this Finally would skip this Dispose and go to the
                    ' outer Catch.
                    If Sman IsNot Nothing Then Sman.Dispose()
                    Sman = Nothing
                End Try
            End If
        Catch ex As Exception
            ' Catches failures from OpenConnection and from the inner Finally; this entry carries
            ' no site name.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectTrustData", ex.Message)
        Finally
            ' This Finally also runs after the Return in the lookup Catch, so every path that got
            ' past OpenRemote disposes iisObj and calls CloseConnection.
            iisObj.Dispose()
            iisObj = Nothing
            ' CloseConnection is called even when OpenConnection returned False, and it receives
            ' whatever cnDB holds at that point.
            DB.CloseConnection(cnDB)
            DB = Nothing
        End Try
    End Sub

#End Region

#Region "For collection Application Setting data"

    ''' <summary>
    ''' Follows the same steps as CollectTrustData, but reads the top-level appSettings section,
    ''' whose path has no system.web prefix, and stores it through getApplicationSettingProperties.
    ''' </summary>
    Private Sub CollectApplicationSettingData(ByVal selectedWebSite As String)
        Dim DB As DataBase
        Dim iisObj As ServerManager = Nothing
        Dim cnDB As Object
        Dim siteObj As Site
        Dim siteId As String
        Dim siteName As String = String.Empty
        siteId = String.Empty
        cnDB = Nothing
        DB = Nothing
        siteObj = Nothing

        iisObj = ServerManager.OpenRemote(_serverName)
        DB = New DataBase
        Try
            ' As in the other collectors, the site lookup is attempted only after the database
            ' opens; a False result skips lookup, collection and progress without logging
            ' anything.
            If DB.OpenConnection(cnDB, _mdbPath) = True Then
                Try
                    siteObj = iisObj.Sites.Item(selectedWebSite)
                Catch ex As Exception
                    ' The Return leaves through the outer Finally, so the remote manager and the
                    ' connection are released even though this site is skipped.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectApplicationSettingData - " + selectedWebSite, ex.Message)
                    Return
                End Try
                Dim appSettingsSection As ConfigurationSection = Nothing
                Dim appSettingsCollector As System.Object = Nothing
                Dim Sman As ServerManager = Nothing
                Try
                    siteName = siteObj.Name
                    siteId = siteObj.Id
                    Sman = ServerManager.OpenRemote(_serverName)
                    ' The site is looked up again by name on Sman, so a site renamed between the
                    ' two lookups would fail here and be logged by the Catch below.
                    appSettingsSection = Sman.Sites(siteName).GetWebConfiguration.GetSection("appSettings")
                    appSettingsCollector = New dataCollector(appSettingsSection, _serverName, siteName, siteId, False, "", "", True, False, False, False)
                    ' Late-bound call on the collector; it writes the appSettings entries through
                    ' cnDB while the connection is still open.
                    appSettingsCollector.getApplicationSettingProperties(cnDB)
                    If processStatusUpdater.IsCancelRequested Then
                        processStatusUpdater.CancelProcess()
                        ' Raises the same single cancel flag, in the same order of priority, as
                        ' the trust collector.
                        If (isCanceled = True) Then
                            If ISPowerExport = True Then
                                IsCancelPowerExportScheduling = True
                            ElseIf IsComparisonReports = True Then
                                IsCancelComparisonReports = True
                            ElseIf _isgroupNameSelected = True Then
                                IsCancelFavoritesReports = True
                            End If

                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectApplicationSettingData - " + siteName, ex.Message)
                    appSettingsSection = Nothing
                Finally
                    ' The percentage comes from the same counters as the other section methods, so
                    ' it matches what they report for the same site.
                    processStatusUpdater.OnProcessStatusUpdate("Processing Application Settings data for '" + siteName + "'", CType((CountSelectedSite / SiteCountForSelectedSite) * 100, Int32))
                    appSettingsCollector = Nothing
                    appSettingsSection = Nothing
                    siteObj = Nothing
                    If Sman IsNot Nothing Then Sman.Dispose()
                    Sman = Nothing
                End Try
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectApplicationSettingData", ex.Message)
        Finally
            ' Runs on every path past OpenRemote, including the early Return after a failed
            ' lookup.
            iisObj.Dispose()
            iisObj = Nothing
            DB.CloseConnection(cnDB)
            DB = Nothing
        End Try
    End Sub

#End Region

#Region "For collection Connection Strings data"

    ''' <summary>
    ''' Follows the same steps as CollectTrustData for the top-level connectionStrings section,
    ''' stored through getConnectionStringsProperties.
    ''' </summary>
    Private Sub CollectConnectionStringsData(ByVal selectedWebSite As String)
        Dim DB As DataBase
        Dim iisObj As ServerManager = Nothing
        Dim cnDB As Object
        Dim siteObj As Site
        Dim siteId As String
        Dim siteName As String = String.Empty
        siteId = String.Empty
        cnDB = Nothing
        DB = Nothing
        siteObj = Nothing

        iisObj = ServerManager.OpenRemote(_serverName)
        DB = New DataBase
        Try
            If DB.OpenConnection(cnDB, _mdbPath) = True Then
                Try
                    ' Failure here is logged with the requested name, since the real site name is
                    ' not yet known, and ends the method early.
                    siteObj = iisObj.Sites.Item(selectedWebSite)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectConnectionStringsData - " + selectedWebSite, ex.Message)
                    Return
                End Try
                Dim connectionStringsSection As ConfigurationSection = Nothing
                Dim connectionStringsCollector As System.Object = Nothing
                Dim Sman As ServerManager = Nothing
                Try
                    siteName = siteObj.Name
                    siteId = siteObj.Id
                    Sman = ServerManager.OpenRemote(_serverName)
                    ' The section is read from Sman's configuration for the site root, as in the
                    ' other collectors.
                    connectionStringsSection = Sman.Sites(siteName).GetWebConfiguration.GetSection("connectionStrings")
                    connectionStringsCollector = New dataCollector(connectionStringsSection, _serverName, siteName, siteId, False, "", "", True, False, False, False)
                    ' The collector writes the connection string entries through cnDB; a failure
                    ' inside it is logged below with the site name and does not stop progress
                    ' reporting.
                    connectionStringsCollector.getConnectionStringsProperties(cnDB)
                    If processStatusUpdater.IsCancelRequested Then
                        processStatusUpdater.CancelProcess()
                        ' At most one of the three cancel flags is raised, with power export
                        ' taking priority.
                        If (isCanceled = True) Then
                            If ISPowerExport = True Then
                                IsCancelPowerExportScheduling = True
                            ElseIf IsComparisonReports = True Then
                                IsCancelComparisonReports = True
                            ElseIf _isgroupNameSelected = True Then
                                IsCancelFavoritesReports = True
                            End If

                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectConnectionStringsData - " + siteName, ex.Message)
                Finally
                    ' Reported after both success and failure, using the shared counters.
                    processStatusUpdater.OnProcessStatusUpdate("Processing Connection Strings data for '" + siteName + "'", CType((CountSelectedSite / SiteCountForSelectedSite) * 100, Int32))
                    connectionStringsCollector = Nothing
                    connectionStringsSection = Nothing
                    siteObj = Nothing
                    If Sman IsNot Nothing Then Sman.Dispose()
                    Sman = Nothing
                End Try
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectConnectionStringsData", ex.Message)
        Finally
            iisObj.Dispose()
            iisObj = Nothing
            ' Receives the connection object that the collector wrote through; it is closed only
            ' after the section and collector references are cleared.
            DB.CloseConnection(cnDB)
            DB = Nothing
        End Try
    End Sub

#End Region

#Region "For Collection of Machine key data"

    ''' <summary>
    ''' Follows the same steps as CollectTrustData, but for the system.web/machineKey section.
    ''' </summary>
    Private Sub CollectMachineKeyData(ByVal selectedWebSite As String)
        Dim DB As DataBase
        Dim iisObj As ServerManager = Nothing
        Dim cnDB As Object
        Dim siteObj As Site
        Dim siteId As String
        Dim siteName As String = String.Empty
        siteId = String.Empty
        cnDB = Nothing
        DB = Nothing
        siteObj = Nothing

        iisObj = ServerManager.OpenRemote(_serverName)
        DB = New DataBase
        Try
            If DB.OpenConnection(cnDB, _mdbPath) = True Then
                Try
                    siteObj = iisObj.Sites.Item(selectedWebSite)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectMachineKeyData - " + selectedWebSite, ex.Message)
                    Return
                End Try
                Dim machineKeySection As ConfigurationSection = Nothing
                Dim machineKeyCollector As System.Object = Nothing
                Dim Sman As ServerManager = Nothing
                Try
                    siteName = siteObj.Name
                    siteId = siteObj.Id
                    Sman = ServerManager.OpenRemote(_serverName)
                    ' The system.web/machineKey section is taken from the site root configuration
                    ' on the second manager.
                    machineKeySection = Sman.Sites(siteName).GetWebConfiguration.GetSection("system.web/machineKey")
                    machineKeyCollector = New dataCollector(machineKeySection, _serverName, siteName, siteId, False, "", "", True, False, False, False)
                    ' Late-bound; the collector stores the machine key settings through the open
                    ' connection.
                    machineKeyCollector.getMachineKeyProperties(cnDB)
                    If processStatusUpdater.IsCancelRequested Then
                        processStatusUpdater.CancelProcess()
                        If (isCanceled = True) Then
                            If ISPowerExport = True Then
                                IsCancelPowerExportScheduling = True
                            ElseIf IsComparisonReports = True Then
                                IsCancelComparisonReports = True
                            ElseIf _isgroupNameSelected = True Then
                                IsCancelFavoritesReports = True
                            End If

                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectMachineKeyData - " + siteName, ex.Message)
                Finally
                    ' Reported for each site that was found, whatever the outcome of collection.
                    processStatusUpdater.OnProcessStatusUpdate("Processing Machine Key data for '" + siteName + "'", CType((CountSelectedSite / SiteCountForSelectedSite) * 100, Int32))
                    machineKeyCollector = Nothing
                    machineKeySection = Nothing
                    siteObj = Nothing
                    If Sman IsNot Nothing Then Sman.Dispose()
                    Sman = Nothing

                End Try
            End If
        Catch ex As Exception
            ' Reached by failures from OpenConnection or from the inner Finally; the log entry
            ' names no site.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectMachineKeyData", ex.Message)
        Finally
            iisObj.Dispose()
            iisObj = Nothing
            DB.CloseConnection(cnDB)
            DB = Nothing
        End Try
    End Sub

#End Region

#Region "For Collection Pages data"

    ''' <summary>
    ''' Follows the same steps as CollectTrustData for the system.web/pages section, stored through
    ''' getPagesProperties.
    ''' </summary>
    Private Sub CollectPagesData(ByVal selectedWebSite As String)
        Dim DB As DataBase
        Dim iisObj As ServerManager = Nothing
        Dim cnDB As Object
        Dim siteObj As Site
        Dim siteId As String
        Dim siteName As String = String.Empty
        siteId = String.Empty
        cnDB = Nothing
        DB = Nothing
        siteObj = Nothing

        iisObj = ServerManager.OpenRemote(_serverName)
        DB = New DataBase
        Try
            If DB.OpenConnection(cnDB, _mdbPath) = True Then
                Try
                    siteObj = iisObj.Sites.Item(selectedWebSite)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectPagesData - " + selectedWebSite, ex.Message)
                    Return
                End Try
                Dim pagesSection As ConfigurationSection = Nothing
                Dim pagesCollector As System.Object = Nothing
                Dim Sman As ServerManager = Nothing
                Try
                    siteName = siteObj.Name
                    siteId = siteObj.Id
                    Sman = ServerManager.OpenRemote(_serverName)
                    ' The pages section is read at the site root, like the other sections, not for
                    ' individual applications or folders.
                    pagesSection = Sman.Sites(siteName).GetWebConfiguration.GetSection("system.web/pages")
                    pagesCollector = New dataCollector(pagesSection, _serverName, siteName, siteId, False, "", "", True, False, False, False)
                    ' A failure in the collector is logged by the inner Catch, and the progress
                    ' message is still sent.
                    pagesCollector.getPagesProperties(cnDB)
                    If processStatusUpdater.IsCancelRequested Then
                        processStatusUpdater.CancelProcess()
                        If (isCanceled = True) Then
                            If ISPowerExport = True Then
                                IsCancelPowerExportScheduling = True
                            ElseIf IsComparisonReports = True Then
                                IsCancelComparisonReports = True
                            ElseIf _isgroupNameSelected = True Then
                                IsCancelFavoritesReports = True
                            End If

                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectPagesData - " + siteName, ex.Message)
                Finally
                    ' The percentage uses the same counters as the other section methods, so each
                    ' method run for this site reports the same value.
                    processStatusUpdater.OnProcessStatusUpdate("Processing Error Pages data for '" + siteName + "'", CType((CountSelectedSite / SiteCountForSelectedSite) * 100, Int32))

                    pagesCollector = Nothing
                    pagesSection = Nothing
                    siteObj = Nothing
                    If Sman IsNot Nothing Then Sman.Dispose()
                    Sman = Nothing

                End Try
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectPagesData", ex.Message)
        Finally
            ' Disposal of the lookup manager and closing of the connection happen here on every
            ' path that got past OpenRemote.
            iisObj.Dispose()
            iisObj = Nothing
            DB.CloseConnection(cnDB)
            DB = Nothing
        End Try
    End Sub

#End Region

#Region "For Collection Provider data"

    ''' <summary>
    ''' Follows the same steps as CollectTrustData, except that no single section is selected: the
    ''' whole site configuration is handed to the collector.
    ''' </summary>
    Private Sub CollectProviderData(ByVal selectedWebSite As String)
        Dim DB As DataBase
        Dim iisObj As ServerManager = Nothing
        Dim cnDB As Object
        Dim siteObj As Site
        Dim siteId As String
        Dim siteName As String = String.Empty
        siteId = String.Empty
        cnDB = Nothing
        DB = Nothing
        siteObj = Nothing

        iisObj = ServerManager.OpenRemote(_serverName)
        DB = New DataBase
        Try
            If DB.OpenConnection(cnDB, _mdbPath) = True Then
                Try
                    siteObj = iisObj.Sites.Item(selectedWebSite)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectProviderData - " + selectedWebSite, ex.Message)
                    Return
                End Try
                Dim siteConfiguration As Microsoft.Web.Administration.Configuration = Nothing
                Dim providerCollector As System.Object = Nothing
                Dim Sman As ServerManager = Nothing
                Try
                    siteName = siteObj.Name
                    siteId = siteObj.Id
                    Sman = ServerManager.OpenRemote(_serverName)
                    ' The full Configuration object for the site root is kept instead of one
                    ' section, so the collector itself decides which sections it reads.
                    siteConfiguration = Sman.Sites(siteName).GetWebConfiguration()
                    ' This nine-argument constructor takes no section, unlike the eleven-argument
                    ' one used by the other collectors; the configuration is supplied in the next
                    ' call.
                    providerCollector = New dataCollector(_serverName, siteName, siteId, False, "", "", True, False, False)
                    ' The configuration and the connection are passed together; the configuration
                    ' belongs to Sman, which stays open until the Finally below.
                    providerCollector.getProviderProperties(siteConfiguration, cnDB)
                    If processStatusUpdater.IsCancelRequested Then
                        processStatusUpdater.CancelProcess()
                        ' Raises the same single cancel flag, with the same priority, as the other
                        ' collectors.
                        If (isCanceled = True) Then
                            If ISPowerExport = True Then
                                IsCancelPowerExportScheduling = True
                            ElseIf IsComparisonReports = True Then
                                IsCancelComparisonReports = True
                            ElseIf _isgroupNameSelected = True Then
                                IsCancelFavoritesReports = True
                            End If

                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectProviderData - " + siteName, ex.Message)
                Finally
                    ' Reported for every site that was found, whether the provider collection
                    ' succeeded or not.
                    processStatusUpdater.OnProcessStatusUpdate("Processing Providers data for '" + siteName + "'", CType((CountSelectedSite / SiteCountForSelectedSite) * 100, Int32))

                    providerCollector = Nothing
                    ' The configuration reference is cleared before Sman is disposed below.
                    siteConfiguration = Nothing
                    siteObj = Nothing
                    If Sman IsNot Nothing Then Sman.Dispose()
                    Sman = Nothing
                End Try
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectProviderData", ex.Message)
        Finally
            iisObj.Dispose()
            iisObj = Nothing
            DB.CloseConnection(cnDB)
            DB = Nothing
        End Try
    End Sub

#End Region

#Region "For Collection Session data"

    ''' <summary>
    ''' Follows the same steps as CollectTrustData for the system.web/sessionState section, stored
    ''' through getSessionStateProperties.
    ''' </summary>
    Private Sub CollectSessionStateData(ByVal selectedWebSite As String)
        Dim DB As DataBase
        Dim iisObj As ServerManager = Nothing
        Dim cnDB As Object
        Dim siteObj As Site
        Dim siteId As String
        Dim siteName As String = String.Empty
        siteId = String.Empty
        cnDB = Nothing
        DB = Nothing
        siteObj = Nothing

        iisObj = ServerManager.OpenRemote(_serverName)
        DB = New DataBase
        Try
            If DB.OpenConnection(cnDB, _mdbPath) = True Then
                Try
                    siteObj = iisObj.Sites.Item(selectedWebSite)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectSessionStateData - " + selectedWebSite, ex.Message)
                    Return
                End Try
                Dim sessionStateSection As ConfigurationSection = Nothing
                Dim sessionStateCollector As System.Object = Nothing
                Dim Sman As ServerManager = Nothing
                Try
                    siteName = siteObj.Name
                    siteId = siteObj.Id
                    Sman = ServerManager.OpenRemote(_serverName)
                    ' The sessionState section is read at the site root on the second manager.
                    sessionStateSection = Sman.Sites(siteName).GetWebConfiguration.GetSection("system.web/sessionState")
                    sessionStateCollector = New dataCollector(sessionStateSection, _serverName, siteName, siteId, False, "", "", True, False, False, False)
                    ' Late-bound; the collector writes the session settings through cnDB while the
                    ' connection is open.
                    sessionStateCollector.getSessionStateProperties(cnDB)
                    If processStatusUpdater.IsCancelRequested Then
                        processStatusUpdater.CancelProcess()
                        If (isCanceled = True) Then
                            If ISPowerExport = True Then
                                IsCancelPowerExportScheduling = True
                            ElseIf IsComparisonReports = True Then
                                IsCancelComparisonReports = True
                            ElseIf _isgroupNameSelected = True Then
                                IsCancelFavoritesReports = True
                            End If

                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectSessionStateData - " + siteName, ex.Message)
                Finally
                    ' The progress value repeats the one reported by the other section methods for
                    ' this site, because the counters do not change here.
                    processStatusUpdater.OnProcessStatusUpdate("Processing Session data for '" + siteName + "'", CType((CountSelectedSite / SiteCountForSelectedSite) * 100, Int32))

                    sessionStateCollector = Nothing
                    sessionStateSection = Nothing
                    siteObj = Nothing
                    ' Sman is Nothing only when the lookup by name failed before OpenRemote ran.
                    If Sman IsNot Nothing Then Sman.Dispose()
                    Sman = Nothing

                End Try
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectSessionStateData", ex.Message)
        Finally
            ' Releases the lookup manager and closes the connection on every path past OpenRemote,
            ' including the early Return.
            iisObj.Dispose()
            iisObj = Nothing
            DB.CloseConnection(cnDB)
            DB = Nothing
        End Try
    End Sub

#End Region

#End Region

End Class

' Reads one ASP.NET configuration section (the trust level, appSettings or connectionStrings) for
' a named application or virtual directory of one IIS site on the server in _serverName, and hands
' it to a late-bound dataCollector together with a database connection opened on _mdbPath. All
' three methods share one shape: open ServerManager remotely, find the site whose ID text equals
' selectedWebsiteID, open the connection, then walk either the site's applications or every
' application's virtual directories, depending on _IsApplicationLevel. Each non-root entry reports
' progress through processStatusUpdater, but only entries whose StripStartTags result equals
' dirName are collected. When a cancel request is confirmed by isCanceled, the method closes the
' connection, sets one of three cancel flags chosen by ISPowerExport and IsComparisonReports, and
' returns. Errors are logged rather than rethrown, and Finally disposes the server manager on
' every exit from the Try.
Imports System.Data.OleDb
Imports Microsoft.Web.Administration
Imports Pelvera.ARKIIS.Common
Imports Pelvera.ARKIIS.Reporting
Imports Pelvera.Office.Application.Logging

Partial Public Class Common
    Implements ISchedule
    Implements ICustomReports
    Implements IDisposable

#Region "Web Sites Data Collector Functions"

    ''' <summary>
    ''' Collects the system.web/trust section. selectedWebsiteID is compared as text against
    ''' CStr(site.Id), so it must be the site ID written as a decimal number, and dirName is
    ''' compared against the path after StripStartTags rather than against the raw IIS path. If no
    ''' site matches, the connection is never opened and no collector is built.
    ''' </summary>
    Private Sub CollectVirDirTrustData(ByVal selectedWebsiteID As String, ByVal dirName As String)
        ' intDirectorCount and displayCounter drive the per-application progress of the
        ' directory-level branch; appCount and displayCounter1 drive the site-wide progress of the
        ' application-level branch.
        Dim intDirectorCount As Integer
        Dim siteCount As Integer
        Dim displayCounter As Integer
        Dim displayCounter1 As Integer
        Dim appCount As Integer

        ' Variables for Configuration Class
        Dim manager As ServerManager = Nothing
        ' Together with sectionFH this holds only the most recent match; both are overwritten by
        ' each later match and cleared in Finally.
        Dim objConfiguration As Microsoft.Web.Administration.Configuration = Nothing
        Dim sectionFH As ConfigurationSection = Nothing
        ' Declared as Object, so getTrustProperties is resolved at run time; a member that does
        ' not exist shows up as a run-time exception caught by the Catch below, not as a compile
        ' error.
        Dim VirDirCollector As Object = Nothing
        Dim virDirNameWithPath As String
        Dim webSiteName As String = String.Empty
        Dim requiredSiteID As String
        requiredSiteID = String.Empty

        Dim DataBase As DataBase = Nothing
        ' Starts as Nothing and is handed to OpenConnection, then to every collector call and to
        ' CloseConnection, so all collector calls of one run share this one connection object.
        Dim iisConnection As Object = Nothing
        ' Opened before the Try, so an exception while reaching the remote server goes to the
        ' caller without being logged; it also means manager is never Nothing when Finally calls
        ' Dispose.
        manager = ServerManager.OpenRemote(_serverName)

        DataBase = New ARKIIS.Common.DataBase

        Try

            ' Both counters start at 1, so the first reported entry already shows its full share
            ' of the denominator instead of 0.
            displayCounter = 1

            displayCounter1 = 1

            ' Get all the web sites from the server one by one
            siteCount = manager.Sites.Count

            ' Sites are read by position; siteCount is taken once, before the loop starts.
            For i As Integer = 0 To siteCount - 1

                ' Get web site ID, this parameter is required while inserting record to the database
                Dim site As Site
                site = manager.Sites(i)
                ' CStr turns a site ID of 1 into "1", which is the form selectedWebsiteID must
                ' have to match.
                requiredSiteID = CStr(site.Id)

                webSiteName = site.Name

                ' Check whether the selected ID is same as current website ID.. 
                ' WebSite ID is equal to requiredSiteID
                If selectedWebsiteID = requiredSiteID Then
                    ' If the WebSiteID is equal to requiredSiteID then get all the Virtual Directories of the WebSite

                    Dim open_Conn As Boolean = DataBase.OpenConnection(iisConnection, _mdbPath)

                    ' If the connection does not open, nothing is collected for the site, but the
                    ' Exit For below still ends the site search.
                    If open_Conn = True Then


                        ' Application level treats each application's own path as one entry;
                        ' otherwise each virtual directory inside each application is an entry,
                        ' including directories under the root application.
                        If (_IsApplicationLevel = True) Then
                            For Each app As Microsoft.Web.Administration.Application In site.Applications
                                ' Progress denominator counts every application except the
                                ' skipped root. With 5 applications, the four updates read 25,
                                ' 50, 75 and 100.
                                appCount = site.Applications.Count - 1

                                ' The root application has the path "/" and is skipped for both
                                ' collection and progress, though the cancel check after the If
                                ' still runs for it.
                                virDirNameWithPath = app.Path

                                If virDirNameWithPath <> "/" Then

                                    'Get the Physical path after striping the variable name
                                    virDirNameWithPath = StripStartTags(virDirNameWithPath)

                                    ' Occurs when vdirName "/" with applicationname as Virtual directory
                                    Dim locationpath As String = site.Name + app.Path

                                    ' There is no exit after a match: every application whose
                                    ' stripped path equals dirName is collected, and the remaining
                                    ' applications still advance the progress.
                                    If dirName = virDirNameWithPath Then


                                        ' Get the configuration details of the virtual directory
                                        objConfiguration = manager.GetWebConfiguration(locationpath)

                                        ' Reads the effective trust section at site.Name +
                                        ' app.Path; for a site named "Shop" with application
                                        ' "/store" that is "Shop/store".
                                        sectionFH = objConfiguration.GetSection("system.web/trust")

                                        ' Get the file handler Properties
                                        'Create object of Virtual Directory Class..... 
                                        VirDirCollector = New dataCollector(CObj(sectionFH), _serverName, webSiteName, requiredSiteID, False, locationpath, virDirNameWithPath, True, False, True, False)

                                        ' This call passes False as the fifth argument and True as
                                        ' the tenth, while the directory-level call below passes
                                        ' True and False, which is the only difference between the
                                        ' two constructor calls apart from the location values.
                                        VirDirCollector.getTrustProperties(iisConnection)

                                    End If

                                    ' Progress is reported for every non-root application, matched
                                    ' or not, so the bar tracks the walk rather than the collected
                                    ' entries.
                                    processStatusUpdater.OnProcessStatusUpdate("Processing Trust data for '" + virDirNameWithPath + "'", (CInt(displayCounter1 / appCount * 100)))

                                    displayCounter1 = displayCounter1 + 1

                                    VirDirCollector = Nothing

                                End If

                                ' Checked once per application, including the skipped root.
                                ' CancelProcess runs first, and only when isCanceled is then True
                                ' does the method close the connection, set a flag and return;
                                ' otherwise the loop simply continues.
                                If (processStatusUpdater.IsCancelRequested) Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        DataBase.CloseConnection(iisConnection)
                                        ' Exactly one flag is set, tested in this order:
                                        ' PowerExport scheduling, then comparison reports, then
                                        ' the plain virtual-directory collection. Each Return
                                        ' leaves from inside the Try, so Finally still disposes
                                        ' the server manager.
                                        If ISPowerExport = True Then
                                            IsCancelPowerExportScheduling = True
                                            Return
                                        ElseIf IsComparisonReports = True Then
                                            IsCancelComparisonReports = True
                                            Return
                                        Else
                                            IscancelVirCollection = True
                                            Return
                                        End If
                                    End If

                                End If


                            Next
                        Else

                            ' The root application is visited here too, because virtual
                            ' directories under it can still match dirName.
                            For Each app As Microsoft.Web.Administration.Application In site.Applications

                                ' Count - 1 leaves out the virtual directory at "/", which the
                                ' loop below skips. With 3 directories the denominator is 2, so
                                ' the first application reports 50 and 100. displayCounter is
                                ' reset per application, so later applications count from 1 too.
                                intDirectorCount = app.VirtualDirectories.Count - 1
                                displayCounter = 1

                                ' Each application's virtual directory list includes that
                                ' application's own root directory at "/".
                                For Each vDir As VirtualDirectory In app.VirtualDirectories

                                    virDirNameWithPath = vDir.Path

                                    ' Skipping "/" here leaves out each application's root
                                    ' directory, which is what the Count - 1 denominator assumes.
                                    If virDirNameWithPath <> "/" Then

                                        'Get the Physical path after striping the variable name
                                        virDirNameWithPath = StripStartTags(virDirNameWithPath)

                                        ' Occurs when vdirName "/" with applicationname as Virtual directory
                                        Dim locationpath As String = site.Name + vDir.Path

                                        ' locationpath (site.Name + vDir.Path) is what the
                                        ' collector receives, while the configuration path read
                                        ' below also contains the application path.
                                        If dirName = virDirNameWithPath Then


                                            ' Get the configuration details of the virtual directory
                                            objConfiguration = manager.GetWebConfiguration(site.Name + app.Path.TrimEnd("/"c) + vDir.Path)

                                            ' The configuration path for site "Shop", application
                                            ' "/store" and directory "/img" is "Shop/store/img";
                                            ' under the root application "/" trims to an empty
                                            ' string, giving "Shop/img". The collector receives
                                            ' "Shop/img" as locationpath in both cases.
                                            sectionFH = objConfiguration.GetSection("system.web/trust")

                                            '' Get the file handler Properties
                                            ''Create object of Virtual Directory Class..... 
                                            VirDirCollector = New dataCollector(CObj(sectionFH), _serverName, webSiteName, requiredSiteID, True, locationpath, virDirNameWithPath, True, False, False, False)

                                            ' Called once for each matching directory, so the same
                                            ' stripped directory name found in two applications
                                            ' produces two calls.
                                            VirDirCollector.getTrustProperties(iisConnection)

                                        End If

                                        ' Uses the per-application counter, so the percentage
                                        ' climbs to 100 within each application and then starts
                                        ' again with the next one rather than covering the whole
                                        ' site.
                                        processStatusUpdater.OnProcessStatusUpdate("Processing Trust data for '" + virDirNameWithPath + "'", (CInt(displayCounter / intDirectorCount * 100)))

                                        displayCounter = displayCounter + 1

                                        VirDirCollector = Nothing

                                    End If

                                    ' Checked after every virtual directory, including skipped
                                    ' roots, so a cancel takes effect before the next directory is
                                    ' read.
                                    If (processStatusUpdater.IsCancelRequested) Then
                                        processStatusUpdater.CancelProcess()
                                        If isCanceled Then
                                            DataBase.CloseConnection(iisConnection)
                                            If ISPowerExport = True Then
                                                IsCancelPowerExportScheduling = True
                                                Return
                                            ElseIf IsComparisonReports = True Then
                                                IsCancelComparisonReports = True
                                                Return
                                            Else
                                                IscancelVirCollection = True
                                                Return
                                            End If
                                        End If
                                    End If

                                Next

                                ' A second check after each application's directories, so a
                                ' request raised after the last directory of one application stops
                                ' the walk before the next application is opened.
                                If (processStatusUpdater.IsCancelRequested) Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        DataBase.CloseConnection(iisConnection)
                                        If ISPowerExport = True Then
                                            IsCancelPowerExportScheduling = True
                                            Return
                                        ElseIf IsComparisonReports = True Then
                                            IsCancelComparisonReports = True
                                            Return
                                        Else
                                            IscancelVirCollection = True
                                            Return
                                        End If
                                    End If
                                End If

                            Next

                        End If
                        ' On normal completion the connection is closed once, after every entry of
                        ' the matched site has been walked.
                        DataBase.CloseConnection(iisConnection)
                    End If
                    ' Ends the site loop after the first site whose ID matches, whether or not the
                    ' connection opened.
                    Exit For
                End If
            Next

        Catch ex As Exception
            ' Any exception, including one from the late-bound collector calls, is logged with its
            ' message only and not rethrown, so the method returns normally after an error.
            ErrorLog.ActiveErrorLogWriter. _
                WriteToLog("WebSites", "CollectVirDirTrustData", ex.Message)
            ' The connection is closed here on the error path, because the normal CloseConnection
            ' above is skipped when an exception jumps out of the loops.
            DataBase.CloseConnection(iisConnection)
        Finally


            ' Disposes the server manager and drops references.
            objConfiguration = Nothing
            sectionFH = Nothing
            ' Dispose runs on every exit from the Try, whether normal completion, a cancel Return
            ' or a logged exception.
            manager.Dispose()
            manager = Nothing
            DataBase = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Collects the appSettings section with the same site search, branching, progress and cancel
    ''' handling as the trust collector; matches go to getApplicationSettingProperties and progress
    ''' messages name Application Settings.
    ''' </summary>
    Private Sub CollectVirDirApplicationSetting(ByVal selectedWebsiteID As String, ByVal dirName As String)
        Dim intDirectorCount As Integer
        Dim siteCount As Integer
        Dim displayCounter As Integer
        Dim displayCounter1 As Integer
        Dim appCount As Integer

        ' Variables for Configuration Class
        Dim manager As ServerManager = Nothing
        Dim objConfiguration As Microsoft.Web.Administration.Configuration = Nothing
        Dim sectionFH As ConfigurationSection = Nothing
        ' Late-bound like the trust collector; a fresh instance is built only for a matching entry
        ' and cleared after each non-root entry.
        Dim VirDirCollector As Object = Nothing
        Dim virDirNameWithPath As String
        Dim webSiteName As String = String.Empty
        Dim requiredSiteID As String
        requiredSiteID = String.Empty

        Dim dataBase As DataBase = Nothing
        Dim iisConnection As Object = Nothing
        ' Opened outside the Try, so a connection failure to the remote server reaches the caller
        ' unlogged, and manager is always set when Finally disposes it.
        manager = ServerManager.OpenRemote(_serverName)

        dataBase = New ARKIIS.Common.DataBase

        Try

            displayCounter = 1

            displayCounter1 = 1

            ' Get all the web sites from the server one by one
            siteCount = manager.Sites.Count

            ' The loop stops at the first site whose ID text equals selectedWebsiteID.
            For i As Integer = 0 To siteCount - 1

                ' Get web site ID, this parameter is required while inserting record to the database
                Dim site As Site
                site = manager.Sites(i)
                requiredSiteID = CStr(site.Id)

                webSiteName = site.Name

                ' Check whether the selected ID is same as current website ID.. 
                ' WebSite ID is equal to requiredSiteID
                If selectedWebsiteID = requiredSiteID Then
                    ' If the WebSiteID is equal to requiredSiteID then get all the Virtual Directories of the WebSite

                    Dim open_Conn As Boolean = dataBase.OpenConnection(iisConnection, _mdbPath)

                    ' If the connection does not open, the matched site is skipped and no settings
                    ' are collected.
                    If open_Conn = True Then


                        If (_IsApplicationLevel = True) Then
                            For Each app As Microsoft.Web.Administration.Application In site.Applications
                                ' Recomputed on every pass but always the same value; with 3
                                ' applications, one of them the root, the two non-root ones report
                                ' 50 and 100.
                                appCount = site.Applications.Count - 1

                                virDirNameWithPath = app.Path

                                If virDirNameWithPath <> "/" Then

                                    'Get the Physical path after striping the variable name
                                    virDirNameWithPath = StripStartTags(virDirNameWithPath)

                                    ' Occurs when vdirName "/" with applicationname as Virtual directory
                                    Dim locationpath As String = site.Name + app.Path

                                    ' Every application whose stripped path equals dirName is
                                    ' collected; there is no early exit after the first match.
                                    If dirName = virDirNameWithPath Then


                                        ' Get the configuration details of the virtual directory
                                        objConfiguration = manager.GetWebConfiguration(locationpath)

                                        ' Reads the effective appSettings section at site.Name +
                                        ' app.Path, the same location the collector receives.
                                        sectionFH = objConfiguration.GetSection("appSettings")

                                        ' Get the file handler Properties
                                        'Create object of Virtual Directory Class..... 
                                        VirDirCollector = New dataCollector(CObj(sectionFH), _serverName, webSiteName, requiredSiteID, False, locationpath, virDirNameWithPath, True, False, True, False)

                                        ' Resolved at run time on the Object reference and given
                                        ' the shared connection opened above.
                                        VirDirCollector.getApplicationSettingProperties(iisConnection)

                                    End If

                                    ' CInt rounds to the nearest whole number: with 4
                                    ' applications, one the root, the denominator is 3 and the
                                    ' three updates read 33, 67 and 100.
                                    processStatusUpdater.OnProcessStatusUpdate("Processing Application Settings data for '" + virDirNameWithPath + "'", (CInt(displayCounter1 / appCount * 100)))

                                    displayCounter1 = displayCounter1 + 1

                                    VirDirCollector = Nothing

                                End If

                                ' Runs for every application, including the skipped root; a cancel
                                ' request returns only once isCanceled confirms it.
                                If (processStatusUpdater.IsCancelRequested) Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        dataBase.CloseConnection(iisConnection)
                                        If ISPowerExport = True Then
                                            IsCancelPowerExportScheduling = True
                                            Return
                                        ElseIf IsComparisonReports = True Then
                                            IsCancelComparisonReports = True
                                            Return
                                        Else
                                            IscancelVirCollection = True
                                            Return
                                        End If
                                    End If
                                End If


                            Next
                        Else

                            ' Directory level: every application is walked, and within each
                            ' application every virtual directory except its root.
                            For Each app As Microsoft.Web.Administration.Application In site.Applications

                                ' With 4 virtual directories the denominator is 3 and the three
                                ' non-root ones report 33, 67 and 100; when an application has
                                ' only its root directory the denominator is 0, but no update is
                                ' issued because the root is skipped.
                                intDirectorCount = app.VirtualDirectories.Count - 1
                                displayCounter = 1

                                For Each vDir As VirtualDirectory In app.VirtualDirectories

                                    virDirNameWithPath = vDir.Path

                                    If virDirNameWithPath <> "/" Then

                                        'Get the Physical path after striping the variable name
                                        virDirNameWithPath = StripStartTags(virDirNameWithPath)

                                        ' Occurs when vdirName "/" with applicationname as Virtual directory
                                        Dim locationpath As String = site.Name + vDir.Path

                                        ' The comparison uses the stripped directory path, so the
                                        ' application path plays no part in deciding a match.
                                        If dirName = virDirNameWithPath Then


                                            ' Get the configuration details of the virtual directory
                                            objConfiguration = manager.GetWebConfiguration(site.Name + app.Path.TrimEnd("/"c) + vDir.Path)

                                            ' Read from the configuration path that joins site,
                                            ' application and directory, for example
                                            ' "Shop/store/img" for directory "/img" under
                                            ' application "/store".
                                            sectionFH = objConfiguration.GetSection("appSettings")

                                            '' Get the file handler Properties
                                            ''Create object of Virtual Directory Class..... 
                                            VirDirCollector = New dataCollector(CObj(sectionFH), _serverName, webSiteName, requiredSiteID, True, locationpath, virDirNameWithPath, True, False, False, False)

                                            ' The collector was built with the location "Shop/img"
                                            ' for that same directory, since locationpath leaves
                                            ' out the application path.
                                            VirDirCollector.getApplicationSettingProperties(iisConnection)

                                        End If

                                        ' Uses displayCounter, which restarts at 1 for each
                                        ' application.
                                        processStatusUpdater.OnProcessStatusUpdate("Processing Application Settings data for '" + virDirNameWithPath + "'", (CInt(displayCounter / intDirectorCount * 100)))

                                        displayCounter = displayCounter + 1

                                        VirDirCollector = Nothing

                                    End If

                                    ' Checked after each directory, including skipped roots.
                                    If (processStatusUpdater.IsCancelRequested) Then
                                        processStatusUpdater.CancelProcess()
                                        If isCanceled Then
                                            dataBase.CloseConnection(iisConnection)
                                            If ISPowerExport = True Then
                                                IsCancelPowerExportScheduling = True
                                                Return
                                            ElseIf IsComparisonReports = True Then
                                                IsCancelComparisonReports = True
                                                Return
                                            Else
                                                IscancelVirCollection = True
                                                Return
                                            End If
                                        End If
                                    End If

                                Next

                                ' This is the only cancel check for an application whose directory
                                ' loop has no entries.
                                If (processStatusUpdater.IsCancelRequested) Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        dataBase.CloseConnection(iisConnection)
                                        If ISPowerExport = True Then
                                            IsCancelPowerExportScheduling = True
                                            Return
                                        ElseIf IsComparisonReports = True Then
                                            IsCancelComparisonReports = True
                                            Return
                                        Else
                                            IscancelVirCollection = True
                                            Return
                                        End If
                                    End If
                                End If

                            Next

                        End If
                        ' Closed once when the walk finishes without cancellation or error.
                        dataBase.CloseConnection(iisConnection)
                    End If
                    ' Leaves the site loop once the matching site is done, even if the connection
                    ' failed to open.
                    Exit For
                End If
            Next

        Catch ex As Exception
            ' Logged under the "WebSites" category with only the exception message; the exception
            ' is not rethrown.
            ErrorLog.ActiveErrorLogWriter. _
                WriteToLog("WebSites", "CollectVirDirApplicationSetting", ex.Message)
            dataBase.CloseConnection(iisConnection)
        Finally

            objConfiguration = Nothing
            sectionFH = Nothing
            ' Dispose runs on every exit from the Try, including the cancel Returns.
            manager.Dispose()
            manager = Nothing
            dataBase = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Collects the connectionStrings section with the same flow as the other two methods; matches
    ''' go to getConnectionStringsProperties and progress messages name Connection Strings.
    ''' </summary>
    Private Sub CollectVirDirConnectionStringsData(ByVal selectedWebsiteID As String, ByVal dirName As String)
        Dim intDirectorCount As Integer
        Dim siteCount As Integer
        Dim displayCounter As Integer
        Dim displayCounter1 As Integer
        Dim appCount As Integer

        ' Variables for Configuration Class
        Dim manager As ServerManager = Nothing
        Dim objConfiguration As Microsoft.Web.Administration.Configuration = Nothing
        Dim sectionFH As ConfigurationSection = Nothing
        ' Named differently from the other two methods but used the same way: built only for a
        ' match, called late-bound, then cleared.
        Dim vDirDataCollector As Object = Nothing
        Dim virDirNameWithPath As String
        Dim webSiteName As String = String.Empty
        Dim requiredSiteID As String
        requiredSiteID = String.Empty

        Dim DataBase As DataBase = Nothing
        Dim iisConnection As Object = Nothing
        ' As in the other two methods, this runs before the Try, so Finally can always dispose
        ' manager.
        manager = ServerManager.OpenRemote(_serverName)

        DataBase = New ARKIIS.Common.DataBase

        Try

            displayCounter = 1

            displayCounter1 = 1


            ' Get all the web sites from the server one by one
            siteCount = manager.Sites.Count

            ' Sites are walked by index until the ID matches, after which Exit For stops the
            ' search.
            For i As Integer = 0 To siteCount - 1

                ' Get web site ID, this parameter is required while inserting record to the database
                Dim site As Site
                site = manager.Sites(i)
                requiredSiteID = CStr(site.Id)

                webSiteName = site.Name

                ' Check whether the selected ID is same as current website ID.. 
                ' WebSite ID is equal to requiredSiteID
                If selectedWebsiteID = requiredSiteID Then
                    ' If the WebSiteID is equal to requiredSiteID then get all the Virtual Directories of the WebSite

                    Dim open_Conn As Boolean = DataBase.OpenConnection(iisConnection, _mdbPath)

                    ' Without an open connection nothing is collected and the method falls through
                    ' to the Exit For.
                    If open_Conn = True Then

                        If (_IsApplicationLevel = True) Then

                            For Each app As Microsoft.Web.Administration.Application In site.Applications
                                ' The denominator excludes the root application at "/", which the
                                ' If below skips.
                                appCount = site.Applications.Count - 1

                                virDirNameWithPath = app.Path

                                If virDirNameWithPath <> "/" Then

                                    'Get the Physical path after striping the variable name
                                    virDirNameWithPath = StripStartTags(virDirNameWithPath)

                                    ' Occurs when vdirName "/" with applicationname as Virtual directory
                                    Dim locationpath As String = site.Name + app.Path

                                    ' dirName must equal the stripped application path; several
                                    ' applications can match and each one is collected.
                                    If dirName = virDirNameWithPath Then


                                        ' Get the configuration details of the virtual directory
                                        objConfiguration = manager.GetWebConfiguration(locationpath)

                                        ' Reads the connectionStrings section in effect at
                                        ' site.Name + app.Path.
                                        sectionFH = objConfiguration.GetSection("connectionStrings")

                                        ' Get the file handler Properties
                                        'Create object of Virtual Directory Class..... 
                                        vDirDataCollector = New dataCollector(CObj(sectionFH), _serverName, webSiteName, requiredSiteID, False, locationpath, virDirNameWithPath, True, False, True, False)

                                        ' The collector receives the connection opened on
                                        ' _mdbPath.
                                        vDirDataCollector.getConnectionStringsProperties(iisConnection)

                                    End If

                                    ' With 2 applications, one the root, the denominator is 1 and
                                    ' the single non-root application reports 100.
                                    processStatusUpdater.OnProcessStatusUpdate("Processing Connection Strings data for '" + virDirNameWithPath + "'", (CInt(displayCounter1 / appCount * 100)))

                                    displayCounter1 = displayCounter1 + 1

                                    vDirDataCollector = Nothing

                                End If

                                ' Cancel is checked after each application, root included, and
                                ' returns only when isCanceled confirms it.
                                If (processStatusUpdater.IsCancelRequested) Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        DataBase.CloseConnection(iisConnection)
                                        If ISPowerExport = True Then
                                            IsCancelPowerExportScheduling = True
                                            Return
                                        ElseIf IsComparisonReports = True Then
                                            IsCancelComparisonReports = True
                                            Return
                                        Else
                                            IscancelVirCollection = True
                                            Return
                                        End If
                                    End If
                                End If


                            Next

                        Else

                            ' The directory-level walk covers every application, including the
                            ' root application at "/".
                            For Each app As Microsoft.Web.Administration.Application In site.Applications

                                ' The denominator leaves out each application's root directory,
                                ' which the loop below skips.
                                intDirectorCount = app.VirtualDirectories.Count - 1
                                displayCounter = 1

                                For Each vDir As VirtualDirectory In app.VirtualDirectories

                                    virDirNameWithPath = vDir.Path

                                    If virDirNameWithPath <> "/" Then

                                        'Get the Physical path after striping the variable name
                                        virDirNameWithPath = StripStartTags(virDirNameWithPath)

                                        ' Occurs when vdirName "/" with applicationname as Virtual directory
                                        Dim locationpath As String = site.Name + vDir.Path

                                        ' Matching ignores the application, so a directory with
                                        ' the same stripped path in several applications is
                                        ' collected once per application.
                                        If dirName = virDirNameWithPath Then


                                            ' Get the configuration details of the virtual directory
                                            objConfiguration = manager.GetWebConfiguration(site.Name + app.Path.TrimEnd("/"c) + vDir.Path)

                                            ' For directory "/img" under the root application the
                                            ' path becomes "Shop/img", because "/" trims to an
                                            ' empty string.
                                            sectionFH = objConfiguration.GetSection("connectionStrings")

                                            '' Get the file handler Properties
                                            ''Create object of Virtual Directory Class..... 
                                            vDirDataCollector = New dataCollector(CObj(sectionFH), _serverName, webSiteName, requiredSiteID, True, locationpath, virDirNameWithPath, True, False, False, False)

                                            ' This call passes True as the fifth argument and
                                            ' False as the tenth, marking a directory-level entry,
                                            ' unlike the application-level call above.
                                            vDirDataCollector.getConnectionStringsProperties(iisConnection)

                                        End If

                                        ' The percentage restarts with each application, because
                                        ' displayCounter is reset to 1 before each directory loop.
                                        processStatusUpdater.OnProcessStatusUpdate("Processing Connection Strings data for '" + virDirNameWithPath + "'", (CInt(displayCounter / intDirectorCount * 100)))

                                        displayCounter = displayCounter + 1

                                        vDirDataCollector = Nothing

                                    End If

                                    ' Checked after each directory so a cancel takes effect before
                                    ' the next directory's configuration is read.
                                    If (processStatusUpdater.IsCancelRequested) Then
                                        processStatusUpdater.CancelProcess()
                                        If isCanceled Then
                                            DataBase.CloseConnection(iisConnection)
                                            If ISPowerExport = True Then
                                                IsCancelPowerExportScheduling = True
                                                Return
                                            ElseIf IsComparisonReports = True Then
                                                IsCancelComparisonReports = True
                                                Return
                                            Else
                                                IscancelVirCollection = True
                                                Return
                                            End If
                                        End If
                                    End If

                                Next

                                ' Catches a cancel request raised between applications, and is the
                                ' only check for an application with no directory entries.
                                If (processStatusUpdater.IsCancelRequested) Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        DataBase.CloseConnection(iisConnection)
                                        If ISPowerExport = True Then
                                            IsCancelPowerExportScheduling = True
                                            Return
                                        ElseIf IsComparisonReports = True Then
                                            IsCancelComparisonReports = True
                                            Return
                                        Else
                                            IscancelVirCollection = True
                                            Return
                                        End If
                                    End If
                                End If

                            Next

                        End If
                        ' Normal completion closes the connection once, after all entries of the
                        ' matched site have been walked.
                        DataBase.CloseConnection(iisConnection)
                    End If
                    ' Only the first site whose ID matches is processed.
                    Exit For
                End If
            Next

        Catch ex As Exception
            ' Errors are logged under the method's name and swallowed; the connection is closed on
            ' this path too.
            ErrorLog.ActiveErrorLogWriter. _
                WriteToLog("WebSites", "CollectVirDirConnectionStringsData", ex.Message)
            DataBase.CloseConnection(iisConnection)
        Finally

            objConfiguration = Nothing
            sectionFH = Nothing
            ' Dispose runs on every exit from the Try, including cancellation and logged errors.
            manager.Dispose()
            manager = Nothing
            DataBase = Nothing
        End Try
    End Sub

#End Region
End Class

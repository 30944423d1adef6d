' Collects one area of IIS configuration for a single named application or virtual directory on
' one site of a remote server: the machineKey section, the pages section, or the provider
' settings. Each method opens a remote ServerManager, finds the site whose Id matches, opens a
' database connection from _mdbPath, and then walks either the site's applications (when
' _IsApplicationLevel is set) or the virtual directories of every application. The entry whose
' stripped path equals dirName gets a dataCollector, which receives the configuration and the
' connection handle. Every non-root entry reports progress to processStatusUpdater, and a cancel
' request ends the walk by closing the connection and setting one of three shared cancel flags.
Imports Microsoft.Web.Administration
Imports Pelvera.ARKIIS.Common
Imports Pelvera.ARKIIS.Reporting
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.UI

Partial Public Class Common

    Implements IDisposable, ISchedule, ICustomReports
#Region "Public Variables"
#End Region

    ''' <summary>
    ''' Only the first site whose Id string equals selectedWebsiteID is processed. If no site
    ''' matches, or the database connection cannot be opened, nothing is collected and the method
    ''' returns without error. dirName must be in the same form StripStartTags produces, since it is
    ''' compared with that result and not with the raw path.
    ''' </summary>
    Private Sub CollectVirDirMachineKeyData(ByVal selectedWebsiteID As String, ByVal dirName As String)

        Dim serverManager As ServerManager = Nothing
        Dim srvConfig As Microsoft.Web.Administration.Configuration = Nothing
        Dim applicationCnt As Integer
        Dim configCount As Integer
        Dim clientConfigurationSection As ConfigurationSection = Nothing
        Dim i As Integer
        ' Declared as Object, so the collector's methods are late-bound and resolved at run time.
        Dim dc As Object = Nothing
        ' Despite its name, this holds the site's Name (set from webSite.Name), and it reaches the
        ' collector as its third argument.
        Dim strOldWebsiteID As String = String.Empty
        Dim strWebsiteID As String = String.Empty
        Dim totDirCnt As Integer

        Dim conStr As Object = Nothing
        Dim objdatabase As DataBase = Nothing

        ' Every configuration read goes through this remote manager, which OpenRemote creates.
        serverManager = ServerManager.OpenRemote(_serverName)
        ' Only meaningful in the directory branch, where it is reset to 1 for each application
        ' before use.
        totDirCnt = 1

        ' The Try starts after this line and after OpenRemote, so an exception from either goes to
        ' the caller unlogged and without running the Finally block.
        objdatabase = New DataBase
        Try

            ' Counts non-root applications across the whole site, starting at 1 so that the first
            ' reported step is 1 of n and the last is n of n, which is 100.
            Dim intOtherCount As Integer = 1
            Dim webSites As SiteCollection = serverManager.Sites

            Dim intVirtDirCnt As Integer = 1
            configCount = webSites.Count
            Dim webSite As Site
            ' Sites are read by index. The Exit For after the matching site stops the scan, so
            ' later sites are never opened.
            For i = 0 To configCount - 1
                webSite = webSites(i)
                ' Id is numeric, so the string is its decimal form, for example "2".
                ' selectedWebsiteID must match that exactly.
                strWebsiteID = CStr(webSite.Id)
                strOldWebsiteID = webSite.Name
                If selectedWebsiteID = strWebsiteID Then

                    ' The same conStr handle goes to every collector call and to CloseConnection
                    ' on each exit path. When OpenConnection returns anything but True, the branch
                    ' is skipped and the site loop still exits.
                    If objdatabase.OpenConnection(conStr, _mdbPath) = True Then
                        If _IsApplicationLevel Then
                            ' Application level: each application of the site is one entry,
                            ' identified by its own Path.
                            For Each objapp As Microsoft.Web.Administration.Application In webSite.Applications
                                ' The divisor is the site's application count less the root,
                                ' which reports no step. With 4 applications, the other
                                ' three report 33.33, 66.67 and 100.
                                intVirtDirCnt = webSite.Applications.Count - 1
                                Dim webAPPname As String = objapp.Path
                                ' The root application "/" is not collected, does not advance
                                ' intOtherCount and reports no progress, but the cancel check
                                ' below still runs for it.
                                If Not webAPPname = "/" Then
                                    webAPPname = StripStartTags(webAPPname)
                                    ' The configuration path is the site name plus the application
                                    ' path, for example "Default Web Site" & "/shop" gives
                                    ' "Default Web Site/shop".
                                    Dim webAPPpath As String = webSite.Name & objapp.Path
                                    If dirName = webAPPname Then
                                        ' GetWebConfiguration returns the configuration in effect
                                        ' at that path, so the section read from it reflects what
                                        ' applies there.
                                        srvConfig = serverManager.GetWebConfiguration(webAPPpath)
                                        clientConfigurationSection = srvConfig.GetSection("system.web/machineKey")
                                        ' The fifth and tenth flags differ from the directory
                                        ' branch below (False and True here, True and False
                                        ' there). Keep each set paired with its branch when
                                        ' editing.
                                        dc = New dataCollector(clientConfigurationSection, _serverName, strOldWebsiteID, strWebsiteID, False, webAPPpath, webAPPname, True, False, True, False)
                                        dc.getMachineKeyProperties(conStr)
                                    End If

                                    ' Progress is reported for every non-root application,
                                    ' matching or not. The loop does not stop at the match, so it
                                    ' runs to the end and the bar reaches 100.
                                    processStatusUpdater.OnProcessStatusUpdate("Processing Machine Key data for '" & webAPPname & "'", intOtherCount / intVirtDirCnt * 100)
                                    intOtherCount += 1

                                    dc = Nothing
                                End If

                                ' Checked after every application, the root included. If
                                ' CancelProcess leaves isCanceled False, the request is ignored
                                ' and the loop carries on.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled = True Then
                                        ' Closed here because the Finally block releases the
                                        ' server manager but never closes the database connection.
                                        objdatabase.CloseConnection(conStr)
                                        ' Exactly one flag is set, in priority order: power export
                                        ' scheduling first, then comparison reports, and only
                                        ' otherwise the directory-collection flag.
                                        If ISPowerExport = True Then
                                            IsCancelPowerExportScheduling = True
                                            Exit Sub
                                        End If

                                        If IsComparisonReports = True Then
                                            IsCancelComparisonReports = True
                                            Exit Sub
                                        End If
                                        IscancelVirCollection = True
                                        Exit Sub
                                    End If
                                End If
                            Next

                        Else
                            ' Directory level: every virtual directory of every application is an
                            ' entry, so one dirName can match directories under different
                            ' applications, and each match is collected.
                            For Each objapp As Microsoft.Web.Administration.Application In webSite.Applications
                                ' The progress divisor for this application is its directory count
                                ' less one, because its root directory "/" is skipped. totDirCnt
                                ' is reset per application, so it counts only within that
                                ' application. With 3 directories (the root plus 2), the divisor
                                ' is 2 and the two steps report 50 and 100. An application with
                                ' only its root gives 0 here, but that root is skipped, so no step
                                ' divides by it.
                                applicationCnt = (objapp.VirtualDirectories.Count) - 1
                                totDirCnt = 1
                                For Each vd As VirtualDirectory In objapp.VirtualDirectories
                                    Dim webAPPname As String = vd.Path
                                    ' Each application's root directory "/" is skipped in the same
                                    ' way as the root application above.
                                    If Not webAPPname = "/" Then
                                        webAPPname = StripStartTags(webAPPname)
                                        ' This recorded path joins the site name with the
                                        ' directory path alone and leaves out the application.
                                        ' With application "/shop" and directory "/img" it is
                                        ' "Default Web Site/img", while the configuration below is
                                        ' read from "Default Web Site/shop/img".
                                        Dim webAPPpath As String = webSite.Name & vd.Path
                                        If dirName = webAPPname Then
                                            ' TrimEnd removes the root application's lone "/", so
                                            ' the root application gives "Site" & "" & "/img"
                                            ' rather than a double slash. Other application paths
                                            ' gain the directory path after them.
                                            srvConfig = serverManager.GetWebConfiguration(webSite.Name & objapp.Path.TrimEnd("/"c) & vd.Path)
                                            clientConfigurationSection = srvConfig.GetSection("system.web/machineKey")
                                            ' The collector is told, through the fifth argument
                                            ' set to True, that this entry is a directory. The
                                            ' other flags differ from the application branch.
                                            dc = New dataCollector(clientConfigurationSection, _serverName, strOldWebsiteID, strWebsiteID, True, webAPPpath, webAPPname, True, False, False, False)
                                            dc.getMachineKeyProperties(conStr)
                                        End If

                                        ' Because totDirCnt restarts for each application, the bar
                                        ' runs from low values up to 100 again for each
                                        ' application that has directories.
                                        processStatusUpdater.OnProcessStatusUpdate("Processing Machine Key data for '" & webAPPname & "'", totDirCnt / applicationCnt * 100)
                                        totDirCnt += 1

                                        dc = Nothing

                                    End If

                                    ' Checked after every directory, the skipped root included, so
                                    ' a cancel is seen before the next directory is read.
                                    If processStatusUpdater.IsCancelRequested Then
                                        processStatusUpdater.CancelProcess()
                                        If isCanceled = True Then
                                            objdatabase.CloseConnection(conStr)
                                            If ISPowerExport = True Then
                                                IsCancelPowerExportScheduling = True
                                                Exit Sub
                                            End If
                                            If IsComparisonReports = True Then
                                                IsCancelComparisonReports = True
                                                Exit Sub
                                            End If
                                            IscancelVirCollection = True
                                            Exit Sub
                                        End If
                                    End If
                                Next

                                ' A second check after each application's directories. It is the
                                ' only check an application with no virtual directories reaches,
                                ' and it catches a request made after the last inner check.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled = True Then
                                        objdatabase.CloseConnection(conStr)
                                        If ISPowerExport = True Then
                                            IsCancelPowerExportScheduling = True
                                            Exit Sub
                                        End If
                                        If IsComparisonReports = True Then
                                            IsCancelComparisonReports = True
                                            Exit Sub
                                        End If
                                        IscancelVirCollection = True
                                        Exit Sub
                                    End If
                                End If
                            Next
                        End If

                        ' The normal path closes the connection once, after whichever branch ran.
                        ' The cancel exits close it themselves before returning.
                        objdatabase.CloseConnection(conStr)
                    End If

                    'Machine Key
                    Exit For
                End If
            Next

        Catch ex As Exception
            ' Only the message is logged and the exception is not rethrown, so the caller sees a
            ' normal return with whatever was collected before the failure. CloseConnection runs
            ' here whether or not OpenConnection had succeeded.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirMachineKeyData", ex.Message)
            objdatabase.CloseConnection(conStr)
        Finally
            ' Runs on every exit, including the cancel returns, releases the server manager and
            ' clears references.
            srvConfig = Nothing
            clientConfigurationSection = Nothing
            ' serverManager is always assigned before the Try, so Dispose here always has an
            ' object.
            serverManager.Dispose()
            serverManager = Nothing
            objdatabase = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Follows the same site search, branch choice, progress and cancel rules as
    ''' CollectVirDirMachineKeyData. It reads "system.web/pages" and passes it to
    ''' getPagesProperties, and its progress text says "Error Pages".
    ''' </summary>
    Private Sub CollectVirDirPagesData(ByVal selectedWebsiteID As String, ByVal dirName As String)

        Dim serverManager As ServerManager = Nothing
        Dim srvConfig As Microsoft.Web.Administration.Configuration = Nothing
        Dim applicationCnt As Integer
        Dim configCount As Integer
        Dim clientConfigurationSection As ConfigurationSection = Nothing
        Dim i As Integer
        Dim dc As Object = Nothing
        Dim strOldWebsiteID As String = String.Empty
        Dim strWebsiteID As String = String.Empty
        Dim totDirCnt As Integer

        Dim conStr As Object = Nothing
        Dim objdatabase As DataBase = Nothing

        serverManager = ServerManager.OpenRemote(_serverName)
        totDirCnt = 1

        objdatabase = New DataBase
        Try

            ' Counts non-root applications across the site for the application-level progress
            ' fraction, starting at 1.
            Dim intOtherCount As Integer = 1
            Dim webSites As SiteCollection = serverManager.Sites

            Dim intVirtDirCnt As Integer = 1
            configCount = webSites.Count
            Dim webSite As Site
            For i = 0 To configCount - 1
                webSite = webSites(i)
                strWebsiteID = CStr(webSite.Id)
                strOldWebsiteID = webSite.Name
                ' Only the first matching site is processed. The Exit For after it ends the scan
                ' whether or not collection succeeded.
                If selectedWebsiteID = strWebsiteID Then

                    ' When the connection fails to open, neither branch runs and nothing is
                    ' reported to processStatusUpdater.
                    If objdatabase.OpenConnection(conStr, _mdbPath) = True Then
                        If _IsApplicationLevel Then
                            For Each objapp As Microsoft.Web.Administration.Application In webSite.Applications
                                intVirtDirCnt = webSite.Applications.Count - 1
                                Dim webAPPname As String = objapp.Path
                                If Not webAPPname = "/" Then
                                    webAPPname = StripStartTags(webAPPname)
                                    Dim webAPPpath As String = webSite.Name & objapp.Path
                                    If dirName = webAPPname Then
                                        srvConfig = serverManager.GetWebConfiguration(webAPPpath)
                                        ' The pages section is taken from the configuration in
                                        ' effect at the application path, so it reflects what
                                        ' applies there.
                                        clientConfigurationSection = srvConfig.GetSection("system.web/pages")
                                        ' The argument list is identical to the machine key
                                        ' application branch apart from the section passed in.
                                        dc = New dataCollector(clientConfigurationSection, _serverName, strOldWebsiteID, strWebsiteID, False, webAPPpath, webAPPname, True, False, True, False)
                                        dc.getPagesProperties(conStr)
                                    End If

                                    ' The same progress rule as in CollectVirDirMachineKeyData:
                                    ' the root is left out of the divisor and reports no step.
                                    processStatusUpdater.OnProcessStatusUpdate("Processing Error Pages data for '" & webAPPname & "'", intOtherCount / intVirtDirCnt * 100)
                                    intOtherCount += 1

                                    dc = Nothing
                                End If

                                ' Cancel handling is the same as in the machine key method: close
                                ' the connection, set one flag by priority, and return.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled = True Then
                                        objdatabase.CloseConnection(conStr)
                                        If ISPowerExport = True Then
                                            IsCancelPowerExportScheduling = True
                                            Exit Sub
                                        End If

                                        If IsComparisonReports = True Then
                                            IsCancelComparisonReports = True
                                            Exit Sub
                                        End If
                                        IscancelVirCollection = True
                                        Exit Sub
                                    End If
                                End If
                            Next

                        Else
                            ' Directory level: one dirName can match directories under several
                            ' applications, and each match is collected.
                            For Each objapp As Microsoft.Web.Administration.Application In webSite.Applications
                                ' The same divisor as in CollectVirDirMachineKeyData, with
                                ' totDirCnt reset per application.
                                applicationCnt = (objapp.VirtualDirectories.Count) - 1
                                totDirCnt = 1
                                For Each vd As VirtualDirectory In objapp.VirtualDirectories
                                    Dim webAPPname As String = vd.Path
                                    If Not webAPPname = "/" Then
                                        webAPPname = StripStartTags(webAPPname)
                                        ' The recorded path leaves out the application, while the
                                        ' configuration path below includes it. The two agree only
                                        ' for directories under the root application.
                                        Dim webAPPpath As String = webSite.Name & vd.Path
                                        If dirName = webAPPname Then
                                            ' The same path rule as in the machine key method: the
                                            ' trimmed application path sits between the site name
                                            ' and the directory path.
                                            srvConfig = serverManager.GetWebConfiguration(webSite.Name & objapp.Path.TrimEnd("/"c) & vd.Path)
                                            clientConfigurationSection = srvConfig.GetSection("system.web/pages")
                                            dc = New dataCollector(clientConfigurationSection, _serverName, strOldWebsiteID, strWebsiteID, True, webAPPpath, webAPPname, True, False, False, False)
                                            dc.getPagesProperties(conStr)
                                        End If

                                        processStatusUpdater.OnProcessStatusUpdate("Processing Error Pages data for '" & webAPPname & "'", totDirCnt / applicationCnt * 100)
                                        totDirCnt += 1

                                        dc = Nothing

                                    End If

                                    If processStatusUpdater.IsCancelRequested Then
                                        processStatusUpdater.CancelProcess()
                                        If isCanceled = True Then
                                            objdatabase.CloseConnection(conStr)
                                            If ISPowerExport = True Then
                                                IsCancelPowerExportScheduling = True
                                                Exit Sub
                                            End If
                                            If IsComparisonReports = True Then
                                                IsCancelComparisonReports = True
                                                Exit Sub
                                            End If
                                            IscancelVirCollection = True
                                            Exit Sub
                                        End If
                                    End If
                                Next

                                ' The only cancel check an application without virtual directories
                                ' reaches.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled = True Then
                                        objdatabase.CloseConnection(conStr)
                                        If ISPowerExport = True Then
                                            IsCancelPowerExportScheduling = True
                                            Exit Sub
                                        End If
                                        If IsComparisonReports = True Then
                                            IsCancelComparisonReports = True
                                            Exit Sub
                                        End If
                                        IscancelVirCollection = True
                                        Exit Sub
                                    End If
                                End If
                            Next
                        End If

                        ' Normal exit. Cancel exits close the connection earlier, and the Catch
                        ' closes it on failure.
                        objdatabase.CloseConnection(conStr)
                    End If

                    'Error Pages
                    Exit For
                End If
            Next


        Catch ex As Exception
            ' The failure is logged by method name and swallowed, so the caller continues as if
            ' collection had finished.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirPagesData", ex.Message)
            objdatabase.CloseConnection(conStr)
        Finally
            srvConfig = Nothing
            clientConfigurationSection = Nothing
            ' Releases the remote server manager on every exit, including the cancel returns and
            ' the Catch path.
            serverManager.Dispose()
            serverManager = Nothing
            objdatabase = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Follows the same search and progress rules as the other two methods, but no single section
    ''' is read. The collector is built without a section, and the whole Configuration object at the
    ''' path goes to getProviderProperties, so the choice of sections is left to the collector.
    ''' </summary>
    Private Sub CollectVirDirProviderData(ByVal selectedWebsiteID As String, ByVal dirName As String)

        Dim serverManager As ServerManager = Nothing
        Dim srvConfig As Microsoft.Web.Administration.Configuration = Nothing
        Dim applicationCnt As Integer
        Dim configCount As Integer
        Dim i As Integer
        Dim dc As Object = Nothing
        Dim strOldWebsiteID As String = String.Empty
        Dim strWebsiteID As String = String.Empty
        Dim totDirCnt As Integer

        Dim conStr As Object = Nothing
        Dim objdatabase As DataBase = Nothing


        serverManager = ServerManager.OpenRemote(_serverName)
        totDirCnt = 1

        objdatabase = New DataBase
        Try

            ' Counts non-root applications for the application-level progress fraction, starting
            ' at 1.
            Dim intOtherCount As Integer = 1
            Dim webSites As SiteCollection = serverManager.Sites

            Dim intVirtDirCnt As Integer = 1
            configCount = webSites.Count
            Dim webSite As Site
            For i = 0 To configCount - 1
                webSite = webSites(i)
                strWebsiteID = CStr(webSite.Id)
                strOldWebsiteID = webSite.Name
                If selectedWebsiteID = strWebsiteID Then

                    If objdatabase.OpenConnection(conStr, _mdbPath) = True Then
                        If _IsApplicationLevel Then
                            For Each objapp As Microsoft.Web.Administration.Application In webSite.Applications
                                ' The root application is left out of the divisor. A site with
                                ' only its root application gives 0 here, but that root is
                                ' skipped, so nothing divides by it.
                                intVirtDirCnt = webSite.Applications.Count - 1
                                Dim webAPPname As String = objapp.Path
                                If Not webAPPname = "/" Then
                                    webAPPname = StripStartTags(webAPPname)
                                    Dim webAPPpath As String = webSite.Name & objapp.Path
                                    If dirName = webAPPname Then
                                        ' The whole Configuration object at the application path
                                        ' is kept and passed on, not one section taken from it.
                                        srvConfig = serverManager.GetWebConfiguration(webAPPpath)
                                        ' This constructor takes nine arguments, with no section.
                                        ' Its eighth flag is True here and False in the directory
                                        ' branch below.
                                        dc = New dataCollector(_serverName, strOldWebsiteID, strWebsiteID, False, webAPPpath, webAPPname, True, True, False)
                                        dc.getProviderProperties(srvConfig, conStr)
                                    End If

                                    ' Reported for every non-root application, matching or not, so
                                    ' the bar reaches 100 at the last one.
                                    processStatusUpdater.OnProcessStatusUpdate("Processing Providers data for '" & webAPPname & "'", intOtherCount / intVirtDirCnt * 100)
                                    intOtherCount += 1

                                    dc = Nothing
                                End If

                                ' Cancel handling is the same as in the other two methods. Only
                                ' one cancel flag is set, chosen by priority.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled = True Then
                                        objdatabase.CloseConnection(conStr)
                                        If ISPowerExport = True Then
                                            IsCancelPowerExportScheduling = True
                                            Exit Sub
                                        End If

                                        If IsComparisonReports = True Then
                                            IsCancelComparisonReports = True
                                            Exit Sub
                                        End If
                                        IscancelVirCollection = True
                                        Exit Sub
                                    End If
                                End If
                            Next

                        Else
                            ' Directory level: every virtual directory under every application is
                            ' checked against dirName, and each match is collected.
                            For Each objapp As Microsoft.Web.Administration.Application In webSite.Applications
                                ' The root directory is skipped, so the divisor is the directory
                                ' count less one. With 3 directories the two steps report 50 and
                                ' 100.
                                applicationCnt = (objapp.VirtualDirectories.Count) - 1
                                totDirCnt = 1
                                For Each vd As VirtualDirectory In objapp.VirtualDirectories
                                    Dim webAPPname As String = vd.Path
                                    If Not webAPPname = "/" Then
                                        webAPPname = StripStartTags(webAPPname)
                                        ' The recorded path leaves out the application, unlike the
                                        ' configuration path built below.
                                        Dim webAPPpath As String = webSite.Name & vd.Path
                                        If dirName = webAPPname Then
                                            ' The trimmed application path keeps the root
                                            ' application from producing a double slash between
                                            ' the site name and the directory path.
                                            srvConfig = serverManager.GetWebConfiguration(webSite.Name & objapp.Path.TrimEnd("/"c) & vd.Path)
                                            ' Directory entries pass True as the fourth argument,
                                            ' where the application branch above passes False.
                                            dc = New dataCollector(_serverName, strOldWebsiteID, strWebsiteID, True, webAPPpath, webAPPname, True, False, False)
                                            dc.getProviderProperties(srvConfig, conStr)
                                        End If

                                        processStatusUpdater.OnProcessStatusUpdate("Processing Providers data for '" & webAPPname & "'", totDirCnt / applicationCnt * 100)
                                        totDirCnt += 1

                                        dc = Nothing

                                    End If

                                    If processStatusUpdater.IsCancelRequested Then
                                        processStatusUpdater.CancelProcess()
                                        If isCanceled = True Then
                                            objdatabase.CloseConnection(conStr)
                                            If ISPowerExport = True Then
                                                IsCancelPowerExportScheduling = True
                                                Exit Sub
                                            End If
                                            If IsComparisonReports = True Then
                                                IsCancelComparisonReports = True
                                                Exit Sub
                                            End If
                                            IscancelVirCollection = True
                                            Exit Sub
                                        End If
                                    End If
                                Next

                                ' Reached once per application, and it is the only cancel check an
                                ' application without virtual directories reaches.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled = True Then
                                        objdatabase.CloseConnection(conStr)
                                        If ISPowerExport = True Then
                                            IsCancelPowerExportScheduling = True
                                            Exit Sub
                                        End If
                                        If IsComparisonReports = True Then
                                            IsCancelComparisonReports = True
                                            Exit Sub
                                        End If
                                        IscancelVirCollection = True
                                        Exit Sub
                                    End If
                                End If
                            Next
                        End If

                        ' Normal exit closes the connection. The cancel exits and the Catch close
                        ' it on their own paths.
                        objdatabase.CloseConnection(conStr)
                    End If

                    'Provider
                    Exit For
                End If
            Next


        Catch ex As Exception
            ' Logged and swallowed. The caller is not told that provider collection stopped early.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirProviderData", ex.Message)
            objdatabase.CloseConnection(conStr)
        Finally
            srvConfig = Nothing
            ' Runs on every exit, the cancel returns included. This method has no section
            ' variable, so only srvConfig is cleared with the manager.
            serverManager.Dispose()
            serverManager = Nothing
            objdatabase = Nothing
        End Try
    End Sub
End Class

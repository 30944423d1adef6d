' Reads one ASP.NET configuration section (system.web/compilation, system.web/globalization or
' system.web/profile) for a single named application or virtual directory of one IIS site on the
' remote server _serverName, and hands it to a dataCollector that writes it through a database
' connection opened on _mdbPath. Each method opens its own ServerManager, finds the site by Id,
' opens the connection, then walks either the site's applications or every application's virtual
' directories depending on _IsApplicationLevel. While walking it reports percentage progress
' through processStatusUpdater and polls it for cancellation, setting one of the shared cancel
' flags before returning. The three methods share that state and differ only in the section name,
' the collector method called and the progress text.
Imports System.IO
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKIIS.Common
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Application.Utility
Imports Pelvera.ReportViewer.Manager
Imports Pelvera.ARKIIS.Reporting
Imports Pelvera.Office.Application.SecureStorage
Imports Microsoft.Web.Administration


Partial Public Class Common
    Implements ISchedule
    Implements ICustomReports
    Implements IDisposable

    ''' <summary>
    ''' Collects system.web/compilation for the directory named dirName in the site whose Id equals
    ''' selectedWebsiteID. Nothing is returned: results reach the database through dataCollector,
    ''' and any failure inside the Try is only logged.
    ''' </summary>
    Private Sub CollectVirDirCompilationData(ByVal selectedWebsiteID As String, ByVal dirName As String)

        Dim iisManager As ServerManager = Nothing
        Dim sourcefileconfig As Microsoft.Web.Administration.Configuration = Nothing
        Dim countDirectories As Integer
        Dim ArkiisDB As Pelvera.ARKIIS.Common.DataBase
        Dim dircount As Integer
        Dim intCount As Integer
        Dim oCurrentSite As Site, sApid As String, sAppName As String
        Dim iCurrentSiteIndex As Integer
        Dim iSiteCount As Integer
        Dim oConfigSection As Microsoft.Web.Administration.ConfigurationSection = Nothing
        Dim virDirCount As Integer
        Dim oReportsData As Object = Nothing
        Dim sWebsiteId As String = String.Empty
        Dim sWebsiteName As String = String.Empty
        Dim objDataBaseConnection As Object = Nothing

        ArkiisDB = Nothing
        Dim strHost As String = _serverName
        ' OpenRemote runs before the Try, so a connection error here goes straight to the caller
        ' and is not logged; once the Try is entered, the Finally block disposes the manager on
        ' every exit, including each Exit Sub.
        iisManager = ServerManager.OpenRemote(strHost)
        ' Only the helper object is created here; its connection opens after the matching site is
        ' found, so no connection is made when no site matches.
        ArkiisDB = New Pelvera.ARKIIS.Common.DataBase

        Try

            ' Both counters start at 1, so the first report already counts the entry just handled
            ' and the bar never shows 0.
            dircount = 1
            intCount = 1
            ' Sites are read by index, and the Id test below is a string compare, so
            ' selectedWebsiteID must be the plain decimal text CStr gives, e.g. "1" for site 1.
            iSiteCount = iisManager.Sites.Count

            For iCurrentSiteIndex = 0 To iSiteCount - 1
                'Take the current WebSite
                oCurrentSite = iisManager.Sites(iCurrentSiteIndex)
                sWebsiteId = CStr(oCurrentSite.Id)
                sWebsiteName = oCurrentSite.Name

                ' Only the first site with a matching Id is handled; the Exit Sub at the end of
                ' this block stops the site search whether or not the connection opened.
                If selectedWebsiteID = sWebsiteId Then

                    ' If OpenConnection returns False, nothing is collected and no progress is
                    ' reported; control falls to that Exit Sub.
                    If ArkiisDB.OpenConnection(objDataBaseConnection, _mdbPath) Then

                        ' True treats dirName as an application path; False treats it as a virtual
                        ' directory path looked for inside every application of the site.
                        If _IsApplicationLevel Then
                            For Each oCurrentApp As Microsoft.Web.Administration.Application In oCurrentSite.Applications
                                ' Recomputed for each application although its value never
                                ' changes; it counts every application except the root.
                                countDirectories = oCurrentSite.Applications.Count - 1


                                sApid = oCurrentApp.Path
                                ' The site's root application, path "/", is never collected,
                                ' counted or reported.
                                If sApid <> "/" Then
                                    ' dirName is compared with the result of StripStartTags, not
                                    ' with the raw path, so callers must pass it in that same
                                    ' form.
                                    sApid = mVariables.StripStartTags(sApid)
                                    ' Site name plus raw path, e.g. "Default Web Site/shop", is
                                    ' the configuration path handed to GetWebConfiguration.
                                    sAppName = oCurrentSite.Name + oCurrentApp.Path

                                    ' No exit follows a match: the walk carries on to the last
                                    ' application, so progress still ends at 100 and any later
                                    ' application with the same stripped path is collected too.
                                    If dirName = sApid Then

                                        'Go through all virtuals of current Application and retrieve the data navigating through every configuration file
                                        sourcefileconfig = iisManager.GetWebConfiguration(sAppName)
                                        oConfigSection = sourcefileconfig.GetSection("system.web/compilation")
                                        ' oReportsData is typed Object, so
                                        ' getCompilationProperties is bound late at run time and
                                        ' an error in it surfaces inside the Try. The fifth and
                                        ' tenth flags are False and True here; the virtual
                                        ' directory branch passes them the other way round.
                                        oReportsData = New dataCollector(oConfigSection, _serverName, sWebsiteName, sWebsiteId, False, sAppName, sApid, True, False, True, False)
                                        oReportsData.getCompilationProperties(objDataBaseConnection)
                                    End If

                                    ' Progress is reported for every non-root application, not
                                    ' only the matching one. "/" on Integers yields a Double, so
                                    ' nothing is truncated: 1 of 3 gives 33.33. countDirectories
                                    ' leaves out the root, so with four applications the three
                                    ' non-root ones report 33.33, 66.67 and 100.
                                    processStatusUpdater.OnProcessStatusUpdate("Processing Compilation data for '" + sApid + "'", intCount / countDirectories * 100)
                                    intCount = intCount + 1
                                    oReportsData = Nothing
                                End If

                                ' Cancellation is polled once per application, after any
                                ' collection for it, so a request takes effect only between
                                ' applications.
                                If processStatusUpdater.IsCancelRequested Then

                                    ' CancelProcess runs on every request, but only if isCanceled
                                    ' is True afterwards does the method record the cancel and
                                    ' return; otherwise the walk simply continues.
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled = True Then
                                        ' Exactly one flag is set, in this order of priority:
                                        ' power export, then comparison reports, otherwise the
                                        ' virtual-directory collection flag.
                                        If ISPowerExport = True Then
                                            IsCancelPowerExportScheduling = True

                                        ElseIf IsComparisonReports = True Then
                                            IsCancelComparisonReports = True

                                        Else
                                            IscancelVirCollection = True

                                        End If
                                        ' Needed because Exit Sub skips the CloseConnection after
                                        ' the loops, and the Finally block does not close the
                                        ' connection.
                                        ArkiisDB.CloseConnection(objDataBaseConnection)
                                        Exit Sub
                                    End If
                                End If


                            Next
                        Else
                            ' A virtual directory with the same stripped path in several
                            ' applications is collected once for each of them.
                            For Each oCurrentApp As Microsoft.Web.Administration.Application In oCurrentSite.Applications()
                                ' Minus one leaves out the root virtual directory, which is
                                ' skipped below. virDirCount and dircount are both reset for
                                ' each application.
                                virDirCount = oCurrentApp.VirtualDirectories.Count - 1
                                dircount = 1
                                For Each oCurrentVirtualDirectory As Microsoft.Web.Administration.VirtualDirectory In oCurrentApp.VirtualDirectories
                                    sApid = oCurrentVirtualDirectory.Path
                                    ' Each application's root virtual directory "/" is skipped, so
                                    ' an application holding only its root adds nothing and
                                    ' reports no progress.
                                    If sApid <> "/" Then
                                        sApid = mVariables.StripStartTags(sApid)
                                        ' sAppName leaves out the application path: application
                                        ' "/shop" with directory "/img" gives "Default Web
                                        ' Site/img", although the configuration read below is for
                                        ' "/shop/img".
                                        sAppName = oCurrentSite.Name + oCurrentVirtualDirectory.Path
                                        If dirName = sApid Then

                                            'Go through all virtuals of current Application and retrieve the data navigating through every configuration file
                                            sourcefileconfig = iisManager.GetWebConfiguration(oCurrentSite.Name + oCurrentApp.Path.TrimEnd("/"c) + oCurrentVirtualDirectory.Path)
                                            oConfigSection = sourcefileconfig.GetSection("system.web/compilation")
                                            oReportsData = New dataCollector(oConfigSection, _serverName, sWebsiteName, sWebsiteId, True, sAppName, sApid, True, False, False, False)
                                            oReportsData.getCompilationProperties(objDataBaseConnection)
                                        End If


                                        ' Because dircount restarts for each application, so does
                                        ' the bar: directories "/", "/a", "/b" report 50 and then
                                        ' 100.
                                        processStatusUpdater.OnProcessStatusUpdate("Processing Compilation data for '" + sApid + "'", dircount / virDirCount * 100)
                                        dircount = dircount + 1
                                        oReportsData = Nothing
                                    End If

                                    ' Polled after every virtual directory, including the skipped
                                    ' root.
                                    If processStatusUpdater.IsCancelRequested Then

                                        processStatusUpdater.CancelProcess()
                                        If isCanceled = True Then
                                            If ISPowerExport = True Then
                                                IsCancelPowerExportScheduling = True

                                            ElseIf IsComparisonReports = True Then
                                                IsCancelComparisonReports = True

                                            Else
                                                IscancelVirCollection = True

                                            End If
                                            ArkiisDB.CloseConnection(objDataBaseConnection)
                                            Exit Sub
                                        End If
                                    End If
                                Next


                                ' Polled again after each application's directories, before the
                                ' next application starts.
                                If processStatusUpdater.IsCancelRequested Then

                                    processStatusUpdater.CancelProcess()
                                    If isCanceled = True Then
                                        If ISPowerExport = True Then
                                            IsCancelPowerExportScheduling = True

                                        ElseIf IsComparisonReports = True Then
                                            IsCancelComparisonReports = True
                                        Else
                                            IscancelVirCollection = True

                                        End If
                                        ArkiisDB.CloseConnection(objDataBaseConnection)
                                        Exit Sub
                                    End If
                                End If

                            Next
                        End If
                        ' Normal end of the walk: the connection is closed once, after every
                        ' application has been visited.
                        ArkiisDB.CloseConnection(objDataBaseConnection)
                    End If
                    Exit Sub
                End If
            Next iCurrentSiteIndex

        Catch ex As Exception

            ' Any exception from IIS access, GetSection or the collector ends the whole walk; only
            ' the message is logged, under this method's name, and the caller sees no error.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirCompilationData", ex.Message)
            ' Reached even when the failure came before the connection opened, in which case
            ' objDataBaseConnection is still Nothing.
            ArkiisDB.CloseConnection(objDataBaseConnection)
        Finally

            sourcefileconfig = Nothing
            oConfigSection = Nothing
            ' Releases the remote ServerManager after a normal end, a cancel, the early Exit Sub
            ' or a logged error.
            iisManager.Dispose()
            iisManager = Nothing
            ArkiisDB = Nothing
        End Try
    End Sub

    'Globalization data moved to here from ProcessWebSite Method on 7th July 2009.
    Private Sub CollectVirDirGlobalizationData(ByVal selectedWebsiteID As String, ByVal dirName As String)
        ' Same walk as the compilation collector, but reads system.web/globalization and calls
        ' getGlobalizationProperties; dirName and selectedWebsiteID follow the same rules.
        Dim iisManager As ServerManager = Nothing
        Dim sourcefileconfig As Microsoft.Web.Administration.Configuration = Nothing
        Dim countDirectories As Integer
        Dim ArkiisDB As Pelvera.ARKIIS.Common.DataBase
        Dim dircount As Integer
        Dim intCount As Integer
        Dim oCurrentSite As Site, sApid As String, sAppName As String
        Dim iCurrentSiteIndex As Integer
        Dim iSiteCount As Integer
        Dim oConfigSection As Microsoft.Web.Administration.ConfigurationSection = Nothing
        Dim virDirCount As Integer
        Dim oReportsData As Object = Nothing
        Dim sWebsiteId As String = String.Empty
        Dim sWebsiteName As String = String.Empty
        Dim objDataBaseConnection As Object = Nothing

        ArkiisDB = Nothing
        Dim strHost As String = _serverName
        ' Each collector opens and disposes its own ServerManager, so none is shared between the
        ' three methods.
        iisManager = ServerManager.OpenRemote(strHost)
        ArkiisDB = New Pelvera.ARKIIS.Common.DataBase

        Try

            dircount = 1
            intCount = 1
            iSiteCount = iisManager.Sites.Count

            For iCurrentSiteIndex = 0 To iSiteCount - 1
                'Take the current WebSite
                oCurrentSite = iisManager.Sites(iCurrentSiteIndex)
                sWebsiteId = CStr(oCurrentSite.Id)
                sWebsiteName = oCurrentSite.Name

                ' String compare of Ids; when nothing matches, the loop ends without opening the
                ' database or reporting progress.
                If selectedWebsiteID = sWebsiteId Then

                    If ArkiisDB.OpenConnection(objDataBaseConnection, _mdbPath) Then

                        If _IsApplicationLevel Then
                            For Each oCurrentApp As Microsoft.Web.Administration.Application In oCurrentSite.Applications
                                countDirectories = oCurrentSite.Applications.Count - 1

                                sApid = oCurrentApp.Path
                                If sApid <> "/" Then
                                    sApid = mVariables.StripStartTags(sApid)
                                    sAppName = oCurrentSite.Name + oCurrentApp.Path

                                    ' Matching uses the stripped path while the configuration path
                                    ' below uses the raw one, so both forms of the same
                                    ' application are needed.
                                    If dirName = sApid Then

                                        'Go through all virtuals of current Application and retrieve the data navigating through every configuration file
                                        sourcefileconfig = iisManager.GetWebConfiguration(sAppName)
                                        oConfigSection = sourcefileconfig.GetSection("system.web/globalization")


                                        ' Same flag pattern as the other application-level calls;
                                        ' only the collector method differs.
                                        oReportsData = New dataCollector(oConfigSection, _serverName, sWebsiteName, sWebsiteId, False, sAppName, sApid, True, False, True, False)
                                        oReportsData.getGlobalizationProperties(objDataBaseConnection)
                                    End If

                                    ' Progress counts every non-root application. The root is
                                    ' left out of countDirectories, so the last entry reaches
                                    ' 100.
                                    processStatusUpdater.OnProcessStatusUpdate("Processing Globalization data for '" + sApid + "'", intCount / countDirectories * 100)
                                    intCount = intCount + 1
                                    oReportsData = Nothing
                                End If

                                ' On a cancel, any later applications are left unread, and the
                                ' data already written for earlier ones stays as it is.
                                If processStatusUpdater.IsCancelRequested Then

                                    processStatusUpdater.CancelProcess()
                                    If isCanceled = True Then
                                        If ISPowerExport = True Then
                                            IsCancelPowerExportScheduling = True

                                        ElseIf IsComparisonReports = True Then
                                            IsCancelComparisonReports = True

                                        Else
                                            IscancelVirCollection = True

                                        End If
                                        ' Closed here because the return skips the close at the
                                        ' end of the walk.
                                        ArkiisDB.CloseConnection(objDataBaseConnection)
                                        Exit Sub
                                    End If
                                End If


                            Next
                        Else
                            For Each oCurrentApp As Microsoft.Web.Administration.Application In oCurrentSite.Applications()
                                ' Minus one excludes the root virtual directory. dircount is
                                ' reset for each application.
                                virDirCount = oCurrentApp.VirtualDirectories.Count - 1
                                dircount = 1
                                For Each oCurrentVirtualDirectory As Microsoft.Web.Administration.VirtualDirectory In oCurrentApp.VirtualDirectories
                                    sApid = oCurrentVirtualDirectory.Path
                                    If sApid <> "/" Then
                                        sApid = mVariables.StripStartTags(sApid)
                                        sAppName = oCurrentSite.Name + oCurrentVirtualDirectory.Path
                                        If dirName = sApid Then

                                            'Go through all virtuals of current Application and retrieve the data navigating through every configuration file
                                            sourcefileconfig = iisManager.GetWebConfiguration(oCurrentSite.Name + oCurrentApp.Path.TrimEnd("/"c) + oCurrentVirtualDirectory.Path)
                                            oConfigSection = sourcefileconfig.GetSection("system.web/globalization")
                                            oReportsData = New dataCollector(oConfigSection, _serverName, sWebsiteName, sWebsiteId, True, sAppName, sApid, True, False, False, False)
                                            oReportsData.getGlobalizationProperties(objDataBaseConnection)
                                        End If


                                        ' Divides by the directory count of the current
                                        ' application only, so each application's directories run
                                        ' from a fraction up to 100 independently.
                                        processStatusUpdater.OnProcessStatusUpdate("Processing Globalization data for '" + sApid + "'", dircount / virDirCount * 100)
                                        dircount = dircount + 1
                                        oReportsData = Nothing
                                    End If

                                    If processStatusUpdater.IsCancelRequested Then

                                        processStatusUpdater.CancelProcess()
                                        If isCanceled = True Then
                                            If ISPowerExport = True Then
                                                IsCancelPowerExportScheduling = True

                                            ElseIf IsComparisonReports = True Then
                                                IsCancelComparisonReports = True

                                            Else
                                                IscancelVirCollection = True

                                            End If
                                            ArkiisDB.CloseConnection(objDataBaseConnection)
                                            Exit Sub
                                        End If
                                    End If
                                Next


                                ' Lets a cancel take effect before the next application's
                                ' directories are read.
                                If processStatusUpdater.IsCancelRequested Then

                                    processStatusUpdater.CancelProcess()
                                    If isCanceled = True Then
                                        If ISPowerExport = True Then
                                            IsCancelPowerExportScheduling = True

                                        ElseIf IsComparisonReports = True Then
                                            IsCancelComparisonReports = True
                                        Else
                                            IscancelVirCollection = True

                                        End If
                                        ArkiisDB.CloseConnection(objDataBaseConnection)
                                        Exit Sub
                                    End If
                                End If

                            Next
                        End If
                        ' Reached only when the walk was not cancelled and raised no exception.
                        ArkiisDB.CloseConnection(objDataBaseConnection)
                    End If
                    Exit Sub
                End If
            Next iCurrentSiteIndex

        Catch ex As Exception

            ' Logged under "WebSites" with only the message text; the stack trace is not kept.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirGlobalizationData", ex.Message)
            ArkiisDB.CloseConnection(objDataBaseConnection)
        Finally

            sourcefileconfig = Nothing
            oConfigSection = Nothing
            iisManager.Dispose()
            iisManager = Nothing
            ArkiisDB = Nothing
        End Try
    End Sub

    'Profile data moved to here from ProcessWebSite Method on 28th Dec 2009.
    Private Sub CollectVirDirProfileData(ByVal selectedWebsiteID As String, ByVal dirName As String)
        Dim iisManager As ServerManager = Nothing
        Dim sourcefileconfig As Microsoft.Web.Administration.Configuration = Nothing
        Dim countDirectories As Integer
        Dim ArkiisDB As Pelvera.ARKIIS.Common.DataBase
        Dim dircount As Integer
        Dim intCount As Integer
        Dim oCurrentSite As Site, sApid As String, sAppName As String
        Dim iCurrentSiteIndex As Integer
        Dim iSiteCount As Integer
        Dim oConfigSection As Microsoft.Web.Administration.ConfigurationSection = Nothing
        Dim virDirCount As Integer
        Dim oReportsData As Object = Nothing
        Dim sWebsiteId As String
        Dim sWebsiteName As String = String.Empty
        sWebsiteId = String.Empty
        Dim objDataBaseConnection As Object = Nothing

        ArkiisDB = Nothing
        Dim strHost As String = _serverName
        ' The host is _serverName as it stands when the call starts.
        iisManager = ServerManager.OpenRemote(strHost)
        ArkiisDB = New Pelvera.ARKIIS.Common.DataBase


        Try

            dircount = 1
            intCount = 1
            iSiteCount = iisManager.Sites.Count

            For iCurrentSiteIndex = 0 To iSiteCount - 1
                'Take the current WebSite
                oCurrentSite = iisManager.Sites(iCurrentSiteIndex)
                sWebsiteId = CStr(oCurrentSite.Id)
                sWebsiteName = oCurrentSite.Name

                ' Site Ids are compared as text, so "01" would not match site 1.
                If selectedWebsiteID = sWebsiteId Then

                    ' The connection stays open across the whole walk and is shared by every
                    ' collector call made in it.
                    If ArkiisDB.OpenConnection(objDataBaseConnection, _mdbPath) Then

                        If _IsApplicationLevel Then
                            For Each oCurrentApp As Microsoft.Web.Administration.Application In oCurrentSite.Applications
                                countDirectories = oCurrentSite.Applications.Count - 1

                                sApid = oCurrentApp.Path
                                If sApid <> "/" Then
                                    sApid = mVariables.StripStartTags(sApid)
                                    sAppName = oCurrentSite.Name + oCurrentApp.Path

                                    ' Collection happens only on a match; progress below is
                                    ' reported for matching and non-matching applications alike.
                                    If dirName = sApid Then

                                        'Go through all virtuals of current Application and retrieve the data navigating through every configuration file
                                        sourcefileconfig = iisManager.GetWebConfiguration(sAppName)
                                        ' Read from the configuration for the application path, so
                                        ' values inherited from parent levels are included in what
                                        ' GetSection returns.
                                        oConfigSection = sourcefileconfig.GetSection("system.web/profile")
                                        oReportsData = New dataCollector(oConfigSection, _serverName, sWebsiteName, sWebsiteId, False, sAppName, sApid, True, False, True, False)
                                        oReportsData.getProfileProperties(objDataBaseConnection)

                                    End If

                                    ' Reported for every non-root application. "/" gives a Double,
                                    ' so with four applications including the root the others
                                    ' report 33.33, 66.67 and 100.
                                    processStatusUpdater.OnProcessStatusUpdate("Processing Profile data for '" + sApid + "'", intCount / countDirectories * 100)
                                    intCount = intCount + 1
                                    oReportsData = Nothing
                                End If

                                ' Checked for the root application too, even though the root
                                ' itself is skipped above.
                                If processStatusUpdater.IsCancelRequested Then

                                    processStatusUpdater.CancelProcess()
                                    If isCanceled = True Then
                                        If ISPowerExport = True Then
                                            IsCancelPowerExportScheduling = True

                                        ElseIf IsComparisonReports = True Then
                                            IsCancelComparisonReports = True

                                        Else
                                            IscancelVirCollection = True

                                        End If
                                        ' Close before returning; the Finally block clears only
                                        ' the local references and disposes the manager.
                                        ArkiisDB.CloseConnection(objDataBaseConnection)
                                        Exit Sub
                                    End If
                                End If


                            Next
                        Else
                            For Each oCurrentApp As Microsoft.Web.Administration.Application In oCurrentSite.Applications()
                                ' Minus one excludes the root virtual directory. dircount and
                                ' virDirCount are both per application.
                                virDirCount = oCurrentApp.VirtualDirectories.Count - 1
                                dircount = 1
                                For Each oCurrentVirtualDirectory As Microsoft.Web.Administration.VirtualDirectory In oCurrentApp.VirtualDirectories
                                    sApid = oCurrentVirtualDirectory.Path
                                    If sApid <> "/" Then
                                        sApid = mVariables.StripStartTags(sApid)
                                        sAppName = oCurrentSite.Name + oCurrentVirtualDirectory.Path
                                        If dirName = sApid Then

                                            'Go through all virtuals of current Application and retrieve the data navigating through every configuration file
                                            sourcefileconfig = iisManager.GetWebConfiguration(oCurrentSite.Name + oCurrentApp.Path.TrimEnd("/"c) + oCurrentVirtualDirectory.Path)
                                            oConfigSection = sourcefileconfig.GetSection("system.web/profile")
                                            oReportsData = New dataCollector(oConfigSection, _serverName, sWebsiteName, sWebsiteId, True, sAppName, sApid, True, False, False, False)
                                            oReportsData.getProfileProperties(objDataBaseConnection)
                                        End If


                                        ' With one non-root directory in an application the value
                                        ' is 1 / 1 * 100, i.e. 100, straight away.
                                        processStatusUpdater.OnProcessStatusUpdate("Processing Profile data for '" + sApid + "'", dircount / virDirCount * 100)
                                        dircount = dircount + 1
                                        oReportsData = Nothing
                                    End If

                                    If processStatusUpdater.IsCancelRequested Then

                                        processStatusUpdater.CancelProcess()
                                        If isCanceled = True Then
                                            If ISPowerExport = True Then
                                                IsCancelPowerExportScheduling = True

                                            ElseIf IsComparisonReports = True Then
                                                IsCancelComparisonReports = True

                                            Else
                                                IscancelVirCollection = True

                                            End If
                                            ArkiisDB.CloseConnection(objDataBaseConnection)
                                            Exit Sub
                                        End If
                                    End If
                                Next


                                ' Second poll per application, after its directory loop has
                                ' finished.
                                If processStatusUpdater.IsCancelRequested Then

                                    processStatusUpdater.CancelProcess()
                                    If isCanceled = True Then
                                        If ISPowerExport = True Then
                                            IsCancelPowerExportScheduling = True

                                        ElseIf IsComparisonReports = True Then
                                            IsCancelComparisonReports = True
                                        Else
                                            IscancelVirCollection = True

                                        End If
                                        ArkiisDB.CloseConnection(objDataBaseConnection)
                                        Exit Sub
                                    End If
                                End If

                            Next
                        End If
                        ' The single normal close; cancel paths and the Catch block close on their
                        ' own.
                        ArkiisDB.CloseConnection(objDataBaseConnection)
                    End If
                    Exit Sub
                End If
            Next iCurrentSiteIndex

        Catch ex As Exception

            ' The exception is swallowed here, so a caller cannot tell a failed run from a run
            ' that found no matching directory.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirProfileData", ex.Message)
            ArkiisDB.CloseConnection(objDataBaseConnection)
        Finally


            sourcefileconfig = Nothing
            oConfigSection = Nothing
            ' Runs last on every path out of the Try, after any connection close.
            iisManager.Dispose()
            iisManager = Nothing
            ArkiisDB = Nothing
        End Try
    End Sub

End Class

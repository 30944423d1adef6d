' Copies the settings of one named application or virtual directory from a remote IIS server into
' the report database, in three passes: session state, general properties and ASP settings. Each
' pass opens a ServerManager for _serverName and finds the site whose Id matches the selected ID.
' It then opens the database at _mdbPath and walks either the site's applications or every virtual
' directory of every application, as _IsApplicationLevel decides. A matching entry is handed to a
' dataCollector with the shared database object, and every non-root entry scanned also advances
' progress through processStatusUpdater. Between entries each pass polls for cancellation; on
' cancel it closes the database and sets one of three class flags, and errors are logged rather
' than rethrown.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security.Principal
Imports Microsoft.Win32
Imports Pelvera.Office.Application.RichEdit
Imports System.Configuration
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKIIS.Common
Imports Pelvera.ARKIIS.Reporting
Imports Microsoft.Web.Administration
Imports Pelvera.Office.Application.UI
Partial Public Class Common
    Implements ISchedule
    Implements ICustomReports
    Implements IDisposable

    ''' <summary>
    ''' Reads the system.web/sessionState section of the entry whose stripped path equals dirName,
    ''' in the site whose Id equals selectedWebsiteID. Only the first matching site is used. If no
    ''' site matches, or the database fails to open, the method returns without writing anything or
    ''' reporting progress.
    ''' </summary>
    Private Sub CollectVirDirSessionStateData(ByVal selectedWebsiteID As String, ByVal dirName As String)
        Dim ServerManager As ServerManager = Nothing
        Dim virDirs As VirtualDirectory
        Dim webDirs As Configuration = Nothing
        Dim app As Microsoft.Web.Administration.Application
        Dim site As Microsoft.Web.Administration.Site
        Dim counter As Integer
        Dim i As Integer
        Dim cnt As Integer
        Dim j As Integer
        Dim k As Integer
        Dim dirCount As Integer
        Dim appSecObj As ConfigurationSection = Nothing
        Dim dataCollectorInstance As Object = Nothing
        Dim virDirPath As String
        Dim siteName As String = String.Empty
        Dim siteID As String = String.Empty
        Dim fullPath As String
        Dim dbObject As Object = Nothing
        Dim dbConObj As DataBase = Nothing
        ' OpenRemote creates the instance, so every site and
        ' configuration read goes to _serverName.
        ServerManager = ServerManager.OpenRemote(_serverName)
        ' The DataBase helper is created before the Try, so the Catch block and every cancel
        ' branch can close the connection through it.
        dbConObj = New DataBase
        Try
            counter = 1
            i = 1

            cnt = ServerManager.Sites.Count
            Dim iLen As Integer = cnt - 1
            ' Sites are read by index. Id is compared as text with selectedWebsiteID, and the Exit
            ' For below stops the scan at the first match.
            For k = 0 To iLen
                site = ServerManager.Sites(k)
                siteID = site.Id
                siteName = site.Name
                If selectedWebsiteID = siteID Then
                    ' The database is opened only once the site has matched. The same dbObject is
                    ' handed to every collector call below and is closed on the normal, cancel and
                    ' error paths.
                    If dbConObj.OpenConnection(dbObject, _mdbPath) = True Then
                        ' _IsApplicationLevel picks the granularity: True matches dirName against
                        ' application paths, False against each virtual directory inside each
                        ' application.
                        If _IsApplicationLevel = True Then
                            For Each app In site.Applications
                                ' Reassigned on every pass with the same value. It counts all
                                ' applications except the root that is skipped below.
                                j = site.Applications.Count - 1
                                virDirPath = app.Path
                                ' The root entry "/" is neither collected nor counted in progress,
                                ' which is why the divisor above is the count minus one.
                                If virDirPath <> "/" Then
                                    ' dirName is compared with the path after StripStartTags, so
                                    ' callers must pass it in that same stripped form.
                                    virDirPath = StripStartTags(virDirPath)
                                    ' fullPath joins the site name and the application path, so
                                    ' site "Main" with application "/shop" gives "Main/shop". It
                                    ' is used both to fetch the configuration and as a value given
                                    ' to the collector.
                                    fullPath = site.Name & app.Path
                                    If dirName = virDirPath Then
                                        webDirs = ServerManager.GetWebConfiguration(fullPath)
                                        appSecObj = webDirs.GetSection("system.web/sessionState")
                                        ' The collector receives the configuration section rather
                                        ' than the application. The fifth argument is False at
                                        ' application level and True in the directory pass, and
                                        ' the later flags differ among the three kinds of
                                        ' collection.
                                        dataCollectorInstance = New dataCollector(appSecObj, _serverName, siteName, siteID, False, fullPath, virDirPath, True, False, True, False)

                                        ' dataCollectorInstance is typed Object, so this call is
                                        ' resolved at run time; it receives the open dbObject.
                                        dataCollectorInstance.getSessionStateProperties(dbObject)

                                    End If
                                    ' Progress is reported for every non-root application, matched
                                    ' or not, so the value follows how far the scan has gone, not
                                    ' how much was collected. Because i is not reset inside the
                                    ' loop, it tracks the position among non-root applications.
                                    processStatusUpdater.OnProcessStatusUpdate("Processing Session State for '" & virDirPath & "'", (i / j) * 100)
                                    i = i + 1
                                    dataCollectorInstance = Nothing
                                End If
                                ' Cancellation is polled after every application, the root one
                                ' included. CancelProcess is called first and isCanceled is read
                                ' afterwards; only when isCanceled is True does the method close
                                ' the database and leave, otherwise the scan continues.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        dbConObj.CloseConnection(dbObject)
                                        ' One flag is set, chosen in this order: power-export
                                        ' scheduling, then comparison reports, otherwise the plain
                                        ' virtual-directory collection. The Return still runs the
                                        ' Finally block, so the ServerManager is disposed.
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
                            For Each app In site.Applications
                                ' dirCount is recomputed and counter reset per application.
                                ' With two applications of three directories each (root
                                ' included), dirCount is 2 and counter runs 1 to 2 in each,
                                ' giving 50, 100.
                                dirCount = app.VirtualDirectories.Count - 1
                                counter = 1
                                ' Every virtual directory of the application is visited, including
                                ' its "/" entry. That entry is skipped below but still counted in
                                ' Count, hence the minus one in dirCount.
                                For Each virDirs In app.VirtualDirectories
                                    virDirPath = virDirs.Path
                                    If virDirPath <> "/" Then
                                        virDirPath = StripStartTags(virDirPath)
                                        ' Here fullPath joins only the site name and the directory
                                        ' path, without the application path. It is the value
                                        ' given to the collector, while the configuration read
                                        ' below uses the longer path.
                                        fullPath = site.Name & virDirs.Path
                                        If dirName = virDirPath Then
                                            ' The application path loses its trailing slash, so
                                            ' the root application adds nothing. Application "/"
                                            ' with directory "/img" gives "Main/img", while
                                            ' application "/shop" with "/img" gives
                                            ' "Main/shop/img".
                                            webDirs = ServerManager.GetWebConfiguration(site.Name & app.Path.TrimEnd("/"c) & virDirs.Path)
                                            appSecObj = webDirs.GetSection("system.web/sessionState")


                                            dataCollectorInstance = New dataCollector(appSecObj, _serverName, siteName, siteID, True, fullPath, virDirPath, True, False, False, False)
                                            dataCollectorInstance.getSessionStateProperties(dbObject)

                                        End If
                                        ' counter restarts at 1 for each application, so with
                                        ' several applications the reported value climbs to 100
                                        ' once per application rather than once overall.
                                        processStatusUpdater.OnProcessStatusUpdate("Processing Session State for '" & virDirPath & "'", (counter / dirCount) * 100)
                                        counter = counter + 1
                                        dataCollectorInstance = Nothing
                                    End If
                                    ' Checked after every directory, the root one included, so a
                                    ' cancel request takes effect before the next directory is
                                    ' read.
                                    If processStatusUpdater.IsCancelRequested Then
                                        processStatusUpdater.CancelProcess()
                                        If isCanceled Then
                                            dbConObj.CloseConnection(dbObject)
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
                                ' A second check after each application's directories also catches
                                ' a request when an application has no directories, since the
                                ' inner loop never runs then.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        dbConObj.CloseConnection(dbObject)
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

                        ' Normal completion closes the connection here. The Exit For that follows
                        ' ends the site scan whether or not the connection opened.
                        dbConObj.CloseConnection(dbObject)
                    End If
                    Exit For
                End If

            Next


        Catch objException As Exception
            ' Any failure, such as a remote configuration read or a collector call, is logged
            ' under "WebSites" with the method name and the exception message only, then
            ' swallowed. The caller sees a normal return with no cancel flag set.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirSessionStateData", objException.Message)
            dbConObj.CloseConnection(dbObject)
        Finally
            webDirs = Nothing
            appSecObj = Nothing
            ' Finally runs on normal completion, after each cancel Return and after the Catch, so
            ' the remote ServerManager is disposed on every exit from the Try. OpenRemote sits
            ' outside the Try, so an exception from it reaches the caller directly and this block
            ' does not run.
            ServerManager.Dispose()
            ServerManager = Nothing
            dbConObj = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same site search, level choice, progress and cancel handling as the session-state
    ''' pass. It hands the Application or VirtualDirectory object itself to the collector and calls
    ''' getGeneralProperties, so no configuration section is read here.
    ''' </summary>
    Private Sub CollectVirdirGeneralData(ByVal selectedWebsiteID As String, ByVal dirName As String)
        Dim ServerManager As ServerManager = Nothing
        Dim virDirs As VirtualDirectory
        Dim app As Microsoft.Web.Administration.Application
        Dim site As Microsoft.Web.Administration.Site
        Dim counter As Integer
        Dim i As Integer
        Dim cnt As Integer
        Dim j As Integer
        Dim k As Integer
        Dim dirCount As Integer
        Dim dataCollectorInstance As Object = Nothing
        Dim virDirPath As String
        Dim siteName As String = String.Empty
        Dim siteID As String = String.Empty
        Dim fullPath As String
        Dim dbObject As Object = Nothing
        Dim dbConObj As DataBase = Nothing
        ServerManager = ServerManager.OpenRemote(_serverName)
        dbConObj = New DataBase
        Try
            counter = 1
            i = 1

            cnt = ServerManager.Sites.Count
            Dim iLen As Integer = cnt - 1
            For k = 0 To iLen
                site = ServerManager.Sites(k)
                siteID = site.Id
                siteName = site.Name
                If selectedWebsiteID = siteID Then
                    ' As in the other passes, a failed open skips all collection and progress, and
                    ' the Exit For still ends the site scan.
                    If dbConObj.OpenConnection(dbObject, _mdbPath) = True Then
                        If _IsApplicationLevel = True Then
                            For Each app In site.Applications
                                ' As in the session-state and ASP passes, the divisor here is
                                ' Count - 1. With five applications of which one is root, i
                                ' ends at 4 and the last report is 4 / 4 * 100 = 100.
                                j = site.Applications.Count - 1
                                virDirPath = app.Path
                                If virDirPath <> "/" Then
                                    virDirPath = StripStartTags(virDirPath)
                                    fullPath = site.Name & app.Path
                                    If dirName = virDirPath Then
                                        ' At application level the collector gets the Application
                                        ' object; in the directory pass below it gets the
                                        ' VirtualDirectory instead.
                                        dataCollectorInstance = New dataCollector(app, _serverName, siteName, siteID, False, fullPath, virDirPath, False, False, True, False)
                                        dataCollectorInstance.getGeneralProperties(dbObject)
                                    End If
                                    ' Reported for every non-root application, matched or not,
                                    ' under a "General data" message.
                                    processStatusUpdater.OnProcessStatusUpdate("Processing General data for '" & virDirPath & "'", (i / j) * 100)
                                    i = i + 1
                                    dataCollectorInstance = Nothing
                                End If
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        dbConObj.CloseConnection(dbObject)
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
                            For Each app In site.Applications
                                dirCount = app.VirtualDirectories.Count - 1
                                counter = 1
                                For Each virDirs In app.VirtualDirectories
                                    virDirPath = virDirs.Path
                                    If virDirPath <> "/" Then
                                        virDirPath = StripStartTags(virDirPath)
                                        fullPath = site.Name & virDirs.Path
                                        If dirName = virDirPath Then
                                            ' The VirtualDirectory is passed directly, and
                                            ' fullPath again omits the application path, just as
                                            ' in the session-state pass.
                                            dataCollectorInstance = New dataCollector(virDirs, _serverName, siteName, siteID, True, fullPath, virDirPath, False, False, False, False)
                                            dataCollectorInstance.getGeneralProperties(dbObject)
                                        End If
                                        ' counter is reset per application, so progress restarts
                                        ' for each one, as in the session-state pass.
                                        processStatusUpdater.OnProcessStatusUpdate("Processing General data for '" & virDirPath & "'", (counter / dirCount) * 100)
                                        counter = counter + 1
                                        dataCollectorInstance = Nothing
                                    End If
                                    If processStatusUpdater.IsCancelRequested Then
                                        processStatusUpdater.CancelProcess()
                                        If isCanceled Then
                                            dbConObj.CloseConnection(dbObject)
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
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        dbConObj.CloseConnection(dbObject)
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
                        ' Closed here only on normal completion; the cancel branches and the Catch
                        ' close it themselves before leaving.
                        dbConObj.CloseConnection(dbObject)
                    End If
                    Exit For
                End If

            Next
        Catch objException As Exception
            ' Logged and swallowed as in the session-state pass. Nothing signals the failure to
            ' the caller beyond the log entry.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirdirGeneralData", objException.Message)
            dbConObj.CloseConnection(dbObject)
        Finally
            ' No configuration objects are held in this pass, so only the ServerManager and the
            ' database helper are released.
            ServerManager.Dispose()
            ServerManager = Nothing
            dbConObj = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Reads the system.webServer/asp section of the matching entry and calls getASPSettings. Site
    ''' search, level choice, cancel handling and cleanup follow the session-state pass.
    ''' </summary>
    Private Sub CollectVirDirASPSettingData(ByVal selectedWebsiteID As String, ByVal dirName As String)
        Dim ServerManager As ServerManager = Nothing
        Dim virDirs As VirtualDirectory
        Dim webDirs As Configuration = Nothing
        Dim app As Microsoft.Web.Administration.Application
        Dim site As Microsoft.Web.Administration.Site
        Dim counter As Integer
        Dim i As Integer
        Dim cnt As Integer
        Dim j As Integer
        Dim k As Integer
        Dim dirCount As Integer
        Dim appSecObj As ConfigurationSection = Nothing
        Dim dataCollectorInstance As Object = Nothing
        Dim virDirPath As String
        Dim siteName As String = String.Empty
        Dim siteID As String = String.Empty
        Dim fullPath As String
        Dim dbObject As Object = Nothing
        Dim dbConObj As DataBase = Nothing
        ServerManager = ServerManager.OpenRemote(_serverName)
        dbConObj = New DataBase
        Try
            ' Both counter and i start at 1. With five applications of which one is root,
            ' the first non-root application reports 1 / 4 * 100 = 25 and the last
            ' reports 4 / 4 * 100 = 100.
            counter = 1
            i = 1

            ' In this method j holds the site count and cnt the progress divisor, the reverse of
            ' the other two passes. A change made to one pass has to respect this swap.
            j = ServerManager.Sites.Count
            Dim iLen As Integer = j - 1
            For k = 0 To iLen
                site = ServerManager.Sites(k)
                siteID = site.Id
                siteName = site.Name
                If selectedWebsiteID = siteID Then
                    If dbConObj.OpenConnection(dbObject, _mdbPath) = True Then

                        If _IsApplicationLevel = True Then
                            For Each app In site.Applications
                                ' cnt counts all applications minus the root, which is skipped
                                ' below and never advances i.
                                cnt = site.Applications.Count - 1
                                virDirPath = app.Path
                                If virDirPath <> "/" Then
                                    virDirPath = StripStartTags(virDirPath)
                                    fullPath = site.Name & app.Path
                                    If dirName = virDirPath Then
                                        webDirs = ServerManager.GetWebConfiguration(fullPath)
                                        ' The section is read from the configuration at the
                                        ' application's fullPath, as in the session-state pass but
                                        ' with the ASP section name.
                                        appSecObj = webDirs.GetSection("system.webServer/asp")
                                        ' The flag pattern differs from the session-state call
                                        ' only in the eighth argument, which is False here.
                                        dataCollectorInstance = New dataCollector(appSecObj, _serverName, siteName, siteID, False, fullPath, virDirPath, False, False, True, False)

                                        dataCollectorInstance.getASPSettings(dbObject)

                                    End If
                                    ' The divisor is cnt here, not j, because of the swapped roles
                                    ' noted above.
                                    processStatusUpdater.OnProcessStatusUpdate("Processing ASP data for '" & virDirPath & "'", (i / cnt) * 100)
                                    i = i + 1
                                    dataCollectorInstance = Nothing
                                End If
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        dbConObj.CloseConnection(dbObject)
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
                            For Each app In site.Applications
                                dirCount = app.VirtualDirectories.Count - 1
                                counter = 1
                                For Each virDirs In app.VirtualDirectories
                                    virDirPath = virDirs.Path
                                    If virDirPath <> "/" Then
                                        virDirPath = StripStartTags(virDirPath)
                                        fullPath = site.Name & virDirs.Path
                                        If dirName = virDirPath Then
                                            ' Same path rule as the session-state pass: the
                                            ' application path is trimmed of its trailing slash
                                            ' before the directory path is appended.
                                            webDirs = ServerManager.GetWebConfiguration(site.Name & app.Path.TrimEnd("/"c) & virDirs.Path)
                                            appSecObj = webDirs.GetSection("system.webServer/asp")


                                            ' The fifth argument is True in the directory pass,
                                            ' matching the other passes.
                                            dataCollectorInstance = New dataCollector(appSecObj, _serverName, siteName, siteID, True, fullPath, virDirPath, False, False, False, False)
                                            dataCollectorInstance.getASPSettings(dbObject)

                                        End If
                                        ' counter restarts for each application, so the value
                                        ' reaches 100 once per application.
                                        processStatusUpdater.OnProcessStatusUpdate("Processing ASP data for '" & virDirPath & "'", (counter / dirCount) * 100)
                                        counter = counter + 1
                                        dataCollectorInstance = Nothing
                                    End If
                                    If processStatusUpdater.IsCancelRequested Then
                                        processStatusUpdater.CancelProcess()
                                        If isCanceled Then
                                            dbConObj.CloseConnection(dbObject)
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
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        dbConObj.CloseConnection(dbObject)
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

                        ' The normal-path close. Exit For then ends the site scan even if the
                        ' connection never opened.
                        dbConObj.CloseConnection(dbObject)
                    End If
                    Exit For
                End If

            Next
        Catch objException As Exception
            ' Logged under "WebSites" with this method's name and swallowed; the connection is
            ' closed here because the normal close was skipped.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirASPSettingData", objException.Message)
            dbConObj.CloseConnection(dbObject)
        Finally
            webDirs = Nothing
            appSecObj = Nothing
            ' Disposed on every exit from the Try, including the cancel Returns, which leave
            ' before the normal close above.
            ServerManager.Dispose()
            ServerManager = Nothing
            dbConObj = Nothing
        End Try
    End Sub

End Class

Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.Resources.ApplicationResources
Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Application.SharedObjects
Imports Pelvera.ARKIIS.Common
Imports Pelvera.ARKIIS.Reporting
Imports Pelvera.ARKIIS.Common.Structures
Imports Pelvera.ARKIIS.UIManagement
Imports Microsoft.Web.Administration

Partial Public Class WebSites
    Inherits System.Windows.Forms.Form
    Implements IToolBarUpdate
    Implements IWebSitesInfo
    Implements IFavoriteGroupsInfo


    ''' <summary>
    ''' Writes the directoryBrowse settings of every non-root virtual directory of the selected site
    ''' to the report database. Errors are logged and swallowed, so the caller sees a normal return
    ''' either way.
    ''' </summary>
    Private Sub CollectVirDirBrowsingData(ByVal selectedWebsiteID As String)
        ' The ServerManager lives for the whole method. The Finally block disposes it, and that
        ' block runs on the normal path, after the Catch, and on each early Return taken on
        ' cancel.
        Dim serverManager As ServerManager = Nothing
        Dim config As Configuration = Nothing
        Dim appCount As Integer
        Dim sectionCount As Integer
        ' This is the per-application divisor for the progress percentage. It is reassigned at the
        ' start of every application, so one application's directory count never affects another's
        ' percentages.
        Dim virCountInWebsite As Integer
        Dim siteRowCount As Integer
        Dim section As ConfigurationSection = Nothing
        Dim data As Object = Nothing
        ' This variable is reassigned for every site scanned, not only the matching one. After the
        ' loop it holds the Id of the last site examined.
        Dim websiteID As String = String.Empty
        Dim virtualPath As String = String.Empty
        ' OpenConnection receives this connection handle. The same variable then goes to every
        ' dataCollector call and to each CloseConnection call, so all rows written for the site
        ' share one connection.
        Dim webConnection As Object = Nothing
        Dim database As DataBase = Nothing


        ' OpenRemote sits outside the Try, so a failure to reach the server is not logged here and
        ' propagates to the caller.
        serverManager = serverManager.OpenRemote(_serverName)
        ' The DataBase object is created before any site is matched. The connection itself is
        ' opened only inside the match, so nothing is opened when no site has the requested Id.
        database = New DataBase()
        Try
            ' This initial value is overwritten before it is ever used. The per-application reset
            ' further down is the one that governs the progress values.
            sectionCount = 1
            ' Sites are scanned by index and matched on Id compared as text. If no Id matches,
            ' nothing is written and no error is raised.
            appCount = serverManager.Sites.Count

            ' The loop bound is the site count read once, just above. The sites are then fetched
            ' by position from zero up to that count minus one.
            For siteRowCount = 0 To appCount - 1
                Dim siteData As Site = serverManager.Sites(siteRowCount)
                ' Site.Id is numeric in Microsoft.Web.Administration, so this assignment converts
                ' it to text: Id 2 becomes "2". The comparison below then needs selectedWebsiteID
                ' to match that text exactly, with no padding or leading zeros.
                websiteID = siteData.Id
                Dim websiteName As String = siteData.Name
                If selectedWebsiteID = websiteID Then
                    ' When the database cannot be opened, the site is skipped without a log entry.
                    If database.OpenConnection(webConnection, _mdbPath) Then
                        ' Every application of the site is walked, not just the root one. A
                        ' directory under a nested application such as "/store" is therefore
                        ' written along with those of the root application.
                        For Each appRow As Application In siteData.Applications
                            ' Divisor for the progress report: the application's directory count
                            ' minus one for the root. The counter it divides restarts at 1 for
                            ' each application.
                            virCountInWebsite = appRow.VirtualDirectories.Count - 1
                            sectionCount = 1
                            ' In IIS each application's own root virtual directory has the path
                            ' "/". That entry is skipped below, and the remaining entries are the
                            ' ones reported.
                            For Each virRow As VirtualDirectory In appRow.VirtualDirectories
                                virtualPath = virRow.Path
                                ' The application root "/" is not reported, but the cancel check
                                ' below still runs for it.
                                If virtualPath <> "/" Then
                                    ' Keeps only the last path segment. For example, "/media/img"
                                    ' gives InStrRev = 7 and Mid from position 8, so "img".
                                    virtualPath = Mid(virtualPath, InStrRev(virtualPath, "/", -1, CompareMethod.Binary) + 1)
                                    ' Site name followed by the directory path, e.g. "Shop" &
                                    ' "/media/img" = "Shop/media/img", handed to dataCollector. The
                                    ' configuration is read with the application path between them.
                                    Dim virtuallPath As String = siteData.Name & virRow.Path
                                    ' The configuration path is built from the site name, the
                                    ' application path with its trailing slash removed, and the
                                    ' directory path. For site "Shop", application "/" and
                                    ' directory "/media", the "/" trims to "", giving
                                    ' "Shop/media". Under application "/store" with directory
                                    ' "/img" the path is "Shop/store/img", while dataCollector
                                    ' still receives "Shop/img".
                                    config = serverManager.GetWebConfiguration(siteData.Name & appRow.Path.TrimEnd("/"c) & virRow.Path)
                                    ' GetSection reads the section as it applies at that
                                    ' configuration path. Values set at parent levels are
                                    ' therefore part of what the collector sees, even when the
                                    ' directory sets nothing itself.
                                    section = config.GetSection("system.webServer/directoryBrowse")
                                    ' data is declared As Object, so getDirectoryBrowsing is bound
                                    ' late and a wrong member name fails only at run time.
                                    data = New dataCollector(section, _serverName, websiteName, websiteID, True, virtuallPath, virtualPath, False, False, False, False)
                                    data.getDirectoryBrowsing(webConnection)
                                    ' With the root plus three directories the divisor is 3, so
                                    ' the reports read 33, 67 and 100. The / operator yields a
                                    ' Double here, which CInt then rounds.
                                    processStatusUpdater.OnProcessStatusUpdate("Processing '" & virtualPath & "'", CInt((sectionCount / virCountInWebsite) * 100))
                                    ' The counter only advances for directories that were actually
                                    ' reported. The skipped root uses no step, so the last
                                    ' non-root directory of an application reaches 100.
                                    sectionCount = sectionCount + 1
                                    data = Nothing
                                End If
                                ' Checked after every directory, so a cancel takes effect between
                                ' writes rather than during one.
                                If processStatusUpdater.IsCancelRequested Then
                                    ' CancelProcess is called first and isCanceled is read
                                    ' afterwards. When isCanceled stays False, the request is
                                    ' dropped and the loop continues with the next directory.
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        ' This flag is set only on a confirmed cancel. It lets
                                        ' code reading it distinguish a stopped run from one that
                                        ' finished or failed.
                                        IscancelVirCollection = True
                                        ' The connection must be closed before Return, because
                                        ' nothing later in the method closes it. The Finally block
                                        ' still runs on this path, but it only releases the
                                        ' ServerManager and clears local references.
                                        database.CloseConnection(webConnection)
                                        Return
                                    End If
                                End If
                            Next

                            ' Second check after each application, so a cancel that was not
                            ' confirmed inside the directory loop is asked again before the next
                            ' application starts.
                            If processStatusUpdater.IsCancelRequested Then
                                processStatusUpdater.CancelProcess()
                                If isCanceled Then
                                    IscancelVirCollection = True
                                    database.CloseConnection(webConnection)
                                    Return
                                End If
                            End If

                        Next
                        ' This is the normal close for the matched site. It is reached once all
                        ' applications are done without a confirmed cancel.
                        database.CloseConnection(webConnection)
                    End If
                    ' Only one site is processed. The loop ends after the matching Id whether or
                    ' not the database opened.
                    Exit For
                End If
            Next
        Catch ex As Exception
            ' Only the message is logged. IscancelVirCollection stays unchanged and the exception
            ' is not rethrown.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirBrowsingData", ex.Message)
            ' This line runs for any exception in the Try: from reading Sites, from
            ' OpenConnection, or from a dataCollector call. In the first two cases it runs before
            ' or without a successful open. One failing directory also ends the remaining
            ' directories and applications of the run.
            database.CloseConnection(webConnection)
        Finally
            config = Nothing
            section = Nothing
            ' Disposing here covers every exit from the Try, including the cancel Returns. The two
            ' preceding assignments only drop local references.
            serverManager.Dispose()
            serverManager = Nothing
            database = Nothing
        End Try


    End Sub


    ''' <summary>
    ''' Same flow as CollectVirDirBrowsingData, including the progress and cancel rules, but records
    ''' folder sizes and reads no configuration section.
    ''' </summary>
    Private Sub CollectVirtualDirectorySize(ByVal selectedWebsiteID As String)

        Dim serverMgr As ServerManager = Nothing
        Dim database As DataBase = Nothing
        Dim directoryNumber As Integer
        Dim vectionRowCount1 As Integer
        Dim siteRowCount As Integer
        Dim virCountInWebsite As Integer
        Dim info As Object = Nothing
        Dim websiteID As String = String.Empty
        Dim websiteName As String = String.Empty
        Dim virtualPath As String = String.Empty
        Dim webConnection As Object = Nothing

        ' OpenRemote is a Shared method of ServerManager, so calling it through the variable while
        ' it is still Nothing is valid. It returns a new instance connected to _serverName.
        ' Because this call is outside the Try, a failure here reaches the caller without a log
        ' entry.
        serverMgr = serverMgr.OpenRemote(_serverName)
        database = New DataBase()
        Try
            directoryNumber = 1
            ' Despite its name, vectionRowCount1 is the number of sites and serves only as the
            ' loop bound. The progress divisor is virCountInWebsite.
            vectionRowCount1 = serverMgr.Sites.Count

            For siteRowCount = 0 To vectionRowCount1 - 1 Step 1
                Dim siteData As Site = serverMgr.Sites(siteRowCount)
                websiteID = siteData.Id
                websiteName = siteData.Name
                If selectedWebsiteID = websiteID Then
                    If database.OpenConnection(webConnection, _mdbPath) Then

                        For Each vectionRow As Application In siteData.Applications

                            ' The divisor is the application's directory count minus the root. An
                            ' application with the root plus one directory gives 1, so its single
                            ' report reads 100.
                            virCountInWebsite = vectionRow.VirtualDirectories.Count - 1
                            directoryNumber = 1
                            For Each virRow As VirtualDirectory In vectionRow.VirtualDirectories
                                virtualPath = virRow.Path
                                If virtualPath <> "/" Then
                                    ' Only the text after the last slash is kept for display and
                                    ' for the collector. A path ending in "/" would leave an empty
                                    ' name here.
                                    virtualPath = Mid(virtualPath, InStrRev(virtualPath, "/", -1, CompareMethod.Binary) + 1)
                                    Dim vsPath As String = siteData.Name & virRow.Path
                                    ' Passes the VirtualDirectory itself to dataCollector rather
                                    ' than a configuration section.
                                    info = New dataCollector(virRow, _serverName, websiteName, websiteID, True, vsPath, virtualPath, False, False, False, False)
                                    ' This call is bound late through Object, like the section
                                    ' collectors. No configuration is opened in this method, so
                                    ' its Finally has only the ServerManager to dispose and
                                    ' references to drop.
                                    info.GetWebSiteOrVirtualDirectoriesSize(webConnection)
                                    ' Same progress arithmetic as the browsing collector: the
                                    ' counter restarts at 1 for each application, like the
                                    ' divisor.
                                    processStatusUpdater.OnProcessStatusUpdate("Processing '" & virtualPath & "'", CInt((directoryNumber / virCountInWebsite) * 100))
                                    directoryNumber = directoryNumber + 1
                                    info = Nothing
                                End If

                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        IscancelVirCollection = True
                                        ' Setting the flag and closing the connection come before
                                        ' Return, so the Finally block then releases the
                                        ' ServerManager. The cancel-exit sequence is the same as
                                        ' in the browsing collector.
                                        database.CloseConnection(webConnection)
                                        Return
                                    End If
                                End If
                            Next

                            If processStatusUpdater.IsCancelRequested Then
                                processStatusUpdater.CancelProcess()
                                If isCanceled Then
                                    IscancelVirCollection = True
                                    database.CloseConnection(webConnection)
                                    Return
                                End If
                            End If

                        Next

                        ' This close happens only after every application of the matched site is
                        ' processed. A cancel exit closes the connection earlier, inside the loop,
                        ' instead.
                        database.CloseConnection(webConnection)
                    End If

                    Exit For
                End If

            Next

        Catch ex As Exception
            ' The log entry uses the name "CollectVirdirSize", which differs from this method's
            ' name. Log searches for this collector must use that string.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirdirSize", ex.Message)
            database.CloseConnection(webConnection)
        Finally
            serverMgr.Dispose()
            serverMgr = Nothing
            database = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as CollectVirDirBrowsingData, applied to the httpErrors section, so the site
    ''' lookup, progress and cancel rules are identical.
    ''' </summary>
    Private Sub CollectVirDirErrorPageData(ByVal selectedWebsiteID As String)

        Dim serverManager As ServerManager = Nothing
        Dim config As Configuration = Nothing
        Dim appCount As Integer
        Dim sectionCount As Integer
        Dim virCountInWebsite As Integer
        Dim siteRowCount As Integer
        Dim section As ConfigurationSection = Nothing
        Dim data As Object = Nothing
        Dim websiteId As String = String.Empty
        Dim websiteName As String = String.Empty
        Dim virtualPath As String = String.Empty
        Dim webConnection As Object = Nothing
        Dim database As DataBase = Nothing


        serverManager = serverManager.OpenRemote(_serverName)
        database = New DataBase()
        Try
            sectionCount = 1
            ' Sites are again matched by scanning all of them and comparing the Id as text. A
            ' missing Id leaves the error-page data unwritten without any log entry.
            appCount = serverManager.Sites.Count

            For siteRowCount = 0 To appCount - 1
                Dim siteData As Site = serverManager.Sites(siteRowCount)
                websiteId = siteData.Id
                websiteName = siteData.Name
                If selectedWebsiteID = websiteId Then
                    If database.OpenConnection(webConnection, _mdbPath) Then
                        For Each appRow As Application In siteData.Applications
                            virCountInWebsite = appRow.VirtualDirectories.Count - 1
                            sectionCount = 1
                            For Each virRow As VirtualDirectory In appRow.VirtualDirectories
                                virtualPath = virRow.Path
                                If virtualPath <> "/" Then
                                    virtualPath = Mid(virtualPath, InStrRev(virtualPath, "/", -1, CompareMethod.Binary) + 1)
                                    Dim virtuallPath As String = siteData.Name & virRow.Path
                                    ' The configuration path is built the same way as in the
                                    ' browsing collector. Application "/" contributes nothing, so
                                    ' directory "/errors" of site "Shop" is read at "Shop/errors".
                                    config = serverManager.GetWebConfiguration(siteData.Name & appRow.Path.TrimEnd("/"c) & virRow.Path)
                                    ' Each directory gets its own configuration read, so its
                                    ' httpErrors values reflect that path.
                                    section = config.GetSection("system.webServer/httpErrors")
                                    data = New dataCollector(section, _serverName, websiteName, websiteId, True, virtuallPath, virtualPath, False, False, False, False)
                                    ' The error-page settings are written through the shared
                                    ' connection. An exception here jumps to the Catch, which logs
                                    ' it and closes the connection, so later directories of the
                                    ' site are not written.
                                    data.getErrorPageProperties(webConnection)
                                    processStatusUpdater.OnProcessStatusUpdate("Processing '" & virtualPath & "'", CInt((sectionCount / virCountInWebsite) * 100))
                                    sectionCount = sectionCount + 1
                                    data = Nothing
                                End If
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        IscancelVirCollection = True
                                        ' Closing before Return matters because the Finally block
                                        ' only disposes the ServerManager and clears references.
                                        ' It does not touch the database connection.
                                        database.CloseConnection(webConnection)
                                        Return
                                    End If
                                End If
                            Next

                            If processStatusUpdater.IsCancelRequested Then
                                processStatusUpdater.CancelProcess()
                                If isCanceled Then
                                    IscancelVirCollection = True
                                    database.CloseConnection(webConnection)
                                    Return
                                End If
                            End If

                        Next
                        ' This is reached after every application of the matched site is handled
                        ' without a confirmed cancel.
                        database.CloseConnection(webConnection)
                    End If

                    Exit For
                End If
            Next
        Catch ex As Exception
            ' Only ex.Message is kept. The exception type and stack are not written, and the
            ' caller returns normally.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirErrorPageData", ex.Message)
            database.CloseConnection(webConnection)
        Finally
            config = Nothing
            section = Nothing
            serverManager.Dispose()
            serverManager = Nothing
            database = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Same flow as CollectVirDirBrowsingData, applied to the traceFailedRequests section under
    ''' system.webServer/tracing.
    ''' </summary>
    Private Sub CollectVirDirFailedRequestData(ByVal selectedWebsiteID As String)

        Dim serverManager As ServerManager = Nothing
        Dim config As Configuration = Nothing
        Dim appCount As Integer
        Dim sectionCount As Integer
        Dim virCountInWebsite As Integer
        Dim siteRowCount As Integer
        Dim section As ConfigurationSection = Nothing
        Dim data As Object = Nothing
        Dim websiteId As String = String.Empty
        Dim websiteName As String = String.Empty
        Dim virtualPath As String = String.Empty
        Dim webConnection As Object = Nothing
        Dim database As DataBase = Nothing


        serverManager = serverManager.OpenRemote(_serverName)
        database = New DataBase()
        Try
            sectionCount = 1
            appCount = serverManager.Sites.Count

            For siteRowCount = 0 To appCount - 1
                Dim siteData As Site = serverManager.Sites(siteRowCount)
                websiteId = siteData.Id
                websiteName = siteData.Name
                If selectedWebsiteID = websiteId Then
                    If database.OpenConnection(webConnection, _mdbPath) Then
                        For Each appRow As Application In siteData.Applications
                            virCountInWebsite = appRow.VirtualDirectories.Count - 1
                            sectionCount = 1
                            For Each virRow As VirtualDirectory In appRow.VirtualDirectories
                                virtualPath = virRow.Path
                                If virtualPath <> "/" Then
                                    virtualPath = Mid(virtualPath, InStrRev(virtualPath, "/", -1, CompareMethod.Binary) + 1)
                                    Dim virtuallPath As String = siteData.Name & virRow.Path
                                    config = serverManager.GetWebConfiguration(siteData.Name & appRow.Path.TrimEnd("/"c) & virRow.Path)
                                    ' The section path nests traceFailedRequests under tracing,
                                    ' and each directory's path gets its own configuration read
                                    ' before this lookup.
                                    section = config.GetSection("system.webServer/tracing/traceFailedRequests")
                                    data = New dataCollector(section, _serverName, websiteName, websiteId, True, virtuallPath, virtualPath, False, False, False, False)
                                    ' Late bound like the other collectors, so
                                    ' getFailedRequestTracing is resolved only when this line
                                    ' runs.
                                    data.getFailedRequestTracing(webConnection)
                                    processStatusUpdater.OnProcessStatusUpdate("Processing '" & virtualPath & "'", CInt((sectionCount / virCountInWebsite) * 100))
                                    sectionCount = sectionCount + 1
                                    data = Nothing
                                End If
                                ' As in the other collectors, this check runs after every
                                ' directory, including the root that was skipped. A pending
                                ' request is therefore seen even when the only directory is "/".
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        IscancelVirCollection = True
                                        database.CloseConnection(webConnection)
                                        Return
                                    End If
                                End If
                            Next

                            If processStatusUpdater.IsCancelRequested Then
                                processStatusUpdater.CancelProcess()
                                If isCanceled Then
                                    IscancelVirCollection = True
                                    database.CloseConnection(webConnection)
                                    Return
                                End If
                            End If

                        Next
                        ' This close sits inside the successful OpenConnection branch. It is
                        ' therefore reached only when the connection was opened and the loop ended
                        ' without a cancel.
                        database.CloseConnection(webConnection)
                    End If

                    Exit For
                End If
            Next
        Catch ex As Exception
            ' The exception is logged under this method's own name, then the connection is closed.
            ' IscancelVirCollection keeps whatever value it had before the run.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirFailedRequestData", ex.Message)
            database.CloseConnection(webConnection)
        Finally
            config = Nothing
            section = Nothing
            serverManager.Dispose()
            serverManager = Nothing
            database = Nothing
        End Try


    End Sub

    ''' <summary>
    ''' Same flow as CollectVirDirBrowsingData, applied to the handlers section. Here
    ''' virCountInWebsite is the progress divisor and vdsRowCount the running counter.
    ''' </summary>
    Private Sub CollectVirDirHandlerMappingData(ByVal selectedWebsiteID As String)

        Dim serverMgr As ServerManager = Nothing
        Dim configObj As Configuration = Nothing
        Dim vdsRowCount As Integer
        Dim vdsRowCount1 As Integer
        Dim siteRowCount As Integer
        Dim virCountInWebsite As Integer
        Dim sectionColl As ConfigurationSection = Nothing
        Dim info As Object = Nothing
        Dim websiteID As String = String.Empty
        Dim websiteName As String = String.Empty
        Dim virtualPath As String = String.Empty
        Dim webConnection As Object = Nothing
        Dim database As DataBase = Nothing


        serverMgr = serverMgr.OpenRemote(_serverName)
        database = New DataBase()
        Try
            ' The counter vdsRowCount starts at 1 and is reset for each application. vdsRowCount1
            ' holds the site count and is used only as the loop bound.
            vdsRowCount = 1
            vdsRowCount1 = serverMgr.Sites.Count

            For siteRowCount = 0 To vdsRowCount1 - 1 Step 1
                Dim siteData As Site = serverMgr.Sites(siteRowCount)
                websiteID = siteData.Id
                websiteName = siteData.Name
                If selectedWebsiteID = websiteID Then
                    If database.OpenConnection(webConnection, _mdbPath) Then
                        For Each vectionRow As Application In siteData.Applications
                            virCountInWebsite = vectionRow.VirtualDirectories.Count - 1
                            vdsRowCount = 1
                            For Each virRow As VirtualDirectory In vectionRow.VirtualDirectories
                                virtualPath = virRow.Path
                                If virtualPath <> "/" Then
                                    virtualPath = Mid(virtualPath, InStrRev(virtualPath, "/", -1, CompareMethod.Binary) + 1)
                                    Dim virtuallPath As String = siteData.Name & virRow.Path
                                    ' The path is built as elsewhere. For site "Shop", application
                                    ' "/api" and directory "/docs", the configuration is read at
                                    ' "Shop/api/docs".
                                    configObj = serverMgr.GetWebConfiguration(siteData.Name & vectionRow.Path.TrimEnd("/"c) & virRow.Path)
                                    sectionColl = configObj.GetSection("system.webServer/handlers")
                                    info = New dataCollector(sectionColl, _serverName, websiteName, websiteID, True, virtuallPath, virtualPath, False, False, False, False)
                                    ' The handler-mapping rows for this path are written through
                                    ' the shared connection. The method name is resolved only at
                                    ' run time, since info is declared As Object.
                                    info.getHandlerMappingProperties(webConnection)
                                    ' For an application with the root plus two directories,
                                    ' virCountInWebsite is 2, so the reports read 50 and 100.
                                    processStatusUpdater.OnProcessStatusUpdate("Processing '" & virtualPath & "'", CInt((vdsRowCount / virCountInWebsite) * 100))
                                    vdsRowCount = vdsRowCount + 1
                                    info = Nothing
                                End If
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        IscancelVirCollection = True
                                        database.CloseConnection(webConnection)
                                        Return
                                    End If
                                End If
                            Next

                            If processStatusUpdater.IsCancelRequested Then
                                processStatusUpdater.CancelProcess()
                                If isCanceled Then
                                    IscancelVirCollection = True
                                    database.CloseConnection(webConnection)
                                    Return
                                End If
                            End If

                        Next
                        database.CloseConnection(webConnection)
                    End If

                    Exit For
                End If
            Next
        Catch ex As Exception
            ' A failure stops the whole site's collection. Directories already written remain in
            ' the database, while the rest are not processed.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirHandlerMappingData", ex.Message)
            database.CloseConnection(webConnection)
        Finally
            ' In this collector the references are dropped before disposing. Dispose still runs on
            ' every exit from the Try, including the cancel Returns.
            configObj = Nothing
            sectionColl = Nothing
            database = Nothing
            ' Dispose releases the ServerManager's resources. It is reached only when OpenRemote
            ' succeeded, since that call is outside the Try.
            serverMgr.Dispose()
            serverMgr = Nothing
        End Try
    End Sub

End Class

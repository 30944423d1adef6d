Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.UI

Imports Pelvera.ARKIIS.Common

Imports Microsoft.Web.Administration

Partial Public Class Common
    Implements Pelvera.ARKIIS.Common.ISchedule, Pelvera.ARKIIS.Common.ICustomReports, IDisposable

    'Query started for vir directory level
#Region "VirtulDirectory Queries"

#Region "Compilation"

    '#######################################################################################################################
    Private Sub CollectVirDirCompilationData(ByVal selectedWebsiteID As String)
        ' Walks one site on the remote server and writes its compilation settings to the report
        ' database. Only the site whose Id equals selectedWebsiteID is read. If no site matches,
        ' nothing is written. _IsApplicationLevel chooses between a walk over applications and a
        ' walk over virtual directories.
        Dim serverMgr As ServerManager = Nothing
        ' Holds the Configuration for the path being read. It is replaced for every item and only
        ' released in Finally, after the last read.
        Dim config As Configuration = Nothing
        Dim webSiteCnt As Integer
        ' Directory-mode progress counter. It is reset to 1 for each application and only moves
        ' after a successful read, so the first stored directory reports 1 / dirCount.
        Dim virNo As Integer
        Dim dbControl As DataBase
        ' Application-mode progress counter. Unlike virNo it is set once here and never reset,
        ' which fits the single loop over the site's applications.
        Dim index As Integer
        Dim iCnt As Integer
        Dim compilationSection As ConfigurationSection = Nothing
        Dim webSiteIndex As Integer
        ' This is typed Object, so the getCompilationProperties call below is bound at run time. A
        ' method the collector lacks raises an exception at that call, and the per-item Catch logs
        ' it.
        Dim collector As Object = Nothing
        Dim webSiteID As String = String.Empty
        Dim webSiteName As String = String.Empty
        ' This connection handle is given to OpenConnection and then to every collector call and
        ' each CloseConnection. One handle serves the whole walk.
        Dim MdbReader As Object

        MdbReader = Nothing
        dbControl = Nothing
        ' OpenRemote creates the ServerManager, so every read below goes to _serverName and not to
        ' the local machine.
        serverMgr = ServerManager.OpenRemote(_serverName)
        ' Both objects are created before the Try, so an exception from OpenRemote is not logged
        ' here and does not run the Finally. It reaches the caller directly.
        dbControl = New DataBase

        Try
            virNo = 1
            index = 1
            ' The count is read once, and the loop addresses sites by position from 0 to Count -
            ' 1. A server with no sites skips the loop, and nothing is written.
            webSiteCnt = serverMgr.Sites.Count

            For webSiteIndex = 0 To webSiteCnt - 1
                Dim webSite As Site = serverMgr.Sites(webSiteIndex)

                webSiteID = webSite.Id
                webSiteName = webSite.Name
                ' webSite.Id is stored in a String, so the match is plain text equality: Id 3
                ' becomes "3" and matches only "3", not "03".
                If selectedWebsiteID = webSiteID Then

                    ' If the report database does not open, the selected site is still taken as
                    ' handled and the method returns without collecting.
                    If dbControl.OpenConnection(MdbReader, _mdbPath) = True Then
                        ' True walks the site's application list. False walks the virtual
                        ' directories of every application, the root application included, so the
                        ' two modes record different entries.
                        If _IsApplicationLevel = True Then
                            For Each app As Microsoft.Web.Administration.Application In webSite.Applications
                                ' This is the number of applications without the root, which is
                                ' skipped below, so with 5 applications the last update reports
                                ' 4 / 4 * 100 = 100.
                                iCnt = webSite.Applications.Count - 1
                                Dim strPath As String
                                strPath = app.Path
                                ' The site root "/" is never collected here.
                                If strPath <> "/" Then
                                    ' Keeps only the last path segment as the display name, e.g.
                                    ' "/shop/api" gives "api".
                                    strPath = Mid(strPath, InStrRev(strPath, "/") + 1)
                                    Dim strConfigPath As String
                                    ' The configuration path is the site name followed by the full
                                    ' application path, e.g. "Site1" + "/shop" gives "Site1/shop".
                                    strConfigPath = webSite.Name + app.Path
                                    ' This call sits outside the per-item Try. A failure to get
                                    ' the configuration for one path goes to the outer Catch and
                                    ' stops the whole site rather than skipping that path.
                                    config = serverMgr.GetWebConfiguration(strConfigPath)
                                    ' A section that cannot be read or collected is logged and
                                    ' skipped. The walk goes on with the next path and index does
                                    ' not advance.
                                    Try
                                        compilationSection = config.GetSection("system.web/compilation")
                                        ' The sixth argument is the full configuration path and
                                        ' the seventh the short display name, e.g. "Site1/shop"
                                        ' and "shop".
                                        collector = New Pelvera.ARKIIS.Reporting.dataCollector(compilationSection, _serverName, _
                                                             webSiteName, webSiteID, False, strConfigPath, strPath, True, False, True, False)
                                        collector.getCompilationProperties(MdbReader)


                                        ' "/" is floating-point division in VB, so the percentage
                                        ' is not truncated before it is multiplied by 100.
                                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & strPath & "'", (index / iCnt) * 100)
                                        index = index + 1
                                        collector = Nothing

                                    Catch ex As Exception
                                        ' GetCurrentMethod().Name yields this method's own name,
                                        ' so per-item failures are logged under "Common", while
                                        ' whole-run failures in the outer Catch use "WebSites".
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
                                        compilationSection = Nothing
                                    End Try
                                End If
                                ' Cancellation is checked after every item, skipped root included.
                                ' The run stops only if isCanceled is true once CancelProcess
                                ' returns; otherwise the walk continues.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled = True Then
                                        ' Tells the caller that the run stopped early.
                                        IscancelVirCollection = True
                                        ' The connection is closed here before leaving, because
                                        ' the Finally block only disposes the ServerManager and
                                        ' clears references.
                                        dbControl.CloseConnection(MdbReader)
                                        Exit Sub
                                    End If
                                End If
                            Next
                        Else
                            For Each app As Microsoft.Web.Administration.Application In webSite.Applications
                                ' The minus one matches the "/" entry skipped below. When an
                                ' application has only that entry, nothing is divided by the zero.
                                Dim dirCount As Integer = app.VirtualDirectories.Count - 1
                                ' Progress restarts for each application. With two applications of
                                ' three directories each, root included, the updates run 50, 100,
                                ' then 50, 100 again.
                                virNo = 1
                                For Each dir As VirtualDirectory In app.VirtualDirectories
                                    Dim strPath As String
                                    strPath = dir.Path
                                    If strPath <> "/" Then
                                        ' A directory path such as "/img" makes InStrRev return 1,
                                        ' so Mid starts at position 2 and yields "img".
                                        strPath = Mid(strPath, InStrRev(strPath, "/") + 1)
                                        Dim strConfigPath As String
                                        ' The collector receives this path, which joins the site
                                        ' name and the directory path only, while the read below
                                        ' also includes the application path. For application
                                        ' "/shop" and directory "/img" in Site1, the collector
                                        ' gets "Site1/img" but the configuration is read from
                                        ' "Site1/shop/img".
                                        strConfigPath = webSite.Name + dir.Path
                                        ' TrimEnd drops the trailing slash, so the root
                                        ' application "/" adds nothing: "Site1" + "" + "/img"
                                        ' gives "Site1/img", not "Site1//img". This call also sits
                                        ' outside the inner Try.
                                        config = serverMgr.GetWebConfiguration(webSite.Name + app.Path.TrimEnd("/"c) + dir.Path)
                                        Try
                                            compilationSection = config.GetSection("system.web/compilation")

                                            ' These arguments differ from the application branch
                                            ' in the fifth argument (True here) and the tenth
                                            ' (False here).
                                            collector = New Pelvera.ARKIIS.Reporting.dataCollector(compilationSection, _serverName, _
                                                                 webSiteName, webSiteID, True, strConfigPath, strPath, True, False, False, False)
                                            collector.getCompilationProperties(MdbReader)


                                            ' With two directories besides the root, the first
                                            ' stored one reports 1 / 2 * 100 = 50 and the second
                                            ' 100.
                                            processStatusUpdater.OnProcessStatusUpdate("Processing '" & strPath & "'", (virNo / dirCount) * 100)
                                            virNo = virNo + 1
                                            collector = Nothing

                                        Catch ex As Exception
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
                                            compilationSection = Nothing
                                        End Try
                                    End If
                                    If processStatusUpdater.IsCancelRequested Then
                                        processStatusUpdater.CancelProcess()
                                        If isCanceled = True Then
                                            IscancelVirCollection = True
                                            dbControl.CloseConnection(MdbReader)
                                            Exit Sub
                                        End If
                                    End If

                                Next
                                ' Checked again after each application's directories, so a cancel
                                ' request is also honoured between applications.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled = True Then
                                        IscancelVirCollection = True
                                        dbControl.CloseConnection(MdbReader)
                                        Exit Sub
                                    End If
                                End If
                            Next
                        End If
                        ' Reached only when the walk completes without cancellation.
                        dbControl.CloseConnection(MdbReader)
                    End If

                    ' Site ids are unique, so the remaining sites are not examined.
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            ' Any failure outside the per-item Try lands here. It is logged and the open
            ' connection is closed.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirCompilationData", ex.Message)
            ' This close runs even when the failure happened before OpenConnection was reached, in
            ' which case MdbReader is still Nothing.
            dbControl.CloseConnection(MdbReader)
        Finally
            ' The references are cleared and the ServerManager disposed here; the database
            ' connection is not closed in this block.
            config = Nothing
            compilationSection = Nothing
            ' Dispose runs on every exit from the Try, each Exit Sub above included, so the remote
            ' ServerManager is released once per call.
            serverMgr.Dispose()
            serverMgr = Nothing
            dbControl = Nothing
        End Try

    End Sub


#End Region

#Region "Globalization"

    '#######################################################################################################################
    Private Sub CollectVirDirGlobalizationData(ByVal selectedWebsiteID As String)
        ' Same walk as CollectVirDirCompilationData, with the same site matching, skipping,
        ' progress and cancellation rules. It reads system.web/globalization and hands it to
        ' getGlobalizationProperties.
        Dim serverMgr As ServerManager = Nothing
        Dim config As Configuration = Nothing
        Dim webSiteCnt As Integer
        Dim virNo As Integer
        Dim dbControl As DataBase
        Dim index As Integer
        Dim iCnt As Integer
        Dim globalizationSection As ConfigurationSection = Nothing
        Dim webSiteIndex As Integer
        Dim collector As Object = Nothing
        Dim webSiteID As String = String.Empty
        Dim webSiteName As String = String.Empty
        Dim MdbReader As Object

        MdbReader = Nothing
        dbControl = Nothing
        serverMgr = ServerManager.OpenRemote(_serverName)
        dbControl = New DataBase

        Try
            virNo = 1
            index = 1
            webSiteCnt = serverMgr.Sites.Count

            For webSiteIndex = 0 To webSiteCnt - 1
                Dim webSite As Site = serverMgr.Sites(webSiteIndex)

                webSiteID = webSite.Id
                webSiteName = webSite.Name
                ' The first site whose Id text equals selectedWebsiteID is the only one read.
                ' After it the method returns, whether or not the connection opened.
                If selectedWebsiteID = webSiteID Then

                    If dbControl.OpenConnection(MdbReader, _mdbPath) = True Then
                        If _IsApplicationLevel = True Then
                            For Each app As Microsoft.Web.Administration.Application In webSite.Applications
                                ' This is recomputed on every pass but always has the same value,
                                ' the application count less the skipped root. With 3
                                ' applications, the two non-root ones report 50 and 100.
                                iCnt = webSite.Applications.Count - 1
                                Dim strPath As String
                                strPath = app.Path
                                If strPath <> "/" Then
                                    strPath = Mid(strPath, InStrRev(strPath, "/") + 1)
                                    Dim strConfigPath As String
                                    strConfigPath = webSite.Name + app.Path
                                    ' A failure here, outside the inner Try, ends the walk through
                                    ' the outer Catch instead of skipping one application.
                                    config = serverMgr.GetWebConfiguration(strConfigPath)
                                    Try
                                        globalizationSection = config.GetSection("system.web/globalization")
                                        collector = New Pelvera.ARKIIS.Reporting.dataCollector(globalizationSection, _serverName, _
                                                             webSiteName, webSiteID, False, strConfigPath, strPath, True, False, True, False)
                                        ' getGlobalizationProperties receives the open connection
                                        ' and does the storing. This method only chooses the paths
                                        ' and the constructor arguments.
                                        collector.getGlobalizationProperties(MdbReader)


                                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & strPath & "'", (index / iCnt) * 100)
                                        index = index + 1
                                        collector = Nothing

                                    Catch ex As Exception
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
                                        globalizationSection = Nothing
                                    End Try
                                End If
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled = True Then
                                        IscancelVirCollection = True
                                        dbControl.CloseConnection(MdbReader)
                                        ' Exit Sub still passes through the Finally below, so the
                                        ' ServerManager is disposed after this connection close.
                                        Exit Sub
                                    End If
                                End If
                            Next
                        Else
                            For Each app As Microsoft.Web.Administration.Application In webSite.Applications
                                ' The minus one matches the "/" entry skipped below.
                                Dim dirCount As Integer = app.VirtualDirectories.Count - 1
                                virNo = 1
                                For Each dir As VirtualDirectory In app.VirtualDirectories
                                    Dim strPath As String
                                    strPath = dir.Path
                                    If strPath <> "/" Then
                                        strPath = Mid(strPath, InStrRev(strPath, "/") + 1)
                                        Dim strConfigPath As String
                                        strConfigPath = webSite.Name + dir.Path
                                        ' The configuration comes from the full nested path, while
                                        ' strConfigPath on the line above leaves out the
                                        ' application part.
                                        config = serverMgr.GetWebConfiguration(webSite.Name + app.Path.TrimEnd("/"c) + dir.Path)
                                        Try
                                            globalizationSection = config.GetSection("system.web/globalization")

                                            collector = New Pelvera.ARKIIS.Reporting.dataCollector(globalizationSection, _serverName, _
                                                                 webSiteName, webSiteID, True, strConfigPath, strPath, True, False, False, False)
                                            collector.getGlobalizationProperties(MdbReader)


                                            ' virNo counts only directories stored without error,
                                            ' so a failed read leaves a gap. With dirCount 3 and
                                            ' the second directory failing, the updates are 33.3
                                            ' and 66.7 and never 100.
                                            processStatusUpdater.OnProcessStatusUpdate("Processing '" & strPath & "'", (virNo / dirCount) * 100)
                                            virNo = virNo + 1
                                            collector = Nothing

                                        Catch ex As Exception
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
                                            globalizationSection = Nothing
                                        End Try
                                    End If
                                    If processStatusUpdater.IsCancelRequested Then
                                        processStatusUpdater.CancelProcess()
                                        If isCanceled = True Then
                                            IscancelVirCollection = True
                                            dbControl.CloseConnection(MdbReader)
                                            Exit Sub
                                        End If
                                    End If

                                Next
                                ' Checked again after each application's directories, so a cancel
                                ' request is also honoured between applications.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled = True Then
                                        IscancelVirCollection = True
                                        ' This exit between applications closes the connection
                                        ' itself, because the Finally below does not.
                                        dbControl.CloseConnection(MdbReader)
                                        Exit Sub
                                    End If
                                End If
                            Next
                        End If
                        dbControl.CloseConnection(MdbReader)
                    End If

                    ' Site ids are unique, so the remaining sites are not examined.
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            ' Errors that escape the per-item handling, such as a failed GetWebConfiguration call,
            ' are logged under "WebSites" with this method's name written out.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirGlobalizationData", ex.Message)
            dbControl.CloseConnection(MdbReader)
        Finally
            config = Nothing
            globalizationSection = Nothing
            serverMgr.Dispose()
            serverMgr = Nothing
            dbControl = Nothing
        End Try

    End Sub


#End Region

#Region "Profile"

    '#######################################################################################################################
    Private Sub CollectVirDirProfileData(ByVal selectedWebsiteID As String)
        ' Same walk as CollectVirDirCompilationData, with the same site matching, skipping,
        ' progress and cancellation rules. It reads system.web/profile and hands it to
        ' getProfileProperties.
        Dim serverMgr As ServerManager = Nothing
        Dim config As Configuration = Nothing
        Dim webSiteCnt As Integer
        Dim virNo As Integer
        Dim dbControl As DataBase
        Dim index As Integer
        Dim iCnt As Integer
        Dim profileSection As ConfigurationSection = Nothing
        Dim webSiteIndex As Integer
        Dim collector As Object = Nothing
        Dim webSiteID As String = String.Empty
        Dim webSiteName As String = String.Empty
        Dim MdbReader As Object

        MdbReader = Nothing
        dbControl = Nothing
        serverMgr = ServerManager.OpenRemote(_serverName)
        dbControl = New DataBase

        Try
            virNo = 1
            index = 1
            webSiteCnt = serverMgr.Sites.Count

            ' The loop runs until a match. With no matching Id it finishes, the Finally runs, and
            ' nothing is written or reported.
            For webSiteIndex = 0 To webSiteCnt - 1

                Dim webSite As Site = serverMgr.Sites(webSiteIndex)

                webSiteID = webSite.Id
                webSiteName = webSite.Name
                If selectedWebsiteID = webSiteID Then

                    ' The connection is only opened once the matching site is found, so a server
                    ' without that site never touches the report database.
                    If dbControl.OpenConnection(MdbReader, _mdbPath) = True Then
                        If _IsApplicationLevel = True Then
                            For Each app As Microsoft.Web.Administration.Application In webSite.Applications
                                ' With only the root application, this is 0, but the root is
                                ' skipped before any division, so no update is sent.
                                iCnt = webSite.Applications.Count - 1
                                Dim strPath As String
                                strPath = app.Path
                                If strPath <> "/" Then
                                    strPath = Mid(strPath, InStrRev(strPath, "/") + 1)
                                    Dim strConfigPath As String
                                    strConfigPath = webSite.Name + app.Path
                                    config = serverMgr.GetWebConfiguration(strConfigPath)
                                    Try
                                        ' system.web/profile is read for each non-root application
                                        ' path in turn, using the Configuration just fetched for
                                        ' that path.
                                        profileSection = config.GetSection("system.web/profile")
                                        collector = New Pelvera.ARKIIS.Reporting.dataCollector(profileSection, _serverName, _
                                                             webSiteName, webSiteID, False, strConfigPath, strPath, True, False, True, False)
                                        ' This call is bound at run time because collector is
                                        ' typed Object. A failure inside it is caught below, and
                                        ' the walk moves on.
                                        collector.getProfileProperties(MdbReader)


                                        ' index keeps counting across all of the site's
                                        ' applications, so the last successful one reports 100
                                        ' only when no earlier read failed.
                                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & strPath & "'", (index / iCnt) * 100)
                                        index = index + 1
                                        collector = Nothing

                                    Catch ex As Exception
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
                                        profileSection = Nothing
                                    End Try
                                End If
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled = True Then
                                        IscancelVirCollection = True
                                        dbControl.CloseConnection(MdbReader)
                                        Exit Sub
                                    End If
                                End If
                            Next
                        Else
                            For Each app As Microsoft.Web.Administration.Application In webSite.Applications
                                ' The minus one matches the "/" entry skipped below.
                                Dim dirCount As Integer = app.VirtualDirectories.Count - 1
                                ' Because this reset happens per application, the progress bar
                                ' restarts from a low value at each new application in directory
                                ' mode.
                                virNo = 1
                                For Each dir As VirtualDirectory In app.VirtualDirectories
                                    Dim strPath As String
                                    strPath = dir.Path
                                    If strPath <> "/" Then
                                        strPath = Mid(strPath, InStrRev(strPath, "/") + 1)
                                        Dim strConfigPath As String
                                        strConfigPath = webSite.Name + dir.Path
                                        config = serverMgr.GetWebConfiguration(webSite.Name + app.Path.TrimEnd("/"c) + dir.Path)
                                        Try
                                            profileSection = config.GetSection("system.web/profile")

                                            ' Passing True as the fifth argument and False as the
                                            ' tenth marks this as a directory-level record,
                                            ' matching the other directory walks in this file.
                                            collector = New Pelvera.ARKIIS.Reporting.dataCollector(profileSection, _serverName, _
                                                                 webSiteName, webSiteID, True, strConfigPath, strPath, True, False, False, False)
                                            collector.getProfileProperties(MdbReader)


                                            ' virNo / dirCount is floating-point division. For
                                            ' example, 2 / 3 * 100 gives about 66.7, not 0.
                                            processStatusUpdater.OnProcessStatusUpdate("Processing '" & strPath & "'", (virNo / dirCount) * 100)
                                            virNo = virNo + 1
                                            collector = Nothing

                                        Catch ex As Exception
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
                                            profileSection = Nothing
                                        End Try
                                    End If
                                    If processStatusUpdater.IsCancelRequested Then
                                        processStatusUpdater.CancelProcess()
                                        If isCanceled = True Then
                                            ' This flag is set before the connection is closed and
                                            ' the method left, so the caller can tell a cancelled
                                            ' run from a completed one.
                                            IscancelVirCollection = True
                                            dbControl.CloseConnection(MdbReader)
                                            Exit Sub
                                        End If
                                    End If
                                Next
                                ' Checked again after each application's directories, so a cancel
                                ' request is also honoured between applications.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled = True Then
                                        IscancelVirCollection = True
                                        dbControl.CloseConnection(MdbReader)
                                        ' Leaving here closes the connection first, because the
                                        ' Finally only disposes the remote manager and clears
                                        ' references.
                                        Exit Sub
                                    End If
                                End If
                            Next
                        End If
                        dbControl.CloseConnection(MdbReader)
                    End If

                    ' Site ids are unique, so the remaining sites are not examined.
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirProfileData", ex.Message)
            ' Closing here covers failures that arrive after the connection opened, since no later
            ' block closes it.
            dbControl.CloseConnection(MdbReader)
        Finally
            config = Nothing
            profileSection = Nothing
            ' Every path through the Try, the cancellation exits included, reaches this Dispose,
            ' so the remote ServerManager is released at the end of each call.
            serverMgr.Dispose()
            serverMgr = Nothing
            dbControl = Nothing
        End Try

    End Sub


#End Region 'Profile


#End Region 'VirtulDirectory Queries

End Class 'Common

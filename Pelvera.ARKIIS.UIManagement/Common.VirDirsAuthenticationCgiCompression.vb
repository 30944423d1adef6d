Imports System.Resources
Imports System.IO
Imports System.Data.OleDb
Imports System.Management
Imports Microsoft.Win32
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Application.Logging
Imports Microsoft.Web.Administration
Imports Pelvera.ARKIIS.Reporting
Imports Pelvera.ARKIIS.Common
Imports System.Reflection
Imports Pelvera.Compatibility.Collections.Generic
Imports System.Windows.Forms


Partial Public Class Common
    Implements ISchedule, ICustomReports, IDisposable

    '''''''''''''''''''''''''' Authentication information collector'''''''''''''''''''''''
    Private Sub CollectVirDirAuthenticationData(ByVal selectedWebsiteID As String)
        ' The locals serve both branches below. If _IsApplicationLevel is True, the method records
        ' one entry per non-root application of the selected site; otherwise it records one entry
        ' per non-root virtual directory inside each of that site's applications.
        Dim oServerMgr As ServerManager = Nothing
        Dim Config As Configuration = Nothing
        Dim mycount As Integer
        Dim mobjdataCollector As Object = Nothing
        ' objDBCommon opens the single connection, oDBConnection, which every dataCollector in the
        ' run receives and writes through, and it closes that connection again on each way out of
        ' the walk.
        Dim objDBCommon As DataBase = Nothing
        Dim k As Integer
        Dim WebsiteCount As Integer
        Dim j As Integer
        Dim mySiteName As String = String.Empty
        Dim mySiteId As String = String.Empty
        Dim oDBConnection As Object = Nothing
        Dim mycount2 As Integer
        Dim objSite As Site
        Dim objApplication As Microsoft.Web.Administration.Application
        Dim objVirtualdir As VirtualDirectory
        Dim VDirPhyPath As String
        Dim SiteNewName As String

        ' Opened outside the Try, so a failure to reach the remote server goes to the caller
        ' instead of the error log.
        oServerMgr = ServerManager.OpenRemote(Me._serverName)
        objDBCommon = New DataBase
        Try

            ' Both counters start at 1, so the first processed entry already reports a nonzero
            ' share and the last one reaches 100 when nothing is skipped.
            Dim vdirCount As Integer = 1
            mycount = 1
            ' The site count is read once, and sites are visited by position from 0 to Count - 1.
            WebsiteCount = oServerMgr.Sites.Count
            For j = 0 To WebsiteCount - 1
                objSite = oServerMgr.Sites(j)
                mySiteName = objSite.Name
                ' Id is numeric and becomes decimal text when assigned here, so selectedWebsiteID
                ' must match that text exactly. Site 1 matches "1" but not "01".
                mySiteId = objSite.Id
                ' Only the matching site is processed, and the Exit Sub after it stops the scan of
                ' the remaining sites.
                If selectedWebsiteID = mySiteId Then

                    ' If the database cannot be opened, nothing is collected and the method
                    ' returns without logging anything.
                    If objDBCommon.OpenConnection(oDBConnection, _mdbPath) Then
                        ' _IsApplicationLevel chooses the granularity of the whole run, and both
                        ' branches share the same cancel handling and connection closing.
                        If _IsApplicationLevel Then
                            For Each objApplication In objSite.Applications
                                ' This is recomputed on every pass, but the value never changes
                                ' within the site. It is only the divisor for the percentage
                                ' reported below.
                                mycount2 = objSite.Applications.Count - 1
                                VDirPhyPath = objApplication.Path
                                ' The root path "/" is skipped, so the site's own settings are
                                ' never recorded here.
                                If VDirPhyPath <> "/" Then
                                    ' Keeps only the last path segment for display and storage,
                                    ' e.g. "/shop/admin" becomes "admin".
                                    VDirPhyPath = Mid(VDirPhyPath, InStrRev(VDirPhyPath, "/") + 1)
                                    ' The configuration path joins the site name and the path,
                                    ' e.g. "Default Web Site" and "/shop" give "Default Web
                                    ' Site/shop".
                                    SiteNewName = objSite.Name & objApplication.Path
                                    ' The configuration object is built from the joined site path,
                                    ' not from VDirPhyPath. The shortened name is only for display
                                    ' and storage, so two applications ending in the same segment
                                    ' still read different configurations.
                                    Config = oServerMgr.GetWebConfiguration(SiteNewName)
                                    ' mobjdataCollector is typed Object, so this call and the one
                                    ' below are bound at run time, and a wrong member name fails
                                    ' only when it is reached.
                                    mobjdataCollector = New dataCollector(_serverName, mySiteName, mySiteId, False, SiteNewName, VDirPhyPath, False, True, False)
                                    ' There is no inner Try here, so one failing application ends
                                    ' the whole collection in the outer Catch, unlike the CGI and
                                    ' compression collectors.
                                    mobjdataCollector.getAuthenticationProperties(Config, oDBConnection)
                                    ' mycount counts only processed applications, and mycount2
                                    ' leaves out the root. With 4 applications, one of them the
                                    ' root, the reports read 33, 67 and 100. CInt rounds halves to
                                    ' even, so 2.5 becomes 2.
                                    processStatusUpdater.OnProcessStatusUpdate("Processing '" & VDirPhyPath & "'", CInt(mycount / mycount2 * 100))
                                    ' mycount advances only after the collector call returns. A
                                    ' failure there leaves through the outer Catch, so no progress
                                    ' is reported for that application.
                                    mycount = mycount + 1
                                    ' A new collector is built for every path, so dropping the
                                    ' reference here keeps no collector state from passing to the
                                    ' next entry.
                                    mobjdataCollector = Nothing
                                End If
                                ' Checked after every application, including the skipped root, so
                                ' a cancel takes effect before the next remote read.
                                If processStatusUpdater.IsCancelRequested Then
                                    ' CancelProcess runs first, and the walk stops only if
                                    ' isCanceled is True afterwards. Otherwise the loop goes on to
                                    ' the next application as if no cancel had been asked.
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled = True Then
                                        ' IscancelVirCollection is class-level state. It is set
                                        ' here and not cleared anywhere in this method.
                                        IscancelVirCollection = True
                                        ' The Finally block does not close the database
                                        ' connection, so each early exit closes it itself before
                                        ' leaving.
                                        objDBCommon.CloseConnection(oDBConnection)
                                        Exit Sub
                                    End If
                                End If
                            Next
                        Else
                            ' Every application is visited in this branch, including the root
                            ' application, because only the virtual directory paths are compared
                            ' with "/".
                            For Each objApplication In objSite.Applications
                                ' k is the entry count less one, leaving room for the "/" entry.
                                ' With entries "/", "/a" and "/b" in an application, k = 2 and the
                                ' reports read 50 then 100.
                                k = objApplication.VirtualDirectories.Count - 1
                                vdirCount = 1
                                For Each objVirtualdir In objApplication.VirtualDirectories

                                    ' Virtual directory paths are relative to their application,
                                    ' so each application's own root directory is "/" and is
                                    ' skipped below.
                                    VDirPhyPath = objVirtualdir.Path
                                    If VDirPhyPath <> "/" Then
                                        VDirPhyPath = Mid(VDirPhyPath, InStrRev(VDirPhyPath, "/") + 1)
                                        ' SiteNewName joins only the site name and the virtual
                                        ' directory path. With site "Default Web Site",
                                        ' application "/shop" and directory "/img", the collector
                                        ' is given "Default Web Site/img", while the lookup below
                                        ' reads "Default Web Site/shop/img".
                                        SiteNewName = objSite.Name & objVirtualdir.Path
                                        ' TrimEnd drops the trailing slash of the application
                                        ' path, so the root application "/" adds nothing to the
                                        ' path. Directory "/img" under it gives "Default Web
                                        ' Site/img" rather than "Default Web Site//img".
                                        Config = oServerMgr.GetWebConfiguration(objSite.Name & objApplication.Path.TrimEnd("/"c) & objVirtualdir.Path)
                                        ' The flag arguments differ from the application branch.
                                        ' Here the fourth is True and the eighth False, where the
                                        ' branch above passes False and True.
                                        mobjdataCollector = New dataCollector(_serverName, mySiteName, mySiteId, True, SiteNewName, VDirPhyPath, False, False, False)
                                        mobjdataCollector.getAuthenticationProperties(Config, oDBConnection)
                                        ' vdirCount is reset per application, as k is taken from
                                        ' the current one.
                                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & VDirPhyPath & "'", CInt(vdirCount / k * 100))
                                        vdirCount = vdirCount + 1
                                        mobjdataCollector = Nothing
                                    End If

                                    If processStatusUpdater.IsCancelRequested Then
                                        processStatusUpdater.CancelProcess()
                                        If isCanceled = True Then
                                            IscancelVirCollection = True
                                            objDBCommon.CloseConnection(oDBConnection)
                                            Exit Sub
                                        End If
                                    End If
                                Next
                                ' Repeats the cancel check after each application, which also
                                ' covers applications whose inner loop had no entries.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled = True Then
                                        IscancelVirCollection = True
                                        objDBCommon.CloseConnection(oDBConnection)
                                        Exit Sub
                                    End If
                                End If
                            Next
                        End If
                        ' This is reached only when the walk ends without a cancel, so the
                        ' connection is closed once on the normal path.
                        objDBCommon.CloseConnection(oDBConnection)
                    End If
                    ' The method returns after the matching site even if the connection could not
                    ' be opened. If no site matches, the loop simply ends and nothing is written.
                    Exit Sub
                End If

            Next

        Catch ex As Exception
            ' Any failure not caught inside the loops lands here. The connection is closed and the
            ' method returns normally, so the caller is not told that the run failed.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirAuthenticationData", ex.Message)
            ' objDBCommon is created before the Try, so it is set here even when the failure came
            ' early.
            objDBCommon.CloseConnection(oDBConnection)
        Finally
            Config = Nothing
            ' OpenRemote succeeded before the Try was entered, so oServerMgr is always set here.
            ' Finally also runs on each Exit Sub inside the Try, so the server connection is
            ' released on every way out.
            oServerMgr.Dispose()
            oServerMgr = Nothing
            objDBCommon = Nothing
        End Try
    End Sub


    ''' <summary>
    ''' Same walk as CollectVirDirAuthenticationData, reading the system.webServer/cgi section for
    ''' each application or virtual directory.
    ''' </summary>
    Private Sub CollectVirDirCGIData(ByVal selectedWebsiteID As String)
        ' The locals match the authentication collector, plus oConfigSection, because this method
        ' reads one section itself and hands only that section to the collector.
        Dim oServerMgr As ServerManager = Nothing
        Dim Config As Configuration = Nothing
        Dim mycount As Integer
        Dim oConfigSection As ConfigurationSection = Nothing
        Dim mobjdataCollector As Object = Nothing
        Dim objDBCommon As DataBase = Nothing
        Dim k As Integer
        Dim WebsiteCount As Integer
        Dim j As Integer
        Dim mycount2 As Integer
        Dim mySiteName As String = String.Empty
        Dim mySiteId As String = String.Empty
        Dim oDBConnection As Object = Nothing

        Dim objSite As Site
        Dim objApplication As Microsoft.Web.Administration.Application
        Dim objVirtualdir As VirtualDirectory
        Dim VDirPhyPath As String
        Dim SiteNewName As String

        ' As in the authentication collector, a failure to open the remote server happens before
        ' the Try and goes to the caller.
        oServerMgr = ServerManager.OpenRemote(Me._serverName)
        objDBCommon = New DataBase
        Try
            Dim vdirCount As Integer = 1
            mycount = 1
            WebsiteCount = oServerMgr.Sites.Count
            For j = 0 To WebsiteCount - 1
                ' Sites.Item(j) is the same positional lookup as Sites(j) in the authentication
                ' collector.
                objSite = oServerMgr.Sites.Item(j)
                mySiteId = objSite.Id
                mySiteName = objSite.Name


                If selectedWebsiteID = mySiteId Then

                    If objDBCommon.OpenConnection(oDBConnection, _mdbPath) Then
                        If _IsApplicationLevel Then
                            For Each objApplication In objSite.Applications
                                ' This divisor excludes the root application. With four
                                ' applications, one of them "/", it is 3.
                                mycount2 = objSite.Applications.Count - 1

                                VDirPhyPath = objApplication.Path
                                If VDirPhyPath <> "/" Then
                                    VDirPhyPath = Mid(VDirPhyPath, InStrRev(VDirPhyPath, "/") + 1)
                                    SiteNewName = objSite.Name & objApplication.Path

                                    ' GetWebConfiguration sits outside the inner Try, so a failure
                                    ' here still reaches the outer Catch and ends the whole run.
                                    ' Only failures from GetSection onward skip just one path.
                                    Config = oServerMgr.GetWebConfiguration(SiteNewName)
                                    ' A failure on one path is logged and the loop moves on to the
                                    ' next. The progress counter advances only on success, so
                                    ' skipped paths also lower the reported percentage.
                                    Try
                                        ' Only this one section object is passed on, so the
                                        ' collector sees nothing else of the path's configuration.
                                        oConfigSection = Config.GetSection("system.webServer/cgi")
                                        ' In this branch the fourth argument is False and the
                                        ' tenth True. The virtual directory branch below passes
                                        ' True and False.
                                        mobjdataCollector = New dataCollector(oConfigSection, _serverName, mySiteName, mySiteId, False, SiteNewName, VDirPhyPath, False, False, True, False)
                                        mobjdataCollector.getCGIProperties(oDBConnection)
                                        ' With mycount2 = 3, if the second of three non-root
                                        ' applications fails, the reports read 33 and then 67, and
                                        ' no report reaches 100.
                                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & VDirPhyPath & "'", CInt(mycount / mycount2 * 100))
                                        mycount = mycount + 1
                                        mobjdataCollector = Nothing
                                    Catch ex As Exception
                                        ' GetCurrentMethod().Name gives this method's own name, so
                                        ' per-path failures are logged under "Common" with that
                                        ' name, while the outer Catch logs under "WebSites".
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
                                        oConfigSection = Nothing
                                    End Try
                                End If
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled = True Then
                                        IscancelVirCollection = True
                                        objDBCommon.CloseConnection(oDBConnection)
                                        Exit Sub
                                    End If
                                End If
                            Next

                        Else
                            For Each objApplication In objSite.Applications
                                ' As in the authentication collector, k leaves out the
                                ' application's "/" entry and is taken afresh for each
                                ' application.
                                k = objApplication.VirtualDirectories.Count - 1
                                vdirCount = 1
                                For Each objVirtualdir In objApplication.VirtualDirectories
                                    VDirPhyPath = objVirtualdir.Path
                                    If VDirPhyPath <> "/" Then
                                        VDirPhyPath = Mid(VDirPhyPath, InStrRev(VDirPhyPath, "/") + 1)
                                        SiteNewName = objSite.Name & objVirtualdir.Path

                                        ' Like the authentication walk, this path includes the
                                        ' application path with its trailing slash removed. It is
                                        ' also outside the inner Try, so a failed lookup ends the
                                        ' run.
                                        Config = oServerMgr.GetWebConfiguration(objSite.Name & objApplication.Path.TrimEnd("/"c) & objVirtualdir.Path)

                                        Try
                                            oConfigSection = Config.GetSection("system.webServer/cgi")
                                            ' The tenth argument is False here, unlike the True
                                            ' passed in the application branch above.
                                            mobjdataCollector = New dataCollector(oConfigSection, _serverName, mySiteName, mySiteId, True, SiteNewName, VDirPhyPath, False, False, False, False)
                                            mobjdataCollector.getCGIProperties(oDBConnection)

                                            ' A failed directory does not advance vdirCount, so
                                            ' the next successful one reports the share the failed
                                            ' one would have had.
                                            processStatusUpdater.OnProcessStatusUpdate("Processing '" & VDirPhyPath & "'", CInt(vdirCount / k * 100))
                                            vdirCount = vdirCount + 1
                                            mobjdataCollector = Nothing
                                        Catch ex As Exception
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
                                            oConfigSection = Nothing
                                        End Try
                                    End If

                                    If processStatusUpdater.IsCancelRequested Then
                                        processStatusUpdater.CancelProcess()
                                        If isCanceled = True Then
                                            IscancelVirCollection = True
                                            objDBCommon.CloseConnection(oDBConnection)
                                            Exit Sub
                                        End If
                                    End If
                                Next

                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled = True Then
                                        IscancelVirCollection = True
                                        objDBCommon.CloseConnection(oDBConnection)
                                        Exit Sub
                                    End If
                                End If
                            Next
                        End If
                        ' This is reached only when the walk finishes without a cancel.
                        objDBCommon.CloseConnection(oDBConnection)
                    End If
                    Exit Sub
                End If

            Next
        Catch ex As Exception
            ' The method name is written out here, while the inner handlers look it up through
            ' reflection. Both give the same name, under different categories.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirCGIData", ex.Message)
            objDBCommon.CloseConnection(oDBConnection)
        Finally
            Config = Nothing
            oConfigSection = Nothing
            ' The server manager is released on every path, including each cancel exit and the
            ' normal Exit Sub.
            oServerMgr.Dispose()
            oServerMgr = Nothing
            objDBCommon = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Same walk as CollectVirDirCGIData, reading the system.webServer/urlCompression section
    ''' instead.
    ''' </summary>
    Private Sub CollectVirDirCompression(ByVal selectedWebsiteID As String)
        ' The structure and counters are the same as in the CGI collector. Only the section read
        ' and the collector method called differ.
        Dim oServerMgr As ServerManager = Nothing
        Dim Config As Configuration = Nothing
        Dim mycount As Integer
        Dim oConfigSection As ConfigurationSection = Nothing
        Dim mobjdataCollector As Object = Nothing
        Dim objDBCommon As DataBase = Nothing
        Dim k As Integer
        Dim WebsiteCount As Integer
        Dim j As Integer
        Dim mycount2 As Integer
        Dim mySiteName As String = String.Empty
        Dim mySiteId As String = String.Empty
        Dim oDBConnection As Object = Nothing

        Dim objSite As Site
        Dim objApplication As Microsoft.Web.Administration.Application
        Dim objVirtualdir As VirtualDirectory
        Dim VDirPhyPath As String
        Dim SiteNewName As String

        ' Opened before the Try, so an unreachable server goes to the caller rather than the error
        ' log, as in the other two collectors.
        oServerMgr = ServerManager.OpenRemote(Me._serverName)
        objDBCommon = New DataBase
        Try
            Dim vdirCount As Integer = 1
            mycount = 1
            WebsiteCount = oServerMgr.Sites.Count
            For j = 0 To WebsiteCount - 1
                objSite = oServerMgr.Sites.Item(j)
                mySiteId = objSite.Id
                mySiteName = objSite.Name


                If selectedWebsiteID = mySiteId Then

                    ' If the connection does not open, the method still stops at the Exit Sub
                    ' after this block, and nothing is logged.
                    If objDBCommon.OpenConnection(oDBConnection, _mdbPath) Then
                        If _IsApplicationLevel Then
                            For Each objApplication In objSite.Applications
                                mycount2 = objSite.Applications.Count - 1

                                VDirPhyPath = objApplication.Path
                                If VDirPhyPath <> "/" Then
                                    VDirPhyPath = Mid(VDirPhyPath, InStrRev(VDirPhyPath, "/") + 1)
                                    SiteNewName = objSite.Name & objApplication.Path
                                    Config = oServerMgr.GetWebConfiguration(SiteNewName)
                                    ' A per-path failure is logged and that path is skipped, as in
                                    ' the CGI collector.
                                    Try
                                        ' The section path names the URL compression settings, and
                                        ' the collector receives only this section.
                                        oConfigSection = Config.GetSection("system.webServer/urlCompression")
                                        ' The arguments match the CGI application branch, so only
                                        ' the section and the collector method below tell the two
                                        ' collectors apart.
                                        mobjdataCollector = New dataCollector(oConfigSection, _serverName, mySiteName, mySiteId, False, SiteNewName, VDirPhyPath, False, False, True, False)
                                        mobjdataCollector.getCompressionProperties(oDBConnection)
                                        ' This percentage uses the same counting as the CGI
                                        ' collector, so a skipped path lowers every later report
                                        ' by one share.
                                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & VDirPhyPath & "'", CInt(mycount / mycount2 * 100))
                                        mycount = mycount + 1
                                        mobjdataCollector = Nothing
                                    Catch ex As Exception
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
                                        oConfigSection = Nothing
                                    End Try
                                End If
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled = True Then
                                        IscancelVirCollection = True
                                        objDBCommon.CloseConnection(oDBConnection)
                                        Exit Sub
                                    End If
                                End If
                            Next

                        Else
                            For Each objApplication In objSite.Applications
                                ' k is recomputed for each application, so each application's
                                ' progress runs up from its own first share.
                                k = objApplication.VirtualDirectories.Count - 1
                                vdirCount = 1
                                For Each objVirtualdir In objApplication.VirtualDirectories
                                    VDirPhyPath = objVirtualdir.Path
                                    If VDirPhyPath <> "/" Then
                                        VDirPhyPath = Mid(VDirPhyPath, InStrRev(VDirPhyPath, "/") + 1)
                                        SiteNewName = objSite.Name & objVirtualdir.Path

                                        ' The lookup adds the application path, while SiteNewName
                                        ' above uses only the site name and the directory path.
                                        Config = oServerMgr.GetWebConfiguration(objSite.Name & objApplication.Path.TrimEnd("/"c) & objVirtualdir.Path)

                                        Try
                                            ' A failure from here to the progress report is logged
                                            ' and skips only this directory. The cancel check
                                            ' below still runs for it.
                                            oConfigSection = Config.GetSection("system.webServer/urlCompression")
                                            mobjdataCollector = New dataCollector(oConfigSection, _serverName, mySiteName, mySiteId, True, SiteNewName, VDirPhyPath, False, False, False, False)
                                            mobjdataCollector.getCompressionProperties(oDBConnection)

                                            ' The report uses the directory's last path segment.
                                            ' Directories with the same final segment in different
                                            ' applications therefore show the same text.
                                            processStatusUpdater.OnProcessStatusUpdate("Processing '" & VDirPhyPath & "'", CInt(vdirCount / k * 100))
                                            vdirCount = vdirCount + 1
                                            mobjdataCollector = Nothing
                                        Catch ex As Exception
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
                                            oConfigSection = Nothing
                                        End Try
                                    End If
                                    If processStatusUpdater.IsCancelRequested Then
                                        processStatusUpdater.CancelProcess()
                                        If isCanceled = True Then
                                            IscancelVirCollection = True
                                            objDBCommon.CloseConnection(oDBConnection)
                                            Exit Sub
                                        End If
                                    End If
                                Next

                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled = True Then
                                        IscancelVirCollection = True
                                        objDBCommon.CloseConnection(oDBConnection)
                                        Exit Sub
                                    End If
                                End If
                            Next
                        End If
                        ' This closes the connection on the normal path. Each cancel exit above
                        ' closes it separately.
                        objDBCommon.CloseConnection(oDBConnection)
                    End If
                    Exit Sub
                End If

            Next
        Catch ex As Exception
            ' A failure outside the per-path Try blocks is logged here and the method returns
            ' normally, so the caller is not told the run failed.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirCompression", ex.Message)
            objDBCommon.CloseConnection(oDBConnection)
        Finally
            Config = Nothing
            oConfigSection = Nothing
            ' Finally also runs on each Exit Sub inside the Try, so the remote server manager is
            ' disposed on every way out of this method.
            oServerMgr.Dispose()
            oServerMgr = Nothing
            objDBCommon = Nothing
        End Try
    End Sub

End Class

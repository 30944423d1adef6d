' Reads per-directory IIS settings from a remote server and passes them to dataCollector objects
' for storage in a database. Each of the three Sub procedures handles one kind of setting:
' authentication, CGI or URL compression. Each one opens a ServerManager on _serverName, finds the
' site whose Id equals the selected id, and opens one connection to _mdbPath. Depending on
' _IsApplicationLevel, it then walks either the site's applications or every application's virtual
' directories, and collects each entry whose stripped path equals dirName. All three report
' progress through processStatusUpdater and check it for cancellation. On cancel they set one of
' three shared flags, chosen by ISPowerExport and IsComparisonReports, before closing the
' connection and leaving.
Imports System.Web
Imports System.Security
Imports System
Imports System.DirectoryServices
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports mdl
Imports Pelvera.ReportViewer.Manager
Imports Pelvera.ARKIIS.Common


Imports System.text.RegularExpressions
Imports Microsoft.Web.Administration
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Drawing
Imports System.IO
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Application.Logging

Imports Pelvera.ARKIIS.Reporting
Imports Pelvera.Office.Application.Scheduling
Imports System.Windows.Forms

Partial Public Class Common
    Implements ISchedule
    Implements ICustomReports
    Implements IDisposable

#Region "Variables"

#End Region

    ''' <summary>
    ''' Collects authentication settings for the entries of one site whose path matches dirName. The
    ''' target is the site's applications when _IsApplicationLevel is set, and its virtual
    ''' directories otherwise. The matching config is handed to a dataCollector along with the open
    ''' connection. Nothing is returned: results go through the dataCollector, and progress goes
    ''' through processStatusUpdater.
    ''' </summary>
    Private Sub CollectVirDirAuthenticationData(ByVal selectedWebsiteID As String, ByVal dirName As String)
        'To get all the web directories in a particular webserver and checks whether the selected website name(siteName) equals to the seleced dir name which we got from the grid.
        Dim objServerManager As Microsoft.Web.Administration.ServerManager = Nothing
        Dim objConfig As Microsoft.Web.Administration.Configuration = Nothing
        Dim lc_Count As Integer, vdirCount As Integer, vdirNumber As Integer
        Dim urlpath As String
        Dim connection As Object = Nothing
        Dim row As Object = Nothing
        Dim siteName As String = String.Empty, siteID As String = String.Empty
        Dim iCounter As Integer, vDirInternalCount As Integer, vDirUpperBound As Integer
        ' Created before the Try, so the Catch and every cancel path can close the connection it
        ' opens.
        Dim objDbCommon As Pelvera.ARKIIS.Common.DataBase = Nothing
        ' OpenRemote returns a ServerManager bound to _serverName; everything below reads that
        ' server's configuration.
        objServerManager = objServerManager.OpenRemote(_serverName)
        ' OpenRemote on the line above sits outside the Try, so if it fails the exception goes to
        ' the caller and the Finally that disposes the manager never runs.
        objDbCommon = New Pelvera.ARKIIS.Common.DataBase
        Try
            iCounter = 1
            lc_Count = 1
            ' Sites are walked by index, so Item(vdirNumber) below always refers to the site whose
            ' Name and Id were just read.
            vdirCount = objServerManager.Sites.Count
            For vdirNumber = 0 To vdirCount - 1 Step 1
                siteName = objServerManager.Sites.Item(vdirNumber).Name
                siteID = objServerManager.Sites.Item(vdirNumber).Id
                ' Id is converted to String for this compare, so selectedWebsiteID must be the
                ' site id in its plain decimal text form, for example "1", or no site matches and
                ' the Sub does nothing.
                If selectedWebsiteID = siteID Then
                    ' If the connection cannot be opened, nothing is collected and nothing is
                    ' logged; the Exit For further down still ends the site search.
                    If objDbCommon.OpenConnection(connection, _mdbPath) Then
                        ' Application level treats each Application of the site as one entry.
                        ' Otherwise every VirtualDirectory of every application is one entry,
                        ' including directories nested under non-root applications.
                        If _IsApplicationLevel Then
                            For Each appcol As Microsoft.Web.Administration.Application In objServerManager.Sites.Item(vdirNumber).Applications
                                ' Recomputed on each pass but constant for the site: the number of
                                ' applications minus the root one that the check below skips.
                                vDirInternalCount = objServerManager.Sites.Item(vdirNumber).Applications.Count - 1
                                urlpath = appcol.Path
                                ' The root application is skipped for collection and progress, but
                                ' the cancel check after this block still runs for it.
                                If urlpath <> "/" Then ' WORKAROUND used to remove root entry value
                                    urlpath = StripStartTags(urlpath)
                                    ' Site name joined to the raw application path, for example
                                    ' "Default Web Site" and "/shop" give "Default Web Site/shop".
                                    ' This string is both the config path and the display path
                                    ' stored by the collector.
                                    Dim webDirDisplayPath As String = objServerManager.Sites.Item(vdirNumber).Name + appcol.Path
                                    ' Only entries whose stripped path equals dirName are
                                    ' collected; the loop keeps going after a match, so every
                                    ' matching entry gets its own dataCollector.
                                    If dirName = urlpath Then
                                        ' Loads the effective configuration at that path on the
                                        ' remote server; the collector reads authentication
                                        ' sections from it.
                                        objConfig = objServerManager.GetWebConfiguration(webDirDisplayPath)
                                        ' row is declared Object, so getAuthenticationProperties
                                        ' is resolved by late binding at run time rather than
                                        ' checked at compile time.
                                        row = New dataCollector(_serverName, siteName, siteID, False, webDirDisplayPath, urlpath, False, True, False)
                                        ' The shared connection is passed in, so the collector
                                        ' writes through the connection this Sub opened and will
                                        ' close.
                                        row.getAuthenticationProperties(objConfig, connection)
                                    End If
                                    ' Progress is reported for every non-root application, whether
                                    ' it matched or not. lc_Count starts at 1 and the root is left
                                    ' out of the divisor, so with four applications including
                                    ' the root the other three report 33.33, 66.67 and 100. VB "/"
                                    ' divides as Double, so nothing is truncated.
                                    processStatusUpdater.OnProcessStatusUpdate("Processing Authentication data for '" + urlpath + "'", lc_Count / vDirInternalCount * 100)
                                    lc_Count = lc_Count + 1
                                    row = Nothing
                                End If
                                ' Checked after every application, matched or not, so a cancel
                                ' takes effect between entries and never inside a collector call.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    ' isCanceled is read after CancelProcess, so only when it is
                                    ' True does the Sub stop; otherwise the walk continues as if
                                    ' no cancel had been asked for.
                                    If isCanceled Then
                                        ' Only one flag is set, by priority: power export first,
                                        ' then comparison reports, then plain virtual directory
                                        ' collection.
                                        If ISPowerExport Then
                                            IsCancelPowerExportScheduling = True
                                        ElseIf IsComparisonReports Then
                                            IsCancelComparisonReports = True
                                        Else
                                            IscancelVirCollection = True
                                        End If
                                        ' Closed here because Exit Sub skips the close at the end
                                        ' of the site branch; the Finally still runs and disposes
                                        ' the ServerManager.
                                        objDbCommon.CloseConnection(connection)
                                        Exit Sub
                                    End If
                                End If
                            Next
                        Else
                            ' Directory level: applications supply the grouping, and the entries
                            ' are their VirtualDirectories.
                            For Each appcol As Microsoft.Web.Administration.Application In objServerManager.Sites.Item(vdirNumber).Applications
                                ' Taken per application before its directories are walked, so the
                                ' divisor changes from one application to the next and iCounter
                                ' restarts with it.
                                vDirUpperBound = appcol.VirtualDirectories.Count - 1
                                iCounter = 1
                                ' Each application holds its own "/" root directory, which the
                                ' check below skips, so one site can yield several skipped roots.
                                For Each virDirCol As Microsoft.Web.Administration.VirtualDirectory In appcol.VirtualDirectories
                                    urlpath = virDirCol.Path
                                    If urlpath <> "/" Then ' WORKAROUND used to remove root entry value
                                        urlpath = StripStartTags(urlpath)
                                        ' The display path leaves out the application path, so
                                        ' directory "/img" under application "/shop" shows as
                                        ' "Default Web Site/img" while its config is read from
                                        ' "Default Web Site/shop/img".
                                        Dim webDirDisplayPath As String = objServerManager.Sites.Item(vdirNumber).Name + virDirCol.Path
                                        If dirName = urlpath Then
                                            ' TrimEnd stops a double slash for the root
                                            ' application: "/" becomes "", so "Default Web Site"
                                            ' plus "/img" gives "Default Web Site/img", while
                                            ' "/shop" stays and gives "Default Web Site/shop/img".
                                            objConfig = objServerManager.GetWebConfiguration(objServerManager.Sites.Item(vdirNumber).Name + appcol.Path.TrimEnd("/"c) + virDirCol.Path)
                                            ' Differs from the application-level call only in the
                                            ' fourth and eighth arguments, True and False here
                                            ' against False and True there.
                                            row = New dataCollector(_serverName, siteName, siteID, True, webDirDisplayPath, urlpath, False, False, False)
                                            row.getAuthenticationProperties(objConfig, connection)
                                        End If
                                        ' iCounter restarts at 1 for each application of the
                                        ' site, and the divisor is Count - 1
                                        ' of the current application only. With one application
                                        ' holding the root plus two virtual directories, the two
                                        ' report 50 and 100.
                                        processStatusUpdater.OnProcessStatusUpdate("Processing Authentication data for '" + urlpath + "'", iCounter / vDirUpperBound * 100)
                                        iCounter = iCounter + 1
                                        row = Nothing
                                    End If
                                    ' Checked after every virtual directory, so a cancel can stop
                                    ' the walk in the middle of one application's directories.
                                    If processStatusUpdater.IsCancelRequested Then
                                        processStatusUpdater.CancelProcess()
                                        If isCanceled Then
                                            If ISPowerExport Then
                                                IsCancelPowerExportScheduling = True
                                            ElseIf IsComparisonReports Then
                                                IsCancelComparisonReports = True
                                            Else
                                                IscancelVirCollection = True
                                            End If

                                            objDbCommon.CloseConnection(connection)
                                            Exit Sub
                                        End If
                                    End If
                                Next
                                ' Checked again after each application's directory loop, which
                                ' also covers applications whose only directory is the root.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        If ISPowerExport Then
                                            IsCancelPowerExportScheduling = True
                                        ElseIf IsComparisonReports Then
                                            IsCancelComparisonReports = True
                                        Else
                                            IscancelVirCollection = True
                                        End If
                                        objDbCommon.CloseConnection(connection)
                                        Exit Sub
                                    End If
                                End If
                            Next
                        End If
                        ' Normal completion path; the connection opened for the matched site is
                        ' closed once after all of its entries are walked.
                        objDbCommon.CloseConnection(connection)
                    End If
                    ' Runs once the matched site is handled, whether or not its connection opened,
                    ' so later sites are never read even if they carried the same id.
                    Exit For
                End If
            Next
        Catch ex As System.Exception

            ' Only the exception message is logged, under the "WebSites" category and this
            ' method's name; the walk stops at the failing entry and no cancel flag is set.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirAuthenticationData", ex.Message)
            'Close the database connection
            Call objDbCommon.CloseConnection(connection)
        Finally
            objConfig = Nothing
            ' Runs on normal exit, on every cancel Exit Sub and after the Catch, so the remote
            ' ServerManager is disposed on each path that got past OpenRemote.
            objServerManager.Dispose()
            objServerManager = Nothing
            objDbCommon = Nothing
        End Try
    End Sub


    ''' <summary>
    ''' Same site search, walk, matching, progress and cancel handling as the authentication
    ''' collector. Here the "system.webServer/cgi" section of each matching entry goes to a
    ''' dataCollector, which stores it through the open connection.
    ''' </summary>
    Private Sub CollectVirDirCGIData(ByVal selectedWebsiteID As String, ByVal dirName As String)
        'To get all the web directories in a particular webserver and checks whether the selected website name(siteName) equals to the seleced dir name which we got from the grid.
        Dim objServerManager As Microsoft.Web.Administration.ServerManager = Nothing
        Dim objConfig As Microsoft.Web.Administration.Configuration = Nothing
        Dim lc_Count As Integer, vdirCount As Integer, vdirNumber As Integer
        Dim urlpath As String
        Dim connection As Object = Nothing
        Dim row As Object = Nothing
        Dim siteName As String = String.Empty, siteID As String = String.Empty
        Dim iCounter As Integer, vDirInternalCount As Integer, vDirUpperBound As Integer
        Dim objDbCommon As Pelvera.ARKIIS.Common.DataBase = Nothing
        Dim section As Microsoft.Web.Administration.ConfigurationSection = Nothing
        ' Outside the Try, as in the authentication collector: a failure to reach _serverName
        ' reaches the caller unlogged.
        objServerManager = objServerManager.OpenRemote(_serverName)
        objDbCommon = New Pelvera.ARKIIS.Common.DataBase
        Try
            iCounter = 1
            lc_Count = 1
            vdirCount = objServerManager.Sites.Count
            For vdirNumber = 0 To vdirCount - 1 Step 1
                siteID = objServerManager.Sites.Item(vdirNumber).Id
                siteName = objServerManager.Sites.Item(vdirNumber).Name
                If selectedWebsiteID = siteID Then
                    ' One connection serves every matching entry of the site, and each exit path
                    ' below closes it.
                    If objDbCommon.OpenConnection(connection, _mdbPath) Then
                        If _IsApplicationLevel Then
                            For Each appcol As Microsoft.Web.Administration.Application In objServerManager.Sites.Item(vdirNumber).Applications
                                vDirInternalCount = objServerManager.Sites.Item(vdirNumber).Applications.Count - 1
                                urlpath = appcol.Path
                                If urlpath <> "/" Then ' WORKAROUND used to remove root entry value
                                    urlpath = StripStartTags(urlpath)
                                    Dim webDirDisplayPath As String = objServerManager.Sites.Item(vdirNumber).Name + appcol.Path
                                    If dirName = urlpath Then
                                        objConfig = objServerManager.GetWebConfiguration(webDirDisplayPath)
                                        ' The section is taken from the entry's effective
                                        ' configuration and given to the collector's constructor,
                                        ' so getCGIProperties needs only the connection.
                                        section = objConfig.GetSection("system.webServer/cgi")
                                        ' Eleven arguments, against nine for authentication: the
                                        ' section comes first, and there is one more Boolean at
                                        ' the end.
                                        row = New dataCollector(section, _serverName, siteName, siteID, False, webDirDisplayPath, urlpath, False, False, True, False)
                                        ' Late-bound call on Object, as with the authentication
                                        ' row; the connection must still be open here, which the
                                        ' single close at the end of the site branch ensures.
                                        row.getCGIProperties(connection)
                                    End If
                                    ' Same progress rule as the authentication pass: lc_Count
                                    ' starts at 1 and the root is left out of the divisor.
                                    processStatusUpdater.OnProcessStatusUpdate("Processing CGI data for '" + urlpath + "'", lc_Count / vDirInternalCount * 100)
                                    lc_Count = lc_Count + 1
                                    row = Nothing
                                End If
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        If ISPowerExport Then
                                            IsCancelPowerExportScheduling = True
                                        ElseIf IsComparisonReports Then
                                            IsCancelComparisonReports = True
                                        Else
                                            IscancelVirCollection = True
                                        End If
                                        objDbCommon.CloseConnection(connection)
                                        Exit Sub
                                    End If
                                End If
                            Next
                        Else
                            For Each appcol As Microsoft.Web.Administration.Application In objServerManager.Sites.Item(vdirNumber).Applications
                                vDirUpperBound = appcol.VirtualDirectories.Count - 1
                                iCounter = 1
                                For Each virDirCol As Microsoft.Web.Administration.VirtualDirectory In appcol.VirtualDirectories
                                    urlpath = virDirCol.Path
                                    If urlpath <> "/" Then ' WORKAROUND used to remove root entry value
                                        urlpath = StripStartTags(urlpath)
                                        Dim webDirDisplayPath As String = objServerManager.Sites.Item(vdirNumber).Name + virDirCol.Path
                                        If dirName = urlpath Then
                                            ' Same path rule as the authentication pass: site
                                            ' name, application path without a trailing slash,
                                            ' then the directory path.
                                            objConfig = objServerManager.GetWebConfiguration(objServerManager.Sites.Item(vdirNumber).Name + appcol.Path.TrimEnd("/"c) + virDirCol.Path)
                                            section = objConfig.GetSection("system.webServer/cgi")
                                            ' The fourth argument is True for the directory walk
                                            ' and False for the application walk, and the tenth is
                                            ' False here against True there.
                                            row = New dataCollector(section, _serverName, siteName, siteID, True, webDirDisplayPath, urlpath, False, False, False, False)
                                            row.getCGIProperties(connection)
                                        End If
                                        ' Same progress rule as the authentication pass: iCounter
                                        ' restarts per application, as the divisor is per
                                        ' application.
                                        processStatusUpdater.OnProcessStatusUpdate("Processing CGI data for '" + urlpath + "'", iCounter / vDirUpperBound * 100)
                                        iCounter = iCounter + 1
                                        row = Nothing
                                    End If
                                    If processStatusUpdater.IsCancelRequested Then
                                        processStatusUpdater.CancelProcess()
                                        If isCanceled Then
                                            If ISPowerExport Then
                                                IsCancelPowerExportScheduling = True
                                            ElseIf IsComparisonReports Then
                                                IsCancelComparisonReports = True
                                            Else
                                                IscancelVirCollection = True
                                            End If

                                            objDbCommon.CloseConnection(connection)
                                            Exit Sub
                                        End If
                                    End If
                                Next
                                ' Per-application cancel check, needed because an application may
                                ' yield no non-root directories yet should still let a pending
                                ' cancel stop the walk.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        If ISPowerExport Then
                                            IsCancelPowerExportScheduling = True
                                        ElseIf IsComparisonReports Then
                                            IsCancelComparisonReports = True
                                        Else
                                            IscancelVirCollection = True
                                        End If
                                        objDbCommon.CloseConnection(connection)
                                        Exit Sub
                                    End If
                                End If
                            Next
                        End If

                        ' Reached only when no cancel stopped the walk and no exception was
                        ' thrown.
                        objDbCommon.CloseConnection(connection)
                    End If
                    ' Stops the site search after the first site whose id matches, even if its
                    ' connection failed to open.
                    Exit For
                End If
            Next
        Catch ex As System.Exception

            ' Logged under this method's name; the connection is then closed and the Finally
            ' disposes the ServerManager.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirCGIData", ex.Message)
            'Close the database connection
            Call objDbCommon.CloseConnection(connection)
        Finally
            objConfig = Nothing
            section = Nothing
            ' Disposes the remote manager on every exit after OpenRemote; objConfig and section
            ' are only cleared, since they belong to it.
            objServerManager.Dispose()
            objServerManager = Nothing
            objDbCommon = Nothing
        End Try
    End Sub


    ''' <summary>
    ''' Same site search, walk, matching, progress and cancel handling as the CGI collector. Here
    ''' the "system.webServer/urlCompression" section of each matching entry goes to a
    ''' dataCollector, which stores it through the shared connection.
    ''' </summary>
    Private Sub CollectVirDirCompression(ByVal selectedWebsiteID As String, ByVal dirName As String)
        'To get all the web directories in a particular webserver and checks whether the selected website name(siteName) equals to the seleced dir name which we got from the grid.
        Dim objServerManager As Microsoft.Web.Administration.ServerManager = Nothing
        Dim objConfig As Microsoft.Web.Administration.Configuration = Nothing
        Dim lc_Count As Integer, vdirCount As Integer, vdirNumber As Integer
        Dim urlpath As String
        Dim connection As Object = Nothing
        Dim row As Object = Nothing
        Dim siteName As String = String.Empty, siteID As String = String.Empty
        Dim iCounter As Integer, vDirInternalCount As Integer, vDirUpperBound As Integer
        Dim objDbCommon As Pelvera.ARKIIS.Common.DataBase = Nothing
        Dim section As Microsoft.Web.Administration.ConfigurationSection = Nothing
        ' Outside the Try, as in the other collectors, so a remote connection failure is neither
        ' logged nor followed by Dispose.
        objServerManager = objServerManager.OpenRemote(_serverName)
        objDbCommon = New Pelvera.ARKIIS.Common.DataBase
        Try
            iCounter = 1
            lc_Count = 1
            vdirCount = objServerManager.Sites.Count
            For vdirNumber = 0 To vdirCount - 1 Step 1
                siteID = objServerManager.Sites.Item(vdirNumber).Id
                siteName = objServerManager.Sites.Item(vdirNumber).Name
                If selectedWebsiteID = siteID Then
                    If objDbCommon.OpenConnection(connection, _mdbPath) Then
                        If _IsApplicationLevel Then
                            For Each appcol As Microsoft.Web.Administration.Application In objServerManager.Sites.Item(vdirNumber).Applications
                                vDirInternalCount = objServerManager.Sites.Item(vdirNumber).Applications.Count - 1
                                urlpath = appcol.Path
                                If urlpath <> "/" Then ' WORKAROUND used to remove root entry value
                                    urlpath = StripStartTags(urlpath)
                                    Dim webDirDisplayPath As String = objServerManager.Sites.Item(vdirNumber).Name + appcol.Path
                                    If dirName = urlpath Then
                                        objConfig = objServerManager.GetWebConfiguration(webDirDisplayPath)
                                        ' The section is read at the application's own path, so
                                        ' settings it inherits from the site or server show up in
                                        ' its values.
                                        section = objConfig.GetSection("system.webServer/urlCompression")
                                        row = New dataCollector(section, _serverName, siteName, siteID, False, webDirDisplayPath, urlpath, False, False, True, False)
                                        ' The constructor takes the same argument layout as the
                                        ' CGI collector; only the section and the late-bound
                                        ' method called differ.
                                        row.getCompressionProperties(connection)
                                    End If
                                    ' Same progress rule as the authentication pass: lc_Count
                                    ' starts at 1 and the root is left out of the divisor.
                                    processStatusUpdater.OnProcessStatusUpdate("Processing Compression data for '" + urlpath + "'", lc_Count / vDirInternalCount * 100)
                                    lc_Count = lc_Count + 1
                                    row = Nothing
                                End If
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        If ISPowerExport Then
                                            IsCancelPowerExportScheduling = True
                                        ElseIf IsComparisonReports Then
                                            IsCancelComparisonReports = True
                                        Else
                                            IscancelVirCollection = True
                                        End If
                                        objDbCommon.CloseConnection(connection)
                                        Exit Sub
                                    End If
                                End If
                            Next
                        Else
                            For Each appcol As Microsoft.Web.Administration.Application In objServerManager.Sites.Item(vdirNumber).Applications
                                vDirUpperBound = appcol.VirtualDirectories.Count - 1
                                iCounter = 1
                                For Each virDirCol As Microsoft.Web.Administration.VirtualDirectory In appcol.VirtualDirectories
                                    urlpath = virDirCol.Path
                                    If urlpath <> "/" Then ' WORKAROUND used to remove root entry value
                                        urlpath = StripStartTags(urlpath)
                                        Dim webDirDisplayPath As String = objServerManager.Sites.Item(vdirNumber).Name + virDirCol.Path
                                        If dirName = urlpath Then
                                            ' Config path built as in the other directory walks;
                                            ' the root application's "/" is trimmed away so the
                                            ' path has no double slash.
                                            objConfig = objServerManager.GetWebConfiguration(objServerManager.Sites.Item(vdirNumber).Name + appcol.Path.TrimEnd("/"c) + virDirCol.Path)
                                            ' Read per matching directory at its full
                                            ' application-qualified path, not at the shorter
                                            ' display path.
                                            section = objConfig.GetSection("system.webServer/urlCompression")
                                            ' Each match builds a new collector; row is cleared
                                            ' after progress is reported so no entry reuses a
                                            ' previous one.
                                            row = New dataCollector(section, _serverName, siteName, siteID, True, webDirDisplayPath, urlpath, False, False, False, False)
                                            row.getCompressionProperties(connection)
                                        End If
                                        ' Same progress rule as the authentication pass: iCounter
                                        ' restarts per application, as the divisor is per
                                        ' application.
                                        processStatusUpdater.OnProcessStatusUpdate("Processing Compression data for '" + urlpath + "'", iCounter / vDirUpperBound * 100)
                                        iCounter = iCounter + 1
                                        row = Nothing
                                    End If
                                    If processStatusUpdater.IsCancelRequested Then
                                        processStatusUpdater.CancelProcess()
                                        If isCanceled Then
                                            If ISPowerExport Then
                                                IsCancelPowerExportScheduling = True
                                            ElseIf IsComparisonReports Then
                                                IsCancelComparisonReports = True
                                            Else
                                                IscancelVirCollection = True
                                            End If

                                            objDbCommon.CloseConnection(connection)
                                            Exit Sub
                                        End If
                                    End If
                                Next
                                ' Checked once more after the directory loop, so a cancel raised
                                ' during the last directory of an application still stops the walk
                                ' before the next application.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        If ISPowerExport Then
                                            IsCancelPowerExportScheduling = True
                                        ElseIf IsComparisonReports Then
                                            IsCancelComparisonReports = True
                                        Else
                                            IscancelVirCollection = True
                                        End If
                                        objDbCommon.CloseConnection(connection)
                                        Exit Sub
                                    End If
                                End If
                            Next
                        End If

                        ' Closes the single connection once all of the site's entries are walked
                        ' without a cancel or an exception.
                        objDbCommon.CloseConnection(connection)
                    End If
                    Exit For
                End If
            Next
        Catch ex As System.Exception
            ' Only ex.Message reaches the log, so stack details are lost; the walk stops at the
            ' failing entry and earlier entries stay collected.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirCompression", ex.Message)
            'Close the database connection
            Call objDbCommon.CloseConnection(connection)
        Finally
            objConfig = Nothing
            section = Nothing
            ' Always reached after OpenRemote succeeds, including on each cancel Exit Sub inside
            ' the Try.
            objServerManager.Dispose()
            objServerManager = Nothing
            objDbCommon = Nothing
        End Try
    End Sub

End Class

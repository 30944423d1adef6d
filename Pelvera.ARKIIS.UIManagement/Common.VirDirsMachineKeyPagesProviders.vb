' Gathers IIS configuration for one chosen site on the remote server named by _serverName and
' hands it, together with an open connection to the database at _mdbPath, to dataCollector
' objects. Each of the three routines opens its own ServerManager and scans the sites for the one
' whose ID matches the argument. It then walks either that site's applications or the virtual
' directories of every application, depending on the shared _IsApplicationLevel flag. The machine
' key and pages routines read one named system.web section per item, while the provider routine
' passes the whole Configuration object. Between items each routine reports progress through
' processStatusUpdater and polls it for cancellation.
Imports System.Data.OleDb
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Pelvera.ARKIIS.Common
Imports Pelvera.ReportViewer.Manager
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.Analysis
Imports Microsoft.Web.Administration
Imports Pelvera.ARKIIS.Reporting
Imports Pelvera.Office.Application.UI
#Region " Common Class "
Partial Public Class Common

#Region " Variables "

#End Region

#Region " CollectVirDirMachineKeyData "
    ''' <summary>
    ''' Reads the system.web/machineKey section of each non-root application or virtual directory of
    ''' the site whose ID equals selectedWebsiteID, and passes it to getMachineKeyProperties with
    ''' the open connection. Only the first matching site is processed. If no site matches, or the
    ''' database connection cannot be opened, nothing is collected.
    ''' </summary>
    Private Sub CollectVirDirMachineKeyData(ByVal selectedWebsiteID As String)

        Dim Config As Configuration = Nothing
        Dim objWebConfigSection As ConfigurationSection = Nothing
        Dim objdataCollector As Object = Nothing
        Dim objDatabase As DataBase = Nothing
        Dim currentAppCount As Integer
        Dim currentVirDirCount As Integer
        Dim appCount, websiteCount, virDirCount As Integer
        Dim conn As Object = Nothing
        Dim websiteID As String = String.Empty
        Dim websitename As String = String.Empty
        Dim currentWebsiteCount As Integer
        Dim iis As ServerManager = Nothing
        ' This call comes before the Try, so a failure to reach the remote server is neither
        ' caught nor logged here and goes to the caller. The Finally below disposes this object on
        ' every exit from the Try, including each Exit Sub.
        iis = ServerManager.OpenRemote(_serverName)
        objDatabase = New DataBase
        Try
            ' The counters start at 1, so the first finished item already reports a nonzero share.
            currentVirDirCount = 1
            currentAppCount = 1
            websiteCount = iis.Sites.Count()
            For currentWebsiteCount = 0 To websiteCount - 1
                Dim website As Site = iis.Sites(currentWebsiteCount)
                ' Site.Id is numeric and is converted to a string here, so the match below is a
                ' string comparison: an argument of "2" matches site ID 2, but "02" does not.
                websiteID = website.Id
                websitename = website.Name
                If selectedWebsiteID = websiteID Then
                    ' OpenConnection fills conn by reference. When it returns False the method
                    ' drops to the Exit Sub below without visiting the site.
                    If objDatabase.OpenConnection(conn, _mdbPath) Then
                        ' True visits applications; false visits the virtual directories inside
                        ' every application, including those of the root application.
                        If _IsApplicationLevel Then
                            For Each app As Microsoft.Web.Administration.Application In website.Applications
                                ' This count leaves out the root application, which is skipped. With
                                ' a root and three child applications, the last update reports 3 /
                                ' 3 * 100 = 100.
                                appCount = website.Applications.Count - 1
                                Dim appname As String
                                appname = app.Path
                                ' The root application "/" is skipped, but the cancel check below
                                ' still runs for it.
                                If appname = "/" Then
                                Else
                                    ' Keeps the text after the last slash as the display name: for
                                    ' "/shop/api" InStrRev returns 6, and Mid from position 7
                                    ' gives "api".
                                    appname = Mid(appname, InStrRev(appname, "/") + 1)
                                    ' Site-qualified path such as "Default Web Site/shop", used
                                    ' both for the configuration lookup and as the path handed to
                                    ' the collector.
                                    Dim appPath As String = website.Name + app.Path

                                    ' This lookup sits outside the inner Try, so a failure to load
                                    ' the configuration ends the whole collection through the
                                    ' outer Catch rather than skipping this application.
                                    Config = iis.GetWebConfiguration(appPath)

                                    Try
                                        objWebConfigSection = Config.GetSection("system.web/machineKey")

                                        ' The collector is late bound through an Object variable,
                                        ' so getMachineKeyProperties is resolved at run time. The
                                        ' application call passes False in the fifth argument and
                                        ' True in the tenth, and the virtual-directory call
                                        ' reverses both.
                                        objdataCollector = New dataCollector(objWebConfigSection, _serverName, websitename, websiteID, False, appPath, appname, True, False, True, False)
                                        objdataCollector.getMachineKeyProperties(conn)
                                        ' VB's / operator yields a Double, so with appCount 4 the
                                        ' second application reports 2 / 4 * 100 = 50.
                                        processStatusUpdater.OnProcessStatusUpdate("Processing '" + appname + "'", currentAppCount / appCount * 100)
                                        currentAppCount += 1
                                        objdataCollector = Nothing

                                    Catch exp As Exception
                                        ' A failed item is logged and skipped without advancing
                                        ' currentAppCount, so every later progress value for the
                                        ' site falls short by one item per failure.
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodBase.GetCurrentMethod().Name, exp.Message)
                                        objWebConfigSection = Nothing
                                    End Try
                                End If
                                'code added to handle the start stop issue

                                If processStatusUpdater.IsCancelRequested Then
                                    ' CancelProcess is called first, and the run stops only if
                                    ' isCanceled is true afterwards; in that case
                                    ' IscancelVirCollection is set and the connection is closed
                                    ' before leaving. Otherwise the loop continues with the next
                                    ' application.
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        IscancelVirCollection = True
                                        objDatabase.CloseConnection(conn)
                                        Exit Sub
                                    End If
                                End If
                                'end
                            Next
                        Else
                            For Each app As Microsoft.Web.Administration.Application In website.Applications
                                ' Each application's first virtual directory is taken to be its
                                ' root "/". An application with "/", "/img" and "/docs" gives 2,
                                ' so it reports 50 and then 100. The counter restarts for every
                                ' application, so progress climbs to 100 once per application.
                                virDirCount = app.VirtualDirectories.Count - 1
                                currentVirDirCount = 1

                                For Each virDir As VirtualDirectory In app.VirtualDirectories
                                    Dim virdirname As String
                                    virdirname = virDir.Path
                                    ' Root virtual directories are skipped, but the cancel check
                                    ' below still runs for them.
                                    If virdirname = "/" Then
                                    Else
                                        virdirname = Mid(virdirname, InStrRev(virdirname, "/") + 1)

                                        ' Built from the site name and the directory path only, so
                                        ' for application "/shop" with directory "/img" the
                                        ' collector receives "Default Web Site/img", while the
                                        ' lookup below includes "/shop".
                                        Dim virPath As String = website.Name + virDir.Path

                                        ' TrimEnd turns the root application path "/" into an
                                        ' empty string, so directory "/img" under it gives
                                        ' "Site/img" rather than "Site//img"; under "/shop" it
                                        ' gives "Site/shop/img".
                                        Config = iis.GetWebConfiguration(website.Name + app.Path.TrimEnd("/"c) + virDir.Path)
                                        Try
                                            objWebConfigSection = Config.GetSection("system.web/machineKey")
                                            ' Unlike the application call, the path passed here
                                            ' carries no application segment.
                                            objdataCollector = New dataCollector(objWebConfigSection, _serverName, websitename, websiteID, True, virPath, virdirname, True, False, False, False)
                                            objdataCollector.getMachineKeyProperties(conn)
                                            processStatusUpdater.OnProcessStatusUpdate("Processing '" + virdirname + "'", currentVirDirCount / virDirCount * 100)
                                            currentVirDirCount += 1
                                            objdataCollector = Nothing

                                        Catch exp As Exception
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodBase.GetCurrentMethod().Name, exp.Message)
                                            objWebConfigSection = Nothing
                                        End Try

                                    End If

                                    'code added to handle the start stop issue

                                    If processStatusUpdater.IsCancelRequested Then
                                        processStatusUpdater.CancelProcess()
                                        If isCanceled Then
                                            IscancelVirCollection = True
                                            objDatabase.CloseConnection(conn)
                                            Exit Sub
                                        End If
                                    End If
                                    'end

                                Next
                                ' Also checked after each application's directory loop, so
                                ' cancellation is honored between applications even when an
                                ' application has no virtual directories.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        IscancelVirCollection = True
                                        objDatabase.CloseConnection(conn)
                                        Exit Sub
                                    End If
                                End If
                                'end

                            Next
                        End If
                        ' Normal completion closes the connection here. The Exit Sub that follows
                        ' ends the site scan once the matching site is done.
                        objDatabase.CloseConnection(conn)
                    End If
                    Exit Sub
                Else
                End If

            Next
            ' Reached only when no site ID matched, so no database connection was opened.
            Return
        Catch ex As Exception
            ' Logged under the "WebSites" source with the method name written out. conn may still
            ' be Nothing if the failure came before OpenConnection succeeded.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirMachineKeyData", ex.Message)
            objDatabase.CloseConnection(conn)
        Finally
            ' Drops references and disposes the ServerManager. The connection is closed in the
            ' paths above, not here.
            Config = Nothing
            objWebConfigSection = Nothing
            iis.Dispose()
            iis = Nothing
            objDatabase = Nothing
        End Try
    End Sub
#End Region

#Region " CollectVirDirPagesData "
    ''' <summary>
    ''' Follows the same traversal and cancellation rules as CollectVirDirMachineKeyData, but reads
    ''' system.web/pages for each item and hands it to getPagesProperties.
    ''' </summary>
    Private Sub CollectVirDirPagesData(ByVal selectedWebsiteID As String)

        Dim Config As Configuration = Nothing
        Dim objWebConfigSection As ConfigurationSection = Nothing
        Dim objdataCollector As Object = Nothing
        Dim objDatabase As DataBase = Nothing
        Dim currentAppCount As Integer
        Dim currentVirDirCount As Integer
        Dim appCount, websiteCount, virDirCount As Integer
        Dim conn As Object = Nothing
        Dim websiteID As String = String.Empty
        Dim websitename As String = String.Empty
        Dim currentWebsiteCount As Integer
        Dim iis As ServerManager = Nothing
        ' As in the machine key routine, a failure to connect to the remote server escapes this
        ' method because the call precedes the Try.
        iis = ServerManager.OpenRemote(_serverName)
        objDatabase = New DataBase
        Try
            currentVirDirCount = 1
            currentAppCount = 1
            websiteCount = iis.Sites.Count()
            For currentWebsiteCount = 0 To websiteCount - 1
                Dim website As Site = iis.Sites(currentWebsiteCount)
                websiteID = website.Id
                websitename = website.Name
                ' Matches on the string form of the numeric site ID. Processing stops after the
                ' first match because of the Exit Sub below.
                If selectedWebsiteID = websiteID Then
                    If objDatabase.OpenConnection(conn, _mdbPath) Then
                        If _IsApplicationLevel Then
                            For Each app As Microsoft.Web.Administration.Application In website.Applications
                                ' Excludes the skipped root application, so the last successful
                                ' application reports 100.
                                appCount = website.Applications.Count - 1
                                Dim appname As String
                                appname = app.Path
                                If appname = "/" Then
                                Else
                                    appname = Mid(appname, InStrRev(appname, "/") + 1)
                                    Dim appPath As String = website.Name + app.Path

                                    ' A failure here ends collection for the whole site through
                                    ' the outer Catch.
                                    Config = iis.GetWebConfiguration(appPath)

                                    Try
                                        ' A missing or unreadable pages section throws here and is
                                        ' logged below. That item is skipped without advancing
                                        ' currentAppCount.
                                        objWebConfigSection = Config.GetSection("system.web/pages")

                                        objdataCollector = New dataCollector(objWebConfigSection, _serverName, websitename, websiteID, False, appPath, appname, True, False, True, False)
                                        objdataCollector.getPagesProperties(conn)
                                        processStatusUpdater.OnProcessStatusUpdate("Processing '" + appname + "'", currentAppCount / appCount * 100)
                                        currentAppCount += 1
                                        objdataCollector = Nothing

                                    Catch exp As Exception
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodBase.GetCurrentMethod().Name, exp.Message)
                                        objWebConfigSection = Nothing
                                    End Try
                                End If
                                'code added to handle the start stop issue

                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    ' The run stops only if isCanceled is true after
                                    ' CancelProcess. The connection is closed before the early
                                    ' exit, because the Finally block does not close it.
                                    If isCanceled Then
                                        IscancelVirCollection = True
                                        objDatabase.CloseConnection(conn)
                                        Exit Sub
                                    End If
                                End If
                                'end
                            Next
                        Else
                            For Each app As Microsoft.Web.Administration.Application In website.Applications
                                ' Restarted for each application. With "/" plus three directories,
                                ' the reports are 33.3, 66.7 and 100.
                                virDirCount = app.VirtualDirectories.Count - 1
                                currentVirDirCount = 1

                                For Each virDir As VirtualDirectory In app.VirtualDirectories
                                    Dim virdirname As String
                                    virdirname = virDir.Path
                                    If virdirname = "/" Then
                                    Else
                                        virdirname = Mid(virdirname, InStrRev(virdirname, "/") + 1)

                                        Dim virPath As String = website.Name + virDir.Path

                                        ' The lookup path includes the application path, without
                                        ' its trailing slash, between the site name and the
                                        ' directory path.
                                        Config = iis.GetWebConfiguration(website.Name + app.Path.TrimEnd("/"c) + virDir.Path)
                                        Try
                                            objWebConfigSection = Config.GetSection("system.web/pages")
                                            objdataCollector = New dataCollector(objWebConfigSection, _serverName, websitename, websiteID, True, virPath, virdirname, True, False, False, False)
                                            objdataCollector.getPagesProperties(conn)
                                            ' Advanced only after a successful read, so a logged
                                            ' failure leaves the remaining percentages one step
                                            ' short.
                                            processStatusUpdater.OnProcessStatusUpdate("Processing '" + virdirname + "'", currentVirDirCount / virDirCount * 100)
                                            currentVirDirCount += 1
                                            objdataCollector = Nothing

                                        Catch exp As Exception
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodBase.GetCurrentMethod().Name, exp.Message)
                                            objWebConfigSection = Nothing
                                        End Try

                                    End If

                                    'code added to handle the start stop issue

                                    If processStatusUpdater.IsCancelRequested Then
                                        processStatusUpdater.CancelProcess()
                                        If isCanceled Then
                                            IscancelVirCollection = True
                                            objDatabase.CloseConnection(conn)
                                            Exit Sub
                                        End If
                                    End If
                                    'end

                                Next
                                ' A second cancellation check between applications, covering
                                ' applications whose directory loop ran no iterations.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        IscancelVirCollection = True
                                        objDatabase.CloseConnection(conn)
                                        Exit Sub
                                    End If
                                End If
                                'end

                            Next
                        End If
                        ' Reached only after a full pass over the matching site's items.
                        objDatabase.CloseConnection(conn)
                    End If
                    Exit Sub
                Else
                End If

            Next
            ' Reached only when no site ID matched selectedWebsiteID.
            Return
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirPagesData", ex.Message)
            ' The outer handler also closes the connection, since the Finally block releases only
            ' the ServerManager and references.
            objDatabase.CloseConnection(conn)
        Finally
            Config = Nothing
            objWebConfigSection = Nothing
            iis.Dispose()
            iis = Nothing
            objDatabase = Nothing
        End Try
    End Sub
#End Region

#Region " CollectVirDirProviderData "
    ''' <summary>
    ''' No section is read here. The whole Configuration of each non-root application or virtual
    ''' directory is passed to getProviderProperties, and a nine-argument dataCollector constructor
    ''' without a section is used.
    ''' </summary>
    Private Sub CollectVirDirProviderData(ByVal selectedWebsiteID As String)

        Dim Config As Configuration = Nothing
        Dim objdataCollector As Object = Nothing
        Dim objDatabase As DataBase = Nothing
        Dim currentAppCount As Integer
        Dim currentVirDirCount As Integer
        Dim appCount, websiteCount, virDirCount As Integer
        Dim conn As Object = Nothing
        Dim websiteID As String = String.Empty
        Dim websitename As String = String.Empty
        Dim currentWebsiteCount As Integer
        Dim iis As ServerManager = Nothing
        ' Same as above: a connection failure to the remote server is not caught here.
        iis = ServerManager.OpenRemote(_serverName)
        objDatabase = New DataBase
        Try
            currentVirDirCount = 1
            currentAppCount = 1
            websiteCount = iis.Sites.Count()
            For currentWebsiteCount = 0 To websiteCount - 1
                Dim website As Site = iis.Sites(currentWebsiteCount)
                websiteID = website.Id
                websitename = website.Name
                ' String comparison against the converted site ID. Only the first match is
                ' processed.
                If selectedWebsiteID = websiteID Then
                    If objDatabase.OpenConnection(conn, _mdbPath) Then
                        If _IsApplicationLevel Then
                            For Each app As Microsoft.Web.Administration.Application In website.Applications
                                ' The root application is skipped below, so it is excluded from
                                ' the denominator.
                                appCount = website.Applications.Count - 1
                                Dim appname As String
                                appname = app.Path
                                If appname = "/" Then
                                Else
                                    appname = Mid(appname, InStrRev(appname, "/") + 1)
                                    Dim appPath As String = website.Name + app.Path

                                    Config = iis.GetWebConfiguration(appPath)

                                    ' This routine has no inner Try, so an error in loading or
                                    ' reading provider settings for one application goes to the
                                    ' outer Catch and ends collection for the site instead of
                                    ' skipping the item. The application call passes False in the
                                    ' fourth argument and True in the eighth; the
                                    ' virtual-directory call reverses both.
                                    objdataCollector = New dataCollector(_serverName, websitename, websiteID, False, appPath, appname, True, True, False)
                                    objdataCollector.getProviderProperties(Config, conn)
                                    ' Because nothing is skipped on error, every processed
                                    ' application advances the counter: with three non-root
                                    ' applications the reports are 33.3, 66.7 and 100.
                                    processStatusUpdater.OnProcessStatusUpdate("Processing '" + appname + "'", currentAppCount / appCount * 100)
                                    currentAppCount += 1
                                    objdataCollector = Nothing
                                End If
                                'code added to handle the start stop issue

                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    ' The run stops only if isCanceled is set after CancelProcess,
                                    ' and the connection is closed first.
                                    If isCanceled Then
                                        IscancelVirCollection = True
                                        objDatabase.CloseConnection(conn)
                                        Exit Sub
                                    End If
                                End If
                                'end
                            Next
                        Else
                            For Each app As Microsoft.Web.Administration.Application In website.Applications
                                ' Assumes one root virtual directory per application. The counter
                                ' restarts below for each application.
                                virDirCount = app.VirtualDirectories.Count - 1
                                currentVirDirCount = 1

                                For Each virDir As VirtualDirectory In app.VirtualDirectories
                                    Dim virdirname As String
                                    virdirname = virDir.Path
                                    If virdirname = "/" Then
                                    Else
                                        virdirname = Mid(virdirname, InStrRev(virdirname, "/") + 1)

                                        Dim virPath As String = website.Name + virDir.Path

                                        ' As in the other routines, the lookup path includes the
                                        ' application path, while virPath above omits it.
                                        Config = iis.GetWebConfiguration(website.Name + app.Path.TrimEnd("/"c) + virDir.Path)

                                        objdataCollector = New dataCollector(_serverName, websitename, websiteID, True, virPath, virdirname, True, False, False)
                                        ' Receives the Configuration itself rather than a section,
                                        ' so the collector does its own section lookups on it.
                                        objdataCollector.getProviderProperties(Config, conn)
                                        processStatusUpdater.OnProcessStatusUpdate("Processing '" + virdirname + "'", currentVirDirCount / virDirCount * 100)
                                        currentVirDirCount += 1
                                        objdataCollector = Nothing

                                    End If

                                    'code added to handle the start stop issue

                                    If processStatusUpdater.IsCancelRequested Then
                                        processStatusUpdater.CancelProcess()
                                        If isCanceled Then
                                            IscancelVirCollection = True
                                            objDatabase.CloseConnection(conn)
                                            Exit Sub
                                        End If
                                    End If
                                    'end

                                Next
                                ' A cancellation check between applications, after each
                                ' application's directory loop.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        IscancelVirCollection = True
                                        objDatabase.CloseConnection(conn)
                                        Exit Sub
                                    End If
                                End If
                                'end
                            Next
                        End If
                        ' The connection is closed on normal completion, and the Exit Sub below
                        ' stops the scan after the matching site.
                        objDatabase.CloseConnection(conn)
                    End If
                    Exit Sub
                Else
                End If
            Next
            Return
        Catch ex As Exception
            ' Any item failure ends up here, which logs the message and closes the connection.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirProviderData", ex.Message)
            objDatabase.CloseConnection(conn)
        Finally
            ' There is no section variable in this routine to release, so only the configuration,
            ' ServerManager and database references are handled.
            Config = Nothing
            iis.Dispose()
            iis = Nothing
            objDatabase = Nothing
        End Try
    End Sub
#End Region

End Class
#End Region

' Reads IIS settings for each virtual directory of one chosen site on a remote server and passes
' them, with an open database connection, to dataCollector. Five methods of the WebSites form
' follow the same path. Each opens a ServerManager on _serverName and walks the sites until one's
' Id matches the selected Id. It then opens the database at _mdbPath and, for each non-root
' virtual directory of each application, reads the configuration at that directory. The methods
' differ only in what they pass on: the asp, cgi, urlCompression or defaultDocument section, or
' for authentication the whole Configuration. All of them report progress and poll for
' cancellation through processStatusUpdater, set IscancelVirCollection when they stop early, and
' dispose the ServerManager in Finally.
#Region "Namespace imports"

Imports System
Imports System.Data.OleDb
Imports System.Drawing
Imports System.IO

Imports Microsoft.Web.Administration
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.Threading
Imports Pelvera.Office.Application.UI
Imports Pelvera.ARKIIS.Reporting
Imports Pelvera.ARKIIS.Common
Imports Pelvera.ReportViewer.Manager
Imports Pelvera.ARKIIS.UIManagement

#End Region

Partial Public Class [WebSites]
    Inherits System.Windows.Forms.Form

#Region "Declarations"


#End Region

#Region "Methods"
    ''' <summary>
    ''' Collects system.webServer/asp for the non-root virtual directories of the site whose Id
    ''' equals selectedWebsiteID. Nothing is read if no site matches or the database connection does
    ''' not open. Errors raised inside the Try are written to the error log and not rethrown.
    ''' </summary>
    Private Sub CollectVirDirASPSettingData(ByVal selectedWebsiteID As String)



        Dim objServerManager As ServerManager = Nothing
        Dim collGlobalAuth As ConfigurationSection = Nothing
        Dim struGlobalAuth As Configuration = Nothing
        ' Count holds the number of sites. Count2 is the current application's virtual directory
        ' count minus one and is used as the progress divisor. counter numbers the non-root
        ' directories within one application, starting at 1.
        Dim Count As Integer
        Dim Count2 As Integer
        Dim counter As Integer
        ' Declared As Object, so calls such as getASPSettings are late-bound and resolved at run
        ' time against the dataCollector instance.
        Dim MyStage As Object = Nothing
        ' Site.Id is converted to String on assignment, so the match below is a string comparison:
        ' selectedWebsiteID "1" matches Id 1, but "01" does not.
        Dim websiteIDCount As String = String.Empty
        Dim websiteName As String = String.Empty
        Dim connection As Object = Nothing
        Dim myDataBase As DataBase = Nothing
        ' OpenRemote creates the ServerManager, so all reads in this method come
        ' from the server named in _serverName.
        objServerManager = ServerManager.OpenRemote(_serverName)
        ' OpenRemote runs before the Try, so a failure there reaches the caller unlogged and
        ' without the Finally cleanup. The same connection object is passed to OpenConnection, to
        ' each dataCollector call and to CloseConnection.
        myDataBase = New DataBase
        Try
            counter = 1
            Count = objServerManager.Sites.Count
            ' Sites are scanned by index only to find the selected one. The Exit Sub after the
            ' match means later sites are never visited.
            For I As Integer = 0 To Count - 1
                Dim eachWebSite As Site = objServerManager.Sites.Item(I)
                Dim eachApp As Microsoft.Web.Administration.Application
                websiteIDCount = eachWebSite.Id
                websiteName = eachWebSite.Name
                If selectedWebsiteID = websiteIDCount Then
                    ' When the connection fails to open, no directory is read and control still
                    ' reaches the Exit Sub below.
                    If myDataBase.OpenConnection(connection, _mdbPath) Then
                        For Each eachApp In eachWebSite.Applications
                            ' Example: an application with directories "/", "/a" and "/b" gives
                            ' Count2 = 2. Because the root is skipped, this equals the number of
                            ' progress updates when the application has exactly one root entry.
                            Count2 = eachApp.VirtualDirectories.Count - 1
                            ' Reset for each application, so the reported percentage starts over
                            ' from the beginning for every application of the site.
                            counter = 1
                            For Each eachVirInApp As VirtualDirectory In eachApp.VirtualDirectories
                                Dim strVirPath As String = eachVirInApp.Path
                                ' The root entry "/" is not collected and does not advance
                                ' counter, but it is still followed by the cancellation check
                                ' below.
                                If Not strVirPath = "/" Then
                                    ' Keeps only the text after the last slash: "/images/icons"
                                    ' becomes "icons" and "/images" becomes "images". This short
                                    ' name is used in progress messages and handed to
                                    ' dataCollector.
                                    strVirPath = Mid(strVirPath, InStrRev(strVirPath, "/") + 1)
                                    ' Site name plus the directory path, e.g. "MySite" and
                                    ' "/images" give "MySite/images", stored with the row. The
                                    ' configuration is read with the application path between
                                    ' them, so inherited values are read as they apply there.
                                    Dim strWebSiteVirPath As String = eachWebSite.Name & eachVirInApp.Path
                                    ' TrimEnd drops the application's trailing slash before
                                    ' joining. For site "MySite" and directory "/images",
                                    ' application "/" gives "MySite/images" and application "/app"
                                    ' gives "MySite/app/images".
                                    struGlobalAuth = objServerManager.GetWebConfiguration(eachWebSite.Name & eachApp.Path.TrimEnd("/"c) & eachVirInApp.Path)

                                    ' Added asp tag support
                                    collGlobalAuth = struGlobalAuth.GetSection("system.webServer/asp")

                                    ' Added asp tags
                                    MyStage = New dataCollector(collGlobalAuth, _serverName, websiteName, websiteIDCount, True, strWebSiteVirPath, strVirPath, False, False, False, False)
                                    ' The collector is built around the asp section and the naming
                                    ' values above and receives the open connection; what it
                                    ' stores is decided inside dataCollector.
                                    MyStage.getASPSettings(connection)
                                    ' The "/" operator gives a Double here. With Count2 = 2, the
                                    ' first non-root directory reports 50 and the second reports
                                    ' 100.
                                    processStatusUpdater.OnProcessStatusUpdate("Processing '" & strVirPath & "'", (counter / Count2) * 100)
                                    counter = counter + 1
                                    ' Cleared after each directory, so a new collector is
                                    ' constructed for the next one.
                                    MyStage = Nothing
                                End If
                                ' Checked after each directory, root included. CancelProcess is
                                ' called first, and the method stops only when isCanceled is True
                                ' after that call; otherwise the loop continues.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        ' Records that virtual-directory collection ended early
                                        ' before the connection is closed and the method returns.
                                        IscancelVirCollection = True
                                        myDataBase.CloseConnection(connection)
                                        ' Leaving from inside the Try still runs the Finally
                                        ' block, so the ServerManager is disposed on cancellation
                                        ' too.
                                        Exit Sub
                                    End If
                                End If
                            Next
                            ' Repeats the cancellation decision once an application's directories
                            ' are done. This also covers an application with no directories, where
                            ' the inner check never runs.
                            If processStatusUpdater.IsCancelRequested Then
                                processStatusUpdater.CancelProcess()
                                If isCanceled Then
                                    IscancelVirCollection = True
                                    myDataBase.CloseConnection(connection)
                                    Exit Sub
                                End If
                            End If
                        Next
                        ' Reached only after every application of the matched site has been
                        ' processed without cancellation.
                        myDataBase.CloseConnection(connection)
                    End If
                    ' Exits once the matched site has been handled, whether or not the connection
                    ' opened.
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            ' Only the exception message is logged. CloseConnection runs even if the failure came
            ' before OpenConnection succeeded.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirASPSettingData", ex.Message)
            myDataBase.CloseConnection(connection)
        Finally
            ' Clearing these locals drops references, and the ServerManager is
            ' disposed.
            struGlobalAuth = Nothing
            ' The ServerManager disposal below is guarded, so it runs on the normal, cancel and
            ' error paths after the Try starts.
            collGlobalAuth = Nothing
            If objServerManager IsNot Nothing Then objServerManager.Dispose()
            objServerManager = Nothing
            myDataBase = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Collects authentication data for the selected site's non-root virtual directories along the
    ''' same path as the asp method. No section is extracted here: the collector is built without
    ''' one and gets the whole Configuration object instead.
    ''' </summary>
    Private Sub CollectVirDirAuthenticationData(ByVal selectedWebsiteID As String)
        Dim objServerManager As ServerManager = Nothing
        Dim struGlobalAuth As Configuration = Nothing
        Dim Count As Integer
        Dim Count2 As Integer
        Dim counter As Integer
        Dim MyStage As Object = Nothing
        Dim websiteName As String = String.Empty
        Dim websiteIDCount As String = String.Empty
        Dim connection As Object = Nothing
        Dim myDataBase As DataBase = Nothing
        objServerManager = ServerManager.OpenRemote(_serverName)
        myDataBase = New DataBase
        Try
            counter = 1
            Count = objServerManager.Sites.Count
            For I As Integer = 0 To Count - 1
                Dim eachWebSite As Site = objServerManager.Sites.Item(I)
                Dim eachApp As Microsoft.Web.Administration.Application
                websiteName = eachWebSite.Name
                websiteIDCount = eachWebSite.Id
                If selectedWebsiteID = websiteIDCount Then
                    If myDataBase.OpenConnection(connection, _mdbPath) Then
                        For Each eachApp In eachWebSite.Applications
                            ' Same divisor as the other methods: the directory count minus the
                            ' root entry, recalculated for each application.
                            Count2 = eachApp.VirtualDirectories.Count - 1
                            counter = 1
                            For Each eachVirInApp As VirtualDirectory In eachApp.VirtualDirectories
                                Dim strVirPath As String = eachVirInApp.Path
                                If Not strVirPath = "/" Then
                                    strVirPath = Mid(strVirPath, InStrRev(strVirPath, "/") + 1)
                                    Dim strWebSiteVirPath As String = eachWebSite.Name & eachVirInApp.Path
                                    ' Same path rule as the others: site name, application path
                                    ' without its trailing slash, then the directory path.
                                    struGlobalAuth = objServerManager.GetWebConfiguration(eachWebSite.Name & eachApp.Path.TrimEnd("/"c) & eachVirInApp.Path)
                                    ' This constructor form takes no section and one flag fewer
                                    ' than the form used by the other four methods.
                                    MyStage = New dataCollector(_serverName, websiteName, websiteIDCount, True, strWebSiteVirPath, strVirPath, False, False, False)
                                    ' The Configuration at the directory's path is passed together
                                    ' with the connection, so getAuthenticationProperties does its
                                    ' own reading from it.
                                    MyStage.getAuthenticationProperties(struGlobalAuth, connection)
                                    processStatusUpdater.OnProcessStatusUpdate("Processing '" & strVirPath & "'", (counter / Count2) * 100)
                                    counter = counter + 1
                                    MyStage = Nothing

                                End If
                                ' Stops only when a cancel was requested and isCanceled is True
                                ' after CancelProcess. The connection is closed before returning.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        IscancelVirCollection = True
                                        myDataBase.CloseConnection(connection)
                                        Exit Sub
                                    End If
                                End If
                            Next
                            If processStatusUpdater.IsCancelRequested Then
                                processStatusUpdater.CancelProcess()
                                If isCanceled Then
                                    IscancelVirCollection = True
                                    myDataBase.CloseConnection(connection)
                                    Exit Sub
                                End If
                            End If
                        Next
                        myDataBase.CloseConnection(connection)
                    End If
                    ' The loop ends after the matched site; other sites are ignored.
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            ' Logged under this method's name so log entries show which collection failed.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirAuthenticationData", ex.Message)
            myDataBase.CloseConnection(connection)
        Finally
            ' Only a Configuration reference exists in this method, so there is no section
            ' variable to clear.
            struGlobalAuth = Nothing
            If objServerManager IsNot Nothing Then objServerManager.Dispose()
            objServerManager = Nothing
            myDataBase = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Collects system.webServer/cgi for the selected site's non-root virtual directories,
    ''' following the same site match, connection, progress and cancellation steps as the asp
    ''' method.
    ''' </summary>
    Private Sub CollectVirDirCGIData(ByVal selectedWebsiteID As String)
        Dim objServerManager As ServerManager = Nothing
        Dim collGlobalAuth As ConfigurationSection = Nothing
        Dim struGlobalAuth As Configuration = Nothing
        Dim Count As Integer
        Dim Count2 As Integer
        Dim counter As Integer
        Dim MyStage As Object = Nothing
        Dim websiteIDCount As String = String.Empty
        Dim websiteName As String = String.Empty
        Dim connection As Object = Nothing
        Dim myDataBase As DataBase = Nothing
        objServerManager = ServerManager.OpenRemote(_serverName)
        myDataBase = New DataBase
        Try
            counter = 1
            Count = objServerManager.Sites.Count
            For I As Integer = 0 To Count - 1
                Dim eachWebSite As Site = objServerManager.Sites.Item(I)
                Dim eachApp As Microsoft.Web.Administration.Application
                websiteIDCount = eachWebSite.Id
                websiteName = eachWebSite.Name
                If selectedWebsiteID = websiteIDCount Then
                    If myDataBase.OpenConnection(connection, _mdbPath) Then
                        For Each eachApp In eachWebSite.Applications
                            ' Progress for each application runs from counter / Count2; an
                            ' application whose only directory is the root reports nothing.
                            Count2 = eachApp.VirtualDirectories.Count - 1
                            counter = 1
                            For Each eachVirInApp As VirtualDirectory In eachApp.VirtualDirectories
                                Dim strVirPath As String = eachVirInApp.Path
                                If Not strVirPath = "/" Then
                                    strVirPath = Mid(strVirPath, InStrRev(strVirPath, "/") + 1)
                                    Dim strWebSiteVirPath As String = eachWebSite.Name & eachVirInApp.Path
                                    ' Reads configuration at the combined site, application and
                                    ' directory path, so the cgi section reflects what applies at
                                    ' that directory.
                                    struGlobalAuth = objServerManager.GetWebConfiguration(eachWebSite.Name & eachApp.Path.TrimEnd("/"c) & eachVirInApp.Path)

                                    ' Added cgi tag support
                                    collGlobalAuth = struGlobalAuth.GetSection("system.webServer/cgi")
                                    ' Added cgi tags
                                    MyStage = New dataCollector(collGlobalAuth, _serverName, websiteName, websiteIDCount, True, strWebSiteVirPath, strVirPath, False, False, False, False)
                                    ' The collector was built around the cgi section and receives
                                    ' the shared open connection.
                                    MyStage.getCGIProperties(connection)
                                    processStatusUpdater.OnProcessStatusUpdate("Processing '" & strVirPath & "'", (counter / Count2) * 100)
                                    counter = counter + 1
                                    MyStage = Nothing
                                End If
                                ' Per-directory cancellation check; the root entry is checked even
                                ' though it is not collected.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        IscancelVirCollection = True
                                        myDataBase.CloseConnection(connection)
                                        Exit Sub
                                    End If
                                End If
                            Next
                            If processStatusUpdater.IsCancelRequested Then
                                processStatusUpdater.CancelProcess()
                                If isCanceled Then
                                    IscancelVirCollection = True
                                    myDataBase.CloseConnection(connection)
                                    Exit Sub
                                End If
                            End If
                        Next
                        ' Closed here only when the loops finish without cancellation; the cancel
                        ' and error paths close it themselves.
                        myDataBase.CloseConnection(connection)
                    End If
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            ' The exception is logged and swallowed; the Finally block below still disposes the
            ' ServerManager.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirCGIData", ex.Message)
            myDataBase.CloseConnection(connection)
        Finally
            struGlobalAuth = Nothing
            collGlobalAuth = Nothing
            If objServerManager IsNot Nothing Then objServerManager.Dispose()
            objServerManager = Nothing
            myDataBase = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Collects system.webServer/urlCompression for the non-root virtual directories of the
    ''' selected site, with the same structure as the asp method but its own variable names.
    ''' </summary>
    Private Sub CollectVirDirCompression(ByVal selectedWebsiteID As String)

        Dim objServerManager As ServerManager = Nothing
        Dim collGlobalCompression As ConfigurationSection = Nothing
        Dim struGlobalCompression As Configuration = Nothing
        Dim Count As Integer
        Dim Count2 As Integer
        Dim counter As Integer
        Dim MyStage As Object = Nothing
        Dim websiteIDCount As String = String.Empty
        Dim websiteName As String = String.Empty
        Dim connection As Object = Nothing
        Dim myDataBase As DataBase = Nothing
        objServerManager = ServerManager.OpenRemote(_serverName)
        myDataBase = New DataBase
        Try
            counter = 1
            Count = objServerManager.Sites.Count
            For I As Integer = 0 To Count - 1
                Dim eachWebSite As Site = objServerManager.Sites.Item(I)
                Dim eachApp As Microsoft.Web.Administration.Application
                websiteIDCount = eachWebSite.Id
                websiteName = eachWebSite.Name
                If selectedWebsiteID = websiteIDCount Then
                    If myDataBase.OpenConnection(connection, _mdbPath) Then
                        For Each eachApp In eachWebSite.Applications
                            Count2 = eachApp.VirtualDirectories.Count - 1
                            counter = 1
                            For Each eachVirInApp As VirtualDirectory In eachApp.VirtualDirectories
                                Dim strVirPath As String = eachVirInApp.Path
                                If Not strVirPath = "/" Then
                                    strVirPath = Mid(strVirPath, InStrRev(strVirPath, "/") + 1)
                                    ' Site name joined with the full virtual path, e.g. "MySite"
                                    ' and "/static/css" give "MySite/static/css". This value is
                                    ' passed to dataCollector, unlike the shortened "css".
                                    Dim strWebSiteVirPath As String = eachWebSite.Name & eachVirInApp.Path
                                    ' Configuration read at "site name + application path + virtual
                                    ' path", so the values reflect what applies at that directory.
                                    struGlobalCompression = objServerManager.GetWebConfiguration(eachWebSite.Name & eachApp.Path.TrimEnd("/"c) & eachVirInApp.Path)

                                    ' Added urlCompression tag support
                                    collGlobalCompression = struGlobalCompression.GetSection("system.webServer/urlCompression")
                                    ' Added urlCompression tags
                                    MyStage = New dataCollector(collGlobalCompression, _serverName, websiteName, websiteIDCount, True, strWebSiteVirPath, strVirPath, False, False, False, False)
                                    ' The collector wraps the urlCompression section read at this
                                    ' directory and receives the shared connection.
                                    MyStage.getCompressionProperties(connection)
                                    ' The percentage is relative to the current application only,
                                    ' so it returns to low values when the next application
                                    ' starts.
                                    processStatusUpdater.OnProcessStatusUpdate("Processing '" & strVirPath & "'", (counter / Count2) * 100)
                                    counter = counter + 1
                                    MyStage = Nothing
                                End If
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        IscancelVirCollection = True
                                        myDataBase.CloseConnection(connection)
                                        Exit Sub
                                    End If
                                End If
                            Next
                            ' Application-level cancellation check, taken after each application's
                            ' directories are processed.
                            If processStatusUpdater.IsCancelRequested Then
                                processStatusUpdater.CancelProcess()
                                If isCanceled Then
                                    IscancelVirCollection = True
                                    myDataBase.CloseConnection(connection)
                                    Exit Sub
                                End If
                            End If
                        Next
                        myDataBase.CloseConnection(connection)
                    End If
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            ' Logged under "CollectVirDirCompression" together with the exception message.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirCompression", ex.Message)
            myDataBase.CloseConnection(connection)
        Finally
            struGlobalCompression = Nothing
            collGlobalCompression = Nothing
            ' Disposal runs here whether the method finished, was cancelled or failed inside the
            ' Try.
            If objServerManager IsNot Nothing Then objServerManager.Dispose()
            objServerManager = Nothing
            myDataBase = Nothing
        End Try
    End Sub


    ''' <summary>
    ''' Collects system.webServer/defaultDocument for the selected site's non-root virtual
    ''' directories, following the same steps as the other collectors but with its own ServerManager
    ''' variable.
    ''' </summary>
    Private Sub CollectVirDirDefaultDocData(ByVal selectedWebsiteID As String)

        Dim objServerManagerDefaultDoc As ServerManager = Nothing
        Dim struGlobalAuthDefaultDoc As Configuration = Nothing
        Dim collGlobalAuthDefaultDoc As ConfigurationSection = Nothing
        Dim Count As Integer
        Dim Count2 As Integer
        Dim counter As Integer
        Dim MyStage As Object = Nothing
        Dim websiteIDCount As String = String.Empty
        Dim websiteName As String = String.Empty
        Dim connection As Object = Nothing
        Dim myDataBase As DataBase = Nothing
        ' This ServerManager is separate from those of the other methods and lives only for this
        ' call.
        objServerManagerDefaultDoc = ServerManager.OpenRemote(_serverName)
        myDataBase = New DataBase
        Try
            counter = 1
            Count = objServerManagerDefaultDoc.Sites.Count
            For I As Integer = 0 To Count - 1
                Dim eachWebSite As Site = objServerManagerDefaultDoc.Sites.Item(I)
                Dim eachApp As Microsoft.Web.Administration.Application
                websiteIDCount = eachWebSite.Id
                websiteName = eachWebSite.Name
                If selectedWebsiteID = websiteIDCount Then
                    If myDataBase.OpenConnection(connection, _mdbPath) Then
                        For Each eachApp In eachWebSite.Applications
                            Count2 = eachApp.VirtualDirectories.Count - 1
                            counter = 1
                            For Each eachVirInApp As VirtualDirectory In eachApp.VirtualDirectories
                                Dim strVirPath As String = eachVirInApp.Path
                                If Not strVirPath = "/" Then
                                    strVirPath = Mid(strVirPath, InStrRev(strVirPath, "/") + 1)
                                    Dim strWebSiteVirPath As String = eachWebSite.Name & eachVirInApp.Path
                                    ' For the root application "/", TrimEnd yields "", so site
                                    ' "MySite" and directory "/docs" give "MySite/docs".
                                    struGlobalAuthDefaultDoc = objServerManagerDefaultDoc.GetWebConfiguration(eachWebSite.Name & eachApp.Path.TrimEnd("/"c) & eachVirInApp.Path)
                                    ' Added default document Tag Settings
                                    collGlobalAuthDefaultDoc = struGlobalAuthDefaultDoc.GetSection("system.webServer/defaultDocument")
                                    ' Added defaultdocument tags
                                    MyStage = New dataCollector(collGlobalAuthDefaultDoc, _serverName, websiteName, websiteIDCount, True, strWebSiteVirPath, strVirPath, False, False, False, False)
                                    ' The collector wraps the defaultDocument section read at this
                                    ' directory and receives the open connection.
                                    MyStage.getDefaultDocument(connection)
                                    processStatusUpdater.OnProcessStatusUpdate("Processing '" & strVirPath & "'", (counter / Count2) * 100)
                                    counter = counter + 1
                                    MyStage = Nothing
                                End If
                                ' When cancellation takes effect, IscancelVirCollection is set and
                                ' the connection is closed before returning.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        IscancelVirCollection = True
                                        myDataBase.CloseConnection(connection)
                                        Exit Sub
                                    End If
                                End If
                            Next
                            If processStatusUpdater.IsCancelRequested Then
                                processStatusUpdater.CancelProcess()
                                If isCanceled Then
                                    IscancelVirCollection = True
                                    myDataBase.CloseConnection(connection)
                                    Exit Sub
                                End If
                            End If
                        Next
                        ' Closed after all of the site's applications are processed.
                        myDataBase.CloseConnection(connection)
                    End If
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            ' Logs only ex.Message; the connection is closed afterwards whether or not it was
            ' opened.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirDefaultDocData", ex.Message)
            myDataBase.CloseConnection(connection)
        Finally
            struGlobalAuthDefaultDoc = Nothing
            collGlobalAuthDefaultDoc = Nothing
            ' Guarded dispose of this method's own ServerManager, run from Finally on every path
            ' through the Try.
            If objServerManagerDefaultDoc IsNot Nothing Then objServerManagerDefaultDoc.Dispose()
            objServerManagerDefaultDoc = Nothing
            myDataBase = Nothing
        End Try
    End Sub


#End Region

End Class

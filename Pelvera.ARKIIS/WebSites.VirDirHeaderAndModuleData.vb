' Reads IIS configuration for each virtual directory of one website on a remote server and hands
' it to the Reporting data collector, which writes it through an open database connection. Each of
' the four collection methods opens a ServerManager on _serverName and scans the sites for the one
' whose Id matches the given ID. It then opens the database at _mdbPath and walks every
' application and its non-root virtual directories. For each directory it loads the web
' configuration at that path, passes it (or one section of it) to a new dataCollector, and reports
' progress through processStatusUpdater. Between directories and between applications the methods
' check for a cancel request and read isCanceled, which the ProcessCancel handler at the end of
' the file sets from the user's answer.
Imports Microsoft.Web.Administration
Imports Pelvera.ARKIIS.Common
Imports name = Pelvera.ARKIIS.Reporting
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.Logging

Partial Public Class WebSites
    Inherits System.Windows.Forms.Form
    Implements IToolBarUpdate
    Implements IWebSitesInfo
    Implements IFavoriteGroupsInfo

    ' Defined for getting Server Name 

#Region " IIS Data Collection for Virtual Directory "

#Region " Collecting Virtual Directory HTTPHeaders Information "
    ''' <summary>
    ''' Collects HTTP response header settings for every non-root virtual directory of the site
    ''' whose Id equals selectedWebsiteID. Unlike the other three methods it passes the whole
    ''' Configuration object to getHTTPHeadersProperties rather than one section. If no site
    ''' matches, the loop ends without touching the database, and the method only disposes the
    ''' server manager.
    ''' </summary>
    Private Sub CollectVirDirHTTPHeadersData(ByVal selectedWebsiteID As String)

        Dim iisManager As ServerManager = Nothing
        Dim appconfig As Configuration = Nothing
        Dim urlCollectionCount, appCollectionCount As Integer
        Dim count As Integer
        Dim connObject As Object = Nothing
        Dim ce_virtualDirectory As Object = Nothing
        Dim dbConn As Common.DataBase = Nothing
        Dim dataRowNumber As Integer = 1
        Dim strSiteName As String = String.Empty
        Dim selectedWebsiteMetabaseID As String = String.Empty

        ''----------------------------Related to Login to Remote Machine------------------''
        iisManager = ServerManager.OpenRemote(_serverName)
        ' The DataBase helper is created before Try so that the Catch block can always call
        ' CloseConnection on it. The connection itself is opened only once the matching site is
        ' found. OpenRemote runs just above and outside the Try, so an exception there leaves the
        ' method before Finally is reached.
        dbConn = New DataBase
        Try
            ' The site count is read once, and sites are then fetched by index from 0 to count
            ' minus 1.
            appCollectionCount = iisManager.Sites.Count
            For count = 0 To appCollectionCount - 1

                ''#####################This is for website level collection###############''
                Dim ws As Microsoft.Web.Administration.Site
                ws = iisManager.Sites.Item(count)
                strSiteName = ws.Name
                ' Site IDs are compared as strings, so selectedWebsiteID must be the plain decimal
                ' text of the Id. For example, "1" matches a site with Id 1 but "01" does not.
                selectedWebsiteMetabaseID = CStr(ws.Id)
                If selectedWebsiteID = selectedWebsiteMetabaseID Then
                    ' The database is opened only for the matching site. If opening fails the
                    ' method returns at once, no row is written, and Finally still disposes the
                    ' server manager.
                    If Not dbConn.OpenConnection(connObject, _mdbPath) Then
                        ' Error Msg
                        Return
                    End If
                    Dim appObj As Microsoft.Web.Administration.Application
                    For Each appObj In ws.Applications
                        ' The progress denominator is the directory count minus one, which equals
                        ' the number of non-root directories when the application has exactly one
                        ' "/" entry. With "/", "/a" and "/b" it is 2, so the two processed
                        ' directories report 50 and 100 percent.
                        urlCollectionCount = appObj.VirtualDirectories.Count - 1
                        dataRowNumber = 1
                        Dim vDir As VirtualDirectory
                        For Each vDir In appObj.VirtualDirectories

                            ''((----------------------------------Getting Virtual Directory Path------------------------------))''
                            Dim _virPath As String = vDir.Path
                            ' The root directory "/" is skipped, so only nested virtual
                            ' directories are collected. The cancel check below still runs for the
                            ' root.
                            If Not _virPath = "/" Then
                                ' Keeps only the last path segment for display and storage. In
                                ' "/images/icons" the last "/" is at position 8, so Mid starts at
                                ' 9 and gives "icons"; "/images" gives "images".
                                _virPath = Mid(_virPath, InStrRev(_virPath, "/") + 1)

                                ' Joins the site name and the directory path, so "Default Web Site"
                                ' and "/images" give "Default Web Site/images". The configuration
                                ' is read with the application path between them.
                                Dim _DirPath As String = ws.Name + vDir.Path

                                ''--------------------------Getting Web Configuration Object----------------------------------''
                                appconfig = iisManager.GetWebConfiguration(ws.Name + appObj.Path.TrimEnd("/"c) + vDir.Path)
                                ''--------------------------------------------------------------------------------------------''

                                ce_virtualDirectory = New name.dataCollector(_serverName, strSiteName, selectedWebsiteMetabaseID, True, _DirPath, _virPath, False, False, False)
                                ' ce_virtualDirectory is declared As Object, so this call is bound
                                ' at run time. The name must match a public member of
                                ' dataCollector, otherwise a MissingMemberException is raised and
                                ' handled by the Catch below. The connection passed in is the one
                                ' opened for this site.
                                ce_virtualDirectory.getHTTPHeadersProperties(appconfig, connObject)

                                ' dataRowNumber counts directories within the current application
                                ' and is reset for each application.
                                processStatusUpdater.OnProcessStatusUpdate("Processing '" + _virPath + "'", CInt(dataRowNumber / urlCollectionCount * 100))
                                dataRowNumber += 1
                                ' Clearing the reference after each directory means a fresh
                                ' collector is built for the next one, and none is reused across
                                ' directories.
                                ce_virtualDirectory = Nothing
                            End If
                            ' This check runs after every directory, including the skipped root,
                            ' so a cancel takes effect before the next directory's configuration
                            ' is read. CancelProcess is called first and isCanceled is read right
                            ' after; the ProcessCancel handler in this file is where isCanceled
                            ' gets its value. If isCanceled is False the loop simply continues.
                            If processStatusUpdater.IsCancelRequested Then
                                processStatusUpdater.CancelProcess()
                                If isCanceled Then
                                    ' IscancelVirCollection records for the rest of the class that
                                    ' virtual directory collection stopped early. The connection
                                    ' is closed here because Exit Sub skips the close after the
                                    ' loops, while Finally still disposes the server manager.
                                    IscancelVirCollection = True
                                    dbConn.CloseConnection(connObject)
                                    Exit Sub
                                End If
                            End If
                        Next
                        ' Repeats the check once an application's directories are done, so a
                        ' cancel is also noticed between applications.
                        If processStatusUpdater.IsCancelRequested Then
                            processStatusUpdater.CancelProcess()
                            If isCanceled Then
                                IscancelVirCollection = True
                                dbConn.CloseConnection(connObject)
                                Exit Sub
                            End If
                        End If
                    Next

                    ''--------------------------Closing Connection----------------------------------''
                    dbConn.CloseConnection(connObject)
                    ''------------------------------------------------------------------------------''
                    Exit For
                End If
            Next

        Catch ex As Exception
            ' Any failure inside the loops, including a failed late-bound call or configuration
            ' read, is only logged with its message. The connection is then closed, and the caller
            ' gets neither an exception nor a result flag.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirHTTPHeadersData", ex.Message)
            dbConn.CloseConnection(connObject)
        Finally
            appconfig = Nothing
            ' The ServerManager is disposed on every path that reaches Finally: normal end, the
            ' early Return, cancel and exception.
            If iisManager IsNot Nothing Then iisManager.Dispose()
            iisManager = Nothing
            dbConn = Nothing
        End Try

    End Sub
#End Region

#Region " Collecting Virtual Directory MimeType Information "
    ''' <summary>
    ''' Collects MIME type mappings from the system.webServer/staticContent section for every
    ''' non-root virtual directory of the matching site. Site lookup, connection handling, progress
    ''' and cancel handling match the HTTP header method; only the section and the collector call
    ''' differ.
    ''' </summary>
    Private Sub CollectVirDirMIMETypeData(ByVal selectedWebsiteID As String)

        Dim iisManager As ServerManager = Nothing
        Dim appconfig As Configuration = Nothing
        Dim urlCollectionCount, appCollectionCount As Integer
        Dim count As Integer
        Dim connObject As Object = Nothing
        Dim targetSection As ConfigurationSection = Nothing
        Dim ce_virtualDirectory As Object = Nothing
        Dim dbConn As Common.DataBase = Nothing
        Dim dataRowNumber As Integer = 1
        Dim strSiteName As String = String.Empty
        Dim selectedWebsiteMetabaseID As String = String.Empty

        ''----------------------------Related to Login to Remote Machine------------------''
        iisManager = ServerManager.OpenRemote(_serverName)
        dbConn = New DataBase
        Try
            appCollectionCount = iisManager.Sites.Count
            For count = 0 To appCollectionCount - 1
                Dim ws As Microsoft.Web.Administration.Site
                ws = iisManager.Sites.Item(count)
                selectedWebsiteMetabaseID = CStr(ws.Id)
                strSiteName = ws.Name

                ' Only the first site whose Id matches is processed, because Exit For after the
                ' applications loop ends the scan.
                If selectedWebsiteID = selectedWebsiteMetabaseID Then
                    If Not dbConn.OpenConnection(connObject, _mdbPath) Then
                        ' Error Msg
                        Return
                    End If
                    Dim appObj As Microsoft.Web.Administration.Application
                    For Each appObj In ws.Applications
                        urlCollectionCount = appObj.VirtualDirectories.Count - 1
                        dataRowNumber = 1
                        Dim vDir As VirtualDirectory
                        For Each vDir In appObj.VirtualDirectories

                            ''((----------------------------------Getting Virtual Directory Path------------------------------))''
                            Dim _virPath As String = vDir.Path
                            If Not _virPath = "/" Then
                                _virPath = Mid(_virPath, InStrRev(_virPath, "/") + 1)

                                Dim _DirPath As String = ws.Name + vDir.Path

                                ''--------------------------Getting Web Configuration Object----------------------------------''
                                appconfig = iisManager.GetWebConfiguration(ws.Name + appObj.Path.TrimEnd("/"c) + vDir.Path)
                                ''--------------------------------------------------------------------------------------------''
                                ''--------------------------Getting the configuration section-----------------------------------''
                                targetSection = appconfig.GetSection("system.webServer/staticContent")

                                ' The section comes from the configuration at the site name, then
                                ' the application path without its trailing "/", then the
                                ' directory path. Application "/shop" and directory "/img" in
                                ' "Default Web Site" give "Default Web Site/shop/img", while the
                                ' root application "/" contributes nothing. This constructor
                                ' overload takes the section first and one more Boolean than the
                                ' HTTP header call.
                                ce_virtualDirectory = New name.dataCollector(targetSection, _serverName, strSiteName, selectedWebsiteMetabaseID, True, _DirPath, _virPath, False, False, False, False)
                                ' The member name is spelled getMIMETypePropeties. Because the
                                ' call is late bound, it must match dataCollector's member exactly
                                ' as written.
                                ce_virtualDirectory.getMIMETypePropeties(connObject)

                                processStatusUpdater.OnProcessStatusUpdate("Processing '" + _virPath + "'", CInt(dataRowNumber / urlCollectionCount * 100))
                                dataRowNumber += 1
                                ce_virtualDirectory = Nothing
                            End If
                            If processStatusUpdater.IsCancelRequested Then
                                processStatusUpdater.CancelProcess()
                                If isCanceled Then
                                    IscancelVirCollection = True
                                    dbConn.CloseConnection(connObject)
                                    Exit Sub
                                End If
                            End If
                        Next
                        If processStatusUpdater.IsCancelRequested Then
                            processStatusUpdater.CancelProcess()
                            If isCanceled Then
                                IscancelVirCollection = True
                                dbConn.CloseConnection(connObject)
                                Exit Sub
                            End If
                        End If
                    Next

                    ''--------------------------Closing Connection----------------------------------''
                    dbConn.CloseConnection(connObject)
                    ''------------------------------------------------------------------------------''
                    Exit For
                End If
            Next

        Catch ex As Exception
            ' Failures are logged under this method's own name, so the log shows which collection
            ' pass failed.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirMIMETypeData", ex.Message)
            dbConn.CloseConnection(connObject)
        Finally
            appconfig = Nothing
            targetSection = Nothing
            If iisManager IsNot Nothing Then iisManager.Dispose()
            iisManager = Nothing
            dbConn = Nothing
        End Try
    End Sub
#End Region

#Region " Collecting Virtual Directory Modules Information "

    ''' <summary>
    ''' Collects the module list from system.webServer/modules for each non-root virtual directory
    ''' of the matching site. It uses the same site lookup, connection, progress and cancel steps as
    ''' the other collectors.
    ''' </summary>
    Private Sub CollectVirDirModuleData(ByVal selectedWebsiteID As String)

        Dim iisManager As ServerManager = Nothing
        Dim appconfig As Configuration = Nothing
        Dim urlCollectionCount, appCollectionCount As Integer
        Dim count As Integer
        Dim connObject As Object = Nothing
        Dim targetSection As ConfigurationSection = Nothing
        Dim ce_virtualDirectory As Object = Nothing
        Dim strSiteName As String = String.Empty
        Dim dbConn As Common.DataBase = Nothing
        Dim dataRowNumber As Integer = 1
        Dim selectedWebsiteMetabaseID As String = String.Empty
        ''----------------------------Related to Login to Remote Machine------------------''
        iisManager = ServerManager.OpenRemote(_serverName)
        dbConn = New DataBase
        Try
            appCollectionCount = iisManager.Sites.Count
            For count = 0 To appCollectionCount - 1
                Dim ws As Microsoft.Web.Administration.Site
                ws = iisManager.Sites.Item(count)
                selectedWebsiteMetabaseID = CStr(ws.Id)
                strSiteName = ws.Name

                If selectedWebsiteID = selectedWebsiteMetabaseID Then
                    If Not dbConn.OpenConnection(connObject, _mdbPath) Then
                        ' Error Msg
                        Return
                    End If
                    Dim appObj As Microsoft.Web.Administration.Application
                    For Each appObj In ws.Applications
                        urlCollectionCount = appObj.VirtualDirectories.Count - 1
                        dataRowNumber = 1
                        Dim vDir As VirtualDirectory
                        For Each vDir In appObj.VirtualDirectories

                            ''((----------------------------------Getting Virtual Directory Path------------------------------))''
                            Dim _virPath As String = vDir.Path
                            ' Again only nested directories are collected; the root "/" of each
                            ' application is passed over but still reaches the cancel check.
                            If Not _virPath = "/" Then
                                _virPath = Mid(_virPath, InStrRev(_virPath, "/") + 1)

                                Dim _DirPath As String = ws.Name + vDir.Path

                                ''--------------------------Getting Web Configuration Object----------------------------------''
                                appconfig = iisManager.GetWebConfiguration(ws.Name + appObj.Path.TrimEnd("/"c) + vDir.Path)
                                ''--------------------------------------------------------------------------------------------''

                                ''--------------------------Getting the configuration section-----------------------------------''
                                targetSection = appconfig.GetSection("system.webServer/modules")
                                ' A new collector is built per directory with that directory's
                                ' modules section, so each call to getModuleCollectionProperties
                                ' sees one directory's data.
                                ce_virtualDirectory = New name.dataCollector(targetSection, _serverName, strSiteName, selectedWebsiteMetabaseID, True, _DirPath, _virPath, False, False, False, False)
                                ce_virtualDirectory.getModuleCollectionProperties(connObject)

                                processStatusUpdater.OnProcessStatusUpdate("Processing '" + _virPath + "'", CInt(dataRowNumber / urlCollectionCount * 100))
                                dataRowNumber += 1
                                ce_virtualDirectory = Nothing
                            End If
                            If processStatusUpdater.IsCancelRequested Then
                                processStatusUpdater.CancelProcess()
                                If isCanceled Then
                                    IscancelVirCollection = True
                                    dbConn.CloseConnection(connObject)
                                    Exit Sub
                                End If
                            End If
                        Next
                        ' Cancel point between applications. Without it, a request made after an
                        ' application's last directory would only be seen inside the next
                        ' application.
                        If processStatusUpdater.IsCancelRequested Then
                            processStatusUpdater.CancelProcess()
                            If isCanceled Then
                                IscancelVirCollection = True
                                dbConn.CloseConnection(connObject)
                                Exit Sub
                            End If
                        End If
                    Next
                    ''--------------------------Closing Connection----------------------------------''
                    dbConn.CloseConnection(connObject)
                    ''------------------------------------------------------------------------------''
                    Exit For
                End If
            Next

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirModuleData", ex.Message)
            dbConn.CloseConnection(connObject)
        Finally
            appconfig = Nothing
            targetSection = Nothing
            If iisManager IsNot Nothing Then iisManager.Dispose()
            iisManager = Nothing
            dbConn = Nothing
        End Try

    End Sub
#End Region

#Region " Collecting Virtual Directory Caching Information "
    ''' <summary>
    ''' Collects caching settings from system.webServer/caching for each non-root virtual directory
    ''' of the matching site. The method name is spelled "Catching", and callers must use that
    ''' spelling.
    ''' </summary>
    Private Sub CollectVirDirCatchingData(ByVal selectedWebsiteID As String)

        Dim iisManager As ServerManager = Nothing
        Dim appconfig As Configuration = Nothing
        Dim urlCollectionCount, appCollectionCount As Integer
        Dim count As Integer
        Dim connObject As Object = Nothing
        Dim targetSection As ConfigurationSection = Nothing
        Dim ce_virtualDirectory As Object = Nothing
        Dim dbConn As Common.DataBase = Nothing
        Dim dataRowNumber As Integer = 1
        Dim strSiteName As String = String.Empty
        Dim selectedWebsiteMetabaseID As String = String.Empty
        ''----------------------------Related to Login to Remote Machine------------------''
        iisManager = ServerManager.OpenRemote(_serverName)
        dbConn = New DataBase
        Try
            appCollectionCount = iisManager.Sites.Count
            For count = 0 To appCollectionCount - 1
                Dim ws As Microsoft.Web.Administration.Site
                ws = iisManager.Sites.Item(count)
                selectedWebsiteMetabaseID = CStr(ws.Id)
                strSiteName = ws.Name

                ' When the site matches, the connection is opened once and shared by every
                ' application and directory of that site until the loops end, a cancel occurs or
                ' an exception is caught.
                If selectedWebsiteID = selectedWebsiteMetabaseID Then
                    If Not dbConn.OpenConnection(connObject, _mdbPath) Then
                        ' Error Msg
                        Return
                    End If
                    Dim appObj As Microsoft.Web.Administration.Application
                    For Each appObj In ws.Applications
                        urlCollectionCount = appObj.VirtualDirectories.Count - 1
                        dataRowNumber = 1
                        Dim vDir As VirtualDirectory
                        For Each vDir In appObj.VirtualDirectories

                            ''((----------------------------------Getting Virtual Directory Path------------------------------))''
                            Dim _virPath As String = vDir.Path
                            If Not _virPath = "/" Then
                                _virPath = Mid(_virPath, InStrRev(_virPath, "/") + 1)

                                Dim _DirPath As String = ws.Name + vDir.Path

                                ''--------------------------Getting Web Configuration Object----------------------------------''
                                appconfig = iisManager.GetWebConfiguration(ws.Name + appObj.Path.TrimEnd("/"c) + vDir.Path)
                                ''--------------------------------------------------------------------------------------------''
                                targetSection = appconfig.GetSection("system.webServer/caching")
                                ce_virtualDirectory = New name.dataCollector(targetSection, _serverName, strSiteName, selectedWebsiteMetabaseID, True, _DirPath, _virPath, False, False, False, False)
                                ce_virtualDirectory.getCachingProperties(connObject)
                                ' CInt rounds to the nearest even integer on halves. With "/" plus
                                ' three nested directories the denominator is 3, so the steps
                                ' report 33, 67 and 100 percent.
                                processStatusUpdater.OnProcessStatusUpdate("Processing '" + _virPath + "'", CInt(dataRowNumber / urlCollectionCount * 100))
                                dataRowNumber += 1
                                ce_virtualDirectory = Nothing
                            End If
                            ' As in the other collectors, the cancel request is acted on only when
                            ' isCanceled is True after CancelProcess returns.
                            If processStatusUpdater.IsCancelRequested Then
                                processStatusUpdater.CancelProcess()
                                If isCanceled Then
                                    IscancelVirCollection = True
                                    dbConn.CloseConnection(connObject)
                                    Exit Sub
                                End If
                            End If
                        Next
                        If processStatusUpdater.IsCancelRequested Then
                            processStatusUpdater.CancelProcess()
                            If isCanceled Then
                                IscancelVirCollection = True
                                dbConn.CloseConnection(connObject)
                                Exit Sub
                            End If
                        End If
                    Next
                    ''--------------------------Closing Connection----------------------------------''
                    dbConn.CloseConnection(connObject)
                    ''------------------------------------------------------------------------------''
                    Exit For
                End If
            Next

        Catch ex As Exception
            ' The error message alone is logged, and the method returns normally after Finally
            ' runs.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirCatchingData", ex.Message)
            dbConn.CloseConnection(connObject)
        Finally
            appconfig = Nothing
            targetSection = Nothing
            If iisManager IsNot Nothing Then iisManager.Dispose()
            iisManager = Nothing
            dbConn = Nothing
        End Try
    End Sub
#End Region

#End Region

    ''' <summary>
    ''' Handles the ProcessCancel event of processStatusUpdater and asks the user to confirm. Yes
    ''' sets isCanceled to True; No sets it to False, so the collection loops that read isCanceled
    ''' after CancelProcess carry on. Each new request prompts again, and the latest answer
    ''' overwrites the flag.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As Pelvera.Office.Application.UI.ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel
        ' MsgBox is modal, so the flag is not set until the user answers. Any result other than
        ' Yes counts as not cancelling.
        If MsgBox("Do you want to cancel this operation? ", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
            isCanceled = True
        Else
            isCanceled = False
        End If
    End Sub
End Class

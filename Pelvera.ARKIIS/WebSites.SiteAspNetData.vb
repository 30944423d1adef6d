' Reads ASP.NET configuration from the IIS sites on the server named by _serverName, using remote
' ServerManager instances from Microsoft.Web.Administration, and hands each section to a
' late-bound dataCollector together with a database adapter opened on _mdbPath. The five
' site-level methods share one shape: open a ServerManager and a DataBase connection, loop over
' every site, open a fresh ServerManager for each site to read its section, report progress
' through processStatusUpdater, check for cancellation, then dispose. A failure inside one site is
' logged and the loop moves on, while a failure outside the loop is logged and cleanup still runs.
' CollectVirDirCompilationData narrows to one site and walks its applications and virtual
' directories, setting IscancelVirCollection when it is canceled. CollectVirDirectoryInfo inserts
' one row into tblVirDirInfo in a caller-chosen database file.
Imports System.Resources
Imports Pelvera.ARKIIS.Reporting
Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Application.Logging
Imports System.Runtime.InteropServices.Marshal
Imports System.Data.SqlClient
Imports System.IO
Imports System.Math
Imports Microsoft.Web
Imports Microsoft.Web.Administration
Imports XmlFileManager
Imports Pelvera.ARKIIS.Common
Imports Pelvera.ARKIIS.UIManagement
Imports System.Environment
Imports System.Data.OleDb
Partial Public Class WebSites : Inherits System.Windows.Forms.Form

#Region " Connection Strings Property "
    ''' <summary>
    ''' Collects the "connectionStrings" section of each site. The outer ServerManager only supplies
    ''' the site list and count. Each site's section is read through a second manager that is looked
    ''' up by site name. If OpenConnection returns False, no site is visited and only the cleanup in
    ''' Finally runs.
    ''' </summary>
    Private Sub CollectConnectionStringsData()
        Dim objServerManager As ServerManager = Nothing
        Dim objConnectionStringsInfo As ConfigurationSection
        Dim siteColl As SiteCollection = Nothing
        Dim objSite As Site = Nothing
        Dim strSByteSitename As String = String.Empty
        Dim strSByteSiteId As String = String.Empty
        Dim datObj As Object
        Dim objDatabase As DataBase = Nothing
        Dim siteCount As Integer
        Dim currentSiteCount As Integer
        Dim objServerManager1 As ServerManager
        Dim objDataAdapter As Object = Nothing

        ' Opened before the Try, so an exception thrown here goes to the caller instead of being
        ' logged, and the Finally below is never reached.
        objServerManager = ServerManager.OpenRemote(_serverName)
        objDatabase = New DataBase()
        Try
            ' The same objDataAdapter passed here is handed to every collector call and at the end
            ' to CloseConnection.
            If objDatabase.OpenConnection(objDataAdapter, _mdbPath) Then
                ' siteCount is the divisor for progress. With 4 sites, the first reports CInt(1 /
                ' 4 * 100) = 25 and the last reports 100. With zero sites the loop body never
                ' runs, so nothing divides by zero.
                siteCount = objServerManager.Sites.Count
                currentSiteCount = 0
                siteColl = objServerManager.Sites
                For Each objSite In siteColl
                    currentSiteCount += 1
                    ' These are reset on each pass. A site that fails before OpenRemote then
                    ' leaves objServerManager1 as Nothing, so Finally skips Dispose instead of
                    ' disposing the previous site's manager.
                    objConnectionStringsInfo = Nothing
                    datObj = Nothing
                    objServerManager1 = Nothing
                    Try
                        strSByteSitename = objSite.Name
                        strSByteSiteId = objSite.Id
                        ' Each site gets its own manager and is found by name. That manager is
                        ' disposed in Finally after that one site.
                        objServerManager1 = ServerManager.OpenRemote(_serverName)
                        objConnectionStringsInfo = objServerManager1.Sites(strSByteSitename).GetWebConfiguration.GetSection("connectionStrings")
                        ' datObj is typed Object, so the constructor and the get...Properties call
                        ' are bound at run time. Site-level calls pass False and two empty strings
                        ' where the virtual directory method passes True, a directory path and a
                        ' directory name.
                        datObj = New dataCollector(objConnectionStringsInfo, _serverName, strSByteSitename, strSByteSiteId, False, "", "", True, False, False, False)
                        datObj.getConnectionStringsProperties(objDataAdapter)
                        ' Cancellation is checked only after a site's data has been handed over,
                        ' so the current site always finishes. The loop ends only when isCanceled
                        ' is True after CancelProcess returns.
                        If processStatusUpdater.IsCancelRequested Then
                            processStatusUpdater.CancelProcess()
                            If isCanceled Then
                                Exit For
                            End If
                        End If
                    Catch objException As Exception
                        ' The site name is appended so the log shows which site failed. The loop
                        ' then continues with the next site.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectConnectionStringsData" & " - " & strSByteSitename, objException.Message)
                    Finally
                        ' Finally also runs on Exit For and on failure, so a canceled or failed
                        ' site still reports progress. CInt rounds halves to even: with 8 sites, 1
                        ' / 8 * 100 = 12.5 reports 12.
                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & strSByteSitename & "'", CInt(currentSiteCount / siteCount * 100))
                        datObj = Nothing
                        objConnectionStringsInfo = Nothing
                        objSite = Nothing
                        If objServerManager1 IsNot Nothing Then objServerManager1.Dispose()
                        objServerManager1 = Nothing
                    End Try
                Next
            End If
        Catch objException As Exception
            ' Reached for failures outside the per-site Try, such as OpenConnection throwing or
            ' Sites being enumerated.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectConnectionStringsData", objException.Message)
        Finally
            siteColl = Nothing
            objServerManager.Dispose()
            objServerManager = Nothing
            ' CloseConnection runs even when OpenConnection returned False.
            objDatabase.CloseConnection(objDataAdapter)
            objDatabase = Nothing
        End Try
    End Sub
#End Region
#Region " Machine key Property "
    ''' <summary>
    ''' Same flow as CollectConnectionStringsData, but reads the "system.web/machineKey" section and
    ''' calls getMachineKeyProperties for each site.
    ''' </summary>
    Private Sub CollectMachineKeyData()
        Dim objServerManager As ServerManager = Nothing
        Dim objMachineKeyInfo As ConfigurationSection
        Dim siteColl As SiteCollection = Nothing
        Dim objSite As Site = Nothing
        Dim strSByteSitename As String = String.Empty
        Dim strSByteSiteId As String = String.Empty
        Dim datObj As Object
        Dim objDatabase As DataBase = Nothing
        Dim siteCount As Integer
        Dim currentSiteCount As Integer
        Dim objServerManager1 As ServerManager
        Dim objDataAdapter As Object = Nothing

        objServerManager = ServerManager.OpenRemote(_serverName)
        objDatabase = New DataBase()
        Try
            If objDatabase.OpenConnection(objDataAdapter, _mdbPath) Then
                siteCount = objServerManager.Sites.Count
                currentSiteCount = 0
                siteColl = objServerManager.Sites
                For Each objSite In siteColl
                    currentSiteCount += 1
                    objMachineKeyInfo = Nothing
                    datObj = Nothing
                    objServerManager1 = Nothing
                    Try
                        strSByteSitename = objSite.Name
                        strSByteSiteId = objSite.Id
                        objServerManager1 = ServerManager.OpenRemote(_serverName)
                        ' The section comes from the site's merged web configuration, read through
                        ' the per-site manager opened just above.
                        objMachineKeyInfo = objServerManager1.Sites(strSByteSitename).GetWebConfiguration.GetSection("system.web/machineKey")
                        datObj = New dataCollector(objMachineKeyInfo, _serverName, strSByteSitename, strSByteSiteId, False, "", "", True, False, False, False)
                        datObj.getMachineKeyProperties(objDataAdapter)
                        If processStatusUpdater.IsCancelRequested Then
                            processStatusUpdater.CancelProcess()
                            If isCanceled Then
                                Exit For
                            End If
                        End If
                    Catch objException As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectMachineKeyData" & " - " & strSByteSitename, objException.Message)
                    Finally
                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & strSByteSitename & "'", CInt(currentSiteCount / siteCount * 100))
                        datObj = Nothing
                        objMachineKeyInfo = Nothing
                        objSite = Nothing
                        If objServerManager1 IsNot Nothing Then objServerManager1.Dispose()
                        objServerManager1 = Nothing
                    End Try
                Next
            End If
        Catch objException As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectMachineKeyData", objException.Message)
        Finally
            siteColl = Nothing
            objServerManager.Dispose()
            objServerManager = Nothing
            objDatabase.CloseConnection(objDataAdapter)
            objDatabase = Nothing
        End Try
    End Sub
#End Region
#Region " Pages  Property "
    ''' <summary>
    ''' Same flow as the other site-level collectors, but reads "system.web/pages" for each site and
    ''' passes it to getPagesProperties.
    ''' </summary>
    Private Sub CollectPagesData()
        Dim objServerManager As ServerManager = Nothing
        Dim objPagesInfo As ConfigurationSection
        Dim siteColl As SiteCollection = Nothing
        Dim objSite As Site = Nothing
        Dim strSByteSitename As String = String.Empty
        Dim strSByteSiteId As String = String.Empty
        Dim datObj As Object
        Dim objDatabase As DataBase = Nothing
        Dim siteCount As Integer
        Dim currentSiteCount As Integer
        Dim objServerManager1 As ServerManager
        Dim objDataAdapter As Object = Nothing

        objServerManager = ServerManager.OpenRemote(_serverName)
        objDatabase = New DataBase()
        Try
            If objDatabase.OpenConnection(objDataAdapter, _mdbPath) Then
                siteCount = objServerManager.Sites.Count
                currentSiteCount = 0
                siteColl = objServerManager.Sites
                For Each objSite In siteColl
                    currentSiteCount += 1
                    objPagesInfo = Nothing
                    datObj = Nothing
                    objServerManager1 = Nothing
                    Try
                        strSByteSitename = objSite.Name
                        strSByteSiteId = objSite.Id
                        objServerManager1 = ServerManager.OpenRemote(_serverName)
                        objPagesInfo = objServerManager1.Sites(strSByteSitename).GetWebConfiguration.GetSection("system.web/pages")
                        datObj = New dataCollector(objPagesInfo, _serverName, strSByteSitename, strSByteSiteId, False, "", "", True, False, False, False)
                        datObj.getPagesProperties(objDataAdapter)
                        If processStatusUpdater.IsCancelRequested Then
                            processStatusUpdater.CancelProcess()
                            If isCanceled Then
                                Exit For
                            End If
                        End If

                    Catch objException As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectPagesData" & " - " & strSByteSitename, objException.Message)
                    Finally
                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & strSByteSitename & "'", CInt(currentSiteCount / siteCount * 100))
                        datObj = Nothing
                        objPagesInfo = Nothing
                        objSite = Nothing
                        If objServerManager1 IsNot Nothing Then objServerManager1.Dispose()
                        objServerManager1 = Nothing
                    End Try
                Next
            End If
        Catch objException As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectPagesData", objException.Message)
        Finally
            siteColl = Nothing
            objServerManager.Dispose()
            objServerManager = Nothing
            objDatabase.CloseConnection(objDataAdapter)
            objDatabase = Nothing
        End Try
    End Sub
#End Region
#Region " Provider property "
    ''' <summary>
    ''' Unlike the other site-level collectors, this one hands the collector the whole site
    ''' Configuration instead of a single section.
    ''' </summary>
    Private Sub CollectProviderData()
        Dim objServerManager As ServerManager = Nothing
        Dim objProviderInfo As Configuration
        Dim siteColl As SiteCollection = Nothing
        Dim objSite As Site = Nothing
        Dim strSByteSitename As String = String.Empty
        Dim strSByteSiteId As String = String.Empty
        Dim datObj As Object
        Dim objDatabase As DataBase = Nothing
        Dim siteCount As Integer
        Dim currentSiteCount As Integer
        Dim objServerManager1 As ServerManager
        Dim objDataAdapter As Object = Nothing

        objServerManager = ServerManager.OpenRemote(_serverName)
        objDatabase = New DataBase()
        Try
            If objDatabase.OpenConnection(objDataAdapter, _mdbPath) Then
                siteCount = objServerManager.Sites.Count
                currentSiteCount = 0
                siteColl = objServerManager.Sites
                For Each objSite In siteColl
                    currentSiteCount += 1
                    objProviderInfo = Nothing
                    datObj = Nothing
                    objServerManager1 = Nothing
                    Try
                        strSByteSitename = objSite.Name
                        strSByteSiteId = objSite.Id
                        objServerManager1 = ServerManager.OpenRemote(_serverName)
                        ' GetWebConfiguration with no section name returns the site's
                        ' Configuration object itself. getProviderProperties therefore reads
                        ' whatever it needs from that object.
                        objProviderInfo = objServerManager1.Sites(strSByteSitename).GetWebConfiguration
                        ' This constructor takes no section and one fewer trailing flag than the
                        ' other calls. The configuration is passed to the method call instead.
                        datObj = New dataCollector(_serverName, strSByteSitename, strSByteSiteId, False, "", "", True, False, False)
                        datObj.getProviderProperties(objProviderInfo, objDataAdapter)
                        If processStatusUpdater.IsCancelRequested Then
                            processStatusUpdater.CancelProcess()
                            If isCanceled Then
                                Exit For
                            End If
                        End If
                    Catch objException As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectProviderData" & " - " & strSByteSitename, objException.Message)
                    Finally
                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & strSByteSitename & "'", CInt(currentSiteCount / siteCount * 100))
                        datObj = Nothing
                        objProviderInfo = Nothing
                        objSite = Nothing
                        If objServerManager1 IsNot Nothing Then objServerManager1.Dispose()
                        objServerManager1 = Nothing
                    End Try
                Next
            End If
        Catch objException As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectProviderData", objException.Message)
        Finally
            siteColl = Nothing
            objServerManager.Dispose()
            objServerManager = Nothing
            objDatabase.CloseConnection(objDataAdapter)
            objDatabase = Nothing
        End Try
    End Sub
#End Region
#Region "Session State Property"
    ''' <summary>
    ''' Same flow as the other site-level collectors, but reads "system.web/sessionState" and calls
    ''' getSessionStateProperties.
    ''' </summary>
    Private Sub CollectSessionStateData()
        Dim objServerManager As ServerManager = Nothing
        Dim objSessionStateInfo As ConfigurationSection
        Dim siteColl As SiteCollection = Nothing
        Dim objSite As Site = Nothing
        Dim strSByteSitename As String = String.Empty
        Dim strSByteSiteId As String = String.Empty
        Dim datObj As Object
        Dim objDatabase As DataBase = Nothing
        Dim siteCount As Integer
        Dim currentSiteCount As Integer
        Dim objServerManager1 As ServerManager
        Dim objDataAdapter As Object = Nothing

        objServerManager = ServerManager.OpenRemote(_serverName)
        objDatabase = New DataBase()
        Try
            If objDatabase.OpenConnection(objDataAdapter, _mdbPath) Then
                siteCount = objServerManager.Sites.Count
                currentSiteCount = 0
                siteColl = objServerManager.Sites
                For Each objSite In siteColl
                    currentSiteCount += 1
                    objSessionStateInfo = Nothing
                    datObj = Nothing
                    objServerManager1 = Nothing
                    Try
                        strSByteSitename = objSite.Name
                        strSByteSiteId = objSite.Id
                        objServerManager1 = ServerManager.OpenRemote(_serverName)
                        objSessionStateInfo = objServerManager1.Sites(strSByteSitename).GetWebConfiguration.GetSection("system.web/sessionState")
                        datObj = New dataCollector(objSessionStateInfo, _serverName, strSByteSitename, strSByteSiteId, False, "", "", True, False, False, False)
                        datObj.getSessionStateProperties(objDataAdapter)
                        If processStatusUpdater.IsCancelRequested Then
                            processStatusUpdater.CancelProcess()
                            If isCanceled Then
                                Exit For
                            End If
                        End If

                    Catch objException As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectSessionStateData" & " - " & strSByteSitename, objException.Message)
                    Finally
                        ' Same progress rule as the other loops: the site count is the divisor,
                        ' and the update also runs on failure or cancel.
                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & strSByteSitename & "'", CInt(currentSiteCount / siteCount * 100))
                        datObj = Nothing
                        objSessionStateInfo = Nothing
                        objSite = Nothing
                        If objServerManager1 IsNot Nothing Then objServerManager1.Dispose()
                        objServerManager1 = Nothing
                    End Try
                Next
            End If
        Catch objException As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectSessionStateData", objException.Message)
        Finally
            siteColl = Nothing
            objServerManager.Dispose()
            objServerManager = Nothing
            objDatabase.CloseConnection(objDataAdapter)
            objDatabase = Nothing
        End Try
    End Sub
#End Region
#Region " Collects data of Virtual Directory compilation section "

    ''' <summary>
    ''' Collects the "system.web/compilation" section for every non-root virtual directory of the
    ''' one site whose Id matches selectedWebsiteID. The database connection is opened only for that
    ''' site and is closed explicitly on each exit path, because Finally does not close it.
    ''' </summary>
    Private Sub CollectVirDirCompilationData(ByVal selectedWebsiteID As String)
        Dim objServerManager As ServerManager = Nothing
        Dim objDatabase As DataBase = Nothing
        Dim objConfiguration As Configuration = Nothing
        Dim applicationCount, iCount As Integer
        Dim objVirInfo As ConfigurationSection = Nothing
        Dim j As Integer
        Dim objDirCompData As Object = Nothing
        Dim strSiteId As String = String.Empty
        Dim strSiteName As String = String.Empty
        Dim virDirName As String
        Dim virDirPropPath As String
        Dim objsDataAdapter As Object = Nothing
        Dim currentCount As Integer

        objServerManager = ServerManager.OpenRemote(_serverName)
        objDatabase = New DataBase()
        Try
            currentCount = 1
            ' Despite its name, applicationCount holds the number of sites. It bounds the index
            ' loop below.
            applicationCount = objServerManager.Sites.Count
            For j = 0 To applicationCount - 1
                With objServerManager.Sites.Item(j)

                    strSiteId = .Id
                    strSiteName = .Name
                    ' The site Id is converted to a string for this comparison. The string passed
                    ' in must therefore match its decimal text exactly, for example "1".
                    If selectedWebsiteID = strSiteId Then
                        ' If the connection fails to open, no directory is read, and the Exit For
                        ' below still ends the search.
                        If objDatabase.OpenConnection(objsDataAdapter, _mdbPath) Then

                            For Each objApplication As Microsoft.Web.Administration.Application In .Applications
                                ' The root "/" directory is skipped below, so iCount is the number
                                ' of directories that report progress. With "/", "/img" and
                                ' "/css", iCount is 2 and progress reads 50 and then 100.
                                iCount = objApplication.VirtualDirectories.Count - 1
                                ' Reset for each application, so progress restarts at each
                                ' application's first directory.
                                currentCount = 1
                                For Each objVirDir As VirtualDirectory In objApplication.VirtualDirectories

                                    virDirName = objVirDir.Path
                                    If virDirName <> "/" Then
                                        ' Keeps the text after the last slash: "/images/icons"
                                        ' gives "icons".
                                        virDirName = Mid(virDirName, InStrRev(virDirName, "/") + 1)
                                        ' Builds the directory's path from the site name
                                        ' followed by the directory path. For example, site "Shop"
                                        ' and path "/img" give "Shop/img". GetWebConfiguration
                                        ' takes the application path between them.
                                        virDirPropPath = .Name & objVirDir.Path

                                        ' The application path is trimmed so the two paths do not
                                        ' produce a double slash. Site "Shop", application "/app/"
                                        ' and directory "/img" give "Shop/app/img". The root
                                        ' application "/" trims to "", giving "Shop/img".
                                        objConfiguration = objServerManager.GetWebConfiguration(.Name & objApplication.Path.TrimEnd("/"c) & objVirDir.Path)
                                        objVirInfo = objConfiguration.GetSection("system.web/compilation")
                                        ' True plus the directory path and name mark this as
                                        ' directory-level data rather than site-level data.
                                        objDirCompData = New dataCollector(objVirInfo, _serverName, strSiteName, strSiteId, True, virDirPropPath, virDirName, True, False, False, False)
                                        objDirCompData.getCompilationProperties(objsDataAdapter)
                                        processStatusUpdater.OnProcessStatusUpdate("Processing '" & virDirName & "'", CInt(currentCount / iCount * 100))
                                        currentCount = currentCount + 1
                                        objDirCompData = Nothing

                                    End If
                                    ' Checked after every directory, including the skipped root.
                                    ' On cancel, the connection is closed here and Exit Sub still
                                    ' runs Finally to dispose the manager.
                                    If processStatusUpdater.IsCancelRequested Then
                                        processStatusUpdater.CancelProcess()
                                        If isCanceled Then
                                            IscancelVirCollection = True
                                            objDatabase.CloseConnection(objsDataAdapter)
                                            Exit Sub
                                        End If
                                    End If
                                Next
                                ' A second check after each application. It lets a cancel that
                                ' arrives during the last directory stop before the next
                                ' application starts.
                                If processStatusUpdater.IsCancelRequested Then
                                    processStatusUpdater.CancelProcess()
                                    If isCanceled Then
                                        IscancelVirCollection = True
                                        objDatabase.CloseConnection(objsDataAdapter)
                                        Exit Sub
                                    End If
                                End If
                            Next
                            ' Closed once all applications of the matching site are done.
                            objDatabase.CloseConnection(objsDataAdapter)

                        End If


                        ' Only the first site with a matching Id is processed, whether or not its
                        ' connection opened.
                        Exit For
                    End If
                End With
            Next
        Catch objException As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirCompilationData", objException.Message)
            ' Closed here because Finally does not close the connection. That makes this the only
            ' close on the error path.
            objDatabase.CloseConnection(objsDataAdapter)
        Finally
            objConfiguration = Nothing
            objVirInfo = Nothing
            objServerManager.Dispose()
            objServerManager = Nothing
            ' The DataBase reference is dropped here without closing it. Every successful or
            ' canceled path has already called CloseConnection.
            objDatabase = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Writes one row describing a virtual directory into tblVirDirInfo in the database at
    ''' virDirectoryMDBPath, which is passed in rather than taken from _mdbPath. Returns True only
    ''' when the insert ran without an exception. Returns False when the connection does not open or
    ''' any step fails.
    ''' </summary>
    Private Function CollectVirDirectoryInfo(ByVal WebSiteId As String, ByVal virDirectoryPath As String, ByVal virDirectoryName As String, ByVal directoryLevel As String, ByVal virDirectoryMDBPath As String) As Boolean

        Dim tempVirDiradapter As OleDbDataAdapter
        Dim objDatabase As DataBase
        Dim vdirAdapter As Object = Nothing
        objDatabase = Nothing
        tempVirDiradapter = New OleDbDataAdapter

        objDatabase = New DataBase()
        Dim blnVirDir As Boolean = False
        Try
            If objDatabase.OpenConnection(vdirAdapter, virDirectoryMDBPath) Then

                ' vdirAdapter is passed as the OleDbCommand connection, so at run time it must be
                ' the OleDbConnection that OpenConnection produced. OLE DB binds "?" placeholders
                ' by position, not by name, so the Add calls below must follow the column list
                ' order.
                tempVirDiradapter.InsertCommand = New OleDbCommand("INSERT INTO " & "[tblVirDirInfo] " & "([Server Name],[Directory FullPath],[Directory Name],[Site Index],[Directory Level]) VALUES (?,?,?,?,?)", vdirAdapter)
                ' Every value is sent as VarChar of up to 1024 characters, including the site Id
                ' and the level. The source column names matter only when the adapter fills from a
                ' table, so this direct execute does not use them.
                tempVirDiradapter.InsertCommand.Parameters.Add("@Server Name", OleDbType.VarChar, 1024, "Server Name").Value = _serverName
                tempVirDiradapter.InsertCommand.Parameters.Add("@Directory FullPath", OleDbType.VarChar, 1024, "Directory FullPath").Value = virDirectoryPath
                tempVirDiradapter.InsertCommand.Parameters.Add("@Directory Name", OleDbType.VarChar, 1024, "Directory  Name").Value = virDirectoryName
                tempVirDiradapter.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = WebSiteId
                tempVirDiradapter.InsertCommand.Parameters.Add("@Directory Level", OleDbType.VarChar, 1024, "Directory Level").Value = directoryLevel
                ' Runs the insert directly rather than through an adapter Update. The adapter only
                ' holds the command.
                tempVirDiradapter.InsertCommand.ExecuteNonQuery()
                ' Set only after ExecuteNonQuery returns, so any exception leaves the result
                ' False.
                blnVirDir = True


            End If
        Catch objException As Exception
            ' The exception is logged and the function still returns, with False.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectVirDirectoryInfo", objException.Message)

        Finally
            tempVirDiradapter.InsertCommand = Nothing
            tempVirDiradapter = Nothing
            ' CloseConnection is called even when OpenConnection returned False or threw.
            objDatabase.CloseConnection(vdirAdapter)
            vdirAdapter = Nothing
            objDatabase = Nothing
        End Try
        Return blnVirDir
    End Function
#End Region
End Class

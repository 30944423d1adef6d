' Fills the server and site tree of the export form on demand from IIS, using
' Microsoft.Web.Administration, and caches the virtual directory and application lists of each
' site in an Access database. Expandable nodes carry a "Loading" placeholder child that marks them
' as not yet filled. Expanding a server node enumerates its sites or application pools straight
' into the tree, chosen by the report mode flags. Expanding a site node first fills tblVirDirInfo
' or tblApplicationInfo from IIS when that server and site have no rows yet, then reads the rows
' back to build the child nodes. The shared _Servername field carries the current server from the
' expand handler into the enumerators and the insert and delete helpers, so it must be set before
' any of them run.
Imports Pelvera.ARKIIS.Common
Imports Pelvera.Office.Application
Imports System.Data.OleDb
Imports Microsoft.Web.Administration

Partial Public Class frmPowerExport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fires on every expand but only does work while the node still holds its "Loading"
    ''' placeholder. The first If fetches data: from IIS into the tree for server nodes, or from IIS
    ''' into the cache database for site nodes. The second block reads the cache back into site
    ''' children and drops the placeholder. Errors are logged and swallowed, and the Finally closes
    ''' the connection and restores the cursor.
    ''' </summary>
    Private Sub tvwWebSiteCollection_AfterExpand(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwWebSiteCollection.AfterExpand
        Dim strPath As String = String.Empty
        Dim myDatabase = New DataBase
        Dim myConnection As OleDbConnection = Nothing
        Dim myCommand As OleDbCommand = Nothing
        Dim myAdapter As OleDbDataAdapter = Nothing
        Dim myDataset As New DataSet
        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            blnActivated = True
            ' Trimming the trailing backslash keeps the separator single, so a startup path of
            ' "C:\App\" gives "C:\App\WebSiteVirDirData.mdb".
            Dim strApplicationStartupPath As String = Trim(Product.GetApplicationStartupPath)
            strApplicationStartupPath = strApplicationStartupPath.TrimEnd("\"c)
            Dim webSiteVirDirMDBPath As String = strApplicationStartupPath + "\" + "WebSiteVirDirData.mdb"

            ' Selecting the expanded node lets the code below, and the error handlers in the
            ' enumerators, work through SelectedNode and its NextVisibleNode.
            tvwWebSiteCollection.SelectedNode = e.Node
            Dim currentTreeNode As TreeNode = tvwWebSiteCollection.SelectedNode
            Dim treeNode As TreeNode = tvwWebSiteCollection.SelectedNode
            ' Site nodes carry their IIS site ID as a string in Tag, set in EnumWebSite. CInt of a
            ' node with no Tag gives 0.
            Dim WebSiteId As Integer = CInt(tvwWebSiteCollection.SelectedNode.Tag)
            ' The placeholder as the last child means nothing real has been appended to this node
            ' yet.
            If tvwWebSiteCollection.SelectedNode.ImageKey = "WebSite" And tvwWebSiteCollection.SelectedNode.LastNode.Text = "Loading" Then
                Dim str As String = e.Node.FullPath
                ' A site node sits directly under its server node, whose text is the server name
                ' used as the cache key.
                _Servername = e.Node.Parent.Text
                If MainForm.IsApplicationsReports = True Then
                    ' IIS is queried only when no rows are cached yet for this server and site, so
                    ' later expands of the same site come straight from the database.
                    If myDatabase.NumberOfRecords("select count(*) from tblApplicationInfo where [Server name] = " & myDatabase.Quotes(_Servername) & " AND [Site Index]= " & myDatabase.Quotes(WebSiteId), _webSiteVirDirMDBName) = 0 Then
                        System.Windows.Forms.Application.DoEvents()
                        ' LockWindowUpdate freezes drawing of the tree until the matching call
                        ' with IntPtr.Zero; DoEvents first lets pending window messages run.
                        LockWindowUpdate(tvwWebSiteCollection.Handle)
                        EnumApplications(treeNode, WebSiteId)
                        LockWindowUpdate(IntPtr.Zero)
                    End If
                Else
                    If myDatabase.NumberOfRecords("select count(*) from tblVirDirInfo where [Server name] = " & myDatabase.Quotes(_Servername) & " AND [Site Index]= " & myDatabase.Quotes(WebSiteId), _webSiteVirDirMDBName) = 0 Then
                        System.Windows.Forms.Application.DoEvents()
                        LockWindowUpdate(tvwWebSiteCollection.Handle)
                        EnumVirtualDirectory(treeNode, WebSiteId)
                        LockWindowUpdate(IntPtr.Zero)
                    End If
                End If
            ElseIf tvwWebSiteCollection.SelectedNode.ImageKey = "Server" And tvwWebSiteCollection.SelectedNode.LastNode.Text = "Loading" Then
                System.Windows.Forms.Application.DoEvents()
                LockWindowUpdate(tvwWebSiteCollection.Handle)
                ' The server node's own text becomes _Servername before any enumerator reads it.
                _Servername = treeNode.Text
                ' Mode flags are tested in this order and only the first match runs. Checkboxes
                ' are shown when the nodes being listed are the items to tick (pools, or sites in
                ' website mode). In virtual directory and application modes the sites get a
                ' placeholder and are expanded further instead.
                If (MainForm.IsApplicationPoolReports) Then
                    tvwWebSiteCollection.CheckBoxes = True
                    EnumApplicationPools()
                ElseIf MainForm.IsBuiltinPowerExport Then
                    If Me.IsBuiltinApplicationPool Then
                        tvwWebSiteCollection.CheckBoxes = True
                        EnumApplicationPools()
                    ElseIf Me.IsBuiltinWebSite Then
                        tvwWebSiteCollection.CheckBoxes = True
                        EnumWebSite()
                    ElseIf Me.IsBuiltinVirtualDirectory Then
                        tvwWebSiteCollection.CheckBoxes = False
                        EnumWebSite()
                    End If
                ElseIf MainForm.IsWebSiteReports Then
                    tvwWebSiteCollection.CheckBoxes = True
                    EnumWebSite()
                ElseIf MainForm.IsVirtualDirectoryReports Then
                    tvwWebSiteCollection.CheckBoxes = False
                    EnumWebSite()
                ElseIf MainForm.IsApplicationsReports Then
                    tvwWebSiteCollection.CheckBoxes = False
                    EnumWebSite()
                End If
                LockWindowUpdate(IntPtr.Zero)
            End If

            ' After expansion, the first child is the "Loading" placeholder (Mono lays out the next
            ' visible node only after this event). It was added before any real child, so it is
            ' still first after the enumerators append nodes, and it is removed once below. On a
            ' later expand the first child is a real node and this block is skipped.
            If tvwWebSiteCollection.SelectedNode.FirstNode.Text = "Loading" Then
                ' Server children were added directly by the enumerators above, so only site nodes
                ' are filled from the cache; every node still loses its placeholder at the end.
                If Not tvwWebSiteCollection.SelectedNode.ImageKey = "Server" Then
                    Dim str As String = e.Node.FullPath

                    _Servername = e.Node.Parent.Text
                    ' strPath stays empty for a node that is neither a server nor a site.
                    If currentTreeNode.ImageKey = "WebSite" Then
                        If MainForm.IsApplicationsReports = True Then
                            strPath = "select distinct * from tblApplicationInfo where [Server name] = " & myDatabase.Quotes(_Servername) & " AND [Site Index]= " & myDatabase.Quotes(WebSiteId)
                        Else
                            strPath = "select distinct * from tblVirDirInfo where [Server name] = " & myDatabase.Quotes(_Servername) & " AND [Site Index]= " & myDatabase.Quotes(WebSiteId)
                        End If
                    End If
                    ' Reads from the database beside the startup path, which the report code below
                    ' also uses.
                    If myDatabase.OpenConnection(myConnection, webSiteVirDirMDBPath) Then
                        myCommand = New OleDbCommand(strPath, myConnection)
                        myAdapter = New OleDbDataAdapter(myCommand)

                        myAdapter.Fill(myDataset)
                        Dim dt As DataTable = myDataset.Tables(0) 'Get only the first table from the dataset
                        Dim currentName As String
                        Dim currentDirectoryPath As String
                        Dim splitPath As String = ""
                        Dim strPath1 As String = ""
                        Dim arrSplit() As String
                        Dim totalLength As Integer

                        Dim dr As DataRow
                        Dim i As Integer
                        Dim j As Integer
                        ' Relies on the table's column order: item 1 must be the stored full path
                        ' and item 2 the directory or application name.
                        For Each dr In dt.Rows
                            currentDirectoryPath = Trim(CType(dr.Item(1), String))
                            currentName = Trim(CType(dr.Item(2), String))
                            splitPath = ""
                            arrSplit = Split(currentDirectoryPath, "\")
                            ' A path beginning with two backslashes splits into two empty leading
                            ' items. For "\\SRV\Site\img" the items are "", "", "SRV", "Site" and
                            ' "img", so starting at index 4 keeps "\img".
                            If currentDirectoryPath.StartsWith("\") Then
                                If Information.IsArray(arrSplit) Then
                                    totalLength = arrSplit.Length
                                    If totalLength > 1 Then
                                        For i = 4 To totalLength - 1
                                            splitPath = splitPath & "\" & arrSplit(i)
                                        Next
                                    End If
                                    splitPath = splitPath & "\" & currentName
                                    splitPath = StripStartTags(splitPath)
                                    ' The site-relative path is both key and label. Tag repeats
                                    ' the site ID so the child knows its site.
                                    Dim node As TreeNode = currentTreeNode.Nodes.Add(splitPath, splitPath, "Uncheck", "Uncheck")
                                    node.Tag = WebSiteId
                                End If
                            Else
                                If Information.IsArray(arrSplit) Then
                                    totalLength = arrSplit.Length
                                    If totalLength > 1 Then
                                        ' Items 0 and 1 are the server and the site. Stored
                                        ' "SRV\Site\img" with name "icons" gives "\img", then
                                        ' "\img\icons", and stripping yields "img\icons". A root
                                        ' entry stored as "SRV\Site" with name "bar" yields "bar".
                                        For j = 2 To totalLength - 1
                                            splitPath = splitPath & "\" & arrSplit(j)
                                        Next
                                    End If
                                    splitPath = splitPath & "\" & currentName
                                    splitPath = StripStartTags(splitPath)
                                    Dim node As TreeNode = currentTreeNode.Nodes.Add(splitPath, splitPath, "Uncheck", "Uncheck")
                                    node.Tag = WebSiteId
                                End If
                            End If
                        Next
                    End If
                End If
                ' The placeholder was added before any real child, so FirstNode is still the
                ' placeholder here and is removed once.
                tvwWebSiteCollection.SelectedNode.FirstNode.Remove()
            End If

        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("frmPowerExport", "TreeView1_AfterExpand", ex.Message)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Finally
            ' myConnection is only set when OpenConnection assigned it, so a failed open is not
            ' closed.
            If Not myConnection Is Nothing Then
                myDatabase.CloseConnection(myConnection)
            End If
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            myAdapter = Nothing
            myCommand = Nothing
            myDataset = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Removes a single leading backslash, so "\img\icons" becomes "img\icons" and "\\x" becomes
    ''' "\x". IndexOf runs on the untrimmed string, so leading spaces before that backslash are cut
    ''' as well. A Nothing input throws inside the Try, is logged and comes back as Nothing.
    ''' </summary>
    Private Shared Function StripStartTags(ByVal item As String) As String
        Try
            If (item.Trim().StartsWith("\")) Then
                Dim Indexof As Integer = item.IndexOf("\")
                If Indexof >= 0 Then
                    item = item.Substring(Indexof + 1)
                End If
            End If
            Return item
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("frmPowerExport", "TreeView1_AfterExpand", ex.Message)
            Return item
        End Try
    End Function
    'TO ENUMERATE WEBSITES
    Private Sub EnumWebSite()
        ' Appends one node per IIS site under the server node. The server node is looked up by
        ' key, so its key must equal _Servername. The site ID goes into Tag as a string;
        ' AfterExpand converts it back with CInt and EnumVirtualDirectory compares against it. In
        ' the virtual directory and application modes each site gets a "Loading" placeholder so
        ' that expanding it triggers the cache fill.
        Dim localTreeViewSite As New TreeNode
        Dim siteNode As TreeNode
        Dim iisServerManager As ServerManager = Nothing
        Dim site As Site = Nothing
        Dim myDatabase = New DataBase
        Dim iCount As Int32

        ' The remote ServerManager is opened outside both Try blocks, and the outer Finally
        ' disposes it.
        iisServerManager = ServerManager.OpenRemote(_Servername)
        Try
            Try
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                For iCount = 0 To iisServerManager.Sites.Count - 1
                    site = iisServerManager.Sites(iCount)
                    Dim siteName As String = site.Name
                    Dim siteId As String = CStr(site.Id)
                    siteNode = tvwWebSiteCollection.Nodes(_Servername).Nodes.Add(siteName, siteName, "WebSite", "WebSite")
                    siteNode.Tag = siteId
                    If MainForm.IsVirtualDirectoryReports = True Or IsBuiltinVirtualDirectory = True Or MainForm.IsApplicationsReports = True Then
                        siteNode.Nodes.Add("Loading", "Loading", "WebSite", "WebSite")
                    End If
                    site = Nothing
                Next
            Catch ex As Exception
                ' The node right after the selected server is still the placeholder only while the
                ' server has no site nodes yet. In that case the user is told, the server is shown
                ' with the "No server" images, the placeholder is removed and the server is
                ' unchecked. Sites added before a failure stay in the tree.
                If tvwWebSiteCollection.SelectedNode.NextVisibleNode.Text = "Loading" Then
                    MsgBox("Unable to connect to " & myDatabase.Quotes(_Servername), MsgBoxStyle.Information)
                    tvwWebSiteCollection.Nodes(_Servername).ImageKey = "No server"
                    tvwWebSiteCollection.Nodes(_Servername).SelectedImageKey = "No server"
                    tvwWebSiteCollection.Nodes(_Servername).StateImageKey = "No server"
                    tvwWebSiteCollection.SelectedNode.NextVisibleNode.Remove()
                    tvwWebSiteCollection.Nodes(_Servername).Checked = False
                End If
                Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            End Try
        Finally
            If iisServerManager IsNot Nothing Then iisServerManager.Dispose()
            iisServerManager = Nothing
            siteNode = Nothing
            localTreeViewSite = Nothing
            myDatabase = Nothing
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Writes one tblVirDirInfo row for every non-root virtual directory of the site that matches
    ''' selectedNode by both name and ID. selectedIndex is that site ID, and it is stored as the
    ''' row's site index.
    ''' </summary>
    Private Sub EnumVirtualDirectory(ByVal selectedNode As TreeNode, ByVal selectedIndex As Int32)
        Dim iisServerManager As ServerManager = Nothing
        Dim application As Microsoft.Web.Administration.Application = Nothing
        Dim virtualDirectory As VirtualDirectory = Nothing
        Dim iCount As Int32
        Dim webSiteVirDirInfoMDB As String
        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            webSiteVirDirInfoMDB = _applicationPath & "\" & _webSiteVirDirMDBName
            iisServerManager = ServerManager.OpenRemote(_Servername)
            For iCount = 0 To iisServerManager.Sites.Count - 1
                Dim site As Site = iisServerManager.Sites(iCount)
                Dim siteName As String = site.Name
                Dim siteId As String = CStr(site.Id)
                Dim strVirtualDirectoryPath As String
                Dim strVirtualDirectoryName As String
                Dim strTypeDirectoryLevel As String
                If siteName = selectedNode.Text And siteId = selectedNode.Tag Then
                    For Each application In site.Applications
                        For Each virtualDirectory In application.VirtualDirectories
                            strVirtualDirectoryPath = virtualDirectory.Path
                            ' Skips each application's root virtual directory, whose path is "/".
                            If strVirtualDirectoryPath <> "/" Then
                                ' The name is the last segment of the path, and the stored path is
                                ' server, site and parent segments joined with backslashes.
                                ' "/img/icons" gives name "icons", Mid(path, 1, 10-5-1) = "/img",
                                ' and stored path "SRV\Site\img".
                                strVirtualDirectoryName = Mid(strVirtualDirectoryPath, InStrRev(strVirtualDirectoryPath, "/") + 1)
                                strVirtualDirectoryPath = _Servername & "\" & site.Name & Mid(virtualDirectory.Path, 1, Len(virtualDirectory.Path) - Len(strVirtualDirectoryName) - 1)
                                strVirtualDirectoryPath = Replace(strVirtualDirectoryPath, "/", "\")
                                ' An empty parent means the directory sits directly under the
                                ' application root. "/img" has a Mid length of 4-3-1 = 0, so its
                                ' level is Root and its stored path is "SRV\Site".
                                If Mid(virtualDirectory.Path, 1, Len(virtualDirectory.Path) - Len(strVirtualDirectoryName) - 1) = "" Then
                                    strTypeDirectoryLevel = "Root"
                                Else
                                    strTypeDirectoryLevel = "Child"
                                End If

                                ' Each directory is inserted separately, and each insert opens and
                                ' closes its own connection.
                                CollectVirDirectoryInfo(CType(selectedIndex, String), strVirtualDirectoryPath, strVirtualDirectoryName, strTypeDirectoryLevel, webSiteVirDirInfoMDB)

                            End If
                        Next
                    Next
                End If
            Next
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("frmPowerExport", "EnumVirtualDirectory", ex.Message)
            ' Clearing the rows already written for this site brings the count check in
            ' AfterExpand back to zero. The next expand then enumerates again instead of showing a
            ' partial list.
            RemoveCachedSiteRows("tblVirDirInfo", CType(selectedIndex, String), _applicationPath & "\" & _webSiteVirDirMDBName)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Finally
            application = Nothing
            virtualDirectory = Nothing
            If iisServerManager IsNot Nothing Then iisServerManager.Dispose()
            iisServerManager = Nothing
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Writes one tblApplicationInfo row for every non-root application of the matching site, and
    ''' derives name and parent path as EnumVirtualDirectory does. "/shop/api" gives name "api" and
    ''' path "SRV\Site\shop", while "/shop" gives path "SRV\Site". A failure clears the site's rows
    ''' and tells the user.
    ''' </summary>
    Private Sub EnumApplications(ByVal selectedNode As TreeNode, ByVal selectedIndex As Int32)
        Dim iCount As Int32
        Dim iisServerManager As ServerManager = Nothing
        Dim application As Microsoft.Web.Administration.Application = Nothing
        Dim webSiteVirDirInfoMDB As String
        Try
            webSiteVirDirInfoMDB = _applicationPath & "\" & _webSiteVirDirMDBName
            iisServerManager = ServerManager.OpenRemote(_Servername)
            For iCount = 0 To iisServerManager.Sites.Count - 1
                Dim site As Site = iisServerManager.Sites(iCount)
                Dim siteName As String = site.Name
                Dim siteId As String = CStr(site.Id)
                Dim applicationPath As String
                Dim applicationName As String
                If siteName = selectedNode.Text And siteId = selectedNode.Tag Then
                    For Each application In site.Applications
                        applicationPath = application.Path
                        If applicationPath <> "/" Then
                            applicationName = Mid(applicationPath, InStrRev(applicationPath, "/") + 1)
                            applicationPath = _Servername & "\" & site.Name & Mid(application.Path, 1, Len(application.Path) - Len(applicationName) - 1)
                            applicationPath = Replace(applicationPath, "/", "\")
                            CollectApplicationInfo(CType(selectedIndex, String), applicationPath, applicationName, webSiteVirDirInfoMDB)
                        End If

                    Next
                End If
            Next
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "EnumApplications", ex.Message)
            RemoveCachedSiteRows("tblApplicationInfo", CType(selectedIndex, String), _applicationPath & "\" & _webSiteVirDirMDBName)
            MsgBox("Unable to read the applications of " & selectedNode.Text, MsgBoxStyle.Information)
        Finally
            application = Nothing
            If iisServerManager IsNot Nothing Then iisServerManager.Dispose()
            iisServerManager = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Deletes the cached rows of one server and site from the named table. The table name is
    ''' spliced into the SQL, while the server and site index are bound as ? parameters. OleDb binds
    ''' these by position rather than by name, so the Add order must follow the placeholders.
    ''' Failures are only logged.
    ''' </summary>
    Private Sub RemoveCachedSiteRows(ByVal tableName As String, ByVal siteIndex As String, ByVal mdbPath As String)
        Dim myConnection As OleDbConnection = Nothing
        Dim myDatabase As New DataBase
        Try
            If myDatabase.OpenConnection(myConnection, mdbPath) Then
                Using myCommand As New OleDbCommand("DELETE FROM [" & tableName & "] WHERE [Server Name] = ? AND [Site Index] = ?", myConnection)
                    myCommand.Parameters.Add("@Server Name", OleDbType.VarChar, 1024).Value = _Servername
                    myCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024).Value = siteIndex
                    myCommand.ExecuteNonQuery()
                End Using
            End If
        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", "RemoveCachedSiteRows", ex.Message)
        Finally
            If Not myConnection Is Nothing Then
                myDatabase.CloseConnection(myConnection)
            End If
        End Try
    End Sub
    'COLLECT Virtual sites into MDB
    Private Function CollectVirDirectoryInfo(ByVal WebSiteId As String, ByVal virDirectoryPath As String, ByVal virDirectoryName As String, ByVal directoryLevel As String, ByVal virDirectoryMDBPath As String) As Boolean
        ' Inserts one tblVirDirInfo row for the current _Servername and returns True only when the
        ' insert ran; a failed open or a failed insert leaves False.
        Dim myConnection As OleDbConnection = Nothing
        Dim myDatabase As DataBase = Nothing
        Dim myAdapter As New OleDbDataAdapter
        myDatabase = New DataBase
        CollectVirDirectoryInfo = False
        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            If myDatabase.OpenConnection(myConnection, virDirectoryMDBPath) Then
                ' The adapter only holds the command, which is executed directly. The five ?
                ' values bind by position, so the Adds below must stay in the order of the column
                ' list.
                myAdapter.InsertCommand = New OleDbCommand("INSERT INTO [tblVirDirInfo] ([Server Name],[Directory FullPath],[Directory Name],[Site Index],[Directory Level]) VALUES (?,?,?,?,?)", myConnection)

                myAdapter.InsertCommand.Parameters.Add("@Server Name", OleDbType.VarChar, 1024, "Server Name").Value = _Servername
                myAdapter.InsertCommand.Parameters.Add("@Directory FullPath", OleDbType.VarChar, 1024, "Directory FullPath").Value = virDirectoryPath
                myAdapter.InsertCommand.Parameters.Add("@Directory Name", OleDbType.VarChar, 1024, "Directory  Name").Value = virDirectoryName
                myAdapter.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = WebSiteId
                myAdapter.InsertCommand.Parameters.Add("@Directory Level", OleDbType.VarChar, 1024, "Directory Level").Value = directoryLevel
                myAdapter.InsertCommand.ExecuteNonQuery()
                CollectVirDirectoryInfo = True
            End If
        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Finally
            myAdapter.InsertCommand = Nothing
            myAdapter = Nothing
            ' CloseConnection runs even when the open failed and myConnection is still Nothing.
            myDatabase.CloseConnection(myConnection)
            myDatabase = Nothing
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try
    End Function
    ''' <summary>
    ''' Inserts one tblApplicationInfo row for the current _Servername. The four positional
    ''' parameters follow the column order, and the function returns True only after the insert ran.
    ''' </summary>
    Private Function CollectApplicationInfo(ByVal WebSiteId As String, ByVal ApplicationPath As String, ByVal ApplicationName As String, ByVal ApplicationMDBPath As String) As Boolean
        Dim myConnection As OleDbConnection = Nothing
        Dim myDatabase As DataBase = Nothing
        Dim myAdapter As New OleDbDataAdapter
        myDatabase = New DataBase
        CollectApplicationInfo = False
        Try
            If myDatabase.OpenConnection(myConnection, ApplicationMDBPath) Then
                myAdapter.InsertCommand = New OleDbCommand("INSERT INTO [tblApplicationInfo] ([Server Name],[Application FullPath],[Application Name],[Site Index]) VALUES (?,?,?,?)", myConnection)
                myAdapter.InsertCommand.Parameters.Add("@Server Name", OleDbType.VarChar, 1024, "Server Name").Value = _Servername
                myAdapter.InsertCommand.Parameters.Add("@Application FullPath", OleDbType.VarChar, 1024, "Application FullPath").Value = ApplicationPath
                myAdapter.InsertCommand.Parameters.Add("@Application Name", OleDbType.VarChar, 1024, "Application Name").Value = ApplicationName
                myAdapter.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = WebSiteId
                myAdapter.InsertCommand.ExecuteNonQuery()
                CollectApplicationInfo = True
            End If
        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "CollectApplicationInfo", ex.Message)
        Finally
            myAdapter.InsertCommand = Nothing
            myAdapter = Nothing
            myDatabase.CloseConnection(myConnection)
            myDatabase = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Reads the applicationPools section of the remote server's applicationHost configuration and
    ''' adds one node per pool name under the server node. Pool nodes get no Tag and no placeholder,
    ''' so they never load further.
    ''' </summary>
    Private Sub EnumApplicationPools()
        Dim applicationPool As Object = Nothing
        Dim localTreeViewApplicationPool As TreeNode
        Dim appPoolName As String
        Dim myDatabase = New DataBase
        Dim iisServerManager As ServerManager = Nothing
        Dim configuration As Configuration = Nothing

        iisServerManager = ServerManager.OpenRemote(_Servername)
        Dim applicationPoolsSection As ConfigurationSection

        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            configuration = iisServerManager.GetApplicationHostConfiguration()
            applicationPoolsSection = configuration.GetSection("system.applicationHost/applicationPools")
            tvwWebSiteCollection.SelectedNode.TreeView.CheckBoxes = True
            ' applicationPool is typed Object, so RawAttributes is resolved late at run time.
            For Each applicationPool In applicationPoolsSection.GetCollection
                appPoolName = applicationPool.RawAttributes.Item("name")
                ' The image key is used as spelled here and must match the key in the tree's image
                ' list.
                localTreeViewApplicationPool = tvwWebSiteCollection.Nodes(_Servername).Nodes.Add(appPoolName, appPoolName, "AppilcationPool", "AppilcationPool")

            Next
        Catch e As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, e.Message)
            ' The same connect-failure handling as in EnumWebSite: it applies only when the
            ' server's placeholder is still the next visible node.
            If tvwWebSiteCollection.SelectedNode.NextVisibleNode.Text = "Loading" Then
                MsgBox("Unable to connect to " & myDatabase.Quotes(_Servername), MsgBoxStyle.Information)
                tvwWebSiteCollection.Nodes(_Servername).ImageKey = "No server"
                tvwWebSiteCollection.Nodes(_Servername).SelectedImageKey = "No server"
                tvwWebSiteCollection.Nodes.Remove(tvwWebSiteCollection.SelectedNode.NextVisibleNode)
                tvwWebSiteCollection.Nodes(_Servername).Checked = False
            End If
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Finally
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            myDatabase = Nothing
            If iisServerManager IsNot Nothing Then iisServerManager.Dispose()
            iisServerManager = Nothing
            applicationPool = Nothing
            localTreeViewApplicationPool = Nothing
            configuration = Nothing
            applicationPoolsSection = Nothing
        End Try
    End Sub

End Class

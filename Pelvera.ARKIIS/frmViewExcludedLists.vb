' A Windows Forms dialog that shows, in a tree, the virtual directories of a web site on a
' reference (baseline) server and on a compare server, and marks which directory names appear on
' both. When a site node is first expanded, the handler asks
' EnumerateVirtualDirectoriesforCompareandBaselineServer to make sure the local Access database
' holds that site's directories for each server. Only if no rows exist are they read from IIS
' through ServerManager.OpenRemote and inserted one by one by CollectVirDirectoryfullInfo. The
' handler then reads both servers' rows back, adds one child per directory for the expanded node's
' server, and flags the names the other server also has. The field _ServerName is shared state: it
' is set before each enumeration and is written as the Server Name column of every inserted row.
Imports Microsoft.Web.Administration
Imports Pelvera.Office.Application.Logging
Imports System.Data.OleDb
Public Class frmViewExcludedLists

    ''' <summary>
    ''' Server currently being read or written. AfterExpand sets it before each enumeration, the
    ''' Enum methods open this server remotely, and the Collect methods store it in the Server Name
    ''' column. AfterExpand later overwrites it with the first segment of the node path.
    ''' </summary>
    Dim _ServerName As String
    ''' <summary>
    ''' Database file name given to NumberOfRecords, which runs after the comparison-report flag and
    ''' folder are set on the same DataBase object.
    ''' </summary>
    Dim _webSiteVirDirMDBName As String = "WebSiteVirDirData.mdb"
    ''' <summary>
    ''' The expand handler compares a site node's parent text against these names, so server nodes
    ''' must carry exactly these texts for children to be added.
    ''' </summary>
    Public BaselineServerName, CompareServerName As String
    ''' <summary>
    ''' referncesite and comparesite map a site index (key) to a site name (value). The lookup
    ''' searches by value, ignoring case, and converts the key to an Integer, so keys must be
    ''' numeric text.
    ''' </summary>
    Public referncesite, comparesite, commonsite As New Generic.Dictionary(Of String, String)
    Private environmentUserName As String = System.Environment.UserName
    Private _applicationPath As String = Pelvera.ARKIIS.Common.Product.GetApplicationStartupPath.TrimEnd("\"c) & "\Comparison\" & environmentUserName.Trim

    ''' <summary>
    ''' These tags tell the enumeration which dictionary supplies the site index: REFERENCESERVER
    ''' picks referncesite, and COMPARESERVER picks comparesite.
    ''' </summary>
    Protected Const REFERENCESERVER As String = "REFERENCE SERVER"
    Protected Const COMPARESERVER As String = "COMPARE SERVER"

    'Close the current form
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()

    End Sub

    Private Sub tvwExcludedLists_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwExcludedLists.AfterExpand
        ' Mono reports every expansion, by mouse too, with TreeViewAction.Unknown: each one loads.
        Dim objDataBase As Common.DataBase = New Common.DataBase
        Dim objConnection As OleDbConnection = Nothing
        Dim objCommand As OleDbCommand = Nothing
        Dim objAdapter As OleDbDataAdapter = Nothing
        Dim objDS As DataSet = New DataSet
        Dim tempNode As TreeNode
        Dim strSQL As String
        Dim selectSQL1 As String = String.Empty
        Dim selectSQL2 As String = String.Empty
        ' Enumerate the Web sites and corresponding web virtual directories for both references and compare servers 
        Try
            ' Server nodes have nothing to load. Only site nodes and deeper nodes go on.
            If e.Node.ImageKey = "server" Then
                Exit Sub
            End If
            'Display websites and virtual directories for BaselineServerName
            _ServerName = BaselineServerName
            ' Each call fills the database from IIS only when it has no rows yet for that server
            ' and site. The second call leaves the compare server's site index in the node's Tag.
            EnumerateVirtualDirectoriesforCompareandBaselineServer(BaselineServerName, e.Node, REFERENCESERVER)
            'Display websites and virtual directories for CompareServerName
            _ServerName = CompareServerName
            EnumerateVirtualDirectoriesforCompareandBaselineServer(CompareServerName, e.Node, COMPARESERVER)

            ' This is the same Baseline Data database that EnumVirtualDirectoryfullInfo writes to,
            ' so the rows just collected are visible here.
            Dim strdatabasepath As String = _applicationPath & "\Baseline Data\WebSiteVirDirData.mdb"
            ' Selecting the expanded node makes NextVisibleNode below refer to the node just under
            ' it, which is its first child once it is expanded.
            tvwExcludedLists.SelectedNode = e.Node
            Dim parentNode As TreeNode
            parentNode = tvwExcludedLists.SelectedNode
            Dim Siteindex As Integer
            ' The Tag holds the index found by the last enumeration call. It is 0 when the site
            ' name was in neither dictionary.
            Siteindex = CInt(e.Node.Tag)

            Dim ServerPath As String = e.Node.FullPath

            ' Keeps the path text before the first backslash, which is the server node's text. For
            ' example, "SRV01\Default Web Site" gives "SRV01". A path with no backslash makes
            ' InStr return 0, Mid then gets a length of -1 and throws, and the exception is only
            ' logged.
            Me._ServerName = Mid(ServerPath, 1, InStr(ServerPath, "\") - 1)


            ' Loading runs only while the "Loading" placeholder still follows the node. Once it is
            ' removed below, later expansions skip the database read. If an exception comes first,
            ' the placeholder remains and the next expansion tries again.
            If tvwExcludedLists.SelectedNode.NextVisibleNode.Text = "Loading" Then
                Dim Websitename, parentname As String
                Websitename = e.Node.Text
                parentname = e.Node.Parent.Text
                ' The queries are built only for a site whose parent is a server node. For deeper
                ' nodes both stay empty, and filling from empty SQL fails into the Catch.
                If e.Node.Parent.ImageKey = "server" Then
                    selectSQL1 = "select * from tblVirDirfullInfo where [Server name] = " & objDataBase.Quotes(Me.BaselineServerName) & " AND [Web Site Name] = " & objDataBase.Quotes(Websitename)
                    selectSQL2 = "select * from tblVirDirfullInfo where [Server name] = " & objDataBase.Quotes(Me.CompareServerName) & " AND [Web Site Name] = " & objDataBase.Quotes(Websitename)
                End If

                ' Both queries run on one connection, and each result is stored as a named table
                ' in the same DataSet.
                If objDataBase.OpenConnection(objConnection, strdatabasepath) Then
                    objCommand = New OleDbCommand(selectSQL1, objConnection)
                    objAdapter = New OleDbDataAdapter(objCommand)
                    objAdapter.Fill(objDS, "BaselineTable")

                    objCommand = New OleDbCommand(selectSQL2, objConnection)
                    objAdapter = New OleDbDataAdapter(objCommand)
                    objAdapter.Fill(objDS, "CompareTable")

                    Dim BaselineTable As DataTable = objDS.Tables("BaselineTable")
                    Dim CompareTable As DataTable = objDS.Tables("CompareTable")
                    tempNode = e.Node

                    ' The expanded site's own server supplies the children, and the other server's
                    ' rows are used only for matching. A parent matching neither name adds
                    ' nothing.
                    If parentname = BaselineServerName Then
                        For Each row As DataRow In BaselineTable.Rows
                            Dim c As String
                            ' The third column of each row is used both as the node key and as its
                            ' text.
                            c = row(2)
                            Dim tempNode1 As TreeNode
                            ' Every new child starts with the "Error" image. Only the ones that
                            ' also exist on the compare server are switched to "Done" in the next
                            ' loop.
                            tempNode1 = parentNode.Nodes.Add(c, c, "Error", "Error")
                            tempNode1.Tag = Siteindex

                        Next
                        ' The match is case-insensitive: "Images" on one server and "images" on
                        ' the other gives "Done". The Loading placeholder is still among these
                        ' children while matching.
                        For Each childNode As TreeNode In parentNode.Nodes
                            strSQL = childNode.Text
                            For Each row As DataRow In CompareTable.Rows
                                Dim c As String
                                c = row(2)
                                If strSQL.ToLower = c.ToLower Then
                                    childNode.ImageKey = "Done"
                                    childNode.SelectedImageKey = "Done"
                                End If
                            Next
                        Next
                    ElseIf parentname = CompareServerName Then
                        ' The same two steps apply with the roles swapped: children come from the
                        ' compare server, and matches are checked against the baseline rows.
                        For Each row As DataRow In CompareTable.Rows
                            Dim c As String
                            c = row(2)
                            Dim tempNode1 As TreeNode
                            tempNode1 = parentNode.Nodes.Add(c, c, "Error", "Error")
                            tempNode1.Tag = Siteindex

                        Next
                        For Each childNode As TreeNode In parentNode.Nodes
                            strSQL = childNode.Text
                            For Each row As DataRow In BaselineTable.Rows
                                Dim c As String
                                c = row(2)
                                If strSQL.ToLower = c.ToLower Then
                                    childNode.ImageKey = "Done"
                                    childNode.SelectedImageKey = "Done"
                                End If
                            Next
                        Next


                    End If

                    objDataBase.CloseConnection(objConnection)
                End If
                ' New children were appended after the placeholder, so the node just under the
                ' expanded one is still "Loading". Removing it marks the site as loaded.
                tvwExcludedLists.SelectedNode.NextVisibleNode.Remove()
            End If
        Catch ex As Exception
            ' Errors are logged and swallowed, so the tree is left partly filled rather than the
            ' dialog failing.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmViewExcludedLists", "TreeView1_AfterExpand", ex.Message)
        Finally
            If (Not objConnection Is Nothing) Then
                objDataBase.CloseConnection(objConnection)
            End If
            objCommand = Nothing
            objAdapter = Nothing
            objDataBase = Nothing
            objDS = Nothing
            objConnection = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' To Read the Virtual Directories which are included in comparison for both references and compare servers
    ''' </summary>
    ''' <param name="serverName">The selected server</param>
    ''' <param name="passedNode">The selected tree node</param>
    ''' <param name="compareType">Compare Type to differentiate between references and compare servers</param>
    Private Sub EnumerateVirtualDirectoriesforCompareandBaselineServer(ByVal serverName As String, ByVal passedNode As TreeNode, ByVal compareType As String)
        Dim objDataBase As Common.DataBase = New Common.DataBase
        Dim objConnection As OleDbConnection = Nothing
        Dim objCommand As OleDbCommand = Nothing
        Dim objAdapter As OleDbDataAdapter = Nothing
        Dim objDS As DataSet = New DataSet
        Dim parentNode As TreeNode
        Dim Siteindex As Integer
        Dim tempNode As TreeNode
        Dim childNode As TreeNode
        Try
            ' The wait cursor is reset in both Catch and Finally, so it is restored on every exit.
            Cursor.Current = Cursors.WaitCursor
            'Retrieving Site Index based on Site Name
            If compareType = REFERENCESERVER Then
                ' Takes the key of the first entry whose name equals the node text, ignoring case.
                ' If none matches, Siteindex stays 0.
                For Each pair As KeyValuePair(Of String, String) In referncesite
                    If LCase(pair.Value) = LCase(passedNode.Text) Then
                        Siteindex = (pair.Key)
                        Exit For
                    End If
                Next
            ElseIf compareType = COMPARESERVER Then
                For Each pair As KeyValuePair(Of String, String) In comparesite
                    If LCase(pair.Value) = LCase(passedNode.Text) Then
                        Siteindex = (pair.Key)
                        Exit For
                    End If
                Next
            End If
            Dim strdatabasepath As String = _applicationPath & "\Baseline Data\WebSiteVirDirData.mdb"
            ' The index is stored in the node's Tag. EnumVirtualDirectoryfullInfo compares each
            ' IIS site Id, as text, against this Tag, so this must happen before it is called.
            tvwExcludedLists.SelectedNode = passedNode
            parentNode = tvwExcludedLists.SelectedNode
            tempNode = tvwExcludedLists.SelectedNode
            tempNode.Tag = Siteindex
            objDataBase.IsComparisonReports = True
            objDataBase.ComparisonReportsPath = _applicationPath & "\Baseline Data"
            ' Enumeration is considered only for nodes showing "Done" or "Error" whose last child
            ' is still the "Loading" placeholder.
            If ((tvwExcludedLists.SelectedNode.ImageKey = "Done") Or (tvwExcludedLists.SelectedNode.ImageKey = "Error")) And (tvwExcludedLists.SelectedNode.LastNode.Text = "Loading") Then
                ' IIS is contacted only when no rows exist for this server and site index, so the
                ' database acts as a cache. For example, on the first expansion the count is 0 and
                ' IIS is read; later expansions find rows and skip the remote call.
                If objDataBase.NumberOfRecords("select count(*) from tblVirDirfullInfo where [Server name] = " & objDataBase.Quotes(serverName) & " AND [Site Index]= " & objDataBase.Quotes(Siteindex), _webSiteVirDirMDBName) = 0 Then
                    ' Pending window messages are processed before the tree's painting is
                    ' suspended with LockWindowUpdate. Passing IntPtr.Zero afterwards releases the
                    ' lock.
                    System.Windows.Forms.Application.DoEvents()
                    LockWindowUpdate(Me.tvwExcludedLists.Handle)

                    Call EnumVirtualDirectoryfullInfo(tempNode, Siteindex)
                    LockWindowUpdate(IntPtr.Zero)
                End If
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmViewExcludedLists", "TreeView1_AfterExpand", ex.Message)
            Cursor.Current = Cursors.Default
        Finally
            If (Not objConnection Is Nothing) Then
                objDataBase.CloseConnection(objConnection)
            End If
            Cursor.Current = Cursors.Default
            objAdapter = Nothing
            objCommand = Nothing
            objDS = Nothing
            tempNode = Nothing
            parentNode = Nothing
            childNode = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Gets all the virtual directory information. 
    ''' </summary>
    ''' <param name="selectedNode">The currently selected tree node</param>
    ''' <param name="selectedIndex">The site index of the selected node</param>
    Private Sub EnumVirtualDirectory(ByVal selectedNode As TreeNode, ByVal selectedIndex As Integer)
        ' Opens the server in _ServerName and finds the site whose name and Id match the node's
        ' text and Tag. For each non-root virtual directory it writes a row to tblVirDirInfo, in
        ' the database directly under the comparison folder.
        Dim serverMgr As ServerManager = New ServerManager
        Dim app As Application = Nothing
        Dim vDirectory As VirtualDirectory = Nothing
        Dim strdatabasepath, sSiteIndex, strSiteName, Ichecked As String
        Dim VDirPath, Dirlevel As String
        Try
            Cursor.Current = Cursors.WaitCursor
            Dim sitedetails As Microsoft.Web.Administration.Site

            strdatabasepath = _applicationPath & "\WebSiteVirDirData.mdb"

            serverMgr = ServerManager.OpenRemote(_ServerName)
            For i As Integer = 0 To serverMgr.Sites.Count - 1 Step 1
                sitedetails = serverMgr.Sites(i)
                strSiteName = sitedetails.Name
                sSiteIndex = CStr(sitedetails.Id)
                ' Both the name and the Id must match, so two sites with the same name on one
                ' server are told apart by the index held in the Tag.
                If (strSiteName = selectedNode.Text) And (sSiteIndex = selectedNode.Tag) Then
                    For Each app In sitedetails.Applications
                        For Each vDirectory In app.VirtualDirectories
                            VDirPath = vDirectory.Path
                            If VDirPath <> "/" Then
                                ' The directory name is the last path segment. For "/app/images"
                                ' the name is "images"; the text before it, "/app", gives the
                                ' parent "SRV\Site\app" and the level Child. For "/images" the
                                ' prefix is empty, so the parent is "SRV\Site" and the level is
                                ' Root.
                                VDirPath = Mid(VDirPath, InStrRev(VDirPath, "/") + 1)
                                Ichecked = _ServerName & "\" & sitedetails.Name & Mid(vDirectory.Path, 1, Len(vDirectory.Path) - Len(VDirPath) - 1)
                                Ichecked = Replace(Ichecked, "/", "\")
                                If Mid(vDirectory.Path, 1, Len(vDirectory.Path) - Len(VDirPath) - 1) = "" Then
                                    Dirlevel = "Root"
                                Else
                                    Dirlevel = "Child"
                                End If
                                CollectVirDirectoryInfo(selectedIndex, Ichecked, VDirPath, Dirlevel, strdatabasepath)
                            End If
                        Next
                    Next
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmViewExcludedLists", "EnumVirtualDirectory", ex.Message)
            Cursor.Current = Cursors.Default
        Finally
            app = Nothing
            vDirectory = Nothing
            serverMgr = Nothing
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' To Get Virtual Directory full info to the corresponding siteindex into database
    ''' </summary>
    ''' <param name="selectedNode">The currently selected tree Node</param>
    ''' <param name="selectedIndex">The site Index of currently selected node</param>
    Private Sub EnumVirtualDirectoryfullInfo(ByVal selectedNode As TreeNode, ByVal selectedIndex As Integer)
        Dim serverMgr As ServerManager = Nothing
        Dim app As Application = Nothing
        Dim vDirectory As VirtualDirectory = Nothing
        Dim strdatabasepath, sSiteIndex, strSiteName As String
        Dim VDirPath As String
        Try
            Cursor.Current = Cursors.WaitCursor
            Dim sitedetails As Microsoft.Web.Administration.Site

            strdatabasepath = _applicationPath & "\Baseline Data\WebSiteVirDirData.mdb"

            serverMgr = ServerManager.OpenRemote(_ServerName)
            For i As Integer = 0 To serverMgr.Sites.Count - 1 Step 1
                sitedetails = serverMgr.Sites(i)
                strSiteName = sitedetails.Name
                sSiteIndex = CStr(sitedetails.Id)
                If (strSiteName = selectedNode.Text) And (sSiteIndex = selectedNode.Tag) Then
                    For Each app In sitedetails.Applications
                        For Each vDirectory In app.VirtualDirectories
                            VDirPath = vDirectory.Path
                            ' The root "/" entry of each application is skipped, so only named
                            ' directories become rows.
                            If VDirPath <> "/" Then
                                VDirPath = StripStartTags(VDirPath)
                                CollectVirDirectoryfullInfo(selectedIndex, strSiteName, VDirPath, strdatabasepath)
                            End If
                        Next vDirectory
                    Next
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmViewExcludedLists", "EnumVirtualDirectory", ex.Message)
            Cursor.Current = Cursors.Default
        Finally
            app = Nothing
            vDirectory = Nothing
            ' The remote ServerManager is disposed on every exit, including after errors.
            If serverMgr IsNot Nothing Then serverMgr.Dispose()
            serverMgr = Nothing
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Inserts one row into tblVirDirInfo on its own connection. Failures are logged rather than
    ''' raised, and nothing is inserted when OpenConnection returns False.
    ''' </summary>
    Private Function CollectVirDirectoryInfo(ByVal WebSiteId As String, ByVal virDirectoryPath As String, ByVal virDirectoryName As String, ByVal directoryLevel As String, ByVal virDirectoryMDBPath As String) As Boolean
        Dim objConnection As Object = Nothing
        Dim objSupport As Common.DataBase = Nothing
        Dim objAdapter As OleDbDataAdapter = New OleDbDataAdapter()
        objSupport = New Common.DataBase
        CollectVirDirectoryInfo = False
        Try
            Cursor.Current = Cursors.WaitCursor
            If objSupport.OpenConnection(objConnection, virDirectoryMDBPath) Then
                ' OleDb binds "?" placeholders by position, not by name, so the parameters below
                ' must be added in the same order as the column list.
                objAdapter.InsertCommand = New OleDbCommand("INSERT INTO [tblVirDirInfo] ([Server Name],[Directory FullPath],[Directory Name],[Site Index],[Directory Level]) VALUES (?,?,?,?,?)", objConnection)
                objAdapter.InsertCommand.Parameters.Add("@Server Name", OleDbType.VarChar, 1024, "Server Name").Value = _ServerName
                objAdapter.InsertCommand.Parameters.Add("@Directory FullPath", OleDbType.VarChar, 1024, "Directory FullPath").Value = virDirectoryPath
                objAdapter.InsertCommand.Parameters.Add("@Directory Name", OleDbType.VarChar, 1024, "Directory  Name").Value = virDirectoryName
                objAdapter.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = WebSiteId
                objAdapter.InsertCommand.Parameters.Add("@Directory Level", OleDbType.VarChar, 1024, "Directory Level").Value = directoryLevel
                objAdapter.InsertCommand.ExecuteNonQuery()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmViewExcludedLists", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            Cursor.Current = Cursors.Default
        Finally
            objAdapter.InsertCommand = Nothing
            objAdapter = Nothing
            ' The connection is closed in Finally whether or not the insert ran.
            objSupport.CloseConnection(objConnection)
            objSupport = Nothing
            Cursor.Current = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Inserts one row into tblVirDirfullInfo. These rows are what NumberOfRecords counts and what
    ''' the expand handler reads back.
    ''' </summary>
    Private Function CollectVirDirectoryfullInfo(ByVal WebSiteId As String, ByVal websiteName As String, ByVal virDirectoryName As String, ByVal virDirectoryMDBPath As String) As Boolean
        Dim objConnection As Object = Nothing
        Dim objSupport As Common.DataBase = Nothing
        Dim objAdapter As OleDbDataAdapter = New OleDbDataAdapter()
        objSupport = New Common.DataBase
        CollectVirDirectoryfullInfo = False
        Try
            Cursor.Current = Cursors.WaitCursor
            If objSupport.OpenConnection(objConnection, virDirectoryMDBPath) Then
                ' The four placeholders are bound by position, so the parameter order must follow
                ' the column list: server, site name, directory, site index.
                objAdapter.InsertCommand = New OleDbCommand("INSERT INTO [tblVirDirfullInfo] ([Server Name],[Web Site Name],[Directory Name],[Site Index]) VALUES (?,?,?,?)", objConnection)
                objAdapter.InsertCommand.Parameters.Add("@Server Name", OleDbType.VarChar, 1024, "Server Name").Value = _ServerName
                objAdapter.InsertCommand.Parameters.Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = websiteName
                objAdapter.InsertCommand.Parameters.Add("@Directory Name", OleDbType.VarChar, 1024, "Directory  Name").Value = virDirectoryName

                ' The site index is stored as text, which matches the quoted value the count query
                ' compares it against.
                objAdapter.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = WebSiteId
                objAdapter.InsertCommand.ExecuteNonQuery()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonreport", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            Cursor.Current = Cursors.Default
        Finally
            objAdapter.InsertCommand = Nothing
            objAdapter = Nothing
            objSupport.CloseConnection(objConnection)
            objSupport = Nothing
            Cursor.Current = Cursors.Default
        End Try
    End Function
End Class

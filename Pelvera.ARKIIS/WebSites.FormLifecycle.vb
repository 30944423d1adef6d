' Holds the load, activate and close handlers of an MDI child form that lists IIS servers and
' favorite web site groups. On load it reads a comma-separated server list from the database and
' adds one tree node per server. Servers that ServerManager can reach also get a "Loading" child
' node. It then fills the favorites tree and selects either the default favorite group or the
' first server by calling the AfterSelect handlers directly. Activation and closing ask the MDI
' parent to refresh its toolbar, and failures are written to the error log instead of being
' raised.
Imports Microsoft.Web.Administration
Imports System.Runtime.InteropServices
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.UI
Imports Pelvera.ARKIIS.Common
Imports Pelvera.ARKIIS.UIManagement

Partial Public Class WebSites
    Inherits System.Windows.Forms.Form
    Implements IToolBarUpdate, IWebSitesInfo, IFavoriteGroupsInfo

#Region "Class level variable declarations... "

    ''' <summary>
    ''' Declared WithEvents so its events can be bound with Handles clauses in this class.
    ''' </summary>
    Private WithEvents processStatusUpdater As ProcessStatusUpdater	'' object to show progress bar for updating Data

#End Region

#Region "Private sub Web_Sites_Activated   "

    Private Sub WebSites_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        ' DirectCast needs MdiParent to implement both interfaces; any other parent throws
        ' InvalidCastException here.
        DirectCast(Me.MdiParent, IToolBarUpdate2).SendRequestInvalidateToolBar()
        DirectCast(Me.MdiParent, ITreeViewToolBarUpdate).SendRequestCheckedToolBar()
        ' The customize label follows the flag on each activation, so switching between child
        ' forms shows the right state.
        If (isAppliedCustimize) Then
            MainForm.CustomizeStatusLabel.Visible = True
        Else
            MainForm.CustomizeStatusLabel.Visible = False
        End If
        If isAppliedFilter Then
        End If
        MainForm.ShowTreeToolStripMenuItem.Visible = True
    End Sub

#End Region

#Region "Private sub Web_Sites_FormClosed  "

    Private Sub WebSites_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Closing resets the server-level flag and the filter text, then refreshes the parent
        ' toolbar so it no longer reflects this form.
        _serverLevel = False
        mnuFilterStatus.Text = "Filter: Not Applied"
        DirectCast(Me.MdiParent, IToolBarUpdate2).SendRequestInvalidateToolBar()
        Me.Dispose()
    End Sub
#End Region

#Region "Private sub Web_Sites_Load  "

    Private Sub WebSites_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim theData As New DataBase
        Dim tmpKID As String = String.Empty
        Dim servers As String()
        Dim servname As String
        Dim isFavoriteGroupPresent As Boolean
        Dim defaultGroupName As String
        Dim loadStartTime As Date
        servers = Nothing
        isFavoriteGroupPresent = False
        defaultGroupName = String.Empty
        loadStartTime = Now
        Try
            Cursor.Current = Cursors.WaitCursor
            ' Redraw is frozen while nodes are added; both the success path and the Catch release
            ' it with IntPtr.Zero.
            LockWindowUpdate(Me.Handle)
            tmpKID = theData.LoadServers(False, "")
            ' Split of "web1,web2" gives two names, but Split of an empty string still gives one
            ' empty element, which is why the branch tests tmpKID rather than the array.
            servers = Split(tmpKID, ",")
            If (tmpKID <> String.Empty) Then
                websiteTree.ImageList = imgWebSiteStd
                websiteTree.ShowRootLines = True
                websiteTree.HideSelection = False
                For Each servname In servers
                    ' The key is the name as stored and the text is upper-cased, so the lookup on
                    ' the next lines must use the raw name.
                    websiteTree.Nodes.Add(servname, UCase(servname), "Server", "Server")
                    ' Makes one remote IIS connection per server during load; only reachable
                    ' servers get the placeholder child.
                    If IsValidServer(servname) Then
                        websiteTree.Nodes(servname).Nodes.Add("Loading", "Loading", "WebSite", "WebSite")
                    End If
                Next
            Else
                websiteTree.ImageList = Nothing
                ' The red color marks this as a placeholder node, which is what the ForeColor test
                ' further down relies on.
                Dim _fileNode As TreeNode = websiteTree.Nodes.Add("No server(s) added to the list", "No server(s) added to the list")
                websiteTree.ShowRootLines = False
                websiteTree.HideSelection = True
                _fileNode.ForeColor = Color.Red
                _fileNode = Nothing
            End If
            AddTabs()
            bottomTab.Visible = False
            ' Invoke runs EnumerateFavorites synchronously, so tvwFavorites is filled before it is
            ' searched below.
            Me.Invoke(New EnumerateFavoritesGroup(AddressOf EnumerateFavorites))
            isFavoriteGroupPresent = theData.GetGroupNamebyDefault("Select Count(*) from (Select distinct [Group Name] from tblFavoriteWebSites)", "Select distinct [Group Name],[Use this Group],[Group Description] from tblFavoriteWebSites", _globalDatabase, defaultGroupName)
            If isFavoriteGroupPresent Then
                Dim tempFavNode As TreeNode
                Dim tmpFavoritesGroupName As String
                For Each tempFavNode In tvwFavorites.Nodes
                    tmpFavoritesGroupName = tempFavNode.Text.Trim
                    ' Group nodes read like "Prod (3)": the text before the first "(" is "Prod ",
                    ' and it is trimmed before comparing. A node without "(" makes Substring
                    ' throw, and the Catch logs it.
                    tmpFavoritesGroupName = tmpFavoritesGroupName.Substring(0, tmpFavoritesGroupName.IndexOf("("))
                    If tmpFavoritesGroupName.Trim = defaultGroupName.Trim Then
                        ' Cleared before the handler is called with a ByMouse action, so the call
                        ' behaves like a left-click selection.
                        _isNodeRightClick = False
                        Dim treeargstmp As New TreeViewEventArgs(tempFavNode, TreeViewAction.ByMouse)
                        tvwFavorites_AfterSelect(sender, treeargstmp)
                        treeargstmp = Nothing
                        Exit For
                    End If
                Next
            Else
                ' With no favorite group, the first server is selected unless it is the red "no
                ' servers" node. In that case the first favorites node is used instead, and it may
                ' itself be the red placeholder.
                If (websiteTree.Nodes.Item(0).ForeColor <> System.Drawing.Color.Red) Then
                    websiteTree.SelectedNode = websiteTree.Nodes.Item(0)
                    Dim tempServerNode As TreeNode = websiteTree.Nodes.Item(0)
                    Dim treeargs As New TreeViewEventArgs(tempServerNode, TreeViewAction.ByMouse)
                    websiteTree_AfterSelect(sender, treeargs)
                    treeargs = Nothing
                Else
                    _isNodeRightClick = False
                    Dim tempFavoritesNode As TreeNode = tvwFavorites.Nodes.Item(0)
                    Dim treeargs As New TreeViewEventArgs(tempFavoritesNode, TreeViewAction.ByMouse)
                    tvwFavorites_AfterSelect(sender, treeargs)
                    treeargs = Nothing
                End If

            End If
            theData.AddSelectFieldtoCombo(cmbSelectedField, "---Select Field---")
            theData.AddSelectFieldtoCombo(cboAdvancedFilters, "---No Filter---")
            LockWindowUpdate(IntPtr.Zero)
        Catch ex As Exception
            ' Any load failure is logged and the window lock is released, so the form still opens.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "WebSites_Load", ex.Message)
            LockWindowUpdate(IntPtr.Zero)
            _isFormLoading = True
        Finally
            ' The Finally restores the cursor on both the success and the failure path.
            Cursor.Current = Cursors.Default
            theData = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' Fills tvwFavorites from tblFavoriteWebSites, or shows a single red "No favorite group" node
    ''' when the table is empty.
    ''' </summary>
    Private Sub EnumerateFavorites()
        Dim field As String
        Dim lvwitem As ListViewItem
        Dim tvnode As TreeNode
        Dim theData As New DataBase
        Dim strParamVal As String
        field = "Web Site Name"
        Try
            Dim strFavorite As String = "Select count(*) from (select distinct * from tblFavoriteWebSites)"
            ' Keeps the count query because strFavorite is reassigned below and the count is still
            ' passed to the database call.
            Dim strFavorite1 As String = strFavorite
            If theData.NumberOfRecords(strFavorite, _globalDatabase) = 0 Then
                tvwFavorites.Nodes.Clear()
                tvwFavorites.ImageList = Nothing
                tvnode = tvwFavorites.Nodes.Add("No favorite group", "No favorite group")
                tvwFavorites.ShowLines = False
                tvnode.ForeColor = System.Drawing.Color.Red
                ' Exit Sub still runs the Finally block.
                Exit Sub
            Else
                tvwFavorites.ImageList = imgWebSiteStd
                strFavorite = "Select distinct [Group Name],[Use this Group] from " & _tblFavoriteWebSites
                strParamVal = "Select distinct [Web Site Name] from " & _tblFavoriteWebSites
                theData.EnumerateFavoritesGroupsforListView(strFavorite, strParamVal, strFavorite1, field, "(No Web Sites)", tvwFavorites)
                ' Tree lines are shown unless the only node is a red placeholder, and a tree with
                ' two or more nodes always shows them.
                If tvwFavorites.Nodes.Count = 1 Then
                    If Not (tvwFavorites.Nodes(0).ForeColor = Color.Red) Then
                        tvwFavorites.ShowLines = True
                    Else
                        tvwFavorites.ShowLines = False
                    End If
                ElseIf tvwFavorites.Nodes.Count > 1 Then
                    tvwFavorites.ShowLines = True
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "EnumerateFavoritesGroup", ex.Message)
        Finally
            theData = Nothing
            tvnode = Nothing
            lvwitem = Nothing
        End Try

    End Sub

#End Region

#Region "Private function IsValidServer  "

    ''' <summary>
    ''' Treats a server as valid when a remote ServerManager opens and its Sites collection can be
    ''' read.
    ''' </summary>
    Private Function IsValidServer(ByVal serverName As String) As Boolean
        Dim sm As ServerManager = Nothing
        Dim bstate As Boolean = False
        Cursor.Current = Cursors.WaitCursor
        Try
            serverName = UCase(Trim(serverName))
            ' A blank or all-space name jumps to end_proc and returns False without connecting.
            If Len(serverName) = 0 Then GoTo end_proc
            sm = ServerManager.OpenRemote(serverName)
            ' Reading Sites makes the remote configuration load, so an unreachable or denied
            ' server fails here and not later.
            Dim sts As SiteCollection = sm.Sites
            Return True
        Catch ex As Exception
            If TypeOf (ex) Is COMException Then
                Dim coExcep As COMException = DirectCast(ex, COMException)
                If coExcep.ErrorCode = &H800706BA Then '(-2147023174)
                End If
            ElseIf TypeOf (ex) Is UnauthorizedAccessException Then
            End If
            ' Every exception type is logged and reported as an invalid server.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            Cursor.Current = Cursors.Default
            Return False
        Finally
            ' The Finally disposes the manager on both return paths, including after Return True.
            If sm IsNot Nothing Then sm.Dispose()
        End Try
end_proc:
        Return False
    End Function


#End Region

End Class

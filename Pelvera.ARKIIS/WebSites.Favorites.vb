' Manages the favorite-groups tree of the WebSites form: toolbar and context-menu actions that
' create, edit and delete groups, lazy loading of server and site nodes when a node is expanded,
' selection handling that drives the report tabs, and buttons that collapse or restore the two
' tree panels. The handlers share the form fields _groupName, _serverName, _isSavedGroup,
' _isNodeRightClick and the tree-level flags. The edit and new-group paths rebuild the tree
' through EnumerateFavorites and then pass the saved group's node back into
' tvwFavorites_AfterSelect. Group nodes carry their name before the first "(" in the node text,
' and every handler extracts it that way.
Imports System.Threading.Thread
Imports Pelvera.Office.Application.Logging.ErrorLog
Imports Pelvera.ARKIIS.Common
Imports RowHome.UserControls
Imports Pelvera.ARKIIS.UIManagement
Imports Pelvera.ReportViewer.Manager

Partial Public Class WebSites
    Inherits System.Windows.Forms.Form
    Implements IToolBarUpdate
    Implements IWebSitesInfo
    Implements IFavoriteGroupsInfo

    ''' <summary>
    ''' Used with Me.Invoke so EnumerateFavorites runs synchronously on the form's UI thread before
    ''' the rebuilt tree is searched.
    ''' </summary>
    Private Delegate Sub EnumerateFavoritesGroup()

    ''' <summary>
    ''' Opens frmFavorites in edit mode for the selected group node, then rebuilds the tree and
    ''' reselects the saved group. A node whose text has no "(" makes Substring throw, and the Catch
    ''' block logs that.
    ''' </summary>
    Private Sub toolEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolEdit.Click
        Dim db As DataBase = New DataBase
        Dim groupExist As Boolean = False
        Dim favoriteGroup As frmFavorites
        Dim groupNode As TreeNode = tvwFavorites.SelectedNode
        Dim favoriteGroupName As String
        Try
            If groupNode Is Nothing Then Exit Sub

            ' Both colours take the name the same way: the text before the first "(", trimmed. For
            ' example, "Sales (3)" gives IndexOf = 6, Substring(0, 6) = "Sales " and Trim gives
            ' "Sales".
            If groupNode.ForeColor = Color.Red Then
                favoriteGroupName = groupNode.Text.Trim.Substring(0, groupNode.Text.IndexOf("("))
            Else
                favoriteGroupName = groupNode.Text.Trim.Substring(0, groupNode.Text.IndexOf("("))
            End If

            ' groupExist tells the dialog whether rows for this name are already stored. For an
            ' empty name the lookup is skipped and the value stays False.
            If favoriteGroupName.Trim <> String.Empty Then
                groupExist = db.IsGroupNameSelected("Select distinct [Use this Group],[Group Name],[Group Description] from tblFavoriteWebSites where [Group Name] = " & db.Quotes(favoriteGroupName.Trim), _globalDatabase, "", "")
            End If
            favoriteGroup = New frmFavorites(True, TopTab, favoriteGroupName.Trim, groupExist, _webSiteSetting, _dotNetSetting)
            favoriteGroup.ShowDialog()
            _isSavedGroup = favoriteGroup.isSavedGroup
            If _isSavedGroup = True Then
                Dim t As New EnumerateFavoritesGroup(AddressOf EnumerateFavorites)
                Me.Invoke(t)
                ' Only an OK result replaces _groupName with the name chosen in the dialog and
                ' marks the favorites tree as the active level. Any other result keeps the
                ' previous _groupName for the node search below.
                If favoriteGroup.DialogResult = Windows.Forms.DialogResult.OK Then
                    _groupName = favoriteGroup.groupName
                    _isWebSiteTreeLevel = False
                    _isFavoriteTreelevel = True
                End If

                If _groupName <> String.Empty Then
                    Dim g As String
                    For Each currentNode As TreeNode In tvwFavorites.Nodes
                        ' Each rebuilt root node is reduced to its group name in the same way, so
                        ' it can be compared with _groupName.
                        g = currentNode.Text.Trim.Substring(0, currentNode.Text.Trim.IndexOf("("))
                        If favoriteGroup.DialogResult = Windows.Forms.DialogResult.OK Then
                            If _groupName.Trim = g.Trim Then
                                ' The right-click flag is cleared, and the action is ByMouse
                                ' rather than Unknown, because tvwFavorites_AfterSelect exits
                                ' early in both of those cases and would otherwise skip the tab
                                ' refresh.
                                _isNodeRightClick = False
                                Dim tva As New TreeViewEventArgs(currentNode, TreeViewAction.ByMouse)
                                tvwFavorites_AfterSelect(sender, tva)
                                tva = Nothing
                                Exit For
                            End If
                        Else
                            If _groupName.Trim = g.Trim Then
                                ' Assigning SelectedNode from code raises AfterSelect with
                                ' TreeViewAction.Unknown, which returns at once. This branch
                                ' therefore only highlights the node and re-reads its name,
                                ' without reloading the tabs.
                                tvwFavorites.SelectedNode = currentNode
                                g = tvwFavorites.SelectedNode.Text
                                _groupName = g.Trim.Substring(0, g.IndexOf("("))
                                _groupName = _groupName.Trim
                                Exit For
                            End If
                        End If
                    Next
                End If
                _isSavedGroup = False
            End If
        Catch ex As Exception
            ActiveErrorLogWriter.WriteToLog("Web Sites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            If favoriteGroup IsNot Nothing Then favoriteGroup.Dispose()
            favoriteGroup = Nothing
            _isSavedGroup = False
            db = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Deletes every row of the selected group from the favorites table after a Yes confirmation,
    ''' then updates the tree to match.
    ''' </summary>
    Private Sub toolDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolDelete.Click
        Dim db As New DataBase
        Dim g As String = String.Empty
        Try
            Dim groupNode As TreeNode = tvwFavorites.SelectedNode
            If groupNode Is Nothing Then Exit Sub
            Dim favoriteGroupName As String
            If groupNode.ForeColor = Color.Red Then
                favoriteGroupName = groupNode.Text.Trim.Substring(0, groupNode.Text.IndexOf("("))
            Else
                favoriteGroupName = groupNode.Text.Trim.Substring(0, groupNode.Text.IndexOf("("))
            End If

            If favoriteGroupName.Trim <> String.Empty Then
                If MessageBox.Show("Are you sure you want to delete the group '" & favoriteGroupName.Trim & "'?", "ARKIIS", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    db.DeleteRecord("Delete * from " & _tblFavoriteWebSites & " where [Group Name] = " & db.Quotes(favoriteGroupName.Trim), _globalDatabase, "")
                    ' When the deleted node was the only root, the tree is cleared and a red "No
                    ' favorite group" placeholder is added. Its text has no "(", so
                    ' mnuFavorites_Opening disables Edit and Delete for it.
                    If groupNode.Index = 0 And tvwFavorites.Nodes.Count = 1 Then
                        tvwFavorites.Nodes.Clear()
                        tvwFavorites.ImageList = Nothing
                        groupNode = tvwFavorites.Nodes.Add("No favorite group", "No favorite group")
                        tvwFavorites.ShowLines = False
                        groupNode.ForeColor = Color.Red
                    Else
                        tvwFavorites.Nodes.Remove(groupNode)
                    End If
                    ' A warning is shown when the deleted group is the one currently used for the
                    ' reports. _groupName keeps that name afterwards.
                    If _groupName.Trim() = favoriteGroupName.Trim() Then
                        MessageBox.Show("The favorite group name '" & _groupName.Trim() & "' that currently deleted is running in application. Select another favorite group to generate the reports.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                    _groupName = _groupName.Trim()
                    ' Tree lines are shown only when a real group remains. A single red node is
                    ' the placeholder, so lines stay hidden for it.
                    If tvwFavorites.Nodes.Count = 1 Then
                        If Not tvwFavorites.Nodes(0).ForeColor = Color.Red Then
                            tvwFavorites.ShowLines = True
                        Else
                            tvwFavorites.ShowLines = False
                        End If
                    ElseIf tvwFavorites.Nodes.Count > 1 Then
                        tvwFavorites.ShowLines = True
                    End If

                End If
            End If
        Catch ex As Exception
            ActiveErrorLogWriter.WriteToLog("web sites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            db = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Opens frmFavorites for a new group, with an empty name and groupExist set to False. It then
    ''' follows the same refresh-and-reselect steps as toolEdit_Click.
    ''' </summary>
    Private Sub toolView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolView.Click
        Dim favoriteGroup As New frmFavorites(False, TopTab, "", False, _webSiteSetting, _dotNetSetting)
        Dim g As String
        Dim connectserver As New ConnectServer
        Try
            favoriteGroup.ShowDialog()
            _isSavedGroup = favoriteGroup.isSavedGroup
            ' Nothing in the tree changes unless the dialog reports that a group was saved.
            If _isSavedGroup = True Then
                Dim t As New EnumerateFavoritesGroup(AddressOf EnumerateFavorites)
                Me.Invoke(t)
                If favoriteGroup.DialogResult = Windows.Forms.DialogResult.OK Then
                    _groupName = favoriteGroup.groupName
                    _isWebSiteTreeLevel = False
                    _isFavoriteTreelevel = True
                End If

                If _groupName <> String.Empty Then
                    For Each currentNode As TreeNode In tvwFavorites.Nodes
                        g = currentNode.Text.Trim.Substring(0, currentNode.Text.Trim.IndexOf("("))
                        ' An OK result runs the full selection through AfterSelect. Otherwise the
                        ' matching node is only highlighted, because a programmatic selection
                        ' arrives with the Unknown action.
                        If favoriteGroup.DialogResult = Windows.Forms.DialogResult.OK Then
                            If _groupName.Trim = g.Trim Then
                                _isNodeRightClick = False
                                Dim tva As New TreeViewEventArgs(currentNode, TreeViewAction.ByMouse)
                                tvwFavorites_AfterSelect(sender, tva)
                                tva = Nothing
                                Exit For
                            End If
                        Else
                            If _groupName.Trim = g.Trim Then
                                tvwFavorites.SelectedNode = currentNode
                                g = tvwFavorites.SelectedNode.Text
                                _groupName = g.Trim.Substring(0, g.IndexOf("("))
                                _groupName = _groupName.Trim
                                Exit For
                            End If
                        End If
                    Next
                End If
                _isSavedGroup = False
            End If
        Catch ex As Exception
            ActiveErrorLogWriter.WriteToLog("WebSites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            ' The flag is cleared here as well, so an exception during the refresh cannot leave
            ' isSavedGroup reporting True.
            _isSavedGroup = False
        Finally
            favoriteGroup.Dispose()
            favoriteGroup = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Edit and Delete are enabled only for nodes whose text contains "(", which are the group
    ''' nodes. The placeholder, server and site nodes disable both, which keeps the group-name
    ''' Substring in those handlers from running on them.
    ''' </summary>
    Private Sub mnuFavorites_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mnuFavorites.Opening
        Try
            Dim serverNode As TreeNode = tvwFavorites.SelectedNode
            If serverNode Is Nothing Then Exit Sub
            Dim serverName As String = serverNode.Text.Trim
            If Not serverName.Contains("(") Then
                toolEdit.Enabled = False
                toolDelete.Enabled = False
            Else
                toolEdit.Enabled = True
                toolDelete.Enabled = True
            End If
        Catch ex As Exception
            ActiveErrorLogWriter.WriteToLog("WebSites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The button Tag records the panel state: "Upward" means the site tree is shown, and each
    ''' click flips it. Images 21 and 22 mark the two states.
    ''' </summary>
    Private Sub cmdHideServer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHideServer.Click
        Try
            cmdHideServer.ImageList = imgWebSiteStd
            If cmdHideServer.Tag = "Upward" Then
                cmdHideServer.Tag = "Downward"
                cmdHideServer.Image = imgWebSiteStd.Images(21)
                ' If the favorites tree is visible, it fills the space left by the hidden site
                ' tree. Otherwise only its header button is docked to the top.
                If tvwFavorites.Visible Then
                    websiteTree.Visible = False
                    websiteTree.Dock = DockStyle.Top
                    cmdHideFavoriteGroups.Dock = DockStyle.Top
                    tvwFavorites.Dock = DockStyle.Fill
                Else
                    websiteTree.Visible = False
                    cmdHideFavoriteGroups.Dock = DockStyle.Top
                End If
            Else
                cmdHideServer.Tag = "Upward"
                cmdHideServer.Image = imgWebSiteStd.Images(22)
                ' When restoring, the site tree is docked to the top above a filling favorites
                ' tree. If favorites are collapsed, the site tree fills the panel and the
                ' favorites header moves to the bottom.
                If tvwFavorites.Visible Then
                    websiteTree.Visible = True
                    cmdHideServer.Dock = DockStyle.Top
                    websiteTree.Dock = DockStyle.Top
                    cmdHideFavoriteGroups.Dock = DockStyle.Top
                    tvwFavorites.Dock = DockStyle.Fill
                Else
                    websiteTree.Visible = True
                    cmdHideFavoriteGroups.Dock = DockStyle.Bottom
                    websiteTree.Dock = DockStyle.Fill
                End If
            End If
        Catch ex As Exception
            ActiveErrorLogWriter.WriteToLog("WebSites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Toggles the favorites tree in the same Tag-driven way as cmdHideServer_Click. The site tree
    ''' takes the freed space only while it is visible.
    ''' </summary>
    Private Sub cmdHideFavoriteGroups_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHideFavoriteGroups.Click
        Try
            cmdHideFavoriteGroups.ImageList = imgWebSiteStd
            If cmdHideFavoriteGroups.Tag = "Upward" Then
                cmdHideFavoriteGroups.Tag = "Downward"
                cmdHideFavoriteGroups.Image = imgWebSiteStd.Images(21)
                If websiteTree.Visible Then
                    tvwFavorites.Visible = False
                    cmdHideFavoriteGroups.Dock = DockStyle.Bottom
                    websiteTree.Dock = DockStyle.Fill
                Else
                    tvwFavorites.Visible = False
                End If
            Else
                cmdHideFavoriteGroups.Tag = "Upward"
                cmdHideFavoriteGroups.Image = imgWebSiteStd.Images(22)
                ' Re-docking the header button, the server button and the site tree to the top
                ' puts the panel back into its stacked layout.
                If websiteTree.Visible Then
                    tvwFavorites.Visible = True
                    cmdHideFavoriteGroups.Dock = DockStyle.Top
                    cmdHideServer.Dock = DockStyle.Top
                    websiteTree.Dock = DockStyle.Top
                Else
                    tvwFavorites.Visible = True
                End If
            End If

        Catch ex As Exception
            ActiveErrorLogWriter.WriteToLog("WebSites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Collapsing a node also selects it and records its server: a server node gives its own text,
    ''' and a website node gives its parent's text.
    ''' </summary>
    Private Sub tvwFavorites_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwFavorites.AfterCollapse
        Try
            tvwFavorites.SelectedNode = e.Node

            If tvwFavorites.SelectedNode.ImageKey = "Server" Then
                _serverName = tvwFavorites.SelectedNode.Text
            ElseIf tvwFavorites.SelectedNode.ImageKey = "WebSite" Then
                Dim siteFullpath As String = e.Node.FullPath
                _serverName = e.Node.Parent.Text
            End If
        Catch ex As Exception
            ActiveErrorLogWriter.WriteToLog("WebSites", "tvwFavorites_AfterCollapse", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Loads children on demand. A group or server node is filled only while its first visible
    ''' child after expansion reads "Loading", so nodes whose children are already real are left
    ''' alone.
    ''' </summary>
    Private Sub tvwFavorites_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwFavorites.AfterExpand

        Dim dbc As DataBase = New DataBase
        Dim tmpFavoriteName As String
        Dim favoriteGroupName As String
        Try
            ' "group" and "GARight" are both group-node image keys. A group loads its distinct
            ' server names, and a server loads its distinct site names with their site index.
            If (e.Node.ImageKey = "group" Or e.Node.ImageKey = "GARight") And e.Node.NextVisibleNode.Text = "Loading" Then
                Dim groupNodeName As String = e.Node.Text.Trim()
                favoriteGroupName = groupNodeName.Trim.Substring(0, groupNodeName.IndexOf("("))
                _groupName = favoriteGroupName.Trim
                ' The server query runs only when the count query reports rows for this group, so
                ' an empty group stays as it is.
                If dbc.NumberOfRecords("select count(*) from " & _tblFavoriteWebSites & " where [Group Name] = " & dbc.Quotes(favoriteGroupName), _globalDatabase) Then
                    ' DoEvents lets pending paint and input messages finish before
                    ' LockWindowUpdate freezes drawing of the tree while nodes are added.
                    Application.DoEvents()
                    LockWindowUpdate(tvwFavorites.Handle)
                    dbc.LoadFavoriteServers("Select distinct [Server Name] from " & _tblFavoriteWebSites & " where [Group Name] = " & dbc.Quotes(favoriteGroupName), groupNodeName, tvwFavorites, True, False, "")
                    tvwFavorites.SelectedNode = e.Node
                    LockWindowUpdate(IntPtr.Zero)
                End If
            ElseIf e.Node.ImageKey = "Server" And e.Node.NextVisibleNode.Text = "Loading" Then

                Application.DoEvents()

                ' For a server node, the group name comes from its parent's text, and both the
                ' count and the load filter on group and server together.
                favoriteGroupName = e.Node.Parent.Text.Trim()
                _serverName = e.Node.Text.Trim()
                tmpFavoriteName = favoriteGroupName.Trim.Substring(0, favoriteGroupName.IndexOf("("))
                _groupName = tmpFavoriteName.Trim
                If dbc.NumberOfRecords("select count(*) from " & _tblFavoriteWebSites & " where [Group Name] = " & dbc.Quotes(tmpFavoriteName.Trim) & " AND [Server Name] = " & dbc.Quotes(_serverName), _globalDatabase) Then
                    Application.DoEvents()
                    LockWindowUpdate(tvwFavorites.Handle)
                    dbc.LoadFavoriteServers("Select distinct [Web Site Name],[Site Index] from " & _tblFavoriteWebSites & " where [Group Name] = " & dbc.Quotes(tmpFavoriteName.Trim) & " AND [Server Name] = " & dbc.Quotes(_serverName), _serverName, tvwFavorites, False, True, favoriteGroupName)
                    tvwFavorites.SelectedNode = e.Node
                    LockWindowUpdate(IntPtr.Zero)
                End If
            End If

        Catch ex As Exception
            ActiveErrorLogWriter.WriteToLog("WebSites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            dbc = Nothing
            ' Drawing is unlocked again here, so an exception while loading cannot leave the tree
            ' frozen.
            LockWindowUpdate(IntPtr.Zero)
        End Try
    End Sub
    ''' <summary>
    ''' A right-click selects the node and opens the context menu at the click position. The flag it
    ''' sets makes the next mouse-driven AfterSelect return without refreshing the tabs.
    ''' </summary>
    Private Sub tvwFavorites_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvwFavorites.NodeMouseClick
        Try
            If e.Button = MouseButtons.Left Then
                _isNodeRightClick = False
            ElseIf e.Button = MouseButtons.Right Then
                _isNodeRightClick = True
                tvwFavorites.SelectedNode = e.Node
                Dim pnt As Point = New Point(e.X, e.Y)
                mnuFavorites.Show(tvwFavorites, pnt)
                pnt = Nothing
            End If
        Catch ex As Exception
            ActiveErrorLogWriter.WriteToLog("WebSites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Central selection handler. It resolves the group and server from the node's depth, then
    ''' shows either the no-data panel or the report tabs for that selection.
    ''' </summary>
    Private Sub tvwFavorites_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwFavorites.AfterSelect
        Dim treeNode As TreeNode
        Dim intIndex As Int16
        Dim siteFullpath As String
        Dim dbc As DataBase = New DataBase
        Dim favoriteGroup As String = String.Empty
        Try
            ' Selections made from code (Action Unknown) are ignored. A right-click selection is
            ' ignored once, and the flag is consumed so the following selection is processed.
            If e.Action = TreeViewAction.Unknown Then Exit Sub
            If _isNodeRightClick Then
                _isNodeRightClick = False
                Exit Sub
            End If
            _isFavoriteTreelevel = True
            _isWebSiteTreeLevel = False
            websiteTree.SelectedNode = Nothing
            If Not e.Node Is Nothing Then tvwFavorites.SelectedNode = e.Node
            Cursor.Current = Cursors.WaitCursor
            LockWindowUpdate(tvwFavorites.Handle)
            ' The Tag of every root node in the site tree is reset to 0 whenever a favorites node
            ' is selected.
            If websiteTree.Nodes.Count <> 0 Then

                For intIndex = 0 To websiteTree.Nodes.Count - 1
                    treeNode = websiteTree.Nodes(intIndex)
                    treeNode.Tag = 0
                Next
            End If
            ' Depth decides where the group name comes from. A group node uses its own text, a
            ' server node its parent's text, and a website node its grandparent's text, which also
            ' supplies the server from its parent.
            If e.Node.ImageKey = "group" Or e.Node.ImageKey = "GARight" Then
                favoriteGroup = e.Node.Text
                _groupName = favoriteGroup.Trim.Substring(0, favoriteGroup.IndexOf("("))
                _groupName = _groupName.Trim()
            ElseIf tvwFavorites.SelectedNode.ImageKey = "Server" Then
                favoriteGroup = e.Node.Parent.Text
                _groupName = favoriteGroup.Trim.Substring(0, favoriteGroup.IndexOf("("))
                _groupName = _groupName.Trim()
                _serverName = e.Node.Text
            ElseIf e.Node.ImageKey <> "No server" Then
                siteFullpath = e.Node.FullPath
                If e.Node.ImageKey = "WebSite" Then
                    favoriteGroup = e.Node.Parent.Parent.Text
                    _groupName = favoriteGroup.Trim.Substring(0, favoriteGroup.IndexOf("("))
                    _groupName = _groupName.Trim()
                    _serverName = e.Node.Parent.Text
                End If
            End If


            ' A "No server" node hides the tabs, disables the main menu filters and toolbar, and
            ' clears the grid's data source.
            If e.Node.ImageKey = "No server" Then
                NoDataPanel.Visible = True
                MainForm.FilterToolStripMenuItem.Enabled = False
                MainForm.ToolstripMenuEnable(False)
                DataGrid.DataSource = ""
                TopTab.Visible = False
                bottomTab.Visible = False
            Else
                NoDataPanel.Visible = False
                TopTab.Visible = True
                MainForm.ToolstripMenuEnable(True)
                ' A "(" in the first root's text means real groups exist. Without it the root is
                ' the placeholder, and its whole text is used as _groupName.
                If tvwFavorites.Nodes(0).Text.Trim.Contains("(") Then
                    ' _topTabTag holds a pending tab request, with -1 meaning none. A value of 0
                    ' calls the tab handler directly for the current tab. Any other value selects
                    ' that tab, which raises SelectedIndexChanged when the index actually changes.
                    ' The request is then reset to -1 so it is used once.
                    If _topTabTag <> -1 Then
                        If _topTabTag = 0 Then
                            TabControl_SelectedIndexChanged(TopTab.SelectedIndex, e)
                        Else
                            TopTab.SelectTab(_topTabTag)
                        End If
                        _topTabTag = -1
                    Else
                        TabControl_SelectedIndexChanged(TopTab.SelectedIndex, e)
                    End If
                Else
                    _groupName = e.Node.Text
                    _groupName = _groupName.Trim

                End If
            End If
            ' With website settings on, tab position 11 must exist. Virtual directory and
            ' application nodes remove the "ISAPI Filters" tab there, and other nodes put it back
            ' at the same position, so selecting a site after an application restores it.
            If _webSiteSetting = True Then
                If e.Node.ImageKey = "Virtual Directories" Or e.Node.ImageKey = "application" Then
                    If TopTab.TabPages(11).Text = "ISAPI Filters" Then
                        TopTab.TabPages.RemoveAt(11)
                    End If
                Else
                    If TopTab.TabPages(11).Text <> "ISAPI Filters" Then
                        TopTab.TabPages.Insert(11, "ISAPI Filters")
                    End If
                End If
            End If

        Catch ex As Exception
            ActiveErrorLogWriter.WriteToLog("WebSites", "tvwFavorites_AfterSelect", ex.Message)
            LockWindowUpdate(IntPtr.Zero)
        Finally
            dbc = Nothing
            Cursor.Current = Cursors.Default
            ' The tree is always unlocked and the cursor restored, including after a logged
            ' exception.
            LockWindowUpdate(IntPtr.Zero)
        End Try
    End Sub

    ''' <summary>
    ''' Exposes the group name resolved by the tree handlers through IFavoriteGroupsInfo.
    ''' </summary>
    Public ReadOnly Property groupName() As String Implements Pelvera.ARKIIS.Common.IFavoriteGroupsInfo.groupName
        Get
            Return _groupName
        End Get
    End Property

    ''' <summary>
    ''' Reflects _isSavedGroup, which the toolbar handlers set from the dialog and reset to False
    ''' when they finish.
    ''' </summary>
    Public ReadOnly Property isSavedGroup() As Boolean Implements IFavoriteGroupsInfo.isSavedGroup
        Get
            Return _isSavedGroup
        End Get
    End Property
    ''' <summary>
    ''' Gives the site tree and the favorites toolbar half of the first panel each. CInt rounds
    ''' halves to even, so a height of 301 gives 150.5, which rounds to 150.
    ''' </summary>
    Private Sub spltControlContainer_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles spltControlContainer.SizeChanged
        Dim b As Integer = CInt(spltControlContainer.Panel1.Height / 2)
        websiteTree.Height = b
        toolFavorites.Height = b
    End Sub

End Class

' Lets the user create, edit and delete named groups of favorite IIS web sites, stored as rows in
' the favorites table of the global database. The tree lists servers from the database as
' top-level nodes. Each reachable server gets a "Loading" child, which is swapped for that
' server's sites, read through Microsoft.Web.Administration, the first time the node is expanded.
' A site node's ImageKey ("Check"/"Uncheck") is its selection state, and a running count of
' checked sites appears in lblCount. Saving walks the tree and rewrites the group's rows, while
' picking a group rebuilds the tree and re-marks its stored sites. Shared fields such as
' _serverName, _isEdited and _previousGroupName carry state between these handlers, so they must
' be set before the methods that read them run.
Imports Microsoft.Web.Administration
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKIIS.Common

''' <summary>
''' Implements IFavoriteGroupsInfo so the code that opened the form can read back the saved group
''' name and whether anything was saved, created or deleted.
''' </summary>
Public Class frmFavorites
    Implements Common.IFavoriteGroupsInfo

    ''' <summary>
    ''' Bound to cmdClose. Tree changes not already written by OK_Button or by the save prompt in
    ''' cmbGroups_Click are not stored.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private _isWebsiteSelected As Boolean = False
    ''' <summary>
    ''' Set to "Check" during a save walk as soon as one checked site is found.
    ''' EnumerateFavoriteWebSites reads it to decide whether the group has any sites, then clears
    ''' it.
    ''' </summary>
    Private _checkorNotCheck As String
    ''' <summary>
    ''' The server being enumerated or saved. tvwFavorites_AfterExpand and EnumerateFavoriteWebSites
    ''' set it before calling EnumWebSite and CheckWebSiteSelected, which read it instead of taking
    ''' it as a parameter.
    ''' </summary>
    Private _serverName As String
    ''' <summary>
    ''' Guards the one-time delete of the group's old rows during a save walk. It must be False when
    ''' a save starts, so that the first checked site clears the group before any new rows are
    ''' inserted.
    ''' </summary>
    Private _isEdited As Boolean
    ''' <summary>
    ''' Current row from CheckServerNameWithWebsiteName. DisplaySelectedWebSites compares node text
    ''' against _websiteName.
    ''' </summary>
    Private _websiteName As String
    Private _siteIndex As String
    Private _isEditGroups As Boolean
    Private _groupName As String
    Private _isSavedGroup As Boolean
    Private _isUsethisGroup As Boolean
    ''' <summary>
    ''' Tab pages supplied by the constructor. A non-empty Tag marks a page whose group data is
    ''' cleared when the saved group becomes the one in use.
    ''' </summary>
    Private _tabPages As TabControl
    Private _isWebSiteSetting As Boolean
    Private _isdotNetSetting As Boolean
    ''' <summary>
    ''' The group name and description captured at the last site click or checkbox change. The save
    ''' prompt in cmbGroups_Click writes the tree under this name, not under the newly picked one.
    ''' </summary>
    Private _previousGroupName As String = String.Empty
    Private _previousGroupDescription As String = String.Empty
    ''' <summary>
    ''' Unsaved-change flag, raised by site clicks and by a toggle of chkUseGroupName detected in
    ''' cmbGroups_Click.
    ''' </summary>
    Private _isSettingChanges As Boolean = False
    ''' <summary>
    ''' Holds the chkUseGroupName state recorded by SetWebSiteCountfont when a group with sites was
    ''' loaded, so cmbGroups_Click can tell whether the box was toggled since.
    ''' </summary>
    Private _isCheckedChanged As Boolean = False
    ''' <summary>
    ''' Number of checked sites shown in lblCount. It changes by one per click, EnumerateServers
    ''' resets it to 0, and it is reloaded from the database when a group is selected.
    ''' </summary>
    Private _websiteCount As Integer = 0

    ''' <summary>
    ''' When any favorites rows exist, fills the group list. In edit mode it then preselects the
    ''' requested group and enables group actions. Otherwise it leaves the group controls disabled
    ''' and only lists servers until a group is chosen.
    ''' </summary>
    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        Dim db As New Common.DataBase
        Try
            ' Counting distinct rows gives zero only when no group has ever been stored, in which
            ' case the combo stays empty.
            If db.NumberOfRecords("Select count(*) from (select distinct * from " & _tblFavoriteWebSites & ")", _globalDatabase) <> 0 Then
                db.LoadFavoritesGroups("Select distinct [Group Name] from " & _tblFavoriteWebSites, cmbGroups, _globalDatabase)
                If _isEditGroups Then
                    cmbGroups.Text = _groupName
                    OK_Button.Enabled = True
                    chkUseGroupName.Enabled = True
                    chkUseGroupName.Checked = _isUsethisGroup
                    toolDelete.Enabled = True
                Else
                    OK_Button.Enabled = False
                    chkUseGroupName.Enabled = False
                    toolDelete.Enabled = False
                    EnumerateServers()
                End If

            Else
                OK_Button.Enabled = False
                chkUseGroupName.Enabled = False
                toolDelete.Enabled = False
                EnumerateServers()
            End If
            ' Cleared so the next save deletes the group's old rows before writing new ones.
            _isEdited = False
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmFavorites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            db = Nothing
            ' Called in Finally so the Shown event is still raised even when loading the groups
            ' fails.
            MyBase.OnShown(e)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one top-level node per server named in the comma-separated list from db.LoadServers,
    ''' skipping blanks and names already present. For example "web01,,WEB01" yields a single node
    ''' keyed "web01" with text "WEB01", because TreeNodeCollection key lookups ignore case.
    ''' Existing nodes are kept, so callers clear the tree first when they need a full rebuild.
    ''' </summary>
    Private Sub EnumerateServers()
        Dim currentserver As String
        Dim serversInfo As String = String.Empty
        Dim db As New Common.DataBase
        Dim Servers As String()

        Servers = Nothing
        Try
            ' Suspends repainting while nodes are added. Both the normal path and the Catch
            ' release it with IntPtr.Zero; otherwise the window would stay frozen.
            LockWindowUpdate(Me.Handle)
            System.Windows.Forms.Application.DoEvents()
            serversInfo = db.LoadServers(False, String.Empty)
            Servers = Split(serversInfo, ",")
            For Each currentserver In Servers

                If currentserver.Trim = String.Empty Then
                    Continue For
                End If

                If tvwFavorites.Nodes.ContainsKey(UCase(currentserver)) = False Then
                    tvwFavorites.Nodes.Add(currentserver, UCase(currentserver), "server", "server")

                    ' Only servers that answer a remote connection get the "Loading" child. That
                    ' child makes the node expandable and triggers the site load in
                    ' tvwFavorites_AfterExpand. Unreachable servers stay as leaf nodes.
                    If IsValidServer(currentserver) Then
                        tvwFavorites.Nodes.Item(currentserver).Nodes.Add("Loading", "Loading", "WebSite", "WebSite")
                    End If

                End If

            Next

            ' The rebuilt tree has no checked sites. Callers that reload a group restore the count
            ' after this call.
            _websiteCount = 0
            LockWindowUpdate(IntPtr.Zero)

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmFavorites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            _websiteCount = 0
            LockWindowUpdate(IntPtr.Zero)
        Finally
            db = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when OpenRemote succeeds and its Sites collection can be read. Any
    ''' exception is logged and gives False, and the Finally disposes the manager in either case.
    ''' </summary>
    Private Function IsValidServer(ByVal serverName As String) As Boolean
        Dim serverManager As Microsoft.Web.Administration.ServerManager = New ServerManager()
        Dim SilentAuthentication As Boolean = False
        Cursor.Current = Cursors.WaitCursor
        Try

            serverName = UCase(Trim(serverName))
            ' A blank name leaves the function with the Boolean default False, without contacting
            ' any server.
            If Len(serverName) = 0 Then
                Exit Function
            End If


            serverManager = Microsoft.Web.Administration.ServerManager.OpenRemote(serverName)
            ' Reading Sites forces the actual connection, so a server that is down or refuses
            ' access throws here and ends up in the Catch.
            Dim siteColl As SiteCollection = serverManager.Sites
            Return True
        Catch ex As Exception

            If TypeOf ex Is System.Runtime.InteropServices.COMException Then
                Dim comex As System.Runtime.InteropServices.COMException = DirectCast(ex, System.Runtime.InteropServices.COMException)

                If (comex.ErrorCode <> &H800706BA) Then

                End If
            ElseIf TypeOf ex Is UnauthorizedAccessException Then

            End If
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmFavorites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            Cursor.Current = Cursors.Default
            Return False
        Finally
            serverManager.Dispose()
        End Try


    End Function

    ''' <summary>
    ''' Loads a server's sites the first time the node is expanded. After expansion, the node's
    ''' first child is its next visible node. If that child is still the "Loading" placeholder, the
    ''' real sites are appended by EnumWebSite and then the placeholder is removed. Later expansions
    ''' find a site there instead and do nothing.
    ''' </summary>
    Private Sub tvwFavorites_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwFavorites.AfterExpand
        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            If e.Node.ImageKey = "server" And e.Node.NextVisibleNode.Text = "Loading" Then
                System.Windows.Forms.Application.DoEvents()
                LockWindowUpdate(tvwFavorites.Handle)
                ' The node text is the uppercased name. The Nodes(key) lookups in EnumWebSite
                ' ignore case, so they still find this node.
                _serverName = e.Node.Text
                EnumWebSite()
                LockWindowUpdate(IntPtr.Zero)

                e.Node.NextVisibleNode.Remove()
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmFavorites", "TreeView1_AfterExpand", ex.Message)
            LockWindowUpdate(IntPtr.Zero)

        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Opens _serverName remotely and adds each site as an "Uncheck" child keyed and labelled by
    ''' site name. The site Id, as a string, goes into Tag and is later saved as the group's Site
    ''' Index.
    ''' </summary>
    Private Sub EnumWebSite()
        Dim serverManager As New ServerManager
        Dim childNode As New TreeNode
        Dim ChildNode1 As TreeNode
        Dim index As Integer
        Dim siteObject As Microsoft.Web.Administration.Site = Nothing
        Dim webSiteName As String
        Dim database As New DataBase
        Dim siteIndex As String

        ' OpenRemote sits outside the Try, so anything it throws is handled by the Catch in
        ' tvwFavorites_AfterExpand.
        serverManager = ServerManager.OpenRemote(_serverName)

        Try
            '--- Reading all the sites from the server
            For index = 0 To serverManager.Sites.Count - 1
                siteObject = serverManager.Sites(index)
                webSiteName = siteObject.Name
                siteIndex = CStr(siteObject.Id)
                ChildNode1 = tvwFavorites.Nodes(_serverName).Nodes.Add(webSiteName, webSiteName, "Uncheck", "Uncheck")
                ChildNode1.Tag = siteIndex
                siteObject = Nothing
            Next

        Catch ex As Exception
            ' The placeholder is removed only after this method returns, so it is still present on
            ' any failure during the first load. The server is then re-imaged "No server", and
            ' EnumerateFavoriteWebSites, which only walks "server" nodes, skips it when saving.
            If tvwFavorites.Nodes(_serverName).Nodes.ContainsKey("Loading") Then
                MsgBox("Unable to connect to " & database.Quotes(_serverName), MsgBoxStyle.Information)
                tvwFavorites.Nodes(_serverName).ImageKey = "No server"
                tvwFavorites.Nodes(_serverName).SelectedImageKey = "No server"
            End If

            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmFavorites", "EnumWebSite", ex.Message)

        Finally
            serverManager.Dispose()
            serverManager = Nothing
            ChildNode1 = Nothing
            childNode = Nothing
            database = Nothing

        End Try
    End Sub

    ''' <summary>
    ''' Requires a group name, then saves the tree's checked sites under it. If "use this group" is
    ''' checked, it clears the group data held by the tab pages. Finally it records the name and the
    ''' saved flag for IFavoriteGroupsInfo.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Try

            If cmbGroups.Text.Trim = String.Empty Then
                cmbGroups.Focus()
                Return
            End If
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            ' Reset so the save walk deletes the group's existing rows exactly once before
            ' inserting the current selection.
            _isEdited = False
            EnumerateFavoriteWebSites(tvwFavorites, cmbGroups.Text.Trim, txtDescription.Text.Trim)
            If chkUseGroupName.Checked Then
                ClearallFavoritegroups()
            End If
            _groupName = cmbGroups.Text.Trim
            _isSavedGroup = True
            System.Windows.Forms.Cursor.Current = Cursors.Default
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmFavorites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' For each tab of the supplied TabControl whose Tag is set, blanks the Tag and deletes that
    ''' tab's favorites tables through DeleteTablesForFavorites, using the setting flags passed to
    ''' the constructor.
    ''' </summary>
    Private Sub ClearallFavoritegroups()
        Dim dataBaseObject As New DataBase
        Try

            For Each tabPage As TabPage In _tabPages.TabPages
                ' In VB an Object Tag of Nothing compares equal to String.Empty, so untagged tabs
                ' are skipped as well.
                If Not tabPage.Tag = String.Empty Then
                    tabPage.Tag = String.Empty
                    dataBaseObject.DeleteTablesForFavorites(tabPage.Text.Trim, _isWebSiteSetting, _isdotNetSetting)
                End If
            Next

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmFavorites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)

        Finally
            dataBaseObject = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Saves the tree's selection as the group. Every "server" node is walked with _serverName set
    ''' to its text. If no site was checked, the group is reduced to a single row with empty server,
    ''' site and index and a cleared use flag. For example, saving group "Prod" with nothing ticked
    ''' keeps "Prod" in the list with no sites; this is why the site counts elsewhere filter out an
    ''' empty [Web Site Name].
    ''' </summary>
    Private Sub EnumerateFavoriteWebSites(ByVal tvwNode As TreeView, ByVal groupName As String, ByVal groupDescription As String)
        Dim Servercount As Integer
        Dim index As Integer
        Dim database As New DataBase

        Try
            Servercount = tvwNode.Nodes.Count
            For index = 0 To Servercount - 1
                If tvwNode.Nodes(index).ImageKey = "server" Then
                    _serverName = tvwNode.Nodes(index).Text
                    CheckWebSiteSelected(tvwNode.Nodes(index), groupName, groupDescription)
                End If
            Next

            ' A checked site was found and its rows are already written, so the flag is cleared
            ' for the next save and nothing more is done.
            If _checkorNotCheck = "Check" Then
                _checkorNotCheck = ""
                Return
            End If
            database.DeleteRecord("Delete * from " & _tblFavoriteWebSites & " where [Group Name] = " & database.Quotes(groupName), _globalDatabase, "")
            database.CollectFavoritesWebSites(groupName, groupDescription, String.Empty, String.Empty, String.Empty, False)
            ' A group with no sites cannot be the one in use, so the checkbox is cleared and the
            ' user is told why.
            If chkUseGroupName.Checked = True Then
                chkUseGroupName.Checked = False
                MessageBox.Show("No web site is selected in this group. Favorite group '" & groupName & "' cannot be used for report generation.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmFavorites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            database = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Walks a node's descendants recursively. Each site marked "Check" is written as one row
    ''' carrying _serverName, the site name, its Tag (site Id) and the current "use this group"
    ''' state.
    ''' </summary>
    Private Function CheckWebSiteSelected(ByVal WebSiteNode As TreeNode, ByVal groupName As String, ByVal groupDescription As String) As Boolean
        Dim database As New DataBase
        Try

            For Each EachWebSite As TreeNode In WebSiteNode.Nodes
                If EachWebSite.ImageKey = "Check" Or EachWebSite.ImageKey = "Uncheck" Then

                    If EachWebSite.ImageKey = "Check" Then
                        _isWebsiteSelected = True
                        _checkorNotCheck = "Check"

                        ' Runs only for the first checked site in a save, because _isEdited is
                        ' then set. If the delete ran for every site, only the last site would
                        ' remain; if it never ran, new rows would be added next to the old ones.
                        If Not _isEdited Then
                            database.DeleteRecord("Delete * from " & _tblFavoriteWebSites & " where [Group Name] = " & database.Quotes(groupName), _globalDatabase, "")
                            If chkUseGroupName.Checked Then
                                ' This UPDATE has no WHERE clause, so it clears the flag on every
                                ' group. The current group's rows were just deleted, so after the
                                ' inserts below only this group is marked in use.
                                database.UpdateRecord("UPDATE " & _tblFavoriteWebSites & " SET [Use this Group] = False", _globalDatabase)
                            End If
                            _isEdited = True
                        End If

                        database.CollectFavoritesWebSites(groupName, groupDescription, _serverName, EachWebSite.Text, CStr(EachWebSite.Tag), chkUseGroupName.Checked)

                    End If
                End If
                CheckWebSiteSelected(EachWebSite, groupName, groupDescription)
            Next

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmFavorites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            database = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Opens the list, then decides whether the group being edited has unsaved changes before
    ''' another is picked. For example, a group loaded with 3 sites and the box checked leaves
    ''' _isCheckedChanged True; unchecking the box and then clicking the combo counts as a change.
    ''' Yes saves under _previousGroupName, No discards and keeps the list open, and Cancel closes
    ''' the list. The change flags are cleared in every case.
    ''' </summary>
    Private Sub cmbGroups_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbGroups.Click

        Try
            cmbGroups.DroppedDown = True

            If _isCheckedChanged Then
                If Not chkUseGroupName.Checked Then
                    _isSettingChanges = True
                    _isCheckedChanged = False
                End If
            Else
                If chkUseGroupName.Checked Then
                    _isSettingChanges = True
                    _isCheckedChanged = False
                End If
            End If

            If _isSettingChanges Then
                Dim msgInfo As MsgBoxResult

                ' MessageBox.Show returns a DialogResult. Casting it to MsgBoxResult works because
                ' Yes, No and Cancel have the same numeric values in both enums.
                msgInfo = CType(MessageBox.Show("Are you sure you want to save changes to the group '" & _previousGroupName.Trim & "'?", "ARKIIS", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question), MsgBoxResult)
                If msgInfo = MsgBoxResult.Yes Then

                    ' Reset so the save replaces the previous group's rows rather than adding to
                    ' them.
                    _isEdited = False
                    EnumerateFavoriteWebSites(tvwFavorites, _previousGroupName, _previousGroupDescription)

                    cmbGroups.DroppedDown = True
                    _isSavedGroup = True
                Else
                    If msgInfo = MsgBoxResult.Cancel Then
                        cmbGroups.DroppedDown = False
                    Else
                        cmbGroups.DroppedDown = True
                    End If

                End If
                _isSettingChanges = False
                _isCheckedChanged = False
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmFavorites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Lets only letters, digits, space and Backspace reach the group name, and refuses a space
    ''' while the text is still empty. For example, "-" beeps and is dropped, because setting
    ''' KeyChar to ChrW(0) discards the keystroke.
    ''' </summary>
    Private Sub cmbGroups_KeyPress(ByVal sender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cmbGroups.KeyPress
        Try
            Select Case eventArgs.KeyChar

                Case "0"c To "9"c, ChrW(Keys.Back), ChrW(Keys.Space), "A"c To "Z"c, "a"c To "z"c

                    Select Case eventArgs.KeyChar

                        Case " "c

                            ' Space not permitted as the first character
                            If cmbGroups.Text.Trim = String.Empty Then

                                Beep()
                                cmbGroups.Focus()

                                ' Prevent the key character from going to the control
                                eventArgs.KeyChar = ChrW(0)

                            End If

                    End Select

                Case Else


                    ' Invalid character
                    Beep()

                    ' Return input focus to the control
                    cmbGroups.Focus()

                    ' Prevent the key character from going to the control
                    eventArgs.KeyChar = ChrW(0)

            End Select

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmFavorites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Toggles a site node between "Check" and "Uncheck"; server and placeholder nodes are ignored.
    ''' SelectedImageKey is kept equal to ImageKey so the node shows the same icon while selected.
    ''' </summary>
    Private Sub tvwFavorites_NodeMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvwFavorites.NodeMouseClick
        Dim childNodeKey As String = String.Empty
        Try

            If e.Node.ImageKey = "Check" Or e.Node.ImageKey = "Uncheck" Then

                If e.Node.ImageKey = "Check" Then
                    e.Node.ImageKey = "Check"
                    e.Node.SelectedImageKey = "Check"
                ElseIf e.Node.ImageKey = "Uncheck" Then

                    e.Node.ImageKey = "Uncheck"
                    e.Node.SelectedImageKey = "Uncheck"

                End If

                If e.Node.ImageKey = "Check" Then
                    e.Node.ImageKey = "Uncheck"
                    e.Node.SelectedImageKey = "Uncheck"
                    ' The count never goes below zero. For example, unchecking the last site turns
                    ' "(1)" into "(0)" in red, and checking one again shows "(1)" in black.
                    If _websiteCount <> 0 Then
                        _websiteCount = _websiteCount - 1
                    End If

                    lblCount.Text = "(" & CStr(_websiteCount) & ")"
                    If _websiteCount <> 0 Then
                        lblCount.ForeColor = System.Drawing.Color.Black
                    Else
                        lblCount.ForeColor = System.Drawing.Color.Red
                    End If

                ElseIf e.Node.ImageKey = "Uncheck" Then
                    e.Node.ImageKey = "Check"
                    e.Node.SelectedImageKey = "Check"
                    _websiteCount = _websiteCount + 1

                    lblCount.Text = "(" & CStr(_websiteCount) & ")"
                    If _websiteCount <> 0 Then
                        lblCount.ForeColor = System.Drawing.Color.Black
                    Else
                        lblCount.ForeColor = System.Drawing.Color.Red
                    End If

                End If

                ' Captures which group the change belongs to. A change is flagged only when a
                ' group name is present, since without one there is nothing the save prompt could
                ' write to.
                If cmbGroups.Text.Trim = String.Empty Then
                    _previousGroupName = String.Empty
                    _previousGroupDescription = String.Empty
                    _isSettingChanges = False
                Else
                    _previousGroupName = cmbGroups.Text.Trim
                    _previousGroupDescription = txtDescription.Text.Trim
                    _isSettingChanges = True
                End If
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmFavorites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Loads the chosen group: enables the group actions, reads its site count, description and use
    ''' flag, rebuilds the server list, and then marks the group's stored sites when it has any.
    ''' </summary>
    Private Sub cmbGroups_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbGroups.SelectedIndexChanged
        Dim database As New DataBase
        Dim isSelected As Boolean = False
        Dim webSiteCount As Integer
        Dim description As String = String.Empty
        Dim isUsethisGroup As String = String.Empty

        Try
            _isEdited = False
            OK_Button.Enabled = True
            chkUseGroupName.Enabled = True
            toolDelete.Enabled = True
            tvwFavorites.Nodes.Clear()

            chkUseGroupName.Checked = False
            ' Counts distinct non-empty site names. A site with the same name on two servers
            ' counts once, and the empty placeholder row of a siteless group counts zero.
            webSiteCount = database.NumberOfRecords("Select count(*) from (select distinct [Web Site Name] from " & _tblFavoriteWebSites & " where [Group Name] = " & database.Quotes(cmbGroups.Text.Trim) & " AND [Web Site Name] <> " & database.Quotes("") & ")", _globalDatabase)

            isSelected = database.IsGroupNameSelected("Select [Use this Group],[Group Name],[Group Description] from tblFavoriteWebSites where [Group Name] = " & database.Quotes(cmbGroups.Text.Trim), _globalDatabase, "", description)

            txtDescription.Text = description
            chkUseGroupName.Checked = isSelected
            ' SetWebSiteCountfont runs before EnumerateServers, which resets _websiteCount to 0,
            ' so the count is stored again afterwards.
            SetWebSiteCountfont(webSiteCount)
            tvwFavorites.Nodes.Clear()
            EnumerateServers()

            _websiteCount = webSiteCount

            If database.NumberOfRecords("Select count(*) from (select distinct * from " & _tblFavoriteWebSites & " where [Group Name]= " & database.Quotes(cmbGroups.Text.Trim) & " AND [Web Site Name] <> " & database.Quotes("") & ")", _globalDatabase) <> 0 Then
                If Not cmbGroups.Text.Trim = String.Empty Then
                    CheckServerNameWithWebsiteName(cmbGroups.Text.Trim, _tblFavoriteWebSites)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmFavorites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            database = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Re-marks the stored sites of a group. It reads the group's distinct servers from the
    ''' database file in the startup folder. For each reachable server it makes sure a node with a
    ''' "Loading" child exists, then reads that server's site rows and marks each matching site node
    ''' as checked.
    ''' </summary>
    Private Sub CheckServerNameWithWebsiteName(ByVal groupName As String, ByVal tableName As String)
        Dim commandStr As String = String.Empty
        Dim appPath As String
        Dim globaldatabasePath As String = String.Empty
        Dim databasePath As String = String.Empty
        Dim dataAdapter As OleDb.OleDbDataAdapter
        Dim dbConnect As DBSupport

        Dim OleConnect As New OleDb.OleDbConnection
        Dim database As New DataBase
        Dim ds As New DataSet
        Dim row As Object
        Dim value As Object
        Dim abc As String = String.Empty
        Dim EachServerNode As TreeNode = Nothing
        Dim webSiteCount As Integer
        Dim bottomTable As String = String.Empty
        Dim appPool As String = String.Empty
        Dim document As String = String.Empty

        dbConnect = New DBSupport
        Dim k As Integer = 0
        globaldatabasePath = _globalDatabase
        appPath = Common.Product.GetApplicationStartupPath
        ' For example, a startup path "C:\Apps\" and _globalDatabase "Fav.mdb" give
        ' "C:\Apps\Fav.mdb"; the trailing backslash is trimmed before exactly one is added back.
        databasePath = appPath.TrimEnd("\"c) & "\" & globaldatabasePath

        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            webSiteCount = database.NumberOfRecords("Select count(*) from (select distinct [Web Site Name] from " & _tblFavoriteWebSites & " where [Group Name] = " & database.Quotes(cmbGroups.Text.Trim) & " AND [Web Site Name] <> " & database.Quotes("") & ")", _globalDatabase)

            SetWebSiteCountfont(webSiteCount)

            commandStr = "Select distinct [Server Name] from " & tableName & " where [Group Name] = " & database.Quotes(groupName)

            If database.OpenConnection(OleConnect, databasePath) Then
                dataAdapter = New OleDb.OleDbDataAdapter(commandStr, OleConnect)
                ' The table name is only a label. The rows are read back through Tables(0), which
                ' is the first table filled into the empty DataSet.
                dataAdapter.Fill(ds, "Tables(0)")
                For Each row In ds.Tables(0).Rows
                    abc = row("Server Name")
                    abc = Trim(abc)
                    If Not abc.Trim = String.Empty Then
                        If dbConnect.IsValidServer(abc) Then
                            If tvwFavorites.Nodes.ContainsKey(UCase(abc)) = False Then
                                EachServerNode = tvwFavorites.Nodes.Add(abc, UCase(abc), "server", "server")
                                EachServerNode.Nodes.Add("Loading", "Loading", "WebSite", "WebSite")

                            End If
                            bottomTable = "Select distinct [Web Site Name],[Site Index] from " & tableName & " where [Group Name] = " & database.Quotes(groupName) & " AND [Server Name] = " & database.Quotes(abc)
                            dataAdapter = New OleDb.OleDbDataAdapter(bottomTable, OleConnect)
                            ' Filled once per server. The Reset below empties it so the next
                            ' server's rows do not pile onto this server's rows.
                            dataAdapter.Fill(ds, "Bottom Table")
                            For Each value In ds.Tables("Bottom Table").Rows

                                _websiteName = value("Web Site Name")
                                _siteIndex = value("Site Index")
                                If Not _websiteName.Trim = String.Empty Then

                                    ' The Nodes(key) indexer gives Nothing for a missing key, so
                                    ' no marking is done when no node with this server's key
                                    ' exists.
                                    If tvwFavorites.Nodes.Contains(tvwFavorites.Nodes(abc)) Then
                                        ' Expanding raises tvwFavorites_AfterExpand, which loads
                                        ' the server's sites on the first expansion. The site
                                        ' nodes therefore exist before DisplaySelectedWebSites
                                        ' searches them.
                                        tvwFavorites.Nodes(abc).Expand()
                                        DisplaySelectedWebSites(tvwFavorites.Nodes(abc))
                                    End If
                                End If
                            Next

                            ds.Tables("Bottom Table").Reset()
                            k = k + 1

                        End If

                    End If

                Next

                database.CloseConnection(OleConnect)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmFavorites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            System.Windows.Forms.Cursor.Current = Cursors.Default
        Finally
            If OleConnect IsNot Nothing Then database.CloseConnection(OleConnect)
            OleConnect = Nothing
            ds = Nothing
            dataAdapter = Nothing
            database = Nothing
            dbConnect = Nothing
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Recursively gives the "Check" image to every descendant whose text equals _websiteName, so
    ''' _websiteName must be set before the call. The For Each collection is evaluated once at the
    ''' start, so reusing node as the loop variable still iterates the original node's children.
    ''' </summary>
    Private Function DisplaySelectedWebSites(ByVal node As TreeNode) As Boolean
        Try

            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            For Each node In node.Nodes

                If node.Text = _websiteName Then
                    node.ImageKey = "Check"
                    node.SelectedImageKey = "Check"
                End If
                DisplaySelectedWebSites(node)

            Next
            System.Windows.Forms.Cursor.Current = Cursors.Default
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmFavorites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Opens the create dialog with this form's combo and tree. On OK it re-adds any missing
    ''' servers without clearing the tree, which also sets the count to 0, and records that a group
    ''' was saved.
    ''' </summary>
    Private Sub toolNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolNew.Click
        Dim createFavoriteGrp As New frmCreateFavoriteGroup(cmbGroups, tvwFavorites)
        Try

            createFavoriteGrp.ShowDialog()
            If createFavoriteGrp.DialogResult = Windows.Forms.DialogResult.OK Then
                EnumerateServers()
                _isSavedGroup = True
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmFavorites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            createFavoriteGrp = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' After confirmation, deletes every row of the current group, removes it from the list,
    ''' rebuilds the tree with nothing checked and disables the group controls until another group
    ''' is chosen.
    ''' </summary>
    Private Sub toolDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolDelete.Click
        Dim db As New DataBase
        Try
            If cmbGroups.Text.Trim <> String.Empty Then

                If MessageBox.Show("Are you sure you want to delete the group '" & cmbGroups.Text.Trim & "'?", "ARKIIS", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    db.DeleteRecord("Delete * from " & _tblFavoriteWebSites & " where [Group Name] = " & db.Quotes(cmbGroups.Text.Trim), _globalDatabase, "")

                    ' Removing a name that is not in the list does nothing.
                    cmbGroups.Items.Remove(cmbGroups.Text.Trim)

                    tvwFavorites.Nodes.Clear()
                    EnumerateServers()
                    OK_Button.Enabled = False
                    chkUseGroupName.Enabled = False
                    cmdClose.Focus()
                    toolDelete.Enabled = False
                    txtDescription.Text = String.Empty
                    lblCount.Text = "(" & CStr(0) & ")"
                    _isSavedGroup = True
                End If

            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmFavorites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            db = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Stores the opener's options before building the controls. tabPages is used only when a saved
    ''' group is made the one in use, and the two setting flags are passed on to
    ''' DeleteTablesForFavorites.
    ''' </summary>
    Public Sub New(ByVal isEditGroups As Boolean, ByVal tabPages As TabControl, Optional ByVal groupName As String = "", Optional ByVal isUsethisGroup As Boolean = False, Optional ByVal iswebSiteSetting As Boolean = False, Optional ByVal isdotNetSetting As Boolean = False)
        _isEditGroups = isEditGroups
        _groupName = groupName
        _isUsethisGroup = isUsethisGroup
        _tabPages = tabPages
        _isWebSiteSetting = iswebSiteSetting
        _isdotNetSetting = isdotNetSetting
        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' The name passed in, replaced by the name last saved with OK_Button.
    ''' </summary>
    Public ReadOnly Property groupName() As String Implements IFavoriteGroupsInfo.groupName
        Get
            Return _groupName
        End Get
    End Property

    ''' <summary>
    ''' True once this form has saved, created or deleted a group.
    ''' </summary>
    Public ReadOnly Property isSavedGroup() As Boolean Implements IFavoriteGroupsInfo.isSavedGroup
        Get
            Return _isSavedGroup
        End Get
    End Property

    ''' <summary>
    ''' When the connect dialog returns OK with a non-empty _serverName, the server list is rebuilt
    ''' so a newly added server appears. EnumerateServers sets the count to 0, so the label then
    ''' shows "(0)" in red and earlier checks are gone.
    ''' </summary>
    Private Sub cmdAddServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddServer.Click
        Dim ConnectServerDialog As ConnectServer
        Dim serverName As String = String.Empty

        Try
            ConnectServerDialog = New ConnectServer
            ConnectServerDialog.ShowDialog()

            If ConnectServerDialog.DialogResult = Windows.Forms.DialogResult.OK Then
                serverName = ConnectServerDialog._serverName
                If Not serverName = String.Empty Then
                    tvwFavorites.Nodes.Clear()
                    EnumerateServers()
                    SetWebSiteCountfont(_websiteCount)
                End If
            End If

            ConnectServerDialog = Nothing
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmFavorites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Only captures the group name and description. The toggle itself is detected later in
    ''' cmbGroups_Click by comparing the box against _isCheckedChanged.
    ''' </summary>
    Private Sub chkUseGroupName_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUseGroupName.CheckStateChanged
        Try

            If cmbGroups.Text.Trim = String.Empty Then
                _previousGroupName = String.Empty
                _previousGroupDescription = String.Empty
            Else

                _previousGroupName = cmbGroups.Text.Trim
                _previousGroupDescription = txtDescription.Text.Trim

            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmFavorites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the tree from the database, discarding unsaved checks, then re-marks the current
    ''' group's stored sites. The button is disabled while this runs and re-enabled on both paths.
    ''' </summary>
    Private Sub cmdRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRefresh.Click
        Try
            cmdRefresh.Enabled = False
            tvwFavorites.Nodes.Clear()
            EnumerateServers()
            SetWebSiteCountfont(_websiteCount)

            If Not cmbGroups.Text.Trim = String.Empty Then
                CheckServerNameWithWebsiteName(cmbGroups.Text.Trim, _tblFavoriteWebSites)
            End If
            cmdRefresh.Enabled = True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmFavorites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            cmdRefresh.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Shows the count, stores it, and records the checkbox state in _isCheckedChanged only when
    ''' the count is above zero. For example, 3 with the box checked shows "(3)" in black and sets
    ''' the flag True; 0 shows "(0)" in red and sets it False. Exit Try skips the black colour line.
    ''' </summary>
    Private Sub SetWebSiteCountfont(ByVal webSiteCount As Integer)
        Try
            lblCount.Text = "(" & CStr(webSiteCount) & ")"
            _websiteCount = webSiteCount

            If webSiteCount = 0 Then
                _isCheckedChanged = False
                lblCount.ForeColor = System.Drawing.Color.Red

                Exit Try
            Else

                If chkUseGroupName.Checked Then
                    _isCheckedChanged = True
                Else
                    _isCheckedChanged = False
                End If

            End If
            lblCount.ForeColor = System.Drawing.Color.Black

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmFavorites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Any close attempt while DialogResult is OK is cancelled, so the form then stays open; it
    ''' closes only while DialogResult holds another value.
    ''' </summary>
    Private Sub frmFavorites_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            e.Cancel = True
        End If
    End Sub

End Class

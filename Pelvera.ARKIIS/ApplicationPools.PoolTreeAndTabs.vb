' Lists database-registered servers in a tree, fills each server node on demand with the IIS
' application pools read from its remote applicationHost configuration, and shows pool properties
' in tabs and a data grid. Load adds a node per server, plus a "Loading" placeholder child for
' servers that pass IsValidServer; expanding such a server runs EnumApplicationPools, which swaps
' the placeholder for pool nodes or marks the server "No server". Selecting a node sets the shared
' _serverName, _serverLevel and _appPoolLevel fields and then runs the tab handler. That handler
' rebuilds the recycling sub-tabs, has ApplicationPoolCommon fill the grid, and restores the field
' list and any saved quick or advanced filter. CollectAppPoolsData walks the same configuration
' section and stores each pool's properties through an open database connection while reporting
' progress.
Imports System.Reflection
Imports Microsoft.Web.Administration
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.UI
Imports Pelvera.ARKIIS.Reporting
Imports Pelvera.ARKIIS.Common
Imports Pelvera.ARKIIS.UIManagement

Partial Public Class ApplicationPools
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Placeholder texts for the filter combos: NoFilter is shown when a quick filter is restored,
    ''' and the field and operator placeholders are shown when an advanced filter is restored.
    ''' </summary>
    Private Const NoFilter As String = "---No Filter---"
    Private Const SELECT_ITEM As String = "---Select Field---"
    Private Const SELECT_OPERATOR As String = "---Select Operator---"

    ''' <summary>
    ''' Expects _serverName to match a server node key and the selected node to be that server, as
    ''' AfterExpand arranges, because the placeholder is found as the selected node's next visible
    ''' node.
    ''' </summary>
    Private Sub EnumApplicationPools()
        Dim DB As New Common.DataBase
        Dim SM As New ServerManager()
        Dim oItem As String
        Dim ApplicationPool As Object = Nothing
        Dim oAllDefaultNodes As TreeNode
        Dim Config As Configuration = Nothing
        Dim appPoolsSection As ConfigurationSection
        ' OpenRemote sits outside the Try, so anything it throws reaches AfterExpand's own handler
        ' rather than the "Unable to connect" branch below.
        SM = SM.OpenRemote(_serverName)
        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Config = SM.GetApplicationHostConfiguration()
            appPoolsSection = Config.GetSection("system.applicationHost/applicationPools")
            For Each ApplicationPool In appPoolsSection.GetCollection()
                oItem = ApplicationPool.RawAttributes("name")
                ' The raw "name" attribute serves as both key and text of the child node, under
                ' the image key "AppilcationPool" as the image list spells it.
                oAllDefaultNodes = AppPoolTree.Nodes.Item(_serverName).Nodes.Add(oItem, oItem, "AppilcationPool", "AppilcationPool")
            Next
            ' New pool nodes are appended after the placeholder added at load, so the placeholder
            ' is still the server's next visible node and is removed only once every pool has been
            ' added.
            If AppPoolTree.SelectedNode.NextVisibleNode.Text = "Loading" Then
                AppPoolTree.SelectedNode.NextVisibleNode().Remove()
            End If
        Catch ex As Exception
            Call Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ApplicationPools", MethodInfo.GetCurrentMethod.Name, ex.Message)
            ' If the placeholder is still there, the server is flagged "No server" and the
            ' placeholder is dropped; AfterExpand then no longer matches this node, so there is no
            ' retry, and AfterSelect shows the no-data panel for it.
            If AppPoolTree.SelectedNode.NextVisibleNode.Text = "Loading" Then
                MsgBox("Unable to connect to " & DB.Quotes(_serverName), MsgBoxStyle.Information)
                AppPoolTree.Nodes.Item(_serverName).ImageKey = "No server"
                AppPoolTree.Nodes.Item(_serverName).SelectedImageKey = "No server"
                AppPoolTree.SelectedNode.NextVisibleNode().Remove()
            End If
        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Default
            DB = Nothing
            ' Disposing in Finally releases the remote connection whether enumeration succeeded or
            ' failed.
            DirectCast(SM, IDisposable).Dispose()
            SM = Nothing
            ApplicationPool = Nothing
            oAllDefaultNodes = Nothing
            Config = Nothing
            appPoolsSection = Nothing
        End Try
    End Sub

    Private Sub ApplicationPools_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Try
            ' MdiParent must implement both toolbar interfaces; otherwise the cast throws and the
            ' failure is only logged.
            DirectCast(Me.MdiParent, IToolBarUpdate2).SendRequestInvalidateToolBar()
            DirectCast(Me.MdiParent, ITreeViewToolBarUpdate).SendRequestCheckedToolBar()

            If isAppliedCustimize = True Then
                MainForm.CustomizeStatusLabel.Visible = True
            Else
                MainForm.CustomizeStatusLabel.Visible = False
            End If

            MainForm.ShowTreeToolStripMenuItem.Visible = True
        Catch Ex As Exception
            Call Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ApplicationPools", MethodInfo.GetCurrentMethod.Name, Ex.Message)
        End Try
    End Sub

    Private Sub ApplicationPools_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            _serverLevel = False
            mnuFilterStatus.Text = "Filter: Not Applied"
            DirectCast(Me.MdiParent, IToolBarUpdate2).SendRequestInvalidateToolBar()
        Catch Ex As Exception
            Call Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("Application Pool", MethodInfo.GetCurrentMethod.Name, Ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Loads one top-level node per server; child pool nodes are filled later, on first expand.
    ''' </summary>
    Private Sub ApplicationPools_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim DB As New DataBase
        Dim listOfServers As String = String.Empty
        Dim serverList() As String = Nothing
        Dim eachServer As String
        Try
            Cursor.Current = Cursors.WaitCursor
            listOfServers = DB.LoadServers(False, "")
            ' LoadServers returns a comma-separated list, so "web1,web2" yields two nodes keyed
            ' "web1" and "web2" and labelled "WEB1" and "WEB2"; later lookups by the upper-case
            ' text still resolve, because TreeNodeCollection key lookup ignores case.
            serverList = Split(listOfServers, ",")

            For Each eachServer In serverList
                AppPoolTree.Nodes.Add(eachServer, UCase(eachServer), "Server")
                'loads dummy node
                If IsValidServer(eachServer) Then
                    AppPoolTree.Nodes.Item(eachServer).Nodes.Add("Loading", "Loading", "AppilcationPool", "AppilcationPool")
                End If
            Next
            ' Selecting the first server raises AfterSelect, which runs the tab handler and fills
            ' the grid for it.
            AppPoolTree.SelectedNode = AppPoolTree.Nodes.Item(0)
            AppPoolRecycleTab.Visible = False

            Cursor.Current = Cursors.Default
        Catch Ex As Exception
            Call Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ApplicationPools", MethodInfo.GetCurrentMethod.Name, Ex.Message)
        End Try
    End Sub

    Private Sub AppPoolTab_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AppPoolTab.SelectedIndexChanged
        ' A failing statement is skipped rather than ending the handler, so the closing steps that
        ' re-enable AppPoolTab and release the window lock still run.
        On Error Resume Next
        Dim ActiveChild As Object
        Dim DB As New DataBase
        Dim Pelvera As ApplicationPoolCommon
        Dim IsAdvancedFilterFound As Boolean
        Dim NormalFilterText As String
        Dim IsQuickFilterFound As Boolean
        Dim FilterSelectedStatus As String
        Dim FilteredFieldName As String
        Dim FilteredCondition As String
        Dim FilteredValue As String
        Dim TableName As String = String.Empty
        Pelvera = New UIManagement.ApplicationPoolCommon
        IsQuickFilterFound = False
        IsAdvancedFilterFound = False
        NormalFilterText = String.Empty
        FilterSelectedStatus = String.Empty

        FilteredFieldName = String.Empty
        FilteredCondition = String.Empty
        FilteredValue = String.Empty

        _selectedNodeFullPath = AppPoolTree.SelectedNode.FullPath

        'when return from SQL Wiziad form resets the top selected tab index to Saved index
        If _topTabTag <> -1 Then
            AppPoolTab.SelectTab(_topTabTag)
            _topTabTag = -1
        End If

        _topSelectedTabName = AppPoolTab.SelectedTab.Text
        _bottomSelectedTabName = ""

        Me.Text = "Application Pools Report - " & _selectedNodeFullPath

        ' The tabs stay disabled while data loads and are re-enabled either on the early exit
        ' below or at the end.
        AppPoolTab.Enabled = False

        'Selected node is server level
        If AppPoolTree.SelectedNode.ImageKey = "Server" Then
            _serverName = AppPoolTree.SelectedNode.Text
            _serverLevel = True
            _appPoolLevel = False

            If _topSelectedTabName = "Recycling" Then
                If AppPoolRecycleTab.TabCount <> 0 Then
                    AppPoolRecycleTab.TabPages.Clear()
                End If
                ' The sub-tabs are rebuilt in the fixed order General (0), Periodic Restart (1),
                ' Recycling EventLog (2), so a saved _bottomTabTag of 1 reselects "Periodic
                ' Restart".
                AppPoolRecycleTab.TabPages.Add("General")
                AppPoolRecycleTab.TabPages.Add("Periodic Restart")
                AppPoolRecycleTab.TabPages.Add("Recycling EventLog")
                AppPoolRecycleTab.Visible = True
                ' A saved bottom tab (the one the user picked) is selected again; else "General".
                If Not _bottomTabTag = -1 Then
                    _bottomSelectedTabName = AppPoolRecycleTab.TabPages(_bottomTabTag).Text
                    AppPoolRecycleTab.SelectTab(_bottomTabTag)
                Else
                    _bottomSelectedTabName = "General"
                End If
            Else
                AppPoolRecycleTab.Visible = False
                AppPoolRecycleTab.SelectedTab.Text = ""
                _bottomSelectedTabName = ""
                _bottomTabTag = -1
            End If
            TreeviewImageKey = AppPoolTree.SelectedNode.ImageKey
            _SelectedAppPool = AppPoolTree.SelectedNode.Text
            Pelvera.GetSelectedProperties(TreeviewImageKey, _webSiteSetting, _dotNetSetting, False, _SelectedAppPool)
            'When Selected the server node resets the bottom selected tab name its each time get the selected tab 
            _bottomSelectedTabName = AppPoolRecycleTab.SelectedTab.Text
            DB.GetTableNameforApplicationPool(_topSelectedTabName, TableName, _bottomSelectedTabName)
            ' Server level uses DisplayAppPoolsProperties for all pools of _serverName; the pool
            ' branch below uses DiplayAppPoolLevelProperty with the chosen pool.
            Pelvera.DisplayAppPoolsProperties(Me, _serverName, _topSelectedTabName, _bottomSelectedTabName, _appPoolMDBName, TableName, AppPoolDataGrid, CurrentQuery, ResultQuery, TableNameforSelectedField, CurrentDBName, ReportID, RefreshServerName, advancedFilterWhereClause, _BottomTabvisible)
        Else
            'loading Application Pool level information

            Dim FolderPath As String = AppPoolTree.SelectedNode.FullPath
            ' A pool node's parent is its server node, whose upper-case text becomes _serverName.
            _serverName = AppPoolTree.SelectedNode.Parent.Text
            _serverLevel = False
            _appPoolLevel = True
            If _topSelectedTabName = "Recycling" Then
                If AppPoolRecycleTab.TabCount <> 0 Then
                    AppPoolRecycleTab.TabPages.Clear()
                End If
                AppPoolRecycleTab.TabPages.Add("General")
                AppPoolRecycleTab.TabPages.Add("Periodic Restart")
                AppPoolRecycleTab.TabPages.Add("Recycling EventLog")
                AppPoolRecycleTab.Visible = True
                _bottomSelectedTabName = "General"
                If _bottomTabTag <> -1 Then AppPoolRecycleTab.SelectTab(_bottomTabTag)
            Else
                AppPoolRecycleTab.Visible = False
                AppPoolRecycleTab.SelectedTab.Text = ""
                _bottomSelectedTabName = ""
                _bottomTabTag = -1
            End If
            TreeviewImageKey = AppPoolTree.SelectedNode.ImageKey
            _SelectedAppPool = AppPoolTree.SelectedNode.Text
            ApplicationPoolName = _SelectedAppPool
            Pelvera.GetSelectedProperties(TreeviewImageKey, _webSiteSetting, _dotNetSetting, False, _SelectedAppPool)
            _bottomSelectedTabName = AppPoolRecycleTab.SelectedTab.Text
            DB.GetTableNameforApplicationPool(_topSelectedTabName, TableName, _bottomSelectedTabName)
            Pelvera.DiplayAppPoolLevelProperty(Me, _serverName, _topSelectedTabName, _bottomSelectedTabName, _appPoolMDBName, TableName, AppPoolDataGrid, CurrentQuery, ResultQuery, TableNameforSelectedField, CurrentDBName, ReportID, RefreshServerName, advancedFilterWhereClause, _BottomTabvisible)
        End If

        DirectCast(Me.MdiParent, IToolBarUpdate2).SendRequestInvalidateToolBar()
        ' ActiveChild is late-bound, so CurrentQuery, ReportID and the other members are resolved
        ' at run time; if another MDI child is active, only the grid is refreshed and the filter
        ' controls are left alone.
        ActiveChild = MainForm.ActiveMdiChild
        If Not ActiveChild.Name = Me.Name Then
            AppPoolTab.Enabled = True
            Exit Sub
        End If

        AllFieldName = Nothing
        ' Field names come from the active child's current query and table; the same array fills
        ' cmbSelectedField and is shared with the field-selection form and the refresh list.
        AllFieldName = CType(DB.EnumerateFieldName(ActiveChild.CurrentQuery, cmbSelectedField, ActiveChild.TableNameforSelectedField, ActiveChild.CurrentDBName, ""), String())
        ActiveChild.AllFieldName = AllFieldName
        frmFieldListSelection.FieldsList = ActiveChild.AllFieldName
        ActiveChild.RefreshFieldName = ActiveChild.AllFieldName

        ' Each filter control is reset to its first item before any saved filter is restored over
        ' it.
        cboAdvancedFilters.Text = cboAdvancedFilters.Items(0).ToString
        cmbSelectedField.Text = cmbSelectedField.Items(0).ToString
        cmbSelectedOperators.Text = cmbSelectedOperators.Items(0).ToString
        txtEnteredValue.Text = ""

        ' Saved advanced filters are loaded into the combo, and Edit and Delete are enabled only
        ' when at least one exists.
        IsAdvancedFilterFound = DB.GetAdvancedFilterName(ActiveChild, cboAdvancedFilters)

        If IsAdvancedFilterFound Then
            cmdEditFilter.Enabled = True
            cmdDeleteFilter.Enabled = True
            IsAdvancedFilterFound = False
        Else
            cmdEditFilter.Enabled = False
            cmdDeleteFilter.Enabled = False
        End If

        If Not ActiveChild.Name = Me.Name Then
            Exit Sub
        End If

        LockWindowUpdate(CLng(Me.Handle))
        ' A zero count of saved filter rows for this report ID with Report Type "0" means no
        ' filter is shown; otherwise a quick filter takes precedence over an advanced one.
        If DB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DB.Quotes(ActiveChild.ReportID) & " AND [Report Type] = " & DB.Quotes("0"), "IISGlobalDatabase.mdb") <> 0 Then
            DB.IsQuickFilterApplied(ActiveChild.ReportID, StandardReportType, IsQuickFilterFound, NormalFilterText)
            If IsQuickFilterFound = True Then
                ' The stored quick filter text is split into field, operator and value; for
                ' example, field Name, operator = and value Pool1 produce "Filter: Name = 'Pool1'
                ' (Quick Filter)".
                If DB.SeperatedFilterCondtions(NormalFilterText, FilteredFieldName, FilteredCondition, FilteredValue) Then
                    cmbSelectedField.Text = Trim(FilteredFieldName)
                    cmbSelectedOperators.Text = Trim(FilteredCondition)
                    txtEnteredValue.Text = FilteredValue
                    mnuFilterStatus.Text = "Filter: " & FilteredFieldName & " " & FilteredCondition & " '" & FilteredValue & "' (Quick Filter)"
                    cboAdvancedFilters.Text = NoFilter
                End If
            Else
                DB.IsAdvancedFilterApplied(ActiveChild.ReportID, StandardReportType, IsAdvancedFilterFound, FilterSelectedStatus)
                If IsAdvancedFilterFound = True Then
                    cboAdvancedFilters.Text = FilterSelectedStatus
                    If cboAdvancedFilters.Text = NoFilter Then
                        cboAdvancedFilters.Text = FilterSelectedStatus
                    End If
                    mnuFilterStatus.Text = "Filter: " & FilterSelectedStatus & " (Advanced Filter)"
                    cmbSelectedField.Text = SELECT_ITEM
                    cmbSelectedOperators.Text = SELECT_OPERATOR
                    txtEnteredValue.Text = String.Empty
                End If
            End If
        Else
            mnuFilterStatus.Text = "Filter: Not Applied"
        End If

        AppPoolTab.Enabled = True
        Pelvera = Nothing
        LockWindowUpdate(CLng(IntPtr.Zero))
    End Sub

    ''' <summary>
    ''' Writes every pool's properties for _serverName into the database at _appMDBPath, using one
    ''' dataCollector per pool over a single shared connection.
    ''' </summary>
    Private Sub CollectAppPoolsData()
        Dim SM As ServerManager = Nothing
        Dim Config As Configuration = Nothing
        Dim oListOfDefaultSite As Object = Nothing
        Dim oItem As String
        Dim appPoolTotalCount As Integer
        Dim appPoolCountCheck As Integer
        Dim appPoolsSection As ConfigurationSection = Nothing
        Dim AppPoolData As Object = Nothing
        Dim objConn As Object = Nothing
        Dim DB As DataBase = Nothing

        ' OpenRemote is a Shared method, so calling it through the still-Nothing variable works
        ' and assigns the connected manager.
        SM = SM.OpenRemote(_serverName)
        DB = New DataBase

        Try
            Config = SM.GetApplicationHostConfiguration()
            appPoolsSection = Config.GetSection("system.applicationHost/applicationPools")
            ' With zero pools the loop body never runs, so the progress division below never
            ' divides by zero.
            appPoolTotalCount = appPoolsSection.GetCollection().Count
            appPoolCountCheck = 1
            If DB.OpenConnection(objConn, _appMDBPath) Then
                For Each oListOfDefaultSite In appPoolsSection.GetCollection()
                    oItem = oListOfDefaultSite.RawAttributes("name")
                    AppPoolData = New dataCollector(appPoolsSection, _serverName, "", "", False, "", "", False, True, False, False)
                    AppPoolData.getApplicationPoolProperties(oListOfDefaultSite, objConn)
                    ' On a cancel request CancelProcess is called, and the method returns only if
                    ' isCanceled is then set; the Finally block still closes the connection and
                    ' disposes the manager.
                    If processStatusUpdater.IsCancelRequested Then
                        processStatusUpdater.CancelProcess()
                        If isCanceled = True Then
                            Exit Sub
                        End If
                    End If
                    ' Progress is the one-based position over the total, rounded by CInt to even
                    ' on halves; the 3rd of 8 pools gives 37.5, reported as 38.
                    processStatusUpdater.OnProcessStatusUpdate("Processing '" & oItem & "'", CInt(appPoolCountCheck / appPoolTotalCount * 100))
                    appPoolCountCheck = appPoolCountCheck + 1
                    oListOfDefaultSite = Nothing
                    AppPoolData = Nothing
                Next
            End If

        Catch ex As Exception
            Call Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ApplicationPools", MethodInfo.GetCurrentMethod.Name, ex.Message)
        Finally
            DB.CloseConnection(objConn)
            oListOfDefaultSite = Nothing
            AppPoolData = Nothing
            DirectCast(SM, IDisposable).Dispose()
            SM = Nothing
            Config = Nothing
            appPoolsSection = Nothing
            DB = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Collapsing a node also selects it, so _serverName follows the collapsed node.
    ''' </summary>
    Private Sub AppPoolTree_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles AppPoolTree.AfterCollapse
        Try
            AppPoolTree.SelectedNode = e.Node
            'Selected node is server level
            If AppPoolTree.SelectedNode.ImageKey = "Server" Then
                _serverName = AppPoolTree.SelectedNode.Text
            Else
                Dim FolderPath As String = e.Node.FullPath
                _serverName = e.Node.Parent.Text
            End If
        Catch Ex As Exception
            Call Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ApplicationPools", MethodInfo.GetCurrentMethod.Name, Ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Assigning SelectedNode may raise AfterSelect first, so the grid for the server refreshes
    ''' before its pools are enumerated.
    ''' </summary>
    Private Sub AppPoolTree_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles AppPoolTree.AfterExpand
        Try
            Cursor.Current = Cursors.WaitCursor
            AppPoolTree.SelectedNode = e.Node
            ' Only a server whose placeholder is still present is loaded, so pools are enumerated
            ' on the first successful expand and not again.
            If AppPoolTree.SelectedNode.ImageKey = "Server" And AppPoolTree.SelectedNode.NextVisibleNode.Text = "Loading" Then
                ' DoEvents lets the expand and wait cursor paint before the blocking remote call,
                ' while LockWindowUpdate stops the tree redrawing as nodes are added.
                System.Windows.Forms.Application.DoEvents()
                LockWindowUpdate(CLng(AppPoolTree.Handle))
                EnumApplicationPools()
                LockWindowUpdate(CLng(IntPtr.Zero))
            End If
        Catch Ex As Exception
            Call Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ApplicationPools", MethodInfo.GetCurrentMethod.Name, Ex.Message)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub AppPoolTree_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles AppPoolTree.AfterSelect

        Try
            'Selected node is server level
            If AppPoolTree.SelectedNode.ImageKey = "Server" Then
                _serverName = AppPoolTree.SelectedNode.Text
            Else
                ' A node marked "No server" is a root node, so reading Parent.Text from it would
                ' fail; skipping it keeps _serverName unchanged.
                If e.Node.ImageKey <> "No server" Then

                    Dim FolderPath As String = ""
                    _serverName = e.Node.Parent.Text
                End If
            End If
            If Not e.Node.ImageKey = "No server" Then
                NoDataPanel.Visible = False
                AppPoolTab.Visible = True
                'enable after server connected
                MainForm.ToolstripMenuEnable(True)
                ' Calling the tab handler directly refreshes the grid for the new node even though
                ' the selected tab did not change.
                AppPoolTab_SelectedIndexChanged(AppPoolTab.SelectedIndex, e)
            Else
                ' An unreachable server hides both tab strips, clears the grid and disables the
                ' toolbar menus until a reachable node is selected.
                NoDataPanel.Visible = True
                MainForm.FilterToolStripMenuItem.Enabled = False
                MainForm.ToolstripMenuEnable(False)
                AppPoolDataGrid.DataSource = Nothing
                AppPoolTab.Visible = False
                AppPoolRecycleTab.Visible = False
            End If

        Catch Ex As Exception
            Call Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ApplicationPools", MethodInfo.GetCurrentMethod.Name, Ex.Message)
        End Try
    End Sub

End Class

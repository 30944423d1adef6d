Imports Microsoft.VisualBasic.Compatibility
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.UI
Imports Pelvera.ARKIIS.Common

''' <summary>
''' The application pools report window's refresh, context menu, saved (advanced) filters and the
''' state it shows to the main window (IToolBarUpdate, IAppPoolsInfo).
''' </summary>
Partial Public Class ApplicationPools
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each name is passed as the bottom-tab name for the "Recycling" page only, so that page has
    ''' one table per name to clear, while every other page has a single table.
    ''' </summary>
    Private Shared ReadOnly RecyclingTabs As String() = {"General", "Periodic Restart", "Recycling EventLog"}

#Region "Refresh"

    ''' <summary>
    ''' Deletes this server's rows of every application pool table, collects them again from IIS
    ''' under the progress window (processStatusUpdater_ProcessStart) and shows the tab again.
    ''' </summary>
    Private Sub applicationPoolRefresh()
        Dim db As New DataBase
        Dim table As String
        Try
            Cursor.Current = Cursors.WaitCursor
            For Each page As TabPage In AppPoolTab.TabPages
                ' IIf yields the three recycling names for the "Recycling" page and a one-item
                ' array holding an empty string for any other page. For example, a tab control
                ' with two other pages plus "Recycling" runs 1 + 1 + 3 = 5 deletes.
                For Each bottom As String In IIf(page.Text = "Recycling", RecyclingTabs, New String() {String.Empty})
                    ' The table name is reset before each lookup, and whatever the lookup leaves
                    ' in it is used by the delete that follows.
                    table = String.Empty
                    db.GetTableNameforApplicationPool(page.Text, table, bottom)
                    ' Only rows whose [Server name] equals _serverName are removed. Rows of other
                    ' servers in the same tables stay.
                    db.DeleteRecord("Delete * from " & table & " where [Server name] = " & db.Quotes(_serverName), _appPoolMDBName, "")
                Next
            Next
            ' isCanceled is cleared before collecting starts, so an earlier Yes to the cancel
            ' prompt cannot stop this refresh. processStatusUpdater_ProcessCancel sets it while
            ' the progress window runs.
            isCanceled = False
            ' Assigning the field wires the Handles clauses of processStatusUpdater_ProcessStart
            ' and processStatusUpdater_ProcessCancel to this new instance, so StartProcess ends up
            ' calling CollectAppPoolsData.
            processStatusUpdater = New ProcessStatusUpdater(True)
            processStatusUpdater.StartProcess(Me, "", Nothing)
            ' Calling the tab handler directly reloads the grid from the tables just rebuilt,
            ' taking the same path as a user tab change.
            AppPoolTab_SelectedIndexChanged(AppPoolTab, EventArgs.Empty)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ApplicationPools", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            ' Clearing the field in Finally detaches both event handlers, even after a failure. A
            ' later refresh therefore starts with a fresh updater.
            processStatusUpdater = Nothing
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Shows the current tab again, as the Filter dialog asks once it has rewritten the filter table,
    ''' with only the rows that the table's condition for this server and tabs keeps.
    ''' </summary>
    Public Sub DisplayAppPoolsProperties()
        Dim db As New DataBase
        Dim condition As String = String.Empty
        ' The tab is shown first. The filter condition is added only when GetFilterCondition
        ' returns True; otherwise the tab stays as shown and the status text is left unchanged.
        AppPoolTab_SelectedIndexChanged(AppPoolTab, EventArgs.Empty)
        If db.GetFilterCondition(_serverName, "tblAppPoolFilter", condition, _topSelectedTabName, _bottomSelectedTabName) Then
            ' InStr with CompareMethod.Text finds " where " in any letter case and returns 0 when
            ' it is absent. For example, "Select * from T" becomes "Select * from T where [X] =
            ' 1", while "Select * from T WHERE [S] = 'a'" gets " and [X] = 1" appended.
            ResultQuery = ResultQuery & IIf(InStr(1, ResultQuery, " where ", CompareMethod.Text) = 0, " where ", " and ") & condition
            db.ReadRecord(ResultQuery, AppPoolDataGrid, CurrentDBName, False, False)
            mnuFilterStatus.Text = "Filter: Applied"
        End If
    End Sub

    ''' <summary>Collects the application pools of the server under the progress window.</summary>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        CollectAppPoolsData()
    End Sub

    ''' <summary>Records the user's answer to a cancel request for the collection loop to read.</summary>
    Private Sub processStatusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel
        ' A No answer stores False, so it also withdraws an earlier Yes.
        isCanceled = (MsgBox("Do you want to cancel this operation? ", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes)
    End Sub

#End Region

#Region "Tabs, context menu and keys"

    ''' <summary>A recycling tab picked by the user shows its report.</summary>
    Private Sub AppPoolRecycleTab_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AppPoolRecycleTab.SelectedIndexChanged
        Dim index As Integer = AppPoolRecycleTab.SelectedIndex
        ' Or evaluates every operand, which is harmless here. The handler does nothing while
        ' AppPoolTab is disabled, when no recycling tab is selected (-1), or when no tree node is
        ' selected.
        If Not AppPoolTab.Enabled Or index < 0 Or AppPoolTree.SelectedNode Is Nothing Then Exit Sub
        Try
            ' _bottomTabTag hands the picked index to AppPoolTab_SelectedIndexChanged for this one
            ' call. Finally puts it back to -1, the value ApplicationPools_Shown reads as no
            ' pending tab.
            _bottomTabTag = index
            AppPoolTab_SelectedIndexChanged(AppPoolTab, e)
            ' The reload can move the recycling selection. The index is selected again only while
            ' it is still within TabCount. The handler is detached around SelectTab so that the
            ' change does not re-enter this method and reload a second time.
            If AppPoolRecycleTab.SelectedIndex <> index And index < AppPoolRecycleTab.TabCount Then
                RemoveHandler AppPoolRecycleTab.SelectedIndexChanged, AddressOf AppPoolRecycleTab_SelectedIndexChanged
                AppPoolRecycleTab.SelectTab(index)
                AddHandler AppPoolRecycleTab.SelectedIndexChanged, AddressOf AppPoolRecycleTab_SelectedIndexChanged
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ApplicationPools", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            _bottomTabTag = -1
        End Try
    End Sub

    ''' <summary>F5 refreshes the report, as the Refresh button does.</summary>
    Private Sub Report_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles AppPoolDataGrid.KeyUp, AppPoolTree.KeyUp
        ' KeyData includes modifier keys, so Shift+F5 or Ctrl+F5 does not match. Only a plain F5
        ' refreshes.
        If e.KeyData = Keys.F5 Then RefreshIcon_Click(sender, e)
    End Sub

    ''' <summary>A right click on the grid or the pool tree opens the report's context menu.</summary>
    Private Sub Report_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles AppPoolDataGrid.MouseUp, AppPoolTree.MouseUp
        Try
            ' The menu opens only for the right button and only while this form is the active MDI
            ' child. e.X and e.Y are in the sender's client coordinates, which matches the
            ' Show(Control, Point) overload.
            If e.Button = Windows.Forms.MouseButtons.Right AndAlso MainForm.ActiveMdiChild Is Me Then
                Activate()
                AppContextMenu.Show(CType(sender, Control), New Point(e.X, e.Y))
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ApplicationPools", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    Private Sub menuExport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuExport.Click
        ' False exports the report; True, on the next handler, opens the print preview. Both match
        ' the toolbar's Export and Printer buttons.
        MainForm.ExportReport(False)
    End Sub

    Private Sub menuPrintPreview_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuPrintPreview.Click
        MainForm.ExportReport(True)
    End Sub

    Private Sub appMenuRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles appMenuRefresh.Click
        RefreshIcon_Click(sender, e)
    End Sub

    Private Sub appMenuFilter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles appMenuFilter.Click
        ' PerformClick runs the main window's own Filter menu handler, so the context menu and the
        ' main menu share one path.
        MainForm.FilterToolStripMenuItem.PerformClick()
    End Sub

    Private Sub appMenuCustomize_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles appMenuCustomize.Click
        MainForm.Customize.PerformClick()
    End Sub

#End Region

#Region "Advanced filters"

    ''' <summary>The saved filters of the report are read again when the list opens.</summary>
    Private Sub cboAdvancedFilters_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAdvancedFilters.DropDown
        Dim db As New DataBase
        ' The current text is kept because GetAdvancedFilterName refills the list. It is put back
        ' only if the name is still listed, so a deleted filter's name is not restored.
        Dim selected As String = cboAdvancedFilters.Text
        Dim found As Boolean = db.GetAdvancedFilterName(Me, cboAdvancedFilters)
        cmdEditFilter.Enabled = found
        cmdDeleteFilter.Enabled = found
        If cboAdvancedFilters.Items.Contains(selected) Then cboAdvancedFilters.Text = selected
    End Sub

    ''' <summary>
    ''' Applies the saved filter chosen in the list: its fields and its conditions (from
    ''' SavedFilters.src) over the report's table, remembered for the report; "---No Filter---"
    ''' shows the report unfiltered.
    ''' </summary>
    Private Sub cmdGoAdvancedfilter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGoAdvancedfilter.Click
        Dim db As New DataBase
        Dim key, fieldList, tableName, conditions, condition, query As String
        Dim connection As OleDb.OleDbConnection = Nothing
        Dim rows As New DataTable
        Try
            ' An empty selection is treated like "---No Filter---": the report's base query is
            ' read again and UpdateFilter removes the stored filter row.
            If cboAdvancedFilters.Text = NoFilter Or cboAdvancedFilters.Text = String.Empty Then
                db.ReadRecord(CurrentQuery, AppPoolDataGrid, CurrentDBName, False, False)
                ResultQuery = CurrentQuery
                isAppliedFilter = False
                mnuFilterStatus.Text = "Filter: Not Applied"
                UpdateFilter()
                Exit Sub
            End If
            ' This key selects the saved filter by name, report ID and report type 0. Both reads
            ' below and the conditions query use it, so all three refer to the same saved filter.
            key = " where [Filter Name] = " & db.Quotes(cboAdvancedFilters.Text) & " AND [Report ID] = " & db.Quotes(ReportID) & " AND [Report Type] = 0"
            fieldList = db.GetFieldNameAndTableNameforAdvancedFiltersorAnyExpression("Select [Field] from tblSavedFilterColumnsList" & key, "SavedFilters.src")
            tableName = db.GetFieldNameAndTableNameforAdvancedFiltersorAnyExpression("Select [Table Name] from tblSavedFilterColumnsList" & key, "SavedFilters.src")
            ' Without both a field list and a table name, nothing changes: neither the grid nor
            ' the stored filter.
            If fieldList = String.Empty Or tableName = String.Empty Then Exit Sub
            conditions = String.Empty
            ' The trailing backslash is trimmed so the path gets exactly one separator. If the
            ' connection does not open, rows stays empty and the query runs with no conditions.
            If db.OpenConnection(connection, Product.GetApplicationStartupPath.TrimEnd("\"c) & "\SavedFilters.src") Then
                ' Ordering by [Sno] keeps the conditions in their saved sequence. This matters
                ' because each AND or OR joins onto the text before it.
                Using adapter As New OleDb.OleDbDataAdapter("Select [Condition] from tblSavedFilterConditions" & key & " ORDER BY [Sno]", connection)
                    adapter.Fill(rows)
                End Using
                db.CloseConnection(connection)
            End If
            ' The first condition opens the group that the closing ")" ends; the others keep their
            ' AND / OR.
            For Each row As DataRow In rows.Rows
                condition = db.ParseFilterQuery(Trim(row(0).ToString))
                ' InStr returning 1 means the text starts with that word. For example, with the
                ' rows "[A] = 1" and "OR [B] = 2", only the first gets " AND ( " in front.
                If InStr(Trim(row(0).ToString), "AND ") <> 1 And InStr(Trim(row(0).ToString), "OR ") <> 1 Then condition = " AND ( " & condition
                conditions = conditions & condition
            Next
            ' advancedFilterWhereClause follows the table name. When it is empty, the leading AND
            ' or OR of the conditions must become "where".
            query = "Select Distinct " & fieldList & " from " & tableName & " " & advancedFilterWhereClause
            If conditions <> String.Empty Then
                If advancedFilterWhereClause = String.Empty Then
                    ' The trimmed text loses 3 characters after "AND" and 2 otherwise (after
                    ' "OR"). For example, " AND ( [A] = 1" becomes " where  ( [A] = 1".
                    conditions = " where " & conditions.Trim.Substring(IIf(conditions.Trim.StartsWith("AND"), 3, 2))
                End If
                ' This ")" closes the "(" added before the first condition.
                query = query & " " & conditions & ")"
            End If
            db.ReadRecord(query, AppPoolDataGrid, CurrentDBName, False, False)
            ' UpdateFilter must run before InsertFilterCondition. The reverse order would delete
            ' the row just stored.
            UpdateFilter()
            ' The flag pair is the reverse of the one the quick filter passes. The filter name is
            ' stored in place of a condition.
            db.InsertFilterCondition(ReportID, StandardReportType, False, True, String.Empty, cboAdvancedFilters.Text)
            ResultQuery = query
            isAppliedFilter = True
            ' Quick and advanced filters are exclusive, so the quick filter controls are reset to
            ' their placeholders.
            cmbSelectedField.Text = SELECT_ITEM
            cmbSelectedOperators.Text = SELECT_OPERATOR
            txtEnteredValue.Text = String.Empty
            mnuFilterStatus.Text = "Filter: " & cboAdvancedFilters.Text & " (Advanced Filter)"
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ApplicationPools", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the advanced filter dialog for this report: a new filter, or (editName) the saved one
    ''' with its conditions and fields. The applied filter is shown afterwards.
    ''' </summary>
    Private Sub ShowAdvancedFilter(ByVal editName As String)
        Dim db As New DataBase
        Dim filter As New AdvancedFilterInfo
        Dim key As String
        Try
            ' The dialog needs the field names that ApplicationPools_Shown loads. Without them it
            ' is not opened.
            If AllFieldName Is Nothing OrElse AllFieldName.Length = 0 Then Exit Sub
            ' The selection is saved so that a cancelled dialog restores it further down.
            CurrentFilterName = cboAdvancedFilters.Text
            ' The same dialog object is used for every opening, so lists and the name left over
            ' from the last use are cleared first.
            frmAdvancedFilter.cboField.Items.Clear()
            frmAdvancedFilter.cboOperator.Items.Clear()
            frmAdvancedFilter.cboSelectedFields.Items.Clear()
            frmAdvancedFilter.cboValue.Items.Clear()
            frmAdvancedFilter.txtFilterName.Text = String.Empty
            frmAdvancedFilter.lstConditions.Items.Clear()
            filter.ReportID = ReportID
            filter.ReportType = mVariables.ReportTypeEnum.ReportTypeWebSiteStandardReport
            frmAdvancedFilter.CurrentPath = Product.GetApplicationStartupPath()
            filter.ReportDatabaseName = CurrentDBName
            filter.DefaultSQLQuery = CurrentQuery
            filter.EditFilter = editName <> String.Empty
            filter.SQLWhereClause = advancedFilterWhereClause
            ' For example, {"Name", "State"} becomes "Name,State".
            filter.CommaSeparatedFieldsList = String.Join(",", AllFieldName)
            filter.ReportTableName = TableNameforSelectedField
            filter.FieldsList = AllFieldName
            filter.Mode = SavedFilter.SavedFilterModeEnum.SavedFilterModeNew
            filter.FilterType = SavedFilter.FilterTypeEnum.FilterTypeUserDefinedObjectReportFilter
            frmAdvancedFilter.gAdvFilterInfo = filter
            If editName = String.Empty Then
                frmAdvancedFilter.ResetAll()
                frmAdvancedFilter.SetToolBarStatus()
            Else
                ' The key has the same shape as the one in cmdGoAdvancedfilter_Click, so the
                ' dialog loads exactly the rows that the Go button applies.
                key = " where [Filter Name] = " & db.Quotes(editName) & " AND [Report ID] = " & db.Quotes(ReportID) & " AND [Report Type] = 0"
                db.LoadFilterConditions("Select [Condition] from tblSavedFilterConditions" & key, frmAdvancedFilter.lstConditions, "SavedFilters.src")
                ' The stored field list is comma-separated; Split turns "Name,State" into two
                ' combo items.
                db.LoadFieldstoComboBoxforAdvancedFilter(Split(db.GetFieldNameAndTableNameforAdvancedFiltersorAnyExpression("Select [Field] from tblSavedFilterColumnsList" & key, "SavedFilters.src"), ","), frmAdvancedFilter.cboSelectedFields)
                frmAdvancedFilter.txtFilterName.Text = editName
                frmAdvancedFilter.EditFilterName = editName
                frmAdvancedFilter.EditAll()
            End If
            frmAdvancedFilter.ShowDialog()
            ' ShowDialog blocks until the dialog closes, and reading the list again afterwards
            ' picks up any filter saved in it.
            Dim found As Boolean = db.GetAdvancedFilterName(Me, cboAdvancedFilters)
            cmdEditFilter.Enabled = found
            cmdDeleteFilter.Enabled = found
            If Not frmAdvancedFilter.IsCancelled Then
                cboAdvancedFilters.Text = frmAdvancedFilter.txtFilterName.Text
                ' A filter kept in the dialog is applied at once through the Go handler, which
                ' also stores it for the report.
                cmdGoAdvancedfilter_Click(cmdGoAdvancedfilter, EventArgs.Empty)
                ' IsCancelled goes back to True, so the next opening counts as cancelled unless
                ' the dialog clears it again.
                frmAdvancedFilter.IsCancelled = True
            Else
                cboAdvancedFilters.Text = CurrentFilterName
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ApplicationPools", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    Private Sub cmdCreateNewFilter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCreateNewFilter.Click
        ShowAdvancedFilter(String.Empty)
    End Sub

    Private Sub cmdEditFilter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdEditFilter.Click
        If cboAdvancedFilters.Text <> String.Empty And cboAdvancedFilters.Text <> NoFilter Then ShowAdvancedFilter(cboAdvancedFilters.Text)
    End Sub

    ''' <summary>
    ''' Deletes the chosen saved filter (its row, conditions and fields) after the user confirms,
    ''' and shows the report unfiltered.
    ''' </summary>
    Private Sub cmdDeleteFilter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDeleteFilter.Click
        Dim db As New DataBase
        Dim key As String
        Try
            If cboAdvancedFilters.Text = String.Empty Or cboAdvancedFilters.Text = NoFilter Then Exit Sub
            key = " where [Filter Name] = " & db.Quotes(cboAdvancedFilters.Text) & " AND [Report Type] = 0 AND [Report ID] = " & db.Quotes(ReportID)
            ' When no saved filter row matches, no prompt is shown and nothing is deleted.
            If db.NumberOfRecords("Select count([Filter Name]) from tblSavedFilters" & key, "SavedFilters.src") = 0 Then Exit Sub
            If MessageBox.Show("Are you sure want to delete " & db.Quotes(cboAdvancedFilters.Text), "Delete Filter", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes Then Exit Sub
            ' All three tables are deleted with the same key, so no conditions or field list
            ' outlive the filter's name.
            For Each table As String In New String() {"tblSavedFilters", "tblSavedFilterConditions", "tblSavedFilterColumnsList"}
                db.DeleteRecord("Delete * from " & table & key, "SavedFilters.src", "")
            Next
            cboAdvancedFilters.Text = NoFilter
            ' With "---No Filter---" set, the Go handler takes its unfiltered branch: it reloads
            ' the base query and removes the stored filter row.
            cmdGoAdvancedfilter_Click(sender, e)
            Dim found As Boolean = db.GetAdvancedFilterName(Me, cboAdvancedFilters)
            cmdEditFilter.Enabled = found
            cmdDeleteFilter.Enabled = found
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ApplicationPools", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

#End Region

#Region "Main window state"

    Public ReadOnly Property isFilterEnabled() As Boolean Implements IToolBarUpdate.isFilterEnabled
        Get
            ' The filter toolbar state follows whether AppPoolTab is visible.
            Return AppPoolTab.Visible
        End Get
    End Property

    Public ReadOnly Property isTreeviewChecked() As Boolean Implements IToolBarUpdate.isTreeviewChecked
        Get
            Return _treeviewVisible
        End Get
    End Property

    ''' <summary>
    ''' This and the next two properties only return their backing fields; nothing in this file
    ''' assigns those fields.
    ''' </summary>
    Public ReadOnly Property isAppServerLevel() As Boolean Implements IAppPoolsInfo.isAppServerLevel
        Get
            Return _serverLevel
        End Get
    End Property

    Public ReadOnly Property isAppPoolLevel() As Boolean Implements IAppPoolsInfo.isAppPoolLevel
        Get
            Return _appPoolLevel
        End Get
    End Property

    Public ReadOnly Property selectedNodePath() As String Implements IAppPoolsInfo.selectedNodePath
        Get
            Return _selectedNodeFullPath
        End Get
    End Property

#End Region

End Class

Imports System.Data.OleDb
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKIIS.Common

''' <summary>
''' The window of a custom report: the rows saved for it in tblData_&lt;report&gt; of the global
''' database, its saved (advanced) filters (Report Type 3), and Edit, Refresh, Export and Print
''' Preview. Its Tag is the report's name, by which the main window knows the reports in use.
''' </summary>
Public Class frmCustomReportsData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sentinel first item of cboAdvancedFilters. When it is chosen, or the combo text is empty,
    ''' the Go, Refresh and Delete handlers fall back to the unfiltered report.
    ''' </summary>
    Private Const NoFilter As String = "---No Filter---"

    Public ReportID As String = String.Empty
    Public ReportDescription As String = String.Empty
    ''' <summary>
    ''' Set by SetCustomReportInfo. For example, report "Disk Usage" gives "tblData_Disk_Usage"; the
    ''' Go and New filter handlers query this table.
    ''' </summary>
    Public _tableName As String = String.Empty
    Public CurrentDBName As String = "IISGlobalDatabase.mdb"
    ''' <summary>
    ''' The unfiltered "Select * from" query. ShowReport compares each query with it to decide
    ''' whether to refresh AllFieldName.
    ''' </summary>
    Public CurrentQuery As String = String.Empty
    ''' <summary>
    ''' Holds the last query passed to ShowReport whose read did not throw; a failed read leaves the
    ''' previous value.
    ''' </summary>
    Public ResultQuery As String = String.Empty
    Public advancedFilterWhereClause As String = String.Empty
    Public TableNameforSelectedField As String = String.Empty
    ''' <summary>
    ''' Bracketed column names from the last unfiltered read, e.g. "[Site Name]". cmdCreateNewFilter
    ''' does nothing while this is Nothing or empty.
    ''' </summary>
    Public AllFieldName() As String
    Public StoredFieldNameForEdit As Object
    Public CurrentFilterName As String = String.Empty
    Public RefreshServerName As String = String.Empty
    Public SiteIndex As String = String.Empty
    Public _SiteLevel, _serverLevel As Boolean
    Public _GroupLevel As Boolean = True
    ''' <summary>
    ''' True after a saved filter has run, False after the unfiltered view is shown.
    ''' </summary>
    Public isAppliedFilter As Boolean

    Friend WithEvents tbrCustomReports As New ToolStrip With {.GripStyle = ToolStripGripStyle.Hidden}
    Friend WithEvents tbrEdit As New ToolStripButton("Edit")
    Friend WithEvents tbrRefresh As New ToolStripButton("Refresh")
    Friend WithEvents tbrExport As New ToolStripButton("Export")
    Friend WithEvents tbrPrintPreview As New ToolStripButton("Print Preview")
    Public WithEvents lblFilter As New ToolStripLabel("Filter: Not Applied")
    Friend WithEvents pnlFilterOptions As New Panel With {.Dock = DockStyle.Top, .Height = 32}
    Friend WithEvents lblAdvancedFilterName As New Label With {.Text = "Advanced Filters:", .Location = New Point(6, 9), .AutoSize = True}
    Friend WithEvents cboAdvancedFilters As New ComboBox With {.Location = New Point(104, 5), .Width = 220, .DropDownStyle = ComboBoxStyle.DropDownList}
    Friend WithEvents cmdGoAdvancedfilter As New Button With {.Text = "&Go", .Location = New Point(330, 4), .Size = New Size(40, 23)}
    Friend WithEvents cmdCreateNewFilter As New Button With {.Text = "&New...", .Location = New Point(376, 4), .Size = New Size(60, 23)}
    Friend WithEvents cmdDeleteFilter As New Button With {.Text = "&Delete", .Location = New Point(442, 4), .Size = New Size(60, 23)}
    Friend WithEvents CustomReportsDataGrid As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False}

    Public Sub New()
        Me.Name = "frmCustomReportsData"
        Me.ClientSize = New Size(760, 460)
        tbrCustomReports.Items.AddRange(New ToolStripItem() {tbrEdit, tbrRefresh, New ToolStripSeparator, tbrExport, tbrPrintPreview, New ToolStripSeparator, lblFilter})
        pnlFilterOptions.Controls.AddRange(New Control() {lblAdvancedFilterName, cboAdvancedFilters, cmdGoAdvancedfilter, cmdCreateNewFilter, cmdDeleteFilter})
        ' Docking is laid out from the last control added to the first. So the toolbar (a
        ' ToolStrip docks Top by default) takes the top edge, the filter panel sits under it, and
        ' the grid fills the rest.
        Me.Controls.AddRange(New Control() {CustomReportsDataGrid, pnlFilterOptions, tbrCustomReports})
    End Sub

    ''' <summary>Names the report shown (its table tblData_&lt;name, spaces as "_"&gt;) and reads its rows.</summary>
    Public Sub SetCustomReportInfo(ByVal reportName As String, ByVal description As String, ByVal isEditReports As Boolean, ByVal isReportbyMainForm As Boolean)
        ' The trimmed name is used as the Tag, in the table name and as [Report ID] in every saved
        ' filter key, so all three agree.
        ReportID = reportName.Trim
        ReportDescription = description
        Me.Tag = ReportID
        Me.Text = "Custom Reports - " & ReportID
        _tableName = "tblData_" & ReportID.Replace(" ", "_")
        TableNameforSelectedField = _tableName
        CurrentQuery = "Select * from " & _tableName
        ' CurrentQuery is passed unchanged, so this read is the one that fills AllFieldName before
        ' any filter can be created.
        ShowReport(CurrentQuery)
        LoadFilters()
    End Sub

    ''' <summary>
    ''' Fills the grid through DataBase.ReadRecord. It then builds the bracketed column list from
    ''' each column's DataPropertyName. Errors are only logged, so the grid and fields keep whatever
    ''' ReadRecord left.
    ''' </summary>
    Private Sub ShowReport(ByVal query As String)
        Dim db As New DataBase
        Dim fields As New List(Of String)
        Try
            db.ReadRecord(query, CustomReportsDataGrid, CurrentDBName, False, False)
            ResultQuery = query
            For Each column As DataGridViewColumn In CustomReportsDataGrid.Columns
                fields.Add("[" & column.DataPropertyName & "]")
            Next
            ' Only the exact unfiltered query updates the list. A filtered "Select Distinct" that
            ' returns fewer columns therefore never narrows the fields offered to a new filter.
            If query = CurrentQuery Then AllFieldName = fields.ToArray
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCustomReportsData", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    Private Sub LoadFilters()
        Dim db As New DataBase
        ' Fills the combo with this report's saved filter names; the returned flag decides whether
        ' Delete is enabled.
        Dim found As Boolean = db.GetAdvancedFilterName(Me, cboAdvancedFilters)
        ' Inserted only when absent, so repeated calls after a new or deleted filter do not stack
        ' sentinels.
        If Not cboAdvancedFilters.Items.Contains(NoFilter) Then cboAdvancedFilters.Items.Insert(0, NoFilter)
        ' Selecting an item here does not rerun the query; the callers invoke
        ' cmdGoAdvancedfilter_Click themselves when the grid must change.
        cboAdvancedFilters.SelectedIndex = 0
        cmdDeleteFilter.Enabled = found
    End Sub

    Private Sub tbrEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbrEdit.Click
        Dim editor As New frmEditCustomReports(Me, True, ReportID, False, Nothing)
        editor.ShowDialog()
    End Sub

    Private Sub tbrRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbrRefresh.Click
        ' Reruns whatever the combo shows, so a filtered view stays filtered and the sentinel
        ' rereads all rows.
        cmdGoAdvancedfilter_Click(sender, e)
    End Sub

    Private Sub tbrExport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbrExport.Click
        ' False asks MainForm to export; the Print Preview button passes True to the same method.
        MainForm.ExportReport(False)
    End Sub

    Private Sub tbrPrintPreview_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbrPrintPreview.Click
        MainForm.ExportReport(True)
    End Sub

    ''' <summary>Shows the rows through the saved filter chosen (its fields and conditions), or all of them.</summary>
    Private Sub cmdGoAdvancedfilter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGoAdvancedfilter.Click
        Dim db As New DataBase
        Dim key, fieldList, conditions, condition As String
        Dim connection As OleDbConnection = Nothing
        Dim rows As New DataTable
        Try
            If cboAdvancedFilters.Text = NoFilter Or cboAdvancedFilters.Text = String.Empty Then
                ShowReport(CurrentQuery)
                lblFilter.Text = "Filter: Not Applied"
                isAppliedFilter = False
                Exit Sub
            End If
            ' One key selects both the saved column list and the conditions of this filter. Report
            ' Type 3 keeps apart filters of other report kinds that share a name and ID.
            key = " where [Filter Name] = " & db.Quotes(cboAdvancedFilters.Text) & " AND [Report ID] = " & db.Quotes(ReportID) & " AND [Report Type] = 3"
            fieldList = db.GetFieldNameAndTableNameforAdvancedFiltersorAnyExpression("Select [Field] from tblSavedFilterColumnsList" & key, "SavedFilters.src")
            ' A filter with no saved columns shows every column.
            If fieldList = String.Empty Then fieldList = "*"
            conditions = String.Empty
            ' If the connection does not open, rows stays empty and the query runs without a where
            ' clause.
            If db.OpenConnection(connection, Product.GetApplicationStartupPath.TrimEnd("\"c) & "\SavedFilters.src") Then
                ' [Sno] keeps the conditions in saved order, which matters because each row may
                ' begin with its own AND or OR.
                Using adapter As New OleDbDataAdapter("Select [Condition] from tblSavedFilterConditions" & key & " ORDER BY [Sno]", connection)
                    adapter.Fill(rows)
                End Using
                db.CloseConnection(connection)
            End If
            For Each row As DataRow In rows.Rows
                condition = db.ParseFilterQuery(Trim(row(0).ToString))
                ' The raw row text decides the prefix. A row that does not start with "AND " or
                ' "OR " is joined as " AND ( " plus its parsed text.
                If InStr(Trim(row(0).ToString), "AND ") <> 1 And InStr(Trim(row(0).ToString), "OR ") <> 1 Then condition = " AND ( " & condition
                conditions = conditions & condition
            Next
            ' Strips the leading connective (3 characters if it starts with AND, else 2) and
            ' appends one closing parenthesis. For example, " AND ( [A] = 1" trimmed becomes "
            ' where  ( [A] = 1)".
            If conditions <> String.Empty Then conditions = " where " & conditions.Trim.Substring(IIf(conditions.Trim.StartsWith("AND"), 3, 2)) & ")"
            ' This query differs from CurrentQuery, so AllFieldName keeps the full column list.
            ShowReport("Select Distinct " & fieldList & " from " & _tableName & conditions)
            lblFilter.Text = "Filter: " & cboAdvancedFilters.Text & " (Advanced Filter)"
            isAppliedFilter = True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCustomReportsData", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    ''' <summary>Opens the advanced filter dialog for a new filter of this report, then applies it.</summary>
    Private Sub cmdCreateNewFilter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCreateNewFilter.Click
        Dim filter As New AdvancedFilterInfo
        Try
            ' Requires a successful unfiltered read first; otherwise the click does nothing.
            If AllFieldName Is Nothing OrElse AllFieldName.Length = 0 Then Exit Sub
            CurrentFilterName = cboAdvancedFilters.Text
            ' frmAdvancedFilter is used through its type name, so conditions, fields and name left
            ' by an earlier use are cleared first.
            frmAdvancedFilter.lstConditions.Items.Clear()
            frmAdvancedFilter.cboSelectedFields.Items.Clear()
            frmAdvancedFilter.txtFilterName.Text = String.Empty
            filter.ReportID = ReportID
            filter.ReportType = mVariables.ReportTypeEnum.ReportTypeCustomReport
            frmAdvancedFilter.CurrentPath = Product.GetApplicationStartupPath()
            filter.ReportDatabaseName = CurrentDBName
            filter.DefaultSQLQuery = CurrentQuery
            filter.EditFilter = False
            filter.SQLWhereClause = String.Empty
            ' For example, {"[Name]","[Port]"} becomes "[Name],[Port]".
            filter.CommaSeparatedFieldsList = String.Join(",", AllFieldName)
            filter.ReportTableName = _tableName
            filter.FieldsList = AllFieldName
            filter.Mode = SavedFilter.SavedFilterModeEnum.SavedFilterModeNew
            filter.FilterType = SavedFilter.FilterTypeEnum.FilterTypeUserDefinedObjectReportFilter
            frmAdvancedFilter.gAdvFilterInfo = filter
            frmAdvancedFilter.ResetAll()
            frmAdvancedFilter.SetToolBarStatus()
            frmAdvancedFilter.ShowDialog()
            ' Reloaded whether or not the dialog saved, which also resets the selection to the
            ' first item.
            LoadFilters()
            If Not frmAdvancedFilter.IsCancelled Then
                ' Selects the newly saved filter by its name and applies it at once.
                cboAdvancedFilters.Text = frmAdvancedFilter.txtFilterName.Text
                cmdGoAdvancedfilter_Click(sender, e)
                ' Set back to True so the next dialog that closes without saving reads as
                ' cancelled.
                frmAdvancedFilter.IsCancelled = True
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCustomReportsData", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    ''' <summary>Deletes the chosen saved filter after the user confirms.</summary>
    Private Sub cmdDeleteFilter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDeleteFilter.Click
        Dim db As New DataBase
        Dim key As String
        Try
            ' There is no saved filter behind the sentinel or an empty selection.
            If cboAdvancedFilters.Text = NoFilter Or cboAdvancedFilters.Text = String.Empty Then Exit Sub
            If MessageBox.Show("Are you sure want to delete " & db.Quotes(cboAdvancedFilters.Text), "Delete Filter", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes Then Exit Sub
            key = " where [Filter Name] = " & db.Quotes(cboAdvancedFilters.Text) & " AND [Report Type] = 3 AND [Report ID] = " & db.Quotes(ReportID)
            ' The filter, its conditions and its column list are removed with the same key, so no
            ' orphan rows are left under that name.
            For Each table As String In New String() {"tblSavedFilters", "tblSavedFilterConditions", "tblSavedFilterColumnsList"}
                db.DeleteRecord("Delete * from " & table & key, "SavedFilters.src", "")
            Next
            LoadFilters()
            ' LoadFilters has reset the selection, so this shows all rows and sets the label back
            ' to "Not Applied".
            cmdGoAdvancedfilter_Click(sender, e)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCustomReportsData", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

End Class

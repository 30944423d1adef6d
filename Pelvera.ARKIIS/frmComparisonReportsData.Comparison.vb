Imports System.IO
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.UI
Imports Pelvera.ARKIIS.Common

''' <summary>
''' The comparison of the selected report: the CSV files of the baseline and of each compared web
''' site or virtual directory (written under Comparison Data\&lt;time stamp&gt; by the data
''' collection) are handed to UI_Management's ARKAnalyzer, and its Added (Included), Deleted (Excluded),
''' Modified and ModifiedVertical tables are shown, the differences in red. Also the lists of
''' compared items and the grid's events.
''' </summary>
Partial Public Class frmComparisonReportsData
    Inherits System.Windows.Forms.Form

    Private Const ComparedItemColumn As String = "Compared With"

#Region "Comparison"

    ''' <summary>Closes the drop-down lists of compared web sites and virtual directories.</summary>
    Private Sub HideCheckbox()
        chkListboxforwebsite.Visible = False
        chkListboxforVirDir.Visible = False
    End Sub

    ''' <summary>
    ''' Takes the baseline and the checked compared items (web sites, else virtual directories):
    ''' the folder names under the time stamp's Compare folder.
    ''' </summary>
    Private Sub EnumerateBaselineAndCompareWebSiteorVir()
        Try
            _isWholeIISServer = gComparisonInfo.IsWholeIISServerWebSiteSelected Or gComparisonInfo.IsWholeIISServerVirtualDirSelected Or gComparisonInfo.IsWholeIISServerWebSiteandVirtualDirSelected
            _refereceServer = gComparisonInfo.BaselineServerName
            If _compareServer = String.Empty Then _compareServer = gComparisonInfo.CompareServerName
            If _objBaselineWebSite IsNot Nothing Then
                For Each item As KeyValuePair(Of String, String) In _objBaselineWebSite
                    _referenceWebSite = item.Value
                Next
            End If
            If _objBaselineVirDir IsNot Nothing Then
                For Each item As KeyValuePair(Of String, String) In _objBaselineVirDir
                    _referenceVirDir = item.Value
                Next
            End If
            ' Virtual directories are compared when their own list was chosen, or when the
            ' web site list holds them (baseline virtual directory, whole server directories only).
            _virdir = _isVirDirReportSelected Or gComparisonInfo.IsBaselineVirtualDirSelected Or gComparisonInfo.IsWholeIISServerVirtualDirSelected
            _website = Not _virdir
            If _isVirDirReportSelected And chkListboxforVirDir.Items.Count <> 0 Then
                _compareVirDir.AddRange(GetSelectedValuesusingListBox(chkListboxforVirDir))
            ElseIf _virdir Then
                _compareVirDir.AddRange(GetSelectedValuesusingListBox(chkListboxforwebsite))
            Else
                _comparewebSite.AddRange(GetSelectedValuesusingListBox(chkListboxforwebsite))
            End If
            _comparewebSite.Remove(SELECTALL)
            _compareVirDir.Remove(SELECTALL)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Compares the report's CSV file (top[-bottom].csv) of the baseline with that of each compared
    ''' item, under the progress window, and shows the result.
    ''' </summary>
    Private Sub GetBaselineFolderAndCompareFolder(ByVal selectedWebSiteorVirDirName As String, ByVal reportFields As String, ByVal topTabName As String, ByVal bottomTabName As String, ByVal reportCategoryName As String, ByVal reportSubCategoryName As String, ByVal isVirtualDirectories As Boolean)
        Dim basePath As String = Product.GetApplicationStartupPath.TrimEnd("\"c) & "\Comparison Data\" & CStr(Tag)
        Try
            If _isWholeIISServer And _virdir Then
                _referenceApplicationPath = basePath & "\" & REFERENCEVIRDIR
                _compareApplicationPath = basePath & "\" & COMPAREVIRDIR
            Else
                _referenceApplicationPath = basePath & "\" & REFERENCEWEBSITEFOLDER
                _compareApplicationPath = basePath & "\" & COMPAREWEBSITE
            End If
            _selectedCSVFileName = topTabName.Trim & IIf(bottomTabName.Trim = String.Empty, "", "-" & bottomTabName.Trim)
            _reportName = _selectedCSVFileName
            ' The export and the preview name the report from these.
            lblReportName.Text = _reportName
            gComparisonInfo.ReportName = _reportName
            gComparisonInfo.ReportCategoryName = reportCategoryName
            gComparisonInfo.ReportSubCategoryName = reportSubCategoryName
            _reportFields = reportFields
            _reportSubCategory = reportSubCategoryName
            _isReportHeader = True
            _isCanceled = False
            CleanedupDatasets()
            ' The result tables replace the window's first columns and the last report's.
            comparisonGridviewer.DataSource = Nothing
            comparisonGridviewer.Columns.Clear()
            For Each table As DataTable In New DataTable() {_modifiedTable, _modifiedVerticalTable, _addedTable, _deletedTable}
                table.Columns.Clear()
            Next
            processStatusUpdater = New ProcessStatusUpdater(True)
            processStatusUpdater.StartProcess(Me, "", Nothing)
            _isFormLoad = True
            toolComboPrimarykey.Items.Clear()
            toolComboPrimarykey.Items.AddRange(New Object() {"Modified (" & _modifiedTable.Rows.Count & ")", "Included (" & _addedTable.Rows.Count & ")", "Excluded (" & _deletedTable.Rows.Count & ")", "Vertical"})
            toolComboPrimarykey.SelectedIndex = 0
            _isFormLoad = False
            toolComboPrimarykey_SelectedIndexChanged(toolComboPrimarykey, EventArgs.Empty)
            If comparisonGridviewer.Rows.Count = 0 And comparisonGridviewer.Columns.Count <> 0 Then
                Dim empty As DataRow = _modifiedTable.NewRow
                empty(0) = NODATA
                _modifiedTable.Rows.Add(empty)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            processStatusUpdater = Nothing
            _isFormLoad = False
        End Try
    End Sub

    ''' <summary>
    ''' Compares one pair of report files through ARKAnalyzer (keyed by the report's primary key)
    ''' and adds its Added, Deleted, Modified and ModifiedVertical rows to the window's tables,
    ''' each marked with the compared item. Returns the analyzer's data set, Nothing when a file
    ''' is missing.
    ''' </summary>
    Private Function DisplayComparison(ByVal referenceFolderName As String, ByVal compareFolderName As String, ByVal selectedReportNameasCSVFile As String, ByVal referenceWebSiteName As String, ByVal compareWebSiteName As String, ByVal reportFields As String, ByVal reportName As String, ByVal isReportHeader As Boolean, ByVal reportSubCategory As String, ByVal isWebSite As Boolean, ByVal isVirDir As Boolean) As DataSet
        Dim db As New DataBase
        Dim analyzer As UI_Management.ARKAnalyzer
        Dim result As DataSet = Nothing
        Dim fileName As String = selectedReportNameasCSVFile & ".csv"
        Dim referenceFile As String = referenceFolderName & "\" & fileName
        Dim compareFile As String = compareFolderName & "\" & fileName
        Dim keys As New List(Of String)
        Dim appDataPath As String = Product.GetApplicationStartupPath.TrimEnd("\"c)
        Try
            If Not File.Exists(referenceFile) Or Not File.Exists(compareFile) Then Return Nothing
            For Each key As String In db.GetPrimaryKeyforReports(reportSubCategory, selectedReportNameasCSVFile).Split(","c)
                If key.Trim <> String.Empty Then keys.Add(key.Trim)
            Next
            analyzer = New UI_Management.ARKAnalyzer(MainForm, Nothing)
            ' The analyzer knows a report by its file's name without .csv; two lines (report name,
            ' evaluation message) come before the table.
            analyzer.SetReportInfo(2, selectedReportNameasCSVFile, keys, appDataPath)
            analyzer.CompareReportsOnly(selectedReportNameasCSVFile, referenceFile, compareFile, "CUSTOM", "", True, False, False, result, ErrorLog.ActiveErrorLogWriter.ErrorLogFile, appDataPath)
            If result Is Nothing Then Return Nothing
            AddComparedRows(result, "Added", _addedTable, compareWebSiteName)
            AddComparedRows(result, "Deleted", _deletedTable, compareWebSiteName)
            AddComparedRows(result, "Modified", _modifiedTable, compareWebSiteName)
            AddComparedRows(result, "ModifiedVertical", _modifiedVerticalTable, compareWebSiteName)
            _isCompared = True
            Return result
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            Return result
        End Try
    End Function

    Private Shared Sub AddComparedRows(ByVal result As DataSet, ByVal tableName As String, ByVal target As DataTable, ByVal comparedItem As String)
        If Not result.Tables.Contains(tableName) Then Exit Sub
        If Not target.Columns.Contains(ComparedItemColumn) Then target.Columns.Add(ComparedItemColumn)
        For Each column As DataColumn In result.Tables(tableName).Columns
            If Not target.Columns.Contains(column.ColumnName) Then target.Columns.Add(column.ColumnName)
        Next
        For Each row As DataRow In result.Tables(tableName).Rows
            Dim added As DataRow = target.NewRow
            added(ComparedItemColumn) = comparedItem
            For Each column As DataColumn In result.Tables(tableName).Columns
                added(column.ColumnName) = row(column).ToString
            Next
            target.Rows.Add(added)
        Next
    End Sub

    ''' <summary>
    ''' Sorting is allowed on the added and removed lists (sortable True) and not on the modified
    ''' ones, whose rows go in baseline / compared pairs.
    ''' </summary>
    Private Sub SetColumnSorted(ByVal sortable As Boolean)
        For Each column As DataGridViewColumn In comparisonGridviewer.Columns
            column.SortMode = IIf(sortable, DataGridViewColumnSortMode.Automatic, DataGridViewColumnSortMode.NotSortable)
        Next
    End Sub

    ''' <summary>
    ''' Modified rows come in pairs (baseline, compared) for the same key: the cells that differ
    ''' between the two are shown in red.
    ''' </summary>
    Private Sub CompareDataforHorizontalFormat()
        Dim rowIndex As Integer
        For rowIndex = 0 To comparisonGridviewer.Rows.Count - 2 Step 2
            For Each cell As DataGridViewCell In comparisonGridviewer.Rows(rowIndex).Cells
                If comparisonGridviewer.Columns(cell.ColumnIndex).Name <> ComparedItemColumn AndAlso _
                   CStr(cell.Value & "") <> CStr(comparisonGridviewer.Rows(rowIndex + 1).Cells(cell.ColumnIndex).Value & "") Then
                    cell.Style.ForeColor = Color.Red
                    comparisonGridviewer.Rows(rowIndex + 1).Cells(cell.ColumnIndex).Style.ForeColor = Color.Red
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' In the vertical view a row holds a property with its baseline and compared values (the last
    ''' two columns): the row is shown in red where they differ.
    ''' </summary>
    Private Sub CompareDataforVerticalFormat()
        Dim last As Integer = comparisonGridviewer.Columns.Count - 1
        If last < 1 Then Exit Sub
        For Each row As DataGridViewRow In comparisonGridviewer.Rows
            ' Cell by cell, as the export reads it (Mono's rows share the row template's style).
            If CStr(row.Cells(last).Value & "") <> CStr(row.Cells(last - 1).Value & "") Then
                For Each cell As DataGridViewCell In row.Cells
                    cell.Style.ForeColor = Color.Red
                Next
            End If
        Next
    End Sub

#End Region

#Region "Compared items and grid"

    Private Sub cmdImageButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdImageButton.Click
        chkListboxforVirDir.Visible = False
        chkListboxforwebsite.Visible = Not chkListboxforwebsite.Visible
        chkListboxforwebsite.BringToFront()
    End Sub

    Private Sub cmdImageVirDirButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdImageVirDirButton.Click
        chkListboxforwebsite.Visible = False
        chkListboxforVirDir.Visible = Not chkListboxforVirDir.Visible
        chkListboxforVirDir.BringToFront()
    End Sub

    ''' <summary>Compares the selected report with the web sites checked in the list.</summary>
    Private Sub cmdGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGo.Click
        Try
            HideCheckbox()
            _isVirDirReportSelected = False
            Dim node As TreeNode = tvwComparison.SelectedNode
            If node Is Nothing Then Exit Sub
            If node.Tag <> ReportCategoryView And node.Tag <> ReportSubCategoryView And node.Tag <> ReportTopTab Then
                ComparingFunctionForAfterSelectandNodeClick(node)
            Else
                MessageBox.Show("Select alteast one report to compare", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    ''' <summary>As for the virtual directories: "Select all" checks or clears every item.</summary>
    Private Sub chkListboxforwebsite_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkListboxforwebsite.MouseClick
        Try
            If chkListboxforwebsite.SelectedIndex = -1 OrElse chkListboxforwebsite.Items.Item(0).ToString <> SELECTALL Then Exit Sub
            If chkListboxforwebsite.SelectedIndex = 0 Then
                SetSelected(chkListboxforwebsite, chkListboxforwebsite.GetItemChecked(0))
            ElseIf Not chkListboxforwebsite.GetItemChecked(chkListboxforwebsite.SelectedIndex) Then
                chkListboxforwebsite.SetItemChecked(0, False)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    ''' <summary>When the list closes, the box above it names the checked web sites.</summary>
    Private Sub chkListboxforwebsite_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkListboxforwebsite.VisibleChanged
        Dim names As New List(Of String)
        Try
            If chkListboxforwebsite.Visible Then Exit Sub
            For Each name As String In GetSelectedValuesusingListBox(chkListboxforwebsite)
                If name.Trim <> SELECTALL Then names.Add(name)
            Next
            If names.Count <> 0 Then
                txtCompareWebSites.Text = String.Join(",", names.ToArray)
                If txtCompareWebSites.TextLength > 30 Then txtCompareWebSites.Text = txtCompareWebSites.Text.Substring(0, 27) & "..."
            ElseIf txtCompareWebSites.Text <> NOWEBSITE And txtCompareWebSites.Text <> NOVIRDIR Then
                txtCompareWebSites.Text = IIf(gComparisonInfo.IsBaselineVirtualDirSelected Or gComparisonInfo.IsWholeIISServerVirtualDirSelected, SELECTVIRDIR, SELECTWEBSITES)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    Private Sub comparisonGridviewer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles comparisonGridviewer.Click, comparisonGridviewer.MouseClick
        HideCheckbox()
    End Sub

    ''' <summary>After a sort the differences are marked again on the rows' new places.</summary>
    Private Sub comparisonGridviewer_Sorted(ByVal sender As Object, ByVal e As System.EventArgs) Handles comparisonGridviewer.Sorted
        If toolComboPrimarykey.Text = "Vertical" Then CompareDataforVerticalFormat()
    End Sub

    ''' <summary>A value cut off in its cell shows whole as the cell's tool tip.</summary>
    Private Sub comparisonGridviewer_CellMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles comparisonGridviewer.CellMouseMove
        If e.RowIndex < 0 Or e.ColumnIndex < 0 Then Exit Sub
        Dim cell As DataGridViewCell = comparisonGridviewer.Rows(e.RowIndex).Cells(e.ColumnIndex)
        cell.ToolTipText = CStr(cell.Value & "")
    End Sub

    Private Sub comparisonGridviewer_CellMouseLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles comparisonGridviewer.CellMouseLeave
        If e.RowIndex < 0 Or e.ColumnIndex < 0 Then Exit Sub
        comparisonGridviewer.Rows(e.RowIndex).Cells(e.ColumnIndex).ToolTipText = String.Empty
    End Sub

#End Region

End Class

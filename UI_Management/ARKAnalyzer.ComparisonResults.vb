' Builds and shows the results of report comparisons inside the analyzer's MDI child windows.
' GetExportSummaryTabValues turns the added, deleted and modified counts and the per-file record
' totals into a two-column summary table. UnifyComparedReports and DirectComparisonResults walk
' storedComparedResult and open one AnalyzerWindowfrm for the first result that has a reference
' file. They fill its grid through ApplyRecordsToActiveWindowGrid and add that result and each
' later one to a three-level report tree; DirectComparisonResults also trims tabs and switches
' menus on or off depending on Product. Each method catches its own exceptions and writes them to
' the shared error log instead of rethrowing, and ProcessIndex converts a processed count into
' percentageCompleted against processIndexMax.
Imports System.IO
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Security.AccessControl
Imports Pelvera.Office.Application.Logging
Imports ARK_Data_Management
Imports System.Security.Permissions

Partial Public Class ARKAnalyzer
    Implements TrackFilterClass
    Implements IProcessingDialog, DirectComparison

#Region "String Decleration"
    ' Some constants
#End Region


    ''' <summary>
    ''' Getting values for ExportSummary tab to populate 
    ''' Used while analyzing a Report type
    ''' </summary>
    Function GetExportSummaryTabValues(ByVal AddedCount As Long, ByVal DeletedCount As Long, ByVal ModifiedCount As Long) As DataTable
        ' Created before the Try, so if anything below throws, the caller still gets whatever rows
        ' and values were filled in up to that point.
        Dim objTable As New DataTable
        Try
            Dim TotalModifiedRecordCount As Integer = 0
            ' The list starts empty, so all six labels are added, and their order fixes the row
            ' positions that the dc counter below relies on.
            Dim listrecordcount As New List(Of String)
            If listrecordcount.Contains("Number of Added values") <> True Then
                listrecordcount.Add("Number of Added values")
            End If
            If listrecordcount.Contains("Number of Deleted values") <> True Then
                listrecordcount.Add("Number of Deleted values")
            End If
            If listrecordcount.Contains("Number of Modified values") <> True Then
                listrecordcount.Add("Number of Modified values")
            End If
            If listrecordcount.Contains("Total Changes") <> True Then
                listrecordcount.Add("Total Changes")
            End If
            If listrecordcount.Contains("Total number of records processed in reference file") <> True Then
                listrecordcount.Add("Total number of records processed in reference file")
            End If
            If listrecordcount.Contains("Total number of records processed in Compared file") <> True Then
                listrecordcount.Add("Total number of records processed in Compared file")
            End If

           
            ' The "Summary Report" column holds the labels and "Values" holds the numbers; rows
            ' are added with only the first column filled.
            If objTable.Columns.Contains("Summary Report") <> True Then
                objTable.Columns.Add("Summary Report")
            End If
            If objTable.Columns.Contains("Values") <> True Then
                objTable.Columns.Add("Values")
            End If
            ' Each row is created with only its label; the values are written in the next loop.
            For Each item As String In listrecordcount
                objTable.Rows.Add(item)

            Next
            ' Only ModifiedCount is halved here, because division binds tighter than addition. For
            ' example, added 3, deleted 2 and modified 10 gives 3 + 2 + 5 = 10, and the Double
            ' result is stored in an Integer.
            TotalModifiedRecordCount = (AddedCount + DeletedCount + ModifiedCount / 2)
            Dim dc As Integer = 0
            ' dc is the row position: 0 added, 1 deleted, 2 modified, 3 total, 4 reference-file
            ' records, 5 compared-file records.
            For Each Row As DataRow In objTable.Rows
                If dc = 0 Then
                    Row("Values") = AddedCount
                ElseIf dc = 1 Then
                    Row("Values") = DeletedCount
                ElseIf dc = 2 Then
                    ' The modified count is shown halved, matching the halving used in the total.
                    ' Converting back to Long uses banker's rounding, so an input of 5 shows as 2.
                    ModifiedCount = ModifiedCount / 2
                    ' The lower-case "values" still finds the "Values" column, because DataRow
                    ' lookup by column name falls back to a case-insensitive match.
                    Row("values") = ModifiedCount
                ElseIf dc = 3 Then
                    Row("values") = TotalModifiedRecordCount
                ElseIf dc = 4 Then
                    ' Setting the total number of records available in reference file
                    Row("values") = _totalReferenceFileRecordProcessed
                ElseIf dc = 5 Then
                    ' There are three sources for the compared-file total. A single export without
                    ' per-folder output uses _targetRecordCount; "Compare All" re-counts every
                    ' target folder; any other case uses _totalTargetFilesRecordProcessed.
                    If objCompareModule.ExportRadioButton.Checked = True And objCompareModule.ExportEachFolderCheckBox.Checked = False Then
                        Row("Values") = _targetRecordCount
                    ElseIf objreportSelectionInfo.AbsoluteTargetFile = "Compare All" Then
                        Dim totalcount As Long = 0
                        'Resetting the targetfile count
                        'To total number of records in targetfiles
                        For Each item As String In objreportSelectionInfo.GetTargetFolder()
                            ' Each folder contributes the line count of its own
                            ' "<folder>\<report>.csv". For example, folders A and B with report R
                            ' read A\R.csv and B\R.csv and add their counts together.
                            totalcount += GetTotalLinesOfRecordsProcessedForCOmpareall(item & "\" & objreportSelectionInfo.AbsoluteReport & ".csv")

                        Next
                        ' The summed total overwrites the shared _targetRecordCount, so later
                        ' readers of that field see the Compare All total.
                        _targetRecordCount = 0
                        _targetRecordCount = totalcount
                        Row("Values") = _targetRecordCount
                    Else
                        Row("Values") = _totalTargetFilesRecordProcessed
                    End If
                End If
                dc += 1
            Next
        Catch ex As Exception
            ' The error is logged, not rethrown, and the partly filled table is still returned
            ' below.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try
        Return objTable
    End Function


    ''' <summary>
    ''' Unifying the reference files
    ''' wihch we get from the Customized compare
    '''</summary>
    Private Sub UnifyComparedReports(ByVal sourceModule As CompareWizard)
        Try
            Dim ncounter As Integer = 0
            Dim ChildWindow As AnalyzerWindowfrm = Nothing
            Dim strparent As String = String.Empty
            Dim strRootparent As String = String.Empty
            For Each item As ReportSelectionInfo In storedComparedResult
                ' Only the first stored result with a reference file opens a window. Results
                ' before it are skipped and leave ncounter at 0; every later result adds its tree
                ' nodes to that same window.
                If ncounter = 0 Then
                    ' Reference files held in objreportStorageInfo are merged into the item's own
                    ' list without duplicates. This happens for every item reached while no window
                    ' is open yet.
                    For Each itemreference As String In objreportStorageInfo.Referencefile
                        If item.GetReferenceFile.Contains(itemreference) <> True Then
                            item.GetReferenceFile.Add(itemreference)
                        End If
                    Next
                    ' The window is opened only when the absolute reference file is non-empty, so
                    ' results without one never get a window of their own.
                    If item.AbsoluteReferenceFile <> "" AndAlso Not item.AbsoluteReferenceFile Is Nothing Then
                        ChildWindow = New AnalyzerWindowfrm(item)
                        ChildWindow.Text = "ARK Analyzer Tool - " + item.AbsoluteReport
                        ' The grid is filled from this first result, using the record type
                        ' currently selected in the wizard.
                        ApplyRecordsToActiveWindowGrid(item, sourceModule.RecordTypeComboBox.SelectedItem.ToString(), ChildWindow)
                        ChildWindow.MdiParent = mainFormObject
                        ChildWindow.WindowState = FormWindowState.Maximized
                        ChildWindow.StoreComparedResult = storedComparedResult
                        ChildWindow.GetItemsSelected(sourceModule.RecordTypeComboBox.SelectedItem.ToString())
                        ChildWindow.Show()
                    End If
                End If
                ' Results seen before any window exists are skipped entirely, because there is no
                ' tree to add them to yet.
                If ChildWindow Is Nothing Then Continue For
                strparent = String.Empty
                strparent = Getparent(item.AbsoluteReport)
                strRootparent = String.Empty
                strRootparent = GetRootparent(strparent)
                ' The tree has three levels: root parent, then parent, then the report itself. The
                ' first two are keyed by Product plus the name, and the leaf is keyed by "Child
                ' nodes" plus the report. The ContainsKey checks stop repeated reports from adding
                ' duplicate nodes.
                If ChildWindow.tvwreports.Nodes.ContainsKey(Product & strRootparent) <> True Then
                    ChildWindow.tvwreports.Nodes.Add(Product & strRootparent, strRootparent)
                End If
                If ChildWindow.tvwreports.Nodes(Product & strRootparent).Nodes.ContainsKey(Product & strparent) <> True Then
                    ChildWindow.tvwreports.Nodes(Product & strRootparent).Nodes.Add(Product & strparent, strparent)
                End If
                If ChildWindow.tvwreports.Nodes(Product & strRootparent).Nodes(Product & strparent).Nodes.ContainsKey("Child nodes" & item.AbsoluteReport) <> True Then
                    ChildWindow.tvwreports.Nodes(Product & strRootparent).Nodes(Product & strparent).Nodes.Add("Child nodes" & item.AbsoluteReport, item.AbsoluteReport)
                End If
                ' On every pass the selection moves to the first report under the current parent
                ' node.
                ChildWindow.tvwreports.SelectedNode = ChildWindow.tvwreports.Nodes(Product & strRootparent).Nodes(Product & strparent).FirstNode
                ncounter += 1
            Next
            ' After the loop, the final selection is the first child of the first root node,
            ' whatever was selected inside the loop.
            ChildWindow.tvwreports.SelectedNode = ChildWindow.tvwreports.Nodes(0).FirstNode
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, Err.Description)
        End Try
    End Sub

    Private Sub DirectComparisonResults(ByVal sourceModule As CompareWizard)

        Dim ncounter As Integer = 0
        Dim ChildWindow As AnalyzerWindowfrm = Nothing
        Dim strparent As String = String.Empty
        Dim strRootparent As String = String.Empty
        Try

            For Each item As ReportSelectionInfo In storedComparedResult
                ' Same first-window logic as UnifyComparedReports. The first result with a
                ' reference file opens the window, and every later result only adds tree nodes.
                If ncounter = 0 Then
                    For Each itemreference As String In objreportStorageInfo.Referencefile
                        If item.GetReferenceFile.Contains(itemreference) <> True Then
                            item.GetReferenceFile.Add(itemreference)
                        End If
                    Next
                    If item.AbsoluteReferenceFile <> "" AndAlso Not item.AbsoluteReferenceFile Is Nothing Then
                        ChildWindow = New AnalyzerWindowfrm(item)
                        ChildWindow.Text = "ARK Analyzer Tool - " + item.AbsoluteReport
                        ' The panel labels include CompareResource when it is set, for example
                        ' "Reference X:" and "Compared X(s):". Otherwise the generic labels are
                        ' used.
                        If objreportSelectionInfo.CompareResource IsNot Nothing Then
                            ChildWindow.ReferenceFileLabel.Text = "Reference" & Space(1) & objreportSelectionInfo.CompareResource & ":"
                            ChildWindow.TargetFileLabel.Text = "Compared" & Space(1) & objreportSelectionInfo.CompareResource & "(s)" & ":"
                        Else
                            ChildWindow.ReferenceFileLabel.Text = "Reference:"
                            ChildWindow.TargetFileLabel.Text = "Compared:"
                        End If
                        ' Tab pages 1, 2, 4 and 5 are removed before the grid is filled, leaving
                        ' the tab set to ApplyRecordsToActiveWindowGrid and the TabPage3 selection
                        ' below.
                        Removetabs(ChildWindow)
                        ApplyRecordsToActiveWindowGrid(item, CStr(sourceModule.RecordTypeComboBox.SelectedItem), ChildWindow)
                        ' The combo box is reset after the grid has been filled, so
                        ' GetItemsSelected receives the first record type rather than the one used
                        ' for the grid.
                        sourceModule.RecordTypeComboBox.SelectedIndex = 0
                        ChildWindow.MdiParent = mainFormObject
                        ChildWindow.WindowState = FormWindowState.Maximized
                        ChildWindow.StoreComparedResult = storedComparedResult
                        ChildWindow.GetItemsSelected(sourceModule.RecordTypeComboBox.SelectedItem.ToString())
                        ChildWindow.Show()
                    End If
                End If
                ' The view flags are copied on every pass from the single objreportSelectionInfo,
                ' so each pass writes the same values.
                If ChildWindow Is Nothing Then Continue For
                ChildWindow.IsCustomView = objreportSelectionInfo.IsHorizontalView
                ' For any Product other than CUSTOM, IsCustomCompare is set back to False after
                ' the loop.
                ChildWindow.IsCustomCompare = True
                ChildWindow.SetComparedResource = objreportSelectionInfo.CompareResource
                ChildWindow.IsExtraColumn = objreportSelectionInfo.IsExtraColumnNeeded
                strparent = String.Empty
                strparent = Getparent(item.AbsoluteReport)
                strRootparent = String.Empty
                strRootparent = GetRootparent(strparent)
                If ChildWindow.tvwreports.Nodes.ContainsKey(Product & strRootparent) <> True Then
                    ChildWindow.tvwreports.Nodes.Add(Product & strRootparent, strRootparent)
                End If
                If ChildWindow.tvwreports.Nodes(Product & strRootparent).Nodes.ContainsKey(Product & strparent) <> True Then
                    ChildWindow.tvwreports.Nodes(Product & strRootparent).Nodes.Add(Product & strparent, strparent)
                End If
                If ChildWindow.tvwreports.Nodes(Product & strRootparent).Nodes(Product & strparent).Nodes.ContainsKey("Child nodes" & item.AbsoluteReport) <> True Then
                    ChildWindow.tvwreports.Nodes(Product & strRootparent).Nodes(Product & strparent).Nodes.Add("Child nodes" & item.AbsoluteReport, item.AbsoluteReport)
                End If
                ncounter += 1

            Next

            ' The window-wide settings run once, after all tree nodes exist, so that ExpandAll and
            ' the first-node selection cover every report.
            If ChildWindow IsNot Nothing Then

                ChildWindow.tabFilters.SelectedTab = ChildWindow.tabFilters.TabPages("TabPage3")
                ChildWindow.tvwreports.ExpandAll()
                ChildWindow.tvwreports.SelectedNode = ChildWindow.tvwreports.Nodes(0).FirstNode
                ' Starting another comparison from inside a direct-comparison window is always
                ' disabled, whatever the Product.
                ChildWindow.Comparison.Enabled = False
                ChildWindow.ComparisonContextMenu.Enabled = False
                ChildWindow.ComparisonToolStripMenuItem.Enabled = False
                ' CUSTOM turns off the history actions and hides the filter, comparison, history
                ' and separator controls. Any other Product turns history back on and shows them.
                If Product = "CUSTOM" Then
                    ChildWindow.HistoryToolStripMenuItem.Enabled = False
                    ChildWindow.HistroyContextMenu.Enabled = False
                    ChildWindow.ToolStripButton2.Enabled = False
                    ChildWindow.DeleteHistory.Enabled = False
                    SetControlsVisibility(ChildWindow, False)
                Else
                    ChildWindow.HistoryToolStripMenuItem.Enabled = True
                    ChildWindow.HistroyContextMenu.Enabled = True
                    ChildWindow.ToolStripButton2.Enabled = True
                    ChildWindow.DeleteHistory.Enabled = True
                    ChildWindow.IsCustomCompare = False
                    SetControlsVisibility(ChildWindow, True)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' One flag sets the visibility of the whole group of filter, comparison, history, report-list
    ''' and separator controls, so they appear or disappear together.
    ''' </summary>
    Private Sub SetControlsVisibility(ByVal objAnalyzerWindow As AnalyzerWindowfrm, ByVal isvisible As Boolean)
        Try
            objAnalyzerWindow.FilterContextMenu.Visible = isvisible
            objAnalyzerWindow.FilterToolStripMenuItem.Visible = isvisible
            objAnalyzerWindow.Filter.Visible = isvisible
            objAnalyzerWindow.Comparison.Visible = isvisible
            objAnalyzerWindow.ComparisonContextMenu.Visible = isvisible
            objAnalyzerWindow.ComparisonToolStripMenuItem.Visible = isvisible
            objAnalyzerWindow.ToolStripButton2.Visible = isvisible
            objAnalyzerWindow.HistroyContextMenu.Visible = isvisible
            objAnalyzerWindow.DeleteHistory.Visible = isvisible
            objAnalyzerWindow.ReportListToolStripMenuItem.Visible = isvisible
            objAnalyzerWindow.ShowResults.Visible = isvisible
            objAnalyzerWindow.ToolStripSeparator5.Visible = isvisible
            objAnalyzerWindow.ToolStripSeparator6.Visible = isvisible
            objAnalyzerWindow.ToolStripSeparator7.Visible = isvisible
            objAnalyzerWindow.ToolStripSeparator8.Visible = isvisible
            objAnalyzerWindow.ToolStripSeparator1.Visible = isvisible
            objAnalyzerWindow.ToolStripSeparator2.Visible = isvisible
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Each removal is guarded by ContainsKey, so calling this on a window that has already been
    ''' trimmed does nothing.
    ''' </summary>
    Private Sub Removetabs(ByVal objAnalyzerWindow As AnalyzerWindowfrm)
        Try
            If objAnalyzerWindow.tabFilters.TabPages.ContainsKey("TabPage1") = True Then
                objAnalyzerWindow.tabFilters.TabPages.RemoveByKey("TabPage1")
            End If
            If objAnalyzerWindow.tabFilters.TabPages.ContainsKey("TabPage2") = True Then
                objAnalyzerWindow.tabFilters.TabPages.RemoveByKey("TabPage2")
            End If
            If objAnalyzerWindow.tabFilters.TabPages.ContainsKey("TabPage4") = True Then
                objAnalyzerWindow.tabFilters.TabPages.RemoveByKey("TabPage4")
            End If
            If objAnalyzerWindow.tabFilters.TabPages.ContainsKey("TabPage5") = True Then
                objAnalyzerWindow.tabFilters.TabPages.RemoveByKey("TabPage5")
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' With an output file, the grid is bound to one table of the compared dataset chosen by
    ''' RecordType. Without one, the no-report label is shown instead.
    ''' </summary>
    Private Sub ApplyRecordsToActiveWindowGrid(ByVal resultInfo As ReportSelectionInfo, ByVal RecordType As String, ByVal activeWindow As AnalyzerWindowfrm)
        Try
            If resultInfo.GetOutputfile IsNot Nothing Then
                activeWindow.NoReportlabel.Visible = False
                ' Each named record type clears every tab page and adds a single tab named after
                ' the type before binding its table.
                If RecordType = "Added Records" Then
                    activeWindow.tabFilters.TabPages.Clear()
                    activeWindow.tabFilters.TabPages.Add("Added Records")
                    For Each row As DataRow In resultInfo.ComparedDataset.Tables(_ADDED_TYPE).Rows
                        ' The alias column is set to the file-name part of the path in column 0,
                        ' for example "C:\data\r.csv" becomes "r.csv". This changes the dataset
                        ' rows in place, not just the grid's display.
                        Dim FilePathColumnValSource = CStr(row(0))
                        row(_FILE_PATH_COLUMN_ALIAS) = Path.GetFileName(FilePathColumnValSource)
                    Next
                    activeWindow.dgReportData.DataSource = resultInfo.ComparedDataset.Tables(_ADDED_TYPE)
                ElseIf RecordType = "Deleted Records" Then
                    activeWindow.tabFilters.TabPages.Clear()
                    activeWindow.tabFilters.TabPages.Add("Deleted Records")
                    For Each row As DataRow In resultInfo.ComparedDataset.Tables(_DELETED_TYPE).Rows
                        Dim FilePathColumnValSource = CStr(row(0))
                        row(_FILE_PATH_COLUMN_ALIAS) = Path.GetFileName(FilePathColumnValSource)
                    Next
                    activeWindow.dgReportData.DataSource = resultInfo.ComparedDataset.Tables(_DELETED_TYPE)
                ElseIf RecordType = "Modified Records" Then
                    activeWindow.tabFilters.TabPages.Clear()
                    activeWindow.tabFilters.TabPages.Add("Modified Records")
                    For Each row As DataRow In resultInfo.ComparedDataset.Tables(_MODIFIED_TYPE).Rows
                        Dim FilePathColumnValSource = CStr(row(0))
                        row(_FILE_PATH_COLUMN_ALIAS) = Path.GetFileName(FilePathColumnValSource)
                    Next

                    activeWindow.dgReportData.DataSource = resultInfo.ComparedDataset.Tables(_MODIFIED_TYPE)

                Else
                    ' Any other RecordType string shows the added table but leaves the tab pages
                    ' as they are.
                    For Each row As DataRow In resultInfo.ComparedDataset.Tables(_ADDED_TYPE).Rows
                        Dim FilePathColumnValSource = CStr(row(0))
                        row(_FILE_PATH_COLUMN_ALIAS) = Path.GetFileName(FilePathColumnValSource)
                    Next
                    activeWindow.dgReportData.DataSource = resultInfo.ComparedDataset.Tables(_ADDED_TYPE)

                End If
            Else

                ' Nodatalabel is hidden so that only the no-report message shows.
                activeWindow.NoReportlabel.Visible = True
                activeWindow.Nodatalabel.Visible = False
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, Err.Description)
        Finally
            ' The parameters are passed ByVal, so setting them to Nothing clears only the local
            ' copies; the caller's objects and the grid binding are unaffected.
            resultInfo = Nothing
            activeWindow = Nothing
            RecordType = Nothing
        End Try
    End Sub

    Private Function Disablecontrols(ByVal activewindow As AnalyzerWindowfrm) As Boolean
        ' The result is True only when all four controls were disabled without an exception.
        ' Otherwise it stays False.
        Disablecontrols = False
        Try
            activewindow.Export.Enabled = False
            activewindow.Preview.Enabled = False
            activewindow.PrintContextMenu.Enabled = False
            activewindow.ExportContextMenu.Enabled = False
            Disablecontrols = True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, Err.Description)
        End Try

    End Function

    Private Sub HighlightPrimaryKeys(ByVal primaryKey As List(Of String), ByVal objanalyzerWindow As AnalyzerWindowfrm)

        Dim ncolumncounter As Integer = 0
        Try
            Dim ncolumncntr As Integer
            ' Every grid column is compared with every key. An empty key list leaves the inner
            ' loop with nothing to run, so no header changes.
            For ncolumncounter = 0 To objanalyzerWindow.dgReportData.ColumnCount - 1
                For ncolumncntr = 0 To primaryKey.Count - 1
                    If primaryKey.Count <> 0 Then
                        ' The match is case-insensitive and uses the column Name, not its header
                        ' text. For example, a column named "ID" matches the key "id".
                        If objanalyzerWindow.dgReportData.Columns(ncolumncounter).Name.ToLower = primaryKey(ncolumncntr).ToLower Then
                            ' "**" is appended to the header, so "ID" becomes "ID**". Calling this
                            ' a second time on the same grid appends another "**".
                            objanalyzerWindow.dgReportData.Columns(ncolumncounter).HeaderText = objanalyzerWindow.dgReportData.Columns(ncolumncounter).HeaderText & "**"
                            ' Stopping at the first matching key means a column is marked only
                            ' once, even if the key list has duplicates.
                            Exit For
                        End If
                    End If
                Next
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        Finally
            ' These are ByVal parameters, so clearing them leaves the caller's list and window
            ' untouched.
            primaryKey = Nothing
            objanalyzerWindow = Nothing
        End Try
    End Sub

    Private Property ProcessIndex() As Double
        Get
            Return _processIndex
        End Get
        Set(ByVal value As Double)
            ' The raw index is stored before any checks, so the getter always returns exactly what
            ' was set.
            _processIndex = value
            Try
                ' A percentage is computed only when the index lies between 0 and a positive
                ' processIndexMax.
                If _processIndex >= 0 AndAlso _processIndex <= processIndexMax AndAlso processIndexMax > 0 Then
                    ' The ratio is rounded to two decimals before scaling. For example, 37 of 120
                    ' gives 0.3083, which rounds to 0.31 and becomes 31.
                    percentageCompleted = Convert.ToInt32(Math.Round(_processIndex / processIndexMax, 2) * 100)
                Else
                    ' Outside that range the index itself becomes the percentage, using CInt's
                    ' banker's rounding. For example, 150 with a maximum of 100 gives 150, and a
                    ' maximum of 0 passes the index through unchanged.
                    percentageCompleted = CInt(_processIndex)
                End If
            Catch ex As Exception
                ' If the conversion fails, for instance on a value beyond the Integer range, the
                ' percentage falls back to 0.
                percentageCompleted = 0
            End Try
        End Set
    End Property


End Class

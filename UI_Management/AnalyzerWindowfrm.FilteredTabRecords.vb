' Fills the analyzer's report grid for whichever filter tab is selected, and builds the filter
' expression strings used to narrow those results. GetSelectedTabRecords reads tables from
' objReportSelectionInfo, preferring filterDataset when it holds a usable table of the right name
' and falling back to ComparedDataset otherwise. It binds the table to dgReportData, switches the
' no-data and no-report labels, and enables or disables the form's controls. GetTrackFilterQuery
' turns a field, an operator and a user value into an ADO.NET expression string, reading column
' names from the first table of ComparedDataset.
Imports ARK_Data_Management
Imports System.Drawing
Imports System.Data
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Partial Public Class AnalyzerWindowfrm
    Inherits System.Windows.Forms.Form
    Implements ARK_Data_Management.TrackFilterClass, IProcessingDialog

#Region "Filter Datagridview Items for Displaying Filtered Records"
    ''' <summary>
    ''' Rebuilds the grid for the current tab. Tab text selects the branch. Summary and All Changes
    ''' also match on tab index 3 and 4. Each of the Added, Deleted and Modified branches fills the
    ''' folder-name column, binds the table and sets the labels. A shared block after the branches
    ''' rechecks the grid for every tab, so tabs whose branch sets no labels still get the right
    ''' label and control state.
    ''' </summary>
    Public Sub GetSelectedTabRecords()
        ' Columns and data source are cleared first. If a branch throws or matches nothing, the
        ' grid is left empty instead of showing the previous tab's table.
        dgReportData.Columns.Clear()
        dgReportData.DataSource = Nothing
        Cursor.Current = Cursors.WaitCursor
        ' Suspends painting of the grid while it is rebuilt, so intermediate states are not drawn;
        ' the Finally block releases the lock by passing zero.
        Win32.LockWindowUpdate(dgReportData.Handle.ToInt32)
        Try
            ' SelectedIndex is -1 when no tab is selected; then only the Finally block runs.
            If (tabFilters.SelectedIndex >= 0) Then
                If (tabFilters.TabPages(tabFilters.SelectedIndex).Text IsNot Nothing AndAlso tabFilters.TabPages(tabFilters.SelectedIndex).Text = "Added Records") Then
                    ' The filtered table is used only when filterDataset exists, has tables,
                    ' contains "Added" and that table has columns; any failed check falls back to
                    ' the full comparison result.
                    If (objReportSelectionInfo.filterDataset IsNot Nothing AndAlso objReportSelectionInfo.filterDataset.Tables.Count > 0 AndAlso objReportSelectionInfo.filterDataset.Tables.Contains("Added") AndAlso objReportSelectionInfo.filterDataset.Tables("Added").Columns.Count > 0) Then
                        ' Column 0 holds a folder path, and its last segment is written into
                        ' "Compared Folder Name". For example, a path ending in "\Data\Run1" gives
                        ' "Run1". A path ending in a separator gives an empty name.
                        For Each row As DataRow In objReportSelectionInfo.filterDataset.Tables("Added").Rows
                            Dim _folderPath As String
                            _folderPath = CType(row(0), String)
                            row("Compared Folder Name") = System.IO.Path.GetFileName(_folderPath)
                        Next
                        dgReportData.Refresh()
                        dgReportData.DataSource = objReportSelectionInfo.filterDataset.Tables("Added")
                        ' Columns but no rows means the comparison produced nothing for this
                        ' category, so the no-data label is shown and the controls stay usable.
                        If dgReportData.RowCount = 0 And dgReportData.ColumnCount > 0 Then
                            Nodatalabel.Visible = True
                            Nodatalabel.BringToFront()
                            NoReportlabel.Visible = False
                            Enablecontrols(Me)
                        Else
                            Nodatalabel.Visible = False
                            Enablecontrols(Me)
                        End If
                        ' No columns at all means no report is loaded, so the no-report label
                        ' replaces the no-data label and the controls are disabled.
                        If dgReportData.ColumnCount = 0 Then
                            NoReportlabel.Visible = True
                            Nodatalabel.Visible = False
                            NoReportlabel.BringToFront()
                            Disablecontrols(Me)
                        End If
                    Else
                        ' Fallback path that reads the same category from ComparedDataset, with
                        ' the same folder-name fill and label handling as the filtered path.
                        For Each _row As DataRow In objReportSelectionInfo.ComparedDataset.Tables("Added").Rows
                            Dim _folderPath As String
                            _folderPath = CType(_row(0), String)
                            _row("Compared Folder Name") = System.IO.Path.GetFileName(_folderPath)
                        Next
                        dgReportData.Refresh()
                        dgReportData.DataSource = objReportSelectionInfo.ComparedDataset.Tables("Added")
                        If dgReportData.RowCount = 0 And dgReportData.ColumnCount > 0 Then
                            Nodatalabel.Visible = True
                            Nodatalabel.BringToFront()
                            NoReportlabel.Visible = False
                            Enablecontrols(Me)
                        Else
                            Nodatalabel.Visible = False
                            Nodatalabel.BringToFront()
                            Enablecontrols(Me)
                        End If
                        If dgReportData.ColumnCount = 0 Then
                            NoReportlabel.Visible = True
                            Nodatalabel.Visible = False
                            NoReportlabel.BringToFront()
                            Disablecontrols(Me)
                        End If
                    End If
                    ' Primary-key highlighting runs after binding because it works on the grid's
                    ' rows and cells, which exist only once DataSource is set.
                    HighlightPrimaryKeys(Me)
                ElseIf (tabFilters.TabPages(tabFilters.SelectedIndex).Text IsNot Nothing AndAlso tabFilters.TabPages(tabFilters.SelectedIndex).Text = "Deleted Records") Then
                    ' Same selection rule as for Added: the filtered "Deleted" table is used only
                    ' if it exists and has columns.
                    If (objReportSelectionInfo.filterDataset IsNot Nothing AndAlso objReportSelectionInfo.filterDataset.Tables.Count > 0 AndAlso objReportSelectionInfo.filterDataset.Tables.Contains("Deleted") AndAlso objReportSelectionInfo.filterDataset.Tables("Deleted").Columns.Count > 0) Then
                        For Each row As DataRow In objReportSelectionInfo.filterDataset.Tables("Deleted").Rows
                            Dim _folderPath As String
                            _folderPath = CType(row(0), String)
                            row("Compared Folder Name") = System.IO.Path.GetFileName(_folderPath)
                        Next
                        dgReportData.Refresh()
                        dgReportData.DataSource = objReportSelectionInfo.filterDataset.Tables("Deleted")
                        If dgReportData.RowCount = 0 And dgReportData.ColumnCount > 0 Then

                            Nodatalabel.Visible = True
                            Nodatalabel.BringToFront()
                            NoReportlabel.Visible = False
                            Enablecontrols(Me)
                        Else
                            Nodatalabel.Visible = False
                            Enablecontrols(Me)
                        End If
                        If dgReportData.ColumnCount = 0 Then
                            NoReportlabel.Visible = True
                            Nodatalabel.Visible = False
                            NoReportlabel.BringToFront()
                            Disablecontrols(Me)
                        End If
                    Else
                        dgReportData.Refresh()
                        ' Here the grid is refreshed before the loop rather than after it; binding
                        ' on the next step shows the updated names either way.
                        For Each _row As DataRow In objReportSelectionInfo.ComparedDataset.Tables("Deleted").Rows
                            Dim _folderPath As String
                            _folderPath = CType(_row(0), String)
                            _row("Compared Folder Name") = System.IO.Path.GetFileName(_folderPath)
                        Next
                        dgReportData.DataSource = objReportSelectionInfo.ComparedDataset.Tables("Deleted")

                        If dgReportData.RowCount = 0 And dgReportData.ColumnCount > 0 Then
                            Nodatalabel.Visible = True
                            Nodatalabel.BringToFront()
                            NoReportlabel.Visible = False
                            Enablecontrols(Me)
                        Else
                            Nodatalabel.Visible = False
                            Enablecontrols(Me)
                        End If
                        If dgReportData.ColumnCount = 0 Then
                            NoReportlabel.Visible = True
                            NoReportlabel.BringToFront()
                            Nodatalabel.Visible = False
                            Disablecontrols(Me)
                        End If
                    End If
                    HighlightPrimaryKeys(Me)
                ElseIf (tabFilters.TabPages(tabFilters.SelectedIndex).Text IsNot Nothing AndAlso tabFilters.TabPages(tabFilters.SelectedIndex).Text = "Modified Records") Then
                    ' Same selection rule as for Added, applied to the "Modified" table.
                    If (objReportSelectionInfo.filterDataset IsNot Nothing AndAlso objReportSelectionInfo.filterDataset.Tables.Count > 0 AndAlso objReportSelectionInfo.filterDataset.Tables.Contains("Modified") AndAlso objReportSelectionInfo.filterDataset.Tables("Modified").Columns.Count > 0) Then
                        For Each row As DataRow In objReportSelectionInfo.filterDataset.Tables("Modified").Rows
                            Dim strKey = String.Empty
                            Dim _folderPath As String
                            _folderPath = CType(row(0), String)
                            row("Compared Folder Name") = System.IO.Path.GetFileName(_folderPath)
                        Next
                        dgReportData.Refresh()
                        dgReportData.DataSource = objReportSelectionInfo.filterDataset.Tables("Modified")

                        If dgReportData.RowCount = 0 And dgReportData.ColumnCount > 0 Then
                            Nodatalabel.Visible = True
                            Nodatalabel.BringToFront()
                            NoReportlabel.Visible = False
                            Enablecontrols(Me)
                        Else
                            Nodatalabel.Visible = False
                            Enablecontrols(Me)
                        End If
                        If dgReportData.ColumnCount = 0 Then
                            NoReportlabel.Visible = True
                            NoReportlabel.BringToFront()
                            Nodatalabel.Visible = False
                            Disablecontrols(Me)
                        End If
                    Else
                        For Each _row As DataRow In objReportSelectionInfo.ComparedDataset.Tables("Modified").Rows
                            Dim strKey = String.Empty
                            Dim _folderPath As String
                            _folderPath = CType(_row(0), String)
                            _row("Compared Folder Name") = System.IO.Path.GetFileName(_folderPath)
                        Next
                        dgReportData.Refresh()
                        ' Removes the "Key" column from the ComparedDataset table itself before
                        ' binding, so it is not shown. The removal stays on that shared table for
                        ' later calls. The filtered-table branch above does not remove it.
                        If (objReportSelectionInfo.ComparedDataset.Tables("Modified").Columns.Contains("Key")) Then
                            objReportSelectionInfo.ComparedDataset.Tables("Modified").Columns.Remove("Key")
                        End If
                        dgReportData.DataSource = objReportSelectionInfo.ComparedDataset.Tables("Modified")
                        ' In custom compare and custom view mode, control passes to the "Data
                        ' Collect" process and the method returns at once. The Finally block still
                        ' runs, but label updates and both highlight calls below are skipped.
                        If IsCustomCompare And IsCustomView Then
                            processStatusUpdater.StartProcess(Me, "Data Collect", Nothing)
                            Exit Sub
                        End If
                        If dgReportData.RowCount = 0 And dgReportData.ColumnCount > 0 Then
                            Nodatalabel.Visible = True
                            Nodatalabel.BringToFront()
                            NoReportlabel.Visible = False
                            Enablecontrols(Me)
                        Else
                            Nodatalabel.Visible = False
                            Enablecontrols(Me)
                        End If
                        If dgReportData.ColumnCount = 0 Then
                            NoReportlabel.Visible = True
                            Nodatalabel.Visible = False
                            NoReportlabel.BringToFront()
                            Disablecontrols(Me)
                        End If
                    End If
                    HighlightPrimaryKeys(Me)
                    ' Only the Modified tab marks changed values, on top of the primary-key
                    ' highlighting that the Added, Deleted and Modified tabs all apply.
                    HighlightModifiedValues()
                ElseIf ((tabFilters.TabPages(tabFilters.SelectedIndex).Text IsNot Nothing AndAlso tabFilters.SelectedIndex = 3) Or tabFilters.TabPages(tabFilters.SelectedIndex).Text = "Summary") Then
                    If objReportSelectionInfo.filterDataset IsNot Nothing Then
                        If objReportSelectionInfo.filterDataset.Tables.Count > 0 Then
                            If objReportSelectionInfo.filterDataset.Tables(0).Columns.Count > 0 Then
                                ' Counts come from the filtered Added, Deleted and Modified tables
                                ' once the first filtered table has columns; these feed the
                                ' summary builder chosen below.
                                filterAddedFilesCount = objReportSelectionInfo.filterDataset.Tables("Added").Rows.Count
                                filterDeletedFilesCount = objReportSelectionInfo.filterDataset.Tables("Deleted").Rows.Count
                                filterModifiedFilesCount = objReportSelectionInfo.filterDataset.Tables("Modified").Rows.Count
                                ' The history window uses its own summary builder with the same
                                ' three counts.
                                If Not IsHistroyWindowEnabled Then
                                    GetSummaryTabValues(filterAddedFilesCount, filterDeletedFilesCount, filterModifiedFilesCount)
                                Else
                                    GetHistorySummaryTabValues(filterAddedFilesCount, filterDeletedFilesCount, filterModifiedFilesCount)
                                End If
                            End If
                        End If
                    End If
                    ' When filterDataset holds no tables, no filter is active. The summary rows
                    ' are cleared and rebuilt from the unfiltered counts. For example, 4 added, 1
                    ' deleted and 2 modified rows give 4, 1 and 2.
                    If objReportSelectionInfo.filterDataset.Tables.Count = 0 Then
                        objReportSelectionInfo.SummaryDataTable.Rows.Clear()
                        AddedFilesCount = objReportSelectionInfo.ComparedDataset.Tables("Added").Rows.Count
                        DeletedFilesCount = objReportSelectionInfo.ComparedDataset.Tables("Deleted").Rows.Count
                        ModifiedFilesCount = objReportSelectionInfo.ComparedDataset.Tables("Modified").Rows.Count
                        If Not IsHistroyWindowEnabled Then
                            GetSummaryTabValues(AddedFilesCount, DeletedFilesCount, ModifiedFilesCount)
                        Else
                            GetHistorySummaryTabValues(AddedFilesCount, DeletedFilesCount, ModifiedFilesCount)
                        End If
                    End If
                    ' The summary table is bound whichever dataset supplied the counts, and it is
                    ' then given a wider "summary report" column.
                    dgReportData.DataSource = objReportSelectionInfo.SummaryDataTable
                    If objReportSelectionInfo.SummaryDataTable.Columns.Count > 0 Then
                        dgReportData.Columns("summary report").Width = 250
                        If dgReportData.Columns IsNot Nothing Then
                            ' Each summary column is made unsortable, so clicking a header cannot
                            ' reorder the summary's rows.
                            For Each column In dgReportData.Columns
                                dgReportData.Columns.Item(column.name).SortMode = DataGridViewColumnSortMode.NotSortable
                            Next
                        End If
                    End If
                ElseIf ((tabFilters.TabPages(tabFilters.SelectedIndex).Text IsNot Nothing AndAlso tabFilters.SelectedIndex = 4) Or tabFilters.TabPages(tabFilters.SelectedIndex).Text = "All Changes") Then
                    ' A stored comparison result list means records are gathered from the
                    ' comparison; without it they come from history.
                    If lstStoreComparedResult IsNot Nothing Then
                        Nodatalabel.Visible = False
                        CollectAllChangesComparedRecords(Nothing)
                    Else
                        Nodatalabel.Visible = False
                        CollectAllChangesHistoryRecords()
                    End If
                    HighlightPrimaryKeys(Me)
                End If
                ' Shared final check for every tab. Columns with no rows show the no-data label if
                ' it is not already visible. Print and export stay enabled in both cases.
                If dgReportData.Rows.Count = 0 And dgReportData.ColumnCount > 0 Then
                    PrintExportButton.Enabled = True
                    If Nodatalabel.Visible = False Then
                        Nodatalabel.Visible = True
                        Nodatalabel.BringToFront()
                        NoReportlabel.Visible = False
                        Enablecontrols(Me)
                    End If
                Else
                    PrintExportButton.Enabled = True
                    Nodatalabel.Visible = False
                    Enablecontrols(Me)
                End If
                ' No columns after any branch shows the no-report label and disables the controls,
                ' overriding the result of the check above.
                If dgReportData.ColumnCount = 0 Then
                    NoReportlabel.Visible = True
                    Nodatalabel.Visible = False
                    NoReportlabel.BringToFront()
                    Disablecontrols(Me)
                End If
            End If
        Catch ex As Exception
            ' Errors are logged with the declaring type and method name; the grid then stays as
            ' the branch left it.
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(String.Concat("ARKAT-", System.Reflection.MethodInfo.GetCurrentMethod.ReflectedType.FullName), System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Number, ex.Message)
        Finally
            ' The Finally block also runs after the early return in the Modified branch, so the
            ' status indicator, cursor and painting lock are always restored.
            FilterStatusIndicator()
            Cursor.Current = Cursors.Arrow
            ' Passing zero releases the painting lock taken at the start, so the grid redraws with
            ' its final contents.
            Win32.LockWindowUpdate(0)
            ' The summary's "values" column is narrowed whenever the summary table has columns and
            ' the grid shows that column.
            If objReportSelectionInfo.SummaryDataTable.Columns.Count > 0 Then
                If dgReportData.Columns.Contains("values") Then
                    dgReportData.Columns("values").Width = 100
                End If
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Returns an expression such as "[Status] = 'x'" for one field, or an OR chain across columns
    ''' for "Any field". An empty string comes back when input is rejected, the operator is not
    ''' handled, or an error occurs. Single quotes in the value are doubled, so "O'Neil" becomes
    ''' 'O''Neil'.
    ''' </summary>
    Friend Function GetTrackFilterQuery(ByVal selectedField As String, ByVal selectedOperator As String, ByVal userValueToFilter As String) As String Implements ARK_Data_Management.TrackFilterClass.GetTrackFilterQuery
        Dim _filterQuery As String = String.Empty
        Dim _connectfilter As String = String.Empty
        Try
            ' Specific-field path: only "=" and "<>" are handled; any other operator leaves the
            ' query empty.
            If selectedField <> "Any field" Then
                If selectedOperator = "=" Then
                    ' A "*" turns the test into a pattern match. "*" is rewritten to the "%"
                    ' wildcard, so "ab*" on field Status gives "[Status] Like 'ab%'".
                    If Not userValueToFilter Is String.Empty AndAlso userValueToFilter.Contains("*") Then
                        If userValueToFilter.StartsWith("*") Or userValueToFilter.EndsWith("*") Then
                            userValueToFilter = userValueToFilter.Replace("*", "%")
                            _filterQuery = "[" & selectedField & "] Like '" & userValueToFilter.ToString.Replace("'", "''") & "'"
                        Else
                            ' A "*" only in the middle, as in "a*b", is rejected with a warning
                            ' and the query stays empty.
                            MessageBox.Show("Specify a valid user input to filter", "ARK Analyzer Tool", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If
                    Else
                        ' An empty value with "=" matches rows where the field has no value,
                        ' giving "[Field] is null".
                        If userValueToFilter.ToString <> "" Then
                            _filterQuery = "[" & selectedField & "] = '" & userValueToFilter.ToString.Replace("'", "''") & "'"

                        Else
                            _filterQuery = "[" & selectedField & "] is null"
                        End If
                    End If
                ElseIf selectedOperator = "<>" Then
                    ' Mirrors the "=" rules with NOT Like, so "*log" gives "[Field] NOT Like
                    ' '%log'". A misplaced "*" is also logged here.
                    If Not userValueToFilter Is String.Empty AndAlso userValueToFilter.Contains("*") Then
                        If userValueToFilter.StartsWith("*") Or userValueToFilter.EndsWith("*") Then
                            userValueToFilter = userValueToFilter.Replace("*", "%")
                            _filterQuery = "[" & selectedField & "] NOT Like '" & userValueToFilter.ToString.Replace("'", "''") & "'"
                        Else
                            MessageBox.Show("Specify a valid user input to filter", "ARK Analyzer Tool", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(String.Concat("ARKAT-", System.Reflection.MethodInfo.GetCurrentMethod.ReflectedType.FullName), System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Number, Err.Description)
                        End If
                    Else
                        If userValueToFilter.ToString <> "" Then
                            _filterQuery = "[" & selectedField & "] <> '" & userValueToFilter.Replace("'", "''") & "'"
                        Else
                            ' An empty value with "<>" gives "[Field] <> ''", which keeps rows
                            ' whose field is not an empty string.
                            _filterQuery = "[" & selectedField & "] <> ''"
                        End If
                    End If
                End If
            Else
                ' Any-field path: the selected operator is used as given unless a leading or
                ' trailing "*" switches it to LIKE.
                Dim _fieldOperator As String = selectedOperator
                If Not userValueToFilter Is String.Empty AndAlso userValueToFilter.Contains("*") Then
                    If userValueToFilter.StartsWith("*") Or userValueToFilter.EndsWith("*") Then
                        _fieldOperator = "LIKE"
                        userValueToFilter = userValueToFilter.Replace("*", "%")
                    Else
                        ' A misplaced "*" clears the value. Processing then continues in the
                        ' empty-value branch below rather than returning.
                        userValueToFilter = String.Empty
                        MessageBox.Show("Specify a valid user input to filter", "ARK Analyzer Tool", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(String.Concat("ARKAT-", System.Reflection.MethodInfo.GetCurrentMethod.ReflectedType.FullName), System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Number, Err.Description)

                    End If
                End If
                If userValueToFilter.ToString <> "" Then
                    ' Builds one comparison per column of the first comparison table, skipping
                    ' "File Name", "File Path" and "Folder Date and Time", and joins them with OR.
                    ' Example: columns A and B with value x and operator "=" give "[A] = 'x' OR
                    ' [B] = 'x' OR " before trimming.
                    If objReportSelectionInfo.ComparedDataset.Tables(0).Columns.Count > 0 AndAlso Not userValueToFilter Is String.Empty Then
                        For Each _columnName As DataColumn In objReportSelectionInfo.ComparedDataset.Tables(0).Columns
                            If Not _columnName.ToString = "File Name" AndAlso Not _columnName.ToString = "File Path" AndAlso Not _columnName.ToString = "Folder Date and Time" Then
                                _filterQuery = "" & _filterQuery & "[" & _columnName.ToString & "] " & _fieldOperator & " '" & userValueToFilter.Replace("'", "''") & "' OR "
                            End If
                        Next
                    End If
                Else
                    ' An empty value tests every column at once. "=" gives "[A] is null OR [B] is
                    ' null", and "<>" gives "[A] <> '' OR [B] <> ''".
                    If _fieldOperator = "=" Then
                        _connectfilter = " OR "
                        userValueToFilter = "is null"
                    ElseIf _fieldOperator = "<>" Then
                        _connectfilter = " OR "
                        userValueToFilter = "<> ''"
                    End If
                    If objReportSelectionInfo.ComparedDataset.Tables(0).Columns.Count > 0 AndAlso userValueToFilter IsNot String.Empty Then
                        For Each _columnName As DataColumn In objReportSelectionInfo.ComparedDataset.Tables(0).Columns
                            If Not _columnName.ToString = "File Name" AndAlso Not _columnName.ToString = "File Path" AndAlso Not _columnName.ToString = "Folder Date and Time" Then
                                _filterQuery = "" & _filterQuery & "[" & _columnName.ToString & "] " & userValueToFilter & "" & _connectfilter
                            End If
                        Next
                    End If
                End If
                ' Drops the last three characters, "OR ", from a trailing " OR ", leaving the
                ' space before it. "[A] = 'x' OR " becomes "[A] = 'x' ".
                If Not _filterQuery Is String.Empty AndAlso (_filterQuery.EndsWith(" OR ") OrElse _filterQuery.EndsWith(" AND ")) Then
                    If _filterQuery.EndsWith(" OR ") Then
                        _filterQuery = _filterQuery.Substring(0, _filterQuery.Length - 3)
                    End If
                End If
            End If

        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(String.Concat("ARKAT-", System.Reflection.MethodInfo.GetCurrentMethod.ReflectedType.FullName), System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Number, ex.Message)
        End Try
        ' Whatever was built before an exception is returned, which is usually the empty initial
        ' string.
        Return _filterQuery
    End Function
#End Region
End Class

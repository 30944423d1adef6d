' Selects the added, deleted or modified records of a delimited text file and shows them in the
' report grid. BuildFilterQuery writes Jet SQL that groups the source file on its primary-key
' columns and joins each group back to its full rows. ExecuteFilterQuery runs that SQL through
' OleDb and trims surplus columns. CollectComparedDataForGridView then merges the rows into the
' Added, Deleted or Modified table of objReportSelectionInfo.ComparedDataset, as chosen by
' tabFilterCount. The remaining members format dgReportData: they mark differing cells in adjacent
' row pairs, tag key columns, set sort modes and route context-menu commands.
Imports System.Data.OleDb
Imports ARK_Data_Management
Imports System.Windows.Forms.CheckState
Imports ARKAnalyzer
Imports Pelvera.Office.Application.Logging

Partial Public Class AnalyzerWindowfrm
    Inherits System.Windows.Forms.Form
    Implements ARK_Data_Management.TrackFilterClass, ARK_Data_Management.IProcessingDialog



    ''' <summary>
    ''' This function builds the Query to retrieve records into grid viewsource dataset.
    ''' </summary>
    ''' <param name="sourceFileName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function BuildFilterQuery(ByVal sourceFileName As String, ByVal comparisonType As ComparisonTypes) As String
        ' Returns an empty string when the key list is Nothing, is empty, or when building fails,
        ' so callers must check for an empty result before running it.
        Dim query As String = String.Empty
        Dim key As String = String.Empty
        Dim baseQuery As String
        Try
            ' The key and field lists are copied from _primaryKeysList and
            ' _listOfReferenceFileFieldName only while _listOfPrimaryKeys is Nothing, so later
            ' calls keep the first list they received.
            If _listOfPrimaryKeys Is Nothing Then
                _listOfPrimaryKeys = _primaryKeysList
                _listOfReferenceFileFieldNames = _listOfReferenceFileFieldName
            End If

            If _listOfPrimaryKeys IsNot Nothing Then
                If _listOfPrimaryKeys.Length > 0 Then

                    ' For keys {ID, Code}, file a.csv and Added, the finished text is SELECT REF.*
                    ' FROM [a.csv] AS REF,(SELECT [ID],[Code] FROM [a.csv] GROUP BY [ID],[Code]
                    ' HAVING count([ID])=1 AND count([Code])=1) AS TGT WHERE REF.[ID]=TGT.[ID] AND
                    ' REF.[Code]=TGT.[Code].
                    baseQuery = "SELECT REF.* FROM [" & sourceFileName.ToString & "] AS REF,"

                    query = baseQuery & "(SELECT "
                    For Each key In _listOfPrimaryKeys
                        If key IsNot Nothing Then
                            query = query & "[" & key.ToString & "]" & ","
                        End If
                    Next
                    ' Each list is built with a trailing separator, and Mid cuts off the last
                    ' character, the final comma.
                    query = Mid(query, 1, Len(query) - 1)

                    query = query & " FROM [" & sourceFileName.ToString & "]" & " GROUP BY "
                    For Each key In _listOfPrimaryKeys
                        If key IsNot Nothing Then
                            query = query & "[" & key.ToString & "]" & ","
                        End If
                    Next
                    query = Mid(query, 1, Len(query) - 1)

                    query = query & " HAVING"
                    ' Added and Deleted both keep key combinations that occur exactly once, so for
                    ' the same sourceFileName they give identical text. Modified keeps
                    ' combinations that occur more than once.
                    If comparisonType = ComparisonTypes.Added Or comparisonType = ComparisonTypes.Deleted Then
                        For Each key In _listOfPrimaryKeys
                            If key IsNot Nothing Then
                                query = query & " count([" & key.ToString & "])" & "=1" & " AND"
                            End If
                        Next
                    ElseIf comparisonType = ComparisonTypes.Modified Then
                        For Each key In _listOfPrimaryKeys
                            If key IsNot Nothing Then
                                query = query & " count([" & key.ToString & "])" & ">1" & " AND"
                            End If
                        Next
                    End If
                    ' Cuts the four characters of the trailing " AND" left by the loop above. The
                    ' same trim is used after the WHERE join list.
                    query = Mid(query, 1, Len(query) - 4)

                    query = query & ") AS TGT WHERE"
                    For Each key In _listOfPrimaryKeys
                        If key IsNot Nothing Then
                            query = query & " REF.[" & key.ToString & "]=" & "TGT.[" & key.ToString & "]" & " AND"
                        End If
                    Next
                    query = Mid(query, 1, Len(query) - 4)
                    ' Modified rows come ordered by the keys, so the rows of one key sit together.
                    If comparisonType = ComparisonTypes.Modified Then
                        query = query & " ORDER BY"
                        For Each key In _listOfPrimaryKeys
                            If key IsNot Nothing Then
                                query = query & " REF.[" & key.ToString & "],"
                            End If
                        Next
                        query = Mid(query, 1, Len(query) - 1)
                    End If
                End If
            Else
                ' Only a Nothing list reaches this branch and is logged. An empty array skips both
                ' branches and returns the empty string silently.
                query = ""
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, "primary keys list is empty")

            End If


        Catch ex As Exception
            query = ""
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try
        Return query
    End Function

    ''' <summary>
    ''' This function execute the filter query and filters the records
    ''' </summary>
    ''' <param name="resultDataset"></param>
    ''' <param name="filterQuery"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ExecuteFilterQuery(ByRef resultDataset As DataSet, ByVal filterQuery As String) As Boolean
        Dim oleDbDataAdapter1 As OleDbDataAdapter = New OleDbDataAdapter
        ExecuteFilterQuery = False
        Try
            If _sourceFilePath.Length > 0 Then
                Dim tempFilePath As String
                Dim fileConnectionString As String

                tempFilePath = System.IO.Path.GetDirectoryName(_sourceFilePath)
                ' The Jet text provider treats the folder as the database and each file in it as a
                ' table, which is why the query names the file in brackets. HDR=Yes takes column
                ' names from the first line.
                fileConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + tempFilePath + "\;Extended Properties='text;HDR=Yes'"

                If tempFilePath.Length > 0 And fileConnectionString.Length > 0 Then
                    oleDbDataAdapter1 = New OleDbDataAdapter(filterQuery, fileConnectionString)
                    If Not oleDbDataAdapter1 Is Nothing Then
                        ' resultDataset is ByRef, so the caller's DataSet is disposed and replaced
                        ' by a fresh one. Old tables never mix with the new results.
                        If Not resultDataset Is Nothing Then
                            resultDataset.Dispose()
                            resultDataset = New DataSet()
                        Else
                            resultDataset = New DataSet()
                        End If
                        oleDbDataAdapter1.Fill(resultDataset)

                        If Not resultDataset Is Nothing Then
                            If resultDataset.Tables.Count > 0 Then
                                ' The method returns True only when the result has more columns
                                ' than the reference field count plus two. If the column count is
                                ' equal or lower, it returns False even though the fill worked and
                                ' the rows are kept.
                                If (resultDataset.Tables(0).Columns.Count > (_listOfReferenceFileFieldName.Count + 2)) Then
                                    ExecuteFilterQuery = True
                                    Dim numberOfColumnsToDrop As Long
                                    numberOfColumnsToDrop = (resultDataset.Tables(0).Columns.Count - (_listOfReferenceFileFieldName.Count + 2))

                                    Dim numbereOfColumns As Long
                                    numbereOfColumns = resultDataset.Tables(0).Columns.Count

                                    ' Columns are removed from the end so the remaining indexes
                                    ' stay valid. With 5 reference fields and 9 columns, the two
                                    ' columns at indexes 8 and 7 are dropped, leaving 7.
                                    For index As Integer = 1 To numberOfColumnsToDrop
                                        resultDataset.Tables(0).Columns.RemoveAt((numbereOfColumns - index))
                                    Next

                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any provider or SQL error becomes a False result plus a log entry. Nothing is thrown
            ' to the caller.
            ExecuteFilterQuery = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        Finally
            If Not oleDbDataAdapter1 Is Nothing Then
                oleDbDataAdapter1.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' This function will display the datatable to the grid view. 
    ''' </summary>
    ''' <param name="resultTable"></param>
    ''' <remarks></remarks>
    Private Sub CollectComparedDataForGridView(ByVal resultTable As DataTable)
        ' tabFilterCount 0, 1 and 2 pick the Added, Deleted and Modified tables. Each call adds
        ' rows to what is already there, so the count fields hold running totals across calls.
        Try


            dgReportData.Visible = True
            dgReportData.Dock = DockStyle.None
            dgReportData.AutoGenerateColumns = True
            'in Result dataset table contains noname column remove that column from the datatable
            If Not resultTable Is Nothing Then
                ' A column called NoName is dropped before merging, so it never reaches the shared
                ' tables or the grid.
                If resultTable.Columns.Contains("NoName") = True Then
                    resultTable.Columns.Remove("NoName")
                End If
            End If

            If TargetFileListComboBox.SelectedItem IsNot "Compare all" Then
                If tabFilterCount = 0 Then
                    ' Outside "Compare all" a missing target table is created on demand. In the
                    ' Else branch the tables must already exist, otherwise Tables(name) yields
                    ' Nothing and the Merge fails into the log.
                    If objReportSelectionInfo.ComparedDataset.Tables.Contains("Added") Then

                    ElseIf Not objReportSelectionInfo.ComparedDataset.Tables.Contains("Added") Then
                        objReportSelectionInfo.ComparedDataset.Tables.Add("Added")
                    End If
                    ' Merge copies the rows into the shared table, so they survive the Clear of
                    ' resultTable in the Finally block.
                    objReportSelectionInfo.ComparedDataset.Tables("Added").Merge(resultTable)
                    AddedFilesCount = objReportSelectionInfo.ComparedDataset.Tables("Added").Rows.Count
                ElseIf tabFilterCount = 1 Then
                    If objReportSelectionInfo.ComparedDataset.Tables.Contains("Deleted") Then

                    Else
                        objReportSelectionInfo.ComparedDataset.Tables.Add("Deleted")
                    End If
                    objReportSelectionInfo.ComparedDataset.Tables("Deleted").Merge(resultTable)
                    DeletedFilesCount = objReportSelectionInfo.ComparedDataset.Tables("Deleted").Rows.Count

                ElseIf tabFilterCount = 2 Then
                    If objReportSelectionInfo.ComparedDataset.Tables.Contains("Modified") Then
                    Else
                        objReportSelectionInfo.ComparedDataset.Tables.Add("Modified")
                    End If
                    objReportSelectionInfo.ComparedDataset.Tables("Modified").Merge(resultTable)
                    ModifiedFilesCount = objReportSelectionInfo.ComparedDataset.Tables("Modified").Rows.Count

                End If

            Else
                If tabFilterCount = 0 Then
                    objReportSelectionInfo.ComparedDataset.Tables("Added").Merge(resultTable)
                    ' In "Compare all" mode the grid is bound to the Added table only when
                    ' _targetFile equals the second-to-last item in the target combo box.
                    If _targetFile = TargetFileListComboBox.Items((TargetFileListComboBox.Items.Count) - 2) Then
                        dgReportData.DataSource = objReportSelectionInfo.ComparedDataset.Tables("Added")
                    End If
                    AddedFilesCount = objReportSelectionInfo.ComparedDataset.Tables("Added").Rows.Count
                ElseIf tabFilterCount = 1 Then
                    objReportSelectionInfo.ComparedDataset.Tables("Deleted").Merge(resultTable)
                    DeletedFilesCount = objReportSelectionInfo.ComparedDataset.Tables("Deleted").Rows.Count

                ElseIf tabFilterCount = 2 Then
                    objReportSelectionInfo.ComparedDataset.Tables("Modified").Merge(resultTable)
                    ModifiedFilesCount = objReportSelectionInfo.ComparedDataset.Tables("Modified").Rows.Count
                End If

            End If


            dgReportData.BorderStyle = BorderStyle.Fixed3D
            dgReportData.AllowUserToAddRows = False
            dgReportData.AllowUserToDeleteRows = False
            dgReportData.EditMode = DataGridViewEditMode.EditProgrammatically
            dgReportData.ColumnHeadersVisible = True

            dgReportData.BringToFront()
            dgReportData.ScrollBars = ScrollBars.Both
            dgReportData.Refresh()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        Finally
            ' The caller's table loses its rows even on success, so a caller must not expect data
            ' in it after this call.
            resultTable.Clear()
            resultTable = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Refreshes the form on the first activation that finds rows in the grid. isFormActivated
    ''' stops every later activation from repainting again.
    ''' </summary>
    Private Sub AnalyzerWindowfrm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Try
            If dgReportData IsNot Nothing Then
                If (dgReportData.Rows.Count > 0) Then
                    If (Not isFormActivated) Then
                        isFormActivated = True
                        Me.Refresh()
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try
    End Sub

    Private Function FilterStatusIndicator() As Boolean
        ' Returns True unless setting the label throws. Tabs are matched by their exact caption,
        ' so renaming a tab leaves its label unchanged.
        FilterStatusIndicator = False

        Try
            If tabFilters.SelectedTab IsNot Nothing Then
                If tabFilters.SelectedTab.Text = "Added Records" Then
                    ' Every tab tests the same QueryToAddedRecords property, so "[Filter Applied]"
                    ' appears on all five tabs together or on none.
                    If objReportSelectionInfo.QueryToAddedRecords IsNot Nothing Then
                        tabDescriptionLbl.Text = _ADDED_TAB_DESCRIPTION_LABEL & " [Filter Applied]"
                    Else
                        tabDescriptionLbl.Text = _ADDED_TAB_DESCRIPTION_LABEL
                    End If
                ElseIf tabFilters.SelectedTab.Text = "Deleted Records" Then
                    If objReportSelectionInfo.QueryToAddedRecords IsNot Nothing Then
                        tabDescriptionLbl.Text = _DELETED_TAB_DESCRIPTION_LABEL & " [Filter Applied]"
                    Else
                        tabDescriptionLbl.Text = _DELETED_TAB_DESCRIPTION_LABEL
                    End If
                ElseIf tabFilters.SelectedTab.Text = "Modified Records" Then
                    If objReportSelectionInfo.QueryToAddedRecords IsNot Nothing Then
                        tabDescriptionLbl.Text = _MODIFIED_TAB_DESCRIPTION_LABEL & " [Filter Applied]"
                    Else
                        tabDescriptionLbl.Text = _MODIFIED_TAB_DESCRIPTION_LABEL
                    End If
                ElseIf tabFilters.SelectedTab.Text = "Summary" Then
                    If objReportSelectionInfo.QueryToAddedRecords IsNot Nothing Then
                        tabDescriptionLbl.Text = _SUMMARY_TAB_DESCRIPTION_LABEL & " [Filter Applied]"
                    Else
                        tabDescriptionLbl.Text = _SUMMARY_TAB_DESCRIPTION_LABEL
                    End If
                ElseIf tabFilters.SelectedTab.Text = "All Changes" Then
                    If objReportSelectionInfo.QueryToAddedRecords IsNot Nothing Then
                        tabDescriptionLbl.Text = _ALLCHANGES_TAB_DESCRIPTION_LABEL & " [Filter Applied]"
                    Else
                        tabDescriptionLbl.Text = _ALLCHANGES_TAB_DESCRIPTION_LABEL
                    End If

                End If
            End If
            FilterStatusIndicator = True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' this event will triggered when closing comparison window.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub AnalyzerWindow_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Drops the form's reference to the report selection state while it closes.
        objReportSelectionInfo = Nothing
    End Sub

    Private Function DblQuotes(ByVal data As Object) As String
        ' Wraps the value's text in double-quote characters, so abc becomes "abc". The value must
        ' not be Nothing, because ToString is called on it.
        Return Chr(34) & data.ToString & Chr(34)
    End Function

    ''' <summary>
    ''' this function is used to highlight the modified cell
    ''' </summary>
    ''' <remarks></remarks>

    Public Function HighlightModifiedValues() As Boolean
        ' Returns False when the grid has no rows or when styling throws. It compares rows as
        ' fixed pairs (0,1), (2,3) and so on.
        HighlightModifiedValues = False

        Dim index As Integer
        Dim alternateRow As Boolean
        Try
            If dgReportData.Rows.Count > 0 Then
                ' DBNull cells from column 1 onward become empty strings, so the <> test below
                ' compares text values and not DBNull.
                For row As Long = 0 To dgReportData.Rows.Count - 1
                    For column As Integer = 1 To ((dgReportData.ColumnCount) - 1)
                        If IsDBNull(dgReportData.Rows(row).Cells(column).Value) Then
                            dgReportData.Rows(row).Cells(column).Value = ""
                        End If
                    Next
                Next
                ' With 5 rows the loop runs to 3 in steps of 2, comparing pairs (0,1) and (2,3).
                ' Row 4 has no partner and is never marked. Column 0 and column 1 are never
                ' compared.
                For row As Long = 0 To (dgReportData.Rows.Count - 2) Step 2
                    For column As Integer = 2 To ((dgReportData.ColumnCount) - 1)
                        If dgReportData.Rows(row).Cells(column).Value <> dgReportData.Rows(row + 1).Cells(column).Value Then
                            dgReportData.Rows(row).Cells((column)).Style.ForeColor = Color.Red
                            dgReportData.Rows(row + 1).Cells((column)).Style.ForeColor = Color.Red
                            If _highlightFont Is Nothing Then
                                ' The bold underlined font is built once from the grid's default
                                ' font and then shared by every marked cell.
                                _highlightFont = New Font(dgReportData.DefaultCellStyle.Font, FontStyle.Bold Or FontStyle.Underline)
                            End If
                            dgReportData.Rows(row).Cells((column)).Style.Font = _highlightFont
                            dgReportData.Rows(row + 1).Cells((column)).Style.Font = _highlightFont
                        End If
                    Next
                Next
                index = 0
                ' Row 0 gets LightGray, row 1 White, and so on alternating, regardless of the
                ' pairing above.
                For rowNum As Long = 0 To dgReportData.Rows.Count - 1
                    If (alternateRow) = True Then
                        dgReportData.Rows(rowNum).DefaultCellStyle.BackColor = Color.White
                        alternateRow = False
                    Else
                        dgReportData.Rows(rowNum).DefaultCellStyle.BackColor = Color.LightGray
                        alternateRow = True
                    End If
                Next
                dgReportData.Refresh()
                HighlightModifiedValues = True
            End If
        Catch ex As Exception
            HighlightModifiedValues = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' This function will enable sorting on primary key as well as non primary key columns
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub EnableSortingOnPrimaryKeyColumns()
        Try
            Dim index As Integer
            ' Every column starts as not sortable. The loop below re-enables only the key columns.
            For index = 0 To dgReportData.ColumnCount - 1
                dgReportData.Columns(index).SortMode = DataGridViewColumnSortMode.NotSortable
            Next

            For columnNum As Integer = 1 To dgReportData.ColumnCount - 1
                For key = 0 To _listOfPrimaryKeys.Length - 1
                    If _listOfPrimaryKeys(key) IsNot Nothing Then
                        ' Matching is by column Name and is case-sensitive, unlike
                        ' HighlightPrimaryKeys. Column 0 is never checked, so it never becomes
                        ' sortable here. A Nothing key list throws and is logged.
                        If dgReportData.Columns(columnNum).Name.ToString = _listOfPrimaryKeys(key).ToString Then
                            dgReportData.Columns(columnNum).SortMode = DataGridViewColumnSortMode.Automatic
                        End If
                    End If
                Next
            Next
            dgReportData.Refresh()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' this function will highlight the primary keys column for better indication
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub HighlightPrimaryKeys()
        Dim index As Integer = 0
        Try


            ' Header text gets "**" when the column Name matches a key, ignoring case. Matching
            ' uses Name, not HeaderText, so a second call still matches and appends "**" again.
            For index = 0 To dgReportData.ColumnCount - 1
                For key = 0 To _listOfPrimaryKeys.Length - 1
                    If _listOfPrimaryKeys(key) IsNot Nothing Then
                        If dgReportData.Columns(index).Name.ToLower = _listOfPrimaryKeys(key).ToLower Then
                            dgReportData.Columns(index).HeaderText = dgReportData.Columns(index).HeaderText & "**"
                            ' Stops after the first matching key, so a key listed twice is marked
                            ' only once per call.
                            Exit For
                        End If
                    End If
                Next
            Next
            dgReportData.Refresh()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' this function will enable sorting for all columns
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub EnableSortingOnAllColumns()
        Dim index As Integer = 0
        Try
            ' Turns on automatic sorting for every column, including those set not sortable by
            ' EnableSortingOnPrimaryKeyColumns.
            For index = 0 To dgReportData.ColumnCount - 1
                dgReportData.Columns(index).SortMode = DataGridViewColumnSortMode.Automatic
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try


    End Sub

    Private Sub dgReportData_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles dgReportData.CellPainting
        ' Custom painting is passed to MergeSelectedRow only when both the custom-compare and
        ' custom-view flags are set. Otherwise the grid paints normally.
        If (IsCustomCompare And IsCustomView) Then
            MergeSelectedRow(sender, 0, e)
        End If
    End Sub

    Private Sub dgReportData_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgReportData.MouseDown
        Try


            ' e.X and e.Y are relative to the grid, which is the control passed to Show, so the
            ' menu opens at the click point.
            If e.Button = Windows.Forms.MouseButtons.Right Then
                Dim position As New Point(e.X, e.Y)
                ContextMenubtn.Show(dgReportData, position)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' this function will activate the selected menu item in the context menu.
    ''' </summary>
    ''' <param name="strselectedItem"></param>
    ''' <remarks></remarks>
    Private Sub ActivateContextMenuSelectedItem(ByVal strselectedItem As String)
        ' The form is repainted before the wait cursor is set. The Finally block restores the
        ' arrow cursor even when an action throws.
        Me.Refresh()
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Try

            Dim objArkAnalyzer As ARKAnalyzer
            Dim targetFileName As String
            Dim ExportWindow As String
            ContextMenubtn.Close()

            ' Any string other than the three listed cases does nothing apart from closing the
            ' menu.
            Select Case strselectedItem

                Case "Comparison"
                    objArkAnalyzer = New ARKAnalyzer(Me.ParentForm, Nothing)

                Case "Export"
                    If IsCustomCompare And IsCustomView Then
                        targetFileName = String.Empty
                        targetFileName = Me.ExportWindowPath(True)
                        ' An empty path from ExportWindowPath skips the HTML export.
                        If targetFileName <> "" Then
                            Me.ExportInHtml(targetFileName, True, "")
                        End If
                    Else
                        ExportDataSource()
                    End If

                Case "Print"
                    If IsCustomCompare And IsCustomView Then
                        ExportWindow = String.Empty
                        PrintPreviewSource()
                    Else
                        PreviewDataSource()
                    End If

            End Select


        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        Finally
            Windows.Forms.Cursor.Current = Cursors.Arrow
        End Try

    End Sub


    Private Sub dgReportData_Sorted(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgReportData.Sorted
        ' Sorting changes which rows are adjacent, so on tab index 2 the pairwise cell comparison
        ' runs again on the new row order.
        If Me.tabFilters.SelectedIndex = 2 Then
            Me.HighlightModifiedValues()
        End If

        ' In custom-compare mode HighlightDifference is also rerun after each sort, whatever tab
        ' is selected.
        If IsCustomCompare Then
            Me.HighlightDifference()
        End If


    End Sub

End Class

' Filters, exports and side-by-side displays the results of a report comparison held in
' objReportSelectionInfo, whose ComparedDataset must already contain tables named "Added",
' "Deleted" and "Modified". ProcessToFilterDataset copies the rows of the table chosen by the
' selected tab in tabFilters into the matching table of objReportSelectionInfo.filterDataset.
' ExportAllChangesComparedRecords flattens the three change tables and SummaryDataTable into one
' table, separated by labelled header rows. CollectCompareAllResources builds a
' Properties/Reference/Compared table for each target folder and binds it to dgReportData. Each
' method logs any exception and returns normally instead of rethrowing it.
Imports ARK_Data_Management
Imports Pelvera.ReportAnalyzer
Imports Pelvera.Office.Application.Logging

Partial Public Class AnalyzerWindowfrm
    Inherits System.Windows.Forms.Form
    Implements IProcessingDialog
    Implements TrackFilterClass

#Region "Common constants/functions"

#End Region

#Region " Private Declarations "
#End Region

#Region " ProcessToFilterDataset "
    ''' <summary>
    ''' Rebuilds the filtered rows for the selected tab. It returns nothing, and it only copies rows
    ''' when GetTrackFilterQuery returns a non-Nothing query.
    ''' </summary>
    Public Sub ProcessToFilterDataset(ByVal selectedField As String, ByVal selectedOperator As String, ByVal userValueToFilter As String) Implements TrackFilterClass.ProcessToFilterDataset

        Dim drAddedRecord As DataRow = Nothing
        Dim drAddedRecords() As DataRow = Nothing

        Dim drDeletedRecords As DataRow = Nothing
        Dim drDeletedRecord() As DataRow = Nothing

        Dim drModifiedRecords As DataRow = Nothing
        Dim drModifiedRecord() As DataRow = Nothing

        Dim objColumns As DataColumn = Nothing

        Dim filterQuery As String = Nothing

        Try
            ' filterdataset is emptied before the query check, so it ends up empty even when no
            ' query comes back.
            filterdataset.Clear()
            filterQuery = GetTrackFilterQuery(selectedField, selectedOperator, userValueToFilter)
            If (filterQuery IsNot Nothing) = True Then
                filterdataset.Tables.Clear()
                ' The tab caption chooses the table, so the captions must match these literals
                ' exactly. A tab with any other caption leaves all three row arrays Nothing, and
                ' nothing is copied.
                If (tabFilters.SelectedTab.Text = "Added Records") = True Then
                    ' Rows are chosen with the query stored on objReportSelectionInfo for this
                    ' table. filterQuery itself is only kept in queryFilter at the end.
                    drAddedRecords = objReportSelectionInfo.ComparedDataset.Tables("Added").Select(objReportSelectionInfo.QueryToAddedRecords)
                ElseIf (tabFilters.SelectedTab.Text = "Deleted Records") = True Then
                    drDeletedRecord = objReportSelectionInfo.ComparedDataset.Tables("Deleted").Select(objReportSelectionInfo.queryToDeletedRecords)
                ElseIf (tabFilters.SelectedTab.Text = "Modified Records") = True Then
                    drModifiedRecord = objReportSelectionInfo.ComparedDataset.Tables("Modified").Select(objReportSelectionInfo.QueryToModifiedRecords)
                End If
                ' At most one of the three arrays is set, because only one tab branch ran above.
                If (drAddedRecords IsNot Nothing) = True Or (drDeletedRecord IsNot Nothing) = True Or (drModifiedRecord IsNot Nothing) = True Then
                    If (tabFilters.SelectedTab.Text = "Added Records") = True Then
                        ' Columns are synchronised only when the column counts differ. Each
                        ' missing column is added by name alone, so it becomes a string column
                        ' appended after the existing ones.
                        If (objReportSelectionInfo.filterDataset.Tables("Added").Columns.Count <> objReportSelectionInfo.ComparedDataset.Tables("Added").Columns.Count) = True Then
                            For Each objColumns In objReportSelectionInfo.ComparedDataset.Tables("Added").Columns
                                If Not (objReportSelectionInfo.filterDataset.Tables("Added").Columns.Contains(objColumns.ToString)) = True Then
                                    objReportSelectionInfo.filterDataset.Tables("Added").Columns.Add(objColumns.ToString)
                                End If
                            Next objColumns
                        End If
                        ' Old rows are cleared first, so each call replaces the previous filter
                        ' result instead of adding to it. ItemArray values are placed by column
                        ' position, not by name.
                        objReportSelectionInfo.filterDataset.Tables("Added").Rows.Clear()
                        For Each drAddedRecord In drAddedRecords
                            objReportSelectionInfo.filterDataset.Tables("Added").Rows.Add(drAddedRecord.ItemArray)
                        Next drAddedRecord
                    ElseIf (tabFilters.SelectedTab.Text = "Deleted Records") = True Then
                        If (objReportSelectionInfo.filterDataset.Tables("Deleted").Columns.Count <> objReportSelectionInfo.ComparedDataset.Tables("Deleted").Columns.Count) = True Then
                            For Each objColumns In objReportSelectionInfo.ComparedDataset.Tables("Deleted").Columns
                                If Not (objReportSelectionInfo.filterDataset.Tables("Deleted").Columns.Contains(objColumns.ToString)) = True Then
                                    objReportSelectionInfo.filterDataset.Tables("Deleted").Columns.Add(objColumns.ToString)
                                End If
                            Next objColumns
                        End If
                        objReportSelectionInfo.filterDataset.Tables("Deleted").Rows.Clear()
                        For Each drDeletedRecords In drDeletedRecord
                            objReportSelectionInfo.filterDataset.Tables("Deleted").Rows.Add(drDeletedRecords.ItemArray)
                        Next drDeletedRecords
                    ElseIf (tabFilters.SelectedTab.Text = "Modified Records") = True Then
                        If (objReportSelectionInfo.filterDataset.Tables("Modified").Columns.Count <> objReportSelectionInfo.ComparedDataset.Tables("Modified").Columns.Count) = True Then
                            For Each objColumns In objReportSelectionInfo.ComparedDataset.Tables("Modified").Columns
                                If Not (objReportSelectionInfo.filterDataset.Tables("Modified").Columns.Contains(objColumns.ToString)) = True Then
                                    objReportSelectionInfo.filterDataset.Tables("Modified").Columns.Add(objColumns.ToString)
                                End If
                            Next objColumns
                        End If
                        objReportSelectionInfo.filterDataset.Tables("Modified").Rows.Clear()
                        For Each drModifiedRecords In drModifiedRecord
                            objReportSelectionInfo.filterDataset.Tables("Modified").Rows.Add(drModifiedRecords.ItemArray)
                        Next drModifiedRecords
                    End If
                End If
            End If
            ' Stores Nothing when no query was produced. This line is skipped if an exception
            ' occurs earlier in the Try block.
            Me.queryFilter = filterQuery

        Catch ex As Exception
            ' The exception is logged with an "ARKAT-" prefix plus the type and method name, then
            ' swallowed. The filter table may be left cleared or partly filled.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        Finally
            drAddedRecord = Nothing
            drDeletedRecords = Nothing
            drModifiedRecords = Nothing
            drAddedRecords = Nothing
            drDeletedRecord = Nothing
            drModifiedRecord = Nothing
        End Try


    End Sub
#End Region

#Region " ExportAllChangesComparedRecords "
    ''' <summary>
    ''' Builds one flat table for export. It gets its columns from the first of Added, Deleted and
    ''' Modified that has any. Each non-empty section is preceded by a blank row, a label row and
    ''' another blank row, and the summary rows come last.
    ''' </summary>
    Private Function ExportAllChangesComparedRecords() As DataTable
        Dim dtExportInfo As DataTable = New DataTable()
        Dim drAddedRecord As DataRow = Nothing
        Dim drDeletedRecords As DataRow = Nothing
        Dim column_A As DataColumn = Nothing
        Dim column_B As DataColumn = Nothing
        Dim column_C As DataColumn = Nothing
        Dim drModifiedRecords As DataRow = Nothing
        Dim drSummaryRecords As DataRow = Nothing
        Dim ModifiedPosition As Integer = 0
        Dim deletedPosition As Integer = 0
        Dim SummaryPosition As Integer = 0
        Dim AddedCount As Integer = 0
        Dim DeletedCount As Integer = 0
        Dim ModifiedCount As Integer = 0
        ' The wait cursor is set before the Try block and reset to the arrow in Finally, so an
        ' exception still restores it.
        Cursor.Current = Cursors.WaitCursor
        Try
            ' When objReportSelectionInfo is Nothing or its dataset has no tables, the new empty
            ' table is returned.
            If (objReportSelectionInfo IsNot Nothing) AndAlso (objReportSelectionInfo.ComparedDataset.Tables.Count > 0) = True Then
                If (objReportSelectionInfo.ComparedDataset.Tables("Added").Rows.Count > 0 Or objReportSelectionInfo.ComparedDataset.Tables("Deleted").Rows.Count > 0 Or objReportSelectionInfo.ComparedDataset.Tables("Modified").Rows.Count > 0) = True Then
                    ' Only one table supplies the column names, and they are added as string
                    ' columns. Rows from the other tables are later placed by position or merged
                    ' by name against these columns.
                    If (objReportSelectionInfo.ComparedDataset.Tables("Added").Columns.Count > 0) = True Then
                        For Each column_A In objReportSelectionInfo.ComparedDataset.Tables("Added").Columns
                            dtExportInfo.Columns.Add(column_A.ToString)
                        Next column_A
                    ElseIf (objReportSelectionInfo.ComparedDataset.Tables("Deleted").Columns.Count > 0) = True Then
                        For Each column_B In objReportSelectionInfo.ComparedDataset.Tables("Deleted").Columns
                            dtExportInfo.Columns.Add(column_B.ToString)
                        Next column_B
                    ElseIf (objReportSelectionInfo.ComparedDataset.Tables("Modified").Columns.Count > 0) = True Then
                        For Each column_C In objReportSelectionInfo.ComparedDataset.Tables("Modified").Columns
                            dtExportInfo.Columns.Add(column_C.ToString)
                        Next column_C
                    End If
                    If (objReportSelectionInfo.ComparedDataset.Tables("Added").Rows.Count > 0) = True Then
                        ' A single-element string array fills only the first column, which
                        ' produces the section label rows. With no query the label is always
                        ' written; with a query it is written only if the query matches at least
                        ' one row.
                        If objReportSelectionInfo.QueryToAddedRecords Is Nothing Or objReportSelectionInfo.QueryToAddedRecords = "" Then
                            dtExportInfo.Rows.Add(New String() {""})
                            dtExportInfo.Rows.Add(New String() {"ADDED RECORDS"})
                            dtExportInfo.Rows.Add(New String() {""})
                        Else
                            ' Select is run here just to count matches, then run again below to
                            ' copy them.
                            For Each drAddedRecord In objReportSelectionInfo.ComparedDataset.Tables("Added").Select(objReportSelectionInfo.QueryToAddedRecords)
                                AddedCount = AddedCount + 1
                            Next drAddedRecord
                            If (AddedCount >= 1) = True Then
                                dtExportInfo.Rows.Add(New String() {""})
                                dtExportInfo.Rows.Add(New String() {"ADDED RECORDS"})
                                dtExportInfo.Rows.Add(New String() {""})
                            End If

                        End If
                        ' With no query the whole table is merged. Merge aligns values by column
                        ' name and adds any columns the export table lacks. With a query, matched
                        ' rows are added by position from ItemArray.
                        If (objReportSelectionInfo.QueryToAddedRecords Is Nothing Or objReportSelectionInfo.QueryToAddedRecords = "") = True Then
                            dtExportInfo.Merge(objReportSelectionInfo.ComparedDataset.Tables("Added"))
                        Else
                            For Each drAddedRecord In objReportSelectionInfo.ComparedDataset.Tables("Added").Select(objReportSelectionInfo.QueryToAddedRecords)
                                dtExportInfo.Rows.Add(drAddedRecord.ItemArray)
                            Next drAddedRecord
                        End If
                    End If
                    If (objReportSelectionInfo.ComparedDataset.Tables("Deleted").Rows.Count > 0) = True Then
                        If objReportSelectionInfo.queryToDeletedRecords Is Nothing Or objReportSelectionInfo.queryToDeletedRecords = "" Then
                            dtExportInfo.Rows.Add(New String() {""})
                            dtExportInfo.Rows.Add(New String() {"DELETED RECORDS"})
                            dtExportInfo.Rows.Add(New String() {""})
                        Else
                            For Each drDeletedRecords In objReportSelectionInfo.ComparedDataset.Tables("Deleted").Select(objReportSelectionInfo.queryToDeletedRecords)
                                DeletedCount = DeletedCount + 1
                            Next drDeletedRecords
                            If (DeletedCount >= 1) = True Then
                                dtExportInfo.Rows.Add(New String() {""})
                                dtExportInfo.Rows.Add(New String() {"DELETED RECORDS"})
                                dtExportInfo.Rows.Add(New String() {""})
                            End If
                        End If
                        If (objReportSelectionInfo.queryToDeletedRecords Is Nothing Or objReportSelectionInfo.queryToDeletedRecords = "") = True Then
                            ' Holds the index of the last row written before the deleted data,
                            ' which is the final blank header row when a header was added.
                            deletedPosition = dtExportInfo.Rows.Count() - 1
                            dtExportInfo.Merge(objReportSelectionInfo.ComparedDataset.Tables("Deleted"))
                        Else
                            deletedPosition = dtExportInfo.Rows.Count() - 1
                            For Each drDeletedRecords In objReportSelectionInfo.ComparedDataset.Tables("Deleted").Select(objReportSelectionInfo.queryToDeletedRecords)
                                dtExportInfo.Rows.Add(drDeletedRecords.ItemArray)
                            Next drDeletedRecords
                        End If
                    End If
                    If (objReportSelectionInfo.ComparedDataset.Tables("Modified").Rows.Count > 0) = True Then
                        If objReportSelectionInfo.QueryToModifiedRecords Is Nothing Or objReportSelectionInfo.QueryToModifiedRecords = "" Then
                            dtExportInfo.Rows.Add(New String() {""})
                            dtExportInfo.Rows.Add(New String() {"MODIFIED RECORDS"})
                            dtExportInfo.Rows.Add(New String() {""})
                        Else
                            For Each drModifiedRecords In objReportSelectionInfo.ComparedDataset.Tables("Modified").Select(objReportSelectionInfo.QueryToModifiedRecords)
                                ModifiedCount = ModifiedCount + 1
                            Next drModifiedRecords
                            If (ModifiedCount >= 1) = True Then
                                dtExportInfo.Rows.Add(New String() {""})
                                dtExportInfo.Rows.Add(New String() {"MODIFIED RECORDS"})
                                dtExportInfo.Rows.Add(New String() {""})
                            End If
                        End If
                        If (objReportSelectionInfo.QueryToModifiedRecords Is Nothing Or objReportSelectionInfo.QueryToModifiedRecords = "") = True Then
                            ' Example: Added has 2 rows and no query, and Deleted is empty. That
                            ' writes 3 header rows and 2 data rows, then 3 more header rows. The
                            ' row count is 8, so ModifiedPosition is 7 and the first modified row
                            ' lands at index 8.
                            ModifiedPosition = dtExportInfo.Rows.Count() - 1
                            dtExportInfo.Merge(objReportSelectionInfo.ComparedDataset.Tables("Modified"))
                        Else
                            ModifiedPosition = dtExportInfo.Rows.Count() - 1
                            For Each drModifiedRecords In objReportSelectionInfo.ComparedDataset.Tables("Modified").Select(objReportSelectionInfo.QueryToModifiedRecords)
                                dtExportInfo.Rows.Add(drModifiedRecords.ItemArray)
                            Next drModifiedRecords
                        End If
                    End If
                    ' Summary rows are appended by position under their own header, after every
                    ' change section.
                    If (objReportSelectionInfo.SummaryDataTable.Rows.Count() > 0) = True Then
                        dtExportInfo.Rows.Add(New String() {""})
                        dtExportInfo.Rows.Add(New String() {"SUMMARY"})
                        dtExportInfo.Rows.Add(New String() {""})
                        SummaryPosition = dtExportInfo.Rows.Count() - 1
                        For Each drSummaryRecords In objReportSelectionInfo.SummaryDataTable.Rows
                            dtExportInfo.Rows.Add(drSummaryRecords.ItemArray)
                        Next drSummaryRecords
                    End If
                Else
                    ' When none of the three tables has rows, the summary table object itself is
                    ' returned instead of a new table.
                    dtExportInfo = objReportSelectionInfo.SummaryDataTable
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        Finally
            Cursor.Current = Cursors.Arrow
        End Try
        ' After a logged exception, the rows built up to that point are still returned.
        Return dtExportInfo
    End Function
#End Region

#Region " CollectCompareAllResources "
    ''' <summary>
    ''' get the comparison result of all the resources from the reports selected and put it in a table and Populate the output result in the grid
    ''' </summary>
    ''' <param name="resultinfo">
    ''' resultinfo consist of the information about the report selections
    ''' </param>
    Private Sub CollectCompareAllResources(Optional ByVal resultinfo As Object = Nothing)
        Dim TargetFolder As String
        Dim objColumn As DataColumn

        Dim DTCollection As DataTable = New DataTable()
        Dim columnList As List(Of String) = New List(Of String)

        ' The grid is unbound and reformatted before the Try block, so it shows empty even if
        ' building the table fails.
        Cursor.Current = Cursors.WaitCursor
        dgReportData.DataSource = Nothing
        dgReportData.Refresh()
        SetGridProperties()
        Try

            ' resultinfo is typed Object, so every member access on it below is late-bound. When
            ' no argument is passed it falls back to objReportSelectionInfo.
            If resultinfo Is Nothing Then
                resultinfo = objReportSelectionInfo
            End If


            ' The grid table always has these three columns, named "Properties", "Reference
            ' <resource>" and "Compared <resource>", where the resource text comes from
            ' SetComparedResource.
            If Not DTCollection.Columns.Contains("Properties") Then
                DTCollection.Columns.Add("Properties")
            End If

            If Not DTCollection.Columns.Contains("Reference" & Space(1) & SetComparedResource) Then
                DTCollection.Columns.Add("Reference" & Space(1) & SetComparedResource)
            End If
            If Not DTCollection.Columns.Contains("Compared" & Space(1) & SetComparedResource) Then
                DTCollection.Columns.Add("Compared" & Space(1) & SetComparedResource)
            End If

            ' AndAlso stops ComparedDataset from being read when resultinfo is Nothing. Only a
            ' non-empty Modified table produces rows; otherwise the grid shows just the three
            ' empty columns.
            If (resultinfo IsNot Nothing) AndAlso (resultinfo.ComparedDataset.Tables.Count > 0) Then
                If resultinfo.ComparedDataset.Tables("Modified").Rows.Count > 0 Then
                    If resultinfo.ComparedDataset.Tables("Modified").Columns.Count > 0 Then
                        For Each objColumn In resultinfo.ComparedDataset.Tables("Modified").Columns
                            ' The compared-property list excludes the column "Compared Folder
                            ' Name" and the column named by _FOLDER_NAME_COLUMN_ALIAS, and each
                            ' name is listed only once.
                            If (Not columnList.Contains(objColumn.ToString())) And (objColumn.ToString() <> "Compared Folder Name") And (objColumn.ToString <> _FOLDER_NAME_COLUMN_ALIAS) Then
                                columnList.Add(objColumn.ToString())
                            End If
                        Next
                        ' Each target folder gets a heading row followed by its own block of
                        ' paired rows.
                        For Each TargetFolder In resultinfo.GetTargetFolder
                            ' The heading goes in the first column. For a folder path ending in
                            ' "Run2", GetFileName gives "Run2", so the cell reads "Comparison
                            ' Details of: Run2".
                            DTCollection.Rows.Add("Comparison Details of:" & Space(1) & IO.Path.GetFileName(TargetFolder))

                            Dim dtCurrentFolderData As DataTable = New DataTable()
                            If Not dtCurrentFolderData.Columns.Contains("Properties") Then
                                dtCurrentFolderData.Columns.Add("Properties")
                            End If
                            If Not dtCurrentFolderData.Columns.Contains("Reference" & Space(1) & SetComparedResource) Then
                                dtCurrentFolderData.Columns.Add("Reference" & Space(1) & SetComparedResource)
                            End If
                            If Not dtCurrentFolderData.Columns.Contains("Compared" & Space(1) & SetComparedResource) Then
                                dtCurrentFolderData.Columns.Add("Compared" & Space(1) & SetComparedResource)
                            End If

                            ' dtCurrentFolderData is handed to GetRowInPairs with the folder's
                            ' last path segment and the filtered column list. Its row count is
                            ' checked afterwards.
                            GetRowInPairs(resultinfo, IO.Path.GetFileName(TargetFolder), columnList, dtCurrentFolderData)

                            ' A blank row keeps a visible gap under the heading when the folder
                            ' produced no rows.
                            If dtCurrentFolderData.Rows.Count() = 0 Then
                                DTCollection.Rows.Add("")
                            End If
                            ' Both tables have the same three column names, so Merge appends the
                            ' folder's rows under the heading.
                            DTCollection.Merge(dtCurrentFolderData)
                        Next

                    End If
                End If
            End If

            ' Grid settings are applied again after binding, because the formatting and highlight
            ' calls need the bound rows and columns.
            dgReportData.DataSource = DTCollection
            dgReportData.ScrollBars = ScrollBars.Both
            SetGridProperties()
            DisableSorting()
            HighlightDifference()
            ' This prefix must match the heading text written for each folder above, or the
            ' heading rows are not highlighted.
            HighlightResourceName("Comparison Details of:")
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        Finally
            ' The cursor is reset to Default here, which differs from the Arrow used by the export
            ' method.
            Cursor.Current = Cursors.Default
        End Try

    End Sub
#End Region
End Class

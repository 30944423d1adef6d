' Builds one flat DataTable for export. It stacks the added, deleted and modified records of a
' comparison result under text header rows and ends with a summary block. The comparison result
' comes from the optional argument or, when none is given, from objreportSelectionInfo, but the
' filter query for each type is always read from objreportSelectionInfo. The line counts of the
' report's CSV file in each target folder are summed into _targetRecordCount before
' GetExportSummaryTabValues is called to produce the summary rows. The partial class also declares
' the three ARK_Data_Management interfaces that ARKAnalyzer implements.
Imports System.Data
Imports System.Data.OleDb
Imports System.IO
Imports System.Data.SqlClient
Imports System.Reflection
Imports Pelvera.Office.Application.Logging
Imports Win32 = Pelvera.ReportAnalyzer.MultiformatAnalyzer.UI.Win32

Partial Public Class ARKAnalyzer
    Implements ARK_Data_Management.TrackFilterClass
    Implements ARK_Data_Management.IProcessingDialog
    Implements ARK_Data_Management.DirectComparison

#Region " Variables "

#End Region

#Region "Function Collect All Compared Records"
    ''' <summary>
    ''' Function to generate the datatable of all compared record
    ''' </summary>
    ''' <returns>Datatable of all compared record</returns>
    ''' <remarks></remarks>
    Private Function CollectAllChangesComparedRecords(Optional ByVal resultInfo As Object = Nothing) As DataTable
        ' resultInfo is declared as Object, so each member access on it is resolved at run time; a
        ' missing member raises an exception that falls into the Catch below.
        Cursor.Current = Cursors.WaitCursor
        Dim Recordscount As Integer = 0
        Dim added_Records_Count As Long = 0
        Dim deleted_Records_Count As Long = 0
        Dim modified_Records_Count As Long = 0
        Dim count_changes_records As Integer = 0
        Dim nextModifiedRecords As Integer = 0
        Dim compared_Records_Table As New DataTable
        Dim export_Summary_Tab As New DataTable
        Try
            ' A Nothing argument falls back to the comparison result already held by the form.
            If resultInfo Is Nothing Then
                resultInfo = objreportSelectionInfo
            End If
            If resultInfo IsNot Nothing AndAlso resultInfo.ComparedDataset.Tables.Count > 0 Then
                If resultInfo.ComparedDataset.Tables(_ADDED_TYPE).Rows.Count > 0 Or resultInfo.ComparedDataset.Tables(_DELETED_TYPE).Rows.Count > 0 Or resultInfo.ComparedDataset.Tables(_MODIFIED_TYPE).Rows.Count > 0 Then
                    ' Columns are copied by name from the first of the three tables that has any
                    ' columns. Later Rows.Add(row.ItemArray) calls fill cells by position, so the
                    ' other tables are taken to share that column order.
                    If resultInfo.ComparedDataset.Tables(_ADDED_TYPE).Columns.Count > 0 Then
                        For Each value As DataColumn In resultInfo.ComparedDataset.Tables(_ADDED_TYPE).Columns
                            compared_Records_Table.Columns.Add(value.ToString)
                        Next
                    ElseIf resultInfo.ComparedDataset.Tables(_DELETED_TYPE).Columns.Count > 0 Then
                        For Each value As DataColumn In resultInfo.ComparedDataset.Tables(_DELETED_TYPE).Columns
                            compared_Records_Table.Columns.Add(value.ToString)
                        Next
                    ElseIf resultInfo.ComparedDataset.Tables(_MODIFIED_TYPE).Columns.Count > 0 Then
                        For Each value As DataColumn In resultInfo.ComparedDataset.Tables(_MODIFIED_TYPE).Columns
                            compared_Records_Table.Columns.Add(value.ToString)
                        Next
                    End If
                    If resultInfo.ComparedDataset.Tables(_ADDED_TYPE).Rows.Count > 0 Then
                        ' Each section is a blank row, a header text and another blank row.
                        ' Rows.Add with a single value fills only the first column and leaves the
                        ' rest empty, so with five columns the header row is "ADDED RECORDS"
                        ' followed by four empty cells.
                        compared_Records_Table.Rows.Add("")
                        compared_Records_Table.Rows.Add(
                        "ADDED RECORDS")
                        compared_Records_Table.Rows.Add("")
                        ' File names are shortened only when no filter query is set. With a
                        ' filter, rows are copied as they are and counted for the summary.
                        If objreportSelectionInfo.QueryToAddedRecords Is Nothing Or objreportSelectionInfo.QueryToAddedRecords = "" Then
                            For Each row As DataRow In resultInfo.Compareddataset.Tables(_ADDED_TYPE).rows

                                added_Records_Count = added_Records_Count + 1

                                ' Column 0 is read as the full path, and only its file name is
                                ' written back into the _FILE_PATH_COLUMN_ALIAS column of the
                                ' source row. The source dataset therefore keeps the shortened
                                ' name after this call; for example, C:\Reports\Out\r1.csv becomes
                                ' r1.csv.
                                Dim addedFilename As String = row.Item(0)
                                row.Item(_FILE_PATH_COLUMN_ALIAS) = Path.GetFileName(addedFilename) ' Updating seleted files
                            Next
                            ' Merge appends the source rows, matching the columns by name, so in
                            ' this path every source row is counted and copied.
                            compared_Records_Table.Merge(resultInfo.ComparedDataset.Tables(_ADDED_TYPE))
                        Else
                            ' The query is a DataTable.Select filter expression. Only matching
                            ' rows are copied and counted, and their path column is left as
                            ' stored.
                            For Each row As DataRow In resultInfo.compareddataset.tables(_ADDED_TYPE).select(objreportSelectionInfo.QueryToAddedRecords)
                                compared_Records_Table.Rows.Add(row.ItemArray)
                                added_Records_Count += 1
                            Next
                        End If
                    End If
                    If resultInfo.ComparedDataset.Tables(_DELETED_TYPE).Rows.Count > 0 Then
                        compared_Records_Table.Rows.Add("")
                        compared_Records_Table.Rows.Add(
                        "DELETED RECORDS")
                        compared_Records_Table.Rows.Add("")
                        ' Uses the same two paths as the added records, with queryToDeletedRecords
                        ' as the filter.
                        If objreportSelectionInfo.queryToDeletedRecords Is Nothing Or objreportSelectionInfo.queryToDeletedRecords = "" Then
                            For Each row As DataRow In resultInfo.Compareddataset.Tables(_DELETED_TYPE).rows
                                deleted_Records_Count = deleted_Records_Count + 1
                                Dim addedFilename As String = row.Item(0)
                                row.Item(_FILE_PATH_COLUMN_ALIAS) = Path.GetFileName(addedFilename)  ' Updating seleted files
                            Next
                            count_changes_records = compared_Records_Table.Rows.Count - 1
                            compared_Records_Table.Merge(resultInfo.ComparedDataset.Tables(_DELETED_TYPE))
                        Else
                            count_changes_records = compared_Records_Table.Rows.Count - 1
                            For Each row As DataRow In resultInfo.compareddataset.tables(_DELETED_TYPE).select(objreportSelectionInfo.queryToDeletedRecords)
                                compared_Records_Table.Rows.Add(row.ItemArray)
                                deleted_Records_Count += 1
                            Next
                        End If
                    End If
                    If resultInfo.ComparedDataset.Tables(_MODIFIED_TYPE).Rows.Count > 0 Then
                        compared_Records_Table.Rows.Add("")
                        compared_Records_Table.Rows.Add(
                        "MODIFIED RECORDS")
                        compared_Records_Table.Rows.Add("")
                        ' Uses the same two paths again, with QueryToModifiedRecords as the
                        ' filter.
                        If objreportSelectionInfo.QueryToModifiedRecords Is Nothing Or objreportSelectionInfo.QueryToModifiedRecords = "" Then
                            For Each row As DataRow In resultInfo.Compareddataset.Tables(_MODIFIED_TYPE).rows
                                modified_Records_Count += 1
                                Dim addedFilename As String = row.Item(0)
                                row.Item(_FILE_PATH_COLUMN_ALIAS) = Path.GetFileName(addedFilename) ' Updating seleted files
                            Next
                            nextModifiedRecords = compared_Records_Table.Rows.Count - 1
                            compared_Records_Table.Merge(resultInfo.ComparedDataset.Tables(_MODIFIED_TYPE))
                        Else
                            nextModifiedRecords = compared_Records_Table.Rows.Count - 1
                            For Each row As DataRow In resultInfo.compareddataset.tables(_MODIFIED_TYPE).select(objreportSelectionInfo.QueryToModifiedRecords)
                                compared_Records_Table.Rows.Add(row.ItemArray)
                                modified_Records_Count += 1
                            Next
                        End If
                    End If

                    Dim targetFolderRecordCount As New DataTable
                    Dim totalLines As Long = 0

                    ' Each target folder contributes the line count of a file named after
                    ' AbsoluteReport. For example, folders D:\A and D:\B with report Sales read
                    ' D:\A\Sales.csv and D:\B\Sales.csv and add both counts.
                    For Each targetFolder As String In objreportSelectionInfo.GetTargetFolder
                        totalLines += GetTotalLinesOfRecordsProcessedForCOmpareall(targetFolder & "\" & resultInfo.AbsoluteReport & ".csv")
                    Next

                    ' The total is stored in the field before the summary table is requested.
                    _targetRecordCount = 0
                    _targetRecordCount = totalLines

                    ' The counts passed here are the rows actually placed in the table, so when a
                    ' filter is set they are matched rows, not source totals.
                    targetFolderRecordCount = GetExportSummaryTabValues(added_Records_Count, deleted_Records_Count, modified_Records_Count)
                    ' The summary block is appended only when GetExportSummaryTabValues returns
                    ' rows, and its cells are copied by position into the leading columns.
                    If targetFolderRecordCount.Rows.Count > 0 Then
                        compared_Records_Table.Rows.Add("")
                        compared_Records_Table.Rows.Add("SUMMARY")
                        compared_Records_Table.Rows.Add("")
                        Recordscount = compared_Records_Table.Rows.Count - 1

                        For Each row As DataRow In targetFolderRecordCount.Rows
                            compared_Records_Table.Rows.Add(row.ItemArray)

                        Next
                    End If
                Else
                    ' When all three change tables are empty, the same line total is computed. The
                    ' returned table is then only the summary, built with all three counts at zero
                    ' and with no section headers.
                    Dim totalLines As Long = 0

                    For Each targetFolder As String In objreportSelectionInfo.GetTargetFolder
                        totalLines += GetTotalLinesOfRecordsProcessedForCOmpareall(targetFolder & "\" & resultInfo.AbsoluteReport & ".csv")
                    Next

                    _targetRecordCount = 0
                    _targetRecordCount = totalLines

                    compared_Records_Table = GetExportSummaryTabValues(added_Records_Count, deleted_Records_Count, modified_Records_Count)

                End If

            End If
        Catch ex As Exception
            ' Logs the class full name, the method name and the error number and description. The
            ' table built up to the failure is still returned.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, Err.Description)
        Finally
            ' Restores the arrow cursor and passes zero to LockWindowUpdate on every exit path,
            ' including when the early checks skip all work.
            Cursor.Current = Cursors.Arrow
            Win32.LockWindowUpdate(0)
        End Try
        ' If resultInfo is Nothing or its dataset has no tables, an empty DataTable with no
        ' columns is returned.
        Return compared_Records_Table
    End Function
#End Region

End Class

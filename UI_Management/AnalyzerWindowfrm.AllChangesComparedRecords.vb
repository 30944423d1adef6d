' Builds the combined "all changes" view of a comparison. Rows from the Added, Deleted and
' Modified tables of the compared dataset are stacked into one table, each section under a
' one-cell marker row, and a SUMMARY section copied from the summary table follows them. When a
' filter query is set, each section takes only the rows that match it; otherwise whole tables are
' merged. The result is bound to dgReportData and copied into the "Show All Changes" table of
' objReportSelectionInfo. The marker rows are then given the column-header style so they read as
' section titles.
Imports ARK_Data_Management
Imports ARKReportAnalyzer
Imports System.Windows.Forms
Imports ARKAnalyzerLib
Imports System.IO
Imports System.Data
Imports System.Data.OleDb
Imports System.Reflection
Imports Pelvera.Office.Application.Logging


Partial Public Class AnalyzerWindowfrm
    Inherits System.Windows.Forms.Form
    Implements ARK_Data_Management.TrackFilterClass
    Implements ARK_Data_Management.IProcessingDialog

#Region "Method To Collect CollectAllChangesComparedRecords"
    ''' <summary>
    ''' resultInfo is late-bound and falls back to objReportSelectionInfo when omitted. The function
    ''' returns True only when that object has a non-empty table collection and no exception occurs;
    ''' otherwise it returns the default False, and any exception is logged.
    ''' </summary>
    Public Function CollectAllChangesComparedRecords(Optional ByVal resultInfo As Object = Nothing) As Boolean
        Cursor.Current = Cursors.WaitCursor
        Dim summarytable As New DataTable

        ' index, modificationstartindex and summaryrow hold the grid positions of the DELETED,
        ' MODIFIED and SUMMARY marker rows. A value of zero means either no marker or a marker at
        ' row 0, and row 0 is styled separately further down.
        Dim index As Integer = 0
        index = 0


        Dim modificationstartindex As Integer = 0
        Dim summaryrow As Integer = 0

        ' Set only when a filtered branch copies at least one row, and it decides which set of
        ' counters is passed to GetSummaryTabValues.
        Dim exist As Boolean = False
        ' addedrecord, deletedrecord and modifiedrecord count filtered rows, while the *count
        ' variables below count rows from unfiltered sections.
        Dim addedrecord As Integer
        Dim deletedrecord As Integer


        Dim modifiedrecord As Integer

        addedrecord = 0
        deletedrecord = 0
        modifiedrecord = 0

        Dim addedrecordcount As Integer = 0
        Dim deletedrecordcount As Integer = 0
        Dim modifiedrecordcount As Integer = 0

        Try
            If resultInfo Is Nothing Then resultInfo = objReportSelectionInfo
            If resultInfo IsNot Nothing AndAlso resultInfo.ComparedDataset.Tables.Count > 0 Then
                ' Tables are looked up by name, and DataTableCollection returns Nothing for an
                ' unknown name. A missing table therefore raises a NullReferenceException, which
                ' the Catch block logs, and the function returns False.
                If resultInfo.ComparedDataset.Tables("Added").Rows.Count > 0 _
                    Or resultInfo.ComparedDataset.Tables("Deleted").Rows.Count > 0 _
                    Or resultInfo.ComparedDataset.Tables("Modified").Rows.Count > 0 Then

                    ' The schema comes from the first of the three tables that has columns.
                    ' Because Columns.Add is given only a name, every column in summarytable is a
                    ' String column.
                    If resultInfo.ComparedDataset.Tables("Added").Columns.Count > 0 Then
                        For Each column As DataColumn In resultInfo.ComparedDataset.Tables("Added").Columns
                            summarytable.Columns.Add(column.ToString)
                        Next
                    ElseIf resultInfo.ComparedDataset.Tables("Deleted").Columns.Count > 0 Then
                        For Each column As DataColumn In resultInfo.ComparedDataset.Tables("Deleted").Columns
                            summarytable.Columns.Add(column.ToString)
                        Next
                    ElseIf resultInfo.ComparedDataset.Tables("Modified").Columns.Count > 0 Then
                        For Each column As DataColumn In resultInfo.ComparedDataset.Tables("Modified").Columns
                            summarytable.Columns.Add(column.ToString)
                        Next
                    End If
                    ' The unfiltered path runs only when no query is set.
                    If resultInfo.ComparedDataset.Tables("Added").Rows.Count > 0 AndAlso resultInfo.querytoAddedRecords Is Nothing Then
                        For Each row As DataRow In resultInfo.ComparedDataset.Tables("Added").Rows
                            addedrecordcount = addedrecordcount + 1
                            Dim strFolderPath As String = row(0)
                            ' This rewrites the source row itself, so ComparedDataset also
                            ' changes. For example, a first cell of "D:\Reports\Batch7" stores
                            ' "Batch7".
                            row("Compared Folder Name") = Path.GetFileName(strFolderPath)
                        Next
                        ' A one-element array fills only the first column and leaves the others
                        ' DBNull. Because summarytable is still empty here, this marker lands on
                        ' row 0.
                        summarytable.Rows.Add(New String() {"ADDED RECORDS"})
                        summarytable.Merge(resultInfo.ComparedDataset.Tables("Added"))
                    ElseIf resultInfo.filterdataset.tables.contains("Added") AndAlso resultInfo.filterdataset.Tables("Added").rows.count Then
                        summarytable.Rows.Add(New String() {"ADDED RECORDS"})
                        For Each tcodeRow As DataRow In resultInfo.ComparedDataset.Tables("Added").Select(resultInfo.QueryToAddedRecords)
                            addedrecord = addedrecord + 1
                            exist = True
                            Dim strFolderPath As Object = tcodeRow(0)
                            tcodeRow("Compared Folder Name") = Path.GetFileName(strFolderPath)
                            ' ItemArray copies values by position, so the source column order must
                            ' match summarytable.
                            summarytable.Rows.Add(tcodeRow.ItemArray)
                        Next
                    End If
                    If resultInfo.ComparedDataset.Tables("Deleted").Rows.Count > 0 AndAlso resultInfo.querytoAddedRecords Is Nothing Then
                        For Each row As DataRow In resultInfo.ComparedDataset.Tables("Deleted").Rows
                            deletedrecordcount = deletedrecordcount + 1
                            Dim strFolderPath As String = row(0)
                            row("Compared Folder Name") = Path.GetFileName(strFolderPath)
                        Next

                        summarytable.Rows.Add(New String() {"DELETED RECORDS"})
                        ' For example, if the marker sits at row 0 and two added rows sit at rows
                        ' 1 and 2, this marker goes to row 3 and index becomes 3.
                        index = summarytable.Rows.Count - 1
                        summarytable.Merge(resultInfo.ComparedDataset.Tables("Deleted"))
                    ElseIf resultInfo.filterdataset.Tables.contains("Deleted") AndAlso resultInfo.filterDataset.tables("Deleted").rows.count > 0 Then
                        summarytable.Rows.Add(New String() {"DELETED RECORDS"})
                        index = summarytable.Rows.Count - 1
                        ' Deleted rows are selected with the same QueryToAddedRecords expression
                        ' as the added rows.
                        For Each tcodeRow As DataRow In resultInfo.compareddataset.tables("Deleted").select(resultInfo.QueryToAddedRecords)
                            deletedrecord = deletedrecord + 1
                            exist = True
                            Dim strFolderPath As String = tcodeRow(0)
                            tcodeRow("Compared Folder Name") = Path.GetFileName(strFolderPath)
                            summarytable.Rows.Add(tcodeRow.ItemArray)
                        Next
                    End If
                    If resultInfo.ComparedDataset.Tables("Modified").Rows.Count > 0 AndAlso resultInfo.querytoAddedRecords Is Nothing Then
                        For Each row As DataRow In resultInfo.ComparedDataset.Tables("Modified").Rows
                            modifiedrecordcount = modifiedrecordcount + 1
                            Dim strFolderPath As String = String.Empty
                            Dim strNewFolderName As String = row(0)
                            row("Compared Folder Name") = Path.GetFileName(strNewFolderName)
                        Next
                        summarytable.Rows.Add(New String() {"MODIFIED RECORDS"})
                        ' Recorded before the merge so it points at the marker row, not at the
                        ' first modified record.
                        modificationstartindex = summarytable.Rows.Count - 1
                        summarytable.Merge(resultInfo.ComparedDataset.Tables("Modified"))
                    ElseIf resultInfo.filterdataset.tables.contains("Modified") AndAlso resultInfo.filterDataset.tables("Modified").rows.count > 0 Then
                        summarytable.Rows.Add(New String() {"MODIFIED RECORDS"})
                        modificationstartindex = summarytable.Rows.Count - 1
                        For Each tcodeRow As DataRow In resultInfo.compareddataset.tables("Modified").select(resultInfo.QueryToAddedRecords)
                            modifiedrecord = modifiedrecord + 1
                            exist = True

                            Dim strFolderPath As String = String.Empty
                            Dim strNewFolderName As String = tcodeRow(0)
                            tcodeRow("Compared Folder Name") = Path.GetFileName(strNewFolderName)
                            summarytable.Rows.Add(tcodeRow.ItemArray)
                        Next
                    End If

                    ' If a filter ran but matched nothing, exist stays False and the unfiltered
                    ' counters are passed instead, which are still zero on that path.
                    If exist = True Then
                        GetSummaryTabValues(addedrecord, deletedrecord, modifiedrecord)
                    Else
                        GetSummaryTabValues(addedrecordcount, deletedrecordcount, modifiedrecordcount)
                    End If
                    'added for column additions issue
                    If resultInfo.SummaryDataTable.Rows.Count > 0 Then
                        ' The summary rows are appended after all three sections, so this marker
                        ' is always the last header row.
                        summarytable.Rows.Add(New String() {"SUMMARY"})
                        summaryrow = summarytable.Rows.Count - 1
                        For Each dr As DataRow In resultInfo.SummaryDataTable.Rows
                            summarytable.Rows.Add(dr.ItemArray)
                        Next
                    End If
                Else
                    ' With no changes in any of the three tables, the grid shows only the summary
                    ' table.
                    summarytable = resultInfo.SummaryDataTable
                End If
                If Not summarytable Is Nothing Then
                    ' The combined table is bound only when some marker sits past row 0. For
                    ' example, a single section with no summary rows leaves all three indexes at
                    ' zero, and the selection's SummaryDataTable is shown instead.
                    If modificationstartindex > 0 Or index > 0 Or summaryrow > 0 Then
                        dgReportData.DataSource = summarytable
                    Else
                        Dim dtsummary As New DataTable
                        dtsummary.Columns.Add("Summary Report")
                        dtsummary.Columns.Add("values")
                        GetSummaryTabValues(addedrecord, deletedrecord, modifiedrecord)
                        dgReportData.DataSource = objReportSelectionInfo.SummaryDataTable
                    End If
                    ' The table is created on first use. Later calls replace its rows.
                    If Not objReportSelectionInfo.ComparedDataset.Tables.Contains("Show All Changes") Then
                        objReportSelectionInfo.ComparedDataset.Tables.Add("Show All Changes")
                    End If
                    ' Rows.Clear keeps the columns, and Merge adds any columns of summarytable
                    ' that the target lacks, so the first merge into the new empty table copies
                    ' its whole schema.
                    objReportSelectionInfo.ComparedDataset.Tables("Show All Changes").Rows.Clear()
                    objReportSelectionInfo.ComparedDataset.Tables("Show All Changes").Merge(summarytable)
                    If Not dgReportData.Columns Is Nothing Then
                        If exist = True Then
                            FilterStatusIndicator()
                        End If
                        For Each item In dgReportData.Columns
                            ' Sorting is switched off so a header click cannot reorder rows and
                            ' pull marker rows away from their sections.
                            dgReportData.Columns.Item(item.name).SortMode = DataGridViewColumnSortMode.NotSortable
                        Next
                        ' Row 0 holds whichever marker was written first. The column-count check
                        ' skips grids with two or fewer columns.
                        If dgReportData.Rows.Count > 0 AndAlso dgReportData.Columns.Count > 2 Then
                            For cnt As Integer = 0 To dgReportData.ColumnCount - 1
                                dgReportData.Rows(0).Cells(cnt).Style = dgReportData.ColumnHeadersDefaultCellStyle
                            Next
                        End If
                        If modificationstartindex > 0 Then
                            For cnt As Integer = 0 To dgReportData.ColumnCount - 1
                                dgReportData.Rows(modificationstartindex).Cells(cnt).Style = dgReportData.ColumnHeadersDefaultCellStyle
                            Next
                        End If
                        If index > 0 Then
                            For cnt As Integer = 0 To dgReportData.ColumnCount - 1
                                dgReportData.Rows(index).Cells(cnt).Style = dgReportData.ColumnHeadersDefaultCellStyle
                            Next
                        End If
                        If summaryrow > 0 Then
                            For cnt As Integer = 0 To dgReportData.ColumnCount - 1
                                dgReportData.Rows(summaryrow).Cells(cnt).Style = dgReportData.ColumnHeadersDefaultCellStyle
                            Next
                        End If
                    End If
                End If
                CollectAllChangesComparedRecords = True
            End If
        Catch ex As Exception
            ' The log source is "ARKAT-" followed by the full name of the declaring type.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & MethodBase.GetCurrentMethod.ReflectedType.FullName, MethodBase.GetCurrentMethod.Name, Err.Number, ex.Message)
        Finally
            ' This runs on every path, including after a failure. Cursor.Current is restored and
            ' LockWindowUpdate is called with 0, which releases any window update lock.
            summarytable.Dispose()
            summarytable = Nothing
            resultInfo = Nothing
            Cursor.Current = Cursors.Arrow
            Win32.LockWindowUpdate(0)
        End Try
    End Function
#End Region

End Class

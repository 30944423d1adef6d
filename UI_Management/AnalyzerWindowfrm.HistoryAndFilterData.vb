' Builds the change-history views of the analyzer form: it combines the Added, Deleted and
' Modified tables of objReportSelectionInfo.ComparedDataset and its summary table into one grid
' with section header rows, sets the tab description label, and loads or filters comparison result
' files. FilterData is the loading entry point: it runs a query built from the source file name,
' narrows the rows to one folder through ProcessDatasetToFilterData when rows came back, and hands
' the result to CollectComparedDataForGridView; when no data is available it instead adds
' schema-only tables to ComparedDataset. HasData reads a delimited text file through the Jet OLE
' DB text driver to tell whether it holds records. The methods share form fields such as
' _sourceFilePath, _targetFile, _isDataAvailable, tabFilterCount and objReportSelectionInfo, so
' the tables FilterData adds are the ones CollectAllChangesHistoryRecords later reads.
#Region "   IMPORTS "

Imports System
Imports System.Reflection
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application

#End Region

Partial Public Class AnalyzerWindowfrm
    Inherits System.Windows.Forms.Form
    Implements ARK_Data_Management.TrackFilterClass
    Implements ARK_Data_Management.IProcessingDialog

#Region " Class Level Variables "

#End Region

#Region " Constants "

#End Region

#Region " Form Methods "

#Region " AllChanges History Methods to be called on summary report Tab change "

    ''' <summary>
    ''' Gets the All Changes History report data (Added Deleted Modified Records)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CollectAllChangesHistoryRecords()
        ' Combined grid table, filled section by section: a one-cell header row (text in the first
        ' column, other cells empty) followed by that section's records.
        Dim resultDs As New DataTable
        ' Row positions of the Modified, Deleted and Summary header rows in resultDs; 0 means not
        ' set, because the Added header, when present, is always row 0 and is styled by its own
        ' check further down.
        Dim intModifiedIndex As Integer
        Dim intDeletedIndex As Integer
        Dim intSummaryIndex As Integer
        ' Set only when a filtered branch copies at least one row; it decides which counter set is
        ' sent to GetHistorySummaryTabValues.
        Dim booRecordFound As Boolean
        ' Counters for the unfiltered branches (whole tables shown).
        Dim intUnique As Integer
        Dim intRepeat As Integer
        Dim intResult As Integer
        ' Counters for the filtered branches (rows chosen by QueryToAddedRecords).
        Dim intFinalunique As Integer
        Dim intFinalrepeated As Integer
        Dim intFinalresult As Integer

        Dim columnAdded As DataColumn
        Dim columnDeleted As DataColumn
        Dim columnModified As DataColumn
        Dim addedRow As DataRow
        Dim tempFileName As String
        Dim deletedRow As DataRow
        Dim tempString As String
        Dim modifiedRow As DataRow
        Dim modifyQuery As String
        Dim row As DataRow
        Dim summaryDataTable As DataTable

        ' The Finally block puts the arrow cursor back on every path, including errors.
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        intModifiedIndex = 0
        intDeletedIndex = 0
        intUnique = 0
        intRepeat = 0
        intResult = 0
        intSummaryIndex = 0
        intFinalunique = 0
        intFinalrepeated = 0
        intFinalresult = 0
        Try
            Try
                ' Tables("Added"), Tables("Deleted") and Tables("Modified") return Nothing when
                ' missing, so a ComparedDataset without all three throws here and the error is
                ' only logged.
                If Not objReportSelectionInfo Is Nothing AndAlso
                   objReportSelectionInfo.ComparedDataset.Tables.Count > 0 Then
                    ' When none of the three tables has rows, the Else branch below shows the
                    ' summary table on its own.
                    If (objReportSelectionInfo.ComparedDataset.Tables("Added").Rows.Count > 0 Or
                         objReportSelectionInfo.ComparedDataset.Tables("Deleted").Rows.Count > 0 Or
                        objReportSelectionInfo.ComparedDataset.Tables("Modified").Rows.Count > 0) Then

                        ' The column layout is taken from the first of Added, Deleted, Modified
                        ' that has columns, by name only, so the columns are untyped; later Merge
                        ' calls still add any column missing here.
                        If objReportSelectionInfo.ComparedDataset.Tables("Added").Columns.Count > 0 Then
                            For Each columnAdded In objReportSelectionInfo.ComparedDataset.Tables("Added").Columns
                                resultDs.Columns.Add(columnAdded.ToString)
                            Next
                        ElseIf objReportSelectionInfo.ComparedDataset.Tables("Deleted").Columns.Count > 0 Then
                            For Each columnDeleted In objReportSelectionInfo.ComparedDataset.Tables("Deleted").Columns
                                resultDs.Columns.Add(columnDeleted.ToString)
                            Next
                        ElseIf objReportSelectionInfo.ComparedDataset.Tables("Modified").Columns.Count > 0 Then
                            For Each columnModified In objReportSelectionInfo.ComparedDataset.Tables("Modified").Columns
                                resultDs.Columns.Add(columnModified.ToString)
                            Next
                        End If
                        'ADDED RECORDS

                        If objReportSelectionInfo.ComparedDataset.Tables("Added").Rows.Count > 0 AndAlso objReportSelectionInfo.QueryToAddedRecords Is Nothing Then

                            ' A one-element array fills only the first column, which makes this
                            ' row a section title inside the data.
                            resultDs.Rows.Add(New String() {"ADDED RECORDS"})
                            ' Each source row's "Compared Folder Name" is overwritten with the
                            ' file-name part of its column 0 value, e.g. "C:\in\a.txt" becomes
                            ' "a.txt"; the change is made in ComparedDataset itself and stays
                            ' there after this method.
                            For Each addedRow In objReportSelectionInfo.ComparedDataset.Tables("Added").Rows
                                intUnique += 1
                                tempFileName = addedRow(0)
                                addedRow("Compared Folder Name") = IO.Path.GetFileName(tempFileName)
                            Next
                            ' resultDs has no primary key, so Merge appends every Added row after
                            ' the header rather than matching rows.
                            resultDs.Merge(objReportSelectionInfo.ComparedDataset.Tables("Added"))
                        ElseIf objReportSelectionInfo.filterDataset.Tables.Contains("Added") AndAlso
                              objReportSelectionInfo.filterDataset.Tables("Added").Rows.Count Then
                            ' Reached when a query is set (or Added is empty) and filterDataset
                            ' holds Added rows; a bare Rows.Count in the condition counts as True
                            ' for any nonzero value. Rows are picked from ComparedDataset, not
                            ' from filterDataset, using QueryToAddedRecords, the same query that
                            ' also filters the Deleted and Modified sections below.
                            resultDs.Rows.Add(New String() {"ADDED RECORDS"})
                            For Each addedRow In objReportSelectionInfo.ComparedDataset.Tables("Added").
                                                                    Select(objReportSelectionInfo.QueryToAddedRecords)
                                ' Counts only rows that matched the query, for the summary
                                ' figures.
                                intFinalunique += 1
                                booRecordFound = True
                                resultDs.Rows.Add(addedRow.ItemArray)
                            Next
                            'ADDED RECORD Table Ends here "ADDED RECORDS Ends"
                        End If


                        ' Deleted, like Added, is shown whole only when no QueryToAddedRecords is
                        ' set.
                        If objReportSelectionInfo.ComparedDataset.Tables("Deleted").Rows.Count > 0 AndAlso
                           objReportSelectionInfo.QueryToAddedRecords Is Nothing Then

                            resultDs.Rows.Add(New String() {"DELETED RECORDS"})
                            For Each deletedRow In objReportSelectionInfo.ComparedDataset.Tables("Deleted").Rows
                                intRepeat += 1
                                tempString = deletedRow(0)
                                deletedRow("Compared Folder Name") = IO.Path.GetFileName(tempString)
                            Next

                            ' Captured before Merge, so it points at the header row; e.g. a header
                            ' plus 3 Added rows fill rows 0-3, the Deleted header becomes row 4
                            ' and intDeletedIndex is 4.
                            intDeletedIndex = resultDs.Rows.Count - 1

                            resultDs.Merge(objReportSelectionInfo.ComparedDataset.Tables("Deleted"))
                        ElseIf objReportSelectionInfo.filterDataset.Tables.Contains("Deleted") AndAlso
                            objReportSelectionInfo.filterDataset.Tables("Deleted").Rows.Count > 0 Then
                            resultDs.Rows.Add(New String() {"DELETED RECORDS"})
                            ' Recorded right after the header is added, before the matching rows
                            ' are copied in.
                            intDeletedIndex = resultDs.Rows.Count - 1
                            For Each deletedRow In
                               objReportSelectionInfo.ComparedDataset.Tables("Deleted").
                                    Select(objReportSelectionInfo.QueryToAddedRecords)
                                intFinalrepeated += 1
                                booRecordFound = True
                                resultDs.Rows.Add(deletedRow.ItemArray)
                            Next
                            'DELETED RECORD Table Ends here "DELETED RECORDS Ends"
                        End If

                        ' Modified follows the same rule: whole table only when no
                        ' QueryToAddedRecords is set.
                        If objReportSelectionInfo.ComparedDataset.Tables("Modified").Rows.Count > 0 _
                            AndAlso objReportSelectionInfo.QueryToAddedRecords Is Nothing Then
                            resultDs.Rows.Add(New String() {"MODIFIED RECORDS"})
                            For Each modifiedRow In objReportSelectionInfo.ComparedDataset.Tables("Modified").Rows
                                intResult += 1
                                modifyQuery = String.Empty
                                tempString = modifiedRow(0)
                                modifiedRow("Compared Folder Name") = IO.Path.GetFileName(tempString)
                            Next
                            ' Set before the Merge, so it is the position of the "MODIFIED
                            ' RECORDS" header, not of the last data row.
                            intModifiedIndex = resultDs.Rows.Count - 1
                            resultDs.Merge(objReportSelectionInfo.ComparedDataset.Tables("Modified"))
                        ElseIf objReportSelectionInfo.filterDataset.Tables.Contains("Modified") AndAlso
                               objReportSelectionInfo.filterDataset.Tables("Modified").Rows.Count > 0 Then
                            resultDs.Rows.Add(New String() {"MODIFIED RECORDS"})
                            intModifiedIndex = resultDs.Rows.Count - 1
                            For Each modifiedRow In objReportSelectionInfo.ComparedDataset.Tables("Modified").
                                                                Select(objReportSelectionInfo.QueryToAddedRecords)
                                intFinalresult += 1
                                booRecordFound = True
                                resultDs.Rows.Add(modifiedRow.ItemArray)
                            Next

                            'MODIFIED RECORD Table Ends here "MODIFIED RECORDS Ends"
                        End If
                        ' Filtered counts win when any filtered row was copied; otherwise the
                        ' whole-table counts are used, e.g. 3 Added, 2 Deleted, no query gives (3,
                        ' 2, 0).
                        If booRecordFound Then
                            GetHistorySummaryTabValues(intFinalunique, intFinalrepeated, intFinalresult)

                        Else
                            GetHistorySummaryTabValues(intUnique, intRepeat, intResult)
                        End If

                        'summary tab contents here

                        If objReportSelectionInfo.SummaryDataTable.Rows.Count > 0 Then
                            ' Summary rows go after the change sections, with their own header,
                            ' and are copied by value through ItemArray.
                            resultDs.Rows.Add(New String() {"SUMMARY"})
                            intSummaryIndex = resultDs.Rows.Count - 1
                            For Each row In objReportSelectionInfo.SummaryDataTable.Rows
                                resultDs.Rows.Add(row.ItemArray)
                            Next
                        End If
                    Else
                        ' With no change rows the combined table is replaced by the summary table
                        ' itself, and all header indices stay 0.
                        resultDs = objReportSelectionInfo.SummaryDataTable
                    End If

                    If Not resultDs Is Nothing Then
                        ' The combined table is shown only when a Deleted, Modified or Summary
                        ' header was written; with only an Added section and no summary rows, all
                        ' indices are 0 and the summary table is shown instead.
                        If intModifiedIndex > 0 Or intDeletedIndex > 0 Or intSummaryIndex > 0 Then
                            dgReportData.DataSource = resultDs

                        Else
                            summaryDataTable = New DataTable
                            summaryDataTable.Columns.Add("Summary Report")
                            summaryDataTable.Columns.Add("values")

                            ' Sends the filtered counters, which are all 0 unless a filtered
                            ' branch ran.
                            GetHistorySummaryTabValues(intFinalunique, intFinalrepeated, intFinalresult)

                            dgReportData.DataSource = objReportSelectionInfo.SummaryDataTable
                        End If

                        ' "Show All Changes" is created on first use and kept in ComparedDataset
                        ' between calls.
                        If Not objReportSelectionInfo.ComparedDataset.Tables.Contains("Show All Changes") Then
                            objReportSelectionInfo.ComparedDataset.Tables.Add("Show All Changes")
                        End If

                        ' Merge appends, so the earlier rows are removed first and each call leaves
                        ' one copy of the combined rows in "Show All Changes". Merging happens before
                        ' the Finally disposes resultDs.
                        objReportSelectionInfo.ComparedDataset.Tables("Show All Changes").Rows.Clear()
                        objReportSelectionInfo.ComparedDataset.Tables("Show All Changes").Merge(resultDs)

                        If Not dgReportData.Columns Is Nothing Then
                            ' Sorting would reorder rows, so the stored header indices would no
                            ' longer point at the header rows; every column is therefore made
                            ' unsortable.
                            For Each column As Object In dgReportData.Columns
                                dgReportData.Columns(column.name).SortMode = DataGridViewColumnSortMode.NotSortable
                            Next
                            ' Row 0 is styled as a header only when the grid has more than two
                            ' columns.
                            If dgReportData.Rows.Count > 0 AndAlso dgReportData.Columns.Count > 2 Then
                                For l As Integer = 0 To dgReportData.ColumnCount - 1
                                    dgReportData.Rows(0).Cells(l).Style = dgReportData.ColumnHeadersDefaultCellStyle
                                Next
                            End If
                            ' Each recorded header row gets the column-header style across all
                            ' columns, e.g. intModifiedIndex 7 styles every cell of grid row 7.
                            If intModifiedIndex > 0 Then
                                For columnCount As Integer = 0 To dgReportData.ColumnCount - 1
                                    dgReportData.Rows(intModifiedIndex).Cells(columnCount).Style = dgReportData.ColumnHeadersDefaultCellStyle
                                Next
                            End If
                            If intDeletedIndex > 0 Then
                                For columnCount As Integer = 0 To dgReportData.ColumnCount - 1
                                    dgReportData.Rows(intDeletedIndex).Cells(columnCount).Style = dgReportData.ColumnHeadersDefaultCellStyle
                                Next
                            End If
                            If intSummaryIndex > 0 Then
                                For columnCount As Integer = 0 To dgReportData.ColumnCount - 1
                                    dgReportData.Rows(intSummaryIndex).Cells(columnCount).Style = dgReportData.ColumnHeadersDefaultCellStyle
                                Next
                            End If
                        End If
                    End If
                End If


            Catch ex As Exception
                ' Errors are logged with the class and method name; the grid keeps whatever state
                ' it reached.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
            Finally
                ' Runs on every path, including the early exits when objReportSelectionInfo is
                ' Nothing or has no tables.
                resultDs.Dispose()
                resultDs = Nothing
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Arrow
                ' Passing 0 to LockWindowUpdate releases any window-update lock so the form
                ' repaints.
                Win32.LockWindowUpdate(0)
            End Try
        Catch ex As Exception
            ' The outer handler catches exceptions raised inside the Finally block above, which
            ' the inner Catch cannot see.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try
    End Sub

#End Region

#Region " Tab Pages Methods "

    ''' <summary>
    ''' Displaying the appropriate tab description header
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tabFilters_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabFilters.SelectedIndexChanged, tabFilters.Click
        ' Handles both SelectedIndexChanged and Click, so clicking the tab that is already
        ' selected also refreshes its records.
        Try
            ' With no pages the label is cleared and no records are loaded.
            If Not tabFilters Is Nothing Then
                If tabFilters.TabPages.Count > 0 Then
                    ' Label text is picked by exact, case-sensitive tab text; if no page is
                    ' selected, SelectedIndex is -1, Item throws and the Catch logs it.
                    If tabFilters.TabPages.Item(tabFilters.SelectedIndex).Text = "Added Records" Then
                        tabDescriptionLbl.Text = _ADDED_TAB_DESCRIPTION_LABEL
                    ElseIf tabFilters.TabPages.Item(tabFilters.SelectedIndex).Text = "Deleted Records" Then
                        tabDescriptionLbl.Text = _DELETED_TAB_DESCRIPTION_LABEL
                    ElseIf tabFilters.TabPages.Item(tabFilters.SelectedIndex).Text = "Modified Records" Then
                        tabDescriptionLbl.Text = _MODIFIED_TAB_DESCRIPTION_LABEL
                    ElseIf tabFilters.TabPages.Item(tabFilters.SelectedIndex).Text = "Summary" Then
                        tabDescriptionLbl.Text = _SUMMARY_TAB_DESCRIPTION_LABEL
                    ElseIf tabFilters.TabPages.Item(tabFilters.SelectedIndex).Text = "All Changes" Then
                        tabDescriptionLbl.Text = _ALLCHANGES_TAB_DESCRIPTION_LABEL
                    End If
                    ' Called for every selected tab, including one whose text matched none of the
                    ' cases above, which keeps its previous label.
                    GetSelectedTabRecords() 'fills the all tabs datagrid 
                Else
                    tabDescriptionLbl.Text = ""
                End If
            End If
        Catch ex As Exception
            'Logging error 
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try
    End Sub
#End Region

#Region " Data Processing Methods "

    ''' <summary>
    ''' Processes both the input file and compared file. 
    ''' Based on the type of side by side comparison type, corresponding changes history tab values will be collected.
    ''' </summary>
    ''' <param name="comparisonType"></param>
    ''' <param name="filepath" >Specifies text file path from which Modified Records are processed</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FilterData(ByVal comparisonType As ComparisonTypes, Optional ByVal filepath As String = Nothing) As Boolean
        ' Returns True only when the query ran and a table was passed to
        ' CollectComparedDataForGridView; the no-data branch, an empty query, a failed query or
        ' any exception give False.
        Dim filterquery As String
        Dim returnValue As Boolean = False
        Dim filteredDataset As DataSet = Nothing

        Try
            Dim FileName As String = String.Empty

            ' A given path replaces the stored _sourceFilePath, so later calls without a path
            ' reuse it.
            If Not filepath Is Nothing Then
                _sourceFilePath = filepath
            End If

            ' An empty stored path does nothing and returns False; a Nothing path throws on Length
            ' and is logged as a failure.
            If _sourceFilePath.Length > 0 Then
                If _isDataAvailable Then
                    FileName = System.IO.Path.GetFileName(_sourceFilePath)
                    ' The query is built from the file name alone, not the full path.
                    filterquery = BuildFilterQuery(FileName,
                                                 comparisonType)
                    If Not (filterquery Is Nothing) AndAlso
                       filterquery.Length > 0 Then
                        filteredDataset = New DataSet
                        'first with the given query After that, for the records
                        If ExecuteFilterQuery(filteredDataset, filterquery) Then
                            If Not filteredDataset Is Nothing Then
                                If filteredDataset.Tables.Count > 0 Then
                                    If filteredDataset.Tables(0).Rows.Count > 0 Then
                                        ' When table 0 has rows, ProcessDatasetToFilterData adds a
                                        ' "FinalResult" table holding only the rows of the chosen
                                        ' folder.
                                        If ProcessDatasetToFilterData(filteredDataset, comparisonType) Then
                                            CollectComparedDataForGridView(filteredDataset.Tables("FinalResult"))
                                            returnValue = True
                                        Else
                                            ' No row matched the folder filter: the rows are
                                            ' cleared but the columns kept, so the grid shows the
                                            ' column headings with no data.
                                            filteredDataset.Tables(0).Rows.Clear()
                                            CollectComparedDataForGridView(filteredDataset.Tables(0))
                                            returnValue = True
                                        End If
                                    Else
                                        ' A query that returned no rows still sends its empty
                                        ' table, so the grid gets the column layout.
                                        CollectComparedDataForGridView(filteredDataset.Tables(0))
                                        returnValue = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                Else

                    ' No-data branch: the grid is emptied and only a table schema is stored;
                    ' returnValue stays False here.
                    dgReportData.Columns.Clear()

                    Dim columnCount As Integer
                    Dim comparedDataTable As New DataTable
                    columnCount = 0
                    ' Column order: the compared folder, the folder alias, then each reference
                    ' file field name; a repeated name makes Columns.Add throw, which is logged
                    ' and gives False.
                    comparedDataTable.Columns.Add("Compared Folder Name")
                    comparedDataTable.Columns.Add(_FOLDER_NAME_COLUMN_ALIAS)
                    For columnCount = 0 To _listOfReferenceFileFieldName.Count - 1
                        comparedDataTable.Columns.Add(_listOfReferenceFileFieldName(columnCount))
                    Next
                    ' tabFilterCount 0, 1 and 2 pick Added, Deleted and Modified; any other value
                    ' adds nothing.
                    If tabFilterCount = 0 Then
                        If Not objReportSelectionInfo.ComparedDataset.Tables.Contains("Added") Then
                            objReportSelectionInfo.ComparedDataset.Tables.Add("Added")
                        End If
                        ' Merging a table with no rows only adds its missing columns to the target
                        ' table.
                        objReportSelectionInfo.ComparedDataset.Tables("Added").Merge(comparedDataTable)
                    ElseIf tabFilterCount = 1 Then
                        If Not objReportSelectionInfo.ComparedDataset.Tables.Contains("Deleted") Then
                            objReportSelectionInfo.ComparedDataset.Tables.Add("Deleted")
                        End If
                        objReportSelectionInfo.ComparedDataset.Tables("Deleted").Merge(comparedDataTable)
                    ElseIf tabFilterCount = 2 Then
                        If Not objReportSelectionInfo.ComparedDataset.Tables.Contains("Modified") Then
                            objReportSelectionInfo.ComparedDataset.Tables.Add("Modified")
                        End If
                        objReportSelectionInfo.ComparedDataset.Tables("Modified").Merge(comparedDataTable)
                    End If
                End If

            End If

        Catch ex As Exception
            ' The log gets a fixed message rather than the exception text.
            returnValue = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, "unable to comapre the specified reports. verify the input data")
        Finally
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Arrow
            ' Runs whether or not the query succeeded; the grid has already been given its table
            ' by then.
            If Not filteredDataset Is Nothing Then
                filteredDataset.Tables.Clear()
                filteredDataset = Nothing
            End If
        End Try

        Return returnValue
    End Function

    ''' <summary>    
    ''' Tests if the given text file has any records, 
    ''' </summary>
    ''' <param name="filePath"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>    
    Private Function HasData(ByVal filePath As String) As Boolean
        ' Returns True only when the file exists, can be read as delimited text and its first data
        ' cell is not the "No data is available" marker.
        Dim OleDataAdapter As System.Data.OleDb.OleDbDataAdapter = Nothing
        Dim fileDataSet As DataSet = Nothing
        Dim ConnectionString As String = String.Empty
        Dim ComparedRefDirName As String = String.Empty
        Dim ComparedRefFileName As String = String.Empty
        Dim returnValue As Boolean = False

        'Array to hold the delimited record values
        Dim columns() As String =
                    {"Report Date and Time", "ARK Addin", "User Domain", "User Name", "Machine Name",
                    "Number of Files compared", "Compared Filter Folder name", "Compare File Path (Type-2 Comparison)",
                    "Reference Filter Folder Name", "Reference File Name", "Compare Filter Name"}

        Dim comparedData As String = String.Empty
        Dim referenceData As String = String.Empty

        Try

            ' A missing file is logged and returns False without opening a connection.
            If (IO.File.Exists(filePath)) Then
                ComparedRefDirName = IO.Path.GetDirectoryName(filePath)
                ComparedRefFileName = IO.Path.GetFileName(filePath)

                ' The file name is wrapped in [ ] in the SELECT below, so a name containing "]"
                ' would end the bracketed name early; such files are skipped and return False.
                If (ComparedRefDirName.Length > 0 And
                    ComparedRefFileName.Length > 0 And
                    ComparedRefFileName.IndexOf("]"c) < 0) Then
                    ' With the Jet text driver the folder is the database and the file is the
                    ' table; HDR=Yes makes the first line the column names, so Rows(0) is the
                    ' first data line.
                    ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + ComparedRefDirName + "\" + ";" + "Extended Properties='text;HDR=Yes';"
                    OleDataAdapter = New System.Data.OleDb.OleDbDataAdapter("SELECT * FROM [" + ComparedRefFileName + "]", ConnectionString)

                    If Not OleDataAdapter Is Nothing Then
                        fileDataSet = New DataSet
                        ' Fill opens and closes the connection on its own.
                        OleDataAdapter.Fill(fileDataSet)
                        If Not fileDataSet Is Nothing Then
                            If fileDataSet.Tables.Count > 0 Then
                                If fileDataSet.Tables(0).Rows.Count > 0 Then
                                    ' A file whose first data cell is exactly "No data is
                                    ' available" counts as empty even though it has a row.
                                    If fileDataSet.Tables(0).Rows(0).Item(0) <> "No data is available" Then
                                        returnValue = True
                                    End If

                                End If
                            End If
                        End If

                    End If
                End If
            Else
                returnValue = False
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, "unable to find the output file.")
            End If
        Catch ex As Exception
            ' Any read failure, such as a missing OLE DB provider or a malformed file, is logged
            ' and counts as no data.
            returnValue = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        Finally
            If Not OleDataAdapter Is Nothing Then
                OleDataAdapter = Nothing
            End If

            ' The dataset is only cleaned up here; the adapter reference is dropped.
            If Not fileDataSet Is Nothing Then
                fileDataSet.Dispose()

                If Not returnValue AndAlso fileDataSet.Tables.Count > 0 Then
                    fileDataSet.Tables(0).Rows.Clear()
                End If

            End If
        End Try

        Return returnValue
    End Function


    ''' <summary>
    ''' Generates the Filter data table based on the comparison type and returns the generated data table.
    ''' 
    ''' FilterParameters: 
    ''' 1. Folder Name column 
    ''' 2. All columns of compared file
    '''  
    ''' </summary>
    ''' <param name="resultDataset">dataset with master data</param> 
    ''' <param name="comparisonType">Comparison types</param>
    ''' <returns>Returns the filter DataTable built based on the comparison type</returns>
    ''' <remarks>This method called based on the value of "_isDataAvailable" flag 
    ''' and will be also specified in FilterData method</remarks>
    Private Function ProcessDatasetToFilterData(ByRef resultDataset As DataSet,
                                                ByVal comparisonType As ComparisonTypes) As Boolean
        ' Adds a "FinalResult" table to resultDataset holding the rows of table 0 whose "Compared
        ' Folder Name" equals the folder for the comparison type; returns True only when at least
        ' one row was copied.
        Dim datarowArray As DataRow() = Nothing
        Dim filterquery As String = String.Empty
        Dim returnValue As Boolean = False
        Try
            ' Only the two summary types set a filter; for any other type filterquery stays empty.
            Select Case comparisonType
                '"Added Records" "Deleted Records" "Modified Records"
                Case ComparisonTypes.TARGET_SUMMARY
                    ' _targetFile is overwritten with its own directory, e.g. "C:\a\b\f.txt"
                    ' becomes "C:\a\b", so a second call with this type moves one more folder up.
                    _targetFile = IO.Path.GetDirectoryName(_targetFile)
                    ' Single quotes are doubled for the Select expression syntax, e.g. "C:\O'Neil"
                    ' becomes 'C:\O''Neil'.
                    filterquery = ("[Compared Folder Name]='" + Replace(_targetFile, "'", "''")) + "'"
                Case ComparisonTypes.COMPARED_REFERENCE_SUMMARY
                    Dim ReferenceFolderName As String
                    ' The reference summary filters on the folder of the absolute reference file.
                    ReferenceFolderName = IO.Path.GetDirectoryName(objReportSelectionInfo.AbsoluteReferenceFile)
                    filterquery = ("[Compared Folder Name]='" + Replace(ReferenceFolderName, "'", "''")) + "'"
            End Select
            ' An empty filter string makes Select return every row of table 0.
            datarowArray = resultDataset.Tables(0).Select(filterquery)

            If Not (datarowArray Is Nothing) Then
                ' Length is never negative, so the "FinalResult" table is added whenever Select
                ' returned an array, even an empty one.
                If datarowArray.Length >= 0 Then
                    ' Tables.Add throws if "FinalResult" already exists; FilterData passes a new
                    ' dataset on each call, so this holds there.
                    resultDataset.Tables.Add("FinalResult")
                    Dim column As DataColumn
                    For Each column In resultDataset.Tables(0).Columns
                        ' Columns are copied by name only, so "FinalResult" has untyped columns in
                        ' the same order as table 0.
                        resultDataset.Tables("FinalResult").Columns.Add(column.ToString)
                    Next
                    For Each filteredRow As DataRow In datarowArray
                        resultDataset.Tables("FinalResult").Rows.Add(filteredRow.ItemArray)
                        ' True is set only inside the loop, so zero matching rows gives False and
                        ' FilterData then shows an empty table.
                        returnValue = True
                    Next

                End If
            End If
        Catch ex As Exception
            ' Any failure, including a bad filter expression, is logged and reported as no
            ' filtered data.
            returnValue = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        Finally
            If Not (datarowArray Is Nothing) Then
                datarowArray = Nothing
            End If
        End Try
        Return returnValue
    End Function

#End Region
#End Region

End Class

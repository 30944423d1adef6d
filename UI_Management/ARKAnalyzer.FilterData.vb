' Finds which CSV rows were added, deleted or modified by querying the CSV files through the Jet
' OLE DB text driver. The rows found are kept as tables of objreportSelectionInfo.ComparedDataset.
' GetPrimaryKeyList must run first, because it fills _primaryKeysList and
' _listOfReferenceFileFieldName, and the query builder, the column trimming and the empty-table
' fallback all read those lists. FilterData drives one comparison type: BuildFilterQuery makes a
' grouped self-join on the keys, ExecuteFilterQuery runs it against _sourceFilePath and drops
' trailing columns, ProcessDatasetToFilterData keeps the rows of one folder, and
' CollectComparedData merges them into the tab table. CollectModifiedRecords then turns the
' modified table into property, reference and compared rows.
Imports System.IO
Imports System.Data.OleDb
Imports Pelvera.Office.Application.Logging

Partial Public Class ARKAnalyzer
    Implements ARK_Data_Management.TrackFilterClass
    Implements ARK_Data_Management.IProcessingDialog
    Implements ARK_Data_Management.DirectComparison

#Region "Variable declarations"
#End Region

#Region "Check output data for comparison"
    ''' <summary>
    ''' Returns True only when the file exists, the query returns at least one data row, and that
    ''' row's first cell is not the text "No data is available". Any exception, including a failed
    ''' Fill, is logged and gives False.
    ''' </summary>
    Private Function HasData(ByVal filePath As String) As Boolean
        Dim dataAdapterobj As OleDbDataAdapter = Nothing
        Dim csvDataSet As DataSet = Nothing
        Dim connectionStr As String = String.Empty
        Dim folderPath As String
        Dim fileName As String
        Dim m_boolStatus As Boolean = False
        folderPath = String.Empty
        fileName = String.Empty

        Dim filterQuery(10) As String
        Try
            If File.Exists(filePath) Then
                folderPath = Path.GetDirectoryName(filePath)
                fileName = Path.GetFileName(filePath)
                If folderPath.Length > 0 And fileName.Length > 0 Then
                    ' The Jet text driver treats the folder as the database and the file name as
                    ' the table, and HDR=Yes makes the first CSV line the column names rather than
                    ' a data row.
                    connectionStr = "Provider=Microsoft.Jet.OLEDB.4.0" + ";Data Source=" + folderPath + "\;Extended Properties='text;HDR=Yes'"
                    dataAdapterobj = New OleDbDataAdapter("SELECT * FROM [" + fileName + "]", connectionStr)

                    If Not dataAdapterobj Is Nothing Then
                        csvDataSet = New DataSet
                        dataAdapterobj.Fill(csvDataSet)
                        If Not csvDataSet Is Nothing Then
                            If csvDataSet.Tables.Count > 0 Then
                                If csvDataSet.Tables(0).Rows.Count > 0 Then
                                    If csvDataSet.Tables(0).Rows(0).Item(0) <> "No data is available" Then
                                        m_boolStatus = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Else
                m_boolStatus = False
                ' A missing file is logged and gives False, so callers cannot tell it apart from
                ' an empty result file by the return value alone.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodInfo.GetCurrentMethod.ReflectedType.FullName, System.Reflection.MethodInfo.GetCurrentMethod.Name, New [Object]() {Err.Number, "unable to find the output file."})
            End If
        Catch ex As Exception
            m_boolStatus = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodInfo.GetCurrentMethod.ReflectedType.FullName, System.Reflection.MethodInfo.GetCurrentMethod.Name, New [Object]() {Err.Number, ex.Message})
        Finally
            If Not dataAdapterobj Is Nothing Then
                dataAdapterobj = Nothing
            End If
            If Not csvDataSet Is Nothing Then
                csvDataSet.Dispose()
                If m_boolStatus = False AndAlso csvDataSet.Tables.Count > 0 Then
                    csvDataSet.Tables(0).Rows.Clear()
                End If
            End If
        End Try
        Return m_boolStatus
    End Function
#End Region

#Region "primary keys"

    ''' <summary>
    ''' No return type is declared, so the Boolean status comes back as Object. It is True only when
    ''' the manager filled both the primary key list and the reference field name list.
    ''' </summary>
    Public Function GetPrimaryKeyList(ByVal resultfile As String)
        Dim objReportAnalyzerManager As Pelvera.ReportAnalyzer.Manager = Nothing
        Dim m_boolStatus As Boolean = False

        Try

            ' A missing log file is only logged; execution goes on and the manager is still built
            ' with that path.
            If Not System.IO.File.Exists(_logFileName) Then
                ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodInfo.GetCurrentMethod.ReflectedType.FullName, System.Reflection.MethodInfo.GetCurrentMethod.Name, New [Object]() {Err.Number, Err.Description})
            End If

            objReportAnalyzerManager = New Pelvera.ReportAnalyzer.Manager(_logFileName)
            objReportAnalyzerManager.CurrentAppDataPath = ModFunction.ApplicationUACPath
            ' The manager works out the keys from the product name, the absolute report and the
            ' given result file, and leaves them in its public list fields.
            objReportAnalyzerManager.GetPrimaryKeysList(objreportSelectionInfo.Productname, objreportSelectionInfo.AbsoluteReport, resultfile)
            ' These two fields are the shared state that BuildFilterQuery, ExecuteFilterQuery and
            ' the empty-table branch of FilterData read later. If an exception occurs after these
            ' lines, the fields keep whatever was assigned, even though False is returned.
            _primaryKeysList = objReportAnalyzerManager._listOfPrimaryKeys
            _listOfReferenceFileFieldName = objReportAnalyzerManager._listOfReferenceFileFieldNames
            If Not _primaryKeysList Is Nothing Then
                If Not _listOfReferenceFileFieldName Is Nothing Then
                    m_boolStatus = True
                End If
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodInfo.GetCurrentMethod.ReflectedType.FullName, System.Reflection.MethodInfo.GetCurrentMethod.Name, New [Object]() {Err.Number, "unable to comapre the specified reports. verify the input data"})
        End Try
        Return m_boolStatus
    End Function

#End Region

#Region "Filtering Records to show in result tabs."
    ''' <summary>
    ''' Maps the comparison type to tab index 0, 1 or 2 for added, deleted and modified. Any other
    ''' value leaves filterindex at its default of 0, so it is handled like Added.
    ''' </summary>
    Private Function FilterData(ByVal comparisonType As ComparisonTypes, Optional ByVal filepath As String = Nothing) As Boolean
        Dim filterQuery As String
        Dim filterStatus As Boolean = False
        Dim resultDataSet As DataSet = Nothing
        Dim fileName As String
        Dim datatableAdded As DataTable
        Dim filterindex As Integer
        Dim filterCount As Integer
        Try
            If comparisonType = ComparisonTypes.Added Then
                filterindex = 0
            ElseIf comparisonType = ComparisonTypes.Deleted Then
                filterindex = 1
            ElseIf comparisonType = ComparisonTypes.Modified Then
                filterindex = 2
            End If

            ' Omitting filepath keeps the previous _sourceFilePath. ExecuteFilterQuery also reads
            ' that field, so the file name used here and the folder queried there always come from
            ' the same path.
            If filepath IsNot Nothing Then
                _sourceFilePath = filepath
            End If

            fileName = Path.GetFileName(_sourceFilePath)
            filterQuery = BuildFilterQuery(fileName, comparisonType)

            ' An empty query means there were no usable primary keys; the Else branch then gives
            ' the tab an empty table with only the column headers.
            If Not filterQuery Is Nothing AndAlso filterQuery.Length > 0 Then
                resultDataSet = New DataSet
                'filter query is built based on the primary key fields
                If ExecuteFilterQuery(resultDataSet, filterQuery) Then
                    If Not resultDataSet Is Nothing Then
                        If resultDataSet.Tables.Count > 0 Then
                            If resultDataSet.Tables(0).Rows.Count > 0 Then
                                ' On success the rows sit in the "FinalResult" table. Otherwise
                                ' the query table's rows are cleared and its empty schema is
                                ' merged, so the tab still gets its columns.
                                If ProcessDatasetToFilterData(resultDataSet, comparisonType) Then
                                    CollectComparedData(resultDataSet.Tables("FinalResult"), filterindex)
                                    filterStatus = True
                                Else
                                    resultDataSet.Tables(0).Rows.Clear()
                                    CollectComparedData(resultDataSet.Tables(0), filterindex)
                                    filterStatus = True
                                End If

                            End If
                        End If
                    End If
                Else

                End If

            Else
                ' Column order is file path, folder name, then every reference field name from
                ' GetPrimaryKeyList; that list must not be Nothing here or the loop throws and the
                ' error is logged.
                datatableAdded = New DataTable
                'building dynamic columns based on comparing type (added/deleted/modified)
                filterCount = 0
                datatableAdded.Columns.Add(_FILE_PATH_COLUMN_ALIAS)
                datatableAdded.Columns.Add(_FOLDER_NAME_COLUMN_ALIAS)
                'building columns based on the reference file field names
                For filterCount = 0 To _listOfReferenceFileFieldName.Count - 1
                    datatableAdded.Columns.Add(_listOfReferenceFileFieldName(filterCount))
                Next
                If filterindex = 0 Then
                    If Not objreportSelectionInfo.ComparedDataset.Tables.Contains(_ADDED_TYPE) Then
                        objreportSelectionInfo.ComparedDataset.Tables.Add(_ADDED_TYPE)
                    End If
                    objreportSelectionInfo.ComparedDataset.Tables(_ADDED_TYPE).Merge(datatableAdded)
                ElseIf filterindex = 1 Then
                    If Not objreportSelectionInfo.ComparedDataset.Tables.Contains(_DELETED_TYPE) Then
                        objreportSelectionInfo.ComparedDataset.Tables.Add(_DELETED_TYPE)
                    End If
                    objreportSelectionInfo.ComparedDataset.Tables(_DELETED_TYPE).Merge(datatableAdded)
                ElseIf filterindex = 2 Then
                    If Not objreportSelectionInfo.ComparedDataset.Tables.Contains(_MODIFIED_TYPE) Then
                        objreportSelectionInfo.ComparedDataset.Tables.Add(_MODIFIED_TYPE)
                    End If
                    objreportSelectionInfo.ComparedDataset.Tables(_MODIFIED_TYPE).Merge(datatableAdded)
                End If

            End If

        Catch ex As Exception
            filterStatus = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodInfo.GetCurrentMethod.ReflectedType.FullName, System.Reflection.MethodInfo.GetCurrentMethod.Name, New [Object]() {Err.Number, "unable to comapre the specified reports. verify the input data"})
        Finally
            ' The cursor is reset to the arrow whichever path was taken, because
            ' CollectModifiedRecords and callers may have set a wait cursor.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Arrow
            If Not resultDataSet Is Nothing Then
                resultDataSet.Tables.Clear()
                resultDataSet = Nothing
            End If
        End Try
        Return filterStatus
    End Function

    ''' <summary>
    ''' Builds a self-join that keeps the rows whose key combination occurs once (Added or Deleted)
    ''' or more than once (Modified) in the source file. For example, keys A and B on file r.csv
    ''' with Added give SELECT REF.* FROM [r.csv] AS REF,(SELECT [A],[B] FROM [r.csv] GROUP BY
    ''' [A],[B] HAVING count([A])=1 AND count([B])=1) AS TGT WHERE REF.[A]=TGT.[A] AND
    ''' REF.[B]=TGT.[B]. Added and Deleted get the same query here and are told apart later by
    ''' folder.
    ''' </summary>
    Friend Function BuildFilterQuery(ByVal sourceFileName As String, ByVal comparisonType As ARKAnalyzer.ComparisonTypes) As String
        Dim buffer As String = String.Empty
        Dim detectList As String = String.Empty
        Try

            ' Falls back to the lists from GetPrimaryKeyList only while _listOfPrimaryKeys is
            ' Nothing, so once it is set, later calls keep the first keys.
            If _listOfPrimaryKeys Is Nothing Then
                _listOfPrimaryKeys = _primaryKeysList
                _listOfReferenceFileFieldNames = _listOfReferenceFileFieldName
            End If

            If Not _listOfPrimaryKeys Is Nothing Then

                ' An empty key array returns an empty string without logging, which FilterData
                ' handles the same way as a missing list.
                If _listOfPrimaryKeys.Length > 0 Then

                    buffer = "SELECT REF.* FROM " + "[" + sourceFileName.ToString() + "] AS REF," + "(SELECT "

                    For Each detectList In _listOfPrimaryKeys
                        If Not detectList Is Nothing Then
                            buffer = buffer + "[" + detectList.ToString() + "]" + ","
                        End If
                    Next

                    ' Each loop leaves a trailing comma, which Mid removes by cutting the last
                    ' character.
                    buffer = Mid(buffer, 1, Len(buffer) - 1)
                    buffer = buffer + " " + "FROM " + "[" + sourceFileName.ToString() + "]" + " " + "GROUP BY" + " "

                    For Each detectList In _listOfPrimaryKeys
                        If Not detectList Is Nothing Then
                            buffer = buffer + "[" + detectList.ToString() + "]" + ","
                        End If
                    Next

                    buffer = Mid(buffer, 1, Len(buffer) - 1)

                    buffer = buffer + " " + "HAVING"
                    If comparisonType = ComparisonTypes.Added Or comparisonType = ComparisonTypes.Deleted Then
                        For Each detectList In _listOfPrimaryKeys
                            If Not detectList Is Nothing Then
                                buffer = buffer + " " + "count" + "(" + "[" + detectList.ToString() + "]" + ")" + "=1" + " " + "AND"
                            End If
                        Next
                    ElseIf comparisonType = ComparisonTypes.Modified Then

                        For Each detectList In _listOfPrimaryKeys
                            If Not detectList Is Nothing Then
                                buffer = buffer + " " + "count" + "(" + "[" + detectList.ToString() + "]" + ")" + ">1" + " " + "AND"
                            End If
                        Next

                    End If

                    ' Cuts the last four characters, the " AND" left after the final HAVING
                    ' condition.
                    buffer = Mid(buffer, 1, Len(buffer) - 4)

                    buffer = buffer + ")" + " " + "AS TGT" + " " + "WHERE"

                    For Each detectList In _listOfPrimaryKeys
                        If Not detectList Is Nothing Then
                            buffer = buffer + " " + "REF" + "." + "[" + detectList.ToString() + "]" + "=" + "TGT" + "." + "[" + detectList.ToString() + "]" + " " + "AND"
                        End If
                    Next

                    ' Cuts the " AND" that follows the last join condition of the WHERE clause.
                    buffer = Mid(buffer, 1, Len(buffer) - 4)

                    ' Modified rows come ordered by the keys, so both sides list their records in
                    ' the same key order and the rows of one key sit together.
                    If comparisonType = ComparisonTypes.Modified Then
                        buffer = buffer + " " + "ORDER BY"
                        For Each detectList In _listOfPrimaryKeys
                            If Not detectList Is Nothing Then
                                buffer = buffer + " " + "REF" + "." + "[" + detectList.ToString() + "]" + ","
                            End If
                        Next
                        ' Cuts the trailing comma after the last ORDER BY key.
                        buffer = Mid(buffer, 1, Len(buffer) - 1)
                    End If
                End If
            Else
                ' An empty string tells FilterData to build the header-only table instead of
                ' running a query.
                buffer = ""
                ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodInfo.GetCurrentMethod.ReflectedType.FullName, System.Reflection.MethodInfo.GetCurrentMethod.Name, New [Object]() {Err.Number, "primary keys list is empty"})
            End If

        Catch ex As Exception
            buffer = ""
            ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodInfo.GetCurrentMethod.ReflectedType.FullName, System.Reflection.MethodInfo.GetCurrentMethod.Name, New [Object]() {Err.Number, ex.Message})
        End Try

        Return buffer
    End Function

    ''' <summary>
    ''' The dataset is passed ByRef and replaced with a fresh one, so the instance the caller
    ''' created is disposed and the caller sees the new one. Returns True only when the query yields
    ''' more columns than the reference fields plus two. A result with exactly that many columns
    ''' gives False, and FilterData then merges nothing.
    ''' </summary>
    Private Function ExecuteFilterQuery(ByRef resultDataset As DataSet, ByVal filterQuery As String) As Boolean
        Dim dataAdapterobj As New OleDbDataAdapter
        Dim connectionStr As String
        Dim folderPath As String
        Dim fileName As String
        Dim booleanstatus As Boolean = False
        Dim columncount As Long
        Dim columnindex As Long
        Dim count As Integer
        Try
            ' An empty _sourceFilePath skips the query and returns False. A Nothing path throws on
            ' Length, and the error is logged.
            If _sourceFilePath.Length > 0 Then
                folderPath = Path.GetDirectoryName(_sourceFilePath)
                fileName = Path.GetFileName(_sourceFilePath)
                connectionStr = "Provider=Microsoft.Jet.OLEDB.4.0" + ";Data Source=" + folderPath + "\;Extended Properties='text;HDR=Yes'"
                If folderPath.Length > 0 And connectionStr.Length > 0 Then
                    dataAdapterobj = New OleDbDataAdapter(filterQuery, (connectionStr))
                    If (Not dataAdapterobj Is Nothing) Then
                        If Not resultDataset Is Nothing Then
                            resultDataset.Dispose()
                            resultDataset = New DataSet()
                        Else
                            resultDataset = New DataSet()
                        End If

                        dataAdapterobj.Fill(resultDataset)
                        If Not resultDataset Is Nothing Then
                            If resultDataset.Tables.Count > 0 Then
                                If resultDataset.Tables(0).Columns.Count > _listOfReferenceFileFieldName.Count + 2 Then
                                    booleanstatus = True
                                    ' Example: with 5 reference fields, 7 columns are kept. If the
                                    ' query returns 9 columns, columncount is 2 and columnindex is
                                    ' 9, so indexes 8 and then 7 are removed, leaving indexes 0 to
                                    ' 6.
                                    columncount = resultDataset.Tables(0).Columns.Count - (_listOfReferenceFileFieldName.Count + 2) 'number of columns to be removed from the dataset. 2 = "Compared Folder Name" and "Report Date and Time".
                                    columnindex = resultDataset.Tables(0).Columns.Count
                                    For count = 1 To CInt(columncount)
                                        ' Removing from the end first keeps the lower indexes
                                        ' still valid while the loop runs.
                                        resultDataset.Tables(0).Columns.RemoveAt(CInt(columnindex - count)) 'removes the trailing columns that are not required to display in the added, deleted and modified tabs.
                                    Next
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            booleanstatus = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodInfo.GetCurrentMethod.ReflectedType.FullName, System.Reflection.MethodInfo.GetCurrentMethod.Name, New [Object]() {Err.Number, ex.Message})
        Finally
            If Not dataAdapterobj Is Nothing Then
                ' The adapter is disposed in Finally so its connection resources are released even
                ' when Fill throws.
                dataAdapterobj.Dispose()
            End If
        End Try
        Return booleanstatus
    End Function
#End Region


#Region "Process filtered resulting data"
    ''' <summary>
    ''' Merges a filtered table into the added, deleted or modified table of ComparedDataset,
    ''' creating that table on first use. Merge adds any columns the target lacks, matching them by
    ''' name.
    ''' </summary>
    Private Sub CollectComparedData(ByVal resultTable As DataTable, ByVal filtercount As Integer)
        Try
            ' The "NoName" column is dropped before merging so it never appears in a tab.
            If Not resultTable Is Nothing AndAlso resultTable.Columns.Contains("NoName") Then
                resultTable.Columns.Remove("NoName")
            End If
            ' tabFilterCount is a shared field, so it keeps the last tab index after this call
            ' returns.
            tabFilterCount = filtercount

            If tabFilterCount = 0 Then
                If objreportSelectionInfo.ComparedDataset.Tables.Contains(_ADDED_TYPE) Then

                Else
                    If Not objreportSelectionInfo.ComparedDataset.Tables.Contains(_ADDED_TYPE) Then
                        objreportSelectionInfo.ComparedDataset.Tables.Add(_ADDED_TYPE)
                    End If
                End If
                ' Added and deleted rows accumulate across calls because nothing is cleared before
                ' these merges.
                objreportSelectionInfo.ComparedDataset.Tables(_ADDED_TYPE).Merge(resultTable)
            ElseIf tabFilterCount = 1 Then
                If objreportSelectionInfo.ComparedDataset.Tables.Contains(_DELETED_TYPE) Then

                Else
                    objreportSelectionInfo.ComparedDataset.Tables.Add(_DELETED_TYPE)
                End If
                objreportSelectionInfo.ComparedDataset.Tables(_DELETED_TYPE).Merge(resultTable)
            ElseIf tabFilterCount = 2 Then
                If objreportSelectionInfo.ComparedDataset.Tables.Contains(_MODIFIED_TYPE) Then

                Else
                    objreportSelectionInfo.ComparedDataset.Tables.Add(_MODIFIED_TYPE)
                End If
                ' Only the modified table is cleared first, so it holds just the latest result
                ' set.
                objreportSelectionInfo.ComparedDataset.Tables(_MODIFIED_TYPE).Rows.Clear()
                objreportSelectionInfo.ComparedDataset.Tables(_MODIFIED_TYPE).Merge(resultTable)
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodInfo.GetCurrentMethod.ReflectedType.FullName, System.Reflection.MethodInfo.GetCurrentMethod.Name, New [Object]() {Err.Number, ex.Message})
        Finally
            ' Merge has already copied the rows, so clearing the passed table here does not affect
            ' ComparedDataset. It does empty the caller's table, because a DataTable is a
            ' reference type.
            resultTable.Clear()
            resultTable = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Copies into a new "FinalResult" table the rows of the first table that belong to one folder.
    ''' It returns True only when at least one row was copied.
    ''' </summary>
    Private Function ProcessDatasetToFilterData(ByRef resultDataset As DataSet, ByVal comparisonType As ComparisonTypes) As Boolean
        Dim matchedRows() As DataRow = Nothing
        Dim whereCond As String = String.Empty
        Dim filterStatus As Boolean = False
        Dim fileName As String
        Try

            Select Case comparisonType
                Case ComparisonTypes.Added
                    'folder path is appended for matching condition for the added keys
                    _targetFile = Path.GetDirectoryName(_targetFile)
                    ' Single quotes are doubled so the folder path is a valid string literal in a
                    ' DataTable.Select expression; for example, C:\Run's becomes 'C:\Run''s'.
                    whereCond = "[Compared Folder Name]='" + Replace(_targetFile, "'", "''") + "'"

                Case ComparisonTypes.Deleted
                    fileName = Path.GetDirectoryName(objreportSelectionInfo.AbsoluteReferenceFile)
                    whereCond = "[Compared Folder Name]='" + Replace(fileName, "'", "''") + "'"
            End Select

            ' For Modified, whereCond stays empty, and Select with an empty filter returns every
            ' row, so all modified rows go on to FinalResult.
            matchedRows = resultDataset.Tables(0).Select(whereCond)
            ' A returned array is never shorter than zero, so FinalResult is created whenever
            ' Select succeeds, even with no matches; in that case filterStatus stays False.
            If Not matchedRows Is Nothing AndAlso matchedRows.Length >= 0 Then

                resultDataset.Tables.Add("FinalResult")

                For Each dataColumns As DataColumn In resultDataset.Tables(0).Columns
                    ' Columns are added by name only, so every FinalResult column is a String
                    ' column whatever the source type was.
                    resultDataset.Tables("FinalResult").Columns.Add(dataColumns.ToString())
                Next

                For Each row As DataRow In matchedRows
                    resultDataset.Tables("FinalResult").Rows.Add(row.ItemArray)
                    filterStatus = True
                Next
            End If

        Catch ex As Exception
            filterStatus = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodInfo.GetCurrentMethod.ReflectedType.FullName, System.Reflection.MethodInfo.GetCurrentMethod.Name, New [Object]() {Err.Number, ex.Message})
        Finally
            If Not matchedRows Is Nothing Then
                matchedRows = Nothing
            End If
        End Try
        Return filterStatus
    End Function

    ''' <summary>
    ''' Turns the modified table into a three-column table: property name, reference value and
    ''' compared value. GetCorrespondingColumnvalues fills one property per field, and the result
    ''' then replaces ComparedResults. When resultInfo is omitted, objreportSelectionInfo is used;
    ''' resultInfo is an Object, so its members are late-bound.
    ''' </summary>
    Private Sub CollectModifiedRecords(Optional ByVal resultInfo As Object = Nothing, Optional ByRef ComparedResults As DataTable = Nothing)

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Dim tempResultDataTable As New DataTable
        Dim columnname As DataColumn
        Dim distinctColumnList As New List(Of String)
        Dim collectColumnvalue As String
        Try
            If resultInfo Is Nothing Then
                resultInfo = objreportSelectionInfo
            End If

            If Not tempResultDataTable.Columns.Contains("Properties") Then
                tempResultDataTable.Columns.Add("Properties")
            End If

            ' The column captions always use objreportSelectionInfo.CompareResource, even when a
            ' different resultInfo is passed.
            If Not tempResultDataTable.Columns.Contains("Reference" + Space(1) + objreportSelectionInfo.CompareResource) Then
                tempResultDataTable.Columns.Add("Reference" + Space(1) + objreportSelectionInfo.CompareResource)
            End If

            If Not tempResultDataTable.Columns.Contains("Compared" + Space(1) + objreportSelectionInfo.CompareResource) Then
                tempResultDataTable.Columns.Add("Compared" + Space(1) + objreportSelectionInfo.CompareResource)
            End If

            If Not resultInfo Is Nothing AndAlso resultInfo.ComparedDataset.Tables.Count > 0 Then

                ' If ComparedDataset has tables but no modified table, this lookup yields Nothing
                ' and the Rows access throws. The error is logged and ComparedResults is left
                ' unchanged.
                If resultInfo.ComparedDataset.Tables(_MODIFIED_TYPE).Rows.Count > 0 Then
                    If resultInfo.ComparedDataset.Tables(_MODIFIED_TYPE).Columns.Count > 0 Then
                        For Each columnname In resultInfo.ComparedDataset.Tables(_MODIFIED_TYPE).Columns
                            ' The file path and folder name columns are skipped, so only real
                            ' report fields become properties.
                            If Not distinctColumnList.Contains(columnname.ToString()) And Not columnname.ToString() = _FILE_PATH_COLUMN_ALIAS And Not columnname.ToString = _FOLDER_NAME_COLUMN_ALIAS Then
                                distinctColumnList.Add(columnname.ToString())
                            End If
                        Next

                        For Each collectColumnvalue In distinctColumnList
                            GetCorrespondingColumnvalues((collectColumnvalue), resultInfo, tempResultDataTable)
                        Next
                    End If
                End If
            End If

            ' ComparedResults must be supplied; if it is Nothing, this line throws and the error
            ' is only logged.
            ComparedResults.Clear()
            ComparedResults.Merge(tempResultDataTable)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodInfo.GetCurrentMethod.ReflectedType.FullName, System.Reflection.MethodInfo.GetCurrentMethod.Name, New [Object]() {Err.Number, ex.Message})
        Finally
            ' Restores the default cursor set to wait at the start, even when an exception was
            ' logged.
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End Try
    End Sub
#End Region


End Class

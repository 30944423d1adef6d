' Filters the compared-report rows shown in an analyzer window, and handles the start and cancel
' events of two status updaters, one for comparison and one for direct export. FilterStart gets a
' filter expression from the caller. It finds the stored comparison result whose report name
' matches the window title, makes sure that entry's filter dataset holds a table for the selected
' tab with the grid's columns, copies the matching rows into it and binds the grid to it. The
' status handlers choose which comparison or export routine runs, and on cancel they either flag
' the process as cancelled or run the work again. FilterDataForReportComparison either builds and
' runs a filter query for a source file or, when there is no path, adds an empty table for the
' current tab to the compared dataset. storedComparedResult, objreportStorageInfo,
' objreportSelectionInfo and _IsProcessedCanceled are shared by these methods and the rest of the
' partial class.
Imports ARK_Data_Management.ModuleGlobalClass
Imports System.IO


Imports ARK_Data_Management.DatamoduleClass.ComparisonVariable

Partial Public Class ARKAnalyzer
    Implements ARK_Data_Management.TrackFilterClass

    Implements ARK_Data_Management.IProcessingDialog, ARK_Data_Management.DirectComparison


    ''' <summary>
    ''' The first three values follow the same order that FilterDataForReportComparison uses for
    ''' tabFilterCount, where 0, 1 and 2 pick the added, deleted and modified tables.
    ''' </summary>
    Enum ComparisonTypes
        Added = 0
        Deleted = 1
        Modified = 2
        Summary = 3
        AllTypes = 4
    End Enum

    ''' <summary>
    ''' sourceModule is late-bound and must expose ParseFilterQueryToActiveForm. If it is left as
    ''' Nothing, that call throws, the catch logs the error and no filtering happens.
    ''' </summary>
    Public Sub FilterStart(Optional ByVal sourceModule As Object = Nothing)
        Dim sqlquery As String = String.Empty
        Dim orgDT As System.Data.DataTable
        Dim filDR As System.Data.DataRow()
        Dim modifiedfilDR As System.Data.DataRow()
        Dim deletedfilDR As System.Data.DataRow()
        ' Takes the first open analyzer window. If none is open, the next member access throws and
        ' the error is only logged.
        Dim activeAnalyzerForm As AnalyzerWindowfrm = System.Windows.Forms.Application.OpenForms.OfType(Of AnalyzerWindowfrm)().FirstOrDefault()

        Dim str As Object = Nothing
        Try
            ' The returned string is used later as a DataTable.Select filter expression on the
            ' compared table for the selected tab.
            sqlquery = CType(sourceModule.ParseFilterQueryToActiveForm(), String)
            orgDT = CType(activeAnalyzerForm.dgReportData.DataSource, System.Data.DataTable)
            ' Element 0 of the title split is the lookup key. For example, a title "Sales - Added
            ' Records" gives "Sales", which is compared without regard to case against each stored
            ' entry's AbsoluteReport.
            str = Split(activeAnalyzerForm.Text, " - ")
            If str Is Nothing Then
                str = New Object() {activeAnalyzerForm.Text}
            End If

            ' Filtering only runs when the active window's selection info has a filter dataset.
            ' The rows themselves are read from and written to the matching storedComparedResult
            ' entry, not to this object.
            If activeAnalyzerForm.ReportSelectionInfoObject.filterDataset IsNot Nothing Then

                ' First phase: for the selected tab, make sure the matching entry's filter dataset
                ' has the tab's table and every column the grid currently shows. Columns are added
                ' by name only, so existing columns are kept and repeated calls add only the names
                ' still missing.
                If activeAnalyzerForm.tabFilters.SelectedTab.Text = "Added Records" Then
                    For Each selected As ARK_Data_Management.ReportSelectionInfo In storedComparedResult
                        If selected.AbsoluteReport.ToLower() = str(0).ToLower() Then

                            ' Tables.Add with a name creates an empty table, so the column loop
                            ' that follows is what gives it a shape.
                            If Not selected.filterDataset.Tables.Contains(_ADDED_TYPE) Then
                                selected.filterDataset.Tables.Add(_ADDED_TYPE)
                            End If

                            Exit For
                        End If
                    Next
                    For Each selected As ARK_Data_Management.ReportSelectionInfo In storedComparedResult
                        If selected.AbsoluteReport.ToLower() = str(0).ToLower() Then

                            For Each Columnname In orgDT.Columns
                                If Not selected.filterDataset.Tables(_ADDED_TYPE).Columns.Contains(Columnname.ToString()) Then
                                    selected.filterDataset.Tables(_ADDED_TYPE).Columns.Add(Columnname.ToString())
                                End If
                            Next

                            Exit For
                        End If
                    Next
                ElseIf activeAnalyzerForm.tabFilters.SelectedTab.Text = "Deleted Records" Then
                    For Each selected As ARK_Data_Management.ReportSelectionInfo In storedComparedResult
                        If selected.AbsoluteReport.ToLower() = str(0).ToLower() Then

                            If Not selected.filterDataset.Tables.Contains(_DELETED_TYPE) Then
                                selected.filterDataset.Tables.Add(_DELETED_TYPE)
                            End If

                            Exit For
                        End If
                    Next
                    For Each selected As ARK_Data_Management.ReportSelectionInfo In storedComparedResult
                        If selected.AbsoluteReport.ToLower() = str(0).ToLower() Then

                            For Each Columnname As System.Data.DataColumn In orgDT.Columns
                                If Not selected.filterDataset.Tables(_DELETED_TYPE).Columns.Contains(Columnname.ToString()) Then
                                    selected.filterDataset.Tables(_DELETED_TYPE).Columns.Add(Columnname.ToString())
                                End If
                            Next

                            Exit For
                        End If
                    Next
                ElseIf activeAnalyzerForm.tabFilters.SelectedTab.Text = "Modified Records" Then

                    ' In the modified branch, table creation is skipped when the active window's
                    ' own filter dataset already has the modified table. The column loop below
                    ' then expects the matching stored entry to have that table too.
                    If Not activeAnalyzerForm.ReportSelectionInfoObject.filterDataset.Tables.Contains(_MODIFIED_TYPE) Then
                        For Each selected As ARK_Data_Management.ReportSelectionInfo In storedComparedResult
                            If selected.AbsoluteReport.ToLower() = str(0).ToLower() Then

                                If Not selected.filterDataset.Tables.Contains(_MODIFIED_TYPE) Then
                                    selected.filterDataset.Tables.Add(_MODIFIED_TYPE)
                                End If

                                Exit For
                            End If
                        Next
                    End If
                    For Each selected As ARK_Data_Management.ReportSelectionInfo In storedComparedResult
                        If selected.AbsoluteReport.ToLower() = str(0).ToLower() Then

                            For Each Columnname As System.Data.DataColumn In orgDT.Columns
                                If Not selected.filterDataset.Tables(_MODIFIED_TYPE).Columns.Contains(Columnname.ToString()) Then
                                    selected.filterDataset.Tables(_MODIFIED_TYPE).Columns.Add(Columnname.ToString())
                                End If
                            Next

                            Exit For
                        End If
                    Next
                End If

                ' Second phase: select the matching rows from the compared dataset and record the
                ' query on the entry. The tab's filter table is then refilled with copies of those
                ' rows and bound to the grid.
                If activeAnalyzerForm.tabFilters.SelectedTab.Text = "Added Records" Then
                    For Each selected As ARK_Data_Management.ReportSelectionInfo In storedComparedResult
                        If selected.AbsoluteReport.ToLower() = str(0).ToLower() Then
                            ' Select returns the rows that satisfy the expression. An invalid
                            ' expression throws before the grid is rebound, so the grid keeps its
                            ' earlier data and the error is only logged.
                            filDR = selected.ComparedDataset.Tables(_ADDED_TYPE).Select(sqlquery)
                            ' Saves the expression on the entry so it stays attached to the
                            ' added-records result after this call.
                            selected.QueryToAddedRecords = sqlquery
                            Exit For
                        End If
                    Next

                    For Each selected As ARK_Data_Management.ReportSelectionInfo In storedComparedResult
                        If selected.AbsoluteReport.ToLower() = str(0).ToLower() Then
                            ' Rows are cleared first so each filter replaces the previous result
                            ' instead of adding to it.
                            selected.filterDataset.Tables(_ADDED_TYPE).Rows.Clear()

                            For Each selectedrow In filDR
                                ' ItemArray values are copied by position, so this only works when
                                ' the filter table's column order matches the compared table's
                                ' order.
                                selected.filterDataset.Tables(_ADDED_TYPE).Rows.Add(selectedrow.ItemArray)
                            Next

                            ' Once the grid is bound to the filter table, the next call reads its
                            ' columns from this same table, so the column phase finds nothing new
                            ' to add.
                            activeAnalyzerForm.dgReportData.DataSource = selected.filterDataset.Tables(_ADDED_TYPE)
                            Exit For
                        End If
                    Next
                ElseIf activeAnalyzerForm.tabFilters.SelectedTab.Text = "Deleted Records" Then

                    For Each selected As ARK_Data_Management.ReportSelectionInfo In storedComparedResult
                        If selected.AbsoluteReport.ToLower() = str(0).ToLower() Then
                            ' Same step as for added records. The deleted table is queried and the
                            ' expression is kept on the entry.
                            deletedfilDR = selected.ComparedDataset.Tables(_DELETED_TYPE).Select(sqlquery)
                            selected.queryToDeletedRecords = sqlquery
                            Exit For
                        End If
                    Next

                    For Each selected As ARK_Data_Management.ReportSelectionInfo In storedComparedResult
                        If selected.AbsoluteReport.ToLower() = str(0).ToLower() Then
                            selected.filterDataset.Tables(_DELETED_TYPE).Rows.Clear()


                            For Each selectedrow In deletedfilDR
                                selected.filterDataset.Tables(_DELETED_TYPE).Rows.Add(selectedrow.ItemArray)

                            Next
                            ' The grid now shows the filtered deleted rows held in the entry's
                            ' filter dataset.
                            activeAnalyzerForm.dgReportData.DataSource = selected.filterDataset.Tables(_DELETED_TYPE)
                            Exit For
                        End If
                    Next
                ElseIf activeAnalyzerForm.tabFilters.SelectedTab.Text = "Modified Records" Then

                    For Each selected As ARK_Data_Management.ReportSelectionInfo In storedComparedResult
                        If selected.AbsoluteReport.ToLower() = str(0).ToLower() Then
                            ' Same step as for added records. The modified table is queried and
                            ' the expression is kept on the entry.
                            modifiedfilDR = selected.ComparedDataset.Tables(_MODIFIED_TYPE).Select(sqlquery)
                            selected.QueryToModifiedRecords = sqlquery
                            Exit For
                        End If
                    Next

                    For Each selected As ARK_Data_Management.ReportSelectionInfo In storedComparedResult
                        If selected.AbsoluteReport.ToLower() = str(0).ToLower() Then
                            selected.filterDataset.Tables(_MODIFIED_TYPE).Rows.Clear()

                            For Each selectedrow In modifiedfilDR
                                selected.filterDataset.Tables(_MODIFIED_TYPE).Rows.Add(selectedrow.ItemArray)
                            Next
                            activeAnalyzerForm.dgReportData.DataSource = selected.filterDataset.Tables(_MODIFIED_TYPE)
                            Exit For
                        End If
                    Next
                End If

            End If
        Catch ex As Exception
            ' Any failure is logged with the declaring type, method name, error number and
            ' description. Nothing is rethrown, so the caller is never told that filtering failed.
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, Reflection.MethodBase.GetCurrentMethod().Name, New Object() {Err.Number, Err.Description})
        End Try
    End Sub
    Public Sub ProcessToFilterDataset(ByVal selectedfield As String, ByVal selectedoperator As String, ByVal UserValueText As String)

    End Sub

    ''' <summary>
    ''' Asks the user whether to cancel the comparison. Yes sets the cancelled flag and e.Cancel. No
    ''' clears the stored results, runs CompareReports again with the same storage and selection
    ''' info, and then sets iscontrolfromcancel.
    ''' </summary>
    Private Sub ProcessStatusUpdater_ProcessCancel(ByVal sender As Object, _
       ByVal e As Pelvera.Office.Application.UI.ProcessCancelEventArgs) Handles statusUpdaterObject.ProcessCancel

        Try
            Dim d As DialogResult = DialogResult.None

            d = MessageBox.Show("Do you want to cancel the comparison process?", "ARK Analyzer Tool", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If d = Windows.Forms.DialogResult.Yes Then
                Me._IsProcessedCanceled = True
                e.Cancel = True


            ElseIf d = Windows.Forms.DialogResult.No Then
                Me._IsProcessedCanceled = False
                e.Cancel = False
                ' Stored results are cleared before the comparison restarts, so the rerun begins
                ' from an empty result list.
                Me.storedComparedResult.Clear()
                Me.CompareReports(objreportStorageInfo, objreportSelectionInfo)
                iscontrolfromcancel = True
            End If
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, Reflection.MethodBase.GetCurrentMethod().Name, New Object() {Err.Number, Err.Description})
        End Try
    End Sub
    ''' <summary>
    ''' Cancelling and marquee style are turned on first. An empty process name then runs
    ''' StartProcess, while "CUSTOM" turns cancelling off and runs StartComparison. Any other name
    ''' only sets these two flags.
    ''' </summary>
    Private Sub ProcessStatusUpdater_ProcessStart(ByVal sender As Object, _
        ByVal e As Pelvera.Office.Application.UI.ProcessStartEventArgs) Handles statusUpdaterObject.ProcessStart
        statusUpdaterObject.CanCancel = True
        statusUpdaterObject.MarqueeStyle = True
        Select Case e.ProcessName
            Case ""
                StartProcess(objreportStorageInfo, objreportSelectionInfo)
            Case "CUSTOM"
                statusUpdaterObject.CanCancel = False
                statusUpdaterObject.MarqueeStyle = True
                StartComparison(objreportStorageInfo, objreportSelectionInfo)
        End Select
    End Sub
    ''' <summary>
    ''' Passes the report list, reference folder, target folder list and product on to
    ''' CompareReportsdirectly, together with an empty string, True, False, False and Nothing as the
    ''' remaining arguments.
    ''' </summary>
    Public Sub StartDirectcomparision(ByVal parentform As Object, Optional ByVal Tocomparereports As List(Of String) = Nothing,
                                      Optional ByVal Tocomparereferencefolder As String = Nothing, Optional ByVal TocompareTargetfolderlist As List(Of String) = Nothing,
                                      Optional ByVal currentproduct As String = Nothing, Optional ByVal objComparisonWizard As Object = Nothing)
        CompareReportsdirectly(Tocomparereports, Tocomparereferencefolder, TocompareTargetfolderlist, currentproduct, "", True, False, False, Nothing)
    End Sub
    ''' <summary>
    ''' Same prompt as the comparison cancel handler, but for the export updater. Choosing No reruns
    ''' CompareReports_DirectExport without clearing storedComparedResult first.
    ''' </summary>
    Private Sub status_ProcessCancel(ByVal sender As Object, _
                               ByVal e As Pelvera.Office.Application.UI.ProcessCancelEventArgs) Handles ExportStatusUpdater.ProcessCancel

        Try
            Dim d As DialogResult = DialogResult.None

            d = MessageBox.Show("Do you want to cancel the comparison process?", "ARK Analyzer Tool", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If d = Windows.Forms.DialogResult.Yes Then
                Me._IsProcessedCanceled = True
                e.Cancel = True


            ElseIf d = Windows.Forms.DialogResult.No Then
                Me._IsProcessedCanceled = False
                e.Cancel = False
                CompareReports_DirectExport(objreportStorageInfo, objreportSelectionInfo)
                iscontrolfromcancel = True
            End If
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, Reflection.MethodBase.GetCurrentMethod().Name, New Object() {Err.Number, Err.Description})
        End Try
    End Sub
    ''' <summary>
    ''' Only the process name "E" starts the direct export, and cancelling stays enabled while it
    ''' runs.
    ''' </summary>
    Private Sub status_ProcessStart(ByVal sender As Object, _
        ByVal e As Pelvera.Office.Application.UI.ProcessStartEventArgs) Handles ExportStatusUpdater.ProcessStart
        ExportStatusUpdater.CanCancel = True
        ExportStatusUpdater.MarqueeStyle = True
        Select Case e.ProcessName

            Case "E"
                StartProcess_DirectExport(objreportStorageInfo, objreportSelectionInfo)

        End Select
    End Sub
    ''' <summary>
    ''' The export runs with the class field objreportStorageInfo together with the selection info
    ''' passed in.
    ''' </summary>
    Public Sub StartProcess_DirectExport(ByRef sourceModule As ARK_Data_Management.ReportStorageInfo, ByVal objReportSelectionInfo As ARK_Data_Management.ReportSelectionInfo)
        CompareReports_DirectExport(objreportStorageInfo, objReportSelectionInfo)
    End Sub
    ''' <summary>
    ''' Returns True when a query was built and ExecuteFilterQuery succeeded, even if no rows
    ''' matched. It returns False when the query is empty, when the execution fails, when an
    ''' exception occurs, or when there is no source path and only an empty table is added.
    ''' </summary>
    Private Function FilterDataForReportComparison(ByVal comparisonType As ComparisonTypes, Optional ByVal filepath As String = Nothing) As Boolean
        Dim filterQuery As String
        Dim result As Boolean = False
        Dim filterDS As System.Data.DataSet = Nothing

        Dim fileName As String
        Dim filterDT As System.Data.DataTable
        Dim fieldCount As Integer
        Try
            ' A path passed in replaces _sourceFilePath, so later calls made without a path reuse
            ' the last one. If the field is Nothing, the Length check throws and the result is
            ' False.
            If Not filepath Is Nothing Then
                _sourceFilePath = filepath
            End If

            If _sourceFilePath.Length > 0 Then
                ' Retrieving the file name from the source file path
                fileName = Path.GetFileName(_sourceFilePath)

                ' BuildFilterQuery receives only the file name, so two files with the same name in
                ' different folders produce the same query.
                filterQuery = BuildFilterQuery(fileName, comparisonType)


                '' Filtering the report data based on the constructed filter query
                If filterQuery IsNot Nothing AndAlso filterQuery.Length > 0 Then

                    filterDS = New DataSet()
                    ' ExecuteFilterQuery fills the new dataset. If it returns False, the result
                    ' stays False.
                    If ExecuteFilterQuery(filterDS, filterQuery) Then

                        If (Not filterDS Is Nothing) Then

                            If (filterDS.Tables.Count > 0) Then
                                If filterDS.Tables(0).Rows.Count > 0 Then
                                    ' ProcessDatasetToFilterData only runs when the first table
                                    ' has rows. If it returns False, the rows are cleared and the
                                    ' call still counts as a success.
                                    If ProcessDatasetToFilterData(filterDS, comparisonType) Then
                                        result = True
                                    Else
                                        '' If there is no records, function returns 'True' state 
                                        '' removing the all rows from the storage table to other columns sorting purpose
                                        filterDS.Tables(0).Rows.Clear()
                                        result = True

                                    End If
                                Else
                                    result = True
                                End If
                            End If

                        End If

                    End If

                Else
                End If
            Else

                ' Without a source path, an empty table is built with a file path column, a folder
                ' name column and one column for each reference field name. For example, three
                ' reference fields give five columns.
                filterDT = New System.Data.DataTable

                fieldCount = 0
                filterDT.Columns.Add(_FILE_PATH_COLUMN_ALIAS)
                filterDT.Columns.Add(_FOLDER_NAME_COLUMN_ALIAS)

                For fieldCount = 0 To _listOfReferenceFileFieldName.Count - 1 Step 1

                    filterDT.Columns.Add(_listOfReferenceFileFieldName(fieldCount))

                Next
                ' tabFilterCount 0, 1 or 2 picks the added, deleted or modified table, which is
                ' created if it is missing. Merge adds the missing columns without adding rows,
                ' and any other count changes nothing.
                If tabFilterCount = 0 Then
                    If Not objreportSelectionInfo.ComparedDataset.Tables.Contains(_ADDED_TYPE) Then
                        objreportSelectionInfo.ComparedDataset.Tables.Add(_ADDED_TYPE)
                    End If
                    objreportSelectionInfo.ComparedDataset.Tables(_ADDED_TYPE).Merge(filterDT)
                ElseIf tabFilterCount = 1 Then
                    If Not objreportSelectionInfo.ComparedDataset.Tables.Contains(_DELETED_TYPE) Then
                        objreportSelectionInfo.ComparedDataset.Tables.Add(_DELETED_TYPE)
                    End If
                    objreportSelectionInfo.ComparedDataset.Tables(_DELETED_TYPE).Merge(filterDT)
                ElseIf tabFilterCount = 2 Then
                    If Not objreportSelectionInfo.ComparedDataset.Tables.Contains(_MODIFIED_TYPE) Then
                        objreportSelectionInfo.ComparedDataset.Tables.Add(_MODIFIED_TYPE)
                    End If
                    objreportSelectionInfo.ComparedDataset.Tables(_MODIFIED_TYPE).Merge(filterDT)
                End If

            End If

        Catch ex As Exception
            ' Any exception makes the call report failure and is logged with a fixed message
            ' instead of the error description.
            result = False
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodBase.GetCurrentMethod.ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, New Object() {Err.Number, "unable to comapre the specified reports. verify the input data"})
        Finally
            ' On every path, the cursor is reset and the temporary dataset's tables are cleared
            ' before returning.
            Cursor.Current = Cursors.Arrow
            If Not filterDS Is Nothing Then
                filterDS.Tables.Clear()
                filterDS = Nothing
            End If
        End Try

        Return result
    End Function
End Class

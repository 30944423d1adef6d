' Builds a property-by-property comparison report between a reference resource and one or more
' compared resources and shows it in the dgReportData grid. CollectCompareAllResourcesExtraColumn
' reads the "Modified" table of the result's ComparedDataset, then calls GetRowInPairsExtraColumn
' once per target folder to fill a per-folder table, and merges each one under its own heading
' row. The pairing methods walk the "Modified" rows two at a time, keep pairs that IsValidPair
' accepts, and hand them to a column-value method that writes one grid row per property value.
' Column titles are all built from SetComparedResource, so every table involved must use the same
' titles for values to land in the right columns. Errors are logged and swallowed, so a failed
' step leaves whatever the grid already held.
#Region "Imports "
Imports ARK_Data_Management.Support
Imports ARK_Data_Management.Components
Imports ARK_Data_Management.Constant
Imports System.Runtime.InteropServices.Marshal
Imports ARK_Data_Management.DBSync
Imports ARK_Data_Management
Imports ARK_Analyzer_Lib
Imports ARK_FileSync
Imports Pelvera.Office.Application.Logging
Imports System.IO
#End Region
Partial Public Class AnalyzerWindowfrm
    Inherits System.Windows.Forms.Form

#Region " Variables "
#Region "Declaration of Variables "

#End Region
#End Region
#Region "Compare All Resource"

    ''' <summary>
    ''' Function created for displaying the GridView which compares Contents and stores the content into table. 
    ''' </summary>
    ''' <param name="resultinfo"></param>
    ''' <remarks></remarks>
    Private Sub CollectCompareAllResourcesExtraColumn(Optional ByVal resultinfo As Object = Nothing)
        Dim col As DataColumn
        Dim strFolderName As String
        Dim dtProcessedData As DataTable
        ' The wait cursor is restored in the Finally block, so it resets even when an exception is
        ' logged.
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Dim tblGridData As New DataTable
        Dim listReportingProperties As List(Of String) = New List(Of String)()
        ' The grid is unbound before building starts; if an exception occurs before the new table
        ' is bound below, the grid is left empty.
        dgReportData.DataSource = Nothing
        dgReportData.Refresh()
        SetGridProperties()
        Try
            ' With no argument, the report uses the form's current selection result in
            ' objReportSelectionInfo.
            If (resultinfo Is Nothing) Then
                resultinfo = objReportSelectionInfo
            End If
            ' The grid table has four text columns: Properties, the plural resource title, and the
            ' Reference and Compared value columns. For a resource title of "Page" they are
            ' "Properties", "Page(s)", "Reference Page" and "Compared Page".
            If Not tblGridData.Columns.Contains("Properties") Then
                tblGridData.Columns.Add("Properties")
            End If
            If Not tblGridData.Columns.Contains(SetComparedResource + "(s)") Then
                tblGridData.Columns.Add(SetComparedResource + "(s)")
            End If
            If Not tblGridData.Columns.Contains("Reference" & Space(1) & SetComparedResource) Then
                tblGridData.Columns.Add("Reference" & Space(1) & SetComparedResource)
            End If
            If Not tblGridData.Columns.Contains("Compared" & Space(1) & SetComparedResource) Then
                tblGridData.Columns.Add("Compared" & Space(1) & SetComparedResource)
            End If
            ' resultinfo is late-bound, so ComparedDataset and GetTargetFolder are resolved at run
            ' time. A result with no tables skips straight to binding an empty four-column grid.
            Dim IsResultAvailable As Boolean = False
            If resultinfo IsNot Nothing Then
                If resultinfo.ComparedDataset.Tables.Count > 0 Then
                    IsResultAvailable = True
                End If
            End If
            If IsResultAvailable Then


                If (resultinfo.ComparedDataset.Tables("Modified").Rows.Count > 0) Then
                    If resultinfo.ComparedDataset.Tables("Modified").Columns.Count > 0 Then
                        For Each col In resultinfo.ComparedDataset.Tables("Modified").Columns
                            ' Every column of the "Modified" table becomes a reported property
                            ' except the folder-name and site-name columns, which identify a row
                            ' rather than describe a difference. Duplicate names are added once.
                            If (Not (listReportingProperties.Contains(col.ToString()))) And (Not (col.ToString() = "Compared Folder Name")) And (Not (col.ToString() = _FOLDER_NAME_COLUMN_ALIAS)) And (Not (col.ToString() = "Web Site Name")) Then
                                listReportingProperties.Add(col.ToString())
                            End If
                        Next
                        For Each strFolderName In resultinfo.GetTargetFolder
                            ' A single-value row fills only the first column, Properties. This
                            ' gives a heading such as "Compare Page: A vs B", built from the
                            ' file-name parts of the reference path and the target folder.
                            tblGridData.Rows.Add("Compare" & Space(1) & SetComparedResource & ":" & Space(1) & Path.GetFileName(ReferenceReportDetailTextBox.Text) & Space(1) & "vs" & Space(1) & Path.GetFileName(strFolderName))
                            ' A fresh table per folder keeps each comparison's rows separate, so
                            ' the "No data mismatched" check applies to that folder alone. Its
                            ' column order differs from the grid table, but Merge matches columns
                            ' by name.
                            dtProcessedData = New DataTable
                            If Not dtProcessedData.Columns.Contains(SetComparedResource + "(s)") Then
                                dtProcessedData.Columns.Add(SetComparedResource + "(s)")
                            End If
                            If Not dtProcessedData.Columns.Contains("Properties") Then
                                dtProcessedData.Columns.Add("Properties")
                            End If
                            If Not dtProcessedData.Columns.Contains("Reference" & Space(1) & SetComparedResource) Then
                                dtProcessedData.Columns.Add("Reference" & Space(1) & SetComparedResource)
                            End If
                            If Not dtProcessedData.Columns.Contains("Compared" & Space(1) & SetComparedResource) Then
                                dtProcessedData.Columns.Add("Compared" & Space(1) & SetComparedResource)
                            End If

                            ' Only the last path segment of the folder is passed, and IsValidPair
                            ' receives that name as idtocheck.
                            GetRowInPairsExtraColumn(resultinfo, Path.GetFileName(strFolderName), listReportingProperties, dtProcessedData)
                            If (dtProcessedData.Rows.Count = 0) Then

                                tblGridData.Rows.Add(" No data mismatched")
                            End If
                            ' With no primary key on either table, Merge appends the folder's rows
                            ' after its heading row, keeping the heading-then-details order in the
                            ' grid.
                            tblGridData.Merge(dtProcessedData)
                        Next
                    End If
                End If
            End If
            dgReportData.DataSource = tblGridData
            dgReportData.ScrollBars = ScrollBars.Both
            SetGridProperties()
            DisableSorting()
            ' Sorting is turned off before the highlight calls, so the heading-then-detail row
            ' order they see is the order built above.
            HighlightDifference()
            ' The prefix passed here must match the heading text built in the folder loop.
            HighlightResourceName("Compare" & Space(1) & SetComparedResource & ":")
        Catch ex As Exception
            ' Errors are written to the log with the class and method name and then swallowed;
            ' callers never see a failure.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End Try

    End Sub
    ''' <summary>
    ''' This method shall disable the sorting of the Report, Although Sorting of contents can be enabled also.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DisableSorting()


        Try
            ' Columns are late-bound Objects, so each one is looked up again by its name to set
            ' its sort mode.
            For Each Column As Object In dgReportData.Columns
                dgReportData.Columns.Item(Column.name).SortMode = DataGridViewColumnSortMode.NotSortable
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try
    End Sub

    ''' <summary>
    '''  This method shall pass each column to another method GetColumnValuesCompareAll(), to compare the columns and store the column name in a Resource Table.
    ''' </summary>
    ''' <param name="resultinfo"></param>
    ''' <param name="idtocheck"></param>
    ''' <param name="tblComparedResource"></param>
    ''' <remarks></remarks>
    Private Sub GetRowInPairs(ByVal resultinfo As Object, ByVal idtocheck As String, ByVal ReportHeaders As List(Of String), ByRef tblComparedResource As DataTable)
        Dim idx As Integer = 0
        Dim tblGridsubGroup As New DataTable
        Dim col As DataColumn
        Dim currentIndex As Integer

        Try
            Dim IsResultAvailable As Boolean = False
            If resultinfo IsNot Nothing Then
                If resultinfo.ComparedDataset.Tables.Count > 0 Then
                    IsResultAvailable = True
                End If
            End If
            If IsResultAvailable Then


                ' Rows of "Modified" are treated as consecutive pairs: rows 0 and 1, then 2 and 3,
                ' and so on. The first row of each pair is passed to IsValidPair as rowtocheck and
                ' the second as referencedatarow.
                If (resultinfo.ComparedDataset.Tables("Modified").Rows.Count > 0) Then
                    Dim intCount As Integer = 0
                    ' The sub-group table copies every column name of "Modified", so ItemArray
                    ' values added below line up by position.
                    For Each col In resultinfo.ComparedDataset.Tables("Modified").Columns
                        If (Not (tblGridsubGroup.Columns.Contains((col.ToString())))) Then
                            tblGridsubGroup.Columns.Add((col.ToString()))
                        End If
                    Next
                    ' Worked example with 4 rows: intTotalRows is 3, idx takes 0 and then 2, so
                    ' two pairs are examined.
                    Dim intTotalRows As Integer = resultinfo.ComparedDataset.Tables("Modified").Rows.Count - 1
                    idx = intCount
                    While idx <= intTotalRows
                        Dim rowtocheck As DataRow = Nothing
                        Dim referencedatarow As DataRow = Nothing
                        Dim filterkey As Integer = 0
                        currentIndex = idx + 1
                        rowtocheck = resultinfo.ComparedDataset.Tables("Modified").Rows(idx)
                        referencedatarow = resultinfo.ComparedDataset.Tables("Modified").Rows(currentIndex)
                        ' A pair is copied only if IsValidPair accepts it for idtocheck. Both rows
                        ' are kept together so the later value comparison still sees them as a
                        ' pair.
                        If (IsValidPair(rowtocheck, referencedatarow, idtocheck)) Then
                            tblGridsubGroup.Rows.Add(rowtocheck.ItemArray)
                            tblGridsubGroup.Rows.Add(referencedatarow.ItemArray)
                        End If
                        idx = idx + 2
                    End While
                    ' The pairs are compared only after all of them have been collected, in one
                    ' call for the whole sub-group.
                    GetColumnValuesCompareAll(tblGridsubGroup, tblComparedResource, idtocheck, ReportHeaders)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try
    End Sub
    ''' <summary>
    '''  This method shall pass each column to another method GetColumnValuesCompareAllExtraColumn(), to compare the columns and store the column name in a Resource Table.
    ''' </summary>
    ''' <param name="resultinfo"></param>
    ''' <param name="idtocheck"></param>
    ''' <param name="tblComparedResource"></param>
    ''' <remarks></remarks>
    Private Sub GetRowInPairsExtraColumn(ByVal resultinfo As Object, ByVal idtocheck As String, ByVal ReportHeaders As List(Of String), ByRef tblComparedResource As DataTable)
        Dim idx As Integer = 0
        Dim tblGridsubGroup As New DataTable
        Dim col As DataColumn
        Dim currentIndex As Integer
        Try
            Dim IsResultAvailable As Boolean = False
            If resultinfo IsNot Nothing Then
                If resultinfo.ComparedDataset.Tables.Count > 0 Then
                    IsResultAvailable = True
                End If
            End If
            If IsResultAvailable Then


                ' Same pairing walk as GetRowInPairs. It differs only in handing the collected
                ' pairs to GetColumnValuesCompareAllExtraColumn, which is the version this file's
                ' report builder uses.
                If (resultinfo.ComparedDataset.Tables("Modified").Rows.Count > 0) Then
                    Dim intCount As Integer = 0
                    For Each col In resultinfo.ComparedDataset.Tables("Modified").Columns
                        If (Not (tblGridsubGroup.Columns.Contains((col.ToString())))) Then
                            tblGridsubGroup.Columns.Add((col.ToString()))
                        End If
                    Next
                    Dim intTotalRows As Integer = resultinfo.ComparedDataset.Tables("Modified").Rows.Count - 1
                    idx = intCount
                    While idx <= intTotalRows
                        Dim rowtocheck As DataRow = Nothing
                        Dim referencedatarow As DataRow = Nothing
                        Dim filterkey As Integer = 0
                        currentIndex = idx + 1
                        rowtocheck = resultinfo.ComparedDataset.Tables("Modified").Rows(idx)
                        referencedatarow = resultinfo.ComparedDataset.Tables("Modified").Rows(currentIndex)
                        If (IsValidPair(rowtocheck, referencedatarow, idtocheck)) Then
                            tblGridsubGroup.Rows.Add(rowtocheck.ItemArray)
                            tblGridsubGroup.Rows.Add(referencedatarow.ItemArray)
                        End If
                        idx = idx + 2
                    End While
                    ' tblComparedResource is the per-folder table created by
                    ' CollectCompareAllResourcesExtraColumn. The rows written into it are what
                    ' that method merges into the grid.
                    GetColumnValuesCompareAllExtraColumn(tblGridsubGroup, tblComparedResource, idtocheck, ReportHeaders)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try
    End Sub

#End Region
#Region "Column Value Compare Methods"

    ''' <summary>
    ''' This method focuses on the Values of the Columns and Compares them.
    ''' </summary>
    ''' <param name="processtable"></param>
    ''' <param name="tblmodifiedrecords"></param>
    ''' <param name="ComparedFolder"></param>
    ''' <remarks></remarks>
    Private Sub GetColumnValuesCompareAll(ByVal processtable As DataTable, ByRef tblmodifiedrecords As DataTable, ByVal ComparedFolder As String, ByVal Reportheaders As List(Of String))
        Dim intLastRow As Integer
        Dim lastrowarray() As String = Nothing
        Dim firstrowArray() As String = Nothing
        Dim intRowIndferenceReport As Integer
        Dim drtblComparedResource As DataRow
        Dim Property_Name As String

        Try

            ' One set of output rows is produced per reported property, in the order of
            ' Reportheaders, so the grid groups rows by property.
            For Each Property_Name In Reportheaders
                ' After this call, lastrowarray supplies the values for the Reference column and
                ' firstrowArray those for the Compared column at the same index.
                GetRowvaluesCompareAll(Property_Name, lastrowarray, firstrowArray, ComparedFolder, processtable)
                ' A property with no values array produces no rows.
                If (Not (lastrowarray Is Nothing)) Then
                    ' The loop stops one short of the array's end, so its last element is never
                    ' written. With 3 elements, indexes 0 and 1 become rows; with 1 element,
                    ' intLastRow is -1 and no rows are added.
                    intLastRow = lastrowarray.Length - 2
                    For intRowIndferenceReport = 0 To intLastRow
                        drtblComparedResource = Nothing
                        ' NewRow takes the target table's schema, so the column titles used below
                        ' must match those created by the caller.
                        drtblComparedResource = tblmodifiedrecords.NewRow
                        drtblComparedResource("Properties") = Property_Name
                        ' Empty strings are not written, so that cell stays DBNull and shows blank
                        ' in the grid. The plural-title column is never set here.
                        If (Not (lastrowarray(intRowIndferenceReport) = "")) Then
                            drtblComparedResource("Reference" & Space(1) & SetComparedResource) = lastrowarray(intRowIndferenceReport)
                        End If
                        If (Not (firstrowArray(intRowIndferenceReport) = "")) Then
                            drtblComparedResource("Compared" & Space(1) & SetComparedResource) = firstrowArray(intRowIndferenceReport)
                        End If
                        ' Each array index becomes its own row, repeating the property name in
                        ' Properties.
                        tblmodifiedrecords.Rows.Add(drtblComparedResource)
                    Next

                End If
            Next
        Catch ex As Exception
            ' A failure partway through keeps the rows already added to tblmodifiedrecords.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try
    End Sub
#End Region
End Class

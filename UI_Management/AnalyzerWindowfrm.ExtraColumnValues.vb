' Builds the rows of a modified-records comparison table for extra columns. The row-gathering
' routines walk source rows and sort them into two sides. The reference side holds rows whose
' "Compared Folder Name" equals the reference text box; every other row goes to the compared side.
' Each side's values are joined with SPLIT_CHARACTR and split back into parallel arrays returned
' ByRef. The column-building routines call a gatherer for each column name, then add one DataRow
' per array index, filling cells whose names depend on SetComparedResource. Errors are caught and
' written to the active error log rather than rethrown.
Imports ARK_Data_Management
Imports System.Reflection
Imports Pelvera.Office.Application.Logging

Partial Public Class AnalyzerWindowfrm
    Inherits System.Windows.Forms.Form
    Implements TrackFilterClass, ARK_Data_Management.IProcessingDialog

    ''' <summary>
    ''' Reads the "Modified" table of resultinfo through late binding, so resultinfo must expose
    ''' ComparedDataset at run time. For each side it collects the named column and the third column
    ''' in the same order, so streamsRefrence(i) and RefColumn(i) come from the same source row. If
    ''' resultinfo is Nothing, has no tables, or the Modified table is empty, the ByRef arrays keep
    ''' whatever the caller passed in.
    ''' </summary>
    Private Sub GetCorrespondingRowvaluesExtraColumn(ByVal name As String, ByRef streamsRefrence As String(), ByRef stremasCompared As String(), ByRef RefColumn As String(), ByRef CompColumn As String(), ByVal resultinfo As Object)
        Dim StrRef As String = String.Empty
        Dim StrComp As String = String.Empty
        Dim StrTempRef As String = String.Empty
        Dim StrTempComp As String = String.Empty
        Try
            If Not resultinfo Is Nothing AndAlso resultinfo.ComparedDataset.Tables.Count > 0 Then
                If resultinfo.ComparedDataset.Tables("Modified").Rows.Count > 0 Then
                    For Each row As System.Data.DataRow In resultinfo.ComparedDataset.Tables("Modified").Rows
                        If row.Item("Compared Folder Name") = ReferenceFileTextBox.Text Then
                            ' Every value is followed by the separator. With | standing for
                            ' SPLIT_CHARACTR, two reference rows "a" and "b" give "a|b|", which
                            ' splits to ("a","b",""), and callers skip that trailing empty
                            ' element.
                            StrRef = StrRef & row.Item(name) & SPLIT_CHARACTR
                            ' Item(2) is the third column by position, not by name, so the column
                            ' order of the Modified table matters here.
                            StrTempRef = StrTempRef & row.Item(2).ToString & SPLIT_CHARACTR
                        Else
                            StrComp = StrComp & row.Item(name) & SPLIT_CHARACTR
                            StrTempComp = StrTempComp & row.Item(2).ToString & SPLIT_CHARACTR
                        End If
                    Next
                    streamsRefrence = Split(StrRef, SPLIT_CHARACTR)
                    ' A side with no rows splits an empty string into a one-element array holding
                    ' "", so once any row exists neither side comes back Nothing.
                    stremasCompared = Split(StrComp, SPLIT_CHARACTR)
                    RefColumn = Split(StrTempRef, SPLIT_CHARACTR)
                    CompColumn = Split(StrTempComp, SPLIT_CHARACTR)
                End If
            End If
        Catch ex As Exception
            ' The outputs are assigned only after the loop, so an exception while reading rows
            ' leaves all four arrays as they were passed in.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Adds one row to tblmodifiedrecords per gathered entry for column colname, passing resultinfo
    ''' straight through to GetCorrespondingRowvaluesExtraColumn.
    ''' </summary>
    Private Sub GetCorrespondingColumnvaluesExtraColumn(ByVal colname As String, ByVal resultinfo As Object, ByVal tblmodifiedrecords As DataTable)
        Dim RefHeader() As String = Nothing
        Dim CompHeader() As String = Nothing
        Dim RefColumn() As String = Nothing
        Dim CompColumn() As String = Nothing
        Try
            GetCorrespondingRowvaluesExtraColumn(colname, RefHeader, CompHeader, RefColumn, CompColumn, resultinfo)
            ' Length - 2 skips the trailing empty element. The longer side sets the count; a side
            ' with fewer entries leaves its cells empty. If RefHeader was left as Nothing, the
            ' exception is caught and logged.
            For index As Integer = 0 To System.Math.Max(RefHeader.Length, CompHeader.Length) - 2
                ' Example: two reference rows and one compared row give arrays of length 3 and 2,
                ' so the loop runs for index 0 and 1. At index 1 the compared array holds only the
                ' trailing "", so that Compared cell stays empty.
                Dim HeaderRow As DataRow = Nothing
                HeaderRow = tblmodifiedrecords.NewRow()
                HeaderRow.Item("Properties") = colname
                If index < RefHeader.Length AndAlso RefHeader(index) <> "" Then
                    HeaderRow.Item("Reference" & " " & SetComparedResource) = RefHeader(index)
                End If
                If index < CompHeader.Length AndAlso CompHeader(index) <> "" Then
                    HeaderRow.Item("Compared" & " " & SetComparedResource) = CompHeader(index)
                End If
                ' The "(s)" cell is filled only from the reference side's third-column values.
                If index < RefColumn.Length AndAlso RefColumn(index) <> "" Then
                    HeaderRow.Item(SetComparedResource & "(s)") = RefColumn(index)
                End If
                tblmodifiedrecords.Rows.Add(HeaderRow)
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Same grouping as GetCorrespondingRowvaluesExtraColumn, but over the rows of
    ''' tableforprocessing supplied by the caller. An empty table leaves all four ByRef arrays
    ''' unchanged.
    ''' </summary>
    Private Sub GetRowvaluesCompareAllExtraColumn(ByVal name As String, ByRef streamsRefrence As String(), ByRef stremasCompared As String(), ByRef ReferenceCol As String(), ByRef ComparedCol As String(), ByVal ComparedFolder As String, ByVal tableforprocessing As DataTable)
        Dim StrRef As String = String.Empty
        Dim StrComp As String = String.Empty
        Dim StrTempRef As String = String.Empty
        Dim StrTempComp As String = String.Empty
        Try
            If tableforprocessing.Rows.Count > 0 Then
                For Each row As DataRow In tableforprocessing.Rows
                    If row.Item("Compared Folder Name") = ReferenceFileTextBox.Text Then
                        StrRef = StrRef & row.Item(name) & SPLIT_CHARACTR
                        StrTempRef = StrTempRef & row.Item(2).ToString & SPLIT_CHARACTR
                    Else
                        StrComp = StrComp & row.Item(name) & SPLIT_CHARACTR
                        StrTempComp = StrTempComp & row.Item(2).ToString & SPLIT_CHARACTR
                    End If
                Next
                streamsRefrence = Split(StrRef, SPLIT_CHARACTR)
                stremasCompared = Split(StrComp, SPLIT_CHARACTR)
                ReferenceCol = Split(StrTempRef, SPLIT_CHARACTR)
                ComparedCol = Split(StrTempComp, SPLIT_CHARACTR)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try
    End Sub



    Private Sub GetColumnValuesCompareAllExtraColumn(ByVal processtable As DataTable, ByRef tblmodifiedrecords As DataTable, ByVal ComparedFolder As String, ByVal Reportheaders As List(Of String))
        ' The arrays are declared once, outside the header loop. When processtable has rows, each
        ' call reassigns all four; when it has none, they stay Nothing and no rows are added for
        ' any header.
        Dim ReferenceHeader(), ComparedHeader(), refcol(), compcol() As String
        ReferenceHeader = Nothing
        ComparedHeader = Nothing
        refcol = Nothing
        compcol = Nothing
        Try
            For Each colname As String In Reportheaders
                GetRowvaluesCompareAllExtraColumn(colname, ReferenceHeader, ComparedHeader, refcol, compcol, ComparedFolder, processtable)
                If Not ReferenceHeader Is Nothing Then  'Add Modified Rows to Table

                    ' The loop length comes from the reference side alone, while ComparedHeader
                    ' and refcol are indexed without a length check. The code therefore expects
                    ' those arrays to be at least as long as ReferenceHeader. Otherwise the
                    ' exception is caught below, and the remaining headers in Reportheaders are
                    ' not processed.
                    For index As Integer = 0 To ReferenceHeader.Length - 2
                        Dim HeaderRow As DataRow = Nothing
                        HeaderRow = tblmodifiedrecords.NewRow()
                        HeaderRow.Item("Properties") = colname
                        If ReferenceHeader(index) <> "" Then
                            HeaderRow.Item("Reference" & " " & SetComparedResource) = ReferenceHeader(index)
                        End If
                        If ComparedHeader(index) <> "" Then
                            HeaderRow.Item("Compared" & " " & SetComparedResource) = ComparedHeader(index)
                        End If
                        If refcol(index) <> "" Then
                            HeaderRow.Item(SetComparedResource & "(s)") = refcol(index)
                        End If
                        tblmodifiedrecords.Rows.Add(HeaderRow)
                    Next
                End If
            Next

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Reduced form of GetCorrespondingRowvaluesExtraColumn that collects only the named column for
    ''' each side. It leaves the same trailing empty element and leaves the outputs untouched when
    ''' there is nothing to read.
    ''' </summary>
    Private Sub GetCorrespondingRowvalues(ByVal name As String, ByRef streamsRefrence As String(), ByRef stremasCompared As String(), ByVal resultinfo As Object)
        Dim StrRef As String = String.Empty
        Dim StrComp As String = String.Empty
        Try
            If Not resultinfo Is Nothing AndAlso resultinfo.ComparedDataset.Tables.Count > 0 Then
                If resultinfo.ComparedDataset.Tables("Modified").Rows.Count > 0 Then
                    For Each row As System.Data.DataRow In resultinfo.ComparedDataset.Tables("Modified").Rows
                        If row.Item("Compared Folder Name") = ReferenceFileTextBox.Text Then
                            StrRef = StrRef & row.Item(name) & SPLIT_CHARACTR
                        Else
                            StrComp = StrComp & row.Item(name) & SPLIT_CHARACTR
                        End If
                    Next
                    streamsRefrence = Split(StrRef, SPLIT_CHARACTR)
                    stremasCompared = Split(StrComp, SPLIT_CHARACTR)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try
    End Sub


End Class

' Builds the modified-records view of the form by turning the rows of the compared dataset's
' "Modified" table into a property-by-property table with a Reference and a Compared column, bound
' to dgReportData. CollectModifiedRecords and CollectModifiedRecordsExtraColumn gather the
' property column names and pass each one, with one shared DataTable, to a per-property helper.
' They then bind that table and call SetGridProperties, DisableSorting and HighlightDifference in
' that order. HighlightDifference relies on the column order built here, comparing columns 1 and
' 2, or columns 2 and 3 when IsExtraColumn is true. MergeSelectedRow and HighlightResourceName are
' further styling helpers for cell painting and for the first column.
Imports Pelvera.Office.Application.Logging
Imports ARK_Data_Management

Partial Public Class AnalyzerWindowfrm
    Inherits System.Windows.Forms.Form
    Implements TrackFilterClass, ARK_Data_Management.IProcessingDialog

#Region "Variables Declaration"
    ''' <summary>
    ''' Bold and underlined version of the grid's default font, created once by HighlightDifference
    ''' and then reused for every differing cell on later calls.
    ''' </summary>
    Private _highlightFont As Font
#End Region
#Region "Get values of a specific fields from all modified records"

    ''' <summary>
    ''' Sorts the value of column name from each row into two lists: rows whose "Compared Folder
    ''' Name" equals the reference text box go to the reference side, and all others go to the
    ''' compared side.
    ''' </summary>
    Private Sub GetRowvaluesCompareAll(ByVal name As String, ByRef streamsRefrence() As String, ByRef stremasCompared() As String, ByVal ComparedFolder As String, ByVal tableforprocessing As DataTable)
        Dim strCompared As String = String.Empty
        Dim strRefrence As String = String.Empty
        Try

            ' With no rows, both ByRef arrays are left exactly as the caller passed them.
            If tableforprocessing.Rows.Count > 0 Then
                For Each row As DataRow In tableforprocessing.Rows
                    If row.Item(("Compared Folder Name")) = ReferenceFileTextBox.Text Then
                        ' Each value is followed by the separator, so the split ends with an empty
                        ' element; for example, values a and b give "a|b|" and then {"a", "b",
                        ' ""}.
                        strRefrence &= row.Item(name) & SPLIT_CHARACTR
                    Else
                        strCompared &= row.Item(name) & SPLIT_CHARACTR
                    End If
                Next

                streamsRefrence = Split(strRefrence, SPLIT_CHARACTR)
                stremasCompared = Split(strCompared, SPLIT_CHARACTR)
            End If
        Catch ex As Exception
            ' Failures are logged with "ARKAT-" plus the class and method names, and the ByRef
            ' arrays keep whatever they held before the failing step.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when either row of the pair carries tocheckid in its "Compared Folder Name"
    ''' column, and False when neither does.
    ''' </summary>
    Public Function IsValidPair(ByVal evenrow As DataRow, ByVal oddrow As DataRow, ByVal tocheckid As String) As Boolean
        Dim IsValid As String = Nothing
        Try
            If String.Equals(evenrow.Item(("Compared Folder Name")).ToString(), tocheckid) Then
                IsValid = True
            ElseIf String.Equals(oddrow.Item(("Compared Folder Name")).ToString(), tocheckid) Then
                IsValid = True
            Else
                IsValid = False
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try
        Return IsValid
    End Function

#End Region

#Region "Collect all modified records and column names"
    ''' <summary>
    ''' When no argument is given, falls back to objReportSelectionInfo; the object is late bound,
    ''' so ComparedDataset and its "Modified" table are looked up at run time.
    ''' </summary>
    Private Sub CollectModifiedRecords(Optional ByVal resultInfo As Object = Nothing)
        ' Get results after comparing two sets of reports.
        Cursor.Current = Cursors.WaitCursor

        Dim tblmodifiedrecords As DataTable = New DataTable
        Dim listcolname As List(Of String) = New List(Of String)
        Dim key As String

        ' Restore data grid
        dgReportData.DataSource = Nothing
        dgReportData.Refresh()
        SetGridProperties()

        Try
            If resultInfo Is Nothing Then
                resultInfo = objReportSelectionInfo
            End If

            If Not tblmodifiedrecords.Columns.Contains("Properties") Then
                tblmodifiedrecords.Columns.Add("Properties")
            End If

            If Not tblmodifiedrecords.Columns.Contains("Reference" & Space(1) & SetComparedResource) Then
                tblmodifiedrecords.Columns.Add("Reference" & Space(1) & SetComparedResource)
            End If

            If Not tblmodifiedrecords.Columns.Contains("Compared" & Space(1) & SetComparedResource) Then
                tblmodifiedrecords.Columns.Add("Compared" & Space(1) & SetComparedResource)
            End If


            ' When there are no modified rows or columns, the table still gets its three header
            ' columns and is bound empty, so the grid is cleared rather than left stale.
            If Not resultInfo Is Nothing AndAlso (resultInfo.ComparedDataset.Tables.Count > 0) AndAlso resultInfo.ComparedDataset.Tables("Modified").Rows.Count > 0 AndAlso resultInfo.ComparedDataset.Tables("Modified").Columns.Count > 0 Then

#Region "Collect modified column names"
                'loop through all modified columns and fetch column names
                For Each col As DataColumn In resultInfo.ComparedDataset.Tables("Modified").Columns
                    ' Folder-name columns only identify which side a row came from, so they are
                    ' skipped and never become properties; duplicate names are added once.
                    If Not listcolname.Contains(col.ToString()) And (col.ToString() <> "Compared Folder Name" And col.ToString() <> _FOLDER_NAME_COLUMN_ALIAS) Then
                        listcolname.Add(col.ToString())
                    End If
                Next

#End Region

#Region "Transpose modified record set"
                'get the modified rows into data table colname vs properties values
                For Each key In listcolname
                    ' Each property name becomes one or more rows in tblmodifiedrecords, giving
                    ' the transposed layout of Properties, Reference and Compared.
                    GetCorrespondingColumnvalues(key, resultInfo, tblmodifiedrecords)
                Next
#End Region
            End If

            dgReportData.DataSource = tblmodifiedrecords

            ' Grid settings are applied again after binding, and HighlightDifference runs last
            ' because it styles cells that exist only once the table is bound.
            SetGridProperties()
            DisableSorting()
            HighlightDifference()

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        Finally
            ' Resetting the cursor in Finally restores it even when an exception was logged.
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Turning off AllowUserToAddRows means the grid holds no placeholder new row, so the RowCount
    ''' loops in HighlightDifference see only data rows; EditProgrammatically keeps users from
    ''' editing the results.
    ''' </summary>
    Private Sub SetGridProperties()
        dgReportData.ScrollBars = ScrollBars.Both
        dgReportData.Dock = DockStyle.Fill
        dgReportData.BorderStyle = BorderStyle.Fixed3D
        dgReportData.AllowUserToAddRows = False
        dgReportData.AllowUserToDeleteRows = False
        dgReportData.EditMode = DataGridViewEditMode.EditProgrammatically
        dgReportData.ColumnHeadersVisible = True
        dgReportData.BringToFront()
        dgReportData.Refresh()
    End Sub

#End Region

#Region "Collect all modified records and column names for HD Reports"
    ''' <summary>
    ''' Does the same job as CollectModifiedRecords, but with a fourth column placed between
    ''' Properties and Reference.
    ''' </summary>
    Private Sub CollectModifiedRecordsExtraColumn(Optional ByVal resultInfo As Object = Nothing)
        ' Get results after comparing two sets of reports.
        Cursor.Current = Cursors.WaitCursor

        Dim tblmodifiedrecords As DataTable = New DataTable
        Dim listcolname As List(Of String) = New List(Of String)

        ' Restore data grid
        dgReportData.DataSource = Nothing
        dgReportData.Refresh()

        SetGridProperties()

        Try
            If resultInfo Is Nothing Then
                resultInfo = objReportSelectionInfo
            End If

            If Not tblmodifiedrecords.Columns.Contains("Properties") Then
                tblmodifiedrecords.Columns.Add("Properties")
            End If

            ' Because this column is added second, Reference and Compared become columns 2 and 3,
            ' which are the indexes HighlightDifference uses when IsExtraColumn is true.
            If Not tblmodifiedrecords.Columns.Contains(SetComparedResource & "(s)") Then
                tblmodifiedrecords.Columns.Add(SetComparedResource & "(s)")
            End If


            If Not tblmodifiedrecords.Columns.Contains("Reference" & Space(1) & SetComparedResource) Then
                tblmodifiedrecords.Columns.Add("Reference" & Space(1) & SetComparedResource)
            End If

            If Not tblmodifiedrecords.Columns.Contains("Compared" & Space(1) & SetComparedResource) Then
                tblmodifiedrecords.Columns.Add("Compared" & Space(1) & SetComparedResource)
            End If

            If Not resultInfo Is Nothing AndAlso (resultInfo.ComparedDataset.Tables.Count > 0) AndAlso resultInfo.ComparedDataset.Tables("Modified").Rows.Count > 0 AndAlso resultInfo.ComparedDataset.Tables("Modified").Columns.Count > 0 Then

                'loop through all modified columns and fetch column names
                For Each col As DataColumn In resultInfo.ComparedDataset.Tables("Modified").Columns
                    ' "Web Site Name" is skipped here in addition to the folder-name columns, so
                    ' it never appears as a property row.
                    If Not listcolname.Contains(col.ToString()) And (col.ToString() <> "Compared Folder Name" And col.ToString() <> _FOLDER_NAME_COLUMN_ALIAS) And (col.ToString() <> "Web Site Name") Then
                        listcolname.Add(col.ToString())
                    End If
                Next

#Region "Collect compared results for extra column"

                For Each key As String In listcolname
                    GetCorrespondingColumnvaluesExtraColumn(key, resultInfo, tblmodifiedrecords)
                Next
#End Region
            End If

            dgReportData.DataSource = tblmodifiedrecords
            SetGridProperties()
            DisableSorting()
            HighlightDifference()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Sub

#End Region

#Region "GridView Methods"

    ''' <summary>
    ''' Paints cells of one column so that a run of equal values looks like a single merged cell;
    ''' for values A, A, B, row 0 draws "A" with no bottom line, row 1 draws no text but gets a
    ''' bottom line, and row 2 draws "B".
    ''' </summary>
    Public Sub MergeSelectedRow(ByVal DataGridView As DataGridView, ByVal ColumnIndex As Integer, ByVal e As DataGridViewCellPaintingEventArgs)
        ' On Error Resume Next makes any failing statement pass on to the next one, so painting
        ' never raises out of the handler.
        On Error Resume Next
        If e.ColumnIndex = ColumnIndex AndAlso e.RowIndex <> -1 Then
            Using gridBrush As Brush = New SolidBrush(DataGridView.GridColor), backColorBrush As Brush = New SolidBrush(e.CellStyle.BackColor)
                Using gridLinePen As Pen = New Pen(gridBrush)

                    ' Erase the cell
                    e.Graphics.FillRectangle(backColorBrush, e.CellBounds)

                    ' Draw the bottom grid line for cell
                    If e.RowIndex < DataGridView.Rows.Count - 1 AndAlso _
                        DataGridView.Rows(e.RowIndex + 1).Cells(ColumnIndex).Value.ToString() <> e.Value.ToString() Then

                        ' On the last row the bottom line is never drawn, because the row-index
                        ' test fails before the values are compared.
                        e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
                    End If

                    ' Draw the right grid line for cell
                    e.Graphics.DrawLine(gridLinePen, e.CellBounds.Right - 1, e.CellBounds.Top, e.CellBounds.Right - 1, e.CellBounds.Bottom)

                    ' Draw the inherited content of cell 
                    If Not (e.Value Is Nothing) Then
                        If e.RowIndex <= 0 OrElse _
                         DataGridView.Rows(e.RowIndex - 1).Cells(ColumnIndex).Value.ToString() <> e.Value.ToString() Then

                            e.Graphics.DrawString(CStr(e.Value), e.CellStyle.Font, Brushes.Black, e.CellBounds.X + 2, e.CellBounds.Y + 5, StringFormat.GenericDefault)
                        End If
                    End If

                    ' Marks the event handled so the grid's default painting does not draw over
                    ' the custom drawing.
                    e.Handled = True
                End Using
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Shades a row light gray when its first cell contains formatstring; an exception stops the
    ''' scan where it occurs, and rows already shaded stay shaded.
    ''' </summary>
    Public Sub HighlightResourceName(ByVal formatstring As String)
        Dim optionvalue As Boolean = False
        Dim name As String
        Dim rownumber As Long
        Try
            If dgReportData.Rows.Count > 0 Then

                For rownumber = 0 To dgReportData.Rows.Count - 1

                    name = dgReportData.Rows(rownumber).Cells(0).Value

                    If name.Contains(formatstring) Then
                        dgReportData.Rows(rownumber).DefaultCellStyle.BackColor = Color.LightGray
                    End If
                Next
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when the grid had rows and styling finished without error; an empty grid
    ''' returns False and is left unchanged.
    ''' </summary>
    Public Function HighlightDifference() As Boolean
        Dim blnSuccess As Boolean = False
        Dim i As Long
        Try
            If dgReportData.Rows.Count > 0 Then
                For i = 0 To dgReportData.Rows.Count - 1
                    ' Starts at column 1 so the Properties column is left as it is; DBNull cells
                    ' become empty strings so the comparison below compares strings.
                    For j = 1 To dgReportData.ColumnCount - 1
                        If (IsDBNull(dgReportData.Rows(i).Cells(j).Value())) Then
                            dgReportData.Rows(i).Cells(j).Value = ""
                        End If
                    Next
                Next

                If _highlightFont Is Nothing Then
                    _highlightFont = New Font(dgReportData.DefaultCellStyle.Font, FontStyle.Bold Or FontStyle.Underline)
                End If
                If Not IsExtraColumn Then
                    For i = 0 To dgReportData.RowCount - 1
                        ' For example, a Reference value of "10" and an empty Compared value
                        ' differ, so both cells turn red and take the highlight font.
                        If dgReportData.Rows(i).Cells(1).Value <> dgReportData.Rows(i).Cells(2).Value Then
                            dgReportData.Rows(i).Cells(1).Style.ForeColor = Color.Red
                            dgReportData.Rows(i).Cells(2).Style.ForeColor = Color.Red
                            dgReportData.Rows(i).Cells(1).Style.Font = _highlightFont
                            dgReportData.Rows(i).Cells(2).Style.Font = _highlightFont
                        End If
                    Next
                Else
                    For i = 0 To dgReportData.RowCount - 1
                        If dgReportData.Rows(i).Cells(2).Value <> dgReportData.Rows(i).Cells(3).Value Then
                            dgReportData.Rows(i).Cells(2).Style.ForeColor = Color.Red
                            dgReportData.Rows(i).Cells(3).Style.ForeColor = Color.Red
                            dgReportData.Rows(i).Cells(2).Style.Font = _highlightFont
                            dgReportData.Rows(i).Cells(3).Style.Font = _highlightFont
                        End If
                    Next
                End If
                dgReportData.Refresh()
                blnSuccess = True
            End If

        Catch ex As Exception
            blnSuccess = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try
        Return blnSuccess
    End Function

#End Region

#Region "Get Corresponding Column Values"

    ''' <summary>
    ''' Relies on GetCorrespondingRowvalues to fill the two arrays; if either array is still
    ''' Nothing, reading Length throws and no rows are added for this property.
    ''' </summary>
    Private Sub GetCorrespondingColumnvalues(ByVal colname As String, ByVal resultinfo As Object, ByVal tblmodifiedrecords As DataTable)
        Dim valuesCompared() As String = Nothing
        Dim valuesRefrence() As String = Nothing
        Dim i As Integer
        Dim dr As DataRow

        Try
            'get the modified rows into data table colname vs properties values
            GetCorrespondingRowvalues(colname, valuesRefrence, valuesCompared, resultinfo)

            ' Stops one short of the end, so the trailing element from the split never becomes a
            ' row. The longer side sets the count; a side with fewer values leaves its cell empty.
            For i = 0 To System.Math.Max(valuesRefrence.Length, valuesCompared.Length) - 2
                dr = Nothing
                dr = tblmodifiedrecords.NewRow()
                dr.Item("Properties") = colname

                ' An empty value leaves the cell DBNull, which HighlightDifference later turns
                ' into an empty string; for example, reference {"a", "b", ""} and compared {"c",
                ' ""} give a Max of 3, so i runs 0 to 1 and produces rows (a, c) and (b, empty).
                If i < valuesRefrence.Length AndAlso Not valuesRefrence(i) = "" Then
                    dr.Item("Reference" & Space(1) & SetComparedResource) = valuesRefrence(i)
                End If

                If i < valuesCompared.Length AndAlso Not valuesCompared(i) = "" Then
                    dr.Item("Compared" & Space(1) & SetComparedResource) = valuesCompared(i)
                End If

                tblmodifiedrecords.Rows.Add(dr)

            Next

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try
    End Sub


#End Region

End Class

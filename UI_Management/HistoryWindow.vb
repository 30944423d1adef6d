' Shows a history of earlier report comparisons in a grid and opens a stored comparison result in
' an analyzer window. ShowHistory takes the caller's dataset, trims and tags its first table, and
' hands it to ApplyDataSourceToGridView, which rewrites names and dates in place and binds the
' grid. The Load handler then cuts the two folder columns down to their last directory name and
' keeps the full paths in tooltips. The cell-click handler reads those tooltips and the hidden
' result columns back, so the column order and the Load step must run before any click.
Imports System.IO
Imports System.Reflection
Imports ARK_Data_Management
Imports Pelvera.Office.Application.Logging

Public Class HistoryWindow
    ''' <summary>
    ''' Set once by the constructor and checked by ShowHistory, which does nothing unless a file
    ''' exists at this path.
    ''' </summary>
    Private _errorLogFilePath As String
    Private _productName As String
    ''' <summary>
    ''' Name of the column that ShowHistory adds to the table; the click and mouse-move handlers
    ''' find the link column by this name.
    ''' </summary>
    Private Const _LINK_COLUMN_NAME = "Output_Link"
    Private Const _LINK_COLUMN_CONTENT = "Show Output"

    Private _objreportselectionifo As ReportSelectionInfo = New ReportSelectionInfo
    ''' <summary>
    ''' Friend, so other code in the assembly can reach it; nothing in this class reads or writes
    ''' it.
    ''' </summary>
    Friend comparedDataSet As New DataSet


#Region "Constructors"
    Public Sub New(ByVal errorLogFilePath As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        _errorLogFilePath = errorLogFilePath
    End Sub
#End Region

#Region "Reformat the Header names"
    Private Sub ReformatHistoryHeaders()
        If dgHistory.ColumnHeadersVisible Then
            dgHistory.Columns("Report_Name").HeaderText = "Report Name"
            dgHistory.Columns("Reference_Folder").HeaderText = "Reference Folder"
            dgHistory.Columns("Reference_Report_Date").HeaderText = "Reference Report Date"
            dgHistory.Columns("Compared_Folder").HeaderText = " Compared Folder"
            dgHistory.Columns("Compared_Report_Date").HeaderText = "Compared Report Date"
            dgHistory.Columns(_LINK_COLUMN_NAME).HeaderText = "Output Link"
        End If
    End Sub
#End Region

#Region "TO show history"
    Public Function ShowHistory(ByRef comparedFilesListDataset As DataSet, ByVal productName As String) As Boolean

        ' Stays False unless a row survives the checks below; each failed outer check leaves it
        ' False without logging.
        ShowHistory = False

        Try
            ' Set the global variables for the current product
            _productName = productName

            If (File.Exists(_errorLogFilePath)) Then

                If (Not comparedFilesListDataset Is Nothing) Then
                    If (comparedFilesListDataset.Tables.Count > 0) Then

                        ' If there are no record in result table, the no rows are returned
                        If (comparedFilesListDataset.Tables(0).Rows.Count > 0) Then
                            ' A first row whose reference date converts to "12:00:00 AM" is
                            ' dropped, but only when another row remains; e.g. two rows become one
                            ' shown row, while a single such row gives False and the "empty" log
                            ' entry below.
                            If (CStr(comparedFilesListDataset.Tables(0).Rows(0).Item("Reference_Report_Date")) = "12:00:00 AM") Then
                                If (comparedFilesListDataset.Tables(0).Rows.Count > 1) Then
                                    ' Removes the row from the caller's table itself, because the
                                    ' dataset is passed ByRef and not copied here.
                                    comparedFilesListDataset.Tables(0).Rows.RemoveAt(0)
                                    ShowHistory = True
                                End If
                            Else
                                ShowHistory = True
                            End If

                            If (ShowHistory) Then

                                ' Adds the column to the caller's table; calling again with the
                                ' same dataset would add a duplicate column name, which throws, is
                                ' caught below and returns False.
                                comparedFilesListDataset.Tables(0).Columns.Add(_LINK_COLUMN_NAME)

                                For rowIndex As Integer = 0 To comparedFilesListDataset.Tables(0).Rows.Count - 1
                                    comparedFilesListDataset.Tables(0).Rows(rowIndex).Item(_LINK_COLUMN_NAME) = _LINK_COLUMN_CONTENT
                                Next

                                ' Binding must happen before the style line below, because the
                                ' grid column for the link only exists once the table is bound.
                                ApplyDataSourceToGridView(comparedFilesListDataset.Tables(0))

                                dgHistory.Columns(_LINK_COLUMN_NAME).DefaultCellStyle.ForeColor = Color.Blue
                                dgHistory.Refresh()

                            Else
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err().Number, "Compared files list is empty.")
                            End If


                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ShowHistory = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err().Number, ex.Message)

        End Try

    End Function

#End Region

#Region "TO Bind history parameters to Data Grid"
    ''' <summary>
    ''' Assumes fixed positions in each row: 0 is the report name, 2 the reference date and 4 the
    ''' compared date. A value that CDate cannot convert throws, so the loop stops, the grid is not
    ''' bound, and the error is only logged.
    ''' </summary>
    Private Sub ApplyDataSourceToGridView(ByVal resultTable As DataTable)
        Try
            dgHistory.Visible = True
            dgHistory.Dock = DockStyle.Fill
            dgHistory.AutoGenerateColumns = True

            ' To rename .CSV/csv in the data grid view in the report name column
            For Each jtemp In resultTable.Rows
                ' Dates are read before column 0 is touched so both raw values are parsed from the
                ' table's original text.
                Dim tempReferenceDateval As Date = CDate(jtemp(2).ToString)
                Dim tempComparedDateVal As Date = CDate(jtemp(4).ToString)
                Dim spltval As String()
                spltval = New String(10) {}
                ' Keeps only the text before the first ".CSV", e.g. "Sales.CSV" becomes "Sales";
                ' the lower-case check below runs too, so either casing is stripped.
                If jtemp(0).Contains(".CSV") Then
                    spltval = Split(jtemp(0), ".CSV")
                    jtemp(0) = spltval(0).ToString()
                End If
                If jtemp(0).Contains(".csv") Then
                    spltval = Split(jtemp(0), ".csv")
                    jtemp(0) = spltval(0).ToString()
                End If

                ' Shows weekday, short month, day, year and 12-hour time followed by the AM/PM
                ' designator.
                jtemp(2) = Format(tempReferenceDateval, "dddd, MMM d yyyy hh:mm:ss tt")
                jtemp(4) = Format(tempComparedDateVal, "dddd, MMM d yyyy hh:mm:ss tt")

            Next

            ' Binding happens after the rewrite loop so the grid shows the edited names and dates.
            dgHistory.DataSource = resultTable

            'Formatting header and coloumn tp hide the compared results and the time stamp
            dgHistory.Columns("Compared_Results").Visible = False
            dgHistory.Columns("Compared_Results_Generated_On").Visible = False
            dgHistory.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
            dgHistory.BorderStyle = BorderStyle.Fixed3D
            dgHistory.AllowUserToAddRows = False
            dgHistory.AllowUserToDeleteRows = False
            ' Cells can only be changed from code, so the Load handler can still rewrite folder
            ' cells while users cannot.
            dgHistory.EditMode = DataGridViewEditMode.EditProgrammatically
            dgHistory.ColumnHeadersVisible = True
            dgHistory.ScrollBars = ScrollBars.Both
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err().Number, ex.Message)

        End Try
    End Sub
#End Region

#Region "TO Double coats data using string"
    ''' <summary>
    ''' Wraps the value's text in double quotes, e.g. abc becomes "abc"; a null value throws when
    ''' ToString is called.
    ''' </summary>
    Private Function DblQuotes(ByVal data As Object) As String
        Return """" & data.ToString & """"
    End Function
#End Region

#Region "When clicking the cell, the corresponding DataGridView is shown"
    ''' <summary>
    ''' Opens the analyzer for the clicked row only when the link column is clicked, the result file
    ''' exists, UpdateDataInGridView succeeds, and the file's last write time, as text, equals the
    ''' stored generated-on value. A mismatched timestamp ends silently with no window and no log
    ''' entry.
    ''' </summary>
    Private Sub dgHistory_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgHistory.CellContentClick
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Dim referenceReportFolderPath As String = String.Empty
        Dim comparedReportFolderPath As String = String.Empty
        Dim outputFile As String = String.Empty
        ' Created on every call, even for clicks outside the link column, but shown only when all
        ' checks pass.
        Dim anlyser As New AnalyzerWindowfrm(Nothing)
        Dim strexactfiltered As String = String.Empty
        Dim childproductname As String = String.Empty
        Try
            ' Header clicks report row index -1 and are ignored here.
            If e.RowIndex >= 0 Then

                'If user wants this window, click this cell through content link.
                If e.ColumnIndex = Me.dgHistory.Columns(_LINK_COLUMN_NAME).Index Then

                    ' Reads the tooltip, not the value, because the Load handler shortened the
                    ' cell value to one folder name and kept the full path in the tooltip.
                    referenceReportFolderPath = dgHistory(dgHistory.Columns("Reference_Folder").Index, e.RowIndex).ToolTipText
                    comparedReportFolderPath = dgHistory(dgHistory.Columns("Compared_Folder").Index, e.RowIndex).ToolTipText
                    outputFile = dgHistory(dgHistory.Columns("Compared_Results").Index, e.RowIndex).Value
                    Dim outputCreatedDateInString As String = dgHistory(dgHistory.Columns("Compared_Results_Generated_On").Index, e.RowIndex).Value

                    If File.Exists(outputFile) Then
                        If UpdateDataInGridView(referenceReportFolderPath, comparedReportFolderPath, outputFile) Then
                            If outputCreatedDateInString = CStr(GetFileLastModifiedTime(outputFile)) Then
                                anlyser.IsHistroyWindowEnabled = True
                                anlyser.OutputFile = outputFile
                                anlyser.targetfile = comparedReportFolderPath
                                anlyser.referenceFile = referenceReportFolderPath
                                anlyser.GetHistoryWindow(anlyser.referenceFile, anlyser.targetfile, anlyser.OutputFile)
                                Dim ChildProduct As String = String.Empty
                                ChildProduct = Getparent(Path.GetFileNameWithoutExtension(comparedReportFolderPath))

                                Dim RootProduct As String = GetRootparent(ChildProduct)
                                ChildProduct = String.Empty
                                ChildProduct = Getparent(Path.GetFileNameWithoutExtension(comparedReportFolderPath))
                                RootProduct = String.Empty
                                RootProduct = GetRootparent(ChildProduct)

                                ' Populating the Report Name in the Analyze window.
                                If Not anlyser.tvwreports.Nodes.ContainsKey(Product & RootProduct) Then
                                    anlyser.tvwreports.Nodes.Add(Product & RootProduct, RootProduct)
                                End If
                                If Not anlyser.tvwreports.Nodes(Product & RootProduct).Nodes.ContainsKey(Product & ChildProduct) Then
                                    anlyser.tvwreports.Nodes(Product & RootProduct).Nodes.Add(Product & ChildProduct, ChildProduct)
                                End If
                                ' For this product the report label is the file name up to the
                                ' first "[" when one is present, e.g. "Summary[2].csv" gives
                                ' "Summary"; otherwise the whole file name with extension is used.
                                If Product = "ARKSP" Then
                                    Dim filewithextension As String = System.IO.Path.GetFileName(comparedReportFolderPath)
                                    If filewithextension.Contains("[") Then
                                        Dim sarray As String() = filewithextension.Split("["c)
                                        anlyser.CurrentReportLabel.Text = sarray(0)
                                        anlyser.tvwreports.Nodes(Product & RootProduct).Nodes(ModFunction.Product & ChildProduct).Nodes.Add(sarray(0))
                                        anlyser.tvwreports.SelectedNode = anlyser.tvwreports.Nodes((ModFunction.Product & RootProduct)).Nodes(ModFunction.Product & ChildProduct).FirstNode
                                        anlyser.tvwreports.SelectedNode = anlyser.tvwreports.Nodes(0).FirstNode
                                    Else
                                        anlyser.CurrentReportLabel.Text = filewithextension
                                        anlyser.tvwreports.Nodes(Product & RootProduct).Nodes(ModFunction.Product & ChildProduct).Nodes.Add(filewithextension)
                                        anlyser.tvwreports.SelectedNode = anlyser.tvwreports.Nodes((ModFunction.Product & RootProduct)).Nodes(ModFunction.Product & ChildProduct).FirstNode
                                        anlyser.tvwreports.SelectedNode = anlyser.tvwreports.Nodes(0).FirstNode
                                    End If

                                Else
                                    ' Other products label the report with the compared file name
                                    ' without its extension.
                                    anlyser.tvwreports.Nodes(Product & RootProduct).Nodes(ModFunction.Product & ChildProduct).Nodes.Add(Path.GetFileNameWithoutExtension(comparedReportFolderPath))
                                    anlyser.tvwreports.SelectedNode = anlyser.tvwreports.Nodes((ModFunction.Product & RootProduct)).Nodes(ModFunction.Product & ChildProduct).FirstNode
                                    anlyser.tvwreports.SelectedNode = anlyser.tvwreports.Nodes(0).Nodes(0).FirstNode
                                    anlyser.CurrentReportLabel.Text = Path.GetFileNameWithoutExtension(comparedReportFolderPath)
                                End If

                                anlyser.ReferenceFileTextBox.Text = referenceReportFolderPath
                                ' Opens the analyzer as a child of the same parent form that hosts
                                ' this window.
                                anlyser.MdiParent = Me.ParentForm
                                anlyser.Text = Path.GetFileNameWithoutExtension(comparedReportFolderPath)
                                anlyser.ReferenceReportDetailTextBox.Text = Path.GetDirectoryName(referenceReportFolderPath)
                                anlyser.TargetReportDetailTextBox.Text = Path.GetDirectoryName(comparedReportFolderPath)
                                anlyser.GetItemsSelected("All Records")
                                anlyser.Show()
                            End If
                        Else
                            ' Shown when UpdateDataInGridView returns False; a missing output file
                            ' is only logged, with no message.
                            MessageBox.Show("Unable to show the output window. Select a valid product name.", "ARK Analyzer Tool", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If
                    Else
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err().Number, "Unable to find the output file. It has been edited or Deleted by the user.")
                    End If


                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err().Number, ex.Message)
        Finally
            ' Cleared after every click, whether the analyzer opened, failed or was skipped, and
            ' the cursor goes back to an arrow even after an exception.
            _primaryKeysList = Nothing
            _listOfReferenceFileFieldName = Nothing
            Cursor.Current = System.Windows.Forms.Cursors.Arrow
        End Try
    End Sub
#End Region

#Region "Report Selection Info Object Property"
    ''' <summary>
    ''' Typed as Object but stored in a ReportSelectionInfo field, so assigning any other type fails
    ''' at run time with a cast error.
    ''' </summary>
    Public Property ReportSelectionInfoObject() As Object
        Get
            Return _objreportselectionifo
        End Get
        Set(ByVal value As Object)
            _objreportselectionifo = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Returns Nothing, which is the default Date, when the file is missing or reading fails. The
    ''' value is taken before Refresh, so it is the time FileInfo read when first queried.
    ''' </summary>
    Private Function GetFileLastModifiedTime(ByVal filePath As String) As Date
        Dim fileObject As FileInfo = Nothing
        Try

            If File.Exists(filePath) Then

                fileObject = New FileInfo(filePath)
                Dim fileObjectModifiedTime As Date = fileObject.LastWriteTime

                fileObject.Refresh()
                Return fileObjectModifiedTime
            Else

                ' The default Date converts to a different string than a real timestamp, so the
                ' click handler's comparison fails for a missing file.
                Return Nothing
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err().Number, ex.Message)

        Finally

            If (Not (fileObject Is Nothing)) Then
                fileObject = Nothing
            End If

        End Try

    End Function
    Private Sub dgHistory_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dgHistory.CellFormatting

    End Sub

    Private Sub dgHistory_CellMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgHistory.CellMouseMove
        ' Any column outside the link column, including row headers at index -1, falls to the
        ' arrow cursor branch.
        If e.ColumnIndex = Me.dgHistory.Columns(_LINK_COLUMN_NAME).Index Then

            Dim currentRowIndex As Long = 0
            For currentRowIndex = 0 To dgHistory.Rows.Count - 1
                ' Sets the tooltip on every row each time the pointer moves over any link cell,
                ' not only on the hovered row.
                dgHistory.Rows(currentRowIndex).Cells(_LINK_COLUMN_NAME).ToolTipText = "Click here to view the output"
            Next
            Cursor.Current = System.Windows.Forms.Cursors.Hand
        Else
            ' Set the cursor to Arrow shape
            Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
    End Sub

    Private Sub HistoryWindow_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

    End Sub

    Private Sub HistoryWindow_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Disposes the form once it closes, so this instance cannot be shown again.
        Me.Dispose()
    End Sub

#Region "Form Load event"

    Private Sub HistoryWindow_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Only writes a log entry when no file exists at _logFileName; the rest of the load
            ' runs either way.
            If Not (File.Exists(_logFileName)) Then
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err().Number, Err().Description)
            End If
            ' Add tooltip to the report folder cell so and not to modify header text. and this is to get the full path
            Dim currentRowIndex As Long = 0
            Dim strval As String
            ' Column 1 is taken as the reference folder. For "D:\Reports\Run1\ref.csv" the tooltip
            ' keeps the full path, Tag stores "D:\Reports\Run1" and the cell shows "Run1".
            For currentRowIndex = 0 To dgHistory.Rows.Count - 1
                dgHistory.Rows(currentRowIndex).Cells(1).ToolTipText = dgHistory.Rows(currentRowIndex).Cells(1).Value
                strval = IO.Path.GetDirectoryName(dgHistory.Rows(currentRowIndex).Cells(1).Value)
                dgHistory.Rows(currentRowIndex).Cells(1).Tag = strval
                ' InStrRev returns 0 when there is no backslash, so Mid starts at 1 and the whole
                ' string is kept.
                strval = Mid(strval, InStrRev(strval, "\") + 1)
                dgHistory.Rows(currentRowIndex).Cells(1).Value = strval
            Next

            Dim currentRowScndIndex As Long = 0
            Dim scndstrval As String

            ' Same steps for column 3, the compared folder, whose full path the click handler also
            ' reads from the tooltip.
            For currentRowScndIndex = 0 To dgHistory.Rows.Count - 1
                dgHistory.Rows(currentRowScndIndex).Cells(3).ToolTipText = dgHistory.Rows(currentRowScndIndex).Cells(3).Value
                scndstrval = IO.Path.GetDirectoryName(dgHistory.Rows(currentRowScndIndex).Cells(3).Value)
                dgHistory.Rows(currentRowScndIndex).Cells(3).Tag = scndstrval
                scndstrval = Mid(scndstrval, InStrRev(scndstrval, "\") + 1)
                dgHistory.Rows(currentRowScndIndex).Cells(3).Value = scndstrval
            Next
            ' Runs last because the headers are renamed only when they are visible, which
            ' ApplyDataSourceToGridView set before the form loaded.
            ReformatHistoryHeaders()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err().Number, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Replaces the folder tooltips with the directory kept in each cell's Tag, so after this the
    ''' click handler would read a directory instead of the full file path.
    ''' </summary>
    Private Sub LoadToolTipForReportFolders()
        Try


            If Not (File.Exists(_logFileName)) Then
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err().Number, Err().Description)
            End If

            Dim currentRowIndex As Long = 0
            For currentRowIndex = 0 To dgHistory.Rows.Count - 1
                dgHistory.Rows(currentRowIndex).Cells(1).ToolTipText = dgHistory.Rows(currentRowIndex).Cells(1).Tag
            Next
            Dim currentRowScndIndex As Long = 0
            For currentRowScndIndex = 0 To dgHistory.Rows.Count - 1
                dgHistory.Rows(currentRowScndIndex).Cells(3).ToolTipText = dgHistory.Rows(currentRowScndIndex).Cells(3).Tag
            Next

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err().Number, ex.Message)
        End Try
    End Sub
#End Region

    Private Sub dgHistory_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgHistory.ColumnHeaderMouseClick

    End Sub
End Class

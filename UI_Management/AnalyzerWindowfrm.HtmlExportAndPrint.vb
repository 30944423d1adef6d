' Turns the comparison grid `dgReportData` into HTML and handles the preview and print buttons.
' `ExportInHtml` writes a complete page in one pass: a header with the report name and the
' reference and target folders, then the grid table, then the closing tags. `ExportAsHtml` only
' appends one grid table to an existing file, and `CloseHtml` appends the closing tags, so a
' caller builds the page start elsewhere, appends tables, then calls `CloseHtml` last.
' `Preview_Click` sends the request either to `PrintPreviewSource`, which exports HTML and
' print-previews it in a `WebBrowser`, or to `PreviewDataSource`. `ExportDataSource` passes header
' values and a `DataTable` to the report viewer manager and opens its export dialog.
Imports System.Data.OleDb
Imports System.Data
Imports System.IO
Imports System.Reflection
Imports ARK_Data_Management

Imports Pelvera.ReportViewer.Manager
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.Logging

Partial Public Class AnalyzerWindowfrm
    Inherits System.Windows.Forms.Form
    Implements TrackFilterClass, IProcessingDialog

    ''' <summary>
    ''' Appends one bordered table built from `dgReportData` to the file `ExportPath\reportname`
    ''' followed by `exportformat`. `exportformat` is joined directly, so it must carry its own dot:
    ''' "C:\Out", "Diff", ".html" gives "C:\Out\Diff.html".
    ''' </summary>
    Public Sub ExportAsHtml(ByVal ExportPath As String, ByVal reportname As String, ByVal exportformat As String)
        ' Declared outside the `Try` so the `Catch` can still close the file; it stays 0 until
        ' `FreeFile` assigns a number.
        Dim FileId As Integer
        Try
            Dim FilePath As String = String.Empty
            FileId = FreeFile()
            FilePath = ExportPath & "\" & reportname & exportformat
            ' Append mode creates the file if it is absent and otherwise adds after its existing
            ' content.
            FileOpen(FileId, FilePath, OpenMode.Append)
            PrintLine(FileId, "<TABLE border=1 style=background-color:buttonface width=100%>") 'Exporting Data to Html
            PrintLine(FileId, "<tr>")

            ' Writes one header cell per grid column, using each column's header text as is.
            For ColumnIndex As Integer = 0 To dgReportData.Columns.Count - 1
                PrintLine(FileId, "<th align=left style=background-color:darkgray><b>" & dgReportData.Columns(ColumnIndex).HeaderCell.Value & "</b></th>")
            Next
            PrintLine(FileId, "</tr>")

            ' A grid with exactly one row gets a single "No changes were found" cell in place of
            ' its data, and a grid with no rows gets no body rows at all.
            If dgReportData.Rows.Count = 1 Then
                PrintLine(FileId, "<tr height=1>")
                PrintLine(FileId, "<td>No changes were found</td>")
                PrintLine(FileId, "</tr>")
            ElseIf dgReportData.Rows.Count > 1 Then
                ' Each row yields three cells, from columns 0, 1 and 2, so the grid needs at least
                ' three columns or indexing throws into the `Catch`.
                For Rowindex As Integer = 0 To dgReportData.Rows.Count - 1
                    PrintLine(FileId, "<tr height=1>")
                    Dim titlename As String = String.Empty
                    Dim RecordTitle As String = String.Empty
                    Dim ReferenceRecord As String = String.Empty
                    Dim TargetRecord As String = String.Empty
                    titlename = CStr(dgReportData.Rows(Rowindex).Cells(0).Value)


                    ' Rows whose first cell contains this marker text are section headings and are
                    ' drawn bold, underlined and light gray.
                    If titlename.Contains("Comparison Details of:") Then
                        PrintLine(FileId, "<td><b><U><font color=lightgray>" & dgReportData.Rows(Rowindex).Cells(0).Value & "</font></U></b></td>")
                    Else
                        PrintLine(FileId, "<td>" & dgReportData.Rows(Rowindex).Cells(0).Value & "</td>")
                    End If
                    ReferenceRecord = String.Empty
                    RecordTitle = String.Empty
                    ReferenceRecord = dgReportData.Rows(Rowindex).Cells(1).Value
                    RecordTitle = dgReportData.Rows(Rowindex).Cells(2).Value
                    ' `String.Equals` is an ordinal, case-sensitive comparison: "Abc" against
                    ' "abc" counts as different and both cells are drawn red, bold and underlined,
                    ' while two `Nothing` values count as equal.
                    If (String.Equals(ReferenceRecord, RecordTitle)) Then
                        PrintLine(FileId, "<td >" & dgReportData.Rows(Rowindex).Cells(1).Value & "</td>")
                        PrintLine(FileId, "<td >" & dgReportData.Rows(Rowindex).Cells(2).Value & "</td>")
                    Else
                        PrintLine(FileId, "<td ><u><b><font color=red>" & dgReportData.Rows(Rowindex).Cells(1).Value & "</font></b></u></td>")
                        PrintLine(FileId, "<td ><u><b><font color=red>" & dgReportData.Rows(Rowindex).Cells(2).Value & "</font></b></u></td>")

                    End If
                    PrintLine(FileId, "</tr>")

                Next

            End If

            PrintLine(FileId, "</TABLE>")
            ' Releases the file number so a later `ExportAsHtml` or `CloseHtml` call can reopen
            ' the same path.
            FileClose(FileId)

        Catch ex As Exception
            ' The log source is "ARKAT-" plus the class's full name, together with the method
            ' name, `Err.Number` and the message.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & (MethodBase.GetCurrentMethod.ReflectedType.FullName), (MethodBase.GetCurrentMethod.Name), Err.Number, ex.Message)
            If FileId <> 0 Then FileClose(FileId)
        End Try

    End Sub
    ''' <summary>
    ''' Appends the closing table, body and html tags to the same composed path; call it after the
    ''' last `ExportAsHtml` for that file.
    ''' </summary>
    Public Sub CloseHtml(ByVal ExportPath As String, ByVal reportname As String, ByVal exportformat As String)
        Try
            Dim FileId As Integer
            Dim FilePath As String = String.Empty
            FileId = FreeFile()

            FilePath = ExportPath & "\" & reportname & exportformat
            FileOpen(FileId, FilePath, OpenMode.Append)
            PrintLine(FileId, "</Table>")
            PrintLine(FileId, "</BODY>")
            PrintLine(FileId, "</HTML>")
            FileClose(FileId)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & (MethodBase.GetCurrentMethod.ReflectedType.FullName), (MethodBase.GetCurrentMethod.Name), Err.Number, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Writes a full page and returns `True` only when every step succeeds; on an exception the
    ''' result stays `False` and `exportedpath` is left untouched. When `isinteractiveexport` is
    ''' `False`, `Userexportpath` is a folder and the file name is the selected tree node's text
    ''' plus ".Html". When it is `True`, `Userexportpath` is the full file path and a success
    ''' message is shown.
    ''' </summary>
    Public Function ExportInHtml(ByVal Userexportpath As String, ByVal isinteractiveexport As Boolean, ByRef exportedpath As String) As Boolean

        Dim TotalExportedPath As String = String.Empty
        Dim CMPFolder As String = String.Empty
        Dim allCMPFiles As String = String.Empty
        Dim REFfolder As String = String.Empty
        Dim TEMP As String = String.Empty
        Dim reportname As String
        Dim reportheader As String
        Dim listItem As String
        With Me
            Dim FileId As Integer
            Try
                Dim FilePath As String = String.Empty
                FileId = FreeFile()
                If Not isinteractiveexport Then
                    FilePath = Userexportpath & "\" & tvwreports.SelectedNode.Text & ".Html"
                Else
                    FilePath = Userexportpath
                End If
                ' Output mode truncates any existing file, so each call starts the page fresh.
                FileOpen(FileId, FilePath, OpenMode.Output)
                PrintLine(FileId, "<HTML>")
                PrintLine(FileId, "<HEAD><TITLE>" & tvwreports.SelectedNode.Text & "</TITLE></HEAD>")
                PrintLine(FileId, "<BODY>")
                PrintLine(FileId, "<TABLE width=100%>")
                PrintLine(FileId, "<tr>")
                PrintLine(FileId, "<td align=left><B>" & "ARK Analyzer Tool" & Space(1) & "v1.0" & "</B></td>")
                ' The timestamp comes from `Date.Now` converted with the current culture's date
                ' and time format.
                PrintLine(FileId, "<td align=right>" & Date.Now & "</td><br>")
                PrintLine(FileId, "</tr>")
                PrintLine(FileId, "<Tr ><Td Colspan='3'><Hr/></Td></Tr>")
                PrintLine(FileId, "<tr ><td  VAlign='Top'><b>" & "Report Name:" & "&nbsp" & "</b>" & tvwreports.SelectedNode.Text & "</td></tr>")
                ' Formats the reference as "name(directory)", e.g. "C:\Data\Ref" becomes
                ' "Ref(C:\Data)".
                REFfolder = Path.GetFileName(ReferenceReportDetailTextBox.Text)
                REFfolder = REFfolder + "(" + Path.GetDirectoryName(ReferenceReportDetailTextBox.Text) + ")"
                ' With a single target, the name comes from the combo box text and the directory
                ' from `TargetReportDetailTextBox`.
                If TargetFileListComboBox.SelectedItem <> "Compare All" Then
                    CMPFolder = Path.GetFileName(TargetFileListComboBox.Text) 'Provides the Foldername
                    CMPFolder = CMPFolder + ("(" + Path.GetDirectoryName(TargetReportDetailTextBox.Text) + ")")
                Else
                    ' In "Compare All" mode every target folder is listed as "name(directory)"
                    ' followed by a CR and then a CRLF; the browser renders these line breaks as
                    ' spaces.
                    For Each listItem In objReportSelectionInfo.GetTargetFolder()
                        TEMP = Path.GetFileName(listItem)
                        TEMP = TEMP + ("(" + Path.GetDirectoryName(listItem) + ")" + ControlChars.Cr)
                        allCMPFiles += TEMP
                        allCMPFiles += vbCrLf
                    Next
                    CMPFolder = allCMPFiles
                End If


                PrintLine(FileId, "<tr ><td  VAlign='Top'><b>" & ReferenceFileLabel.Text & "&nbsp" & "</b>" & REFfolder & "</td></tr>")
                PrintLine(FileId, "<tr><td  VAlign='Top'><b>" & TargetFileLabel.Text & "&nbsp" & "</b>" & CMPFolder & "</td></tr>")
                PrintLine(FileId, "<Tr ><Td Colspan='3'><Hr/></Td></Tr>")          'Draws a Line

                PrintLine(FileId, "<TABLE border=1 style=background-color:buttonface width=100%>") 'Exporting Data to Html
                PrintLine(FileId, "<tr>")

                For ColumnIndex As Integer = 0 To dgReportData.Columns.Count - 1
                    PrintLine(FileId, "<th align=left style=background-color:darkgray><b>" & dgReportData.Columns(ColumnIndex).HeaderCell.Value & "</b></th>")
                Next
                PrintLine(FileId, "</tr>")

                If dgReportData.Rows.Count = 1 Then
                    PrintLine(FileId, "<tr height=1>")
                    PrintLine(FileId, "<td>No changes were found</td>")
                    PrintLine(FileId, "</tr>")
                ElseIf dgReportData.Rows.Count > 1 Then
                    For Rowindex As Integer = 0 To dgReportData.Rows.Count - 1
                        PrintLine(FileId, "<tr height=1>")
                        Dim titlename As String = String.Empty
                        Dim RecordTitle As String = String.Empty
                        Dim ReferenceRecord As String = String.Empty
                        Dim TargetRecord As String = String.Empty
                        titlename = CStr(dgReportData.Rows(Rowindex).Cells(0).Value)


                        ' Same layout as `ExportAsHtml`, except that differing cells below are
                        ' only bold and underlined, not red.
                        If titlename.Contains("Comparison Details of:") Then
                            PrintLine(FileId, "<td><b><U><font color=lightgray>" & dgReportData.Rows(Rowindex).Cells(0).Value & "</font></U></b></td>")
                        Else
                            PrintLine(FileId, "<td>" & dgReportData.Rows(Rowindex).Cells(0).Value & "</td>")
                        End If
                        ReferenceRecord = String.Empty
                        RecordTitle = String.Empty
                        ReferenceRecord = dgReportData.Rows(Rowindex).Cells(1).Value
                        RecordTitle = dgReportData.Rows(Rowindex).Cells(2).Value
                        If (String.Equals(ReferenceRecord, RecordTitle)) Then
                            PrintLine(FileId, "<td >" & dgReportData.Rows(Rowindex).Cells(1).Value & "</td>")
                            PrintLine(FileId, "<td >" & dgReportData.Rows(Rowindex).Cells(2).Value & "</td>")
                        Else
                            PrintLine(FileId, "<td ><u><b>" & dgReportData.Rows(Rowindex).Cells(1).Value & "</b></u></td>")
                            PrintLine(FileId, "<td ><u><b>" & dgReportData.Rows(Rowindex).Cells(2).Value & "</b></u></td>")

                        End If
                        PrintLine(FileId, "</tr>")

                    Next

                End If

                ' Closes the grid table, then the outer header table, the body and the page, so
                ' this output needs no `CloseHtml` call.
                PrintLine(FileId, "</TABLE>")
                PrintLine(FileId, "</Table>")
                PrintLine(FileId, "</BODY>")
                PrintLine(FileId, "</HTML>")
                FileClose(FileId)
                ' The path is handed back only after the file is closed, so the caller can open it
                ' at once.
                exportedpath = FilePath
                ExportInHtml = True
                If isinteractiveexport Then
                    MessageBox.Show("Report exported Successfully", "ARK Analyzer Tool", MessageBoxButtons.OK)
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & (MethodBase.GetCurrentMethod.ReflectedType.FullName), (MethodBase.GetCurrentMethod.Name), Err.Number, ex.Message)
                If FileId <> 0 Then FileClose(FileId)
            End Try
        End With
    End Function
    ''' <summary>
    ''' Wraps `File.Exists`, which returns `False` rather than throwing for a null, empty or invalid
    ''' path or a file the caller cannot access.
    ''' </summary>
    Private Function CheckFileExistence(ByVal filepath As String) As Boolean
        Dim FileExists As Boolean = False
        Try
            If File.Exists(filepath) Then
                FileExists = True
            Else
                FileExists = False
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & (MethodBase.GetCurrentMethod.ReflectedType.FullName), (MethodBase.GetCurrentMethod.Name), Err.Number, ex.Message)
        End Try
        Return FileExists
    End Function

    ''' <summary>
    ''' Builds report headers from the current selection and hands a `DataTable` to the report
    ''' viewer manager, which shows its export dialog; the wait cursor is set first and restored in
    ''' the inner `Finally`.
    ''' </summary>
    Private Sub ExportDataSource()
        Dim CMPFolder As String = String.Empty
        Dim allCMPFiles As String = String.Empty
        Dim REFfolder As String = String.Empty
        Dim TEMP As String = String.Empty
        Cursor.Current = Cursors.WaitCursor
        Try
            Dim reportname As String = String.Empty
            Dim objArkMng As Main = Nothing
            Dim DTSource As DataTable = Nothing
            Try
                Dim listItem As String
                REFfolder = Path.GetFileName(ReferenceReportDetailTextBox.Text)
                REFfolder = REFfolder + "(" + Path.GetDirectoryName(ReferenceReportDetailTextBox.Text) + ")"
                If TargetFileListComboBox.SelectedItem <> "Compare All" Then
                    CMPFolder = Path.GetFileName(TargetFileListComboBox.Text) 'Provides the Foldername
                    CMPFolder = CMPFolder + ("(" + Path.GetDirectoryName(TargetReportDetailTextBox.Text) + ")")
                Else
                    For Each listItem In objReportSelectionInfo.GetTargetFolder()
                        TEMP = Path.GetFileName(listItem)
                        TEMP = TEMP + ("(" + Path.GetDirectoryName(listItem) + ")" + ControlChars.Cr)
                        allCMPFiles += TEMP
                        ' Unlike `ExportInHtml`, entries here are separated by a CR followed by an
                        ' LF, so each target folder sits on its own line in the report header.
                        allCMPFiles += vbLf
                    Next
                    CMPFolder = allCMPFiles
                End If
                objArkMng = New Pelvera.ReportViewer.Manager.Main("ARK Analyzer Tool", "1.0", "ARK Analyzer Tool", _
                                                              My.Application.Info.DirectoryPath, "Log\ARK Analyzer ToolErrorLog.txt", False, _
                                                              "", Pelvera.ReportViewer.Manager.FontSize.Ten, False, False, True, False)
                objArkMng = New Pelvera.ReportViewer.Manager.Main("ARK Analyzer Tool", "1.0", "ARK Analyzer Tool", _
                                                              My.Application.Info.DirectoryPath, "Log\ARK Analyzer ToolErrorLog.txt", False, _
                                                              "", Pelvera.ReportViewer.Manager.FontSize.Ten, False, False, True, False)
                ' Three headers, in this order: report name from the tree node, the reference
                ' folder string and the compared folder string.
                objArkMng.AddReportHeader(("Report" + " " + "Name"), tvwreports.SelectedNode.Text)
                objArkMng.AddReportHeader(("Reference" + " " + "Folder"), REFfolder)
                objArkMng.AddReportHeader(("Compared" + " " + "Folder(s)"), CMPFolder)
                'ADD report details
                If tabFilters Is Nothing OrElse tabFilters.SelectedTab.Text = "All Changes" Then

                    'ADD REPORT DATA SOURCE
                    objArkMng.CreateReportUsingDataTable(ExportAllChangesComparedRecords())
                    ' With no tab control, or with the "All Changes" tab selected, the data comes
                    ' from `ExportAllChangesComparedRecords`; the viewer is loaded before the
                    ' export dialog opens.
                    objArkMng.LoadReportViewer()
                    objArkMng.ShowExportDialog()
                Else
                    ' Other tabs export the grid's bound table as is, plus a "RECORD TYPE" header
                    ' holding the tab text in upper case; if `DataSource` is not a `DataTable`,
                    ' `CType` throws into the inner `Catch`.
                    DTSource = CType(dgReportData.DataSource, DataTable)
                    If Not objArkMng Is Nothing Then
                        objArkMng.AddReportHeader("RECORD TYPE", tabFilters.SelectedTab.Text.ToUpper)
                        objArkMng.CreateReportUsingDataTable(DTSource)
                        objArkMng.LoadReportViewer()
                        objArkMng.ShowExportDialog()
                    End If

                End If

            Catch ex As Exception
                ' This inner handler logs without the "ARKAT-" prefix used elsewhere in the class.
                Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(MethodBase.GetCurrentMethod.ReflectedType.FullName, MethodBase.GetCurrentMethod.Name, Err.Number, ex.Message)
            Finally
                ' Runs on success and failure alike, dropping the manager reference and restoring
                ' the cursor.
                If Not objArkMng Is Nothing Then
                    objArkMng = Nothing
                End If
                Cursor.Current = Cursors.Default
            End Try

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & (MethodBase.GetCurrentMethod.ReflectedType.FullName), (MethodBase.GetCurrentMethod.Name), Err.Number, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Serves both the Preview and the `PrintExportButton` clicks; HTML print preview is used only
    ''' when `IsCustomCompare` and `IsCustomView` are both `True`.
    ''' </summary>
    Private Sub Preview_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Preview.Click, PrintExportButton.Click
        If (IsCustomCompare And IsCustomView) Then
            PrintPreviewSource()
        Else
            PreviewDataSource()
        End If
    End Sub
    ''' <summary>
    ''' Exports non-interactively, so the file name comes from the tree node and no message box
    ''' appears, then loads the file into a new `WebBrowser` whose `DocumentCompleted` event opens
    ''' the print preview.
    ''' </summary>
    Private Sub PrintPreviewSource()
        Dim browserpath As String = String.Empty
        Dim exportedpath As String = String.Empty
        Dim objwebbrowser As WebBrowser
        Try
            browserpath = ExportWindowPath(False)  'Get Export window path
            ' The `Boolean` result is ignored; if the export fails, `exportedpath` stays empty,
            ' `New Uri` throws, and the error is logged.
            ExportInHtml(browserpath, False, exportedpath)
            objwebbrowser = New WebBrowser
            ' The handler is attached before `Url` is set, so the completion event of this
            ' navigation is not missed.
            AddHandler objwebbrowser.DocumentCompleted, AddressOf PrintDocument
            objwebbrowser.Url = New Uri(exportedpath)
            ' Places the browser control on this form, where it stays until `PrintDocument`
            ' disposes it.
            objwebbrowser.Parent = Me
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & (MethodBase.GetCurrentMethod.ReflectedType.FullName), (MethodBase.GetCurrentMethod.Name), Err.Number, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Takes the browser from `sender`, shows its print preview dialog, then disposes it once the
    ''' dialog returns, so each preview uses a fresh control.
    ''' </summary>
    Private Sub PrintDocument(ByVal sender As Object, ByVal e As WebBrowserDocumentCompletedEventArgs)
        Dim objwebbrowser As WebBrowser = CType(sender, WebBrowser)
        Try
            objwebbrowser.ShowPrintPreviewDialog()
            objwebbrowser.Dispose()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & (MethodBase.GetCurrentMethod.ReflectedType.FullName), (MethodBase.GetCurrentMethod.Name), Err.Number, ex.Message)
        End Try
    End Sub
End Class

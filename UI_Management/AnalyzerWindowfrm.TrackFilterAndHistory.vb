' Builds the history comparison view of the analyzer form, fills a summary table of added, deleted
' and modified counts, writes the bound grid to a temporary CSV for a report viewer, and answers
' the process status updater's start and cancel events. GetHistoryWindow drives the main path: it
' creates a fresh ReportSelectionInfo, loads grid data once for each tab but the last, copies the
' primary keys into the unique key list, builds the summary through GetHistorySummaryTabValues and
' then reloads the selected tab. Later methods all read objReportSelectionInfo, so
' GetHistoryWindow or the ReportSelectionInfoObject setter must run before them. Most methods
' catch exceptions and write the class and method name to the error log instead of rethrowing.
Imports Pelvera.Office.Application.UI
Imports ARK_Data_Management
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ReportViewer.Manager
Imports System.Data.OleDb
Imports System.IO

Partial Public Class AnalyzerWindowfrm
    Inherits System.Windows.Forms.Form

    Implements IProcessingDialog
    Implements TrackFilterClass

    ''' <summary>
    ''' To check validate input in value textbox
    ''' </summary>
    Private Function GetValidUserData(ByVal userInput As String) As Boolean
        ' The result starts True and only becomes False when a character with code 42 sits
        ' strictly inside the input, so "a" & Chr(42) & "b" is rejected while a leading or
        ' trailing Chr(42) is accepted; an empty string skips the loop and stays True.
        GetValidUserData = True
        Try
            ''To validate the userinput characters
            For charIndex As Integer = 0 To userInput.Length - 1
                ' The first and last positions are skipped on purpose, so only interior
                ' occurrences count.
                If charIndex = 0 Or charIndex = userInput.Length - 1 Then
                ElseIf Asc(userInput.Chars(charIndex)) <> 42 Then
                Else
                    ' The loop does not exit here, so input with two interior occurrences shows
                    ' the message twice and still returns False.
                    GetValidUserData = False
                    MessageBox.Show("Specify a valid user input to filter", "ARK Analyzer Tool", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Next
        Catch ex As Exception
            ' A Nothing input fails on Length, which lands here and returns False after logging.
            GetValidUserData = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName(), System.Reflection.MethodBase.GetCurrentMethod().Name(), Err.Number(), ex.Message)
        Finally

        End Try
    End Function
    ''''''Track filter class functions
    Private Sub LoadTrackFilterFields() Implements TrackFilterClass.LoadTrackFilterFields
        Try

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName(), System.Reflection.MethodBase.GetCurrentMethod().Name(), Err.Number(), ex.Message)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Applying the track filter only reloads the records of the currently selected tab.
    ''' </summary>
    Private Sub ApplyTrackFilterToAnalyzerWindow() Implements TrackFilterClass.ApplyTrackFilterToAnalyzerWindow
        Try
            GetSelectedTabRecords()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName(), System.Reflection.MethodBase.GetCurrentMethod().Name(), Err.Number(), ex.Message)
        Finally

        End Try
    End Sub

    Private Sub TrackFilterClearButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' The tab captions are compared exactly and case-sensitively; any other caption skips
            ' the clearing but still reloads the grid below.
            If tabFilters.SelectedTab.Text = "Added Records" Then
                ' Only the columns of the filter table are removed, which drops its rows' data
                ' with them; if the named table is missing, Tables returns Nothing, the call
                ' throws, and the reload is skipped because control jumps to the catch.
                objReportSelectionInfo.filterDataset.Tables("Added").Columns.Clear()
            ElseIf tabFilters.SelectedTab.Text = "Deleted Records" Then
                objReportSelectionInfo.filterDataset.Tables("Deleted").Columns.Clear()
            ElseIf tabFilters.SelectedTab.Text = "Modified Records" Then
                objReportSelectionInfo.filterDataset.Tables("Modified").Columns.Clear()
            End If
            GetSelectedTabRecords()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName(), System.Reflection.MethodBase.GetCurrentMethod().Name(), Err.Number(), ex.Message)
        Finally

        End Try
    End Sub

    Private Sub TrackFilterValueTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName(), System.Reflection.MethodBase.GetCurrentMethod().Name(), Err.Number(), ex.Message)
        Finally

        End Try
    End Sub

    ''''End Of track filters   

    Public Sub GetHistoryWindow(ByVal referencePath As String, ByVal targetPath As String, ByVal outputPath As String)
        Try
            ' A new selection object replaces the previous one, so earlier filters, summary data
            ' and paths are discarded before the history is rebuilt.
            objReportSelectionInfo = New ReportSelectionInfo
            ' Runs TabCount - 1 times, leaving out the last tab; with four tabs it runs for
            ' indexes 0, 1 and 2, each pass loading and showing the grid with the same paths.
            For tabFilterCount = 0 To tabFilters.TabCount - 2
                Dim selectedComparisonType As ComparisonTypes = tabFilterCount
                UpdateDataInGridView(referencePath, targetPath, outputPath)
                objReportSelectionInfo.AbsoluteReferenceFile = referencePath
                ShowGridView(referencePath, targetPath, _logFileName, outputPath)
            Next
            ' Copies every primary key of the comparison into the new selection object's unique
            ' key list.
            For Each strColumn As String In _primaryKeysList
                objReportSelectionInfo.UniqueKeyList.Add(strColumn)
            Next
            If (HistoryGetTotalLinesOfRecordsProcessed(referencePath, targetPath)) Then
                ''Code to cross check the total number of records processing of reference and target            
            End If
            ' The selected tab is reloaded only when the summary table was built without an
            ' exception.
            If GetHistorySummaryTabValues(Me.AddedFilesCount, Me.DeletedFilesCount, Me.ModifiedFilesCount) Then
                GetSelectedTabRecords()
            End If
            ' The reference path is set again together with the target path so both are in place
            ' once the method ends.
            objReportSelectionInfo.AbsoluteReferenceFile = referencePath
            objReportSelectionInfo.AbsoluteTargetFile = targetPath

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName(), System.Reflection.MethodBase.GetCurrentMethod().Name(), Err.Number(), ex.Message)
        Finally

        End Try
    End Sub

    Private Sub SetOptionsForTrackFilterControls()
        Try
            ' OrElse short-circuits, so the Item(0) and SelectedIndex lookups are only evaluated
            ' when at least one tab page exists.
            If Not (tabFilters.TabPages.Count <= 0 OrElse tabFilters.TabPages.Item(0).Text = "All Changes" OrElse tabFilters.TabPages.Item(tabFilters.SelectedIndex).Text = "Summary") Then
                If dgReportData.Rows.Count <= 0 Or tabFilters.TabPages.Item(tabFilters.SelectedIndex).Text = "Summary" Then
                    If objReportSelectionInfo.filterDataset IsNot Nothing AndAlso objReportSelectionInfo.filterDataset.Tables.Count = 0 Then
                    Else
                    End If

                Else
                    If (Not tabFilters.TabPages.Item(0).Text = "All Changes") Then
                        If objReportSelectionInfo.filterDataset IsNot Nothing AndAlso objReportSelectionInfo.filterDataset.Tables.Count = 0 Then
                        Else
                        End If
                    End If
                End If
            Else
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName(), System.Reflection.MethodBase.GetCurrentMethod().Name(), Err.Number(), ex.Message)
        Finally

        End Try
    End Sub

    Friend Function GetHistorySummaryTabValues(ByVal AddedCount As Long, ByVal DeletedCount As Long, ByVal ModifiedCount As Long) As Boolean
        GetHistorySummaryTabValues = False
        Try
            ' Existing rows and columns are cleared so the six summary rows are rebuilt from
            ' scratch on each call; if SummaryDataTable is Nothing, the Columns access further
            ' down throws and the function returns False.
            If objReportSelectionInfo IsNot Nothing AndAlso objReportSelectionInfo.SummaryDataTable IsNot Nothing AndAlso objReportSelectionInfo.SummaryDataTable.Columns.Count > 0 Then
                ''To clear Data row in summary datatable
                objReportSelectionInfo.SummaryDataTable.Rows.Clear()
                objReportSelectionInfo.SummaryDataTable.Columns.Clear()
            End If
            Dim count As Integer = 0
            Dim totalChanges As Integer = 0
            ' The list fixes the order of the six labels, and that order is what the row-position
            ' switch below relies on.
            Dim ListArrayElements As New List(Of String)
            If (Not ListArrayElements.Contains("Number of Added values")) Then
                ListArrayElements.Add("Number of Added values")
            End If
            If (Not ListArrayElements.Contains("Number of Deleted values")) Then
                ListArrayElements.Add("Number of Deleted values")
            End If
            If (Not ListArrayElements.Contains("Number of Modified values")) Then
                ListArrayElements.Add("Number of Modified values")
            End If
            If (Not ListArrayElements.Contains("Total Changes")) Then
                ListArrayElements.Add("Total Changes")
            End If
            If (Not ListArrayElements.Contains("Total number of records processed in reference file")) Then
                ListArrayElements.Add("Total number of records processed in reference file")
            End If
            If (Not ListArrayElements.Contains("Total number of records processed in target file")) Then
                ListArrayElements.Add("Total number of records processed in target file")
            End If
            If (Not objReportSelectionInfo.SummaryDataTable.Columns.Contains("Summary Report")) Then
                objReportSelectionInfo.SummaryDataTable.Columns.Add("Summary Report")
            End If
            If (Not objReportSelectionInfo.SummaryDataTable.Columns.Contains("Values")) Then
                objReportSelectionInfo.SummaryDataTable.Columns.Add("Values")
            End If
            ' Rows.Add with one value fills only the first column, "Summary Report"; the "Values"
            ' cell stays empty until the next loop.
            For Each item As String In ListArrayElements ''Adding the elements to summary table
                objReportSelectionInfo.SummaryDataTable.Rows.Add(item)
            Next

            ' Division binds tighter than addition, so only the modified count is halved before
            ' the sum: Added 3, Deleted 2, Modified 10 gives 3 + 2 + 5 = 10, converted with CInt.
            Dim totalReoccurenceModifiedChanges As Integer = CInt(AddedCount + DeletedCount + ModifiedCount / 2)
            ' The value for each row is chosen by its position, counted 0 to 5, which matches the
            ' order in which the labels were added.
            For Each objDataRow As DataRow In objReportSelectionInfo.SummaryDataTable.Rows
                If count = 0 Then      ''Number of ADDED Records
                    objDataRow("Values") = AddedCount
                ElseIf count = 1 Then
                    objDataRow("Values") = DeletedCount
                ElseIf count = 2 Then
                    ' The modified count is halved here too, with CLng rounding, so Modified 10 is
                    ' shown as 5.
                    ModifiedCount = CLng(ModifiedCount / 2)
                    ' The lowercase "values" still resolves because DataRow looks up column names
                    ' case-insensitively when no exact match exists.
                    objDataRow("values") = ModifiedCount
                ElseIf count = 3 Then
                    objDataRow("values") = totalReoccurenceModifiedChanges
                ElseIf count = 4 Then
                    ' The reference and target totals are read from the form fields as they stand
                    ' when this method runs.
                    objDataRow("values") = _historyReftotal
                ElseIf count = 5 Then
                    objDataRow("values") = _historytartotal
                End If
                count += 1
            Next
            objReportSelectionInfo.SummaryDataTable.DefaultView.AllowEdit = False
            dgReportData.RowTemplate.Resizable = DataGridViewTriState.False
            ' The grid is bound to the Added table of the compared dataset, not to the summary
            ' table just filled.
            dgReportData.DataSource = objReportSelectionInfo.ComparedDataset.Tables("Added")
            ' True is only reached when every step above completed without an exception.
            GetHistorySummaryTabValues = True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName(), System.Reflection.MethodBase.GetCurrentMethod().Name(), Err.Number(), ex.Message)
        End Try
    End Function

    ''Property to set or get the ReportSelectionInfo object
    Public Property ReportSelectionInfoObject() As Object
        Set(ByVal value As Object)
            ' CType throws InvalidCastException for a value that is not a ReportSelectionInfo;
            ' Nothing is accepted and clears the selection.
            objReportSelectionInfo = CType(value, ReportSelectionInfo)
        End Set
        Get
            Return objReportSelectionInfo
        End Get
    End Property

    ''' <summary>
    ''' Comment   :  Write the Target path to Report details TextBox.
    ''' Date      : 1/SEP/2011
    ''' </summary>
    Private Sub GetTargetReportInformation()
        Try
            Dim targetinfo As String = String.Empty
            Dim count As Long = 0
            ' For "Compare All", a numbered line per target folder is built from the folder, a
            ' backslash, AbsoluteReport and ".CSV", for example "   1. dirA\rep.CSV"; otherwise
            ' the single absolute target file is shown.
            If TargetFileListComboBox.SelectedItem = "Compare All" Then
                For Each strtargetpath As String In objReportSelectionInfo.GetTargetFolder()
                    count = count + 1
                    targetinfo = targetinfo & ControlChars.NewLine & Space(3) & count & ". " & strtargetpath & "\" & objReportSelectionInfo.AbsoluteReport & ".CSV"
                    ' The text box is rewritten on each pass, so it ends up with the full list
                    ' after the last folder; with no folders it is left unchanged.
                    ReferenceReportDetailTextBox.Text = "Target report path:" & ControlChars.NewLine & Space(3) & targetinfo
                Next
            Else
                targetinfo = objReportSelectionInfo.AbsoluteTargetFile
                ReferenceReportDetailTextBox.Text = "Target report path:" & ControlChars.NewLine & ControlChars.NewLine & Space(3) & targetinfo
            End If
            ' ScrollToCaret moves the text box view to its caret position after the text has been
            ' replaced.
            ReferenceReportDetailTextBox.ScrollToCaret()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName(), System.Reflection.MethodBase.GetCurrentMethod().Name(), Err.Number(), ex.Message)
        Finally
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Shows the target report path or paths in the report detail text box.
        GetTargetReportInformation()
    End Sub

    Private Sub AnalyzerWindowfrm_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        Try
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName(), System.Reflection.MethodBase.GetCurrentMethod().Name(), Err.Number(), ex.Message)
        End Try
    End Sub

    Private Sub PrintExportButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintExportButton.Click

    End Sub

    '' Function to Enable the Print and Export Windows.
    Private Sub EnablePrintAndExportDialog()
        Dim strValue As String = String.Empty
        Dim count As Integer = 0
        Dim objReportSelectionInfoArrayList As ReportSelectionInfo = Nothing
        Dim objMain As Main = Nothing
        Dim objDataTableArrayList As DataTable = Nothing
        Dim objstreamReader As StreamWriter = Nothing
        Cursor.Current = Cursors.WaitCursor
        Try
            ' The ProcessedFiles folder under the startup path is created on demand so that
            ' File.CreateText below has a directory to write into.
            If Not Directory.Exists(Path.Combine(Application.StartupPath, "ProcessedFiles")) Then
                Directory.CreateDirectory(Path.Combine(Application.StartupPath, "ProcessedFiles"))
            End If
            strValue = Path.Combine(Application.StartupPath, "ProcessedFiles\Testfile.CSV")
            ' The cast throws if the grid is bound to something other than a DataTable; if the
            ' data source is Nothing, the Rows access below throws instead, and either case is
            ' only logged.
            objDataTableArrayList = CType(dgReportData.DataSource, DataTable)
            objMain = New Main("ARK Analyzer Tool", "1.0", "ARK Analyzer Tool", My.Application.Info.DirectoryPath, "Log\ARK Analyzer ToolErrorLog.txt", False, "", 110, True, False, True, False)
            ' An empty table writes no file and does not open the report viewer.
            If objDataTableArrayList.Rows.Count > 0 Then
                objstreamReader = File.CreateText(strValue)
                With objstreamReader
                    ' The CSV starts with a "Report Name" line and a header line of column names,
                    ' each cell passed through DblQuotes and followed by a comma, so every line
                    ' ends with a trailing comma.
                    .Write(DblQuotes("Report Name") & ",")
                    .WriteLine("")
                    For Each strParameter As DataColumn In objDataTableArrayList.Columns
                        .Write(DblQuotes(strParameter.ToString) & ",")
                    Next
                    .WriteLine("")
                    For Each objDataRow As DataRow In objDataTableArrayList.Rows
                        ' A row whose first cell is a section heading (Added, Deleted or Modified
                        ' Records, or Summary, in any case) gets a line of empty cells before and
                        ' after it; with two columns that gives a line of two empty cells, then
                        ' the heading row, then another line of two empty cells.
                        If String.Compare(objDataRow(0).ToString, "ADDED RECORDS", StringComparison.OrdinalIgnoreCase) = 0 Or String.Compare(objDataRow(0).ToString, "DELETED RECORDS", StringComparison.OrdinalIgnoreCase) = 0 Or String.Compare(objDataRow(0).ToString, "MODIFIED RECORDS", StringComparison.OrdinalIgnoreCase) = 0 Or String.Compare(objDataRow(0).ToString, "SUMMARY", StringComparison.OrdinalIgnoreCase) = 0 Then
                            AddEmptyRow(objDataTableArrayList, strValue, objstreamReader)
                            .WriteLine("")
                        End If
                        For Each strVolumeNames As DataColumn In objDataTableArrayList.Columns
                            .Write(DblQuotes(objDataRow(strVolumeNames.ToString).ToString) & ",")
                        Next
                        If String.Compare(objDataRow(0).ToString, "ADDED RECORDS", StringComparison.OrdinalIgnoreCase) = 0 Or String.Compare(objDataRow(0).ToString, "DELETED RECORDS", StringComparison.OrdinalIgnoreCase) = 0 Or String.Compare(objDataRow(0).ToString, "MODIFIED RECORDS", StringComparison.OrdinalIgnoreCase) = 0 Or String.Compare(objDataRow(0).ToString, "SUMMARY", StringComparison.OrdinalIgnoreCase) = 0 Then
                            .WriteLine("")
                            ' These empty cells open the next line, and the WriteLine after this
                            ' block ends that line.
                            AddEmptyRow(objDataTableArrayList, strValue, objstreamReader)
                        End If
                        .WriteLine("")
                    Next
                    ' Flush and Close put the whole file on disk before the report viewer is
                    ' loaded.
                    .Flush()
                    .Close()
                End With
                objstreamReader = Nothing
                If Not objMain Is Nothing Then
                    objMain.LoadReportViewer()
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName(), System.Reflection.MethodBase.GetCurrentMethod().Name(), Err.Number(), ex.Message)
        Finally
            ' The temporary CSV is deleted whether or not writing and viewing succeeded.
            If File.Exists(strValue) Then
                File.Delete(strValue)
            End If
            If (objDataTableArrayList IsNot Nothing) Then
                ' Dispose is called on the same DataTable object that the grid's data source
                ' refers to.
                objDataTableArrayList.Dispose()
            End If
            If (Not objMain Is Nothing) Then
                objMain = Nothing
            End If
            If (Not objReportSelectionInfoArrayList Is Nothing) Then
                objReportSelectionInfoArrayList = Nothing
            End If
            ' The wait cursor set at the start is restored on every path.
            Cursor.Current = Cursors.Arrow
        End Try
    End Sub

    ''' <summary>
    ''' Writes one empty cell per column onto the current line without ending it, so the caller must
    ''' finish the line; the file path argument is not used, and the return value is never set, so
    ''' it is always False.
    ''' </summary>
    Private Function AddEmptyRow(ByVal datatable As DataTable, ByVal filepath As String, ByVal streamwriter As StreamWriter) As Boolean
        Try
            For Each strVolumeNames As DataColumn In datatable.Columns
                streamwriter.Write(DblQuotes("") & ",")
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName(), System.Reflection.MethodBase.GetCurrentMethod().Name(), Err.Number(), ex.Message)
        End Try
    End Function
    Private Sub processstatusupdater_cancelStart(ByVal sender As Object, ByVal e As ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel
        Dim result As DialogResult
        ' When a cancel is already requested, no prompt is shown and result stays
        ' DialogResult.None, so neither branch below runs and both the flag and e.Cancel are left
        ' untouched.
        If Not processStatusUpdater.IsCancelRequested Then
            result = MessageBox.Show("Do you want to cancel the comparison process?", "ARK Analyzer Tool", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        End If
        ' Yes marks the process as cancelled and sets e.Cancel; No clears both.
        If result = Windows.Forms.DialogResult.Yes Then
            _IsProcessedCanceled = True
            e.Cancel = True
        ElseIf result = Windows.Forms.DialogResult.No Then
            _IsProcessedCanceled = False
            e.Cancel = False
        End If
    End Sub

    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        ' Cancelling is disabled and a marquee progress style is set before any work starts, for
        ' every process name.
        processStatusUpdater.CanCancel = False
        processStatusUpdater.MarqueeStyle = True
        ' An empty process name starts the report selection; "Data Collect" picks one of four
        ' collectors; any other name does nothing beyond the settings above.
        Select Case e.ProcessName
            Case ""  ''For Select Report Command
                SelectionProcessStart(Me)
            Case "Data Collect"  ''''For Collection of Data in Mode Form 
                ' Collection only happens when both custom compare and custom view are set.
                If (IsCustomCompare And IsCustomView) Then
                    ' A single selected target collects one comparison, while "Compare All"
                    ' collects across all targets; IsExtraColumn then chooses the variant that
                    ' includes extra columns.
                    If Not TargetFileListComboBox.SelectedItem = "Compare All" Then
                        If Not IsExtraColumn Then
                            CollectModifiedRecords(Nothing)                  '''''load Collect data of Modified, Added and Deleted records
                        Else
                            CollectModifiedRecordsExtraColumn(Nothing)   '''''load Collect data of Modified, Added and Deleted records with extra columns
                        End If
                    Else
                        If Not IsExtraColumn Then
                            CollectCompareAllResources(Nothing)              '''''load Collect All Modified, Added and Deleted records
                        Else
                            CollectCompareAllResourcesExtraColumn(Nothing)   '''''load Collect All Modified, Added and Deleted records with extra columns
                        End If
                    End If
                End If
        End Select

    End Sub

End Class

' Drives the analyzer form's load, target selection and comparison start. On load,
' LoadAnalyzerWindow fills the report label, the reference and target boxes and the target combo
' from objReportSelectionInfo, then selects the first target, which raises the combo's
' SelectedValueChanged handler. That handler clears compared data and reloads records only when
' isTextChanged is already set; the first pass with a report sets the flag. SelectionProcessStart
' resolves the reference and target CSV paths for the chosen report and runs DoComparison.
' objReportSelectionInfo, isTextChanged and isDialogCanceled are the state these methods share.
Imports System.Reflection
Imports ARK_Data_Management
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.Logging
Imports System.IO


Partial Public Class AnalyzerWindowfrm
    Inherits System.Windows.Forms.Form
    Implements TrackFilterClass, IProcessingDialog

#Region "UI Methods"

    ''' <summary>
    ''' Fills the labels, text boxes and target combo from objReportSelectionInfo, then sets the
    ''' no-data and no-report labels from the grid's shape; any exception is logged, not rethrown,
    ''' so the form still opens.
    ''' </summary>
    Private Sub LoadAnalyzerWindow()
        Dim targetFilePath As String = String.Empty
        Try
            ' A missing log file is itself recorded through the active log writer, using whatever
            ' Err currently holds.
            If (Not File.Exists(_logFileName)) Then
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & MethodBase.GetCurrentMethod.ReflectedType.FullName, MethodBase.GetCurrentMethod.Name, Err.Number, Err.Description)
            End If
            If Not objReportSelectionInfo.AbsoluteReport = "" Then
                CurrentReportLabel.Text = objReportSelectionInfo.AbsoluteReport & ".CSV"
            End If
            If Not objReportSelectionInfo.AbsoluteReferenceFile Is Nothing AndAlso Not objReportSelectionInfo.AbsoluteReferenceFile = "" Then

                targetFilePath = System.IO.Path.GetDirectoryName(objReportSelectionInfo.AbsoluteReferenceFile)
                ' Keeps only the last folder of the directory. InStrRev gives the 1-based position
                ' of the last separator, which as a 0-based Substring index starts just after it:
                ' for C:\Ref\Base the last \ is at 7, and Substring(7) gives Base. With no
                ' separator InStrRev returns 0 and the whole string is kept.
                targetFilePath = targetFilePath.Substring(InStrRev(targetFilePath, IO.Path.DirectorySeparatorChar))
                ReferenceFileTextBox.Text = targetFilePath

            End If
            ' Each target folder is listed by its last path segment, trimmed the same way;
            ' SelectionProcessStart later matches the chosen item back to its folder by this
            ' segment.
            TargetFileListComboBox.Items.Clear()
            For Each f In objReportSelectionInfo.GetTargetFolder
                Dim targetFile As String = f
                targetFile = targetFile.Substring(InStrRev(targetFile, IO.Path.DirectorySeparatorChar))
                TargetFileListComboBox.Items.Add(targetFile)
            Next
            ' With two or more targets, Compare All is offered once. The Contains check stops
            ' repeated loads from adding it to the combo twice, and _targetFileList is appended
            ' only when the combo lacked it.
            If TargetFileListComboBox.Items.Count > 1 Then
                If Not TargetFileListComboBox.Items.Contains("Compare All") Then
                    TargetFileListComboBox.Items.Add("Compare All")
                    _targetFileList.Add("Compare All")
                End If

            Else
                ' With at most one target folder, the target file's parent folder name is added
                ' instead, unless the combo already holds it; for example, C:\Tgt\Run1\Users.csv
                ' gives Run1.
                If Not objReportSelectionInfo.AbsoluteTargetFile Is Nothing AndAlso Not objReportSelectionInfo.AbsoluteTargetFile = "" Then
                    Dim targetFile As String
                    targetFile = objReportSelectionInfo.AbsoluteTargetFile
                    targetFile = IO.Path.GetDirectoryName(targetFile)
                    targetFile = IO.Path.GetFileName(targetFile)

                    If Not TargetFileListComboBox.Items.Contains(targetFile) Then
                        TargetFileListComboBox.Items.Add(targetFile)
                    End If
                End If
            End If
            LoadTrackFilterFields()
            ' Setting SelectedIndex raises SelectedValueChanged, so the handler below runs with
            ' isTextChanged as it stands now.
            If TargetFileListComboBox.Items.Count > 0 Then
                TargetFileListComboBox.SelectedIndex = 0
            End If


            ReferenceReportDetailTextBox.Text = IO.Path.GetDirectoryName(objReportSelectionInfo.AbsoluteReferenceFile)
            TargetReportDetailTextBox.Text = IO.Path.GetDirectoryName(objReportSelectionInfo.AbsoluteTargetFile)

            Dim referenceFileText As String = String.Empty
            Dim targetFileText As String = String.Empty
            referenceFileText = ReferenceReportDetailTextBox.Text
            targetFileText = TargetReportDetailTextBox.Text

            ' Button captions show at most the first 7 characters of the directory:
            ' C:\Reports\Base becomes Path: C:\Repo... A path of 7 or fewer characters is shown
            ' whole, still followed by the ellipsis.
            If Not referenceFileText.Length <= 7 Then
                Me.Button1.Text = "Path:" & Space(1) & ReferenceReportDetailTextBox.Text.Substring(0, 7) & "..."
            Else
                Me.Button1.Text = "Path:" & Space(1) & ReferenceReportDetailTextBox.Text & "..."
            End If

            If Not targetFileText.Length <= 7 Then
                Me.Button2.Text = "Path:" & Space(1) & TargetReportDetailTextBox.Text.Substring(0, 7) & "..."
            Else
                Me.Button2.Text = "Path:" & Space(1) & TargetReportDetailTextBox.Text & "..."
            End If

            RichTextBox1.Hide()
            RichTextBox1.SendToBack()
            PrintExportButton.Enabled = True


            ' Columns without rows means a report loaded with no data. No columns at all means no
            ' report; that check runs last, so it overrides the first one and disables the
            ' controls.
            If dgReportData.RowCount = 0 And dgReportData.ColumnCount > 0 Then
                Nodatalabel.Visible = True
                Nodatalabel.BringToFront()
                NoReportlabel.Visible = False
                Call Enablecontrols(Me)
            Else
                Nodatalabel.Visible = False
                Call Enablecontrols(Me)
            End If

            If dgReportData.ColumnCount = 0 Then
                NoReportlabel.Visible = True
                Nodatalabel.Visible = False
                Call Disablecontrols(Me)
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & MethodBase.GetCurrentMethod.ReflectedType.FullName, MethodBase.GetCurrentMethod.Name, Err.Number, ex.Message)
        Finally
        End Try
    End Sub


    Private Sub AnalyzerWindow_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        LoadAnalyzerWindow()

    End Sub
    Private Function ApplyToolTipControls() As Boolean
        Dim bRetVal As Boolean
        Dim bSuccess As Boolean = False
        Dim toolTipControl As New ToolTip()
        Try

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & MethodBase.GetCurrentMethod.ReflectedType.FullName, MethodBase.GetCurrentMethod.Name, Err.Number, ex.Message)
        End Try
        Return bRetVal
    End Function
    ''' <summary>
    ''' Marks key columns by appending ** to the header of each grid column whose Name matches a
    ''' UniqueKeyList entry, ignoring case. Exit For stops after the first matching key, so a column
    ''' gets one ** per call; a second call appends another pair, giving ID****.
    ''' </summary>
    Public Sub HighlightPrimaryKeys(ByVal objAnalyzerWindow As Object)
        Try
            For column As Integer = 0 To dgReportData.ColumnCount - 1
                For key As Integer = 0 To objReportSelectionInfo.UniqueKeyList.Count - 1
                    If dgReportData.Columns(column).Name.ToLower = objReportSelectionInfo.UniqueKeyList(key).ToLower Then
                        dgReportData.Columns(column).HeaderText = dgReportData.Columns(column).HeaderText & "**"
                        Exit For
                    End If
                Next
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & MethodBase.GetCurrentMethod.ReflectedType.FullName, MethodBase.GetCurrentMethod.Name, Err.Number, ex.Message)
        Finally
        End Try
    End Sub


    ''' <summary>
    ''' The first pass, with isTextChanged False, only stores the selected item in _targetFile and
    ''' sets isTextChanged when a report is chosen. Later selections take the reload path. Both
    ''' paths then refresh the target detail box, and in Finally they reset the status labels and
    ''' controls.
    ''' </summary>
    Private Sub TargetFileListComboBox_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TargetFileListComboBox.SelectedValueChanged
        Dim applyTrackFilter As Boolean = False
        Try
            If (Not File.Exists(_logFileName)) Then
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MethodBase.GetCurrentMethod.ReflectedType.FullName, MethodBase.GetCurrentMethod.Name, Err.Number, Err.Description)
            End If
            Me.Refresh()
            Me.TargetFileListComboBox.Refresh()
            ' Per-run counters are zeroed before any reload so totals from the previous target do
            ' not carry into totalTargetFileProcessed.
            compareAllCount = 0

            _totalTargetFilesRecordProcessed = 0


            If isTextChanged Then


                objReportSelectionInfo.TotalTargetRecordProcessed = 0
                ' A new cancellable marquee status updater is made for each reload. The previous
                ' compared tables, field names, grid columns and target detail are cleared first,
                ' so GetSelectedTabRecords rebuilds from nothing.
                Me.processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                Me.processStatusUpdater.CanCancel = True
                Me.processStatusUpdater.MarqueeStyle = True
                objReportSelectionInfo.ComparedDataset.Tables.Clear()
                _listOfReferenceFileFieldName = Nothing
                dgReportData.Columns.Clear()
                TargetReportDetailTextBox.Clear()

                ' The user is asked about the track filter only when one has been built. Answering
                ' No drops all three queries and the filter tables, so later reloads skip this
                ' question while QueryToAddedRecords stays Nothing.
                If Not objReportSelectionInfo.QueryToAddedRecords Is Nothing Then
                    Dim applyFilterAlert As DialogResult
                    applyFilterAlert = MessageBox.Show("Do you want to apply track filter to this comparison process?", "ARK Analyzer Tool", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If applyFilterAlert = Windows.Forms.DialogResult.Yes Then
                        applyTrackFilter = True
                    ElseIf applyFilterAlert = Windows.Forms.DialogResult.No Then
                        applyTrackFilter = False
                        objReportSelectionInfo.QueryToAddedRecords = Nothing
                        objReportSelectionInfo.queryToDeletedRecords = Nothing
                        objReportSelectionInfo.QueryToModifiedRecords = Nothing
                        objReportSelectionInfo.filterDataset.Tables.Clear()
                    End If


                End If

                processStatusUpdater.StartProcess(Me, "", Nothing)
                GetSelectedTabRecords()

                ' The filter is applied again only after GetSelectedTabRecords has loaded the new
                ' records and ClearFilterDatasetToReapply reports that the old filter rows were
                ' cleared.
                If applyTrackFilter Then
                    Dim ClearFilterDataset As Boolean = ClearFilterDatasetToReapply()
                    If ClearFilterDataset Then
                        ApplyTrackFilterToAnalyzerWindow()
                    End If
                End If
            Else
                ' _targetFile and isTextChanged are set only when a report name is present.
                If Not objReportSelectionInfo.AbsoluteReport = "" Then
                    If Not objReportSelectionInfo.AbsoluteReport Is Nothing Then
                        _targetFile = TargetFileListComboBox.SelectedItem
                    Else
                        _targetFile = TargetFileListComboBox.SelectedItem
                    End If
                    isTextChanged = True
                End If
            End If
            totalTargetFileProcessed = _totalTargetFilesRecordProcessed

            ' A single target shows its directory. Compare All turns the box multiline and lists
            ' every target folder numbered from 1, for example 1.  C:\T\A and then 2.  C:\T\B on
            ' the next line; the button caption carries that whole list.
            If TargetFileListComboBox.SelectedItem <> "Compare All" Then
                TargetReportDetailTextBox.Text = IO.Path.GetDirectoryName(objReportSelectionInfo.AbsoluteTargetFile)
                Dim targetFileText As String = String.Empty
                Me.Button2.Text = "Path:" & Space(1) & TargetReportDetailTextBox.Text & "..."
            Else
                TargetReportDetailTextBox.Multiline = True

                TargetReportDetailTextBox.ScrollBars = ScrollBars.Both


                Dim targetFileText As String = ""
                Dim totalTargetFiles As Long = 1
                For Each f In objReportSelectionInfo.GetTargetFolder
                    Dim targetFile As String = f

                    If targetFileText = "" Then
                        targetFileText = totalTargetFiles & "." & Space(2) & targetFile
                    Else
                        targetFileText = targetFileText & vbNewLine & totalTargetFiles & "." & Space(2) & targetFile
                    End If
                    totalTargetFiles = totalTargetFiles + 1
                Next
                TargetReportDetailTextBox.Text = targetFileText
                Dim txt As String = String.Empty
                Me.Button2.Text = "Path:" & Space(1) & TargetReportDetailTextBox.Text & "..."

            End If


        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & MethodBase.GetCurrentMethod.ReflectedType.FullName, MethodBase.GetCurrentMethod.Name, Err.Number, ex.Message)
        Finally
            ' Runs even after an exception. It clears the cancel flag for the next run and repeats
            ' the label logic; the no-columns check comes last and overrides the no-data label.
            isDialogCanceled = False
            If dgReportData.Rows.Count > 0 Then
                PrintExportButton.Enabled = True
                Call Enablecontrols(Me)
            Else
                Nodatalabel.Visible = True
                Nodatalabel.BringToFront()
                NoReportlabel.Visible = False
                PrintExportButton.Enabled = True
                Call Enablecontrols(Me)
            End If
            If dgReportData.ColumnCount = 0 Then
                NoReportlabel.Visible = True
                NoReportlabel.BringToFront()
                Nodatalabel.Visible = False
                Call Disablecontrols(Me)
            End If

        End Try
    End Sub
    ''' <summary>
    ''' Empties the rows of whichever Added, Deleted and Modified filter tables exist, keeping their
    ''' columns, then calls FilterStart(Nothing). Returns True only when both objReportSelectionInfo
    ''' and its filterDataset exist and nothing threw.
    ''' </summary>
    Private Function ClearFilterDatasetToReapply() As Boolean
        Dim bRetVal As Boolean = False
        Try
            If Not objReportSelectionInfo Is Nothing AndAlso Not objReportSelectionInfo.filterDataset Is Nothing Then
                If objReportSelectionInfo.filterDataset.Tables.Contains("Added") Then
                    objReportSelectionInfo.filterDataset.Tables("Added").Rows.Clear()
                End If
                If objReportSelectionInfo.filterDataset.Tables.Contains("Deleted") Then
                    objReportSelectionInfo.filterDataset.Tables("Deleted").Rows.Clear()
                End If
                If objReportSelectionInfo.filterDataset.Tables.Contains("Modified") Then
                    objReportSelectionInfo.filterDataset.Tables("Modified").Rows.Clear()
                End If
                Me.FilterStart(Nothing)
                bRetVal = True
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & MethodBase.GetCurrentMethod.ReflectedType.FullName, MethodBase.GetCurrentMethod.Name, Err.Number, ex.Message)
        End Try
        Return bRetVal
    End Function

#End Region

#Region "Variables Declaration"

#End Region

#Region "IProcessingDialog Members"
#Region "Helper Properties"
    Private Property ProcessIndex() As Double
        Get
            Return _processIndex
        End Get
        Set(ByVal value As Double)
            _processIndex = value
            Try
                ' Converts the index into a whole percentage of processIndexMax, rounded to two
                ' decimals first: 37 of 150 is 0.2467, which rounds to 0.25 and gives 25. Outside
                ' 0 to max, or when max is not positive, the raw index is used as the percentage;
                ' a conversion error leaves 0.
                If _processIndex >= 0 AndAlso _processIndex <= processIndexMax AndAlso processIndexMax > 0 Then
                    percentageCompleted = System.Convert.ToInt32(Math.Round(_processIndex / processIndexMax, 2) * 100)
                Else
                    percentageCompleted = CInt(_processIndex)
                End If
            Catch
                percentageCompleted = 0
            End Try
        End Set
    End Property
#End Region


    Public Sub ProcessStart() Implements IProcessingDialog.ProcessStart

    End Sub


    ''' <summary>
    ''' Resolves the report and files for the tree selection and runs DoComparison unless the dialog
    ''' was canceled; failures are logged and swallowed.
    ''' </summary>
    Public Sub SelectionProcessStart(ByVal objsource As System.Object) Implements IProcessingDialog.SelectionProcessStart
        Dim targetFilePath As String = Nothing
        Dim targetFile As String = Nothing


        Try
            objReportSelectionInfo.AbsoluteReport = tvwreports.SelectedNode.Text
            Dim initializeRecordCount As Boolean = False
            AddedFilesCount = 0
            DeletedFilesCount = 0
            ModifiedFilesCount = 0
            ' The reference file keeps its folder but takes the report's name: C:\Ref\Old.csv with
            ' report Users becomes C:\Ref\Users.csv.
            If Not Me.objReportSelectionInfo.AbsoluteReferenceFile Is Nothing Then
                Dim referenceFilePath As String = IO.Path.GetDirectoryName(Me.objReportSelectionInfo.AbsoluteReferenceFile)
                Me.objReportSelectionInfo.AbsoluteReferenceFile = IO.Path.Combine(referenceFilePath, objReportSelectionInfo.AbsoluteReport & ".csv")
            End If

            If TargetFileListComboBox.SelectedItem <> "Compare All" Then

                ' Finds the target folder whose last segment equals the combo selection. If none
                ' matches, targetFilePath stays Nothing, and the path calls below throw, ending in
                ' the log entry from the Catch.
                For Each f In objReportSelectionInfo.GetTargetFolder
                    Dim strTargetFile As String = f
                    strTargetFile = strTargetFile.Substring(InStrRev(strTargetFile, IO.Path.DirectorySeparatorChar))

                    If strTargetFile = TargetFileListComboBox.SelectedItem Then
                        targetFilePath = f
                        Exit For
                    End If
                Next

                ' For ARKSP the file is found by name instead of built. Each file name is
                ' lowercased with en dashes turned into hyphens, and the first one containing the
                ' lowercased report name is used, in the order Directory.GetFiles returns. The
                ' stored path keeps the file's real spelling; with no match, _targetFile stays
                ' Nothing.
                If objReportSelectionInfo.Productname = "ARKSP" Then
                    Dim fileNames As String()
                    Dim targetFileName As String
                    Dim modifiedFileName As String

                    _targetFile = Nothing
                    fileNames = Directory.GetFiles(targetFilePath)
                    For i = 0 To fileNames.Length - 1 Step 1
                        targetFileName = fileNames(i)
                        modifiedFileName = LCase(targetFileName)
                        If modifiedFileName.Contains("–") Then
                            modifiedFileName = modifiedFileName.Replace("–", "-")
                        End If
                        If modifiedFileName.Contains(LCase(objReportSelectionInfo.AbsoluteReport)) Then
                            _targetFile = targetFileName
                            Exit For
                        End If
                    Next

                Else
                    _targetFile = Path.Combine(targetFilePath, objReportSelectionInfo.AbsoluteReport & ".csv")

                End If

                objReportSelectionInfo.AbsoluteTargetFile = _targetFile
            Else
                ' Compare All leaves AbsoluteTargetFile as it was and passes the marker through
                ' _targetFile.
                _targetFile = "Compare All"
            End If
            If Not isDialogCanceled Then
                DoComparison(Me.objReportSelectionInfo, Nothing, Nothing)
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & MethodBase.GetCurrentMethod.ReflectedType.FullName, MethodBase.GetCurrentMethod.Name, Err.Number, ex.Message)
        End Try
    End Sub

#End Region


End Class

' Drives a five-step comparison wizard: choose reports from a category tree, choose one reference
' folder, choose one or more compared folders, choose how results are shown or exported, then
' review a summary and finish. One counter, currentStepNumber, tracks the step. NextButton_Click
' raises it before dispatching, and each failed check lowers it again; BackButton_Click lowers it
' and repaints the matching panel. Selected report names live in objReportStorageInfo.StoreReport
' and compared folders in objReportSelectionInfo's target folder list. The validators match each
' folder's .csv file names against those report names and share the reportUnknown, folderUnknown,
' Systemholders, commonreports and Toremovefolder lists, whose contents describe only the most
' recent call that filled them.
Imports ARK_Data_Management
Imports ARK_Analyzer_Library
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.UI
Imports System.IO
Imports System.Text
Imports Pelvera.Office.Application.Reporting.CellReport
Imports System.Runtime.InteropServices

''' <summary>
''' Form behind the comparison wizard, exposed to callers through IProcessingDialog: the selection
''' object travels through ReportSelectionInfoObject, and Setcondition reports the tree-loading
''' flag.
''' </summary>
Public Class CompareWizard
    Implements IProcessingDialog

    ''' <summary>
    ''' Win32 import of LockWindowUpdate from user32, declared with Long handle and return types.
    ''' </summary>
    Public Declare Function LockWindowUpdate Lib "user32" (ByVal hwndLock As Long) As Long

    'Vars
    Private result As Boolean = False
    ''' <summary>
    ''' Set to True once the user confirms closing. A later FormClosing then skips the prompt,
    ''' leaves the dialog result at None and lets the close go ahead.
    ''' </summary>
    Private isAlertMessageAlreadyExit As Boolean
    ''' <summary>
    ''' Placeholder text for an empty report choice.
    ''' </summary>
    Private Const SELECT_REPORT As String = "----Select a Report Name----"
    ''' <summary>
    ''' Title and body texts for steps 2 to 5. NextButton_Click and BackButton_Click write the same
    ''' constants, so a step reads the same whether it is reached forward or backward.
    ''' </summary>
    Private Const STEP_DESCRIPTION_REFERENCE As String = "Step 2 of 5: Select a reference folder."
    Private Const DESCRIPTION_TEXT_REFERENCE As String = "Click Add to add the folder that contains the selected reports for comparison. The reports in this folder will be used as baseline reference for comparison"
    Private Const STEP_DESCRIPTION_TARGET As String = "Step 3 of 5: Select the folders to compare. "
    Private Const DESCRIPTION_TEXT_TARGET As String = "You may select one or more folders to compare with the reference folder." & vbCrLf & "These folders must contain the reports selected in first step for comparison"
    Private Const STEP_DESCRIPTION_OPTIONS As String = "Step 4 of 5: Select the options to view the results of the comparison."
    Private Const DESCRIPTON_TEXT_OPTIONS As String = "You can select any one option below, based on that the wizard comparison process will be done."
    Private Const STEP_DESCRIPTION_SUMMARY As String = "Step 5 of 5: Summary"
    Private Const DESCRIPTION_TEXT_SUMMARY As String = "This step shows the summary information provided in the previous steps. Verify the displayed" & vbCrLf & "information. To change any of the settings, click Back. To generate the report click Finish."
    Private Const NO_REPORT_FOLDER_LABELTEXT As String = "The following folders do not have any of the selected reports." & vbCrLf & "These  folders will be excluded during the comparison process."
    ''' <summary>
    ''' Caption given to the NoReportFolder dialog when Samp_uncommonfolders flags compared folders
    ''' that lack the reports every folder must share.
    ''' </summary>
    Private Const NO_COMMON_REPORT_FOLDERS_CAPTION_TEXT As String = "The following folders do not have any of the selected reports in common" & vbCrLf & "These folders will be excluded during the comparison process."
    ''' <summary>
    ''' Dataset for application settings; GetReportTree reads the settings XML into its own local
    ''' dataset.
    ''' </summary>
    Private applicationSettingDataSet As New DataSet
    Private absoluteReferenceReportPath As String = String.Empty
    Private absoluteTargetPath As String = String.Empty
    ''' <summary>
    ''' Wizard step counter, 1 to 5. It starts at 0, and InitializeComparisonWizard raises it to 1
    ''' when the form loads.
    ''' </summary>
    Private currentStepNumber As Integer = 0
    ''' <summary>
    ''' Position of the reference folder, set to 0 at construction.
    ''' </summary>
    Private referenceFolderPosition As Integer = 0
    Private absoluteReferenceFile As String
    ''' <summary>
    ''' Selected report names that a validator could not find. GetReferenceFile,
    ''' SampleTestValidateTargetFolder and Samp_uncommonfolders each clear and refill it, and
    ''' GetWizardForTargetFolders clears it in its Finally block.
    ''' </summary>
    Private reportUnknown As New List(Of String)
    ''' <summary>
    ''' Compared folders in which SampleTestValidateTargetFolder matched none of the selected
    ''' reports; NextButton_Click lists them for removal.
    ''' </summary>
    Private folderUnknown As New List(Of String)
    ''' <summary>
    ''' Target entries equal to the tree placeholders "My Computer" or "Entire Network", collected
    ''' by isSytemHolders.
    ''' </summary>
    Private Systemholders As New List(Of String)
    ''' <summary>
    ''' Reports that FilterFolderReports found in every compared folder, rebuilt on each
    ''' Samp_uncommonfolders call.
    ''' </summary>
    Private commonreports As New List(Of String)
    ''' <summary>
    ''' Compared folders that Samp_uncommonfolders marks for exclusion, shown to the user in the
    ''' NoReportFolder dialog.
    ''' </summary>
    Private Toremovefolder As New List(Of String)
    ''' <summary>
    ''' Holds the chosen report names (StoreReport), the product name, the reference folder list
    ''' (only element 0 is read) and the matched reference file names.
    ''' </summary>
    Public objReportStorageInfo As New ReportStorageInfo
    ''' <summary>
    ''' Holds the compared folder list read through GetTargetFolder and the Iscanceled flag. Callers
    ''' can replace it through ReportSelectionInfoObject.
    ''' </summary>
    Private objReportSelectionInfo As New ReportSelectionInfo
    Dim isReportSelected As Boolean = False
    ''' <summary>
    ''' Distinct category names from column 2 of the product's settings table; they become the
    ''' second level of ReportTreeview.
    ''' </summary>
    Private Categorylist As New List(Of String)
    ''' <summary>
    ''' Texts of the checked report nodes, rebuilt by GetSelectedChildNodes on every Next click.
    ''' </summary>
    Private Reportselcted As New List(Of String)
    ''' <summary>
    ''' Distinct root category names from column 1 of the settings table. Root node keys are Product
    ''' followed by one of these names.
    ''' </summary>
    Private RootCategorylist As New List(Of String)
    ''' <summary>
    ''' Set to False when GetReportTree fails, and exposed through Setcondition.
    ''' </summary>
    Dim loadflag As Boolean
    'Report processing vars
    Friend percentageCompleted As Integer = 0
    ''' <summary>
    ''' Raw progress value behind the ProcessIndex property.
    ''' </summary>
    Friend _processIndex As Double = 0
    ''' <summary>
    ''' Upper bound for ProcessIndex. Values above it, or a bound of 0 or less, make the setter
    ''' report the raw index instead of a percentage.
    ''' </summary>
    Friend processIndexMax As Double = 100
    Friend totalFolderCount As Long = 0
    Friend totalFileCount As Long = 0
    ''' <summary>
    ''' Secondary progress counter, set to 1 by PrepareEnumeration.
    ''' </summary>
    Friend innerProcessIndex As Double

    ''' <summary>
    ''' Per-report comparison results. LoadComparedReportsWindow opens an analyzer window for each
    ''' entry that has a reference file.
    ''' </summary>
    Public storedComparedResult As New List(Of ReportSelectionInfo)

    '' Initializing the Initial wizard

    Private Sub InitializeComparisonWizard()
        ' Puts the form on step 1: only Next is usable, the report tree panel is on top, and the
        ' folder and summary panels are hidden.
        NextButton.Enabled = True
        BackButton.Enabled = False
        FinishButton.Enabled = False
        ReportSelectionPanel.BringToFront()
        SummaryPanel.Visible = False
        TargetFolderpanel.Visible = False
        ReferenceFolderPanel.Visible = False
        ' Raises the counter from 0 to 1. This runs once, from InitializeWizard at load; a second
        ' call would leave the counter one step ahead of the panel shown.
        currentStepNumber += 1
    End Sub

    ''' <summary>
    ''' Builds the numbered report list for the summary, one line per StoreReport entry with three
    ''' leading spaces. For example, {"Daily", "Weekly"} gives "   1.Daily" and "   2.Weekly". An
    ''' exception during the loop is swallowed and whatever text was built so far is returned.
    ''' </summary>
    Private Function GetReportNameToShow(ByVal reportSelInfo As ReportStorageInfo) As String
        Dim selectedReports As New System.Text.StringBuilder
        Dim count As Long = 0
        Try
            For Each report As String In reportSelInfo.StoreReport
                count += 1
                selectedReports.AppendLine(Space(3) & count & "." & report).ToString()
            Next
        Catch ex As Exception
        End Try
        Return selectedReports.ToString()
    End Function

    Public Sub ProcessStart()

    End Sub

    ''' <summary>
    ''' Appends "**" to the header of each grid column whose Name equals an entry of
    ''' _primaryKeysList. Exit For stops after the first match, so a header gains at most one marker
    ''' per call; a second call on the same window would add another.
    ''' </summary>
    Private Sub HighlightPrimaryKeys(ByVal objAnalyzerWindow As AnalyzerWindowfrm)

        Try
            Dim columnIndex As Integer
            Dim keyIndex As Integer
            For columnIndex = 0 To objAnalyzerWindow.dgReportData.ColumnCount - 1
                For keyIndex = 0 To _primaryKeysList.Length - 1
                    If _primaryKeysList.Length <> 0 Then
                        If objAnalyzerWindow.dgReportData.Columns(columnIndex).Name.ToString = _primaryKeysList(keyIndex).ToString Then
                            objAnalyzerWindow.dgReportData.Columns(columnIndex).HeaderText = objAnalyzerWindow.dgReportData.Columns(columnIndex).HeaderText & "**"
                            Exit For
                        End If
                    End If
                Next
            Next
            Exit Sub
        Catch ex As Exception
            ' Logs the class name prefixed with "ARKAT-", the method name, the VB Err number and
            ' the exception message. The exception is not rethrown, so the caller carries on; the
            ' other handlers in this class follow the same pattern.
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
Reflection.MethodBase.GetCurrentMethod().Name, _
Err.Number, ex.Message)

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Shows step 2. The reference panel comes to the front, and the manual path label, text box
    ''' and browse button stay hidden until Ref_Folder_panel_Folderpathbutton is clicked at this
    ''' step.
    ''' </summary>
    Private Sub GetWizardForReferenceFolder(ByVal objReportStorageInfo As ReportStorageInfo)
        ChangeReferencePathButton.Enabled = True
        ReferenceFolderPanel.Visible = True
        Try
            StepDescriptionLabel.Text = STEP_DESCRIPTION_REFERENCE
            DescriptionLabel.Text = DESCRIPTION_TEXT_REFERENCE
            BackButton.Enabled = True
            ReferenceFolderPanel.Visible = True

            ReferenceFolderPanel.BringToFront()
            ChangeReferencePathButton.BringToFront()

            Ref_Folder_panel_Folderpathlabel.Visible = False
            Ref_Folder_panel_Pathextbox.Visible = False
            Ref_Folder_panel_Folderpathbrowserbutton.Visible = False
            Ref_Folder_panel_Folderpathbutton.BringToFront()
        Catch ex As Exception
        Finally
            ' Only the parameter is set to Nothing; the caller's reference and the
            ' objReportStorageInfo field still point at the same object.
            objReportStorageInfo = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Handles Next at step 3. It checks that the reference folder holds the chosen reports, lets
    ''' the user drop the missing ones or pick another folder, and shows the compared folder panel
    ''' only when enumerateAllreports ends up True. Every other outcome lowers the counter back to
    ''' step 2.
    ''' </summary>
    Private Sub GetWizardForTargetFolders(ByVal objReportStorageInfo As ReportStorageInfo)
        Dim enumerateAllreports As Boolean = False
        Dim objBrowserDialog As New BrowserDialog
        Try
            ' With no reference folder chosen, the user is warned and the wizard stays on step 2.
            If objReportStorageInfo.ReferenceFolder.Count > 0 Then
                objReportStorageInfo.AbsoluteReport = objReportStorageInfo.ReferenceFolder(0).ToString()
                ' GetReferenceFile returns True when at least one chosen report has a file in
                ' ReferenceFolder(0), and leaves the missing names in reportUnknown.
                If GetReferenceFile(objReportStorageInfo.AbsoluteReport) Then

                    If reportUnknown.Count > 0 Then

                        Dim selectedOption As DialogResult
                        selectedOption = MessageBox.Show(Me, "One or more of the reports are not available in the selected reference folder." & _
                        Constants.vbCrLf & "Only the reports that are available will be compared. Do you want to continue?." _
                        , "ARK Analyzer Tool", _
                        MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                        ' Yes removes each missing report from StoreReport and unchecks its tree
                        ' node, so the tree stays in step with the reduced list if the user goes
                        ' back.
                        If selectedOption = Windows.Forms.DialogResult.Yes Then
                            ReferenceFolderPanel.Visible = False
                            For Each report In reportUnknown
                                If objReportStorageInfo.StoreReport.Contains(report) Then
                                    objReportStorageInfo.StoreReport.Remove(report)
                                    ' The category variable picks the root node by key. The inner
                                    ' loop variable subcat is not read, so each root subtree is
                                    ' walked once per category; because the walk only clears
                                    ' Checked, repeated walks give the same result.
                                    For Each category In RootCategorylist
                                        For Each subcat In Categorylist

                                            ' Root nodes are keyed Product & root name, the same
                                            ' keys GetReportTree creates. Their children are
                                            ' category nodes, and the grandchildren are report
                                            ' nodes whose Text is the report name.
                                            For Each node As TreeNode In ReportTreeview.Nodes(Product + category).Nodes
                                                For Each subnode As TreeNode In node.Nodes
                                                    If subnode.Text = report Then
                                                        subnode.Checked = False
                                                    End If
                                                Next
                                            Next

                                        Next

                                    Next
                                End If
                            Next
                            enumerateAllreports = True
                        ElseIf selectedOption = Windows.Forms.DialogResult.No Then
                            ' No keeps the user on step 2 with the reference button enabled;
                            ' enumerateAllreports stays False, so the step is lowered below.
                            ChangeReferencePathButton.Enabled = True
                            enumerateAllreports = False
                        End If
                    Else
                        enumerateAllreports = True
                    End If

                Else
                    ' None of the chosen reports was found. The user is warned, and the browser
                    ' dialog reopens expanded at the current reference folder so another one can
                    ' be picked.
                    ChangeReferencePathButton.Enabled = True
                    reportUnknown.Clear()
                    MessageBox.Show(Me, "The selected folder does not contain any of the selected reports." & _
                        Constants.vbCrLf & "Select a valid time-stamp folder." _
                        , "ARK Analyzer Tool", _
                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Me.Refresh()
                    objBrowserDialog._referenceFolderList.Clear()
                    objBrowserDialog.DoTreeViewEnumeration = True
                    objBrowserDialog.ExpandTreeView(objReportStorageInfo.ReferenceFolder(0).ToString(), Nothing)
                    If objBrowserDialog.IsOkBtnClicked Then
                        ReferenceFolderListView.Items.Clear()
                        ' Each listed folder clears ReferenceFolder and adds itself, so only the
                        ' last folder in the dialog's list remains the reference, while the list
                        ' view shows all of them.
                        For Each _referenceFolder As String In objBrowserDialog._referenceFolderList
                            Dim _referencefoldername As String = IO.Path.GetFileName(_referenceFolder)
                            ' Path.GetFileName of a drive root such as "C:\" is empty, so the
                            ' whole path is shown as the item text.
                            If _referencefoldername = "" Then
                                _referencefoldername = _referenceFolder
                            End If
                            Dim _referenceListItem As New ListViewItem
                            _referenceListItem.Text = _referencefoldername
                            _referenceListItem.SubItems.Add(IO.Path.GetDirectoryName(_referenceFolder))
                            ReferenceFolderListView.Items.Add(_referenceListItem)
                            objReportStorageInfo.ReferenceFolder.Clear()
                            objReportStorageInfo.ReferenceFolder.Add(_referenceFolder)
                        Next
                    ElseIf objBrowserDialog.IsOkBtnClicked = False Then
                    End If
                End If
                If enumerateAllreports = True Then
                    StepDescriptionLabel.Text = STEP_DESCRIPTION_TARGET
                    DescriptionLabel.Text = DESCRIPTION_TEXT_TARGET
                    TargetFolderpanel.Visible = True
                    TargetFolderpanel.BringToFront()
                    ChangeTargetPathButton.BringToFront()
                    DeleteBtn.BringToFront()
                    ClearAllBtn.BringToFront()
                    BackButton.Enabled = True
                Else
                    ' Undoes the increment made in NextButton_Click, leaving the counter at 2.
                    currentStepNumber -= 1
                End If
            Else
                MessageBox.Show(Me, "Add a reference folder." _
                        , "ARK Analyzer Tool", _
                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                currentStepNumber -= 1
                ChangeReferencePathButton.Focus()


            End If
        Catch ex As Exception
            ' Any exception also returns the wizard to step 2, after which the error is logged.
            currentStepNumber -= 1
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
Reflection.MethodBase.GetCurrentMethod().Name, _
Err.Number, ex.Message)
        Finally
            ' Runs on every exit path, so reportUnknown is empty when this method returns.
            reportUnknown.Clear()
        End Try

    End Sub

    ''' <summary>
    ''' Handles Next at step 5. With at least one compared folder listed, it writes the summary
    ''' text, enables Finish and disables Next. With an empty list it lowers the counter back to 4
    ''' and shows a warning.
    ''' </summary>
    Private Sub GetWizardForSummaryDetail(ByVal objReportStorageinfo As ReportStorageInfo)
        Try
            If TargetFileListView.Items.Count >= 1 Then
                ' The numbered report list from GetReportNameToShow is pasted into the summary as
                ' is.
                Dim selectedReports As String = GetReportNameToShow(objReportStorageinfo)
                Dim referenceFolderPath As String = String.Empty
                referenceFolderPath = objReportStorageinfo.ReferenceFolder(0).ToString()
                ' Formats the reference folder as name(parent). For example, "D:\Runs\R1" becomes
                ' "R1(D:\Runs)".
                referenceFolderPath = IO.Path.GetFileName(referenceFolderPath) & "(" & IO.Path.GetDirectoryName(referenceFolderPath) & ")"
                StepDescriptionLabel.Text = STEP_DESCRIPTION_SUMMARY
                DescriptionLabel.Text = DESCRIPTION_TEXT_SUMMARY
                SummaryRichTextBox.Text = "Summary"
                SummaryRichTextBox.AppendText(vbCrLf & "***********" & vbCrLf & "Selected product:  " & ProductNameTextBox.Text & vbCrLf & vbCrLf & "Selected report:  " & vbCrLf & vbCrLf & selectedReports & vbCrLf & "Selected reference folder: " & vbCrLf & vbLf & _
            Space(3) & "1. " & referenceFolderPath & vbCrLf & vbCrLf & _
            "Selected compared folders list:" & vbCrLf)

                Dim printUIPath As Integer = 1
                ' Numbers the compared folders from 1 in the same name(parent) form, reading
                ' objReportSelectionInfo rather than the list view.
                For Each targetfolderpath As String In objReportSelectionInfo.GetTargetFolder()
                    SummaryRichTextBox.AppendText(vbCrLf & Space(3) & printUIPath & ". " & IO.Path.GetFileName(targetfolderpath) & "(" & IO.Path.GetDirectoryName(targetfolderpath) & ")")
                    printUIPath += 1
                Next
                printUIPath = 0

                SummaryPanel.Visible = True
                SummaryRichTextBox.BringToFront()
                SummaryPanel.BringToFront()
                FinishButton.Enabled = True
                NextButton.Enabled = False
                FinishButton.Focus()
                ' Makes Enter on the summary page trigger Finish instead of Next.
                Me.AcceptButton = FinishButton
            Else
                ' Returns the counter to 4 before warning, since the summary was not shown.
                currentStepNumber -= 1
                If TargetFileListView.Items.Count > 0 Then
                    MessageBox.Show(Me, "Select compared folders to compare." _
                        , "ARK Analyzer Tool", _
                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    MessageBox.Show(Me, "Specify a valid compared folder path." _
                        , "ARK Analyzer Tool", _
                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If

            End If
        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
            Reflection.MethodBase.GetCurrentMethod().Name, _
            Err.Number, ex.Message)
        Finally
            ' Clears only the parameter; the field keeps its object.
            objReportStorageinfo = Nothing
        End Try
    End Sub

    ''Function: Execute when next button clicks


    Private Sub NextButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextButton.Click
        Try
            ' Each click re-reads the checked report nodes, so Next at any step first requires at
            ' least one checked report; without one the message at the bottom shows and the step
            ' does not change.
            isReportSelected = False
            GetSelectedChildNodes()
            If Reportselcted.Count > 0 Then
                If Not ProductNameTextBox.Text Is Nothing Then
                    ' Raised before dispatch. Every failing check below subtracts 1, so on failure
                    ' the counter still names the step on screen.
                    currentStepNumber += 1

                    If currentStepNumber = 2 Then

                        ' Rebuilds StoreReport from the current tree selection without duplicates.
                        ' Going back to step 1 and pressing Next again therefore replaces, rather
                        ' than extends, the report list.
                        objReportStorageInfo.StoreReport.Clear()
                        For Each selectedReport In Reportselcted
                            If Not objReportStorageInfo.StoreReport.Contains(selectedReport) Then
                                objReportStorageInfo.StoreReport.Add(selectedReport)
                            End If
                        Next
                        isReportSelected = True
                        objReportStorageInfo.Productname = ProductNameTextBox.Text
                        GetWizardForReferenceFolder(objReportStorageInfo)
                    ElseIf currentStepNumber = 3 Then
                        GetWizardForTargetFolders(objReportStorageInfo)

                    ElseIf currentStepNumber = 4 Then
                        If TargetFileListView.Items.Count > 0 Then
                            For Each lvi As ListViewItem In TargetFileListView.Items
                                Dim targetfolderpath As String = String.Empty
                                ' Rebuilds the full path from the list item as parent column,
                                ' separator, name. Under a drive root the parent is "C:\", giving
                                ' "C:\\Data", which the Replace turns into "C:\Data". A drive root
                                ' entry has an empty parent column and comes back with a leading
                                ' backslash, as "\C:\".
                                targetfolderpath = lvi.SubItems(1).Text & IO.Path.DirectorySeparatorChar & lvi.Text
                                If targetfolderpath.Contains("\\") Then
                                    targetfolderpath = targetfolderpath.Replace("\\", "\")
                                End If
                                ' Only paths not already in the target list are added, so repeated
                                ' passes through step 4 do not duplicate entries.
                                If Not objReportSelectionInfo.GetTargetFolder().Contains(targetfolderpath) Then

                                    If targetfolderpath.Contains("\\") Then
                                        targetfolderpath = targetfolderpath.Replace("\\", "\")
                                    End If

                                    ' An item with an empty name and an empty parent column would
                                    ' rebuild to a lone backslash; such an entry is not added.
                                    If Not targetfolderpath = "\" Then


                                        objReportSelectionInfo.GetTargetFolder().Add(targetfolderpath)
                                    End If
                                End If

                            Next
                            If FolderValidation() = True Then

                                If isSytemHolders() = True Then


                                    If SampleTestValidateTargetFolder(objReportSelectionInfo) = True Then


                                        If Samp_uncommonfolders(objReportSelectionInfo) Then

                                            ' reportUnknown now holds the reports
                                            ' Samp_uncommonfolders found missing from at least one
                                            ' compared folder. For example, with reports {A, B}
                                            ' where one folder lacks B, only B is listed and the
                                            ' user may continue with A.
                                            If reportUnknown.Count > 0 Then
                                                Dim selectedOption As DialogResult
                                                selectedOption = MessageBox.Show(Me, "One or more of the reports are not available in the selected Compared folder." & _
                                        Constants.vbCrLf & "Only the reports that are available will be compared. Do you want to continue?." _
                        , "ARK Analyzer Tool", _
                        MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                                                If selectedOption = Windows.Forms.DialogResult.Yes Then
                                                    For Each report In reportUnknown

                                                        If objReportStorageInfo.StoreReport.Contains(report) Then
                                                            objReportStorageInfo.StoreReport.Remove(report)
                                                            For Each category In RootCategorylist
                                                                For Each subcat In Categorylist

                                                                    For Each node As TreeNode In ReportTreeview.Nodes(Product + category).Nodes
                                                                        For Each subnode As TreeNode In node.Nodes
                                                                            If subnode.Text = report Then
                                                                                subnode.Checked = False
                                                                            End If
                                                                        Next
                                                                    Next

                                                                Next

                                                            Next
                                                        End If
                                                    Next
                                                    result = True
                                                ElseIf selectedOption = Windows.Forms.DialogResult.No Then
                                                    ' No lowers the counter to 3, so the compared folder
                                                    ' panel stays in front.
                                                    result = False
                                                    currentStepNumber -= 1
                                                End If
                                            Else
                                                result = True
                                            End If
                                            If result = True Then
                                                StepDescriptionLabel.Text = STEP_DESCRIPTION_OPTIONS
                                                DescriptionLabel.Text = DESCRIPTON_TEXT_OPTIONS
                                                ' Shows step 4 with the counter left at 4.
                                                ResultCumExportPanel.BringToFront()
                                            End If
                                        Else
                                            ' Lists each folder in Toremovefolder by name and full
                                            ' path. OK removes these folders from the target list
                                            ' and rebuilds the list view from what remains; the
                                            ' wizard stays on step 3 either way.
                                            Dim NoReportFolder As New NoReportFolder
                                            NoReportFolder.Cationlabel.Text = NO_COMMON_REPORT_FOLDERS_CAPTION_TEXT
                                            For Each _folderLocation As String In Toremovefolder
                                                Dim _unwantedlocation As New ListViewItem
                                                _unwantedlocation.Text = IO.Path.GetFileName(_folderLocation)
                                                _unwantedlocation.SubItems.Add(_folderLocation)
                                                If Not NoReportFolder.UnwantedfolderListview.Items.Contains(_unwantedlocation) Then

                                                    NoReportFolder.UnwantedfolderListview.Items.Add(_unwantedlocation)
                                                End If
                                            Next
                                            If NoReportFolder.UnwantedfolderListview.Items.Count > 0 Then
                                                NoReportFolder.ShowDialog()
                                                If NoReportFolder.DialogResult = Windows.Forms.DialogResult.OK Then
                                                    For Each _folderLocation As String In Toremovefolder
                                                        If objReportSelectionInfo.GetTargetFolder().Contains(_folderLocation) Then
                                                            objReportSelectionInfo.GetTargetFolder().Remove(_folderLocation)
                                                            ' Also removes the form with a leading backslash,
                                                            ' which is how a drive root entry comes back when
                                                            ' rebuilt from the list view.
                                                            objReportSelectionInfo.GetTargetFolder().Remove("\" & _folderLocation)
                                                        End If
                                                    Next
                                                    TargetFileListView.Items.Clear()
                                                    For Each _folderPath In objReportSelectionInfo.GetTargetFolder()
                                                        Dim targetFilePathListview As New ListViewItem
                                                        targetFilePathListview.Text = IO.Path.GetFileName(_folderPath)
                                                        targetFilePathListview.SubItems.Add(IO.Path.GetDirectoryName(_folderPath))
                                                        If Not TargetFileListView.Items.Contains(targetFilePathListview) Then
                                                            TargetFileListView.Items.Add(targetFilePathListview)
                                                        End If
                                                    Next
                                                End If
                                            End If
                                            ' Reached whether or not OK was pressed, so the user
                                            ' must press Next again to re-run the checks on the
                                            ' reduced list.
                                            currentStepNumber -= 1
                                            ChangeTargetPathButton.Focus()
                                        End If
                                    Else

                                        ' SampleTestValidateTargetFolder failed. The folders in
                                        ' folderUnknown, which matched no chosen report, are
                                        ' offered for removal in a NoReportFolder dialog; no
                                        ' caption is set here, so the dialog's own caption text is
                                        ' shown.
                                        Dim NoReportFolder As New NoReportFolder


                                        For Each _folderLocation As String In folderUnknown
                                            Dim _unwantedlocation As New ListViewItem
                                            _unwantedlocation.Text = IO.Path.GetFileName(_folderLocation)
                                            _unwantedlocation.SubItems.Add(_folderLocation)
                                            If Not NoReportFolder.UnwantedfolderListview.Items.Contains(_unwantedlocation) Then

                                                NoReportFolder.UnwantedfolderListview.Items.Add(_unwantedlocation)
                                            End If
                                        Next
                                        If NoReportFolder.UnwantedfolderListview.Items.Count > 0 Then
                                            NoReportFolder.ShowDialog()
                                            If NoReportFolder.DialogResult = Windows.Forms.DialogResult.OK Then
                                                For Each _folderLocation As String In folderUnknown
                                                    If objReportSelectionInfo.GetTargetFolder().Contains(_folderLocation) Then
                                                        objReportSelectionInfo.GetTargetFolder().Remove(_folderLocation)
                                                        objReportSelectionInfo.GetTargetFolder().Remove("\" & _folderLocation)
                                                    End If
                                                Next
                                                TargetFileListView.Items.Clear()
                                                For Each _folderPath In objReportSelectionInfo.GetTargetFolder()
                                                    Dim targetFilePathListview As New ListViewItem
                                                    targetFilePathListview.Text = IO.Path.GetFileName(_folderPath)
                                                    targetFilePathListview.SubItems.Add(IO.Path.GetDirectoryName(_folderPath))
                                                    If Not TargetFileListView.Items.Contains(targetFilePathListview) Then
                                                        TargetFileListView.Items.Add(targetFilePathListview)
                                                    End If

                                                Next
                                            End If
                                            currentStepNumber -= 1
                                            ChangeTargetPathButton.Focus()
                                        Else
                                            ' No folder was listed, for example when
                                            ' SampleTestValidateTargetFolder returned False from
                                            ' its exception handler with folderUnknown still
                                            ' empty; only a warning is shown.
                                            MessageBox.Show(Me, "Add valid Compared folders." _
                                                      , "ARK Analyzer Tool", _
                                                      MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                            currentStepNumber -= 1
                                            ChangeTargetPathButton.Focus()
                                        End If

                                    End If
                                Else
                                    ' isSytemHolders found "My Computer" or "Entire Network" among
                                    ' the targets. These entries are listed and, on OK, removed
                                    ' from the target list and the list view.
                                    Dim expectedoutputholders As New NoReportFolder


                                    expectedoutputholders.Cationlabel.Text = "The following items are not folders. These items will be removed from the comparison process."
                                    If Systemholders.Count > 0 Then
                                        For Each _folderLocation As String In Systemholders
                                            Dim _unwantedlocation As New ListViewItem
                                            _unwantedlocation.Text = _folderLocation
                                            _unwantedlocation.SubItems.Add(_folderLocation)
                                            If Not expectedoutputholders.UnwantedfolderListview.Items.Contains(_unwantedlocation) Then

                                                expectedoutputholders.UnwantedfolderListview.Items.Add(_unwantedlocation)
                                            End If
                                        Next

                                    End If
                                    If expectedoutputholders.UnwantedfolderListview.Items.Count > 0 Then
                                        expectedoutputholders.ShowDialog()
                                        If expectedoutputholders.DialogResult = Windows.Forms.DialogResult.OK Then
                                            For Each _folderLocation As String In Systemholders
                                                If objReportSelectionInfo.GetTargetFolder().Contains(_folderLocation) Then
                                                    objReportSelectionInfo.GetTargetFolder().Remove(_folderLocation)
                                                    objReportSelectionInfo.GetTargetFolder().Remove("\" & _folderLocation)
                                                End If
                                            Next
                                            TargetFileListView.Items.Clear()
                                            For Each _folderPath In objReportSelectionInfo.GetTargetFolder()
                                                Dim targetFilePathListview As New ListViewItem
                                                targetFilePathListview.Text = IO.Path.GetFileName(_folderPath)
                                                targetFilePathListview.SubItems.Add(IO.Path.GetDirectoryName(_folderPath))
                                                If Not TargetFileListView.Items.Contains(targetFilePathListview) Then
                                                    TargetFileListView.Items.Add(targetFilePathListview)
                                                End If
                                            Next
                                            currentStepNumber -= 1
                                            ChangeTargetPathButton.Focus()
                                        Else
                                            currentStepNumber -= 1
                                            ChangeTargetPathButton.Focus()
                                        End If
                                    End If


                                End If
                            Else
                                ' FolderValidation found a compared folder whose path equals the
                                ' reference folder.
                                currentStepNumber -= 1
                                MessageBox.Show(Me, "The Reference folder and Comparison folder are Same." _
                                  , "ARK Analyzer Tool", _
                                  MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                ChangeTargetPathButton.Focus()
                            End If
                        Else
                            ' The compared folder list view is empty.
                            currentStepNumber -= 1
                            MessageBox.Show(Me, "Add valid compared folders." _
                                      , "ARK Analyzer Tool", _
                                      MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            ChangeTargetPathButton.Focus()
                        End If

                    ElseIf currentStepNumber = 5 Then

                        ' Step 5 checks export settings only when neither on-screen option is
                        ' checked. The export option must then be checked and its path must be an
                        ' existing folder. Export unchecked, or an empty path, gives the
                        ' empty-path message.
                        If Not (ShowOutputRadioButton.Checked = True OrElse ShowSeperateRadioButton.Checked = True) Then

                            If ExportRadioButton.Checked = True AndAlso ExportPathTextBox.Text <> "" Then
                                If Directory.Exists(ExportPathTextBox.Text) = False Then
                                    result = False
                                    currentStepNumber -= 1
                                    MessageBox.Show(Me, "Specify a valid folder path." _
                           , "ARK Analyzer Tool", _
                           MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    ExportPathTextBox.Focus()
                                    Me.Refresh()
                                Else
                                    result = True
                                End If
                            Else
                                result = False
                                currentStepNumber -= 1
                                MessageBox.Show(Me, "Export folder path cannot be empty. Specify a valid folder path." _
                                    , "ARK Analyzer Tool", _
                                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                ExportPathTextBox.Focus()
                                Me.Refresh()
                            End If

                        End If
                        ' When an on-screen option is checked, result is not reassigned here, so
                        ' the summary opens only if result is already True from the earlier
                        ' checks.
                        If result = True Then
                            GetWizardForSummaryDetail(objReportStorageInfo)
                        End If

                    End If
                Else
                    ' With a Nothing product text the increment is undone and the step does not
                    ' change.
                    currentStepNumber -= 1
                End If
            Else
                MessageBox.Show(Me, "Select a report name." _
                            , "ARK Analyzer Tool", _
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            End If
        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
Reflection.MethodBase.GetCurrentMethod().Name, _
Err.Number, ex.Message)
        Finally

        End Try

    End Sub

    ''Ends
    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        ' Marks the run as cancelled, so FormClosing asks for confirmation when reports have been
        ' chosen.
        If Not objReportSelectionInfo Is Nothing Then
            objReportSelectionInfo.Iscanceled = True
        End If
        Me.Close()

    End Sub


    Private Sub CompareWizard_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            Dim useroption As DialogResult
            ' The prompt appears only while Iscanceled is True: Load sets it, and Finish clears it
            ' before closing. Closing without any chosen report skips the prompt.
            If Not objReportStorageInfo Is Nothing AndAlso objReportStorageInfo.StoreReport.Count > 0 AndAlso objReportSelectionInfo.Iscanceled Then
                ' A new DialogResult is None. If the prompt is skipped because the close was
                ' already confirmed, neither branch below runs and the close proceeds.
                useroption = New DialogResult
                If Not isAlertMessageAlreadyExit Then
                    useroption = MessageBox.Show(Me, "Do you want to close this wizard?", "ARK Analyzer Tool", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                End If
                If useroption = System.Windows.Forms.DialogResult.Yes Then
                    isAlertMessageAlreadyExit = True
                    e.Cancel = False
                ElseIf useroption = System.Windows.Forms.DialogResult.No Then
                    ' No cancels the close and leaves the wizard open on its current step.
                    e.Cancel = True
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub CompareWizard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' When the log file named in ModFunction is absent, an entry is written through the
            ' error log writer using the current Err values.
            If Not File.Exists(ModFunction._logFileName) Then
                Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
                                                System.Reflection.MethodBase.GetCurrentMethod().Name, _
                                                Err.Number, Err.Description)
            End If
            ' Builds the step-1 state and the report tree. If the product is unset,
            ' InitializeWizard only shows a message, and the form still opens with an empty tree.
            InitializeWizard()
            ' Starts in the cancelled state, so any close before Finish counts as a cancel.
            objReportSelectionInfo.Iscanceled = True
            ' Selects the first format and record type entries; an empty combo box throws here,
            ' and the exception is swallowed.
            FormatComboBox.SelectedIndex = 0
            RecordTypeComboBox.SelectedIndex = 0
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Prepares step 1 and loads the report tree for the current Product. It returns True only when
    ''' Product is set and no exception occurred; the default export path becomes the application
    ''' directory.
    ''' </summary>
    Private Function InitializeWizard() As Boolean
        Dim _targetdirectory As String = String.Empty
        Dim _isInitialized As Boolean = False
        Try

            InitializeComparisonWizard()


            If Not Product Is String.Empty AndAlso Not Product Is Nothing Then
                ProductNameTextBox.Text = Product
                ProductLabel.Text = Product & Space(1) & "Report List"
                ' The combined path is passed on, but GetReportTree reads applicationsettings.xml
                ' from the application directory and does not use its argument.
                _targetdirectory = Path.Combine(My.Application.Info.DirectoryPath, Product)
                GetReportTree(_targetdirectory)

                RecordTypeComboBox.SelectedIndex = 0
                ProductNameTextBox.Focus()
                'Results Path Initlal Value
                ExportPathTextBox.Text = My.Application.Info.DirectoryPath
                _isInitialized = True
            Else
                MessageBox.Show(Me, "Please select a product to compare the reports.", "ARK Analyzer Tool", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If



        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
            Reflection.MethodBase.GetCurrentMethod().Name, _
            Err.Number, ex.Message)
        End Try
        Return _isInitialized
    End Function


    '' Back button click function
    Private Sub BackButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackButton.Click
        Try
            ' Lowered first, then the panel for the new value is brought forward. Data collected
            ' on later steps, such as compared folders, is kept.
            currentStepNumber -= 1
            If Not currentStepNumber = 0 Then
                ' Back to step 2: the reference panel returns with the manual path controls hidden
                ' and sent back, and Enter again triggers Next.
                If currentStepNumber = 2 Then
                    TargetFolderpanel.Visible = False
                    FinishButton.Enabled = False
                    BackButton.Enabled = True
                    NextButton.Enabled = True
                    ChangeReferencePathButton.Enabled = True
                    StepDescriptionLabel.Text = STEP_DESCRIPTION_REFERENCE
                    DescriptionLabel.Text = DESCRIPTION_TEXT_REFERENCE

                    NextButton.Enabled = True
                    ReferenceFolderPanel.Visible = True

                    ReferenceFolderPanel.BringToFront()


                    Ref_Folder_panel_Folderpathbrowserbutton.Visible = False
                    Ref_Folder_panel_Folderpathlabel.Visible = False
                    Ref_Folder_panel_Folderpathlabel.SendToBack()
                    Ref_Folder_panel_Pathextbox.Visible = False
                    Ref_Folder_panel_Pathextbox.SendToBack()
                    Ref_Folder_panel_Folderpathbrowserbutton.Visible = False
                    Ref_Folder_panel_Folderpathbrowserbutton.SendToBack()
                    Me.AcceptButton = NextButton


                ElseIf currentStepNumber = 3 Then
                    StepDescriptionLabel.Text = STEP_DESCRIPTION_TARGET
                    DescriptionLabel.Text = DESCRIPTION_TEXT_TARGET
                    ChangeReferencePathButton.Enabled = False
                    TargetFolderpanel.BringToFront()

                    SummaryPanel.Visible = False
                    TargetFolderpanel.Visible = True
                    BackButton.Enabled = True
                    NextButton.Enabled = True
                    FinishButton.Enabled = False
                    Product = Trim(ProductNameTextBox.Text)

                    Me.AcceptButton = NextButton
                ElseIf currentStepNumber = 1 Then
                    StepDescriptionLabel.Text = "Step 1 of 5: Select the report you want to compare."
                    DescriptionLabel.Text = "This wizard compares the list of reports based upon the  product and report selected. Select a report from Report Name drop-down list and click Next to proceed."

                    ReportSelectionPanel.Visible = True
                    ReportSelectionPanel.BringToFront()

                    BackButton.Enabled = False
                    NextButton.Focus()
                    Me.AcceptButton = NextButton
                ElseIf currentStepNumber = 4 Then
                    StepDescriptionLabel.Text = STEP_DESCRIPTION_OPTIONS
                    DescriptionLabel.Text = DESCRIPTON_TEXT_OPTIONS

                    ResultCumExportPanel.BringToFront()
                    NextButton.Enabled = True
                    FinishButton.Enabled = False


                    Me.AcceptButton = NextButton

                End If
            Else
                ' A counter of 0 shows the step-1 screen without raising the counter.
                StepDescriptionLabel.Text = "Step 1 of 5: Select the report you want to compare."
                DescriptionLabel.Text = "This wizard compares the list of reports based upon the  product and report selected. Select a report from Report Name drop-down list and click Next to proceed."

                ReportSelectionPanel.Visible = True
                ReportSelectionPanel.BringToFront()

                BackButton.Enabled = False
                NextButton.Focus()

                Me.AcceptButton = NextButton
            End If
        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
            Reflection.MethodBase.GetCurrentMethod().Name, _
            Err.Number, ex.Message)
        End Try
    End Sub

    ''Finish button click
    ''Invoke event after finish button click
    Private Sub FinishButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FinishButton.Click
        Try

            ' Cleared first so the Me.Close call below does not trigger the confirmation prompt in
            ' FormClosing.
            objReportSelectionInfo.Iscanceled = False
            ' Hands the chosen reports and folder selections to StartProcess before the form
            ' closes.
            StartProcess(objReportStorageInfo, objReportSelectionInfo)
            Me.Close()
        Catch ex As Exception
        Finally
        End Try

    End Sub


    ''' <summary>
    ''' Progress value. Its setter also updates percentageCompleted as a whole percentage of
    ''' processIndexMax.
    ''' </summary>
    Private Property ProcessIndex() As Double
        Get
            Return _processIndex
        End Get
        Set(ByVal value As Double)
            _processIndex = value
            Try
                ' In range, the ratio is rounded to two decimals before scaling. For example, 2 of
                ' 3 gives Round(0.6667, 2) = 0.67, so the result is 67. Outside the range, or with
                ' a bound of 0 or less, the raw index is converted with CInt, so 150 gives 150.
                If _processIndex >= 0 AndAlso _processIndex <= processIndexMax AndAlso processIndexMax > 0 Then
                    percentageCompleted = Convert.ToInt32(Math.Round(_processIndex / processIndexMax, 2) * 100)
                Else
                    percentageCompleted = CInt(_processIndex)
                End If
            Catch
                ' A CInt overflow on a very large index drops the percentage to 0.
                percentageCompleted = 0
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Opens the comparison results in analyzer windows. The first parameter is not read; the check
    ''' below uses the objReportStorageInfo field, and the second parameter shadows the
    ''' storedComparedResult field and is iterated late-bound.
    ''' </summary>
    Public Sub LoadComparedReportsWindow(ByVal objReportStrorageinfo As ReportStorageInfo, ByVal storedComparedResult As Object)
        Dim reportAnalyzer As AnalyzerWindowfrm
        Try
            ' With more than one selected report, the method only clears reportUnknown and opens
            ' no window.
            If objReportStorageInfo.StoreReport.Count > 1 Then
                reportUnknown.Clear()
            Else
                For Each reportSelInfo As ReportSelectionInfo In storedComparedResult
                    ' Results with an empty or missing reference file are skipped.
                    If Not reportSelInfo.AbsoluteReferenceFile = "" AndAlso Not reportSelInfo.AbsoluteReferenceFile Is Nothing Then
                        reportAnalyzer = New AnalyzerWindowfrm(reportSelInfo)
                        reportAnalyzer.Text = reportSelInfo.AbsoluteReport
                        ' Binds the first table of the compared dataset and hides its first
                        ' column.
                        reportAnalyzer.dgReportData.DataSource = reportSelInfo.ComparedDataset.Tables(0)
                        reportAnalyzer.dgReportData.Columns(0).Visible = False
                        reportAnalyzer.Show()

                    End If
                Next
            End If

        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
Reflection.MethodBase.GetCurrentMethod().Name, _
Err.Number, ex.Message)
        Finally

        End Try
    End Sub


    ''' <summary>
    ''' Resets the enumeration counters and progress before a run. Assigning through ProcessIndex
    ''' also sets percentageCompleted to 0. It returns True on every call.
    ''' </summary>
    Private Function PrepareEnumeration() As Boolean
        Dim enumerationStarted As Boolean = True
        totalFolderCount = 0
        totalFileCount = 0
        innerProcessIndex = 1
        ProcessIndex = 0
        processIndexMax = 100
        percentageCompleted = 0
        Return enumerationStarted
    End Function

    ''Comparison Part
    Private Sub ExportFolderPathButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)


        Dim targetFolderPath As String = String.Empty
        Try


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' After confirmation it clears only the list view; the target list in objReportSelectionInfo
    ''' keeps its entries, unlike ClearAllBtn_Click_1, which clears both.
    ''' </summary>
    Private Sub ClearList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim selectedOption As New DialogResult
        selectedOption = MessageBox.Show(Me, "Are you sure you want to remove the selected folders?" _
                        , "ARK Analyzer Tool", _
                        MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If selectedOption = Windows.Forms.DialogResult.Yes Then
            TargetFileListView.Items.Clear()
        End If

    End Sub

    ''Retrieve the reports with the selected category
    Private Sub GetReportTree(ByVal folderpath As String)

        ' Fills ReportTreeview from the product's table in applicationsettings.xml. The table is
        ' named by Product and must have RootCategory, Category and Report columns; otherwise, or
        ' without the file, the tree stays empty.
        Dim bindset As New DataSet
        Dim categorycolumn As String

        Dim subcategorycolumn As String
        Dim reportcolumn As String
        Try


            If File.Exists(Path.Combine(My.Application.Info.DirectoryPath, "applicationsettings.xml")) Then

                bindset.ReadXml(Path.Combine(My.Application.Info.DirectoryPath, "applicationsettings.xml"))

                If bindset.Tables(Product).Columns.Contains("RootCategory") Then

                    If bindset.Tables(Product).Columns.Contains("Category") Then

                        If bindset.Tables(Product).Columns.Contains("Report") Then
                            ' Reads columns by position rather than by the checked names: index 1
                            ' is the root category, index 2 the category and index 3 the report
                            ' name. For example, a row (x, "Logs", "Daily", "Load") gives root
                            ' "Logs", category "Daily" and report "Load".
                            For Each categories As DataRow In bindset.Tables(Product).Rows
                                categorycolumn = String.Empty
                                subcategorycolumn = String.Empty
                                categorycolumn = categories(2).ToString
                                subcategorycolumn = categories(1).ToString

                                ' Both lists keep distinct names only, so a category is processed
                                ' once even if many rows share it.
                                If Not RootCategorylist.Contains(subcategorycolumn) Then
                                    RootCategorylist.Add(subcategorycolumn)

                                End If
                                If Not Categorylist.Contains(categorycolumn) Then


                                    Categorylist.Add(categorycolumn)
                                End If
                            Next
                            'Reterive subcategory
                            For Each subcategorieslist As String In Categorylist
                                Dim rootparent As String
                                rootparent = String.Empty
                                ' GetRootparent picks the root node under which this category is
                                ' placed.
                                rootparent = GetRootparent(subcategorieslist)
                                ' Root nodes are keyed Product & root, and category nodes Product
                                ' & category; these keys are what the rest of the class uses to
                                ' look nodes up.
                                If Not ReportTreeview.Nodes.ContainsKey(Product & rootparent) Then
                                    ReportTreeview.Nodes.Add(Product & rootparent, rootparent)
                                End If
                                If Not ReportTreeview.Nodes(Product & rootparent).Nodes.ContainsKey(Product & subcategorieslist) Then
                                    ReportTreeview.Nodes(Product & rootparent).Nodes.Add(Product & subcategorieslist, subcategorieslist)
                                End If

                                'Reterive reports


                                For Each drow As DataRow In bindset.Tables(Product).Rows
                                    Dim report_Name As String
                                    Dim categoryname As String
                                    report_Name = String.Empty
                                    reportcolumn = String.Empty
                                    categoryname = String.Empty
                                    reportcolumn = drow(1).ToString
                                    categoryname = drow(2).ToString
                                    ' Adds every row whose category matches as a report node. All
                                    ' report nodes in one category share the key Product & root &
                                    ' category, so they are reached by walking Nodes rather than
                                    ' by key.
                                    If subcategorieslist = categoryname Then
                                        report_Name = drow(3).ToString
                                        ReportTreeview.Nodes(Product & rootparent).Nodes(Product & subcategorieslist).Nodes.Add(Product & rootparent & subcategorieslist, report_Name)
                                    End If

                                Next


                            Next

                        End If
                    End If
                End If


            End If

        Catch ex As Exception
            ' Marks the load as failed for Setcondition; nodes added before the exception remain
            ' in the tree.
            loadflag = False
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
Reflection.MethodBase.GetCurrentMethod().Name, _
Err.Number, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Lists the files of ReferenceFolder(0) and matches them against each chosen report.
    ''' Directory.Exists tests the argument, but the files listed come from ReferenceFolder(0). It
    ''' returns True if any report matched, puts unmatched names in reportUnknown and adds matched
    ''' names to Referencefile. A missing directory returns False without clearing reportUnknown.
    ''' </summary>
    Public Function GetReferenceFile(Optional ByVal absolutePath As String = Nothing) As Boolean
        Dim isFileFound As Boolean = False
        Dim bIsFileFound As Boolean = False
        Try


            If Directory.Exists(absolutePath) Then
                reportUnknown.Clear()
                'Reference Report
                isFileFound = False
                For Each reportstorageReport As String In objReportStorageInfo.StoreReport
                    For Each filePath As String In Directory.GetFiles(objReportStorageInfo.ReferenceFolder(0).ToString())
                        Dim _filename As String = filePath
                        _filename = Path.GetFileName(_filename)
                        ' Normalises each file name before comparing: an en dash becomes a hyphen,
                        ' and so on below.
                        If Not _filename Is Nothing AndAlso _filename.Contains("–") Then
                            _filename = _filename.Replace("–", "-")
                        End If
                        ' For this product code the name is cut at the first "[" before the
                        ' extension is removed. For example, "Daily-Load[3].csv" gives
                        ' "Daily-Load", while for other products it gives "Daily-Load[3]".
                        If Product = "ARKSP" Then
                            ' deviation IO reports has to be treated differently
                            Dim deviationTest As String() = _filename.Split("[")
                            _filename = deviationTest(0)
                        End If

                        If _filename.Contains(".csv") Then
                            _filename = _filename.Replace(".csv", "")
                        End If

                        If _filename.Contains(".CSV") Then
                            _filename = _filename.Replace(".CSV", "")
                        End If

                        ' String.Equals here is ordinal and case-sensitive, so "daily" does not
                        ' match a report named "Daily", unlike the lowercased comparisons in the
                        ' target checks.
                        If (String.Equals(reportstorageReport, _filename)) Then
                            objReportStorageInfo.Referencefile.Add(_filename)
                            isFileFound = True
                            bIsFileFound = True
                        End If
                    Next

                    ' A report with no matching file is recorded once in reportUnknown;
                    ' isFileFound is reset for the next report.
                    If Not isFileFound Then
                        If Not reportUnknown.Contains(reportstorageReport) Then
                            reportUnknown.Add(reportstorageReport)
                        End If
                    End If
                    isFileFound = False
                Next

            End If
            Return bIsFileFound
        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
Reflection.MethodBase.GetCurrentMethod().Name, _
Err.Number, ex.Message)
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Checks the chosen reports against the first compared folder only, comparing lowercased names
    ''' without regard to case. It returns True if any report matched.
    ''' </summary>
    Public Function ValidateTargetFolder(ByVal absolutePath As ReportSelectionInfo) As Boolean
        Dim isFileFound As Boolean = False
        Dim bIsFileFound As Boolean = False
        Dim TargetFileName As String = Nothing
        Try
            'Reference Report
            isFileFound = False
            For Each reportName As String In objReportStorageInfo.StoreReport
                TargetFileName = Nothing
                isFileFound = False
                If absolutePath.GetTargetFolder().Count > 0 Then
                    For Each filePath As String In Directory.GetFiles(absolutePath.GetTargetFolder(0).ToString())
                        TargetFileName = filePath
                        ' The name is lowercased first, so removing ".csv" also covers ".CSV".
                        TargetFileName = Path.GetFileName(TargetFileName).ToLower
                        If Not TargetFileName Is Nothing AndAlso TargetFileName.Contains("–") Then
                            TargetFileName = TargetFileName.Replace("–", "-")
                        End If
                        If Product = "ARKSP" Then
                            ' deviation IO reports has to be treated differently
                            Dim deviationTest As String() = TargetFileName.Split("[")
                            TargetFileName = deviationTest(0)
                        End If
                        If TargetFileName.Contains(".csv") Then

                            TargetFileName = TargetFileName.Replace(".csv", "")
                        End If

                        If LCase(reportName) = LCase(TargetFileName) Then
                            isFileFound = True
                            bIsFileFound = True
                            Exit For
                        End If
                    Next

                    ' A missing report is recorded only when the folder had files. TargetFileName
                    ' then holds the last file's name; in an empty folder it stays Nothing and
                    ' nothing is added.
                    If Not isFileFound AndAlso Not TargetFileName Is Nothing AndAlso TargetFileName <> "" Then
                        If Not reportUnknown.Contains(reportName) Then
                            reportUnknown.Add(reportName)
                        End If
                    Else

                    End If
                End If
            Next

            Return bIsFileFound
        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
Reflection.MethodBase.GetCurrentMethod().Name, _
Err.Number, ex.Message)
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Returns False when any compared folder path equals the reference folder path exactly. The
    ''' comparison is ordinal, so "D:\Run" and "d:\run" count as different.
    ''' </summary>
    Private Function FolderValidation() As Boolean
        Dim Valid As String = String.Empty
        Dim result As Boolean
        Valid = String.Empty
        result = True
        For Each _referencepath As String In objReportStorageInfo.ReferenceFolder
            For Each _Targetpath As String In objReportSelectionInfo.GetTargetFolder()
                If String.Equals(_referencepath, _Targetpath) Then
                    result = False
                End If
            Next
        Next
        Return result
    End Function

    'TreeStructure-filter to differentiate the main nodes
    Private Function isSytemHolders() As Boolean
        ' Returns True only when no target entry equals "My Computer" or "Entire Network";
        ' matching entries are left in Systemholders for the caller to list.
        Dim isSystemholder As Boolean = False
        Systemholders.Clear()
        Try
            For Each targetfolderpath As String In objReportSelectionInfo.GetTargetFolder()
                If String.Equals(targetfolderpath, "My Computer") Then
                    Systemholders.Add("My Computer")
                    isSystemholder = False
                End If
                If String.Equals(targetfolderpath, "Entire Network") Then
                    Systemholders.Add("Entire Network")
                    isSystemholder = False
                End If
            Next
            If Systemholders.Count = 0 Then
                isSystemholder = True
            End If
        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
            Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try
        Return isSystemholder
    End Function
    'Collecting uncommoncollection folders

    Private Function Samp_uncommonfolders(ByVal ByValabsolutePath As ReportSelectionInfo) As Boolean
        Dim iscommon As Boolean
        Dim basefolder As String = String.Empty
        Dim Inner_folder As Boolean = False
        Dim countfolder As Long = 0
        commonreports.Clear()
        Toremovefolder.Clear()
        reportUnknown.Clear()
        Try
            'First construct the reference

            For Each report_Name As String In objReportStorageInfo.StoreReport
                ' A report is common only when FilterFolderReports finds its .csv in every
                ' compared folder.
                iscommon = FilterFolderReports(report_Name)
                If iscommon Then
                    If Not commonreports.Contains(report_Name) Then
                        commonreports.Add(report_Name)
                    End If
                End If
            Next
            'Collecting Report data
            For Each rNAME As String In objReportStorageInfo.StoreReport
                If commonreports.Contains(rNAME) Then

                Else
                    If Not reportUnknown.Contains(rNAME) Then
                        reportUnknown.Add(rNAME)
                    End If
                End If
            Next
            If reportUnknown.Count > 0 Then
                For Each report_Name As String In reportUnknown


                    For Each Com_Reportname As String In commonreports
                        If String.Equals(report_Name, Com_Reportname) Then
                            If commonreports.Contains(report_Name) Then
                                commonreports.Remove(report_Name)

                            End If
                        End If
                    Next
                Next


            End If
            ' With nothing common, every compared folder is marked for removal, so the caller's
            ' dialog lists them all.
            If commonreports.Count = 0 Then
                For Each folderpath As String In objReportSelectionInfo.GetTargetFolder()
                    If Not Toremovefolder.Contains(folderpath) Then
                        Toremovefolder.Add(folderpath)
                    End If
                Next
            End If
            If commonreports.Count > 0 Then
                For Each tfolder As String In objReportSelectionInfo.GetTargetFolder()
                    For Each report As String In commonreports

                        ' Counts how many common reports this folder holds, using filterfolder's
                        ' case-sensitive .csv match. A folder holding fewer than all of them is
                        ' marked for removal.
                        Inner_folder = filterfolder(report, tfolder)
                        If Inner_folder Then
                            countfolder += 1

                        End If
                    Next
                    If Not countfolder = commonreports.Count Then
                        If Not Toremovefolder.Contains(tfolder) Then

                            Toremovefolder.Add(tfolder)
                        End If

                    End If
                    ' Assigning Nothing to a Long sets it to 0, which resets the count for the
                    ' next folder.
                    countfolder = Nothing
                Next
            End If

            ' True only with at least one common report and no folder marked. An exception returns
            ' False through the handler below.
            If commonreports.Count > 0 And Toremovefolder.Count = 0 Then
                iscommon = True
            Else
                iscommon = False
            End If

            Return iscommon
        Catch ex As Exception

            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
        Reflection.MethodBase.GetCurrentMethod().Name, _
        Err.Number, ex.Message)
        Finally

        End Try


    End Function
    'collecting report reports folder
    Private Function filterfolder(ByVal report As String, ByVal folderpath As String) As Boolean
        Dim isSameFilename As Boolean = False
        Dim resultFilter As Boolean = False
        Try
            For Each filepath As String In Directory.GetFiles(folderpath)
                Dim FileName As String = filepath

                FileName = IO.Path.GetFileName(FileName)
                If Not FileName Is Nothing AndAlso FileName.Contains("–") Then
                    FileName = FileName.Replace("–", "-")
                End If
                If Product = "ARKSP" Then
                    ' deviation IO reports has to be treated differently
                    Dim deviationTest As String() = FileName.Split("[")
                    FileName = deviationTest(0)
                End If
                If FileName.Contains(".csv") Then
                    isSameFilename = True
                    FileName = FileName.Replace(".csv", "")
                End If

                If FileName.Contains(".CSV") Then
                    isSameFilename = True
                    FileName = FileName.Replace(".CSV", "")
                End If

                ' isSameFilename is reset per file so a previous .csv file does not let a non-.csv
                ' file through.
                If isSameFilename Then
                    isSameFilename = False
                    If String.Equals(IO.Path.GetFileName(FileName), report) Then
                        resultFilter = True

                        Exit For

                    End If
                End If
            Next
            Return resultFilter

        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
        Reflection.MethodBase.GetCurrentMethod().Name, _
        Err.Number, ex.Message)
        Finally

        End Try
    End Function

    ''Filter report
    Public Function FilterFolderReports(ByVal Report As String) As Boolean
        Dim CommonFolder As Boolean = False
        Dim result As String = String.Empty
        Dim isSameFilename As Boolean = False
        Dim ReportsCount As Long = 0
        Try
            For Each FolderPath As String In objReportSelectionInfo.GetTargetFolder()
                For Each filepath As String In Directory.GetFiles(FolderPath)
                    Dim FileName As String = filepath

                    FileName = IO.Path.GetFileName(FileName)
                    If Not FileName Is Nothing AndAlso FileName.Contains("–") Then
                        FileName = FileName.Replace("–", "-")
                    End If
                    If Product = "ARKSP" Then
                        ' deviation IO reports has to be treated differently
                        Dim deviationTest As String() = FileName.Split("[")
                        FileName = deviationTest(0)
                    End If
                    If FileName.Contains(".csv") Then
                        isSameFilename = True
                        FileName = FileName.Replace(".csv", "")
                    End If
                    If FileName.Contains(".CSV") Then
                        isSameFilename = True
                        FileName = FileName.Replace(".CSV", "")
                    End If

                    If isSameFilename Then
                        isSameFilename = False
                        If String.Equals(IO.Path.GetFileName(FileName), Report) Then
                            result &= ""
                            ReportsCount += 1

                            ' Leaves only the file loop, so each folder adds at most 1 to the
                            ' count.
                            Exit For

                        End If
                    End If
                Next
            Next
            If ReportsCount = objReportSelectionInfo.GetTargetFolder().Count Then
                CommonFolder = True
            Else
                CommonFolder = False
            End If

            Return CommonFolder
        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
             Reflection.MethodBase.GetCurrentMethod().Name, _
             Err.Number, ex.Message)
        Finally

        End Try

    End Function
    ''REport filter
    Private Function SampleTestValidateTargetFolder(ByVal absolutePath As ReportSelectionInfo) As Boolean
        Dim isFileFound As Boolean = False
        Dim bIsFileFound As Boolean = False
        Dim result As String = String.Empty
        Dim countfile As Long = 0
        Dim validfolderpath As Boolean = False
        Dim TargetFileName As String = Nothing
        folderUnknown.Clear()
        reportUnknown.Clear()
        Try
            'Reference Report
            For Each Folderpath As String In absolutePath.GetTargetFolder
                countfile = 0
                validfolderpath = False
                For Each reportName As String In objReportStorageInfo.StoreReport
                    TargetFileName = Nothing
                    validfolderpath = False
                    If absolutePath.GetTargetFolder().Count > 0 Then
                        ' A missing folder throws here; the handler logs it and the function
                        ' returns False with the lists partly filled.
                        For Each filePath As String In Directory.GetFiles(Folderpath)
                            TargetFileName = filePath
                            TargetFileName = Path.GetFileName(TargetFileName).ToLower
                            If Not TargetFileName Is Nothing AndAlso TargetFileName.Contains("–") Then
                                TargetFileName = TargetFileName.Replace("–", "-")
                            End If
                            If Product = "ARKSP" Then
                                ' deviation IO reports has to be treated differently
                                Dim deviationTest As String() = TargetFileName.Split("[")
                                TargetFileName = deviationTest(0)
                            End If
                            If TargetFileName.Contains(".csv") Then

                                TargetFileName = TargetFileName.Replace(".csv", "")
                            End If

                            If LCase(reportName) = LCase(TargetFileName) Then
                                countfile += 1
                                validfolderpath = True
                                isFileFound = True
                                bIsFileFound = True
                                Exit For
                            End If
                        Next

                        If Not validfolderpath AndAlso Not TargetFileName Is Nothing AndAlso TargetFileName <> "" Then
                            If Not reportUnknown.Contains(reportName) Then
                                reportUnknown.Add(reportName)
                            End If
                        Else

                        End If
                    End If
                Next
                ' A folder with no files, or no matching file, has countfile 0 and is listed for
                ' removal.
                If countfile <= 0 Then
                    If Not folderUnknown.Contains(Folderpath) Then
                        folderUnknown.Add(Folderpath)
                    End If
                End If
                If countfile > 0 Then
                    result &= ""
                Else
                    result &= "Error"
                End If

            Next

            ' result stays empty only when no folder appended "Error".
            If result.Length = 0 Then
                bIsFileFound = True
            Else
                bIsFileFound = False
            End If
            Return bIsFileFound
        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
        Reflection.MethodBase.GetCurrentMethod().Name, _
        Err.Number, ex.Message)
        Finally

        End Try
    End Function

    Private Function isValidReportFolder(ByVal selectedDirectoryFolder As String) As Boolean
        '' checks whether the folder has proper report file
        Dim Fileinfo As String = String.Empty
        Dim FileName As String = String.Empty
        Try
            isValidReportFolder = False
            For Each filePath As String In Directory.GetFiles(selectedDirectoryFolder)
                FileName = filePath
                Fileinfo = Path.GetFileName(FileName).ToLower
                If Fileinfo.Contains(".csv") Then

                    Fileinfo = Fileinfo.Replace(".csv", "")
                End If

            Next

        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
Reflection.MethodBase.GetCurrentMethod().Name, _
Err.Number, ex.Message)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Refills TargetFileListView from the given selection, one item per folder showing its name
    ''' and parent; a drive root shows its full path as the name. The return value isAvailable is
    ''' not assigned, so the function returns False. If the argument is Nothing or an exception
    ''' occurs, both the list view and the field's target list are cleared.
    ''' </summary>
    Public Function GetTargetFolders(Optional ByVal absolutePath As ReportSelectionInfo = Nothing) As Boolean
        Dim isAvailable As Boolean = False
        Dim displayName As String = String.Empty
        Dim modifiedDate As New Date

        Try
            TargetFileListView.Items.Clear()

            For Each _folderLocation As String In absolutePath.GetTargetFolder()
                Dim _listViewItem As New ListViewItem

                displayName = Path.GetFileName(_folderLocation)
                If displayName = "" Then
                    displayName = _folderLocation
                End If
                _listViewItem.Text = displayName
                _listViewItem.SubItems.Add(IO.Path.GetDirectoryName(_folderLocation))

                If Not TargetFileListView.Items.Contains(_listViewItem) Then

                    TargetFileListView.Items.Add(_listViewItem)
                End If
            Next


        Catch ex As Exception
            TargetFileListView.Items.Clear()
            objReportSelectionInfo.GetTargetFolder().Clear()
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
Reflection.MethodBase.GetCurrentMethod().Name, _
Err.Number, ex.Message)

        End Try

        Return isAvailable
    End Function

    ''' <summary>
    ''' Accepts a local path with a drive colon followed by a backslash, or a UNC path. For example,
    ''' "C:\Data" is True, "C:" is False, "C:/Data" is False and "\\server\share" is True.
    ''' </summary>
    Private Function IsValidFolder(ByVal localPath As String) As Boolean
        Dim isValid As Boolean = False
        If localPath.Contains(":") AndAlso Not localPath.Contains("\\") AndAlso Not localPath.Contains("/") Then

            If localPath.Contains(":\") AndAlso localPath.Length > 2 Then

                isValid = True

            End If

        ElseIf localPath.StartsWith("\\") Then

            ' For a UNC path the leading two backslashes are removed, and the rest must not start
            ' with another backslash or contain a forward slash or a double backslash. For
            ' example, "\\\x" becomes "\x" and is rejected.
            localPath = localPath.Substring(2)

            If Not localPath.Contains("/") AndAlso Not localPath.Contains("\\") AndAlso Not localPath.StartsWith("\") Then

                isValid = True

            End If

        End If
        Return isValid
    End Function

    ''' <summary>
    ''' setValid is overwritten for each character, so the character examined last decides the
    ''' result. In VB And binds tighter than Or, so the test covers punctuation ranges 33 to 47, 58
    ''' to 64, 91 to 94 and 96. For example, "abc" gives True and "ab#" gives False. An empty string
    ''' gives False, and Nothing throws, is logged and returns False.
    ''' </summary>
    Private Function IsValidUserInputPath(ByVal userinputPath As String) As Boolean
        Dim setValid As Boolean
        Dim isvalidPath As Boolean
        Try
            setValid = False
            Dim _character As Char
            For Each _character In userinputPath
                If Asc(_character) >= 33 And Asc(_character) <= 47 Or Asc(_character) >= 58 And Asc(_character) <= 64 Or Asc(_character) >= 91 And Asc(_character) <= 94 Or Asc(_character) = 96 Or Asc(_character) <= 123 And Asc(_character) >= 126 Then
                    setValid = False
                Else
                    setValid = True
                End If
            Next
            isvalidPath = setValid
            Return isvalidPath
        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
                    Reflection.MethodBase.GetCurrentMethod().Name, _
                    Err.Number, ex.Message)
        End Try
    End Function

    Private Sub ReportFolderListCheckedListBox_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
        Catch ex As Exception
        End Try
    End Sub
    Friend Sub CollectSelectedTreeViewFolders(ByVal objReportSelectionInfo As ReportSelectionInfo)
        Try
            ' Passes the selection's reference file back into itself through SetReferenceFile; the
            ' parameter shadows the field of the same name.
            objReportSelectionInfo.SetReferenceFile(objReportSelectionInfo.GetReferenceFile())
        Catch ex As Exception

        End Try
    End Sub


    ''change reference button click
    ''Add Reference path

    Private Sub ChangeReferencePathButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeReferencePathButton.Click


        ' Lets the user choose the reference folder. It shows the wait cursor, restored to the
        ' arrow in Finally.
        Dim objBrowserdialog As New BrowserDialog
        Dim selectedPath As String = String.Empty
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor


        Try



            ' Copies the current compared folders into the dialog's own selection object, so the
            ' dialog starts with the same target list.
            If Not objReportSelectionInfo Is Nothing AndAlso objReportSelectionInfo.GetTargetFolder().Count > 0 Then
                For Each _folderLocation As String In objReportSelectionInfo.GetTargetFolder()
                    If Not objBrowserdialog.ReportSelectionInfo.GetTargetFolder().Contains(_folderLocation) Then
                        objBrowserdialog.ReportSelectionInfo.GetTargetFolder().Add(_folderLocation)
                    End If
                Next
            End If

            ' With no reference listed, a fresh reference dialog opens. Otherwise the tree opens
            ' expanded at the current reference folder.
            If ReferenceFolderListView.Items.Count = 0 Then
                objBrowserdialog._referenceFolderList.Clear()
                objBrowserdialog.ReferenceBrowserDialog = True
                objBrowserdialog.ShowDialog(Me)

            Else
                objBrowserdialog.DoTreeViewEnumeration = True
                objBrowserdialog.BrowseForFolderInfo = False
                objBrowserdialog.ExpandTreeView(objReportStorageInfo.ReferenceFolder(0).ToString(), Nothing)
            End If
            If objBrowserdialog.IsOkBtnClicked Then
                ReferenceFolderListView.Items.Clear()
                ' As in GetWizardForTargetFolders, each listed folder replaces ReferenceFolder, so
                ' the last one in the dialog's list becomes the reference.
                For Each _referenceFolder As String In objBrowserdialog._referenceFolderList
                    Dim _referencefoldername As String = IO.Path.GetFileName(_referenceFolder)
                    If _referencefoldername = "" Then
                        _referencefoldername = _referenceFolder
                    End If
                    Dim _referenceListItem As New ListViewItem
                    _referenceListItem.Text = _referencefoldername
                    _referenceListItem.SubItems.Add(IO.Path.GetDirectoryName(_referenceFolder))
                    ReferenceFolderListView.Items.Add(_referenceListItem)
                    objReportStorageInfo.ReferenceFolder.Clear()
                    objReportStorageInfo.ReferenceFolder.Add(_referenceFolder)
                Next
            End If

        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
Reflection.MethodBase.GetCurrentMethod().Name, _
Err.Number, ex.Message)
        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Arrow
        End Try

    End Sub


    ''Add Reference path
    Private Function AddReferenceFolders(ByVal selectedreportPath As String) As Boolean
        ' Returns True only when the path is valid and exists but GetReferenceFile finds none of
        ' the chosen reports in the reference folder. An invalid or missing path shows a message
        ' and returns False; the path is stored in absoluteReferenceReportPath either way once it
        ' passes the check.
        Dim isReportFound As Boolean = False
        Try
            'Reference Folder
            If IsValidFolder(selectedreportPath) AndAlso Directory.Exists(selectedreportPath) Then
                absoluteReferenceReportPath = selectedreportPath

                If Not GetReferenceFile(selectedreportPath) Then
                    isReportFound = True

                End If

            Else
                MessageBox.Show("Enter a valid reference folder path", "ARK Analyzer Tool", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            End If
            Return isReportFound
        Catch ex As Exception

            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
Reflection.MethodBase.GetCurrentMethod().Name, _
Err.Number, ex.Message)
        End Try
    End Function

    Private Sub GetSelectedChildNodes()
        Try
            ' Rebuilds the list of checked report names on each call; only third-level nodes
            ' (report nodes) are read.
            Reportselcted.Clear()
            Dim isChecked As Boolean = False
            For Each ct As String In RootCategorylist
                ' sub_category is not read, so each root subtree is walked once per category;
                ' Contains keeps one entry per report name.
                For Each sub_category As String In Categorylist

                    ' A root key missing from the tree gives Nothing here; the resulting exception
                    ' is logged and the list keeps the names gathered so far.
                    For Each node As TreeNode In ReportTreeview.Nodes(Product + ct).Nodes
                        For Each _treeview_node As TreeNode In node.Nodes
                            If _treeview_node.Checked Then
                                If Not Reportselcted.Contains(_treeview_node.Text) Then
                                    Reportselcted.Add(_treeview_node.Text)
                                End If
                            End If
                        Next
                    Next

                Next

            Next


        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
Reflection.MethodBase.GetCurrentMethod().Name, _
Err.Number, ex.Message)

        End Try
    End Sub


    ''Change Target folder
    Private Sub GetExpandedBrowserdialog()
        Try
            ' Opens the browser dialog at the reference folder for compared folders. A local
            ' selection object shadows the field and receives the dialog's result.
            Dim selectedDirectoryPath As String = String.Empty
            Dim objBrowserdialog As New BrowserDialog
            Dim objReportSelectionInfo As New ReportSelectionInfo
            Try
                objBrowserdialog.BrowseForFolderInfo = True
                objBrowserdialog.DoTreeViewEnumeration = True
                objReportSelectionInfo = objBrowserdialog.ExpandTreeView(objReportStorageInfo.ReferenceFolder(0).ToString(), Nothing)
                For Each TargetFolderPath As String In objReportSelectionInfo.GetTargetFolder()
                    If Not objReportSelectionInfo.GetTargetFolder.Contains(TargetFolderPath) Then
                        Me.objReportSelectionInfo.GetTargetFolder.Add(TargetFolderPath)
                    End If
                Next



                ' On OK the list view is refilled from the dialog's returned selection.
                If objBrowserdialog.IsOkBtnClicked Then
                    GetTargetFolders(objReportSelectionInfo)
                End If

                ' Delete and Clear All are enabled only while the list view has items.
                If TargetFileListView.Items.Count > 0 Then

                    DeleteBtn.Enabled = True
                    ClearAllBtn.Enabled = True

                Else

                    DeleteBtn.Enabled = False
                    ClearAllBtn.Enabled = False

                End If

            Catch ex As Exception
                Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
Reflection.MethodBase.GetCurrentMethod().Name, _
Err.Number, ex.Message)
            End Try


        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
Reflection.MethodBase.GetCurrentMethod().Name, _
Err.Number, ex.Message)
        End Try
    End Sub

    Private Sub ChangeTargetPathButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeTargetPathButton.Click
        ' Opens the browser dialog at the reference folder and passes the current selection, so
        ' folders already chosen are known to the dialog.
        Dim selectedDirectoryPath As String = String.Empty
        Dim objBrowserdialog As New BrowserDialog
        Dim objReportSelectionInfo As New ReportSelectionInfo
        Try
            objBrowserdialog.BrowseForFolderInfo = True
            objReportSelectionInfo = objBrowserdialog.ExpandTreeView(objReportStorageInfo.ReferenceFolder(0).ToString(), Me.objReportSelectionInfo)
            ' On OK the list view shows the returned selection, and any returned paths not yet in
            ' the field's target list are added to it, so paths are only added here, never
            ' removed.
            If objBrowserdialog.IsOkBtnClicked Then
                GetTargetFolders(objReportSelectionInfo)


                For Each TargetFolderPath As String In objReportSelectionInfo.GetTargetFolder()
                    If Not Me.objReportSelectionInfo.GetTargetFolder.Contains(TargetFolderPath) Then
                        Me.objReportSelectionInfo.GetTargetFolder.Add(TargetFolderPath)
                    End If
                Next

            End If


            ' Enables Delete and Clear All only when compared folders are listed.
            If TargetFileListView.Items.Count > 0 Then
                DeleteBtn.Enabled = True
                ClearAllBtn.Enabled = True
            Else
                DeleteBtn.Enabled = False
                ClearAllBtn.Enabled = False
            End If


        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
Reflection.MethodBase.GetCurrentMethod().Name, _
Err.Number, ex.Message)
        End Try
    End Sub

    Private Sub TargetFolderPathTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            Dim localPath As String = String.Empty


            ' Reacts only to Enter. Since localPath is empty when tested, the validity check gives
            ' False and the message is shown.
            If e.KeyCode = Keys.Enter Then
                '''ADDING FUNCTIONALITY TO INVOKE ADD FOLDER LIST CODE IF ENTER IS HIT

                If IsValidFolder(localPath) AndAlso Directory.Exists(localPath) Then
                    TargetFileListView.Items.Clear()
                Else
                    MessageBox.Show(Me, "Enter a valid reference folder path", "ARK Analyzer Tool", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If

            End If

        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
                    Reflection.MethodBase.GetCurrentMethod().Name, _
                    Err.Number, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' IProcessingDialog access to the selection object. DirectCast throws InvalidCastException for
    ''' any value that is not a ReportSelectionInfo; Nothing is accepted.
    ''' </summary>
    Public Property ReportSelectionInfoObject() As Object Implements IProcessingDialog.ReportSelectionInfoObject
        Get
            Return objReportSelectionInfo
        End Get
        Set(ByVal value As Object)
            objReportSelectionInfo = DirectCast(value, ReportSelectionInfo)
        End Set
    End Property

    ''' <summary>
    ''' Reports loadflag. Any assigned value stores False.
    ''' </summary>
    Public Property Setcondition() As Boolean Implements IProcessingDialog.Setcondition
        Get
            Return loadflag
        End Get
        Set(ByVal value As Boolean)
            loadflag = False
        End Set
    End Property

    Private Function GetTargetFolderList(ByVal absolutepath As ReportSelectionInfo) As Boolean
        Try
            Dim count As Long = 0
            Dim isReportSelected As Boolean
            For Each targetfolderpath As String In absolutepath.GetTargetFolder

                For Each filepath As String In Directory.GetFiles(targetfolderpath)

                    If Path.GetExtension(filepath).ToLower = ".csv" Then

                        filepath = Path.GetFileName(filepath).ToLower

                        If LCase(filepath.EndsWith(".csv")) Then

                            filepath = filepath.Replace(".csv", "")

                        End If

                    End If

                    For Each _storedreportname As String In objReportStorageInfo.StoreReport
                        If Path.GetFileName(filepath) = _storedreportname.ToLower Then

                            isReportSelected = True
                        End If
                    Next
                Next


            Next

        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
Reflection.MethodBase.GetCurrentMethod().Name, _
Err.Number, ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Returns the full path of a reference file whose lowercased, normalised name equals the
    ''' report, ignoring case, or an empty string when none matches. The "[" cut for that product
    ''' applies only to .csv names. Exit For leaves only the file loop, so a match in a later
    ''' reference folder replaces an earlier one.
    ''' </summary>
    Private Function DeclareReferenceFile(ByVal reportName As String) As String
        Dim ReferenceFile As String = String.Empty
        Dim selectedFilePath As String = String.Empty
        Try
            For Each targetfolderpath As String In objReportStorageInfo.ReferenceFolder
                For Each filePath As String In Directory.GetFiles(targetfolderpath)
                    Dim _FileName As String = filePath
                    _FileName = Path.GetFileName(_FileName).ToLower
                    If Not _FileName Is Nothing AndAlso _FileName.Contains("–") Then
                        _FileName = _FileName.Replace("–", "-")
                    End If
                    If _FileName.Contains(".csv") Then

                        _FileName = _FileName.Replace(".csv", "")
                        If Product = "ARKSP" Then
                            ' deviation IO reports has to be treated differently
                            Dim deviationTest As String() = _FileName.Split("[")
                            _FileName = deviationTest(0)
                        End If
                    End If
                    If LCase(reportName) = LCase(_FileName) Then
                        ReferenceFile = filePath

                        Exit For

                    End If

                Next
            Next
        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
Reflection.MethodBase.GetCurrentMethod().Name, _
Err.Number, ex.Message)
        End Try
        Return ReferenceFile
    End Function

    ''' <summary>
    ''' Looks for the report in the first compared folder only, returning the full path of the
    ''' matching file. Each non-matching file sets TargetFile to Nothing, so the result is Nothing
    ''' when nothing matched and an empty string only when the folder has no files. A missing folder
    ''' or empty target list is logged, with the last value returned.
    ''' </summary>
    Private Function DeclareTargetFile(ByVal ReportName As String) As String

        Dim TargetFile As String = String.Empty
        Dim TargetFolder As String = String.Empty
        Dim TargetFileName As String = String.Empty
        Try
            TargetFolder = objReportSelectionInfo.GetTargetFolder()(0).ToString()
            For Each filePath As String In Directory.GetFiles(TargetFolder)
                TargetFileName = Path.GetFileName(filePath).ToLower

                If Not TargetFileName Is Nothing AndAlso TargetFileName.Contains("–") Then
                    TargetFileName = TargetFileName.Replace("–", "-")
                End If
                If TargetFileName.Contains(".csv") Then
                    TargetFileName = TargetFileName.Replace(".csv", "")
                    If Product = "ARKSP" Then
                        ' deviation IO reports has to be treated differently
                        Dim deviationTest As String() = TargetFileName.Split("[")
                        TargetFileName = Nothing
                        TargetFileName = deviationTest(0)
                    End If
                End If
                If LCase(ReportName) = LCase(TargetFileName) Then
                    TargetFile = filePath

                    Exit For
                Else
                    TargetFile = Nothing

                End If
            Next


        Catch ex As Exception

            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
Reflection.MethodBase.GetCurrentMethod().Name, _
  Err.Number, ex.Message)
        End Try
        Return TargetFile
    End Function

    Private Sub DeleteBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteBtn.Click
        Try
            If TargetFileListView.SelectedItems.Count > 0 Then
                Dim index As Integer
                Dim listItem As ListViewItem
                ' Removes each selected item from the list view and its rebuilt path from the
                ' target list; the bare name is also removed, which covers drive-root entries
                ' whose parent column is empty.
                For Each listItem In TargetFileListView.SelectedItems
                    index = listItem.Index
                    If objReportSelectionInfo.GetTargetFolder.Contains(listItem.SubItems(1).Text & IO.Path.DirectorySeparatorChar & listItem.Text) Then
                        objReportSelectionInfo.GetTargetFolder.Remove(listItem.SubItems(1).Text & IO.Path.DirectorySeparatorChar & listItem.Text)
                        objReportSelectionInfo.GetTargetFolder.Remove(listItem.Text)
                    End If
                    TargetFileListView.Items.Remove(listItem)
                Next
                ' Reselects a neighbour of the last removed item. For example, removing item 4 of
                ' 5 leaves 4 items, so index 3 is selected. Removing the only item gives -1, and
                ' nothing is selected.
                If index = TargetFileListView.Items.Count Then index -= 1
                If index >= 0 Then TargetFileListView.Items(index).Selected = True

                ' With the list empty, Delete and Clear All are disabled until folders are added
                ' again.
                If TargetFileListView.Items.Count = 0 Then
                    DeleteBtn.Enabled = False
                    ClearAllBtn.Enabled = False
                End If
            Else
                MessageBox.Show(Me, "Select a compared folder to remove from the list.", "ARK Analyzer Tool", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
Reflection.MethodBase.GetCurrentMethod().Name, _
Err.Number, ex.Message)
        End Try
    End Sub

    Private Sub ClearAllBtn_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearAllBtn.Click
        Try
            Dim selectedOption As New DialogResult
            selectedOption = MessageBox.Show(Me, "Do you want to clear all the folders?" _
                            , "ARK Analyzer Tool", _
                            MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            ' After confirmation it clears both the list view and the target list, so step 4
            ' starts with no compared folders.
            If selectedOption = Windows.Forms.DialogResult.Yes Then
                TargetFileListView.Items.Clear()
                objReportSelectionInfo.GetTargetFolder.Clear()
                DeleteBtn.Enabled = False
                ClearAllBtn.Enabled = False
            End If

        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
Reflection.MethodBase.GetCurrentMethod().Name, _
Err.Number, ex.Message)
        End Try
    End Sub

    ''Result Page

    Private Sub ReportsCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub ExportRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportRadioButton.CheckedChanged
        Try
            ' Export path, format, browse and per-folder export controls are usable only while the
            ' export option is checked.
            If ExportRadioButton.Checked Then
                ExportPathLabel.Enabled = True
                ExportPathTextBox.Enabled = True
                FormatLabel.Enabled = True
                FormatComboBox.Enabled = True
                BrowseButton.Enabled = True
                ExportEachFolderCheckBox.Enabled = True

            Else
                ExportPathLabel.Enabled = False
                ExportPathTextBox.Enabled = False
                FormatLabel.Enabled = False
                FormatComboBox.Enabled = False
                BrowseButton.Enabled = False
                ExportEachFolderCheckBox.Enabled = False
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub BrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseButton.Click
        Try
            ' A cancelled dialog leaves SelectedPath empty, so the export path text is kept.
            Dim result As New FolderBrowserDialog
            result.ShowDialog()
            If Not result.SelectedPath Is Nothing AndAlso result.SelectedPath <> "" Then
                ExportPathTextBox.Text = result.SelectedPath
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub FormatComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FormatComboBox.SelectedIndexChanged
        Try

            If Not FormatComboBox.SelectedItem Is Nothing Then
                If FormatComboBox.SelectedItem.ToString() = "MDB" Then


                Else


                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub StatusGroupBox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatusGroupBox.Enter

    End Sub
    ''' <summary>
    ''' Status updater created with the flag True; its events can be handled in this form through
    ''' WithEvents.
    ''' </summary>
    Friend WithEvents processStatusUpdater As New ProcessStatusUpdater(True)

    Private Sub ShowOutputRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowOutputRadioButton.CheckedChanged

    End Sub

    Public Sub SelectionProcessStart(ByVal objsource As Object) Implements IProcessingDialog.SelectionProcessStart

    End Sub

    Public Sub StartProcess(ByRef sourceModule As ReportStorageInfo, ByVal objReportSelectionInfo As ReportSelectionInfo)

    End Sub

    Private Sub DescriptionLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DescriptionLabel.Click

    End Sub

    'Consider only sub child nodes
    Private Sub ReportTreeview_AfterCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles ReportTreeview.AfterCheck
        ' Checking a category node checks all its report nodes, and unchecking one unchecks them.
        ' Each change raises this handler again for the child; a report name matches no category,
        ' so those nested calls change nothing and the recursion stops after one level.
        Try
            For Each ct As String In RootCategorylist
                For Each sub_category As String In Categorylist
                    If (e.Node.Text = sub_category) And (e.Node.Checked = True) Then

                        For Each node As TreeNode In ReportTreeview.Nodes(Product + ct).Nodes
                            If (node.Text = e.Node.Text) And (node.Checked = True) Then
                                For Each subnode As TreeNode In node.Nodes
                                    subnode.Checked = True
                                Next

                            End If

                        Next

                    Else
                        ' Runs for every category that differs from the clicked node's text as
                        ' well, but it changes children only of a category node with the clicked
                        ' text that is unchecked.
                        For Each node As TreeNode In ReportTreeview.Nodes(Product + ct).Nodes
                            If (node.Text = e.Node.Text) And (node.Checked = False) Then
                                For Each subnode As TreeNode In node.Nodes
                                    subnode.Checked = False
                                Next

                            End If

                        Next
                    End If

                Next

            Next


        Catch ex As Exception

        End Try

    End Sub

    Private Sub Folderpathbutton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Ref_Folder_panel_Folderpathbutton.Click
        ' Only at step 2 does this show the manual path label, text box and browse button. The box
        ' is filled from GetDefaultselectedpath and made read-only.
        If currentStepNumber = 2 Then

            Ref_Folder_panel_Folderpathlabel.Visible = True
            Ref_Folder_panel_Folderpathlabel.BringToFront()
            Ref_Folder_panel_Pathextbox.Visible = True
            Ref_Folder_panel_Pathextbox.BringToFront()
            Ref_Folder_panel_Folderpathbrowserbutton.Visible = True
            Ref_Folder_panel_Folderpathbrowserbutton.BringToFront()
            Ref_Folder_panel_Pathextbox.Text = GetDefaultselectedpath()
            Ref_Folder_panel_Pathextbox.ReadOnly = True

        End If

    End Sub

    Private Sub Ref_Folder_panel_Folderpathbrowserbutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ref_Folder_panel_Folderpathbrowserbutton.Click
        Dim Path As String = String.Empty
        Dim browse As New BrowserDialog
        browse.Text = "Select the folder path"
        ' The text box and RewriteFolderpath are updated from GetDefaultselectedpath regardless of
        ' how the dialog was closed.
        browse.ShowDialog()
        Ref_Folder_panel_Pathextbox.Text = GetDefaultselectedpath()
        RewriteFolderpath(Ref_Folder_panel_Pathextbox.Text)
    End Sub

    ''' <summary>
    ''' This method, not the StartProcess sub above, is what IProcessingDialog.StartProcess maps to.
    ''' </summary>
    Public Sub StartProcess_DirectExport(ByRef sourceModule As ReportStorageInfo, ByVal objReportSelectionInfo As ReportSelectionInfo) Implements IProcessingDialog.StartProcess

    End Sub
End Class

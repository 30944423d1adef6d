' Handles the analyzer window's menus, context menu, report tree and path buttons. Each filter
' menu click first goes through GetItemsSelected, which checks the matching entry in both the
' toolstrip menu and the ShowResults drop-down, and only then calls the matching Display routine.
' Selecting a tree node either loads that report and enables the filter and path controls, or
' shows a placeholder panel and disables them. PreviewDataSource passes a report viewer header
' text describing the reference and compared folders, plus either the grid's table or the
' all-changes export. Both path buttons share RichTextBox1 as a pop-up that Showpath fills and
' HidePath clears away.
Imports System.IO
Imports System.Reflection
Imports ARK_Data_Management
Imports Pelvera.Office.Application.UI
Imports Pelvera.ReportViewer.Manager
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports Pelvera.Office.Application.Logging


Partial Public Class AnalyzerWindowfrm
    Inherits System.Windows.Forms.Form
    Implements ARK_Data_Management.TrackFilterClass, ARK_Data_Management.IProcessingDialog
#Region "Variables"

#End Region

#Region "Preview Data Source Report"
    ''' <summary>
    ''' Builds each folder header as "file name(directory)". For example, a reference path of
    ''' D:\Runs\ref.csv becomes "ref.csv(D:\Runs)".
    ''' </summary>
    Private Sub PreviewDataSource()
        ' The wait cursor is restored in the Finally block, so it is reset even when building the
        ' report throws.
        Cursor.Current = Cursors.WaitCursor
        Dim referencefolder As String
        Dim comparedfolder As String
        Dim selectedtargetfolder As String
        Dim itemstoshow As String
        Dim objReportView As Main = Nothing
        Dim dtsource As DataTable = Nothing
        selectedtargetfolder = String.Empty
        itemstoshow = String.Empty
        referencefolder = Path.GetFileName(ReferenceReportDetailTextBox.Text)
        referencefolder = referencefolder & "(" & Path.GetDirectoryName(ReferenceReportDetailTextBox.Text) & ")"
        ' For a single target, the file name comes from the combo box text and the directory comes
        ' from the target detail text box.
        If TargetFileListComboBox.SelectedItem <> "Compare All" Then
            comparedfolder = Path.GetFileName(TargetFileListComboBox.Text)
            comparedfolder = comparedfolder & "(" & Path.GetDirectoryName(TargetReportDetailTextBox.Text) & ")"
        Else
            ' In "Compare All" mode every target folder is listed, each followed by a line feed.
            ' Two targets a.csv in D:\X and b.csv in D:\Y give "a.csv(D:\X)" + vbLf +
            ' "b.csv(D:\Y)" + vbLf as the Compared Folder(s) header.
            For Each item In objReportSelectionInfo.GetTargetFolder()
                Dim filetoshow As String
                filetoshow = item
                selectedtargetfolder = (Path.GetFileName(filetoshow))
                selectedtargetfolder = selectedtargetfolder & "(" + Path.GetDirectoryName(filetoshow) + ")"
                itemstoshow = itemstoshow + selectedtargetfolder
                itemstoshow = itemstoshow + vbLf
            Next
            comparedfolder = itemstoshow
        End If
        Try
            ' The viewer is created inside the Try, so a failure while constructing or loading it
            ' is logged rather than raised to the menu handler.
            objReportView = New Main("ARK Analyzer Tool", "1.0", "ARK Analyzer Tool", My.Application.Info.DirectoryPath, "Log\ARK Analyzer ToolErrorLog.txt", False, "", 110, True, False, True, False)
            ' Any tab other than "All Changes" reports exactly what the grid currently shows and
            ' adds a RECORD TYPE header from the upper-cased tab caption. The "All Changes" tab
            ' instead uses the table built by ExportAllChangesComparedRecords and has no RECORD
            ' TYPE header.
            If (tabFilters.SelectedTab.Text <> "All Changes") Then
                Dim filteroptions As String = String.Empty
                Dim filtercount As Integer = 0
                Dim objreference As ARK_Data_Management.ReportSelectionInfo = Nothing
                If Not IsNothing(Me) Then
                    ' DirectCast throws InvalidCastException if the grid is bound to anything
                    ' other than a DataTable; that exception is caught and logged below.
                    dtsource = DirectCast(dgReportData.DataSource, DataTable)
                    If (objReportView IsNot Nothing) Then
                        ' tvwreports must have a selected node here; a Nothing SelectedNode raises
                        ' NullReferenceException, which is logged and no viewer is shown. Headers
                        ' are added first, then the table, and only then is the viewer loaded.
                        objReportView.AddReportHeader("Report Name", tvwreports.SelectedNode.Text)
                        objReportView.AddReportHeader("Reference Folder", referencefolder)
                        objReportView.AddReportHeader("Compared Folder(s)", comparedfolder)
                        objReportView.AddReportHeader("RECORD TYPE", tabFilters.SelectedTab.Text.ToUpper())
                        objReportView.CreateReportUsingDataTable(dtsource)
                        objReportView.LoadReportViewer()
                    End If
                End If
            Else
                objReportView.AddReportHeader("Report Name", tvwreports.SelectedNode.Text)
                objReportView.AddReportHeader("Reference Folder", referencefolder)
                objReportView.AddReportHeader("Compared Folder(s)", comparedfolder)
                objReportView.CreateReportUsingDataTable(ExportAllChangesComparedRecords())
                objReportView.LoadReportViewer()
            End If
        Catch ex As Exception
            ' Same logging pattern as the other handlers: "ARKAT-" plus the declaring type's full
            ' name, the method name, Err.Number and the exception message.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodInfo.GetCurrentMethod().ReflectedType.FullName, MethodInfo.GetCurrentMethod().Name, Err.Number, ex.Message)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

#End Region
#Region "Filter Options Code"



    ''' <summary>
    ''' On selecting one of the filter option from the Filter Menu in the Toolstrip
    ''' </summary>

    Public Function GetItemsSelected(ByVal selectedItem As Object) As Boolean
        ' Returns True only after both menus have been updated. The handlers below rely on this
        ' result to decide whether to refresh the grid.
        Dim flag As Boolean = False
        Try
            ' Maps tab captions to menu captions so the same routine works whether called with a
            ' tab name or a menu item's text. For example, "All Changes" becomes "Show All
            ' Changes" and "All Records" becomes "Show All".
            If selectedItem = "All Changes" Then
                selectedItem = "Show All Changes"
            ElseIf selectedItem = "All Records" Then
                selectedItem = "Show All"
            End If

            ' Works like a radio group: the entry whose text equals the selection is checked and
            ' every other entry is unchecked. Checked is set through late binding, so each
            ' drop-down entry must expose a Checked property; otherwise the exception is logged
            ' and False is returned.
            For Each subitem1 As Object In ShowResultsToolStripMenuItem.DropDownItems
                If subitem1.ToString() = selectedItem.ToString() Then
                    subitem1.checked = True
                Else
                    subitem1.checked = False
                End If
            Next subitem1
            ' The ShowResults drop-down mirrors the toolstrip menu, so both show the same check
            ' state whichever one the user clicked.
            For Each subitem2 As Object In ShowResults.DropDownItems
                If subitem2.ToString() = selectedItem.ToString() Then
                    subitem2.checked = True
                Else
                    subitem2.checked = False
                End If
            Next subitem2

            flag = True
            ' Assigning the function name sets the return value. If either loop throws, this line
            ' is skipped, the value stays False and the caller does not redraw.
            GetItemsSelected = True

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodInfo.GetCurrentMethod().ReflectedType.FullName, MethodInfo.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try

        Return GetItemsSelected
    End Function


#Region "Show Added Records Window"


    ''' <summary>
    ''' Click Event calls Method to display all the new records.
    ''' </summary>
    Private Sub AddedRecordsToolStripMenuItem_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddedRecordsToolStripMenuItem.Click, AddedRecordsToolStripMenuItem1.Click
        ' Each handler serves both the menu item and its "1" twin. sender.ToString() yields the
        ' clicked item's text, which GetItemsSelected matches against the captions in both menus.
        Me.Refresh()
        If GetItemsSelected(sender.ToString()) Then
            DisplayAddedRecords()
        End If

    End Sub


#End Region

#Region "Show Deleted Records Window"


    ''' <summary>
    ''' Click Event calls Method to display all the deleted records.
    ''' </summary>
    Private Sub DeletedRecordsToolStripMenuItem_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeletedRecordsToolStripMenuItem.Click, DeletedRecordsToolStripMenuItem1.Click


        ' Repaints the form before the deleted-records view is built.
        Me.Refresh()
        If GetItemsSelected(sender.ToString()) Then
            DisplayDeletedRecords()
        End If

    End Sub

#End Region
#Region "Show Modified Records Window"
    ''' <summary>
    ''' Handles the modified-records entries in both menus in the same way as the added and deleted
    ''' handlers.
    ''' </summary>
    Private Sub ModifiedRecordsToolStripMenuItem_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles ModifiedRecordsToolStripMenuItem.Click, ModifiedRecordsToolStripMenuItem1.Click

        Me.Refresh()
        If (GetItemsSelected(sender.ToString())) = True Then
            DisplayModifiedRecords()
        End If
    End Sub
#End Region
#Region "Show Summary Of Programs Report Window"


    ''' <summary>
    ''' After the summary is displayed, the history line totals are recalculated for the absolute
    ''' reference and target files.
    ''' </summary>
    Private Sub SummaryToolStripMenutem_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles SummaryToolStripMenuItem.Click, SummaryToolStripMenuItem1.Click
        Me.Refresh()
        Dim flag As Boolean
        flag = GetItemsSelected(sender.ToString())
        If (flag = True) Then
            DisplaySummaryRecords()
            ' The files come from objReportSelectionInfo, so a report must already be selected in
            ' the tree for these paths to be set.
            flag = HistoryGetTotalLinesOfRecordsProcessed(objReportSelectionInfo.AbsoluteReferenceFile, objReportSelectionInfo.AbsoluteTargetFile)
            If (flag = True) Then

            End If
        End If
    End Sub


#End Region
#Region "Show All Records"

    ''' <summary>
    ''' Shows every record, changed or not, once both menus are checked.
    ''' </summary>
    Private Sub ShowAllToolStripMenuItem_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowAllToolStripMenuItem.Click, ShowAllToolStripMenuItem1.Click
        Me.Refresh()
        If GetItemsSelected(sender.ToString()) Then
            DisplayAllRecords()
        End If

    End Sub
#End Region
#Region "Show All Changes Report Window"


    ''' <summary>
    ''' Follows the same sequence as the summary handler: check the menus, display, then recompute
    ''' the history line totals.
    ''' </summary>
    Private Sub ShowAllChangesToolStripMenuItem_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowAllChangesToolStripMenuItem.Click, ShowAllChangesToolStripMenuItem1.Click
        Dim flag As Boolean
        Me.Refresh()
        flag = GetItemsSelected(sender.ToString())
        If (flag = True) Then
            DisplayShowAllChanges()
            flag = HistoryGetTotalLinesOfRecordsProcessed(objReportSelectionInfo.AbsoluteReferenceFile, objReportSelectionInfo.AbsoluteTargetFile)
            If (flag = True) Then

            End If
        End If
    End Sub
#End Region
#End Region
#Region "Show Report List From Either The Report(s) Option In Menu Or The Context Menu Item"
    ''' <summary>
    ''' The report list opens as an MDI child of this window's parent form. If ParentForm is
    ''' Nothing, the list opens as an ordinary top-level form.
    ''' </summary>
    Private Sub ReportListToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReportListToolStripMenuItem.Click
        Dim oReportList As New ReportList

        Me.Refresh()
        oReportList.MdiParent = Me.ParentForm
        Me.Refresh()
        oReportList.Show()

    End Sub
#End Region
#Region "Activate The Context Menu Items"

    ''' <summary>
    ''' Only a left click arms the context menu items; ItemClicked ignores clicks until this flag is
    ''' set. These handlers do not clear it again.
    ''' </summary>
    Private Sub ContextMenubtn_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ContextMenubtn.MouseClick
        If e.Button = MouseButtons.Left Then
            activateContextMenuItems = True
        End If

    End Sub

    ''' <summary>
    ''' The menu is closed first, then the clicked item's caption is passed to
    ''' ActivateContextMenuSelectedItem, which decides what to run.
    ''' </summary>
    Private Sub ContextMenu_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenubtn.ItemClicked
        If activateContextMenuItems = True Then
            ContextMenubtn.Close()
            ActivateContextMenuSelectedItem(e.ClickedItem.Text.ToString())

        End If
    End Sub
#End Region
#Region "CLick Exit Closes The Form"

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Try
            Me.Close()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodInfo.GetCurrentMethod().ReflectedType.FullName, MethodInfo.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try
    End Sub
#End Region
#Region "CLick History Shows The Table Containing Names Of Reports Already Compared"
    ''' <summary>
    ''' Starts the status dialog in marquee (indeterminate) mode under the "HISTORY" key, then loads
    ''' the history view into the parent form.
    ''' </summary>
    Private Sub HistroyContextMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HistroyContextMenu.Click
        Me.Refresh()
        processStatusUpdater.StartProcess(Me, "HISTORY", Nothing)
        processStatusUpdater.MarqueeStyle = True
        Cursor.Current = Cursors.WaitCursor
        Me.Refresh()
        ShowComparisonHistory(ParentForm)
        Cursor.Current = Cursors.Default
    End Sub
#End Region
#Region "When one of the reportname is selected from the list of reports the available options are shown for analysis of that specific report"
    ''' <summary>
    ''' An empty result from Getparent means the node is not treated as a report. In that case the
    ''' placeholder panel is shown and the filter, path and menu controls are all disabled.
    ''' </summary>
    Private Sub tvwreports_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwreports.AfterSelect
        Try
            Dim report As String
            report = String.Empty
            report = Getparent(e.Node.Text)
            If report <> "" Then
                tvwreports.SelectedNode = e.Node
                ' Loads the selected report's data; the column check below reads the grid as it
                ' stands after this call.
                Call SetSelectedReportInfo()
                Panel2.SendToBack()
                Label4.SendToBack()
                ' A report whose grid has no columns still enables the path buttons and filter
                ' menu items, but export, print, preview and filter controls stay disabled and
                ' NoReportlabel is brought to the front.
                If (Me.dgReportData.ColumnCount <> 0) Then
                    Enablecontrols(Me)
                    NoReportlabel.Visible = False

                Else
                    Disablecontrols(Me)
                    NoReportlabel.Visible = True
                    NoReportlabel.BringToFront()
                End If
                TargetFileListComboBox.Enabled = True
                TargetReportDetailTextBox.Enabled = True
                Button1.Enabled = True
                Button2.Enabled = True
                AddedRecordsToolStripMenuItem.Enabled = True
                DeletedRecordsToolStripMenuItem.Enabled = True
                ModifiedRecordsToolStripMenuItem.Enabled = True
                ShowAllChangesToolStripMenuItem.Enabled = True
                ShowAllToolStripMenuItem.Enabled = True
                SummaryToolStripMenuItem.Enabled = True
                AddedRecordsToolStripMenuItem1.Enabled = True
                DeletedRecordsToolStripMenuItem1.Enabled = True
                ModifiedRecordsToolStripMenuItem1.Enabled = True
                SummaryToolStripMenuItem1.Enabled = True
                ShowAllChangesToolStripMenuItem1.Enabled = True
                ShowAllToolStripMenuItem1.Enabled = True
                Dim message1 As String = String.Empty
                Dim message2 As String = String.Empty
                ' The button captions carry the full paths, for example "Path:
                ' D:\Runs\ref.csv...".
                Button1.Text = "Path:" & Space(1) & ReferenceReportDetailTextBox.Text & "..."
                Button2.Text = "Path:" & Space(1) & TargetReportDetailTextBox.Text & "..."
            Else
                Panel2.BringToFront()
                Label4.BringToFront()
                Label4.Text = "(There are no items to show in this view.Select any of the reports under a category to view results.)"
                Disablecontrols(Me)
                ' For a non-report node, the window caption becomes that node's text.
                Me.Text = e.Node.Text
                TargetFileListComboBox.Enabled = False
                TargetReportDetailTextBox.Enabled = False
                Button1.Enabled = False
                Button2.Enabled = False
                AddedRecordsToolStripMenuItem.Enabled = False
                DeletedRecordsToolStripMenuItem.Enabled = False
                ModifiedRecordsToolStripMenuItem.Enabled = False
                ShowAllChangesToolStripMenuItem.Enabled = False
                ShowAllToolStripMenuItem.Enabled = False
                SummaryToolStripMenuItem.Enabled = False
                AddedRecordsToolStripMenuItem1.Enabled = False
                DeletedRecordsToolStripMenuItem1.Enabled = False
                ModifiedRecordsToolStripMenuItem1.Enabled = False
                SummaryToolStripMenuItem1.Enabled = False
                ShowAllChangesToolStripMenuItem1.Enabled = False
                ShowAllToolStripMenuItem1.Enabled = False
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodInfo.GetCurrentMethod().ReflectedType.FullName, MethodInfo.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clicking shows the reference detail text box above the other controls, and leaving the
    ''' button hides it again.
    ''' </summary>
    Private Sub Referencepathbutton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ReferenceReportDetailTextBox.BringToFront()
        ReferenceReportDetailTextBox.Visible = True

    End Sub
    Private Sub Referencepathbutton_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        ReferenceReportDetailTextBox.Hide()
        ReferenceReportDetailTextBox.SendToBack()

    End Sub
#End Region

#Region "Controls Functionality- Enable/Disable"
    'This function disables the controls when no reports are generated after comparison
    Private Function Disablecontrols(activewindow As AnalyzerWindowfrm) As Boolean
        ' Returns True once all eight controls are updated, or False after a logged exception.
        Dim flag As Boolean = False
        Try
            PrintExportButton.Enabled = False
            Export.Enabled = False
            Preview.Enabled = False
            PrintContextMenu.Enabled = False
            ExportContextMenu.Enabled = False
            Filter.Enabled = False
            FilterContextMenu.Enabled = False
            FilterToolStripMenuItem.Enabled = False
            flag = True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodInfo.GetCurrentMethod().ReflectedType.FullName, MethodInfo.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try
        Return flag
    End Function
    'This function enables the controls when reports are generated after comparison
    Private Function Enablecontrols(activewindow As AnalyzerWindowfrm) As Boolean
        ' Mirror of Disablecontrols: the same eight controls in the same order, set to enabled.
        Dim flag As Boolean = False
        Try
            PrintExportButton.Enabled = True
            Export.Enabled = True
            Preview.Enabled = True
            PrintContextMenu.Enabled = True
            ExportContextMenu.Enabled = True
            Filter.Enabled = True
            FilterContextMenu.Enabled = True
            FilterToolStripMenuItem.Enabled = True
            flag = True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodInfo.GetCurrentMethod().ReflectedType.FullName, MethodInfo.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try
        Return flag
    End Function
#End Region

#Region "Show Paths Of Reference And Compared Reports"

    ''' <summary>
    ''' Focusing RichTextBox1 after it is shown lets its LostFocus handler hide the pop-up when
    ''' focus moves elsewhere.
    ''' </summary>
    Private Sub Button1_Click1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Showpath(Button1.Name)
        RichTextBox1.Focus()

    End Sub


    ''' <summary>
    ''' Releasing a key while the reference button has focus hides the pop-up.
    ''' </summary>
    Private Sub Button1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button1.KeyUp
        HidePath(Button1.Name)
    End Sub
    ''' <summary>
    ''' MouseDown shows the path as soon as the button is pressed, before Click fires.
    ''' </summary>
    Private Sub Button1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button1.MouseDown
        Showpath(Button1.Name)



    End Sub
    Private Sub RichTextBox1_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RichTextBox1.LostFocus
        ' HidePath ignores its argument, so the event-args text passed here has no effect.
        HidePath(e.ToString())

    End Sub
    Private Sub RichTextBox1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles RichTextBox1.MouseLeave
        ' Moving the pointer off the pop-up hides it.
        HidePath(String.Empty)

    End Sub
    ''' <summary>
    ''' Unlike Button1, this does not focus the pop-up, so it is hidden by MouseLeave or a key press
    ''' rather than by losing focus.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Showpath(Button2.Name)
        RichTextBox1.Show()

    End Sub

    ''' <summary>
    ''' The pop-up is hidden, then focus is returned to the target button.
    ''' </summary>
    Private Sub Button2_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button2.KeyUp
        HidePath(Button2.Name)
        Button2.Focus()
    End Sub
    ''' <summary>
    ''' Shows the target path on press, before Click fires.
    ''' </summary>
    Private Sub Button2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button2.MouseDown
        Showpath(Button2.Name)

    End Sub
    ''' <summary>
    ''' Only the name "Button1" selects the reference path; any other name, including "Button2",
    ''' shows the target path.
    ''' </summary>
    Private Sub Showpath(ByVal button As String)
        RichTextBox1.BringToFront()
        If button = "Button1" Then
            RichTextBox1.Text = ReferenceReportDetailTextBox.Text
        Else
            RichTextBox1.Text = TargetReportDetailTextBox.Text

        End If
        ' Both detail text boxes are hidden so the pop-up is the only path display visible.
        ReferenceReportDetailTextBox.Visible = False
        TargetReportDetailTextBox.Visible = False
        ReferenceReportDetailTextBox.SendToBack()
        RichTextBox1.Visible = True
        RichTextBox1.Show()
    End Sub

    ''' <summary>
    ''' The argument is not used. The pop-up text is reset to the reference path while it is hidden.
    ''' </summary>
    Private Sub HidePath(ByVal Button As String)
        RichTextBox1.Hide()
        RichTextBox1.SendToBack()
        RichTextBox1.Text = ReferenceReportDetailTextBox.Text
        RichTextBox1.Visible = False
        RichTextBox1.Hide()

    End Sub
    Private Sub ReferenceReportDetailTextBox_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReferenceReportDetailTextBox.MouseHover


    End Sub
    Private Sub TargetReportDetailTextBox_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles TargetReportDetailTextBox.MouseHover

    End Sub
    Private Sub Button2_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.MouseHover

        ' Explicit hover tooltips; IsBalloon is set to False before each Show call.
        ToolTip3.IsBalloon = False
        ToolTip3.Show("Shows compared folders path", Button2)

    End Sub
    Private Sub Button1_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.MouseHover

        ' Same pattern as Button2, using a separate tooltip component.
        ToolTip4.IsBalloon = False
        ToolTip4.Show("Shows the Reference folder path", Button1)

    End Sub
#End Region

#Region " Show Comparison window when Click on (Report(s)->Compare) Menu item "


    ''' <summary>
    ''' Call Compare Menu Method
    ''' </summary>
    Private Sub ComparisonContextMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComparisonContextMenu.Click
        ' Opens the comparison wizard against this window's parent form, with Nothing passed for
        ' both optional arguments.
        Dim oAnalyzer As New ARKAnalyzer(ParentForm, Nothing)
        oAnalyzer.CompareWizardReports(Nothing)
    End Sub

#End Region

    Private Sub DeleteHistory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteHistory.Click
        Dim result As New DialogResult
        ' Copyselecteditems runs only when the user answers Yes; No leaves the history as it is.
        result = MessageBox.Show(Me, "Do you want to clear the History?." + vbNewLine + "(Only the history of last 50 runs will be retained)", "ARK Analyzer Tool", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

        If result = DialogResult.Yes Then

            Copyselecteditems()

        End If
    End Sub
#Region "IProcessingDialog Members"

    Public Sub StartProcess_DirectExport(ByRef sourceModule As ARK_Data_Management.ReportStorageInfo, ByVal objReportSelectionInfo As ARK_Data_Management.ReportSelectionInfo) Implements ARK_Data_Management.IProcessingDialog.StartProcess_DirectExport


    End Sub

#End Region

#Region "TrackFilterClass Members"


#End Region


    Private Sub MenuStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles MenuStrip1.ItemClicked

    End Sub

    Private Sub GroupBox1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox1.Enter

    End Sub

    ''' <summary>
    ''' TARGET_SUMMARY equals Added (0) and COMPARED_REFERENCE_SUMMARY equals Deleted (1). A Select
    ''' Case or comparison on the value therefore cannot tell the aliases from their originals.
    ''' </summary>
    Public Enum ComparisonTypes As Integer
        Added = 0
        Deleted = 1
        Modified = 2
        Summary = 3
        AllTypes = 4
        TARGET_SUMMARY = Added
        COMPARED_REFERENCE_SUMMARY = Deleted
    End Enum
End Class

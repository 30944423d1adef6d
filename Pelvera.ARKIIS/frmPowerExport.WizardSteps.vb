' Runs a six-step wizard that builds a scheduled report export task. The Next button handler
' treats lblCount.Text as the current step: it checks that step's input, then changes the step
' labels, shows or hides the panels and loads the defaults for the following step. The steps cover
' report choice, server or site choice, filter criteria, export or print delivery, schedule
' details with a password prompt, and a summary whose Finish creates the task, removes database
' rows keyed by the task name and closes the form. Form-level flags such as IsSpaceClick,
' IsEditbyTaskManager, EditExport, EditTask and IsEditReports decide whether defaults are reloaded
' or values saved for an edited task are restored. A late-bound COM helper removes scheduler jobs
' by name, and handler exceptions are written to the error log.
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKIIS.Common
Imports System.IO
Imports System.Data.OleDb

Partial Public Class frmPowerExport
    Inherits System.Windows.Forms.Form

#Region "Web Site and Selecte Report Type"
    ''' <summary>
    ''' Walks every descendant of the given node depth-first. Nodes whose Tag equals VirSiteIndex
    ''' are expanded when they have children, and the one whose Text equals VirtualDirectoryName
    ''' gets the "Check" image for both states. Recursion runs on every child, not only on matching
    ''' ones. Nothing is assigned to the function name, so it returns False.
    ''' </summary>
    Private Function DisplaySelectedVirDir(ByVal node As TreeNode) As Boolean
        Try
            Cursor.Current = Cursors.WaitCursor
            ' The collection is taken from the incoming node once, before the loop variable
            ' overwrites the parameter, so reusing the name `node` still visits that node's own
            ' children.
            For Each node In node.Nodes
                If node.Tag = VirSiteIndex Then
                    If node.Nodes.Count <> 0 Then
                        node.Expand()
                    End If
                    If node.Text = VirtualDirectoryName Then
                        node.ImageKey = "Check"
                        node.SelectedImageKey = "Check"
                    End If
                End If
                ' Recursing here means a match nested at any depth, such as a directory under a
                ' site under a server, is still reached.
                DisplaySelectedVirDir(node)
            Next
            Cursor.Current = Cursors.Default()
        Catch ex As Exception
            ' On failure the error is logged with this method's name and the cursor is restored,
            ' so one bad node stops the walk without raising an error to the caller.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            Cursor.Current = Cursors.Default()
        End Try
    End Function
    ''' <summary>
    ''' Opens the add-server dialog modally, and any error it raises is only logged. No Handles
    ''' clause is attached, so the handler runs only where it is wired up elsewhere.
    ''' </summary>
    Private Sub PictureBox2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim objModify As New frmAddServer
        Try
            objModify.ShowDialog()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

#End Region

#Region "Step 1"
    ''' <summary>
    ''' Advances the wizard one step per click. The current step is read from lblCount.Text ("Step
    ''' 1" to "Step 6"), so every branch must set that label to the next step's exact text, or the
    ''' next click will match no branch. A failed validation shows a message and leaves through Exit
    ''' Sub, and the label keeps the current step.
    ''' </summary>
    Private Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        Dim Ischecked As Boolean = False, IsExportorPrintCheck As Boolean = False, IsSchedule_rule As Boolean = False
        Dim CountOfColumns As Integer, objDatabase As New DataBase, IsValidStep5 As Boolean = False, IsValidStep6 As Boolean = False
        Dim TableNametoDelete As String = String.Empty, ActualTableNametoDelete As String = String.Empty
        Dim ScheduleString As String = String.Empty, ServerNode As TreeNode
        Dim objSchedulefrom As New frmScheduledTask


        Try
            ' When IsSpaceClick is set, one click is swallowed and the flag is cleared, so the
            ' following click goes through normally.
            If IsSpaceClick Then
                IsSpaceClick = False
                Exit Sub
            End If

            Cursor.Current = Cursors.WaitCursor

            ' Step 1 → Step 2: at least one report must be checked in tvwReports before the server
            ' and site step is shown.
            If lblCount.Text = "Step 1" Then
                'step 1 is the selection of reports. It is verified here for not selecting Reports.
                Ischecked = CheckWebSiteSelected(tvwReports)
                If Ischecked = False Then
                    MsgBox("Select atleast one report to proceed.", MsgBoxStyle.Information, "ARKIIS")
                    Exit Sub
                Else
                    Ischecked = False
                    lblCount.Text = "Step 2"
                    lblSteps.Text = "Step 2 of 6 : Select Server"
                    GetDescriptionforStep2()
                    pnlSelectServer.Visible = True
                    pnlFilter.Visible = False
                    pnlExport.Visible = False
                    pnlTask1.Visible = False
                    pnlSummary.Visible = False
                    cmdBack.Enabled = True
                    ' For built-in reports, _beforeSelectedReports remembers the header from the
                    ' last pass. Example: first pass with header "A": the stored value is empty,
                    ' becomes "A", and nothing has changed. Going back and picking "B": "A"
                    ' differs from "B", so the stored value becomes "B" and the site tree is
                    ' cleared so it gets rebuilt.
                    If MainForm.IsBuiltinPowerExport Then
                        If _beforeSelectedReports = String.Empty Then
                            _beforeSelectedReports = BuiltinReportsHeader
                        End If
                        If _beforeSelectedReports = BuiltinReportsHeader Then
                            IsBuiltinReportsChanged = False
                        Else
                            _beforeSelectedReports = BuiltinReportsHeader
                            IsBuiltinReportsChanged = True
                        End If
                        If IsBuiltinReportsChanged = True Then
                            tvwWebSiteCollection.Nodes.Clear()
                            IsBuiltinReportsChanged = False
                        End If
                    End If
                    ' Called after the possible clear above, so a cleared tree is filled again
                    ' before edit-mode selections are applied.
                    AddWebSiteorDirectory()
                    ' Saved server selections for an edited task are restored only on a forward
                    ' pass that did not come from going back. IsSelectbackforWebSite is cleared at
                    ' the end of this block.
                    If IsEditbyTaskManager = True AndAlso IsSelectbackforWebSite = False Then
                        'if the wizard is for edit task then from the table tblSchedule, get the value required
                        'for related fields based on task name.
                        If MainForm.IsVirtualDirectoryReports = True Or IsBuiltinVirtualDirectory = True Or MainForm.IsApplicationsReports = True Then
                            ' Virtual directory, built-in virtual directory and application
                            ' reports restore their saved selection from
                            ' TableNamebyEditTaskManager by task name.
                            GetServerNamebyEditforVirtualDirectoryorBuiltinReports(EditTaskName, TableNamebyEditTaskManager, VirDirCommon, VirSiteIndexCommon)
                        ElseIf MainForm.IsCustomReports = True Then
                            If tvwWebSiteCollection.Nodes.Count <> 0 Then
                                ' A red first node starts a rebuild of the tree. The rebuild
                                ' happens only when tblCustomStandardPowerReports still holds rows
                                ' for the task being edited.
                                If tvwWebSiteCollection.Nodes.Item(0).ForeColor = Color.Red Then
                                    'if the server is not available in the list then display those servers
                                    If objDatabase.NumberOfRecords("Select Count(*) from tblCustomStandardPowerReports where [Task Name] = " & objDatabase.Quotes(EditTaskName.ToString.Trim), _globalDatabase) <> 0 Then
                                        tvwWebSiteCollection.ImageList = imgWebSiteReports
                                        tvwWebSiteCollection.Nodes.Clear()
                                        tvwWebSiteCollection.CheckBoxes = True
                                        tvwWebSiteCollection.ShowLines = True
                                        ' The root is added with key and text "Server(s)" and the
                                        ' "custom" image for both states, and the task's distinct
                                        ' server names are loaded under it.
                                        ServerNode = tvwWebSiteCollection.Nodes.Add("Server(s)", "Server(s)", "custom", "custom")
                                        objDatabase.LoadServersonlyTreeview("Select distinct [Server Name] from tblCustomStandardPowerReports where [Task Name] = " & objDatabase.Quotes(EditTaskName.ToString.Trim), _globalDatabase, ServerNode, False)
                                        objDatabase.CheckParentNodeChecked(ServerNode)
                                    End If
                                Else
                                    ' Otherwise the existing first node is reused as the parent,
                                    ' and the saved servers are loaded and checked beneath it.
                                    ServerNode = tvwWebSiteCollection.Nodes.Item(0)
                                    objDatabase.LoadServersonlyTreeview("Select distinct [Server Name] from tblCustomStandardPowerReports where [Task Name] = " & objDatabase.Quotes(EditTaskName.ToString.Trim), _globalDatabase, ServerNode, False)
                                    objDatabase.CheckParentNodeChecked(ServerNode)
                                End If
                                tvwWebSiteCollection.ExpandAll()
                            End If
                        Else
                            ' The tree is expanded before the web site or application pool
                            ' selection is restored from the task table.
                            tvwWebSiteCollection.ExpandAll()
                            GetServerNamebyEditforWebsiteorBuiltinReports(EditTaskName, TableNamebyEditTaskManager, WebSiteorAppPoolCommon)
                        End If
                        IsSelectbackforWebSite = False
                    End If
                    cmdNext.Text = "&Next >"
                    Cursor.Current = Cursors.Default
                End If
            ElseIf lblCount.Text = "Step 2" Then
                Cursor.Current = Cursors.WaitCursor
                If MainForm.IsVirtualDirectoryReports = True Or IsBuiltinVirtualDirectory = True Or MainForm.IsApplicationsReports = True Then
                    'Validation should be checked under tvwVirtualDirectoryCopy tree view for step 2 virtual directory
                    'If adding the report web sites then check for tvwWebSiteCollection tree view.
                    CountOfColumns = tvwWebSiteCollection.Nodes.Count
                    ' Each root node is passed to CheckVirtualDirectories. The shared
                    ' CheckorNotCheck value is read after the loop and reset to empty on success,
                    ' so the next pass starts clean.
                    For i As Integer = 0 To CountOfColumns - 1
                        CheckVirtualDirectories(tvwWebSiteCollection.Nodes(i))
                    Next
                    If CheckorNotCheck <> "Check" Then
                        If MainForm.IsApplicationsReports = True Then
                            MsgBox("Select atleast one application to proceed.", MsgBoxStyle.Information, "ARKIIS")
                        Else
                            MsgBox("Select atleast one virtual directory to proceed.", MsgBoxStyle.Information, "ARKIIS")
                        End If
                        Exit Sub
                    Else
                        CheckorNotCheck = ""
                    End If
                ElseIf MainForm.IsCustomReports = True Then
                    ' For custom reports the step stops without a message here when
                    ' CheckServerAvailable returns False.
                    If objDatabase.CheckServerAvailable(tvwWebSiteCollection) = True Then
                        Ischecked = False
                    Else
                        Ischecked = False
                        Exit Sub
                    End If
                Else
                    Ischecked = CheckWebSiteSelected(tvwWebSiteCollection)
                    If Ischecked = False Then
                        If MainForm.IsApplicationPoolReports = True Or IsBuiltinApplicationPool = True Then
                            MsgBox("Select atleast one application pool to proceed.", MsgBoxStyle.Information, "ARKIIS")
                        Else
                            MsgBox("Select atleast one web site to proceed.", MsgBoxStyle.Information, "ARKIIS")
                        End If
                        Exit Sub
                    Else
                        Ischecked = False
                    End If
                End If
                lblCount.Text = "Step 3"
                lblSteps.Text = "Step 3 of 6 : Specify report criteria"
                lblStepDescription.Text = "Specify the filter settings for each report listed below by clicking None or Edit under Filter column. You can " & vbCrLf & _
                    "create or select the desired advanced filter that is already saved."
                pnlSelectServer.Visible = True
                pnlFilter.Visible = True
                pnlExport.Visible = False
                pnlTask1.Visible = False
                pnlSummary.Visible = False
                cmdBack.Enabled = True
                cmdNext.Text = "&Next >"
                If MainForm.IsVirtualDirectoryReports = True Or IsBuiltinVirtualDirectory = True Or MainForm.IsApplicationsReports = True Then
                    IsEditWebSite = True
                End If
                'Step 3 should contain all the server information including Virtual directories even though if the User did not add the 
                'Server information in step 3 when Virtual directory is checked and when Check All button is pressed. In this step 3, the 
                'Server information including Virtual directory is shown only based on the Check box which is checked in Step 1.
                If IsEditReports = True Then
                    cmdBack.Enabled = False
                    cmdNext.Enabled = False
                    cmdCancel.Enabled = False
                    ClearTableValues()
                    If _isCustomReports = True Then
                        EnumerateServerInformation(tvwWebSiteCollection, True)
                    Else
                        EnumerateServerInformation(tvwWebSiteCollection, False)
                    End If
                    ChangeFilterDatagridHeader()
                    IsEditReports = False
                    cmdBack.Enabled = True
                    cmdNext.Enabled = True
                    cmdCancel.Enabled = True
                End If
                cmdNext.Focus()
                Cursor.Current = Cursors.Default
            Else
                ' Step 3 → Step 4: there is no validation of the filters before delivery options
                ' are shown.
                If lblCount.Text = "Step 3" Then
                    Cursor.Current = Cursors.WaitCursor
                    lblCount.Text = "Step 4"
                    lblSteps.Text = "Step 4 of 6: Specify Delivery Option"
                    lblStepDescription.Text = "Specify export format, export location and printer settings. These settings will be applied to all of the " & vbCrLf & _
                        "selected report(s). By default, all reports will be exported to a task name sub-folder of the form which will be " & vbCrLf & _
                        "created in the specified export path or printed to the selected printer."
                    pnlSelectServer.Visible = True
                    pnlFilter.Visible = True
                    pnlExport.Visible = True
                    pnlTask1.Visible = False
                    pnlSummary.Visible = False
                    ' The last assignment wins, so the server panel ends up hidden on this step.
                    pnlSelectServer.Visible = False
                    cmdBack.Enabled = True
                    cmdNext.Text = "&Next >"
                    ' EditExport set means the delivery settings already on screen are kept and
                    ' only the flag is cleared. Otherwise defaults are loaded: export is checked,
                    ' printing is disabled, and the path is the startup path with any trailing
                    ' backslash removed plus "\Export" (for example "C:\App\" becomes
                    ' "C:\App\Export"). For an edited task, the saved options then overwrite those
                    ' defaults.
                    If EditExport = False Then
                        EnumeratePrinters()
                        txtExportPath.Text = Product.GetApplicationStartupPath().TrimEnd("\"c) & "\Export"
                        cmbPrint.Enabled = False
                        lblPrint.Enabled = False
                        chkExport.CheckState = CheckState.Checked
                        chkExportSubFolder.CheckState = CheckState.Checked
                        If IsEditbyTaskManager = True Then
                            GetExportAndPrinterOptionbyTaskManager(EditTaskName)
                        End If
                    Else
                        EditExport = False
                    End If
                    Cursor.Current = Cursors.Default

#Region "Step 4"
                ElseIf lblCount.Text = "Step 4" Then
                    Cursor.Current = Cursors.WaitCursor
                    ' Step 4 → Step 5: either export or print must be selected before the path is
                    ' checked.
                    IsExportorPrintCheck = CheckExportorPrintOptions()
                    If IsExportorPrintCheck = False Then
                        MsgBox("Select Export or Print option.", MsgBoxStyle.Information, "ARKIIS")
                        IsExportorPrintCheck = False
                        Exit Sub
                    Else
                        IsExportorPrintCheck = False
                    End If
                    ' The default export folder is created only when the typed path matches it.
                    ' The match ignores case, surrounding spaces and one trailing backslash, so
                    ' "c:\app\export\" matches "C:\App\Export".
                    If String.Equals(Trim(txtExportPath.Text).TrimEnd("\"c), Trim(Product.GetApplicationStartupPath().TrimEnd("\"c) & "\Export"), StringComparison.OrdinalIgnoreCase) _
                        AndAlso Not System.IO.Directory.Exists(Trim(Product.GetApplicationStartupPath().TrimEnd("\"c) & "\Export")) Then
                        System.IO.Directory.CreateDirectory(Trim(Product.GetApplicationStartupPath().TrimEnd("\"c) & "\Export"))
                    End If
                    ' Any other path must already exist. Otherwise a balloon tip is shown on the
                    ' path box, focus moves there and the step does not advance.
                    If System.IO.Directory.Exists(Trim(txtExportPath.Text)) = False Then
                        tltValidExportPath.IsBalloon = True
                        tltValidExportPath.Show("Specify a valid export path.", txtExportPath, 1)
                        tltValidExportPath.Show("Specify a valid export path.", txtExportPath, 500)
                        txtExportPath.Focus()
                        Exit Sub
                    End If
                    lblCount.Text = "Step 5"
                    lblSteps.Text = "Step 5 of 6 : Specify Schedule setting"
                    lblStepDescription.Text = "Specify task details such as Task Name, Run As and task schedule settings for the selected reports."
                    pnlSelectServer.Visible = True
                    pnlFilter.Visible = True
                    pnlExport.Visible = True
                    pnlTask1.Visible = True
                    pnlSummary.Visible = False
                    pnlSelectServer.Visible = False
                    cmdBack.Enabled = True
                    cmdNext.Text = "&Next >"

                    'Step 5: Task Manager is Configured in this window.
                    If EditTask = False Then
                        ' On a first visit the start time is set to the current time and the
                        ' schedule controls get their defaults. When EditTask is set, the values
                        ' on screen are kept and only the flag is cleared.
                        dtpStartTime.Text = TimeOfDay
                        SetvaluesforStep5()
                        GetUserName()
                        rdoMonths.Checked = False
                        cmbWeeks.Enabled = False
                        cmbWeekDay.Enabled = False
                        If IsEditbyTaskManager = True Then
                            LoadTaskScheduleDetails(EditTaskName)
                        End If
                    Else
                        EditTask = False
                    End If
                    txtTaskName.Focus()
                    Cursor.Current = Cursors.Default
#End Region

#Region "Step 5"
                ElseIf lblCount.Text = "Step 5" Then
                    ' Step 5 → Step 6. The task name is trimmed first, so every later check, the
                    ' summary and the database keys use the trimmed value.
                    Cursor.Current = Cursors.WaitCursor
                    txtTaskName.Text = Trim(txtTaskName.Text)
                    ' Monthly tasks using a day of the month must have that day occur in at least
                    ' one chosen month. Weekly tasks need at least one day checked. "Once" has no
                    ' extra check.
                    If cmbSchedule.Text = "Monthly" Then
                        If rdoDay.Checked Then
                            If CheckForValidSelectedMonths() = False Then
                                MessageBox.Show("The day of the month specified does not occur in any of the month(s) specified.", _
                                                "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Exit Sub
                            End If
                        End If
                    ElseIf cmbSchedule.Text = "Weekly" Then
                        If CheckForValidWeeks() = False Then
                            MessageBox.Show("Invalid weekly task. Ensure one or more days are checked.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Exit Sub
                        End If
                    ElseIf cmbSchedule.Text = "Once" Then
                    End If
                    ' The general step check runs before the reserved-name check, but its result
                    ' is acted on only after it. A reserved name therefore gets its own message
                    ' first.
                    IsValidStep5 = CheckforStep5wizard()
                    If InvalidTaskName(txtTaskName.Text) = False Then
                        MessageBox.Show("The task name cannot be named with con,lpt0,lpt1,lpt2,lpt3,lpt4,lpt5,lpt6,lpt7,lpt8,lpt9. Enter a different task name.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        txtTaskName.Focus()
                        Exit Sub
                    Else
                    End If
                    If IsValidStep5 = False Then Exit Sub
                    lblSummaryTaskName.Text = txtTaskName.Text
                    lblUserName.Text = txtRunAs.Text
                    IsValidStep5 = False
                    ' The password is cached on the shared frmPassword instance, so the prompt
                    ' appears only when no password has been confirmed yet. The buttons are
                    ' disabled while the dialog is open and restored if it is cancelled.
                    Password = frmPassword.CorrectPassword
                    cmdNext.Enabled = False
                    cmdBack.Enabled = False
                    cmdCancel.Enabled = False
                    If Password.Length = 0 Then
                        frmPassword.RunAS = txtRunAs.Text
                        frmPassword.ShowDialog()
                        If frmPassword.IsOK = False Then
                            cmdNext.Enabled = True
                            cmdBack.Enabled = True
                            cmdCancel.Enabled = True
                            Exit Sub
                        End If
                        ' IsOK is reset so the dialog must be confirmed again the next time it is
                        ' shown.
                        frmPassword.IsOK = False
                    End If
                    Password = frmPassword.CorrectPassword

                    lblCount.Text = "Step 6"
                    lblSteps.Text = "Step 6 of 6 : View Task summary"
                    lblStepDescription.Text = "View Task summary and click Finish to save the task details."
                    txtScheduleTime.Text = String.Empty
                    ' The schedule text is read from the temporary "TempARKIIS" task. When text
                    ' comes back, that task is deleted from the scheduler. An empty result shows
                    ' "Schedule not to be Created" instead.
                    RetrieveTaskProperties("TempARKIIS", ScheduleString)
                    If ScheduleString <> String.Empty Then
                        txtScheduleTime.Text = ScheduleString
                        'Delete the Temporary idle task once the ScheduleString is created.
                        If GetTaskExistsinTaskManager("TempARKIIS") = True Then
                            DeleteSelectedTask("TempARKIIS")
                        End If
                    Else
                        txtScheduleTime.Text = "Schedule not to be Created"
                    End If
                    If txtTaskName.Text <> String.Empty Then
                        ' Rows in tbltempSchedule for this task name are removed before the
                        ' summary is stored, so repeated visits to this step do not leave older
                        ' rows behind.
                        objDatabase.DeleteRecord("Delete * from tbltempSchedule where [Task Name] = " & objDatabase.Quotes(Trim(txtTaskName.Text)), "IISGlobalDatabase.mdb", "")
                    End If
                    ' The summary is built from the temporary schedule table with IsAlreadyLoaded
                    ' False. Finish later switches these to tblSchedule and True.
                    ScheduleTable = "tbltempSchedule"
                    IsAlreadyLoaded = False
                    StoreSelectedReportValuesforSummary(False)
                    pnlSelectServer.Visible = True
                    pnlFilter.Visible = True
                    pnlExport.Visible = True
                    pnlTask1.Visible = True
                    pnlSummary.Visible = True
                    pnlSelectServer.Visible = False
                    cmdBack.Enabled = True
                    cmdNext.Text = "&Finish"
                    Cursor.Current = Cursors.Default
                    cmdNext.Enabled = True
                    cmdBack.Enabled = True
                    cmdCancel.Enabled = True
                    cmdNext.Focus()
#End Region

                ElseIf lblCount.Text = "Step 6" Then
#Region "Finish"
                    ' Finish: Next and Back are disabled while the task is created, and the form
                    ' closes whatever the outcome.
                    Cursor.Current = Cursors.WaitCursor
                    cmdNext.Enabled = False
                    cmdBack.Enabled = False
                    cmdNext.Focus()
                    objAddserver = New frmAddServer
                    ' When editing, the existing task is removed through DeleteForIdleTask before
                    ' CreateTask runs under the same trimmed name.
                    If IsEditbyTaskManager = True Then
                        DeleteForIdleTask(Trim(txtTaskName.Text))
                    End If
                    IsValidStep6 = CreateTask(Trim(txtTaskName.Text))
                    If IsValidStep6 = True Then
                        If IsEditbyTaskManager = True Then
                            ' The created date is read from tblSchedule before that table's rows
                            ' for the task are deleted below. Reversing the order would leave
                            ' nothing to read.
                            objDatabase.ReadRecordAdvancedFilterforPowerExport("Select distinct [Created Date] from tblSchedule where [Task Name] = " & objDatabase.Quotes(txtTaskName.Text), "IISGlobalDatabase.mdb", LastCreatedDate)
                        End If
                        'Delete the Schedule and Server Table when successfully Created.
                        ActualTableNametoDelete = GetTableNameforTask(TableNametoDelete)
                        ' Rows for this task name are deleted from the task's table and from
                        ' tblSchedule, then the selected sites or directories are enumerated again
                        ' and the summary is stored with IsAlreadyLoaded True.
                        objDatabase.DeleteRecord("Delete * from " & ActualTableNametoDelete & " where [Task Name] = " & objDatabase.Quotes(txtTaskName.Text), "IISGlobalDatabase.mdb", "")
                        objDatabase.DeleteRecord("Delete * from tblSchedule where [Task Name] = " & objDatabase.Quotes(txtTaskName.Text), "IISGlobalDatabase.mdb", "")
                        EnumerateSelectedSitesorDirectories(tvwWebSiteCollection)
                        ScheduleTable = "tblSchedule"
                        IsAlreadyLoaded = True
                        StoreSelectedReportValuesforSummary(True)
                        If IsEditbyTaskManager = True Then
                            MsgBox("Task has been edited successfully", MsgBoxStyle.Information, "ARKIIS")
                        Else
                            MsgBox("Task created successfully", MsgBoxStyle.Information, "ARKIIS")
                        End If
                        lblCount.Text = "Finish"
                        ' Clearing the cached password makes the next wizard run prompt for it
                        ' again.
                        frmPassword.CorrectPassword = String.Empty
                    Else
                        ' If creation fails for a new task, its table rows, schedule rows and any
                        ' scheduler job with that name are removed. For an edited task nothing is
                        ' deleted here.
                        If IsEditbyTaskManager = False Then
                            If txtTaskName.Text <> String.Empty Then
                                'Delete the Schedule and Server Table when creation of TaskManager Failed.
                                ActualTableNametoDelete = GetTableNameforTask(TableNametoDelete)
                                objDatabase.DeleteRecord("Delete * from " & ActualTableNametoDelete & " where [Task Name] = " & objDatabase.Quotes(txtTaskName.Text), "IISGlobalDatabase.mdb", "")
                                objDatabase.DeleteRecord("Delete * from tblSchedule where [Task Name] = " & objDatabase.Quotes(txtTaskName.Text), "IISGlobalDatabase.mdb", "")
                                DeleteSelectedTask(txtTaskName.Text)
                            End If
                        End If
                        lblCount.Text = "Finish"
                    End If
                    ' The whole tbltempSchedule table is emptied, not only this task's rows,
                    ' before the form closes.
                    objDatabase.DeleteRecord("Delete * from tbltempSchedule", _globalDatabase, "")
                    MainForm.IsPowerExport = False
                    objAddserver = Nothing
                    Cursor.Current = Cursors.Default
                    Me.Close()
#End Region
                End If
            End If
            ' Reached only when no Exit Sub fired. Validation failures leave the method earlier.
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            ' Any exception in any step is logged with this method's name and the cursor is
            ' restored. The wizard stays on its current step.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            Cursor.Current = Cursors.Default
        End Try
    End Sub
#End Region

#Region "Delete Scheduled Task"
    ''' <summary>
    ''' Deletes a scheduler job by name through the late-bound "VSSSCHEDULEMGR.JobScheduler" COM
    ''' object. With On Error Resume Next, Err is checked after each COM step, and a failure is
    ''' logged and skips everything after it. The result is True once a job with a matching name is
    ''' found, even when DeleteTask reports failure (a message is shown instead). It is False when
    ''' there is no match or when an earlier step failed.
    ''' </summary>
    Protected Function DeleteSelectedTask(ByVal taskName As String) As Boolean
        On Error Resume Next
        Dim objTaskSched As Object = Nothing, objTasks As Object = Nothing
        Dim objTask As Object = Nothing, objNameArray As Object = Nothing
        Dim intCount As Integer, objSched As Object = Nothing
        Dim bDeleted As Boolean = False

        ' Err is cleared so the check after CreateObject sees only errors from creating the
        ' object.
        Err.Clear()
        'Create an instance of VSSSchedulerMgr control.
        objSched = CreateObject("VSSSCHEDULEMGR.JobScheduler")

        'Check for object NULL or error creating instance.
        If Err.Number Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Description)
        Else
            'Get the handle of the control used to automate scheduler service.
            objSched.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"

            'Check handle retrieval success
            If Err.Number Then
                ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Description)
            Else
                ' Cleared again so the next check reflects only the GetTasks call.
                Err.Clear()
                'Call GetTasks to retrieve displayName of existing tasks.
                objTasks = objSched.GetTasks(objTaskSched)

                'Check success of calling GelTaskList.
                If Err.Number Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Description)
                Else
                    ' ".job" is appended when missing, and the match below ignores case. Example:
                    ' "Nightly" becomes "Nightly.job" and matches a listed "NIGHTLY.JOB". This
                    ' suffix check itself is case-sensitive, so "Nightly.JOB" becomes
                    ' "Nightly.JOB.job".
                    If Not taskName.EndsWith(".job") Then
                        taskName &= ".job"
                    End If
                    If Not objTasks Is Nothing Then
                        ' Only the first matching name is acted on, and Exit For stops the scan.
                        For intCount = 0 To UBound(objTasks)
                            'convert to lower case to compare with the given input
                            If LCase(objTasks(intCount)) = LCase(taskName) Then
                                bDeleted = objSched.DeleteTask(taskName)
                                If bDeleted Then
                                Else
                                    MessageBox.Show("'" & taskName & "' is not able to Delete.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                                ' Forcing True here means the result reports that a match was
                                ' found, not that the deletion succeeded.
                                bDeleted = True
                                DeleteSelectedTask = bDeleted
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If
        End If

        ' The COM references are dropped whether or not an error occurred along the way.
        If Not objTasks Is Nothing Then
            objTasks = Nothing
        End If
        If Not objSched Is Nothing Then
            objSched = Nothing
        End If
        If Not objTaskSched Is Nothing Then
            objTaskSched = Nothing
        End If

    End Function

#End Region

#Region "Cancel"
    ''' <summary>
    ''' Closes the wizard, with the same one-click IsSpaceClick guard as the Next button. Any error
    ''' from closing is only logged.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        'Closes the Window
        Try
            If IsSpaceClick Then
                IsSpaceClick = False
                Exit Sub
            End If
            Me.Close()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try

    End Sub

#End Region

End Class

' Reads and describes scheduled tasks for the export form through a late-bound COM object created
' from the "VSSSCHEDULEMGR.JobScheduler" ProgID. LoadTaskScheduleDetails pulls one task's job
' definition and first schedule into the form's schedule controls and AdvancedScheduleDetails.
' GetTaskSchedulePropertiesforFinalStep goes the other way, turning the current control state into
' a one-line human-readable summary. GetTaskExistsinTaskManager asks the scheduler whether a named
' job exists and launches ARKIISTaskRunner.exe. The index of cmbSchedule (0 Daily, 1 Weekly, 2
' Monthly, 3 Once, 4 startup, 5 logon, 6 idle) is the shared key: the loader sets it and the
' summary branches on it, alongside the shared selectedMonths and AdvancedScheduleDetails state.
Imports System.Data.OleDb
Imports System.Reflection
Imports Microsoft.Win32
Imports Pelvera.ARKIIS.Common
Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Application.Logging

Partial Public Class frmPowerExport
    Inherits System.Windows.Forms.Form

#Region "Controls"
#End Region

#Region "Variables"
#End Region

#Region "Methods"
    ''' <summary>
    ''' Loads scheduled task details for selected task.
    ''' </summary>
    ''' <param name="taskName">Task to be loaded for schedule details.</param>
    Private Sub LoadTaskScheduleDetails(ByVal taskName As String)
        ' With Resume Next, a failing COM call does not stop the method; execution continues with
        ' the next statement, and Err is inspected only at the chosen checkpoints below.
        On Error Resume Next
        Dim retrievedRunAs As String
        Dim objVSSScheduleJobDef As Object
        Dim ctr As Object
        Dim minutes As Object
        Dim months As Object
        Dim dow As Object
        Dim weeks As Object
        Dim scheduleObj As Object
        Dim objJobScheduler As Object
        Dim objTasks As Object
        Dim objSchedule As Object
        Dim dummyObj As Object
        Dim icount As Object
        Dim idleCount As Object
        Dim flag As Object
        Dim timeInterval As Object
        Dim durationInfo As Object
        Dim result As Boolean
        Dim isRepeatNeeded As Object
        objVSSScheduleJobDef = Nothing
        ctr = Nothing
        months = Nothing
        icount = Nothing
        idleCount = Nothing
        minutes = Nothing
        objJobScheduler = Nothing
        dow = Nothing
        weeks = Nothing
        scheduleObj = Nothing
        objTasks = Nothing
        objSchedule = Nothing
        dummyObj = Nothing
        flag = Nothing
        isRepeatNeeded = Nothing
        durationInfo = Nothing
        timeInterval = Nothing

        ' The wait cursor is reset to the default at the end of the method.
        Cursor.Current = Cursors.WaitCursor

        ' An existing task is being shown, so the RunAs box starts empty and the task name is made
        ' read-only with the control colour so it looks disabled.
        txtRunAs.Text = ""
        txtTaskName.ReadOnly = True
        txtTaskName.BackColor = Color.FromKnownColor(KnownColor.Control)
        ' Err is cleared so the test below reflects only creating the scheduler and setting its
        ' handle.
        Err.Clear()
        objJobScheduler = CreateObject("VSSSCHEDULEMGR.JobScheduler")
        objJobScheduler.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"
        If Err.Number = 0 Then
            txtTaskName.Text = taskName
            Err.Clear()

            ' The job is looked up by name; on failure, only runtime errors 53 and 91 produce the
            ' "renamed or deleted" message and leave the method, while other errors skip the rest
            ' of the loading.
            objVSSScheduleJobDef = objJobScheduler.Job(taskName)
            If Err.Number <> 0 Then
                If Err.Number = 53 Or Err.Number = 91 Then
                    MessageBox.Show("Unable to find the scheduled task '" & taskName & "'. It may renamed or deleted by the user.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
            Else

                ' Only the first schedule of the job is read; if it is Nothing, none of the
                ' schedule controls are filled.
                scheduleObj = objVSSScheduleJobDef.Schedule(1)
                If Not scheduleObj Is Nothing Then
                    txtTaskName.Text = taskName
                    Dim Daily As Boolean
                    Daily = False
                    Err.Clear()
                    ' The account is read separately so a failure here only shows a message and
                    ' loading continues with an empty account.
                    retrievedRunAs = CStr(objVSSScheduleJobDef.account)
                    If Err.Number <> 0 Then
                        MessageBox.Show("Unable to get the account information for the task '" & taskName & "'. ", "ARKIIS")
                    End If
                    txtRunAs.Text = retrievedRunAs
                    If txtRunAs.Text = "" Then
                        ' An empty account falls back to the current user as DOMAIN\USER from the
                        ' environment.
                        txtRunAs.Text = Environ("USERDOMAIN") & "\" & Environ("USERNAME")
                    End If
                    ' Schedule types below 3 map straight to combo indexes; higher types shift
                    ' down by one, so types 2 and 3 both land on index 2 ("Monthly") and type 4
                    ' lands on index 3 ("Once"). The Monthly branch below tells types 2 and 3
                    ' apart.
                    cmbSchedule.SelectedIndex = IIf(scheduleObj.ScheduleType < 3, scheduleObj.ScheduleType, scheduleObj.ScheduleType - 1)
                    Err.Clear()

                    ' Branches on the displayed combo text, so these strings must match the
                    ' combo's item texts exactly.
                    Select Case cmbSchedule.Text
                        Case "Daily"
                            ' The day interval comes back through the by-reference ctr argument.
                            objVSSScheduleJobDef.GetDaysInterval(ctr)
                            numDaily.Value = CDec(ctr)
                        Case "Weekly"
                            ' The week interval and the day-of-week value both come back by
                            ' reference; the days are handed on as a string.
                            objVSSScheduleJobDef.GetWeekInfo(ctr, dow)
                            numWeekly.Value = CDec(ctr)
                            SetWeeklyTaskDetails(CStr(dow))
                        Case "Monthly"
                            ' Type 2 is the day-of-month form; any other type reaching this branch
                            ' is the "which weekday of which week" form.
                            If scheduleObj.ScheduleType = 2 Then
                                rdoDay.Checked = True
                                ' The handler is called directly so the dependent controls update
                                ' as if the user had clicked the option.
                                rdoDay_CheckedChanged(rdoDay, New System.EventArgs)
                                objVSSScheduleJobDef.GetMonthlyDateInfo(ctr, months)
                                ' A blank months value leaves selectedMonths with whatever it held
                                ' before.
                                If months.ToString.Trim <> "" Then
                                    selectedMonths = months.ToString
                                End If
                                numMonths.Value = CDec(ctr)


                            Else
                                rdoMonths.Checked = True
                                rdoMonths_CheckedChanged(rdoMonths, New System.EventArgs)
                                Dim weekNumber As Object
                                Dim weekDayIndex As Object
                                ' Week, weekday and months come back by reference; the week and
                                ' weekday values are used directly as combo indexes.
                                objVSSScheduleJobDef.GetMonthlyDOWInfo(weeks, dow, months)
                                If months.ToString.Trim <> "" Then
                                    selectedMonths = months.ToString
                                End If
                                cmbWeeks.SelectedIndex = CInt(weeks)
                                cmbWeekDay.SelectedIndex = CInt(dow)
                            End If
                        Case "Once"
                            ' Only the start date of the schedule is used for a one-time task.
                            dtpOnce.Value = CDate(scheduleObj.StartDate)
                        Case "At System Startup"
                            ' The index is set explicitly so the second Select below falls into
                            ' Case Else for the startup, logon and idle types.
                            cmbSchedule.SelectedIndex = 4
                        Case "At Logon"
                            cmbSchedule.SelectedIndex = 5
                        Case "When idle"
                            cmbSchedule.SelectedIndex = 6
                            ' The first idle value goes into NumericUpDown2, which the summary
                            ' treats as minutes.
                            objVSSScheduleJobDef.GetTaskIdleTime(icount, idleCount)
                            NumericUpDown2.Value = CDec(icount)
                    End Select
                    If Err.Number <> 0 Then
                    End If
                    ' Errors from the type-specific reads above are discarded before the start,
                    ' end and repeat details are read.
                    Err.Clear()
                    Select Case cmbSchedule.SelectedIndex
                        Case 0, 1, 2
                            ' Daily, weekly and monthly schedules carry start date, start time,
                            ' end date and repeat settings, with the start date editable.
                            AdvancedScheduleDetails.StartDate = scheduleObj.StartDate
                            dtpStartTime.Text = scheduleObj.StartTime
                            ' The schedule counts as having an end date whenever EndDate is a
                            ' non-empty string.
                            AdvancedScheduleDetails.IsScheduleHaveEndDate = scheduleObj.EndDate <> ""
                            AdvancedScheduleDetails.EndDate = CStr(scheduleObj.EndDate)
                            ' Repeat count and duration are written straight into
                            ' AdvancedScheduleDetails by reference; the third value is a repeat
                            ' flag.
                            scheduleObj.GetRepeatTask(AdvancedScheduleDetails.RepeatCount, AdvancedScheduleDetails.RepeatDuration, isRepeatNeeded)
                            ' Repeat is on only when both values are non-zero: count 10 with
                            ' duration 60 gives True, while duration 0 gives False whatever the
                            ' count.
                            AdvancedScheduleDetails.Repeat = AdvancedScheduleDetails.RepeatDuration <> 0 And AdvancedScheduleDetails.RepeatCount <> 0
                            ' RepeatFlag keeps its earlier value if the scheduler returned no
                            ' flag.
                            If isRepeatNeeded IsNot Nothing Then
                                AdvancedScheduleDetails.RepeatFlag = CInt(isRepeatNeeded)
                            End If
                            AdvancedScheduleDetails.IsStartDateEnabled = True
                        ' A one-time schedule reads the same details as above but leaves the start
                        ' date disabled, since the date comes from dtpOnce.
                        Case 3
                            AdvancedScheduleDetails.StartDate = scheduleObj.StartDate
                            dtpStartTime.Text = scheduleObj.StartTime
                            AdvancedScheduleDetails.IsScheduleHaveEndDate = scheduleObj.EndDate <> ""
                            AdvancedScheduleDetails.EndDate = CStr(scheduleObj.EndDate)
                            scheduleObj.GetRepeatTask(AdvancedScheduleDetails.RepeatCount, AdvancedScheduleDetails.RepeatDuration, isRepeatNeeded)
                            AdvancedScheduleDetails.Repeat = AdvancedScheduleDetails.RepeatDuration <> 0 And AdvancedScheduleDetails.RepeatCount <> 0
                            If isRepeatNeeded IsNot Nothing Then
                                AdvancedScheduleDetails.RepeatFlag = CInt(isRepeatNeeded)
                            End If

                            AdvancedScheduleDetails.IsStartDateEnabled = False
                        Case Else
                            ' Event-triggered schedules have no end date or repetition, so any
                            ' values left from a previously loaded task are cleared.
                            AdvancedScheduleDetails.IsScheduleHaveEndDate = False
                            AdvancedScheduleDetails.EndDate = String.Empty
                            AdvancedScheduleDetails.Repeat = False
                    End Select
                    If Err.Number <> 0 Then
                    End If
                    If Not scheduleObj Is Nothing Then
                        scheduleObj = Nothing
                    End If
                End If
            End If
        End If

        ' The COM references are dropped and a collection is forced before the cursor is restored.
        If Not objVSSScheduleJobDef Is Nothing Then
            objVSSScheduleJobDef = Nothing
        End If
        If Not objJobScheduler Is Nothing Then
            objJobScheduler = Nothing
        End If
        If Not ctr Is Nothing Then
            ctr = Nothing
        End If
        If Not icount Is Nothing Then
            icount = Nothing
        End If
        If Not idleCount Is Nothing Then
            idleCount = Nothing
        End If
        If Not minutes Is Nothing Then
            minutes = Nothing
        End If

        If Not months Is Nothing Then
            months = Nothing
        End If
        If Not dow Is Nothing Then
            dow = Nothing
        End If

        If Not weeks Is Nothing Then
            weeks = Nothing
        End If

        GC.Collect()
        Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' Gets the scheduled task details.
    ''' </summary>
    ''' <param name="retrievedRunAs">RunAs User if any.</param>
    Private Sub GetTaskSchedulePropertiesforFinalStep(ByRef retrievedRunAs As String)
        ' Builds the summary sentence into the by-reference retrievedRunAs; despite its name, that
        ' argument receives a schedule description, not an account.
        Dim objJobDef As Object
        Dim accountPassword As String
        Dim weeksIndex As Object
        Dim nextMonths As String
        Dim weeksCount As String
        Dim monthInfo As String
        Dim weekDayIndex As Object
        Dim iCount As Object
        Dim idleCount As Object
        Dim flag As Boolean
        Dim durationInfo As Object
        Dim timeInterval As Object
        Dim hGlobalMem As String
        Dim DBClass As New DataBase
        Dim counter As Integer

        Dim runEveryDow As String
        Dim strRunAt As String
        Dim strRunEvery As String
        Dim strRunAs As String
        Dim scheduleType As String
        Dim objSchedules As Object
        Dim objMonths As Object



        objMonths = Nothing
        flag = False
        durationInfo = Nothing
        timeInterval = Nothing
        hGlobalMem = String.Empty
        accountPassword = String.Empty
        objSchedules = Nothing
        nextMonths = Nothing
        weekDayIndex = Nothing
        iCount = Nothing
        idleCount = Nothing
        monthInfo = String.Empty
        weeksIndex = Nothing
        strRunAs = String.Empty
        strRunEvery = String.Empty
        runEveryDow = String.Empty
        strRunAt = String.Empty
        scheduleType = String.Empty
        Try
            '' Calculating the Schedule type
            counter = Me.cmbSchedule.SelectedIndex
            ' A missing start date is replaced with today's short date, and the change stays in
            ' AdvancedScheduleDetails after this method.
            If AdvancedScheduleDetails.StartDate = String.Empty Then
                AdvancedScheduleDetails.StartDate = FormatDateTime(Now, DateFormat.ShortDate)
            End If
            ' Any index outside 0 to 6, such as -1 when nothing is selected, matches no branch and
            ' leaves retrievedRunAs unchanged.
            If counter = 0 Then
                strRunEvery = "run on every " & CStr(Me.numDaily.Value) & " day(s)"
                ' With numDaily at 2 this yields "At <time>, run on every 2 day(s) ,starting
                ' <start date>" followed by a carriage return.
                retrievedRunAs = "At " & Me.dtpStartTime.Text & ", " & strRunEvery & " ,starting " & AdvancedScheduleDetails.StartDate & vbCr
                '' calculating Weekly Schedule Type
            ElseIf counter = 1 Then

                Dim objJobScheduleDef As Object
                objJobScheduleDef = Nothing
                ' selectedDays is read right after calling GetSelectedDays(False).
                GetSelectedDays(False)
                runEveryDow = selectedDays
                ' Pipe-separated day names become a lower-case comma list, so "Monday|Friday"
                ' becomes "monday,friday".
                If runEveryDow.Contains("|") Then
                    runEveryDow = Replace(runEveryDow, "|", ",")
                End If
                runEveryDow = LCase(runEveryDow)
                strRunEvery = "run on every " & runEveryDow & ", every " & CStr(Me.numWeekly.Value) & " week(s)"
                retrievedRunAs = "At " & Me.dtpStartTime.Text & ", " & strRunEvery & " ,starting " & AdvancedScheduleDetails.StartDate & vbCr
                '' calculating Monthly schedule type
            ElseIf counter = 2 Then
                Dim ChoosedMonths As String
                Dim alternatedmonths As Object
                alternatedmonths = Nothing
                ' The months chosen by the user, or loaded by LoadTaskScheduleDetails, are copied
                ' to ChooosedMonths and formatted the same way as the days.
                Me.ChooosedMonths = selectedMonths
                ChoosedMonths = Me.ChooosedMonths
                If ChoosedMonths.Contains("|") Then
                    ChoosedMonths = Replace(ChoosedMonths, "|", ",")
                End If
                ChoosedMonths = LCase(ChoosedMonths)
                ' If neither monthly option is checked, strRunEvery stays empty and only the time
                ' and start date appear.
                If Me.rdoDay.Checked = True Then
                    strRunEvery = "run on day " & CStr(Me.numMonths.Value) & " of " & ChoosedMonths

                ElseIf Me.rdoMonths.Checked = True Then
                    ' Produces text such as "run on the <week> <weekday>, every jan,jul" from the
                    ' two combos' displayed text.
                    strRunEvery = "run on the " & Me.cmbWeeks.Text & " " & Me.cmbWeekDay.Text & ", every " & ChoosedMonths
                End If
                retrievedRunAs = "At " & Me.dtpStartTime.Text & ", " & strRunEvery & " ,starting " & AdvancedScheduleDetails.StartDate & vbCr
                '' calculating once schedule type
            ElseIf counter = 3 Then
                strRunEvery = "run on single time"
                ' A one-time task shows the date from dtpOnce rather than
                ' AdvancedScheduleDetails.StartDate.
                retrievedRunAs = "At " & Me.dtpStartTime.Text & " " & strRunEvery & " ,starting " & FormatDateTime(CDate(Me.dtpOnce.Text), DateFormat.ShortDate) & vbCr
                '' calculating Run on System Startup schedule type
            ElseIf counter = 4 Then
                strRunEvery = "run on system start up"
                ' Startup and logon summaries have no time or date part.
                retrievedRunAs = "At system start up." & vbCr
                '' calculating Run on Logon Schedule type
            ElseIf counter = 5 Then
                strRunEvery = "run when user logs on"
                retrievedRunAs = "When user logs on." & vbCr
                '' calculating run on idle schedule type
            ElseIf counter = 6 Then
                ' With NumericUpDown2 at 10 the result is "When the computer is idle for 10
                ' minute(s)."
                strRunEvery = " for " & CStr(Me.NumericUpDown2.Value) & " minute(s)."
                retrievedRunAs = "When the computer is idle" & strRunEvery & vbCr
            End If

            ' Restores the default cursor after the summary is built.
            Cursor.Current = Cursors.Default
            DBClass = Nothing
        Catch ex As Exception
            ' Exceptions are logged and not rethrown, so the caller keeps whatever retrievedRunAs
            ' held when the failure happened.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Check whether the task is already exist or not.
    ''' </summary>
    ''' <param name="taskName">task name either created or modified.</param>
    ''' <returns>Returns true or false.</returns>
    Private Function GetTaskExistsinTaskManager(ByVal taskName As String) As Boolean
        ' Errors do not throw here; each step checks Err, and the function returns False unless
        ' the matching job is found.
        On Error Resume Next

        Dim objJobScheduler As Object
        Dim objTasks As Object
        Dim objSchedule As Object
        Dim dummyObj As Object
        Dim dbclass As New DataBase
        Dim ws As Object
        Dim i As Integer
        Dim flag As Boolean
        Dim j As Integer
        Dim message As String
        Dim returnValue As String
        Dim result As Boolean
        Dim hGlobalMem As String
        objJobScheduler = Nothing
        objTasks = Nothing
        dummyObj = Nothing
        result = False
        dbclass = New DataBase
        ws = Nothing
        objSchedule = Nothing
        message = String.Empty
        i = 0
        returnValue = String.Empty
        Err.Clear()
        ' False is the default, so every early exit below reports that the task was not found.
        GetTaskExistsinTaskManager = False

        ' If the scheduler cannot be created or its handle cannot be set, the error is logged and
        ' False is returned.
        objJobScheduler = CreateObject("VSSSCHEDULEMGR.JobScheduler")
        If Err.Number <> 0 Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmTask Manager", MethodBase.GetCurrentMethod().Name, Err.Description)
            Exit Function
        End If
        objJobScheduler.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"
        If Err.Number <> 0 Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmTask Manager", MethodBase.GetCurrentMethod().Name, Err.Description)
            Exit Function
        End If
        Err.Clear()
        ' GetTasks returns an array of job names; dummyObj is passed only to satisfy the call.
        objTasks = objJobScheduler.GetTasks(dummyObj)
        ' With no tasks at all, False is returned (the wizard stays open on its summary).
        If UBound(objTasks) < 0 Then
            GetTaskExistsinTaskManager = False
            Exit Function
        End If
        ' Scheduler entries are compared with their ".job" suffix, so a name such as "Nightly" is
        ' looked up as "Nightly.job".
        If Not taskName.EndsWith(".job") Then
            taskName = taskName & ".job"
        End If
        If Err.Number <> 0 Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmTask Manager", MethodBase.GetCurrentMethod().Name, Err.Description)
        ElseIf Not objTasks Is Nothing Then
            ' Names are compared with plain string equality against each entry of the array.
            For j = 0 To UBound(objTasks)
                returnValue = objTasks(j)
                If returnValue = taskName Then
                    Dim objVssScheduleJobDef As Object
                    Dim objVSSScheduleJob As Object
                    objVssScheduleJobDef = objJobScheduler.job(returnValue)
                    objVSSScheduleJob = objVssScheduleJobDef.schedule(1)
                    ' A job with the right name counts only if its application path is the
                    ' product's program folder plus "\ARKIISTaskRunner.exe"; a same-named job
                    ' running any other program leaves the result False.
                    If objVssScheduleJobDef.ApplicationName = Product.GetApplicationProgramFilePath() & "\ARKIISTaskRunner.exe" Then
                        GetTaskExistsinTaskManager = True
                        Exit Function
                    End If
                End If
            Next j
        End If


        ' References are released before returning False.
        If Not objTasks Is Nothing Then
            objTasks = Nothing
        End If
        If Not objJobScheduler Is Nothing Then
            objJobScheduler = Nothing
        End If
        If Not dummyObj Is Nothing Then
            dummyObj = Nothing
        End If
        dbclass = Nothing

    End Function
#End Region


    ''' <summary>
    ''' Triggers when the task is about to start.
    ''' </summary>
    ''' <param name="sender">Sender obj.</param>
    ''' <param name="e">Process Start event.</param>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        ' Wired through Handles to the ProcessStart event of processStatusUpdater; any exception
        ' raised inside the Try is logged under the form and method name and not passed on.
        Try

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", MethodBase.GetCurrentMethod().Name, ex.Message)

        End Try

    End Sub


End Class

' Creates a scheduled job through the late-bound "VSSSCHEDULEMGR.JobScheduler" COM object and
' builds a readable summary of the schedule chosen on the form. CreateTask and
' RetrieveTaskProperties both branch first on cmbSchedule's text to pick the schedule kind, then
' on its index to set or describe start and end dates. They share state through the form fields
' selectedDays, ChooosedMonths and AdvancedScheduleDetails. GetTempSelectedMonths shortens a
' pipe-separated month list for the summary.
Imports Pelvera.ARKIIS.Common.ExportHelper
Imports Pelvera.ARKIIS.Common
Imports Pelvera.Office.Application.Logging
Imports System.Resources
Partial Public Class frmPowerExport
    Inherits System.Windows.Forms.Form



#Region "Methods"

#Region "Scheduling"

#Region "CreateTask"

    ''' <summary>
    ''' Returns True only when no COM error is pending after saving. The taskName argument is
    ''' replaced by the trimmed txtTaskName text before use.
    ''' </summary>
    Private Function CreateTask(ByVal taskName As String) As Boolean

        ' Lets queued UI messages run before the wait cursor appears and the COM calls block the
        ' thread.
        Application.DoEvents()
        ' From here each failing late-bound call falls through to the next line, so failures are
        ' found only through the Err.Number checks below.
        On Error Resume Next

        Dim jobScheduler As Object = Nothing
        Dim task As Object = Nothing
        Dim schedule As Object = Nothing
        Dim monthSelect As frmSelectmonths

        ' Built only so that its ChooosedMonths value can be read in the Monthly case; every exit
        ' path below disposes it.
        monthSelect = New frmSelectmonths(IsEditMode, selectedMonths)

        Cursor.Current = Cursors.WaitCursor

        Err.Clear()
        CreateTask = False
        jobScheduler = CreateObject("VSSSCHEDULEMGR.JobScheduler")
        'Create a new task
        taskName = Trim(txtTaskName.Text)
        ' Clears earlier errors so that the check below reflects only the handle assignment.
        Err.Clear()
        jobScheduler.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"

        If Err.Number Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", Reflection.MethodBase.GetCurrentMethod.Name, Err.Description)
        Else

            ' The task is added, then opened by name for editing; the properties below are set on
            ' that edit object.
            jobScheduler.Addtask(taskName)
            task = jobScheduler.EditTask(taskName)
            ' Clears errors from adding and opening the task, so the next check covers the
            ' account, password, program path and schedule lookup.
            Err.Clear()
            'set username
            task.account = txtRunAs.Text

            'set password
            task.Password = Password
            'Set the application
            task.ApplicationName = Product.GetApplicationProgramFilePath() & "\ARKIISTaskRunner.exe"
            'Set the Parameters
            task.Parameters = """" & taskName & """" & " " & """" & "1" & """"

        End If

        ' Errors from any step since the last Err.Clear also stop the schedule from being
        ' configured and saved.
        schedule = task.EditSchedule(1)
        If Err.Number Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", Reflection.MethodBase.GetCurrentMethod.Name, Err.Description)
        Else
            ' Matches the displayed text, so these strings must equal the combo box items exactly.
            Select Case cmbSchedule.Text
                Case "Daily"
                    schedule.ScheduleType = SCHEDTYPE.DAILY
                    schedule.SetDaysInterval(Val(numDaily.Value))
                Case "Weekly"

                    ' An empty result means no weekday box is checked, and the method returns
                    ' before anything is saved.
                    selectedDays = GetSelectedDays(False)
                    If selectedDays = String.Empty Then
                        MsgBox("Invalid weekly task. Ensure one of more days are checked", vbExclamation, "ARKIIS")
                        monthSelect.Dispose()
                        Return False
                    End If
                    schedule.ScheduleType = SCHEDTYPE.WEEKLY
                    schedule.SetWeekInfo(Val(numWeekly.Value), selectedDays)


                Case "Monthly"

                    ' Falls back to selectedMonths when the month dialog holds no selection; the
                    ' list is upper-cased before being passed on.
                    ChooosedMonths = monthSelect.ChooosedMonths
                    If ChooosedMonths = String.Empty Then
                        ChooosedMonths = selectedMonths
                    End If
                    ' rdoDay chooses a fixed day number of the month; otherwise the week ordinal
                    ' and weekday combo indexes are passed.
                    If rdoDay.Checked = True Then
                        schedule.ScheduleType = SCHEDTYPE.MONTHLY_DATE
                        schedule.SetMonthlyDateInfo(Val(numMonths.Value), UCase(ChooosedMonths))
                    Else
                        schedule.ScheduleType = SCHEDTYPE.MONTHLY_DOW
                        schedule.SetMonthlyDOWInfo(cmbWeeks.SelectedIndex, cmbWeekDay.SelectedIndex, UCase(ChooosedMonths))
                    End If


                Case "Once"
                    schedule.ScheduleType = SCHEDTYPE.ONCE
                    schedule.StartDate = dtpOnce.Value
                Case "At System Startup"
                    schedule.ScheduleType = SCHEDTYPE.ONSTART
                Case "At Logon"
                    schedule.ScheduleType = SCHEDTYPE.ONLOGON
                Case "When idle"
                    schedule.ScheduleType = SCHEDTYPE.ONIDLE
                    ' Passes both the chosen idle time and the control's minimum value.
                    task.SetTaskIdleTime(Val(NumericUpDown2.Value), Val(NumericUpDown2.Minimum))
            End Select

            ' Indexes 0 to 2 take the start date, optional end date and repeat settings from
            ' AdvancedScheduleDetails; index 3 keeps only the start time and repeat settings; any
            ' other index clears dates and repetition.
            Select Case cmbSchedule.SelectedIndex

                Case 0, 1, 2

                    schedule.StartDate = AdvancedScheduleDetails.StartDate
                    schedule.StartTime = GetFormattedTime(dtpStartTime.Text)
                    If AdvancedScheduleDetails.IsScheduleHaveEndDate Then
                        schedule.EndDate = AdvancedScheduleDetails.EndDate
                    Else
                        ' An empty string is assigned when the schedule has no end date.
                        schedule.EndDate = ""
                    End If

                    If AdvancedScheduleDetails.Repeat Then
                        schedule.SetRepeatTask(AdvancedScheduleDetails.RepeatDuration, AdvancedScheduleDetails.RepeatCount, AdvancedScheduleDetails.RepeatFlag)
                    Else
                        ' Zeroes are passed when repetition is off.
                        schedule.SetRepeatTask(0, 0, 0)
                    End If

                Case 3
                    schedule.StartTime = GetFormattedTime(dtpStartTime.Text)
                    schedule.StartDate = ""
                    schedule.EndDate = ""
                    If AdvancedScheduleDetails.Repeat Then
                        schedule.SetRepeatTask(AdvancedScheduleDetails.RepeatDuration, AdvancedScheduleDetails.RepeatCount, AdvancedScheduleDetails.RepeatFlag)
                    Else
                        schedule.SetRepeatTask(0, 0, 0)
                    End If
                Case Else

                    schedule.StartDate = ""
                    schedule.EndDate = ""
                    schedule.SetRepeatTask(0, 0, 0)
            End Select

            'Save the task
            jobScheduler.SaveTask()
        End If
        ' Any error still pending here, including one from SaveTask, is reported and makes the
        ' result False.
        If Err.Number Then
            MessageBox.Show("Unable to save the task due to the following error: " + vbNewLine + vbNewLine + Err.Description, "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)
            CreateTask = False
        Else
            CreateTask = True
        End If

        ' Drops the late-bound references to the COM objects.
        If Not jobScheduler Is Nothing Then jobScheduler = Nothing
        If Not task Is Nothing Then task = Nothing
        If Not schedule Is Nothing Then schedule = Nothing
        monthSelect.Dispose()

        Cursor.Current = Cursors.Default

    End Function

#End Region

#Region "Retrieve Task Properties"

    ''' <summary>
    ''' Writes a one-line description of the schedule into taskProperties. For example, a Daily
    ''' schedule with an interval of 2 produces "At &lt;time&gt; every 2 day(s)," followed by the
    ''' start date.
    ''' </summary>
    Private Sub RetrieveTaskProperties(ByVal taskName As String, ByRef taskProperties As String)
        Dim monthSelect As frmSelectmonths
        monthSelect = New frmSelectmonths(IsEditMode, selectedMonths)
        Try
            Cursor.Current = Cursors.WaitCursor
            Dim formatedMonths As String
            Select Case cmbSchedule.Text
                Case "Daily"
                    taskProperties = "At " & dtpStartTime.Text & " every " & Val(numDaily.Value).ToString & " day(s),"
                Case "Weekly"
                    selectedDays = GetSelectedDays(True)
                    If selectedDays = String.Empty Then
                        MsgBox("Invalid weekly task. Ensure one of more days are checked", vbExclamation, "ARKIIS")
                        ' Leaves taskProperties unchanged; the Finally block still disposes the
                        ' month dialog.
                        Exit Sub
                    End If

                    taskProperties = "At " & dtpStartTime.Text & " every " & selectedDays & " of every " & Val(numWeekly.Value) & " week(s),"

                Case "Monthly"
                    ChooosedMonths = monthSelect.ChooosedMonths
                    If ChooosedMonths = String.Empty Then
                        ' Unlike CreateTask, the fallback here is tempselectedMonths.
                        ChooosedMonths = tempselectedMonths
                    End If
                    formatedMonths = String.Empty
                    formatedMonths = GetTempSelectedMonths(ChooosedMonths)

                    If rdoDay.Checked = True Then
                        ' When GetTempSelectedMonths returns an empty string, such as for a list
                        ' without a pipe, the unshortened month text is shown instead.
                        taskProperties = "At " & dtpStartTime.Text & " on day " & Val(numMonths.Value) & " of  " & IIf(formatedMonths = String.Empty, ChooosedMonths, formatedMonths) & ","
                    Else
                        taskProperties = "At " & dtpStartTime.Text & " on the " & cmbWeeks.SelectedItem & " " & cmbWeekDay.SelectedItem & " of  " & IIf(formatedMonths = String.Empty, ChooosedMonths, formatedMonths) & ","
                    End If
                Case "Once"
                    taskProperties = "At " & dtpStartTime.Text & " on " & FormatDateTime(dtpOnce.Value, DateFormat.ShortDate)
                Case "At System Startup"
                    taskProperties = "Run at system startup"
                Case "At Logon"
                    taskProperties = "Run at user logon"
                Case "When idle"
                    taskProperties = "Run when idle"
            End Select
            Select Case cmbSchedule.SelectedIndex

                Case 0, 1, 2

                    ' Without an advanced start date, the date part of dtpStartTime is used.
                    If AdvancedScheduleDetails.StartDate.Trim() = String.Empty Then
                        taskProperties = taskProperties & " starting " & FormatDateTime(dtpStartTime.Value, DateFormat.ShortDate)
                    Else
                        ' The stored date strings are converted with CType; if the conversion
                        ' fails, the Catch block empties taskProperties.
                        taskProperties = taskProperties & " starting " & FormatDateTime(CType(AdvancedScheduleDetails.StartDate, Date), DateFormat.ShortDate)
                    End If
                    If AdvancedScheduleDetails.IsScheduleHaveEndDate Then
                        taskProperties = taskProperties & ", ending " & FormatDateTime(CType(AdvancedScheduleDetails.EndDate, Date), DateFormat.ShortDate)
                    End If
            End Select

        Catch ex As Exception
            taskProperties = String.Empty
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            Cursor.Current = Cursors.Default
        Finally
            monthSelect.Dispose()
            monthSelect = Nothing
            Cursor.Current = Cursors.Default
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Turns a list such as "January|March" into "jan, mar". The list is lower-cased and split on
    ''' pipes, and the first three letters of each name are joined with ", ". Input without a pipe
    ''' leaves the array Nothing, and the loop then throws, so the result is an empty string.
    ''' </summary>
    Private Function GetTempSelectedMonths(ByVal choosedMonths As String) As String
        Dim SelectedMonths() As String = Nothing
        Dim months As String = String.Empty
        Try
            If choosedMonths.Trim().Contains("|") Then
                SelectedMonths = choosedMonths.ToLower().Split("|"c)
            End If
            Dim month As String
            For Each month In SelectedMonths
                months += month.Trim().Substring(0, 3) + ", "
            Next
            ' LastIndexOf is taken on the untrimmed text. For "jan, mar, " it is 8, which cuts the
            ' trimmed "jan, mar," back to "jan, mar".
            months = months.Trim().Substring(0, months.LastIndexOf(","))
        Catch ex As Exception
            months = String.Empty
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            SelectedMonths = Nothing
            ' Assigned in Finally, so an error returns the empty string set in Catch.
            GetTempSelectedMonths = months
        End Try
    End Function



#End Region

#End Region
End Class

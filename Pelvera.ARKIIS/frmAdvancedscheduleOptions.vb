' Lets the user edit an AdvancedScheduleInfo's start and end dates, repeat interval, repeat
' duration and stop-at-time flag, and writes them back when OK is pressed. The constructor stores
' the info object. Load copies its values into the controls. Activated then sets the date
' controls' enabled state from IsStartDateEnabled. The repeat check box handlers enable or grey
' out the interval and duration inputs as one group. OK runs GetAdvancedSchedule, which converts
' the controls back to minutes, validates them and sets DialogResult. The info object stores
' interval and duration as minutes, but the form shows them as a number plus a unit choice and as
' hours plus minutes.
Imports System.Windows.Forms
Imports Pelvera.Office.Application.Logging

Public Class frmAdvancedscheduleOptions

    ''' <summary>
    ''' SetDefaultValuesIntoControls and the Activated handler read this field, and
    ''' GetAdvancedSchedule writes to it, so after a successful OK it holds the edited schedule.
    ''' </summary>
    Public advancedScheduleDetails As AdvancedScheduleInfo
    Public StoredSchedule As Object

    'Advanced Schedule information  holded by this instance field
    Public storedInformation As New StoredScheduleInformation

    ''' <summary>
    ''' The field is assigned here, before the form is shown, so it is already set when Load and
    ''' Activated read it.
    ''' </summary>
    Sub New(ByVal scheduleInformation As AdvancedScheduleInfo)
        InitializeComponent()
        Me.advancedScheduleDetails = scheduleInformation
    End Sub

    ''' <summary>
    ''' The Boolean result of GetAdvancedSchedule is ignored; whether the dialog closes depends only
    ''' on whether that method sets DialogResult. A failed validation leaves DialogResult unset, so
    ''' the dialog stays open for correction.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        Try
            GetAdvancedSchedule()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmAdvancedscheduleOptions", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' When this form is already the active form, Activated is left for the runtime to raise, so
    ''' the handler does not run twice at startup.
    ''' </summary>
    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        ' Mono raises Activated only through a window manager, and xvfb-run has none: a dialog that
        ' is not the active form when it is shown gets its Activated here, before Shown as on Windows.
        If Not Object.ReferenceEquals(Form.ActiveForm, Me) Then OnActivated(System.EventArgs.Empty)
        MyBase.OnShown(e)
    End Sub

    Private Sub frmAdvancedscheduleOptions_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        Try
            ' CheckState converts to Boolean here: Unchecked gives False, and Checked or
            ' Indeterminate gives True.
            dtpEndDate.Enabled = chkEndDate.CheckState
            ChkRepeatTask_CheckStateChanged(chkRepeatTask, New System.EventArgs())

            lblAdvancedStartDate.Enabled = advancedScheduleDetails.IsStartDateEnabled
            chkEndDate.Enabled = advancedScheduleDetails.IsStartDateEnabled
            dtpEndDate.Enabled = advancedScheduleDetails.IsStartDateEnabled
            dtpStartDate.Enabled = advancedScheduleDetails.IsStartDateEnabled
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmAdvancedscheduleOptions", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Load runs before the first Activated, so the controls already hold the stored values when
    ''' the enabling rules are applied.
    ''' </summary>
    Private Sub frmAdvancedscheduleOptions_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            SetDefaultValuesIntoControls()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmAdvancedscheduleOptions", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' lblEvery.Enabled is the single repeat flag; every repeat-related control copies it so they
    ''' all enable and disable together.
    ''' </summary>
    Private Sub ChkRepeatTask_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkRepeatTask.CheckStateChanged
        Try

            lblEvery.Enabled = (chkRepeatTask.CheckState = CheckState.Checked)
            lblEvery.Refresh()
            lblDuration.Refresh()
            num.Enabled = lblEvery.Enabled
            cmbHourormin.Enabled = lblEvery.Enabled
            ' Both system colours are converted to OLE values so IIf can pick one: the window
            ' colour when enabled, the grey control colour when disabled.
            cmbHourormin.BackColor = System.Drawing.ColorTranslator.FromOle(IIf(lblEvery.Enabled, System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.Window), System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.Control)))
            ' Turning repeat on with no unit selected picks index 0, so the save step multiplies
            ' the number by 1 rather than by 60.
            If lblEvery.Enabled And cmbHourormin.SelectedIndex = -1 Then
                cmbHourormin.SelectedIndex = 0
            End If

            lblUntil.Enabled = lblEvery.Enabled
            lblHour.Enabled = lblEvery.Enabled
            numHours.Enabled = lblEvery.Enabled
            numMinutes.Enabled = lblEvery.Enabled
            lblMinutes.Enabled = lblEvery.Enabled

            chkStopatTime.Enabled = lblEvery.Enabled
            cmbHourormin.BackColor = System.Drawing.ColorTranslator.FromOle(IIf(lblEvery.Enabled, System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.Window), System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.Control)))

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmAdvancedscheduleOptions", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The body is the same as the CheckStateChanged handler. A click raises both events, so the
    ''' same state is applied twice with the same result.
    ''' </summary>
    Private Sub chkRepeatTask_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRepeatTask.CheckedChanged
        Try

            lblEvery.Enabled = (chkRepeatTask.CheckState = CheckState.Checked)
            lblEvery.Refresh()
            lblDuration.Refresh()
            num.Enabled = lblEvery.Enabled
            cmbHourormin.Enabled = lblEvery.Enabled

            cmbHourormin.BackColor = System.Drawing.ColorTranslator.FromOle(IIf(lblEvery.Enabled, System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.Window), System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.Control)))
            If lblEvery.Enabled And cmbHourormin.SelectedIndex = -1 Then
                cmbHourormin.SelectedIndex = 0
            End If

            lblUntil.Enabled = lblEvery.Enabled
            lblHour.Enabled = lblEvery.Enabled
            numHours.Enabled = lblEvery.Enabled
            numMinutes.Enabled = lblEvery.Enabled
            lblMinutes.Enabled = lblEvery.Enabled

            chkStopatTime.Enabled = lblEvery.Enabled
            cmbHourormin.BackColor = System.Drawing.ColorTranslator.FromOle(IIf(lblEvery.Enabled, System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.Window), System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.Control)))

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmAdvancedscheduleOptions", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Closes without touching advancedScheduleDetails; under ShowDialog this leaves the result as
    ''' Cancel.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Uses the same Boolean conversion as the Activated handler, so the end picker follows the box
    ''' on each toggle.
    ''' </summary>
    Private Sub chkEndDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEndDate.CheckedChanged
        Try
            dtpEndDate.Enabled = chkEndDate.CheckState
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmAdvancedscheduleOptions", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    Private Sub cmbHourormin_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbHourormin.SelectedIndexChanged
        Try
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmAdvancedscheduleOptions", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Lets through only digits and backspace (character 8). A fifth digit is refused once the text
    ''' has 4 characters, while backspace always passes so the field can shrink.
    ''' </summary>
    Private Sub numHours_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles numHours.KeyPress
        Try
            If Not (Char.IsNumber(e.KeyChar)) And Not Asc(e.KeyChar) = 8 Then
                e.Handled = True
            Else
                If Len(numHours.Text) = 4 And Char.IsNumber(e.KeyChar) Then
                    e.Handled = True
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmAdvancedscheduleOptions", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Backs up the four-digit key limit for values that arrive other than by keystrokes.
    ''' </summary>
    Private Sub numHours_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numHours.ValueChanged
        Try
            If numHours.Value > 9999 Then
                numHours.Value = 9999
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmAdvancedscheduleOptions", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the same digit and four-character rules as numHours_KeyPress, for the repeat
    ''' interval.
    ''' </summary>
    Private Sub num_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles num.KeyPress
        Try
            If Not (Char.IsNumber(e.KeyChar)) And Not Asc(e.KeyChar) = 8 Then
                e.Handled = True
            Else
                If Len(num.Text) = 4 And Char.IsNumber(e.KeyChar) Then
                    e.Handled = True
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmAdvancedscheduleOptions", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the same 9999 cap as numHours_ValueChanged, for the repeat interval.
    ''' </summary>
    Private Sub num_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles num.ValueChanged
        Try
            If num.Value > 9999 Then
                num.Value = 9999
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmAdvancedscheduleOptions", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Minutes allow only two digits; the KeyUp and ValueChanged handlers enforce the 59 ceiling.
    ''' </summary>
    Private Sub numMinutes_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles numMinutes.KeyPress
        Try
            If Not (Char.IsNumber(e.KeyChar)) And Not Asc(e.KeyChar) = 8 Then
                e.Handled = True
            Else
                If Len(numMinutes.Text) = 2 And Char.IsNumber(e.KeyChar) Then
                    e.Handled = True
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmAdvancedscheduleOptions", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    Private Sub numMinutes_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles numMinutes.KeyUp
        Try
            If Not (Char.IsNumber(ChrW(e.KeyValue))) And Not Asc(e.KeyValue) = 8 Then
                e.Handled = True
            Else
                If Len(numMinutes.Text) = 2 And Char.IsNumber(ChrW(e.KeyValue)) Then
                    e.Handled = True
                End If
            End If
            ' Val reads the leading number of the text, so typing 75 is rewritten to 59 as soon as
            ' the key is released.
            If Val(numMinutes.Text) > 59 Then
                numMinutes.Text = 59
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmAdvancedscheduleOptions", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the controls from advancedScheduleDetails. A stored RepeatCount of 120 shows as 2 with
    ''' index 1, and 90 shows as 90 with index 0. When repeat is off, the fields get the defaults
    ''' 10, index 0, 1 hour and 0 minutes.
    ''' </summary>
    Friend Sub SetDefaultValuesIntoControls()
        Try
            With Me.advancedScheduleDetails
                ' An empty StartDate leaves the picker's current value. Any other string must
                ' parse with CDate, or the catch logs the error and the rest of the loading is
                ' skipped.
                If .StartDate <> "" Then
                    dtpStartDate.Value = CDate(.StartDate)
                End If

                If .IsScheduleHaveEndDate = True Then
                    dtpEndDate.Value = .EndDate
                    chkEndDate.CheckState = CheckState.Checked
                Else
                    chkEndDate.CheckState = CheckState.Unchecked
                End If

                chkRepeatTask.CheckState = IIf(.Repeat = True, CheckState.Checked, CheckState.Unchecked)


                If chkRepeatTask.CheckState = CheckState.Checked Then
                    ' Any multiple of 60, including 0, is shown with index 1 and divided by 60,
                    ' which is the reverse of the factor applied when saving.
                    If .RepeatCount Mod 60 = 0 Then
                        num.Text = .RepeatCount / 60
                        cmbHourormin.SelectedIndex = 1
                    Else
                        num.Text = .RepeatCount
                        cmbHourormin.SelectedIndex = 0
                    End If
                    ' Integer division splits the duration in minutes: 150 gives 2 hours and 30
                    ' minutes.
                    numHours.Text = .RepeatDuration \ 60
                    numMinutes.Text = .RepeatDuration Mod 60
                Else
                    num.Text = 10
                    cmbHourormin.SelectedIndex = 0
                    numHours.Text = 1
                    numMinutes.Text = 0
                End If

                If advancedScheduleDetails.RepeatFlag = 1 Then
                    chkStopatTime.Checked = True
                Else
                    chkStopatTime.Checked = False
                End If
                ' Setting CheckState to the value it already holds raises no event, so the handler
                ' is called directly to bring the enabled states in line.
                ChkRepeatTask_CheckStateChanged(chkRepeatTask, New System.EventArgs())
            End With
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmAdvancedscheduleOptions", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try

    End Sub

    Private Sub numMinutes_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numMinutes.ValueChanged
        Try
            If numMinutes.Value > 59 Then
                numMinutes.Value = 59
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmAdvancedscheduleOptions", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' DateSerial rolls February 29 over to March 1 in a year without that day, so the month stays
    ''' 2 only in leap years. If an exception occurs, the function returns False.
    ''' </summary>
    Public Function GetLeapYear(ByVal YYYY As Long) As Boolean
        Try
            Dim Day1 As String
            If Month(DateSerial(YYYY, 2, 29)) = 2 Then
                Day1 = "Leap Year"
                GetLeapYear = True
            Else
                Day1 = "Not Leap Year"
                GetLeapYear = False
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmAdvancedscheduleOptions", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Copies the controls into advancedScheduleDetails before validating them. A rejected entry
    ''' therefore leaves the date and repeat fields updated while RepeatFlag keeps its earlier
    ''' value. Returns True and sets DialogResult to OK only when both checks pass.
    ''' </summary>
    Private Function GetAdvancedSchedule() As Boolean
        Try
            With advancedScheduleDetails
                .StartDate = dtpStartDate.Value
                If chkEndDate.Checked = True Then
                    .IsScheduleHaveEndDate = True
                    .EndDate = dtpEndDate.Value
                Else
                    .IsScheduleHaveEndDate = False
                End If
                .Repeat = chkRepeatTask.CheckState = CheckState.Checked
                If chkRepeatTask.Checked Then
                    ' The interval is stored in minutes: 2 with index 1 gives 120, and 45 with
                    ' index 0 gives 45. Val gives 0 for text that starts with no number.
                    .RepeatCount = Val(num.Text) * IIf(cmbHourormin.SelectedIndex = 1, 60, 1)
                    .RepeatDuration = Val(numHours.Text) * 60 + Val(numMinutes.Text)

                End If
                Dim d As Long
                ' DateDiff counts day boundaries crossed from start to end, so an end before the
                ' start gives a negative count.
                d = DateDiff(DateInterval.Day, dtpStartDate.Value, dtpEndDate.Value)
                ' An end on the same day as the start gives d = 0, but it passes when both pickers
                ' show the same text. The check applies only when the end date is in use.
                If d <= 0 And dtpStartDate.Text <> dtpEndDate.Text And chkEndDate.Checked Then
                    MsgBox("The end date must be later than the start date.", MsgBoxStyle.Exclamation, "ARKIIS")
                    Return False
                End If
                ' Compares both values in minutes. An interval of 1 hour (60) with a duration of 1
                ' hour 0 minutes (60) is rejected, while 1 hour 1 minute (61) passes.
                If (Val(numHours.Text) * 60 + Val(numMinutes.Text) <= Val(num.Text) * IIf(cmbHourormin.SelectedIndex = 1, 60, 1)) And chkRepeatTask.Checked Then
                    MsgBox("The duration must be greater than the repetition interval.", MsgBoxStyle.Exclamation, "ARKIIS")
                    Return False
                End If

                ' RepeatFlag is written only after both checks pass: 1 means stop at the set time,
                ' 0 means do not.
                If chkStopatTime.Checked Then
                    .RepeatFlag = 1
                Else
                    .RepeatFlag = 0
                End If
            End With
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Return True

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmAdvancedscheduleOptions", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            ' Setting Cancel closes a modal dialog, so an unexpected error ends the dialog instead
            ' of leaving it open. The function then returns its default of False.
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Finally

        End Try
    End Function
End Class

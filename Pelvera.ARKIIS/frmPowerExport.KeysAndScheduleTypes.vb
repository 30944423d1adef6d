' Filters keyboard input for the power export form and declares the schedule types it uses. The
' task name box accepts only letters, digits, backspace and space, and rejects a space while the
' trimmed text is empty. The button handlers swallow the space bar and set the shared IsSpaceClick
' flag. InvalidTaskName screens reserved device names. AdvancedScheduleInfo carries advanced
' schedule settings, and its constructor resets them. Each handler sends any exception to ErrorLog
' with the form name and the current method name instead of rethrowing it.
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.FtpFileTransfer
Imports Pelvera.logger
Imports Pelvera.Office.Application.Smtp
Imports Pelvera.Office.Application.Security
Imports Pelvera.Office.Application.Schedule
Imports Microsoft.Win32
Partial Public Class frmPowerExport
    Inherits System.Windows.Forms.Form

    Private Sub txtTaskName_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTaskName.KeyPress
        Try

            ' The check is on the character alone, so punctuation and non-ASCII letters are
            ' refused; ChrW(8) is backspace and ChrW(32) is space.
            If ((e.KeyChar >= "0" And e.KeyChar <= "9") Or e.KeyChar = ChrW(8) Or e.KeyChar = ChrW(32) Or (e.KeyChar >= "A" And e.KeyChar <= "Z") Or (e.KeyChar >= "a" And e.KeyChar <= "z")) Then
                If (e.KeyChar = ChrW(32)) Then
                    ' The check looks at the whole trimmed text, not the caret position. With an
                    ' empty or all-blank box a space is refused, but once the box holds "a", a
                    ' space is accepted wherever the caret is.
                    If (Trim(txtTaskName.Text) = String.Empty) Then
                        Beep()
                        txtTaskName.Focus()
                        ' Assigning "" gives the Char value 0, which replaces the typed key
                        ' instead of setting e.Handled.
                        e.KeyChar = ""
                    End If
                End If
            Else
                Beep()
                txtTaskName.Focus()
                e.KeyChar = ""
            End If

        Catch Ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodInfo.GetCurrentMethod.Name, Ex.Message)
        End Try
    End Sub
    Private Sub cmdNext_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmdNext.KeyPress
        Try
            ' To disable Space bar key press event
            If e.KeyChar = " " Then
                ' IsSpaceClick is form-level state that is only set to True here, never cleared.
                ' The same pattern repeats for each button below.
                IsSpaceClick = True
                e.KeyChar = ""
            End If
        Catch Ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodInfo.GetCurrentMethod.Name, Ex.Message)
        End Try
    End Sub
    Private Sub cmdBack_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmdBack.KeyPress
        Try
            ' To disable Space bar key press event
            If e.KeyChar = " " Then
                IsSpaceClick = True
                e.KeyChar = ""
            End If
        Catch Ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodInfo.GetCurrentMethod.Name, Ex.Message)
        End Try
    End Sub
    Private Sub cmdCancel_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmdCancel.KeyPress
        Try
            ' To disable Space bar key press event
            If e.KeyChar = " " Then
                IsSpaceClick = True
                e.KeyChar = ""
            End If
        Catch Ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodInfo.GetCurrentMethod.Name, Ex.Message)
        End Try
    End Sub

    Private Sub cmdAddSiteorDirectory_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmdAddSiteorDirectory.KeyPress
        Try
            ' To disable Space bar key press event
            If e.KeyChar = " " Then
                IsSpaceClick = True
                e.KeyChar = ""
            End If
        Catch Ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodInfo.GetCurrentMethod.Name, Ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The name is inverted: the function returns False for a reserved name and True otherwise.
    ''' </summary>
    Private Function InvalidTaskName(ByVal taskName As String) As Boolean
        Try
            InvalidTaskName = True
            Dim i As Integer
            ' The comparison is ordinal and case-insensitive, so "CON" and "Con" also return
            ' False.
            If (String.Equals(taskName, "con", StringComparison.OrdinalIgnoreCase)) Then
                InvalidTaskName = False
                Exit Function
            End If
            ' The loop covers "lpt0" through "lpt9". It has no early exit, but once a match sets
            ' False, no later pass sets it back to True.
            For i = 0 To 9
                If (String.Equals(taskName, "lpt" & i.ToString, StringComparison.OrdinalIgnoreCase)) Then
                    InvalidTaskName = False
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try
    End Function
    Private Sub cmdBrowseFolder_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmdBrowseFolder.KeyPress
        Try
            ' To disable Space bar key press event
            If e.KeyChar = " " Then
                IsSpaceClick = True
                e.KeyChar = ""
            End If
        Catch Ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodInfo.GetCurrentMethod.Name, Ex.Message)
        End Try
    End Sub

    Public Enum ScheduleType
        RUN_DAILY
        RUN_WEEKLY
        RUN_MONTHLYDATE
        RUN_ONCE
        RUN_AT_SYSTEMSTART
        RUN_AT_LOGON
        RUN_ON_IDLE
    End Enum
    ''' <summary>
    ''' RUN_MONTHLYDOW is inserted after RUN_MONTHLYDATE, so every later member is one higher than
    ''' its namesake in ScheduleType. For example, RUN_ONCE is 3 there but 4 here, so the two enums
    ''' must not be cast into each other by value.
    ''' </summary>
    Public Enum ScheduleTypeforIdle
        RUN_DAILY
        RUN_WEEKLY
        RUN_MONTHLYDATE
        RUN_MONTHLYDOW
        RUN_ONCE
        RUN_AT_SYSTEMSTART
        RUN_AT_LOGON
        RUN_ON_IDLE
    End Enum


End Class

Public Class AdvancedScheduleInfo
    Public TaskName As String
    Public StartDate As String


    Public IsScheduleHaveEndDate As Boolean
    Public EndDate As String

    Public Repeat As Boolean

    Public RepeatCount As Object
    Public RepeatDuration As Object
    Public RepeatFlag As Integer
    Public SchedulePassword As String
    Public SelectedMonths As Object

    Public RunAs As String
    Public StartTime As String
    ''' <summary>
    ''' This is a Long rather than either enum, so any value can be stored without checking.
    ''' </summary>
    Public ScheduleType As Long
    Public Interval As Object
    Public Max As Object
    Public RunWeek As Long
    Public WeekDays As Long
    Public IsStartDateEnabled As Boolean
    Public StopTaskIfStillRunning As ScheduleTaskStopType

    Public Sub New()
        SetAdvancedScheduleDetails()
    End Sub

    ''' <summary>
    ''' Only the date, repeat and start-date fields are reset. TaskName, RunAs, StartTime,
    ''' ScheduleType, WeekDays and StopTaskIfStillRunning keep their current values, so reusing an
    ''' instance carries them over.
    ''' </summary>
    Public Sub SetAdvancedScheduleDetails()
        StartDate = ""
        IsScheduleHaveEndDate = False
        EndDate = ""
        Repeat = False
        RepeatCount = Nothing
        RepeatDuration = Nothing
        RepeatFlag = 0
        ' The start date counts as enabled by default, while the end date stays off until
        ' IsScheduleHaveEndDate is set.
        IsStartDateEnabled = True
    End Sub

End Class

' Decides whether the Comparison Reports wizard may close: it asks for confirmation only while
' Next is enabled, and otherwise clears the main form's comparison-reports flag and runs CleanUps
' before allowing the close.
Imports Pelvera.ARKIIS.Common
Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Application.Logging

Partial Public Class frmComparisonReports
    Inherits System.Windows.Forms.Form

    Private WithEvents processStatusUpdater As Pelvera.Office.Application.UI.ProcessStatusUpdater


    Private Sub frmComparisonReports_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' A close with reason None skips both the prompt and the cleanup.
            If e.CloseReason = CloseReason.None Then
                e.Cancel = False
                Return
            End If
            ' An enabled Next button is treated as an unfinished wizard, so the user must confirm.
            If Me.cmdNext.Enabled = True Then
                Dim dlgResult As DialogResult = MessageBox.Show("Are you sure you want to close the Comparison Reports wizard?", "ARKIIS", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                If dlgResult = Windows.Forms.DialogResult.Yes Then
                    MainForm.IsComparisonReports = False
                    CleanUps()
                    Me.Refresh()
                    e.Cancel = False
                Else
                    ' Answering No keeps the form open, with the flag and state untouched.
                    e.Cancel = True
                End If
            Else
                MainForm.IsComparisonReports = False
                CleanUps()
                Me.Refresh()
                e.Cancel = False
            End If
        Catch exp As Exception
            ' Errors are only logged, and e.Cancel keeps whatever value it had when the exception
            ' arose.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodBase.GetCurrentMethod().Name, exp.Message)
        End Try
    End Sub

End Class

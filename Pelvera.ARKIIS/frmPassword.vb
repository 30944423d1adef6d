Imports Pelvera.Office.Application.Logging

''' <summary>
''' Asks for the password of the account a Power Export task runs as. The password must be
''' typed twice alike; OK keeps it in CorrectPassword and sets IsOK.
''' </summary>
Public Class frmPassword
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A caller may preset this before showing, to prefill both boxes. After OK it holds the typed
    ''' password; Cancel leaves it unchanged.
    ''' </summary>
    Public CorrectPassword As String = String.Empty
    ''' <summary>
    ''' True only after OK with matching entries; Cancel sets it False.
    ''' </summary>
    Public IsOK As Boolean

    Friend WithEvents lblRunAs As New Label With {.Text = "Run as:", .Location = New Point(12, 15), .AutoSize = True}
    Friend WithEvents txtRunAs As New TextBox With {.Location = New Point(120, 12), .Size = New Size(200, 20), .ReadOnly = True}
    Friend WithEvents lblPassword As New Label With {.Text = "Password:", .Location = New Point(12, 43), .AutoSize = True}
    Friend WithEvents txtPassword As New TextBox With {.Location = New Point(120, 40), .Size = New Size(200, 20), .UseSystemPasswordChar = True}
    Friend WithEvents lblConfirm As New Label With {.Text = "Confirm password:", .Location = New Point(12, 71), .AutoSize = True}
    Friend WithEvents txtConfirm As New TextBox With {.Location = New Point(120, 68), .Size = New Size(200, 20), .UseSystemPasswordChar = True}
    Friend WithEvents cmdOK As New Button With {.Text = "&OK", .Location = New Point(164, 104), .Size = New Size(75, 23)}
    ''' <summary>
    ''' The Cancel DialogResult closes a modal ShowDialog with Cancel, alongside the click handler.
    ''' </summary>
    Friend WithEvents cmdCancel As New Button With {.Text = "&Cancel", .Location = New Point(245, 104), .Size = New Size(75, 23), .DialogResult = Windows.Forms.DialogResult.Cancel}

    Public Sub New()
        Me.Text = "Set Password"
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False : Me.MinimizeBox = False : Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(334, 140)
        Me.Controls.AddRange(New Control() {lblRunAs, txtRunAs, lblPassword, txtPassword, lblConfirm, txtConfirm, cmdOK, cmdCancel})
        ' Enter triggers the match check on OK; Escape acts as Cancel.
        Me.AcceptButton = cmdOK : Me.CancelButton = cmdCancel
    End Sub

    ''' <summary>The account shown in the dialog.</summary>
    Public WriteOnly Property RunAS() As String
        Set(ByVal value As String)
            ' The account is display-only: the box is read-only and the property cannot be read
            ' back.
            txtRunAs.Text = value
        End Set
    End Property

    Private Sub frmPassword_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Both boxes get the same preset value, so pressing OK without typing passes the match
        ' check and keeps the existing password.
        txtPassword.Text = CorrectPassword
        txtConfirm.Text = CorrectPassword
        txtPassword.Focus()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Try
            ' Exact text comparison. Two empty boxes also match and are accepted as the password.
            If txtPassword.Text <> txtConfirm.Text Then
                MessageBox.Show("The passwords do not match.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)
                txtConfirm.Focus()
                Exit Sub
            End If
            ' The password and IsOK are set before Close, so a caller reading them after
            ' ShowDialog returns sees the new values.
            CorrectPassword = txtPassword.Text
            IsOK = True
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmPassword", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        IsOK = False
        Me.Close()
    End Sub
End Class

' Dialog that creates a new favorite group with a name and a description, and refuses to close
' until the save succeeds or the user cancels. OK checks that both fields are filled and that the
' name is not already in tblFavoriteWebSites, then stores the group and inserts it at the top of
' the caller's group combo. A flag raised at the start of OK and cleared only by a successful save
' or by Cancel lets FormClosing veto every other close. The group-name box takes only letters,
' digits, space, hyphen, underscore and backspace.
Imports System.Reflection
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKIIS.Common

Partial Public Class frmCreateFavoriteGroup
    ''' <summary>
    ''' Caller's group combo, which receives the new name on a successful save.
    ''' </summary>
    Private _cmbGroupName As ToolStripComboBox
    ''' <summary>
    ''' Tree view passed in by the caller and stored for the dialog.
    ''' </summary>
    Private _tvwFavorites As TreeView
    ''' <summary>
    ''' When True, the next FormClosing is cancelled and the flag is reset.
    ''' </summary>
    Private _isCancel As Boolean = False

    ''' <summary>
    ''' Puts the cursor in the name box once the dialog is visible; the base call in Finally keeps
    ''' the Shown event raised even if focusing fails.
    ''' </summary>
    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        Try
            Me.txtGroupName.Focus()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCreateFavoriteGroup", MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            MyBase.OnShown(e)
        End Try
    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim objDatabase As New DataBase
        Dim intRecordCount As Integer
        Try
            ' Only a successful save closes the dialog, with DialogResult OK (Mono closes a dialog
            ' whose button carries a DialogResult before the click handler can veto it). The flag
            ' makes FormClosing veto any other close until the next Cancel.
            _isCancel = True
            If Not (txtGroupName.Text.Trim = String.Empty) Then
                If txtDescription.Text.Trim = String.Empty Then
                    columnTip.ToolTipTitle = "Enter the group description."
                    columnTip.Show("Specify a description for the group.", Me.txtDescription, 1)
                    columnTip.Show("Specify a description for the group.", Me.txtDescription, 500)
                    txtDescription.Focus()
                Else
                    ' Any non-zero count means the name is already used, so the group is not
                    ' created twice.
                    intRecordCount = objDatabase.NumberOfRecords("Select distinct Count(*) from tblFavoriteWebSites where [Group Name] = " & objDatabase.Quotes(txtGroupName.Text.Trim), _globalDatabase)
                    If Not (intRecordCount = 0) Then
                        MessageBox.Show("The favorite group '" & txtGroupName.Text.Trim & "' already exists. Enter a different name.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        txtGroupName.SelectAll()
                        txtGroupName.Focus()
                        objDatabase = Nothing
                    Else
                        ' The group is stored with its name and description, empty strings for the
                        ' other three text arguments and False.
                        objDatabase.CollectFavoritesWebSites(txtGroupName.Text.Trim, txtDescription.Text.Trim, String.Empty, String.Empty, String.Empty, False)
                        _cmbGroupName.Items.Insert(0, txtGroupName.Text.Trim)
                        _cmbGroupName.Text = txtGroupName.Text.Trim
                        ' The flag is cleared before DialogResult is set, so the close this
                        ' triggers is not vetoed.
                        _isCancel = False
                        Me.DialogResult = DialogResult.OK
                    End If
                End If
            Else
                columnTip.ToolTipTitle = "Enter the group name."
                columnTip.Show("Specify a name for the group.", Me.txtGroupName, 1)
                columnTip.Show("Specify a name for the group.", Me.txtGroupName, 500)
                txtDescription.Focus()
                txtGroupName.Focus()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCreateFavoriteGroup", MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            objDatabase = Nothing
        End Try
    End Sub

    Public Sub New(ByVal cmbGroupName As ToolStripComboBox, ByVal tvwFavorites As TreeView)
        MyBase.New()
        _cmbGroupName = cmbGroupName
        _tvwFavorites = tvwFavorites

        InitializeComponent()
    End Sub

    Private Sub txtGroupName_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtGroupName.KeyPress
        Try
            ' Only digits, letters, backspace (8), space (32), hyphen (45) and underscore (95)
            ' pass; every other key gets the tip and is swallowed.
            If (e.KeyChar >= "0" And e.KeyChar <= "9") Or e.KeyChar = Chr(8) Or e.KeyChar = Chr(32) Or e.KeyChar = Chr(45) Or e.KeyChar = Chr(95) Or (e.KeyChar >= "A" And e.KeyChar <= "Z") Or (e.KeyChar >= "a" And e.KeyChar <= "z") Then
                If e.KeyChar = Chr(32) Then
                    ' A space is refused while the box holds nothing but whitespace, so a name
                    ' cannot start with spaces; typing "A" then a space is accepted.
                    If txtGroupName.Text.Trim = String.Empty Then
                        Beep()
                        txtGroupName.Focus()
                        e.KeyChar = Chr(0)
                    End If
                End If
            Else
                columnTip.IsBalloon = True
                columnTip.ToolTipTitle = "The group name cannot contain the invalid character."
                columnTip.Show(" \, ?, ;, :, @, &, =, +, $, ,, |, <, >, *", Me.txtGroupName, 1)
                columnTip.Show(" \, ?, ;, :, @, &, =, +, $, ,, |, <, >, *", Me.txtGroupName, 500)
                txtGroupName.Focus()
                ' Setting the character to Chr(0) discards the key before it reaches the text box.
                e.KeyChar = Chr(0)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCreateFavoriteGroup", MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            ' Clearing the flag before Close lets FormClosing allow this close.
            _isCancel = False
            Me.Close()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCreateFavoriteGroup", MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Vetoes a close while the flag is set, and resets the flag so a later close is not blocked.
    ''' </summary>
    Private Sub frmCreateFavoriteGroup_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If _isCancel = True Then
            _isCancel = False
            e.Cancel = True
        End If
    End Sub
End Class

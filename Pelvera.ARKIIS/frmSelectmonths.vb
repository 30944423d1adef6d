Imports Pelvera.Office.Application.Logging

''' <summary>
''' Picks the months of a monthly Power Export schedule. ChooosedMonths gives the checked months
''' in upper case joined by " | ", as frmPowerExport keeps them ("JANUARY | MARCH").
''' </summary>
Public Class frmSelectmonths
    Inherits System.Windows.Forms.Form

    Private Shared ReadOnly MonthNames As String() = {"January", "February", "March", "April", "May", "June", "July", "August", "September", "October", "November", "December"}
    Friend WithEvents chkMonths As New CheckedListBox With {.Location = New Point(12, 12), .Size = New Size(150, 200), .CheckOnClick = True}
    Friend WithEvents cmdOK As New Button With {.Text = "&OK", .Location = New Point(175, 12), .Size = New Size(75, 23)}
    Friend WithEvents cmdCancel As New Button With {.Text = "&Cancel", .Location = New Point(175, 41), .Size = New Size(75, 23), .DialogResult = Windows.Forms.DialogResult.Cancel}

    ''' <summary>
    ''' Checks the months in selectedMonths (all of them when it is empty); isEditMode tells that
    ''' they come from the task being edited.
    ''' </summary>
    Public Sub New(ByVal isEditMode As Boolean, ByVal selectedMonths As String)
        Me.Text = "Select Months"
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False : Me.MinimizeBox = False : Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(262, 224)
        Me.Controls.AddRange(New Control() {chkMonths, cmdOK, cmdCancel})
        Me.AcceptButton = cmdOK : Me.CancelButton = cmdCancel
        For Each month As String In MonthNames
            chkMonths.Items.Add(month, Trim(selectedMonths) = String.Empty OrElse Array.IndexOf(Split(UCase(selectedMonths).Replace(" ", ""), "|"), UCase(month)) >= 0)
        Next
    End Sub

    Public ReadOnly Property ChooosedMonths() As String
        Get
            Dim months As New List(Of String)
            For Each month As Object In chkMonths.CheckedItems
                months.Add(UCase(CStr(month)))
            Next
            Return String.Join(" | ", months.ToArray)
        End Get
    End Property

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If chkMonths.CheckedItems.Count = 0 Then
            MessageBox.Show("Please select at least one month.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class

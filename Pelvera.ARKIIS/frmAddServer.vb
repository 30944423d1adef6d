''' <summary>
''' A form whose only code closes it when the cancel button is clicked.
''' </summary>
Public Class frmAddServer

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
End Class

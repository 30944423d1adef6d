''' <summary>
''' Lists the folders that the comparison wizard leaves out, with the reason in Cationlabel. OK
''' leaves them out of the comparison; Cancel keeps them in the list of compared folders.
''' </summary>
Public Class NoReportFolder
    Inherits Form
    Friend WithEvents Cationlabel As New Label With {.Dock = DockStyle.Top, .Height = 44, .Padding = New Padding(8, 8, 8, 0),
        .Text = "The following folders do not have any of the selected reports." & vbCrLf & "These folders will be excluded during the comparison process."}
    Friend WithEvents UnwantedfolderListview As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True}

    Public Sub New()
        Text = "ARK Analyzer Tool"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(480, 280)
        UnwantedfolderListview.Columns.Add("Folder", 150)
        UnwantedfolderListview.Columns.Add("Path", 300)
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 36, .FlowDirection = FlowDirection.RightToLeft}
        Dim cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
        Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
        buttons.Controls.AddRange({cancel, ok})
        AcceptButton = ok
        CancelButton = cancel
        Controls.AddRange({UnwantedfolderListview, Cationlabel, buttons})
    End Sub
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBuiltinReport
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblDescription = New System.Windows.Forms.Label
        Me.tvwBuiltinReports = New System.Windows.Forms.TreeView
        Me.lblServer = New System.Windows.Forms.Label
        Me.cboServers = New System.Windows.Forms.ComboBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblDescription
        '
        Me.lblDescription.Location = New System.Drawing.Point(12, 9)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(396, 30)
        Me.lblDescription.Text = "Select a built-in report and the server to run it on, then click OK."
        '
        'tvwBuiltinReports
        '
        Me.tvwBuiltinReports.HideSelection = False
        Me.tvwBuiltinReports.Location = New System.Drawing.Point(12, 42)
        Me.tvwBuiltinReports.Name = "tvwBuiltinReports"
        Me.tvwBuiltinReports.Size = New System.Drawing.Size(396, 300)
        Me.tvwBuiltinReports.TabIndex = 0
        '
        'lblServer
        '
        Me.lblServer.AutoSize = True
        Me.lblServer.Location = New System.Drawing.Point(12, 355)
        Me.lblServer.Name = "lblServer"
        Me.lblServer.Text = "Server:"
        '
        'cboServers
        '
        Me.cboServers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboServers.Location = New System.Drawing.Point(70, 352)
        Me.cboServers.Name = "cboServers"
        Me.cboServers.Size = New System.Drawing.Size(338, 21)
        Me.cboServers.TabIndex = 1
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(252, 388)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "&OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(333, 388)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "&Cancel"
        '
        'frmBuiltinReport
        '
        Me.AcceptButton = Me.cmdOK
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(420, 423)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.tvwBuiltinReports)
        Me.Controls.Add(Me.lblServer)
        Me.Controls.Add(Me.cboServers)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBuiltinReport"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Built-in Reports"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents tvwBuiltinReports As System.Windows.Forms.TreeView
    Friend WithEvents lblServer As System.Windows.Forms.Label
    Friend WithEvents cboServers As System.Windows.Forms.ComboBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CustomView
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Button3 = New System.Windows.Forms.Button
        Me.chkTimestampedexport = New System.Windows.Forms.CheckBox
        Me.txtfilename = New System.Windows.Forms.TextBox
        Me.lblfilename = New System.Windows.Forms.Label
        Me.txtexportpath = New System.Windows.Forms.TextBox
        Me.lblexportpath = New System.Windows.Forms.Label
        Me.lblExportDescription = New System.Windows.Forms.Label
        Me.cmdOk = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Button3)
        Me.GroupBox1.Controls.Add(Me.chkTimestampedexport)
        Me.GroupBox1.Controls.Add(Me.txtfilename)
        Me.GroupBox1.Controls.Add(Me.lblfilename)
        Me.GroupBox1.Controls.Add(Me.txtexportpath)
        Me.GroupBox1.Controls.Add(Me.lblexportpath)
        Me.GroupBox1.Location = New System.Drawing.Point(0, 27)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(318, 105)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(285, 13)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(27, 20)
        Me.Button3.TabIndex = 2
        Me.Button3.Text = "..."
        Me.Button3.UseVisualStyleBackColor = True
        '
        'chkTimestampedexport
        '
        Me.chkTimestampedexport.AutoSize = True
        Me.chkTimestampedexport.Location = New System.Drawing.Point(15, 82)
        Me.chkTimestampedexport.Name = "chkTimestampedexport"
        Me.chkTimestampedexport.Size = New System.Drawing.Size(194, 17)
        Me.chkTimestampedexport.TabIndex = 4
        Me.chkTimestampedexport.Text = "Export to a &time -stamped sub-folder"
        Me.chkTimestampedexport.UseVisualStyleBackColor = True
        '
        'txtfilename
        '
        Me.txtfilename.Location = New System.Drawing.Point(80, 42)
        Me.txtfilename.Name = "txtfilename"
        Me.txtfilename.Size = New System.Drawing.Size(199, 20)
        Me.txtfilename.TabIndex = 3
        '
        'lblfilename
        '
        Me.lblfilename.AutoSize = True
        Me.lblfilename.Location = New System.Drawing.Point(12, 45)
        Me.lblfilename.Name = "lblfilename"
        Me.lblfilename.Size = New System.Drawing.Size(57, 13)
        Me.lblfilename.TabIndex = 2
        Me.lblfilename.Text = "File &Name:"
        '
        'txtexportpath
        '
        Me.txtexportpath.BackColor = System.Drawing.SystemColors.Window
        Me.txtexportpath.Location = New System.Drawing.Point(80, 13)
        Me.txtexportpath.Name = "txtexportpath"
        Me.txtexportpath.ReadOnly = True
        Me.txtexportpath.Size = New System.Drawing.Size(199, 20)
        Me.txtexportpath.TabIndex = 1
        '
        'lblexportpath
        '
        Me.lblexportpath.AutoSize = True
        Me.lblexportpath.Location = New System.Drawing.Point(12, 16)
        Me.lblexportpath.Name = "lblexportpath"
        Me.lblexportpath.Size = New System.Drawing.Size(65, 13)
        Me.lblexportpath.TabIndex = 0
        Me.lblexportpath.Text = "E&xport Path:"
        '
        'lblExportDescription
        '
        Me.lblExportDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExportDescription.Location = New System.Drawing.Point(4, 9)
        Me.lblExportDescription.Name = "lblExportDescription"
        Me.lblExportDescription.Size = New System.Drawing.Size(308, 14)
        Me.lblExportDescription.TabIndex = 1
        Me.lblExportDescription.Text = "Select the export path,file name for the report to be exported"
        '
        'cmdOk
        '
        Me.cmdOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOk.Location = New System.Drawing.Point(198, 143)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(54, 23)
        Me.cmdOk.TabIndex = 5
        Me.cmdOk.Text = "&OK"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(258, 143)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(54, 23)
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'CustomView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(316, 170)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.lblExportDescription)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CustomView"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Export"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblExportDescription As System.Windows.Forms.Label
    Public WithEvents chkTimestampedexport As System.Windows.Forms.CheckBox
    Public WithEvents txtfilename As System.Windows.Forms.TextBox
    Friend WithEvents lblfilename As System.Windows.Forms.Label
    Public WithEvents txtexportpath As System.Windows.Forms.TextBox
    Friend WithEvents lblexportpath As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class

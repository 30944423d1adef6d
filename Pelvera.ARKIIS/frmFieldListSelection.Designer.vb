<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFieldListSelection
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents CmdClearAll As System.Windows.Forms.Button
	Public WithEvents CmdSelectAll As System.Windows.Forms.Button
	Public WithEvents lstFields As System.Windows.Forms.CheckedListBox
	Public WithEvents CmdCancel As System.Windows.Forms.Button
	Public WithEvents CmdOk As System.Windows.Forms.Button
	Public WithEvents lblSelectFields As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFieldListSelection))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.CmdClearAll = New System.Windows.Forms.Button
		Me.CmdSelectAll = New System.Windows.Forms.Button
		Me.lstFields = New System.Windows.Forms.CheckedListBox
		Me.CmdCancel = New System.Windows.Forms.Button
		Me.CmdOk = New System.Windows.Forms.Button
		Me.lblSelectFields = New System.Windows.Forms.Label
		Me.cmdMoveFieldDown = New System.Windows.Forms.Button
		Me.cmdMoveFieldUp = New System.Windows.Forms.Button
		Me.SuspendLayout()
		'
		'CmdClearAll
		'
		Me.CmdClearAll.BackColor = System.Drawing.SystemColors.Control
		Me.CmdClearAll.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdClearAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmdClearAll.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdClearAll.Location = New System.Drawing.Point(66, 192)
		Me.CmdClearAll.Name = "CmdClearAll"
		Me.CmdClearAll.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdClearAll.Size = New System.Drawing.Size(65, 23)
		Me.CmdClearAll.TabIndex = 5
		Me.CmdClearAll.Text = "Clear &All"
		Me.CmdClearAll.UseVisualStyleBackColor = False
		'
		'CmdSelectAll
		'
		Me.CmdSelectAll.BackColor = System.Drawing.SystemColors.Control
		Me.CmdSelectAll.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdSelectAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmdSelectAll.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdSelectAll.Location = New System.Drawing.Point(0, 192)
		Me.CmdSelectAll.Name = "CmdSelectAll"
		Me.CmdSelectAll.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdSelectAll.Size = New System.Drawing.Size(65, 23)
		Me.CmdSelectAll.TabIndex = 4
		Me.CmdSelectAll.Text = "&Select All"
		Me.CmdSelectAll.UseVisualStyleBackColor = False
		'
		'lstFields
		'
		Me.lstFields.BackColor = System.Drawing.SystemColors.Window
		Me.lstFields.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstFields.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lstFields.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstFields.Location = New System.Drawing.Point(0, 18)
		Me.lstFields.Name = "lstFields"
		Me.lstFields.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstFields.Size = New System.Drawing.Size(253, 169)
		Me.lstFields.TabIndex = 2
		'
		'CmdCancel
		'
		Me.CmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.CmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.CmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdCancel.Location = New System.Drawing.Point(226, 192)
		Me.CmdCancel.Name = "CmdCancel"
		Me.CmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdCancel.Size = New System.Drawing.Size(65, 23)
		Me.CmdCancel.TabIndex = 1
		Me.CmdCancel.Text = "&Cancel"
		Me.CmdCancel.UseVisualStyleBackColor = False
		'
		'CmdOk
		'
		Me.CmdOk.BackColor = System.Drawing.SystemColors.Control
		Me.CmdOk.Cursor = System.Windows.Forms.Cursors.Default
		Me.CmdOk.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.CmdOk.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CmdOk.Location = New System.Drawing.Point(160, 192)
		Me.CmdOk.Name = "CmdOk"
		Me.CmdOk.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CmdOk.Size = New System.Drawing.Size(65, 23)
		Me.CmdOk.TabIndex = 0
		Me.CmdOk.Text = "&OK"
		Me.CmdOk.UseVisualStyleBackColor = False
		'
		'lblSelectFields
		'
		Me.lblSelectFields.BackColor = System.Drawing.SystemColors.ButtonHighlight
		Me.lblSelectFields.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblSelectFields.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblSelectFields.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblSelectFields.Image = CType(resources.GetObject("lblSelectFields.Image"), System.Drawing.Image)
		Me.lblSelectFields.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblSelectFields.Location = New System.Drawing.Point(0, 0)
		Me.lblSelectFields.Name = "lblSelectFields"
		Me.lblSelectFields.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblSelectFields.Size = New System.Drawing.Size(252, 15)
		Me.lblSelectFields.TabIndex = 6
		Me.lblSelectFields.Text = "      Select the field for customization."
		'
		'cmdMoveFieldDown
		'
		Me.cmdMoveFieldDown.BackColor = System.Drawing.SystemColors.Control
		Me.cmdMoveFieldDown.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdMoveFieldDown.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdMoveFieldDown.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdMoveFieldDown.Image = CType(resources.GetObject("cmdMoveFieldDown.Image"), System.Drawing.Image)
		Me.cmdMoveFieldDown.Location = New System.Drawing.Point(261, 107)
		Me.cmdMoveFieldDown.Name = "cmdMoveFieldDown"
		Me.cmdMoveFieldDown.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdMoveFieldDown.Size = New System.Drawing.Size(30, 27)
		Me.cmdMoveFieldDown.TabIndex = 12
		Me.cmdMoveFieldDown.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdMoveFieldDown.UseVisualStyleBackColor = False
		'
		'cmdMoveFieldUp
		'
		Me.cmdMoveFieldUp.BackColor = System.Drawing.SystemColors.Control
		Me.cmdMoveFieldUp.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdMoveFieldUp.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdMoveFieldUp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdMoveFieldUp.Image = CType(resources.GetObject("cmdMoveFieldUp.Image"), System.Drawing.Image)
		Me.cmdMoveFieldUp.Location = New System.Drawing.Point(261, 63)
		Me.cmdMoveFieldUp.Name = "cmdMoveFieldUp"
		Me.cmdMoveFieldUp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdMoveFieldUp.Size = New System.Drawing.Size(30, 27)
		Me.cmdMoveFieldUp.TabIndex = 11
		Me.cmdMoveFieldUp.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdMoveFieldUp.UseVisualStyleBackColor = False
		'
		'frmFieldListSelection
		'
		Me.AcceptButton = Me.CmdOk
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.CmdCancel
		Me.ClientSize = New System.Drawing.Size(294, 215)
		Me.ControlBox = False
		Me.Controls.Add(Me.cmdMoveFieldDown)
		Me.Controls.Add(Me.cmdMoveFieldUp)
		Me.Controls.Add(Me.CmdClearAll)
		Me.Controls.Add(Me.CmdSelectAll)
		Me.Controls.Add(Me.lstFields)
		Me.Controls.Add(Me.CmdCancel)
		Me.Controls.Add(Me.CmdOk)
		Me.Controls.Add(Me.lblSelectFields)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmFieldListSelection"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Select Fields"
		Me.ResumeLayout(False)

	End Sub
	Public WithEvents cmdMoveFieldDown As System.Windows.Forms.Button
	Public WithEvents cmdMoveFieldUp As System.Windows.Forms.Button
#End Region 
End Class

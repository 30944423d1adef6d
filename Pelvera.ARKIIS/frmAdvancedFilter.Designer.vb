<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAdvancedFilter
	Inherits System.Windows.Forms.Form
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
	Public WithEvents cboSelectedFields As System.Windows.Forms.ComboBox
	Public WithEvents txtFilterName As System.Windows.Forms.TextBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdOR As System.Windows.Forms.Button
	Public WithEvents cboOperator As System.Windows.Forms.ComboBox
	Public WithEvents cboField As System.Windows.Forms.ComboBox
	Public WithEvents cmdSelectFields As System.Windows.Forms.Button
	Public WithEvents lblBanner As System.Windows.Forms.Label
	Public WithEvents fraBanner As System.Windows.Forms.Panel
	Public WithEvents open As System.Windows.Forms.ToolStripButton
	Public WithEvents closeFilter As System.Windows.Forms.ToolStripButton
	Public WithEvents delopen As System.Windows.Forms.ToolStripButton
	Public WithEvents delclose As System.Windows.Forms.ToolStripButton
	Public WithEvents delete As System.Windows.Forms.ToolStripButton
	Public WithEvents clear As System.Windows.Forms.ToolStripButton
	Public WithEvents tbrFilter As System.Windows.Forms.ToolStrip
	Public WithEvents imgToolbar As System.Windows.Forms.ImageList
	Public WithEvents Line8 As System.Windows.Forms.Label
	Public WithEvents Line7 As System.Windows.Forms.Label
	Public WithEvents label4 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents lblFieldName As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents LblValues As System.Windows.Forms.Label
	Public WithEvents Line1 As System.Windows.Forms.Label
	Public WithEvents Line2 As System.Windows.Forms.Label
	Public WithEvents Line3 As System.Windows.Forms.Label
	Public WithEvents Line4 As System.Windows.Forms.Label
	Public WithEvents Line5 As System.Windows.Forms.Label
	Public WithEvents Line6 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAdvancedFilter))
    Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
    Me.cboSelectedFields = New System.Windows.Forms.ComboBox
    Me.txtFilterName = New System.Windows.Forms.TextBox
    Me.cmdCancel = New System.Windows.Forms.Button
    Me.cmdOK = New System.Windows.Forms.Button
    Me.cmdOR = New System.Windows.Forms.Button
    Me.lstConditions = New System.Windows.Forms.ListBox
    Me.cboValue = New System.Windows.Forms.ComboBox
    Me.cboOperator = New System.Windows.Forms.ComboBox
    Me.cboField = New System.Windows.Forms.ComboBox
    Me.cmdSelectFields = New System.Windows.Forms.Button
    Me.fraBanner = New System.Windows.Forms.Panel
    Me.lblBanner = New System.Windows.Forms.Label
    Me.tbrFilter = New System.Windows.Forms.ToolStrip
    Me.imgToolbar = New System.Windows.Forms.ImageList(Me.components)
    Me.open = New System.Windows.Forms.ToolStripButton
    Me.closeFilter = New System.Windows.Forms.ToolStripButton
    Me.delopen = New System.Windows.Forms.ToolStripButton
    Me.delclose = New System.Windows.Forms.ToolStripButton
    Me.delete = New System.Windows.Forms.ToolStripButton
    Me.clear = New System.Windows.Forms.ToolStripButton
    Me.Line8 = New System.Windows.Forms.Label
    Me.Line7 = New System.Windows.Forms.Label
    Me.label4 = New System.Windows.Forms.Label
    Me.Label3 = New System.Windows.Forms.Label
    Me.lblFieldName = New System.Windows.Forms.Label
    Me.Label1 = New System.Windows.Forms.Label
    Me.LblValues = New System.Windows.Forms.Label
    Me.Line1 = New System.Windows.Forms.Label
    Me.Line2 = New System.Windows.Forms.Label
    Me.Line3 = New System.Windows.Forms.Label
    Me.Line4 = New System.Windows.Forms.Label
    Me.Line5 = New System.Windows.Forms.Label
    Me.Line6 = New System.Windows.Forms.Label
    Me.cmdAdd = New System.Windows.Forms.Button
    Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker
    Me.fraBanner.SuspendLayout()
    Me.tbrFilter.SuspendLayout()
    Me.SuspendLayout()
    '
    'cboSelectedFields
    '
    Me.cboSelectedFields.BackColor = System.Drawing.SystemColors.Window
    Me.cboSelectedFields.Cursor = System.Windows.Forms.Cursors.Default
    Me.cboSelectedFields.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cboSelectedFields.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cboSelectedFields.ForeColor = System.Drawing.SystemColors.WindowText
    Me.cboSelectedFields.Location = New System.Drawing.Point(6, 306)
    Me.cboSelectedFields.Name = "cboSelectedFields"
    Me.cboSelectedFields.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cboSelectedFields.Size = New System.Drawing.Size(165, 21)
    Me.cboSelectedFields.TabIndex = 18
    Me.cboSelectedFields.Visible = False
    '
    'txtFilterName
    '
    Me.txtFilterName.AcceptsReturn = True
    Me.txtFilterName.BackColor = System.Drawing.SystemColors.Window
    Me.txtFilterName.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.txtFilterName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtFilterName.ForeColor = System.Drawing.SystemColors.WindowText
    Me.txtFilterName.Location = New System.Drawing.Point(75, 59)
    Me.txtFilterName.MaxLength = 47
    Me.txtFilterName.Name = "txtFilterName"
    Me.txtFilterName.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.txtFilterName.ShortcutsEnabled = False
    Me.txtFilterName.Size = New System.Drawing.Size(406, 20)
    Me.txtFilterName.TabIndex = 1
    '
    'cmdCancel
    '
    Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
    Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdCancel.Location = New System.Drawing.Point(407, 306)
    Me.cmdCancel.Name = "cmdCancel"
    Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdCancel.Size = New System.Drawing.Size(73, 21)
    Me.cmdCancel.TabIndex = 14
    Me.cmdCancel.Text = "&Cancel"
    Me.cmdCancel.UseVisualStyleBackColor = True
    '
    'cmdOK
    '
    Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
    Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdOK.Location = New System.Drawing.Point(330, 306)
    Me.cmdOK.Name = "cmdOK"
    Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdOK.Size = New System.Drawing.Size(73, 22)
    Me.cmdOK.TabIndex = 13
    Me.cmdOK.Text = "&Save"
    Me.cmdOK.UseVisualStyleBackColor = True
    '
    'cmdOR
    '
    Me.cmdOR.BackColor = System.Drawing.SystemColors.Control
    Me.cmdOR.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdOR.Enabled = False
    Me.cmdOR.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdOR.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdOR.Location = New System.Drawing.Point(284, 137)
    Me.cmdOR.Name = "cmdOR"
    Me.cmdOR.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdOR.Size = New System.Drawing.Size(196, 22)
    Me.cmdOR.TabIndex = 10
    Me.cmdOR.Text = "'O&R' to Filter"
    Me.cmdOR.UseVisualStyleBackColor = True
    '
    'lstConditions
    '
    Me.lstConditions.BackColor = System.Drawing.SystemColors.Window
    Me.lstConditions.Cursor = System.Windows.Forms.Cursors.Default
    Me.lstConditions.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lstConditions.ForeColor = System.Drawing.SystemColors.WindowText
    Me.lstConditions.Location = New System.Drawing.Point(4, 196)
    Me.lstConditions.Name = "lstConditions"
    Me.lstConditions.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lstConditions.Size = New System.Drawing.Size(476, 95)
    Me.lstConditions.TabIndex = 12
    '
    'cboValue
    '
    Me.cboValue.BackColor = System.Drawing.SystemColors.Window
    Me.cboValue.Cursor = System.Windows.Forms.Cursors.Default
    Me.cboValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cboValue.ForeColor = System.Drawing.SystemColors.WindowText
    Me.cboValue.Location = New System.Drawing.Point(284, 111)
    Me.cboValue.Name = "cboValue"
    Me.cboValue.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cboValue.Size = New System.Drawing.Size(197, 21)
    Me.cboValue.TabIndex = 8
    '
    'cboOperator
    '
    Me.cboOperator.BackColor = System.Drawing.SystemColors.Window
    Me.cboOperator.Cursor = System.Windows.Forms.Cursors.Default
    Me.cboOperator.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cboOperator.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cboOperator.ForeColor = System.Drawing.SystemColors.WindowText
    Me.cboOperator.Location = New System.Drawing.Point(172, 111)
    Me.cboOperator.Name = "cboOperator"
    Me.cboOperator.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cboOperator.Size = New System.Drawing.Size(109, 21)
    Me.cboOperator.TabIndex = 6
    '
    'cboField
    '
    Me.cboField.BackColor = System.Drawing.SystemColors.Window
    Me.cboField.Cursor = System.Windows.Forms.Cursors.Default
    Me.cboField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cboField.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cboField.ForeColor = System.Drawing.SystemColors.WindowText
    Me.cboField.Location = New System.Drawing.Point(4, 111)
    Me.cboField.Name = "cboField"
    Me.cboField.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cboField.Size = New System.Drawing.Size(165, 21)
    Me.cboField.TabIndex = 4
    '
    'cmdSelectFields
    '
    Me.cmdSelectFields.BackColor = System.Drawing.SystemColors.Control
    Me.cmdSelectFields.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdSelectFields.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdSelectFields.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdSelectFields.Location = New System.Drawing.Point(38, 88)
    Me.cmdSelectFields.Name = "cmdSelectFields"
    Me.cmdSelectFields.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdSelectFields.Size = New System.Drawing.Size(90, 22)
    Me.cmdSelectFields.TabIndex = 3
    Me.cmdSelectFields.Text = "Select Fields..."
    Me.cmdSelectFields.UseVisualStyleBackColor = False
    '
    'fraBanner
    '
    Me.fraBanner.BackgroundImage = My.Resources.Resources.Advanced_Filter
    Me.fraBanner.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
    Me.fraBanner.Controls.Add(Me.lblBanner)
    Me.fraBanner.Cursor = System.Windows.Forms.Cursors.Default
    Me.fraBanner.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.fraBanner.ForeColor = System.Drawing.SystemColors.ControlText
    Me.fraBanner.Location = New System.Drawing.Point(0, 0)
    Me.fraBanner.Name = "fraBanner"
    Me.fraBanner.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.fraBanner.Size = New System.Drawing.Size(483, 50)
    Me.fraBanner.TabIndex = 15
    Me.fraBanner.Text = "Frame1"
    '
    'lblBanner
    '
    Me.lblBanner.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblBanner.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblBanner.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblBanner.Location = New System.Drawing.Point(39, 1)
    Me.lblBanner.Name = "lblBanner"
    Me.lblBanner.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lblBanner.Size = New System.Drawing.Size(444, 51)
    Me.lblBanner.TabIndex = 16
    Me.lblBanner.Text = "Descriptive Text"
    '
    'tbrFilter
    '
    Me.tbrFilter.BackgroundImage = My.Resources.Resources.RollableforGrid
    Me.tbrFilter.Dock = System.Windows.Forms.DockStyle.None
    Me.tbrFilter.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
    Me.tbrFilter.ImageList = Me.imgToolbar
    Me.tbrFilter.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.open, Me.closeFilter, Me.delopen, Me.delclose, Me.delete, Me.clear})
    Me.tbrFilter.Location = New System.Drawing.Point(330, 168)
    Me.tbrFilter.Name = "tbrFilter"
    Me.tbrFilter.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
    Me.tbrFilter.Size = New System.Drawing.Size(147, 25)
    Me.tbrFilter.TabIndex = 11
    '
    'imgToolbar
    '
    Me.imgToolbar.ImageStream = CType(resources.GetObject("imgToolbar.ImageStream"), System.Windows.Forms.ImageListStreamer)
    Me.imgToolbar.TransparentColor = System.Drawing.Color.Transparent
    Me.imgToolbar.Images.SetKeyName(0, "open")
    Me.imgToolbar.Images.SetKeyName(1, "clear")
    Me.imgToolbar.Images.SetKeyName(2, "close")
    Me.imgToolbar.Images.SetKeyName(3, "delopen")
    Me.imgToolbar.Images.SetKeyName(4, "delclose")
    Me.imgToolbar.Images.SetKeyName(5, "delcondition")
    '
    'open
    '
    Me.open.AutoSize = False
    Me.open.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.open.Enabled = False
    Me.open.ImageKey = "open"
    Me.open.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
    Me.open.Name = "open"
    Me.open.Size = New System.Drawing.Size(24, 22)
    Me.open.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
    '
    'closeFilter
    '
    Me.closeFilter.AutoSize = False
    Me.closeFilter.Enabled = False
    Me.closeFilter.ImageKey = "close"
    Me.closeFilter.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
    Me.closeFilter.Name = "closeFilter"
    Me.closeFilter.Size = New System.Drawing.Size(24, 22)
    Me.closeFilter.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
    '
    'delopen
    '
    Me.delopen.AutoSize = False
    Me.delopen.Enabled = False
    Me.delopen.ImageKey = "delopen"
    Me.delopen.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
    Me.delopen.Name = "delopen"
    Me.delopen.Size = New System.Drawing.Size(24, 22)
    Me.delopen.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
    '
    'delclose
    '
    Me.delclose.AutoSize = False
    Me.delclose.Enabled = False
    Me.delclose.ImageKey = "delclose"
    Me.delclose.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
    Me.delclose.Name = "delclose"
    Me.delclose.Size = New System.Drawing.Size(24, 22)
    Me.delclose.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
    '
    'delete
    '
    Me.delete.AutoSize = False
    Me.delete.Enabled = False
    Me.delete.ImageKey = "delcondition"
    Me.delete.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
    Me.delete.Name = "delete"
    Me.delete.Size = New System.Drawing.Size(24, 22)
    Me.delete.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
    '
    'clear
    '
    Me.clear.AutoSize = False
    Me.clear.Enabled = False
    Me.clear.ImageKey = "clear"
    Me.clear.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
    Me.clear.Name = "clear"
    Me.clear.Size = New System.Drawing.Size(24, 22)
    Me.clear.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
    '
    'Line8
    '
    Me.Line8.BackColor = System.Drawing.SystemColors.WindowText
    Me.Line8.Location = New System.Drawing.Point(-4, 84)
    Me.Line8.Name = "Line8"
    Me.Line8.Size = New System.Drawing.Size(504, 1)
    Me.Line8.TabIndex = 19
    '
    'Line7
    '
    Me.Line7.BackColor = System.Drawing.SystemColors.Window
    Me.Line7.Location = New System.Drawing.Point(-4, 84)
    Me.Line7.Name = "Line7"
    Me.Line7.Size = New System.Drawing.Size(504, 1)
    Me.Line7.TabIndex = 20
    '
    'label4
    '
    Me.label4.BackColor = System.Drawing.SystemColors.Control
    Me.label4.Cursor = System.Windows.Forms.Cursors.Default
    Me.label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.label4.ForeColor = System.Drawing.SystemColors.ControlText
    Me.label4.Location = New System.Drawing.Point(4, 60)
    Me.label4.Name = "label4"
    Me.label4.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.label4.Size = New System.Drawing.Size(73, 18)
    Me.label4.TabIndex = 0
    Me.label4.Text = "Filter Name:"
    '
    'Label3
    '
    Me.Label3.AutoSize = True
    Me.Label3.BackColor = System.Drawing.SystemColors.Control
    Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
    Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Label3.Location = New System.Drawing.Point(175, 93)
    Me.Label3.Name = "Label3"
    Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Label3.Size = New System.Drawing.Size(48, 13)
    Me.Label3.TabIndex = 5
    Me.Label3.Text = "Operator"
    '
    'lblFieldName
    '
    Me.lblFieldName.BackColor = System.Drawing.SystemColors.Control
    Me.lblFieldName.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblFieldName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblFieldName.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblFieldName.Location = New System.Drawing.Point(5, 93)
    Me.lblFieldName.Name = "lblFieldName"
    Me.lblFieldName.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lblFieldName.Size = New System.Drawing.Size(30, 14)
    Me.lblFieldName.TabIndex = 2
    Me.lblFieldName.Text = "Field"
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.BackColor = System.Drawing.SystemColors.Control
    Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
    Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Label1.Location = New System.Drawing.Point(3, 201)
    Me.Label1.Name = "Label1"
    Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.Label1.Size = New System.Drawing.Size(30, 14)
    Me.Label1.TabIndex = 17
    Me.Label1.Text = "Fil&ter"
    '
    'LblValues
    '
    Me.LblValues.AutoSize = True
    Me.LblValues.BackColor = System.Drawing.SystemColors.Control
    Me.LblValues.Cursor = System.Windows.Forms.Cursors.Default
    Me.LblValues.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.LblValues.ForeColor = System.Drawing.SystemColors.ControlText
    Me.LblValues.Location = New System.Drawing.Point(284, 93)
    Me.LblValues.Name = "LblValues"
    Me.LblValues.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.LblValues.Size = New System.Drawing.Size(39, 13)
    Me.LblValues.TabIndex = 7
    Me.LblValues.Text = "Values"
    '
    'Line1
    '
    Me.Line1.BackColor = System.Drawing.SystemColors.WindowText
    Me.Line1.Location = New System.Drawing.Point(2, 162)
    Me.Line1.Name = "Line1"
    Me.Line1.Size = New System.Drawing.Size(478, 1)
    Me.Line1.TabIndex = 21
    '
    'Line2
    '
    Me.Line2.BackColor = System.Drawing.SystemColors.Window
    Me.Line2.Location = New System.Drawing.Point(2, 162)
    Me.Line2.Name = "Line2"
    Me.Line2.Size = New System.Drawing.Size(438, 1)
    Me.Line2.TabIndex = 22
    '
    'Line3
    '
    Me.Line3.BackColor = System.Drawing.SystemColors.Window
    Me.Line3.Location = New System.Drawing.Point(-4, 55)
    Me.Line3.Name = "Line3"
    Me.Line3.Size = New System.Drawing.Size(505, 1)
    Me.Line3.TabIndex = 23
    '
    'Line4
    '
    Me.Line4.BackColor = System.Drawing.SystemColors.WindowText
    Me.Line4.Location = New System.Drawing.Point(-4, 52)
    Me.Line4.Name = "Line4"
    Me.Line4.Size = New System.Drawing.Size(505, 1)
    Me.Line4.TabIndex = 24
    '
    'Line5
    '
    Me.Line5.BackColor = System.Drawing.SystemColors.Window
    Me.Line5.Location = New System.Drawing.Point(-4, 302)
    Me.Line5.Name = "Line5"
    Me.Line5.Size = New System.Drawing.Size(503, 1)
    Me.Line5.TabIndex = 25
    '
    'Line6
    '
    Me.Line6.BackColor = System.Drawing.SystemColors.WindowText
    Me.Line6.Location = New System.Drawing.Point(-4, 301)
    Me.Line6.Name = "Line6"
    Me.Line6.Size = New System.Drawing.Size(503, 1)
    Me.Line6.TabIndex = 26
    '
    'cmdAdd
    '
    Me.cmdAdd.BackColor = System.Drawing.SystemColors.Control
    Me.cmdAdd.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdAdd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdAdd.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdAdd.Location = New System.Drawing.Point(4, 137)
    Me.cmdAdd.Name = "cmdAdd"
    Me.cmdAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdAdd.Size = New System.Drawing.Size(186, 22)
    Me.cmdAdd.TabIndex = 9
    Me.cmdAdd.Text = "&Add to Filter"
    Me.cmdAdd.UseVisualStyleBackColor = True
    '
    'frmAdvancedFilter
    '
    Me.AcceptButton = Me.cmdOK
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.BackColor = System.Drawing.SystemColors.Control
    Me.CancelButton = Me.cmdCancel
    Me.ClientSize = New System.Drawing.Size(485, 332)
    Me.Controls.Add(Me.cboSelectedFields)
    Me.Controls.Add(Me.txtFilterName)
    Me.Controls.Add(Me.cmdCancel)
    Me.Controls.Add(Me.cmdOK)
    Me.Controls.Add(Me.cmdOR)
    Me.Controls.Add(Me.cmdAdd)
    Me.Controls.Add(Me.lstConditions)
    Me.Controls.Add(Me.cboValue)
    Me.Controls.Add(Me.cboOperator)
    Me.Controls.Add(Me.cboField)
    Me.Controls.Add(Me.cmdSelectFields)
    Me.Controls.Add(Me.fraBanner)
    Me.Controls.Add(Me.tbrFilter)
    Me.Controls.Add(Me.Line8)
    Me.Controls.Add(Me.Line7)
    Me.Controls.Add(Me.label4)
    Me.Controls.Add(Me.Label3)
    Me.Controls.Add(Me.lblFieldName)
    Me.Controls.Add(Me.Label1)
    Me.Controls.Add(Me.LblValues)
    Me.Controls.Add(Me.Line1)
    Me.Controls.Add(Me.Line2)
    Me.Controls.Add(Me.Line3)
    Me.Controls.Add(Me.Line4)
    Me.Controls.Add(Me.Line5)
    Me.Controls.Add(Me.Line6)
    Me.Cursor = System.Windows.Forms.Cursors.Default
    Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Location = New System.Drawing.Point(3, 22)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmAdvancedFilter"
    Me.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Advanced Filter"
    Me.fraBanner.ResumeLayout(False)
    Me.tbrFilter.ResumeLayout(False)
    Me.tbrFilter.PerformLayout()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
#End Region 
	Friend WithEvents lstConditions As System.Windows.Forms.ListBox
	Friend WithEvents cboValue As System.Windows.Forms.ComboBox
	Public WithEvents cmdAdd As System.Windows.Forms.Button
  Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
End Class

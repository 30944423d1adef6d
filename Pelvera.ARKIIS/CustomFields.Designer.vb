<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CustomFields
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CustomFields))
        Me.txtColumnName = New System.Windows.Forms.TextBox
        Me.lblColumnHeader = New System.Windows.Forms.Label
        Me.lstColumnValues = New System.Windows.Forms.ListBox
        Me.cmdRemoveValues = New System.Windows.Forms.Button
        Me.cmdRemoveAllValues = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.lblDescription = New System.Windows.Forms.Label
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdAddValues = New System.Windows.Forms.Button
        Me.grpColumnType = New System.Windows.Forms.GroupBox
        Me.cmbTimeFormat = New System.Windows.Forms.ComboBox
        Me.cmbDateFormat = New System.Windows.Forms.ComboBox
        Me.rdoDateandTime = New System.Windows.Forms.RadioButton
        Me.dtpDateSelection = New System.Windows.Forms.DateTimePicker
        Me.rdoTextorNumber = New System.Windows.Forms.RadioButton
        Me.txtColumnValue = New System.Windows.Forms.TextBox
        Me.columnTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdAddFields = New System.Windows.Forms.Button
        Me.lblCustomFields = New System.Windows.Forms.Label
        Me.cmbFieldType = New System.Windows.Forms.ComboBox
        Me.cmbCustomFields = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmdDeleteColumn = New System.Windows.Forms.Button
        Me.BindingSource1 = New System.Windows.Forms.BindingSource(Me.components)
        Me.tvwTemporary = New System.Windows.Forms.TreeView
        Me.grpColumnType.SuspendLayout()
        CType(Me.BindingSource1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtColumnName
        '
        Me.txtColumnName.Location = New System.Drawing.Point(101, 51)
        Me.txtColumnName.Name = "txtColumnName"
        Me.txtColumnName.Size = New System.Drawing.Size(257, 20)
        Me.txtColumnName.TabIndex = 0
        '
        'lblColumnHeader
        '
        Me.lblColumnHeader.AutoSize = True
        Me.lblColumnHeader.Location = New System.Drawing.Point(15, 53)
        Me.lblColumnHeader.Name = "lblColumnHeader"
        Me.lblColumnHeader.Size = New System.Drawing.Size(63, 13)
        Me.lblColumnHeader.TabIndex = 1
        Me.lblColumnHeader.Text = "Field Name:"
        '
        'lstColumnValues
        '
        Me.lstColumnValues.FormattingEnabled = True
        Me.lstColumnValues.IntegralHeight = False
        Me.lstColumnValues.Location = New System.Drawing.Point(12, 218)
        Me.lstColumnValues.Name = "lstColumnValues"
        Me.lstColumnValues.Size = New System.Drawing.Size(393, 78)
        Me.lstColumnValues.TabIndex = 3
        Me.lstColumnValues.TabStop = False
        '
        'cmdRemoveValues
        '
        Me.cmdRemoveValues.Location = New System.Drawing.Point(415, 218)
        Me.cmdRemoveValues.Name = "cmdRemoveValues"
        Me.cmdRemoveValues.Size = New System.Drawing.Size(69, 23)
        Me.cmdRemoveValues.TabIndex = 13
        Me.cmdRemoveValues.Text = "&Remove"
        Me.cmdRemoveValues.UseVisualStyleBackColor = True
        '
        'cmdRemoveAllValues
        '
        Me.cmdRemoveAllValues.Location = New System.Drawing.Point(415, 247)
        Me.cmdRemoveAllValues.Name = "cmdRemoveAllValues"
        Me.cmdRemoveAllValues.Size = New System.Drawing.Size(69, 23)
        Me.cmdRemoveAllValues.TabIndex = 14
        Me.cmdRemoveAllValues.Text = "Remove A&ll"
        Me.cmdRemoveAllValues.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(415, 302)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(69, 23)
        Me.cmdCancel.TabIndex = 16
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'lblDescription
        '
        Me.lblDescription.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblDescription.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDescription.Location = New System.Drawing.Point(-1, 1)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(497, 44)
        Me.lblDescription.TabIndex = 17
        Me.lblDescription.Text = resources.GetString("lblDescription.Text")
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(336, 302)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(69, 23)
        Me.cmdOK.TabIndex = 15
        Me.cmdOK.Text = "&OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdAddValues
        '
        Me.cmdAddValues.Location = New System.Drawing.Point(415, 182)
        Me.cmdAddValues.Name = "cmdAddValues"
        Me.cmdAddValues.Size = New System.Drawing.Size(69, 23)
        Me.cmdAddValues.TabIndex = 12
        Me.cmdAddValues.Text = "&Add"
        Me.cmdAddValues.UseVisualStyleBackColor = True
        '
        'grpColumnType
        '
        Me.grpColumnType.Controls.Add(Me.cmbTimeFormat)
        Me.grpColumnType.Controls.Add(Me.cmbDateFormat)
        Me.grpColumnType.Controls.Add(Me.rdoDateandTime)
        Me.grpColumnType.Controls.Add(Me.dtpDateSelection)
        Me.grpColumnType.Controls.Add(Me.rdoTextorNumber)
        Me.grpColumnType.Controls.Add(Me.txtColumnValue)
        Me.grpColumnType.Location = New System.Drawing.Point(11, 145)
        Me.grpColumnType.Name = "grpColumnType"
        Me.grpColumnType.Size = New System.Drawing.Size(397, 68)
        Me.grpColumnType.TabIndex = 5
        Me.grpColumnType.TabStop = False
        Me.grpColumnType.Text = "Field Value Type"
        '
        'cmbTimeFormat
        '
        Me.cmbTimeFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTimeFormat.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmbTimeFormat.FormattingEnabled = True
        Me.cmbTimeFormat.Items.AddRange(New Object() {"<No Time>", "H.m", "H.m.s", "H.m' Uhr '", "H:m", "H:m:s", "h.m", "h.m tt", "h.m.s", "h.m.s tt", "h:m", "h:m tt", "h:m:s", "h:m:s tt", "h:m:s.tt"})
        Me.cmbTimeFormat.Location = New System.Drawing.Point(221, 36)
        Me.cmbTimeFormat.Name = "cmbTimeFormat"
        Me.cmbTimeFormat.Size = New System.Drawing.Size(69, 21)
        Me.cmbTimeFormat.TabIndex = 10
        '
        'cmbDateFormat
        '
        Me.cmbDateFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDateFormat.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmbDateFormat.FormattingEnabled = True
        Me.cmbDateFormat.Items.AddRange(New Object() {"<Use default>", "M/d/yy", "M/d/yyyy", "MMMM d, yyyy", "d.M.yy", "d/M/yy", "d.M.yyyy", "d/M/yyyy", "d MMM yy", "d MMM yyyy", "d-MMM-yy", "d-MMMM-yyyy", "d MMMM yyyy", "d MMMM, yyyy", "d. MMM yyyy", "d. MMMM yyyy", "dddd, MMMM d, yyyy", "dddd, d. MMMM yyyy", "dddd, d MMMM yyyy", "dddd, d MMMM, yyyy", "yy/M/d", "yyyy-M-d", "yyyy-MM-d", "yyyy/M/d"})
        Me.cmbDateFormat.Location = New System.Drawing.Point(102, 36)
        Me.cmbDateFormat.Name = "cmbDateFormat"
        Me.cmbDateFormat.Size = New System.Drawing.Size(113, 21)
        Me.cmbDateFormat.TabIndex = 9
        '
        'rdoDateandTime
        '
        Me.rdoDateandTime.AutoSize = True
        Me.rdoDateandTime.Location = New System.Drawing.Point(9, 36)
        Me.rdoDateandTime.Name = "rdoDateandTime"
        Me.rdoDateandTime.Size = New System.Drawing.Size(91, 17)
        Me.rdoDateandTime.TabIndex = 8
        Me.rdoDateandTime.Text = "Date and time"
        Me.rdoDateandTime.UseVisualStyleBackColor = True
        '
        'dtpDateSelection
        '
        Me.dtpDateSelection.Checked = False
        Me.dtpDateSelection.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dtpDateSelection.Location = New System.Drawing.Point(296, 36)
        Me.dtpDateSelection.Name = "dtpDateSelection"
        Me.dtpDateSelection.Size = New System.Drawing.Size(95, 20)
        Me.dtpDateSelection.TabIndex = 11
        '
        'rdoTextorNumber
        '
        Me.rdoTextorNumber.AutoSize = True
        Me.rdoTextorNumber.Checked = True
        Me.rdoTextorNumber.Location = New System.Drawing.Point(9, 13)
        Me.rdoTextorNumber.Name = "rdoTextorNumber"
        Me.rdoTextorNumber.Size = New System.Drawing.Size(88, 17)
        Me.rdoTextorNumber.TabIndex = 6
        Me.rdoTextorNumber.TabStop = True
        Me.rdoTextorNumber.Text = "Text/Number"
        Me.rdoTextorNumber.UseVisualStyleBackColor = True
        '
        'txtColumnValue
        '
        Me.txtColumnValue.Location = New System.Drawing.Point(102, 10)
        Me.txtColumnValue.Name = "txtColumnValue"
        Me.txtColumnValue.Size = New System.Drawing.Size(277, 20)
        Me.txtColumnValue.TabIndex = 7
        '
        'columnTip
        '
        Me.columnTip.IsBalloon = True
        Me.columnTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.columnTip.ToolTipTitle = "The file name cannot contain the invalid character."
        '
        'cmdAddFields
        '
        Me.cmdAddFields.Location = New System.Drawing.Point(366, 79)
        Me.cmdAddFields.Name = "cmdAddFields"
        Me.cmdAddFields.Size = New System.Drawing.Size(60, 23)
        Me.cmdAddFields.TabIndex = 2
        Me.cmdAddFields.Text = "&Add"
        Me.cmdAddFields.UseVisualStyleBackColor = True
        '
        'lblCustomFields
        '
        Me.lblCustomFields.AutoSize = True
        Me.lblCustomFields.Location = New System.Drawing.Point(15, 83)
        Me.lblCustomFields.Name = "lblCustomFields"
        Me.lblCustomFields.Size = New System.Drawing.Size(59, 13)
        Me.lblCustomFields.TabIndex = 19
        Me.lblCustomFields.Text = "Field Type:"
        '
        'cmbFieldType
        '
        Me.cmbFieldType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFieldType.FormattingEnabled = True
        Me.cmbFieldType.Items.AddRange(New Object() {"Text/Number", "Date and time"})
        Me.cmbFieldType.Location = New System.Drawing.Point(101, 80)
        Me.cmbFieldType.Name = "cmbFieldType"
        Me.cmbFieldType.Size = New System.Drawing.Size(259, 21)
        Me.cmbFieldType.TabIndex = 1
        '
        'cmbCustomFields
        '
        Me.cmbCustomFields.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCustomFields.FormattingEnabled = True
        Me.cmbCustomFields.Location = New System.Drawing.Point(101, 115)
        Me.cmbCustomFields.Name = "cmbCustomFields"
        Me.cmbCustomFields.Size = New System.Drawing.Size(259, 21)
        Me.cmbCustomFields.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(14, 118)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(81, 13)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "Custom Field(s):"
        '
        'cmdDeleteColumn
        '
        Me.cmdDeleteColumn.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.cmdDeleteColumn.Location = New System.Drawing.Point(366, 114)
        Me.cmdDeleteColumn.Name = "cmdDeleteColumn"
        Me.cmdDeleteColumn.Size = New System.Drawing.Size(60, 23)
        Me.cmdDeleteColumn.TabIndex = 4
        Me.cmdDeleteColumn.Text = "Delete"
        Me.cmdDeleteColumn.UseVisualStyleBackColor = True
        '
        'tvwTemporary
        '
        Me.tvwTemporary.Location = New System.Drawing.Point(507, 193)
        Me.tvwTemporary.Name = "tvwTemporary"
        Me.tvwTemporary.Size = New System.Drawing.Size(181, 165)
        Me.tvwTemporary.TabIndex = 31
        '
        'CustomFields
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(491, 325)
        Me.Controls.Add(Me.tvwTemporary)
        Me.Controls.Add(Me.cmdDeleteColumn)
        Me.Controls.Add(Me.cmbCustomFields)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmbFieldType)
        Me.Controls.Add(Me.lblCustomFields)
        Me.Controls.Add(Me.cmdAddFields)
        Me.Controls.Add(Me.grpColumnType)
        Me.Controls.Add(Me.cmdAddValues)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdRemoveAllValues)
        Me.Controls.Add(Me.cmdRemoveValues)
        Me.Controls.Add(Me.lstColumnValues)
        Me.Controls.Add(Me.lblColumnHeader)
        Me.Controls.Add(Me.txtColumnName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CustomFields"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Custom Fields"
        Me.grpColumnType.ResumeLayout(False)
        Me.grpColumnType.PerformLayout()
        CType(Me.BindingSource1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtColumnName As System.Windows.Forms.TextBox
    Friend WithEvents lblColumnHeader As System.Windows.Forms.Label
    Friend WithEvents lstColumnValues As System.Windows.Forms.ListBox
    Friend WithEvents cmdRemoveValues As System.Windows.Forms.Button
    Friend WithEvents cmdRemoveAllValues As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdAddValues As System.Windows.Forms.Button
    Friend WithEvents grpColumnType As System.Windows.Forms.GroupBox
    Friend WithEvents dtpDateSelection As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtColumnValue As System.Windows.Forms.TextBox
    Friend WithEvents rdoDateandTime As System.Windows.Forms.RadioButton
    Friend WithEvents rdoTextorNumber As System.Windows.Forms.RadioButton
    Friend WithEvents cmbDateFormat As System.Windows.Forms.ComboBox
    Friend WithEvents cmbTimeFormat As System.Windows.Forms.ComboBox
    Friend WithEvents columnTip As System.Windows.Forms.ToolTip
    Friend WithEvents cmdAddFields As System.Windows.Forms.Button
    Friend WithEvents lblCustomFields As System.Windows.Forms.Label
    Friend WithEvents cmbFieldType As System.Windows.Forms.ComboBox
    Friend WithEvents cmbCustomFields As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdDeleteColumn As System.Windows.Forms.Button
    Friend WithEvents BindingSource1 As System.Windows.Forms.BindingSource
    Friend WithEvents tvwTemporary As System.Windows.Forms.TreeView

End Class

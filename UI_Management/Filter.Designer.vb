<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Filter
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Filter))
        Me.FieldsLabel = New System.Windows.Forms.Label
        Me.OperatorLabel = New System.Windows.Forms.Label
        Me.ValuesLabel = New System.Windows.Forms.Label
        Me.FieldComboBox = New System.Windows.Forms.ComboBox
        Me.OperatorComboBox = New System.Windows.Forms.ComboBox
        Me.ConditonTextBox = New System.Windows.Forms.TextBox
        Me.AddFilterButton = New System.Windows.Forms.Button
        Me.ORFilterButton = New System.Windows.Forms.Button
        Me.FilterQueryListBox = New System.Windows.Forms.ListBox
        Me.CancelBtn = New System.Windows.Forms.Button
        Me.OkButton = New System.Windows.Forms.Button
        Me.OpenBracketsButton = New System.Windows.Forms.Button
        Me.CloseBracketsButton = New System.Windows.Forms.Button
        Me.DeleteOpenBracketsButton = New System.Windows.Forms.Button
        Me.DeleteCloseBracketsButton = New System.Windows.Forms.Button
        Me.DeleteButton = New System.Windows.Forms.Button
        Me.ClearButton = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.ClearFilterButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'FieldsLabel
        '
        Me.FieldsLabel.AutoSize = True
        Me.FieldsLabel.Location = New System.Drawing.Point(12, 8)
        Me.FieldsLabel.Name = "FieldsLabel"
        Me.FieldsLabel.Size = New System.Drawing.Size(37, 13)
        Me.FieldsLabel.TabIndex = 0
        Me.FieldsLabel.Text = "&Fields:"
        '
        'OperatorLabel
        '
        Me.OperatorLabel.AutoSize = True
        Me.OperatorLabel.Location = New System.Drawing.Point(159, 8)
        Me.OperatorLabel.Name = "OperatorLabel"
        Me.OperatorLabel.Size = New System.Drawing.Size(51, 13)
        Me.OperatorLabel.TabIndex = 1
        Me.OperatorLabel.Text = "&Operator:"
        '
        'ValuesLabel
        '
        Me.ValuesLabel.AutoSize = True
        Me.ValuesLabel.Location = New System.Drawing.Point(285, 8)
        Me.ValuesLabel.Name = "ValuesLabel"
        Me.ValuesLabel.Size = New System.Drawing.Size(42, 13)
        Me.ValuesLabel.TabIndex = 2
        Me.ValuesLabel.Text = "&Values:"
        '
        'FieldComboBox
        '
        Me.FieldComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FieldComboBox.FormattingEnabled = True
        Me.FieldComboBox.Location = New System.Drawing.Point(12, 24)
        Me.FieldComboBox.Name = "FieldComboBox"
        Me.FieldComboBox.Size = New System.Drawing.Size(144, 21)
        Me.FieldComboBox.TabIndex = 3
        '
        'OperatorComboBox
        '
        Me.OperatorComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OperatorComboBox.FormattingEnabled = True
        Me.OperatorComboBox.Location = New System.Drawing.Point(162, 24)
        Me.OperatorComboBox.Name = "OperatorComboBox"
        Me.OperatorComboBox.Size = New System.Drawing.Size(116, 21)
        Me.OperatorComboBox.TabIndex = 4
        '
        'ConditonTextBox
        '
        Me.ConditonTextBox.Location = New System.Drawing.Point(284, 24)
        Me.ConditonTextBox.Name = "ConditonTextBox"
        Me.ConditonTextBox.Size = New System.Drawing.Size(161, 20)
        Me.ConditonTextBox.TabIndex = 5
        '
        'AddFilterButton
        '
        Me.AddFilterButton.Location = New System.Drawing.Point(12, 51)
        Me.AddFilterButton.Name = "AddFilterButton"
        Me.AddFilterButton.Size = New System.Drawing.Size(144, 23)
        Me.AddFilterButton.TabIndex = 6
        Me.AddFilterButton.Text = "&Add to Filter"
        Me.AddFilterButton.UseVisualStyleBackColor = True
        '
        'ORFilterButton
        '
        Me.ORFilterButton.Enabled = False
        Me.ORFilterButton.Location = New System.Drawing.Point(284, 50)
        Me.ORFilterButton.Name = "ORFilterButton"
        Me.ORFilterButton.Size = New System.Drawing.Size(161, 23)
        Me.ORFilterButton.TabIndex = 7
        Me.ORFilterButton.Text = "'O&R' to Filter"
        Me.ORFilterButton.UseVisualStyleBackColor = True
        '
        'FilterQueryListBox
        '
        Me.FilterQueryListBox.FormattingEnabled = True
        Me.FilterQueryListBox.Location = New System.Drawing.Point(12, 119)
        Me.FilterQueryListBox.Name = "FilterQueryListBox"
        Me.FilterQueryListBox.Size = New System.Drawing.Size(433, 121)
        Me.FilterQueryListBox.TabIndex = 14
        '
        'CancelBtn
        '
        Me.CancelBtn.Location = New System.Drawing.Point(370, 246)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(75, 23)
        Me.CancelBtn.TabIndex = 16
        Me.CancelBtn.Text = "&Cancel"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(289, 246)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 15
        Me.OkButton.Text = "O&K"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'OpenBracketsButton
        '
        Me.OpenBracketsButton.Enabled = False
        Me.OpenBracketsButton.Image = CType(resources.GetObject("OpenBracketsButton.Image"), System.Drawing.Image)
        Me.OpenBracketsButton.Location = New System.Drawing.Point(266, 88)
        Me.OpenBracketsButton.Name = "OpenBracketsButton"
        Me.OpenBracketsButton.Size = New System.Drawing.Size(32, 23)
        Me.OpenBracketsButton.TabIndex = 8
        Me.OpenBracketsButton.UseVisualStyleBackColor = True
        '
        'CloseBracketsButton
        '
        Me.CloseBracketsButton.Enabled = False
        Me.CloseBracketsButton.Image = CType(resources.GetObject("CloseBracketsButton.Image"), System.Drawing.Image)
        Me.CloseBracketsButton.Location = New System.Drawing.Point(297, 88)
        Me.CloseBracketsButton.Name = "CloseBracketsButton"
        Me.CloseBracketsButton.Size = New System.Drawing.Size(32, 23)
        Me.CloseBracketsButton.TabIndex = 9
        Me.CloseBracketsButton.UseVisualStyleBackColor = True
        '
        'DeleteOpenBracketsButton
        '
        Me.DeleteOpenBracketsButton.Enabled = False
        Me.DeleteOpenBracketsButton.Image = CType(resources.GetObject("DeleteOpenBracketsButton.Image"), System.Drawing.Image)
        Me.DeleteOpenBracketsButton.Location = New System.Drawing.Point(328, 88)
        Me.DeleteOpenBracketsButton.Name = "DeleteOpenBracketsButton"
        Me.DeleteOpenBracketsButton.Size = New System.Drawing.Size(31, 23)
        Me.DeleteOpenBracketsButton.TabIndex = 10
        Me.DeleteOpenBracketsButton.UseVisualStyleBackColor = True
        '
        'DeleteCloseBracketsButton
        '
        Me.DeleteCloseBracketsButton.Enabled = False
        Me.DeleteCloseBracketsButton.Image = CType(resources.GetObject("DeleteCloseBracketsButton.Image"), System.Drawing.Image)
        Me.DeleteCloseBracketsButton.Location = New System.Drawing.Point(358, 88)
        Me.DeleteCloseBracketsButton.Name = "DeleteCloseBracketsButton"
        Me.DeleteCloseBracketsButton.Size = New System.Drawing.Size(29, 23)
        Me.DeleteCloseBracketsButton.TabIndex = 11
        Me.DeleteCloseBracketsButton.UseVisualStyleBackColor = True
        '
        'DeleteButton
        '
        Me.DeleteButton.Enabled = False
        Me.DeleteButton.Image = CType(resources.GetObject("DeleteButton.Image"), System.Drawing.Image)
        Me.DeleteButton.Location = New System.Drawing.Point(386, 88)
        Me.DeleteButton.Name = "DeleteButton"
        Me.DeleteButton.Size = New System.Drawing.Size(29, 23)
        Me.DeleteButton.TabIndex = 12
        Me.DeleteButton.Text = "    "
        Me.DeleteButton.UseVisualStyleBackColor = True
        '
        'ClearButton
        '
        Me.ClearButton.Enabled = False
        Me.ClearButton.Image = CType(resources.GetObject("ClearButton.Image"), System.Drawing.Image)
        Me.ClearButton.Location = New System.Drawing.Point(414, 88)
        Me.ClearButton.Name = "ClearButton"
        Me.ClearButton.Size = New System.Drawing.Size(31, 23)
        Me.ClearButton.TabIndex = 13
        Me.ClearButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 98)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 13)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "Fi&lter :"
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(-5, -6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(472, 88)
        Me.GroupBox1.TabIndex = 19
        Me.GroupBox1.TabStop = False
        '
        'ClearFilterButton
        '
        Me.ClearFilterButton.Enabled = False
        Me.ClearFilterButton.Location = New System.Drawing.Point(12, 246)
        Me.ClearFilterButton.Name = "ClearFilterButton"
        Me.ClearFilterButton.Size = New System.Drawing.Size(75, 23)
        Me.ClearFilterButton.TabIndex = 17
        Me.ClearFilterButton.Text = "&Clear Filter"
        Me.ClearFilterButton.UseVisualStyleBackColor = True
        '
        'Filter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(455, 278)
        Me.Controls.Add(Me.ClearFilterButton)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ClearButton)
        Me.Controls.Add(Me.DeleteButton)
        Me.Controls.Add(Me.DeleteCloseBracketsButton)
        Me.Controls.Add(Me.DeleteOpenBracketsButton)
        Me.Controls.Add(Me.CloseBracketsButton)
        Me.Controls.Add(Me.OpenBracketsButton)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.FilterQueryListBox)
        Me.Controls.Add(Me.ORFilterButton)
        Me.Controls.Add(Me.AddFilterButton)
        Me.Controls.Add(Me.ConditonTextBox)
        Me.Controls.Add(Me.OperatorComboBox)
        Me.Controls.Add(Me.FieldComboBox)
        Me.Controls.Add(Me.ValuesLabel)
        Me.Controls.Add(Me.OperatorLabel)
        Me.Controls.Add(Me.FieldsLabel)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Filter"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Filter"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FieldsLabel As System.Windows.Forms.Label
    Friend WithEvents OperatorLabel As System.Windows.Forms.Label
    Friend WithEvents ValuesLabel As System.Windows.Forms.Label
    Friend WithEvents FieldComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents OperatorComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ConditonTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AddFilterButton As System.Windows.Forms.Button
    Friend WithEvents ORFilterButton As System.Windows.Forms.Button
    Friend WithEvents FilterQueryListBox As System.Windows.Forms.ListBox
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents OpenBracketsButton As System.Windows.Forms.Button
    Friend WithEvents CloseBracketsButton As System.Windows.Forms.Button
    Friend WithEvents DeleteOpenBracketsButton As System.Windows.Forms.Button
    Friend WithEvents DeleteCloseBracketsButton As System.Windows.Forms.Button
    Friend WithEvents DeleteButton As System.Windows.Forms.Button
    Friend WithEvents ClearButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ClearFilterButton As System.Windows.Forms.Button
End Class

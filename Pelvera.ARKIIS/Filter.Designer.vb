<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Filter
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Filter))
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.FieldsCombo = New System.Windows.Forms.ComboBox
        Me.operatorValue = New System.Windows.Forms.ComboBox
        Me.Values = New System.Windows.Forms.ComboBox
        Me.AndButton = New System.Windows.Forms.Button
        Me.OrButton = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.DelCloseBrack = New System.Windows.Forms.Button
        Me.FilterImage = New System.Windows.Forms.ImageList(Me.components)
        Me.DelAll = New System.Windows.Forms.Button
        Me.ClearAll = New System.Windows.Forms.Button
        Me.CloseBrack = New System.Windows.Forms.Button
        Me.DelOpenBrack = New System.Windows.Forms.Button
        Me.OpenBrack = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.lstFilterlists = New System.Windows.Forms.ListBox
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(352, 280)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 13
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(425, 280)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 14
        Me.Cancel_Button.Text = "Cancel"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(1, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(34, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "F&ields"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(191, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "&Operator"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(308, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(39, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "&Values"
        '
        'FieldsCombo
        '
        Me.FieldsCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FieldsCombo.FormattingEnabled = True
        Me.FieldsCombo.Location = New System.Drawing.Point(4, 25)
        Me.FieldsCombo.Name = "FieldsCombo"
        Me.FieldsCombo.Size = New System.Drawing.Size(184, 21)
        Me.FieldsCombo.TabIndex = 1
        '
        'operatorValue
        '
        Me.operatorValue.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.operatorValue.FormattingEnabled = True
        Me.operatorValue.Items.AddRange(New Object() {"=", "<>"})
        Me.operatorValue.Location = New System.Drawing.Point(194, 25)
        Me.operatorValue.Name = "operatorValue"
        Me.operatorValue.Size = New System.Drawing.Size(109, 21)
        Me.operatorValue.TabIndex = 2
        '
        'Values
        '
        Me.Values.FormattingEnabled = True
        Me.Values.Location = New System.Drawing.Point(311, 25)
        Me.Values.Name = "Values"
        Me.Values.Size = New System.Drawing.Size(184, 21)
        Me.Values.TabIndex = 3
        '
        'AndButton
        '
        Me.AndButton.Location = New System.Drawing.Point(4, 52)
        Me.AndButton.Name = "AndButton"
        Me.AndButton.Size = New System.Drawing.Size(184, 29)
        Me.AndButton.TabIndex = 4
        Me.AndButton.Text = "&Add to Filter"
        Me.AndButton.UseVisualStyleBackColor = True
        '
        'OrButton
        '
        Me.OrButton.Location = New System.Drawing.Point(311, 52)
        Me.OrButton.Name = "OrButton"
        Me.OrButton.Size = New System.Drawing.Size(184, 29)
        Me.OrButton.TabIndex = 5
        Me.OrButton.Text = "'O&R' to Filter"
        Me.OrButton.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.DelCloseBrack)
        Me.GroupBox1.Controls.Add(Me.DelAll)
        Me.GroupBox1.Controls.Add(Me.ClearAll)
        Me.GroupBox1.Controls.Add(Me.CloseBrack)
        Me.GroupBox1.Controls.Add(Me.DelOpenBrack)
        Me.GroupBox1.Controls.Add(Me.OpenBrack)
        Me.GroupBox1.Location = New System.Drawing.Point(292, 87)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(203, 40)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        '
        'DelCloseBrack
        '
        Me.DelCloseBrack.ImageKey = "DelCloseBracket.ico"
        Me.DelCloseBrack.ImageList = Me.FilterImage
        Me.DelCloseBrack.Location = New System.Drawing.Point(100, 10)
        Me.DelCloseBrack.Name = "DelCloseBrack"
        Me.DelCloseBrack.Size = New System.Drawing.Size(33, 25)
        Me.DelCloseBrack.TabIndex = 9
        Me.DelCloseBrack.UseVisualStyleBackColor = True
        '
        'FilterImage
        '
        Me.FilterImage.ImageStream = CType(resources.GetObject("FilterImage.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.FilterImage.TransparentColor = System.Drawing.Color.Transparent
        Me.FilterImage.Images.SetKeyName(0, "CloseBracket.ico")
        Me.FilterImage.Images.SetKeyName(1, "DelOpenBraket.ico")
        Me.FilterImage.Images.SetKeyName(2, "DelCloseBracket.ico")
        Me.FilterImage.Images.SetKeyName(3, "OpenBracket.ico")
        Me.FilterImage.Images.SetKeyName(4, "ClearAll.ico")
        Me.FilterImage.Images.SetKeyName(5, "Delete.ico")
        '
        'DelAll
        '
        Me.DelAll.ImageKey = "Delete.ico"
        Me.DelAll.ImageList = Me.FilterImage
        Me.DelAll.Location = New System.Drawing.Point(133, 10)
        Me.DelAll.Name = "DelAll"
        Me.DelAll.Size = New System.Drawing.Size(33, 25)
        Me.DelAll.TabIndex = 10
        Me.DelAll.UseVisualStyleBackColor = True
        '
        'ClearAll
        '
        Me.ClearAll.ImageKey = "ClearAll.ico"
        Me.ClearAll.ImageList = Me.FilterImage
        Me.ClearAll.Location = New System.Drawing.Point(166, 10)
        Me.ClearAll.Name = "ClearAll"
        Me.ClearAll.Size = New System.Drawing.Size(33, 25)
        Me.ClearAll.TabIndex = 11
        Me.ClearAll.UseVisualStyleBackColor = True
        '
        'CloseBrack
        '
        Me.CloseBrack.ImageKey = "CloseBracket.ico"
        Me.CloseBrack.ImageList = Me.FilterImage
        Me.CloseBrack.Location = New System.Drawing.Point(35, 10)
        Me.CloseBrack.Name = "CloseBrack"
        Me.CloseBrack.Size = New System.Drawing.Size(33, 25)
        Me.CloseBrack.TabIndex = 7
        Me.CloseBrack.UseVisualStyleBackColor = True
        '
        'DelOpenBrack
        '
        Me.DelOpenBrack.ImageKey = "DelOpenBraket.ico"
        Me.DelOpenBrack.ImageList = Me.FilterImage
        Me.DelOpenBrack.Location = New System.Drawing.Point(68, 10)
        Me.DelOpenBrack.Name = "DelOpenBrack"
        Me.DelOpenBrack.Size = New System.Drawing.Size(33, 25)
        Me.DelOpenBrack.TabIndex = 8
        Me.DelOpenBrack.UseVisualStyleBackColor = True
        '
        'OpenBrack
        '
        Me.OpenBrack.ImageKey = "OpenBracket.ico"
        Me.OpenBrack.ImageList = Me.FilterImage
        Me.OpenBrack.Location = New System.Drawing.Point(3, 10)
        Me.OpenBrack.Name = "OpenBrack"
        Me.OpenBrack.Size = New System.Drawing.Size(33, 25)
        Me.OpenBrack.TabIndex = 6
        Me.OpenBrack.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(1, 110)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(29, 13)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "&Filter"
        '
        'lstFilterlists
        '
        Me.lstFilterlists.FormattingEnabled = True
        Me.lstFilterlists.HorizontalScrollbar = True
        Me.lstFilterlists.Location = New System.Drawing.Point(3, 130)
        Me.lstFilterlists.Name = "lstFilterlists"
        Me.lstFilterlists.Size = New System.Drawing.Size(492, 147)
        Me.lstFilterlists.TabIndex = 12
        '
        'Filter
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(499, 305)
        Me.Controls.Add(Me.lstFilterlists)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.OrButton)
        Me.Controls.Add(Me.AndButton)
        Me.Controls.Add(Me.Values)
        Me.Controls.Add(Me.operatorValue)
        Me.Controls.Add(Me.FieldsCombo)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Filter"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Filter"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents FieldsCombo As System.Windows.Forms.ComboBox
    Friend WithEvents operatorValue As System.Windows.Forms.ComboBox
    Friend WithEvents Values As System.Windows.Forms.ComboBox
    Friend WithEvents AndButton As System.Windows.Forms.Button
    Friend WithEvents OrButton As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents DelCloseBrack As System.Windows.Forms.Button
    Friend WithEvents DelAll As System.Windows.Forms.Button
    Friend WithEvents ClearAll As System.Windows.Forms.Button
    Friend WithEvents DelOpenBrack As System.Windows.Forms.Button
    Friend WithEvents OpenBrack As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents CloseBrack As System.Windows.Forms.Button
    Friend WithEvents lstFilterlists As System.Windows.Forms.ListBox
    Friend WithEvents FilterImage As System.Windows.Forms.ImageList

End Class

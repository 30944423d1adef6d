<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAdvancedscheduleOptions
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAdvancedscheduleOptions))
        Me.lblAdvancedStartDate = New System.Windows.Forms.Label
        Me.chkEndDate = New System.Windows.Forms.CheckBox
        Me.dtpStartDate = New System.Windows.Forms.DateTimePicker
        Me.dtpEndDate = New System.Windows.Forms.DateTimePicker
        Me.grpAdvancedSchedule = New System.Windows.Forms.GroupBox
        Me.lblDuration = New System.Windows.Forms.Label
        Me.chkRepeatTask = New System.Windows.Forms.CheckBox
        Me.chkStopatTime = New System.Windows.Forms.CheckBox
        Me.lblMinutes = New System.Windows.Forms.Label
        Me.lblHour = New System.Windows.Forms.Label
        Me.numMinutes = New System.Windows.Forms.NumericUpDown
        Me.numHours = New System.Windows.Forms.NumericUpDown
        Me.lblUntil = New System.Windows.Forms.Label
        Me.cmbHourormin = New System.Windows.Forms.ComboBox
        Me.num = New System.Windows.Forms.NumericUpDown
        Me.lblEvery = New System.Windows.Forms.Label
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.grpAdvancedSchedule.SuspendLayout()
        CType(Me.numMinutes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numHours, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.num, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblAdvancedStartDate
        '
        Me.lblAdvancedStartDate.AutoSize = True
        Me.lblAdvancedStartDate.Location = New System.Drawing.Point(28, 15)
        Me.lblAdvancedStartDate.Name = "lblAdvancedStartDate"
        Me.lblAdvancedStartDate.Size = New System.Drawing.Size(58, 13)
        Me.lblAdvancedStartDate.TabIndex = 0
        Me.lblAdvancedStartDate.Text = "Start Date:"
        '
        'chkEndDate
        '
        Me.chkEndDate.AutoSize = True
        Me.chkEndDate.Location = New System.Drawing.Point(27, 42)
        Me.chkEndDate.Name = "chkEndDate"
        Me.chkEndDate.Size = New System.Drawing.Size(71, 17)
        Me.chkEndDate.TabIndex = 1
        Me.chkEndDate.Text = "End Date"
        Me.chkEndDate.UseVisualStyleBackColor = True
        '
        'dtpStartDate
        '
        Me.dtpStartDate.Location = New System.Drawing.Point(111, 15)
        Me.dtpStartDate.Name = "dtpStartDate"
        Me.dtpStartDate.Size = New System.Drawing.Size(219, 20)
        Me.dtpStartDate.TabIndex = 2
        '
        'dtpEndDate
        '
        Me.dtpEndDate.Location = New System.Drawing.Point(111, 42)
        Me.dtpEndDate.Name = "dtpEndDate"
        Me.dtpEndDate.Size = New System.Drawing.Size(219, 20)
        Me.dtpEndDate.TabIndex = 3
        '
        'grpAdvancedSchedule
        '
        Me.grpAdvancedSchedule.Controls.Add(Me.lblDuration)
        Me.grpAdvancedSchedule.Controls.Add(Me.chkRepeatTask)
        Me.grpAdvancedSchedule.Controls.Add(Me.chkStopatTime)
        Me.grpAdvancedSchedule.Controls.Add(Me.lblMinutes)
        Me.grpAdvancedSchedule.Controls.Add(Me.lblHour)
        Me.grpAdvancedSchedule.Controls.Add(Me.numMinutes)
        Me.grpAdvancedSchedule.Controls.Add(Me.numHours)
        Me.grpAdvancedSchedule.Controls.Add(Me.lblUntil)
        Me.grpAdvancedSchedule.Controls.Add(Me.cmbHourormin)
        Me.grpAdvancedSchedule.Controls.Add(Me.num)
        Me.grpAdvancedSchedule.Controls.Add(Me.lblEvery)
        Me.grpAdvancedSchedule.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.grpAdvancedSchedule.Location = New System.Drawing.Point(8, 68)
        Me.grpAdvancedSchedule.Name = "grpAdvancedSchedule"
        Me.grpAdvancedSchedule.Size = New System.Drawing.Size(329, 124)
        Me.grpAdvancedSchedule.TabIndex = 4
        Me.grpAdvancedSchedule.TabStop = False
        '
        'lblDuration
        '
        Me.lblDuration.AutoSize = True
        Me.lblDuration.Location = New System.Drawing.Point(53, 59)
        Me.lblDuration.Name = "lblDuration"
        Me.lblDuration.Size = New System.Drawing.Size(47, 13)
        Me.lblDuration.TabIndex = 9
        Me.lblDuration.Text = "Duration"
        '
        'chkRepeatTask
        '
        Me.chkRepeatTask.AutoSize = True
        Me.chkRepeatTask.Location = New System.Drawing.Point(15, 0)
        Me.chkRepeatTask.Name = "chkRepeatTask"
        Me.chkRepeatTask.Size = New System.Drawing.Size(88, 17)
        Me.chkRepeatTask.TabIndex = 7
        Me.chkRepeatTask.Text = "Repeat Task"
        Me.chkRepeatTask.UseVisualStyleBackColor = True
        '
        'chkStopatTime
        '
        Me.chkStopatTime.AutoSize = True
        Me.chkStopatTime.Location = New System.Drawing.Point(41, 92)
        Me.chkStopatTime.Name = "chkStopatTime"
        Me.chkStopatTime.Size = New System.Drawing.Size(226, 17)
        Me.chkStopatTime.TabIndex = 8
        Me.chkStopatTime.Text = "If this task is still running, stop it at this time"
        Me.chkStopatTime.UseVisualStyleBackColor = True
        '
        'lblMinutes
        '
        Me.lblMinutes.AutoSize = True
        Me.lblMinutes.Location = New System.Drawing.Point(276, 61)
        Me.lblMinutes.Name = "lblMinutes"
        Me.lblMinutes.Size = New System.Drawing.Size(49, 13)
        Me.lblMinutes.TabIndex = 7
        Me.lblMinutes.Text = "minute(s)"
        '
        'lblHour
        '
        Me.lblHour.AutoSize = True
        Me.lblHour.Location = New System.Drawing.Point(169, 60)
        Me.lblHour.Name = "lblHour"
        Me.lblHour.Size = New System.Drawing.Size(39, 13)
        Me.lblHour.TabIndex = 6
        Me.lblHour.Text = "hour(s)"
        '
        'numMinutes
        '
        Me.numMinutes.Location = New System.Drawing.Point(216, 58)
        Me.numMinutes.Maximum = New Decimal(New Integer() {59, 0, 0, 0})
        Me.numMinutes.Name = "numMinutes"
        Me.numMinutes.Size = New System.Drawing.Size(56, 20)
        Me.numMinutes.TabIndex = 5
        '
        'numHours
        '
        Me.numHours.Location = New System.Drawing.Point(104, 57)
        Me.numHours.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.numHours.Name = "numHours"
        Me.numHours.Size = New System.Drawing.Size(63, 20)
        Me.numHours.TabIndex = 4
        '
        'lblUntil
        '
        Me.lblUntil.AutoSize = True
        Me.lblUntil.Location = New System.Drawing.Point(18, 59)
        Me.lblUntil.Name = "lblUntil"
        Me.lblUntil.Size = New System.Drawing.Size(31, 13)
        Me.lblUntil.TabIndex = 3
        Me.lblUntil.Text = "Until:"
        '
        'cmbHourormin
        '
        Me.cmbHourormin.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbHourormin.FormattingEnabled = True
        Me.cmbHourormin.Items.AddRange(New Object() {"minute(s)", "hour(s)"})
        Me.cmbHourormin.Location = New System.Drawing.Point(139, 22)
        Me.cmbHourormin.Name = "cmbHourormin"
        Me.cmbHourormin.Size = New System.Drawing.Size(99, 21)
        Me.cmbHourormin.TabIndex = 2
        '
        'num
        '
        Me.num.Location = New System.Drawing.Point(55, 22)
        Me.num.Maximum = New Decimal(New Integer() {999999999, 0, 0, 0})
        Me.num.Name = "num"
        Me.num.Size = New System.Drawing.Size(73, 20)
        Me.num.TabIndex = 1
        Me.num.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblEvery
        '
        Me.lblEvery.AutoSize = True
        Me.lblEvery.Location = New System.Drawing.Point(12, 24)
        Me.lblEvery.Name = "lblEvery"
        Me.lblEvery.Size = New System.Drawing.Size(37, 13)
        Me.lblEvery.TabIndex = 0
        Me.lblEvery.Text = "Every:"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(216, 198)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(60, 23)
        Me.cmdOK.TabIndex = 5
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(278, 198)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(60, 23)
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'frmAdvancedscheduleOptions
        '
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.CheckButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(346, 227)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.grpAdvancedSchedule)
        Me.Controls.Add(Me.dtpEndDate)
        Me.Controls.Add(Me.dtpStartDate)
        Me.Controls.Add(Me.chkEndDate)
        Me.Controls.Add(Me.lblAdvancedStartDate)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAdvancedscheduleOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Advanced Schedule Options"
        Me.grpAdvancedSchedule.ResumeLayout(False)
        Me.grpAdvancedSchedule.PerformLayout()
        CType(Me.numMinutes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numHours, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.num, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblAdvancedStartDate As System.Windows.Forms.Label
    Friend WithEvents chkEndDate As System.Windows.Forms.CheckBox
    Friend WithEvents dtpStartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpEndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents grpAdvancedSchedule As System.Windows.Forms.GroupBox
    Friend WithEvents num As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblEvery As System.Windows.Forms.Label
    Friend WithEvents lblUntil As System.Windows.Forms.Label
    Friend WithEvents cmbHourormin As System.Windows.Forms.ComboBox
    Friend WithEvents lblHour As System.Windows.Forms.Label
    Friend WithEvents numMinutes As System.Windows.Forms.NumericUpDown
    Friend WithEvents numHours As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkStopatTime As System.Windows.Forms.CheckBox
    Friend WithEvents lblMinutes As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents chkRepeatTask As System.Windows.Forms.CheckBox
    Friend WithEvents lblDuration As System.Windows.Forms.Label
End Class

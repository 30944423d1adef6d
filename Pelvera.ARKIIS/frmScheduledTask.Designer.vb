<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmScheduledTask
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmScheduledTask))
        DataGridViewCellStyle4 = New System.Windows.Forms.DataGridViewCellStyle
        DataGridViewCellStyle5 = New System.Windows.Forms.DataGridViewCellStyle
        DataGridViewCellStyle6 = New System.Windows.Forms.DataGridViewCellStyle
        Me.rxtScheduleProperties = New System.Windows.Forms.RichTextBox
        Me.pnlIndividualtask = New System.Windows.Forms.Panel
        Me.individualDatagrid = New System.Windows.Forms.DataGridView
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.lblTName = New System.Windows.Forms.Label
        Me.txtTName = New System.Windows.Forms.TextBox
        Me.tvwTasks = New System.Windows.Forms.TreeView
        Me.cmdTasks = New System.Windows.Forms.Button
        Me.TaskName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ExportedFiles = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ReportType = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.imgTask = New System.Windows.Forms.ImageList(Me.components)
        Me.RunAS = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.lblScheduleProperties = New System.Windows.Forms.Label
        Me.Schedule = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.pnlTasklist = New System.Windows.Forms.Panel
        Me.tasklistDatagrid = New System.Windows.Forms.DataGridView
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.cmdRun = New System.Windows.Forms.Button
        Me.cmdEdit = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.pnlIndividualtask.SuspendLayout()
        CType(Me.individualDatagrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.pnlTasklist.SuspendLayout()
        CType(Me.tasklistDatagrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'rxtScheduleProperties
        '
        Me.rxtScheduleProperties.BackColor = System.Drawing.SystemColors.Window
        Me.rxtScheduleProperties.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.rxtScheduleProperties.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rxtScheduleProperties.Location = New System.Drawing.Point(0, 259)
        Me.rxtScheduleProperties.Name = "rxtScheduleProperties"
        Me.rxtScheduleProperties.ReadOnly = True
        Me.rxtScheduleProperties.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.rxtScheduleProperties.Size = New System.Drawing.Size(152, 159)
        Me.rxtScheduleProperties.TabIndex = 10
        Me.rxtScheduleProperties.Text = ""
        '
        'pnlIndividualtask
        '
        Me.pnlIndividualtask.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlIndividualtask.Controls.Add(Me.individualDatagrid)
        Me.pnlIndividualtask.Controls.Add(Me.Panel2)
        Me.pnlIndividualtask.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlIndividualtask.Location = New System.Drawing.Point(0, 0)
        Me.pnlIndividualtask.Name = "pnlIndividualtask"
        Me.pnlIndividualtask.Size = New System.Drawing.Size(674, 386)
        Me.pnlIndividualtask.TabIndex = 10
        '
        'individualDatagrid
        '
        Me.individualDatagrid.AllowUserToAddRows = False
        Me.individualDatagrid.AllowUserToDeleteRows = False
        Me.individualDatagrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.individualDatagrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.individualDatagrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.individualDatagrid.DefaultCellStyle = DataGridViewCellStyle2
        Me.individualDatagrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.individualDatagrid.Location = New System.Drawing.Point(0, 34)
        Me.individualDatagrid.MultiSelect = False
        Me.individualDatagrid.Name = "individualDatagrid"
        Me.individualDatagrid.ReadOnly = True
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.individualDatagrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.individualDatagrid.RowHeadersVisible = False
        Me.individualDatagrid.RowHeadersWidth = 79
        Me.individualDatagrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.individualDatagrid.Size = New System.Drawing.Size(672, 350)
        Me.individualDatagrid.TabIndex = 20
        Me.individualDatagrid.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.lblTName)
        Me.Panel2.Controls.Add(Me.txtTName)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(672, 34)
        Me.Panel2.TabIndex = 15
        '
        'lblTName
        '
        Me.lblTName.AutoSize = True
        Me.lblTName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTName.Location = New System.Drawing.Point(3, 8)
        Me.lblTName.Name = "lblTName"
        Me.lblTName.Size = New System.Drawing.Size(63, 13)
        Me.lblTName.TabIndex = 6
        Me.lblTName.Text = "Task Name:"
        '
        'txtTName
        '
        Me.txtTName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTName.BackColor = System.Drawing.SystemColors.ControlLight
        Me.txtTName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte), True)
        Me.txtTName.Location = New System.Drawing.Point(67, 6)
        Me.txtTName.Name = "txtTName"
        Me.txtTName.ReadOnly = True
        Me.txtTName.Size = New System.Drawing.Size(373, 21)
        Me.txtTName.TabIndex = 7
        '
        'tvwTasks
        '
        Me.tvwTasks.Dock = System.Windows.Forms.DockStyle.Top
        Me.tvwTasks.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwTasks.ItemHeight = 23
        Me.tvwTasks.Location = New System.Drawing.Point(0, 23)
        Me.tvwTasks.Name = "tvwTasks"
        Me.tvwTasks.ShowPlusMinus = False
        Me.tvwTasks.ShowRootLines = False
        Me.tvwTasks.Size = New System.Drawing.Size(152, 222)
        Me.tvwTasks.TabIndex = 1
        '
        'cmdTasks
        '
        Me.cmdTasks.BackColor = System.Drawing.SystemColors.Control
        Me.cmdTasks.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmdTasks.Font = New System.Drawing.Font("Tahoma", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdTasks.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdTasks.Location = New System.Drawing.Point(0, 0)
        Me.cmdTasks.Name = "cmdTasks"
        Me.cmdTasks.Size = New System.Drawing.Size(152, 23)
        Me.cmdTasks.TabIndex = 0
        Me.cmdTasks.Text = "Tasks List"
        Me.cmdTasks.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdTasks.UseVisualStyleBackColor = False
        '
        'TaskName
        '
        Me.TaskName.HeaderText = "Task Name"
        Me.TaskName.Name = "TaskName"
        Me.TaskName.ReadOnly = True
        '
        'ExportedFiles
        '
        Me.ExportedFiles.HeaderText = "Exported Files"
        Me.ExportedFiles.Name = "ExportedFiles"
        Me.ExportedFiles.ReadOnly = True
        '
        'ReportType
        '
        Me.ReportType.HeaderText = "Report Type"
        Me.ReportType.Name = "ReportType"
        Me.ReportType.ReadOnly = True
        '
        'imgTask
        '
        Me.imgTask.ImageStream = CType(resources.GetObject("imgTask.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgTask.TransparentColor = System.Drawing.Color.Transparent
        Me.imgTask.Images.SetKeyName(0, "SelectedTask")
        Me.imgTask.Images.SetKeyName(1, "taskManager")
        Me.imgTask.Images.SetKeyName(2, "task")
        Me.imgTask.Images.SetKeyName(3, "custom report.ico")
        Me.imgTask.Images.SetKeyName(4, "GreenPlay.ico")
        Me.imgTask.Images.SetKeyName(5, "imageres.dll_I0061_0409.ico")
        '
        'RunAS
        '
        Me.RunAS.HeaderText = "Run As"
        Me.RunAS.Name = "RunAS"
        Me.RunAS.ReadOnly = True
        '
        'lblScheduleProperties
        '
        Me.lblScheduleProperties.AutoSize = True
        Me.lblScheduleProperties.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblScheduleProperties.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblScheduleProperties.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblScheduleProperties.Location = New System.Drawing.Point(0, 245)
        Me.lblScheduleProperties.Name = "lblScheduleProperties"
        Me.lblScheduleProperties.Size = New System.Drawing.Size(133, 14)
        Me.lblScheduleProperties.TabIndex = 11
        Me.lblScheduleProperties.Text = " Schedule Properties"
        '
        'Schedule
        '
        Me.Schedule.HeaderText = "Schedule"
        Me.Schedule.Name = "Schedule"
        Me.Schedule.ReadOnly = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.rxtScheduleProperties)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblScheduleProperties)
        Me.SplitContainer1.Panel1.Controls.Add(Me.tvwTasks)
        Me.SplitContainer1.Panel1.Controls.Add(Me.cmdTasks)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.pnlTasklist)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel1)
        Me.SplitContainer1.Size = New System.Drawing.Size(830, 418)
        Me.SplitContainer1.SplitterDistance = 152
        Me.SplitContainer1.TabIndex = 12
        '
        'pnlTasklist
        '
        Me.pnlTasklist.Controls.Add(Me.pnlIndividualtask)
        Me.pnlTasklist.Controls.Add(Me.tasklistDatagrid)
        Me.pnlTasklist.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTasklist.Location = New System.Drawing.Point(0, 0)
        Me.pnlTasklist.Name = "pnlTasklist"
        Me.pnlTasklist.Size = New System.Drawing.Size(674, 386)
        Me.pnlTasklist.TabIndex = 20
        '
        'tasklistDatagrid
        '
        Me.tasklistDatagrid.AllowUserToAddRows = False
        Me.tasklistDatagrid.AllowUserToDeleteRows = False
        Me.tasklistDatagrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tasklistDatagrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.tasklistDatagrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.tasklistDatagrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5})
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.tasklistDatagrid.DefaultCellStyle = DataGridViewCellStyle5
        Me.tasklistDatagrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tasklistDatagrid.Location = New System.Drawing.Point(0, 0)
        Me.tasklistDatagrid.MultiSelect = False
        Me.tasklistDatagrid.Name = "tasklistDatagrid"
        Me.tasklistDatagrid.ReadOnly = True
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tasklistDatagrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.tasklistDatagrid.RowHeadersVisible = False
        Me.tasklistDatagrid.RowHeadersWidth = 90
        Me.tasklistDatagrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.tasklistDatagrid.Size = New System.Drawing.Size(674, 386)
        Me.tasklistDatagrid.TabIndex = 19
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Task Name"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Run As"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Schedule"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "Report Type"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "Exported Files"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.cmdRun)
        Me.Panel1.Controls.Add(Me.cmdEdit)
        Me.Panel1.Controls.Add(Me.cmdClose)
        Me.Panel1.Controls.Add(Me.cmdDelete)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 386)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(674, 32)
        Me.Panel1.TabIndex = 19
        '
        'cmdRun
        '
        Me.cmdRun.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRun.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdRun.Location = New System.Drawing.Point(3, 3)
        Me.cmdRun.Name = "cmdRun"
        Me.cmdRun.Size = New System.Drawing.Size(78, 23)
        Me.cmdRun.TabIndex = 2
        Me.cmdRun.Text = "&Run Now"
        Me.cmdRun.UseVisualStyleBackColor = True
        '
        'cmdEdit
        '
        Me.cmdEdit.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEdit.Location = New System.Drawing.Point(87, 3)
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.Size = New System.Drawing.Size(78, 23)
        Me.cmdEdit.TabIndex = 3
        Me.cmdEdit.Text = "&Edit"
        Me.cmdEdit.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.Location = New System.Drawing.Point(593, 3)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(78, 23)
        Me.cmdClose.TabIndex = 5
        Me.cmdClose.Text = "&Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cmdDelete
        '
        Me.cmdDelete.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDelete.Location = New System.Drawing.Point(171, 3)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(78, 23)
        Me.cmdDelete.TabIndex = 4
        Me.cmdDelete.Text = "&Delete"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'frmScheduledTask
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        ' Not AutoSize: Mono's Form.OnLayout stops before laying out the children of an AutoSize
        ' form whose size already holds them, so its docked parts would keep their design places
        ' when the window is resized or maximised. A sizable window has nothing to grow to anyway.
        Me.AutoSize = False
        Me.ClientSize = New System.Drawing.Size(830, 418)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmScheduledTask"
        Me.ShowInTaskbar = False
        Me.Text = "Scheduled Tasks"
        Me.pnlIndividualtask.ResumeLayout(False)
        CType(Me.individualDatagrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.pnlTasklist.ResumeLayout(False)
        CType(Me.tasklistDatagrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents rxtScheduleProperties As System.Windows.Forms.RichTextBox
    Friend WithEvents tvwTasks As System.Windows.Forms.TreeView
    Friend WithEvents cmdTasks As System.Windows.Forms.Button
    Friend WithEvents TaskName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ExportedFiles As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ReportType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents imgTask As System.Windows.Forms.ImageList
    Friend WithEvents RunAS As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lblScheduleProperties As System.Windows.Forms.Label
    Friend WithEvents Schedule As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents pnlIndividualtask As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lblTName As System.Windows.Forms.Label
    Friend WithEvents txtTName As System.Windows.Forms.TextBox
    Friend WithEvents individualDatagrid As System.Windows.Forms.DataGridView
    Friend WithEvents pnlTasklist As System.Windows.Forms.Panel
    Friend WithEvents tasklistDatagrid As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cmdRun As System.Windows.Forms.Button
    Friend WithEvents cmdEdit As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdDelete As System.Windows.Forms.Button

End Class

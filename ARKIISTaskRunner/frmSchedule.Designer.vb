<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSchedule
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
    Friend WithEvents pnlCheckSupportFiles As System.Windows.Forms.Panel
    Friend WithEvents lblEvaluationCheck As System.Windows.Forms.Label
    Friend WithEvents lblProductName As System.Windows.Forms.Label
    Friend WithEvents lblLine As System.Windows.Forms.Label
    Friend WithEvents lblCurrentDate As System.Windows.Forms.Label
    Friend WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents lblTaskName As System.Windows.Forms.Label
    Friend WithEvents lblTask As System.Windows.Forms.Label
    Friend WithEvents lblReport As System.Windows.Forms.Label
    Friend WithEvents lblReportName As System.Windows.Forms.Label
    Friend WithEvents ProgReports As System.Windows.Forms.ProgressBar
    Friend WithEvents tempdatagrid As System.Windows.Forms.DataGridView
    Friend WithEvents lblOverAllProg As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblElapsedTime As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSchedule))
        Me.pnlCheckSupportFiles = New System.Windows.Forms.Panel
        Me.lblElapsedTime = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lblTask = New System.Windows.Forms.Label
        Me.lblTaskName = New System.Windows.Forms.Label
        Me.lblCurrentDate = New System.Windows.Forms.Label
        Me.lblDate = New System.Windows.Forms.Label
        Me.lblEvaluationCheck = New System.Windows.Forms.Label
        Me.lblReport = New System.Windows.Forms.Label
        Me.lblReportName = New System.Windows.Forms.Label
        Me.lblOverAllProg = New System.Windows.Forms.Label
        Me.ProgReports = New System.Windows.Forms.ProgressBar
        Me.lblLine = New System.Windows.Forms.Label
        Me.lblProductName = New System.Windows.Forms.Label
        Me.tempdatagrid = New System.Windows.Forms.DataGridView
        Me.pnlCheckSupportFiles.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.tempdatagrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlCheckSupportFiles
        '
        Me.pnlCheckSupportFiles.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlCheckSupportFiles.Controls.Add(Me.lblTask)
        Me.pnlCheckSupportFiles.Controls.Add(Me.lblTaskName)
        Me.pnlCheckSupportFiles.Controls.Add(Me.lblElapsedTime)
        Me.pnlCheckSupportFiles.Controls.Add(Me.GroupBox1)
        Me.pnlCheckSupportFiles.Controls.Add(Me.lblOverAllProg)
        Me.pnlCheckSupportFiles.Controls.Add(Me.ProgReports)
        Me.pnlCheckSupportFiles.Controls.Add(Me.lblLine)
        Me.pnlCheckSupportFiles.Controls.Add(Me.lblProductName)
        Me.pnlCheckSupportFiles.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlCheckSupportFiles.Location = New System.Drawing.Point(-1, 0)
        Me.pnlCheckSupportFiles.Name = "pnlCheckSupportFiles"
        Me.pnlCheckSupportFiles.Size = New System.Drawing.Size(638, 240)
        Me.pnlCheckSupportFiles.TabIndex = 0
        '
        'lblElapsedTime
        '
        Me.lblElapsedTime.AutoSize = True
        Me.lblElapsedTime.Location = New System.Drawing.Point(504, 200)
        Me.lblElapsedTime.Name = "lblElapsedTime"
        Me.lblElapsedTime.Size = New System.Drawing.Size(88, 13)
        Me.lblElapsedTime.TabIndex = 9
        Me.lblElapsedTime.Text = "Elapsed Time:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblCurrentDate)
        Me.GroupBox1.Controls.Add(Me.lblEvaluationCheck)
        Me.GroupBox1.Controls.Add(Me.lblDate)
        Me.GroupBox1.Controls.Add(Me.lblReport)
        Me.GroupBox1.Controls.Add(Me.lblReportName)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 40)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(621, 155)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        '
        'lblTask
        '
        Me.lblTask.AutoSize = True
        Me.lblTask.Font = New System.Drawing.Font("Meiryo", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTask.Location = New System.Drawing.Point(311, 7)
        Me.lblTask.Name = "lblTask"
        Me.lblTask.Size = New System.Drawing.Size(84, 18)
        Me.lblTask.TabIndex = 4
        Me.lblTask.Text = "Task Name:"
        '
        'lblTaskName
        '
        Me.lblTaskName.Font = New System.Drawing.Font("Meiryo", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTaskName.Location = New System.Drawing.Point(401, 7)
        Me.lblTaskName.Name = "lblTaskName"
        Me.lblTaskName.Size = New System.Drawing.Size(122, 18)
        Me.lblTaskName.TabIndex = 5
        Me.lblTaskName.Text = "Searching..."
        '
        'lblCurrentDate
        '
        Me.lblCurrentDate.AutoSize = True
        Me.lblCurrentDate.Location = New System.Drawing.Point(103, 129)
        Me.lblCurrentDate.Name = "lblCurrentDate"
        Me.lblCurrentDate.Size = New System.Drawing.Size(88, 13)
        Me.lblCurrentDate.TabIndex = 6
        Me.lblCurrentDate.Text = "Current time.."
        '
        'lblDate
        '
        Me.lblDate.AutoSize = True
        Me.lblDate.Location = New System.Drawing.Point(9, 129)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(90, 13)
        Me.lblDate.TabIndex = 2
        Me.lblDate.Text = "Running Time:"
        '
        'lblEvaluationCheck
        '
        Me.lblEvaluationCheck.AutoSize = True
        Me.lblEvaluationCheck.Location = New System.Drawing.Point(358, 107)
        Me.lblEvaluationCheck.Name = "lblEvaluationCheck"
        Me.lblEvaluationCheck.Size = New System.Drawing.Size(167, 13)
        Me.lblEvaluationCheck.TabIndex = 0
        Me.lblEvaluationCheck.Text = "Checking Supporting Files..."
        '
        'lblReport
        '
        Me.lblReport.AutoSize = True
        Me.lblReport.Location = New System.Drawing.Point(7, 13)
        Me.lblReport.Name = "lblReport"
        Me.lblReport.Size = New System.Drawing.Size(87, 13)
        Me.lblReport.TabIndex = 7
        Me.lblReport.Text = "Report Name:"
        '
        'lblReportName
        '
        Me.lblReportName.Location = New System.Drawing.Point(94, 13)
        Me.lblReportName.Name = "lblReportName"
        Me.lblReportName.Size = New System.Drawing.Size(491, 37)
        Me.lblReportName.TabIndex = 2
        Me.lblReportName.Text = "Enumerating..."
        '
        'lblOverAllProg
        '
        Me.lblOverAllProg.AutoSize = True
        Me.lblOverAllProg.Location = New System.Drawing.Point(13, 200)
        Me.lblOverAllProg.Name = "lblOverAllProg"
        Me.lblOverAllProg.Size = New System.Drawing.Size(80, 13)
        Me.lblOverAllProg.TabIndex = 3
        Me.lblOverAllProg.Text = "Processing..."
        '
        'ProgReports
        '
        Me.ProgReports.Location = New System.Drawing.Point(8, 217)
        Me.ProgReports.Name = "ProgReports"
        Me.ProgReports.Size = New System.Drawing.Size(625, 13)
        Me.ProgReports.TabIndex = 2
        '
        'lblLine
        '
        Me.lblLine.AutoSize = True
        Me.lblLine.Location = New System.Drawing.Point(-3, 27)
        Me.lblLine.Name = "lblLine"
        Me.lblLine.Size = New System.Drawing.Size(658, 13)
        Me.lblLine.TabIndex = 2
        Me.lblLine.Text = "_____________________________________________________________________________________________"
        '
        'lblProductName
        '
        Me.lblProductName.AutoSize = True
        Me.lblProductName.Font = New System.Drawing.Font("Meiryo", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProductName.Location = New System.Drawing.Point(3, 4)
        Me.lblProductName.Name = "lblProductName"
        Me.lblProductName.Size = New System.Drawing.Size(259, 23)
        Me.lblProductName.TabIndex = 1
        Me.lblProductName.Text = "Admin Report Kit for IIS 7 v2.1"
        '
        'tempdatagrid
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tempdatagrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.tempdatagrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.tempdatagrid.DefaultCellStyle = DataGridViewCellStyle6
        Me.tempdatagrid.Location = New System.Drawing.Point(37, 363)
        Me.tempdatagrid.MultiSelect = False
        Me.tempdatagrid.Name = "tempdatagrid"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.tempdatagrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.tempdatagrid.Size = New System.Drawing.Size(455, 196)
        Me.tempdatagrid.TabIndex = 2
        '
        'frmSchedule
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.ClientSize = New System.Drawing.Size(635, 239)
        Me.Controls.Add(Me.tempdatagrid)
        Me.Controls.Add(Me.pnlCheckSupportFiles)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSchedule"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ARKIISTaskRunner"
        Me.pnlCheckSupportFiles.ResumeLayout(False)
        Me.pnlCheckSupportFiles.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.tempdatagrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReportWindow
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.dgReportData = New System.Windows.Forms.DataGridView
        Me.tabFilters = New System.Windows.Forms.TabControl
        Me.tabAdded = New System.Windows.Forms.TabPage
        Me.tabDeleted = New System.Windows.Forms.TabPage
        Me.tabModified = New System.Windows.Forms.TabPage
        CType(Me.dgReportData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabFilters.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgReportData
        '
        Me.dgReportData.AllowUserToAddRows = False
        Me.dgReportData.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgReportData.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgReportData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgReportData.DefaultCellStyle = DataGridViewCellStyle2
        Me.dgReportData.Location = New System.Drawing.Point(-2, 25)
        Me.dgReportData.Name = "dgReportData"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgReportData.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.dgReportData.Size = New System.Drawing.Size(769, 361)
        Me.dgReportData.TabIndex = 4
        '
        'tabFilters
        '
        Me.tabFilters.Controls.Add(Me.tabAdded)
        Me.tabFilters.Controls.Add(Me.tabDeleted)
        Me.tabFilters.Controls.Add(Me.tabModified)
        Me.tabFilters.Location = New System.Drawing.Point(-2, 2)
        Me.tabFilters.Name = "tabFilters"
        Me.tabFilters.SelectedIndex = 0
        Me.tabFilters.Size = New System.Drawing.Size(769, 26)
        Me.tabFilters.TabIndex = 1
        '
        'tabAdded
        '
        Me.tabAdded.Location = New System.Drawing.Point(4, 22)
        Me.tabAdded.Name = "tabAdded"
        Me.tabAdded.Padding = New System.Windows.Forms.Padding(3)
        Me.tabAdded.Size = New System.Drawing.Size(761, 0)
        Me.tabAdded.TabIndex = 0
        Me.tabAdded.Text = "Added Values"
        Me.tabAdded.UseVisualStyleBackColor = True
        '
        'tabDeleted
        '
        Me.tabDeleted.Location = New System.Drawing.Point(4, 22)
        Me.tabDeleted.Name = "tabDeleted"
        Me.tabDeleted.Padding = New System.Windows.Forms.Padding(3)
        Me.tabDeleted.Size = New System.Drawing.Size(761, 0)
        Me.tabDeleted.TabIndex = 1
        Me.tabDeleted.Text = "Deleted Values"
        Me.tabDeleted.UseVisualStyleBackColor = True
        '
        'tabModified
        '
        Me.tabModified.Location = New System.Drawing.Point(4, 22)
        Me.tabModified.Name = "tabModified"
        Me.tabModified.Padding = New System.Windows.Forms.Padding(3)
        Me.tabModified.Size = New System.Drawing.Size(761, 0)
        Me.tabModified.TabIndex = 2
        Me.tabModified.Text = "Modified Values"
        Me.tabModified.UseVisualStyleBackColor = True
        '
        'ReportWindow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(768, 386)
        Me.Controls.Add(Me.tabFilters)
        Me.Controls.Add(Me.dgReportData)
        Me.Name = "ReportWindow"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Report Window"
        CType(Me.dgReportData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabFilters.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgReportData As System.Windows.Forms.DataGridView
    Friend WithEvents tabFilters As System.Windows.Forms.TabControl
    Friend WithEvents tabAdded As System.Windows.Forms.TabPage
    Friend WithEvents tabDeleted As System.Windows.Forms.TabPage
    Friend WithEvents tabModified As System.Windows.Forms.TabPage
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExportForComparison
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
        Me.lblDescription = New System.Windows.Forms.Label
        Me.lblExportPath = New System.Windows.Forms.Label
        Me.lblFileFormat = New System.Windows.Forms.Label
        Me.txtExportLocation = New System.Windows.Forms.TextBox
        Me.cmdBrowse = New System.Windows.Forms.Button
        Me.cmdOk = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.chkExportTimeStamp = New System.Windows.Forms.CheckBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.BrowseForFolder = New System.Windows.Forms.FolderBrowserDialog
        Me.lblFileName = New System.Windows.Forms.Label
        Me.txtFileName = New System.Windows.Forms.TextBox
        Me.lblEvaluationRecords = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'lblDescription
        '
        Me.lblDescription.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDescription.Location = New System.Drawing.Point(-3, -1)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(371, 20)
        Me.lblDescription.TabIndex = 0
        Me.lblDescription.Text = "Select the export path, file name for the report to be exported."
        '
        'lblExportPath
        '
        Me.lblExportPath.AutoSize = True
        Me.lblExportPath.Location = New System.Drawing.Point(1, 30)
        Me.lblExportPath.Name = "lblExportPath"
        Me.lblExportPath.Size = New System.Drawing.Size(65, 13)
        Me.lblExportPath.TabIndex = 1
        Me.lblExportPath.Text = "E&xport Path:"
        '
        'lblFileFormat
        '
        Me.lblFileFormat.AutoSize = True
        Me.lblFileFormat.Location = New System.Drawing.Point(1, 55)
        Me.lblFileFormat.Name = "lblFileFormat"
        Me.lblFileFormat.Size = New System.Drawing.Size(106, 13)
        Me.lblFileFormat.TabIndex = 2
        Me.lblFileFormat.Text = "File &Format :    HTML"
        '
        'txtExportLocation
        '
        Me.txtExportLocation.Location = New System.Drawing.Point(73, 27)
        Me.txtExportLocation.Name = "txtExportLocation"
        Me.txtExportLocation.Size = New System.Drawing.Size(244, 20)
        Me.txtExportLocation.TabIndex = 3
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Location = New System.Drawing.Point(327, 25)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(31, 22)
        Me.cmdBrowse.TabIndex = 4
        Me.cmdBrowse.Text = "..."
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'cmdOk
        '
        Me.cmdOk.Location = New System.Drawing.Point(222, 184)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(65, 23)
        Me.cmdOk.TabIndex = 5
        Me.cmdOk.Text = "&OK"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(293, 184)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(65, 23)
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'chkExportTimeStamp
        '
        Me.chkExportTimeStamp.AutoSize = True
        Me.chkExportTimeStamp.Checked = True
        Me.chkExportTimeStamp.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkExportTimeStamp.Location = New System.Drawing.Point(4, 123)
        Me.chkExportTimeStamp.Name = "chkExportTimeStamp"
        Me.chkExportTimeStamp.Size = New System.Drawing.Size(182, 17)
        Me.chkExportTimeStamp.TabIndex = 7
        Me.chkExportTimeStamp.Text = "Export to &time-stamped sub-folder"
        Me.chkExportTimeStamp.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.Label3.Location = New System.Drawing.Point(-18, 137)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(481, 13)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "_______________________________________________________________________________"
        '
        'BrowseForFolder
        '
        Me.BrowseForFolder.Description = "Choose the export location "
        '
        'lblFileName
        '
        Me.lblFileName.AutoSize = True
        Me.lblFileName.Location = New System.Drawing.Point(1, 79)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.Size = New System.Drawing.Size(57, 13)
        Me.lblFileName.TabIndex = 9
        Me.lblFileName.Text = "File &Name:"
        '
        'txtFileName
        '
        Me.txtFileName.Location = New System.Drawing.Point(73, 76)
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.ShortcutsEnabled = False
        Me.txtFileName.Size = New System.Drawing.Size(244, 20)
        Me.txtFileName.TabIndex = 10
        '
        'lblEvaluationRecords
        '
        Me.lblEvaluationRecords.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEvaluationRecords.Location = New System.Drawing.Point(3, 164)
        Me.lblEvaluationRecords.Name = "lblEvaluationRecords"
        Me.lblEvaluationRecords.Size = New System.Drawing.Size(365, 17)
        Me.lblEvaluationRecords.TabIndex = 11
        Me.lblEvaluationRecords.Text = "Note: This evaluation version exports only the first 10 records."
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTip1.ToolTipTitle = "The file name cannot contain the invalid character."
        '
        'frmExportForComparison
        '
        Me.AcceptButton = Me.cmdOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(365, 210)
        Me.Controls.Add(Me.lblEvaluationRecords)
        Me.Controls.Add(Me.txtFileName)
        Me.Controls.Add(Me.lblFileName)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.chkExportTimeStamp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.cmdBrowse)
        Me.Controls.Add(Me.txtExportLocation)
        Me.Controls.Add(Me.lblFileFormat)
        Me.Controls.Add(Me.lblExportPath)
        Me.Controls.Add(Me.lblDescription)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmExportForComparison"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Export"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lblExportPath As System.Windows.Forms.Label
    Friend WithEvents lblFileFormat As System.Windows.Forms.Label
    Friend WithEvents txtExportLocation As System.Windows.Forms.TextBox
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents chkExportTimeStamp As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents BrowseForFolder As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents lblFileName As System.Windows.Forms.Label
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lblEvaluationRecords As System.Windows.Forms.Label
End Class

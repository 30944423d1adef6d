<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditCustomReports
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditCustomReports))
        Me.pnlServerSelection = New System.Windows.Forms.Panel()
        Me.lblServerName = New System.Windows.Forms.Label()
        Me.cmdAddServer = New System.Windows.Forms.Button()
        Me.txtServerName = New System.Windows.Forms.TextBox()
        Me.tvwServers = New System.Windows.Forms.TreeView()
        Me.cmdBack = New System.Windows.Forms.Button()
        Me.cmdNext = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.lblLine = New System.Windows.Forms.Label()
        Me.pnlTaskDetails = New System.Windows.Forms.Panel()
        Me.cmdNew = New System.Windows.Forms.Button()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.lstReportDetails = New System.Windows.Forms.ListView()
        Me.ReportName = New System.Windows.Forms.ColumnHeader()
        Me.ReportDescription = New System.Windows.Forms.ColumnHeader()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdEdit = New System.Windows.Forms.Button()
        Me.pnlDescription = New System.Windows.Forms.Panel()
        Me.picPowerExport = New System.Windows.Forms.PictureBox()
        Me.lblStepDescription = New System.Windows.Forms.Label()
        Me.lblSteps = New System.Windows.Forms.Label()
        Me.pnlColumnValueSelection = New System.Windows.Forms.Panel()
        Me.summaryGrid = New System.Windows.Forms.DataGridView()
        Me.cmdRefresh = New System.Windows.Forms.Button()
        Me.pnlServerSelection.SuspendLayout()
        Me.pnlTaskDetails.SuspendLayout()
        Me.pnlDescription.SuspendLayout()
        CType(Me.picPowerExport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlColumnValueSelection.SuspendLayout()
        CType(Me.summaryGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlServerSelection
        '
        Me.pnlServerSelection.Controls.Add(Me.lblServerName)
        Me.pnlServerSelection.Controls.Add(Me.cmdAddServer)
        Me.pnlServerSelection.Controls.Add(Me.txtServerName)
        Me.pnlServerSelection.Controls.Add(Me.tvwServers)
        Me.pnlServerSelection.Location = New System.Drawing.Point(2, 84)
        Me.pnlServerSelection.Name = "pnlServerSelection"
        Me.pnlServerSelection.Size = New System.Drawing.Size(659, 274)
        Me.pnlServerSelection.TabIndex = 29
        '
        'lblServerName
        '
        Me.lblServerName.AutoSize = True
        Me.lblServerName.Location = New System.Drawing.Point(9, 12)
        Me.lblServerName.Name = "lblServerName"
        Me.lblServerName.Size = New System.Drawing.Size(72, 13)
        Me.lblServerName.TabIndex = 3
        Me.lblServerName.Text = "Server Name:"
        '
        'cmdAddServer
        '
        Me.cmdAddServer.Location = New System.Drawing.Point(375, 7)
        Me.cmdAddServer.Name = "cmdAddServer"
        Me.cmdAddServer.Size = New System.Drawing.Size(53, 22)
        Me.cmdAddServer.TabIndex = 2
        Me.cmdAddServer.Text = "&Add"
        Me.cmdAddServer.UseVisualStyleBackColor = True
        '
        'txtServerName
        '
        Me.txtServerName.Location = New System.Drawing.Point(81, 9)
        Me.txtServerName.Name = "txtServerName"
        Me.txtServerName.Size = New System.Drawing.Size(288, 20)
        Me.txtServerName.TabIndex = 1
        '
        'tvwServers
        '
        Me.tvwServers.CheckBoxes = True
        Me.tvwServers.Location = New System.Drawing.Point(3, 35)
        Me.tvwServers.Name = "tvwServers"
        Me.tvwServers.Size = New System.Drawing.Size(652, 234)
        Me.tvwServers.TabIndex = 0
        '
        'cmdBack
        '
        Me.cmdBack.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdBack.Location = New System.Drawing.Point(435, 367)
        Me.cmdBack.Name = "cmdBack"
        Me.cmdBack.Size = New System.Drawing.Size(72, 24)
        Me.cmdBack.TabIndex = 40
        Me.cmdBack.Text = "< &Back"
        Me.cmdBack.UseVisualStyleBackColor = True
        '
        'cmdNext
        '
        Me.cmdNext.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNext.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdNext.Location = New System.Drawing.Point(510, 367)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.Size = New System.Drawing.Size(72, 24)
        Me.cmdNext.TabIndex = 38
        Me.cmdNext.Text = "&Next >"
        Me.cmdNext.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.Location = New System.Drawing.Point(585, 367)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(72, 24)
        Me.cmdClose.TabIndex = 39
        Me.cmdClose.Text = "&Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'lblLine
        '
        Me.lblLine.AutoSize = True
        Me.lblLine.Location = New System.Drawing.Point(-5, 351)
        Me.lblLine.Name = "lblLine"
        Me.lblLine.Size = New System.Drawing.Size(697, 13)
        Me.lblLine.TabIndex = 41
        Me.lblLine.Text = "___________________________________________________________________________________________________________________"
        '
        'pnlTaskDetails
        '
        Me.pnlTaskDetails.Controls.Add(Me.cmdNew)
        Me.pnlTaskDetails.Controls.Add(Me.cmdDelete)
        Me.pnlTaskDetails.Controls.Add(Me.lstReportDetails)
        Me.pnlTaskDetails.Controls.Add(Me.cmdEdit)
        Me.pnlTaskDetails.Location = New System.Drawing.Point(2, 84)
        Me.pnlTaskDetails.Name = "pnlTaskDetails"
        Me.pnlTaskDetails.Size = New System.Drawing.Size(659, 274)
        Me.pnlTaskDetails.TabIndex = 42
        '
        'cmdNew
        '
        Me.cmdNew.Location = New System.Drawing.Point(423, 246)
        Me.cmdNew.Name = "cmdNew"
        Me.cmdNew.Size = New System.Drawing.Size(75, 23)
        Me.cmdNew.TabIndex = 45
        Me.cmdNew.Text = "Ne&w"
        Me.cmdNew.UseVisualStyleBackColor = True
        '
        'cmdDelete
        '
        Me.cmdDelete.Location = New System.Drawing.Point(579, 246)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(75, 23)
        Me.cmdDelete.TabIndex = 43
        Me.cmdDelete.Text = "&Delete"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'lstReportDetails
        '
        Me.lstReportDetails.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ReportName, Me.ReportDescription})
        Me.lstReportDetails.FullRowSelect = True
        Me.lstReportDetails.HideSelection = False
        Me.lstReportDetails.Location = New System.Drawing.Point(1, 1)
        Me.lstReportDetails.MultiSelect = False
        Me.lstReportDetails.Name = "lstReportDetails"
        Me.lstReportDetails.ShowGroups = False
        Me.lstReportDetails.Size = New System.Drawing.Size(656, 239)
        Me.lstReportDetails.SmallImageList = Me.ImageList1
        Me.lstReportDetails.TabIndex = 32
        Me.lstReportDetails.UseCompatibleStateImageBehavior = False
        Me.lstReportDetails.View = System.Windows.Forms.View.Details
        '
        'ReportName
        '
        Me.ReportName.Text = "Report Name"
        Me.ReportName.Width = 350
        '
        'ReportDescription
        '
        Me.ReportDescription.Text = "Report Description"
        Me.ReportDescription.Width = 350
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "report")
        '
        'cmdEdit
        '
        Me.cmdEdit.Location = New System.Drawing.Point(501, 246)
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.Size = New System.Drawing.Size(75, 23)
        Me.cmdEdit.TabIndex = 42
        Me.cmdEdit.Text = "&Edit"
        Me.cmdEdit.UseVisualStyleBackColor = True
        '
        'pnlDescription
        '
        Me.pnlDescription.BackColor = System.Drawing.Color.White
        Me.pnlDescription.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlDescription.Controls.Add(Me.picPowerExport)
        Me.pnlDescription.Controls.Add(Me.lblStepDescription)
        Me.pnlDescription.Controls.Add(Me.lblSteps)
        Me.pnlDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlDescription.Location = New System.Drawing.Point(-1, 2)
        Me.pnlDescription.Name = "pnlDescription"
        Me.pnlDescription.Size = New System.Drawing.Size(689, 82)
        Me.pnlDescription.TabIndex = 31
        '
        'picPowerExport
        '
        Me.picPowerExport.BackColor = System.Drawing.Color.White
        Me.picPowerExport.ErrorImage = CType(resources.GetObject("picPowerExport.ErrorImage"), System.Drawing.Image)
        Me.picPowerExport.Image = CType(resources.GetObject("picPowerExport.Image"), System.Drawing.Image)
        Me.picPowerExport.InitialImage = CType(resources.GetObject("picPowerExport.InitialImage"), System.Drawing.Image)
        Me.picPowerExport.Location = New System.Drawing.Point(8, 6)
        Me.picPowerExport.Name = "picPowerExport"
        Me.picPowerExport.Size = New System.Drawing.Size(32, 31)
        Me.picPowerExport.TabIndex = 13
        Me.picPowerExport.TabStop = False
        '
        'lblStepDescription
        '
        Me.lblStepDescription.AutoSize = True
        Me.lblStepDescription.BackColor = System.Drawing.Color.White
        Me.lblStepDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStepDescription.Location = New System.Drawing.Point(56, 24)
        Me.lblStepDescription.Name = "lblStepDescription"
        Me.lblStepDescription.Size = New System.Drawing.Size(303, 13)
        Me.lblStepDescription.TabIndex = 12
        Me.lblStepDescription.Text = "Select the desired report(s) using the check boxes given below"
        '
        'lblSteps
        '
        Me.lblSteps.AutoSize = True
        Me.lblSteps.BackColor = System.Drawing.Color.White
        Me.lblSteps.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSteps.Location = New System.Drawing.Point(45, 4)
        Me.lblSteps.Name = "lblSteps"
        Me.lblSteps.Size = New System.Drawing.Size(177, 16)
        Me.lblSteps.TabIndex = 11
        Me.lblSteps.Text = "Step 1 of 6 : Report selection"
        '
        'pnlColumnValueSelection
        '
        Me.pnlColumnValueSelection.Controls.Add(Me.summaryGrid)
        Me.pnlColumnValueSelection.Location = New System.Drawing.Point(2, 84)
        Me.pnlColumnValueSelection.Name = "pnlColumnValueSelection"
        Me.pnlColumnValueSelection.Size = New System.Drawing.Size(659, 274)
        Me.pnlColumnValueSelection.TabIndex = 4
        '
        'summaryGrid
        '
        Me.summaryGrid.AllowUserToAddRows = False
        Me.summaryGrid.AllowUserToDeleteRows = False
        Me.summaryGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.summaryGrid.Location = New System.Drawing.Point(3, 3)
        Me.summaryGrid.Name = "summaryGrid"
        Me.summaryGrid.RowHeadersVisible = False
        Me.summaryGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.summaryGrid.Size = New System.Drawing.Size(653, 266)
        Me.summaryGrid.TabIndex = 0
        '
        'cmdRefresh
        '
        Me.cmdRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdRefresh.Location = New System.Drawing.Point(3, 367)
        Me.cmdRefresh.Name = "cmdRefresh"
        Me.cmdRefresh.Size = New System.Drawing.Size(64, 24)
        Me.cmdRefresh.TabIndex = 43
        Me.cmdRefresh.Text = "&Refresh"
        Me.cmdRefresh.UseVisualStyleBackColor = True
        '
        'frmEditCustomReports
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(663, 393)
        Me.Controls.Add(Me.pnlColumnValueSelection)
        Me.Controls.Add(Me.pnlServerSelection)
        Me.Controls.Add(Me.pnlTaskDetails)
        Me.Controls.Add(Me.cmdRefresh)
        Me.Controls.Add(Me.lblLine)
        Me.Controls.Add(Me.cmdBack)
        Me.Controls.Add(Me.cmdNext)
        Me.Controls.Add(Me.pnlDescription)
        Me.Controls.Add(Me.cmdClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEditCustomReports"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Custom Reports"
        Me.pnlServerSelection.ResumeLayout(False)
        Me.pnlServerSelection.PerformLayout()
        Me.pnlTaskDetails.ResumeLayout(False)
        Me.pnlDescription.ResumeLayout(False)
        Me.pnlDescription.PerformLayout()
        CType(Me.picPowerExport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlColumnValueSelection.ResumeLayout(False)
        CType(Me.summaryGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlServerSelection As System.Windows.Forms.Panel
    Friend WithEvents lblServerName As System.Windows.Forms.Label
    Friend WithEvents cmdAddServer As System.Windows.Forms.Button
    Friend WithEvents txtServerName As System.Windows.Forms.TextBox
    Friend WithEvents tvwServers As System.Windows.Forms.TreeView
    Friend WithEvents cmdBack As System.Windows.Forms.Button
    Friend WithEvents cmdNext As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents lblLine As System.Windows.Forms.Label
    Friend WithEvents pnlTaskDetails As System.Windows.Forms.Panel
    Friend WithEvents cmdNew As System.Windows.Forms.Button
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents lstReportDetails As System.Windows.Forms.ListView
    Friend WithEvents cmdEdit As System.Windows.Forms.Button
    Friend WithEvents pnlDescription As System.Windows.Forms.Panel
    Friend WithEvents lblStepDescription As System.Windows.Forms.Label
    Friend WithEvents lblSteps As System.Windows.Forms.Label
    Friend WithEvents pnlColumnValueSelection As System.Windows.Forms.Panel
    Friend WithEvents summaryGrid As System.Windows.Forms.DataGridView
    Friend WithEvents cmdRefresh As System.Windows.Forms.Button
    Friend WithEvents ReportName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ReportDescription As System.Windows.Forms.ColumnHeader
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents picPowerExport As System.Windows.Forms.PictureBox
End Class

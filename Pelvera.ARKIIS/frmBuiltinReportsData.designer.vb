Imports System.ComponentModel

Partial Class frmBuiltinReportsData
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBuiltinReportsData))
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.pnlBuilinReportsData = New System.Windows.Forms.Panel
        Me.cmdBrowseforServer = New System.Windows.Forms.Button
        Me.pnlFilterOptions = New System.Windows.Forms.Panel
        Me.txtEnteredValue = New System.Windows.Forms.TextBox
        Me.cboAdvancedFilters = New System.Windows.Forms.ComboBox
        Me.cmdDeleteFilter = New System.Windows.Forms.Button
        Me.imlFilterImage = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdGoAdvancedfilter = New System.Windows.Forms.Button
        Me.lblAdvancedFilterName = New System.Windows.Forms.Label
        Me.lblQuickfilter = New System.Windows.Forms.Label
        Me.cmbSelectedField = New System.Windows.Forms.ComboBox
        Me.cmbSelectedOperators = New System.Windows.Forms.ComboBox
        Me.cmdEditFilter = New System.Windows.Forms.Button
        Me.cmdCreateNewFilter = New System.Windows.Forms.Button
        Me.cmdGo = New System.Windows.Forms.Button
        Me.cmdClear = New System.Windows.Forms.Button
        Me.txtSelectedServer = New System.Windows.Forms.TextBox
        Me.lblServerNamelist = New System.Windows.Forms.Label
        Me.lblGeneratedDate = New System.Windows.Forms.Label
        Me.cmdBrowseforReport = New System.Windows.Forms.Button
        Me.txtSelectedReportName = New System.Windows.Forms.TextBox
        Me.lblReportname = New System.Windows.Forms.Label
        Me.BuiltinReportsDataGrid = New System.Windows.Forms.DataGridView
        Me.splFilter = New System.Windows.Forms.Splitter
        Me.tbrBuiltinReports = New System.Windows.Forms.ToolStrip
        Me.tbrRefresh = New System.Windows.Forms.ToolStripButton
        Me.tbrSeperator1 = New System.Windows.Forms.ToolStripSeparator
        Me.tbrExport = New System.Windows.Forms.ToolStripButton
        Me.tbrSeperator2 = New System.Windows.Forms.ToolStripSeparator
        Me.tbrPrintPreview = New System.Windows.Forms.ToolStripButton
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ctMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.menuExport = New System.Windows.Forms.ToolStripMenuItem
        Me.menuPrintPreview = New System.Windows.Forms.ToolStripMenuItem
        Me.menuSeprator = New System.Windows.Forms.ToolStripSeparator
        Me.menuRefresh = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblFilter = New System.Windows.Forms.ToolStripLabel
        Me.tbrFilterSeperator = New System.Windows.Forms.ToolStripSeparator
        Me.pnlBuilinReportsData.SuspendLayout()
        Me.pnlFilterOptions.SuspendLayout()
        CType(Me.BuiltinReportsDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbrBuiltinReports.SuspendLayout()
        Me.ctMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBuilinReportsData
        '
        Me.pnlBuilinReportsData.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.pnlBuilinReportsData.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlBuilinReportsData.Controls.Add(Me.cmdBrowseforServer)
        Me.pnlBuilinReportsData.Controls.Add(Me.pnlFilterOptions)
        Me.pnlBuilinReportsData.Controls.Add(Me.txtSelectedServer)
        Me.pnlBuilinReportsData.Controls.Add(Me.lblServerNamelist)
        Me.pnlBuilinReportsData.Controls.Add(Me.lblGeneratedDate)
        Me.pnlBuilinReportsData.Controls.Add(Me.cmdBrowseforReport)
        Me.pnlBuilinReportsData.Controls.Add(Me.txtSelectedReportName)
        Me.pnlBuilinReportsData.Controls.Add(Me.lblReportname)
        Me.pnlBuilinReportsData.Controls.Add(Me.BuiltinReportsDataGrid)
        Me.pnlBuilinReportsData.Location = New System.Drawing.Point(0, 28)
        Me.pnlBuilinReportsData.Name = "pnlBuilinReportsData"
        Me.pnlBuilinReportsData.Size = New System.Drawing.Size(787, 316)
        Me.pnlBuilinReportsData.TabIndex = 17
        Me.ToolTip1.SetToolTip(Me.pnlBuilinReportsData, "Built-in Reports")
        '
        'cmdBrowseforServer
        '
        Me.cmdBrowseforServer.Location = New System.Drawing.Point(755, 10)
        Me.cmdBrowseforServer.Name = "cmdBrowseforServer"
        Me.cmdBrowseforServer.Size = New System.Drawing.Size(27, 22)
        Me.cmdBrowseforServer.TabIndex = 3
        Me.cmdBrowseforServer.Text = "..."
        Me.cmdBrowseforServer.UseVisualStyleBackColor = True
        '
        'pnlFilterOptions
        '
        Me.pnlFilterOptions.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlFilterOptions.Controls.Add(Me.txtEnteredValue)
        Me.pnlFilterOptions.Controls.Add(Me.cboAdvancedFilters)
        Me.pnlFilterOptions.Controls.Add(Me.cmdDeleteFilter)
        Me.pnlFilterOptions.Controls.Add(Me.cmdGoAdvancedfilter)
        Me.pnlFilterOptions.Controls.Add(Me.lblAdvancedFilterName)
        Me.pnlFilterOptions.Controls.Add(Me.lblQuickfilter)
        Me.pnlFilterOptions.Controls.Add(Me.cmbSelectedField)
        Me.pnlFilterOptions.Controls.Add(Me.cmbSelectedOperators)
        Me.pnlFilterOptions.Controls.Add(Me.cmdEditFilter)
        Me.pnlFilterOptions.Controls.Add(Me.cmdCreateNewFilter)
        Me.pnlFilterOptions.Controls.Add(Me.cmdGo)
        Me.pnlFilterOptions.Controls.Add(Me.cmdClear)
        Me.pnlFilterOptions.Location = New System.Drawing.Point(54, 132)
        Me.pnlFilterOptions.Name = "pnlFilterOptions"
        Me.pnlFilterOptions.Size = New System.Drawing.Size(662, 64)
        Me.pnlFilterOptions.TabIndex = 18
        '
        'txtEnteredValue
        '
        Me.txtEnteredValue.Location = New System.Drawing.Point(397, 4)
        Me.txtEnteredValue.Name = "txtEnteredValue"
        Me.txtEnteredValue.Size = New System.Drawing.Size(168, 21)
        Me.txtEnteredValue.TabIndex = 5
        '
        'cboAdvancedFilters
        '
        Me.cboAdvancedFilters.AllowDrop = True
        Me.cboAdvancedFilters.DisplayMember = "--Select Any Filter--"
        Me.cboAdvancedFilters.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAdvancedFilters.FormattingEnabled = True
        Me.cboAdvancedFilters.ItemHeight = 13
        Me.cboAdvancedFilters.Location = New System.Drawing.Point(99, 30)
        Me.cboAdvancedFilters.Name = "cboAdvancedFilters"
        Me.cboAdvancedFilters.Size = New System.Drawing.Size(202, 21)
        Me.cboAdvancedFilters.TabIndex = 8
        '
        'cmdDeleteFilter
        '
        Me.cmdDeleteFilter.ImageKey = "Del filter.ico"
        Me.cmdDeleteFilter.ImageList = Me.imlFilterImage
        Me.cmdDeleteFilter.Location = New System.Drawing.Point(419, 29)
        Me.cmdDeleteFilter.Name = "cmdDeleteFilter"
        Me.cmdDeleteFilter.Size = New System.Drawing.Size(32, 24)
        Me.cmdDeleteFilter.TabIndex = 12
        Me.cmdDeleteFilter.UseVisualStyleBackColor = True
        '
        'imlFilterImage
        '
        Me.imlFilterImage.ImageStream = CType(resources.GetObject("imlFilterImage.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlFilterImage.TransparentColor = System.Drawing.Color.Transparent
        Me.imlFilterImage.Images.SetKeyName(0, "Refresh.ico")
        Me.imlFilterImage.Images.SetKeyName(1, "Edit filter.ico")
        Me.imlFilterImage.Images.SetKeyName(2, "Del filter.ico")
        Me.imlFilterImage.Images.SetKeyName(3, "ClearAll.ico")
        Me.imlFilterImage.Images.SetKeyName(4, "export.ico")
        Me.imlFilterImage.Images.SetKeyName(5, "Go.ico")
        Me.imlFilterImage.Images.SetKeyName(6, "Print Preview.ico")
        Me.imlFilterImage.Images.SetKeyName(7, "Print.ico")
        '
        'cmdGoAdvancedfilter
        '
        Me.cmdGoAdvancedfilter.ImageKey = "Go.ico"
        Me.cmdGoAdvancedfilter.ImageList = Me.imlFilterImage
        Me.cmdGoAdvancedfilter.Location = New System.Drawing.Point(307, 29)
        Me.cmdGoAdvancedfilter.Name = "cmdGoAdvancedfilter"
        Me.cmdGoAdvancedfilter.Size = New System.Drawing.Size(32, 24)
        Me.cmdGoAdvancedfilter.TabIndex = 9
        Me.cmdGoAdvancedfilter.UseVisualStyleBackColor = True
        '
        'lblAdvancedFilterName
        '
        Me.lblAdvancedFilterName.AutoSize = True
        Me.lblAdvancedFilterName.Location = New System.Drawing.Point(6, 34)
        Me.lblAdvancedFilterName.Name = "lblAdvancedFilterName"
        Me.lblAdvancedFilterName.Size = New System.Drawing.Size(91, 13)
        Me.lblAdvancedFilterName.TabIndex = 15
        Me.lblAdvancedFilterName.Text = "Advanced Filters:"
        '
        'lblQuickfilter
        '
        Me.lblQuickfilter.AutoSize = True
        Me.lblQuickfilter.Location = New System.Drawing.Point(31, 7)
        Me.lblQuickfilter.Name = "lblQuickfilter"
        Me.lblQuickfilter.Size = New System.Drawing.Size(64, 13)
        Me.lblQuickfilter.TabIndex = 9
        Me.lblQuickfilter.Text = "Quick Filter:"
        '
        'cmbSelectedField
        '
        Me.cmbSelectedField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSelectedField.FormattingEnabled = True
        Me.cmbSelectedField.ItemHeight = 13
        Me.cmbSelectedField.Location = New System.Drawing.Point(99, 3)
        Me.cmbSelectedField.Name = "cmbSelectedField"
        Me.cmbSelectedField.Size = New System.Drawing.Size(168, 21)
        Me.cmbSelectedField.TabIndex = 3
        '
        'cmbSelectedOperators
        '
        Me.cmbSelectedOperators.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSelectedOperators.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmbSelectedOperators.FormattingEnabled = True
        Me.cmbSelectedOperators.ItemHeight = 13
        Me.cmbSelectedOperators.Location = New System.Drawing.Point(273, 3)
        Me.cmbSelectedOperators.Name = "cmbSelectedOperators"
        Me.cmbSelectedOperators.Size = New System.Drawing.Size(118, 21)
        Me.cmbSelectedOperators.TabIndex = 4
        '
        'cmdEditFilter
        '
        Me.cmdEditFilter.ImageKey = "Edit filter.ico"
        Me.cmdEditFilter.ImageList = Me.imlFilterImage
        Me.cmdEditFilter.Location = New System.Drawing.Point(381, 29)
        Me.cmdEditFilter.Name = "cmdEditFilter"
        Me.cmdEditFilter.Size = New System.Drawing.Size(32, 24)
        Me.cmdEditFilter.TabIndex = 11
        Me.cmdEditFilter.UseVisualStyleBackColor = True
        '
        'cmdCreateNewFilter
        '
        Me.cmdCreateNewFilter.Image = My.Resources.Resources.Filter
        Me.cmdCreateNewFilter.Location = New System.Drawing.Point(343, 29)
        Me.cmdCreateNewFilter.Name = "cmdCreateNewFilter"
        Me.cmdCreateNewFilter.Size = New System.Drawing.Size(32, 24)
        Me.cmdCreateNewFilter.TabIndex = 10
        Me.cmdCreateNewFilter.UseVisualStyleBackColor = True
        '
        'cmdGo
        '
        Me.cmdGo.ImageKey = "Go.ico"
        Me.cmdGo.ImageList = Me.imlFilterImage
        Me.cmdGo.Location = New System.Drawing.Point(571, 2)
        Me.cmdGo.Name = "cmdGo"
        Me.cmdGo.Size = New System.Drawing.Size(34, 23)
        Me.cmdGo.TabIndex = 6
        Me.cmdGo.UseVisualStyleBackColor = True
        '
        'cmdClear
        '
        Me.cmdClear.ImageKey = "ClearAll.ico"
        Me.cmdClear.ImageList = Me.imlFilterImage
        Me.cmdClear.Location = New System.Drawing.Point(608, 2)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(34, 23)
        Me.cmdClear.TabIndex = 7
        Me.cmdClear.UseVisualStyleBackColor = True
        '
        'txtSelectedServer
        '
        Me.txtSelectedServer.Location = New System.Drawing.Point(588, 10)
        Me.txtSelectedServer.Multiline = True
        Me.txtSelectedServer.Name = "txtSelectedServer"
        Me.txtSelectedServer.ReadOnly = True
        Me.txtSelectedServer.Size = New System.Drawing.Size(164, 21)
        Me.txtSelectedServer.TabIndex = 2
        '
        'lblServerNamelist
        '
        Me.lblServerNamelist.AutoSize = True
        Me.lblServerNamelist.Location = New System.Drawing.Point(517, 13)
        Me.lblServerNamelist.Name = "lblServerNamelist"
        Me.lblServerNamelist.Size = New System.Drawing.Size(73, 13)
        Me.lblServerNamelist.TabIndex = 21
        Me.lblServerNamelist.Text = "Server Name:"
        '
        'lblGeneratedDate
        '
        Me.lblGeneratedDate.BackColor = System.Drawing.SystemColors.Control
        Me.lblGeneratedDate.Location = New System.Drawing.Point(2, 37)
        Me.lblGeneratedDate.Name = "lblGeneratedDate"
        Me.lblGeneratedDate.Size = New System.Drawing.Size(631, 15)
        Me.lblGeneratedDate.TabIndex = 15
        Me.lblGeneratedDate.Text = "Generated on:"
        '
        'cmdBrowseforReport
        '
        Me.cmdBrowseforReport.Location = New System.Drawing.Point(490, 10)
        Me.cmdBrowseforReport.Name = "cmdBrowseforReport"
        Me.cmdBrowseforReport.Size = New System.Drawing.Size(27, 22)
        Me.cmdBrowseforReport.TabIndex = 1
        Me.cmdBrowseforReport.Text = "..."
        Me.cmdBrowseforReport.UseVisualStyleBackColor = True
        '
        'txtSelectedReportName
        '
        Me.txtSelectedReportName.Location = New System.Drawing.Point(79, 10)
        Me.txtSelectedReportName.Name = "txtSelectedReportName"
        Me.txtSelectedReportName.ReadOnly = True
        Me.txtSelectedReportName.Size = New System.Drawing.Size(409, 21)
        Me.txtSelectedReportName.TabIndex = 0
        Me.txtSelectedReportName.TabStop = False
        '
        'lblReportname
        '
        Me.lblReportname.AutoSize = True
        Me.lblReportname.Location = New System.Drawing.Point(3, 13)
        Me.lblReportname.Name = "lblReportname"
        Me.lblReportname.Size = New System.Drawing.Size(74, 13)
        Me.lblReportname.TabIndex = 13
        Me.lblReportname.Text = "Report Name:"
        '
        'BuiltinReportsDataGrid
        '
        Me.BuiltinReportsDataGrid.AllowUserToAddRows = False
        Me.BuiltinReportsDataGrid.AllowUserToDeleteRows = False
        Me.BuiltinReportsDataGrid.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        Me.BuiltinReportsDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.BuiltinReportsDataGrid.Location = New System.Drawing.Point(5, 56)
        Me.BuiltinReportsDataGrid.MultiSelect = False
        Me.BuiltinReportsDataGrid.Name = "BuiltinReportsDataGrid"
        Me.BuiltinReportsDataGrid.ReadOnly = True
        Me.BuiltinReportsDataGrid.RowHeadersVisible = False
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.BuiltinReportsDataGrid.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.BuiltinReportsDataGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.BuiltinReportsDataGrid.Size = New System.Drawing.Size(777, 255)
        Me.BuiltinReportsDataGrid.TabIndex = 20
        Me.BuiltinReportsDataGrid.TabStop = False
        '
        'splFilter
        '
        Me.splFilter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.splFilter.Location = New System.Drawing.Point(0, 397)
        Me.splFilter.Name = "splFilter"
        Me.splFilter.Size = New System.Drawing.Size(787, 1)
        Me.splFilter.TabIndex = 19
        Me.splFilter.TabStop = False
        '
        'tbrBuiltinReports
        '
        Me.tbrBuiltinReports.BackgroundImage = My.Resources.Resources.RollableforGrid1
        Me.tbrBuiltinReports.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.tbrBuiltinReports.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tbrBuiltinReports.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbrRefresh, Me.tbrSeperator1, Me.tbrExport, Me.tbrSeperator2, Me.tbrPrintPreview, Me.tbrFilterSeperator, Me.lblFilter})
        Me.tbrBuiltinReports.Location = New System.Drawing.Point(0, 0)
        Me.tbrBuiltinReports.Name = "tbrBuiltinReports"
        Me.tbrBuiltinReports.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.tbrBuiltinReports.Size = New System.Drawing.Size(787, 25)
        Me.tbrBuiltinReports.TabIndex = 21
        Me.tbrBuiltinReports.Text = "ToolStrip1"
        '
        'tbrRefresh
        '
        Me.tbrRefresh.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.tbrRefresh.ForeColor = System.Drawing.Color.Black
        Me.tbrRefresh.Image = CType(resources.GetObject("tbrRefresh.Image"), System.Drawing.Image)
        Me.tbrRefresh.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbrRefresh.Name = "tbrRefresh"
        Me.tbrRefresh.Size = New System.Drawing.Size(66, 22)
        Me.tbrRefresh.Text = "Refresh"
        Me.tbrRefresh.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'tbrSeperator1
        '
        Me.tbrSeperator1.ForeColor = System.Drawing.SystemColors.ControlLight
        Me.tbrSeperator1.Name = "tbrSeperator1"
        Me.tbrSeperator1.Size = New System.Drawing.Size(6, 25)
        '
        'tbrExport
        '
        Me.tbrExport.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.tbrExport.Image = CType(resources.GetObject("tbrExport.Image"), System.Drawing.Image)
        Me.tbrExport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbrExport.Name = "tbrExport"
        Me.tbrExport.Size = New System.Drawing.Size(60, 22)
        Me.tbrExport.Text = "Export"
        '
        'tbrSeperator2
        '
        Me.tbrSeperator2.ForeColor = System.Drawing.SystemColors.ControlLight
        Me.tbrSeperator2.Name = "tbrSeperator2"
        Me.tbrSeperator2.Size = New System.Drawing.Size(6, 25)
        '
        'tbrPrintPreview
        '
        Me.tbrPrintPreview.AutoSize = False
        Me.tbrPrintPreview.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.tbrPrintPreview.Image = CType(resources.GetObject("tbrPrintPreview.Image"), System.Drawing.Image)
        Me.tbrPrintPreview.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tbrPrintPreview.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbrPrintPreview.Name = "tbrPrintPreview"
        Me.tbrPrintPreview.Size = New System.Drawing.Size(150, 22)
        Me.tbrPrintPreview.Text = "Print Preview/Print"
        Me.tbrPrintPreview.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Server")
        Me.ImageList1.Images.SetKeyName(1, "AppilcationPool")
        Me.ImageList1.Images.SetKeyName(2, "No server")
        Me.ImageList1.Images.SetKeyName(3, "Refresh.ico")
        Me.ImageList1.Images.SetKeyName(4, "export.ico")
        Me.ImageList1.Images.SetKeyName(5, "Print Preview.ico")
        Me.ImageList1.Images.SetKeyName(6, "Filter.ico")
        Me.ImageList1.Images.SetKeyName(7, "Edit filter.ico")
        Me.ImageList1.Images.SetKeyName(8, "Del filter.ico")
        Me.ImageList1.Images.SetKeyName(9, "ClearAll.ico")
        Me.ImageList1.Images.SetKeyName(10, "Go.ico")
        '
        'ctMenu
        '
        Me.ctMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuExport, Me.menuPrintPreview, Me.menuSeprator, Me.menuRefresh})
        Me.ctMenu.Name = "ContextMenuStrip1"
        Me.ctMenu.Size = New System.Drawing.Size(144, 76)
        '
        'menuExport
        '
        Me.menuExport.Image = CType(resources.GetObject("menuExport.Image"), System.Drawing.Image)
        Me.menuExport.Name = "menuExport"
        Me.menuExport.Size = New System.Drawing.Size(143, 22)
        Me.menuExport.Text = "Export"
        '
        'menuPrintPreview
        '
        Me.menuPrintPreview.Image = CType(resources.GetObject("menuPrintPreview.Image"), System.Drawing.Image)
        Me.menuPrintPreview.Name = "menuPrintPreview"
        Me.menuPrintPreview.Size = New System.Drawing.Size(143, 22)
        Me.menuPrintPreview.Text = "Print Preview"
        '
        'menuSeprator
        '
        Me.menuSeprator.Name = "menuSeprator"
        Me.menuSeprator.Size = New System.Drawing.Size(140, 6)
        '
        'menuRefresh
        '
        Me.menuRefresh.Image = CType(resources.GetObject("menuRefresh.Image"), System.Drawing.Image)
        Me.menuRefresh.Name = "menuRefresh"
        Me.menuRefresh.Size = New System.Drawing.Size(143, 22)
        Me.menuRefresh.Text = "Refresh"
        '
        'lblFilter
        '
        Me.lblFilter.Font = New System.Drawing.Font("Tahoma", 9.75!)
        Me.lblFilter.ForeColor = System.Drawing.Color.Red
        Me.lblFilter.Name = "lblFilter"
        Me.lblFilter.Size = New System.Drawing.Size(115, 22)
        Me.lblFilter.Text = "Filter : Not Applied"
        '
        'tbrFilterSeperator
        '
        Me.tbrFilterSeperator.Name = "tbrFilterSeperator"
        Me.tbrFilterSeperator.Size = New System.Drawing.Size(6, 25)
        '
        'frmBuiltinReportsData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(787, 398)
        Me.Controls.Add(Me.splFilter)
        Me.Controls.Add(Me.tbrBuiltinReports)
        Me.Controls.Add(Me.pnlBuilinReportsData)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmBuiltinReportsData"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.Text = "Built-in Reports:"
        Me.pnlBuilinReportsData.ResumeLayout(False)
        Me.pnlBuilinReportsData.PerformLayout()
        Me.pnlFilterOptions.ResumeLayout(False)
        Me.pnlFilterOptions.PerformLayout()
        CType(Me.BuiltinReportsDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbrBuiltinReports.ResumeLayout(False)
        Me.tbrBuiltinReports.PerformLayout()
        Me.ctMenu.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents BuiltinReportsDataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents cmdBrowseforReport As System.Windows.Forms.Button
    Friend WithEvents txtSelectedReportName As System.Windows.Forms.TextBox
End Class

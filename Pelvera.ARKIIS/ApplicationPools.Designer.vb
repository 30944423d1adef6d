Partial Class ApplicationPools
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ApplicationPools))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.AppPooltoolbar = New System.Windows.Forms.ToolStrip
        Me.RefreshIcon = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ExportIcon = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.Printer = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFilterStatus = New System.Windows.Forms.ToolStripLabel
        Me.appPoolSplitContainer = New System.Windows.Forms.SplitContainer
        Me.AppPoolTree = New System.Windows.Forms.TreeView
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.AppPoolDataGrid = New System.Windows.Forms.DataGridView
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.pnlFilterOptions = New System.Windows.Forms.Panel
        Me.txtEnteredValue = New System.Windows.Forms.TextBox
        Me.cboAdvancedFilters = New System.Windows.Forms.ComboBox
        Me.cmdDeleteFilter = New System.Windows.Forms.Button
        Me.cmdGoAdvancedfilter = New System.Windows.Forms.Button
        Me.lblAdvancedFilterName = New System.Windows.Forms.Label
        Me.lblQuickfilter = New System.Windows.Forms.Label
        Me.cmbSelectedField = New System.Windows.Forms.ComboBox
        Me.cmbSelectedOperators = New System.Windows.Forms.ComboBox
        Me.cmdEditFilter = New System.Windows.Forms.Button
        Me.cmdCreateNewFilter = New System.Windows.Forms.Button
        Me.cmdGo = New System.Windows.Forms.Button
        Me.cmdClear = New System.Windows.Forms.Button
        Me.NoDataPanel = New System.Windows.Forms.Panel
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblViewDetails = New System.Windows.Forms.Label
        Me.AppPoolRecycleTab = New System.Windows.Forms.TabControl
        Me.AppPoolTab = New System.Windows.Forms.TabControl
        Me.General = New System.Windows.Forms.TabPage
        Me.CPU = New System.Windows.Forms.TabPage
        Me.ProcessModel = New System.Windows.Forms.TabPage
        Me.ProcessOrphaning = New System.Windows.Forms.TabPage
        Me.RapidFailProtection = New System.Windows.Forms.TabPage
        Me.Recycle = New System.Windows.Forms.TabPage
        Me.appMenuFilter = New System.Windows.Forms.ToolStripMenuItem
        Me.appMenuCustomize = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.appMenuRefresh = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.menuPrintPreview = New System.Windows.Forms.ToolStripMenuItem
        Me.menuExport = New System.Windows.Forms.ToolStripMenuItem
        Me.AppContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.AppPooltoolbar.SuspendLayout()
        Me.appPoolSplitContainer.Panel1.SuspendLayout()
        Me.appPoolSplitContainer.Panel2.SuspendLayout()
        Me.appPoolSplitContainer.SuspendLayout()
        CType(Me.AppPoolDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.pnlFilterOptions.SuspendLayout()
        Me.NoDataPanel.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.AppPoolTab.SuspendLayout()
        Me.AppContextMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'AppPooltoolbar
        '
        Me.AppPooltoolbar.BackgroundImage = My.Resources.Resources.RollableforGrid
        Me.AppPooltoolbar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.AppPooltoolbar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RefreshIcon, Me.ToolStripSeparator3, Me.ExportIcon, Me.ToolStripSeparator4, Me.Printer, Me.ToolStripSeparator5, Me.mnuFilterStatus})
        Me.AppPooltoolbar.Location = New System.Drawing.Point(0, 0)
        Me.AppPooltoolbar.Name = "AppPooltoolbar"
        Me.AppPooltoolbar.Size = New System.Drawing.Size(919, 25)
        Me.AppPooltoolbar.TabIndex = 0
        Me.AppPooltoolbar.Text = "ToolStrip1"
        '
        'RefreshIcon
        '
        Me.RefreshIcon.Image = CType(resources.GetObject("RefreshIcon.Image"), System.Drawing.Image)
        Me.RefreshIcon.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RefreshIcon.Name = "RefreshIcon"
        Me.RefreshIcon.Size = New System.Drawing.Size(66, 22)
        Me.RefreshIcon.Text = "Refresh"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'ExportIcon
        '
        Me.ExportIcon.Image = CType(resources.GetObject("ExportIcon.Image"), System.Drawing.Image)
        Me.ExportIcon.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ExportIcon.Name = "ExportIcon"
        Me.ExportIcon.Size = New System.Drawing.Size(60, 22)
        Me.ExportIcon.Text = "Export"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'Printer
        '
        Me.Printer.AutoSize = False
        Me.Printer.Image = CType(resources.GetObject("Printer.Image"), System.Drawing.Image)
        Me.Printer.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Printer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Printer.Name = "Printer"
        Me.Printer.Size = New System.Drawing.Size(180, 22)
        Me.Printer.Text = "Print Preview/Print"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'mnuFilterStatus
        '
        Me.mnuFilterStatus.Font = New System.Drawing.Font("Tahoma", 9.75!)
        Me.mnuFilterStatus.ForeColor = System.Drawing.Color.Red
        Me.mnuFilterStatus.Name = "mnuFilterStatus"
        Me.mnuFilterStatus.Size = New System.Drawing.Size(111, 22)
        Me.mnuFilterStatus.Text = "Filter: Not Applied"
        '
        'appPoolSplitContainer
        '
        Me.appPoolSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.appPoolSplitContainer.Location = New System.Drawing.Point(0, 25)
        Me.appPoolSplitContainer.Name = "appPoolSplitContainer"
        '
        'appPoolSplitContainer.Panel1
        '
        Me.appPoolSplitContainer.Panel1.Controls.Add(Me.AppPoolTree)
        Me.appPoolSplitContainer.Panel1MinSize = 10
        '
        'appPoolSplitContainer.Panel2
        '
        Me.appPoolSplitContainer.Panel2.Controls.Add(Me.AppPoolDataGrid)
        Me.appPoolSplitContainer.Panel2.Controls.Add(Me.Panel1)
        Me.appPoolSplitContainer.Panel2.Controls.Add(Me.NoDataPanel)
        Me.appPoolSplitContainer.Panel2.Controls.Add(Me.AppPoolRecycleTab)
        Me.appPoolSplitContainer.Panel2.Controls.Add(Me.AppPoolTab)
        Me.appPoolSplitContainer.Size = New System.Drawing.Size(919, 381)
        Me.appPoolSplitContainer.SplitterDistance = 104
        Me.appPoolSplitContainer.TabIndex = 2
        '
        'AppPoolTree
        '
        Me.AppPoolTree.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.AppPoolTree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AppPoolTree.ImageIndex = 0
        Me.AppPoolTree.ImageList = Me.ImageList1
        Me.AppPoolTree.Location = New System.Drawing.Point(0, 0)
        Me.AppPoolTree.Name = "AppPoolTree"
        Me.AppPoolTree.SelectedImageIndex = 0
        Me.AppPoolTree.Size = New System.Drawing.Size(104, 381)
        Me.AppPoolTree.TabIndex = 3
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
        'AppPoolDataGrid
        '
        Me.AppPoolDataGrid.AllowUserToAddRows = False
        Me.AppPoolDataGrid.AllowUserToDeleteRows = False
        Me.AppPoolDataGrid.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.AppPoolDataGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.AppPoolDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.AppPoolDataGrid.DefaultCellStyle = DataGridViewCellStyle2
        Me.AppPoolDataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AppPoolDataGrid.Location = New System.Drawing.Point(0, 46)
        Me.AppPoolDataGrid.MultiSelect = False
        Me.AppPoolDataGrid.Name = "AppPoolDataGrid"
        Me.AppPoolDataGrid.ReadOnly = True
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.AppPoolDataGrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.AppPoolDataGrid.RowHeadersVisible = False
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.AppPoolDataGrid.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.AppPoolDataGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.AppPoolDataGrid.Size = New System.Drawing.Size(811, 177)
        Me.AppPoolDataGrid.TabIndex = 11
        Me.AppPoolDataGrid.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.pnlFilterOptions)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 223)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(811, 72)
        Me.Panel1.TabIndex = 1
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
        Me.pnlFilterOptions.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlFilterOptions.Location = New System.Drawing.Point(0, 5)
        Me.pnlFilterOptions.Name = "pnlFilterOptions"
        Me.pnlFilterOptions.Size = New System.Drawing.Size(811, 67)
        Me.pnlFilterOptions.TabIndex = 26
        '
        'txtEnteredValue
        '
        Me.txtEnteredValue.Location = New System.Drawing.Point(392, 7)
        Me.txtEnteredValue.Name = "txtEnteredValue"
        Me.txtEnteredValue.Size = New System.Drawing.Size(168, 20)
        Me.txtEnteredValue.TabIndex = 6
        '
        'cboAdvancedFilters
        '
        Me.cboAdvancedFilters.AllowDrop = True
        Me.cboAdvancedFilters.DisplayMember = "--Select Any Filter--"
        Me.cboAdvancedFilters.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAdvancedFilters.FormattingEnabled = True
        Me.cboAdvancedFilters.Location = New System.Drawing.Point(94, 34)
        Me.cboAdvancedFilters.Name = "cboAdvancedFilters"
        Me.cboAdvancedFilters.Size = New System.Drawing.Size(202, 21)
        Me.cboAdvancedFilters.TabIndex = 9
        '
        'cmdDeleteFilter
        '
        Me.cmdDeleteFilter.ImageKey = "Del filter.ico"
        Me.cmdDeleteFilter.ImageList = Me.ImageList1
        Me.cmdDeleteFilter.Location = New System.Drawing.Point(416, 35)
        Me.cmdDeleteFilter.Name = "cmdDeleteFilter"
        Me.cmdDeleteFilter.Size = New System.Drawing.Size(32, 23)
        Me.cmdDeleteFilter.TabIndex = 13
        Me.cmdDeleteFilter.UseVisualStyleBackColor = True
        '
        'cmdGoAdvancedfilter
        '
        Me.cmdGoAdvancedfilter.ImageKey = "Go.ico"
        Me.cmdGoAdvancedfilter.ImageList = Me.ImageList1
        Me.cmdGoAdvancedfilter.Location = New System.Drawing.Point(302, 35)
        Me.cmdGoAdvancedfilter.Name = "cmdGoAdvancedfilter"
        Me.cmdGoAdvancedfilter.Size = New System.Drawing.Size(32, 23)
        Me.cmdGoAdvancedfilter.TabIndex = 10
        Me.cmdGoAdvancedfilter.UseVisualStyleBackColor = True
        '
        'lblAdvancedFilterName
        '
        Me.lblAdvancedFilterName.AutoSize = True
        Me.lblAdvancedFilterName.Location = New System.Drawing.Point(2, 39)
        Me.lblAdvancedFilterName.Name = "lblAdvancedFilterName"
        Me.lblAdvancedFilterName.Size = New System.Drawing.Size(89, 13)
        Me.lblAdvancedFilterName.TabIndex = 17
        Me.lblAdvancedFilterName.Text = "Advanced Filters:"
        '
        'lblQuickfilter
        '
        Me.lblQuickfilter.AutoSize = True
        Me.lblQuickfilter.Location = New System.Drawing.Point(25, 10)
        Me.lblQuickfilter.Name = "lblQuickfilter"
        Me.lblQuickfilter.Size = New System.Drawing.Size(63, 13)
        Me.lblQuickfilter.TabIndex = 8
        Me.lblQuickfilter.Text = "Quick Filter:"
        '
        'cmbSelectedField
        '
        Me.cmbSelectedField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSelectedField.FormattingEnabled = True
        Me.cmbSelectedField.Location = New System.Drawing.Point(94, 7)
        Me.cmbSelectedField.Name = "cmbSelectedField"
        Me.cmbSelectedField.Size = New System.Drawing.Size(168, 21)
        Me.cmbSelectedField.TabIndex = 4
        '
        'cmbSelectedOperators
        '
        Me.cmbSelectedOperators.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSelectedOperators.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmbSelectedOperators.FormattingEnabled = True
        Me.cmbSelectedOperators.Location = New System.Drawing.Point(268, 6)
        Me.cmbSelectedOperators.Name = "cmbSelectedOperators"
        Me.cmbSelectedOperators.Size = New System.Drawing.Size(118, 21)
        Me.cmbSelectedOperators.TabIndex = 5
        '
        'cmdEditFilter
        '
        Me.cmdEditFilter.ImageKey = "Edit filter.ico"
        Me.cmdEditFilter.ImageList = Me.ImageList1
        Me.cmdEditFilter.Location = New System.Drawing.Point(378, 35)
        Me.cmdEditFilter.Name = "cmdEditFilter"
        Me.cmdEditFilter.Size = New System.Drawing.Size(32, 23)
        Me.cmdEditFilter.TabIndex = 12
        Me.cmdEditFilter.UseVisualStyleBackColor = True
        '
        'cmdCreateNewFilter
        '
        Me.cmdCreateNewFilter.ImageKey = "Filter.ico"
        Me.cmdCreateNewFilter.ImageList = Me.ImageList1
        Me.cmdCreateNewFilter.Location = New System.Drawing.Point(340, 35)
        Me.cmdCreateNewFilter.Name = "cmdCreateNewFilter"
        Me.cmdCreateNewFilter.Size = New System.Drawing.Size(32, 23)
        Me.cmdCreateNewFilter.TabIndex = 11
        Me.cmdCreateNewFilter.UseVisualStyleBackColor = True
        '
        'cmdGo
        '
        Me.cmdGo.ImageKey = "Go.ico"
        Me.cmdGo.ImageList = Me.ImageList1
        Me.cmdGo.Location = New System.Drawing.Point(566, 5)
        Me.cmdGo.Name = "cmdGo"
        Me.cmdGo.Size = New System.Drawing.Size(34, 23)
        Me.cmdGo.TabIndex = 7
        Me.cmdGo.UseVisualStyleBackColor = True
        '
        'cmdClear
        '
        Me.cmdClear.ImageKey = "ClearAll.ico"
        Me.cmdClear.ImageList = Me.ImageList1
        Me.cmdClear.Location = New System.Drawing.Point(606, 5)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(34, 23)
        Me.cmdClear.TabIndex = 8
        Me.cmdClear.UseVisualStyleBackColor = True
        '
        'NoDataPanel
        '
        Me.NoDataPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.NoDataPanel.Controls.Add(Me.PictureBox1)
        Me.NoDataPanel.Controls.Add(Me.Label1)
        Me.NoDataPanel.Controls.Add(Me.lblViewDetails)
        Me.NoDataPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.NoDataPanel.Location = New System.Drawing.Point(0, 295)
        Me.NoDataPanel.Name = "NoDataPanel"
        Me.NoDataPanel.Size = New System.Drawing.Size(811, 86)
        Me.NoDataPanel.TabIndex = 3
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.arkiis_60x60
        Me.PictureBox1.Location = New System.Drawing.Point(25, 19)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(63, 62)
        Me.PictureBox1.TabIndex = 23
        Me.PictureBox1.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(252, 36)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(139, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "No Data Available."
        '
        'lblViewDetails
        '
        Me.lblViewDetails.AutoSize = True
        Me.lblViewDetails.BackColor = System.Drawing.SystemColors.Control
        Me.lblViewDetails.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Italic Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblViewDetails.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblViewDetails.Location = New System.Drawing.Point(513, 38)
        Me.lblViewDetails.Name = "lblViewDetails"
        Me.lblViewDetails.Size = New System.Drawing.Size(65, 13)
        Me.lblViewDetails.TabIndex = 12
        Me.lblViewDetails.Text = "View Details"
        '
        'AppPoolRecycleTab
        '
        Me.AppPoolRecycleTab.Dock = System.Windows.Forms.DockStyle.Top
        Me.AppPoolRecycleTab.Location = New System.Drawing.Point(0, 23)
        Me.AppPoolRecycleTab.Name = "AppPoolRecycleTab"
        Me.AppPoolRecycleTab.SelectedIndex = 0
        Me.AppPoolRecycleTab.Size = New System.Drawing.Size(811, 23)
        Me.AppPoolRecycleTab.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.AppPoolRecycleTab, "Application Pools Reports")
        Me.AppPoolRecycleTab.Visible = False
        '
        'AppPoolTab
        '
        Me.AppPoolTab.Controls.Add(Me.General)
        Me.AppPoolTab.Controls.Add(Me.CPU)
        Me.AppPoolTab.Controls.Add(Me.ProcessModel)
        Me.AppPoolTab.Controls.Add(Me.ProcessOrphaning)
        Me.AppPoolTab.Controls.Add(Me.RapidFailProtection)
        Me.AppPoolTab.Controls.Add(Me.Recycle)
        Me.AppPoolTab.Dock = System.Windows.Forms.DockStyle.Top
        Me.AppPoolTab.HotTrack = True
        Me.AppPoolTab.Location = New System.Drawing.Point(0, 0)
        Me.AppPoolTab.Name = "AppPoolTab"
        Me.AppPoolTab.SelectedIndex = 0
        Me.AppPoolTab.Size = New System.Drawing.Size(811, 23)
        Me.AppPoolTab.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.AppPoolTab, "Application Pools Reports")
        '
        'General
        '
        Me.General.Location = New System.Drawing.Point(4, 22)
        Me.General.Name = "General"
        Me.General.Padding = New System.Windows.Forms.Padding(3)
        Me.General.Size = New System.Drawing.Size(803, 0)
        Me.General.TabIndex = 0
        Me.General.Text = "General"
        Me.General.UseVisualStyleBackColor = True
        '
        'CPU
        '
        Me.CPU.Location = New System.Drawing.Point(4, 22)
        Me.CPU.Name = "CPU"
        Me.CPU.Padding = New System.Windows.Forms.Padding(3)
        Me.CPU.Size = New System.Drawing.Size(803, 0)
        Me.CPU.TabIndex = 1
        Me.CPU.Text = "CPU"
        Me.CPU.UseVisualStyleBackColor = True
        '
        'ProcessModel
        '
        Me.ProcessModel.Location = New System.Drawing.Point(4, 22)
        Me.ProcessModel.Name = "ProcessModel"
        Me.ProcessModel.Size = New System.Drawing.Size(803, 0)
        Me.ProcessModel.TabIndex = 2
        Me.ProcessModel.Text = "Process Model"
        Me.ProcessModel.UseVisualStyleBackColor = True
        '
        'ProcessOrphaning
        '
        Me.ProcessOrphaning.Location = New System.Drawing.Point(4, 22)
        Me.ProcessOrphaning.Name = "ProcessOrphaning"
        Me.ProcessOrphaning.Size = New System.Drawing.Size(803, 0)
        Me.ProcessOrphaning.TabIndex = 3
        Me.ProcessOrphaning.Text = "Process Orphaning"
        Me.ProcessOrphaning.UseVisualStyleBackColor = True
        '
        'RapidFailProtection
        '
        Me.RapidFailProtection.Location = New System.Drawing.Point(4, 22)
        Me.RapidFailProtection.Name = "RapidFailProtection"
        Me.RapidFailProtection.Size = New System.Drawing.Size(803, 0)
        Me.RapidFailProtection.TabIndex = 4
        Me.RapidFailProtection.Text = "Rapid Fail Protection"
        Me.RapidFailProtection.UseVisualStyleBackColor = True
        '
        'Recycle
        '
        Me.Recycle.Location = New System.Drawing.Point(4, 22)
        Me.Recycle.Name = "Recycle"
        Me.Recycle.Size = New System.Drawing.Size(803, 0)
        Me.Recycle.TabIndex = 5
        Me.Recycle.Text = "Recycling"
        Me.Recycle.UseVisualStyleBackColor = True
        '
        'appMenuFilter
        '
        Me.appMenuFilter.Name = "appMenuFilter"
        Me.appMenuFilter.Size = New System.Drawing.Size(143, 22)
        Me.appMenuFilter.Text = "Filter"
        Me.appMenuFilter.Visible = False
        '
        'appMenuCustomize
        '
        Me.appMenuCustomize.Name = "appMenuCustomize"
        Me.appMenuCustomize.Size = New System.Drawing.Size(143, 22)
        Me.appMenuCustomize.Text = "Customize"
        Me.appMenuCustomize.Visible = False
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(140, 6)
        Me.ToolStripSeparator2.Visible = False
        '
        'appMenuRefresh
        '
        Me.appMenuRefresh.Name = "appMenuRefresh"
        Me.appMenuRefresh.Size = New System.Drawing.Size(143, 22)
        Me.appMenuRefresh.Text = "Refresh"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(140, 6)
        '
        'menuPrintPreview
        '
        Me.menuPrintPreview.Name = "menuPrintPreview"
        Me.menuPrintPreview.Size = New System.Drawing.Size(143, 22)
        Me.menuPrintPreview.Text = "Print Preview"
        '
        'menuExport
        '
        Me.menuExport.Name = "menuExport"
        Me.menuExport.Size = New System.Drawing.Size(143, 22)
        Me.menuExport.Text = "Export"
        '
        'AppContextMenu
        '
        Me.AppContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.appMenuFilter, Me.appMenuCustomize, Me.ToolStripSeparator2, Me.menuExport, Me.menuPrintPreview, Me.ToolStripSeparator1, Me.appMenuRefresh})
        Me.AppContextMenu.Name = "AppContextMenu"
        Me.AppContextMenu.Size = New System.Drawing.Size(144, 126)
        '
        'ApplicationPools
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(919, 406)
        Me.Controls.Add(Me.appPoolSplitContainer)
        Me.Controls.Add(Me.AppPooltoolbar)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "ApplicationPools"
        Me.ShowInTaskbar = False
        Me.Text = "Application Pool"
        Me.AppPooltoolbar.ResumeLayout(False)
        Me.AppPooltoolbar.PerformLayout()
        Me.appPoolSplitContainer.Panel1.ResumeLayout(False)
        Me.appPoolSplitContainer.Panel2.ResumeLayout(False)
        Me.appPoolSplitContainer.ResumeLayout(False)
        CType(Me.AppPoolDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.pnlFilterOptions.ResumeLayout(False)
        Me.pnlFilterOptions.PerformLayout()
        Me.NoDataPanel.ResumeLayout(False)
        Me.NoDataPanel.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.AppPoolTab.ResumeLayout(False)
        Me.AppContextMenu.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class

Partial Class WebSites
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim ListViewGroup1 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Server(s)", System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("", "Downward.ico")
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WebSites))
        Me.WebSiteToolbar = New System.Windows.Forms.ToolStrip()
        Me.RefreshIcon = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExportIcon = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.Printeroptions = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolFavorites = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFilterStatus = New System.Windows.Forms.ToolStripLabel()
        Me.Refreshes = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.Export = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.Printer = New System.Windows.Forms.ToolStripButton()
        Me.spltControlContainer = New System.Windows.Forms.SplitContainer()
        Me.tvwFavorites = New System.Windows.Forms.TreeView()
        Me.cmdHideFavoriteGroups = New System.Windows.Forms.Button()
        Me.websiteTree = New System.Windows.Forms.TreeView()
        Me.imgWebSiteStd = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdHideServer = New System.Windows.Forms.Button()
        Me.DataGrid = New System.Windows.Forms.DataGridView()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.pnlFilterOptions = New System.Windows.Forms.Panel()
        Me.txtEnteredValue = New System.Windows.Forms.TextBox()
        Me.cboAdvancedFilters = New System.Windows.Forms.ComboBox()
        Me.cmdDeleteFilter = New System.Windows.Forms.Button()
        Me.cmdGoAdvancedfilter = New System.Windows.Forms.Button()
        Me.lblAdvancedFilterName = New System.Windows.Forms.Label()
        Me.lblQuickfilter = New System.Windows.Forms.Label()
        Me.cmbSelectedField = New System.Windows.Forms.ComboBox()
        Me.cmbSelectedOperators = New System.Windows.Forms.ComboBox()
        Me.cmdEditFilter = New System.Windows.Forms.Button()
        Me.cmdCreateNewFilter = New System.Windows.Forms.Button()
        Me.cmdGo = New System.Windows.Forms.Button()
        Me.cmdClear = New System.Windows.Forms.Button()
        Me.NoDataPanel = New System.Windows.Forms.Panel()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.bottomTab = New System.Windows.Forms.TabControl()
        Me.TopTab = New System.Windows.Forms.TabControl()
        Me.ctMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.menuFilter = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuCustomize = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.menuExport = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuPrintPreview = New System.Windows.Forms.ToolStripMenuItem()
        Me.menuSeprator = New System.Windows.Forms.ToolStripSeparator()
        Me.menuRefresh = New System.Windows.Forms.ToolStripMenuItem()
        Me.tltReports = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFavorites = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.toolEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.toolView = New System.Windows.Forms.ToolStripMenuItem()
        Me.WebSiteToolbar.SuspendLayout()
        Me.spltControlContainer.Panel1.SuspendLayout()
        Me.spltControlContainer.Panel2.SuspendLayout()
        Me.spltControlContainer.SuspendLayout()
        CType(Me.DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.pnlFilterOptions.SuspendLayout()
        Me.NoDataPanel.SuspendLayout()
        Me.ctMenu.SuspendLayout()
        Me.mnuFavorites.SuspendLayout()
        Me.SuspendLayout()
        '
        'WebSiteToolbar
        '
        Me.WebSiteToolbar.BackgroundImage = My.Resources.RollableforGrid1
        Me.WebSiteToolbar.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.WebSiteToolbar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.WebSiteToolbar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RefreshIcon, Me.ToolStripSeparator4, Me.ExportIcon, Me.ToolStripSeparator5, Me.Printeroptions, Me.ToolStripSeparator7, Me.toolFavorites, Me.ToolStripSeparator6, Me.mnuFilterStatus})
        Me.WebSiteToolbar.Location = New System.Drawing.Point(0, 0)
        Me.WebSiteToolbar.Name = "WebSiteToolbar"
        Me.WebSiteToolbar.Size = New System.Drawing.Size(927, 25)
        Me.WebSiteToolbar.TabIndex = 0
        Me.WebSiteToolbar.Text = "ToolStrip1"
        '
        'RefreshIcon
        '
        Me.RefreshIcon.Image = CType(resources.GetObject("RefreshIcon.Image"), System.Drawing.Image)
        Me.RefreshIcon.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RefreshIcon.Name = "RefreshIcon"
        Me.RefreshIcon.Size = New System.Drawing.Size(66, 22)
        Me.RefreshIcon.Text = "Refresh"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'ExportIcon
        '
        Me.ExportIcon.Image = CType(resources.GetObject("ExportIcon.Image"), System.Drawing.Image)
        Me.ExportIcon.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ExportIcon.Name = "ExportIcon"
        Me.ExportIcon.Size = New System.Drawing.Size(60, 22)
        Me.ExportIcon.Text = "Export"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'Printeroptions
        '
        Me.Printeroptions.AutoSize = False
        Me.Printeroptions.Image = CType(resources.GetObject("Printeroptions.Image"), System.Drawing.Image)
        Me.Printeroptions.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Printeroptions.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Printeroptions.Name = "Printeroptions"
        Me.Printeroptions.Size = New System.Drawing.Size(150, 22)
        Me.Printeroptions.Text = "Print Preview/Print"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 25)
        '
        'toolFavorites
        '
        Me.toolFavorites.Image = My.Resources.web_sites
        Me.toolFavorites.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolFavorites.Name = "toolFavorites"
        Me.toolFavorites.Size = New System.Drawing.Size(180, 22)
        Me.toolFavorites.Text = "Manage Favorite Groups        "
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 25)
        '
        'mnuFilterStatus
        '
        Me.mnuFilterStatus.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mnuFilterStatus.ForeColor = System.Drawing.Color.Red
        Me.mnuFilterStatus.Name = "mnuFilterStatus"
        Me.mnuFilterStatus.Size = New System.Drawing.Size(115, 22)
        Me.mnuFilterStatus.Text = "Filter : Not Applied"
        '
        'Refreshes
        '
        Me.Refreshes.Image = CType(resources.GetObject("Refreshes.Image"), System.Drawing.Image)
        Me.Refreshes.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Refreshes.Name = "Refreshes"
        Me.Refreshes.Size = New System.Drawing.Size(66, 22)
        Me.Refreshes.Text = "Refresh"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'Export
        '
        Me.Export.Image = CType(resources.GetObject("Export.Image"), System.Drawing.Image)
        Me.Export.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Export.Name = "Export"
        Me.Export.Size = New System.Drawing.Size(60, 22)
        Me.Export.Text = "Export"
        Me.Export.ToolTipText = "Export"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'Printer
        '
        Me.Printer.Image = CType(resources.GetObject("Printer.Image"), System.Drawing.Image)
        Me.Printer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Printer.Name = "Printer"
        Me.Printer.Size = New System.Drawing.Size(133, 22)
        Me.Printer.Text = "PrintPreview\Printer"
        Me.Printer.ToolTipText = "PrintPreview\Printer"
        '
        'spltControlContainer
        '
        Me.spltControlContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spltControlContainer.Location = New System.Drawing.Point(0, 25)
        Me.spltControlContainer.Name = "spltControlContainer"
        '
        'spltControlContainer.Panel1
        '
        Me.spltControlContainer.Panel1.Controls.Add(Me.tvwFavorites)
        Me.spltControlContainer.Panel1.Controls.Add(Me.cmdHideFavoriteGroups)
        Me.spltControlContainer.Panel1.Controls.Add(Me.websiteTree)
        Me.spltControlContainer.Panel1.Controls.Add(Me.cmdHideServer)
        Me.spltControlContainer.Panel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.spltControlContainer.Panel1MinSize = 10
        '
        'spltControlContainer.Panel2
        '
        Me.spltControlContainer.Panel2.Controls.Add(Me.DataGrid)
        Me.spltControlContainer.Panel2.Controls.Add(Me.Panel1)
        Me.spltControlContainer.Panel2.Controls.Add(Me.NoDataPanel)
        Me.spltControlContainer.Panel2.Controls.Add(Me.bottomTab)
        Me.spltControlContainer.Panel2.Controls.Add(Me.TopTab)
        Me.spltControlContainer.Panel2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.spltControlContainer.Panel2MinSize = 10
        Me.spltControlContainer.Size = New System.Drawing.Size(927, 354)
        Me.spltControlContainer.SplitterDistance = 163
        Me.spltControlContainer.TabIndex = 11
        Me.spltControlContainer.TabStop = False
        '
        'tvwFavorites
        '
        Me.tvwFavorites.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwFavorites.HideSelection = False
        Me.tvwFavorites.ItemHeight = 20
        Me.tvwFavorites.Location = New System.Drawing.Point(0, 194)
        Me.tvwFavorites.Name = "tvwFavorites"
        Me.tvwFavorites.Size = New System.Drawing.Size(163, 160)
        Me.tvwFavorites.TabIndex = 19
        '
        'cmdHideFavoriteGroups
        '
        Me.cmdHideFavoriteGroups.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmdHideFavoriteGroups.Image = CType(resources.GetObject("cmdHideFavoriteGroups.Image"), System.Drawing.Image)
        Me.cmdHideFavoriteGroups.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdHideFavoriteGroups.Location = New System.Drawing.Point(0, 171)
        Me.cmdHideFavoriteGroups.Name = "cmdHideFavoriteGroups"
        Me.cmdHideFavoriteGroups.Size = New System.Drawing.Size(163, 23)
        Me.cmdHideFavoriteGroups.TabIndex = 18
        Me.cmdHideFavoriteGroups.Tag = "Upward"
        Me.cmdHideFavoriteGroups.Text = "Favorite Groups"
        Me.cmdHideFavoriteGroups.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdHideFavoriteGroups.UseVisualStyleBackColor = True
        '
        'websiteTree
        '
        Me.websiteTree.BackColor = System.Drawing.SystemColors.Window
        Me.websiteTree.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.websiteTree.Dock = System.Windows.Forms.DockStyle.Top
        Me.websiteTree.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.websiteTree.ForeColor = System.Drawing.SystemColors.MenuText
        Me.websiteTree.FullRowSelect = True
        Me.websiteTree.HideSelection = False
        Me.websiteTree.ImageIndex = 1
        Me.websiteTree.ImageList = Me.imgWebSiteStd
        Me.websiteTree.Location = New System.Drawing.Point(0, 23)
        Me.websiteTree.Name = "websiteTree"
        Me.websiteTree.SelectedImageIndex = 0
        Me.websiteTree.Size = New System.Drawing.Size(163, 148)
        Me.websiteTree.TabIndex = 16
        '
        'imgWebSiteStd
        '
        Me.imgWebSiteStd.ImageStream = CType(resources.GetObject("imgWebSiteStd.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgWebSiteStd.TransparentColor = System.Drawing.Color.Transparent
        Me.imgWebSiteStd.Images.SetKeyName(0, "Server")
        Me.imgWebSiteStd.Images.SetKeyName(1, "VirtualDirectory")
        Me.imgWebSiteStd.Images.SetKeyName(2, "WebSite")
        Me.imgWebSiteStd.Images.SetKeyName(3, "No server")
        Me.imgWebSiteStd.Images.SetKeyName(4, "Virtual Directories")
        Me.imgWebSiteStd.Images.SetKeyName(5, "Refresh.ico")
        Me.imgWebSiteStd.Images.SetKeyName(6, "export.ico")
        Me.imgWebSiteStd.Images.SetKeyName(7, "Filter.ico")
        Me.imgWebSiteStd.Images.SetKeyName(8, "Edit filter.ico")
        Me.imgWebSiteStd.Images.SetKeyName(9, "Del filter.ico")
        Me.imgWebSiteStd.Images.SetKeyName(10, "Print Preview.ico")
        Me.imgWebSiteStd.Images.SetKeyName(11, "Go.ico")
        Me.imgWebSiteStd.Images.SetKeyName(12, "ClearAll.ico")
        Me.imgWebSiteStd.Images.SetKeyName(13, "arkiis 60x60.gif")
        Me.imgWebSiteStd.Images.SetKeyName(14, "Filter 48 h t.bmp")
        Me.imgWebSiteStd.Images.SetKeyName(15, "Filter 48 h p.png")
        Me.imgWebSiteStd.Images.SetKeyName(16, "Filter 48 h p.png")
        Me.imgWebSiteStd.Images.SetKeyName(17, "application")
        Me.imgWebSiteStd.Images.SetKeyName(18, "add.ico")
        Me.imgWebSiteStd.Images.SetKeyName(19, "edit.ico")
        Me.imgWebSiteStd.Images.SetKeyName(20, "GARight")
        Me.imgWebSiteStd.Images.SetKeyName(21, "Downward")
        Me.imgWebSiteStd.Images.SetKeyName(22, "Upward")
        Me.imgWebSiteStd.Images.SetKeyName(23, "group")
        Me.imgWebSiteStd.Images.SetKeyName(24, "RightSide")
        Me.imgWebSiteStd.Images.SetKeyName(25, "LeftSide")
        '
        'cmdHideServer
        '
        Me.cmdHideServer.AutoSize = True
        Me.cmdHideServer.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmdHideServer.Image = CType(resources.GetObject("cmdHideServer.Image"), System.Drawing.Image)
        Me.cmdHideServer.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdHideServer.Location = New System.Drawing.Point(0, 0)
        Me.cmdHideServer.Name = "cmdHideServer"
        Me.cmdHideServer.Size = New System.Drawing.Size(163, 23)
        Me.cmdHideServer.TabIndex = 4
        Me.cmdHideServer.Tag = "Upward"
        Me.cmdHideServer.Text = "Server(s)"
        Me.cmdHideServer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdHideServer.UseVisualStyleBackColor = True
        '
        'DataGrid
        '
        Me.DataGrid.AllowUserToAddRows = False
        Me.DataGrid.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.ButtonHighlight
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.White
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGrid.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGrid.Cursor = System.Windows.Forms.Cursors.Default
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.White
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGrid.DefaultCellStyle = DataGridViewCellStyle3
        Me.DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGrid.Location = New System.Drawing.Point(0, 49)
        Me.DataGrid.MultiSelect = False
        Me.DataGrid.Name = "DataGrid"
        Me.DataGrid.ReadOnly = True
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.DataGrid.RowHeadersVisible = False
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid.RowsDefaultCellStyle = DataGridViewCellStyle5
        Me.DataGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGrid.Size = New System.Drawing.Size(760, 153)
        Me.DataGrid.TabIndex = 13
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.pnlFilterOptions)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 202)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(760, 77)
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
        Me.pnlFilterOptions.Location = New System.Drawing.Point(0, 3)
        Me.pnlFilterOptions.Name = "pnlFilterOptions"
        Me.pnlFilterOptions.Size = New System.Drawing.Size(760, 74)
        Me.pnlFilterOptions.TabIndex = 25
        '
        'txtEnteredValue
        '
        Me.txtEnteredValue.Location = New System.Drawing.Point(406, 8)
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
        Me.cboAdvancedFilters.ItemHeight = 13
        Me.cboAdvancedFilters.Location = New System.Drawing.Point(108, 35)
        Me.cboAdvancedFilters.Name = "cboAdvancedFilters"
        Me.cboAdvancedFilters.Size = New System.Drawing.Size(202, 21)
        Me.cboAdvancedFilters.TabIndex = 9
        '
        'cmdDeleteFilter
        '
        Me.cmdDeleteFilter.ImageKey = "Del filter.ico"
        Me.cmdDeleteFilter.ImageList = Me.imgWebSiteStd
        Me.cmdDeleteFilter.Location = New System.Drawing.Point(430, 35)
        Me.cmdDeleteFilter.Name = "cmdDeleteFilter"
        Me.cmdDeleteFilter.Size = New System.Drawing.Size(32, 23)
        Me.cmdDeleteFilter.TabIndex = 13
        Me.cmdDeleteFilter.UseVisualStyleBackColor = True
        '
        'cmdGoAdvancedfilter
        '
        Me.cmdGoAdvancedfilter.ImageKey = "Go.ico"
        Me.cmdGoAdvancedfilter.ImageList = Me.imgWebSiteStd
        Me.cmdGoAdvancedfilter.Location = New System.Drawing.Point(316, 35)
        Me.cmdGoAdvancedfilter.Name = "cmdGoAdvancedfilter"
        Me.cmdGoAdvancedfilter.Size = New System.Drawing.Size(32, 23)
        Me.cmdGoAdvancedfilter.TabIndex = 10
        Me.cmdGoAdvancedfilter.UseVisualStyleBackColor = True
        '
        'lblAdvancedFilterName
        '
        Me.lblAdvancedFilterName.AutoSize = True
        Me.lblAdvancedFilterName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblAdvancedFilterName.Location = New System.Drawing.Point(15, 39)
        Me.lblAdvancedFilterName.Name = "lblAdvancedFilterName"
        Me.lblAdvancedFilterName.Size = New System.Drawing.Size(89, 16)
        Me.lblAdvancedFilterName.TabIndex = 17
        Me.lblAdvancedFilterName.Text = "Advanced Filters:"
        Me.lblAdvancedFilterName.UseCompatibleTextRendering = True
        '
        'lblQuickfilter
        '
        Me.lblQuickfilter.AutoSize = True
        Me.lblQuickfilter.Location = New System.Drawing.Point(39, 11)
        Me.lblQuickfilter.Name = "lblQuickfilter"
        Me.lblQuickfilter.Size = New System.Drawing.Size(63, 13)
        Me.lblQuickfilter.TabIndex = 8
        Me.lblQuickfilter.Text = "Quick Filter:"
        '
        'cmbSelectedField
        '
        Me.cmbSelectedField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSelectedField.FormattingEnabled = True
        Me.cmbSelectedField.Location = New System.Drawing.Point(108, 8)
        Me.cmbSelectedField.Name = "cmbSelectedField"
        Me.cmbSelectedField.Size = New System.Drawing.Size(168, 21)
        Me.cmbSelectedField.TabIndex = 4
        '
        'cmbSelectedOperators
        '
        Me.cmbSelectedOperators.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSelectedOperators.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmbSelectedOperators.FormattingEnabled = True
        Me.cmbSelectedOperators.Location = New System.Drawing.Point(282, 8)
        Me.cmbSelectedOperators.Name = "cmbSelectedOperators"
        Me.cmbSelectedOperators.Size = New System.Drawing.Size(118, 21)
        Me.cmbSelectedOperators.TabIndex = 5
        '
        'cmdEditFilter
        '
        Me.cmdEditFilter.ImageKey = "Edit filter.ico"
        Me.cmdEditFilter.ImageList = Me.imgWebSiteStd
        Me.cmdEditFilter.Location = New System.Drawing.Point(392, 35)
        Me.cmdEditFilter.Name = "cmdEditFilter"
        Me.cmdEditFilter.Size = New System.Drawing.Size(32, 23)
        Me.cmdEditFilter.TabIndex = 12
        Me.cmdEditFilter.UseVisualStyleBackColor = True
        '
        'cmdCreateNewFilter
        '
        Me.cmdCreateNewFilter.ImageKey = "Filter.ico"
        Me.cmdCreateNewFilter.ImageList = Me.imgWebSiteStd
        Me.cmdCreateNewFilter.Location = New System.Drawing.Point(354, 35)
        Me.cmdCreateNewFilter.Name = "cmdCreateNewFilter"
        Me.cmdCreateNewFilter.Size = New System.Drawing.Size(32, 23)
        Me.cmdCreateNewFilter.TabIndex = 11
        Me.cmdCreateNewFilter.UseVisualStyleBackColor = True
        '
        'cmdGo
        '
        Me.cmdGo.ImageKey = "Go.ico"
        Me.cmdGo.ImageList = Me.imgWebSiteStd
        Me.cmdGo.Location = New System.Drawing.Point(580, 6)
        Me.cmdGo.Name = "cmdGo"
        Me.cmdGo.Size = New System.Drawing.Size(34, 23)
        Me.cmdGo.TabIndex = 7
        Me.cmdGo.UseVisualStyleBackColor = True
        '
        'cmdClear
        '
        Me.cmdClear.ImageKey = "ClearAll.ico"
        Me.cmdClear.ImageList = Me.imgWebSiteStd
        Me.cmdClear.Location = New System.Drawing.Point(620, 6)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(34, 23)
        Me.cmdClear.TabIndex = 8
        Me.cmdClear.UseVisualStyleBackColor = True
        '
        'NoDataPanel
        '
        Me.NoDataPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.NoDataPanel.Controls.Add(Me.ListView1)
        Me.NoDataPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.NoDataPanel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NoDataPanel.Location = New System.Drawing.Point(0, 279)
        Me.NoDataPanel.Name = "NoDataPanel"
        Me.NoDataPanel.Size = New System.Drawing.Size(760, 75)
        Me.NoDataPanel.TabIndex = 11
        Me.NoDataPanel.Visible = False
        '
        'ListView1
        '
        Me.ListView1.BorderStyle = System.Windows.Forms.BorderStyle.None
        ListViewGroup1.Header = "Server(s)"
        ListViewGroup1.Name = "Server(s)"
        Me.ListView1.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {ListViewGroup1})
        ListViewItem1.Group = ListViewGroup1
        Me.ListView1.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1})
        Me.ListView1.LargeImageList = Me.imgWebSiteStd
        Me.ListView1.Location = New System.Drawing.Point(78, 24)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Scrollable = False
        Me.ListView1.Size = New System.Drawing.Size(163, 17)
        Me.ListView1.SmallImageList = Me.imgWebSiteStd
        Me.ListView1.TabIndex = 3
        Me.ListView1.UseCompatibleStateImageBehavior = False
        '
        'bottomTab
        '
        Me.bottomTab.Dock = System.Windows.Forms.DockStyle.Top
        Me.bottomTab.Location = New System.Drawing.Point(0, 25)
        Me.bottomTab.Name = "bottomTab"
        Me.bottomTab.SelectedIndex = 0
        Me.bottomTab.Size = New System.Drawing.Size(760, 24)
        Me.bottomTab.TabIndex = 3
        '
        'TopTab
        '
        Me.TopTab.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopTab.ImageList = Me.imgWebSiteStd
        Me.TopTab.Location = New System.Drawing.Point(0, 0)
        Me.TopTab.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.TopTab.Name = "TopTab"
        Me.TopTab.SelectedIndex = 0
        Me.TopTab.Size = New System.Drawing.Size(760, 25)
        Me.TopTab.TabIndex = 2
        '
        'ctMenu
        '
        Me.ctMenu.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ctMenu.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.ctMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuFilter, Me.menuCustomize, Me.ToolStripSeparator1, Me.menuExport, Me.menuPrintPreview, Me.menuSeprator, Me.menuRefresh})
        Me.ctMenu.Name = "ContextMenuStrip1"
        Me.ctMenu.Size = New System.Drawing.Size(144, 126)
        '
        'menuFilter
        '
        Me.menuFilter.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.menuFilter.Name = "menuFilter"
        Me.menuFilter.Size = New System.Drawing.Size(143, 22)
        Me.menuFilter.Text = "Filter"
        Me.menuFilter.ToolTipText = "Refresh"
        Me.menuFilter.Visible = False
        '
        'menuCustomize
        '
        Me.menuCustomize.Name = "menuCustomize"
        Me.menuCustomize.Size = New System.Drawing.Size(143, 22)
        Me.menuCustomize.Text = "Customize"
        Me.menuCustomize.Visible = False
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(140, 6)
        Me.ToolStripSeparator1.Visible = False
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
        'tltReports
        '
        Me.tltReports.IsBalloon = True
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(170, 22)
        Me.ToolStripMenuItem1.Text = "Favorite Web Sites"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(170, 22)
        Me.ToolStripMenuItem2.Text = "View Web Sites"
        '
        'mnuFavorites
        '
        Me.mnuFavorites.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.mnuFavorites.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.mnuFavorites.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolEdit, Me.toolDelete, Me.ToolStripSeparator8, Me.toolView})
        Me.mnuFavorites.Name = "ContextMenuStrip1"
        Me.mnuFavorites.Size = New System.Drawing.Size(117, 76)
        '
        'toolEdit
        '
        Me.toolEdit.Name = "toolEdit"
        Me.toolEdit.Size = New System.Drawing.Size(116, 22)
        Me.toolEdit.Text = "Edit"
        '
        'toolDelete
        '
        Me.toolDelete.Name = "toolDelete"
        Me.toolDelete.Size = New System.Drawing.Size(116, 22)
        Me.toolDelete.Text = "Delete"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(113, 6)
        '
        'toolView
        '
        Me.toolView.Name = "toolView"
        Me.toolView.Size = New System.Drawing.Size(116, 22)
        Me.toolView.Text = "View All"
        '
        'WebSites
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(927, 379)
        Me.Controls.Add(Me.spltControlContainer)
        Me.Controls.Add(Me.WebSiteToolbar)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "WebSites"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "WebSites"
        Me.WebSiteToolbar.ResumeLayout(False)
        Me.WebSiteToolbar.PerformLayout()
        Me.spltControlContainer.Panel1.ResumeLayout(False)
        Me.spltControlContainer.Panel1.PerformLayout()
        Me.spltControlContainer.Panel2.ResumeLayout(False)
        Me.spltControlContainer.ResumeLayout(False)
        CType(Me.DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.pnlFilterOptions.ResumeLayout(False)
        Me.pnlFilterOptions.PerformLayout()
        Me.NoDataPanel.ResumeLayout(False)
        Me.ctMenu.ResumeLayout(False)
        Me.mnuFavorites.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents WebSiteToolbar As System.Windows.Forms.ToolStrip
    Friend WithEvents RefreshIcon As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExportIcon As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Printeroptions As System.Windows.Forms.ToolStripButton
    Private WithEvents components As System.ComponentModel.IContainer
    Friend WithEvents spltControlContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents tvwFavorites As System.Windows.Forms.TreeView
    Friend WithEvents cmdHideFavoriteGroups As System.Windows.Forms.Button
    Friend WithEvents websiteTree As System.Windows.Forms.TreeView
    Friend WithEvents imgWebSiteStd As System.Windows.Forms.ImageList
    Friend WithEvents cmdHideServer As System.Windows.Forms.Button
    Friend WithEvents DataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents pnlFilterOptions As System.Windows.Forms.Panel
    Friend WithEvents txtEnteredValue As System.Windows.Forms.TextBox
    Friend WithEvents cboAdvancedFilters As System.Windows.Forms.ComboBox
    Friend WithEvents cmdDeleteFilter As System.Windows.Forms.Button
    Friend WithEvents cmdGoAdvancedfilter As System.Windows.Forms.Button
    Friend WithEvents lblAdvancedFilterName As System.Windows.Forms.Label
    Friend WithEvents lblQuickfilter As System.Windows.Forms.Label
    Private WithEvents cmbSelectedField As System.Windows.Forms.ComboBox
    Private WithEvents cmbSelectedOperators As System.Windows.Forms.ComboBox
    Friend WithEvents cmdEditFilter As System.Windows.Forms.Button
    Friend WithEvents cmdCreateNewFilter As System.Windows.Forms.Button
    Friend WithEvents cmdGo As System.Windows.Forms.Button
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents NoDataPanel As System.Windows.Forms.Panel
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents bottomTab As System.Windows.Forms.TabControl
    Friend WithEvents TopTab As System.Windows.Forms.TabControl
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Printer As System.Windows.Forms.ToolStripButton
    Friend WithEvents Refreshes As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Export As System.Windows.Forms.ToolStripButton
    Friend WithEvents ctMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents menuFilter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuCustomize As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menuExport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuPrintPreview As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuSeprator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menuRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tltReports As System.Windows.Forms.ToolTip
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFilterStatus As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolFavorites As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFavorites As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents toolEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolView As System.Windows.Forms.ToolStripMenuItem
End Class

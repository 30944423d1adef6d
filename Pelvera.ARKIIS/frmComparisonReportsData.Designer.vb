Partial Class frmComparisonReportsData
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmComparisonReportsData))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.toolComparisonReports = New System.Windows.Forms.ToolStrip
        Me.tbrRefresh = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.toolExport = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.toolPrintpreview = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.toolDisplay = New System.Windows.Forms.ToolStripLabel
        Me.splitComparisonReports = New System.Windows.Forms.SplitContainer
        Me.tvwComparison = New System.Windows.Forms.TreeView
        Me.imgComparisonReport = New System.Windows.Forms.ImageList(Me.components)
        Me.reportStatus = New System.Windows.Forms.StatusStrip
        Me.showorHide = New System.Windows.Forms.ToolStripStatusLabel
        Me.chkListboxforVirDir = New System.Windows.Forms.CheckedListBox
        Me.chkListboxforwebsite = New System.Windows.Forms.CheckedListBox
        Me.comparisonGridviewer = New System.Windows.Forms.DataGridView
        Me.lblComparetext = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.grpFavorites = New System.Windows.Forms.GroupBox
        Me.toolComboPrimarykey = New System.Windows.Forms.ComboBox
        Me.toolTextPrimaryKey = New System.Windows.Forms.Label
        Me.lblReportName = New System.Windows.Forms.Label
        Me.cmdVirDirGo = New System.Windows.Forms.Button
        Me.lblReporheader = New System.Windows.Forms.Label
        Me.cmdImageVirDirButton = New System.Windows.Forms.Button
        Me.txtCompareVirDir = New System.Windows.Forms.TextBox
        Me.lblCompareservervalue = New System.Windows.Forms.TextBox
        Me.lblBaselineHeaderText = New System.Windows.Forms.TextBox
        Me.lblCompareServer = New System.Windows.Forms.Label
        Me.cmdGo = New System.Windows.Forms.Button
        Me.cmdImageButton = New System.Windows.Forms.Button
        Me.txtCompareWebSites = New System.Windows.Forms.TextBox
        Me.lblCompareHeader = New System.Windows.Forms.Label
        Me.lblBaselineHeader = New System.Windows.Forms.Label
        Me.lblBaselineText = New System.Windows.Forms.Label
        Me.ctMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.menuExport = New System.Windows.Forms.ToolStripMenuItem
        Me.menuPrintPreview = New System.Windows.Forms.ToolStripMenuItem
        Me.menuSeprator = New System.Windows.Forms.ToolStripSeparator
        Me.menuRefresh = New System.Windows.Forms.ToolStripMenuItem
        Dim toolDisplayred As System.Windows.Forms.ToolStripLabel = New System.Windows.Forms.ToolStripLabel
        Me.toolComparisonReports.SuspendLayout()
        Me.splitComparisonReports.Panel1.SuspendLayout()
        Me.splitComparisonReports.Panel2.SuspendLayout()
        Me.splitComparisonReports.SuspendLayout()
        Me.reportStatus.SuspendLayout()
        CType(Me.comparisonGridviewer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.grpFavorites.SuspendLayout()
        Me.ctMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'toolDisplayred
        '
        toolDisplayred.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        toolDisplayred.ForeColor = System.Drawing.Color.OrangeRed
        toolDisplayred.Name = "toolDisplayred"
        toolDisplayred.Size = New System.Drawing.Size(34, 22)
        toolDisplayred.Text = "'RED'"
        toolDisplayred.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'toolComparisonReports
        '
        Me.toolComparisonReports.BackgroundImage = CType(resources.GetObject("toolComparisonReports.BackgroundImage"), System.Drawing.Image)
        Me.toolComparisonReports.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolComparisonReports.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbrRefresh, Me.ToolStripSeparator3, Me.toolExport, Me.ToolStripSeparator1, Me.toolPrintpreview, Me.ToolStripSeparator2, Me.toolDisplay, toolDisplayred})
        Me.toolComparisonReports.Location = New System.Drawing.Point(0, 0)
        Me.toolComparisonReports.Name = "toolComparisonReports"
        Me.toolComparisonReports.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.toolComparisonReports.Size = New System.Drawing.Size(929, 25)
        Me.toolComparisonReports.TabIndex = 0
        Me.toolComparisonReports.Text = "ToolStrip1"
        '
        'tbrRefresh
        '
        Me.tbrRefresh.Image = CType(resources.GetObject("tbrRefresh.Image"), System.Drawing.Image)
        Me.tbrRefresh.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbrRefresh.Name = "tbrRefresh"
        Me.tbrRefresh.Size = New System.Drawing.Size(66, 22)
        Me.tbrRefresh.Text = "Refresh"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'toolExport
        '
        Me.toolExport.Image = CType(resources.GetObject("toolExport.Image"), System.Drawing.Image)
        Me.toolExport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolExport.Name = "toolExport"
        Me.toolExport.Size = New System.Drawing.Size(60, 22)
        Me.toolExport.Text = "Export"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'toolPrintpreview
        '
        Me.toolPrintpreview.Image = CType(resources.GetObject("toolPrintpreview.Image"), System.Drawing.Image)
        Me.toolPrintpreview.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolPrintpreview.Name = "toolPrintpreview"
        Me.toolPrintpreview.Size = New System.Drawing.Size(129, 22)
        Me.toolPrintpreview.Text = "Print Preview/Print "
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.AutoSize = False
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'toolDisplay
        '
        Me.toolDisplay.ForeColor = System.Drawing.SystemColors.ControlText
        Me.toolDisplay.Name = "toolDisplay"
        Me.toolDisplay.Size = New System.Drawing.Size(273, 22)
        Me.toolDisplay.Text = "                                     * Differences are displayed in "
        '
        'splitComparisonReports
        '
        Me.splitComparisonReports.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitComparisonReports.Location = New System.Drawing.Point(0, 25)
        Me.splitComparisonReports.Name = "splitComparisonReports"
        '
        'splitComparisonReports.Panel1
        '
        Me.splitComparisonReports.Panel1.Controls.Add(Me.tvwComparison)
        Me.splitComparisonReports.Panel1.Controls.Add(Me.reportStatus)
        Me.splitComparisonReports.Panel1MinSize = 19
        '
        'splitComparisonReports.Panel2
        '
        Me.splitComparisonReports.Panel2.Controls.Add(Me.chkListboxforVirDir)
        Me.splitComparisonReports.Panel2.Controls.Add(Me.chkListboxforwebsite)
        Me.splitComparisonReports.Panel2.Controls.Add(Me.comparisonGridviewer)
        Me.splitComparisonReports.Panel2.Controls.Add(Me.lblComparetext)
        Me.splitComparisonReports.Panel2.Controls.Add(Me.Panel1)
        Me.splitComparisonReports.Panel2.Controls.Add(Me.lblBaselineText)
        Me.splitComparisonReports.Size = New System.Drawing.Size(929, 398)
        Me.splitComparisonReports.SplitterDistance = 165
        Me.splitComparisonReports.TabIndex = 1
        '
        'tvwComparison
        '
        Me.tvwComparison.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tvwComparison.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwComparison.HideSelection = False
        Me.tvwComparison.HotTracking = True
        Me.tvwComparison.ImageIndex = 21
        Me.tvwComparison.ImageList = Me.imgComparisonReport
        Me.tvwComparison.Location = New System.Drawing.Point(49, 0)
        Me.tvwComparison.Name = "tvwComparison"
        Me.tvwComparison.SelectedImageIndex = 0
        Me.tvwComparison.Size = New System.Drawing.Size(116, 398)
        Me.tvwComparison.TabIndex = 0
        '
        'imgComparisonReport
        '
        Me.imgComparisonReport.ImageStream = CType(resources.GetObject("imgComparisonReport.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgComparisonReport.TransparentColor = System.Drawing.Color.Transparent
        Me.imgComparisonReport.Images.SetKeyName(0, "Server")
        Me.imgComparisonReport.Images.SetKeyName(1, "VirtualDirectory")
        Me.imgComparisonReport.Images.SetKeyName(2, "WebSite")
        Me.imgComparisonReport.Images.SetKeyName(3, "No server")
        Me.imgComparisonReport.Images.SetKeyName(4, "Virtual Directories")
        Me.imgComparisonReport.Images.SetKeyName(5, "Refresh.ico")
        Me.imgComparisonReport.Images.SetKeyName(6, "export.ico")
        Me.imgComparisonReport.Images.SetKeyName(7, "Filter.ico")
        Me.imgComparisonReport.Images.SetKeyName(8, "Edit filter.ico")
        Me.imgComparisonReport.Images.SetKeyName(9, "Del filter.ico")
        Me.imgComparisonReport.Images.SetKeyName(10, "Print Preview.ico")
        Me.imgComparisonReport.Images.SetKeyName(11, "Go.ico")
        Me.imgComparisonReport.Images.SetKeyName(12, "ClearAll.ico")
        Me.imgComparisonReport.Images.SetKeyName(13, "arkiis 60x60.gif")
        Me.imgComparisonReport.Images.SetKeyName(14, "Filter 48 h t.bmp")
        Me.imgComparisonReport.Images.SetKeyName(15, "Filter 48 h p.png")
        Me.imgComparisonReport.Images.SetKeyName(16, "Filter 48 h p.png")
        Me.imgComparisonReport.Images.SetKeyName(17, "application")
        Me.imgComparisonReport.Images.SetKeyName(18, "add.ico")
        Me.imgComparisonReport.Images.SetKeyName(19, "edit.ico")
        Me.imgComparisonReport.Images.SetKeyName(20, "Ok_small")
        Me.imgComparisonReport.Images.SetKeyName(21, "Small_Plus")
        Me.imgComparisonReport.Images.SetKeyName(22, "Small_Minus")
        Me.imgComparisonReport.Images.SetKeyName(23, "compareAll")
        Me.imgComparisonReport.Images.SetKeyName(24, "Done")
        Me.imgComparisonReport.Images.SetKeyName(25, "Small_Down.ico")
        Me.imgComparisonReport.Images.SetKeyName(26, "website report")
        Me.imgComparisonReport.Images.SetKeyName(27, "virtual directory report")
        Me.imgComparisonReport.Images.SetKeyName(28, "report")
        '
        'reportStatus
        '
        Me.reportStatus.Dock = System.Windows.Forms.DockStyle.Left
        Me.reportStatus.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.showorHide})
        Me.reportStatus.Location = New System.Drawing.Point(0, 0)
        Me.reportStatus.Name = "reportStatus"
        Me.reportStatus.Size = New System.Drawing.Size(49, 398)
        Me.reportStatus.TabIndex = 0
        Me.reportStatus.Text = "StatusStrip1"
        '
        'showorHide
        '
        Me.showorHide.Name = "showorHide"
        Me.showorHide.Size = New System.Drawing.Size(47, 15)
        Me.showorHide.Text = "Reports"
        '
        'chkListboxforVirDir
        '
        Me.chkListboxforVirDir.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.chkListboxforVirDir.CheckOnClick = True
        Me.chkListboxforVirDir.FormattingEnabled = True
        Me.chkListboxforVirDir.HorizontalScrollbar = True
        Me.chkListboxforVirDir.Location = New System.Drawing.Point(370, 82)
        Me.chkListboxforVirDir.Name = "chkListboxforVirDir"
        Me.chkListboxforVirDir.ScrollAlwaysVisible = True
        Me.chkListboxforVirDir.Size = New System.Drawing.Size(231, 122)
        Me.chkListboxforVirDir.TabIndex = 14
        Me.chkListboxforVirDir.ThreeDCheckBoxes = True
        '
        'chkListboxforwebsite
        '
        Me.chkListboxforwebsite.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.chkListboxforwebsite.CheckOnClick = True
        Me.chkListboxforwebsite.FormattingEnabled = True
        Me.chkListboxforwebsite.HorizontalScrollbar = True
        Me.chkListboxforwebsite.Location = New System.Drawing.Point(135, 82)
        Me.chkListboxforwebsite.Name = "chkListboxforwebsite"
        Me.chkListboxforwebsite.ScrollAlwaysVisible = True
        Me.chkListboxforwebsite.Size = New System.Drawing.Size(231, 122)
        Me.chkListboxforwebsite.TabIndex = 11
        Me.chkListboxforwebsite.ThreeDCheckBoxes = True
        '
        'comparisonGridviewer
        '
        Me.comparisonGridviewer.AllowUserToAddRows = False
        Me.comparisonGridviewer.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.comparisonGridviewer.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.comparisonGridviewer.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.WhiteSmoke
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.comparisonGridviewer.DefaultCellStyle = DataGridViewCellStyle2
        Me.comparisonGridviewer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.comparisonGridviewer.GridColor = System.Drawing.SystemColors.Control
        Me.comparisonGridviewer.Location = New System.Drawing.Point(0, 134)
        Me.comparisonGridviewer.MultiSelect = False
        Me.comparisonGridviewer.Name = "comparisonGridviewer"
        Me.comparisonGridviewer.ReadOnly = True
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.comparisonGridviewer.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.comparisonGridviewer.RowHeadersVisible = False
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.comparisonGridviewer.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.comparisonGridviewer.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.comparisonGridviewer.RowTemplate.Height = 18
        Me.comparisonGridviewer.Size = New System.Drawing.Size(760, 264)
        Me.comparisonGridviewer.TabIndex = 13
        Me.comparisonGridviewer.TabStop = False
        '
        'lblComparetext
        '
        Me.lblComparetext.AutoSize = True
        Me.lblComparetext.Location = New System.Drawing.Point(647, 469)
        Me.lblComparetext.Name = "lblComparetext"
        Me.lblComparetext.Size = New System.Drawing.Size(96, 13)
        Me.lblComparetext.TabIndex = 5
        Me.lblComparetext.Text = "Compare Web Site"
        Me.lblComparetext.Visible = False
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.grpFavorites)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(760, 134)
        Me.Panel1.TabIndex = 0
        '
        'grpFavorites
        '
        Me.grpFavorites.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpFavorites.Controls.Add(Me.toolComboPrimarykey)
        Me.grpFavorites.Controls.Add(Me.toolTextPrimaryKey)
        Me.grpFavorites.Controls.Add(Me.lblReportName)
        Me.grpFavorites.Controls.Add(Me.cmdVirDirGo)
        Me.grpFavorites.Controls.Add(Me.lblReporheader)
        Me.grpFavorites.Controls.Add(Me.cmdImageVirDirButton)
        Me.grpFavorites.Controls.Add(Me.txtCompareVirDir)
        Me.grpFavorites.Controls.Add(Me.lblCompareservervalue)
        Me.grpFavorites.Controls.Add(Me.lblBaselineHeaderText)
        Me.grpFavorites.Controls.Add(Me.lblCompareServer)
        Me.grpFavorites.Controls.Add(Me.cmdGo)
        Me.grpFavorites.Controls.Add(Me.cmdImageButton)
        Me.grpFavorites.Controls.Add(Me.txtCompareWebSites)
        Me.grpFavorites.Controls.Add(Me.lblCompareHeader)
        Me.grpFavorites.Controls.Add(Me.lblBaselineHeader)
        Me.grpFavorites.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.grpFavorites.Location = New System.Drawing.Point(2, -3)
        Me.grpFavorites.Name = "grpFavorites"
        Me.grpFavorites.Size = New System.Drawing.Size(758, 127)
        Me.grpFavorites.TabIndex = 5
        Me.grpFavorites.TabStop = False
        Me.grpFavorites.UseCompatibleTextRendering = True
        '
        'toolComboPrimarykey
        '
        Me.toolComboPrimarykey.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.toolComboPrimarykey.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.toolComboPrimarykey.FormattingEnabled = True
        Me.toolComboPrimarykey.IntegralHeight = False
        Me.toolComboPrimarykey.Location = New System.Drawing.Point(77, 98)
        Me.toolComboPrimarykey.Name = "toolComboPrimarykey"
        Me.toolComboPrimarykey.Size = New System.Drawing.Size(165, 21)
        Me.toolComboPrimarykey.TabIndex = 24
        '
        'toolTextPrimaryKey
        '
        Me.toolTextPrimaryKey.AutoSize = True
        Me.toolTextPrimaryKey.Enabled = False
        Me.toolTextPrimaryKey.Location = New System.Drawing.Point(12, 101)
        Me.toolTextPrimaryKey.Name = "toolTextPrimaryKey"
        Me.toolTextPrimaryKey.Size = New System.Drawing.Size(51, 13)
        Me.toolTextPrimaryKey.TabIndex = 25
        Me.toolTextPrimaryKey.Text = "Show by:"
        '
        'lblReportName
        '
        Me.lblReportName.AutoSize = True
        Me.lblReportName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReportName.Location = New System.Drawing.Point(86, 20)
        Me.lblReportName.Name = "lblReportName"
        Me.lblReportName.Size = New System.Drawing.Size(111, 13)
        Me.lblReportName.TabIndex = 22
        Me.lblReportName.Text = "Web Sites Reports"
        '
        'cmdVirDirGo
        '
        Me.cmdVirDirGo.BackColor = System.Drawing.SystemColors.Control
        Me.cmdVirDirGo.ImageKey = "Go.ico"
        Me.cmdVirDirGo.ImageList = Me.imgComparisonReport
        Me.cmdVirDirGo.Location = New System.Drawing.Point(600, 65)
        Me.cmdVirDirGo.Name = "cmdVirDirGo"
        Me.cmdVirDirGo.Size = New System.Drawing.Size(23, 22)
        Me.cmdVirDirGo.TabIndex = 9
        Me.cmdVirDirGo.UseVisualStyleBackColor = False
        '
        'lblReporheader
        '
        Me.lblReporheader.AutoSize = True
        Me.lblReporheader.Location = New System.Drawing.Point(12, 20)
        Me.lblReporheader.Name = "lblReporheader"
        Me.lblReporheader.Size = New System.Drawing.Size(76, 13)
        Me.lblReporheader.TabIndex = 21
        Me.lblReporheader.Text = "Report Name: "
        '
        'cmdImageVirDirButton
        '
        Me.cmdImageVirDirButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdImageVirDirButton.ImageKey = "Small_Down.ico"
        Me.cmdImageVirDirButton.ImageList = Me.imgComparisonReport
        Me.cmdImageVirDirButton.Location = New System.Drawing.Point(578, 67)
        Me.cmdImageVirDirButton.Name = "cmdImageVirDirButton"
        Me.cmdImageVirDirButton.Size = New System.Drawing.Size(20, 18)
        Me.cmdImageVirDirButton.TabIndex = 20
        Me.cmdImageVirDirButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdImageVirDirButton.UseVisualStyleBackColor = False
        '
        'txtCompareVirDir
        '
        Me.txtCompareVirDir.BackColor = System.Drawing.SystemColors.HighlightText
        Me.txtCompareVirDir.Location = New System.Drawing.Point(367, 67)
        Me.txtCompareVirDir.Multiline = True
        Me.txtCompareVirDir.Name = "txtCompareVirDir"
        Me.txtCompareVirDir.ReadOnly = True
        Me.txtCompareVirDir.Size = New System.Drawing.Size(231, 19)
        Me.txtCompareVirDir.TabIndex = 8
        '
        'lblCompareservervalue
        '
        Me.lblCompareservervalue.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblCompareservervalue.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte), True)
        Me.lblCompareservervalue.Location = New System.Drawing.Point(459, 44)
        Me.lblCompareservervalue.Multiline = True
        Me.lblCompareservervalue.Name = "lblCompareservervalue"
        Me.lblCompareservervalue.ReadOnly = True
        Me.lblCompareservervalue.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.lblCompareservervalue.Size = New System.Drawing.Size(161, 18)
        Me.lblCompareservervalue.TabIndex = 4
        Me.lblCompareservervalue.Text = "server"
        '
        'lblBaselineHeaderText
        '
        Me.lblBaselineHeaderText.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblBaselineHeaderText.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte), True)
        Me.lblBaselineHeaderText.Location = New System.Drawing.Point(108, 43)
        Me.lblBaselineHeaderText.Multiline = True
        Me.lblBaselineHeaderText.Name = "lblBaselineHeaderText"
        Me.lblBaselineHeaderText.ReadOnly = True
        Me.lblBaselineHeaderText.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.lblBaselineHeaderText.Size = New System.Drawing.Size(249, 18)
        Me.lblBaselineHeaderText.TabIndex = 2
        Me.lblBaselineHeaderText.Text = "web site name"
        '
        'lblCompareServer
        '
        Me.lblCompareServer.AutoSize = True
        Me.lblCompareServer.Location = New System.Drawing.Point(364, 43)
        Me.lblCompareServer.Name = "lblCompareServer"
        Me.lblCompareServer.Size = New System.Drawing.Size(86, 13)
        Me.lblCompareServer.TabIndex = 3
        Me.lblCompareServer.Text = "Compare Server:"
        '
        'cmdGo
        '
        Me.cmdGo.BackColor = System.Drawing.SystemColors.Control
        Me.cmdGo.ImageKey = "Go.ico"
        Me.cmdGo.ImageList = Me.imgComparisonReport
        Me.cmdGo.Location = New System.Drawing.Point(366, 66)
        Me.cmdGo.Name = "cmdGo"
        Me.cmdGo.Size = New System.Drawing.Size(23, 21)
        Me.cmdGo.TabIndex = 7
        Me.cmdGo.UseVisualStyleBackColor = False
        '
        'cmdImageButton
        '
        Me.cmdImageButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdImageButton.ImageKey = "Small_Down.ico"
        Me.cmdImageButton.ImageList = Me.imgComparisonReport
        Me.cmdImageButton.Location = New System.Drawing.Point(343, 67)
        Me.cmdImageButton.Name = "cmdImageButton"
        Me.cmdImageButton.Size = New System.Drawing.Size(20, 18)
        Me.cmdImageButton.TabIndex = 9
        Me.cmdImageButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdImageButton.UseVisualStyleBackColor = False
        '
        'txtCompareWebSites
        '
        Me.txtCompareWebSites.BackColor = System.Drawing.SystemColors.HighlightText
        Me.txtCompareWebSites.Location = New System.Drawing.Point(133, 67)
        Me.txtCompareWebSites.Multiline = True
        Me.txtCompareWebSites.Name = "txtCompareWebSites"
        Me.txtCompareWebSites.ReadOnly = True
        Me.txtCompareWebSites.Size = New System.Drawing.Size(231, 19)
        Me.txtCompareWebSites.TabIndex = 6
        '
        'lblCompareHeader
        '
        Me.lblCompareHeader.AutoSize = True
        Me.lblCompareHeader.Location = New System.Drawing.Point(12, 68)
        Me.lblCompareHeader.Name = "lblCompareHeader"
        Me.lblCompareHeader.Size = New System.Drawing.Size(119, 26)
        Me.lblCompareHeader.TabIndex = 5
        Me.lblCompareHeader.Text = "Compare Web Site(s)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "and Virtual Directorie(s):"
        '
        'lblBaselineHeader
        '
        Me.lblBaselineHeader.AutoSize = True
        Me.lblBaselineHeader.Location = New System.Drawing.Point(12, 42)
        Me.lblBaselineHeader.Name = "lblBaselineHeader"
        Me.lblBaselineHeader.Size = New System.Drawing.Size(97, 13)
        Me.lblBaselineHeader.TabIndex = 1
        Me.lblBaselineHeader.Text = "Baseline Web Site:"
        '
        'lblBaselineText
        '
        Me.lblBaselineText.AutoSize = True
        Me.lblBaselineText.Location = New System.Drawing.Point(165, 254)
        Me.lblBaselineText.Name = "lblBaselineText"
        Me.lblBaselineText.Size = New System.Drawing.Size(94, 13)
        Me.lblBaselineText.TabIndex = 4
        Me.lblBaselineText.Text = "Baseline Web Site"
        Me.lblBaselineText.Visible = False
        '
        'ctMenu
        '
        Me.ctMenu.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ctMenu.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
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
        'frmComparisonReportsData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        ' Not AutoSize: Mono's Form.OnLayout stops before laying out the children of an AutoSize
        ' form whose size already holds them, so its docked parts would keep their design places
        ' when the window is resized or maximised. A sizable window has nothing to grow to anyway.
        Me.AutoSize = False
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(929, 423)
        Me.Controls.Add(Me.splitComparisonReports)
        Me.Controls.Add(Me.toolComparisonReports)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmComparisonReportsData"
        Me.ShowInTaskbar = False
        Me.toolComparisonReports.ResumeLayout(False)
        Me.toolComparisonReports.PerformLayout()
        Me.splitComparisonReports.Panel1.ResumeLayout(False)
        Me.splitComparisonReports.Panel1.PerformLayout()
        Me.splitComparisonReports.Panel2.ResumeLayout(False)
        Me.splitComparisonReports.Panel2.PerformLayout()
        Me.splitComparisonReports.ResumeLayout(False)
        Me.reportStatus.ResumeLayout(False)
        Me.reportStatus.PerformLayout()
        CType(Me.comparisonGridviewer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.grpFavorites.ResumeLayout(False)
        Me.grpFavorites.PerformLayout()
        Me.ctMenu.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class

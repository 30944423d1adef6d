Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.StatusStrip = New System.Windows.Forms.StatusStrip
        Me.ToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.FilterStatusLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.CustomizeStatusLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.FileMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.WebSitesReportsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.WebSitesSettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DotNetSettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ApplicationPoolToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.BuiltinReportsmenuitem = New System.Windows.Forms.ToolStripMenuItem
        Me.CutomReportsmenuitem = New System.Windows.Forms.ToolStripMenuItem
        Me.ComparisonReportsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripAddServer = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.FilterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CusToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ExportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PreviewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ShowToolbarToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ShowTreeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ShowActionPaneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.ContentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ReadMeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuStrip = New System.Windows.Forms.MenuStrip
        Me.Window = New System.Windows.Forms.ToolStripMenuItem
        Me.TileHorizontal = New System.Windows.Forms.ToolStripMenuItem
        Me.TileVertical = New System.Windows.Forms.ToolStripMenuItem
        Me.Cascade = New System.Windows.Forms.ToolStripMenuItem
        Me.imgBuiltinReports = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolStripDropDownButton1 = New System.Windows.Forms.ToolStripDropDownButton
        Me.WebSitesReportsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.WebSitesSettingsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.DotNetSettingsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ApplicationPoolsReportsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.BuiltInReportsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CustomReportstoolStripMenuitem = New System.Windows.Forms.ToolStripMenuItem
        Me.ComparisonReportsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.BuiltinReports = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.Customize = New System.Windows.Forms.ToolStripButton
        Me.Export = New System.Windows.Forms.ToolStripButton
        Me.Preview = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.Help = New System.Windows.Forms.ToolStripButton
        Me.Toolbar = New System.Windows.Forms.ToolStrip
        Me.CustomReports = New System.Windows.Forms.ToolStripButton
        Me.comparisonReports = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.PowerExport = New System.Windows.Forms.ToolStripDropDownButton
        Me.WebSiteSettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuApplicationsReports = New System.Windows.Forms.ToolStripMenuItem
        Me.VirtualDirectoriesReports = New System.Windows.Forms.ToolStripMenuItem
        Me.ApplicationPoolReportsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.BuiltinReportsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.CustomReportsmnuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator
        Me.mnutaskManager = New System.Windows.Forms.ToolStripMenuItem
        Me.pnlReportsbyGroup = New System.Windows.Forms.Panel
        Me.tvwReportsbyGroup = New System.Windows.Forms.TreeView
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.cmdOpen = New System.Windows.Forms.Button
        Me.toolReportsbyGroup = New System.Windows.Forms.ToolStrip
        Me.lblReports = New System.Windows.Forms.ToolStripLabel
        Me.cmbGroup = New System.Windows.Forms.ToolStripComboBox
        Me.tvrHide = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator
        Me.tvrCancel = New System.Windows.Forms.ToolStripButton
        Me.StatusStrip.SuspendLayout()
        Me.MenuStrip.SuspendLayout()
        Me.Toolbar.SuspendLayout()
        Me.pnlReportsbyGroup.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.toolReportsbyGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel, Me.FilterStatusLabel, Me.CustomizeStatusLabel})
        Me.StatusStrip.Location = New System.Drawing.Point(0, 438)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.Size = New System.Drawing.Size(810, 22)
        Me.StatusStrip.TabIndex = 7
        Me.StatusStrip.Text = "StatusStrip"
        '
        'ToolStripStatusLabel
        '
        Me.ToolStripStatusLabel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.None
        Me.ToolStripStatusLabel.Name = "ToolStripStatusLabel"
        Me.ToolStripStatusLabel.Size = New System.Drawing.Size(0, 17)
        Me.ToolStripStatusLabel.Text = "Filter"
        '
        'FilterStatusLabel
        '
        Me.FilterStatusLabel.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.FilterStatusLabel.BorderStyle = System.Windows.Forms.Border3DStyle.RaisedOuter
        Me.FilterStatusLabel.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FilterStatusLabel.Image = CType(resources.GetObject("FilterStatusLabel.Image"), System.Drawing.Image)
        Me.FilterStatusLabel.Name = "FilterStatusLabel"
        Me.FilterStatusLabel.Size = New System.Drawing.Size(70, 20)
        Me.FilterStatusLabel.Text = "Filtered"
        Me.FilterStatusLabel.Visible = False
        '
        'CustomizeStatusLabel
        '
        Me.CustomizeStatusLabel.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.CustomizeStatusLabel.BorderStyle = System.Windows.Forms.Border3DStyle.RaisedOuter
        Me.CustomizeStatusLabel.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CustomizeStatusLabel.Image = CType(resources.GetObject("CustomizeStatusLabel.Image"), System.Drawing.Image)
        Me.CustomizeStatusLabel.Name = "CustomizeStatusLabel"
        Me.CustomizeStatusLabel.Size = New System.Drawing.Size(92, 20)
        Me.CustomizeStatusLabel.Text = "Customized"
        Me.CustomizeStatusLabel.Visible = False
        '
        'FileMenu
        '
        Me.FileMenu.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.FileMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.WebSitesReportsToolStripMenuItem, Me.ApplicationPoolToolStripMenuItem, Me.BuiltinReportsmenuitem, Me.CutomReportsmenuitem, Me.ComparisonReportsToolStripMenuItem1, Me.ToolStripSeparator3, Me.ExitToolStripMenuItem})
        Me.FileMenu.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FileMenu.ImageTransparentColor = System.Drawing.SystemColors.Control
        Me.FileMenu.Name = "FileMenu"
        Me.FileMenu.Padding = New System.Windows.Forms.Padding(0)
        Me.FileMenu.Size = New System.Drawing.Size(44, 20)
        Me.FileMenu.Text = "&Report"
        Me.FileMenu.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'WebSitesReportsToolStripMenuItem
        '
        Me.WebSitesReportsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.WebSitesSettingsToolStripMenuItem, Me.DotNetSettingsToolStripMenuItem})
        Me.WebSitesReportsToolStripMenuItem.Image = CType(resources.GetObject("WebSitesReportsToolStripMenuItem.Image"), System.Drawing.Image)
        Me.WebSitesReportsToolStripMenuItem.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.WebSitesReportsToolStripMenuItem.Name = "WebSitesReportsToolStripMenuItem"
        Me.WebSitesReportsToolStripMenuItem.Size = New System.Drawing.Size(247, 22)
        Me.WebSitesReportsToolStripMenuItem.Text = "Web Sites Reports"
        Me.WebSitesReportsToolStripMenuItem.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'WebSitesSettingsToolStripMenuItem
        '
        Me.WebSitesSettingsToolStripMenuItem.Image = CType(resources.GetObject("WebSitesSettingsToolStripMenuItem.Image"), System.Drawing.Image)
        Me.WebSitesSettingsToolStripMenuItem.Name = "WebSitesSettingsToolStripMenuItem"
        Me.WebSitesSettingsToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.W), System.Windows.Forms.Keys)
        Me.WebSitesSettingsToolStripMenuItem.Size = New System.Drawing.Size(218, 22)
        Me.WebSitesSettingsToolStripMenuItem.Text = "&Web Sites Settings..."
        Me.WebSitesSettingsToolStripMenuItem.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        '
        'DotNetSettingsToolStripMenuItem
        '
        Me.DotNetSettingsToolStripMenuItem.Image = CType(resources.GetObject("DotNetSettingsToolStripMenuItem.Image"), System.Drawing.Image)
        Me.DotNetSettingsToolStripMenuItem.Name = "DotNetSettingsToolStripMenuItem"
        Me.DotNetSettingsToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.DotNetSettingsToolStripMenuItem.Size = New System.Drawing.Size(218, 22)
        Me.DotNetSettingsToolStripMenuItem.Text = "ASP.&NET Settings..."
        '
        'ApplicationPoolToolStripMenuItem
        '
        Me.ApplicationPoolToolStripMenuItem.Image = CType(resources.GetObject("ApplicationPoolToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ApplicationPoolToolStripMenuItem.Name = "ApplicationPoolToolStripMenuItem"
        Me.ApplicationPoolToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.ApplicationPoolToolStripMenuItem.Size = New System.Drawing.Size(247, 22)
        Me.ApplicationPoolToolStripMenuItem.Text = "Applicati&on Pools Reports..."
        Me.ApplicationPoolToolStripMenuItem.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BuiltinReportsmenuitem
        '
        Me.BuiltinReportsmenuitem.Image = CType(resources.GetObject("BuiltinReportsmenuitem.Image"), System.Drawing.Image)
        Me.BuiltinReportsmenuitem.Name = "BuiltinReportsmenuitem"
        Me.BuiltinReportsmenuitem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.B), System.Windows.Forms.Keys)
        Me.BuiltinReportsmenuitem.Size = New System.Drawing.Size(247, 22)
        Me.BuiltinReportsmenuitem.Text = "&Built-in Reports..."
        '
        'CutomReportsmenuitem
        '
        Me.CutomReportsmenuitem.Image = CType(resources.GetObject("CutomReportsmenuitem.Image"), System.Drawing.Image)
        Me.CutomReportsmenuitem.Name = "CutomReportsmenuitem"
        Me.CutomReportsmenuitem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.T), System.Windows.Forms.Keys)
        Me.CutomReportsmenuitem.Size = New System.Drawing.Size(247, 22)
        Me.CutomReportsmenuitem.Text = "Cus&tom Reports... "
        '
        'ComparisonReportsToolStripMenuItem1
        '
        Me.ComparisonReportsToolStripMenuItem1.Image = CType(resources.GetObject("ComparisonReportsToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.ComparisonReportsToolStripMenuItem1.Name = "ComparisonReportsToolStripMenuItem1"
        Me.ComparisonReportsToolStripMenuItem1.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.M), System.Windows.Forms.Keys)
        Me.ComparisonReportsToolStripMenuItem1.Size = New System.Drawing.Size(247, 22)
        Me.ComparisonReportsToolStripMenuItem1.Text = "Co&mparison Reports..."
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(244, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Image = CType(resources.GetObject("ExitToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.[End]), System.Windows.Forms.Keys)
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(247, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripAddServer, Me.ToolStripSeparator1, Me.FilterToolStripMenuItem, Me.CusToolStripMenuItem, Me.ToolStripSeparator2, Me.ExportToolStripMenuItem, Me.PreviewToolStripMenuItem})
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.ToolsToolStripMenuItem.Text = "&Tools"
        '
        'ToolStripAddServer
        '
        Me.ToolStripAddServer.Image = CType(resources.GetObject("ToolStripAddServer.Image"), System.Drawing.Image)
        Me.ToolStripAddServer.Name = "ToolStripAddServer"
        Me.ToolStripAddServer.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me.ToolStripAddServer.Size = New System.Drawing.Size(185, 22)
        Me.ToolStripAddServer.Text = "A&dd Server"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(182, 6)
        Me.ToolStripSeparator1.Visible = False
        '
        'FilterToolStripMenuItem
        '
        Me.FilterToolStripMenuItem.Image = CType(resources.GetObject("FilterToolStripMenuItem.Image"), System.Drawing.Image)
        Me.FilterToolStripMenuItem.Name = "FilterToolStripMenuItem"
        Me.FilterToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.FilterToolStripMenuItem.Text = "&Filter..."
        Me.FilterToolStripMenuItem.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.FilterToolStripMenuItem.Visible = False
        '
        'CusToolStripMenuItem
        '
        Me.CusToolStripMenuItem.Image = CType(resources.GetObject("CusToolStripMenuItem.Image"), System.Drawing.Image)
        Me.CusToolStripMenuItem.Name = "CusToolStripMenuItem"
        Me.CusToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.CusToolStripMenuItem.Text = "C&ustomize"
        Me.CusToolStripMenuItem.Visible = False
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(182, 6)
        '
        'ExportToolStripMenuItem
        '
        Me.ExportToolStripMenuItem.Image = CType(resources.GetObject("ExportToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ExportToolStripMenuItem.Name = "ExportToolStripMenuItem"
        Me.ExportToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.ExportToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.ExportToolStripMenuItem.Text = "Expo&rt..."
        '
        'PreviewToolStripMenuItem
        '
        Me.PreviewToolStripMenuItem.Image = CType(resources.GetObject("PreviewToolStripMenuItem.Image"), System.Drawing.Image)
        Me.PreviewToolStripMenuItem.Name = "PreviewToolStripMenuItem"
        Me.PreviewToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.I), System.Windows.Forms.Keys)
        Me.PreviewToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.PreviewToolStripMenuItem.Text = "Pr&int Preview..."
        '
        'ViewToolStripMenuItem
        '
        Me.ViewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShowToolbarToolStripMenuItem, Me.ShowTreeToolStripMenuItem, Me.ShowActionPaneToolStripMenuItem})
        Me.ViewToolStripMenuItem.Name = "ViewToolStripMenuItem"
        Me.ViewToolStripMenuItem.Size = New System.Drawing.Size(41, 20)
        Me.ViewToolStripMenuItem.Text = "View"
        '
        'ShowToolbarToolStripMenuItem
        '
        Me.ShowToolbarToolStripMenuItem.CheckOnClick = True
        Me.ShowToolbarToolStripMenuItem.Name = "ShowToolbarToolStripMenuItem"
        Me.ShowToolbarToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.ShowToolbarToolStripMenuItem.Text = "Show Toolbar"
        '
        'ShowTreeToolStripMenuItem
        '
        Me.ShowTreeToolStripMenuItem.Name = "ShowTreeToolStripMenuItem"
        Me.ShowTreeToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.ShowTreeToolStripMenuItem.Text = "Show Tree"
        '
        'ShowActionPaneToolStripMenuItem
        '
        Me.ShowActionPaneToolStripMenuItem.Name = "ShowActionPaneToolStripMenuItem"
        Me.ShowActionPaneToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
        Me.ShowActionPaneToolStripMenuItem.Text = "Show Reports Pane"
        '
        'HelpMenu
        '
        Me.HelpMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContentsToolStripMenuItem, Me.ReadMeToolStripMenuItem, Me.ToolStripSeparator4, Me.AboutToolStripMenuItem})
        Me.HelpMenu.Name = "HelpMenu"
        Me.HelpMenu.Size = New System.Drawing.Size(40, 20)
        Me.HelpMenu.Text = "&Help"
        '
        'ContentsToolStripMenuItem
        '
        Me.ContentsToolStripMenuItem.Name = "ContentsToolStripMenuItem"
        Me.ContentsToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.ContentsToolStripMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.ContentsToolStripMenuItem.Text = "&Contents..."
        '
        'ReadMeToolStripMenuItem
        '
        Me.ReadMeToolStripMenuItem.Name = "ReadMeToolStripMenuItem"
        Me.ReadMeToolStripMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.ReadMeToolStripMenuItem.Text = "&Readme..."
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(238, 6)
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.AboutToolStripMenuItem.Text = "&About Admin Report Kit for IIS 7..."
        '
        'MenuStrip
        '
        Me.MenuStrip.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MenuStrip.GripMargin = New System.Windows.Forms.Padding(0)
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileMenu, Me.ToolsToolStripMenuItem, Me.ViewToolStripMenuItem, Me.Window, Me.HelpMenu})
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.MdiWindowListItem = Me.Window
        Me.MenuStrip.Name = "MenuStrip"
        Me.MenuStrip.Padding = New System.Windows.Forms.Padding(2, 2, 0, 2)
        Me.MenuStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.MenuStrip.Size = New System.Drawing.Size(810, 24)
        Me.MenuStrip.TabIndex = 5
        Me.MenuStrip.Text = "MenuStrip"
        '
        'Window
        '
        Me.Window.CheckOnClick = True
        Me.Window.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TileHorizontal, Me.TileVertical, Me.Cascade})
        Me.Window.Name = "Window"
        Me.Window.Size = New System.Drawing.Size(57, 20)
        Me.Window.Text = "Window"
        '
        'TileHorizontal
        '
        Me.TileHorizontal.Name = "TileHorizontal"
        Me.TileHorizontal.Size = New System.Drawing.Size(149, 22)
        Me.TileHorizontal.Text = "Tile Horizontally"
        '
        'TileVertical
        '
        Me.TileVertical.Name = "TileVertical"
        Me.TileVertical.Size = New System.Drawing.Size(149, 22)
        Me.TileVertical.Text = "Tile Vertically"
        '
        'Cascade
        '
        Me.Cascade.Name = "Cascade"
        Me.Cascade.Size = New System.Drawing.Size(149, 22)
        Me.Cascade.Text = "Cascade"
        '
        'imgBuiltinReports
        '
        Me.imgBuiltinReports.ImageStream = CType(resources.GetObject("imgBuiltinReports.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgBuiltinReports.TransparentColor = System.Drawing.Color.Transparent
        Me.imgBuiltinReports.Images.SetKeyName(0, "Built-in.ico")
        Me.imgBuiltinReports.Images.SetKeyName(1, "Built.bmp")
        Me.imgBuiltinReports.Images.SetKeyName(2, "power report 32x32 4set.ico")
        Me.imgBuiltinReports.Images.SetKeyName(3, "TIME.ICO")
        Me.imgBuiltinReports.Images.SetKeyName(4, "schedule.ico")
        Me.imgBuiltinReports.Images.SetKeyName(5, "task.ico")
        Me.imgBuiltinReports.Images.SetKeyName(6, "BuilinReport.ico")
        Me.imgBuiltinReports.Images.SetKeyName(7, "Splistx - 16x16 -2.ico")
        Me.imgBuiltinReports.Images.SetKeyName(8, "Applicationsetting")
        Me.imgBuiltinReports.Images.SetKeyName(9, "FaledRequesttracing")
        Me.imgBuiltinReports.Images.SetKeyName(10, "MIME")
        Me.imgBuiltinReports.Images.SetKeyName(11, "outputcaching")
        Me.imgBuiltinReports.Images.SetKeyName(12, "ISAPI")
        Me.imgBuiltinReports.Images.SetKeyName(13, "DotnetCompilation")
        Me.imgBuiltinReports.Images.SetKeyName(14, "Authentication")
        Me.imgBuiltinReports.Images.SetKeyName(15, "Reports")
        Me.imgBuiltinReports.Images.SetKeyName(16, "Web Site Settings")
        Me.imgBuiltinReports.Images.SetKeyName(17, "ASP.NET Settings")
        Me.imgBuiltinReports.Images.SetKeyName(18, "web sites reports")
        Me.imgBuiltinReports.Images.SetKeyName(19, "server")
        Me.imgBuiltinReports.Images.SetKeyName(20, "Reportwindow")
        Me.imgBuiltinReports.Images.SetKeyName(21, "export")
        Me.imgBuiltinReports.Images.SetKeyName(22, "PrintPreview")
        Me.imgBuiltinReports.Images.SetKeyName(23, "ApplicationPool")
        Me.imgBuiltinReports.Images.SetKeyName(24, "Built-inReports")
        Me.imgBuiltinReports.Images.SetKeyName(25, "virtual directory")
        Me.imgBuiltinReports.Images.SetKeyName(26, "custom")
        '
        'ToolStripDropDownButton1
        '
        Me.ToolStripDropDownButton1.AutoSize = False
        Me.ToolStripDropDownButton1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.WebSitesReportsToolStripMenuItem1, Me.ApplicationPoolsReportsToolStripMenuItem, Me.BuiltInReportsToolStripMenuItem, Me.CustomReportstoolStripMenuitem, Me.ComparisonReportsToolStripMenuItem})
        Me.ToolStripDropDownButton1.Image = CType(resources.GetObject("ToolStripDropDownButton1.Image"), System.Drawing.Image)
        Me.ToolStripDropDownButton1.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolStripDropDownButton1.ImageTransparentColor = System.Drawing.SystemColors.Window
        Me.ToolStripDropDownButton1.Name = "ToolStripDropDownButton1"
        Me.ToolStripDropDownButton1.Size = New System.Drawing.Size(63, 39)
        Me.ToolStripDropDownButton1.Text = "New"
        Me.ToolStripDropDownButton1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolStripDropDownButton1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'WebSitesReportsToolStripMenuItem1
        '
        Me.WebSitesReportsToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.WebSitesSettingsToolStripMenuItem1, Me.DotNetSettingsToolStripMenuItem1})
        Me.WebSitesReportsToolStripMenuItem1.Image = CType(resources.GetObject("WebSitesReportsToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.WebSitesReportsToolStripMenuItem1.Name = "WebSitesReportsToolStripMenuItem1"
        Me.WebSitesReportsToolStripMenuItem1.Size = New System.Drawing.Size(214, 26)
        Me.WebSitesReportsToolStripMenuItem1.Text = "Web Sites Reports"
        '
        'WebSitesSettingsToolStripMenuItem1
        '
        Me.WebSitesSettingsToolStripMenuItem1.Image = My.Resources.Resources.Website_settings__2
        Me.WebSitesSettingsToolStripMenuItem1.Name = "WebSitesSettingsToolStripMenuItem1"
        Me.WebSitesSettingsToolStripMenuItem1.Size = New System.Drawing.Size(174, 26)
        Me.WebSitesSettingsToolStripMenuItem1.Text = "Web Sites Settings"
        '
        'DotNetSettingsToolStripMenuItem1
        '
        Me.DotNetSettingsToolStripMenuItem1.Image = CType(resources.GetObject("DotNetSettingsToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.DotNetSettingsToolStripMenuItem1.Name = "DotNetSettingsToolStripMenuItem1"
        Me.DotNetSettingsToolStripMenuItem1.Size = New System.Drawing.Size(174, 26)
        Me.DotNetSettingsToolStripMenuItem1.Text = "ASP.NET Settings"
        '
        'ApplicationPoolsReportsToolStripMenuItem
        '
        Me.ApplicationPoolsReportsToolStripMenuItem.Image = CType(resources.GetObject("ApplicationPoolsReportsToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ApplicationPoolsReportsToolStripMenuItem.Name = "ApplicationPoolsReportsToolStripMenuItem"
        Me.ApplicationPoolsReportsToolStripMenuItem.Size = New System.Drawing.Size(214, 26)
        Me.ApplicationPoolsReportsToolStripMenuItem.Text = "Application Pools Reports"
        '
        'BuiltInReportsToolStripMenuItem
        '
        Me.BuiltInReportsToolStripMenuItem.Image = CType(resources.GetObject("BuiltInReportsToolStripMenuItem.Image"), System.Drawing.Image)
        Me.BuiltInReportsToolStripMenuItem.Name = "BuiltInReportsToolStripMenuItem"
        Me.BuiltInReportsToolStripMenuItem.Size = New System.Drawing.Size(214, 26)
        Me.BuiltInReportsToolStripMenuItem.Text = "Built-in Reports"
        '
        'CustomReportstoolStripMenuitem
        '
        Me.CustomReportstoolStripMenuitem.Image = CType(resources.GetObject("CustomReportstoolStripMenuitem.Image"), System.Drawing.Image)
        Me.CustomReportstoolStripMenuitem.Name = "CustomReportstoolStripMenuitem"
        Me.CustomReportstoolStripMenuitem.Size = New System.Drawing.Size(214, 26)
        Me.CustomReportstoolStripMenuitem.Text = "Custom Reports"
        '
        'ComparisonReportsToolStripMenuItem
        '
        Me.ComparisonReportsToolStripMenuItem.Image = CType(resources.GetObject("ComparisonReportsToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ComparisonReportsToolStripMenuItem.Name = "ComparisonReportsToolStripMenuItem"
        Me.ComparisonReportsToolStripMenuItem.Size = New System.Drawing.Size(214, 26)
        Me.ComparisonReportsToolStripMenuItem.Text = "Comparison Reports"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 41)
        '
        'BuiltinReports
        '
        Me.BuiltinReports.BackColor = System.Drawing.SystemColors.Control
        Me.BuiltinReports.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.BuiltinReports.Image = CType(resources.GetObject("BuiltinReports.Image"), System.Drawing.Image)
        Me.BuiltinReports.ImageTransparentColor = System.Drawing.Color.White
        Me.BuiltinReports.Name = "BuiltinReports"
        Me.BuiltinReports.Size = New System.Drawing.Size(105, 38)
        Me.BuiltinReports.Text = "  &Built-in Reports  "
        Me.BuiltinReports.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BuiltinReports.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 41)
        '
        'Customize
        '
        Me.Customize.Image = CType(resources.GetObject("Customize.Image"), System.Drawing.Image)
        Me.Customize.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Customize.ImageTransparentColor = System.Drawing.SystemColors.Window
        Me.Customize.Name = "Customize"
        Me.Customize.Size = New System.Drawing.Size(67, 38)
        Me.Customize.Text = "Customize"
        Me.Customize.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Customize.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Customize.Visible = False
        '
        'Export
        '
        Me.Export.AutoSize = False
        Me.Export.Image = CType(resources.GetObject("Export.Image"), System.Drawing.Image)
        Me.Export.ImageTransparentColor = System.Drawing.SystemColors.Window
        Me.Export.Name = "Export"
        Me.Export.Size = New System.Drawing.Size(70, 35)
        Me.Export.Text = "Export"
        Me.Export.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Export.Visible = False
        '
        'Preview
        '
        Me.Preview.AutoSize = False
        Me.Preview.Image = CType(resources.GetObject("Preview.Image"), System.Drawing.Image)
        Me.Preview.ImageTransparentColor = System.Drawing.SystemColors.Window
        Me.Preview.Name = "Preview"
        Me.Preview.Size = New System.Drawing.Size(100, 35)
        Me.Preview.Text = "Print Preview"
        Me.Preview.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.Preview.Visible = False
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 41)
        Me.ToolStripSeparator8.Visible = False
        '
        'Help
        '
        Me.Help.AutoSize = False
        Me.Help.Image = CType(resources.GetObject("Help.Image"), System.Drawing.Image)
        Me.Help.ImageTransparentColor = System.Drawing.SystemColors.Window
        Me.Help.Name = "Help"
        Me.Help.Size = New System.Drawing.Size(70, 35)
        Me.Help.Text = "Help"
        Me.Help.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'Toolbar
        '
        Me.Toolbar.AutoSize = False
        Me.Toolbar.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Toolbar.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Toolbar.GripMargin = New System.Windows.Forms.Padding(0, 0, 1, 0)
        Me.Toolbar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.Toolbar.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.Toolbar.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Toolbar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripDropDownButton1, Me.ToolStripSeparator6, Me.BuiltinReports, Me.CustomReports, Me.comparisonReports, Me.ToolStripSeparator7, Me.PowerExport, Me.ToolStripSeparator5, Me.Customize, Me.Export, Me.Preview, Me.ToolStripSeparator8, Me.Help})
        Me.Toolbar.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.Toolbar.Location = New System.Drawing.Point(0, 24)
        Me.Toolbar.Margin = New System.Windows.Forms.Padding(2)
        Me.Toolbar.Name = "Toolbar"
        Me.Toolbar.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.Toolbar.Size = New System.Drawing.Size(810, 41)
        Me.Toolbar.Stretch = True
        Me.Toolbar.TabIndex = 9
        Me.Toolbar.Text = "ToolStrip1"
        '
        'CustomReports
        '
        Me.CustomReports.Image = CType(resources.GetObject("CustomReports.Image"), System.Drawing.Image)
        Me.CustomReports.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.CustomReports.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CustomReports.Name = "CustomReports"
        Me.CustomReports.Size = New System.Drawing.Size(96, 38)
        Me.CustomReports.Text = "Custom Reports"
        Me.CustomReports.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'comparisonReports
        '
        Me.comparisonReports.AutoSize = False
        Me.comparisonReports.Image = CType(resources.GetObject("comparisonReports.Image"), System.Drawing.Image)
        Me.comparisonReports.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.comparisonReports.Name = "comparisonReports"
        Me.comparisonReports.Size = New System.Drawing.Size(85, 38)
        Me.comparisonReports.Text = "Compare"
        Me.comparisonReports.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.comparisonReports.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 41)
        '
        'PowerExport
        '
        Me.PowerExport.AutoSize = False
        Me.PowerExport.BackColor = System.Drawing.SystemColors.Control
        Me.PowerExport.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.WebSiteSettingsToolStripMenuItem, Me.mnuApplicationsReports, Me.VirtualDirectoriesReports, Me.ApplicationPoolReportsToolStripMenuItem, Me.BuiltinReportsToolStripMenuItem1, Me.CustomReportsmnuItem, Me.ToolStripSeparator9, Me.mnutaskManager})
        Me.PowerExport.Image = CType(resources.GetObject("PowerExport.Image"), System.Drawing.Image)
        Me.PowerExport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PowerExport.Name = "PowerExport"
        Me.PowerExport.Size = New System.Drawing.Size(108, 35)
        Me.PowerExport.Text = "Power Export"
        Me.PowerExport.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.PowerExport.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'WebSiteSettingsToolStripMenuItem
        '
        Me.WebSiteSettingsToolStripMenuItem.Image = CType(resources.GetObject("WebSiteSettingsToolStripMenuItem.Image"), System.Drawing.Image)
        Me.WebSiteSettingsToolStripMenuItem.Name = "WebSiteSettingsToolStripMenuItem"
        Me.WebSiteSettingsToolStripMenuItem.Size = New System.Drawing.Size(214, 26)
        Me.WebSiteSettingsToolStripMenuItem.Text = "Web Sites Reports"
        '
        'mnuApplicationsReports
        '
        Me.mnuApplicationsReports.Image = CType(resources.GetObject("mnuApplicationsReports.Image"), System.Drawing.Image)
        Me.mnuApplicationsReports.Name = "mnuApplicationsReports"
        Me.mnuApplicationsReports.Size = New System.Drawing.Size(214, 26)
        Me.mnuApplicationsReports.Text = "Applications Reports"
        '
        'VirtualDirectoriesReports
        '
        Me.VirtualDirectoriesReports.Image = CType(resources.GetObject("VirtualDirectoriesReports.Image"), System.Drawing.Image)
        Me.VirtualDirectoriesReports.Name = "VirtualDirectoriesReports"
        Me.VirtualDirectoriesReports.Size = New System.Drawing.Size(214, 26)
        Me.VirtualDirectoriesReports.Text = "Virtual Directories Reports"
        '
        'ApplicationPoolReportsToolStripMenuItem
        '
        Me.ApplicationPoolReportsToolStripMenuItem.Image = CType(resources.GetObject("ApplicationPoolReportsToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ApplicationPoolReportsToolStripMenuItem.Name = "ApplicationPoolReportsToolStripMenuItem"
        Me.ApplicationPoolReportsToolStripMenuItem.Size = New System.Drawing.Size(214, 26)
        Me.ApplicationPoolReportsToolStripMenuItem.Text = "Application Pools Reports"
        '
        'BuiltinReportsToolStripMenuItem1
        '
        Me.BuiltinReportsToolStripMenuItem1.Image = CType(resources.GetObject("BuiltinReportsToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.BuiltinReportsToolStripMenuItem1.Name = "BuiltinReportsToolStripMenuItem1"
        Me.BuiltinReportsToolStripMenuItem1.Size = New System.Drawing.Size(214, 26)
        Me.BuiltinReportsToolStripMenuItem1.Text = "Built-in Reports"
        '
        'CustomReportsmnuItem
        '
        Me.CustomReportsmnuItem.Image = CType(resources.GetObject("CustomReportsmnuItem.Image"), System.Drawing.Image)
        Me.CustomReportsmnuItem.Name = "CustomReportsmnuItem"
        Me.CustomReportsmnuItem.Size = New System.Drawing.Size(214, 26)
        Me.CustomReportsmnuItem.Text = "Custom Reports"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(211, 6)
        '
        'mnutaskManager
        '
        Me.mnutaskManager.Image = CType(resources.GetObject("mnutaskManager.Image"), System.Drawing.Image)
        Me.mnutaskManager.Name = "mnutaskManager"
        Me.mnutaskManager.Size = New System.Drawing.Size(214, 26)
        Me.mnutaskManager.Text = "Scheduled Tasks..."
        '
        'pnlReportsbyGroup
        '
        Me.pnlReportsbyGroup.BackgroundImage = My.Resources.Resources.RollableforGrid1
        Me.pnlReportsbyGroup.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pnlReportsbyGroup.Controls.Add(Me.tvwReportsbyGroup)
        Me.pnlReportsbyGroup.Controls.Add(Me.Panel1)
        Me.pnlReportsbyGroup.Controls.Add(Me.toolReportsbyGroup)
        Me.pnlReportsbyGroup.Location = New System.Drawing.Point(1177, 67)
        Me.pnlReportsbyGroup.Name = "pnlReportsbyGroup"
        Me.pnlReportsbyGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.pnlReportsbyGroup.Size = New System.Drawing.Size(234, 368)
        Me.pnlReportsbyGroup.TabIndex = 14
        Me.pnlReportsbyGroup.Visible = False
        '
        'tvwReportsbyGroup
        '
        Me.tvwReportsbyGroup.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tvwReportsbyGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwReportsbyGroup.ImageIndex = 15
        Me.tvwReportsbyGroup.ImageList = Me.imgBuiltinReports
        Me.tvwReportsbyGroup.Indent = 19
        Me.tvwReportsbyGroup.ItemHeight = 18
        Me.tvwReportsbyGroup.Location = New System.Drawing.Point(0, 25)
        Me.tvwReportsbyGroup.Name = "tvwReportsbyGroup"
        Me.tvwReportsbyGroup.SelectedImageIndex = 20
        Me.tvwReportsbyGroup.Size = New System.Drawing.Size(234, 319)
        Me.tvwReportsbyGroup.TabIndex = 7
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.cmdOpen)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 344)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(234, 24)
        Me.Panel1.TabIndex = 6
        '
        'cmdOpen
        '
        Me.cmdOpen.Location = New System.Drawing.Point(-1, 1)
        Me.cmdOpen.Name = "cmdOpen"
        Me.cmdOpen.Size = New System.Drawing.Size(71, 21)
        Me.cmdOpen.TabIndex = 5
        Me.cmdOpen.Text = "&Open"
        Me.cmdOpen.UseVisualStyleBackColor = True
        '
        'toolReportsbyGroup
        '
        Me.toolReportsbyGroup.AllowItemReorder = True
        Me.toolReportsbyGroup.BackgroundImage = CType(resources.GetObject("toolReportsbyGroup.BackgroundImage"), System.Drawing.Image)
        Me.toolReportsbyGroup.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolReportsbyGroup.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblReports, Me.cmbGroup, Me.tvrHide, Me.ToolStripSeparator10, Me.tvrCancel})
        Me.toolReportsbyGroup.Location = New System.Drawing.Point(0, 0)
        Me.toolReportsbyGroup.Name = "toolReportsbyGroup"
        Me.toolReportsbyGroup.ShowItemToolTips = False
        Me.toolReportsbyGroup.Size = New System.Drawing.Size(234, 25)
        Me.toolReportsbyGroup.Stretch = True
        Me.toolReportsbyGroup.TabIndex = 2
        Me.toolReportsbyGroup.Text = "ToolStrip1"
        '
        'lblReports
        '
        Me.lblReports.BackgroundImage = My.Resources.Resources.RollableforGrid1
        Me.lblReports.Name = "lblReports"
        Me.lblReports.Size = New System.Drawing.Size(56, 22)
        Me.lblReports.Text = "Group by"
        '
        'cmbGroup
        '
        Me.cmbGroup.AutoSize = False
        Me.cmbGroup.AutoToolTip = True
        Me.cmbGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGroup.Items.AddRange(New Object() {"No Grouping", "Category ", "Area"})
        Me.cmbGroup.MaxDropDownItems = 9
        Me.cmbGroup.Name = "cmbGroup"
        Me.cmbGroup.Size = New System.Drawing.Size(121, 23)
        '
        'tvrHide
        '
        Me.tvrHide.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tvrHide.Image = My.Resources.Resources.Auto_Hide_ON
        Me.tvrHide.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tvrHide.Name = "tvrHide"
        Me.tvrHide.Size = New System.Drawing.Size(23, 22)
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(6, 25)
        '
        'tvrCancel
        '
        Me.tvrCancel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tvrCancel.Image = CType(resources.GetObject("tvrCancel.Image"), System.Drawing.Image)
        Me.tvrCancel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tvrCancel.Name = "tvrCancel"
        Me.tvrCancel.Size = New System.Drawing.Size(23, 22)
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(810, 460)
        Me.Controls.Add(Me.pnlReportsbyGroup)
        Me.Controls.Add(Me.Toolbar)
        Me.Controls.Add(Me.MenuStrip)
        Me.Controls.Add(Me.StatusStrip)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.MenuStrip
        Me.Name = "MainForm"
        Me.Text = "Admin Report Kit for IIS 7 (ARKIIS) v2.1"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.Toolbar.ResumeLayout(False)
        Me.Toolbar.PerformLayout()
        Me.pnlReportsbyGroup.ResumeLayout(False)
        Me.pnlReportsbyGroup.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.toolReportsbyGroup.ResumeLayout(False)
        Me.toolReportsbyGroup.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class

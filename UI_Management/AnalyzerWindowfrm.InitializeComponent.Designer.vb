Partial Class AnalyzerWindowfrm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AnalyzerWindowfrm))
        Me.tabFilters = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.tabDescriptionLbl = New System.Windows.Forms.Label
        Me.ReferenceFileLabel = New System.Windows.Forms.Label
        Me.ReferenceFileTextBox = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lblDifferenceDisplay = New System.Windows.Forms.Label
        Me.TargetFileListComboBox = New System.Windows.Forms.ComboBox
        Me.TargetFileLabel = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.CurrentReportLabel = New System.Windows.Forms.Label
        Me.RichTextBox1 = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.ReferenceReportDetailTextBox = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.TargetReportDetailTextBox = New System.Windows.Forms.TextBox
        Me.PrintExportButton = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.dgReportData = New System.Windows.Forms.DataGridView
        Me.Nodatalabel = New System.Windows.Forms.Label
        Me.NoReportlabel = New System.Windows.Forms.Label
        Me.ContextMenubtn = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ComparisonContextMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.HistroyContextMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.FilterContextMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ExportContextMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.PrintContextMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ComparisonToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HistoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ReportListToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FilterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ShowResultsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AddedRecordsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.DeletedRecordsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ModifiedRecordsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.SummaryToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ShowAllChangesToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ShowAllToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.History = New System.Windows.Forms.ToolStrip
        Me.Comparison = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.Filter = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.Export = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator
        Me.Preview = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator
        Me.ShowResults = New System.Windows.Forms.ToolStripDropDownButton
        Me.AddedRecordsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DeletedRecordsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ModifiedRecordsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SummaryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ShowAllChangesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ShowAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.DeleteHistory = New System.Windows.Forms.ToolStripButton
        Me.tvwreports = New System.Windows.Forms.TreeView
        Me.ToolTip3 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTip4 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Label4 = New System.Windows.Forms.Label
        Me.tabFilters.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.dgReportData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenubtn.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.History.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabFilters
        '
        Me.tabFilters.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabFilters.Controls.Add(Me.TabPage1)
        Me.tabFilters.Controls.Add(Me.TabPage2)
        Me.tabFilters.Controls.Add(Me.TabPage3)
        Me.tabFilters.Controls.Add(Me.TabPage4)
        Me.tabFilters.Controls.Add(Me.TabPage5)
        Me.tabFilters.Location = New System.Drawing.Point(210, 134)
        Me.tabFilters.Name = "tabFilters"
        Me.tabFilters.SelectedIndex = 0
        Me.tabFilters.Size = New System.Drawing.Size(666, 229)
        Me.tabFilters.TabIndex = 5
        '
        'TabPage1
        '
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(658, 203)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Added Records"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(658, 217)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Deleted Records"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(658, 217)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Modified Records"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(658, 217)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Summary"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'TabPage5
        '
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(658, 217)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "All Changes"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'tabDescriptionLbl
        '
        Me.tabDescriptionLbl.BackColor = System.Drawing.SystemColors.Control
        Me.tabDescriptionLbl.Dock = System.Windows.Forms.DockStyle.Top
        Me.tabDescriptionLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabDescriptionLbl.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.tabDescriptionLbl.Location = New System.Drawing.Point(0, 0)
        Me.tabDescriptionLbl.Name = "tabDescriptionLbl"
        Me.tabDescriptionLbl.Size = New System.Drawing.Size(663, 19)
        Me.tabDescriptionLbl.TabIndex = 0
        Me.tabDescriptionLbl.Text = _ADDED_TAB_DESCRIPTION_LABEL
        Me.tabDescriptionLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ReferenceFileLabel
        '
        Me.ReferenceFileLabel.AutoSize = True
        Me.ReferenceFileLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me.ReferenceFileLabel.Location = New System.Drawing.Point(3, 16)
        Me.ReferenceFileLabel.Name = "ReferenceFileLabel"
        Me.ReferenceFileLabel.Size = New System.Drawing.Size(91, 17)
        Me.ReferenceFileLabel.TabIndex = 2
        Me.ReferenceFileLabel.Text = "&Reference folder:"
        Me.ReferenceFileLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ReferenceFileLabel.UseCompatibleTextRendering = True
        '
        'ReferenceFileTextBox
        '
        Me.ReferenceFileTextBox.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ReferenceFileTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ReferenceFileTextBox.Dock = System.Windows.Forms.DockStyle.Left
        Me.ReferenceFileTextBox.Location = New System.Drawing.Point(94, 16)
        Me.ReferenceFileTextBox.MaxLength = 255
        Me.ReferenceFileTextBox.Name = "ReferenceFileTextBox"
        Me.ReferenceFileTextBox.ReadOnly = True
        Me.ReferenceFileTextBox.Size = New System.Drawing.Size(164, 20)
        Me.ReferenceFileTextBox.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label1.Location = New System.Drawing.Point(312, 77)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(105, 10)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Note:  **  indicates columns that uniquely identify a record in the report." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.Label1.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.GroupBox1.Controls.Add(Me.lblDifferenceDisplay)
        Me.GroupBox1.Controls.Add(Me.TargetFileListComboBox)
        Me.GroupBox1.Controls.Add(Me.TargetFileLabel)
        Me.GroupBox1.Controls.Add(Me.Panel3)
        Me.GroupBox1.Controls.Add(Me.Button2)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.ReferenceFileTextBox)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.CurrentReportLabel)
        Me.GroupBox1.Controls.Add(Me.ReferenceFileLabel)
        Me.GroupBox1.Controls.Add(Me.RichTextBox1)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.ReferenceReportDetailTextBox)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.TargetReportDetailTextBox)
        Me.GroupBox1.Location = New System.Drawing.Point(210, 28)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(670, 121)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'lblDifferenceDisplay
        '
        Me.lblDifferenceDisplay.ForeColor = System.Drawing.Color.Red
        Me.lblDifferenceDisplay.Location = New System.Drawing.Point(73, 69)
        Me.lblDifferenceDisplay.Name = "lblDifferenceDisplay"
        Me.lblDifferenceDisplay.Size = New System.Drawing.Size(243, 15)
        Me.lblDifferenceDisplay.TabIndex = 17
        Me.lblDifferenceDisplay.Text = "*Differences are displayed in red"
        Me.lblDifferenceDisplay.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TargetFileListComboBox
        '
        Me.TargetFileListComboBox.AllowDrop = True
        Me.TargetFileListComboBox.BackColor = System.Drawing.SystemColors.Window
        Me.TargetFileListComboBox.Dock = System.Windows.Forms.DockStyle.Left
        Me.TargetFileListComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TargetFileListComboBox.FormattingEnabled = True
        Me.TargetFileListComboBox.Location = New System.Drawing.Point(387, 16)
        Me.TargetFileListComboBox.MaxLength = 255
        Me.TargetFileListComboBox.Name = "TargetFileListComboBox"
        Me.TargetFileListComboBox.Size = New System.Drawing.Size(164, 21)
        Me.TargetFileListComboBox.TabIndex = 16
        '
        'TargetFileLabel
        '
        Me.TargetFileLabel.AutoSize = True
        Me.TargetFileLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me.TargetFileLabel.Location = New System.Drawing.Point(282, 16)
        Me.TargetFileLabel.Name = "TargetFileLabel"
        Me.TargetFileLabel.Size = New System.Drawing.Size(105, 17)
        Me.TargetFileLabel.TabIndex = 15
        Me.TargetFileLabel.Text = "C&ompared folder(s):"
        Me.TargetFileLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.TargetFileLabel.UseCompatibleTextRendering = True
        '
        'Panel3
        '
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel3.Location = New System.Drawing.Point(258, 16)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(24, 102)
        Me.Panel3.TabIndex = 14
        '
        'Button2
        '
        Me.Button2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Button2.Location = New System.Drawing.Point(487, 64)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(28, 20)
        Me.Button2.TabIndex = 4
        Me.Button2.Text = "Path:"
        Me.Button2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Visible = False
        '
        'Button1
        '
        Me.Button1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Button1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Button1.Location = New System.Drawing.Point(439, 64)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(42, 20)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "Path:"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'CurrentReportLabel
        '
        Me.CurrentReportLabel.AutoSize = True
        Me.CurrentReportLabel.Enabled = False
        Me.CurrentReportLabel.Location = New System.Drawing.Point(110, 16)
        Me.CurrentReportLabel.Name = "CurrentReportLabel"
        Me.CurrentReportLabel.Size = New System.Drawing.Size(0, 13)
        Me.CurrentReportLabel.TabIndex = 1
        Me.CurrentReportLabel.Visible = False
        '
        'RichTextBox1
        '
        Me.RichTextBox1.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.RichTextBox1.Cursor = System.Windows.Forms.Cursors.Default
        Me.RichTextBox1.HideSelection = False
        Me.RichTextBox1.Location = New System.Drawing.Point(432, 61)
        Me.RichTextBox1.Multiline = True
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.ReadOnly = True
        Me.RichTextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.RichTextBox1.Size = New System.Drawing.Size(125, 23)
        Me.RichTextBox1.TabIndex = 13
        Me.RichTextBox1.TabStop = False
        Me.RichTextBox1.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(521, 65)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 13)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Path:"
        Me.Label2.Visible = False
        '
        'ReferenceReportDetailTextBox
        '
        Me.ReferenceReportDetailTextBox.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ReferenceReportDetailTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ReferenceReportDetailTextBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.ReferenceReportDetailTextBox.Enabled = False
        Me.ReferenceReportDetailTextBox.Location = New System.Drawing.Point(521, 64)
        Me.ReferenceReportDetailTextBox.Name = "ReferenceReportDetailTextBox"
        Me.ReferenceReportDetailTextBox.ReadOnly = True
        Me.ReferenceReportDetailTextBox.Size = New System.Drawing.Size(10, 20)
        Me.ReferenceReportDetailTextBox.TabIndex = 2
        Me.ReferenceReportDetailTextBox.TabStop = False
        Me.ReferenceReportDetailTextBox.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(385, 65)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(32, 13)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "Path:"
        Me.Label3.Visible = False
        '
        'TargetReportDetailTextBox
        '
        Me.TargetReportDetailTextBox.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TargetReportDetailTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TargetReportDetailTextBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.TargetReportDetailTextBox.Enabled = False
        Me.TargetReportDetailTextBox.Location = New System.Drawing.Point(423, 61)
        Me.TargetReportDetailTextBox.Name = "TargetReportDetailTextBox"
        Me.TargetReportDetailTextBox.ReadOnly = True
        Me.TargetReportDetailTextBox.Size = New System.Drawing.Size(10, 20)
        Me.TargetReportDetailTextBox.TabIndex = 5
        Me.TargetReportDetailTextBox.TabStop = False
        Me.TargetReportDetailTextBox.Visible = False
        '
        'PrintExportButton
        '
        Me.PrintExportButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrintExportButton.Location = New System.Drawing.Point(801, 365)
        Me.PrintExportButton.Name = "PrintExportButton"
        Me.PrintExportButton.Size = New System.Drawing.Size(75, 22)
        Me.PrintExportButton.TabIndex = 6
        Me.PrintExportButton.Text = "&Preview"
        Me.PrintExportButton.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.dgReportData)
        Me.Panel1.Controls.Add(Me.tabDescriptionLbl)
        Me.Panel1.Controls.Add(Me.Nodatalabel)
        Me.Panel1.Controls.Add(Me.NoReportlabel)
        Me.Panel1.Location = New System.Drawing.Point(210, 155)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(663, 204)
        Me.Panel1.TabIndex = 9
        '
        'dgReportData
        '
        Me.dgReportData.AllowUserToAddRows = False
        Me.dgReportData.AllowUserToDeleteRows = False
        Me.dgReportData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgReportData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgReportData.Location = New System.Drawing.Point(0, 19)
        Me.dgReportData.MultiSelect = False
        Me.dgReportData.Name = "dgReportData"
        Me.dgReportData.RowHeadersVisible = False
        Me.dgReportData.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgReportData.Size = New System.Drawing.Size(663, 185)
        Me.dgReportData.TabIndex = 4
        '
        'Nodatalabel
        '
        Me.Nodatalabel.AutoSize = True
        Me.Nodatalabel.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Nodatalabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Nodatalabel.ForeColor = System.Drawing.Color.Black
        Me.Nodatalabel.Location = New System.Drawing.Point(44, 67)
        Me.Nodatalabel.Name = "Nodatalabel"
        Me.Nodatalabel.Size = New System.Drawing.Size(130, 13)
        Me.Nodatalabel.TabIndex = 3
        Me.Nodatalabel.Text = "(No changes were found.)"
        '
        'NoReportlabel
        '
        Me.NoReportlabel.AutoSize = True
        Me.NoReportlabel.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.NoReportlabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NoReportlabel.ForeColor = System.Drawing.Color.Black
        Me.NoReportlabel.Location = New System.Drawing.Point(96, 130)
        Me.NoReportlabel.Name = "NoReportlabel"
        Me.NoReportlabel.Size = New System.Drawing.Size(323, 13)
        Me.NoReportlabel.TabIndex = 2
        Me.NoReportlabel.Text = "(Unable to compare the selected reports .Verify the report headers )"
        Me.NoReportlabel.Visible = False
        '
        'ContextMenubtn
        '
        Me.ContextMenubtn.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ComparisonContextMenu, Me.HistroyContextMenu, Me.ToolStripSeparator1, Me.FilterContextMenu, Me.ToolStripSeparator2, Me.ExportContextMenu, Me.PrintContextMenu, Me.ToolStripSeparator3})
        Me.ContextMenubtn.Name = "ContextMenu"
        Me.ContextMenubtn.Size = New System.Drawing.Size(177, 132)
        '
        'ComparisonContextMenu
        '
        Me.ComparisonContextMenu.Image = CType(resources.GetObject("ComparisonContextMenu.Image"), System.Drawing.Image)
        Me.ComparisonContextMenu.Name = "ComparisonContextMenu"
        Me.ComparisonContextMenu.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.ComparisonContextMenu.Size = New System.Drawing.Size(176, 22)
        Me.ComparisonContextMenu.Text = "Comparison"
        '
        'HistroyContextMenu
        '
        Me.HistroyContextMenu.Image = CType(resources.GetObject("HistroyContextMenu.Image"), System.Drawing.Image)
        Me.HistroyContextMenu.Name = "HistroyContextMenu"
        Me.HistroyContextMenu.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.H), System.Windows.Forms.Keys)
        Me.HistroyContextMenu.Size = New System.Drawing.Size(176, 22)
        Me.HistroyContextMenu.Text = "History"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(173, 6)
        '
        'FilterContextMenu
        '
        Me.FilterContextMenu.Image = CType(resources.GetObject("FilterContextMenu.Image"), System.Drawing.Image)
        Me.FilterContextMenu.Name = "FilterContextMenu"
        Me.FilterContextMenu.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Alt) _
                    Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.FilterContextMenu.Size = New System.Drawing.Size(176, 22)
        Me.FilterContextMenu.Text = "Filter"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(173, 6)
        '
        'ExportContextMenu
        '
        Me.ExportContextMenu.Name = "ExportContextMenu"
        Me.ExportContextMenu.Size = New System.Drawing.Size(176, 22)
        Me.ExportContextMenu.Text = "Export"
        '
        'PrintContextMenu
        '
        Me.PrintContextMenu.Image = CType(resources.GetObject("PrintContextMenu.Image"), System.Drawing.Image)
        Me.PrintContextMenu.Name = "PrintContextMenu"
        Me.PrintContextMenu.Size = New System.Drawing.Size(176, 22)
        Me.PrintContextMenu.Text = "Print"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(173, 6)
        '
        'MenuStrip1
        '
        Me.MenuStrip1.AllowMerge = False
        Me.MenuStrip1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MenuStrip1.AutoSize = False
        Me.MenuStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolsToolStripMenuItem, Me.ViewToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(905, 24)
        Me.MenuStrip1.TabIndex = 15
        Me.MenuStrip1.Text = "MenuStrip1"
        Me.MenuStrip1.Visible = False
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ComparisonToolStripMenuItem, Me.HistoryToolStripMenuItem, Me.ReportListToolStripMenuItem, Me.FilterToolStripMenuItem, Me.ToolStripSeparator4, Me.ExitToolStripMenuItem})
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.ToolsToolStripMenuItem.Text = "&Tools"
        '
        'ComparisonToolStripMenuItem
        '
        Me.ComparisonToolStripMenuItem.Image = CType(resources.GetObject("ComparisonToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ComparisonToolStripMenuItem.Name = "ComparisonToolStripMenuItem"
        Me.ComparisonToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.ComparisonToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.ComparisonToolStripMenuItem.Text = "Comparison"
        Me.ComparisonToolStripMenuItem.Visible = False
        '
        'HistoryToolStripMenuItem
        '
        Me.HistoryToolStripMenuItem.Image = CType(resources.GetObject("HistoryToolStripMenuItem.Image"), System.Drawing.Image)
        Me.HistoryToolStripMenuItem.Name = "HistoryToolStripMenuItem"
        Me.HistoryToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.H), System.Windows.Forms.Keys)
        Me.HistoryToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.HistoryToolStripMenuItem.Text = "History"
        Me.HistoryToolStripMenuItem.Visible = False
        '
        'ReportListToolStripMenuItem
        '
        Me.ReportListToolStripMenuItem.Name = "ReportListToolStripMenuItem"
        Me.ReportListToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.ReportListToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.ReportListToolStripMenuItem.Text = "ReportList"
        '
        'FilterToolStripMenuItem
        '
        Me.FilterToolStripMenuItem.Image = CType(resources.GetObject("FilterToolStripMenuItem.Image"), System.Drawing.Image)
        Me.FilterToolStripMenuItem.Name = "FilterToolStripMenuItem"
        Me.FilterToolStripMenuItem.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Alt) _
                    Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.FilterToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.FilterToolStripMenuItem.Text = "Filter"
        Me.FilterToolStripMenuItem.Visible = False
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(173, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'ViewToolStripMenuItem
        '
        Me.ViewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShowResultsToolStripMenuItem})
        Me.ViewToolStripMenuItem.Name = "ViewToolStripMenuItem"
        Me.ViewToolStripMenuItem.Size = New System.Drawing.Size(41, 20)
        Me.ViewToolStripMenuItem.Text = "&View"
        Me.ViewToolStripMenuItem.Visible = False
        '
        'ShowResultsToolStripMenuItem
        '
        Me.ShowResultsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddedRecordsToolStripMenuItem1, Me.DeletedRecordsToolStripMenuItem1, Me.ModifiedRecordsToolStripMenuItem1, Me.SummaryToolStripMenuItem1, Me.ShowAllChangesToolStripMenuItem1, Me.ShowAllToolStripMenuItem1})
        Me.ShowResultsToolStripMenuItem.Name = "ShowResultsToolStripMenuItem"
        Me.ShowResultsToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.ShowResultsToolStripMenuItem.Text = "Show Results "
        '
        'AddedRecordsToolStripMenuItem1
        '
        Me.AddedRecordsToolStripMenuItem1.Checked = True
        Me.AddedRecordsToolStripMenuItem1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AddedRecordsToolStripMenuItem1.Name = "AddedRecordsToolStripMenuItem1"
        Me.AddedRecordsToolStripMenuItem1.Size = New System.Drawing.Size(170, 22)
        Me.AddedRecordsToolStripMenuItem1.Text = "Added Records"
        '
        'DeletedRecordsToolStripMenuItem1
        '
        Me.DeletedRecordsToolStripMenuItem1.Checked = True
        Me.DeletedRecordsToolStripMenuItem1.CheckOnClick = True
        Me.DeletedRecordsToolStripMenuItem1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DeletedRecordsToolStripMenuItem1.Name = "DeletedRecordsToolStripMenuItem1"
        Me.DeletedRecordsToolStripMenuItem1.Size = New System.Drawing.Size(170, 22)
        Me.DeletedRecordsToolStripMenuItem1.Text = "Deleted Records"
        '
        'ModifiedRecordsToolStripMenuItem1
        '
        Me.ModifiedRecordsToolStripMenuItem1.Checked = True
        Me.ModifiedRecordsToolStripMenuItem1.CheckOnClick = True
        Me.ModifiedRecordsToolStripMenuItem1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ModifiedRecordsToolStripMenuItem1.Name = "ModifiedRecordsToolStripMenuItem1"
        Me.ModifiedRecordsToolStripMenuItem1.Size = New System.Drawing.Size(170, 22)
        Me.ModifiedRecordsToolStripMenuItem1.Text = "Modified Records"
        '
        'SummaryToolStripMenuItem1
        '
        Me.SummaryToolStripMenuItem1.Checked = True
        Me.SummaryToolStripMenuItem1.CheckOnClick = True
        Me.SummaryToolStripMenuItem1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SummaryToolStripMenuItem1.Name = "SummaryToolStripMenuItem1"
        Me.SummaryToolStripMenuItem1.Size = New System.Drawing.Size(170, 22)
        Me.SummaryToolStripMenuItem1.Text = "Summary"
        '
        'ShowAllChangesToolStripMenuItem1
        '
        Me.ShowAllChangesToolStripMenuItem1.Checked = True
        Me.ShowAllChangesToolStripMenuItem1.CheckOnClick = True
        Me.ShowAllChangesToolStripMenuItem1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShowAllChangesToolStripMenuItem1.Name = "ShowAllChangesToolStripMenuItem1"
        Me.ShowAllChangesToolStripMenuItem1.Size = New System.Drawing.Size(170, 22)
        Me.ShowAllChangesToolStripMenuItem1.Text = "Show All Changes"
        '
        'ShowAllToolStripMenuItem1
        '
        Me.ShowAllToolStripMenuItem1.Checked = True
        Me.ShowAllToolStripMenuItem1.CheckOnClick = True
        Me.ShowAllToolStripMenuItem1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShowAllToolStripMenuItem1.Name = "ShowAllToolStripMenuItem1"
        Me.ShowAllToolStripMenuItem1.Size = New System.Drawing.Size(170, 22)
        Me.ShowAllToolStripMenuItem1.Text = "Show All"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Enabled = False
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(40, 20)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(114, 22)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'History
        '
        Me.History.AutoSize = False
        Me.History.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.History.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Comparison, Me.ToolStripSeparator5, Me.ToolStripButton2, Me.ToolStripSeparator6, Me.Filter, Me.ToolStripSeparator7, Me.Export, Me.ToolStripSeparator9, Me.Preview, Me.ToolStripSeparator10, Me.ShowResults, Me.ToolStripSeparator8, Me.DeleteHistory})
        Me.History.Location = New System.Drawing.Point(0, 0)
        Me.History.Name = "History"
        Me.History.Size = New System.Drawing.Size(889, 25)
        Me.History.TabIndex = 16
        Me.History.Text = "CopmareAll"
        '
        'Comparison
        '
        Me.Comparison.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Comparison.Image = CType(resources.GetObject("Comparison.Image"), System.Drawing.Image)
        Me.Comparison.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Comparison.Name = "Comparison"
        Me.Comparison.Size = New System.Drawing.Size(23, 22)
        Me.Comparison.Text = "Comparison"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton2.Image = CType(resources.GetObject("ToolStripButton2.Image"), System.Drawing.Image)
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton2.Text = "History"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 25)
        '
        'Filter
        '
        Me.Filter.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Filter.Image = CType(resources.GetObject("Filter.Image"), System.Drawing.Image)
        Me.Filter.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Filter.Name = "Filter"
        Me.Filter.Size = New System.Drawing.Size(23, 22)
        Me.Filter.Text = "Filter"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 25)
        '
        'Export
        '
        Me.Export.Image = CType(resources.GetObject("Export.Image"), System.Drawing.Image)
        Me.Export.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Export.Name = "Export"
        Me.Export.Size = New System.Drawing.Size(59, 22)
        Me.Export.Text = "Export"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(6, 25)
        '
        'Preview
        '
        Me.Preview.Image = CType(resources.GetObject("Preview.Image"), System.Drawing.Image)
        Me.Preview.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Preview.Name = "Preview"
        Me.Preview.Size = New System.Drawing.Size(91, 22)
        Me.Preview.Text = "Print/Preview"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(6, 25)
        '
        'ShowResults
        '
        Me.ShowResults.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ShowResults.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddedRecordsToolStripMenuItem, Me.DeletedRecordsToolStripMenuItem, Me.ModifiedRecordsToolStripMenuItem, Me.SummaryToolStripMenuItem, Me.ShowAllChangesToolStripMenuItem, Me.ShowAllToolStripMenuItem})
        Me.ShowResults.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ShowResults.Name = "ShowResults"
        Me.ShowResults.Size = New System.Drawing.Size(84, 22)
        Me.ShowResults.Text = "Show Results"
        '
        'AddedRecordsToolStripMenuItem
        '
        Me.AddedRecordsToolStripMenuItem.Checked = True
        Me.AddedRecordsToolStripMenuItem.CheckOnClick = True
        Me.AddedRecordsToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AddedRecordsToolStripMenuItem.Name = "AddedRecordsToolStripMenuItem"
        Me.AddedRecordsToolStripMenuItem.Size = New System.Drawing.Size(170, 22)
        Me.AddedRecordsToolStripMenuItem.Text = "Added Records"
        '
        'DeletedRecordsToolStripMenuItem
        '
        Me.DeletedRecordsToolStripMenuItem.Checked = True
        Me.DeletedRecordsToolStripMenuItem.CheckOnClick = True
        Me.DeletedRecordsToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DeletedRecordsToolStripMenuItem.Name = "DeletedRecordsToolStripMenuItem"
        Me.DeletedRecordsToolStripMenuItem.Size = New System.Drawing.Size(170, 22)
        Me.DeletedRecordsToolStripMenuItem.Text = "Deleted Records"
        '
        'ModifiedRecordsToolStripMenuItem
        '
        Me.ModifiedRecordsToolStripMenuItem.Checked = True
        Me.ModifiedRecordsToolStripMenuItem.CheckOnClick = True
        Me.ModifiedRecordsToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ModifiedRecordsToolStripMenuItem.Name = "ModifiedRecordsToolStripMenuItem"
        Me.ModifiedRecordsToolStripMenuItem.Size = New System.Drawing.Size(170, 22)
        Me.ModifiedRecordsToolStripMenuItem.Text = "Modified Records"
        '
        'SummaryToolStripMenuItem
        '
        Me.SummaryToolStripMenuItem.Checked = True
        Me.SummaryToolStripMenuItem.CheckOnClick = True
        Me.SummaryToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SummaryToolStripMenuItem.Name = "SummaryToolStripMenuItem"
        Me.SummaryToolStripMenuItem.Size = New System.Drawing.Size(170, 22)
        Me.SummaryToolStripMenuItem.Text = "Summary"
        '
        'ShowAllChangesToolStripMenuItem
        '
        Me.ShowAllChangesToolStripMenuItem.Checked = True
        Me.ShowAllChangesToolStripMenuItem.CheckOnClick = True
        Me.ShowAllChangesToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShowAllChangesToolStripMenuItem.Name = "ShowAllChangesToolStripMenuItem"
        Me.ShowAllChangesToolStripMenuItem.Size = New System.Drawing.Size(170, 22)
        Me.ShowAllChangesToolStripMenuItem.Text = "Show All Changes"
        '
        'ShowAllToolStripMenuItem
        '
        Me.ShowAllToolStripMenuItem.Checked = True
        Me.ShowAllToolStripMenuItem.CheckOnClick = True
        Me.ShowAllToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShowAllToolStripMenuItem.Name = "ShowAllToolStripMenuItem"
        Me.ShowAllToolStripMenuItem.Size = New System.Drawing.Size(170, 22)
        Me.ShowAllToolStripMenuItem.Text = "Show All"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 25)
        '
        'DeleteHistory
        '
        Me.DeleteHistory.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.DeleteHistory.Image = CType(resources.GetObject("DeleteHistory.Image"), System.Drawing.Image)
        Me.DeleteHistory.ImageTransparentColor = System.Drawing.Color.Lavender
        Me.DeleteHistory.Name = "DeleteHistory"
        Me.DeleteHistory.Size = New System.Drawing.Size(70, 22)
        Me.DeleteHistory.Text = "ClearHistory"
        '
        'tvwreports
        '
        Me.tvwreports.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tvwreports.HideSelection = False
        Me.tvwreports.ItemHeight = 20
        Me.tvwreports.Location = New System.Drawing.Point(6, 28)
        Me.tvwreports.Name = "tvwreports"
        Me.tvwreports.Size = New System.Drawing.Size(198, 335)
        Me.tvwreports.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Location = New System.Drawing.Point(210, 131)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(667, 232)
        Me.Panel2.TabIndex = 17
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(96, 41)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(484, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "(There are no items to show in this view.Select any of the reports under any  cat" & _
            "egory to view results.)"
        '
        'AnalyzerWindowfrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(889, 391)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.tabFilters)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.tvwreports)
        Me.Controls.Add(Me.History)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.PrintExportButton)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "AnalyzerWindowfrm"
        Me.ShowIcon = False
        Me.Text = "Compared Results"
        Me.tabFilters.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.dgReportData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenubtn.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.History.ResumeLayout(False)
        Me.History.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class

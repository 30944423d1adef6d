Partial Class frmComparisonReports
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmComparisonReports))
        Me.pnlCompareOptions = New System.Windows.Forms.Panel
        Me.pnlServerSelection = New System.Windows.Forms.Panel
        Me.pnlWholeServer = New System.Windows.Forms.Panel
        Me.pnlReportSelection = New System.Windows.Forms.Panel
        Me.pnlSummary = New System.Windows.Forms.Panel
        Me.rxtSummary = New System.Windows.Forms.RichTextBox
        Me.tvwVirtualReports = New System.Windows.Forms.TreeView
        Me.tvwReportSelection = New System.Windows.Forms.TreeView
        Me.chkSelectWebSiteorVirAll = New System.Windows.Forms.CheckBox
        Me.lblBaselineAndComparedSites = New System.Windows.Forms.Label
        Me.tvwBaselineAndCompare = New System.Windows.Forms.TreeView
        Me.cmdExcludedFiles = New System.Windows.Forms.Button
        Me.txtCompare = New System.Windows.Forms.TextBox
        Me.txtBaseline = New System.Windows.Forms.TextBox
        Me.cmdBrowseForComparisonServer = New System.Windows.Forms.Button
        Me.cmdBrowseForBaselineServer = New System.Windows.Forms.Button
        Me.lblSelectCompareServer = New System.Windows.Forms.Label
        Me.lblSelectBaselineServer = New System.Windows.Forms.Label
        Me.chkSelectAll = New System.Windows.Forms.CheckBox
        Me.cmdAddServer = New System.Windows.Forms.Button
        Me.lblBaseline = New System.Windows.Forms.Label
        Me.lblCompare = New System.Windows.Forms.Label
        Me.tvwBaseline = New System.Windows.Forms.TreeView
        Me.tvwCompare = New System.Windows.Forms.TreeView
        Me.lblCount = New System.Windows.Forms.Label
        Me.lblvirtualdirectoryDescription = New System.Windows.Forms.Label
        Me.lblWholeServerDescription = New System.Windows.Forms.Label
        Me.lblwebsiteDescription = New System.Windows.Forms.Label
        Me.chkVitualDirectories = New System.Windows.Forms.CheckBox
        Me.chkWebSites = New System.Windows.Forms.CheckBox
        Me.rdoWholeServer = New System.Windows.Forms.RadioButton
        Me.rdoVirtualDirectory = New System.Windows.Forms.RadioButton
        Me.rdoWebSites = New System.Windows.Forms.RadioButton
        Me.lblDescription = New System.Windows.Forms.Label
        Me.picDescription = New System.Windows.Forms.PictureBox
        Me.cmdBack = New System.Windows.Forms.Button
        Me.cmdNext = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.lblSteps = New System.Windows.Forms.Label
        Me.lblStepsDescription = New System.Windows.Forms.Label
        Me.imgWebSiteReports = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlCompareOptions.SuspendLayout()
        Me.pnlServerSelection.SuspendLayout()
        Me.pnlWholeServer.SuspendLayout()
        Me.pnlReportSelection.SuspendLayout()
        Me.pnlSummary.SuspendLayout()
        CType(Me.picDescription, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlCompareOptions
        '
        Me.pnlCompareOptions.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlCompareOptions.Controls.Add(Me.pnlServerSelection)
        Me.pnlCompareOptions.Controls.Add(Me.lblCount)
        Me.pnlCompareOptions.Controls.Add(Me.lblvirtualdirectoryDescription)
        Me.pnlCompareOptions.Controls.Add(Me.lblWholeServerDescription)
        Me.pnlCompareOptions.Controls.Add(Me.lblwebsiteDescription)
        Me.pnlCompareOptions.Controls.Add(Me.chkVitualDirectories)
        Me.pnlCompareOptions.Controls.Add(Me.chkWebSites)
        Me.pnlCompareOptions.Controls.Add(Me.rdoWholeServer)
        Me.pnlCompareOptions.Controls.Add(Me.rdoVirtualDirectory)
        Me.pnlCompareOptions.Controls.Add(Me.rdoWebSites)
        Me.pnlCompareOptions.Location = New System.Drawing.Point(0, 61)
        Me.pnlCompareOptions.Name = "pnlCompareOptions"
        Me.pnlCompareOptions.Size = New System.Drawing.Size(638, 298)
        Me.pnlCompareOptions.TabIndex = 0
        '
        'pnlServerSelection
        '
        Me.pnlServerSelection.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlServerSelection.Controls.Add(Me.pnlWholeServer)
        Me.pnlServerSelection.Controls.Add(Me.chkSelectAll)
        Me.pnlServerSelection.Controls.Add(Me.cmdAddServer)
        Me.pnlServerSelection.Controls.Add(Me.lblBaseline)
        Me.pnlServerSelection.Controls.Add(Me.lblCompare)
        Me.pnlServerSelection.Controls.Add(Me.tvwBaseline)
        Me.pnlServerSelection.Controls.Add(Me.tvwCompare)
        Me.pnlServerSelection.Location = New System.Drawing.Point(-1, -1)
        Me.pnlServerSelection.Name = "pnlServerSelection"
        Me.pnlServerSelection.Size = New System.Drawing.Size(638, 298)
        Me.pnlServerSelection.TabIndex = 9
        '
        'pnlWholeServer
        '
        Me.pnlWholeServer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlWholeServer.Controls.Add(Me.pnlReportSelection)
        Me.pnlWholeServer.Controls.Add(Me.chkSelectWebSiteorVirAll)
        Me.pnlWholeServer.Controls.Add(Me.lblBaselineAndComparedSites)
        Me.pnlWholeServer.Controls.Add(Me.tvwBaselineAndCompare)
        Me.pnlWholeServer.Controls.Add(Me.cmdExcludedFiles)
        Me.pnlWholeServer.Controls.Add(Me.txtCompare)
        Me.pnlWholeServer.Controls.Add(Me.txtBaseline)
        Me.pnlWholeServer.Controls.Add(Me.cmdBrowseForComparisonServer)
        Me.pnlWholeServer.Controls.Add(Me.cmdBrowseForBaselineServer)
        Me.pnlWholeServer.Controls.Add(Me.lblSelectCompareServer)
        Me.pnlWholeServer.Controls.Add(Me.lblSelectBaselineServer)
        Me.pnlWholeServer.Location = New System.Drawing.Point(-1, -1)
        Me.pnlWholeServer.Name = "pnlWholeServer"
        Me.pnlWholeServer.Size = New System.Drawing.Size(638, 298)
        Me.pnlWholeServer.TabIndex = 7
        '
        'pnlReportSelection
        '
        Me.pnlReportSelection.Controls.Add(Me.pnlSummary)
        Me.pnlReportSelection.Controls.Add(Me.tvwVirtualReports)
        Me.pnlReportSelection.Controls.Add(Me.tvwReportSelection)
        Me.pnlReportSelection.Location = New System.Drawing.Point(-1, -1)
        Me.pnlReportSelection.Name = "pnlReportSelection"
        Me.pnlReportSelection.Size = New System.Drawing.Size(638, 298)
        Me.pnlReportSelection.TabIndex = 7
        '
        'pnlSummary
        '
        Me.pnlSummary.Controls.Add(Me.rxtSummary)
        Me.pnlSummary.Location = New System.Drawing.Point(0, 0)
        Me.pnlSummary.Name = "pnlSummary"
        Me.pnlSummary.Size = New System.Drawing.Size(638, 298)
        Me.pnlSummary.TabIndex = 7
        '
        'rxtSummary
        '
        Me.rxtSummary.AutoWordSelection = True
        Me.rxtSummary.BackColor = System.Drawing.Color.Gainsboro
        Me.rxtSummary.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.rxtSummary.Cursor = System.Windows.Forms.Cursors.Default
        Me.rxtSummary.DetectUrls = False
        Me.rxtSummary.EnableAutoDragDrop = True
        Me.rxtSummary.Location = New System.Drawing.Point(2, 2)
        Me.rxtSummary.Name = "rxtSummary"
        Me.rxtSummary.ReadOnly = True
        Me.rxtSummary.Size = New System.Drawing.Size(634, 292)
        Me.rxtSummary.TabIndex = 0
        Me.rxtSummary.TabStop = False
        Me.rxtSummary.Text = ""
        Me.rxtSummary.WordWrap = False
        '
        'tvwVirtualReports
        '
        Me.tvwVirtualReports.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tvwVirtualReports.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwVirtualReports.Location = New System.Drawing.Point(319, 2)
        Me.tvwVirtualReports.Name = "tvwVirtualReports"
        Me.tvwVirtualReports.Size = New System.Drawing.Size(316, 266)
        Me.tvwVirtualReports.TabIndex = 9
        '
        'tvwReportSelection
        '
        Me.tvwReportSelection.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tvwReportSelection.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwReportSelection.Location = New System.Drawing.Point(2, 2)
        Me.tvwReportSelection.Name = "tvwReportSelection"
        Me.tvwReportSelection.Size = New System.Drawing.Size(316, 266)
        Me.tvwReportSelection.TabIndex = 7
        '
        'chkSelectWebSiteorVirAll
        '
        Me.chkSelectWebSiteorVirAll.AutoSize = True
        Me.chkSelectWebSiteorVirAll.Location = New System.Drawing.Point(8, 270)
        Me.chkSelectWebSiteorVirAll.Name = "chkSelectWebSiteorVirAll"
        Me.chkSelectWebSiteorVirAll.Size = New System.Drawing.Size(69, 17)
        Me.chkSelectWebSiteorVirAll.TabIndex = 11
        Me.chkSelectWebSiteorVirAll.Text = "Select &all"
        Me.chkSelectWebSiteorVirAll.UseVisualStyleBackColor = True
        '
        'lblBaselineAndComparedSites
        '
        Me.lblBaselineAndComparedSites.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblBaselineAndComparedSites.Location = New System.Drawing.Point(5, 45)
        Me.lblBaselineAndComparedSites.Name = "lblBaselineAndComparedSites"
        Me.lblBaselineAndComparedSites.Size = New System.Drawing.Size(688, 15)
        Me.lblBaselineAndComparedSites.TabIndex = 10
        Me.lblBaselineAndComparedSites.Text = "Select Web Sites:"
        '
        'tvwBaselineAndCompare
        '
        Me.tvwBaselineAndCompare.Location = New System.Drawing.Point(6, 63)
        Me.tvwBaselineAndCompare.Name = "tvwBaselineAndCompare"
        Me.tvwBaselineAndCompare.Size = New System.Drawing.Size(626, 199)
        Me.tvwBaselineAndCompare.TabIndex = 9
        '
        'cmdExcludedFiles
        '
        Me.cmdExcludedFiles.Location = New System.Drawing.Point(506, 268)
        Me.cmdExcludedFiles.Name = "cmdExcludedFiles"
        Me.cmdExcludedFiles.Size = New System.Drawing.Size(126, 23)
        Me.cmdExcludedFiles.TabIndex = 8
        Me.cmdExcludedFiles.Text = "View Excluded Lists"
        Me.cmdExcludedFiles.UseVisualStyleBackColor = True
        '
        'txtCompare
        '
        Me.txtCompare.Location = New System.Drawing.Point(425, 9)
        Me.txtCompare.Name = "txtCompare"
        Me.txtCompare.ReadOnly = True
        Me.txtCompare.Size = New System.Drawing.Size(163, 20)
        Me.txtCompare.TabIndex = 5
        '
        'txtBaseline
        '
        Me.txtBaseline.Location = New System.Drawing.Point(107, 8)
        Me.txtBaseline.Name = "txtBaseline"
        Me.txtBaseline.ReadOnly = True
        Me.txtBaseline.Size = New System.Drawing.Size(168, 20)
        Me.txtBaseline.TabIndex = 4
        '
        'cmdBrowseForComparisonServer
        '
        Me.cmdBrowseForComparisonServer.Location = New System.Drawing.Point(590, 8)
        Me.cmdBrowseForComparisonServer.Name = "cmdBrowseForComparisonServer"
        Me.cmdBrowseForComparisonServer.Size = New System.Drawing.Size(29, 23)
        Me.cmdBrowseForComparisonServer.TabIndex = 3
        Me.cmdBrowseForComparisonServer.Text = "..."
        Me.cmdBrowseForComparisonServer.UseVisualStyleBackColor = True
        '
        'cmdBrowseForBaselineServer
        '
        Me.cmdBrowseForBaselineServer.Location = New System.Drawing.Point(278, 6)
        Me.cmdBrowseForBaselineServer.Name = "cmdBrowseForBaselineServer"
        Me.cmdBrowseForBaselineServer.Size = New System.Drawing.Size(29, 23)
        Me.cmdBrowseForBaselineServer.TabIndex = 2
        Me.cmdBrowseForBaselineServer.Text = "..."
        Me.cmdBrowseForBaselineServer.UseVisualStyleBackColor = True
        '
        'lblSelectCompareServer
        '
        Me.lblSelectCompareServer.AutoSize = True
        Me.lblSelectCompareServer.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectCompareServer.Location = New System.Drawing.Point(320, 9)
        Me.lblSelectCompareServer.Name = "lblSelectCompareServer"
        Me.lblSelectCompareServer.Size = New System.Drawing.Size(106, 15)
        Me.lblSelectCompareServer.TabIndex = 1
        Me.lblSelectCompareServer.Text = "Compare Server:"
        '
        'lblSelectBaselineServer
        '
        Me.lblSelectBaselineServer.AutoSize = True
        Me.lblSelectBaselineServer.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectBaselineServer.Location = New System.Drawing.Point(3, 7)
        Me.lblSelectBaselineServer.Name = "lblSelectBaselineServer"
        Me.lblSelectBaselineServer.Size = New System.Drawing.Size(96, 15)
        Me.lblSelectBaselineServer.TabIndex = 0
        Me.lblSelectBaselineServer.Text = "Baseline Server:"
        '
        'chkSelectAll
        '
        Me.chkSelectAll.AutoSize = True
        Me.chkSelectAll.Enabled = False
        Me.chkSelectAll.Location = New System.Drawing.Point(327, 268)
        Me.chkSelectAll.Name = "chkSelectAll"
        Me.chkSelectAll.Size = New System.Drawing.Size(69, 17)
        Me.chkSelectAll.TabIndex = 11
        Me.chkSelectAll.Text = "Select &all"
        Me.chkSelectAll.UseVisualStyleBackColor = True
        '
        'cmdAddServer
        '
        Me.cmdAddServer.Image = CType(resources.GetObject("cmdAddServer.Image"), System.Drawing.Image)
        Me.cmdAddServer.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdAddServer.Location = New System.Drawing.Point(547, 268)
        Me.cmdAddServer.Name = "cmdAddServer"
        Me.cmdAddServer.Size = New System.Drawing.Size(86, 23)
        Me.cmdAddServer.TabIndex = 8
        Me.cmdAddServer.Text = "  Servers..."
        Me.cmdAddServer.UseVisualStyleBackColor = True
        '
        'lblBaseline
        '
        Me.lblBaseline.BackColor = System.Drawing.Color.Gainsboro
        Me.lblBaseline.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBaseline.Image = CType(resources.GetObject("lblBaseline.Image"), System.Drawing.Image)
        Me.lblBaseline.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblBaseline.Location = New System.Drawing.Point(3, 2)
        Me.lblBaseline.Name = "lblBaseline"
        Me.lblBaseline.Size = New System.Drawing.Size(317, 15)
        Me.lblBaseline.TabIndex = 10
        Me.lblBaseline.Text = "      Baseline"
        '
        'lblCompare
        '
        Me.lblCompare.BackColor = System.Drawing.Color.Gainsboro
        Me.lblCompare.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompare.Image = CType(resources.GetObject("lblCompare.Image"), System.Drawing.Image)
        Me.lblCompare.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblCompare.Location = New System.Drawing.Point(323, 2)
        Me.lblCompare.Name = "lblCompare"
        Me.lblCompare.Size = New System.Drawing.Size(311, 16)
        Me.lblCompare.TabIndex = 9
        Me.lblCompare.Text = "      Compare"
        '
        'tvwBaseline
        '
        Me.tvwBaseline.Location = New System.Drawing.Point(2, 20)
        Me.tvwBaseline.Name = "tvwBaseline"
        Me.tvwBaseline.Size = New System.Drawing.Size(318, 242)
        Me.tvwBaseline.TabIndex = 7
        '
        'tvwCompare
        '
        Me.tvwCompare.Location = New System.Drawing.Point(325, 20)
        Me.tvwCompare.Name = "tvwCompare"
        Me.tvwCompare.Size = New System.Drawing.Size(309, 242)
        Me.tvwCompare.TabIndex = 8
        '
        'lblCount
        '
        Me.lblCount.AutoSize = True
        Me.lblCount.Location = New System.Drawing.Point(515, 9)
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Size = New System.Drawing.Size(35, 13)
        Me.lblCount.TabIndex = 5
        Me.lblCount.Text = "Count"
        Me.lblCount.Visible = False
        '
        'lblvirtualdirectoryDescription
        '
        Me.lblvirtualdirectoryDescription.BackColor = System.Drawing.SystemColors.Control
        Me.lblvirtualdirectoryDescription.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblvirtualdirectoryDescription.Location = New System.Drawing.Point(45, 102)
        Me.lblvirtualdirectoryDescription.Name = "lblvirtualdirectoryDescription"
        Me.lblvirtualdirectoryDescription.Size = New System.Drawing.Size(575, 36)
        Me.lblvirtualdirectoryDescription.TabIndex = 8
        Me.lblvirtualdirectoryDescription.Text = Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "      Compares multiple virtual directories against the selected baseline virtual di" & _
            "rectory." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'lblWholeServerDescription
        '
        Me.lblWholeServerDescription.BackColor = System.Drawing.SystemColors.Control
        Me.lblWholeServerDescription.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblWholeServerDescription.Location = New System.Drawing.Point(46, 182)
        Me.lblWholeServerDescription.Name = "lblWholeServerDescription"
        Me.lblWholeServerDescription.Size = New System.Drawing.Size(575, 20)
        Me.lblWholeServerDescription.TabIndex = 7
        Me.lblWholeServerDescription.Text = "      Compares all web sites / virtual directories from 2 different IIS servers." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'lblwebsiteDescription
        '
        Me.lblwebsiteDescription.BackColor = System.Drawing.SystemColors.Control
        Me.lblwebsiteDescription.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblwebsiteDescription.Location = New System.Drawing.Point(42, 29)
        Me.lblwebsiteDescription.Name = "lblwebsiteDescription"
        Me.lblwebsiteDescription.Size = New System.Drawing.Size(578, 36)
        Me.lblwebsiteDescription.TabIndex = 6
        Me.lblwebsiteDescription.Text = Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "      Compares multiple web sites against the selected baseline web site." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'chkVitualDirectories
        '
        Me.chkVitualDirectories.AutoSize = True
        Me.chkVitualDirectories.Location = New System.Drawing.Point(73, 229)
        Me.chkVitualDirectories.Name = "chkVitualDirectories"
        Me.chkVitualDirectories.Size = New System.Drawing.Size(108, 17)
        Me.chkVitualDirectories.TabIndex = 4
        Me.chkVitualDirectories.Text = "Virtual Directories"
        Me.chkVitualDirectories.UseVisualStyleBackColor = True
        '
        'chkWebSites
        '
        Me.chkWebSites.AutoSize = True
        Me.chkWebSites.Location = New System.Drawing.Point(73, 208)
        Me.chkWebSites.Name = "chkWebSites"
        Me.chkWebSites.Size = New System.Drawing.Size(75, 17)
        Me.chkWebSites.TabIndex = 3
        Me.chkWebSites.Text = "Web Sites"
        Me.chkWebSites.UseVisualStyleBackColor = True
        '
        'rdoWholeServer
        '
        Me.rdoWholeServer.AutoSize = True
        Me.rdoWholeServer.Location = New System.Drawing.Point(30, 152)
        Me.rdoWholeServer.Name = "rdoWholeServer"
        Me.rdoWholeServer.Size = New System.Drawing.Size(248, 17)
        Me.rdoWholeServer.TabIndex = 2
        Me.rdoWholeServer.TabStop = True
        Me.rdoWholeServer.Text = "Compare a whole IIS server with another server"
        Me.rdoWholeServer.UseVisualStyleBackColor = True
        '
        'rdoVirtualDirectory
        '
        Me.rdoVirtualDirectory.AutoSize = True
        Me.rdoVirtualDirectory.Location = New System.Drawing.Point(30, 78)
        Me.rdoVirtualDirectory.Name = "rdoVirtualDirectory"
        Me.rdoVirtualDirectory.Size = New System.Drawing.Size(302, 17)
        Me.rdoVirtualDirectory.TabIndex = 1
        Me.rdoVirtualDirectory.TabStop = True
        Me.rdoVirtualDirectory.Text = "Compare Virtual Directories with a baseline Virtual Directory"
        Me.rdoVirtualDirectory.UseVisualStyleBackColor = True
        '
        'rdoWebSites
        '
        Me.rdoWebSites.AutoSize = True
        Me.rdoWebSites.Location = New System.Drawing.Point(30, 9)
        Me.rdoWebSites.Name = "rdoWebSites"
        Me.rdoWebSites.Size = New System.Drawing.Size(239, 17)
        Me.rdoWebSites.TabIndex = 0
        Me.rdoWebSites.TabStop = True
        Me.rdoWebSites.Text = "Compare Web Sites with a baseline Web Site"
        Me.rdoWebSites.UseVisualStyleBackColor = True
        '
        'lblDescription
        '
        Me.lblDescription.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.lblDescription.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.Location = New System.Drawing.Point(-1, -1)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(636, 60)
        Me.lblDescription.TabIndex = 0
        '
        'picDescription
        '
        Me.picDescription.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.picDescription.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.picDescription.Image = CType(resources.GetObject("picDescription.Image"), System.Drawing.Image)
        Me.picDescription.Location = New System.Drawing.Point(7, 5)
        Me.picDescription.Name = "picDescription"
        Me.picDescription.Size = New System.Drawing.Size(36, 36)
        Me.picDescription.TabIndex = 1
        Me.picDescription.TabStop = False
        '
        'cmdBack
        '
        Me.cmdBack.Location = New System.Drawing.Point(409, 365)
        Me.cmdBack.Name = "cmdBack"
        Me.cmdBack.Size = New System.Drawing.Size(75, 23)
        Me.cmdBack.TabIndex = 2
        Me.cmdBack.Text = "<<&Back"
        Me.cmdBack.UseVisualStyleBackColor = True
        '
        'cmdNext
        '
        Me.cmdNext.Location = New System.Drawing.Point(486, 365)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.Size = New System.Drawing.Size(75, 23)
        Me.cmdNext.TabIndex = 3
        Me.cmdNext.Text = "&Next>>"
        Me.cmdNext.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(563, 365)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(75, 23)
        Me.cmdClose.TabIndex = 4
        Me.cmdClose.Text = "&Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'lblSteps
        '
        Me.lblSteps.AutoSize = True
        Me.lblSteps.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.lblSteps.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSteps.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblSteps.Location = New System.Drawing.Point(51, 2)
        Me.lblSteps.Name = "lblSteps"
        Me.lblSteps.Size = New System.Drawing.Size(58, 16)
        Me.lblSteps.TabIndex = 5
        Me.lblSteps.Text = "lblsteps"
        '
        'lblStepsDescription
        '
        Me.lblStepsDescription.AutoSize = True
        Me.lblStepsDescription.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.lblStepsDescription.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStepsDescription.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblStepsDescription.Location = New System.Drawing.Point(67, 28)
        Me.lblStepsDescription.Name = "lblStepsDescription"
        Me.lblStepsDescription.Size = New System.Drawing.Size(42, 14)
        Me.lblStepsDescription.TabIndex = 6
        Me.lblStepsDescription.Text = "Label2"
        '
        'imgWebSiteReports
        '
        Me.imgWebSiteReports.ImageStream = CType(resources.GetObject("imgWebSiteReports.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgWebSiteReports.TransparentColor = System.Drawing.Color.Transparent
        Me.imgWebSiteReports.Images.SetKeyName(0, "server")
        Me.imgWebSiteReports.Images.SetKeyName(1, "No server")
        Me.imgWebSiteReports.Images.SetKeyName(2, "WebSite")
        Me.imgWebSiteReports.Images.SetKeyName(3, "Uncheck")
        Me.imgWebSiteReports.Images.SetKeyName(4, "Check")
        Me.imgWebSiteReports.Images.SetKeyName(5, "virtual directory")
        Me.imgWebSiteReports.Images.SetKeyName(6, "Done")
        Me.imgWebSiteReports.Images.SetKeyName(7, "Application Pool.bmp")
        Me.imgWebSiteReports.Images.SetKeyName(8, "Error")
        Me.imgWebSiteReports.Images.SetKeyName(9, "websitereport")
        Me.imgWebSiteReports.Images.SetKeyName(10, "websitesettings")
        Me.imgWebSiteReports.Images.SetKeyName(11, "aspdotnetsettings")
        Me.imgWebSiteReports.Images.SetKeyName(12, "report")
        Me.imgWebSiteReports.Images.SetKeyName(13, "Ok_small")
        '
        'frmComparisonReports
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(639, 391)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlCompareOptions)
        Me.Controls.Add(Me.lblStepsDescription)
        Me.Controls.Add(Me.lblSteps)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdNext)
        Me.Controls.Add(Me.cmdBack)
        Me.Controls.Add(Me.picDescription)
        Me.Controls.Add(Me.lblDescription)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmComparisonReports"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Comparison Reports"
        Me.pnlCompareOptions.ResumeLayout(False)
        Me.pnlCompareOptions.PerformLayout()
        Me.pnlServerSelection.ResumeLayout(False)
        Me.pnlServerSelection.PerformLayout()
        Me.pnlWholeServer.ResumeLayout(False)
        Me.pnlWholeServer.PerformLayout()
        Me.pnlReportSelection.ResumeLayout(False)
        Me.pnlSummary.ResumeLayout(False)
        CType(Me.picDescription, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class

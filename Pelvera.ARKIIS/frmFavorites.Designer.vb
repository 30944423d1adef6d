<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFavorites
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFavorites))
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.tvwFavorites = New System.Windows.Forms.TreeView()
        Me.imgWebSiteReports = New System.Windows.Forms.ImageList(Me.components)
        Me.chkUseGroupName = New System.Windows.Forms.CheckBox()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.lblNumberofWebSites = New System.Windows.Forms.Label()
        Me.cmdAddServer = New System.Windows.Forms.Button()
        Me.lblCount = New System.Windows.Forms.Label()
        Me.cmdRefresh = New System.Windows.Forms.Button()
        Me.toolbarManageWebSites = New System.Windows.Forms.ToolStrip()
        Me.lblGroupName = New System.Windows.Forms.ToolStripLabel()
        Me.cmbGroups = New System.Windows.Forms.ToolStripComboBox()
        Me.toolNew = New System.Windows.Forms.ToolStripButton()
        Me.toolDelete = New System.Windows.Forms.ToolStripButton()
        Me.pnlDescription = New System.Windows.Forms.Panel()
        Me.lblSteps = New System.Windows.Forms.Label()
        Me.toolbarManageWebSites.SuspendLayout()
        Me.pnlDescription.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdClose
        '
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Location = New System.Drawing.Point(387, 372)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(50, 23)
        Me.cmdClose.TabIndex = 24
        Me.cmdClose.Text = "&Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'OK_Button
        '
        Me.OK_Button.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OK_Button.Location = New System.Drawing.Point(331, 372)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(50, 23)
        Me.OK_Button.TabIndex = 23
        Me.OK_Button.Text = "&Save"
        Me.OK_Button.UseVisualStyleBackColor = True
        '
        'tvwFavorites
        '
        Me.tvwFavorites.ImageIndex = 0
        Me.tvwFavorites.ImageList = Me.imgWebSiteReports
        Me.tvwFavorites.Location = New System.Drawing.Point(3, 149)
        Me.tvwFavorites.Name = "tvwFavorites"
        Me.tvwFavorites.SelectedImageIndex = 0
        Me.tvwFavorites.Size = New System.Drawing.Size(394, 197)
        Me.tvwFavorites.TabIndex = 22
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
        Me.imgWebSiteReports.Images.SetKeyName(12, "add")
        Me.imgWebSiteReports.Images.SetKeyName(13, "refresh")
        '
        'chkUseGroupName
        '
        Me.chkUseGroupName.AutoSize = True
        Me.chkUseGroupName.Location = New System.Drawing.Point(9, 378)
        Me.chkUseGroupName.Name = "chkUseGroupName"
        Me.chkUseGroupName.Size = New System.Drawing.Size(192, 17)
        Me.chkUseGroupName.TabIndex = 25
        Me.chkUseGroupName.Text = "Use this group for report generation"
        Me.chkUseGroupName.UseVisualStyleBackColor = True
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(97, 116)
        Me.txtDescription.Multiline = True
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.ReadOnly = True
        Me.txtDescription.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtDescription.Size = New System.Drawing.Size(334, 29)
        Me.txtDescription.TabIndex = 27
        '
        'lblDescription
        '
        Me.lblDescription.AutoSize = True
        Me.lblDescription.Location = New System.Drawing.Point(1, 122)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(95, 13)
        Me.lblDescription.TabIndex = 26
        Me.lblDescription.Text = "Group Description:"
        '
        'lblNumberofWebSites
        '
        Me.lblNumberofWebSites.AutoSize = True
        Me.lblNumberofWebSites.Location = New System.Drawing.Point(6, 355)
        Me.lblNumberofWebSites.Name = "lblNumberofWebSites"
        Me.lblNumberofWebSites.Size = New System.Drawing.Size(157, 13)
        Me.lblNumberofWebSites.TabIndex = 28
        Me.lblNumberofWebSites.Text = "Number of Web Sites selected: "
        '
        'cmdAddServer
        '
        Me.cmdAddServer.ImageKey = "add"
        Me.cmdAddServer.ImageList = Me.imgWebSiteReports
        Me.cmdAddServer.Location = New System.Drawing.Point(401, 151)
        Me.cmdAddServer.Name = "cmdAddServer"
        Me.cmdAddServer.Size = New System.Drawing.Size(32, 24)
        Me.cmdAddServer.TabIndex = 29
        Me.cmdAddServer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdAddServer.UseVisualStyleBackColor = True
        '
        'lblCount
        '
        Me.lblCount.AutoSize = True
        Me.lblCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCount.Location = New System.Drawing.Point(160, 355)
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Size = New System.Drawing.Size(22, 13)
        Me.lblCount.TabIndex = 30
        Me.lblCount.Text = "(0)"
        '
        'cmdRefresh
        '
        Me.cmdRefresh.ImageKey = "refresh"
        Me.cmdRefresh.ImageList = Me.imgWebSiteReports
        Me.cmdRefresh.Location = New System.Drawing.Point(401, 181)
        Me.cmdRefresh.Name = "cmdRefresh"
        Me.cmdRefresh.Size = New System.Drawing.Size(32, 24)
        Me.cmdRefresh.TabIndex = 31
        Me.cmdRefresh.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdRefresh.UseVisualStyleBackColor = True
        '
        'toolbarManageWebSites
        '
        Me.toolbarManageWebSites.Dock = System.Windows.Forms.DockStyle.None
        Me.toolbarManageWebSites.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.toolbarManageWebSites.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblGroupName, Me.cmbGroups, Me.toolNew, Me.toolDelete})
        Me.toolbarManageWebSites.Location = New System.Drawing.Point(3, 78)
        Me.toolbarManageWebSites.Name = "toolbarManageWebSites"
        Me.toolbarManageWebSites.Size = New System.Drawing.Size(439, 25)
        Me.toolbarManageWebSites.TabIndex = 33
        Me.toolbarManageWebSites.Text = "ToolStrip1"
        '
        'lblGroupName
        '
        Me.lblGroupName.AutoSize = False
        Me.lblGroupName.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.lblGroupName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.lblGroupName.Name = "lblGroupName"
        Me.lblGroupName.Size = New System.Drawing.Size(93, 22)
        Me.lblGroupName.Text = "        Group Name: "
        '
        'cmbGroups
        '
        Me.cmbGroups.AutoSize = False
        Me.cmbGroups.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGroups.Name = "cmbGroups"
        Me.cmbGroups.Size = New System.Drawing.Size(230, 23)
        '
        'toolNew
        '
        Me.toolNew.Image = CType(resources.GetObject("toolNew.Image"), System.Drawing.Image)
        Me.toolNew.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolNew.Name = "toolNew"
        Me.toolNew.Size = New System.Drawing.Size(51, 22)
        Me.toolNew.Text = "&New"
        '
        'toolDelete
        '
        Me.toolDelete.Image = CType(resources.GetObject("toolDelete.Image"), System.Drawing.Image)
        Me.toolDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolDelete.Name = "toolDelete"
        Me.toolDelete.Size = New System.Drawing.Size(60, 22)
        Me.toolDelete.Text = "&Delete"
        '
        'pnlDescription
        '
        Me.pnlDescription.BackColor = System.Drawing.Color.White
        Me.pnlDescription.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlDescription.Controls.Add(Me.lblSteps)
        Me.pnlDescription.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDescription.Location = New System.Drawing.Point(0, 0)
        Me.pnlDescription.Name = "pnlDescription"
        Me.pnlDescription.Size = New System.Drawing.Size(441, 70)
        Me.pnlDescription.TabIndex = 32
        '
        'lblSteps
        '
        Me.lblSteps.AutoSize = True
        Me.lblSteps.BackColor = System.Drawing.Color.White
        Me.lblSteps.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSteps.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSteps.Location = New System.Drawing.Point(0, 0)
        Me.lblSteps.Name = "lblSteps"
        Me.lblSteps.Size = New System.Drawing.Size(443, 65)
        Me.lblSteps.TabIndex = 34
        Me.lblSteps.Text = resources.GetString("lblSteps.Text")
        '
        'frmFavorites
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(441, 398)
        Me.Controls.Add(Me.toolbarManageWebSites)
        Me.Controls.Add(Me.pnlDescription)
        Me.Controls.Add(Me.cmdRefresh)
        Me.Controls.Add(Me.lblCount)
        Me.Controls.Add(Me.cmdAddServer)
        Me.Controls.Add(Me.lblNumberofWebSites)
        Me.Controls.Add(Me.txtDescription)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.chkUseGroupName)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.tvwFavorites)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFavorites"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Favorite Groups"
        Me.toolbarManageWebSites.ResumeLayout(False)
        Me.toolbarManageWebSites.PerformLayout()
        Me.pnlDescription.ResumeLayout(False)
        Me.pnlDescription.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents tvwFavorites As System.Windows.Forms.TreeView
    Friend WithEvents chkUseGroupName As System.Windows.Forms.CheckBox
    Friend WithEvents imgWebSiteReports As System.Windows.Forms.ImageList
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lblNumberofWebSites As System.Windows.Forms.Label
    Friend WithEvents cmdAddServer As System.Windows.Forms.Button
    Friend WithEvents lblCount As System.Windows.Forms.Label
    Friend WithEvents cmdRefresh As System.Windows.Forms.Button
    Friend WithEvents toolbarManageWebSites As System.Windows.Forms.ToolStrip
    Friend WithEvents lblGroupName As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cmbGroups As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents toolNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents pnlDescription As System.Windows.Forms.Panel
    Friend WithEvents lblSteps As System.Windows.Forms.Label
End Class

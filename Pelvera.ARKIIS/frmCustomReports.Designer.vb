<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCustomReports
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCustomReports))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdNext = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdBack = New System.Windows.Forms.Button()
        Me.cmdAddColumn = New System.Windows.Forms.Button()
        Me.pnlSummary = New System.Windows.Forms.Panel()
        Me.chkSelectAll = New System.Windows.Forms.CheckBox()
        Me.lblDescriptionforFieldSelection = New System.Windows.Forms.Label()
        Me.txtReportDescription = New System.Windows.Forms.TextBox()
        Me.lblReportDescriptionforSave = New System.Windows.Forms.Label()
        Me.txtReportName = New System.Windows.Forms.TextBox()
        Me.lblReportNameforSave = New System.Windows.Forms.Label()
        Me.summarygrid = New System.Windows.Forms.DataGridView()
        Me.CheckedColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.cmdEditColumns = New System.Windows.Forms.Button()
        Me.pnlDescription = New System.Windows.Forms.Panel()
        Me.lblStepDescription = New System.Windows.Forms.Label()
        Me.lblSteps = New System.Windows.Forms.Label()
        Me.picPowerExport = New System.Windows.Forms.PictureBox()
        Me.pnlAddColumns = New System.Windows.Forms.Panel()
        Me.lblSelectedCustomFields = New System.Windows.Forms.Label()
        Me.lblAvailableCustomFields = New System.Windows.Forms.Label()
        Me.lstSelectedCustomFields = New System.Windows.Forms.ListBox()
        Me.lstAvailableCustomFields = New System.Windows.Forms.ListBox()
        Me.cmdCustomFieldUP = New System.Windows.Forms.Button()
        Me.cmdCustomFieldDown = New System.Windows.Forms.Button()
        Me.cmdCustomFieldLeft = New System.Windows.Forms.Button()
        Me.cmdCustomFieldRight = New System.Windows.Forms.Button()
        Me.columnTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblLine = New System.Windows.Forms.Label()
        Me.lblReportName = New System.Windows.Forms.Label()
        Me.cmbReportTabs = New System.Windows.Forms.ComboBox()
        Me.cmdGoRight = New System.Windows.Forms.Button()
        Me.cmdGoLeft = New System.Windows.Forms.Button()
        Me.cmdGoDown = New System.Windows.Forms.Button()
        Me.cmdGoUp = New System.Windows.Forms.Button()
        Me.lblAvailableFields = New System.Windows.Forms.Label()
        Me.lblSelectedFields = New System.Windows.Forms.Label()
        Me.lblReportType = New System.Windows.Forms.Label()
        Me.cmbReportType = New System.Windows.Forms.ComboBox()
        Me.lstAvailableFields = New System.Windows.Forms.ListBox()
        Me.lstSelectedFields = New System.Windows.Forms.ListBox()
        Me.pnlCustomFieldsSelection = New System.Windows.Forms.Panel()
        Me.pnlSummary.SuspendLayout()
        CType(Me.summarygrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlDescription.SuspendLayout()
        CType(Me.picPowerExport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlAddColumns.SuspendLayout()
        Me.pnlCustomFieldsSelection.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "netcenter.dll_I0007_0409.ico")
        Me.ImageList1.Images.SetKeyName(1, "virtual directory.ico")
        Me.ImageList1.Images.SetKeyName(2, "Application Pool.bmp")
        Me.ImageList1.Images.SetKeyName(3, "Website settings.bmp")
        Me.ImageList1.Images.SetKeyName(4, "aspdotnet settings.ico")
        Me.ImageList1.Images.SetKeyName(5, "Export menu.gif")
        '
        'cmdNext
        '
        Me.cmdNext.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNext.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdNext.Location = New System.Drawing.Point(417, 332)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.Size = New System.Drawing.Size(72, 24)
        Me.cmdNext.TabIndex = 14
        Me.cmdNext.Text = "&Next >"
        Me.cmdNext.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.Location = New System.Drawing.Point(491, 332)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(72, 24)
        Me.cmdClose.TabIndex = 17
        Me.cmdClose.Text = "&Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cmdBack
        '
        Me.cmdBack.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdBack.Location = New System.Drawing.Point(343, 332)
        Me.cmdBack.Name = "cmdBack"
        Me.cmdBack.Size = New System.Drawing.Size(72, 24)
        Me.cmdBack.TabIndex = 24
        Me.cmdBack.Text = "< &Back"
        Me.cmdBack.UseVisualStyleBackColor = True
        '
        'cmdAddColumn
        '
        Me.cmdAddColumn.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.cmdAddColumn.Location = New System.Drawing.Point(128, 218)
        Me.cmdAddColumn.Name = "cmdAddColumn"
        Me.cmdAddColumn.Size = New System.Drawing.Size(97, 22)
        Me.cmdAddColumn.TabIndex = 27
        Me.cmdAddColumn.Text = "Add/Edit Field"
        Me.cmdAddColumn.UseVisualStyleBackColor = True
        '
        'pnlSummary
        '
        Me.pnlSummary.Controls.Add(Me.chkSelectAll)
        Me.pnlSummary.Controls.Add(Me.lblDescriptionforFieldSelection)
        Me.pnlSummary.Controls.Add(Me.txtReportDescription)
        Me.pnlSummary.Controls.Add(Me.lblReportDescriptionforSave)
        Me.pnlSummary.Controls.Add(Me.txtReportName)
        Me.pnlSummary.Controls.Add(Me.lblReportNameforSave)
        Me.pnlSummary.Controls.Add(Me.summarygrid)
        Me.pnlSummary.Location = New System.Drawing.Point(4, 75)
        Me.pnlSummary.Name = "pnlSummary"
        Me.pnlSummary.Size = New System.Drawing.Size(561, 245)
        Me.pnlSummary.TabIndex = 4
        Me.pnlSummary.Visible = False
        '
        'chkSelectAll
        '
        Me.chkSelectAll.AutoSize = True
        Me.chkSelectAll.Checked = True
        Me.chkSelectAll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSelectAll.Location = New System.Drawing.Point(15, 223)
        Me.chkSelectAll.Name = "chkSelectAll"
        Me.chkSelectAll.Size = New System.Drawing.Size(70, 17)
        Me.chkSelectAll.TabIndex = 6
        Me.chkSelectAll.Text = "Select &All"
        Me.chkSelectAll.UseVisualStyleBackColor = True
        Me.chkSelectAll.Visible = False
        '
        'lblDescriptionforFieldSelection
        '
        Me.lblDescriptionforFieldSelection.AutoSize = True
        Me.lblDescriptionforFieldSelection.Location = New System.Drawing.Point(12, 81)
        Me.lblDescriptionforFieldSelection.Name = "lblDescriptionforFieldSelection"
        Me.lblDescriptionforFieldSelection.Size = New System.Drawing.Size(78, 13)
        Me.lblDescriptionforFieldSelection.TabIndex = 5
        Me.lblDescriptionforFieldSelection.Text = "Report Field(s):"
        Me.lblDescriptionforFieldSelection.Visible = False
        '
        'txtReportDescription
        '
        Me.txtReportDescription.Location = New System.Drawing.Point(112, 45)
        Me.txtReportDescription.Name = "txtReportDescription"
        Me.txtReportDescription.Size = New System.Drawing.Size(403, 20)
        Me.txtReportDescription.TabIndex = 4
        '
        'lblReportDescriptionforSave
        '
        Me.lblReportDescriptionforSave.AutoSize = True
        Me.lblReportDescriptionforSave.Location = New System.Drawing.Point(11, 45)
        Me.lblReportDescriptionforSave.Name = "lblReportDescriptionforSave"
        Me.lblReportDescriptionforSave.Size = New System.Drawing.Size(98, 13)
        Me.lblReportDescriptionforSave.TabIndex = 3
        Me.lblReportDescriptionforSave.Text = "Report Description:"
        '
        'txtReportName
        '
        Me.txtReportName.Location = New System.Drawing.Point(112, 12)
        Me.txtReportName.MaxLength = 50
        Me.txtReportName.Name = "txtReportName"
        Me.txtReportName.ShortcutsEnabled = False
        Me.txtReportName.Size = New System.Drawing.Size(226, 20)
        Me.txtReportName.TabIndex = 2
        '
        'lblReportNameforSave
        '
        Me.lblReportNameforSave.AutoSize = True
        Me.lblReportNameforSave.Location = New System.Drawing.Point(12, 15)
        Me.lblReportNameforSave.Name = "lblReportNameforSave"
        Me.lblReportNameforSave.Size = New System.Drawing.Size(73, 13)
        Me.lblReportNameforSave.TabIndex = 1
        Me.lblReportNameforSave.Text = "Report Name:"
        '
        'summarygrid
        '
        Me.summarygrid.AllowUserToAddRows = False
        Me.summarygrid.AllowUserToDeleteRows = False
        Me.summarygrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.summarygrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.summarygrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.summarygrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CheckedColumn, Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.summarygrid.DefaultCellStyle = DataGridViewCellStyle2
        Me.summarygrid.Location = New System.Drawing.Point(15, 97)
        Me.summarygrid.Name = "summarygrid"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.NullValue = Nothing
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.summarygrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.summarygrid.RowHeadersVisible = False
        Me.summarygrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        Me.summarygrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.summarygrid.Size = New System.Drawing.Size(527, 120)
        Me.summarygrid.TabIndex = 0
        Me.summarygrid.Visible = False
        '
        'CheckedColumn
        '
        Me.CheckedColumn.FalseValue = "False"
        Me.CheckedColumn.FillWeight = 11.62617!
        ' Mono refuses Popup on a check box column.
        Me.CheckedColumn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CheckedColumn.HeaderText = ""
        Me.CheckedColumn.IndeterminateValue = ""
        Me.CheckedColumn.Name = "CheckedColumn"
        Me.CheckedColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.CheckedColumn.TrueValue = "True"
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.FillWeight = 185.0499!
        Me.DataGridViewTextBoxColumn1.HeaderText = "Custom Field(s)"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
        Me.DataGridViewTextBoxColumn2.FillWeight = 185.0499!
        Me.DataGridViewTextBoxColumn2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.DataGridViewTextBoxColumn2.HeaderText = "Values"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'cmdEditColumns
        '
        Me.cmdEditColumns.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.cmdEditColumns.Location = New System.Drawing.Point(288, 529)
        Me.cmdEditColumns.Name = "cmdEditColumns"
        Me.cmdEditColumns.Size = New System.Drawing.Size(97, 26)
        Me.cmdEditColumns.TabIndex = 30
        Me.cmdEditColumns.Text = "Column(s)"
        Me.cmdEditColumns.UseVisualStyleBackColor = True
        '
        'pnlDescription
        '
        Me.pnlDescription.BackColor = System.Drawing.Color.White
        Me.pnlDescription.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlDescription.Controls.Add(Me.lblStepDescription)
        Me.pnlDescription.Controls.Add(Me.lblSteps)
        Me.pnlDescription.Controls.Add(Me.picPowerExport)
        Me.pnlDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlDescription.Location = New System.Drawing.Point(-7, 2)
        Me.pnlDescription.Name = "pnlDescription"
        Me.pnlDescription.Size = New System.Drawing.Size(618, 71)
        Me.pnlDescription.TabIndex = 20
        '
        'lblStepDescription
        '
        Me.lblStepDescription.AutoSize = True
        Me.lblStepDescription.BackColor = System.Drawing.Color.White
        Me.lblStepDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStepDescription.Location = New System.Drawing.Point(60, 25)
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
        Me.lblSteps.Location = New System.Drawing.Point(47, 6)
        Me.lblSteps.Name = "lblSteps"
        Me.lblSteps.Size = New System.Drawing.Size(177, 16)
        Me.lblSteps.TabIndex = 11
        Me.lblSteps.Text = "Step 1 of 6 : Report selection"
        '
        'picPowerExport
        '
        Me.picPowerExport.BackColor = System.Drawing.Color.White
        Me.picPowerExport.ErrorImage = CType(resources.GetObject("picPowerExport.ErrorImage"), System.Drawing.Image)
        Me.picPowerExport.Image = CType(resources.GetObject("picPowerExport.Image"), System.Drawing.Image)
        Me.picPowerExport.InitialImage = CType(resources.GetObject("picPowerExport.InitialImage"), System.Drawing.Image)
        Me.picPowerExport.Location = New System.Drawing.Point(11, 16)
        Me.picPowerExport.Name = "picPowerExport"
        Me.picPowerExport.Size = New System.Drawing.Size(32, 31)
        Me.picPowerExport.TabIndex = 10
        Me.picPowerExport.TabStop = False
        '
        'pnlAddColumns
        '
        Me.pnlAddColumns.Controls.Add(Me.lblSelectedCustomFields)
        Me.pnlAddColumns.Controls.Add(Me.lblAvailableCustomFields)
        Me.pnlAddColumns.Controls.Add(Me.lstSelectedCustomFields)
        Me.pnlAddColumns.Controls.Add(Me.lstAvailableCustomFields)
        Me.pnlAddColumns.Controls.Add(Me.cmdCustomFieldUP)
        Me.pnlAddColumns.Controls.Add(Me.cmdCustomFieldDown)
        Me.pnlAddColumns.Controls.Add(Me.cmdCustomFieldLeft)
        Me.pnlAddColumns.Controls.Add(Me.cmdCustomFieldRight)
        Me.pnlAddColumns.Controls.Add(Me.cmdAddColumn)
        Me.pnlAddColumns.Location = New System.Drawing.Point(4, 75)
        Me.pnlAddColumns.Name = "pnlAddColumns"
        Me.pnlAddColumns.Size = New System.Drawing.Size(561, 245)
        Me.pnlAddColumns.TabIndex = 33
        '
        'lblSelectedCustomFields
        '
        Me.lblSelectedCustomFields.AutoSize = True
        Me.lblSelectedCustomFields.Location = New System.Drawing.Point(284, 12)
        Me.lblSelectedCustomFields.Name = "lblSelectedCustomFields"
        Me.lblSelectedCustomFields.Size = New System.Drawing.Size(117, 13)
        Me.lblSelectedCustomFields.TabIndex = 43
        Me.lblSelectedCustomFields.Text = "Selected Custom Fields"
        '
        'lblAvailableCustomFields
        '
        Me.lblAvailableCustomFields.AutoSize = True
        Me.lblAvailableCustomFields.Location = New System.Drawing.Point(9, 11)
        Me.lblAvailableCustomFields.Name = "lblAvailableCustomFields"
        Me.lblAvailableCustomFields.Size = New System.Drawing.Size(118, 13)
        Me.lblAvailableCustomFields.TabIndex = 42
        Me.lblAvailableCustomFields.Text = "Available Custom Fields"
        '
        'lstSelectedCustomFields
        '
        Me.lstSelectedCustomFields.FormattingEnabled = True
        Me.lstSelectedCustomFields.IntegralHeight = False
        Me.lstSelectedCustomFields.Location = New System.Drawing.Point(285, 28)
        Me.lstSelectedCustomFields.Name = "lstSelectedCustomFields"
        Me.lstSelectedCustomFields.Size = New System.Drawing.Size(214, 184)
        Me.lstSelectedCustomFields.TabIndex = 41
        '
        'lstAvailableCustomFields
        '
        Me.lstAvailableCustomFields.FormattingEnabled = True
        Me.lstAvailableCustomFields.IntegralHeight = False
        Me.lstAvailableCustomFields.Location = New System.Drawing.Point(9, 28)
        Me.lstAvailableCustomFields.Name = "lstAvailableCustomFields"
        Me.lstAvailableCustomFields.Size = New System.Drawing.Size(214, 184)
        Me.lstAvailableCustomFields.TabIndex = 40
        '
        'cmdCustomFieldUP
        '
        Me.cmdCustomFieldUP.Image = CType(resources.GetObject("cmdCustomFieldUP.Image"), System.Drawing.Image)
        Me.cmdCustomFieldUP.Location = New System.Drawing.Point(509, 75)
        Me.cmdCustomFieldUP.Name = "cmdCustomFieldUP"
        Me.cmdCustomFieldUP.Size = New System.Drawing.Size(34, 26)
        Me.cmdCustomFieldUP.TabIndex = 39
        Me.cmdCustomFieldUP.UseVisualStyleBackColor = True
        '
        'cmdCustomFieldDown
        '
        Me.cmdCustomFieldDown.Image = CType(resources.GetObject("cmdCustomFieldDown.Image"), System.Drawing.Image)
        Me.cmdCustomFieldDown.Location = New System.Drawing.Point(511, 125)
        Me.cmdCustomFieldDown.Name = "cmdCustomFieldDown"
        Me.cmdCustomFieldDown.Size = New System.Drawing.Size(34, 26)
        Me.cmdCustomFieldDown.TabIndex = 38
        Me.cmdCustomFieldDown.UseVisualStyleBackColor = True
        '
        'cmdCustomFieldLeft
        '
        Me.cmdCustomFieldLeft.Image = CType(resources.GetObject("cmdCustomFieldLeft.Image"), System.Drawing.Image)
        Me.cmdCustomFieldLeft.Location = New System.Drawing.Point(239, 124)
        Me.cmdCustomFieldLeft.Name = "cmdCustomFieldLeft"
        Me.cmdCustomFieldLeft.Size = New System.Drawing.Size(34, 26)
        Me.cmdCustomFieldLeft.TabIndex = 37
        Me.cmdCustomFieldLeft.UseVisualStyleBackColor = True
        '
        'cmdCustomFieldRight
        '
        Me.cmdCustomFieldRight.Image = CType(resources.GetObject("cmdCustomFieldRight.Image"), System.Drawing.Image)
        Me.cmdCustomFieldRight.Location = New System.Drawing.Point(238, 75)
        Me.cmdCustomFieldRight.Name = "cmdCustomFieldRight"
        Me.cmdCustomFieldRight.Size = New System.Drawing.Size(34, 26)
        Me.cmdCustomFieldRight.TabIndex = 36
        Me.cmdCustomFieldRight.UseVisualStyleBackColor = True
        '
        'columnTip
        '
        Me.columnTip.IsBalloon = True
        Me.columnTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.columnTip.ToolTipTitle = "The file name cannot contain the invalid character."
        '
        'lblLine
        '
        Me.lblLine.AutoSize = True
        Me.lblLine.Location = New System.Drawing.Point(-8, 315)
        Me.lblLine.Name = "lblLine"
        Me.lblLine.Size = New System.Drawing.Size(583, 13)
        Me.lblLine.TabIndex = 36
        Me.lblLine.Text = "________________________________________________________________________________________________"
        '
        'lblReportName
        '
        Me.lblReportName.AutoSize = True
        Me.lblReportName.Location = New System.Drawing.Point(6, 38)
        Me.lblReportName.Name = "lblReportName"
        Me.lblReportName.Size = New System.Drawing.Size(73, 13)
        Me.lblReportName.TabIndex = 2
        Me.lblReportName.Text = "Report Name:"
        '
        'cmbReportTabs
        '
        Me.cmbReportTabs.Enabled = False
        Me.cmbReportTabs.FormattingEnabled = True
        Me.cmbReportTabs.Items.AddRange(New Object() {"General"})
        Me.cmbReportTabs.Location = New System.Drawing.Point(90, 35)
        Me.cmbReportTabs.Name = "cmbReportTabs"
        Me.cmbReportTabs.Size = New System.Drawing.Size(244, 21)
        Me.cmbReportTabs.TabIndex = 3
        '
        'cmdGoRight
        '
        Me.cmdGoRight.Image = CType(resources.GetObject("cmdGoRight.Image"), System.Drawing.Image)
        Me.cmdGoRight.Location = New System.Drawing.Point(237, 118)
        Me.cmdGoRight.Name = "cmdGoRight"
        Me.cmdGoRight.Size = New System.Drawing.Size(34, 26)
        Me.cmdGoRight.TabIndex = 4
        Me.cmdGoRight.UseVisualStyleBackColor = True
        '
        'cmdGoLeft
        '
        Me.cmdGoLeft.Image = CType(resources.GetObject("cmdGoLeft.Image"), System.Drawing.Image)
        Me.cmdGoLeft.Location = New System.Drawing.Point(237, 167)
        Me.cmdGoLeft.Name = "cmdGoLeft"
        Me.cmdGoLeft.Size = New System.Drawing.Size(34, 26)
        Me.cmdGoLeft.TabIndex = 5
        Me.cmdGoLeft.UseVisualStyleBackColor = True
        '
        'cmdGoDown
        '
        Me.cmdGoDown.Image = CType(resources.GetObject("cmdGoDown.Image"), System.Drawing.Image)
        Me.cmdGoDown.Location = New System.Drawing.Point(508, 167)
        Me.cmdGoDown.Name = "cmdGoDown"
        Me.cmdGoDown.Size = New System.Drawing.Size(34, 26)
        Me.cmdGoDown.TabIndex = 8
        Me.cmdGoDown.UseVisualStyleBackColor = True
        '
        'cmdGoUp
        '
        Me.cmdGoUp.Image = CType(resources.GetObject("cmdGoUp.Image"), System.Drawing.Image)
        Me.cmdGoUp.Location = New System.Drawing.Point(507, 118)
        Me.cmdGoUp.Name = "cmdGoUp"
        Me.cmdGoUp.Size = New System.Drawing.Size(34, 26)
        Me.cmdGoUp.TabIndex = 9
        Me.cmdGoUp.UseVisualStyleBackColor = True
        '
        'lblAvailableFields
        '
        Me.lblAvailableFields.AutoSize = True
        Me.lblAvailableFields.Location = New System.Drawing.Point(6, 67)
        Me.lblAvailableFields.Name = "lblAvailableFields"
        Me.lblAvailableFields.Size = New System.Drawing.Size(80, 13)
        Me.lblAvailableFields.TabIndex = 10
        Me.lblAvailableFields.Text = "Available Fields"
        '
        'lblSelectedFields
        '
        Me.lblSelectedFields.AutoSize = True
        Me.lblSelectedFields.Location = New System.Drawing.Point(286, 67)
        Me.lblSelectedFields.Name = "lblSelectedFields"
        Me.lblSelectedFields.Size = New System.Drawing.Size(79, 13)
        Me.lblSelectedFields.TabIndex = 11
        Me.lblSelectedFields.Text = "Selected Fields"
        '
        'lblReportType
        '
        Me.lblReportType.AutoSize = True
        Me.lblReportType.Location = New System.Drawing.Point(6, 8)
        Me.lblReportType.Name = "lblReportType"
        Me.lblReportType.Size = New System.Drawing.Size(69, 13)
        Me.lblReportType.TabIndex = 12
        Me.lblReportType.Text = "Report Type:"
        '
        'cmbReportType
        '
        Me.cmbReportType.Enabled = False
        Me.cmbReportType.FormattingEnabled = True
        Me.cmbReportType.Items.AddRange(New Object() {"Web Site", "Application", "Virtual Directory", "Application Pool"})
        Me.cmbReportType.Location = New System.Drawing.Point(90, 5)
        Me.cmbReportType.Name = "cmbReportType"
        Me.cmbReportType.Size = New System.Drawing.Size(244, 21)
        Me.cmbReportType.TabIndex = 13
        '
        'lstAvailableFields
        '
        Me.lstAvailableFields.FormattingEnabled = True
        Me.lstAvailableFields.IntegralHeight = False
        Me.lstAvailableFields.Items.AddRange(New Object() {"Type", "IP Address", "TCP Port", "Host Header Name", "Binding Information", "Physical Path", "Physical Path Credentials", "Physical Path Credentials Logon Type", "Start Automatically", "Application Pool", "Connection Timeout (seconds)", "Maximum Bandwidth (Bytes/second)", "Maximum Concurrent Connections", "State"})
        Me.lstAvailableFields.Location = New System.Drawing.Point(5, 84)
        Me.lstAvailableFields.Name = "lstAvailableFields"
        Me.lstAvailableFields.Size = New System.Drawing.Size(214, 153)
        Me.lstAvailableFields.TabIndex = 34
        '
        'lstSelectedFields
        '
        Me.lstSelectedFields.FormattingEnabled = True
        Me.lstSelectedFields.IntegralHeight = False
        Me.lstSelectedFields.Items.AddRange(New Object() {"Server name", "Web Site Name", "Site Index"})
        Me.lstSelectedFields.Location = New System.Drawing.Point(287, 83)
        Me.lstSelectedFields.Name = "lstSelectedFields"
        Me.lstSelectedFields.Size = New System.Drawing.Size(214, 154)
        Me.lstSelectedFields.TabIndex = 35
        '
        'pnlCustomFieldsSelection
        '
        Me.pnlCustomFieldsSelection.Controls.Add(Me.lstSelectedFields)
        Me.pnlCustomFieldsSelection.Controls.Add(Me.lstAvailableFields)
        Me.pnlCustomFieldsSelection.Controls.Add(Me.cmbReportType)
        Me.pnlCustomFieldsSelection.Controls.Add(Me.lblReportType)
        Me.pnlCustomFieldsSelection.Controls.Add(Me.lblSelectedFields)
        Me.pnlCustomFieldsSelection.Controls.Add(Me.lblAvailableFields)
        Me.pnlCustomFieldsSelection.Controls.Add(Me.cmdGoUp)
        Me.pnlCustomFieldsSelection.Controls.Add(Me.cmdGoDown)
        Me.pnlCustomFieldsSelection.Controls.Add(Me.cmdGoLeft)
        Me.pnlCustomFieldsSelection.Controls.Add(Me.cmdGoRight)
        Me.pnlCustomFieldsSelection.Controls.Add(Me.cmbReportTabs)
        Me.pnlCustomFieldsSelection.Controls.Add(Me.lblReportName)
        Me.pnlCustomFieldsSelection.Location = New System.Drawing.Point(4, 75)
        Me.pnlCustomFieldsSelection.Name = "pnlCustomFieldsSelection"
        Me.pnlCustomFieldsSelection.Size = New System.Drawing.Size(561, 245)
        Me.pnlCustomFieldsSelection.TabIndex = 34
        '
        'frmCustomReports
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(568, 358)
        Me.Controls.Add(Me.pnlSummary)
        Me.Controls.Add(Me.pnlAddColumns)
        Me.Controls.Add(Me.pnlCustomFieldsSelection)
        Me.Controls.Add(Me.lblLine)
        Me.Controls.Add(Me.cmdEditColumns)
        Me.Controls.Add(Me.cmdBack)
        Me.Controls.Add(Me.pnlDescription)
        Me.Controls.Add(Me.cmdNext)
        Me.Controls.Add(Me.cmdClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCustomReports"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Create Custom Reports Wizard"
        Me.pnlSummary.ResumeLayout(False)
        Me.pnlSummary.PerformLayout()
        CType(Me.summarygrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlDescription.ResumeLayout(False)
        Me.pnlDescription.PerformLayout()
        CType(Me.picPowerExport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlAddColumns.ResumeLayout(False)
        Me.pnlAddColumns.PerformLayout()
        Me.pnlCustomFieldsSelection.ResumeLayout(False)
        Me.pnlCustomFieldsSelection.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents cmdNext As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdBack As System.Windows.Forms.Button
    Friend WithEvents cmdAddColumn As System.Windows.Forms.Button
    Friend WithEvents pnlSummary As System.Windows.Forms.Panel
    Friend WithEvents summarygrid As System.Windows.Forms.DataGridView
    Friend WithEvents cmdEditColumns As System.Windows.Forms.Button
    Friend WithEvents pnlDescription As System.Windows.Forms.Panel
    Friend WithEvents pnlAddColumns As System.Windows.Forms.Panel
    Friend WithEvents picPowerExport As System.Windows.Forms.PictureBox
    Friend WithEvents lblStepDescription As System.Windows.Forms.Label
    Friend WithEvents lblSteps As System.Windows.Forms.Label
    Friend WithEvents txtReportDescription As System.Windows.Forms.TextBox
    Friend WithEvents lblReportDescriptionforSave As System.Windows.Forms.Label
    Friend WithEvents txtReportName As System.Windows.Forms.TextBox
    Friend WithEvents lblReportNameforSave As System.Windows.Forms.Label
    Friend WithEvents lblDescriptionforFieldSelection As System.Windows.Forms.Label
    Friend WithEvents columnTip As System.Windows.Forms.ToolTip
    Friend WithEvents chkSelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents CheckedColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents lblLine As System.Windows.Forms.Label
    Friend WithEvents lblSelectedCustomFields As System.Windows.Forms.Label
    Friend WithEvents lblAvailableCustomFields As System.Windows.Forms.Label
    Friend WithEvents lstSelectedCustomFields As System.Windows.Forms.ListBox
    Friend WithEvents lstAvailableCustomFields As System.Windows.Forms.ListBox
    Friend WithEvents cmdCustomFieldUP As System.Windows.Forms.Button
    Friend WithEvents cmdCustomFieldDown As System.Windows.Forms.Button
    Friend WithEvents cmdCustomFieldLeft As System.Windows.Forms.Button
    Friend WithEvents cmdCustomFieldRight As System.Windows.Forms.Button
    Friend WithEvents lblReportName As System.Windows.Forms.Label
    Friend WithEvents cmbReportTabs As System.Windows.Forms.ComboBox
    Friend WithEvents cmdGoRight As System.Windows.Forms.Button
    Friend WithEvents cmdGoLeft As System.Windows.Forms.Button
    Friend WithEvents cmdGoDown As System.Windows.Forms.Button
    Friend WithEvents cmdGoUp As System.Windows.Forms.Button
    Friend WithEvents lblAvailableFields As System.Windows.Forms.Label
    Friend WithEvents lblSelectedFields As System.Windows.Forms.Label
    Friend WithEvents lblReportType As System.Windows.Forms.Label
    Friend WithEvents cmbReportType As System.Windows.Forms.ComboBox
    Friend WithEvents lstAvailableFields As System.Windows.Forms.ListBox
    Friend WithEvents lstSelectedFields As System.Windows.Forms.ListBox
    Friend WithEvents pnlCustomFieldsSelection As System.Windows.Forms.Panel
End Class

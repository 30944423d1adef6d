Partial Class frmPowerExport
    Inherits System.Windows.Forms.Form

    Friend WithEvents tvwReports As System.Windows.Forms.TreeView
    Friend WithEvents imgWebSiteReports As System.Windows.Forms.ImageList
    Friend WithEvents cmdBack As System.Windows.Forms.Button
    Friend WithEvents cmdNext As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents lblSteps As System.Windows.Forms.Label
    Friend WithEvents picPowerExport As System.Windows.Forms.PictureBox
    Friend WithEvents lblStepDescription As System.Windows.Forms.Label
    Friend WithEvents picDescription As System.Windows.Forms.PictureBox
    Friend WithEvents imgBuiltinReports As System.Windows.Forms.ImageList
    Friend WithEvents imgApplicationPoolReports As System.Windows.Forms.ImageList
    Friend WithEvents lblPrint As System.Windows.Forms.Label
    Friend WithEvents chkPrint As System.Windows.Forms.CheckBox
    Friend WithEvents rdoPDF As System.Windows.Forms.RadioButton
    Friend WithEvents rdoCSV As System.Windows.Forms.RadioButton
    Friend WithEvents cmbPrint As System.Windows.Forms.ComboBox
    Friend WithEvents lblDescriptionTitle As System.Windows.Forms.Label
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lstFields As System.Windows.Forms.ListView
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblFieldTitle As System.Windows.Forms.Label
    Friend WithEvents pnlSelectServer As System.Windows.Forms.Panel
    Friend WithEvents cmdAddSiteorDirectory As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pnlFilter As System.Windows.Forms.Panel
    Friend WithEvents lblFilterLine As System.Windows.Forms.Label
    Friend WithEvents Filterdatagrid As System.Windows.Forms.DataGridView
    Friend WithEvents pnlExport As System.Windows.Forms.Panel
    Friend WithEvents lblExportLine As System.Windows.Forms.Label
    Friend WithEvents rdoTIFF As System.Windows.Forms.RadioButton
    Friend WithEvents chkExportSubFolder As System.Windows.Forms.CheckBox
    Friend WithEvents rdoXLS As System.Windows.Forms.RadioButton
    Friend WithEvents rdoMDB As System.Windows.Forms.RadioButton
    Friend WithEvents rdoHTML As System.Windows.Forms.RadioButton
    Friend WithEvents lblExportType As System.Windows.Forms.Label
    Friend WithEvents cmdBrowseFolder As System.Windows.Forms.Button
    Friend WithEvents txtExportPath As System.Windows.Forms.TextBox
    Friend WithEvents lblExportPath As System.Windows.Forms.Label
    Friend WithEvents chkExport As System.Windows.Forms.CheckBox
    Friend WithEvents pnlTask1 As System.Windows.Forms.Panel
    Friend WithEvents pnlGroupBox As System.Windows.Forms.Panel
    Friend WithEvents grpMonthly As System.Windows.Forms.GroupBox
    Friend WithEvents cmdSelectMonths As System.Windows.Forms.Button
    Friend WithEvents lblMonths2 As System.Windows.Forms.Label
    Friend WithEvents cmbWeekDay As System.Windows.Forms.ComboBox
    Friend WithEvents cmbWeeks As System.Windows.Forms.ComboBox
    Friend WithEvents rdoMonths As System.Windows.Forms.RadioButton
    Friend WithEvents rdoDay As System.Windows.Forms.RadioButton
    Friend WithEvents lblMonths1 As System.Windows.Forms.Label
    Friend WithEvents numMonths As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblScheduleProperties As System.Windows.Forms.Label
    Friend WithEvents grpWeekly As System.Windows.Forms.GroupBox
    Friend WithEvents chkSun As System.Windows.Forms.CheckBox
    Friend WithEvents chkSat As System.Windows.Forms.CheckBox
    Friend WithEvents chkFri As System.Windows.Forms.CheckBox
    Friend WithEvents chkThu As System.Windows.Forms.CheckBox
    Friend WithEvents chkWed As System.Windows.Forms.CheckBox
    Friend WithEvents chkTue As System.Windows.Forms.CheckBox
    Friend WithEvents chkMon As System.Windows.Forms.CheckBox
    Friend WithEvents lblWeeks As System.Windows.Forms.Label
    Friend WithEvents numWeekly As System.Windows.Forms.NumericUpDown

    ''' <summary>
    ''' Lays out the six steps of the wizard: a header (step, description), one panel per step in
    ''' the same place (step 1 is the report tree with its description; 2 the servers and sites; 3
    ''' the filters; 4 export and print; 5 the task and its schedule, the schedule kinds nested so
    ''' the innermost visible one shows; 6 the summary), and Back / Next / Cancel.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.imgWebSiteReports = New System.Windows.Forms.ImageList(Me.components)
        Me.imgBuiltinReports = New System.Windows.Forms.ImageList(Me.components)
        Me.imgApplicationPoolReports = New System.Windows.Forms.ImageList(Me.components)
        Me.imgVirtualDirectoryReports = New System.Windows.Forms.ImageList(Me.components)
        Me.tltValidExportPath = New System.Windows.Forms.ToolTip(Me.components)
        Me.BrowseForFolder = New System.Windows.Forms.FolderBrowserDialog()
        ' The art is missing: a blank first image, and the two marks of the items chosen in step 2
        ' (virtual directories, applications) drawn as check boxes.
        For Each mark As String In New String() {"", "Uncheck", "Check"}
            Dim glyph As New System.Drawing.Bitmap(16, 16)
            Using canvas As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(glyph)
                If mark <> "" Then System.Windows.Forms.ControlPaint.DrawCheckBox(canvas, 1, 1, 13, 13, If(mark = "Check", System.Windows.Forms.ButtonState.Checked, System.Windows.Forms.ButtonState.Normal))
            End Using
            Me.imgWebSiteReports.Images.Add(mark, glyph)
        Next
        Me.picPowerExport = New System.Windows.Forms.PictureBox() : Me.picDescription = New System.Windows.Forms.PictureBox()
        Me.lblSteps = New System.Windows.Forms.Label() : Me.lblStepDescription = New System.Windows.Forms.Label() : Me.lblCount = New System.Windows.Forms.Label()
        Me.tvwReports = New System.Windows.Forms.TreeView() : Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblDescriptionTitle = New System.Windows.Forms.Label() : Me.lblDescription = New System.Windows.Forms.Label()
        Me.lblFieldTitle = New System.Windows.Forms.Label() : Me.lstFields = New System.Windows.Forms.ListView()
        Me.pnlSelectServer = New System.Windows.Forms.Panel() : Me.Label1 = New System.Windows.Forms.Label()
        Me.tvwWebSiteCollection = New System.Windows.Forms.TreeView() : Me.cmdAddSiteorDirectory = New System.Windows.Forms.Button()
        Me.pnlFilter = New System.Windows.Forms.Panel() : Me.lblFilterLine = New System.Windows.Forms.Label() : Me.Filterdatagrid = New System.Windows.Forms.DataGridView()
        Me.pnlExport = New System.Windows.Forms.Panel() : Me.chkExport = New System.Windows.Forms.CheckBox() : Me.lblExportType = New System.Windows.Forms.Label()
        Me.rdoHTML = New System.Windows.Forms.RadioButton() : Me.rdoCSV = New System.Windows.Forms.RadioButton() : Me.rdoMDB = New System.Windows.Forms.RadioButton()
        Me.rdoPDF = New System.Windows.Forms.RadioButton() : Me.rdoTIFF = New System.Windows.Forms.RadioButton() : Me.rdoXLS = New System.Windows.Forms.RadioButton()
        Me.lblExportPath = New System.Windows.Forms.Label() : Me.txtExportPath = New System.Windows.Forms.TextBox() : Me.cmdBrowseFolder = New System.Windows.Forms.Button()
        Me.chkExportSubFolder = New System.Windows.Forms.CheckBox() : Me.lblExportLine = New System.Windows.Forms.Label()
        Me.chkPrint = New System.Windows.Forms.CheckBox() : Me.lblPrint = New System.Windows.Forms.Label() : Me.cmbPrint = New System.Windows.Forms.ComboBox()
        Me.pnlTask1 = New System.Windows.Forms.Panel() : Me.lblTaskName = New System.Windows.Forms.Label() : Me.txtTaskName = New System.Windows.Forms.TextBox()
        Me.lblTaskExample = New System.Windows.Forms.Label() : Me.lblRunAs = New System.Windows.Forms.Label() : Me.txtRunAs = New System.Windows.Forms.TextBox()
        Me.cmdPassword = New System.Windows.Forms.Button() : Me.lblScheduleProperties = New System.Windows.Forms.Label() : Me.cmbSchedule = New System.Windows.Forms.ComboBox()
        Me.lblStartTime = New System.Windows.Forms.Label() : Me.dtpStartTime = New System.Windows.Forms.DateTimePicker() : Me.cmdAdvanced = New System.Windows.Forms.Button()
        Me.lblExample = New System.Windows.Forms.Label() : Me.pnlGroupBox = New System.Windows.Forms.Panel()
        Me.grpDaily = New System.Windows.Forms.GroupBox() : Me.lblEvery = New System.Windows.Forms.Label() : Me.numDaily = New System.Windows.Forms.NumericUpDown() : Me.lblDailydays = New System.Windows.Forms.Label()
        Me.grpOnce = New System.Windows.Forms.GroupBox() : Me.lblOnce = New System.Windows.Forms.Label() : Me.dtpOnce = New System.Windows.Forms.DateTimePicker()
        Me.grpIdle = New System.Windows.Forms.GroupBox() : Me.Label9 = New System.Windows.Forms.Label() : Me.NumericUpDown2 = New System.Windows.Forms.NumericUpDown() : Me.Label10 = New System.Windows.Forms.Label()
        Me.grpWeekly = New System.Windows.Forms.GroupBox() : Me.lblEveryWeekly = New System.Windows.Forms.Label() : Me.numWeekly = New System.Windows.Forms.NumericUpDown() : Me.lblWeeks = New System.Windows.Forms.Label()
        Me.chkMon = New System.Windows.Forms.CheckBox() : Me.chkTue = New System.Windows.Forms.CheckBox() : Me.chkWed = New System.Windows.Forms.CheckBox() : Me.chkThu = New System.Windows.Forms.CheckBox()
        Me.chkFri = New System.Windows.Forms.CheckBox() : Me.chkSat = New System.Windows.Forms.CheckBox() : Me.chkSun = New System.Windows.Forms.CheckBox()
        Me.grpMonthly = New System.Windows.Forms.GroupBox() : Me.rdoDay = New System.Windows.Forms.RadioButton() : Me.numMonths = New System.Windows.Forms.NumericUpDown() : Me.lblMonths1 = New System.Windows.Forms.Label()
        Me.rdoMonths = New System.Windows.Forms.RadioButton() : Me.cmbWeeks = New System.Windows.Forms.ComboBox() : Me.cmbWeekDay = New System.Windows.Forms.ComboBox() : Me.lblMonths2 = New System.Windows.Forms.Label()
        Me.cmdSelectMonths = New System.Windows.Forms.Button()
        Me.pnlSummary = New System.Windows.Forms.Panel() : Me.lblSummaryLine = New System.Windows.Forms.Label() : Me.lblSummaryTask = New System.Windows.Forms.Label() : Me.lblSummaryTaskName = New System.Windows.Forms.Label()
        Me.lblSummaryRunAs = New System.Windows.Forms.Label() : Me.lblUserName = New System.Windows.Forms.Label() : Me.lblSchedule = New System.Windows.Forms.Label() : Me.txtScheduleTime = New System.Windows.Forms.TextBox()
        Me.Summarygrid = New System.Windows.Forms.DataGridView()
        Me.cmdBack = New System.Windows.Forms.Button() : Me.cmdNext = New System.Windows.Forms.Button() : Me.cmdCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Header
        '
        Place(Me.picPowerExport, Me, 0, 0, 640, 62, "") : Me.picPowerExport.BackColor = System.Drawing.Color.White
        Place(Me.lblSteps, Me, 12, 8, 480, 18, "") : Me.lblSteps.Font = New System.Drawing.Font(Me.Font, System.Drawing.FontStyle.Bold)
        Place(Me.lblStepDescription, Me, 24, 22, 604, 40, "")
        Place(Me.lblCount, Me, 500, 8, 60, 18, "Step 1") : Me.lblCount.Visible = False
        Place(Me.picDescription, Me, 580, 6, 48, 48, "")
        Me.picDescription.BackColor = System.Drawing.Color.White : Me.picDescription.BringToFront()
        For Each headerLabel As System.Windows.Forms.Label In New System.Windows.Forms.Label() {Me.lblSteps, Me.lblStepDescription, Me.lblCount}
            headerLabel.BackColor = System.Drawing.Color.White
            headerLabel.BringToFront()
        Next
        '
        'Step 1: reports and their description
        '
        Place(Me.tvwReports, Me, 12, 70, 300, 330, "") : Me.tvwReports.CheckBoxes = True : Me.tvwReports.HideSelection = False
        Place(Me.Panel1, Me, 320, 70, 308, 330, "")
        Place(Me.lblDescriptionTitle, Me.Panel1, 0, 0, 300, 18, "Description") : Me.lblDescriptionTitle.Font = New System.Drawing.Font(Me.Font, System.Drawing.FontStyle.Bold)
        Place(Me.lblDescription, Me.Panel1, 0, 22, 300, 100, "")
        Place(Me.lblFieldTitle, Me.Panel1, 0, 126, 300, 18, "Fields") : Me.lblFieldTitle.Font = New System.Drawing.Font(Me.Font, System.Drawing.FontStyle.Bold)
        Place(Me.lstFields, Me.Panel1, 0, 146, 300, 180, "") : Me.lstFields.View = System.Windows.Forms.View.List
        '
        'Step 2: servers, web sites, virtual directories or application pools
        '
        Place(Me.pnlSelectServer, Me, 12, 70, 616, 330, "")
        Place(Me.Label1, Me.pnlSelectServer, 0, 0, 500, 18, "Select the items of each server to report on:")
        Place(Me.tvwWebSiteCollection, Me.pnlSelectServer, 0, 22, 500, 300, "") : Me.tvwWebSiteCollection.CheckBoxes = True : Me.tvwWebSiteCollection.HideSelection = False
        Place(Me.cmdAddSiteorDirectory, Me.pnlSelectServer, 510, 22, 100, 23, "+ &Servers...")
        '
        'Step 3: filters
        '
        Place(Me.pnlFilter, Me, 12, 70, 616, 330, "")
        Place(Me.lblFilterLine, Me.pnlFilter, 0, 0, 616, 18, "Click Filter to choose the filter of a report:")
        Place(Me.Filterdatagrid, Me.pnlFilter, 0, 22, 616, 300, "")
        Me.Filterdatagrid.AllowUserToAddRows = False : Me.Filterdatagrid.AllowUserToDeleteRows = False : Me.Filterdatagrid.ReadOnly = True
        Me.Filterdatagrid.RowHeadersVisible = False
        '
        'Step 4: export and print
        '
        Place(Me.pnlExport, Me, 12, 70, 616, 330, "")
        Place(Me.chkExport, Me.pnlExport, 0, 0, 200, 20, "&Export the reports")
        Place(Me.lblExportType, Me.pnlExport, 20, 28, 90, 18, "Export format:")
        Dim formatX As Integer = 110
        For Each format As System.Windows.Forms.RadioButton In New System.Windows.Forms.RadioButton() {Me.rdoHTML, Me.rdoCSV, Me.rdoMDB, Me.rdoPDF, Me.rdoTIFF, Me.rdoXLS}
            Place(format, Me.pnlExport, formatX, 26, 70, 20, "")
            formatX += 75
        Next
        Me.rdoHTML.Text = "HTML" : Me.rdoCSV.Text = "CSV" : Me.rdoMDB.Text = "MDB" : Me.rdoPDF.Text = "PDF" : Me.rdoTIFF.Text = "TIFF" : Me.rdoXLS.Text = "XLS"
        Me.rdoHTML.Checked = True
        Place(Me.lblExportPath, Me.pnlExport, 20, 58, 90, 18, "Export path:")
        Place(Me.txtExportPath, Me.pnlExport, 110, 55, 380, 20, "")
        Place(Me.cmdBrowseFolder, Me.pnlExport, 496, 54, 30, 23, "...")
        Place(Me.chkExportSubFolder, Me.pnlExport, 110, 82, 380, 20, "Export to a &time-stamped sub-folder")
        Place(Me.lblExportLine, Me.pnlExport, 0, 112, 616, 2, "") : Me.lblExportLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Place(Me.chkPrint, Me.pnlExport, 0, 124, 200, 20, "&Print the reports")
        Place(Me.lblPrint, Me.pnlExport, 20, 152, 90, 18, "Printer:")
        Place(Me.cmbPrint, Me.pnlExport, 110, 149, 380, 21, "") : Me.cmbPrint.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'Step 5: the task and its schedule
        '
        Place(Me.pnlTask1, Me, 12, 70, 616, 330, "")
        Place(Me.lblTaskName, Me.pnlTask1, 0, 3, 95, 18, "Task name:")
        Place(Me.txtTaskName, Me.pnlTask1, 100, 0, 300, 20, "")
        Place(Me.lblTaskExample, Me.pnlTask1, 406, 3, 210, 18, "(for example: Web sites nightly)")
        Place(Me.lblRunAs, Me.pnlTask1, 0, 31, 95, 18, "Run as:")
        Place(Me.txtRunAs, Me.pnlTask1, 100, 28, 300, 20, "")
        Place(Me.cmdPassword, Me.pnlTask1, 406, 27, 110, 23, "Set &Password...")
        Place(Me.lblScheduleProperties, Me.pnlTask1, 0, 59, 95, 18, "Schedule task:")
        Place(Me.cmbSchedule, Me.pnlTask1, 100, 56, 140, 21, "") : Me.cmbSchedule.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSchedule.Items.AddRange(New Object() {"Daily", "Weekly", "Monthly", "Once", "At System Startup", "At Logon", "When idle"})
        Place(Me.lblStartTime, Me.pnlTask1, 250, 59, 65, 18, "Start time:")
        Place(Me.dtpStartTime, Me.pnlTask1, 318, 56, 90, 20, "") : Me.dtpStartTime.Format = System.Windows.Forms.DateTimePickerFormat.Time : Me.dtpStartTime.ShowUpDown = True
        Place(Me.cmdAdvanced, Me.pnlTask1, 416, 55, 100, 23, "Ad&vanced...")
        Place(Me.lblExample, Me.pnlTask1, 0, 310, 616, 18, "")
        Place(Me.pnlGroupBox, Me.pnlTask1, 0, 88, 616, 218, "")
        ' Each schedule kind lies over the one it adds to, covering it whole (its title too):
        ' Daily < Once < Idle < Weekly < Monthly.
        Place(Me.grpDaily, Me.pnlGroupBox, 0, 0, 616, 218, "Schedule Task Daily") : Me.grpDaily.Dock = System.Windows.Forms.DockStyle.Fill
        Place(Me.lblEvery, Me.grpDaily, 12, 28, 40, 18, "Every")
        Place(Me.numDaily, Me.grpDaily, 56, 25, 60, 20, "") : Me.numDaily.Minimum = 1 : Me.numDaily.Maximum = 365
        Place(Me.lblDailydays, Me.grpDaily, 122, 28, 60, 18, "day(s)")
        Place(Me.grpOnce, Me.grpDaily, 0, 0, 616, 218, "Schedule Task Once")
        Place(Me.lblOnce, Me.grpOnce, 12, 28, 60, 18, "Run on:")
        Place(Me.dtpOnce, Me.grpOnce, 76, 25, 200, 20, "")
        Place(Me.grpIdle, Me.grpOnce, 0, 0, 616, 218, "If the computer is idle")
        Place(Me.Label9, Me.grpIdle, 12, 28, 210, 18, "When the computer has been idle for")
        Place(Me.NumericUpDown2, Me.grpIdle, 226, 25, 60, 20, "") : Me.NumericUpDown2.Minimum = 1 : Me.NumericUpDown2.Maximum = 999
        Place(Me.Label10, Me.grpIdle, 292, 28, 60, 18, "minutes")
        Place(Me.grpWeekly, Me.grpIdle, 0, 0, 616, 218, "Schedule Task Weekly")
        Place(Me.lblEveryWeekly, Me.grpWeekly, 12, 28, 40, 18, "Every")
        Place(Me.numWeekly, Me.grpWeekly, 56, 25, 60, 20, "") : Me.numWeekly.Minimum = 1 : Me.numWeekly.Maximum = 52
        Place(Me.lblWeeks, Me.grpWeekly, 122, 28, 80, 18, "week(s) on:")
        Dim dayX As Integer = 12
        For Each day As System.Windows.Forms.CheckBox In New System.Windows.Forms.CheckBox() {Me.chkMon, Me.chkTue, Me.chkWed, Me.chkThu, Me.chkFri, Me.chkSat, Me.chkSun}
            Place(day, Me.grpWeekly, dayX, 56, 80, 20, "")
            dayX += 85
        Next
        Me.chkMon.Text = "Monday" : Me.chkTue.Text = "Tuesday" : Me.chkWed.Text = "Wednesday" : Me.chkThu.Text = "Thursday"
        Me.chkFri.Text = "Friday" : Me.chkSat.Text = "Saturday" : Me.chkSun.Text = "Sunday"
        Place(Me.grpMonthly, Me.grpWeekly, 0, 0, 616, 218, "Schedule Task Monthly")
        Place(Me.rdoDay, Me.grpMonthly, 12, 26, 50, 20, "Day")
        Place(Me.numMonths, Me.grpMonthly, 66, 25, 60, 20, "") : Me.numMonths.Minimum = 1 : Me.numMonths.Maximum = 31
        Place(Me.lblMonths1, Me.grpMonthly, 132, 28, 110, 18, "of the month(s)")
        Place(Me.rdoMonths, Me.grpMonthly, 12, 56, 50, 20, "The")
        Place(Me.cmbWeeks, Me.grpMonthly, 66, 55, 90, 21, "") : Me.cmbWeeks.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbWeeks.Items.AddRange(New Object() {"First", "Second", "Third", "Fourth", "Last"})
        Place(Me.cmbWeekDay, Me.grpMonthly, 162, 55, 100, 21, "") : Me.cmbWeekDay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbWeekDay.Items.AddRange(New Object() {"Sunday", "Monday", "Tuesday", "Wednesday", "Thursday", "Friday", "Saturday"})
        Place(Me.lblMonths2, Me.grpMonthly, 268, 58, 110, 18, "of the month(s)")
        Place(Me.cmdSelectMonths, Me.grpMonthly, 12, 90, 120, 23, "Select &Months...")
        For Each kind As System.Windows.Forms.GroupBox In New System.Windows.Forms.GroupBox() {Me.grpOnce, Me.grpIdle, Me.grpWeekly, Me.grpMonthly}
            kind.BringToFront()
            kind.Visible = False
        Next
        '
        'Step 6: summary
        '
        Place(Me.pnlSummary, Me, 12, 70, 616, 330, "")
        Place(Me.lblSummaryLine, Me.pnlSummary, 0, 0, 616, 18, "Task summary") : Me.lblSummaryLine.Font = New System.Drawing.Font(Me.Font, System.Drawing.FontStyle.Bold)
        Place(Me.lblSummaryTask, Me.pnlSummary, 0, 24, 95, 18, "Task name:")
        Place(Me.lblSummaryTaskName, Me.pnlSummary, 100, 24, 500, 18, "")
        Place(Me.lblSummaryRunAs, Me.pnlSummary, 0, 46, 95, 18, "Run as:")
        Place(Me.lblUserName, Me.pnlSummary, 100, 46, 500, 18, "")
        Place(Me.lblSchedule, Me.pnlSummary, 0, 68, 95, 18, "Schedule:")
        Place(Me.txtScheduleTime, Me.pnlSummary, 100, 68, 516, 40, "") : Me.txtScheduleTime.Multiline = True : Me.txtScheduleTime.ReadOnly = True
        Place(Me.Summarygrid, Me.pnlSummary, 0, 114, 616, 212, "")
        Me.Summarygrid.AllowUserToAddRows = False : Me.Summarygrid.AllowUserToDeleteRows = False : Me.Summarygrid.ReadOnly = True : Me.Summarygrid.RowHeadersVisible = False
        For Each stepPanel As System.Windows.Forms.Panel In New System.Windows.Forms.Panel() {Me.pnlSelectServer, Me.pnlFilter, Me.pnlExport, Me.pnlTask1, Me.pnlSummary}
            stepPanel.Visible = False
            stepPanel.BringToFront()
        Next
        '
        'Buttons
        '
        Place(Me.cmdBack, Me, 372, 412, 80, 25, "< &Back")
        Place(Me.cmdNext, Me, 458, 412, 80, 25, "&Next >")
        Place(Me.cmdCancel, Me, 548, 412, 80, 25, "&Cancel") : Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        '
        'frmPowerExport
        '
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(640, 448)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPowerExport"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Power Export"
        Me.ResumeLayout(False)
    End Sub

    Private Shared Sub Place(ByVal item As System.Windows.Forms.Control, ByVal parent As System.Windows.Forms.Control, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal text As String)
        item.Location = New System.Drawing.Point(x, y)
        item.Size = New System.Drawing.Size(width, height)
        If text <> String.Empty Then item.Text = text
        parent.Controls.Add(item)
    End Sub
End Class

Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CompareWizard
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CompareWizard))
        Me.StatusGroupBox = New System.Windows.Forms.GroupBox()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.FinishButton = New System.Windows.Forms.Button()
        Me.NextButton = New System.Windows.Forms.Button()
        Me.BackButton = New System.Windows.Forms.Button()
        Me.SummaryRichTextBox = New System.Windows.Forms.RichTextBox()
        Me.TargetFolderpanel = New System.Windows.Forms.Panel()
        Me.ClearAllBtn = New System.Windows.Forms.Button()
        Me.DeleteBtn = New System.Windows.Forms.Button()
        Me.ChangeTargetPathButton = New System.Windows.Forms.Button()
        Me.TargetFileListView = New System.Windows.Forms.ListView()
        Me.TargetfolderColumn = New System.Windows.Forms.ColumnHeader()
        Me.FolderDateColumn = New System.Windows.Forms.ColumnHeader()
        Me.ReferenceFolderPanel = New System.Windows.Forms.Panel()
        Me.Ref_Folder_panel_Folderpathbrowserbutton = New System.Windows.Forms.Button()
        Me.Ref_Folder_panel_Folderpathlabel = New System.Windows.Forms.Label()
        Me.Ref_Folder_panel_Pathextbox = New System.Windows.Forms.TextBox()
        Me.Ref_Folder_panel_Folderpathbutton = New System.Windows.Forms.Button()
        Me.ReferenceFolderListView = New System.Windows.Forms.ListView()
        Me.ReferencefolderColumn = New System.Windows.Forms.ColumnHeader()
        Me.ReferencePathColumn = New System.Windows.Forms.ColumnHeader()
        Me.ChangeReferencePathButton = New System.Windows.Forms.Button()
        Me.SummaryPanel = New System.Windows.Forms.Panel()
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.InitialLabelPanel = New System.Windows.Forms.Panel()
        Me.StepDescriptionLabel = New System.Windows.Forms.Label()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.GroupBox = New System.Windows.Forms.GroupBox()
        Me.ReportSelectionPanel = New System.Windows.Forms.Panel()
        Me.ProductLabel = New System.Windows.Forms.Label()
        Me.ProductNameTextBox = New System.Windows.Forms.TextBox()
        Me.ReportTreeview = New System.Windows.Forms.TreeView()
        Me.ResultCumExportPanel = New System.Windows.Forms.Panel()
        Me.RecordTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.ShowSeperateRadioButton = New System.Windows.Forms.RadioButton()
        Me.ExportEachFolderCheckBox = New System.Windows.Forms.CheckBox()
        Me.RecordTypeLabel = New System.Windows.Forms.Label()
        Me.BrowseButton = New System.Windows.Forms.Button()
        Me.FormatComboBox = New System.Windows.Forms.ComboBox()
        Me.FormatLabel = New System.Windows.Forms.Label()
        Me.ExportPathTextBox = New System.Windows.Forms.TextBox()
        Me.ExportPathLabel = New System.Windows.Forms.Label()
        Me.ExportRadioButton = New System.Windows.Forms.RadioButton()
        Me.ShowOutputRadioButton = New System.Windows.Forms.RadioButton()
        Me.FolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.StatusGroupBox.SuspendLayout()
        Me.TargetFolderpanel.SuspendLayout()
        Me.ReferenceFolderPanel.SuspendLayout()
        Me.SummaryPanel.SuspendLayout()
        Me.InitialLabelPanel.SuspendLayout()
        Me.GroupBox.SuspendLayout()
        Me.ReportSelectionPanel.SuspendLayout()
        Me.ResultCumExportPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusGroupBox
        '
        Me.StatusGroupBox.Controls.Add(Me.CancelBtn)
        Me.StatusGroupBox.Controls.Add(Me.FinishButton)
        Me.StatusGroupBox.Controls.Add(Me.NextButton)
        Me.StatusGroupBox.Controls.Add(Me.BackButton)
        Me.StatusGroupBox.Location = New System.Drawing.Point(-2, 274)
        Me.StatusGroupBox.Name = "StatusGroupBox"
        Me.StatusGroupBox.Size = New System.Drawing.Size(529, 52)
        Me.StatusGroupBox.TabIndex = 0
        Me.StatusGroupBox.TabStop = False
        '
        'CancelBtn
        '
        Me.CancelBtn.Location = New System.Drawing.Point(444, 7)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(68, 23)
        Me.CancelBtn.TabIndex = 3
        Me.CancelBtn.Text = "&Cancel"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'FinishButton
        '
        Me.FinishButton.Location = New System.Drawing.Point(369, 7)
        Me.FinishButton.Name = "FinishButton"
        Me.FinishButton.Size = New System.Drawing.Size(68, 23)
        Me.FinishButton.TabIndex = 2
        Me.FinishButton.Text = "&Finish"
        Me.FinishButton.UseVisualStyleBackColor = True
        '
        'NextButton
        '
        Me.NextButton.Location = New System.Drawing.Point(295, 7)
        Me.NextButton.Name = "NextButton"
        Me.NextButton.Size = New System.Drawing.Size(68, 23)
        Me.NextButton.TabIndex = 1
        Me.NextButton.Text = " &Next >>"
        Me.NextButton.UseVisualStyleBackColor = True
        '
        'BackButton
        '
        Me.BackButton.Location = New System.Drawing.Point(221, 7)
        Me.BackButton.Name = "BackButton"
        Me.BackButton.Size = New System.Drawing.Size(68, 23)
        Me.BackButton.TabIndex = 0
        Me.BackButton.Text = "<< &Back"
        Me.BackButton.UseVisualStyleBackColor = True
        '
        'SummaryRichTextBox
        '
        Me.SummaryRichTextBox.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.SummaryRichTextBox.Location = New System.Drawing.Point(11, 0)
        Me.SummaryRichTextBox.Name = "SummaryRichTextBox"
        Me.SummaryRichTextBox.ReadOnly = True
        Me.SummaryRichTextBox.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.ForcedBoth
        Me.SummaryRichTextBox.Size = New System.Drawing.Size(492, 205)
        Me.SummaryRichTextBox.TabIndex = 0
        Me.SummaryRichTextBox.Text = ""
        Me.SummaryRichTextBox.WordWrap = False
        '
        'TargetFolderpanel
        '
        Me.TargetFolderpanel.Controls.Add(Me.ClearAllBtn)
        Me.TargetFolderpanel.Controls.Add(Me.DeleteBtn)
        Me.TargetFolderpanel.Controls.Add(Me.ChangeTargetPathButton)
        Me.TargetFolderpanel.Controls.Add(Me.TargetFileListView)
        Me.TargetFolderpanel.Location = New System.Drawing.Point(2, 65)
        Me.TargetFolderpanel.Name = "TargetFolderpanel"
        Me.TargetFolderpanel.Size = New System.Drawing.Size(506, 210)
        Me.TargetFolderpanel.TabIndex = 1
        '
        'ClearAllBtn
        '
        Me.ClearAllBtn.Enabled = False
        Me.ClearAllBtn.Location = New System.Drawing.Point(8, 184)
        Me.ClearAllBtn.Name = "ClearAllBtn"
        Me.ClearAllBtn.Size = New System.Drawing.Size(68, 23)
        Me.ClearAllBtn.TabIndex = 6
        Me.ClearAllBtn.Text = "Clear &All"
        Me.ClearAllBtn.UseVisualStyleBackColor = True
        '
        'DeleteBtn
        '
        Me.DeleteBtn.Enabled = False
        Me.DeleteBtn.Location = New System.Drawing.Point(359, 185)
        Me.DeleteBtn.Name = "DeleteBtn"
        Me.DeleteBtn.Size = New System.Drawing.Size(68, 23)
        Me.DeleteBtn.TabIndex = 5
        Me.DeleteBtn.Text = "Dele&te"
        Me.DeleteBtn.UseVisualStyleBackColor = True
        '
        'ChangeTargetPathButton
        '
        Me.ChangeTargetPathButton.Location = New System.Drawing.Point(433, 185)
        Me.ChangeTargetPathButton.Name = "ChangeTargetPathButton"
        Me.ChangeTargetPathButton.Size = New System.Drawing.Size(68, 23)
        Me.ChangeTargetPathButton.TabIndex = 4
        Me.ChangeTargetPathButton.Text = "Ad&d..."
        Me.ChangeTargetPathButton.UseVisualStyleBackColor = True
        '
        'TargetFileListView
        '
        Me.TargetFileListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.TargetfolderColumn, Me.FolderDateColumn})
        Me.TargetFileListView.FullRowSelect = True
        Me.TargetFileListView.HideSelection = False
        Me.TargetFileListView.Location = New System.Drawing.Point(5, 6)
        Me.TargetFileListView.MultiSelect = False
        Me.TargetFileListView.Name = "TargetFileListView"
        Me.TargetFileListView.Size = New System.Drawing.Size(496, 173)
        Me.TargetFileListView.TabIndex = 7
        Me.TargetFileListView.UseCompatibleStateImageBehavior = False
        Me.TargetFileListView.View = System.Windows.Forms.View.Details
        '
        'TargetfolderColumn
        '
        Me.TargetfolderColumn.Text = "Folders to compare"
        Me.TargetfolderColumn.Width = 210
        '
        'FolderDateColumn
        '
        Me.FolderDateColumn.Text = "Folder path"
        Me.FolderDateColumn.Width = 277
        '
        'ReferenceFolderPanel
        '
        Me.ReferenceFolderPanel.Controls.Add(Me.Ref_Folder_panel_Folderpathbrowserbutton)
        Me.ReferenceFolderPanel.Controls.Add(Me.Ref_Folder_panel_Folderpathlabel)
        Me.ReferenceFolderPanel.Controls.Add(Me.Ref_Folder_panel_Pathextbox)
        Me.ReferenceFolderPanel.Controls.Add(Me.Ref_Folder_panel_Folderpathbutton)
        Me.ReferenceFolderPanel.Controls.Add(Me.ReferenceFolderListView)
        Me.ReferenceFolderPanel.Controls.Add(Me.ChangeReferencePathButton)
        Me.ReferenceFolderPanel.Location = New System.Drawing.Point(1, 66)
        Me.ReferenceFolderPanel.Name = "ReferenceFolderPanel"
        Me.ReferenceFolderPanel.Size = New System.Drawing.Size(509, 209)
        Me.ReferenceFolderPanel.TabIndex = 1
        '
        'Ref_Folder_panel_Folderpathbrowserbutton
        '
        Me.Ref_Folder_panel_Folderpathbrowserbutton.Location = New System.Drawing.Point(242, 184)
        Me.Ref_Folder_panel_Folderpathbrowserbutton.Name = "Ref_Folder_panel_Folderpathbrowserbutton"
        Me.Ref_Folder_panel_Folderpathbrowserbutton.Size = New System.Drawing.Size(27, 23)
        Me.Ref_Folder_panel_Folderpathbrowserbutton.TabIndex = 9
        Me.Ref_Folder_panel_Folderpathbrowserbutton.Text = "..."
        Me.Ref_Folder_panel_Folderpathbrowserbutton.UseVisualStyleBackColor = True
        '
        'Ref_Folder_panel_Folderpathlabel
        '
        Me.Ref_Folder_panel_Folderpathlabel.AutoSize = True
        Me.Ref_Folder_panel_Folderpathlabel.Location = New System.Drawing.Point(23, 188)
        Me.Ref_Folder_panel_Folderpathlabel.Name = "Ref_Folder_panel_Folderpathlabel"
        Me.Ref_Folder_panel_Folderpathlabel.Size = New System.Drawing.Size(32, 13)
        Me.Ref_Folder_panel_Folderpathlabel.TabIndex = 8
        Me.Ref_Folder_panel_Folderpathlabel.Text = "Path:"
        '
        'Ref_Folder_panel_Pathextbox
        '
        Me.Ref_Folder_panel_Pathextbox.Location = New System.Drawing.Point(58, 185)
        Me.Ref_Folder_panel_Pathextbox.Name = "Ref_Folder_panel_Pathextbox"
        Me.Ref_Folder_panel_Pathextbox.Size = New System.Drawing.Size(178, 20)
        Me.Ref_Folder_panel_Pathextbox.TabIndex = 7
        '
        'Ref_Folder_panel_Folderpathbutton
        '
        Me.Ref_Folder_panel_Folderpathbutton.AutoEllipsis = True
        Me.Ref_Folder_panel_Folderpathbutton.Location = New System.Drawing.Point(342, 186)
        Me.Ref_Folder_panel_Folderpathbutton.Name = "Ref_Folder_panel_Folderpathbutton"
        Me.Ref_Folder_panel_Folderpathbutton.Size = New System.Drawing.Size(68, 23)
        Me.Ref_Folder_panel_Folderpathbutton.TabIndex = 6
        Me.Ref_Folder_panel_Folderpathbutton.Text = "&Path..."
        Me.Ref_Folder_panel_Folderpathbutton.UseVisualStyleBackColor = True
        '
        'ReferenceFolderListView
        '
        Me.ReferenceFolderListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ReferencefolderColumn, Me.ReferencePathColumn})
        Me.ReferenceFolderListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ReferenceFolderListView.Location = New System.Drawing.Point(6, 7)
        Me.ReferenceFolderListView.Name = "ReferenceFolderListView"
        Me.ReferenceFolderListView.Size = New System.Drawing.Size(495, 175)
        Me.ReferenceFolderListView.TabIndex = 5
        Me.ReferenceFolderListView.UseCompatibleStateImageBehavior = False
        Me.ReferenceFolderListView.View = System.Windows.Forms.View.Details
        '
        'ReferencefolderColumn
        '
        Me.ReferencefolderColumn.Text = "Reference folder"
        Me.ReferencefolderColumn.Width = 161
        '
        'ReferencePathColumn
        '
        Me.ReferencePathColumn.Text = "Folder path"
        Me.ReferencePathColumn.Width = 318
        '
        'ChangeReferencePathButton
        '
        Me.ChangeReferencePathButton.Location = New System.Drawing.Point(434, 185)
        Me.ChangeReferencePathButton.Name = "ChangeReferencePathButton"
        Me.ChangeReferencePathButton.Size = New System.Drawing.Size(68, 23)
        Me.ChangeReferencePathButton.TabIndex = 4
        Me.ChangeReferencePathButton.Text = "Ad&d..."
        Me.ChangeReferencePathButton.UseVisualStyleBackColor = True
        '
        'SummaryPanel
        '
        Me.SummaryPanel.Controls.Add(Me.SummaryRichTextBox)
        Me.SummaryPanel.Location = New System.Drawing.Point(4, 66)
        Me.SummaryPanel.Name = "SummaryPanel"
        Me.SummaryPanel.Size = New System.Drawing.Size(514, 206)
        Me.SummaryPanel.TabIndex = 1
        '
        'InitialLabelPanel
        '
        Me.InitialLabelPanel.Controls.Add(Me.StepDescriptionLabel)
        Me.InitialLabelPanel.Controls.Add(Me.DescriptionLabel)
        Me.InitialLabelPanel.Location = New System.Drawing.Point(8, 2)
        Me.InitialLabelPanel.Name = "InitialLabelPanel"
        Me.InitialLabelPanel.Size = New System.Drawing.Size(513, 63)
        Me.InitialLabelPanel.TabIndex = 3
        '
        'StepDescriptionLabel
        '
        Me.StepDescriptionLabel.AutoSize = True
        Me.StepDescriptionLabel.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.StepDescriptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StepDescriptionLabel.Location = New System.Drawing.Point(3, 13)
        Me.StepDescriptionLabel.Name = "StepDescriptionLabel"
        Me.StepDescriptionLabel.Size = New System.Drawing.Size(305, 13)
        Me.StepDescriptionLabel.TabIndex = 0
        Me.StepDescriptionLabel.Text = "Step 1 of 5: Select the reports you want to compare."
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.DescriptionLabel.Location = New System.Drawing.Point(14, 33)
        Me.DescriptionLabel.Name = "DescriptionLabel"
        Me.DescriptionLabel.Size = New System.Drawing.Size(441, 26)
        Me.DescriptionLabel.TabIndex = 1
        Me.DescriptionLabel.Text = "Select the desired reports using the checkboxes given below. More than one report" & _
            " may be selected."
        '
        'GroupBox
        '
        Me.GroupBox.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.GroupBox.Controls.Add(Me.InitialLabelPanel)
        Me.GroupBox.Location = New System.Drawing.Point(-10, -5)
        Me.GroupBox.Name = "GroupBox"
        Me.GroupBox.Size = New System.Drawing.Size(537, 64)
        Me.GroupBox.TabIndex = 2
        Me.GroupBox.TabStop = False
        '
        'ReportSelectionPanel
        '
        Me.ReportSelectionPanel.Controls.Add(Me.ProductLabel)
        Me.ReportSelectionPanel.Controls.Add(Me.ProductNameTextBox)
        Me.ReportSelectionPanel.Controls.Add(Me.ReportTreeview)
        Me.ReportSelectionPanel.Location = New System.Drawing.Point(4, 65)
        Me.ReportSelectionPanel.Name = "ReportSelectionPanel"
        Me.ReportSelectionPanel.Size = New System.Drawing.Size(507, 214)
        Me.ReportSelectionPanel.TabIndex = 8
        '
        'ProductLabel
        '
        Me.ProductLabel.AutoSize = True
        Me.ProductLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProductLabel.Location = New System.Drawing.Point(15, 5)
        Me.ProductLabel.Name = "ProductLabel"
        Me.ProductLabel.Size = New System.Drawing.Size(0, 13)
        Me.ProductLabel.TabIndex = 6
        '
        'ProductNameTextBox
        '
        Me.ProductNameTextBox.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ProductNameTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ProductNameTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProductNameTextBox.Location = New System.Drawing.Point(13, 3)
        Me.ProductNameTextBox.Multiline = True
        Me.ProductNameTextBox.Name = "ProductNameTextBox"
        Me.ProductNameTextBox.ReadOnly = True
        Me.ProductNameTextBox.Size = New System.Drawing.Size(122, 20)
        Me.ProductNameTextBox.TabIndex = 4
        Me.ProductNameTextBox.TabStop = False
        Me.ProductNameTextBox.Visible = False
        '
        'ReportTreeview
        '
        Me.ReportTreeview.CheckBoxes = True
        Me.ReportTreeview.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReportTreeview.ItemHeight = 20
        Me.ReportTreeview.Location = New System.Drawing.Point(13, 22)
        Me.ReportTreeview.Name = "ReportTreeview"
        Me.ReportTreeview.ShowNodeToolTips = True
        Me.ReportTreeview.Size = New System.Drawing.Size(488, 182)
        Me.ReportTreeview.TabIndex = 5
        '
        'ResultCumExportPanel
        '
        Me.ResultCumExportPanel.Controls.Add(Me.RecordTypeComboBox)
        Me.ResultCumExportPanel.Controls.Add(Me.ShowSeperateRadioButton)
        Me.ResultCumExportPanel.Controls.Add(Me.ExportEachFolderCheckBox)
        Me.ResultCumExportPanel.Controls.Add(Me.RecordTypeLabel)
        Me.ResultCumExportPanel.Controls.Add(Me.BrowseButton)
        Me.ResultCumExportPanel.Controls.Add(Me.FormatComboBox)
        Me.ResultCumExportPanel.Controls.Add(Me.FormatLabel)
        Me.ResultCumExportPanel.Controls.Add(Me.ExportPathTextBox)
        Me.ResultCumExportPanel.Controls.Add(Me.ExportPathLabel)
        Me.ResultCumExportPanel.Controls.Add(Me.ExportRadioButton)
        Me.ResultCumExportPanel.Controls.Add(Me.ShowOutputRadioButton)
        Me.ResultCumExportPanel.Location = New System.Drawing.Point(4, 65)
        Me.ResultCumExportPanel.Name = "ResultCumExportPanel"
        Me.ResultCumExportPanel.Size = New System.Drawing.Size(510, 214)
        Me.ResultCumExportPanel.TabIndex = 0
        '
        'RecordTypeComboBox
        '
        Me.RecordTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RecordTypeComboBox.FormattingEnabled = True
        Me.RecordTypeComboBox.Items.AddRange(New Object() {"All Records", "Added Records", "Deleted Records", "Modified Records"})
        Me.RecordTypeComboBox.Location = New System.Drawing.Point(98, 19)
        Me.RecordTypeComboBox.Name = "RecordTypeComboBox"
        Me.RecordTypeComboBox.Size = New System.Drawing.Size(135, 21)
        Me.RecordTypeComboBox.TabIndex = 4
        '
        'ShowSeperateRadioButton
        '
        Me.ShowSeperateRadioButton.AutoSize = True
        Me.ShowSeperateRadioButton.Location = New System.Drawing.Point(35, 69)
        Me.ShowSeperateRadioButton.Name = "ShowSeperateRadioButton"
        Me.ShowSeperateRadioButton.Size = New System.Drawing.Size(356, 17)
        Me.ShowSeperateRadioButton.TabIndex = 6
        Me.ShowSeperateRadioButton.Text = "S&how compared results for each selected report in a seperate window."
        Me.ShowSeperateRadioButton.UseVisualStyleBackColor = True
        '
        'ExportEachFolderCheckBox
        '
        Me.ExportEachFolderCheckBox.AutoSize = True
        Me.ExportEachFolderCheckBox.Enabled = False
        Me.ExportEachFolderCheckBox.Location = New System.Drawing.Point(55, 116)
        Me.ExportEachFolderCheckBox.Name = "ExportEachFolderCheckBox"
        Me.ExportEachFolderCheckBox.Size = New System.Drawing.Size(246, 17)
        Me.ExportEachFolderCheckBox.TabIndex = 8
        Me.ExportEachFolderCheckBox.Text = "Export each compared folder to a separate file."
        Me.ExportEachFolderCheckBox.UseVisualStyleBackColor = True
        '
        'RecordTypeLabel
        '
        Me.RecordTypeLabel.AutoSize = True
        Me.RecordTypeLabel.Location = New System.Drawing.Point(52, 22)
        Me.RecordTypeLabel.Name = "RecordTypeLabel"
        Me.RecordTypeLabel.Size = New System.Drawing.Size(37, 13)
        Me.RecordTypeLabel.TabIndex = 4
        Me.RecordTypeLabel.Text = "&Show:"
        '
        'BrowseButton
        '
        Me.BrowseButton.Enabled = False
        Me.BrowseButton.Location = New System.Drawing.Point(431, 136)
        Me.BrowseButton.Name = "BrowseButton"
        Me.BrowseButton.Size = New System.Drawing.Size(29, 23)
        Me.BrowseButton.TabIndex = 10
        Me.BrowseButton.Text = "..."
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'FormatComboBox
        '
        Me.FormatComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FormatComboBox.Enabled = False
        Me.FormatComboBox.FormattingEnabled = True
        Me.FormatComboBox.Items.AddRange(New Object() {"HTML", "CSV", "MDB", "PDF", "XLS", "TIFF"})
        Me.FormatComboBox.Location = New System.Drawing.Point(186, 165)
        Me.FormatComboBox.Name = "FormatComboBox"
        Me.FormatComboBox.Size = New System.Drawing.Size(100, 21)
        Me.FormatComboBox.TabIndex = 11
        '
        'FormatLabel
        '
        Me.FormatLabel.AutoSize = True
        Me.FormatLabel.Enabled = False
        Me.FormatLabel.Location = New System.Drawing.Point(52, 168)
        Me.FormatLabel.Name = "FormatLabel"
        Me.FormatLabel.Size = New System.Drawing.Size(111, 13)
        Me.FormatLabel.TabIndex = 11
        Me.FormatLabel.Text = "Specify the file format:"
        '
        'ExportPathTextBox
        '
        Me.ExportPathTextBox.Enabled = False
        Me.ExportPathTextBox.Location = New System.Drawing.Point(186, 139)
        Me.ExportPathTextBox.MaxLength = 256
        Me.ExportPathTextBox.Name = "ExportPathTextBox"
        Me.ExportPathTextBox.Size = New System.Drawing.Size(239, 20)
        Me.ExportPathTextBox.TabIndex = 9
        '
        'ExportPathLabel
        '
        Me.ExportPathLabel.AutoSize = True
        Me.ExportPathLabel.Enabled = False
        Me.ExportPathLabel.Location = New System.Drawing.Point(52, 141)
        Me.ExportPathLabel.Name = "ExportPathLabel"
        Me.ExportPathLabel.Size = New System.Drawing.Size(129, 13)
        Me.ExportPathLabel.TabIndex = 9
        Me.ExportPathLabel.Text = "Specify location to export:"
        '
        'ExportRadioButton
        '
        Me.ExportRadioButton.AutoSize = True
        Me.ExportRadioButton.Location = New System.Drawing.Point(35, 93)
        Me.ExportRadioButton.Name = "ExportRadioButton"
        Me.ExportRadioButton.Size = New System.Drawing.Size(249, 17)
        Me.ExportRadioButton.TabIndex = 7
        Me.ExportRadioButton.Text = "&Export  each compared report to a seperate file."
        Me.ExportRadioButton.UseVisualStyleBackColor = True
        '
        'ShowOutputRadioButton
        '
        Me.ShowOutputRadioButton.AutoSize = True
        Me.ShowOutputRadioButton.Checked = True
        Me.ShowOutputRadioButton.Location = New System.Drawing.Point(35, 47)
        Me.ShowOutputRadioButton.Name = "ShowOutputRadioButton"
        Me.ShowOutputRadioButton.Size = New System.Drawing.Size(333, 17)
        Me.ShowOutputRadioButton.TabIndex = 5
        Me.ShowOutputRadioButton.TabStop = True
        Me.ShowOutputRadioButton.Text = "&Show compared results for all selected reports in a single window."
        Me.ShowOutputRadioButton.UseVisualStyleBackColor = False
        '
        'FolderBrowserDialog
        '
        Me.FolderBrowserDialog.Description = "Select the root export path to enumerate time-stamped sub folders."
        '
        'CompareWizard
        '
        Me.AcceptButton = Me.NextButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(513, 313)
        Me.Controls.Add(Me.ReferenceFolderPanel)
        Me.Controls.Add(Me.TargetFolderpanel)
        Me.Controls.Add(Me.SummaryPanel)
        Me.Controls.Add(Me.GroupBox)
        Me.Controls.Add(Me.StatusGroupBox)
        Me.Controls.Add(Me.ResultCumExportPanel)
        Me.Controls.Add(Me.ReportSelectionPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CompareWizard"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Comparison"
        Me.StatusGroupBox.ResumeLayout(False)
        Me.TargetFolderpanel.ResumeLayout(False)
        Me.ReferenceFolderPanel.ResumeLayout(False)
        Me.ReferenceFolderPanel.PerformLayout()
        Me.SummaryPanel.ResumeLayout(False)
        Me.InitialLabelPanel.ResumeLayout(False)
        Me.InitialLabelPanel.PerformLayout()
        Me.GroupBox.ResumeLayout(False)
        Me.ReportSelectionPanel.ResumeLayout(False)
        Me.ReportSelectionPanel.PerformLayout()
        Me.ResultCumExportPanel.ResumeLayout(False)
        Me.ResultCumExportPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents StatusGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents FinishButton As System.Windows.Forms.Button
    Friend WithEvents NextButton As System.Windows.Forms.Button
    Friend WithEvents BackButton As System.Windows.Forms.Button
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents TargetFolderpanel As System.Windows.Forms.Panel
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents InitialLabelPanel As System.Windows.Forms.Panel
    Friend WithEvents StepDescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents GroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ReportSelectionPanel As System.Windows.Forms.Panel
    Friend WithEvents FolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents TargetFileListView As System.Windows.Forms.ListView
    Friend WithEvents TargetfolderColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents FolderDateColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents SummaryPanel As System.Windows.Forms.Panel
    Friend WithEvents SummaryRichTextBox As System.Windows.Forms.RichTextBox
    Friend WithEvents ProductNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ReferenceFolderPanel As System.Windows.Forms.Panel
    Friend WithEvents ChangeReferencePathButton As System.Windows.Forms.Button
    Friend WithEvents ChangeTargetPathButton As System.Windows.Forms.Button
    Friend WithEvents ReferenceFolderListView As System.Windows.Forms.ListView
    Friend WithEvents ReferencefolderColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents ReferencePathColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents ClearAllBtn As System.Windows.Forms.Button
    Friend WithEvents DeleteBtn As System.Windows.Forms.Button
    Friend WithEvents ResultCumExportPanel As System.Windows.Forms.Panel
    Friend WithEvents ExportRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ShowOutputRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ExportPathLabel As System.Windows.Forms.Label
    Friend WithEvents FormatComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents FormatLabel As System.Windows.Forms.Label
    Friend WithEvents ExportPathTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents RecordTypeLabel As System.Windows.Forms.Label
    Friend WithEvents RecordTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ExportEachFolderCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ShowSeperateRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ReportTreeview As System.Windows.Forms.TreeView
    Friend WithEvents ProductLabel As System.Windows.Forms.Label
    Friend WithEvents Ref_Folder_panel_Folderpathbutton As System.Windows.Forms.Button
    Friend WithEvents Ref_Folder_panel_Folderpathlabel As System.Windows.Forms.Label
    Friend WithEvents Ref_Folder_panel_Pathextbox As System.Windows.Forms.TextBox
    Friend WithEvents Ref_Folder_panel_Folderpathbrowserbutton As System.Windows.Forms.Button

End Class

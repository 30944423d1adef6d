<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BrowserDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BrowserDialog))
        Me.OkBtn = New System.Windows.Forms.Button()
        Me.FolderTreeView = New System.Windows.Forms.TreeView()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.Folderlabel = New System.Windows.Forms.Label()
        Me.ContentList = New System.Windows.Forms.ListView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.SuspendLayout()
        '
        'OkBtn
        '
        Me.OkBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkBtn.Location = New System.Drawing.Point(228, 314)
        Me.OkBtn.Name = "OkBtn"
        Me.OkBtn.Size = New System.Drawing.Size(67, 23)
        Me.OkBtn.TabIndex = 1
        Me.OkBtn.Text = "&OK"
        Me.OkBtn.UseVisualStyleBackColor = True
        '
        'FolderTreeView
        '
        Me.FolderTreeView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FolderTreeView.BackColor = System.Drawing.SystemColors.HighlightText
        Me.FolderTreeView.CheckBoxes = True
        Me.FolderTreeView.FullRowSelect = True
        Me.FolderTreeView.HideSelection = False
        Me.FolderTreeView.Indent = 19
        Me.FolderTreeView.ItemHeight = 20
        Me.FolderTreeView.LineColor = System.Drawing.Color.LightGray
        Me.FolderTreeView.Location = New System.Drawing.Point(7, 25)
        Me.FolderTreeView.Name = "FolderTreeView"
        Me.FolderTreeView.ShowNodeToolTips = True
        Me.FolderTreeView.Size = New System.Drawing.Size(361, 141)
        Me.FolderTreeView.TabIndex = 0
        '
        'CancelBtn
        '
        Me.CancelBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBtn.Location = New System.Drawing.Point(301, 314)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(67, 23)
        Me.CancelBtn.TabIndex = 2
        Me.CancelBtn.Text = "&Cancel"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'Folderlabel
        '
        Me.Folderlabel.AutoSize = True
        Me.Folderlabel.Location = New System.Drawing.Point(4, 9)
        Me.Folderlabel.Name = "Folderlabel"
        Me.Folderlabel.Size = New System.Drawing.Size(159, 13)
        Me.Folderlabel.TabIndex = 0
        Me.Folderlabel.Text = "Select the folder for comparison:"
        '
        'ContentList
        '
        Me.ContentList.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ContentList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.ContentList.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.ContentList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ContentList.HideSelection = False
        Me.ContentList.LabelWrap = False
        Me.ContentList.Location = New System.Drawing.Point(7, 172)
        Me.ContentList.Name = "ContentList"
        Me.ContentList.ShowItemToolTips = True
        Me.ContentList.Size = New System.Drawing.Size(361, 136)
        Me.ContentList.SmallImageList = Me.ImageList1
        Me.ContentList.TabIndex = 3
        Me.ContentList.TabStop = False
        Me.ContentList.UseCompatibleStateImageBehavior = False
        Me.ContentList.View = System.Windows.Forms.View.Details
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "report.ico")
        Me.ImageList1.Images.SetKeyName(1, "Open Folder_ico_1.ico")
        Me.ImageList1.Images.SetKeyName(2, "server4.ico")
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "List of files present(*.csv)"
        Me.ColumnHeader1.Width = 360
        '
        'BrowserDialog
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ClientSize = New System.Drawing.Size(377, 340)
        Me.Controls.Add(Me.Folderlabel)
        Me.Controls.Add(Me.ContentList)
        Me.Controls.Add(Me.FolderTreeView)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.OkBtn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BrowserDialog"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Browser for report folder"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OkBtn As System.Windows.Forms.Button
    Friend WithEvents FolderTreeView As System.Windows.Forms.TreeView
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents Folderlabel As System.Windows.Forms.Label
    Friend WithEvents ContentList As System.Windows.Forms.ListView
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
End Class

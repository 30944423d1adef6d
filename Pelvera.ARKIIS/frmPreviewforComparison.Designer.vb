<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPreviewforComparison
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPreviewforComparison))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.PrintToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.PageSetup = New System.Windows.Forms.ToolStripButton()
        Me.SaveToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.Properties = New System.Windows.Forms.ToolStripButton()
        Me.previewBrowser = New System.Windows.Forms.WebBrowser()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PrintToolStripButton, Me.PageSetup, Me.SaveToolStripButton, Me.Properties})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(840, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'PrintToolStripButton
        '
        Me.PrintToolStripButton.Image = CType(resources.GetObject("PrintToolStripButton.Image"), System.Drawing.Image)
        Me.PrintToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PrintToolStripButton.Name = "PrintToolStripButton"
        Me.PrintToolStripButton.Size = New System.Drawing.Size(52, 22)
        Me.PrintToolStripButton.Text = "&Print"
        '
        'PageSetup
        '
        Me.PageSetup.Image = My.Resources.Resources. _
            Print_preview___16
        Me.PageSetup.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PageSetup.Name = "PageSetup"
        Me.PageSetup.Size = New System.Drawing.Size(86, 22)
        Me.PageSetup.Text = "Page Setup"
        '
        'SaveToolStripButton
        '
        Me.SaveToolStripButton.Image = CType(resources.GetObject("SaveToolStripButton.Image"), System.Drawing.Image)
        Me.SaveToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SaveToolStripButton.Name = "SaveToolStripButton"
        Me.SaveToolStripButton.Size = New System.Drawing.Size(51, 22)
        Me.SaveToolStripButton.Text = "&Save"
        '
        'Properties
        '
        Me.Properties.Image = My.Resources.Resources.properties_doc_24_h
        Me.Properties.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Properties.Name = "Properties"
        Me.Properties.Size = New System.Drawing.Size(91, 22)
        Me.Properties.Text = "&Print Layout"
        '
        'previewBrowser
        '
        Me.previewBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.previewBrowser.Location = New System.Drawing.Point(0, 25)
        Me.previewBrowser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.previewBrowser.Name = "previewBrowser"
        Me.previewBrowser.Size = New System.Drawing.Size(840, 394)
        Me.previewBrowser.TabIndex = 1
        '
        'frmPreviewforComparison
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(840, 419)
        Me.Controls.Add(Me.previewBrowser)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmPreviewforComparison"
        Me.Text = "ARKIIS Report Viewer"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents SaveToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrintToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents previewBrowser As System.Windows.Forms.WebBrowser
    Friend WithEvents Properties As System.Windows.Forms.ToolStripButton
    Friend WithEvents PageSetup As System.Windows.Forms.ToolStripButton
End Class

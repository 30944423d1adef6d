Imports System.Windows.Forms
Partial Class ApplicationPools
    Inherits System.Windows.Forms.Form

    Friend WithEvents AppPooltoolbar As System.Windows.Forms.ToolStrip
    Friend WithEvents appPoolSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents AppPoolTree As System.Windows.Forms.TreeView
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents NoDataPanel As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents AppPoolRecycleTab As System.Windows.Forms.TabControl
    Friend WithEvents AppPoolTab As System.Windows.Forms.TabControl
    Friend WithEvents General As System.Windows.Forms.TabPage
    Friend WithEvents CPU As System.Windows.Forms.TabPage
    Friend WithEvents ProcessModel As System.Windows.Forms.TabPage
    Friend WithEvents ProcessOrphaning As System.Windows.Forms.TabPage
    Friend WithEvents RapidFailProtection As System.Windows.Forms.TabPage
    Friend WithEvents Recycle As System.Windows.Forms.TabPage
    Friend WithEvents appMenuFilter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents appMenuCustomize As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents appMenuRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menuPrintPreview As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuExport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AppContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents RefreshIcon As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExportIcon As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Printer As System.Windows.Forms.ToolStripButton
    Friend WithEvents pnlFilterOptions As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents txtEnteredValue As System.Windows.Forms.TextBox
    Friend WithEvents cboAdvancedFilters As System.Windows.Forms.ComboBox
    Friend WithEvents lblViewDetails As System.Windows.Forms.Label
    Friend WithEvents cmdDeleteFilter As System.Windows.Forms.Button
    Friend WithEvents cmdGoAdvancedfilter As System.Windows.Forms.Button
    Friend WithEvents lblAdvancedFilterName As System.Windows.Forms.Label
    Friend WithEvents lblQuickfilter As System.Windows.Forms.Label
    Friend WithEvents cmbSelectedField As System.Windows.Forms.ComboBox
    Friend WithEvents cmbSelectedOperators As System.Windows.Forms.ComboBox
    Friend WithEvents cmdEditFilter As System.Windows.Forms.Button
    Friend WithEvents cmdCreateNewFilter As System.Windows.Forms.Button
    Friend WithEvents cmdGo As System.Windows.Forms.Button
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents AppPoolDataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents mnuFilterStatus As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents processStatusUpdater As Pelvera.Office.Application.UI.ProcessStatusUpdater
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AnalyzerWindowfrm
    Inherits System.Windows.Forms.Form
    Implements ARK_Data_Management.TrackFilterClass, ARK_Data_Management.IProcessingDialog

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

    Friend WithEvents tabFilters As System.Windows.Forms.TabControl
    Friend WithEvents ReferenceFileLabel As System.Windows.Forms.Label
    Friend WithEvents ReferenceFileTextBox As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents CurrentReportLabel As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tabDescriptionLbl As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ReferenceReportDetailTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TargetReportDetailTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents ContextMenubtn As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ComparisonContextMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HistroyContextMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FilterContextMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExportContextMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintContextMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents History As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ComparisonToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HistoryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReportListToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FilterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Comparison As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Filter As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Export As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Preview As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ShowResults As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents AddedRecordsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeletedRecordsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ModifiedRecordsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SummaryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowAllChangesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowResultsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddedRecordsToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeletedRecordsToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ModifiedRecordsToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SummaryToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowAllToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowAllChangesToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents PrintExportButton As System.Windows.Forms.Button
    Friend WithEvents NoReportlabel As System.Windows.Forms.Label
    Friend WithEvents Nodatalabel As System.Windows.Forms.Label
    Friend WithEvents tvwreports As System.Windows.Forms.TreeView
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents RichTextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ToolTip3 As System.Windows.Forms.ToolTip
    Friend WithEvents ToolTip4 As System.Windows.Forms.ToolTip
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents DeleteHistory As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents dgReportData As System.Windows.Forms.DataGridView
    Friend WithEvents TargetFileLabel As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents TargetFileListComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents lblDifferenceDisplay As System.Windows.Forms.Label

    Private _listOfPrimaryKeys As String()
    Private _listOfReferenceFileFieldNames As List(Of String)
    Private _sourceFilePath As String
    Private _referenceFileID As String
    Private _targetFileID As String
    Private Const _TABLE_NAME_COLUMN_ALIAS As String = "Compared Folder Name"
    Private Const _FILE_PATH_COLUMN_ALIAS As String = "Compared Folder Name"
    Private Const _FOLDER_NAME_COLUMN_ALIAS As String = "Report Date and Time"
    Private Const _ALLCHANGES_TAB_DESCRIPTION_LABEL As String = "(Results found in Added, Deleted, Modified Records.)"
    Private _errorLogFilePath As String
    Friend AddedFilesCount As Long
    Friend DeletedFilesCount As Long
    Friend ModifiedFilesCount As Long
    Friend IsHistroyWindowEnabled As Boolean
    Friend IsCustomCompare As Boolean
    Public _IsCustomView As Boolean
    Private selectedTabCount As Integer
    Private totalTargetFileProcessed As Long
    Private totalAllRecordCount As Long
    Private targetFilesCount As Long
    Private filterAddedFilesCount As Long
    Private filterDeletedFilesCount As Long
    Private filterModifiedFilesCount As Long
    Private tabFilterCount As Integer
    Private _numberOfTargetFileCount As Integer
    Private objReportSelectionInfo As ARK_Data_Management.ReportSelectionInfo
    Friend innerProcessIndex As Double
    Private lstStoreComparedResult As List(Of ARK_Data_Management.ReportSelectionInfo)
    Public Const SPLIT_CHARACTR As String = "^&@*#"

End Class

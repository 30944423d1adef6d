' Declares part of a Windows Forms window for comparison reports: its Dispose override, the
' controls the designer creates, and the fields that hold report state. The controls include a
' toolbar, a split container, a tree view, a data grid, checked lists for web sites and virtual
' directories, a status strip and a context menu. Many state fields are Public, so other code can
' set the baseline and compare sides directly. None of the fields is given a value here, so
' reference fields start as Nothing and numeric ones start at zero.
Imports Pelvera.Office.Application.UI
Imports Microsoft.Web.Administration
Imports System.ComponentModel
Imports System.Security.Principal
Imports Pelvera.ARKIIS.Common
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmComparisonReportsData

    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base Form disposal runs even if disposing the component
        ' container throws.
        Try
            ' The container is released only on an explicit Dispose, when disposing is True, not
            ' during finalization. It can be Nothing when the form owns no non-control components,
            ' so the check avoids a NullReferenceException.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods attach to these controls through Handles clauses, and reassigning a
    ''' field moves those handlers to the new control.
    ''' </summary>
    Friend WithEvents toolComparisonReports As System.Windows.Forms.ToolStrip
    Friend WithEvents splitComparisonReports As System.Windows.Forms.SplitContainer
    Friend WithEvents toolExport As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolPrintpreview As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents toolDisplay As System.Windows.Forms.ToolStripLabel
    Friend WithEvents lblBaselineText As System.Windows.Forms.Label
    Friend WithEvents imgComparisonReport As System.Windows.Forms.ImageList
    Friend WithEvents grpFavorites As System.Windows.Forms.GroupBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblComparetext As System.Windows.Forms.Label
    Friend WithEvents tbrRefresh As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents lblCompareHeader As System.Windows.Forms.Label
    Friend WithEvents lblBaselineHeader As System.Windows.Forms.Label
    Friend WithEvents cmdImageButton As System.Windows.Forms.Button
    Friend WithEvents txtCompareWebSites As System.Windows.Forms.TextBox
    Friend WithEvents cmdGo As System.Windows.Forms.Button
    Friend WithEvents lblCompareServer As System.Windows.Forms.Label
    Friend WithEvents comparisonGridviewer As System.Windows.Forms.DataGridView
    Friend WithEvents chkListboxforwebsite As System.Windows.Forms.CheckedListBox
    Friend WithEvents lblBaselineHeaderText As System.Windows.Forms.TextBox
    Friend WithEvents lblCompareservervalue As System.Windows.Forms.TextBox
    Friend WithEvents txtCompareVirDir As System.Windows.Forms.TextBox
    Friend WithEvents cmdImageVirDirButton As System.Windows.Forms.Button
    Friend WithEvents cmdVirDirGo As System.Windows.Forms.Button
    Friend WithEvents chkListboxforVirDir As System.Windows.Forms.CheckedListBox
    Friend WithEvents tvwComparison As System.Windows.Forms.TreeView
    Friend WithEvents reportStatus As System.Windows.Forms.StatusStrip
    Friend WithEvents showorHide As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ctMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents menuExport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuPrintPreview As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuSeprator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menuRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblReporheader As System.Windows.Forms.Label
    Friend WithEvents lblReportName As System.Windows.Forms.Label
    Friend WithEvents toolComboPrimarykey As System.Windows.Forms.ComboBox
    Friend WithEvents toolTextPrimaryKey As System.Windows.Forms.Label

#Region " VARIABLE DECLARATION"

    ' TreeView Object for Reports Treeview
    Private _reportsTreeview As TreeView
    ''' <summary>
    ''' The second TreeView field sits beside the one for reports, and either stays Nothing until it
    ''' is assigned.
    ''' </summary>
    Private _virtualDirreportsTreeview As TreeView

    Private _rowIncrement As Integer
    Public gComparisonInfo As ComparisonInfo

    Private _selectedReportID As String

    Public _timeStampFoler As String
    ''' <summary>
    ''' These constants are fixed at compile time and cannot be reassigned while the program runs.
    ''' </summary>
    Private Const ReportSubCategoryView As String = "SubCategory"
    Private Const ReportCategoryView As String = "Category"
    Private Const ReportTopTab As String = "TopTab"

    ''' <summary>
    ''' A Const without an access modifier inside a class is Private, so this row height of 18 is
    ''' visible only within the form.
    ''' </summary>
    Const ROWHEIGHT As Short = 18
    Public _referenceWebSite As String
    Public _referenceVirDir As String
    Public _refereceServer As String
    Public _compareServer As String
    ''' <summary>
    ''' Long is wide enough to hold any Integer row index without overflow.
    ''' </summary>
    Public _selectedRow As Long
    Public _reportTagvalue As String
    Public _reportName As String

    Private _reportHeaderNode As TreeNode
    Private _reportWebSiteSubHeaderNode As TreeNode
    Private _reportASPSubHeaderNode As TreeNode
    Private _topTabNode As TreeNode
    Private _bottomTabNode As TreeNode

    Private _panelWidth As Long
    Private _tvwComparisonSelectedNode As TreeNode
    ''' <summary>
    ''' While this field is Nothing, handlers bound through Handles receive nothing. Assigning a new
    ''' updater detaches them from the old instance and attaches them to the new one.
    ''' </summary>
    Friend WithEvents processStatusUpdater As ProcessStatusUpdater

    Private _referenceApplicationPath As String
    Private _compareApplicationPath As String
    Private _selectedCSVFileName As String
    Private _reportFields As String
    Private _reportSubCategory As String

    ''' <summary>
    ''' Each dictionary is Nothing until created, so it must be created before any lookup. Calling
    ''' Add with a key that is already present throws ArgumentException.
    ''' </summary>
    Public _objBaselineWebSite As Dictionary(Of String, String)
    Public _objCompareWebSite As Dictionary(Of String, String)
    Public _objBaselineVirDir As Dictionary(Of String, String)
    Public _objCompareVirDir As Dictionary(Of String, String)


#End Region


End Class

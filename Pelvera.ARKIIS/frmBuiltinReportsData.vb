#Region "Imports"
Imports Pelvera.ARKIIS.Common
Imports System.ComponentModel
#End Region

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmBuiltinReportsData
    Inherits System.Windows.Forms.Form
    Implements IBuiltinReports

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form's handles and child controls are released
        ' even if disposing the component container throws.
        Try
            ' The container is disposed only on an explicit Dispose call. It stays Nothing when
            ' the designer added no components, so the check is needed.
            If disposing AndAlso components IsNot Nothing Then
                ' Disposing the container also disposes each component registered in it, so
                ' components created with the container as their owner need no separate Dispose
                ' call here.
                components.Dispose()
            End If
        Finally
            ' Passing the same disposing value on lets the base form tell an explicit Dispose
            ' apart from finalization, when managed child objects must not be touched.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declared WithEvents, so any Handles clause on these controls binds to whatever object the
    ''' field currently holds; assigning another control to one of these fields moves the handlers
    ''' to the new object and detaches them from the old one.
    ''' </summary>
    Friend WithEvents lblReportname As System.Windows.Forms.Label
    Friend WithEvents lblGeneratedDate As System.Windows.Forms.Label
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents cmdGo As System.Windows.Forms.Button
    Friend WithEvents cmbSelectedOperators As System.Windows.Forms.ComboBox
    Friend WithEvents cmbSelectedField As System.Windows.Forms.ComboBox
    Friend WithEvents lblQuickfilter As System.Windows.Forms.Label
    Friend WithEvents cmdEditFilter As System.Windows.Forms.Button
    Friend WithEvents cmdCreateNewFilter As System.Windows.Forms.Button
    Friend WithEvents lblServerNamelist As System.Windows.Forms.Label
    Friend WithEvents cmdBrowseforServer As System.Windows.Forms.Button
    Friend WithEvents txtSelectedServer As System.Windows.Forms.TextBox
    Friend WithEvents pnlBuilinReportsData As System.Windows.Forms.Panel
    Friend WithEvents pnlFilterOptions As System.Windows.Forms.Panel
    Friend WithEvents splFilter As System.Windows.Forms.Splitter
    Friend WithEvents cmdDeleteFilter As System.Windows.Forms.Button
    Friend WithEvents cmdGoAdvancedfilter As System.Windows.Forms.Button
    Friend WithEvents lblAdvancedFilterName As System.Windows.Forms.Label
    Friend WithEvents cboAdvancedFilters As System.Windows.Forms.ComboBox
    Friend WithEvents imlFilterImage As System.Windows.Forms.ImageList
    ''' <summary>
    ''' Each toolbar item below has its own WithEvents field, so a handler can be attached to each
    ''' button, separator or label on its own rather than to the strip as a whole.
    ''' </summary>
    Friend WithEvents tbrBuiltinReports As System.Windows.Forms.ToolStrip
    Friend WithEvents tbrRefresh As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbrSeperator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbrExport As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbrSeperator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbrPrintPreview As System.Windows.Forms.ToolStripButton
    Friend WithEvents txtEnteredValue As System.Windows.Forms.TextBox
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ctMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents menuExport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuPrintPreview As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuSeprator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menuRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lblFilter As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tbrFilterSeperator As System.Windows.Forms.ToolStripSeparator

#Region "Varibales"

    ''' <summary>
    ''' These public String fields start as Nothing, not an empty string. Code that reads them
    ''' before they are assigned must allow for Nothing.
    ''' </summary>
    Public CurrentQuery As String
    Public CurrentDBName As String
    Public ServerName As String
    Public ReportSubCategory As String
    Public ReportName As String
    Public FilterName As String
    Public SelectedTab As String
    Public SelectedTabforAdvanced As String
    Public FilterQuery As String
    ''' <summary>
    ''' Typed As Object, so member calls made through it are late bound and resolved only at run
    ''' time; a member the held object lacks fails then, not when compiling.
    ''' </summary>
    Public objActiveformobject As Object
    Public CheckReportCategory As String
    ''' <summary>
    ''' The array stays Nothing until it is assigned, so reading its Length or indexing it before
    ''' then throws a NullReferenceException.
    ''' </summary>
    Public AllFieldName() As String
    Public TableNameforSelectedField As String
    Public TableNameForQuickFilter As String
    Public TableNameforSelectedFieldForQuickFilter As String
    ''' <summary>
    ''' Also typed As Object, so it can hold any value, a boxed value type included, and needs a
    ''' cast before typed use.
    ''' </summary>
    Public StoredFieldNameForEdit As Object
    Public RefreshServerName As String
    Public RefreshFieldName As String
    Public sqlWhereClause As String
    Public ResultQuery As String
    Public ResultQueryForAdvancedFilter As String
    Public filterEnumerationQuery As String
    Public advancedFilterWhereClause As String
    Public ReportID As String
    ''' <summary>
    ''' A reference field that is Nothing until assigned; any member read through it before then
    ''' throws.
    ''' </summary>
    Public objAdvancedInfo As AdvancedFilterInfo
    ''' <summary>
    ''' These flags start as False until something sets them.
    ''' </summary>
    Public Childformselected As Boolean
    Public IsFilterApplied As Boolean
    Public CurrentFilterName As String
    ''' <summary>
    ''' Kept separately from IsFilterApplied above; the two are set independently, so one being True
    ''' says nothing about the other.
    ''' </summary>
    Public isAppliedFilter As Boolean


    Private _reportNameForBuiltinReports As String

    ''' <summary>
    ''' These private Strings also start as Nothing until assigned.
    ''' </summary>
    Private OperatorsModified As String
    Private QuickFilterQuery As String
    ''' <summary>
    ''' Starts False, the Boolean default, as do the other private flags below.
    ''' </summary>
    Private IsNumericField As Boolean
    Private SelectedFieldChanged As String
    Private ISChildlevelvalue As Boolean
    Private mblnIsInitialied As Boolean
    ''' <summary>
    ''' Starts at 0, the Integer default, until the resize code assigns it.
    ''' </summary>
    Private formResized As Integer  '-- used in Chidform resize

    'Constant Values
    Private Const StandardReportType As String = "0"
    ''' <summary>
    ''' The report type codes are Strings, so comparing against them is a text comparison; a value
    ''' such as "05" or one with a trailing space does not match.
    ''' </summary>
    Private Const BuiltinReportType As String = "5"
    ''' <summary>
    ''' Under the default binary comparison, matching a selected list text against these markers is
    ''' case-sensitive and needs the exact dashes shown.
    ''' </summary>
    Private Const NoFilter As String = "---No Filter---"
    Private Const SELECT_ITEM As String = "---Select Field---"
    Private Const SELECT_OPERATOR As String = "---Select Operator---"

#End Region

End Class

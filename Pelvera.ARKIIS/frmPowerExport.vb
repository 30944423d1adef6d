' Declares the controls and the state fields of a Windows Forms form, and the disposal step that
' releases the form's component container. The controls include labels, a combo box, date-time
' pickers, numeric up-downs, text boxes, buttons, group boxes, a panel, a data grid, a tree view
' with an image list, a folder browser dialog and a tooltip. Every control field is declared
' WithEvents, so handlers bound to them with Handles clauses follow whichever instance the field
' holds. The plain fields keep state for other members of the partial class. Dispose releases the
' container only on an explicit dispose, and then always hands off to the base form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmPowerExport
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Assigning a new instance to any of these WithEvents fields detaches Handles-bound handlers
    ''' from the old control and attaches them to the new one. Assigning Nothing leaves those
    ''' handlers attached to no control.
    ''' </summary>
    Friend WithEvents lblEveryWeekly As System.Windows.Forms.Label
    Friend WithEvents cmbSchedule As System.Windows.Forms.ComboBox
    Friend WithEvents lblStartTime As System.Windows.Forms.Label
    Friend WithEvents dtpStartTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents cmdAdvanced As System.Windows.Forms.Button
    Friend WithEvents grpDaily As System.Windows.Forms.GroupBox
    Friend WithEvents grpOnce As System.Windows.Forms.GroupBox
    Friend WithEvents grpIdle As System.Windows.Forms.GroupBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents dtpOnce As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblOnce As System.Windows.Forms.Label
    Friend WithEvents lblDailydays As System.Windows.Forms.Label
    Friend WithEvents numDaily As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblEvery As System.Windows.Forms.Label
    Friend WithEvents lblExample As System.Windows.Forms.Label
    Friend WithEvents cmdPassword As System.Windows.Forms.Button
    Friend WithEvents txtRunAs As System.Windows.Forms.TextBox
    Friend WithEvents lblRunAs As System.Windows.Forms.Label
    Friend WithEvents txtTaskName As System.Windows.Forms.TextBox
    Friend WithEvents lblTaskName As System.Windows.Forms.Label
    Friend WithEvents pnlSummary As System.Windows.Forms.Panel
    Friend WithEvents lblSummaryLine As System.Windows.Forms.Label
    Friend WithEvents Summarygrid As System.Windows.Forms.DataGridView
    Friend WithEvents lblSummaryTask As System.Windows.Forms.Label
    Friend WithEvents txtScheduleTime As System.Windows.Forms.TextBox
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents lblSchedule As System.Windows.Forms.Label
    Friend WithEvents lblSummaryRunAs As System.Windows.Forms.Label
    Friend WithEvents lblSummaryTaskName As System.Windows.Forms.Label
    Friend WithEvents tvwWebSiteCollection As System.Windows.Forms.TreeView
    Friend WithEvents lblCount As System.Windows.Forms.Label
    Friend WithEvents imgVirtualDirectoryReports As System.Windows.Forms.ImageList
    Friend WithEvents BrowseForFolder As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents lblTaskExample As System.Windows.Forms.Label
    Friend WithEvents tltValidExportPath As System.Windows.Forms.ToolTip

    ''' <summary>
    ''' The array has no size here, so it stays Nothing until code assigns one. Indexing it before
    ''' that throws a NullReferenceException.
    ''' </summary>
    Public AllFields() As String
    ''' <summary>
    ''' The type is Object, so any value can be stored here. Member access through this field is
    ''' resolved at run time when Option Strict is off.
    ''' </summary>
    Public StoredFieldNameForEdit As Object
    Public IsCreateFilter As Boolean
    Public IsFilterNothing As Boolean
    Public Index As Integer
    Public Password As String
    Public Username As String
    ''' <summary>
    ''' Dim at class level makes a field Private. This and the other Dim fields are visible only
    ''' inside this partial class, unlike the Public fields above.
    ''' </summary>
    Dim isBottomTabAdded As Boolean
    Dim CheckTopTabAdded As String
    Private _applicationPath As String
    Private _Servername As String
    Private SelectedServer As String
    Private SelectedReportType As String
    Private SelectedWebSiteName As String
    Private SelectedApplicationPoolName As String
    Private selectedReportName As String
    Private IsEditWebSite As Boolean
    Dim ReportID As String
    Dim ReportType As String
    Public IsBuiltinApplicationPool As Boolean
    Public IsBuiltinWebSite As Boolean
    Public IsBuiltinVirtualDirectory As Boolean
    Private ExportType As String
    Private ExportDir As String
    Dim IsExport As Boolean
    Dim IsPrint As Boolean
    Dim PrinterName As String
    Dim EditExport As Boolean
    Dim IsTimeStamFolder As Boolean
    Dim selectedDays As String
    Dim EditTask As Boolean
    Dim _webSiteMDBName As String
    Dim _DotNetMDBName As String
    Dim _webSiteVirDirMDBName As String
    Dim _BuiltinReportsMDBName As String
    Private selectedMonths As String
    Private tempselectedMonths As String
    ''' <summary>
    ''' Both month arrays start as Nothing and must be assigned before they are enumerated or
    ''' indexed.
    ''' </summary>
    Private AllMonths As String()
    Private ThirtyOneDayMonths As String()
    Private selectMonthsForm As frmSelectmonths
    Public AdvancedScheduleDetails As AdvancedScheduleInfo
    Public ChooosedMonths As String
    Private IsEditMode As Boolean
    Private blnActivated As Boolean
    Dim isVirtualDirectorySubNodeSelected As Boolean
    Private CheckorNotCheck As String
    Public IsEditbyTaskManager As Boolean
    Public EditTaskName As String
    Dim EditTab As String
    Public EditNode As Integer
    Dim WebSiteName As String
    Dim VirtualDirectoryName As String
    Dim VirSiteIndex As String
    Public TableNamebyEditTaskManager As String
    Public WebSiteorAppPoolCommon As String
    Public VirDirCommon As String
    Public VirSiteIndexCommon As String
    Dim ScheduleTable As String
    ''' <summary>
    ''' Like every Boolean field here, it starts as False until code sets it.
    ''' </summary>
    Private IsAlreadyLoaded As Boolean
    Private isProcessCanceled As Boolean
    Private LastCreatedDate As String
    Private IsSelectbackforWebSite As Boolean
    Private IsBuiltinReportsChanged As Boolean
    Private BuiltinReportsHeader As String
    Private _beforeSelectedReports As String
    Private IsEditReports As Boolean
    Private IsSpaceClick As Boolean
    Private _isCustomReports As Boolean
    Private objAddserver As frmAddServer
    Private ImageKey As String
    Private objServerNode As System.Windows.Forms.TreeNode
    ''' <summary>
    ''' The field starts at 0.
    ''' </summary>
    Private enumeratedTime As Integer

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block ensures the base form is disposed even if disposing the component
        ' container throws.
        Try
            ' disposing is False when the runtime finalizer calls this method, and managed objects
            ' must not be touched then. The components check guards the case where no container
            ' was ever created. AndAlso skips that check entirely when disposing is False.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base Form.Dispose then releases the form's window and its child controls.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class

Imports Pelvera.ARKIIS.Common
Imports Pelvera.ARKIIS.Reporting
Imports Pelvera.ARKIIS.UIManagement
Imports System.Data.OleDb
Imports OADODB
Imports System.Data.SqlClient
Imports Pelvera.Office.Application.UI
Imports Microsoft.Web.Administration
Imports Microsoft.Win32
Imports System.Windows.Forms.Form
Imports Pelvera.ReportViewer.Manager

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmComparisonReports
    Inherits Form
    Implements IComparer

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets the Handles clauses on this form's methods attach to whatever control the
    ''' field holds. Assigning another control to a field moves those handlers to it, and setting
    ''' the field to Nothing detaches them.
    ''' </summary>
    Friend WithEvents pnlCompareOptions As System.Windows.Forms.Panel
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents picDescription As System.Windows.Forms.PictureBox
    Friend WithEvents cmdBack As System.Windows.Forms.Button
    Friend WithEvents cmdNext As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents rdoWholeServer As System.Windows.Forms.RadioButton
    Friend WithEvents rdoVirtualDirectory As System.Windows.Forms.RadioButton
    Friend WithEvents rdoWebSites As System.Windows.Forms.RadioButton
    Friend WithEvents chkVitualDirectories As System.Windows.Forms.CheckBox
    Friend WithEvents chkWebSites As System.Windows.Forms.CheckBox
    Friend WithEvents lblwebsiteDescription As System.Windows.Forms.Label
    Friend WithEvents lblvirtualdirectoryDescription As System.Windows.Forms.Label
    Friend WithEvents lblWholeServerDescription As System.Windows.Forms.Label
    Friend WithEvents lblCount As System.Windows.Forms.Label
    Friend WithEvents lblSteps As System.Windows.Forms.Label
    Friend WithEvents lblStepsDescription As System.Windows.Forms.Label
    Friend WithEvents pnlServerSelection As System.Windows.Forms.Panel
    Friend WithEvents lblBaseline As System.Windows.Forms.Label
    Friend WithEvents lblCompare As System.Windows.Forms.Label
    Friend WithEvents tvwBaseline As System.Windows.Forms.TreeView
    Friend WithEvents tvwCompare As System.Windows.Forms.TreeView
    Friend WithEvents cmdAddServer As System.Windows.Forms.Button
    Friend WithEvents pnlWholeServer As System.Windows.Forms.Panel
    Friend WithEvents txtCompare As System.Windows.Forms.TextBox
    Friend WithEvents txtBaseline As System.Windows.Forms.TextBox
    Friend WithEvents cmdBrowseForComparisonServer As System.Windows.Forms.Button
    Friend WithEvents cmdBrowseForBaselineServer As System.Windows.Forms.Button
    Friend WithEvents lblSelectCompareServer As System.Windows.Forms.Label
    Friend WithEvents lblSelectBaselineServer As System.Windows.Forms.Label
    Friend WithEvents cmdExcludedFiles As System.Windows.Forms.Button
    Friend WithEvents lblBaselineAndComparedSites As System.Windows.Forms.Label
    Friend WithEvents tvwBaselineAndCompare As System.Windows.Forms.TreeView
    Friend WithEvents imgWebSiteReports As System.Windows.Forms.ImageList
    Friend WithEvents chkSelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents pnlReportSelection As System.Windows.Forms.Panel
    Friend WithEvents tvwReportSelection As System.Windows.Forms.TreeView
    Friend WithEvents tvwVirtualReports As System.Windows.Forms.TreeView
    Friend WithEvents rxtSummary As System.Windows.Forms.RichTextBox
    Friend WithEvents pnlSummary As System.Windows.Forms.Panel
    Friend WithEvents chkSelectWebSiteorVirAll As System.Windows.Forms.CheckBox

#Region "Variable Declaration"
    ''' <summary>
    ''' These three names start as Nothing, not String.Empty. VB's = operator treats Nothing and an
    ''' empty string as equal, but calling Trim or Length on one of them before it is assigned
    ''' throws.
    ''' </summary>
    Private _ServerName As String
    Private _refServerName As String
    Private _compServerName As String

    ''' <summary>
    ''' These explicit False initializers match the Boolean default, so removing them would change
    ''' no starting value.
    ''' </summary>
    Dim IsblnExpandActivatedforBaseline As Boolean = False
    Dim IsblnExpandActivatedforCompare As Boolean = False
    Dim IsblnExpandActivatedforCompareandBaseline As Boolean = False
    Dim IsblnExpandActivatedforReports As Boolean = False
    Dim IsblnExpandActivatedforVirReports As Boolean = False
    Dim IsVirtualDirectoryOnly As Boolean = False
    Dim IsWebSiteOnly As Boolean = False
    Dim IsBothWebSiteandVirtualDirectory As Boolean = False
    ''' <summary>
    ''' This stays Nothing until it is assigned, like the server name fields above.
    ''' </summary>
    Dim _compareServer As String
    Dim isCanceled As Boolean = False
    Dim _isCancelledPreparing As Boolean = False
    ''' <summary>
    ''' Each form instance gets its own empty dictionaries. Add throws ArgumentException on a key
    ''' that is already present, while assigning through the indexer overwrites the value. Loading
    ''' the same dictionary twice therefore needs a Clear first, or indexer assignment instead of
    ''' Add.
    ''' </summary>
    Dim referncesite As New Dictionary(Of String, String)
    Dim comparesite As New Dictionary(Of String, String)
    Private commonsite As New Dictionary(Of String, String)
    ''' <summary>
    ''' Unlike the neighbouring dictionaries, this one is not created here. It stays Nothing until
    ''' it is assigned, so it must be set before any Add or lookup.
    ''' </summary>
    Private objCommonBaselineSite As Dictionary(Of String, String)
    ''' <summary>
    ''' At class level Dim means Private, so these Dim fields have the same access as the fields
    ''' marked Private.
    ''' </summary>
    Dim objCommonCompareSite As New Dictionary(Of String, String)
    Dim objtempBaselineSite As New Dictionary(Of String, String)
    Dim objtempCompareSite As New Dictionary(Of String, String)
    Dim objtempBaselineVirDir As New Dictionary(Of String, String)
    Dim objtempCompareVirDir As New Dictionary(Of String, String)
    Private objCommonBaselineVirDir As New Dictionary(Of String, String)
    Dim objCommonCompareSiteVirDir As New Dictionary(Of String, String)
    Dim objBaselineserverName As New Dictionary(Of String, String)
    Dim objCompareserverName As New Dictionary(Of String, String)
    ''' <summary>
    ''' Unlike the other fields, these Public fields can be read and written by any code that holds
    ''' a reference to the form. The strings start as Nothing and IsCancelComparisonReports starts
    ''' as False.
    ''' </summary>
    Public CurrentDBName As String
    Public CurrentQuery As String
    Public ResultQuery As String
    Public TableNameforSelectedField As String
    Public ReportID As String
    Public advancedFilterWhereClause As String
    Public RefreshServerName As String
    ''' <summary>
    ''' This field is Public despite its underscore prefix, so code outside the form may change it.
    ''' </summary>
    Public _BottomTabvisible As Boolean = False
    Public IsCancelComparisonReports As Boolean
    ''' <summary>
    ''' Field initializers run in declaration order, so this must stay above applicationPath. If it
    ''' were declared later, it would still be Nothing when applicationPath is built, and Trim would
    ''' throw.
    ''' </summary>
    Dim environmentUserName As String = Environment.UserName
    Public applicationPath As String = Pelvera.ARKIIS.Common.Product.GetApplicationStartupPath.TrimEnd("\"c) + "\Comparison\" + environmentUserName.Trim()
    ''' <summary>
    ''' These two start as empty strings rather than Nothing, so Trim or Length on them works before
    ''' any assignment.
    ''' </summary>
    Dim HeaderText As String = String.Empty
    Dim NodeImage As String = String.Empty
    ''' <summary>
    ''' This stays Nothing until a form instance is created and assigned to it.
    ''' </summary>
    Dim objViewExcludedLists As frmViewExcludedLists
    Dim EditOption As Boolean = False
    Dim EditReportsOption As Boolean = False
    Dim isVirtualDirectorySubNodeSelected As Boolean = False
    ''' <summary>
    ''' This holds text rather than a Boolean, and it is Nothing until it is first assigned.
    ''' </summary>
    Dim CheckorNotCheck As String
    Dim BuiltinReportType As Boolean = False
    Dim IsWebsiteforWholeIISServer As Boolean = False
    Dim IsVirDirForWholeIISServer As Boolean = False
    Dim dicSelectedSite As New Dictionary(Of String, String)
    Dim countMDBName As String
    Dim countTableName As String
    Dim dicKey As Integer = 1
    Dim _timeStampFoler As String
    Dim _IsCount As Boolean = False
    ''' <summary>
    ''' This starts as String.Empty, while _timeStampFoler above starts as Nothing. A string call on
    ''' that one before assignment throws.
    ''' </summary>
    Dim _parentNode As String = String.Empty
    Dim _isbottomTab As Boolean = False
    Dim _isWholeIISServer As Boolean = False
#End Region

    ''' <summary>
    ''' Every WithEvents control field is Nothing until InitializeComponent assigns it, so no
    ''' control may be touched before this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form releases its handle and controls even if
        ' disposing the component container throws.
        Try
            ' components stays Nothing when the designer added no non-control components. When
            ' disposing is False (the finalizer path), managed objects are left alone.
            If disposing AndAlso components IsNot Nothing Then
                ' Disposing the container also disposes every component that was added to it.
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class

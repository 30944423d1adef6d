' The designer-generated half of a Windows Form that implements IToolBarUpdate and IAppPoolsInfo.
' It holds public and private fields that other code can read and set, such as server name,
' selected tab names and tags, report identifiers, query text and filter clauses. Its only
' behavior is Dispose, which releases the designer's component container before the base form
' cleans up.
Imports Microsoft.Win32
Imports System.Data.OleDb
Imports Vypack.UIManagement
Imports System.Windows.Forms
Imports Microsoft.Win32.Registry
Imports Microsoft.Web.Administration
Imports Pelvera.ARKIIS.Common
Imports System.ComponentModel


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ApplicationPools
    Inherits System.Windows.Forms.Form
    Implements IToolBarUpdate, IAppPoolsInfo

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public _serverName As String
    Dim _appPoolMDBName As String = "AppPoolDataDB.mdb"
    ''' <summary>
    ''' VB runs field initializers in declaration order, so _appPoolMDBName is already set when this
    ''' concatenation runs. Moving this line above it would leave the name as Nothing, which &amp;
    ''' treats as an empty string, so the path would end in a bare backslash.
    ''' </summary>
    Public _appMDBPath As String = Product.GetApplicationStartupPath & "\" & _appPoolMDBName
    Public _topSelectedTabName As String
    Public _bottomSelectedTabName As String
    Dim _serverLevel As Boolean
    Public _appPoolLevel As Boolean
    Public _selectedNodeFullPath As String
    Public _topTabTag As Integer
    Public _bottomTabTag As Integer
    Public BuiltinReportsSelectedTab As String
    Public IsRefreshSelected As Boolean
    Public IsBuiltinReportsSelected As Boolean
    Public objBuiltinReports As frmBuiltinReport
    Public ReportName As String
    Public ReportSubcategory As String
    Public ISChildFormSelected As Boolean
    Public objBuiltinReportsdata As frmBuiltinReportsData
    Public objAdvancedFilter As frmAdvancedFilter
    Public SelectedServerinConnectServer As String
    Public ReportIndex As String
    Public selectedTabForAdvancedFilter As String
    Dim _reportNameForBuiltinReports As String
    Public _webSiteSetting As Boolean
    Public _dotNetSetting As Boolean
    ''' <summary>
    ''' The only flag here with a non-default start value; every other Boolean field starts False.
    ''' </summary>
    Public _treeviewVisible As Boolean = True
    Public _treeviewSize As Integer
    Dim isAppliedFilter As Boolean
    Dim isAppliedCustimize As Boolean
    Public CurrentDBName As String
    Public CurrentQuery As String
    Public sqlWhereClause As String
    Public AllFieldName() As String
    Public ResultQuery As String
    Public TableNameforSelectedField As String
    Public ReportID As String
    Public advancedFilterWhereClause As String
    Public RefreshServerName As String
    Public RefreshFieldName() As String
    Public StoredFieldNameForEdit As Object
    Public SiteIndex As String
    Public ApplicationPoolName As String
    Dim QuickFilterQuery As String
    Public CurrentFilterName As String
    Const INVALID_DATA_TYPE As Short = -1
    Public TreeviewImageKey As String
    Public _SelectedAppPool As String
    Public _BottomTabvisible As Boolean
    Public _currentDBName As String
    Public _currentQuery As String
    Dim isCanceled As Boolean
    Const StandardReportType As String = "0"
    Const BuiltinReportType As String = "5"
    Const SelectOperator As Short = 200

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False the call comes from finalization, where other managed
            ' objects must not be touched. The null check covers a form whose designer never
            ' created a container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Inside Finally so the base form is disposed even if releasing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class

' Holds one part of a designer-generated Windows Forms form that implements three interfaces from
' the Common namespace. This part releases the designer's component container when the form is
' disposed and declares the form's state fields. Most fields are Public, so any code that holds a
' reference to the form can read or set them. Until assigned, they keep the language defaults:
' False, Nothing or 0.
Imports Pelvera.ARKIIS.Common
Imports System.ComponentModel
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class WebSites
    Inherits System.Windows.Forms.Form
    Implements Pelvera.ARKIIS.Common.IToolBarUpdate, Pelvera.ARKIIS.Common.IWebSitesInfo, Pelvera.ARKIIS.Common.IFavoriteGroupsInfo

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block runs the base dispose even if disposing the components throws.
        Try
            ' Components are released only on an explicit dispose, when disposing is True, and
            ' only if the container was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base form always gets the original disposing flag, so its own cleanup follows
            ' the same explicit-or-finalizer path.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer

#Region "Variables"

    Public _serverName As String
    ''' <summary>
    ''' One As clause in a declaration list gives every name in the list that type, so both fields
    ''' are Strings.
    ''' </summary>
    Private _applicationPath, _mdbPath As String
    Private _serverLevel As Boolean
    Public _SiteLevel, _DirectoryLevel, _BottomTabvisible, _groupLevel As Boolean
    Public _selectedNodeFullPath As String
    Public _webSiteSetting, _dotNetSetting As Boolean
    Public _topSelectedTabName As String
    Public _topTabTag, _bottomTabTag As Integer
    Public _bottomSelectedTabName As String
    Private _isFormLoading As Boolean

    Private _reportNameForBuiltinReports As String

    ''' <summary>
    ''' This is the only Boolean field here with an initializer, so it starts True while the others
    ''' start False.
    ''' </summary>
    Public _treeviewVisible As Boolean = True
    Public _treeviewSize As Integer
    Public BuiltinReportsTabName As String
    Public IsBuiltinReportsSelected As Boolean
    Public IscancelVirCollection As Boolean
    Public ReportName As String
    Public objBuiltinReports As frmBuiltinReport
    Public objBuiltinReportsData As frmBuiltinReportsData
    Public objAdvancedFilter As frmAdvancedFilter
    Public IsChildformSelected As Boolean
    Public IsRefreshSelected As Boolean
    Public SelectedServerinConnectServer, ReportSubcategory, ReportIndex As String
    Public BuiltinReportsMDB As String
    Public Childlevel As Boolean
    Public selectedTabForAdvancedFilter As String
    Public CurrentDBName, CurrentQuery As String
    Public sqlWhereClause As String
    ''' <summary>
    ''' The array stays Nothing until assigned, so readers must check for Nothing before indexing.
    ''' </summary>
    Public AllFieldName() As String
    Public ResultQuery As String
    Public TableNameforSelectedField As String
    Public ReportID As String
    Public advancedFilterWhereClause As String
    Public RefreshServerName As String
    Public RefreshFieldName As String()
    Public StoredFieldNameForEdit As Object
    Public SiteIndex As String
    Public DirectoryName As String
    'For Checking whether the Directory has been selected or not 
    Public ISVirtualDirectoriesSelected As Boolean

    'For setting the Query for QuickfilterRecords
    Dim QuickFilterQuery As String
    ''' <summary>
    ''' The Dim field on the line above has no modifier, so it is Private at class level, unlike
    ''' this Public field.
    ''' </summary>
    Public strValue As String
    'To know the Advance filter name in Advanced filter
    Public CurrentFilterName As String

    Public IsCancelPowerExportScheduling As Boolean
    Public TreeviewImageKey As String

    Public _SelectedWebSiteID As String
    Private isAppliedFilter As Boolean
    Private isAppliedCustimize As Boolean

    'Starts Custom website and FavoriteGroup Implementation
    Public _IsApplicationLevel As Boolean
    Private _groupName As String
    Private _isSavedGroup As Boolean
    Private _isFavoriteGroupClick As Boolean
    Private _isWebSiteTreeLevel As Boolean
    Private _isFavoriteTreelevel As Boolean
    Private _isNodeRightClick As Boolean
    'Ends Custom website and FavoriteGroup Implementation
    Public _currentDBName As String
    Public _currentQuery As String
   
    Private isCanceled As Boolean

    ''' <summary>
    ''' These Short constants are private compile-time values with no use in this part of the class.
    ''' </summary>
    Private Const INVALID_DATA_TYPE As Short = -1
    Private Const SelectOperator As Short = 200

#End Region
End Class

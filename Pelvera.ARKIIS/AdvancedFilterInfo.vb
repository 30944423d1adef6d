' Holds the settings for one advanced-filter operation: the filter's name and mode, the report and
' tables it targets, its field lists, SQL fragments and outcome flags. Each property reads or
' writes one private field with no checks or side effects, so callers share state by passing the
' same instance around. Only the constructor and field initializers set values on their own: Mode
' starts at none, the dirty and custom-report flags start False, and field-value loading starts
' True. Option Strict Off lets the Object-typed members be late-bound and converted implicitly.
Option Strict Off
Option Explicit On

Public Class AdvancedFilterInfo
    ''' <summary>
    ''' Kept as Object even though FilterName exposes it as String; the getter converts it with CStr
    ''' on every read.
    ''' </summary>
    Private strFilterName As Object
    Private strADTabName As String
    Private strADReportID As String
    Private strADDomainName As String
    Private strADHostName As String
    ''' <summary>
    ''' Both field lists are Object, so callers may store any list or array shape here, and this
    ''' class never checks the type.
    ''' </summary>
    Private varAllFields As Object
    Private varSelectedFields As Object
    ''' <summary>
    ''' Typed by SavedFilter's mode enum, not the SavedFilterModeEnum nested in this class, so
    ''' assigned values must come from SavedFilter.
    ''' </summary>
    Private FilterMode As SavedFilter.SavedFilterModeEnum
    Private strReportDBName As String
    Private strReportTableName As String
    Private strCustomReportTableName As String
    Private blnIsCustomReport As Boolean = False
    ''' <summary>
    ''' The default query and the where clause are stored separately; nothing here combines them or
    ''' derives ResultQuery from them.
    ''' </summary>
    Private strDefaultSQLQuery As String
    Private strSQLWhereClause As String
    ''' <summary>
    ''' This string sits alongside the two list objects, and this class does not keep them in step;
    ''' a caller that changes one must update the other.
    ''' </summary>
    Private strCommaSeparatedFields As String
    Private FilterTypeSetting As SavedFilter.FilterTypeEnum
    Private ResultQueryExpression As String
    Private IsCanceled As Boolean
    ''' <summary>
    ''' Starts False, and no code in this class sets it, so callers must mark changes themselves.
    ''' </summary>
    Private blnIsDirty As Boolean = False
    ''' <summary>
    ''' Starts True, so a new instance asks for field values to be loaded unless a caller turns this
    ''' off.
    ''' </summary>
    Private blnLoadFieldValues As Boolean = True
    Private ReportTypeSetting As mVariables.ReportTypeEnum
    ''' <summary>
    ''' Separate from Mode; setting either one leaves the other unchanged.
    ''' </summary>
    Private IsEditFilter As Boolean
    Public Property EditFilter() As Boolean
        Get
            EditFilter = IsEditFilter
        End Get
        Set(ByVal Value As Boolean)
            IsEditFilter = Value
        End Set
    End Property
    Public Property ReportType() As mVariables.ReportTypeEnum
        Get
            ReportType = ReportTypeSetting
        End Get
        Set(ByVal Value As mVariables.ReportTypeEnum)
            ReportTypeSetting = Value
        End Set
    End Property
    Public Property FilterType() As SavedFilter.FilterTypeEnum
        Get
            FilterType = FilterTypeSetting
        End Get
        Set(ByVal Value As SavedFilter.FilterTypeEnum)
            FilterTypeSetting = Value
        End Set
    End Property
    Public Property SelectedTabName() As String
        Get
            SelectedTabName = strADTabName
        End Get
        Set(ByVal Value As String)
            strADTabName = Value
        End Set
    End Property
    Public Property DomainName() As String
        Get
            DomainName = strADDomainName

        End Get
        Set(ByVal Value As String)
            strADDomainName = Value
        End Set
    End Property
    Public Property FieldsList() As Object
        Get
            FieldsList = varAllFields

        End Get
        Set(ByVal Value As Object)
            varAllFields = Value
        End Set
    End Property
    Public Property SelectedFieldsList() As Object
        Get
            SelectedFieldsList = varSelectedFields

        End Get
        Set(ByVal Value As Object)
            varSelectedFields = Value
        End Set
    End Property
    Public Property Mode() As SavedFilter.SavedFilterModeEnum
        Get
            Mode = FilterMode
        End Get
        Set(ByVal Value As SavedFilter.SavedFilterModeEnum)
            FilterMode = Value
        End Set
    End Property
    Public Property ReportID() As String
        Get
            ReportID = strADReportID
        End Get
        Set(ByVal Value As String)
            strADReportID = Value
        End Set
    End Property
    Public Property ReportDatabaseName() As String
        Get
            ReportDatabaseName = strReportDBName
        End Get
        Set(ByVal Value As String)
            strReportDBName = Value
        End Set
    End Property
    Public Property ReportTableName() As String
        Get
            ReportTableName = strReportTableName
        End Get
        Set(ByVal Value As String)
            strReportTableName = Value
        End Set
    End Property
    Public Property CustomReportTempTableName() As String
        Get
            CustomReportTempTableName = strCustomReportTableName
        End Get
        Set(ByVal Value As String)
            strCustomReportTableName = Value
        End Set
    End Property
    Public Property IsCustomReport() As Boolean
        Get
            IsCustomReport = blnIsCustomReport
        End Get
        Set(ByVal Value As Boolean)
            blnIsCustomReport = Value
        End Set
    End Property
    Public Property HostName() As String
        Get
            HostName = strADHostName
        End Get
        Set(ByVal Value As String)
            strADHostName = Value
        End Set
    End Property
    Public Property DefaultSQLQuery() As String
        Get
            DefaultSQLQuery = strDefaultSQLQuery
        End Get
        Set(ByVal Value As String)
            strDefaultSQLQuery = Value
        End Set
    End Property
    Public Property SQLWhereClause() As String
        Get
            SQLWhereClause = strSQLWhereClause
        End Get
        Set(ByVal Value As String)
            strSQLWhereClause = Value
        End Set
    End Property
    Public Property IsDirty() As Boolean
        Get
            IsDirty = blnIsDirty
        End Get
        Set(ByVal Value As Boolean)
            blnIsDirty = Value
        End Set
    End Property
    Public Property LoadFieldValues() As Boolean

        Get

            LoadFieldValues = blnLoadFieldValues

        End Get
        Set(ByVal Value As Boolean)

            blnLoadFieldValues = Value

        End Set

    End Property
    Public Property FilterName() As String
        Get

            ' Converts the Object-typed backing field to String on each read.
            FilterName = CStr(strFilterName)

        End Get
        Set(ByVal Value As String)

            ' Stores the String into the Object field, so the stored value stays a String.
            strFilterName = Value

        End Set
    End Property
    Public Property CommaSeparatedFieldsList() As String
        Get
            CommaSeparatedFieldsList = strCommaSeparatedFields
        End Get
        Set(ByVal Value As String)
            strCommaSeparatedFields = Value
        End Set
    End Property
    Public Property ResultQuery() As String
        Get
            ResultQuery = ResultQueryExpression
        End Get
        Set(ByVal Value As String)
            ResultQueryExpression = Value
        End Set
    End Property
    ''' <summary>
    ''' Backed by the IsCanceled field, so search for both names when tracing where cancellation is
    ''' set or read.
    ''' </summary>
    Public Property IsCancelledforAdvancedFilter() As Boolean
        Get
            IsCancelledforAdvancedFilter = IsCanceled
        End Get
        Set(ByVal Value As Boolean)
            IsCanceled = Value
        End Set
    End Property
    Sub New()
        ' A new instance is neither a new filter nor an edit until a caller sets Mode.
        Mode = SavedFilter.SavedFilterModeEnum.SavedFilterModeNone
        ' Both list fields are still Nothing when construction begins, so they stay Nothing until
        ' a caller assigns FieldsList or SelectedFieldsList.
        If Not IsNothing(varAllFields) = True Then varAllFields = Nothing

        If Not IsNothing(varSelectedFields) = True Then varSelectedFields = Nothing

    End Sub
    ''' <summary>
    ''' The values 0, 1 and 2 mark no mode, a new filter and an edit; the Mode property uses
    ''' SavedFilter.SavedFilterModeEnum instead of this enum.
    ''' </summary>
    Public Enum SavedFilterModeEnum
        SavedFilterModeNone = 0
        SavedFilterModeNew = 1
        SavedFilterModeEdit = 2
    End Enum
End Class

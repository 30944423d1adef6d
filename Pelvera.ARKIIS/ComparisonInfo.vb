''' <summary>
''' Holds one comparison entry between a baseline server and a compared server as plain get/set
''' properties. It records which scope flags were selected, the timestamp folder, both server names,
''' a property header with its baseline and compared values, and the report name with its category
''' and subcategory. Nothing is validated or derived: every property reads and writes only its own
''' backing field.
''' </summary>
Public Class ComparisonInfo

    ''' <summary>
    ''' The five selection flags are independent fields that start as False, and nothing here keeps
    ''' them mutually exclusive, so callers decide which combinations are meaningful.
    ''' </summary>
    Private _isBaselineWebSiteSelected As Boolean = False
    Private _isBaselineVirtualDirSelected As Boolean = False
    Private _isWholeIISServerWebSiteSelected As Boolean = False
    Private _isWholeIISServerVirtualDirSelected As Boolean = False
    Private _isWholeIISServerWebSiteandVirtualDirSelected As Boolean = False
    ''' <summary>
    ''' The string fields have no initializer, so they read as Nothing until set, not as empty
    ''' strings.
    ''' </summary>
    Private _timeStampFolder As String
    Private _referenceServerName As String
    Private _compareServerName As String
    Private _propertiesHeaderName As String
    Private _referenceValue As String
    Private _compareValue As String
    Private _reportName As String
    Private _reportCategoryName As String
    Private _reportSubCategoryName As String

    Public Property IsBaselineWebSiteSelected() As Boolean
        Get
            Return _isBaselineWebSiteSelected
        End Get
        Set(ByVal value As Boolean)
            _isBaselineWebSiteSelected = value
        End Set
    End Property

    Public Property IsBaselineVirtualDirSelected() As Boolean
        Get
            Return _isBaselineVirtualDirSelected
        End Get
        Set(ByVal value As Boolean)
            _isBaselineVirtualDirSelected = value
        End Set
    End Property

    Public Property IsWholeIISServerWebSiteSelected() As Boolean
        Get
            Return _isWholeIISServerWebSiteSelected
        End Get
        Set(ByVal value As Boolean)
            _isWholeIISServerWebSiteSelected = value
        End Set
    End Property
    Public Property IsWholeIISServerVirtualDirSelected() As Boolean
        Get
            Return _isWholeIISServerVirtualDirSelected
        End Get
        Set(ByVal value As Boolean)
            _isWholeIISServerVirtualDirSelected = value
        End Set
    End Property
    ''' <summary>
    ''' This combined flag is stored separately and is not computed from the web-site and
    ''' virtual-directory flags above, so setting both of those leaves it False.
    ''' </summary>
    Public Property IsWholeIISServerWebSiteandVirtualDirSelected() As Boolean
        Get
            Return _isWholeIISServerWebSiteandVirtualDirSelected
        End Get
        Set(ByVal value As Boolean)
            _isWholeIISServerWebSiteandVirtualDirSelected = value
        End Set
    End Property

    Public Property TimeStampFolder() As String
        Get
            Return _timeStampFolder
        End Get
        Set(ByVal value As String)
            _timeStampFolder = value
        End Set
    End Property

    ''' <summary>
    ''' BaselineServerName is backed by _referenceServerName, so when tracing a value, search for
    ''' both the property name and the field name.
    ''' </summary>
    Public Property BaselineServerName() As String
        Get
            Return _referenceServerName
        End Get
        Set(ByVal value As String)
            _referenceServerName = value
        End Set
    End Property

    Public Property CompareServerName() As String
        Get
            Return _compareServerName
        End Get
        Set(ByVal value As String)
            _compareServerName = value
        End Set
    End Property

    Public Property PropertiesHeaderName() As String
        Get
            Return _propertiesHeaderName
        End Get
        Set(ByVal value As String)
            _propertiesHeaderName = value
        End Set
    End Property


    ''' <summary>
    ''' BaselineValue likewise stores into _referenceValue, while CompareValue below uses the
    ''' matching _compareValue.
    ''' </summary>
    Public Property BaselineValue() As String
        Get
            Return _referenceValue
        End Get
        Set(ByVal value As String)
            _referenceValue = value
        End Set
    End Property

    Public Property CompareValue() As String
        Get
            Return _compareValue
        End Get
        Set(ByVal value As String)
            _compareValue = value
        End Set
    End Property

    Public Property ReportName() As String
        Get
            Return _reportName
        End Get
        Set(ByVal value As String)
            _reportName = value
        End Set
    End Property

    Public Property ReportCategoryName() As String
        Get
            Return _reportCategoryName
        End Get
        Set(ByVal value As String)
            _reportCategoryName = value
        End Set
    End Property

    Public Property ReportSubCategoryName() As String
        Get
            Return _reportSubCategoryName
        End Get
        Set(ByVal value As String)
            _reportSubCategoryName = value
        End Set
    End Property

End Class

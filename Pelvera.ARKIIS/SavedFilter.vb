Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.Common
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.mVariables

Partial Public Class SavedFilter

#Region "Constants"

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' Module Name   : SavedFilter
    ' Attributes    : All constants
    ' Purpose       : This will contain all the constants
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Const SELECT_ITEM As String = "---Select Field---"
    Private Const SELECT_OPERATOR As String = "---Select Operator---"
    ''' <summary>
    ''' Stored in a Short, so it fits the Integer [Report Type] and [Filter Type] columns.
    ''' </summary>
    Private Const INVALID_DATA_TYPE As Short = -1
    Private Const MsgBoxCaption As String = "Advanced Filter"

    ''' <summary>
    ''' Jet opens the file by its path, so it is read as an Access database even though the
    ''' extension is not .mdb.
    ''' </summary>
    Private Const SAVED_FILTER_DATABASE_NAME As String = "SavedFilters.src"

#End Region

#Region "Private Variables"

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' Module Name   : SavedFilter
    ' Attributes    : All Private variables
    ' Purpose       : This will contain all the variables
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' Variable Name     : mstrReportDatabaseName 
    ' Datatype          : String
    ' Purpose           : this holds report database name
    ' Used in Procedure: ReportDatabaseName Property Let and Get
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private mstrReportDatabaseName As String

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' Variable Name     : mstrReportTableName
    ' Datatype          : String
    ' Purpose           : this holds report table name
    ' Used in Procedure: ReportTableName Property Let and Get
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private mstrReportTableName As String
    Private mstrCustomReportTable As String
    Private msblnIscustomReport As Boolean

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' Variable Name     : mstrReportTableNameChanged
    ' Datatype          : String
    ' Purpose           : This variable contains tablename when table name is 
    '                     changed and resets the filter
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private mstrReportTableNameChanged As String
    Private mstrFieldNameChanged As String
    Private mFieldsCollection As Object

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' Variable Name     : mstrSavedFilterName 
    ' Datatype          : String
    ' Purpose           : this holds the saved filter file name
    ' Used in Procedure: SavedFilterName Property Let and Get
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private mstrSavedFilterName As String

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' Variable Name     : mFilterModeSetting 
    ' Datatype          : SavedFilterModeEnum
    ' Purpose           : In which mode saved filter form should be
    ' Used in Procedure: Mode Property Let and Get
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private mFilterModeSetting As SavedFilterModeEnum

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' Variable Name     : mstrReportID
    ' Datatype          : String
    ' Purpose           : this holds the report id
    ' Used in Procedure: ReportID Property Let and Get
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private mstrReportID As String

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' Variable Name     : mstrSQLWhereClause
    ' Datatype          : String
    ' Purpose           : This holds the SQL where conditions based on which the 
    '                     records are filtered out for the report 
    ' Used in Procedure: SQLWhereClause Property Let and Get
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private mstrSQLWhereClause As String

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' Variable Name     : mstrDefaultSQLQuery
    ' Datatype          : String
    ' Purpose           : This holds the default SQL query used for this report 
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private mstrDefaultSQLQuery As String

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' Variable Name     : mstrAppPath
    ' Datatype          : String
    ' Purpose           : this holds applilcation path
    ' Used in Procedure: AppPath Property Let and Get
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private mstrAppPath As String

    Private mFilterTypeSetting As FilterTypeEnum
    Public FieldsList() As String
    Private mReportTypeSetting As ReportTypeEnum


#End Region

#Region "Public Methods"

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' Name          : SetInfo
    ' Purpose       : This is used to set the values to the class properties.
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' Parameters:
    ' Name          Type                                Purpose 
    ' PropertyName  SavedFilter.FilterPropertyEnum      Indicates the property
    '                                                     that is being set.
    ' varPropValue  Object                              The value being set to the 
    '                                                     Specific property.
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Sub SetInfo(ByRef PropertyName As FilterPropertyEnum, ByRef varPropValue As Object)
        ' Each field is assigned directly, not through its property. So the Mode check against
        ' SavedFilterModeNone and the Trim in SQLWhereClause do not run for values set here. A
        ' value that cannot convert to the field's type raises an error, which is logged and
        ' leaves the field unchanged.
        Try
            Select Case PropertyName
                Case FilterPropertyEnum.FilterPropertyReportDatabaseName
                    mstrReportDatabaseName = varPropValue
                Case FilterPropertyEnum.FilterPropertyAppPath
                    mstrAppPath = varPropValue
                Case FilterPropertyEnum.FilterPropertyReportTableName
                    mstrReportTableName = varPropValue
                Case FilterPropertyEnum.FilterPropertyEditMode
                    mFilterModeSetting = varPropValue
                Case FilterPropertyEnum.FilterPropertyFilterName
                    mstrSavedFilterName = varPropValue
                Case FilterPropertyEnum.FilterPropertyReportID
                    mstrReportID = varPropValue
                Case FilterPropertyEnum.FilterPropertySQLWhereClause
                    mstrSQLWhereClause = varPropValue
                Case FilterPropertyEnum.FilterPropertyFilterType
                    mFilterTypeSetting = varPropValue
                Case FilterPropertyEnum.FilterPropertyReportType
                    mReportTypeSetting = varPropValue
                Case FilterPropertyEnum.FilterPropertyDefaultSQLQuery
                    mstrDefaultSQLQuery = varPropValue
                Case FilterPropertyEnum.FilterPropertyReportTableNameChanged
                    mstrReportTableNameChanged = varPropValue
                Case FilterPropertyEnum.FilterPropertyCustomReportTempTableName
                    mstrCustomReportTable = varPropValue
                Case FilterPropertyEnum.FilterPropertyIsCustomReport
                    msblnIscustomReport = varPropValue

                ' FilterPropertySavedFilterDatabaseName comes here, because that property is
                ' read-only and can only be read through GetInfo.
                Case Else
                    MsgBox("Invalid property name.", MsgBoxStyle.Exclamation, MsgBoxCaption)
            End Select
        Catch ex As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SavedFilter", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' Name          : GetInfo
    ' Purpose       : This function is used to get the values of the class properties.
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' Parameters:
    ' Name          Type                                Purpose 
    ' PropertyName  SavedFilter.FilterPropertyEnum      Indicates the property
    '                                                     that is requested.
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Function GetInfo(ByRef PropertyName As FilterPropertyEnum) As Object
        Try
            Dim varPropValue As Object
            varPropValue = Nothing
            ' Only these properties can be read. DefaultSQLQuery, ReportTableNameChanged,
            ' CustomReportTempTableName and IsCustomReport can be set through SetInfo but fall to
            ' Case Else here.
            Select Case PropertyName
                Case FilterPropertyEnum.FilterPropertyReportDatabaseName
                    varPropValue = ReportDatabaseName
                Case FilterPropertyEnum.FilterPropertyAppPath
                    varPropValue = AppPath
                Case FilterPropertyEnum.FilterPropertyReportTableName
                    varPropValue = ReportTableName
                Case FilterPropertyEnum.FilterPropertyEditMode
                    varPropValue = Mode
                Case FilterPropertyEnum.FilterPropertyFilterName
                    varPropValue = SavedFilterName
                Case FilterPropertyEnum.FilterPropertyReportID
                    varPropValue = ReportID
                Case FilterPropertyEnum.FilterPropertySavedFilterDatabaseName
                    varPropValue = SavedFilterDatabaseName
                Case FilterPropertyEnum.FilterPropertySQLWhereClause
                    varPropValue = SQLWhereClause
                Case FilterPropertyEnum.FilterPropertyFilterType
                    varPropValue = FilterType
                Case FilterPropertyEnum.FilterPropertyReportType
                    varPropValue = ReportType

                Case Else
                    MsgBox("Invalid property name.", MsgBoxStyle.Exclamation, MsgBoxCaption)
            End Select
            ' Returns Nothing for an unknown property or after an error, so callers must allow for
            ' Nothing.
            GetInfo = varPropValue
        Catch ex As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SavedFilter", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            GetInfo = Nothing
        End Try
    End Function
    Private Property ReportTableNameChanged() As String
        Get
            ReportTableNameChanged = mstrReportTableNameChanged

        End Get
        Set(ByVal Value As String)
            mstrReportTableNameChanged = Value

        End Set
    End Property

    Private Property ReportDatabaseName() As String

        Get
            ReportDatabaseName = mstrReportDatabaseName
        End Get

        Set(ByVal Value As String)
            mstrReportDatabaseName = Value
        End Set

    End Property


    Private Property ReportTableName() As String

        Get
            ReportTableName = mstrReportTableName
        End Get

        Set(ByVal Value As String)
            mstrReportTableName = Value
        End Set

    End Property

    Private ReadOnly Property SavedFilterDatabaseName() As String
        Get
            ' Always the fixed file name, never a full path. Callers build the path themselves.
            SavedFilterDatabaseName = SAVED_FILTER_DATABASE_NAME
        End Get
    End Property

    Private Property FilterType() As FilterTypeEnum
        Get
            FilterType = mFilterTypeSetting
        End Get

        Set(ByVal Value As FilterTypeEnum)
            mFilterTypeSetting = Value
        End Set
    End Property


    Private Property SavedFilterName() As String

        Get
            SavedFilterName = mstrSavedFilterName
        End Get

        Set(ByVal Value As String)
            mstrSavedFilterName = Value

        End Set

    End Property

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' Name          : Mode 
    ' Purpose       : Indicates in which mode saved filter dialog is shown.
    ' Type          : SavedFilterModeEnum
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Property Mode() As SavedFilterModeEnum
        Get
            Mode = mFilterModeSetting
        End Get

        Set(ByVal Value As SavedFilterModeEnum)
            ' A None value is refused with a message and the previous mode is kept.
            If Value <> SavedFilterModeEnum.SavedFilterModeNone Then
                mFilterModeSetting = Value
            Else
                MsgBox("Invalid mode value.", MsgBoxStyle.Exclamation, MsgBoxCaption)
            End If
        End Set
    End Property

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' Name          : ReportID 
    ' Purpose       : This will contain the report ID. This should be set for static
    '                 reports. For non static reports, table name is used.
    ' Type          : String
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Property ReportID() As String
        Get
            ReportID = mstrReportID
        End Get
        Set(ByVal Value As String)
            mstrReportID = Value
        End Set
    End Property

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' Name          : ReportType
    ' Purpose       : This property returns the report type
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Property ReportType() As ReportTypeEnum
        Get
            ReportType = mReportTypeSetting
        End Get
        Set(ByVal Value As ReportTypeEnum)
            mReportTypeSetting = Value
        End Set
    End Property
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' Name          : SQLWhereClause
    ' Purpose       : This contains a generated SQL condition built from all the 
    '                 conditions selected in the filter tabs. This is used inside 
    '                 queries to apply the filter on reports
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Property SQLWhereClause() As String
        Get
            SQLWhereClause = mstrSQLWhereClause
        End Get
        Set(ByVal Value As String)
            ' Trimmed on every assignment so the clause can be joined into queries without stray
            ' leading or trailing spaces.
            mstrSQLWhereClause = Trim(Value)
        End Set
    End Property

    Private Property AppPath() As String
        Get
            AppPath = mstrAppPath
        End Get
        Set(ByVal Value As String)
            mstrAppPath = Value
        End Set
    End Property

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' Name          : CreateSavedFilterDatabase
    ' Purpose       : This function is used to create a new database
    ' History       : Needs to be modified when new tables are added.
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' Parameter:
    ' Name          Type                Purpose 
    ' strDBName     String              Name of the database to be created
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Function CreateSavedFilterDatabase(ByVal strDBName As String) As Boolean
        ' Any error is logged and jumps back to L0. The connection is then closed and the function
        ' returns False.
        On Error GoTo L1
        Dim blnCreated As Boolean
        ' An existing file counts as success even if its tables are not checked.
        CreateSavedFilterDatabase = True
        '    If the database already exists, return back
        If Len(Trim(Dir(strDBName, FileAttribute.Hidden Or FileAttribute.ReadOnly Or FileAttribute.System))) Then
            Exit Function
        End If

        blnCreated = False
        ' From here on, only a fully finished table build returns True.
        CreateSavedFilterDatabase = False

        '    Create new file
        '    If the file is not created
        If CreateMDB(strDBName) = False Then
            Exit Function
        End If

        Dim adConn As Object

        adConn = CreateObject("ADODB.Connection")
        adConn.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source = " & strDBName)
        ' A non-zero State means the connection is open. If it did not open, no tables are made
        ' and the result stays False.
        If adConn.State Then

            '        Create the Filter table
            adConn.Execute("Create Table [tblSavedFilters] " _
            & " ([Filter Name] Text(150), [Report ID] Text(100), [Report Type] Integer, [Table Name] Memo, " _
            & "[Filter Type] Integer, [Version] Text(10), [Obsolete] YesNo)", , mVariables.ExecuteOptionEnum.adExecuteNoRecords)

            '        Create the Filter column list table
            adConn.Execute("Create Table [tblSavedFilterColumnsList] " _
            & " ([Filter Name] Text(150), [Report ID] Text(100), [Report Type] Integer, [Table Name] Memo, [Field] Memo)", , mVariables.ExecuteOptionEnum.adExecuteNoRecords)

            '        Create the Filter condition table
            adConn.Execute("Create Table [tblSavedFilterConditions] " _
            & "  ([Filter Name] Text(150), [Report ID] Text(100), [Report Type] Integer, [Table Name] Memo, [Sno] Integer, [Condition] Memo)", , mVariables.ExecuteOptionEnum.adExecuteNoRecords)

            blnCreated = True
        End If
L0:
        ' Also reached from the error handler, where the connection may be Nothing or already
        ' closed.
        If adConn IsNot Nothing Then
            If adConn.State Then
                adConn.Close()
            End If
            adConn = Nothing
        End If

        CreateSavedFilterDatabase = blnCreated
        Exit Function

L1:
        blnCreated = False
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SavedFilter", System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Description)
        Resume L0
    End Function

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' Name          : SaveFilter
    ' Purpose       : This function is used to save the Filter.
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' Parameter:
    ' Name                          Type          Purpose 
    ' strFilterName                 String        Name of the Filter
    '                                             being saved
    ' objFilterConditionsListBox    ListBox       Filter conditions
    ' objFieldsListComboBox         ComboBox      Fields selected for the report
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Function SaveFilter(ByVal strFilterName As String, ByRef objFilterConditionsListBox As ListBox, _
                                ByRef objFieldsListComboBox As ComboBox, Optional ByRef FilterTypeValue As FilterTypeEnum = FilterTypeEnum.FilterTypeUserDefinedObjectReportFilter) As Boolean
        ' Any error is logged and returns False, even after SaveFilter was set to True below.
        On Error GoTo L0

        Dim strLookupFieldValue As String
        Dim LookupField As SavedFilterLookupField
        Dim ReportTypeValue As Short

        SaveFilter = False

        ' The table name is needed in every case because it is written to all three tables, even
        ' when the report ID is the lookup key.
        If Len(Trim(mstrReportTableName)) = 0 Then
            MsgBox("Table name cannot be empty.", MsgBoxStyle.Exclamation, MsgBoxCaption)
            Exit Function
        End If

        '    If 'report is selected but the report type is unknown 

        If ISEmpty(mstrReportID) = False Then
            If mReportTypeSetting = ReportTypeEnum.ReportTypeUnknown Then
                MsgBox("Invalid report type.", MsgBoxStyle.Exclamation, MsgBoxCaption)
                Exit Function
            End If
        End If

        '    In case, if the 
        '    Filter database is not created for some reason then create the 
        ' database
        If Len(Dir(CurrentPath(SAVED_FILTER_DATABASE_NAME), FileAttribute.Hidden Or FileAttribute.ReadOnly Or FileAttribute.System)) = 0 Then
            If Me.CreateSavedFilterDatabase(CurrentPath(SAVED_FILTER_DATABASE_NAME)) = False Then
                MsgBox("Unable to create filter database. The filter cannot be saved.", MsgBoxStyle.Exclamation, MsgBoxCaption)
                Exit Function
            End If
        End If

        ' If the filter name is not given, display a message and return back
        If ISEmpty(strFilterName) Then
            MsgBox("Filter name cannot be empty.", MsgBoxStyle.Exclamation, MsgBoxCaption)
            Exit Function
        End If

        ' A report ID, when given, is the lookup key. Otherwise the table name is used and
        ' ReportTypeValue stays 0.
        If ISEmpty(mstrReportID) = False Then
            strLookupFieldValue = mstrReportID
            LookupField = SavedFilterLookupField.SavedFilterLookupFieldReportID
            ReportTypeValue = mReportTypeSetting
        Else
            strLookupFieldValue = mstrReportTableName
            LookupField = SavedFilterLookupField.SavedFilterLookupFieldTableName
        End If

        ' If saving a new filter name, check whether it already exists
        If (ISEmpty(strFilterName) = False) AndAlso (Mode = SavedFilterModeEnum.SavedFilterModeNew) Then
            If Me.IsSavedFilterExists(CurrentPath(SAVED_FILTER_DATABASE_NAME), strFilterName, strLookupFieldValue, LookupField, ReportTypeValue) = True Then
                MsgBox("A saved filter called " & Quotes(strFilterName) & " already exists.", MsgBoxStyle.Exclamation, MsgBoxCaption)
                Exit Function
            End If
        End If

        SaveFilter = True

        'If current active filter is new or its name is modified...
        'save it with the new name

        If (Mode = SavedFilterModeEnum.SavedFilterModeNew Or LCase(mstrSavedFilterName) <> LCase(strFilterName)) Then

            ' Save Filter
            If Me.IsSavedFilterExists(CurrentPath(SAVED_FILTER_DATABASE_NAME), strFilterName, strLookupFieldValue, LookupField, ReportTypeValue) = True Then
                MsgBox("A saved filter called " & Quotes(strFilterName) & " already exists.", MsgBoxStyle.Exclamation, MsgBoxCaption)
                SaveFilter = False
                Exit Function
            End If

            ' "02.10.00" is 8 characters and fits the Text(10) [Version] column. Obsolete is
            ' always written as False for a new row.
            Me.SaveFilterInDB(CurrentPath(SAVED_FILTER_DATABASE_NAME), strFilterName, mstrReportTableName, "02.10.00", mstrReportID, ReportTypeValue, FilterTypeValue, False)

        End If

        ' Columns and conditions are written on every save, new or edit. The header row is written
        ' only for a new or renamed filter.
        Me.SaveFilterColumnsList(CurrentPath(SAVED_FILTER_DATABASE_NAME), strFilterName, mstrReportTableName, objFieldsListComboBox, mstrReportID, ReportTypeValue)
        Me.SaveFilterConditions(CurrentPath(SAVED_FILTER_DATABASE_NAME), strFilterName, mstrReportTableName, objFilterConditionsListBox, mstrReportID, ReportTypeValue)
        Exit Function
L0:
        SaveFilter = False
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SavedFilter", System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Description)
        Exit Function
    End Function

    ''' <summary>
    ''' This works like SaveFilter but takes the columns and conditions as values instead of list
    ''' controls. A new or renamed filter name is checked for a duplicate before the header row
    ''' is written.
    ''' </summary>
    Public Function SaveFilterFromArray(ByVal strFilterName As String, ByRef varFilterConditions As Object, _
                            ByRef varCommaSeparatedFieldsList As Object, _
                            Optional ByRef FilterTypeValue As FilterTypeEnum = FilterTypeEnum.FilterTypeUserDefinedObjectReportFilter) As Boolean
        On Error GoTo L0

        Dim strLookupFieldValue As String
        Dim LookupField As SavedFilterLookupField
        Dim ReportTypeValue As Short

        SaveFilterFromArray = False

        If Len(Trim(mstrReportTableName)) = 0 Then
            MsgBox("Table name cannot be empty.", MsgBoxStyle.Exclamation, MsgBoxCaption)
            Exit Function
        End If

        '    If 'report is selected but the report type is unknown
        If IsNothing(mstrReportID) = False AndAlso mReportTypeSetting = ReportTypeEnum.ReportTypeUnknown Then
            MsgBox("Invalid report type.", MsgBoxStyle.Exclamation, MsgBoxCaption)
            Exit Function
        End If

        '    In case, if the
        '    Filter database is not created for some reason then create the
        ' database
        If Len(Dir(CurrentPath(SAVED_FILTER_DATABASE_NAME), FileAttribute.Hidden Or FileAttribute.ReadOnly Or FileAttribute.System)) = 0 Then
            If Me.CreateSavedFilterDatabase(CurrentPath(SAVED_FILTER_DATABASE_NAME)) = False Then
                MsgBox("Unable to create filter database. The filter cannot be saved.", MsgBoxStyle.Exclamation, MsgBoxCaption)
                Exit Function
            End If
        End If

        ' If the filter name is not given, display a message and return back
        If ISEmpty(strFilterName) Then
            MsgBox("Filter name cannot be empty.", MsgBoxStyle.Exclamation, MsgBoxCaption)
            Exit Function
        End If

        ' An empty but non-Nothing report ID takes the report ID path, with the empty string as
        ' the lookup value.
        If IsNothing(mstrReportID) = False Then
            strLookupFieldValue = mstrReportID
            LookupField = SavedFilterLookupField.SavedFilterLookupFieldReportID
            ReportTypeValue = mReportTypeSetting
        Else
            strLookupFieldValue = mstrReportTableName
            LookupField = SavedFilterLookupField.SavedFilterLookupFieldTableName
        End If

        ' If saving a new or renamed filter name, check whether it already exists
        If (IsNothing(strFilterName) = False) AndAlso (Mode = SavedFilterModeEnum.SavedFilterModeNew Or LCase(mstrSavedFilterName) <> LCase(strFilterName)) Then
            If Me.IsSavedFilterExists(CurrentPath(SAVED_FILTER_DATABASE_NAME), strFilterName, strLookupFieldValue, LookupField, ReportTypeValue) = True Then
                MsgBox("A saved filter called " & Quotes(strFilterName) & " already exists.", MsgBoxStyle.Exclamation, MsgBoxCaption)
                Exit Function
            End If
        End If

        SaveFilterFromArray = True

        'If current active filter is new or its name is modified...
        'save it with the new name

        If (Mode = SavedFilterModeEnum.SavedFilterModeNew Or LCase(mstrSavedFilterName) <> LCase(strFilterName)) Then

            ' Save Filter
            Me.SaveFilterInDB(CurrentPath(SAVED_FILTER_DATABASE_NAME), strFilterName, mstrReportTableName, "02.10.00", mstrReportID, ReportTypeValue, FilterTypeValue, False)

        End If

        Me.SaveFilterColumnsListEx(CurrentPath(SAVED_FILTER_DATABASE_NAME), strFilterName, mstrReportTableName, varCommaSeparatedFieldsList, mstrReportID, ReportTypeValue)

        Me.SaveFilterConditionsFromArray(CurrentPath(SAVED_FILTER_DATABASE_NAME), strFilterName, mstrReportTableName, varFilterConditions, mstrReportID, ReportTypeValue)


        Exit Function
L0:
        SaveFilterFromArray = False
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SavedFilter", System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Description)
        Exit Function
    End Function
    ''' <summary>
    ''' Removes every row for this filter from all three tables, matched by filter name plus either
    ''' the table name or the report ID and type. It returns True only after all three deletes have
    ''' run.
    ''' </summary>
    Public Function DeleteFilter(ByVal strFilterName As String, ByVal strLookupFieldValue As String, _
            ByVal LookupField As SavedFilterLookupField, _
            ByVal ReportTypeValue As ReportTypeEnum) As Boolean
        On Error GoTo L1
        Dim strSQL As String, strWhereClause As String = String.Empty
        DeleteFilter = False

        '    If the name is empty, exit
        If Len(Trim(strFilterName)) = 0 Then
            MsgBox("Filter name cannot be empty.", MsgBoxStyle.Exclamation, MsgBoxCaption)
            Exit Function
        End If

        Dim adConn As Object
        adConn = CreateObject("ADODB.Connection")
        ' If the file is missing, Jet raises an error on Open. That error is logged and the
        ' function returns False.
        adConn.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source = " & CurrentPath(SAVED_FILTER_DATABASE_NAME))
        If adConn.State Then
            ' A table-name lookup matches only [Table Name]. A report ID lookup matches both
            ' [Report ID] and [Report Type], so the same ID with another type is kept. Any other
            ' LookupField leaves the suffix empty, and then rows with this name are deleted for
            ' every report.
            If LookupField = SavedFilterLookupField.SavedFilterLookupFieldTableName Then
                strWhereClause = " And [Table Name] = " & Quotes(strLookupFieldValue)
            ElseIf LookupField = SavedFilterLookupField.SavedFilterLookupFieldReportID Then
                strWhereClause = " and [Report ID] = " & Quotes(strLookupFieldValue) & " and [Report Type] = " & CStr(ReportTypeValue)
            End If
            '        Delete from Filters table
            strSQL = "Delete * from [tblSavedFilters] where [Filter Name] = " & Quotes(strFilterName)
            strSQL = strSQL & strWhereClause
            ' 128 is ADO's adExecuteNoRecords, the same value used in CreateSavedFilterDatabase.
            adConn.Execute(strSQL, , 128)

            'Delete from condition table
            strSQL = "Delete * from [tblSavedFilterConditions] where [Filter Name] = " & Quotes(strFilterName)
            strSQL = strSQL & strWhereClause
            adConn.Execute(strSQL, , 128)

            strSQL = "Delete * from [tblSavedFilterColumnsList] where [Filter Name] = " & Quotes(strFilterName)
            strSQL = strSQL & strWhereClause
            adConn.Execute(strSQL, , 128)
            adConn.Close()
            DeleteFilter = True
        End If
L0:
        DeleteFilter = DeleteFilter
        ' The connection may be Nothing here if CreateObject failed, or already closed after a
        ' successful run. The State test avoids a second Close.
        If adConn IsNot Nothing Then
            If adConn.State Then
                adConn.Close()
            End If
            adConn = Nothing
        End If
        Exit Function
L1:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SavedFilter", System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Description)
        DeleteFilter = False
        Resume L0
    End Function

#End Region

End Class

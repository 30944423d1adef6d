Imports Pelvera.Office.Application
Imports Pelvera.ARKIIS.Common.IISWebServer

Partial Public Class SavedFilter

#Region " Property Variables "

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Deletes every row for one report ID and report type from tblSavedFilters,
    ''' tblSavedFilterConditions and tblSavedFilterColumnsList, in that order. Each delete is a
    ''' separate statement, so deletes already run stay done if a later one fails. A blank report ID
    ''' does nothing and returns False, and errors are logged before the connection is closed at
    ''' ExitHandler.
    ''' </summary>
    Public Function DeleteFilterForReport(ByVal strReportID As String, ByVal ReportTypeValue As mVariables.ReportTypeEnum) As Boolean

        On Error GoTo ErrHandler

        Dim blnReturnValue As Boolean

        Dim objDBEngine As Object = Nothing
        Dim strWhereClause As String
        Dim strCriterion1 As String

        blnReturnValue = False

        If Len(Trim(strReportID)) > 0 Then

            objDBEngine = CreateObject("ADODB.Connection")
            objDBEngine.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source = " & Me.CurrentPath(SAVED_FILTER_DATABASE_NAME))
            If CBool(objDBEngine.State) Then
                ' The same report-type suffix narrows all three deletes; the enum is written as
                ' its number.
                strWhereClause = " and [Report Type] = " & ReportTypeValue
                strCriterion1 = "Delete * from [tblSavedFilters] where [Report ID] = " & mVariables.Quotes(strReportID)
                strCriterion1 = strCriterion1 + strWhereClause
                ' The option value 128 is ADO's adExecuteNoRecords, telling the provider that no
                ' result set is wanted.
                objDBEngine.Execute(strCriterion1, , 128)

                strCriterion1 = "Delete * from [tblSavedFilterConditions] where [Report ID] = " & mVariables.Quotes(strReportID)
                strCriterion1 = strCriterion1 + strWhereClause
                objDBEngine.Execute(strCriterion1, , 128)

                strCriterion1 = "Delete * from [tblSavedFilterColumnsList] where [Report ID] = " & mVariables.Quotes(strReportID)
                strCriterion1 = strCriterion1 + strWhereClause
                objDBEngine.Execute(strCriterion1, , 128)
                objDBEngine.Close()
                blnReturnValue = True
            End If

        End If

' Reached both by falling through and through Resume ExitHandler, so the connection is closed here
' on either path.
ExitHandler:
        DeleteFilterForReport = blnReturnValue
        If Not (objDBEngine Is Nothing) Then
            If CBool(objDBEngine.State) Then
                objDBEngine.Close()
            End If
            objDBEngine = Nothing
        End If
        Exit Function

ErrHandler:
        Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SavedFilter", System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Description)
        blnReturnValue = False
        Resume ExitHandler

    End Function

    ''' <summary>
    ''' Lists the non-obsolete filters of one report type, optionally narrowed by table name or
    ''' report ID. It returns them as a two-dimensional array with one row per filter and the filter
    ''' name in column 1. The result is True only when at least one filter matched; with none, the
    ''' output is left as the caller had it.
    ''' </summary>
    Private Function PrepareSavedFiltersList(ByRef strDBName As String, ByVal strLookupFieldValue As String, ByVal LookupFieldName As SavedFilterLookupField, ByVal ReportType As mVariables.ReportTypeEnum, ByRef varSavedFilters As Object) As Boolean

        On Error GoTo ErrHandler

        Dim blnReturnValue As Boolean
        Dim intCtr, intReportType As Short
        Dim objDBEngine, objRS As Object
        Dim strSQL As String
        objRS = Nothing
        Dim blnResult As Boolean = False

        blnReturnValue = False
        objDBEngine = CreateObject("ADODB.Connection")
        objDBEngine.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source = " & strDBName)

        If CBool(objDBEngine.State) Then

            objRS = CreateObject("ADODB.Recordset")
            ' The value 3 is adUseClient, which makes RecordCount available for sizing the array.
            objRS.CursorLocation = 3
            intReportType = ReportType
            strSQL = "Select [Filter Name],[Filter Type] from [tblSavedFilters] where [Obsolete] = False AND [Report Type] = " & intReportType

            If LookupFieldName = SavedFilterLookupField.SavedFilterLookupFieldTableName Then
                strSQL = strSQL & " And [Table Name] = " & mVariables.Quotes(strLookupFieldValue)
            ElseIf LookupFieldName = SavedFilterLookupField.SavedFilterLookupFieldReportID Then
                strSQL = strSQL & " And [Report ID] = " & mVariables.Quotes(strLookupFieldValue)
            End If

            ' The values 0 and 1 are adOpenForwardOnly and adLockReadOnly.
            objRS.Open(strSQL, objDBEngine, 0, 1)

            If CBool(objRS.State) Then

                If Not objRS.EOF Then
                    ' For example, 3 matching filters give an array of rows 0 to 2 and columns 0
                    ' to 1.
                    ReDim varSavedFilters(objRS.RecordCount - 1, 1)
                    blnReturnValue = True
                End If

                intCtr = 0
                Do While Not objRS.EOF
                    varSavedFilters(intCtr, 1) = objRS("Filter Name").Value
                    intCtr = intCtr + 1
                    objRS.MoveNext()
                Loop
                objRS.Close()

            End If
            objDBEngine.Close()
        End If

ExitHandler:
        PrepareSavedFiltersList = blnReturnValue
        If Not (objDBEngine Is Nothing) Then
            If CBool(objDBEngine.State) Then
                objDBEngine.Close()
            End If
            objDBEngine = Nothing
        End If
        If Not (objRS Is Nothing) Then
            If CBool(objRS.State) Then
                objRS.Close()
            End If
            objRS = Nothing
        End If

        Exit Function

ErrHandler:
        Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SavedFilter", System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Description)
        blnReturnValue = False
        Resume ExitHandler

    End Function

    ''' <summary>
    ''' Reads [Filter Type] from the first tblSavedFilters row that matches the name and lookup. The
    ''' output is set and True returned only when a row is found; otherwise FilterTypeValue is left
    ''' as passed in. Only the ReportID lookup also matches on report type.
    ''' </summary>
    Private Function GetFilterType(ByVal strFilterName As String, ByVal strDBName As String, ByVal strLookupFieldValue As String, ByVal LookupFieldName As SavedFilterLookupField, ByVal ReportType As mVariables.ReportTypeEnum, ByRef FilterTypeValue As FilterTypeEnum) As Boolean

        On Error GoTo ErrHandler

        Dim intReportType As Short
        Dim objDBEngine, objRS As Object
        Dim strSQL As String
        objRS = Nothing
        Dim blnResult As Boolean
        Dim blnReturnValue As Boolean = False

        blnResult = False
        blnReturnValue = False

        objDBEngine = CreateObject("ADODB.Connection")
        objDBEngine.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source = " & strDBName)

        If CBool(objDBEngine.State) Then

            objRS = CreateObject("ADODB.Recordset")
            objRS.CursorLocation = 3
            intReportType = ReportType
            strSQL = "Select [Filter Type] from [tblSavedFilters] where [Filter Name] = " & mVariables.Quotes(strFilterName)
            If LookupFieldName = SavedFilterLookupField.SavedFilterLookupFieldTableName Then
                strSQL = strSQL & " And [Table Name] = " & mVariables.Quotes(strLookupFieldValue)
            ElseIf LookupFieldName = SavedFilterLookupField.SavedFilterLookupFieldReportID Then
                strSQL = strSQL & " And [Report ID] = " & mVariables.Quotes(strLookupFieldValue) & " AND [Report Type] = " & ReportType
            End If
            objRS.Open(strSQL, objDBEngine, 0, 1)

            If CBool(objRS.State) Then

                If Not objRS.EOF Then
                    ' The stored number is assigned straight into the enum, so it should be one of
                    ' the FilterTypeEnum values.
                    FilterTypeValue = objRS("Filter Type").Value
                    blnReturnValue = True
                End If
                objRS.Close()

            End If
            objDBEngine.Close()
        End If

ExitHandler:
        GetFilterType = blnReturnValue
        If Not (objDBEngine Is Nothing) Then
            If CBool(objDBEngine.State) Then
                objDBEngine.Close()
            End If
            objDBEngine = Nothing
        End If
        If Not (objRS Is Nothing) Then
            If CBool(objRS.State) Then
                objRS.Close()
            End If
            objRS = Nothing
        End If
        Exit Function
ErrHandler:
        Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SavedFilter", System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Description)
        blnReturnValue = False
        Resume ExitHandler

    End Function

    ''' <summary>
    ''' Sets FilterTypeUnknown first, so a missing filter or a failed read leaves the caller with 0
    ''' and False. Errors here are not logged.
    ''' </summary>
    Public Function GetSavedFilterType(ByVal strFilterName As String, ByVal strLookupFieldValue As String, ByVal LookupFieldName As SavedFilterLookupField, ByVal ReportType As mVariables.ReportTypeEnum, ByRef FilterTypeValue As FilterTypeEnum) As Boolean

        On Error GoTo ErrHandler

        Dim blnReturnValue As Boolean
        blnReturnValue = False
        FilterTypeValue = FilterTypeEnum.FilterTypeUnknown

        blnReturnValue = Me.GetFilterType(strFilterName, Me.CurrentPath(SAVED_FILTER_DATABASE_NAME), strLookupFieldValue, LookupFieldName, ReportType, FilterTypeValue)

ExitHandler:
        GetSavedFilterType = blnReturnValue
        Exit Function
ErrHandler:
        blnReturnValue = False
        Resume ExitHandler

    End Function

    ''' <summary>
    ''' Runs strQuery against the report database and returns the Fields of a read-only,
    ''' disconnected clone of the result. The output is assigned only on success, and the return is
    ''' True only then.
    ''' </summary>
    Private Function GetFieldsCollection(ByVal strReportDBName As String, ByVal strQuery As String, ByRef objOutputFieldsCollection As Object) As Boolean

        On Error GoTo ErrHandler

        Dim objDBEngine As Object
        Dim objInputRS, objOutputRS As Object
        objInputRS = Nothing
        Dim blnResult As Boolean = False
        Dim blnReturnValue As Boolean = False

        blnResult = False
        blnReturnValue = False
        objDBEngine = CreateObject("ADODB.Connection")
        objDBEngine.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source = " & strReportDBName)

        If CBool(objDBEngine.State) Then
            objInputRS = CreateObject("ADODB.Recordset")
            objInputRS.CursorLocation = 3
            objInputRS.Open(strQuery, objDBEngine, 0, 1)
            If CBool(objInputRS.State) Then

                objOutputRS = CreateObject("ADODB.Recordset")
                objOutputRS.CursorLocation = 3
                ' The clone replaces the Recordset object created just above.
                objOutputRS = objInputRS.Clone(mVariables.LockTypeEnum.adLockReadOnly)
                ' Detaching the clone keeps its Fields usable after the input recordset and the
                ' connection are closed below.
                objOutputRS.ActiveConnection = Nothing
                objInputRS.Close()
                objOutputFieldsCollection = objOutputRS.Fields
                blnReturnValue = True
            End If
            objDBEngine.Close()
        End If

ExitHandler:
        If Not (objDBEngine Is Nothing) Then
            If CBool(objDBEngine.State) Then
                objDBEngine.Close()
            End If
            objDBEngine = Nothing
        End If
        If Not (objInputRS Is Nothing) Then
            If CBool(objInputRS.State) Then
                objInputRS.Close()
            End If
            objInputRS = Nothing
        End If
        GetFieldsCollection = blnReturnValue
        Exit Function

ErrHandler:
        Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SavedFilters", System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Description)
        blnReturnValue = False
        Resume ExitHandler

    End Function

    ''' <summary>
    ''' Builds "Select &lt;saved columns&gt; from &lt;mstrReportTableName&gt;" and adds a where part
    ''' that combines the class-level mstrSQLWhereClause with the filter's saved conditions. A blank
    ''' table name or an unknown filter shows a message and returns False. Any failed lookup leaves
    ''' the SQL empty, so False is returned and strFilterSQLQuery stays Nothing.
    ''' </summary>
    Public Function GetSQLQueryOfFilter(ByVal strFilterName As String, ByVal strLookupFieldValue As String, ByVal LookupField As SavedFilterLookupField, ByVal ReportTypeValue As mVariables.ReportTypeEnum, ByRef strFilterSQLQuery As String) As Boolean

        Dim strReportTableColumns, strSQLWhereClause, strSQL As String
        Dim blnReturnValue, blnFilterExists, blnResult As Boolean
        Dim maxDBIDLength As Short

        Try

            strReportTableColumns = String.Empty
            strSQLWhereClause = String.Empty
            strSQL = String.Empty
            blnReturnValue = False
            blnResult = False
            strFilterSQLQuery = Nothing

            If Len(Trim(mstrReportTableName)) = 0 Then
                MsgBox("Table name cannot be empty.", MsgBoxStyle.Exclamation, MsgBoxCaption)
                Exit Function
            End If

            ' The existence check runs first, so a missing filter gets its own message instead of
            ' empty lookups.
            blnFilterExists = Me.IsSavedFilterExists(Me.CurrentPath(SAVED_FILTER_DATABASE_NAME), strFilterName, strLookupFieldValue, LookupField, ReportTypeValue)
            If Not blnFilterExists Then
                MsgBox("Unable to find the filter " & mVariables.Quotes(strFilterName) & ".", MsgBoxStyle.Exclamation, MsgBoxCaption)
                Exit Function
            End If

            If Me.GetFilterColumnsList(Me.CurrentPath(SAVED_FILTER_DATABASE_NAME), strFilterName, strLookupFieldValue, LookupField, ReportTypeValue, strReportTableColumns) Then
                ' This value is passed as the processing flags: 20 is
                ' FCP_FLAG_DATE_VALUE_FORMAT_SQL_COMPATIBLE (4) plus
                ' FCP_FLAG_PATTERN_OPERATOR_FORMAT_SQL (16).
                maxDBIDLength = 20

                ' The String format returns the saved conditions already wrapped in parentheses,
                ' ready to follow " And " or " where ".
                If Me.GetFilterConditions(Me.CurrentPath(SAVED_FILTER_DATABASE_NAME), strFilterName, strLookupFieldValue, LookupField, ReportTypeValue, strSQLWhereClause, FilterConditionOutputFormatEnum.FilterConditionOutputFormatString, maxDBIDLength) Then

                    strSQL = "Select " & strReportTableColumns & " from " & mstrReportTableName

                    If Len(Trim(mstrSQLWhereClause)) <> 0 Then
                        ' A class clause that already begins with "where" is used as is; otherwise
                        ' " where " is put in front. For example, "[Dept] = 'X'" with saved "([A]
                        ' > 1)" gives "... where [Dept] = 'X' And ([A] > 1)".
                        If LCase(Left(Trim(mstrSQLWhereClause), 5)) = "where" Then
                            strSQL = strSQL & Space(1) & mstrSQLWhereClause
                            If Len(Trim(strSQLWhereClause)) > 0 Then
                                strSQL = strSQL & " And " & strSQLWhereClause
                            End If
                        Else
                            strSQL = strSQL & " where " & mstrSQLWhereClause
                            If Len(Trim(strSQLWhereClause)) > 0 Then
                                strSQL = strSQL & " And " & strSQLWhereClause
                            End If
                        End If
                    Else
                        If Len(Trim(strSQLWhereClause)) > 0 Then
                            strSQL = strSQL & " where " & strSQLWhereClause
                        End If
                    End If

                End If

            End If

            ' The SQL stays empty when any lookup above failed, which makes the result False.
            If Len(Trim(strSQL)) > 0 Then
                strFilterSQLQuery = strSQL
                blnResult = True
            End If

            blnReturnValue = blnResult

        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SavedFilters", System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Description)
        End Try

        ' On an exception blnReturnValue still holds False, because it is only set after the query
        ' is built.
        Return blnReturnValue

    End Function

#End Region

End Class

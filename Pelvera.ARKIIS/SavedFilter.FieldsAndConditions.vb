Imports Pelvera.Office.Application.Logging

Partial Public Class SavedFilter


#Region " Constants "
#End Region

#Region " Variable Declarations "
#End Region

#Region " Private Methods "
    ''' <summary>
    ''' Reads the saved column list text of a filter from tblSavedFilterColumnsList in the Jet
    ''' database file strDBName. The value comes from the "Field" column of the first matching row
    ''' only. The function returns True whenever the query ran, even with no row, in which case the
    ''' list stays vbNullString. Errors are logged and give False.
    ''' </summary>
    Private Function GetFilterColumnsList(ByVal strDBName As String, ByVal strFilterName As String, ByVal strLookupFieldValue As String, ByVal LookupField As SavedFilterLookupField, ByVal ReportTypeValue As ReportTypeEnum, ByRef strFilterColumnsList As String) As Boolean
        ' Any failure jumps to ERR_LABEL, which the normal path also falls through to, so the
        ' cleanup and return there serve both paths.
        On Error GoTo ERR_LABEL
        Dim Connection As Object
        Dim RecordSet As Object = Nothing
        Dim blnStatus As Boolean
        blnStatus = False

        Connection = CreateObject("ADODB.Connection")
        strFilterColumnsList = vbNullString
        Dim SQLStatement As String

        ' A blank or whitespace-only filter name matches the row whose [Filter Name] is NULL.
        If Len(Trim$(strFilterName)) > 0 Then
            SQLStatement = "Select * from tblSavedFilterColumnsList where [Filter Name] = " & Quotes(strFilterName)
        Else : SQLStatement = "Select * from tblSavedFilterColumnsList where [Filter Name] is NULL"
        End If

        If LookupField = SavedFilterLookupField.SavedFilterLookupFieldTableName Then
            SQLStatement = SQLStatement & " And [Table Name] = " & Quotes(strLookupFieldValue)
        ElseIf LookupField = SavedFilterLookupField.SavedFilterLookupFieldReportID Then
            ' Under a ReportID lookup the report type is written as its integer value and is not
            ' quoted.
            SQLStatement = SQLStatement & " and [Report ID] = " & Quotes(strLookupFieldValue) & " and [Report Type] = " & CInt(ReportTypeValue)
        End If
        ' This second CreateObject replaces the connection created before the SQL was built.
        Connection = CreateObject("ADODB.Connection")
        Connection.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source = " & strDBName)
        ' A non-zero ADO State means the connection opened.
        If Connection.State Then
            RecordSet = Connection.Execute(SQLStatement)
            If Not RecordSet Is Nothing Then
                If RecordSet.State Then
                    If Not RecordSet.EOF Then
                        strFilterColumnsList = RecordSet("Field").value
                    End If
                    ' Success is recorded once the recordset is open, whether or not a row
                    ' matched.
                    blnStatus = True
                    RecordSet.Close()
                    RecordSet = Nothing
                End If
            End If
            Connection.Close()
            Connection = Nothing
        End If
ERR_LABEL:
        GetFilterColumnsList = blnStatus
        ' On the normal path both objects are already Nothing by this point, so these blocks only
        ' act after an error jumped here.
        If Not Connection Is Nothing Then
            If Connection.State Then Connection.Close()
            Connection = Nothing
        End If
        If Not RecordSet Is Nothing Then
            If RecordSet.State Then RecordSet.Close()
            RecordSet = Nothing
        End If
        ' The function result was set from blnStatus above; on an error it is logged and
        ' overridden with False.
        If Err.Number <> 0 Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SavedFilters", System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Description)
            blnStatus = False
            Return False
        End If
    End Function
    ''' <summary>
    ''' Reads a filter's saved condition rows in [Sno] order and runs each through
    ''' ParseFilterCondition with the given processing flags. When parsing succeeds the parsed text
    ''' is used; otherwise the stored text is used unchanged. The String format joins the rows and
    ''' the Array format keeps one element per row. A blank filter name shows a message box and
    ''' returns False without opening the database.
    ''' </summary>
    Private Function GetFilterConditions(ByVal strDBName As String, ByVal strFilterName As String, ByVal strLookupFieldValue As String, ByVal LookupField As SavedFilterLookupField, ByVal ReportType As ReportTypeEnum, ByRef varFilterCondition As Object, ByVal DesiredFormat As FilterConditionOutputFormatEnum, ByVal iFilterConditionProcessingFlags As Int16) As Boolean
        Dim varConditions As Object
        On Error GoTo ERR_LABEL
        Dim Connection As Object
        Dim RecordSet As Object
        Dim blnStatus As Boolean
        Dim varExpressionPart As String = String.Empty
        Dim ConditionString As String
        Dim Index As Short
        Dim SQLStatement As String
        RecordSet = Nothing
        blnStatus = False

        If Len(Trim$(strFilterName)) = 0 Then
            MsgBox("Filter name cannot be empty.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, MsgBoxCaption)
            GetFilterConditions = False
            Exit Function
        End If

        SQLStatement = "Select * from tblSavedFilterConditions where [Filter Name] = " & Quotes(strFilterName)

        If LookupField = SavedFilterLookupField.SavedFilterLookupFieldTableName Then
            SQLStatement = SQLStatement & " And [Table Name] = " & Quotes(strLookupFieldValue)
        ElseIf LookupField = SavedFilterLookupField.SavedFilterLookupFieldReportID Then
            ' Using & on the enum writes its numeric value into the SQL.
            SQLStatement = SQLStatement & " and [Report ID] = " & Quotes(strLookupFieldValue) & " and [Report Type]  = " & ReportType
        End If
        ' Sorting by [Sno] keeps the conditions in their saved order, which matters because the
        ' String format joins them as they arrive.
        SQLStatement = SQLStatement & " order by [Sno]"

        Connection = CreateObject("ADODB.Connection")
        Connection.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source = " & strDBName)
        If Connection.State Then
            ' A client-side cursor makes RecordCount reliable, and the Array branch needs that
            ' count to size its array before reading.
            RecordSet = CreateObject("ADODB.Recordset")
            RecordSet.CursorLocation = CursorLocationEnum.adUseClient
            RecordSet.Open(SQLStatement, Connection, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)
            If Not RecordSet Is Nothing Then
                If RecordSet.State Then
                    If DesiredFormat = FilterConditionOutputFormatEnum.FilterConditionOutputFormatString Then
                        varFilterCondition = Nothing
                        ' Nothing is inserted between rows, so any and/or joining the conditions
                        ' must come from the stored or parsed text. For example, rows "[A] = 1 "
                        ' and "and [B] = 2" become "([A] = 1 and [B] = 2)".
                        While Not RecordSet.EOF
                            ConditionString = RecordSet("condition").Value
                            If ParseFilterCondition(ConditionString, varExpressionPart, iFilterConditionProcessingFlags) Then
                                varConditions = varConditions & varExpressionPart
                            Else : varConditions = varConditions & ConditionString
                            End If
                            RecordSet.MoveNext()
                        End While
                        ' The parentheses are added only when some text was collected, so with no
                        ' rows the output stays Nothing.
                        If Len(varConditions) <> 0 Then varConditions = "(" & varConditions & ")"
                    ElseIf DesiredFormat = FilterConditionOutputFormatEnum.FilterConditionOutputFormatArray Then
                        If Not IsNothing(varFilterCondition) Then varFilterCondition = Nothing
                        Index = 0
                        If RecordSet.RecordCount > 0 Then
                            ' Example: with 3 rows the array is 0 to 2. With zero rows no array is
                            ' made and the output stays Nothing, which LoadFilterConditions checks
                            ' with IsNothing.
                            ReDim varConditions(CInt(RecordSet.RecordCount - 1))
                            While Not RecordSet.EOF
                                ConditionString = RecordSet("condition").Value
                                If ParseFilterCondition(ConditionString, varExpressionPart, iFilterConditionProcessingFlags) Then
                                    varConditions(Index) = varExpressionPart
                                Else : varConditions(Index) = ConditionString
                                End If
                                Index = Index + 1
                                RecordSet.MoveNext()
                            End While
                        End If
                    End If
                    RecordSet.Close()
                    RecordSet = Nothing
                    blnStatus = True
                End If
            End If
            ' The ByRef output is written once, after reading, for either format.
            varFilterCondition = varConditions
            Connection.Close()
            Connection = Nothing
        End If

ERR_LABEL:
        GetFilterConditions = blnStatus
        If Not Connection Is Nothing Then
            If Connection.State Then
                Connection.Close()
            End If
            Connection = Nothing
        End If
        If Not RecordSet Is Nothing Then
            If RecordSet.State Then
                RecordSet.Close()
            End If
            RecordSet = Nothing
        End If
        If Err.Number <> 0 Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SavedFilters", System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Description)
            blnStatus = False
            Return False
        End If
    End Function
#End Region

#Region " Public Methods "
    ''' <summary>
    ''' Clears the output, then fills it with the filter list from PrepareSavedFiltersList, which
    ''' reads the saved filter database under CurrentPath(SAVED_FILTER_DATABASE_NAME). The result is
    ''' True only when that call reports at least one filter.
    ''' </summary>
    Public Function GetSavedFilters(ByVal strLookupFieldValue As String, ByVal LookupFieldName As SavedFilterLookupField, ByVal ReportType As ReportTypeEnum, ByRef varListofSavedFilters As Object) As Boolean
        On Error GoTo ERR_LABEL
        Dim blnResult As Boolean
        blnResult = False
        'Initialize the output parameter.
        If Not IsNothing(varListofSavedFilters) Then varListofSavedFilters = Nothing
        blnResult = PrepareSavedFiltersList(CurrentPath(SAVED_FILTER_DATABASE_NAME), strLookupFieldValue, LookupFieldName, ReportType, varListofSavedFilters)
ERR_LABEL:
        GetSavedFilters = blnResult
        ' Errors are logged, the flag is cleared, and Resume Next continues after the statement
        ' that failed.
        If Err.Number <> 0 Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SavedFilters", System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Description)
            blnResult = False
            Resume Next
        End If
    End Function

    ''' <summary>
    ''' Fills the combo box with an initial SELECT_ITEM entry whose item data is -1, followed by one
    ''' "[name]" entry per column of the report table, each carrying the ADO field type as item
    ''' data. It also keeps the Fields collection in mFieldsCollection and the plain names in
    ''' FieldsList, which are handed to frmFieldListSelection. The return becomes True once
    ''' IsValidFilterInput passes and no exception occurs, even if the connection or recordset did
    ''' not open.
    ''' </summary>
    Public Function LoadFieldsToCombo(ByRef objCombo As ComboBox, Optional ByRef strCommaSeparatedFieldsList As String = "") As Boolean
        Try
            Dim Index As Int16, j As Int16
            Dim SqlStatement As String
            Dim Connection, RecordSet As Object
            Connection = Nothing
            RecordSet = Nothing
            LoadFieldsToCombo = False
            If Not IsValidFilterInput() Then Exit Function

            ' With no field list, "where 1=2" is never true, so the query returns all column
            ' definitions and no rows.
            If Len(Trim(strCommaSeparatedFieldsList)) = 0 Then
                'Default it to all fields.
                If msblnIscustomReport Then
                    SqlStatement = "Select * from " & mstrCustomReportTable & " where 1=2"
                Else : SqlStatement = "Select * from " & mstrReportTableName & " where 1=2"
                End If
            Else
                If msblnIscustomReport Then
                    ' With an explicit list, the class's SQLWhereClause is appended; only the
                    ' column definitions of the result are read.
                    SqlStatement = "Select " & strCommaSeparatedFieldsList & " from " & mstrCustomReportTable & " " & SQLWhereClause
                Else : SqlStatement = "Select " & strCommaSeparatedFieldsList & " from " & mstrReportTableName & " " & SQLWhereClause
                End If
            End If
            'We just need only the FieldsList. So lets get only the fields,
            If OpenConnection(Connection, mstrReportDatabaseName) Then
                If OpenRecordSet(RecordSet, SqlStatement, Connection, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly, CursorLocationEnum.adUseServer, True) Then
                    mFieldsCollection = RecordSet.fields

                    objCombo.Items.Clear()
                    ' Because this entry sits first, the field at Index appears at combo position
                    ' Index + 1.
                    objCombo.Items.Add((New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(SELECT_ITEM, -1)))
                    For Index = 0 To mFieldsCollection.Count - 1
                        j = -1
                        j = objCombo.Items.Add("[" & mFieldsCollection(Index).Name & "]")
                        Microsoft.VisualBasic.Compatibility.VB6.Support.SetItemData(objCombo, j, mFieldsCollection(Index).Type)
                        ' Sizes FieldsList to the field count while keeping the names already
                        ' stored.
                        ReDim Preserve FieldsList(mFieldsCollection.count - 1)
                        FieldsList(Index) = mFieldsCollection(Index).Name
                    Next
                    'Populate the field list form control arrary
                    frmFieldListSelection.FieldsList = FieldsList

                    CloseRecordset(RecordSet, True)
                End If
                CloseConnection(Connection)
            End If
            LoadFieldsToCombo = True
            If Not RecordSet Is Nothing Then CloseConnection(RecordSet)
            If Not Connection Is Nothing Then CloseConnection(Connection)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SavedFilters", System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Description)
        End Try
    End Function

    ''' <summary>
    ''' Looks up the table name and saved column list of a filter, then queries the report database
    ''' with "where 1=2" so that only those columns come back, with no rows. It fills the combo in
    ''' the same layout as LoadFieldsToCombo but leaves FieldsList untouched. It returns True once
    ''' the report connection opens and no exception occurs, and shows a message if the report
    ''' database name is blank.
    ''' </summary>
    Public Function LoadFieldsOfFilterToCombo(ByRef strFilterName As String, ByRef strLookupFieldValue As String, ByRef LookupField As SavedFilterLookupField, ByVal ReportType As ReportTypeEnum, ByRef objCombo As ComboBox) As Boolean
        Try
            Dim Index As Int16
            Dim j As Int16
            Dim SQLStatement As String
            Dim blnStatus As Boolean
            Dim strFilterColumnsList As String
            Dim strTableName As String
            Dim Connection, RecordSet As Object
            strFilterColumnsList = ""
            strTableName = ""
            Connection = Nothing
            RecordSet = Nothing
            LoadFieldsOfFilterToCombo = False
            blnStatus = False

            'We just need only the FieldsList. So lets get only the fields,
            objCombo.Items.Clear()
            If Len(Trim(mstrReportDatabaseName)) = 0 Then
                MsgBox("Database name cannot be empty.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, MsgBoxCaption)
                Exit Function
            End If
            ' Both lookups read the saved filter database, while the field query below runs
            ' against mstrReportDatabaseName.
            If GetTableNameForFilter(CurrentPath(SAVED_FILTER_DATABASE_NAME), strFilterName, strLookupFieldValue, LookupField, ReportType, strTableName) Then
                If GetFilterColumnsList(CurrentPath(SAVED_FILTER_DATABASE_NAME), strFilterName, strLookupFieldValue, LookupField, ReportType, strFilterColumnsList) Then
                    SQLStatement = "Select " & strFilterColumnsList & " from " & strTableName & " where 1=2"
                    If OpenConnection(Connection, mstrReportDatabaseName) Then
                        If OpenRecordSet(RecordSet, SQLStatement, Connection, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly, CursorLocationEnum.adUseServer, True) Then
                            mFieldsCollection = RecordSet.fields
                            objCombo.Items.Add((New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(SELECT_ITEM, -1)))
                            For Index = 0 To mFieldsCollection.Count - 1
                                j = -1
                                j = objCombo.Items.Add("[" & mFieldsCollection(Index).Name & "]")
                                Microsoft.VisualBasic.Compatibility.VB6.Support.SetItemData(objCombo, j, mFieldsCollection(Index).Type)
                            Next
                            CloseRecordset(RecordSet, True)
                        End If
                        blnStatus = True
                        CloseConnection(RecordSet)
                    End If
                End If
            End If
            LoadFieldsOfFilterToCombo = blnStatus
            If Not RecordSet Is Nothing Then CloseConnection(RecordSet)
            If Not Connection Is Nothing Then CloseConnection(Connection)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SavedFilters", System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Description)
        End Try
    End Function

    ''' <summary>
    ''' Loads a filter's conditions into the list box, one item per saved row in [Sno] order. The
    ''' result is True only when at least one condition came back.
    ''' </summary>
    Public Function LoadFilterConditions(ByRef strFilterName As String, ByRef strLookupFieldValue As String, ByRef LookupField As SavedFilterLookupField, ByVal ReportType As ReportTypeEnum, ByRef objListBox As ListBox) As Boolean
        Try
            Dim varFilterCondition As Object
            Dim blnStatus As Boolean
            Dim iFilterConditionProcessingFlags As Int16
            Dim Index As Int16
            varFilterCondition = Nothing
            LoadFilterConditions = False
            blnStatus = False

            objListBox.Items.Clear()
            ' The value 9 is FCP_FLAG_DATE_VALUE_FORMAT_DATE (1) plus
            ' FCP_FLAG_SKIP_PATTERN_OPERATOR_TRANSLATION (8), so the operators are left as written
            ' in the filter.
            iFilterConditionProcessingFlags = 9
            If GetFilterConditions(CurrentPath(SAVED_FILTER_DATABASE_NAME), strFilterName, strLookupFieldValue, LookupField, ReportType, varFilterCondition, FilterConditionOutputFormatEnum.FilterConditionOutputFormatArray, iFilterConditionProcessingFlags) Then
                If Not IsNothing(varFilterCondition) Then
                    For Index = 0 To UBound(varFilterCondition)
                        objListBox.Items.Add(varFilterCondition(Index))
                    Next
                    blnStatus = True
                End If
            End If
            LoadFilterConditions = blnStatus
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SavedFilters", System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Description)
        End Try
    End Function

#End Region

End Class

' Builds, checks and filters OleDb queries for the report database, and fills or checks WinForms
' tree views from its data. GetFilterConditionforQuickFilterORAdvancedfilter is the main path. It
' looks in tblQuickAndAdvancedFilter for the report and gives a quick filter priority, turning it
' into one condition through DisplayQuickFilterCondition. Otherwise it falls back to the report's
' advanced filter, which DisplayAdvancedFilterCondition rebuilds from the saved columns and
' ordered conditions in SavedFilters.src. The methods that run commands here open their own
' connection with OpenConnection and release it with CloseConnection. Failures are written to the
' error log rather than thrown, so callers learn of them only from a False or empty result.
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.Logging

Partial Public Class DataBase
    Implements IDisposable
#Region "Member Variables/Declarations"
#End Region

#Region "Searching filter"
    ''' <summary>
    ''' The stored numbers are not contiguous (2 is absent and 10 and 50 are far apart), and an
    ''' entry's place in the list does not set its value, so only these explicit numbers may be
    ''' compared or persisted.
    ''' </summary>
    Enum ReportTypeEnum 'For Quick filter
        ReportTypeUnknown = -1
        ReportTypeWebSiteStandardReport = 0
        ReportTypeObjectReport = 1 '(Object Based Standard Reports)
        ReportTypeCustomReport = 3
        ReportTypeObjectBasedForestReport = 4 'to identify the ObjectBasedReportforestlevel Report (Used in the filter connections)
        ReportTypeObjectBasedStandardPowerExport = 10
        ReportTypeObjectBasedBuiltinPowerExport = 50 'Newly added for builtin power export
        ReportTypeObjectBasedBuiltinReport = 5 '(Object Based Builtin Reports)
    End Enum
#End Region

#Region " Declarations "

#Region " Enumerators "


    ''' <summary>
    ''' The LockTypeEnum, CursorLocationEnum, CursorTypeEnum and ExecuteOptionEnum entries carry the
    ''' numbers of the ADO constants with the same names, so those values must not be renumbered.
    ''' </summary>
    Enum LockTypeEnum
        adLockReadOnly = 1
        adLockPessimistic = 2
        adLockOptimistic = 3
        adLockBatchOptimistic = 4
    End Enum

    Enum CursorLocationEnum
        adUseServer = 2
        adUseClient = 3
    End Enum

    Enum FilterModeEnum
        FilterModeNew = 1
    End Enum

    Enum CursorTypeEnum
        adOpenDynamic = 2
        adOpenForwardOnly = 0
        adOpenKeyset = 1
        adOpenStatic = 3
    End Enum

    ''' <summary>
    ''' Every value is a power of two (16, 32, 64, 128, 1024), so several options can be combined
    ''' with Or into one argument.
    ''' </summary>
    Enum ExecuteOptionEnum
        adAsyncExecute = 16
        adAsyncFetch = 32
        adAsyncFetchNonBlocking = 64
        adExecuteNoRecords = 128
        adExecuteStream = 1024
    End Enum


#End Region


#End Region

    ''' <summary>
    ''' The statement is actually executed, not just parsed, so an action query changes data while
    ''' it is being checked. The method returns True only when the connection opens and
    ''' ExecuteNonQuery raises nothing. If OpenConnection fails it returns False without writing to
    ''' the log.
    ''' </summary>
    Public Function CheckforValidQuery(ByVal resultQuery As String, ByVal dataSource As String) As Boolean
        Dim dbcommand As OleDbCommand = Nothing
        Dim validQuery As Boolean = False
        Dim connbase As OleDbConnection = Nothing
        Try
            If OpenConnection(connbase, dataSource) Then
                dbcommand = New OleDbCommand(resultQuery, connbase)
                dbcommand.ExecuteNonQuery()
                validQuery = True
                ' On success the command is disposed before the connection is closed. The Catch
                ' below repeats this cleanup in reverse order because the failure may have come
                ' before the command existed.
                dbcommand.Dispose()
                dbcommand = Nothing
                CloseConnection(connbase)
                connbase = Nothing
            End If
            Return validQuery
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Datacollection", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            validQuery = False
            CloseConnection(connbase)
            connbase = Nothing
            If Not (dbcommand Is Nothing) Then
                dbcommand.Dispose()
                dbcommand = Nothing
            End If
            Return validQuery
        End Try
    End Function

    ''' <summary>
    ''' Returns the column names of the query's result through objOutputFieldsCollection. For
    ''' example, "Select A, B, C from T" yields an array with indexes 0 to 2. The return value stays
    ''' False when the connection does not open or an exception occurs. In the exception case the
    ''' caller's array is left as it was, because the assignment below is skipped.
    ''' </summary>
    Function GetFieldsCollection(ByVal query As String, ByVal mdbName As String, ByRef objOutputFieldsCollection As Object()) As Boolean
        Dim i As Short
        Dim dbcommand As New OleDbCommand
        Dim reader As OleDbDataReader
        Dim fieldsCollection As String() = Nothing
        Dim connbase As OleDbConnection = Nothing
        Try
            ' The database file is always looked for in _applicationPath, so mdbName must be a
            ' bare file name and must not be a full path.
            If Me.OpenConnection(connbase, _applicationPath & "\" & mdbName) Then
                dbcommand = New OleDbCommand(query, connbase)
                reader = dbcommand.ExecuteReader()
                ' A result with no columns leaves fieldsCollection as Nothing, yet the method
                ' still reports True. Callers must therefore check the array for Nothing as well
                ' as the return value.
                If reader.FieldCount <> 0 Then
                    ReDim Preserve fieldsCollection(reader.FieldCount - 1)

                    ' i is a Short, so the loop can only index up to 32767 columns.
                    For i = 0 To reader.FieldCount - 1
                        fieldsCollection(i) = reader.GetName(i)
                    Next i
                End If
                GetFieldsCollection = True
            End If
            objOutputFieldsCollection = fieldsCollection
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            Me.CloseConnection(connbase)
            reader = Nothing
            dbcommand = Nothing
            connbase = Nothing
            fieldsCollection = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Shows its own message box for each refusal, so callers only need to act on the Boolean. The
    ''' result is set to False first, so an exception, such as an empty tree without Nodes(0), also
    ''' ends in False.
    ''' </summary>
    Public Function CheckServerAvailable(ByVal tvwCommmon As System.Windows.Forms.TreeView) As Boolean
        Try
            CheckServerAvailable = False
            ' A red root node is taken as the sign that no servers were found. In that case the
            ' selection check is skipped.
            If tvwCommmon.Nodes(0).ForeColor = System.Drawing.Color.Red Then
                MessageBox.Show("No server(s) found.", Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                CheckServerAvailable = False
                Exit Function
            End If
            'Check atleast one server is selected to proceed.
            If Not CheckNode(tvwCommmon.Nodes(0)) Then
                MessageBox.Show("Select atleast one server to proceed.", Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                CheckServerAvailable = False
            Else
                CheckServerAvailable = True
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmEditCustomReports", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Looks only at the direct children of serverNode and not at deeper descendants. It stops at
    ''' the first checked child. A node with no children gives False.
    ''' </summary>
    Private Function CheckNode(ByVal serverNode As System.Windows.Forms.TreeNode) As Boolean
        Dim result As Boolean = False
        CheckNode = False
        Try
            Dim objNode As System.Windows.Forms.TreeNode
            For Each objNode In serverNode.Nodes
                If objNode.Checked Then
                    result = True
                    Exit For
                End If
            Next
            CheckNode = result
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmEditCustomReports", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' With isRemoveNode True the tree is cleared and rebuilt, and children use the "report" image.
    ''' With False the existing nodes are kept, and children use the "Reports"/"Reportwindow" images
    ''' and get customReportTag as their Tag. A separate DataBase instance owns this connection,
    ''' which the Finally closes.
    ''' </summary>
    Public Sub ShowCustomReports(ByVal tvwReports As System.Windows.Forms.TreeView, Optional ByVal isRemoveNode As Boolean = True, Optional ByVal customReportTag As String = "")

        Dim objDataBase As New DataBase
        Dim dbCommand As OleDbCommand
        Dim dataReader As OleDbDataReader = Nothing

        Dim connBase As OleDbConnection = Nothing
        ' TrimEnd removes any trailing backslash from the startup path, so exactly one separator
        ' is placed before the file name whether or not the path already ends in one.
        Dim databasePath As String = Product.GetApplicationStartupPath().TrimEnd("\") & "\" & _globalDatabase
        Dim objParentNode As TreeNode = Nothing
        Dim objChildNode As TreeNode = Nothing
        Try
            If objDataBase.OpenConnection(connBase, databasePath) Then

                dbCommand = New OleDbCommand("Select distinct [Custom Report Name] from tblCustomReports", connBase)

                dataReader = dbCommand.ExecuteReader()
                ' When the table has no rows and isRemoveNode is True, the tree is left as it was,
                ' not cleared. Only the other mode adds an empty "Custom Reports" root.
                If dataReader.HasRows Then
                    If isRemoveNode = True Then
                        tvwReports.Nodes.Clear()
                    End If
                    objParentNode = tvwReports.Nodes.Add("Custom Reports", "Custom Reports", "custom", "custom")
                    While (dataReader.Read())
                        ' Blank report names are skipped. The text is trimmed when it is used as
                        ' both key and label, so names that differ only in surrounding spaces give
                        ' nodes with the same key.
                        If dataReader.GetString(0) <> String.Empty Then
                            If isRemoveNode = True Then
                                objParentNode.Nodes.Add(dataReader.GetString(0).Trim, dataReader.GetString(0).Trim, "report", "report")
                            Else
                                objChildNode = objParentNode.Nodes.Add(dataReader.GetString(0).Trim, dataReader.GetString(0).Trim, "Reports", "Reportwindow")
                                objChildNode.Tag = customReportTag
                            End If
                        End If
                    End While
                Else
                    If isRemoveNode = False Then
                        objParentNode = tvwReports.Nodes.Add("Custom Reports", "Custom Reports", "custom", "custom")
                    End If
                End If
            End If
            ' Leaving here still runs the Finally block, so the reader and connection are closed
            ' on both the normal path and the error path.
            Exit Sub
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            If dataReader IsNot Nothing Then
                dataReader.Close()
            End If
            objDataBase.CloseConnection(connBase)
            objDataBase = Nothing
            dbCommand = Nothing
            dataReader = Nothing
            connBase = Nothing
        End Try
    End Sub

    'OUSearch filter
    Public Function GetFilterConditionforQuickFilterORAdvancedfilter(ByVal reportID As String, ByVal reportType As String, ByVal currentQuery As String, ByRef finalQuery As String, ByVal isGroupLevel As Boolean, Optional ByVal istempCustomReportTable As Boolean = False, Optional ByVal tempTableName As String = "") As Boolean
        ' Returns True unless an exception occurs, including when no filter applies. In that case
        ' finalQuery is left unchanged, so callers should give it the unfiltered query beforehand.
        Dim quickFilterApplied As Boolean = False
        Dim advancedFilterName As String = String.Empty
        Dim quickFilterCondition As String = String.Empty
        Dim tableName As String = String.Empty
        Dim fieldName As String = String.Empty
        Dim advancedFilterCondition As String = String.Empty
        Dim result As Boolean
        Dim advancedFilterApplied As Boolean = False
        Dim strresultQuery As String = String.Empty
        Try
            ' NumberOfRecords gives the row count, and a nonzero count is treated as True. So a
            ' report with no row in tblQuickAndAdvancedFilter skips filtering altogether.
            If NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & Quotes(reportID) & " AND [Report Type] = " & Quotes(reportType), _globalDatabase) Then
                Call Me.IsQuickFilterApplied(reportID, reportType, quickFilterApplied, quickFilterCondition) 'check whether quick filter is applied
                If quickFilterApplied = True Then
                    strresultQuery = DisplayQuickFilterCondition(quickFilterCondition)
                    ' A group-level currentQuery is expected to have no where clause; other
                    ' queries are expected to have one. For example, "Select * from T where [A]=1"
                    ' with the condition "[B]='x'" becomes "Select * from T where [A]=1 AND
                    ' ([B]='x')".
                    If isGroupLevel Then
                        finalQuery = currentQuery + " where (" + strresultQuery + ")"
                    Else
                        finalQuery = currentQuery + " AND (" + strresultQuery + ")"
                    End If
                Else
                    Call IsAdvancedFilterApplied(reportID, reportType, advancedFilterApplied, advancedFilterName) 'Check whether Advanced filter is applied
                    If advancedFilterApplied Then
                        ' The advanced result replaces finalQuery entirely. Because
                        ' DisplayAdvancedFilterCondition returns String.Empty on failure or when
                        ' its checks fail, finalQuery can come back empty.
                        finalQuery = DisplayAdvancedFilterCondition(reportID, reportType, advancedFilterName, currentQuery, isGroupLevel, istempCustomReportTable, tempTableName)
                    End If
                End If
            End If
            result = True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            result = False
        Finally

        End Try
        Return result
    End Function

    ''' <summary>
    ''' Declared without a return type, so it returns Object holding a String. It gives String.Empty
    ''' when the filter text cannot be split or an exception occurs.
    ''' </summary>
    Private Function DisplayQuickFilterCondition(ByVal filtercondition As String)
        Dim strInputQueryFormat, strInputValue As String
        Dim strOption As String = String.Empty
        Dim strQuickFilterQuery As String = String.Empty
        Dim strFilterItem As String = String.Empty
        Dim strFilterValue As String = String.Empty
        Dim unbracketedName As String

        Try
            If SeperatedFilterCondtions(filtercondition, strFilterItem, strFilterValue, strOption) Then
                ' The brackets are stripped only for the numeric test, so "[3]" counts as numeric
                ' and "[Name]" does not. The bracketed item itself is still what gets passed on.
                unbracketedName = Replace(strFilterItem, "[", "")
                unbracketedName = Replace(unbracketedName, "]", "")

                If IsNumeric(unbracketedName) Then
                    strQuickFilterQuery = PrepareFilterConditionforNumeric(Trim(strFilterItem), Trim(strFilterValue), strOption)
                Else
                    strQuickFilterQuery = PrepareFilterCondition(Trim(strFilterItem), Trim(strFilterValue), strOption)
                End If
            End If
            Return strQuickFilterQuery
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            Return String.Empty
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Builds a complete "Select Distinct &lt;field&gt; from &lt;table&gt; ..." query from the
    ''' filter's saved field, table and conditions in SavedFilters.src. It returns String.Empty if
    ''' any lookup finds nothing or something fails. The one exception is "---No Filter---", which
    ''' returns the instance field _currentQuery rather than the currentQuery argument.
    ''' </summary>
    Private Function DisplayAdvancedFilterCondition(ByVal reportID As String, ByVal reportType As String, ByVal advancedFilterName As String, ByVal currentQuery As String, ByVal isGroupLevel As Boolean, Optional ByVal istempCustomReportTable As Boolean = False, Optional ByVal tempTableName As String = "") As String
        Dim strInputQuery, strQuickFilterQuery, strResultQuery As String
        Dim strStartingConditiontoInputQuery As String = String.Empty
        Dim replaceTxt As String = ""
        Dim objDataBase As New DataBase
        Dim conditionsAdapter As OleDbDataAdapter = Nothing
        Dim objDataSet As DataSet = Nothing
        Dim strDBpath, strQuery, strFieldName, strTableName, replacedstr, filtercolumn, filterstr, strInputValue As String
        Dim intPos, startpos, replacedstridx As Integer
        Dim connBase As OleDbConnection = Nothing
        Dim nodeName As String
        Try
            strQuickFilterQuery = String.Empty
            'get the Advaced Filter condition which is made as default Advaced Filter for this Report ID, Report type
            If advancedFilterName = "---No Filter---" Then
                strQuickFilterQuery = _currentQuery
                Return strQuickFilterQuery
            Else
                strDBpath = Product.GetApplicationStartupPath().TrimEnd("\") & "\SavedFilters.src"
            End If
            ' Reduces reportType to its numeric text, because it is inserted into the queries
            ' below without quotes. For example, " 5 " becomes "5" and a non-numeric value becomes
            ' "0".
            reportType = CStr(Val(reportType))
            'make the input query
            strInputQuery = currentQuery
            ' For a non-group query, everything before the first "where" is dropped. So "Select *
            ' from T where [A]=1" becomes "where [A]=1". If there is no "where", InStr returns 0,
            ' Mid rejects a start of 0, and the Catch returns String.Empty.
            If isGroupLevel = False Then
                intPos = InStr(strInputQuery, "where")
                strInputQuery = Mid(strInputQuery, intPos)

            End If
            'check whether this advanced filter is again edited in the Search filter design part (from edit option)
            'check whether any edited Advanced filter query is present for this Report ID and report type and filter name
            strQuery = "Select count ([Filter Name]) from tblSavedFilterColumnsList where [Report ID] = " + objDataBase.Quotes(reportID) + " AND [Report Type] = " + reportType
            ' Three counts must all be nonzero before going on: rows for the report, then non-null
            ' Field values for this filter, then non-null Table Name values. COUNT on a column
            ' skips nulls, so each count tests a different column.
            If objDataBase.NumberOfRecords(strQuery, "SavedFilters.src") <> 0 Then
                strQuery = "Select count ([Field]) from tblSavedFilterColumnsList where [Report ID] = " + objDataBase.Quotes(reportID) + " AND [Report Type] = " &
                reportType + " AND [Filter Name] = " + objDataBase.Quotes(advancedFilterName)
                If objDataBase.NumberOfRecords(strQuery, "SavedFilters.src") <> 0 Then
                    strQuery = "Select count ([Table Name]) from tblSavedFilterColumnsList where [Report ID] = " + objDataBase.Quotes(reportID) + " AND [Report Type] = " _
                    + reportType + " AND [Filter Name] = " + objDataBase.Quotes(advancedFilterName)
                    If objDataBase.NumberOfRecords(strQuery, "SavedFilters.src") <> 0 Then
                        'retrieve the field name and table name
                        strQuery = "Select [Field] from tblSavedFilterColumnsList where [Filter Name] = " + objDataBase.Quotes(advancedFilterName) + " AND [Report ID] = " + objDataBase.Quotes(reportID) + " AND [Report Type] = " + reportType
                        strFieldName = objDataBase.GetFieldNameAndTableNameforAdvancedFiltersorAnyExpression(strQuery, "SavedFilters.src")
                        ' A temporary custom report table takes the place of the saved table name.
                        ' The saved field name is still used.
                        If istempCustomReportTable Then
                            strTableName = tempTableName.Trim
                        Else
                            strQuery = "Select [Table Name] from tblSavedFilterColumnsList where [Filter Name] = " + objDataBase.Quotes(advancedFilterName) + " AND [Report ID] = " + objDataBase.Quotes(reportID) + " AND [Report Type] = " + reportType
                            strTableName = objDataBase.GetFieldNameAndTableNameforAdvancedFiltersorAnyExpression(strQuery, "SavedFilters.src")
                        End If
                        ' These assignments give the unfiltered query. It is rebuilt the same way
                        ' when no saved conditions exist.
                        If strInputQuery <> String.Empty Then
                            If isGroupLevel = False Then
                                strResultQuery = "Select Distinct " + strFieldName + " from " + strTableName + " " + strInputQuery
                            Else
                                strResultQuery = "Select Distinct " + strFieldName + " from " + strTableName
                            End If
                            strQuery = "Select count ([Condition]) from tblSavedFilterConditions where [Report ID] = " + objDataBase.Quotes(reportID) + " AND [Report Type] = " + reportType + _
                            " AND [Filter Name] = " + objDataBase.Quotes(advancedFilterName)
                            If objDataBase.NumberOfRecords(strQuery, "SavedFilters.src") = 0 Then
                                If isGroupLevel = False Then
                                    strResultQuery = "Select Distinct " + strFieldName + " from " + strTableName + " " + strInputQuery
                                Else
                                    strResultQuery = "Select Distinct " + strFieldName + " from " + strTableName
                                End If
                            Else
                                strDBpath = Product.GetApplicationStartupPath().TrimEnd("\") & "\SavedFilters.src"
                                strQuery = "Select [Condition] from tblSavedFilterConditions where [Filter Name]= " + objDataBase.Quotes(advancedFilterName) + " AND [Report ID]= " _
                                + objDataBase.Quotes(reportID) + " AND [Report Type] = " + reportType + " ORDER BY [Sno]"
                                'check whether any query available for this Report ID and report type
                                If objDataBase.OpenConnection(connBase, strDBpath) Then
                                    'make a query to retrieve the existing query in the specified Report ID and Report type
                                    conditionsAdapter = New OleDbDataAdapter(strQuery, connBase)
                                    objDataSet = New DataSet
                                    ' The DataSet is new, so Tables(0) is the "AdvancedFilter"
                                    ' table just filled. Its rows come in Sno order, which keeps
                                    ' the conditions in the order they were saved.
                                    conditionsAdapter.Fill(objDataSet, "AdvancedFilter")
                                    For Each condition As Object In objDataSet.Tables(0).Rows
                                        ' Only the first column of each row is read, and Exit For
                                        ' leaves the inner loop after it. This is all that is
                                        ' needed, since the query selects just [Condition].
                                        For Each Insearchcolumn As Object In objDataSet.Tables(0).Columns
                                            filterstr = condition(Insearchcolumn).ToString
                                            strInputValue = objDataBase.ParseFilterQuery(Trim(filterstr))
                                            ' A condition that starts with neither "AND " nor "OR " is
                                            ' taken as the first one. It gets " AND ( ", whose
                                            ' parenthesis is closed by the ")" added when the
                                            ' result query is built.
                                            startpos = InStr(Trim(filterstr), "AND ")
                                            If startpos <> 1 Then
                                                startpos = InStr(Trim(filterstr), "OR ")
                                                If startpos <> 1 Then
                                                    strInputValue = " AND ( " & strInputValue
                                                End If
                                            End If
                                            ' For builtin reports, the first bracketed name in the
                                            ' condition is swapped for the name
                                            ' ChangeFilterFieldName gives for the selected tab.
                                            ' For example, in "AND [Name] = 'x'" the "[" is at 5
                                            ' and the "]" at 10, so the length is 10-(5-1)=6 and
                                            ' Mid takes "[Name]". Replace then changes every
                                            ' occurrence of that name. A condition with no "["
                                            ' gives a start of 0, which fails and is handled by
                                            ' the Catch.
                                            If reportType = BuiltinReportType Then 'Object-based builtin reports selected
                                                nodeName = objDataBase.GetSelectedTabName(reportID)
                                                strInputValue = Trim(strInputValue)
                                                replacedstridx = InStr(strInputValue, "[")
                                                startpos = InStr(strInputValue, "]")
                                                startpos = startpos - (replacedstridx - 1)
                                                filtercolumn = Mid(strInputValue, replacedstridx, startpos)
                                                replacedstr = filtercolumn
                                                filtercolumn = objDataBase.ChangeFilterFieldName(nodeName, filtercolumn, "")
                                                strInputValue = Replace(strInputValue, replacedstr, filtercolumn)
                                                ' This branch adds a trailing space between
                                                ' conditions, while the other branch joins them
                                                ' directly. So non-builtin conditions depend on
                                                ' ParseFilterQuery output to supply their own
                                                ' spacing.
                                                strStartingConditiontoInputQuery = strStartingConditiontoInputQuery + strInputValue + " "
                                            Else
                                                strStartingConditiontoInputQuery = strStartingConditiontoInputQuery + strInputValue
                                            End If
                                            Exit For
                                        Next Insearchcolumn
                                    Next condition

                                    ' The closing ")" matches the " AND ( " put before the first
                                    ' condition. For a non-group query this gives, for example,
                                    ' "Select Distinct [F] from T where [A]=1  AND ( [B]='x')".
                                    If isGroupLevel = False Then
                                        strResultQuery = "Select Distinct " + strFieldName + " from " + strTableName + " " + strInputQuery + " " + strStartingConditiontoInputQuery + ")"
                                    Else
                                        ' A group-level query has no where clause to extend, so
                                        ' only the first AND or OR is turned into " where ". The
                                        ' Replace call starts at 1 and makes at most one
                                        ' replacement. For example, " AND ( [B]='x'" becomes "
                                        ' where  ( [B]='x'" before the ")" is added.
                                        If strStartingConditiontoInputQuery.Trim.StartsWith("AND") Then
                                            strStartingConditiontoInputQuery = Replace(strStartingConditiontoInputQuery, "AND", " where ", 1, 1)
                                        ElseIf strStartingConditiontoInputQuery.Trim.StartsWith("OR") Then
                                            strStartingConditiontoInputQuery = Replace(strStartingConditiontoInputQuery, "OR", " where ", 1, 1)
                                        End If
                                        strResultQuery = "Select Distinct " + strFieldName + " from " + strTableName + " " + strStartingConditiontoInputQuery + ")"
                                    End If
                                    ' Cleanup here covers the success path. On an exception
                                    ' the Catch closes the connection.
                                    Call CloseConnection(connBase)
                                    conditionsAdapter.Dispose()
                                    conditionsAdapter = Nothing
                                    connBase = Nothing
                                    objDataSet = Nothing
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' If any check above failed, strResultQuery is still Nothing. VB string comparison
            ' treats Nothing as equal to String.Empty, so the String.Empty set at the start is
            ' returned.
            If strResultQuery <> String.Empty Then
                strQuickFilterQuery = strResultQuery
            End If
            Return strQuickFilterQuery
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            If conditionsAdapter IsNot Nothing Then
                conditionsAdapter.Dispose()
            End If
            If connBase IsNot Nothing Then Call CloseConnection(connBase)
            Return String.Empty
        Finally
            objDataBase = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Runs SELECT * INTO, which creates destinationTable and copies the rows of sourceTable into
    ''' it inside the named database file. It is declared without a return type, so a failed
    ''' OpenConnection reaches the end without a Return and yields Nothing rather than False.
    ''' </summary>
    Public Function CopyExistingTable(ByVal sourceTable As String, ByVal destinationTable As String, ByVal mdbName As String)
        Dim dbCommand As OleDbCommand = Nothing
        Dim connBase As OleDbConnection = Nothing
        Dim result As Boolean = False
        Try
            If Me.OpenConnection(connBase, _applicationPath & "\" & mdbName) Then
                dbCommand = New OleDbCommand("Select * INTO " & destinationTable & " from " & sourceTable, connBase)
                dbCommand.ExecuteNonQuery()

                Me.CloseConnection(connBase)
                connBase = Nothing
                dbCommand.Dispose()
                dbCommand = Nothing
                result = True
                Return result
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            Me.CloseConnection(connBase)
            connBase = Nothing
            dbCommand = Nothing
            result = False
            Return result
        End Try
    End Function

    ''' <summary>
    ''' Fixes the signature that a combo-box-column builder must have (query, database file name,
    ''' grid, edit flag, report name, Object result), so such a method can be passed around or
    ''' invoked through a delegate, for example by Control.Invoke.
    ''' </summary>
    Public Delegate Function ThreadCreateComboBoxColumn(ByVal query As String, ByVal mdbName As String, ByVal dataGrid As System.Windows.Forms.DataGridView, ByVal iseditCustomReports As Boolean, ByVal customReportName As String) As Object

End Class

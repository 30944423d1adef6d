Imports System.Data.OleDb
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.Logging
Imports System.Reflection
Imports Pelvera.Office.Application.UI
Imports System.Windows.Forms

Partial Public Class DataBase
    Implements IDisposable

    ''' <summary>
    ''' Builds one UPDATE statement that sets a single field and runs it on the late-bound ADO
    ''' connection opened by OpenADODBConnection. varDefaultFieldValue and strWhereCondition are
    ''' joined in exactly as given, so a text value must already carry its own quotes. For example,
    ''' table tblX, field Flag and value 0 give "UPDATE tblX SET Flag = 0". Errors are logged and
    ''' not rethrown.
    ''' </summary>
    Public Sub UpdateTableFieldsusingADODB(ByVal strDBName As String, ByVal strTableName As String, ByVal strFieldName As String, ByVal varDefaultFieldValue As Object, Optional ByVal strWhereCondition As String = "")
        Dim adoCn As Object = Nothing
        Try
            Dim strSQL As String
            If OpenADODBConnection(adoCn, strDBName) Then
                If IsNothing(Trim(strTableName)) = False AndAlso IsNothing(Trim(strFieldName)) = False Then
                    ' If the condition is empty or only whitespace, the statement updates every
                    ' row of the table. Any other condition is appended unchanged after WHERE.
                    If Trim(strWhereCondition) = "" Then
                        strSQL = "UPDATE " & strTableName & " SET " & strFieldName & " = " & varDefaultFieldValue
                    Else
                        strSQL = "UPDATE " & strTableName & " SET " & strFieldName & " = " & varDefaultFieldValue & " WHERE " & strWhereCondition
                    End If
                    ' adExecuteNoRecords tells ADO that the statement returns no rows, so no
                    ' recordset is built for it.
                    adoCn.Execute(strSQL, , ExecuteOptionEnum.adExecuteNoRecords)
                End If
                CloseADODBConnection(adoCn)
            End If
            Exit Sub
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", MethodBase.GetCurrentMethod().Name, ex.Message)
            If adoCn IsNot Nothing Then CloseADODBConnection(adoCn)
        Finally
            If adoCn IsNot Nothing Then CloseADODBConnection(adoCn)
        End Try
    End Sub

    ''' <summary>
    ''' Wraps each element of allField in square brackets unless it already contains both "[" and
    ''' "]". For example, {"Group Name", "[Site Index]"} becomes {"[Group Name]", "[Site Index]"}
    ''' and the method returns True. If no element needed brackets, it returns False and allField
    ''' stays the same array.
    ''' </summary>
    Public Function AddFieldNamewithSetBraces(ByRef allField() As String) As Boolean
        Dim bFlag As Boolean = Nothing
        Dim lastIndex As Integer
        Dim newFields() As String
        Dim count As Integer = 0
        newFields = Nothing
        Dim strField As String = String.Empty
        lastIndex = 0
        Try
            bFlag = False
            If IsArray(allField) Then
                count = 0
                lastIndex = UBound(allField)
                ' newFields has the same upper bound as allField. count walks it in the order For
                ' Each visits allField, so each result keeps its original position.
                ReDim newFields(lastIndex)
                For Each strField In allField
                    If Not (strField.Contains("[") And strField.Contains("]")) Then
                        newFields(count) = "[" & strField & "]"
                        bFlag = True
                    Else
                        newFields(count) = strField
                    End If
                    count = count + 1
                Next
            End If
            ' allField is replaced only when at least one element was wrapped. An exception inside
            ' the loop skips this line, so the caller's array is left unchanged.
            If bFlag = True Then
                allField = newFields
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", "AddFieldNamewithSetBraces", ex.Message)
        End Try
        Return bFlag
    End Function

#Region "Insert FilterCondition in tblQuickAndAdvancedFilter"
    ''' <summary>
    ''' Adds one row to tblQuickAndAdvancedFilter in IISGlobalDatabase.mdb in the startup folder.
    ''' The row records the report ID and type, the quick filter condition, the advanced filter name
    ''' and the two applied flags. The method returns True only after the insert has run. It returns
    ''' False when the connection cannot be opened or the insert throws.
    ''' </summary>
    Public Function InsertFilterCondition(ByVal reportID As String, ByVal reportType As String, ByVal quickFilterApplied As Boolean, ByVal advancedFilterApplied As Boolean, ByVal quickFilterCondition As String, ByVal advancedFilterName As String) As Boolean
        Try
            Dim conOleDbConnection As Object = Nothing
            Dim oleDbDA As New OleDbDataAdapter()
            Dim sqlStr As Object = Nothing
            Dim tokens As String = String.Empty
            Dim fieldValue As String = String.Empty
            Dim fieldName As String = String.Empty
            Dim numValue As String = String.Empty
            InsertFilterCondition = False

            Dim strFiltersPath As String = Product.GetApplicationStartupPath().TrimEnd(New Char() {"\"c}) & "\IISGlobalDatabase.mdb"
            Try
                If OpenConnection(conOleDbConnection, strFiltersPath) Then
                    ' The six values fill the ? markers in the order they are added: four text
                    ' values, then the two Boolean flags. This order matches the column list of
                    ' the INSERT.
                    oleDbDA.InsertCommand = New OleDbCommand("INSERT INTO [tblQuickAndAdvancedFilter] ([Report ID],[Report Type],[QuickFilter Condition],[Advanced Filter Name],[Quick Filter],[Advanced Filter]) VALUES (?,?,?,?,?,?)", conOleDbConnection)
                    oleDbDA.InsertCommand.Parameters.Add("@Report ID", OleDbType.VarChar, 1024, "Report ID").Value = reportID
                    oleDbDA.InsertCommand.Parameters.Add("@Report Type", OleDbType.VarChar, 1024, "Report Type").Value = reportType
                    oleDbDA.InsertCommand.Parameters.Add("@QuickFilter Condition", OleDbType.VarChar, 1024, "QuickFilter Condition").Value = quickFilterCondition
                    oleDbDA.InsertCommand.Parameters.Add("@Advanced Filter Name", OleDbType.VarChar, 1024, "Advanced Filter Name").Value = advancedFilterName
                    oleDbDA.InsertCommand.Parameters.Add("@Quick Filter", OleDbType.Boolean, 1024, "Quick Filter").Value = quickFilterApplied
                    oleDbDA.InsertCommand.Parameters.Add("@Advanced Filter", OleDbType.Boolean, 1024, "Advanced Filter").Value = advancedFilterApplied
                    oleDbDA.InsertCommand.ExecuteNonQuery()
                    oleDbDA = Nothing
                    Return True
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Filter", MethodBase.GetCurrentMethod().Name, ex.Message)
                Return False
            Finally
                ' Finally also runs after the Return statements, so the connection is closed on
                ' success, on failure and when opening fails.
                CloseConnection(conOleDbConnection)
            End Try

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", "InsertFilterCondition", ex.Message)
        End Try

    End Function
#End Region

#Region "Make Quick Filter condition string with the format as Field Operator Value - for Insert Query of Filters"
    ''' <summary>
    ''' Joins field, operator and value with single spaces. For example, "[Size]", "&gt;=" and
    ''' "'10'" give "[Size] &gt;= '10'", which is the form SeperatedFilterCondtions splits back into
    ''' its parts. Nothing is quoted or escaped here.
    ''' </summary>
    Public Function MakeQuickFilterCondition(ByVal fieldName As String, ByVal operatorName As String, ByVal conditionValue As String) As String
        Dim quickFilterCondition As String = String.Empty
        Try
            quickFilterCondition = fieldName & " " & operatorName & " " & conditionValue
            Return quickFilterCondition
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", "MakeQuickFilterCondition", ex.Message)
            Return String.Empty
        End Try
    End Function
#End Region

#Region "Check if Quick Filter is Applied"
    ''' <summary>
    ''' Reads the stored quick filter flag and condition for one report ID and report type. True
    ''' means the query ran, not that a filter is on. With no matching row it still returns True,
    ''' and isQuickFilter and quickFilterCondition keep the values the caller passed. Only the first
    ''' matching row is read.
    ''' </summary>
    Public Function IsQuickFilterApplied(ByVal reportID As String, ByVal reportType As String, ByRef isQuickFilter As Boolean, Optional ByRef quickFilterCondition As String = "") As Boolean
        ' Pending UI messages are processed before the blocking database fill.
        Application.DoEvents()

        Dim con As OleDbConnection = Nothing
        Dim da As OleDbDataAdapter = Nothing
        Dim filterPath As String = String.Empty
        Dim dataRow As Object
        Dim sqlStr As String
        Dim ds As DataSet = Nothing
        filterPath = Product.GetApplicationStartupPath().TrimEnd(New Char() {"\"c}) & "\IISGlobalDataBase.mdb"

        Try
            IsQuickFilterApplied = False

            sqlStr = "Select [Quick Filter],[QuickFilter Condition] from tblQuickAndAdvancedFilter where [Report ID] = ? AND [Report Type] = ?"

            If OpenConnection(con, filterPath) Then
                da = New OleDbDataAdapter(sqlStr, con)
                ' The two values fill the ? markers by position: report ID first, then report
                ' type. If(...) turns a Nothing argument into String.Empty before it is bound.
                da.SelectCommand.Parameters.AddWithValue("@ReportID", If(reportID, String.Empty))
                da.SelectCommand.Parameters.AddWithValue("@ReportType", If(reportType, String.Empty))
                ds = New DataSet
                da.Fill(ds, "ResultTable")

                For Each dataRow In ds.Tables(0).Rows
                    isQuickFilter = dataRow("Quick Filter")
                    quickFilterCondition = dataRow("QuickFilter Condition")
                    Exit For
                Next
                ' The window update lock is released before returning, and the Catch block does
                ' the same, so the caller's window can repaint either way.
                UIManagement.LockWindowUpdate(IntPtr.Zero)
                Return True
            End If
            Return False

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", MethodBase.GetCurrentMethod().Name, ex.Message)
            IsQuickFilterApplied = False
            UIManagement.LockWindowUpdate(IntPtr.Zero)
        Finally
            CloseConnection(con)
            If da IsNot Nothing Then
                da.Dispose()
                da = Nothing
            End If
            If ds IsNot Nothing Then
                ds.Dispose()
                ds = Nothing
            End If
        End Try

    End Function
#End Region

#Region "Check if Advanced Filter is Applied"
    ''' <summary>
    ''' Works like IsQuickFilterApplied but reads the advanced filter flag and name. It returns True
    ''' whenever the query ran, even with no matching row; in that case isAdvancedFilter and
    ''' advancedFilterName keep the caller's values. Only the first row is used, and any error is
    ''' logged and returns False.
    ''' </summary>
    Public Function IsAdvancedFilterApplied(ByVal reportID As String, ByVal reportType As String, ByRef isAdvancedFilter As Boolean, ByRef advancedFilterName As String) As Boolean
        Application.DoEvents()

        Dim con As OleDbConnection = Nothing
        Dim da As OleDbDataAdapter = Nothing
        Dim filterPath As String = String.Empty
        Dim dataRow As Object
        Dim sqlStr As String
        Dim ds As DataSet = Nothing
        filterPath = Product.GetApplicationStartupPath().TrimEnd(New Char() {"\"c}) & "\IISGlobalDataBase.mdb"

        Try
            IsAdvancedFilterApplied = False

            sqlStr = "Select [Advanced Filter],[Advanced Filter Name] from tblQuickAndAdvancedFilter where [Report ID] = ? AND [Report Type] = ?"

            If OpenConnection(con, filterPath) Then
                da = New OleDbDataAdapter(sqlStr, con)
                da.SelectCommand.Parameters.AddWithValue("@ReportID", If(reportID, String.Empty))
                da.SelectCommand.Parameters.AddWithValue("@ReportType", If(reportType, String.Empty))
                ds = New DataSet
                da.Fill(ds, "ResultTable")

                For Each dataRow In ds.Tables(0).Rows
                    isAdvancedFilter = dataRow("Advanced Filter")
                    advancedFilterName = dataRow("Advanced Filter Name")
                    Exit For
                Next
                UIManagement.LockWindowUpdate(IntPtr.Zero)
                Return True
            End If
            Return False

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", MethodBase.GetCurrentMethod().Name, ex.Message)
            UIManagement.LockWindowUpdate(IntPtr.Zero)
            IsAdvancedFilterApplied = False
        Finally
            CloseConnection(con)
            If da IsNot Nothing Then
                da.Dispose()
                da = Nothing
            End If
            If ds IsNot Nothing Then
                ds.Dispose()
                ds = Nothing
            End If
        End Try

    End Function
#End Region

#Region "Seperate Filter Condtions : FieldName Operator Value"
    ''' <summary>
    ''' Splits one stored condition into its field, operator and value. For example, "AND [Size]
    ''' &gt;= '10'" gives fieldName "[Size]", operatorValue " &gt;= " and conditionValue "10". The
    ''' field must be in square brackets. The method returns False, after logging, when any string
    ''' call throws.
    ''' </summary>
    Public Function SeperatedFilterCondtions(ByVal strFilterValue As String, ByRef fieldName As String, ByRef operatorValue As String, ByRef conditionValue As String) As Boolean
        Try
            Dim lngOperatorPosition As Integer
            Dim lngFieldNameStartPos As Integer
            Dim lngFieldNameEndPos As Integer
            Dim lngStartPos As Integer
            Dim strFieldName As String
            Dim strCondition As String
            Dim strFormula As String
            Dim strOperator As String = String.Empty
            Dim strStrippedFieldName As String
            Dim strRemainingString As String
            Dim strValue As String
            Dim strCriteriaConnector As String
            Dim lngCounter As Integer
            Dim strDequotedString As String

            ' Determine if the criteria has AND/OR in the beginning
            lngStartPos = InStr(strFilterValue, "AND ")
            ' InStr returns the 1-based position of the first "AND " anywhere in the text, or 0 if
            ' there is none. "OR " is searched for only when "AND " is absent.
            If lngStartPos <> 0 Then
                strCriteriaConnector = "AND "
            Else
                lngStartPos = InStr(strFilterValue, "OR ")
                If lngStartPos <> 0 Then
                    strCriteriaConnector = "OR "
                Else
                    strCriteriaConnector = ""
                End If
            End If

            ' If strCriteriaConnector has AND/OR, then strip out
            If lngStartPos = 0 Then
                strRemainingString = strFilterValue
            Else
                ' For "AND [Size] >= '10'", lngStartPos is 1 and Mid starts at 1 + 4 = 5, which
                ' leaves "[Size] >= '10'". Any text before the connector is dropped along with it.
                strRemainingString = Mid(strFilterValue, lngStartPos + Len(strCriteriaConnector))
            End If

            'Indentify the Field Name from the string

            'First Get the field name and strip off from the string
            lngFieldNameStartPos = InStr(strRemainingString, "[")
            lngFieldNameEndPos = InStr(strRemainingString, "]")
            ' The field name keeps its brackets and runs from the first "[" to the first "]".
            ' Here, positions 1 to 6 give "[Size]". If there is no "[", the start position is 0,
            ' so Mid throws and the method returns False.
            strFieldName = Mid(strRemainingString, lngFieldNameStartPos, lngFieldNameEndPos - lngFieldNameStartPos + 1)
            fieldName = strFieldName

            'Now you have to strip the square braces from the string - Ex: [Cutoff Date] = Cutoff Date
            strStrippedFieldName = strFieldName
            strStrippedFieldName = Replace(strFieldName, "[", "")
            strStrippedFieldName = Replace(strStrippedFieldName, "]", "")

            'Remaining strval will contains Operator and the Value 	Ex: > '4/1/2005' 
            ' value Ex: '4/1/2005'
            'Operator Ex: >
            ' Get the value after the operator

            strValue = Mid(strRemainingString, lngFieldNameEndPos + 1)

            'Creating a string array  of operator
            Dim astrSearchOperators(11) As String
            astrSearchOperators(0) = " > "
            astrSearchOperators(1) = " >= "
            astrSearchOperators(2) = " < "
            astrSearchOperators(3) = " <= "
            astrSearchOperators(4) = " = "
            astrSearchOperators(5) = " <> "
            astrSearchOperators(6) = " starts with "
            astrSearchOperators(7) = " ends with "
            astrSearchOperators(8) = " does not start with "
            astrSearchOperators(9) = " does not end with "
            astrSearchOperators(10) = " contains "
            astrSearchOperators(11) = " does not contain "

            ' Each operator has a space on both sides. Because of this, " > " is not found inside
            ' " >= ", " = " is not found inside " <= ", and the word forms cannot match inside one
            ' another. The first entry found ends the loop. For " >= '10'", " > " is absent and "
            ' >= " is found at position 1.
            For lngCounter = LBound(astrSearchOperators) To UBound(astrSearchOperators)
                strOperator = astrSearchOperators(lngCounter)
                lngOperatorPosition = InStr(strValue, strOperator)
                If lngOperatorPosition Then Exit For
            Next

            ' once the operator is found then stip the value in the left hand side to get in the value in RHS
            'Ex: >= 5/10/2005 <-- value after stripping off from the LHS value

            If lngOperatorPosition = 0 Then
                ' When no operator is found, the whole text after the field name becomes the
                ' value.
                strFormula = Mid(strValue, 1)
            Else
                ' Mid starts just past the operator. In " >= '10'" that is position 1 + 4 = 5,
                ' which gives "'10'".
                strFormula = Mid(strValue, lngOperatorPosition + Len(strOperator))
            End If
            strCondition = strFormula
            conditionValue = strCondition

            ''Is condition value is containing a single quote(') then the substring will
            ''be returned 
            If (conditionValue.StartsWith("'")) Then
                ' One leading quote and one trailing quote are removed independently. So "'10'"
                ' becomes "10", and a value without quotes passes through unchanged.
                conditionValue = conditionValue.Substring(1, conditionValue.Length - 1)
            End If
            If (conditionValue.EndsWith("'")) Then
                conditionValue = conditionValue.Substring(0, conditionValue.Length - 1)
            End If

            strDequotedString = ""

            ' operatorValue is set before the Select below. It therefore holds the word form, such
            ' as " starts with ", and not the LIKE form.
            operatorValue = strOperator
            Select Case strOperator
                Case " starts with "
                    strOperator = " LIKE "
                    ' If the value is shorter than two characters, the length passed to Mid is
                    ' negative. Mid then throws and the method returns False, even though
                    ' fieldName, conditionValue and operatorValue have already been set.
                    strDequotedString = Mid(strCondition, 2, Len(strCondition) - 2)
                Case " ends with "
                    strOperator = " LIKE "
                    strDequotedString = Mid(strCondition, 2, Len(strCondition) - 2)
                Case " does not start with "
                    strOperator = " NOT LIKE "
                    strDequotedString = Mid(strCondition, 2, Len(strCondition) - 2)
                Case " does not end with "
                    strOperator = " NOT LIKE "
                    strDequotedString = Mid(strCondition, 2, Len(strCondition) - 2)
                Case " contains "
                    strOperator = " LIKE "
                    strDequotedString = Mid(strCondition, 2, Len(strCondition) - 2)
                Case " does not contain "
                    strOperator = " NOT LIKE "
                    strDequotedString = Mid(strCondition, 2, Len(strCondition) - 2)
            End Select

            Return True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", MethodBase.GetCurrentMethod().Name, ex.Message)
            Return False
        End Try

    End Function
#End Region

#Region "Prepare Filter Condition for fields 'Like' and 'Not Like' operator"
    ''' <summary>
    ''' Builds a LIKE, NOT LIKE or comparison clause for a text value wrapped by Quotes. Unlike
    ''' PrepareFilterConditionforNumeric, it neither trims the value nor parses it as a number. For
    ''' the six word operators, a leading %, _ or [ is escaped so the database matches it as a
    ''' literal character. On error it logs under SavedFilters and returns String.Empty.
    ''' </summary>
    Public Function PrepareFilterCondition(ByVal strFieldName As String, ByVal strOperator As String, ByVal strSearchCondition As String) As String
        Try
            PrepareFilterCondition = Nothing
            Dim condition As String
            Dim tokens As String
            Dim valueString As String

            condition = strSearchCondition
            Select Case strOperator
                'case for like and not like
                Case "like", "not like"
                    'if input is an expression '=Today()
                    valueString = Replace(strSearchCondition, "*", "%")
                    valueString = Replace(valueString, "?", "_")
                    condition = strFieldName & Space(1) & strOperator & Quotes(valueString)
                    'case for 'starts with' operator
                Case FILTER_OPERATOR_STARTS_WITH
                    ' Only the first character of the trimmed value is checked. Replace with start
                    ' 1 and count 1 changes just the first occurrence. For example, "_ab" becomes
                    ' "[_]ab", and the clause is built from "[_]ab%". Wildcards later in the value
                    ' are left as typed.
                    tokens = Left(Trim(strSearchCondition), 1)
                    If tokens = "%" Then
                        strSearchCondition = Replace(strSearchCondition, "%", "[%]", 1, 1, CompareMethod.Text)
                    ElseIf tokens = "_" Then
                        strSearchCondition = Replace(strSearchCondition, "_", "[_]", 1, 1, CompareMethod.Text)
                    ElseIf tokens = "[" Then
                        ' "[" is escaped as "[[]", a bracket class holding only "[", so the
                        ' character cannot open a character range.
                        strSearchCondition = Replace(strSearchCondition, "[", "[[]", 1, 1, CompareMethod.Text)
                    End If
                    valueString = strSearchCondition & "%"
                    condition = strFieldName & " like " & Quotes(valueString)

                    'case for 'does not start with' operator
                Case FILTER_OPERATOR_DOES_NOT_START_WITH
                    tokens = Left(Trim(strSearchCondition), 1)
                    If tokens = "%" Then
                        strSearchCondition = Replace(strSearchCondition, "%", "[%]", 1, 1, CompareMethod.Text)
                    ElseIf tokens = "_" Then
                        strSearchCondition = Replace(strSearchCondition, "_", "[_]", 1, 1, CompareMethod.Text)
                    ElseIf tokens = "[" Then
                        strSearchCondition = Replace(strSearchCondition, "[", "[[]", 1, 1, CompareMethod.Text)
                    End If
                    valueString = strSearchCondition & "%"
                    condition = strFieldName & " not like " & Quotes(valueString)

                    'Case for 'Ends With' operator
                Case FILTER_OPERATOR_ENDS_WITH
                    ' The ends-with case and every case after it apply the same leading-character
                    ' escape before adding %: on the left for ends-with, and on both sides for
                    ' contains.
                    tokens = Left(Trim(strSearchCondition), 1)
                    If tokens = "%" Then
                        strSearchCondition = Replace(strSearchCondition, "%", "[%]", 1, 1, CompareMethod.Text)
                    ElseIf tokens = "_" Then
                        strSearchCondition = Replace(strSearchCondition, "_", "[_]", 1, 1, CompareMethod.Text)
                    ElseIf tokens = "[" Then
                        strSearchCondition = Replace(strSearchCondition, "[", "[[]", 1, 1, CompareMethod.Text)
                    End If
                    condition = strFieldName & " like " & Quotes("%" & strSearchCondition)
                    'Case for 'Does Not Ends With' operator
                Case FILTER_OPERATOR_DOES_NOT_END_WITH
                    tokens = Left(Trim(strSearchCondition), 1)
                    If tokens = "%" Then
                        strSearchCondition = Replace(strSearchCondition, "%", "[%]", 1, 1, CompareMethod.Text)
                    ElseIf tokens = "_" Then
                        strSearchCondition = Replace(strSearchCondition, "_", "[_]", 1, 1, CompareMethod.Text)
                    ElseIf tokens = "[" Then
                        strSearchCondition = Replace(strSearchCondition, "[", "[[]", 1, 1, CompareMethod.Text)
                    End If
                    condition = strFieldName & " not like " & Quotes("%" & strSearchCondition)
                    'Case for 'Contains' operator
                Case FILTER_OPERATOR_CONTAINS
                    tokens = Left(Trim(strSearchCondition), 1)
                    If tokens = "%" Then
                        strSearchCondition = Replace(strSearchCondition, "%", "[%]", 1, 1, CompareMethod.Text)
                    ElseIf tokens = "_" Then
                        strSearchCondition = Replace(strSearchCondition, "_", "[_]", 1, 1, CompareMethod.Text)
                    ElseIf tokens = "[" Then
                        strSearchCondition = Replace(strSearchCondition, "[", "[[]", 1, 1, CompareMethod.Text)
                    End If
                    condition = strFieldName & " like " & Quotes("%" & strSearchCondition & "%")
                    'Case for 'Does Not Contain' operator
                Case FILTER_OPERATOR_DOES_NOT_CONTAIN
                    tokens = Left(Trim(strSearchCondition), 1)
                    If tokens = "%" Then
                        strSearchCondition = Replace(strSearchCondition, "%", "[%]", 1, 1, CompareMethod.Text)
                    ElseIf tokens = "_" Then
                        strSearchCondition = Replace(strSearchCondition, "_", "[_]", 1, 1, CompareMethod.Text)
                    ElseIf tokens = "[" Then
                        strSearchCondition = Replace(strSearchCondition, "[", "[[]", 1, 1, CompareMethod.Text)
                    End If
                    condition = strFieldName & " not like " & Quotes("%" & strSearchCondition & "%")
                ' Any other operator, such as "=" or "<>", is followed directly by the quoted
                ' value with no space between them. For example, "Name", "=" and "ab" give "Name
                ' =" joined to Quotes("ab").
                Case Else
                    condition = strFieldName & Space(1) & strOperator & Quotes(strSearchCondition)
            End Select
            Return condition
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SavedFilters", MethodBase.GetCurrentMethod().Name, Err.Description)
            Return String.Empty
        End Try
    End Function
#End Region


End Class

#Region " Imports "

Imports System.Data.OleDb
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.UI.UIManagement
Imports Pelvera.Office.Application

#End Region

Partial Public Class DataBase
    Implements IDisposable

#Region " Constants and Variables "

    ''' <summary>
    ''' Matches the value ADO reports in State for an open object. CloseRecordset and
    ''' CloseADODBConnection compare against it so that they call Close only on objects that are
    ''' actually open.
    ''' </summary>
    Private Const adStateOpen As Integer = 1

#End Region

    ''' <summary>
    ''' Maps a built-in report name to a string of field names. Plain columns are separated by
    ''' commas, and Table.[Column] entries are joined by "/". The "Vir" variants swap [Web Site
    ''' Name] for [Directory Path],[Directory Name] but are otherwise identical. An unmatched name
    ''' returns an empty string.
    ''' </summary>
    Public Function GetFieldNameForBuiltinReports(ByVal selectedReport As String) As String
        Try
            Dim selectQueryStr As String = String.Empty
            Select Case selectedReport
                Case "Authentication"
                    selectQueryStr = "[Server name],[Web Site Name],[Site Index],AnonymousAuthentication.[Enabled],[User name]/BasicAuthentication.[Enabled],[Default Logon Domain]/WindowsAuthentication.[Enabled]/DigestAuthentication.[Enabled]/ClientCertificateMapAuthentication.[Enabled]"
                Case "VirAuthentication"
                    selectQueryStr = "[Server name],[Site Index],[Directory Path],[Directory Name],AnonymousAuthentication.[Enabled],[User name]/BasicAuthentication.[Enabled],[Default Logon Domain]/WindowsAuthentication.[Enabled]/DigestAuthentication.[Enabled]/ClientCertificateMapAuthentication.[Enabled]"
                Case "Providers"
                    selectQueryStr = "[Server name],[Web Site Name],[Site Index],DotNetRoles.[Provider Name]/DotNetUsers.[Provider Name]/DotNetProfile.[Provider Name]"
                Case "VirProviders"
                    selectQueryStr = "[Server name],[Site Index],[Directory Path],[Directory Name],DotNetRoles.[Provider Name]/DotNetUsers.[Provider Name]/DotNetProfile.[Provider Name]"
            End Select
            Return selectQueryStr
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", System.Reflection.MethodBase.GetCurrentMethod().Name, exp.Message)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Opens an ADO connection to MDBName and runs strQuery forward-only and read-only. It fills
    ''' objCombo with SELECT_ITEM first and then one bracketed entry per field. It returns the
    ''' bracketed names as FieldsList, or Nothing when the connection or recordset cannot be opened
    ''' or an error occurs.
    ''' </summary>
    Public Function EnumerateFieldName(ByVal strQuery As String, ByVal objCombo As Windows.Forms.ComboBox, ByVal tableName As String, ByVal MDBName As String, Optional ByRef allFields As String = "") As Object
        Try
            Dim IndexNumber, iFieldNumber As Short
            Dim varConnection As Object = Nothing
            Dim varRecordset As Object = Nothing
            ' FieldsList is shared class state. Resetting it here means a failed open returns
            ' Nothing instead of the previous call's list.
            FieldsList = Nothing
            If OpenADODBConnection(varConnection, MDBName) Then
                If OpenRecordSet(varRecordset, strQuery, varConnection, CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly, CursorLocationEnum.adUseServer, True) Then

                    ' Kept in the class-level mFieldsCollection, so the field collection of the
                    ' most recent query is reachable outside this method.
                    mFieldsCollection = varRecordset.fields
                    objCombo.Items.Clear()

                    ' Add SELECT_ITEM to list
                    objCombo.Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(SELECT_ITEM, INVALID_DATA_TYPE))

                    ' Add all items in field collection to list
                    For iFieldNumber = 0 To mFieldsCollection.Count - 1
                        IndexNumber = -1
                        ' Items.Add returns the new item's index. SetItemData then attaches the
                        ' field's ADO type code at that same index, and LoadFilterOperatorsToCombo
                        ' later switches on that code.
                        IndexNumber = objCombo.Items.Add("[" & mFieldsCollection(iFieldNumber).Name & "]")
                        Microsoft.VisualBasic.Compatibility.VB6.Support.SetItemData(objCombo, IndexNumber, mFieldsCollection(iFieldNumber).Type)
                        ' The size is the same on every pass, so the first pass allocates the
                        ' whole array. With 3 fields it holds indexes 0 to 2, and later passes
                        ' only fill slots.
                        ReDim Preserve FieldsList(mFieldsCollection.count - 1)
                        FieldsList(iFieldNumber) = "[" & mFieldsCollection(iFieldNumber).Name & "]"
                    Next iFieldNumber

                    ' CloseRecordset and CloseADODBConnection take their argument ByRef and set
                    ' the caller's variable to Nothing. On the normal path the checks below
                    ' therefore find nothing left to close.
                    CloseRecordset(varRecordset)
                End If
                CloseADODBConnection(varConnection)
            End If
            ' The result is whatever FieldsList holds at this point, which is Nothing when either
            ' open failed.
            EnumerateFieldName = FieldsList
            If Not varRecordset Is Nothing Then
                CloseADODBConnection(varRecordset)
            End If
            If Not varConnection Is Nothing Then
                CloseADODBConnection(varConnection)
            End If
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Description)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Creates a late-bound ADODB.Recordset when the caller passes Nothing. It sets the lock,
    ''' cursor type, cursor location and connection before calling Open, because ADO uses those
    ''' settings when the recordset opens. The defaults are a dynamic cursor with pessimistic
    ''' locking.
    ''' </summary>
    Public Function OpenRecordSet(ByRef objRecordset As Object, ByVal strQuery As String, ByVal objConnection As Object, Optional ByVal CursorType As CursorTypeEnum = CursorTypeEnum.adOpenDynamic, Optional ByVal LockType As LockTypeEnum = LockTypeEnum.adLockPessimistic, Optional ByVal CurorLocation As CursorLocationEnum = CursorLocationEnum.adUseServer, Optional ByVal blnVerboseMode As Boolean = True) As Boolean


        On Error GoTo Error_handler

        ' The result starts as True so that the normal exit keeps it. Any runtime error jumps to
        ' Error_handler, which turns it to False. blnVerboseMode controls only whether that
        ' failure is logged.
        OpenRecordSet = True

        If objRecordset Is Nothing Then
            objRecordset = CreateObject("ADODB.Recordset")
        End If

        If Not objRecordset Is Nothing Then
            With objRecordset
                .LockType = LockType
                .CursorType = CursorType
                .CursorLocation = CurorLocation
                .ActiveConnection = objConnection
                .Open(strQuery)

            End With
        End If
        Exit Function
Error_handler:
        OpenRecordSet = False
        If blnVerboseMode Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("mVariables", System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Description)
        End If
    End Function

    ''' <summary>
    ''' Any error is swallowed by Resume Next, so this sub never raises. When blnSetNothing is True,
    ''' the caller's variable is cleared through ByRef even if Close failed.
    ''' </summary>
    Public Sub CloseRecordset(ByRef objRecordset As Object, Optional ByRef blnSetNothing As Boolean = True)

        On Error GoTo Error_handler

        If objRecordset Is Nothing Then Return

        ' If Close raises an error, Resume Next continues at the next line with Err still set. In
        ' that case CancelUpdate is attempted before the reference is cleared.
        If objRecordset.State = adStateOpen Then
            objRecordset.Close()
            If Err.Number Then
                objRecordset.CancelUpdate()
            End If
        End If

        If blnSetNothing Then objRecordset = Nothing


        Exit Sub

Error_handler:
        Resume Next
    End Sub

    ''' <summary>
    ''' Reuses the caller's connection object or creates a late-bound ADODB.Connection. It uses the
    ''' Jet 4.0 OLE DB provider and passes strDatabaseName to Open as the data source. It returns
    ''' True only when Open completes, and False when any error reaches the handler.
    ''' </summary>
    Public Function OpenADODBConnection(ByRef objConnection As Object, ByVal strDatabaseName As String) As Boolean

        On Error GoTo Error_handler

        Dim blnSuccess As Boolean = False

        If objConnection Is Nothing Then
            objConnection = CreateObject("ADODB.Connection")
        End If

        If Not objConnection Is Nothing Then
            With objConnection
                .Provider = ("Microsoft.Jet.OLEDB.4.0")
                .Open(strDatabaseName)
            End With
            Return True
        End If
        Return blnSuccess

Error_handler:
        OpenADODBConnection = False
    End Function

    ''' <summary>
    ''' Closes the connection only when its State is open. With Resume Next the assignment to
    ''' Nothing still runs after a failed Close, so the caller's variable is always cleared.
    ''' </summary>
    Public Sub CloseADODBConnection(ByRef objConnection As Object)

        On Error GoTo Error_handler

        If objConnection Is Nothing Then Exit Sub

        If objConnection.State = adStateOpen Then
            objConnection.Close()
        End If

        objConnection = Nothing

        Exit Sub

Error_handler:
        Resume Next
    End Sub

    ''' <summary>
    ''' Chooses the operator list from an ADO field type code, such as one stored by
    ''' EnumerateFieldName. Codes 200 to 203 are the ADO string types and receive equality plus the
    ''' starts/ends/contains operators. Code 11 (boolean) gets only = and &lt;&gt;. Codes 7 (date)
    ''' and 3, 4, 5 (integer, single, double) get the six comparison operators.
    ''' </summary>
    Public Function LoadFilterOperatorsToCombo(ByRef objCombo As Windows.Forms.ComboBox, ByRef iFieldType As Short) As Boolean

        Try
            LoadFilterOperatorsToCombo = False

            ' Exits before Clear, so the combo keeps whatever operators it already held, and the
            ' method returns False.
            If iFieldType = INVALID_DATA_TYPE Then Exit Function

            objCombo.Items.Clear()

            Select Case iFieldType
                Case 200, 201, 202, 203

                    objCombo.Items.Add("=")
                    objCombo.Items.Add("<>")
                    objCombo.Items.Add(FILTER_OPERATOR_STARTS_WITH)
                    objCombo.Items.Add(FILTER_OPERATOR_DOES_NOT_START_WITH)
                    objCombo.Items.Add(FILTER_OPERATOR_ENDS_WITH)
                    objCombo.Items.Add(FILTER_OPERATOR_DOES_NOT_END_WITH)
                    objCombo.Items.Add(FILTER_OPERATOR_CONTAINS)
                    objCombo.Items.Add(FILTER_OPERATOR_DOES_NOT_CONTAIN)

                Case 11

                    objCombo.Items.Add("=")
                    objCombo.Items.Add("<>")

                Case 7

                    objCombo.Items.Add("=")
                    objCombo.Items.Add("<>")
                    objCombo.Items.Add(">")
                    objCombo.Items.Add(">=")
                    objCombo.Items.Add("<")
                    objCombo.Items.Add("<=")

                Case 3, 4, 5
                    objCombo.Items.Add("=")
                    objCombo.Items.Add("<>")
                    objCombo.Items.Add(">")
                    objCombo.Items.Add(">=")
                    objCombo.Items.Add("<")
                    objCombo.Items.Add("<=")

                ' Any type code not listed above gets the same text operators as the string types.
                Case Else

                    objCombo.Items.Add("=")
                    objCombo.Items.Add("<>")
                    objCombo.Items.Add(FILTER_OPERATOR_STARTS_WITH)
                    objCombo.Items.Add(FILTER_OPERATOR_DOES_NOT_START_WITH)
                    objCombo.Items.Add(FILTER_OPERATOR_ENDS_WITH)
                    objCombo.Items.Add(FILTER_OPERATOR_DOES_NOT_END_WITH)
                    objCombo.Items.Add(FILTER_OPERATOR_CONTAINS)
                    objCombo.Items.Add(FILTER_OPERATOR_DOES_NOT_CONTAIN)

            End Select

            ' Reached only when the list loaded without error. An exception leaves the default
            ' False and may leave the combo partly filled.
            LoadFilterOperatorsToCombo = True

            Exit Function
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Description)
        End Try

    End Function

    ''' <summary>
    ''' Inserts text at index 0 and makes it the displayed text. Existing items move down by one.
    ''' </summary>
    Public Sub AddSelectFieldtoCombo(ByVal objComboBox As Windows.Forms.ComboBox, ByVal text As String)
        objComboBox.Items.Insert(0, text)
        objComboBox.Text = objComboBox.Items.Item(0)

    End Sub

    ''' <summary>
    ''' Reads [Report Tabs] for reportID from tblReportSettings in IISGlobalDatabase.mdb in the
    ''' startup folder. The result is the first column of the last row read, so if rows "A" and "B"
    ''' match, "B" is returned. It returns an empty string when no row matches or an error is
    ''' logged.
    ''' </summary>
    Public Function GetSelectedTabName(ByVal reportID As String) As String
        Dim objRowEnumerator, objColumnEnumerator As IEnumerator
        Dim objSyncinfoRow As Object
        Dim objCurrentColumn As Object
        Dim strJobName As String
        Dim objConnection As OleDbConnection = Nothing
        Dim objDataSet As DataSet = Nothing
        Dim objCommand As OleDbCommand
        Dim strMdbName As String
        Dim strQuery As String

        Dim objAdapter As OleDbDataAdapter

        objCommand = Nothing
        objAdapter = Nothing

        strMdbName = "IISGlobalDatabase.mdb"
        ' TrimEnd avoids a doubled separator, so a startup path of C:\App\ gives
        ' C:\App\IISGlobalDatabase.mdb.
        strMdbName = Product.GetApplicationStartupPath.TrimEnd("\") & "\" & strMdbName

        strQuery = "Select [Report Tabs] from tblReportSettings where [Report ID] = ?"


        Try
            strJobName = String.Empty

            If OpenConnection(objConnection, strMdbName) Then

                objAdapter = New OleDbDataAdapter(strQuery, objConnection)
                ' OleDb binds ? placeholders by position, so the parameter name does not affect
                ' matching. A Nothing ID is sent as an empty string.
                objAdapter.SelectCommand.Parameters.AddWithValue("@ReportID", If(reportID, String.Empty))
                objDataSet = New DataSet
                objAdapter.Fill(objDataSet, "ResultTable")

                ' Enumerate through all rows in Datatable
                objRowEnumerator = objDataSet.Tables(0).Rows.GetEnumerator

                Do While objRowEnumerator.MoveNext

                    objSyncinfoRow = objRowEnumerator.Current

                    ' Enumerate through all columns in a particular Datarow
                    objColumnEnumerator = objDataSet.Tables(0).Columns.GetEnumerator

                    Do While objColumnEnumerator.MoveNext

                        objCurrentColumn = objColumnEnumerator.Current

                        strJobName = objSyncinfoRow(objCurrentColumn)
                        ' Leaves the column loop after the first column. Each row contributes only
                        ' its first value, which overwrites the value taken from the previous row.
                        Exit Do

                    Loop

                Loop

                ' Passing IntPtr.Zero to LockWindowUpdate releases any window locked against
                ' redrawing. The catch block below does the same on failure.
                LockWindowUpdate(IntPtr.Zero)
            End If

        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", System.Reflection.MethodBase.GetCurrentMethod().Name, exp.Message)
            LockWindowUpdate(IntPtr.Zero)
            strJobName = String.Empty
        Finally
            ' The Finally block runs on every path, including when OpenConnection failed and
            ' objConnection is still Nothing.
            CloseConnection(objConnection)

            If Not objAdapter Is Nothing Then
                objAdapter.Dispose()
                objAdapter = Nothing
            End If

            If Not objDataSet Is Nothing Then
                objDataSet.Dispose()
                objDataSet = Nothing
            End If

        End Try

        GetSelectedTabName = strJobName

    End Function

#Region "Advanced Filter methods"

    ''' <summary>
    ''' Counts the saved filters for the report ID and numeric report type in SavedFilters.src. When
    ''' the count converts to True, it reads the names into filterName through
    ''' ReadRecordAdvancedFilterforPowerExport and returns True. A non-numeric reportType makes CInt
    ''' throw, which is logged and leaves the default False.
    ''' </summary>
    Public Function GetAdvancedFilterNameforPowerExport(ByVal reportID As String, ByVal reportType As String, ByRef filterName As String) As Boolean
        Try
            Dim strQuery As String = "Select count([Filter Name]) from tblSavedFilters where [Report ID] = " & Quotes(reportID) & " AND [Report Type] = " & CInt(reportType)


            If NumberOfRecords(strQuery, "SavedFilters.src") Then

                strQuery = "Select [Filter Name] from tblSavedFilters where [Report ID] = " & Quotes(reportID) & " AND [Report Type] = " & CInt(reportType)
                ReadRecordAdvancedFilterforPowerExport(strQuery, "SavedFilters.src", filterName)
                GetAdvancedFilterNameforPowerExport = True
            Else
                GetAdvancedFilterNameforPowerExport = False
            End If

        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", System.Reflection.MethodBase.GetCurrentMethod().Name, exp.Message)
        End Try

    End Function


    ''' <summary>
    ''' Wraps in brackets every name that does not contain both "[" and "]". The caller's array is
    ''' replaced only when at least one name was wrapped. For example, {"Name","[Type]"} becomes
    ''' {"[Name]","[Type]"} and returns True, while {"[A]"} is left alone and returns False.
    ''' </summary>
    Public Function AddFieldNamewithSetBracesforObject(ByRef allField() As Object) As Boolean
        Try

            Dim fieldIndex As Integer = 0
            Dim aFieldList() As String = Nothing
            Dim iFieldName As String = String.Empty
            Dim varCount As Integer = 0
            AddFieldNamewithSetBracesforObject = False
            If IsArray(allField) Then
                fieldIndex = 0
                ' UBound gives the last index, so aFieldList gets the same length as allField and
                ' fieldIndex stays in step with the For Each order.
                varCount = UBound(allField)
                ReDim aFieldList(varCount)
                For Each iFieldName In allField
                    If Not (iFieldName.Contains("[") And iFieldName.Contains("]")) Then
                        aFieldList(fieldIndex) = ("[" & iFieldName & "]")
                        AddFieldNamewithSetBracesforObject = True
                    Else
                        aFieldList(fieldIndex) = iFieldName
                    End If
                    fieldIndex = fieldIndex + 1
                Next
            End If

            If AddFieldNamewithSetBracesforObject = True Then
                allField = aFieldList
            End If

        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", "AddFieldNamewithSetBraces", exp.Message)
        End Try
    End Function


    ''' <summary>
    ''' Chooses the report type from the active form's Name through late binding, then lists that
    ''' report's saved filters in objCombo. Both branches clear the combo and insert "---No
    ''' Filter---" at index 0 as the shown text. The method returns True only when saved filters
    ''' exist.
    ''' </summary>
    Public Function GetAdvancedFilterName(ByVal activeForm As Object, ByVal objCombo As Windows.Forms.ComboBox) As Boolean
        Try
            Dim strQuery As String
            Dim strreportType As String

            ' Names are matched exactly. Any form other than these two uses StandardReportType.
            If activeForm.Name = "frmBuiltinReportsData" Then
                strreportType = BuiltinReportType
            ElseIf activeForm.Name = "frmCustomReportsData" Then
                strreportType = CStr(ReportTypeEnum.ReportTypeCustomReport)
            Else
                strreportType = StandardReportType
            End If

            strQuery = "Select count([Filter Name]) from tblSavedFilters where [Report ID] = " & Quotes(activeForm.ReportID) & _
                " AND [Report Type] = " & strreportType


            objCombo.Items.Clear()
            If NumberOfRecords(strQuery, "SavedFilters.src") Then

                strQuery = "Select [Filter Name] from tblSavedFilters where [Report ID] = " & Quotes(activeForm.ReportID) & _
                    " AND [Report Type] = " & strreportType

                ReadRecordForAdvancedFilter(strQuery, objCombo, "SavedFilters.src")
                ' The placeholder is inserted after the names are read, so it stays first however
                ' many filters were added.
                objCombo.Items.Insert(0, "---No Filter---")
                objCombo.Text = objCombo.Items.Item(0)

                GetAdvancedFilterName = True
            Else
                objCombo.Items.Insert(0, "---No Filter---")
                objCombo.Text = objCombo.Items.Item(0)
                GetAdvancedFilterName = False
            End If

        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", System.Reflection.MethodBase.GetCurrentMethod().Name, exp.Message)
        End Try
    End Function


    ''' <summary>
    ''' Behaves like GetAdvancedFilterName, except that the report type is passed in and converted
    ''' with CInt instead of being derived from a form.
    ''' </summary>
    Public Function GetAdvancedFilterNamePowerExport(ByVal reportType As Object, ByVal objCombo As Windows.Forms.ComboBox, ByVal reportID As String) As Boolean
        Try

            Dim strQuery As String = "Select count([Filter Name]) from tblSavedFilters where [Report ID] = " & Quotes(reportID) & _
                " AND [Report Type] = " & CInt(reportType)

            objCombo.Items.Clear()
            If NumberOfRecords(strQuery, "SavedFilters.src") Then

                strQuery = "Select [Filter Name] from tblSavedFilters where [Report ID] = " & Quotes(reportID) & _
                    " AND [Report Type] = " & CInt(reportType)

                ReadRecordForAdvancedFilter(strQuery, objCombo, "SavedFilters.src")
                objCombo.Items.Insert(0, "---No Filter---")
                objCombo.Text = objCombo.Items.Item(0)
                GetAdvancedFilterNamePowerExport = True
            Else
                objCombo.Items.Insert(0, "---No Filter---")
                objCombo.Text = objCombo.Items.Item(0)
                GetAdvancedFilterNamePowerExport = False
            End If

        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", System.Reflection.MethodBase.GetCurrentMethod().Name, exp.Message)
        End Try
    End Function


#End Region

    ''' <summary>
    ''' Reads and writes the IsCanceledforAdvancedFilter field directly, with no other logic.
    ''' </summary>
    Public Property GetCancelledforAdvancedFiler() As Boolean
        Get
            Return IsCanceledforAdvancedFilter
        End Get
        Set(ByVal value As Boolean)
            IsCanceledforAdvancedFilter = value
        End Set
    End Property

    ''' <summary>
    ''' Sets strFieldName to varDefaultFieldValue in strTableName inside strDBName, limited to the
    ''' rows matched by strWhereCondition when one is given. A blank table or field name skips the
    ''' update, but the connection is still closed.
    ''' </summary>
    Public Sub UpdateTableWithDefaultFieldValue(ByVal strDBName As String, ByVal strTableName As String, ByVal strFieldName As String, ByVal varDefaultFieldValue As Object, ByVal filterColumn As String, Optional ByVal strWhereCondition As String = "")


        Dim objConnection As Object = Nothing
        Dim objDataAdapter As New OleDbDataAdapter()

        Dim objDB As New DataBase()
        Dim paramName As String = String.Empty

        Try


            If filterColumn <> String.Empty Then
                ' Strips brackets for the parameter name, so "[Site Index]" becomes "Site Index".
                ' Because OleDb binds by position, the value still fills the single ? no matter
                ' what this name is.
                paramName = Replace(filterColumn, "[", "")
                paramName = Replace(paramName, "]", "")
            End If

            Dim strMdbName As String = "IISGlobalDatabase.mdb"

            strMdbName = Product.GetApplicationStartupPath.TrimEnd("\") & "\" & strMdbName

            objDB.OpenConnection(objConnection, strMdbName)

            If OpenConnection(objConnection, strDBName) Then

                If (Trim(strTableName) <> String.Empty) AndAlso (Trim(strFieldName) <> String.Empty) Then

                    ' Without a where condition every row gets the default value.
                    objDataAdapter.UpdateCommand = New OleDbCommand("UPDATE " & strTableName & " SET " & strFieldName & " = ?" & IIf(Trim(strWhereCondition) <> String.Empty, " WHERE " & strWhereCondition, ""), objConnection)

                    ' The value is sent as VarChar with size 1024, whatever the column's own type.
                    objDataAdapter.UpdateCommand.Parameters.Add("@" + paramName, OleDbType.VarChar, 1024, paramName).Value = varDefaultFieldValue

                    objDataAdapter.UpdateCommand.ExecuteNonQuery()
                End If

                CloseConnection(objConnection)
            End If
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", System.Reflection.MethodBase.GetCurrentMethod().Name, exp.Message)
        Finally
            ' Closes the connection on the error path too, where the CloseConnection call inside
            ' Try was skipped.
            If Not objConnection Is Nothing Then
                CloseConnection(objConnection)
            End If


        End Try

    End Sub

End Class

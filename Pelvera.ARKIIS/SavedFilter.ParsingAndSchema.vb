' Maintains the Jet (Access) database that stores saved filters. It writes a filter's chosen
' column list, parses single filter-condition strings into date-aware or pattern-aware forms,
' resolves file paths beside the application, creates an empty database file and tests whether a
' query returns rows. It also upgrades older databases by adding a [Report Type] column. Every
' database access uses late-bound ADO or ADOX COM objects on the Microsoft.Jet.OLEDB.4.0 provider,
' with the file path appended to the connection string. Rows written by SaveFilterColumnsList
' carry a Report Type value. UpgradeSavedFiltersDatabase adds that column to older tables through
' CheckAndAlterTableSchema and then stamps the existing rows of the three saved-filter tables.
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports Pelvera.Office.Application.Logging

Partial Public Class SavedFilter

#Region "Declarations"

#End Region


#Region "Private Functions"

    ''' <summary>
    ''' Replaces the stored column list for one filter with a single row. Its Field value joins, in
    ''' list order and separated by ", ", the text of every combo item whose item data is not -1. No
    ''' row is written when no item qualifies, but the old row is still deleted if the filter name
    ''' is non-blank.
    ''' </summary>
    Private Sub SaveFilterColumnsList(ByVal strDBName As String, ByVal strFilterName As String, ByRef strTableName As String, ByRef objFieldsListCombo As ComboBox, Optional ByVal strReportID As String = "", Optional ByVal ReportTypeValue As ReportTypeEnum = ReportTypeEnum.ReportTypeUnknown)
        Dim objConnection As Object = Nothing
        Dim objRecordset As Object = Nothing
        Try
            Dim shtCount As Short
            Dim strFields As String

            objRecordset = Nothing
            strFields = String.Empty

            objConnection = CreateObject("ADODB.Connection")
            objConnection.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source = " & strDBName)

            ' State is non-zero only when the connection opened; otherwise nothing is deleted or
            ' written and control falls through to cleanup.
            If objConnection.State Then
                ' first step will be deleting the existing columns list for the given filter on the table
                If Len(Trim(strFilterName)) > 0 Then
                    ' Rows are keyed by filter name, report type, report ID and table name;
                    ' deleting the match first keeps one column-list row per key.
                    DeleteSavedFilterRows(objConnection, "tblSavedFilterColumnsList", strFilterName, ReportTypeValue, strReportID, strTableName)
                End If

                ' save the fields lists
                For shtCount = 0 To objFieldsListCombo.Items.Count - 1
                    ' Item data of -1 marks an entry that is left out of the saved list.
                    If GetItemData(objFieldsListCombo, shtCount) <> -1 Then
                        ' In either branch the item's text is appended unchanged with a trailing
                        ' ", ".
                        If Left(GetItemString(objFieldsListCombo, shtCount), 1) = "[" And Right(GetItemString(objFieldsListCombo, shtCount), 1) = "]" Then
                            strFields = strFields & GetItemString(objFieldsListCombo, shtCount) & ", "
                        Else
                            strFields = strFields & "" & GetItemString(objFieldsListCombo, shtCount) & ", "
                        End If
                    End If
                Next

                If Len(strFields) > 0 Then
                    ' Drops the trailing ", "; e.g. "[Name], [City], " becomes "[Name], [City]".
                    strFields = Left(strFields, Len(strFields) - 2)

                    objRecordset = CreateObject("ADODB.Recordset")
                    ' The always-false WHERE opens an empty recordset on the table's columns so
                    ' that a new row can be added. The values 2 and 3 are the ADO adOpenDynamic
                    ' cursor and adLockOptimistic lock constants.
                    objRecordset.Open("Select * from tblSavedFilterColumnsList Where 1=2", objConnection, 2, 3)

                    If objRecordset.State Then
                        objRecordset.AddNew()
                        objRecordset("Filter Name") = strFilterName
                        objRecordset("Table Name") = strTableName
                        objRecordset("Field") = strFields
                        ' A blank report ID leaves the Report ID column unset on the new row.
                        If Len(Trim(strReportID)) > 0 Then
                            objRecordset("Report ID") = strReportID
                        End If
                        objRecordset("Report Type") = ReportTypeValue
                        objRecordset.Update()

                        objRecordset.Close()
                    End If

                    objConnection.Close()
                End If
            End If

            ' Shared cleanup closes whatever is still open, because the connection above is closed
            ' only when a row was written.
            If Not objRecordset Is Nothing Then
                If objRecordset.State Then
                    objRecordset.Close()
                End If
                objRecordset = Nothing
            End If

            If Not objConnection Is Nothing Then
                If objConnection.State Then
                    objConnection.Close()
                End If
                objConnection = Nothing
            End If
        Catch ex As Exception
            ' Any failure is logged under the "SavedFilters" source with the current method name,
            ' and both objects are then released through the shared close helpers.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SavedFilters", System.Reflection.MethodInfo.GetCurrentMethod().Name, Err.Description)
            CloseRecordset(objRecordset)
            CloseConnection(objConnection)
        End Try
    End Sub

    ''' <summary>
    ''' Splits one condition of the form [logical op][parentheses][Column] operator value into its
    ''' parts. For a #-delimited date value or a text-pattern operator, it builds a rewritten
    ''' condition in strFormattedDateValue. Returns True for those two cases and False otherwise or
    ''' on any runtime error. Example: "[Name] starts with 'Ab'" gives column "[Name]", operator
    ''' "starts with" and value "Ab".
    ''' </summary>
    Private Function ParseFilterCondition(ByVal strFilterCondition As String, ByRef strFormattedDateValue As String, ByVal iFilterConditionProcessingFlags As Short) As Boolean
        On Error GoTo Catch1
        ' function to parse the filtercondition

        Dim shtPos, shtCharPos As Short
        Dim bContinueLoop, bHasDateValue As Boolean
        Dim strFilterOperator, strColumnName, strLogicalOperator, strBraces, dateWithSeperator As String
        Dim dteStrToDate As Date
        Dim strOperator As String
        Dim strValue As String

        strOperator = String.Empty
        dateWithSeperator = String.Empty
        strFormattedDateValue = Nothing
        strLogicalOperator = Nothing

        ' Both logical prefixes are treated as four characters wide ("AND " or "OR  " with two
        ' spaces), so the remainder always starts at character 5.
        If Mid(strFilterCondition, 1, 3) = "AND" Then
            strLogicalOperator = "AND "
        ElseIf Mid(strFilterCondition, 1, 2) = "OR" Then
            strLogicalOperator = "OR  "
        End If

        If Not (ISEmpty(strLogicalOperator)) Then
            strFilterCondition = Mid(strFilterCondition, 5)
        End If

        strBraces = Nothing

        ' Any opening parentheses before the first "[" are cut away so that the column name starts
        ' the string.
        If Mid(strFilterCondition, 1, 1) = "(" Then
            shtPos = InStr(strFilterCondition, "[")
            strBraces = Mid(strFilterCondition, 1, shtPos - 1)
            strFilterCondition = Mid(strFilterCondition, shtPos)
        End If

        ' The column name keeps its brackets: it is everything up to and including the first "]".
        shtPos = InStr(strFilterCondition, "]")
        strColumnName = Mid(strFilterCondition, 1, shtPos)
        strFilterCondition = Trim(Mid(strFilterCondition, shtPos + 1))

        shtPos = 0

        bContinueLoop = True
        ' Collects characters until the first quote or hash, which opens the value, and shtPos
        ' ends on that delimiter's position. For "starts with 'Ab'" the loop stops at position 13
        ' with "starts with " collected.
        Do While bContinueLoop
            ' to find out the operator
            strFilterOperator = Mid(strFilterCondition, shtPos + 1, 1)
            shtPos = shtPos + 1

            If (Trim(strFilterOperator) <> "'") And (Trim(strFilterOperator) <> "#") Then
                strOperator = strOperator & strFilterOperator
            Else
                bContinueLoop = False
            End If
        Loop

        strOperator = Trim(strOperator)

        ' strFilterCondition now contains the value
        strFilterCondition = Mid(strFilterCondition, shtPos)

        ' The remainder begins with its delimiter, and the value is the text between it and the
        ' next matching delimiter; e.g. "'Ab'" yields Ab.
        If Left(strFilterCondition, 1) = "#" Then
            ' in the case of a date field
            bHasDateValue = True
            shtPos = InStr(2, strFilterCondition, "#")
            dateWithSeperator = Mid(strFilterCondition, 2, shtPos - 2)
        ElseIf Left(strFilterCondition, 1) = "'" Then
            ' in case of text field
            shtPos = InStr(2, strFilterCondition, "'")
            dateWithSeperator = Mid(strFilterCondition, 2, shtPos - 2)
        End If

        If bHasDateValue Then
            ' Anything after the closing hash is kept apart from the date itself.
            If Len(strFilterCondition) > shtPos Then
                strValue = Mid(strFilterCondition, shtPos + 1)
            End If

            strFilterOperator = Nothing
            ' Flags are tested in the order 1, 2, 4, so only the first set bit among them picks
            ' the conversion. Flag 1 converts a value that is not a recognised date from its ANSI
            ' string form. Flag 2 converts a recognised date to its ANSI string form. Flag 4 does
            ' the same as flag 2 but keeps unrecognised values as they are.
            If (iFilterConditionProcessingFlags And 1) = 1 Then
                If Not (IsDate(dateWithSeperator)) Then
                    strFilterOperator = ConvertANSIDateStringToDate(dateWithSeperator, True)
                End If
            ElseIf (iFilterConditionProcessingFlags And 2) = 2 Then
                If IsDate(dateWithSeperator) Then
                    dteStrToDate = dateWithSeperator
                    strFilterOperator = ConvertDateToANSIDateString(dteStrToDate, True)
                End If
            ElseIf (iFilterConditionProcessingFlags And 4) = 4 Then
                If Not (IsDate(dateWithSeperator)) Then
                    strFilterOperator = dateWithSeperator
                Else
                    dteStrToDate = dateWithSeperator
                    strFilterOperator = ConvertDateToANSIDateString(dteStrToDate, True)
                End If
            End If

            ' If the chosen conversion produced nothing (e.g. flag 1 with a value that already
            ' parses as a date), strFormattedDateValue stays Nothing while the function still
            ' returns True.
            If Not (ISEmpty(strFilterOperator)) Then
                ' now build the condition in the required format
                If (iFilterConditionProcessingFlags And 4) = 4 Then
                    ' With flag 4 the column is compared as a formatted yyyymmddhhMMss string
                    ' against the quoted value, rather than against a #date# literal.
                    strFormattedDateValue = strLogicalOperator & "format(" & strColumnName & ", 'yyyymmddhhMMss') " & strOperator & Space(1) & Quotes(strFilterOperator)
                Else
                    strFormattedDateValue = strLogicalOperator & strColumnName & Space(1) & strOperator & Space(1) & "#" & strFilterOperator & "#"
                End If
            End If
        End If

        ' ALL EXCEPT "EQUALS" , "DOES NOT EQUAL TO", "IS EMPTY"  and "IS NOT EMPTY"
        If (strOperator = "starts with") Or (strOperator = "ends with") Or (strOperator = "does not start with") Or (strOperator = "does not end with") Or (strOperator = "contains") Or (strOperator = "does not contain") Then
            ' Pattern operators also make the function return True, even when no rewritten
            ' condition results.
            bHasDateValue = True
            strFilterOperator = PrepareFilterCondition(strColumnName, strOperator, dateWithSeperator)

            If Not (ISEmpty(strFilterOperator)) Then
                ' now set the formatteddate value
                If (iFilterConditionProcessingFlags And 16) = 16 Then
                    strFormattedDateValue = strLogicalOperator & Space(1) & strFilterOperator
                Else
                    strFormattedDateValue = strLogicalOperator & strColumnName & Space(1) & strOperator & Space(1) & Quotes(dateWithSeperator)
                End If
            End If
        End If

        ParseFilterCondition = bHasDateValue

        Exit Function
Catch1:
        ParseFilterCondition = False
    End Function

    ''' <summary>
    ''' Joins the file name to the application path, adding a backslash only when the path lacks
    ''' one; e.g. "Data" and "f.mdb" give "Data\f.mdb". A blank path shows a warning and falls back
    ''' to the running executable's folder. An exception is logged and yields an empty string.
    ''' </summary>
    Private Function CurrentPath(ByRef strFileName As String) As String
        Try
            If Len(Trim(mstrAppPath)) > 0 Then
                CurrentPath = mstrAppPath & IIf(Right(mstrAppPath, 1) <> "\", "\", "") & strFileName
            Else
                MsgBox("App path cannot be empty.", MsgBoxStyle.Exclamation, MsgBoxCaption)
                CurrentPath = My.Application.Info.DirectoryPath & IIf(Right(My.Application.Info.DirectoryPath, 1) <> "\", "\", "") & strFileName
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SavedFilters", System.Reflection.MethodInfo.GetCurrentMethod().Name, Err.Description)
            CurrentPath = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Creates a new, empty Jet database file at strPath through the ADOX catalog and returns True,
    ''' or False if any step raises an error.
    ''' </summary>
    Private Function CreateMDB(ByRef strPath As String) As Boolean
        On Error GoTo Catch1

        Dim bSuccess As Boolean = True
        Dim objADOXCatalog As Object = CreateObject("ADOX.Catalog")

        objADOXCatalog.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & strPath)
        ' Closes the connection the catalog opened during creation so that the new file is not
        ' kept open.
        objADOXCatalog.ActiveConnection.Close()

        objADOXCatalog = Nothing

        Return bSuccess

Catch1:
        Return False
    End Function

    ''' <summary>
    ''' Runs strQuery against the given database and returns True when it yields at least one row.
    ''' </summary>
    Private Function HasData(ByRef strQuery As String, ByRef strDbFullName As String) As Boolean
        On Error GoTo Catch1

        Dim bHasData As Boolean
        Dim objConnection As Object
        Dim objRecordset As Object = Nothing

        bHasData = False
        objConnection = CreateObject("ADODB.Connection")
        objConnection.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source = " & strDbFullName)
        If objConnection.State Then
            objRecordset = objConnection.Execute(strQuery)

            If Not objRecordset Is Nothing Then
                If objRecordset.State Then
                    ' A recordset that is at both EOF and BOF holds no rows.
                    If objRecordset.EOF And objRecordset.Bof Then
                        bHasData = False
                    Else
                        bHasData = True
                    End If

                    objRecordset.Close()
                End If

                objRecordset = Nothing
            End If
            objConnection.Close()
        End If

CleanUp:
        HasData = bHasData

        If Not objRecordset Is Nothing Then
            If objRecordset.State Then
                objRecordset.Close()
            End If
            objRecordset = Nothing
        End If

        If Not objConnection Is Nothing Then
            If objConnection.State Then
                objConnection.Close()
            End If
            objConnection = Nothing
        End If

        Exit Function

Catch1:
        ' Errors are logged and reported as True, so a caller sees "has data" whenever the query
        ' cannot be run.
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SavedFilters", System.Reflection.MethodInfo.GetCurrentMethod().Name, Err.Description)
        bHasData = True
        Resume CleanUp

    End Function

    ''' <summary>
    ''' Adds the [Report Type] column to older databases and stamps existing rows with report type
    ''' 1. Returns True only when the column was missing from tblSavedFilters and the schema change
    ''' succeeded. A blank name, an already-upgraded database or any error gives False.
    ''' </summary>
    Public Function UpgradeSavedFiltersDatabase(ByVal strDBName As String) As Boolean
        On Error GoTo Catch1

        Dim bResult As Boolean
        Dim shtReportType As Short
        Dim objConnection As Object = Nothing

        If Len(Trim(strDBName)) = 0 Then
            Exit Function
        End If

        ' If "Report Type" column not available then it means that the database is NOT upgraded
        ' So call the upgrade function
        If FieldExists(strDBName, "tblSavedFilters", "[Report Type]") = False Then
            bResult = True
            ' The schema change runs on the saved-filter database beside the application, resolved
            ' through CurrentPath, while the existence check and the row updates use strDBName.
            bResult = CheckAndAlterTableSchema(CurrentPath(SAVED_FILTER_DATABASE_NAME))
            If bResult Then
                ' set the default report type on the existing rows
                shtReportType = 1

                UpdateTableWithDefaultFieldValue(strDBName, "[tblSavedFilters]", "[Report Type]", shtReportType, "")
                UpdateTableWithDefaultFieldValue(strDBName, "[tblSavedFilterColumnsList]", "[Report Type]", shtReportType, "")
                UpdateTableWithDefaultFieldValue(strDBName, "[tblSavedFilterConditions]", "[Report Type]", shtReportType, "")
            End If
        End If

CleanUp:
        If Not objConnection Is Nothing Then
            CloseConnection(objConnection)
        End If
        UpgradeSavedFiltersDatabase = bResult

        Exit Function
Catch1:
        bResult = False
        Resume CleanUp
    End Function

    ''' <summary>
    ''' Adds an Integer [Report Type] column to each of tblSavedFilters, tblSavedFilterColumnsList
    ''' and tblSavedFilterConditions where it is absent. Returns True once all three steps finish
    ''' without error. A blank name, a failed OpenConnection or any error gives False.
    ''' </summary>
    Public Function CheckAndAlterTableSchema(ByVal strDBName As String) As Boolean
        On Error GoTo Catch1

        Dim bSuccess As Boolean
        Dim objConnection As Object = Nothing

        If Len(Trim(strDBName)) = 0 Then
            Exit Function
        End If

        If OpenConnection(objConnection, strDBName) Then
            ' This is due to the multiuser environment
            ' Two users may upgrade the table at the time or multiple users
            ' of different flavours of ARKIIS may do the operation
            ' thus it needs to be checked before upgrading

            ' Adding the "Report Type" field in the "tblSavedFilters" table
            If FieldExists(strDBName, "tblSavedFilters", "[Report Type]") = False Then
                ' adExecuteNoRecords tells ADO that the ALTER TABLE returns no rows, so no
                ' recordset is built.
                objConnection.Execute("ALTER TABLE tblSavedFilters Add [Report Type] Integer", , ExecuteOptionEnum.adExecuteNoRecords)
            End If

            ' Adding the "Report Type" field in the "tblSavedFilterColumnsList" table
            If FieldExists(strDBName, "tblSavedFilterColumnsList", "[Report Type]") = False Then
                objConnection.Execute("ALTER TABLE tblSavedFilterColumnsList Add [Report Type] Integer", , ExecuteOptionEnum.adExecuteNoRecords)
            End If

            ' Adding the "Report Type" field in the "tblSavedFilterConditions" table
            If FieldExists(strDBName, "tblSavedFilterConditions", "[Report Type]") = False Then
                objConnection.Execute("ALTER TABLE tblSavedFilterConditions Add [Report Type] Integer", , ExecuteOptionEnum.adExecuteNoRecords)
            End If

            ' On success CheckAndAlterTableSchema returns True
            bSuccess = True
            CloseConnection(objConnection)
        End If

CleanUp:
        ' This block is also reached after an error through Resume CleanUp, so the connection is
        ' released on that path too.
        If Not objConnection Is Nothing Then
            CloseConnection(objConnection)
        End If

        CheckAndAlterTableSchema = bSuccess

        Exit Function
Catch1:
        bSuccess = False
        Resume CleanUp
    End Function

#End Region

End Class

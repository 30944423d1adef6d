' Builds the SQL text that lists the distinct values of a report's advanced-filter field, using
' filter definitions stored in the SavedFilters.src database beside the application, and on
' Dispose drops the class's report-generator and status-updater references. The query builder
' first checks that the filter has saved columns, a field and a table. It then reads the field and
' table lists and appends each saved condition in Sno order, renaming the first bracketed field
' for report type 5. The class state _currentQuery and _isGroupLevel decide the result for the
' no-filter case and whether the current query's where clause is kept. Any exception is logged and
' yields an empty string.
Imports System
Imports System.Net.Mail
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Resources
Imports System.Reflection
Imports System.Data.OleDb
Imports Pelvera.ARKIIS.Common
Imports Pelvera.ReportViewer.Manager
Imports Pelvera.ARKIIS.Reporting
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.UI

Partial Public Class Common
    Implements ISchedule, ICustomReports, IDisposable

#Region "Private Variable Declaration"

    ' Variable related to Report Generator

#End Region

#Region "Private Function Declaration"

    ''' <summary>
    ''' Returns String.Empty when any of the three count checks finds no rows, when the trimmed
    ''' current query is empty, or on error. Otherwise it returns a Select Distinct over the saved
    ''' field and tables, plus any saved conditions.
    ''' </summary>
    Private Function DisplayAdvancedFilterCondition(ByVal reportID As String, ByVal reportType As String, ByVal advancedFilterName As String, ByVal currentQuery As String) As String

        Dim strsql As String
        Dim getFields As String
        Dim parsedCondition As String
        Dim andpos As Integer
        Dim pos1 As Integer
        Dim pos2 As Integer
        Dim fieldName As String
        Dim Query As String
        Dim strAdvancedCond As String
        Dim advancedFiltersFilePath As String
        Dim objOleDbAdapterLogFile As OleDbDataAdapter = Nothing
        Dim objDataSetLogFile As DataSet = Nothing
        Dim objOleDbConnectionLogFile As OleDbConnection = Nothing
        Dim modifiedAdvancedFilterQuery As String
        Dim firstPartOfRawQuery As String = ""
        Dim objDataBase As DataBase
        ' Collects the parsed conditions of all saved rows in order, and stays empty when the
        ' filter has none.
        parsedCondition = String.Empty
        Dim firstPartOfModifiedAdvancedFilterQuery As String
        objDataBase = New DataBase()
        Dim strAdvancedConditionVariable As String
        Dim fieldNameFromDB As String

        Try
            DisplayAdvancedFilterCondition = String.Empty
            ' The sentinel name skips the saved filters and returns the class field _currentQuery,
            ' not the currentQuery argument.
            If advancedFilterName = "---No Filter---" Then
                DisplayAdvancedFilterCondition = _currentQuery
                Exit Function
            End If

            advancedFiltersFilePath = Product.GetApplicationStartupPath() + "\SavedFilters.src"
            firstPartOfModifiedAdvancedFilterQuery = currentQuery
            ' Outside group level only the text from the first "where" onward is kept, so the
            ' saved tables replace the original from-clause while its where conditions still
            ' apply.
            If _isGroupLevel = False Then
                firstPartOfModifiedAdvancedFilterQuery = Mid(firstPartOfModifiedAdvancedFilterQuery, InStr(firstPartOfModifiedAdvancedFilterQuery, "where"))
            End If

            ' Puts the type into its integer form for the SQL, so " 05 " becomes 5. Non-numeric
            ' input throws and ends in the catch block with an empty result.
            Dim reportTypeValue As String = Integer.Parse(reportType.Trim(), Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture).ToString(Globalization.CultureInfo.InvariantCulture)

            strsql = "Select count ([Filter Name]) from tblSavedFilterColumnsList where [Report ID] = " _
                                         & objDataBase.Quotes(reportID) _
                                         & " AND [Report Type] = " & reportTypeValue

            ' Each of these three checks ends the function with the empty result when the filter
            ' has no matching column row for this report.
            If objDataBase.NumberOfRecords(strsql, "SavedFilters.src") = 0 Then
                Exit Function
            End If
            strsql = "Select count ([Field]) from tblSavedFilterColumnsList where [Report ID] = " _
                          & objDataBase.Quotes(reportID) _
                          & " AND [Report Type] = " & reportTypeValue _
                          & " AND [Filter Name] = " & objDataBase.Quotes(advancedFilterName)

            If objDataBase.NumberOfRecords(strsql, "SavedFilters.src") = 0 Then
                Exit Function
            End If
            strsql = "Select count ([Table Name]) from tblSavedFilterColumnsList where [Report ID] = " _
                             & objDataBase.Quotes(reportID) _
                             & " AND [Report Type] = " & reportTypeValue _
                             & " AND [Filter Name] = " & objDataBase.Quotes(advancedFilterName)
            If objDataBase.NumberOfRecords(strsql, "SavedFilters.src") = 0 Then
                Exit Function
            End If
            strsql = "Select [Field] from tblSavedFilterColumnsList where [Filter Name] = " _
                        & objDataBase.Quotes(advancedFilterName) _
                        & " AND [Report ID] = " & objDataBase.Quotes(reportID) _
                        & " AND [Report Type] = " & reportTypeValue
            ' The field and table lists come from helper reads of the same filter rows and are
            ' pasted into the query as returned.
            fieldName = objDataBase.GetFieldNameAndTableNameforAdvancedFiltersorAnyExpression(strsql, "SavedFilters.src")
            strsql = "Select [Table Name] from tblSavedFilterColumnsList where [Filter Name] = " _
                           & objDataBase.Quotes(advancedFilterName) _
                           & " AND [Report ID] = " & objDataBase.Quotes(reportID) _
                           & " AND [Report Type] = " & reportTypeValue
            Dim tmpTableNames As String = objDataBase.GetFieldNameAndTableNameforAdvancedFiltersorAnyExpression(strsql, "SavedFilters.src")

            If firstPartOfModifiedAdvancedFilterQuery = String.Empty Then
                Exit Function
            End If
            If _isGroupLevel = False Then
                Query = "Select Distinct " + fieldName + " from " + tmpTableNames + " " + firstPartOfModifiedAdvancedFilterQuery
            Else
                Query = "Select Distinct " + fieldName + " from " + tmpTableNames
            End If

            strsql = "Select count ([Condition]) from tblSavedFilterConditions where [Report ID] = " _
                                    & objDataBase.Quotes(reportID) _
                                    & " AND [Report Type] = " & reportTypeValue _
                                    & " AND [Filter Name] = " & objDataBase.Quotes(advancedFilterName)

            ' With no saved conditions the query stays the plain field-and-tables select built
            ' just above.
            If objDataBase.NumberOfRecords(strsql, "SavedFilters.src") = 0 Then
                If _isGroupLevel = False Then
                    Query = "Select Distinct " + fieldName + " from " + tmpTableNames + " " + firstPartOfModifiedAdvancedFilterQuery
                Else
                    Query = "Select Distinct " + fieldName + " from " + tmpTableNames
                End If
            Else

                advancedFiltersFilePath = Product.GetApplicationStartupPath() + "\SavedFilters.src"

                strsql = "Select [Condition] from tblSavedFilterConditions where [Filter Name]= " _
                    & objDataBase.Quotes(advancedFilterName) _
                    & " AND [Report ID]= " & objDataBase.Quotes(reportID) _
                    & " AND [Report Type] = " & reportTypeValue _
                    & " ORDER BY [Sno]"


                ' If the connection cannot be opened, Query keeps the condition-free select built
                ' earlier.
                If objDataBase.OpenConnection(objOleDbConnectionLogFile, advancedFiltersFilePath) Then
                    objOleDbAdapterLogFile = New OleDbDataAdapter(strsql, objOleDbConnectionLogFile)
                    objDataSetLogFile = New DataSet()
                    objOleDbAdapterLogFile.Fill(objDataSetLogFile, "AdvancedFilter")
                    ' Only the first column of each row, the Condition value, is read, because the
                    ' Exit For below leaves the column loop after it.
                    For Each dr In objDataSetLogFile.Tables(0).Rows
                        For Each col In objDataSetLogFile.Tables(0).Columns
                            strAdvancedConditionVariable = dr(col).ToString()
                            strAdvancedCond = objDataBase.ParseFilterQuery(Trim(strAdvancedConditionVariable))
                            ' The raw stored text is searched, not the parsed one. A condition
                            ' starting with neither "AND " nor "OR " gets " AND ( " prepended.
                            andpos = InStr(Trim(strAdvancedConditionVariable), "AND ")
                            If andpos <> 1 Then
                                andpos = InStr(Trim(strAdvancedConditionVariable), "OR ")
                                If andpos <> 1 Then
                                    strAdvancedCond = " AND ( " + strAdvancedCond
                                End If
                            End If
                            ' Compares the raw argument, so "05" becomes 5 for the SQL yet skips
                            ' this renaming branch.
                            If reportType = "5" Then
                                getFields = objDataBase.GetSelectedTabName(reportID)
                                strAdvancedCond = Trim(strAdvancedCond)
                                pos1 = InStr(strAdvancedCond, "[")
                                pos2 = InStr(strAdvancedCond, "]")
                                ' Turns the closing position into a length that includes both
                                ' brackets. For "AND ( [Qty] > 5", "[" is at 7 and "]" at 11,
                                ' giving 11 - 6 = 5 and the name "[Qty]".
                                pos2 = pos2 - (pos1 - 1)
                                fieldNameFromDB = Mid(strAdvancedCond, pos1, pos2)
                                modifiedAdvancedFilterQuery = fieldNameFromDB

                                fieldNameFromDB = objDataBase.ChangeFilterFieldName(getFields, fieldNameFromDB, "")
                                ' Replace swaps every occurrence of the bracketed name in the
                                ' condition, not only the first.
                                strAdvancedCond = Replace(strAdvancedCond, modifiedAdvancedFilterQuery, fieldNameFromDB)

                                ' Type-5 conditions get a trailing space, while other conditions
                                ' are joined directly.
                                parsedCondition = parsedCondition & strAdvancedCond + " "
                            Else
                                parsedCondition = parsedCondition & strAdvancedCond
                            End If
                            Exit For
                        Next
                    Next

                    If _isGroupLevel = False Then
                        ' The closing parenthesis pairs with the " AND ( " opener added to
                        ' conditions that lacked a leading AND or OR.
                        Query = "Select Distinct " + fieldName + " from " + tmpTableNames + " " + firstPartOfModifiedAdvancedFilterQuery + " " + parsedCondition + ")"
                    Else
                        ' At group level there is no where clause to extend, so the leading
                        ' connective is cut and replaced by where. For example, " AND ( [X] = 1"
                        ' trims to "AND ( [X] = 1", and Substring(3) leaves " ( [X] = 1", giving "
                        ' where  ( [X] = 1" before the ")" is added.
                        If parsedCondition.Trim.StartsWith("AND") Then
                            parsedCondition = " where " & parsedCondition.Trim.Substring(3)
                        ElseIf parsedCondition.Trim.StartsWith("OR") Then
                            parsedCondition = " where " & parsedCondition.Trim.Substring(2)
                        End If
                        Query = "Select Distinct " + fieldName + " from " + tmpTableNames + " " + parsedCondition + ")"
                    End If


                    ' Setting these objects to Nothing after closing keeps the Finally block from
                    ' disposing and closing them a second time.
                    objDataBase.CloseConnection(objOleDbConnectionLogFile)
                    objOleDbAdapterLogFile.Dispose()
                    objOleDbAdapterLogFile = Nothing
                    objDataSetLogFile = Nothing
                    objOleDbConnectionLogFile = Nothing
                End If

            End If
            If Query <> String.Empty Then
                DisplayAdvancedFilterCondition = Query
            End If


        Catch ex As Exception
            ' Logs under the class name and the current method's name, then returns an empty
            ' string as the failed result.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            Return String.Empty
        Finally
            ' Cleans up only what is still set, which happens when an exception interrupted the
            ' reading of conditions.
            If objOleDbAdapterLogFile IsNot Nothing Then objOleDbAdapterLogFile.Dispose()
            If objOleDbConnectionLogFile IsNot Nothing Then objDataBase.CloseConnection(objOleDbConnectionLogFile)
            objDataBase = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Only clears the two references; it calls no Dispose on the objects they pointed to.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        If _instReportGenerator IsNot Nothing Then
            _instReportGenerator = Nothing
        End If
        If processStatusUpdater IsNot Nothing Then
            processStatusUpdater = Nothing
        End If
    End Sub
#End Region

End Class

' Builds the SQL text that lists the distinct values of a saved advanced filter's field for a
' report, and sets the icons on the form's context menu when it opens.
' DisplayAdvancedFilterCondition reads filter metadata and stored conditions from the
' SavedFilters.src database in the application folder, through the DataBase helper. It appends
' them to the WHERE part of the query it is given. For built-in reports, the field names inside
' each condition are renamed first. Any failure is logged and yields an empty string.
Imports System.ComponentModel
Imports Microsoft.Web.Administration
Imports Microsoft.Win32

Imports System.Security.Permissions


Imports Pelvera.ARKIIS.Common
Imports Pelvera.Office.Application.Logging


Partial Public Class ApplicationPools
    Inherits System.Windows.Forms.Form
    Implements IToolBarUpdate, IAppPoolsInfo



    ''' <summary>
    ''' Returns "Select Distinct &lt;field&gt; from &lt;table&gt; &lt;where part&gt;" followed by
    ''' the filter's stored conditions. An empty string means the report has no such filter, the
    ''' filter lacks a field or table, the query has no WHERE part, or an error was caught.
    ''' </summary>
    Private Function DisplayAdvancedFilterCondition(ByVal reportID As String, ByVal reportType As String, ByVal advancedFilterName As String, ByVal currentQuery As String) As String
        Dim db As DataBase = Nothing
        Dim whereCondition1 As String
        Dim whereClause1 As String
        Dim index As Integer
        Dim firstTable As String
        Dim firstField As String
        Dim ConnectionWithQuery As String = ""
        Dim fileName As String
        Dim query As String
        Dim selectQuery As String
        Dim strSavedFilterCondition As String
        Dim Columns As Object
        Dim value As String
        Dim Rows As Object
        Dim dataAdapter As OleDb.OleDbDataAdapter
        Dim connection As OleDb.OleDbConnection = Nothing
        Dim command As OleDb.OleDbCommand = Nothing
        Dim dataSet As DataSet = Nothing
        Dim originalFieldName As String
        Dim changedFieldName As String
        Dim selectedWebTabName As String

        strSavedFilterCondition = ""

        db = New DataBase
        Try
            ' Default result, so each early Exit Function below hands back an empty string.
            DisplayAdvancedFilterCondition = String.Empty

            ' NoFilter returns the form's _currentQuery field rather than the currentQuery
            ' argument, and never touches the database.
            If (advancedFilterName = NoFilter) Then
                DisplayAdvancedFilterCondition = _currentQuery
                Exit Function
            End If

            fileName = Product.GetApplicationStartupPath.TrimEnd("\") & "\" & "SavedFilters.src"

            Dim tempquery As String
            tempquery = currentQuery
            ' Keeps everything from the first "where" onward, so "Select * from T where A=1" gives
            ' "where A=1". If "where" is absent, InStr returns 0, Mid rejects a start of 0, and
            ' the Catch returns an empty string.
            whereClause1 = Mid(tempquery, InStr(tempquery, "where"))

            ' The three count checks must each find rows (any saved filter for the report, then a
            ' field and a table name for this filter); a zero at any step ends with an empty
            ' result.
            query = "Select count ([Filter Name]) from tblSavedFilterColumnsList where [Report ID] = " & db.Quotes(reportID) & " AND [Report Type] = " & reportType

            If db.NumberOfRecords(query, "SavedFilters.src") = 0 Then
                Exit Function
            End If

            query = "Select count ([Field]) from tblSavedFilterColumnsList where [Report ID] = " & db.Quotes(reportID) & " AND [Report Type] = " & reportType & " AND [Filter Name] = " & db.Quotes(advancedFilterName)
            If db.NumberOfRecords(query, "SavedFilters.src") = 0 Then
                Exit Function
            End If

            query = "Select count ([Table Name]) from tblSavedFilterColumnsList where [Report ID] = " & db.Quotes(reportID) & " AND [Report Type] = " & reportType & " AND [Filter Name] = " & db.Quotes(advancedFilterName)
            If db.NumberOfRecords(query, "SavedFilters.src") = 0 Then
                Exit Function
            End If

            query = "Select [Field] from tblSavedFilterColumnsList where [Filter Name] = " & db.Quotes(advancedFilterName) & " AND [Report ID] = " & db.Quotes(reportID) & " AND [Report Type] = " & reportType
            firstField = db.GetFieldNameAndTableNameforAdvancedFiltersorAnyExpression(query, "SavedFilters.src")

            query = "Select [Table Name] from tblSavedFilterColumnsList where [Filter Name] = " & db.Quotes(advancedFilterName) & " AND [Report ID] = " & db.Quotes(reportID) & " AND [Report Type] = " & reportType
            firstTable = db.GetFieldNameAndTableNameforAdvancedFiltersorAnyExpression(query, "SavedFilters.src")

            If whereClause1 = String.Empty Then
                Exit Function
            End If

            ' This base query is also the final result when the conditions exist but the
            ' connection cannot be opened.
            selectQuery = "Select Distinct " & firstField & " from " & firstTable & " " & whereClause1
            query = "Select count ([Condition]) from tblSavedFilterConditions where [Report ID] = " & db.Quotes(reportID) & " AND [Report Type] = " & reportType & " AND [Filter Name] = " & db.Quotes(advancedFilterName)

            If db.NumberOfRecords(query, "SavedFilters.src") = 0 Then
                selectQuery = "Select Distinct " & firstField & " from " & firstTable & " " & whereClause1
            Else
                fileName = Product.GetApplicationStartupPath.TrimEnd("\") & "\" & "SavedFilters.src"
                ' ORDER BY [Sno] keeps the conditions in their stored order, which matters because
                ' each one is appended as-is and a leading AND/OR joins it to the text before it.
                query = "Select [Condition]" & " from tblSavedFilterConditions where [Filter Name]= " & db.Quotes(advancedFilterName) & _
                         " AND [Report ID]= " & db.Quotes(reportID) & _
                         " AND [Report Type] = " & reportType & " ORDER BY [Sno]"
                If db.OpenConnection(connection, fileName) Then
                    dataAdapter = New OleDb.OleDbDataAdapter(query, connection)
                    dataSet = New DataSet

                    dataAdapter.Fill(dataSet, "AdvancedFilter")

                    ' Only the first column of each row is read, since Exit For leaves the inner
                    ' loop after one pass.
                    For Each Rows In dataSet.Tables(0).Rows
                        For Each Columns In dataSet.Tables(0).Columns
                            value = Rows(Columns).ToString
                            whereCondition1 = db.ParseFilterQuery(Trim(value))
                            ' The test is on the raw condition. A condition that begins with
                            ' neither "AND " nor "OR " gets " AND ( " in front, and that bracket is
                            ' closed by the ")" added when the final query is built.
                            index = InStr(Trim(value), "AND ")
                            If index <> 1 Then
                                index = InStr(Trim(value), "OR ")
                                If index <> 1 Then
                                    whereCondition1 = " AND ( " & whereCondition1
                                End If
                            End If
                            ' For built-in reports, the first bracketed name in the condition is
                            ' swapped for the name that matches the report's selected tab.
                            If reportType = BuiltinReportType Then
                                selectedWebTabName = db.GetSelectedTabName(reportID)
                                whereCondition1 = Trim(whereCondition1)
                                Dim k As Integer
                                k = InStr(whereCondition1, "[")
                                index = InStr(whereCondition1, "]")
                                ' Length of the bracketed name including both brackets. For
                                ' example, "[Pool] = 'A'" gives k = 1 and "]" at 6, so 6 - 0 = 6
                                ' and Mid returns "[Pool]".
                                index = (index - (k - 1))
                                changedFieldName = Mid(whereCondition1, k, index)

                                originalFieldName = changedFieldName
                                changedFieldName = db.ChangeFilterFieldName(selectedWebTabName, changedFieldName, "")
                                ' Replace changes every occurrence of the original name in the
                                ' condition, not only the first one.
                                whereCondition1 = Replace(whereCondition1, originalFieldName, changedFieldName)

                                ' Built-in conditions are separated by a trailing space, while the
                                ' others are joined with no separator and rely on their own
                                ' spacing.
                                strSavedFilterCondition = strSavedFilterCondition + whereCondition1 + " "
                            Else
                                strSavedFilterCondition = strSavedFilterCondition + whereCondition1
                            End If
                            Exit For
                        Next


                    Next

                    ' A single ")" is appended after all the conditions have been added.
                    selectQuery = "Select Distinct " & firstField & " from " & firstTable & " " & whereClause1 & " " & strSavedFilterCondition & ")"
                End If


            End If

            If Not selectQuery = String.Empty Then
                DisplayAdvancedFilterCondition = selectQuery
            End If

            Exit Function
        Catch exception As Exception
            ' The error is logged under "Common" with this method's name, and the caller receives
            ' an empty string.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodBase.GetCurrentMethod.Name, exception.Message)
            DisplayAdvancedFilterCondition = String.Empty
        Finally
            ' Finally also runs on every Exit Function inside the Try, so an opened connection is
            ' closed on each path.
            If connection IsNot Nothing Then db.CloseConnection(connection)
            db = Nothing

        End Try
    End Function

    '' Context menu opening for Refresh,
    Private Sub AppContextMenu_Opening(ByVal sender As Object, ByVal e As CancelEventArgs) Handles AppContextMenu.Opening
        ' Reassigns the Refresh, Export and Print Preview icons from ImageList1 positions 3, 4 and
        ' 5 each time the menu opens. If the list is too short, the exception is logged and, since
        ' Cancel is not set, the menu still opens.
        Try
            appMenuRefresh.Image = ImageList1.Images(3)
            menuExport.Image = ImageList1.Images(4)
            menuPrintPreview.Image = ImageList1.Images(5)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub
End Class

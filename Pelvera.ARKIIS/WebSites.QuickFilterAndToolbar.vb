Imports System.Data.OleDb
Imports Pelvera.ARKIIS.Common
Imports System.Windows.Forms
Imports Pelvera.Office.Application.Logging
Imports Microsoft.VisualBasic.Compatibility

Partial Public Class WebSites
    Inherits Form
    Implements IToolBarUpdate, IWebSitesInfo, IFavoriteGroupsInfo

    Private Sub cmdGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGo.Click
        Dim frm As Object
        Dim IsFilterType As Boolean
        Dim FType, FilterCondition As String
        Dim objSavedFilter As New SavedFilter
        Dim objDB As New DataBase
        FilterCondition = String.Empty
        Try
            ' frm is typed Object, so CurrentQuery, CurrentDBName, ReportID and ResultQuery are
            ' looked up at run time on whichever MDI child is active. A child without those
            ' members throws, and the Catch below logs the error.
            frm = MainForm.ActiveMdiChild

            ' The double negative means the handler exits when the selected field's item data is
            ' -1, so an item with no field data never builds a filter.
            If Not VB6.GetItemData(cmbSelectedField, cmbSelectedField.SelectedIndex) <> -1 Then Exit Sub

            If cmbSelectedOperators.Text = "---Select Operator---" Then Exit Sub

            ' The item data of the chosen field picks how the value is treated. Values 200 to 203
            ' take the text path, values 11, 7, 3, 4 and 5 take the numeric path, and any other
            ' value exits without filtering.
            FType = CType(VB6.GetItemData(cmbSelectedField, cmbSelectedField.SelectedIndex), String)
            Select Case FType
                Case 200, 201, 202, 203
                    ' On the text path the stored condition gets the value through AdvancedQuotes,
                    ' while QuickFilterQuery, which is used for the grid, is built by SavedFilter
                    ' from the raw text.
                    QuickFilterQuery = objSavedFilter.PrepareFilterCondition(cmbSelectedField.Text, cmbSelectedOperators.Text, txtEnteredValue.Text)
                    FilterCondition = objDB.MakeQuickFilterCondition(cmbSelectedField.Text, cmbSelectedOperators.Text, objDB.AdvancedQuotes(txtEnteredValue.Text))


                Case 11, 7, 3, 4, 5
                    IsFilterType = True
                    If Not IsNothing(Trim(cmbSelectedField.Text)) Then
                        ' The numeric path accepts the value only if IsNumeric passes on the
                        ' trimmed text. For example, "80" continues and "eighty" shows the message
                        ' and stops.
                        IsFilterType = IsNumeric(Trim(txtEnteredValue.Text))
                        If IsFilterType = False Then
                            MsgBox("Specify a valid value.", MsgBoxStyle.Exclamation, "ARKIIS")
                            Exit Sub
                        End If
                    Else
                        IsFilterType = False
                        MsgBox("Specify a valid value.", MsgBoxStyle.Exclamation, "ARKIIS")
                    End If
                    QuickFilterQuery = objSavedFilter.PrepareFilterConditionforNumeric(cmbSelectedField.Text, cmbSelectedOperators.Text, txtEnteredValue.Text)
                    ' Numbers are passed into the stored condition without quoting, unlike the
                    ' text path above.
                    FilterCondition = objDB.MakeQuickFilterCondition(cmbSelectedField.Text, cmbSelectedOperators.Text, txtEnteredValue.Text)
                Case Else
                    Exit Sub
            End Select
            ResultQuery = ""
            ' If the active child's query already has a where clause, the quick condition is ANDed
            ' onto it. Otherwise a where is added. For example, "Select * from T" becomes "Select
            ' * from T where (cond)".
            If frm.CurrentQuery.ToString.Contains("where") Then
                ResultQuery = frm.CurrentQuery & " AND (" & QuickFilterQuery & ")"
            Else
                ResultQuery = frm.CurrentQuery & " where (" & QuickFilterQuery & ")"
            End If
            ' Both buttons stay disabled while ReadRecord fills the grid. The Catch re-enables
            ' them, so a failed read does not leave them off.
            cmdGo.Enabled = False
            cmdClear.Enabled = False
            objDB.ReadRecord(ResultQuery, DataGrid, frm.CurrentDBName, False, False)
            cmdGo.Enabled = True
            cmdClear.Enabled = True
            isAppliedFilter = True
            ' Resetting the advanced combo to "---No Filter---" is what lets cmdClear_Click act
            ' later, since it exits when any advanced filter is shown.
            cboAdvancedFilters.Text = "---No Filter---"
            ' For field "Port", operator "=" and value 80, the status reads: Filter: Port = '80'
            ' (Quick Filter).
            mnuFilterStatus.Text = "Filter: " & cmbSelectedField.Text & " " & cmbSelectedOperators.Text & " '" & txtEnteredValue.Text & "' (Quick Filter)"
            ' UpdateFilter deletes this report's type "0" row first, and the insert below then
            ' writes type "0" again. This order keeps at most the newest quick filter stored for
            ' the report.
            UpdateFilter()
            If FilterCondition <> String.Empty Then
                ' Update the Filter Condition and Filter Name into the dataBase(IISGlobakDataBase.mdb).
                objDB.InsertFilterCondition(frm.ReportID, "0", True, False, FilterCondition, String.Empty)
            End If
            ' The combined query is handed back to the active child so that later steps see the
            ' filtered query.
            frm.ResultQuery = ResultQuery
        Catch ex As System.Exception
            cmdGo.Enabled = True
            cmdClear.Enabled = True
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Web Sites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            objDB = Nothing
            objSavedFilter = Nothing
        End Try
    End Sub
    Private Sub RefreshIcon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshIcon.Click
        Try
            ' Directory level is checked before application level, and website refresh is the
            ' fallback. If both flags are set, only the directory refresh runs.
            If _DirectoryLevel = True Then
                virtualDirectoryRefresh()
            ElseIf _IsApplicationLevel = True Then
                ApplicationRefresh()
            Else
                websiteRefresh()
            End If
            ' The filter flag is cleared only after the refresh returns. If the refresh throws,
            ' the flag keeps its earlier value.
            isAppliedFilter = False
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Web Sites", System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Description)
        End Try
    End Sub

    Private Sub ExportIcon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportIcon.Click
        ' The Boolean passed to ExportReport is the only difference between the export and print
        ' handlers.
        MainForm.ExportReport(False)
    End Sub
    Private Sub Printeroptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Printeroptions.Click
        MainForm.ExportReport(True)
    End Sub
    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        Dim objDb As New DataBase
        Dim frm As Object
        Try
            frm = MainForm.ActiveMdiChild

            ' Clearing does nothing while an advanced filter is selected, so only a quick filter
            ' is undone here.
            If cboAdvancedFilters.Text <> "---No Filter---" Then Exit Sub

            ' The grid is reloaded from the child's unfiltered CurrentQuery, which drops the quick
            ' condition without rebuilding any SQL.
            objDb.ReadRecord(frm.CurrentQuery, DataGrid, frm.CurrentDBName, False, False)
            frm.ResultQuery = CurrentQuery
            ' The field combo goes back to its first item, which Load fills with the "---Select
            ' Field---" entry.
            cmbSelectedField.Text = cmbSelectedField.Items(0).ToString
            txtEnteredValue.Text = ""
            isAppliedFilter = False
            mnuFilterStatus.Text = "Filter: Not Applied"
            ' This removes the stored quick filter row, so reopening the report does not reapply
            ' the cleared filter.
            UpdateFilter()
            objDb = Nothing
            frm = Nothing
            Me.Show()
        Catch ex As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Web Sites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            objDb = Nothing
            frm = Nothing
            ' The status label is reset even on failure, so it can read "Not Applied" while the
            ' grid still shows filtered rows.
            mnuFilterStatus.Text = "Filter: Not Applied"
        End Try
    End Sub
    Private Sub cmbSelectedOperators_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSelectedOperators.DropDown
        Dim Item As String
        Item = cmbSelectedOperators.Text
        cmbSelectedOperators.Text = Item
    End Sub
    Private Function UpdateFilter() As Boolean
        Dim frm As Object
        Dim ObjDb As New DataBase
        Dim Query As String
        Try
            frm = MainForm.ActiveMdiChild
            ' Only rows with report type "0" are deleted, which is the type cmdGo_Click stores
            ' quick filters under. Rows of other types for the same report are left in place.
            Query = "Delete * from tblQuickAndAdvancedFilter where [Report ID]= " & ObjDb.Quotes(frm.ReportID) & " and [Report Type] = " & ObjDb.Quotes("0")
            ObjDb.DeleteRecord(Query, "IISGlobalDatabase.mdb", "")
            Return True
        Catch ex As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Web Sites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            ' Callers get False on any failure. cmdGo_Click ignores the result and goes on to
            ' insert the new condition.
            Return False
        Finally
            frm = Nothing
            ObjDb = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Getting the filter conditions for QuickFilter and Advanced Filters
    ''' </summary>
    Public Function GetFilterConditionforQuickFilterORAdvancedfilter(ByVal reportID As String, ByVal reportType As String, ByVal currentQuery As String,
                                                                     ByRef finalQuery As String) As Boolean
        Dim fullStringPosition As Integer
        Dim objDB As New DataBase
        Dim isQuickFilterApplied As Boolean = False
        Dim filterCondition As String = String.Empty
        Dim selectedTempTable As String = String.Empty
        Dim filterName As String = String.Empty
        Dim isAdvancedFilterApplied As Boolean = False
        Dim restCondition As String = String.Empty
        Dim quickTempFieldName As String = String.Empty
        Dim conditionQuery As String = String.Empty
        Dim tableName As String = String.Empty
        Dim quickFilterCondition As String = String.Empty
        Dim fieldPosition As Integer
        Dim fieldLength As Integer
        Dim selectedTab As String
        Dim length As Integer
        Try
            ' When no filter row exists for the report and type, nothing is changed: finalQuery
            ' keeps whatever the caller passed, and the method still returns True.
            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(reportID) & " AND [Report Type] = " & _
                                          objDB.Quotes(reportType), "IISGlobalDatabase.mdb") <> 0 Then
                ' Finding the Filter is applied or not.
                objDB.IsQuickFilterApplied(reportID, reportType, isQuickFilterApplied, filterCondition)
                ' A quick filter takes priority. The advanced filter is looked up only when no
                ' quick filter is recorded.
                If isQuickFilterApplied = True Then
                    If filterCondition <> String.Empty Then
                        quickFilterCondition = Trim(filterCondition)
                        ' Any prefix before the first "[" is cut off as the table part and added
                        ' back at the end. For example, "T.[Name] = 'x'" gives tableName "T." and
                        ' leaves "[Name] = 'x'".
                        fullStringPosition = InStr(quickFilterCondition, "[")
                        fieldPosition = InStr(quickFilterCondition, "]")
                        If fullStringPosition <> 1 Then
                            ' If the condition has no "[", InStr returns 0 and Substring gets a
                            ' length of -1. That throws, and the method returns False.
                            tableName = quickFilterCondition.Substring(0, fullStringPosition - 1)
                            quickFilterCondition = quickFilterCondition.Remove(0, tableName.Length)
                        End If
                    End If
                    restCondition = objDB.ParseFilterQuery(Trim(quickFilterCondition))

                    ' Added to rectify the issue Lookup Category tab is reset to "--No Filter--" when change the the data type of one of the column And open the report Customer in Lookup.
                    If reportType = "5" Then
                        ' For report type 5 the first bracketed field name is mapped through the
                        ' selected tab. For example, in "[Name] = 'x'" the "[" is at 1 and the "]"
                        ' at 6, so the length is 6 - 0 = 6 and Mid gives "[Name]". That name is
                        ' replaced throughout the condition.
                        selectedTab = objDB.GetSelectedTabName(reportID)
                        'Changing the FieldName and TabName. 
                        restCondition = Trim(restCondition)
                        length = InStr(restCondition, "[")
                        fieldLength = InStr(restCondition, "]")
                        fieldLength = fieldLength - (length - 1)
                        quickTempFieldName = Mid(restCondition, length, fieldLength)
                        selectedTempTable = quickTempFieldName
                        quickTempFieldName = objDB.ChangeFilterFieldName(selectedTab, quickTempFieldName, "")
                        restCondition = Replace(restCondition, selectedTempTable, quickTempFieldName)
                        conditionQuery = conditionQuery & restCondition & " "
                    Else
                        conditionQuery = conditionQuery & restCondition
                    End If
                    ' The table prefix cut off above is put back in front of the rebuilt
                    ' condition.
                    If fullStringPosition <> 1 Then
                        conditionQuery = tableName & conditionQuery
                    End If
                    ' The where test here matches cmdGo_Click, so a restored quick filter is
                    ' attached to the query the same way it was first applied.
                    If currentQuery.Contains("where") Then
                        finalQuery = currentQuery & " AND (" & conditionQuery & ")"
                    Else
                        finalQuery = currentQuery & " where (" & conditionQuery & ")"
                    End If
                Else
                    objDB.IsAdvancedFilterApplied(reportID, reportType, isAdvancedFilterApplied, filterName)
                    If isAdvancedFilterApplied = True Then
                        ' An advanced filter replaces finalQuery with a whole Select Distinct
                        ' query rather than appending to the caller's query.
                        finalQuery = DisplayAdvancedFilterCondition(reportID, reportType, filterName, currentQuery)
                    End If
                End If
            End If
            Return True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            Return False
        Finally
            objDB = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Getting the QuickFilter conditions
    ''' </summary>
    Private Function DisplayQuickFilterCondition(ByVal filtercondition As String) As String
        Dim objDB As New DataBase
        Dim FilterQuery As String = String.Empty
        Dim Query As String
        Dim firstfield As String = String.Empty
        Dim secondfield As String = String.Empty
        Dim thirdfield As String = String.Empty
        Try
            ' The condition is split into field, operator and value. If the split fails, an empty
            ' string is returned.
            If objDB.SeperatedFilterCondtions(filtercondition, firstfield, secondfield,
                                          thirdfield) Then
                ' The field is tested with its brackets removed, and the result chooses numeric or
                ' text preparation, matching the two paths in cmdGo_Click.
                Dim Tempfield As String = Replace(firstfield, "[", "")
                Tempfield = Replace(Tempfield, "]", "")
                If objDB.IsNumeric(Tempfield) Then
                    FilterQuery = objDB.PrepareFilterConditionforNumeric(Trim(firstfield), Trim(secondfield), thirdfield)
                Else
                    FilterQuery = objDB.PrepareFilterCondition(Trim(firstfield), Trim(secondfield), thirdfield)
                End If
            End If
            Query = FilterQuery
            Return Query
        Catch ex As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            Return String.Empty
        Finally
            objDB = Nothing
        End Try

    End Function
    ''' <summary>
    ''' Getting the Filter conditions for AdvancedFilter
    ''' </summary>
    Private Function DisplayAdvancedFilterCondition(ByVal reportID As String, ByVal reportType As String, ByVal advancedFilterName As String, ByVal currentQuery As String) As String
        Dim connection As OleDbConnection = Nothing
        Dim DsFilter As DataSet = Nothing
        Dim Str As String = String.Empty
        Dim Query As String
        Dim DistinctQuery As String
        Dim SavedFilterCondition As String
        Dim objDb As DataBase = New DataBase
        Dim FilterColumn As String
        Dim FilterText As String
        Dim TableName As String
        Dim FinalQuery As String
        Dim dbPath As String
        Dim FieldName As String
        Dim DaFilter As OleDbDataAdapter = Nothing
        Dim Field As Object
        Dim Row As Object
        Dim FieldCount As Integer
        Dim FieldLength As Integer
        Dim length As Integer
        Dim SelectedTableName As String
        Dim tempFieldName As String
        Dim tempTable As String
        Try
            FinalQuery = String.Empty
            ' The "---No Filter---" entry returns this form's stored _currentQuery and ignores the
            ' currentQuery argument.
            If advancedFilterName = "---No Filter---" Then
                FinalQuery = Me._currentQuery
            Else
                dbPath = Product.GetApplicationStartupPath.TrimEnd("\") & "\SavedFilters.src"
                SavedFilterCondition = currentQuery
                ' The search is case-insensitive, and everything from the first "where" to the end
                ' is kept. So "Select * from T Where x=1" gives "Where x=1".
                If InStr(1, SavedFilterCondition, "where", CompareMethod.Text) > 0 Then
                    SavedFilterCondition = Mid(SavedFilterCondition, InStr(1, SavedFilterCondition, "where", CompareMethod.Text))
                Else
                    ' A query with no where gets "where 1=1", so saved conditions can still be
                    ' joined on with AND or OR.
                    SavedFilterCondition = "where 1=1"
                End If
                Query = "Select count ([Filter Name]) from tblSavedFilterColumnsList where [Report ID] = " & objDb.Quotes(reportID) & " AND [Report Type] = " & (reportType)
                ' Each of these three checks returns an empty FinalQuery when the saved filter has
                ' no rows, no field or no table.
                If objDb.NumberOfRecords(Query, "SavedFilters.src") = 0 Then Return FinalQuery
                Query = "Select count ([Field]) from tblSavedFilterColumnsList where [Report ID] = " & objDb.Quotes(reportID) & " AND [Report Type] = " & (reportType) & " AND [Filter Name] = " & objDb.Quotes(advancedFilterName)
                If objDb.NumberOfRecords(Query, "SavedFilters.src") = 0 Then Return FinalQuery
                Query = "Select count ([Table Name]) from tblSavedFilterColumnsList where [Report ID] = " & objDb.Quotes(reportID) & " AND [Report Type] = " & (reportType) & " AND [Filter Name] = " & objDb.Quotes(advancedFilterName)
                If objDb.NumberOfRecords(Query, "SavedFilters.src") = 0 Then Return FinalQuery


                Query = "Select [Field] from tblSavedFilterColumnsList where [Filter Name] = " & objDb.Quotes(advancedFilterName) & " AND [Report ID] = " & objDb.Quotes(reportID) & " AND [Report Type] = " & reportType
                FieldName = objDb.GetFieldNameAndTableNameforAdvancedFiltersorAnyExpression(Query, "SavedFilters.src")
                Query = "Select [Table Name] from tblSavedFilterColumnsList where [Filter Name] = " & objDb.Quotes(advancedFilterName) & " AND [Report ID] = " & objDb.Quotes(reportID) & " AND [Report Type] = " & reportType
                TableName = objDb.GetFieldNameAndTableNameforAdvancedFiltersorAnyExpression(Query, "SavedFilters.src")
                If SavedFilterCondition = String.Empty Then Return FinalQuery

                ' This is the query used when no saved conditions exist: distinct values of the
                ' saved field from the saved table, limited by the caller's where clause.
                DistinctQuery = "Select Distinct " & FieldName & " from " & TableName & " " & SavedFilterCondition
                Query = "Select count ([Condition]) from tblSavedFilterConditions where [Report ID] = " & objDb.Quotes(reportID) & " AND [Report Type] = " & (reportType) & " AND [Filter Name] = " & objDb.Quotes(advancedFilterName)
                If objDb.NumberOfRecords(Query, "SavedFilters.src") = 0 Then
                    DistinctQuery = "Select Distinct " & FieldName & " from " & TableName & " " & SavedFilterCondition
                Else
                    dbPath = Product.GetApplicationStartupPath.TrimEnd("\") & "\SavedFilters.src"
                    ' Conditions are read in Sno order, so they are joined in the order they were
                    ' saved.
                    Query = "Select [Condition] from tblSavedFilterConditions where [Filter Name]= " & objDb.Quotes(advancedFilterName) & " AND [Report ID]= " & objDb.Quotes(reportID) & _
                            " AND [Report Type] = " & reportType & " ORDER BY [Sno]"
                    If objDb.OpenConnection(connection, dbPath) Then
                        DaFilter = New OleDbDataAdapter(Query, connection)
                        DsFilter = New DataSet
                        DaFilter.Fill(DsFilter, "AdvancedFilter")
                        ' Only the first column of each row is read, because of the Exit For
                        ' below. The query selects just [Condition] anyway.
                        For Each Row In DsFilter.Tables(0).Rows
                            For Each Field In DsFilter.Tables(0).Columns
                                FilterText = Row(Field).ToString
                                FilterColumn = objDb.ParseFilterQuery(Trim(FilterText))
                                ' A condition that does not begin with "AND " or "OR " is opened
                                ' with " AND ( ". The single ")" added after the loop closes that
                                ' group.
                                FieldCount = InStr(Trim(FilterText), "AND ")
                                If FieldCount <> 1 Then
                                    FieldCount = InStr(Trim(FilterText), "OR ")
                                    If FieldCount <> 1 Then
                                        FilterColumn = " AND ( " & FilterColumn
                                    End If
                                End If
                                ' Report type 5 renames the first bracketed field through the
                                ' selected tab, in the same way as in
                                ' GetFilterConditionforQuickFilterORAdvancedfilter.
                                If reportType = "5" Then
                                    SelectedTableName = objDb.GetSelectedTabName(reportID)
                                    FilterColumn = Trim(FilterColumn)
                                    length = InStr(FilterColumn, "[")
                                    FieldLength = InStr(FilterColumn, "]")
                                    FieldLength = FieldLength - (length - 1)
                                    tempFieldName = Mid(FilterColumn, length, FieldLength)
                                    tempTable = tempFieldName
                                    tempFieldName = objDb.ChangeFilterFieldName(SelectedTableName, tempFieldName, "")
                                    FilterColumn = Replace(FilterColumn, tempTable, tempFieldName)
                                    Str = Str & FilterColumn & " "
                                Else
                                    Str = Str & FilterColumn
                                End If
                                Exit For
                            Next
                        Next
                        ' For example, with field F, table T, "where 1=1" and one condition "[A] =
                        ' 1", this gives "Select Distinct F from T where 1=1  AND ( [A] = 1 )".
                        DistinctQuery = "Select Distinct " & FieldName & " from " & TableName & " " & SavedFilterCondition & " " & Str & ")"
                    End If
                End If
                If DistinctQuery <> String.Empty Then
                    FinalQuery = DistinctQuery
                End If
            End If
            Return FinalQuery
        Catch ex As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            Return String.Empty
        Finally
            ' The adapter and connection are released here on every path, including the early
            ' returns above.
            If DaFilter IsNot Nothing Then DaFilter.Dispose()
            If connection IsNot Nothing Then objDb.CloseConnection(connection)
            objDb = Nothing
        End Try
    End Function
    Private Sub toolFavorites_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolFavorites.Click
        Dim _objCreateFrmFavorites As New frmFavorites(False, Me.TopTab, "", False, _webSiteSetting, _dotNetSetting)
        Dim _nodeLabel As String
        Dim _objConnectServer As New ConnectServer
        Try
            ' ShowDialog blocks, so the dialog's isSavedGroup, DialogResult and groupName are
            ' final by the time they are read.
            _objCreateFrmFavorites.ShowDialog()
            _isSavedGroup = _objCreateFrmFavorites.isSavedGroup
            If _isSavedGroup = True Then
                ' The favorites tree is rebuilt before the loop below, so the newly saved group is
                ' among the nodes it searches.
                Me.Invoke(New EnumerateFavoritesGroup(AddressOf EnumerateFavorites))
                ' OK moves the form to favorites level and takes the dialog's group name. Any
                ' other result keeps the _groupName already set.
                If _objCreateFrmFavorites.DialogResult = System.Windows.Forms.DialogResult.OK Then
                    _groupName = _objCreateFrmFavorites.groupName
                    _isWebSiteTreeLevel = False
                    _isFavoriteTreelevel = True
                End If
                If _groupName <> String.Empty Then
                    For Each nodes As TreeNode In tvwFavorites.Nodes
                        ' The node label is the text before the first "(". A node with no "("
                        ' makes Substring throw into the Catch.
                        _nodeLabel = nodes.Text.Trim.Substring _
                                               (0, nodes.Text.Trim.IndexOf("("))
                        If _objCreateFrmFavorites.DialogResult = System.Windows.Forms.DialogResult.OK Then
                            If _groupName.Trim = _nodeLabel.Trim Then
                                _isNodeRightClick = False
                                Dim _objTreeViewEventArgs As New TreeViewEventArgs(nodes, TreeViewAction.ByMouse)
                                ' On OK the AfterSelect handler is called directly, so the group's
                                ' contents load as if it had been clicked. Clearing
                                ' _isNodeRightClick first keeps an earlier right click from
                                ' affecting this selection.
                                tvwFavorites_AfterSelect(sender, _objTreeViewEventArgs)
                                _objTreeViewEventArgs = Nothing
                                Exit For
                            End If
                        Else
                            If _groupName.Trim = _nodeLabel.Trim Then
                                ' Without OK the node is only selected, and _groupName is reset to
                                ' the trimmed label taken from the node's text.
                                tvwFavorites.SelectedNode = nodes
                                _nodeLabel = tvwFavorites.SelectedNode.Text
                                _groupName = _nodeLabel.Trim.Substring _
                                                           (0, _nodeLabel.IndexOf("("))
                                _groupName = _groupName.Trim
                                Exit For
                            End If
                        End If
                    Next
                End If
                ' The flag is cleared so that a later click starts with no saved group.
                _isSavedGroup = False
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            _isSavedGroup = False
            ' The Catch disposes the dialog and sets it to Nothing. The Finally then sees Nothing
            ' and does not dispose it a second time.
            _objCreateFrmFavorites.Dispose()
            _objCreateFrmFavorites = Nothing
        Finally
            If _objCreateFrmFavorites IsNot Nothing Then _objCreateFrmFavorites.Dispose()
            _objCreateFrmFavorites = Nothing
        End Try
    End Sub
End Class

' Applies and edits saved advanced filters on the web sites report grid. The Go handler reads the
' chosen filter's field list, table name and ordered conditions from the SavedFilters.src store.
' It builds a Select Distinct query, loads it into the grid through DataBase.ReadRecord and stores
' it as the active child's ResultQuery. The Edit handler fills an AdvancedFilterInfo from the
' active MDI child and this form's field lists, shows the advanced filter dialog modally, and
' reloads the grid from ResultQuery unless the dialog was cancelled. Both handlers reach the
' report context through MainForm.ActiveMdiChild by late binding, and they write any exception to
' the error log instead of rethrowing it.
Imports Pelvera.ARKIIS.Common
Imports Pelvera.Office.Application.Logging

Partial Public Class WebSites
    Inherits System.Windows.Forms.Form
    Implements IToolBarUpdate
    Implements IWebSitesInfo
    Implements IFavoriteGroupsInfo

#Region "Advanced Filter"

    ''' <summary>
    ''' Runs the saved filter named in cboAdvancedFilters against the current report. If any of the
    ''' three count checks finds no rows, it returns quietly and leaves the grid and status text
    ''' unchanged.
    ''' </summary>
    Private Sub cmdGoAdvancedfilter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGoAdvancedfilter.Click
        Dim temp As Object
        Dim i, strPosition As Integer
        Dim filterName, strFilter As String
        Dim ctr As Integer
        Dim strQuery, value, tableName, strAllGroup, groupText, reportType As String
        Dim column, record As Object
        Dim fieldList As String
        Dim AdOleDbDadapter As OleDb.OleDbDataAdapter
        Dim ds As DataSet
        Dim Cmd As OleDb.OleDbCommand
        Dim cnn As OleDb.OleDbConnection = Nothing
        Cmd = Nothing
        ds = Nothing
        Dim xValue As String
        Dim filterNameAndCondition As String = ""
        strAllGroup = ""
        Dim DB As New DataBase
        Dim SavedFilterFileName As String
        ' temp is typed As Object, so members such as ReportID, CurrentQuery and
        ' advancedFilterWhereClause are resolved at run time on whatever form is the active MDI
        ' child.
        temp = MainForm.ActiveMdiChild

        ' Report type "0" marks this form as the active child and "5" marks another form. It goes
        ' unquoted into every [Report Type] comparison below.
        If Not temp.Name = Me.Name Then
            reportType = "5"
        Else
            reportType = "0"
        End If

        Try
            ' Choosing "---No Filter---" reloads the unfiltered CurrentQuery, resets the simple
            ' filter controls and returns before the saved filter store is read.
            If cboAdvancedFilters.Text = "---No Filter---" Then
                DB.ReadRecord(temp.CurrentQuery, Me.DataGrid, temp.CurrentDBName, False, False)
                temp.ResultQuery = temp.CurrentQuery
                isAppliedFilter = False
                cmbSelectedField.Text = "---Select Field---"
                cmbSelectedOperators.Text = "---Select Operator---"
                txtEnteredValue.Text = ""
                mnuFilterStatus.Text = "Filter: Not Applied"
                UpdateFilter()
                Exit Sub
            End If
            ' Only the direct OleDb connection below uses this full path; the DataBase helper
            ' calls are given the bare file name.
            SavedFilterFileName = Product.GetApplicationStartupPath.TrimEnd("\"c) & "\SavedFilters.src"

            strQuery = "Select count ([Filter Name]) from tblSavedFilterColumnsList where [Report ID] = " & DB.Quotes(temp.ReportID) & " AND [Report Type] = " & reportType
            If DB.NumberOfRecords(strQuery, "SavedFilters.src") = 0 Then
                Exit Sub
            End If

            ' COUNT of a column skips NULLs, so this check and the next one also fail when every
            ' matching row has a NULL Field or Table Name.
            strQuery = "Select count ([Field]) from tblSavedFilterColumnsList where [Report ID] = " & DB.Quotes(temp.ReportID) & " AND [Report Type] = " & reportType & " AND [Filter Name] = " & DB.Quotes(cboAdvancedFilters.Text)
            If DB.NumberOfRecords(strQuery, "SavedFilters.src") = 0 Then
                Exit Sub
            End If

            strQuery = "Select count ([Table Name]) from tblSavedFilterColumnsList where [Report ID] = " & DB.Quotes(temp.ReportID) & " AND [Report Type] = " & reportType & " AND [Filter Name] = " & DB.Quotes(cboAdvancedFilters.Text)
            If DB.NumberOfRecords(strQuery, "SavedFilters.src") = 0 Then
                Exit Sub
            End If

            strQuery = "Select [Field] from tblSavedFilterColumnsList where [Filter Name] = " & DB.Quotes(cboAdvancedFilters.Text) & " AND [Report ID] = " & DB.Quotes(temp.ReportID) & " AND [Report Type] = " & reportType
            ' The returned text is spliced unchanged after "Select Distinct", and the table text
            ' after "from", so both must already be valid SQL fragments.
            fieldList = DB.GetFieldNameAndTableNameforAdvancedFiltersorAnyExpression(strQuery, "SavedFilters.src")

            strQuery = "Select [Table Name] from tblSavedFilterColumnsList where [Filter Name] = " & DB.Quotes(cboAdvancedFilters.Text) & " AND [Report ID] = " & DB.Quotes(temp.ReportID) & " AND [Report Type] = " & reportType
            tableName = DB.GetFieldNameAndTableNameforAdvancedFiltersorAnyExpression(strQuery, "SavedFilters.src")

            ' advancedFilterWhereClause is appended directly after the table name, so it must
            ' carry its own WHERE keyword; no keyword is added here.
            If temp.advancedFilterWhereClause = String.Empty Then
                xValue = "Select Distinct " & fieldList & " from " & tableName
            Else
                xValue = "Select Distinct " & fieldList & " from " & tableName & " " & temp.advancedFilterWhereClause
            End If

            strQuery = "Select count ([Condition]) from tblSavedFilterConditions where [Report ID] = " & DB.Quotes(temp.ReportID) & " AND [Report Type] = " & reportType & " AND [Filter Name] = " & DB.Quotes(cboAdvancedFilters.Text)

            If DB.NumberOfRecords(strQuery, "SavedFilters.src") = 0 Then
                If temp.advancedFilterWhereClause = String.Empty Then
                    xValue = "Select Distinct " & fieldList & " from " & tableName
                Else
                    xValue = "Select Distinct " & fieldList & " from " & tableName & " " & temp.advancedFilterWhereClause
                End If
            Else
                SavedFilterFileName = Product.GetApplicationStartupPath.TrimEnd("\"c) & "\SavedFilters.src"
                ' ORDER BY [Sno] keeps the conditions in their saved order, which matters because
                ' only the leading connector of the joined text is stripped later.
                strQuery = "Select [Condition] from tblSavedFilterConditions where [Filter Name]= " & DB.Quotes(cboAdvancedFilters.Text) & " AND [Report ID]= " & DB.Quotes(temp.ReportID) & " AND [Report Type] = " & reportType & " ORDER BY [Sno]"
                ' If the connection cannot be opened, xValue keeps the unconditioned query built
                ' above.
                If DB.OpenConnection(cnn, SavedFilterFileName) Then
                    AdOleDbDadapter = New OleDb.OleDbDataAdapter(strQuery, cnn)
                    ds = New DataSet()
                    AdOleDbDadapter.Fill(ds, "AdvancedFilter")

                    ' The inner loop exits after its first column, so only the [Condition] value
                    ' of each row is used.
                    For Each record In ds.Tables(0).Rows()
                        For Each column In ds.Tables(0).Columns()
                            strFilter = record(column).ToString
                            filterName = DB.ParseFilterQuery(Trim(strFilter))
                            ' InStr is 1-based and returns 0 when the text is not found. A
                            ' condition not starting with "AND " or "OR " is taken as the first one, and it
                            ' gets " AND ( " so it opens the group that the trailing ")" closes.
                            strPosition = InStr(Trim(strFilter), "AND ")
                            If strPosition <> 1 Then
                                strPosition = InStr(Trim(strFilter), "OR ")
                                If strPosition <> 1 Then
                                    filterName = " AND ( " & filterName
                                End If
                            End If

                            ' For another report type, the first bracketed name is mapped through
                            ' ChangeFilterFieldName. For "AND [Site] = 'x'", "[" is at 5 and "]"
                            ' is at 10, so the length is 10 - 4 = 6 and Mid gives "[Site]".
                            If Not temp.Name = Me.Name Then

                                groupText = DB.GetSelectedTabName(temp.ReportID)
                                ' SelectedTab is set on the child before ChangeFilterFieldName
                                ' reads it back as the tab argument.
                                temp.SelectedTab = groupText

                                filterName = Trim(filterName)
                                ctr = InStr(filterName, "[")
                                i = InStr(filterName, "]")
                                i = i - (ctr - 1)
                                value = Mid$(filterName, ctr, i)
                                groupText = value

                                value = DB.ChangeFilterFieldName(temp.SelectedTab, value, "")
                                ' Replace swaps every occurrence of the bracketed text, not just
                                ' the first.
                                filterName = Replace(filterName, groupText, value)
                                strAllGroup = strAllGroup & filterName & " "

                            Else
                                ' This branch appends with no separating space, unlike the other
                                ' branch.
                                strAllGroup = strAllGroup & filterName
                            End If
                            Exit For
                        Next

                    Next
                    ' The leading connector is dropped and replaced by "where". For "AND ( C1 OR
                    ' C2", Substring(3) leaves " ( C1 OR C2", and the appended ")" closes the
                    ' group that the first condition opened.
                    If temp.advancedFilterWhereClause = String.Empty Then
                        If strAllGroup.Trim.StartsWith("AND") Then
                            strAllGroup = " where " & strAllGroup.Trim.Substring(3)
                        ElseIf strAllGroup.Trim.StartsWith("OR") Then
                            strAllGroup = " where " & strAllGroup.Trim.Substring(2)
                        End If
                        xValue = "Select Distinct " & fieldList & " from " & tableName & " " & strAllGroup & ")"
                    Else
                        ' With an existing where clause, the group keeps its leading AND or OR, so
                        ' it is joined to that clause.
                        xValue = "Select Distinct " & fieldList & " from " & tableName & " " & temp.advancedFilterWhereClause & " " & strAllGroup & ")"
                    End If
                End If
            End If

            ' The filter definitions come from SavedFilters.src, but the filtered rows are read
            ' from the report's own CurrentDBName.
            DB.ReadRecord(xValue, DataGrid, temp.CurrentDBName, False, False)

            If Not cboAdvancedFilters.Text = String.Empty Then
                If Not cboAdvancedFilters.Text = "---No Filter---" Then
                    UpdateFilter()
                    ' Passes the report ID and the applied filter name to InsertFilterCondition
                    ' after UpdateFilter has run.
                    DB.InsertFilterCondition(temp.ReportID, "0", False, True, String.Empty, cboAdvancedFilters.Text)
                End If
            End If
            ' Storing the final query lets later uses of the child's ResultQuery see the filtered
            ' rows.
            temp.ResultQuery = xValue
            isAppliedFilter = True

            cmbSelectedField.Text = "---Select Field---"
            cmbSelectedOperators.Text = "---Select Operator---"
            txtEnteredValue.Text = ""

            mnuFilterStatus.Text = "Filter: " & cboAdvancedFilters.Text & " (Advanced Filter)"

        Catch ex As Exception
            ' Exceptions from the late-bound calls and from OleDb end here, so the grid and status
            ' text keep whatever state they had reached.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Web Sites", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            ' cnn stays Nothing unless OpenConnection assigned it, so this closes only a
            ' connection that was actually opened.
            If cnn IsNot Nothing Then DB.CloseConnection(cnn)
        End Try
    End Sub

    ''' <summary>
    ''' Opens frmAdvancedFilter to edit the selected saved filter, then applies the result to the
    ''' grid unless the dialog was cancelled.
    ''' </summary>
    Private Sub cmdEditFilter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdEditFilter.Click
        Dim temp As Object
        Dim ctr As Integer
        Dim myFilter As AdvancedFilterInfo
        Dim reportDBPath As String = ""
        Dim stroldFilterName As String = String.Empty
        Dim DBExists As Boolean
        Dim NextReportid As String = ""
        Dim DB As New DataBase
        Dim IsAdvFilterName As Boolean
        Dim x

        Try

            ' resetAdvancedFilter runs before the name check, so it also runs when the handler
            ' returns early.
            resetAdvancedFilter()
            temp = MainForm.ActiveMdiChild
            ' The name is saved on the child so the cancel path can restore it if the dialog's
            ' name box is left empty.
            temp.CurrentFilterName = cboAdvancedFilters.Text

            If Len(cboAdvancedFilters.Text) = 0 Or cboAdvancedFilters.Text = "---No Filter---" Then
                Exit Sub
            Else

                stroldFilterName = cboAdvancedFilters.Text
                CurrentDBName = temp.CurrentDBName
                If Len(Trim(CurrentDBName)) <> 0 Then
                    ' Dir with these attributes also finds read-only, hidden and system files. If
                    ' the file is missing, nothing happens and no message is shown.
                    If Len(Dir(CurrentDBName, FileAttribute.ReadOnly Or FileAttribute.Hidden Or FileAttribute.System)) <> 0 Then
                        DBExists = True
                    End If
                End If

                If (DBExists = True) Then
                    myFilter = New AdvancedFilterInfo()

                    NextReportid = temp.ReportID
                    myFilter.ReportID = NextReportid
                    myFilter.ReportType = mVariables.ReportTypeEnum.ReportTypeWebSiteStandardReport
                    frmAdvancedFilter.CurrentPath = Product.GetApplicationStartupPath()
                    myFilter.ReportDatabaseName = temp.CurrentDBName
                    ' reportDBPath first carries the default query and is then reused to build the
                    ' field list.
                    reportDBPath = temp.CurrentQuery
                    myFilter.DefaultSQLQuery = reportDBPath
                    myFilter.EditFilter = True
                    myFilter.SQLWhereClause = temp.advancedFilterWhereClause
                    sqlWhereClause = temp.advancedFilterWhereClause

                    reportDBPath = ""
                    ' For AllFieldName {"Site","URL"} the loop builds "Site,URL," and the trim
                    ' below gives "Site,URL". An empty array makes Substring(0, -1) throw, and
                    ' that exception is logged by the Catch.
                    For ctr = 0 To UBound(AllFieldName)

                        reportDBPath = reportDBPath & AllFieldName(ctr) & ","
                    Next
                    reportDBPath = reportDBPath.Substring(0, reportDBPath.LastIndexOf(","))
                    myFilter.CommaSeparatedFieldsList = reportDBPath
                    myFilter.ReportTableName = TableNameforSelectedField
                    x = AllFieldName
                    myFilter.FieldsList() = x
                    myFilter.Mode = SavedFilter.SavedFilterModeEnum.SavedFilterModeNew
                    myFilter.FilterType = SavedFilter.FilterTypeEnum.FilterTypeUserDefinedObjectReportFilter
                    frmAdvancedFilter.gAdvFilterInfo = myFilter
                    frmAdvancedFilter.txtFilterName.Text = stroldFilterName
                    frmAdvancedFilter.EditFilterName = stroldFilterName
                    ' Both calls run before ShowDialog, so whatever they set on frmAdvancedFilter
                    ' is in place when the modal dialog opens.
                    EditAdvancedFilter()
                    frmAdvancedFilter.EditAll()

                    frmAdvancedFilter.ShowDialog()

                    ' The Edit and Delete buttons are enabled again from the saved filter lookup
                    ' after the dialog closes, whether or not it was cancelled.
                    IsAdvFilterName = DB.GetAdvancedFilterName(temp, cboAdvancedFilters)
                    If IsAdvFilterName = True Then
                        cmdEditFilter.Enabled = True
                        cmdDeleteFilter.Enabled = True
                        IsAdvFilterName = False
                    Else
                        cmdEditFilter.Enabled = False
                        cmdDeleteFilter.Enabled = False
                    End If
                    If Not frmAdvancedFilter.IsCancelled Then
                        ' ResultQuery here is this form's own member, not the child's. When it is
                        ' empty the grid is left as it was.
                        If ResultQuery = String.Empty Then
                        Else
                            DB.ReadRecord(ResultQuery, DataGrid, temp.CurrentDBName, False, False)
                            cboAdvancedFilters.Text = frmAdvancedFilter.txtFilterName.Text
                            mnuFilterStatus.Text = "Filter: " & cboAdvancedFilters.Text & " (Advanced Filter)"
                            isAppliedFilter = True
                            cmbSelectedField.Text = "---Select Field---"
                            cmbSelectedOperators.Text = "---Select Operator---"
                            txtEnteredValue.Text = ""
                            If Not cboAdvancedFilters.Text = String.Empty Then
                                If Not cboAdvancedFilters.Text = "---No Filter---" Then
                                    UpdateFilter()
                                    DB.InsertFilterCondition(temp.ReportID, "0", False, True, String.Empty, cboAdvancedFilters.Text)
                                End If
                            End If

                        End If
                        ' Resetting IsCancelled to True means a later showing counts as cancelled
                        ' unless the dialog clears the flag again.
                        frmAdvancedFilter.IsCancelled = True
                    Else
                        ' An empty name box falls back to the name stored on the child before the
                        ' dialog opened.
                        If Len(frmAdvancedFilter.txtFilterName.Text) = 0 Then
                            frmAdvancedFilter.txtFilterName.Text = temp.CurrentFilterName
                        End If

                        ' On cancel the name is selected again. The grid is not reloaded.
                        cboAdvancedFilters.Text = frmAdvancedFilter.txtFilterName.Text
                        Exit Sub
                    End If
                End If
            End If

        Catch ex As Exception
            ' Failures are logged under the method's name and nothing is rethrown.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Web Sites", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try

    End Sub

#End Region

End Class

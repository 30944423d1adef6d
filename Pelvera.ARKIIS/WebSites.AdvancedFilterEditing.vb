' Manages the saved advanced filters for the report shown in the active MDI child window: editing,
' deleting, and restoring filter state when the form is first shown. Each method reads the active
' child late-bound through MainForm.ActiveMdiChild and uses a DataBase helper to query
' tblSavedFilters, tblSavedFilterConditions and tblSavedFilterColumnsList. Rows in those tables
' are keyed by filter name, report ID and report type, where the type is "5" when the active child
' is some other form and "0" when it is this one. cmdDeleteFilter_Click relies on
' DeleteAdvancedFilterName and then reloads the filter combo. Any exception is written to the
' error log under "Web Sites" and the method name, and is not rethrown.
Imports Pelvera.ARKIIS.Common
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.Logging
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Reflection
Imports Pelvera.ARKIIS.UIManagement

Partial Public Class WebSites
    Inherits System.Windows.Forms.Form
    Implements Pelvera.ARKIIS.Common.IToolBarUpdate
    Implements Pelvera.ARKIIS.Common.IWebSitesInfo
    Implements Pelvera.ARKIIS.Common.IFavoriteGroupsInfo

    ''' <summary>
    ''' Fills the advanced filter dialog for the filter named in cboAdvancedFilters. Its conditions
    ''' go to frmAdvancedFilter.lstConditions, and its saved columns go to cboSelectedFields and to
    ''' the active child's StoredFieldNameForEdit. Nothing is loaded when the filter has no row in
    ''' tblSavedFilters.
    ''' </summary>
    Public Sub EditAdvancedFilter()
        Dim newTest As Object
        Dim AllconditionOperator As String = String.Empty
        Dim Length As Integer
        Dim TempStr As String
        Dim query As String
        Dim objEditFilter As Pelvera.ARKIIS.Common.DataBase
        Dim FilterType As String
        Dim FieldSplitup() As String = Nothing
        Dim IndexNo As Integer
        Dim n As Integer
        Dim GetField As Object = Nothing
        Dim StoreField As String = String.Empty
        objEditFilter = New Pelvera.ARKIIS.Common.DataBase
        Try
            ' The type code decides which set of saved rows is read, so editing from another
            ' report's window never picks up this form's filters.
            newTest = MainForm.ActiveMdiChild
            If Not (newTest.Name = Me.Name) Then
                FilterType = "5"
            Else
                FilterType = "0"
            End If
            ' The count is checked first so the conditions and columns are only loaded for a
            ' filter that is really saved for this report and type.
            query = "Select count([Filter Name]) from tblSavedFilters where [Filter Name] = " & objEditFilter.Quotes(cboAdvancedFilters.Text) & " AND [Report ID] = " & objEditFilter.Quotes(newTest.ReportID) & " AND [Report Type] = " & FilterType
            If objEditFilter.NumberOfRecords(query, "SavedFilters.src") <> 0 Then
                query = "Select [Condition] from tblSavedFilterConditions where [Filter Name] = " & objEditFilter.Quotes(cboAdvancedFilters.Text) & " AND [Report ID] = " & objEditFilter.Quotes(newTest.ReportID) & " AND [Report Type] = " & FilterType
                Call objEditFilter.LoadFilterConditions(query, frmAdvancedFilter.lstConditions, "SavedFilters.src")
                'Finally, Import the FieldName with table name from tblSavedFilterColumnsList table and provide the result query
                query = "Select count([Field]) from tblSavedFilterColumnsList where [Filter Name] = " & objEditFilter.Quotes(cboAdvancedFilters.Text) & " AND [Report ID] = " & objEditFilter.Quotes(newTest.ReportID) & " AND [Report Type] = " & FilterType
                ' A filter may have conditions but no saved column list, in which case the field
                ' names on the child are left untouched.
                If objEditFilter.NumberOfRecords(query, "SavedFilters.src") <> 0 Then
                    query = "Select [Field] from tblSavedFilterColumnsList where [Filter Name] = " & objEditFilter.Quotes(cboAdvancedFilters.Text) & " AND [Report ID] = " & objEditFilter.Quotes(newTest.ReportID) & " AND [Report Type] = " & FilterType
                    ' The helper returns the saved fields as a single comma-separated string,
                    ' which is split into one entry per field below.
                    AllconditionOperator = objEditFilter.GetFieldNameAndTableNameforAdvancedFiltersorAnyExpression(query, "SavedFilters.src")
                    FieldSplitup = Split(AllconditionOperator, ",")
                    ReDim FieldSplitup(UBound(FieldSplitup))
                    ' GetField is sized to the number of split entries, so index n lines up with
                    ' FieldSplitup(n).
                    ReDim GetField(UBound(FieldSplitup))
                    FieldSplitup = Split(AllconditionOperator, ",")
                    For n = 0 To UBound(FieldSplitup)
                        TempStr = Trim(FieldSplitup(n))
                        ' Keeps only the bracketed part, brackets included. For "tbl.[Site Name]",
                        ' IndexNo is 5 and the "]" is at 15, so Length is 15 - 4 = 11 and Mid
                        ' returns "[Site Name]". An entry with no "[" gives Mid a start of 0,
                        ' which raises an exception that the Catch logs.
                        IndexNo = InStr(TempStr, "[")
                        Length = InStr(TempStr, "]")
                        Length = (Length - (IndexNo - 1))
                        StoreField = Mid(TempStr, IndexNo, Length)
                        GetField(n) = StoreField.ToString
                    Next
                    ' Only the bracketed names are kept on the child. The combo below is given the
                    ' full untrimmed entries instead.
                    newTest.StoredFieldNameForEdit = GetField
                    objEditFilter.LoadFieldstoComboBoxforAdvancedFilter(FieldSplitup, frmAdvancedFilter.cboSelectedFields)
                End If
            End If
            newTest = Nothing
            objEditFilter = Nothing
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Web Sites", MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the combo text on the child first, so the previous name can be put back if the delete
    ''' does not happen.
    ''' </summary>
    Private Sub cmdDeleteFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteFilter.Click
        Dim test As Boolean
        Dim newtest As Object
        Dim ReturnStatus As Boolean
        Dim DeleteFl As New Pelvera.ARKIIS.Common.DataBase
        Try
            newtest = MainForm.ActiveMdiChild
            newtest.CurrentFilterName = cboAdvancedFilters.Text
            test = DeleteAdvancedFilterName()
            If test = True Then
                ' After a delete, the combo is reloaded and the result says whether any saved
                ' filters remain, which decides whether Edit and Delete stay enabled.
                ReturnStatus = DeleteFl.GetAdvancedFilterName(newtest, cboAdvancedFilters)
                If ReturnStatus = True Then
                    cmdEditFilter.Enabled = True
                    cmdDeleteFilter.Enabled = True
                    ReturnStatus = False
                Else
                    cmdEditFilter.Enabled = False
                    cmdDeleteFilter.Enabled = False
                End If
            Else
                ' DeleteAdvancedFilterName also returns False when the name was not found or an
                ' error occurred, so the combo text is reset in those cases too.
                cboAdvancedFilters.Text = newtest.CurrentFilterName
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Web Sites", MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            DeleteFl = Nothing
            newtest = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the named filter for the active report after the user confirms. It returns True only
    ''' when the delete went ahead. If the filter is not found, the user answers No, or an exception
    ''' occurs, the result stays at the Boolean default of False.
    ''' </summary>
    Public Function DeleteAdvancedFilterName() As Boolean
        Dim newTest As Object
        Dim queryAdvancedFilter As String
        Dim objDeleteFilter As Pelvera.ARKIIS.Common.DataBase
        Dim ReportType As String

        Try
            objDeleteFilter = New Pelvera.ARKIIS.Common.DataBase
            newTest = MainForm.ActiveMdiChild
            newTest.CurrentFilterName = cboAdvancedFilters.Text
            If Not (newTest.Name = Me.Name) Then
                ReportType = "5"
            Else
                ReportType = "0"
            End If
            ' The existence check must match the same name, type and report ID as the deletes
            ' below, otherwise the prompt could appear for a filter that none of the deletes would
            ' touch.
            queryAdvancedFilter = "Select count([Filter Name]) from tblSavedFilters where [Filter Name] = " & objDeleteFilter.Quotes(cboAdvancedFilters.Text) & " AND [Report Type] = " & ReportType & " AND [Report ID] = " & objDeleteFilter.Quotes(newTest.ReportID())
            If objDeleteFilter.NumberOfRecords(queryAdvancedFilter, "SavedFilters.src") <> 0 Then
                If MessageBox.Show("Are you sure want to delete " & objDeleteFilter.Quotes(cboAdvancedFilters.Text), "Delete Filter", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    ' The filter's row, its conditions and its column list are removed from the
                    ' three tables in turn, so no conditions or columns are left behind without
                    ' their filter.
                    queryAdvancedFilter = "Delete * from tblSavedFilters where [Filter Name] = " & objDeleteFilter.Quotes(cboAdvancedFilters.Text) & " AND [Report Type] = " & ReportType & " AND [Report ID] = " & objDeleteFilter.Quotes(newTest.ReportID())
                    objDeleteFilter.DeleteRecord(queryAdvancedFilter, "SavedFilters.src", "")
                    queryAdvancedFilter = "Delete * from tblSavedFilterConditions where [Filter Name] = " & objDeleteFilter.Quotes(cboAdvancedFilters.Text) & " AND [Report Type] = " & ReportType & " AND [Report ID] = " & objDeleteFilter.Quotes(newTest.ReportID())
                    objDeleteFilter.DeleteRecord(queryAdvancedFilter, "SavedFilters.src", "")
                    queryAdvancedFilter = "Delete * from tblSavedFilterColumnsList where [Filter Name] = " & objDeleteFilter.Quotes(cboAdvancedFilters.Text) & " AND [Report Type] = " & ReportType & " AND [Report ID] = " & objDeleteFilter.Quotes(newTest.ReportID())
                    objDeleteFilter.DeleteRecord(queryAdvancedFilter, "SavedFilters.src", "")
                    cboAdvancedFilters.Items.RemoveAt(0)
                    cboAdvancedFilters.Text = ""
                    ' With the filter gone, the grid is reloaded from the unfiltered CurrentQuery
                    ' and ResultQuery is reset to match, so later operations start from the full
                    ' data.
                    objDeleteFilter.ReadRecord(newTest.CurrentQuery, DataGrid, newTest.CurrentDBName, False, False)
                    newTest.ResultQuery = newTest.CurrentQuery
                    mnuFilterStatus.Text = "Filter: Not Applied"
                    isAppliedFilter = False
                    DeleteAdvancedFilterName = True
                    cmbSelectedField.Text = "---Select Field---"
                    cmbSelectedOperators.Text = "---Select Operator---"
                    txtEnteredValue.Text = ""
                    ' The quick-filter controls are reset to their placeholders before
                    ' UpdateFilter runs, so it sees no field, operator or value selected.
                    UpdateFilter()
                Else
                    ' Puts back the name that was current before the prompt, since the user chose
                    ' not to delete.
                    cboAdvancedFilters.Text = newTest.CurrentFilterName
                    DeleteAdvancedFilterName = False
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Web Sites", MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Runs when the form is first displayed. It fills the field and operator combos, enables Edit
    ''' and Delete according to whether saved filters exist, and marks an empty grid. For this form
    ''' only, it then restores whichever quick or advanced filter the global database records as
    ''' applied.
    ''' </summary>
    Private Sub WebSites_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Dim newTest As Object
        Dim ISAdvancedFilterApplied As Boolean
        Dim IsQuickFilterApplied As Boolean
        Dim advancedFilterName As String
        Dim OneFieldName As String
        Dim OneOpertor As String
        Dim OneValue As String
        Dim quickFilterCondition As String
        Dim hasSavedFilters As Boolean
        Dim objDataBase As Pelvera.ARKIIS.Common.DataBase
        Try
            objDataBase = New Pelvera.ARKIIS.Common.DataBase
            IsQuickFilterApplied = False
            ISAdvancedFilterApplied = False
            quickFilterCondition = String.Empty
            advancedFilterName = String.Empty
            OneFieldName = String.Empty
            OneOpertor = String.Empty
            OneValue = String.Empty
            newTest = MainForm.ActiveMdiChild
            AllFieldName = Nothing
            ' The field list is shared by reference with the active child, its RefreshFieldName
            ' and the field selection dialog, so all of them see the same names.
            AllFieldName = objDataBase.EnumerateFieldName(newTest.CurrentQuery, cmbSelectedField, newTest.TableNameforSelectedField, newTest.CurrentDBName, "")
            newTest.AllFieldName = AllFieldName
            frmFieldListSelection.FieldsList = newTest.AllFieldName
            newTest.RefreshFieldName = newTest.AllFieldName
            ' Items(0) is read directly, so an empty field combo raises an exception that ends the
            ' handler in the Catch.
            cmbSelectedField.Text = cmbSelectedField.Items.Item(0).ToString
            ' Both branches make sure the "---Select Operator---" placeholder sits at index 0. The
            ' operators are loaded only when the combo is still empty, so showing the form again
            ' does not add them twice.
            If cmbSelectedOperators.Items.Count = 0 Then
                objDataBase.LoadFilterOperatorsToCombo(cmbSelectedOperators, 200)
                If Not cmbSelectedOperators.Items.Item(0) = "---Select Operator---" Then
                    cmbSelectedOperators.Items.Insert(0, "---Select Operator---")
                    cmbSelectedOperators.Text = cmbSelectedOperators.Items.Item(0).ToString
                Else
                    cmbSelectedOperators.Text = cmbSelectedOperators.Items.Item(0).ToString
                End If
            Else
                If Not cmbSelectedOperators.Items.Item(0) = "---Select Operator---" Then
                    cmbSelectedOperators.Items.Insert(0, "---Select Operator---")
                    cmbSelectedOperators.Text = cmbSelectedOperators.Items.Item(0).ToString
                End If
            End If

            hasSavedFilters = objDataBase.GetAdvancedFilterName(newTest, cboAdvancedFilters)
            If hasSavedFilters = False Then
                cmdEditFilter.Enabled = False
                cmdDeleteFilter.Enabled = False
            Else
                cmdEditFilter.Enabled = True
                cmdDeleteFilter.Enabled = True
            End If
            ' A grid with a single row whose first cell is empty is treated as having no results,
            ' and that row is turned into a tinted "No data available" message.
            If (DataGrid.Rows.Count = 1) Then
                If (DataGrid.Rows(0).Cells(0).Value = Nothing) Then
                    DataGrid.Rows(0).DefaultCellStyle.BackColor = Color.Wheat
                    DataGrid.Rows(0).DefaultCellStyle.SelectionForeColor = Color.Wheat
                    DataGrid.Rows(0).Cells(0).Value = "No data available"
                End If
            End If

            ' Filter state is stored under report type "0", so restoring it is skipped when the
            ' active child is a different form.
            If Not newTest.Name = Me.Name Then
                Exit Sub
            End If
            ' The applied-filter record lives in IISGlobalDatabase.mdb rather than
            ' SavedFilters.src. A quick filter is checked before an advanced one, so a quick
            ' filter wins when both could apply.
            If (objDataBase.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDataBase.Quotes(newTest.ReportID) & " AND [Report Type] = " & objDataBase.Quotes("0"), "IISGlobalDatabase.mdb") <> 0) Then

                ' IsQuickFilterApplied returns its result through the two variables passed in
                ' rather than through a return value.
                Call objDataBase.IsQuickFilterApplied(newTest.ReportID, "0", IsQuickFilterApplied, quickFilterCondition)
                If IsQuickFilterApplied = True Then 'Case 1 - A Quick Filter has been applied
                    ' The stored condition is split into field, operator and value to refill the
                    ' quick-filter controls. For field Name, operator = and value abc, the status
                    ' reads "Filter: Name = 'abc' (Quick Filter)".
                    If objDataBase.SeperatedFilterCondtions(quickFilterCondition, OneFieldName, OneOpertor, OneValue) = True Then
                        cmbSelectedField.Text = Trim(OneFieldName)
                        cmbSelectedOperators.Text = Trim(OneOpertor)
                        txtEnteredValue.Text = OneValue
                        cboAdvancedFilters.Text = "---No Filter---"
                        mnuFilterStatus.Text = "Filter: " & OneFieldName & " " & OneOpertor & " '" & OneValue & "'" & " (Quick Filter)"
                    End If
                Else
                    Call objDataBase.IsAdvancedFilterApplied(newTest.ReportID, "0", ISAdvancedFilterApplied, advancedFilterName)
                    If ISAdvancedFilterApplied = True Then
                        cboAdvancedFilters.Text = advancedFilterName
                        If cboAdvancedFilters.Text = "---No Filter---" Then
                            cboAdvancedFilters.Text = advancedFilterName
                        End If
                    End If
                    mnuFilterStatus.Text = "Filter: " & advancedFilterName & " (Advanced Filter)"
                    cmbSelectedField.Text = "---Select Field---"
                    cmbSelectedOperators.Text = "---Select Operator---"
                    txtEnteredValue.Text = String.Empty
                End If
            Else
                mnuFilterStatus.Text = "Filter: Not Applied"
            End If
            ' A pending bottom tab index is applied once and then reset to -1, so later Shown
            ' events do not switch tabs again.
            If _bottomTabTag <> -1 Then
                bottomTab.SelectTab(_bottomTabTag)
                _bottomTabTag = -1
            End If
            objDataBase = Nothing
            newTest = Nothing
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Web Sites", MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

End Class

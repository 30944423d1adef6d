' Handles two things for the built-in reports form: redisplaying a report after the server name
' changes, and managing advanced filters. DisplayReportsforServerNameChanges copies the active MDI
' child's report identity into the shared WebSites and ApplicationPools state, raises their flags,
' dispatches on the report subcategory and then lowers the flags again. cmdCreateNewFilter_Click
' builds an AdvancedFilterInfo from the active child and calls StoreFieldNameForHiddenCombobox to
' fill the filter dialog's field list. It then shows that dialog modally and, once it closes,
' reloads the saved filter names and applies any query produced. GetAdvancedFilterName fills
' cboAdvancedFilters from tblSavedFilters. Every method works on MainForm.ActiveMdiChild through
' late binding and logs exceptions instead of rethrowing them.
Imports Pelvera.ARKIIS.Common
Imports Pelvera.ReportViewer.Manager
Imports Pelvera.Office.Application.Logging
Partial Public Class frmBuiltinReportsData
    Inherits System.Windows.Forms.Form
    Implements Pelvera.ARKIIS.Common.IBuiltinReports

    'This function displays builtin reports for the selected servername.
    Private Sub DisplayReportsforServerNameChanges()
        ' Declared as Object, so ReportID, SelectedTab and the other members resolve at run time;
        ' a child lacking one of them throws, and the Catch below logs it.
        Dim actChild As Object
        Dim selectedtabname As String
        Dim appName As String = String.Empty
        Dim obj As New DataBase
        Try
            actChild = MainForm.ActiveMdiChild
            ' The tab name is stored on the child before dispatch because every Display call below
            ' receives actChild.SelectedTab.
            selectedtabname = obj.GetSelectedTabName(actChild.ReportID)
            actChild.SelectedTab = selectedtabname
            ' Report name, index and subcategory are copied into both WebSites and
            ' ApplicationPools whichever branch runs, so each sees the same report context.
            MainForm.BuiltinReportSelected = True
            WebSites.IsChildformSelected = True
            WebSites.ReportName = actChild.ReportName
            ApplicationPools.ReportName = actChild.ReportName
            WebSites.ReportIndex = actChild.ReportID
            ApplicationPools.ReportIndex = actChild.ReportID
            WebSites.ReportSubcategory = actChild.ReportSubCategory
            ApplicationPools.ReportSubcategory = actChild.ReportSubCategory
            ApplicationPools.ISChildFormSelected = True
            WebSites.IsRefreshSelected = True
            ApplicationPools.IsRefreshSelected = True
            WebSites.IsBuiltinReportsSelected = True
            ApplicationPools.IsBuiltinReportsSelected = True
            ' A subcategory matching none of these five strings displays nothing, but the flags
            ' below are still reset.
            If actChild.ReportSubCategory = "Web Sites Reports-Web Site Settings" Then
                WebSites.DisplayWebsiteSettingsforBuiltinReports(actChild.SelectedTab, ServerName, actChild.RefreshFieldName)
            ElseIf actChild.ReportSubCategory = "Web Sites Reports-ASP.NET Settings" Then
                WebSites.DisplayASPdotNETSettingsforBuiltinReports(actChild.SelectedTab, ServerName, actChild.RefreshFieldName)
            ElseIf actChild.ReportSubCategory = "Virtual Directories Reports-Web Site Settings" Then
                WebSites.DisplayWebSiteVirtualDirectoriesforBuiltinReports(actChild.SelectedTab, ServerName, actChild.RefreshFieldName)
            ElseIf actChild.ReportSubCategory = "Virtual Directories Reports-ASP.NET Settings" Then
                WebSites.DisplayASPdotNETVirtualDirectoriesforBuiltinReports(actChild.SelectedTab, ServerName, actChild.RefreshFieldName)
            ElseIf actChild.ReportSubCategory = "Application Pools Reports" Then
                ApplicationPools.DisplayAppPoolPropertiesforBuiltinReports(actChild.SelectedTab, ServerName, actChild.RefreshFieldName)
            End If
            'Set the current status - Reset all flags
            MainForm.BuiltinReportSelected = False
            ' These resets are inside the Try, so they run only if dispatch completes; an
            ' exception goes straight to the Catch with the flags still set as above.
            WebSites.IsChildformSelected = False
            ApplicationPools.ISChildFormSelected = False
            WebSites.IsRefreshSelected = False
            ApplicationPools.IsRefreshSelected = False
            WebSites.IsBuiltinReportsSelected = False
            ApplicationPools.IsBuiltinReportsSelected = False
            actChild.isAppliedFilter = False
        Catch ex As Exception
            ' Only the message is logged; the caller is not told of the failure.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmBuilt-in Reportsdata", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        Finally
            actChild = Nothing
            obj = Nothing
        End Try
    End Sub

    Private Sub cmdCreateNewFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCreateNewFilter.Click
        Dim obj As New DataBase
        Dim actChild As Object = Nothing
        Dim ifExists As Boolean
        Try
            ' The child's current filter name is saved after the reset so the combo can be
            ' restored to it if the dialog is cancelled.
            resetAdvancedFilter()
            actChild = MainForm.ActiveMdiChild
            actChild.CurrentFilterName = cboAdvancedFilters.Text
            CurrentDBName = actChild.CurrentDBName
            If Len(Trim(CurrentDBName)) <> 0 Then
                ' Dir with these attributes returns a non-empty name when the database file
                ' exists, even if it is read-only, hidden or system; an empty result skips the
                ' whole filter workflow without any message.
                If Len(Dir(CurrentDBName, FileAttribute.ReadOnly Or FileAttribute.Hidden Or FileAttribute.System)) <> 0 Then
                    ifExists = True
                End If
            End If
            If ifExists = True Then
                Dim advancedFilter As New AdvancedFilterInfo
                Dim index As Integer
                Dim CurrentDefaultSelectQuery As String = ""
                Dim combinedWhereCondition As String = String.Empty
                Dim sqlQuery As String = ""
                Dim tempStr As String = ""
                Dim appName As String = ""
                Dim copeAppName As String
                Dim copeAppAdvancedFilterName As String
                Dim reportID As String = ""
                Dim tempresultquery As String = String.Empty
                ' The report ID, database and default query from the child describe the new
                ' filter; the type marks it as an object-based built-in report.
                reportID = actChild.ReportID
                advancedFilter.ReportID = reportID
                advancedFilter.ReportType = ReportTypeEnum.ReportTypeObjectBasedBuiltinReport
                frmAdvancedFilter.CurrentPath = Pelvera.ARKIIS.Common.Product.GetApplicationStartupPath()
                advancedFilter.ReportDatabaseName = actChild.CurrentDBName
                CurrentDefaultSelectQuery = actChild.CurrentQuery
                advancedFilter.DefaultSQLQuery = CurrentDefaultSelectQuery
                advancedFilter.EditFilter = False
                advancedFilter.SQLWhereClause = actChild.advancedFilterWhereClause
                sqlWhereClause = actChild.advancedFilterWhereClause
                CurrentDefaultSelectQuery = ""
                ' Builds the field list from this form's AllFieldName, e.g. {A, B, C} gives
                ' "A,B,C," and cutting at the last comma leaves "A,B,C". With no fields there is
                ' no comma, so Substring(0, -1) throws and the error is logged.
                For index = 0 To UBound(AllFieldName)
                    CurrentDefaultSelectQuery = CurrentDefaultSelectQuery & AllFieldName(index) & ","
                Next
                'Remove the last ","
                CurrentDefaultSelectQuery = CurrentDefaultSelectQuery.Substring(0, CurrentDefaultSelectQuery.LastIndexOf(","))
                advancedFilter.CommaSeparatedFieldsList = CurrentDefaultSelectQuery
                advancedFilter.ReportTableName = TableNameforSelectedField

                advancedFilter.FieldsList = AllFieldName

                ' New mode with EditFilter False tells the dialog to create a filter rather than
                ' edit one.
                advancedFilter.Mode = SavedFilter.SavedFilterModeEnum.SavedFilterModeNew
                advancedFilter.FilterType = SavedFilter.FilterTypeEnum.FilterTypeUserDefinedObjectReportFilter
                frmAdvancedFilter.gAdvFilterInfo = advancedFilter
                ' The dialog is reset and its toolbar set before its field combo is filled, and
                ' all three happen before ShowDialog so it opens in a prepared state.
                frmAdvancedFilter.ResetAll()
                frmAdvancedFilter.SetToolBarStatus()
                StoreFieldNameForHiddenCombobox()
                frmAdvancedFilter.ShowDialog()
                'Retrieve the advanced filter names of the report from the SavedFilters table
                Dim res As Boolean = obj.GetAdvancedFilterName(actChild, cboAdvancedFilters)
                If res = True Then
                    cmdEditFilter.Enabled = True
                    cmdDeleteFilter.Enabled = True
                    res = False
                Else
                    cmdEditFilter.Enabled = False
                    cmdDeleteFilter.Enabled = False
                End If
                If Not frmAdvancedFilter.IsCancelled Then

                    ' An empty ResultQuery applies nothing; otherwise the grid is reloaded from
                    ' that query.
                    If ResultQuery = String.Empty Then
                    Else
                        obj.ReadRecord(ResultQuery, BuiltinReportsDataGrid, actChild.CurrentDBName, False, False)
                        ' The new filter's name goes to the top of the combo and is selected, and
                        ' the simple field/operator/value controls return to their placeholders.
                        cboAdvancedFilters.Items.Insert(0, frmAdvancedFilter.txtFilterName.Text)
                        cboAdvancedFilters.Text = cboAdvancedFilters.Items(0)
                        lblFilter.Text = "Filter: " & cboAdvancedFilters.Text & " (Advanced Filter)"
                        actChild.isAppliedFilter = True
                        cmbSelectedField.Text = SELECT_ITEM
                        cmbSelectedOperators.Text = SELECT_OPERATOR
                        txtEnteredValue.Text = ""
                        ' The condition is recorded only for a real filter name, never for an
                        ' empty name or NoFilter.
                        If cboAdvancedFilters.Text <> String.Empty AndAlso cboAdvancedFilters.Text <> NoFilter Then
                            UpdateFilter()
                            obj.InsertFilterCondition(actChild.ReportID, BuiltinReportType, False, True, String.Empty, cboAdvancedFilters.Text)
                        End If
                    End If
                    ' Set back to True so the next check starts from cancelled unless the dialog
                    ' clears it again.
                    frmAdvancedFilter.IsCancelled = True
                Else
                    ' On cancel the name saved at the start is shown again.
                    cboAdvancedFilters.Text = actChild.CurrentFilterName
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmBuilt-in Reportsdata", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        Finally
            actChild = Nothing
            obj = Nothing
        End Try
    End Sub


    'This function will store field names in an array which will be helpful when we edit the advanced filter later.
    Public Sub StoreFieldNameForHiddenCombobox()
        Dim CurrentChild As Object
        Dim fieldNamesForEdit As Object = Nothing
        Dim I As Integer
        Dim temp As String
        Dim fieldName As String = String.Empty
        Dim obj As New Pelvera.ARKIIS.Common.DataBase
        Dim A_BracketPos As Integer
        Dim NewStrLength As Integer

        Dim selectedTabName As String
        Dim selectedItem As String
        Dim NewStoredName As String
        Try
            'Get the current child control
            CurrentChild = MainForm.ActiveMdiChild

            ' The tab name is needed before the loop because ChangeFilterFieldName maps each field
            ' within that tab.
            selectedTabName = obj.GetSelectedTabName(CurrentChild.ReportID)
            CurrentChild.SelectedTab = selectedTabName

            Dim TempDtarr1 As Object
            ' Both arrays are sized from the child's AllFieldName, not this form's, so they line
            ' up index by index with the child's fields.
            TempDtarr1 = New Object(UBound(CurrentChild.AllFieldName)) {}
            fieldNamesForEdit = New Object(UBound(CurrentChild.AllFieldName)) {}

            'this procedure will retrive the actual fieldname
            For I = 0 To UBound(CurrentChild.AllFieldName)
                selectedItem = CurrentChild.AllFieldName(I)
                ' Maps the displayed field name to its stored name for the selected tab; the third
                ' argument is always an empty string here.
                NewStoredName = obj.ChangeFilterFieldName(CurrentChild.SelectedTab.ToString(), Trim(selectedItem), fieldName.ToString)

                TempDtarr1(I) = NewStoredName.ToString
                If TempDtarr1(I) IsNot Nothing Then
                    temp = Trim(TempDtarr1(I))

                    ' Extracts the bracketed part. For "tbl.[Site Name] x", "[" is at 5 and "]" at
                    ' 15, so the length is 15-(5-1)=11 and Mid returns "[Site Name]". Without a
                    ' "[" the start is 0, Mid throws, and nothing is stored or loaded.
                    A_BracketPos = InStr(temp, "[", CompareMethod.Binary)
                    NewStrLength = InStr(temp, "]", CompareMethod.Binary)
                    NewStrLength = NewStrLength - (A_BracketPos - 1)
                    Dim tempstr As String = Mid(temp, A_BracketPos, NewStrLength)

                    fieldNamesForEdit(I) = tempstr.ToString
                End If
            Next

            ' The child keeps only the bracketed names for a later edit, while the dialog's combo
            ' receives the full stored names in TempDtarr1.
            CurrentChild.StoredFieldNameForEdit = fieldNamesForEdit

            fieldNamesForEdit = Nothing
            obj.LoadFieldstoComboBoxObjects(TempDtarr1, frmAdvancedFilter.cboSelectedFields)

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmBuilt-in Reportsdata", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        Finally
            CurrentChild = Nothing
            obj = Nothing
        End Try
    End Sub

    'Gets the Advanced Filter Name of the selected Server Name and populates in the cboAdvancedfilter combobox
    Public Sub GetAdvancedFilterName()
        Dim obj As New DataBase
        Dim actChild As Object
        Try
            actChild = MainForm.ActiveMdiChild
            Dim reportType As String
            ' The report type depends on the child's form name, so any other child form is treated
            ' as a standard report.
            If actChild.Name = "frmBuiltinReportsData" Then
                reportType = BuiltinReportType
            Else
                reportType = StandardReportType
            End If
            ' A count query runs first to decide between the two branches. The report ID is quoted
            ' through Quotes, but reportType is appended as is.
            filterEnumerationQuery = "Select count([Filter Name]) from tblSavedFilters where [Report ID] = " & obj.Quotes(actChild.ReportID) & " AND [Report Type] = " & reportType
            cboAdvancedFilters.Items.Clear()
            ' Both queries run against the "SavedFilters.src" database rather than the report's
            ' own database.
            If obj.NumberOfRecords(filterEnumerationQuery, "SavedFilters.src") <> 0 Then
                filterEnumerationQuery = "Select [Filter Name] from tblSavedFilters where [Report ID] = " & obj.Quotes(actChild.ReportID) & " AND [Report Type] = " & reportType
                obj.ReadRecordForAdvancedFilter(filterEnumerationQuery, cboAdvancedFilters, "SavedFilters.src")
                cmdEditFilter.Enabled = True
                cmdDeleteFilter.Enabled = True
                ' NoFilter is inserted at index 0 and selected in both branches, so the default
                ' choice is always no filter; only Edit/Delete differ between the branches.
                cboAdvancedFilters.Items.Insert(0, NoFilter)
                cboAdvancedFilters.Text = cboAdvancedFilters.Items(0)
            Else
                cmdEditFilter.Enabled = False
                cmdDeleteFilter.Enabled = False
                cboAdvancedFilters.Items.Insert(0, NoFilter)
                cboAdvancedFilters.Text = cboAdvancedFilters.Items(0)
            End If
        Catch ex As Exception
            ' Any failure, including a child without ReportID, is logged here, and the combo may
            ' be left cleared.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmBuilt-in Reportsdata", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        Finally
            actChild = Nothing
            obj = Nothing
        End Try
    End Sub

End Class

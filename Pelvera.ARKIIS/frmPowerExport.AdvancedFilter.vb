' Builds and opens the advanced filter dialog for the power export grid, and works out which
' stored report and field list a filter applies to. GetAdvancedFilterValues looks up the report ID
' in the Access database in the startup folder and fills Me.AllFields. The create and edit
' routines turn Me.AllFields into an AdvancedFilterInfo, give it to the default frmAdvancedFilter
' instance and show that form modally. GetSelectedReportFilterName splits a report path into
' lookup values and passes them to EnumerateFiltersforPowerExports, which finds the report ID and
' has DataBase return the filter name. Most routines catch exceptions and write them to the error
' log instead of rethrowing.
Imports System.Data.OleDb
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKIIS.Common

Partial Public Class frmPowerExport
    Inherits System.Windows.Forms.Form

#Region "Advanced Filter"

#Region "Filter MouseEvents"
    
    ''' <summary>
    ''' Restores the default cursor when the pointer leaves a data cell in grid column 3 or 4 whose
    ''' trimmed header matches one of five header constants. RowIndex &gt;= 0 excludes the header
    ''' row, which reports -1. This handler pairs with CellMouseMove, which applies the same test.
    ''' </summary>
    Private Sub Filterdatagrid_CellMouseLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Filterdatagrid.CellMouseLeave
        Try
            Dim Value As String = String.Empty
            If (e.ColumnIndex.ToString() = "3" Or e.ColumnIndex.ToString() = "4") AndAlso e.RowIndex >= 0 Then
                Value = Filterdatagrid.Columns.Item(e.ColumnIndex).HeaderText.Trim
                If Value = mVariables.FILTER Or Value = mVariables.WEBSITES Or Value = VIRDIR Or Value = APPPOOL Or Value = APP Then
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub
    
    ''' <summary>
    ''' Shows a hand cursor over data cells in columns 3 and 4 when the trimmed header equals one of
    ''' the five constants checked on leave. The column index is compared as text, so index 3
    ''' becomes "3" and matches.
    ''' </summary>
    Private Sub Filterdatagrid_CellMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles Filterdatagrid.CellMouseMove
        Try
            Dim Value As String = String.Empty
            If (e.ColumnIndex.ToString() = "3" Or e.ColumnIndex.ToString() = "4") AndAlso e.RowIndex >= 0 Then
                Value = Filterdatagrid.Columns.Item(e.ColumnIndex).HeaderText.Trim
                If Value = mVariables.FILTER Or Value = mVariables.WEBSITES Or Value = VIRDIR Or Value = APPPOOL Or Value = APP Then
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Hand
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' used to create advanced filter for powerexports
    ''' </summary>
    Public Sub CreateAdvancedFilterforPowerExport()
        Dim MDIRoot As Object
        Dim I As Integer
        Dim AllFields As Object = Nothing
        Dim dataBase As DataBase
        Dim objAdvFilterInfo As AdvancedFilterInfo
        Dim SQL As String
        Dim AllFieldsStr As String = String.Empty
        Dim ReportID As String
        Dim dbPath As String
        dataBase = New DataBase

        ' The order of steps matters: clear the dialog, check the database file, build the filter
        ' info from Me.AllFields, then reset the dialog, set its toolbar and show it. Me.AllFields
        ' must already be filled by GetAdvancedFilterValues. If it is Nothing, UBound throws, the
        ' error is logged and no dialog opens.
        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            resetAdvancedFilter()
            MDIRoot = MainForm.ActiveMdiChild
            dbPath = "IISGlobalDatabase.mdb"
            Dim blnValidFileName As Boolean
            ' Dir looks for the file in the application startup folder, the same path used in
            ' GetAdvancedFilterValues. The System, Hidden and ReadOnly flags
            ' let such files match too. If nothing is found, Dir returns an empty string and no
            ' dialog opens.
            If Len(Trim(dbPath)) <> 0 AndAlso Len(Dir(Common.Product.GetApplicationStartupPath().TrimEnd("\"c) & "\" & dbPath, FileAttribute.System Or FileAttribute.Hidden Or FileAttribute.ReadOnly)) <> 0 Then
                blnValidFileName = True
            End If
            If blnValidFileName = True Then
                objAdvFilterInfo = New AdvancedFilterInfo
                ReportID = Me.ReportID
                objAdvFilterInfo.ReportID = ReportID
                ' Built-in and standard power exports use different report types, and the MainForm
                ' flag decides which type the new filter gets.
                If MainForm.IsBuiltinPowerExport Then
                    objAdvFilterInfo.ReportType = ReportTypeEnum.ReportTypeObjectBasedBuiltinPowerExport
                Else
                    objAdvFilterInfo.ReportType = ReportTypeEnum.ReportTypeObjectBasedStandardPowerExport
                End If
                ' The dialog receives the startup folder separately, while ReportDatabaseName
                ' holds only the bare file name that was checked above.
                frmAdvancedFilter.CurrentPath = Common.Product.GetApplicationStartupPath()
                objAdvFilterInfo.ReportDatabaseName = dbPath
                SQL = String.Empty
                objAdvFilterInfo.DefaultSQLQuery = SQL
                objAdvFilterInfo.SQLWhereClause = String.Empty
                ' False marks a new filter; EditAdvancedFilterforPowerExport sets this to True.
                objAdvFilterInfo.EditFilter = False
                AllFieldsStr = ""
                ' Joins the bracketed field names with commas and then cuts off the trailing
                ' comma. For {"[Name]","[Path]"} the loop yields "[Name],[Path]," and Substring
                ' keeps "[Name],[Path]".
                For I = 0 To UBound(Me.AllFields)
                    AllFieldsStr = AllFieldsStr + Me.AllFields(I) + ","
                Next I
                AllFieldsStr = AllFieldsStr.Substring(0, AllFieldsStr.LastIndexOf(","))
                objAdvFilterInfo.CommaSeparatedFieldsList = AllFieldsStr
                objAdvFilterInfo.ReportTableName = "tblPowerReports"
                ' The same field array goes to both the field selection form and the filter info,
                ' so both see the same report fields.
                AllFields = Me.AllFields
                frmFieldListSelection.FieldsList = Me.AllFields
                objAdvFilterInfo.FieldsList = AllFields
                objAdvFilterInfo.Mode = SavedFilter.SavedFilterModeEnum.SavedFilterModeNew
                objAdvFilterInfo.FilterType = SavedFilter.FilterTypeEnum.FilterTypeUserDefinedObjectReportFilter
                ' The info is placed on the dialog before ResetAll, SetToolBarStatus and the combo
                ' load run. ShowDialog then blocks until the user closes the dialog.
                frmAdvancedFilter.gAdvFilterInfo = objAdvFilterInfo
                frmAdvancedFilter.ResetAll()
                frmAdvancedFilter.SetToolBarStatus()
                ' Refills the selected-fields combo that resetAdvancedFilter emptied at the start
                ' of this method.
                StoreFieldNameForHiddenCombobox()
                frmAdvancedFilter.ShowDialog()
            End If
            System.Windows.Forms.Cursor.Current = Cursors.Default

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Opens the advanced filter dialog on an existing saved filter. It prepares the same
    ''' AdvancedFilterInfo as the create path, with EditFilter set to True, and loads the chosen
    ''' filter through EditAdvancedFilter before showing the dialog. The three arguments reach only
    ''' EditAdvancedFilter and the filter name fields; the report ID in the info still comes from
    ''' Me.ReportID.
    ''' </summary>
    Friend Sub EditAdvancedFilterforPowerExport(ByVal selectedFilterName As String, ByVal selectedReportID As String, ByVal selectedReportType As String)
        Dim I As Integer
        Dim AllFields As Object = Nothing
        Dim dataBase As DataBase
        Dim objAdvFilterInfo As AdvancedFilterInfo
        Dim SQL As String
        Dim AllFieldsStr As String = String.Empty
        Dim ReportID As String
        Dim dbPath As String
        dataBase = New DataBase

        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            resetAdvancedFilter()
            dbPath = "IISGlobalDatabase.mdb"
            Dim blnValidFileName As Boolean
            If Len(Trim(dbPath)) <> 0 AndAlso Len(Dir(Common.Product.GetApplicationStartupPath().TrimEnd("\"c) & "\" & dbPath, FileAttribute.System Or FileAttribute.Hidden Or FileAttribute.ReadOnly)) <> 0 Then
                blnValidFileName = True
            End If
            If blnValidFileName = True Then
                objAdvFilterInfo = New AdvancedFilterInfo
                ReportID = Me.ReportID
                objAdvFilterInfo.ReportID = ReportID
                If MainForm.IsBuiltinPowerExport Then
                    objAdvFilterInfo.ReportType = ReportTypeEnum.ReportTypeObjectBasedBuiltinPowerExport
                Else
                    objAdvFilterInfo.ReportType = ReportTypeEnum.ReportTypeObjectBasedStandardPowerExport
                End If
                frmAdvancedFilter.CurrentPath = Common.Product.GetApplicationStartupPath()
                objAdvFilterInfo.ReportDatabaseName = dbPath
                SQL = String.Empty
                objAdvFilterInfo.DefaultSQLQuery = SQL
                objAdvFilterInfo.EditFilter = True
                objAdvFilterInfo.SQLWhereClause = String.Empty
                AllFieldsStr = ""
                For I = 0 To UBound(Me.AllFields)
                    AllFieldsStr = AllFieldsStr + Me.AllFields(I) + ","
                Next I
                AllFieldsStr = AllFieldsStr.Substring(0, AllFieldsStr.LastIndexOf(","))
                objAdvFilterInfo.CommaSeparatedFieldsList = AllFieldsStr
                objAdvFilterInfo.ReportTableName = "tblPowerReports"
                AllFields = Me.AllFields
                frmFieldListSelection.FieldsList = Me.AllFields
                objAdvFilterInfo.FieldsList = AllFields
                objAdvFilterInfo.Mode = SavedFilter.SavedFilterModeEnum.SavedFilterModeNew
                objAdvFilterInfo.FilterType = SavedFilter.FilterTypeEnum.FilterTypeUserDefinedObjectReportFilter
                ' The info is placed on the dialog before EditAdvancedFilter runs. The name then
                ' goes into both the text box and EditFilterName, and EditAll runs last before the
                ' modal dialog. Unlike the create path, this path does not call ResetAll,
                ' SetToolBarStatus or StoreFieldNameForHiddenCombobox.
                frmAdvancedFilter.gAdvFilterInfo = objAdvFilterInfo
                EditAdvancedFilter(selectedFilterName, selectedReportID, selectedReportType)
                frmAdvancedFilter.txtFilterName.Text = selectedFilterName
                frmAdvancedFilter.EditFilterName = selectedFilterName
                frmAdvancedFilter.EditAll()
                frmAdvancedFilter.ShowDialog()
            End If
            System.Windows.Forms.Cursor.Current = Cursors.Default

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Resets the advanced filter
    ''' </summary>
    ''' <remarks> used to reset the advanced filter before creating a new filter</remarks>
    Public Function resetAdvancedFilter() As Boolean
        Try
            Dim AF As frmAdvancedFilter
            ' Works on the same default frmAdvancedFilter instance that the create and edit
            ' routines fill and show. It clears the field, operator, selected-field and value
            ' lists, the filter name and the condition list, so no entries from a previous filter
            ' remain.
            AF = frmAdvancedFilter
            AF.cboField.Items.Clear()
            AF.cboOperator.Items.Clear()
            AF.cboSelectedFields.Items.Clear()
            AF.cboValue.Items.Clear()
            AF.cboValue.Text = String.Empty
            AF.txtFilterName.Text = String.Empty
            AF.lstConditions.Items.Clear()
            AF.lstConditions.Text = ""
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Gets the report ID and the fields of the selected power export report
    ''' </summary>
    Public Function GetAdvancedFilterValues(ByVal reportType As String, ByVal reportCategory As String, ByVal reportSubCategory As String, ByVal serverName As String, ByVal topTabName As String, ByVal bottomTabname As String, ByRef selectedReportID As String) As Boolean
        Dim SQL As String
        Dim sqlValues() As String = Nothing
        Dim dataAdaptor As OleDbDataAdapter
        Dim fieldValue As Object
        Dim oledbCommand As OleDbCommand
        Dim OleDbCon As OleDbConnection = Nothing
        Dim RegKeyrowvalue As Object = Nothing
        Dim ds As New DataSet
        Dim dataBase As New DataBase
        ' Runs two stages on one DataSet: first the report ID lookup, then the field list lookup,
        ' with ds.Reset between them.
        Try
            Dim dbPath As String
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            dbPath = "IISGlobalDatabase.mdb"
            dbPath = (Common.Product.GetApplicationStartupPath().TrimEnd("\"c) & "\" & dbPath)
            ' Custom reports skip the lookup. Their top tab name is used directly as the report ID
            ' and as the custom report name in the second query.
            If (Not _isCustomReports) Then
                ' Built-in power exports are matched without a category, so that parameter list
                ' has four values instead of five, in the same order as the ? marks.
                If (Not MainForm.IsBuiltinPowerExport) Then
                    SQL = "Select [Report ID] from tblPowerReports where [Report Type] = ? AND [Report Category] = ? AND [Report SubCategory] = ? AND [Report Top Tab] = ? AND [Report Bottom Tab] = ?"
                    sqlValues = New String() {reportType, reportCategory, reportSubCategory, topTabName, bottomTabname}
                Else
                    SQL = "Select [Report ID] from tblPowerReports where [Report Type] = ? AND [Report SubCategory] = ? AND [Report Top Tab] = ? AND [Report Bottom Tab] = ?"
                    sqlValues = New String() {reportType, reportSubCategory, topTabName, bottomTabname}
                End If
                dataBase.OpenConnection(OleDbCon, dbPath)
                oledbCommand = New OleDbCommand(SQL, OleDbCon)
                AddSqlTextParameters(oledbCommand, sqlValues)
                dataAdaptor = New OleDbDataAdapter(oledbCommand)
                dataAdaptor.Fill(ds)
                ' Only column 0 is read, because the inner loop exits after one pass. With several
                ' rows the last row sets the ID. With no rows, Me.ReportID, selectedReportID and
                ' BuiltinPowerReportsID keep their earlier values.
                For Each RegKeyrowvalue In ds.Tables(0).Rows
                    For Each fieldValue In ds.Tables(0).Columns
                        Me.ReportID = (RegKeyrowvalue(0)).ToString
                        selectedReportID = ReportID
                        frmAdvancedFilter.BuiltinPowerReportsID = ReportID
                        Exit For
                    Next
                Next
                ' Reset empties the DataSet so that the field query below fills Tables(0) from
                ' scratch.
                ds.Reset()
                oledbCommand.Dispose()
                dataAdaptor.Dispose()
            Else
                Me.ReportID = topTabName
                selectedReportID = topTabName
                frmAdvancedFilter.BuiltinPowerReportsID = topTabName
            End If
            Dim AllFieldsStr As String = String.Empty
            ' The standard query uses parameters. The custom query puts ReportID into the text
            ' through dataBase.Quotes and is run by LoadFieldstoListBox against _globalDatabase
            ' rather than through OleDbCon.
            If (Not _isCustomReports) Then
                SQL = "Select [Report Fields] from tblPowerReportSettings where [Report ID] = ? AND  [Report Type] = ? AND [Report Top Tab] = ? AND [Report Bottom Tab] = ?"
                sqlValues = New String() {Me.ReportID, reportType, topTabName, bottomTabname}
            Else
                SQL = "Select [Default Fields], [Custom Fields] from tblCustomReports where [Custom Report Name] = " & dataBase.Quotes(ReportID) & " order by [Sno]"
            End If
            If (Not _isCustomReports) Then
                ' Reuses the connection opened for the report ID query; that connection stays open
                ' until CloseConnection below.
                oledbCommand = New OleDbCommand(SQL, OleDbCon)
                AddSqlTextParameters(oledbCommand, sqlValues)
                dataAdaptor = New OleDbDataAdapter(oledbCommand)
                dataAdaptor.Fill(ds)
                ' AllFields is cleared first, so if no settings row matches it stays Nothing. The
                ' create and edit routines then stop at UBound instead of reusing the previous
                ' report's fields.
                Me.AllFields = Nothing
                For Each RegKeyrowvalue In ds.Tables(0).Rows
                    For Each fieldValue In ds.Tables(0).Columns
                        ' The stored list is split at commas and each name is wrapped in brackets:
                        ' "Site Name,Path" becomes "[Site Name]" and "[Path]". With several rows,
                        ' the last row wins.
                        AllFieldsStr = RegKeyrowvalue(0).ToString
                        Me.AllFields = Split(AllFieldsStr, ",")
                        Dim i As Integer
                        For i = 0 To UBound(Me.AllFields)
                            Me.AllFields(i) = "[" & Me.AllFields(i) & "]"
                        Next
                        Exit For
                    Next
                Next
                dataBase.CloseConnection(OleDbCon)
                ds.Reset()
                oledbCommand.Dispose()
                dataAdaptor.Dispose()
            Else
                Dim sbCustomFields As New System.Text.StringBuilder
                ' LoadFieldstoListBox writes the default and custom field names into
                ' sbCustomFields as comma-separated text. The trimmed text is cut at its last
                ' comma and then split, so "A,B," becomes "[A]" and "[B]". Blank entries are left
                ' without brackets.
                dataBase.LoadFieldstoListBox(SQL, _globalDatabase, Nothing, True, True, Nothing, False, True, sbCustomFields)
                If Not sbCustomFields Is Nothing Then
                    Dim strCustomParameters As String = String.Empty
                    strCustomParameters = sbCustomFields.ToString.Trim.Substring(0, sbCustomFields.ToString.Trim.LastIndexOf(","))
                    Me.AllFields = Split(strCustomParameters.ToString(), ",")
                    For iIndex As Integer = 0 To UBound(Me.AllFields)
                        If (Me.AllFields(iIndex).Trim() <> String.Empty) Then
                            Me.AllFields(iIndex) = "[" & Me.AllFields(iIndex) & "]"
                        End If
                    Next
                End If
                sbCustomFields = Nothing
            End If
            System.Windows.Forms.Cursor.Current = Cursors.Default

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            System.Windows.Forms.Cursor.Current = Cursors.Default
        Finally
            ' Closes the connection if the standard path opened one. In the custom path OleDbCon
            ' is never opened and stays Nothing.
            If OleDbCon IsNot Nothing Then dataBase.CloseConnection(OleDbCon)
        End Try
    End Function

    ''' <summary>
    ''' Assigns the current field array to StoredFieldNameForEdit and loads it into the
    ''' selected-fields combo of frmAdvancedFilter. The assignment runs before the Try, so an error
    ''' there is not logged in this method.
    ''' </summary>
    Public Sub StoreFieldNameForHiddenCombobox()
        Dim dataBase As DataBase
        dataBase = New DataBase
        Me.StoredFieldNameForEdit = AllFields
        Try
            dataBase.LoadFieldstoComboBoxObjects(Me.AllFields, frmAdvancedFilter.cboSelectedFields)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmPowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Finds the report ID for the given report values with the same query as
    ''' GetAdvancedFilterValues. When an ID is found, DataBase fills filterName through its ByRef
    ''' argument. This method has no custom-report branch and does not touch the dialog or
    ''' AllFields.
    ''' </summary>
    Public Function EnumerateFiltersforPowerExports(ByVal reportType As String, ByVal reportCategory As String, ByVal reportSubCategory As String, ByVal serverName As String, ByVal topTabName As String, ByVal bottomTabname As String, ByRef filterName As String) As Boolean
        Dim SQL As String
        Dim sqlValues() As String
        Dim adapter As OleDbDataAdapter
        Dim fieldValue As Object
        Dim command As OleDbCommand
        Dim OleDbCon As OleDbConnection = Nothing
        Dim RegKeyrowvalue As Object = Nothing
        Dim ds As New DataSet
        Dim dataBase As New DataBase
        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Dim dbPath As String
            dbPath = "IISGlobalDatabase.mdb"
            dbPath = (Common.Product.GetApplicationStartupPath().TrimEnd("\"c) & "\" & dbPath)
            ' The built-in query omits the category, so reportCategory has no effect for built-in
            ' exports.
            If (Not MainForm.IsBuiltinPowerExport) Then
                SQL = "Select [Report ID] from tblPowerReports where [Report Type] = ? AND [Report Category] = ? AND [Report SubCategory] = ? AND [Report Top Tab] = ? AND [Report Bottom Tab] = ?"
                sqlValues = New String() {reportType, reportCategory, reportSubCategory, topTabName, bottomTabname}
            Else
                SQL = "Select [Report ID] from tblPowerReports where [Report Type] = ? AND [Report SubCategory] = ? AND [Report Top Tab] = ? AND [Report Bottom Tab] = ?"
                sqlValues = New String() {reportType, reportSubCategory, topTabName, bottomTabname}
            End If
            dataBase.OpenConnection(OleDbCon, dbPath)
            command = New OleDbCommand(SQL, OleDbCon)
            AddSqlTextParameters(command, sqlValues)
            adapter = New OleDbDataAdapter(command)
            adapter.Fill(ds)
            ' The last row wins; with no rows, Me.ReportID stays empty, so the check below
            ' fails.
            Me.ReportID = String.Empty
            For Each RegKeyrowvalue In ds.Tables(0).Rows
                For Each fieldValue In ds.Tables(0).Columns
                    Me.ReportID = (RegKeyrowvalue(0)).ToString
                    Exit For
                Next
            Next
            ds.Reset()
            command.Dispose()
            adapter.Dispose()
            ' The connection is closed before the filter name lookup, which receives only the
            ' report ID and the report type.
            dataBase.CloseConnection(OleDbCon)
            If ReportID <> String.Empty Then
                dataBase.GetAdvancedFilterNameforPowerExport(ReportID, reportType, filterName)
            End If
            System.Windows.Forms.Cursor.Current = Cursors.Default

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            System.Windows.Forms.Cursor.Current = Cursors.Default
        Finally
            If OleDbCon IsNot Nothing Then dataBase.CloseConnection(OleDbCon)
            dataBase = Nothing
        End Try
    End Function

    Private Shared Sub AddSqlTextParameters(ByVal command As OleDbCommand, ByVal ParamArray values() As String)
        For index As Integer = 0 To UBound(values)
            command.Parameters.AddWithValue("@p" & index, If(values(index), String.Empty))
        Next
    End Sub

    ''' <summary>
    ''' Turns a backslash-separated report path into report type, category, subcategory, top tab and
    ''' bottom tab, then passes them to EnumerateFiltersforPowerExports, whose ByRef filterName
    ''' receives the result. The MainForm flags are checked in order; if none is set, every value
    ''' stays empty.
    ''' </summary>
    Public Function GetSelectedReportFilterName(ByVal selectedReportName As String, ByVal SelectedServer As String, ByVal SelectedWebSiteName As String, ByRef filterName As String) As Boolean
        Dim SelectedReportType As String = String.Empty
        Dim SelectedReportCategory As String = String.Empty
        Dim SelectedReportSubCategory As String = String.Empty
        Dim SelectedReportTopTab As String = String.Empty
        Dim SelectedReportTopTabPath As String = String.Empty
        Dim intValue As Integer
        Dim arrValue() As String
        Dim selectedReportBottomTab As String = String.Empty

        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            ' For built-in exports the first path segment is skipped. "X\Sub\Top" gives
            ' subcategory "Sub" and top tab "Top". "X\Top" (UBound 1) gives the fixed subcategory
            ' "Application Pools Reports" and top tab "Top". No bottom tab is used.
            If MainForm.IsBuiltinPowerExport Then
                SelectedReportType = "5"
                SelectedReportCategory = ""
                arrValue = Split(selectedReportName, "\")
                If IsArray(arrValue) Then
                    intValue = UBound(arrValue)
                    If (intValue >= 2) Then
                        SelectedReportSubCategory = arrValue(1)
                        SelectedReportTopTab = arrValue(2)
                        selectedReportBottomTab = String.Empty
                    ElseIf (intValue = 1) Then
                        SelectedReportSubCategory = "Application Pools Reports"
                        SelectedReportTopTab = arrValue(1)
                        selectedReportBottomTab = String.Empty
                    End If
                End If
            ElseIf MainForm.IsWebSiteReports Then
                ' Segments 1 and 2 are read directly. "X\Sub\Top\Bottom" gives subcategory "Sub",
                ' top tab "Top" and bottom tab "Bottom"; with exactly three segments the bottom
                ' tab is empty.
                SelectedReportCategory = "Web Sites Reports"
                SelectedReportType = "0"
                arrValue = Split(selectedReportName, "\")
                SelectedReportSubCategory = arrValue(1)
                SelectedReportTopTab = arrValue(2)
                intValue = UBound(arrValue)
                If intValue > 2 Then
                    selectedReportBottomTab = arrValue(3)
                Else
                    selectedReportBottomTab = String.Empty
                End If

            ElseIf MainForm.IsVirtualDirectoryReports Then
                ' Uses the same path layout as the web site case; only the category differs.
                SelectedReportCategory = "Virtual Directories Reports"
                SelectedReportType = "0"
                arrValue = Split(selectedReportName, "\")
                SelectedReportSubCategory = arrValue(1)
                SelectedReportTopTab = arrValue(2)
                intValue = UBound(arrValue)
                If intValue > 2 Then
                    selectedReportBottomTab = arrValue(3)
                Else
                    selectedReportBottomTab = String.Empty
                End If
            ElseIf MainForm.IsApplicationPoolReports Then
                ' Application pool paths have no subcategory segment. "X\Top\Bottom" gives top tab
                ' "Top" and bottom tab "Bottom", while "X\Top" leaves the bottom tab empty.
                SelectedReportCategory = "Application Pools Reports"
                SelectedReportSubCategory = "Application Pools Reports"
                SelectedReportType = "0"
                arrValue = Split(selectedReportName, "\")
                If IsArray(arrValue) Then
                    intValue = UBound(arrValue)
                    If (intValue >= 2) Then
                        selectedReportBottomTab = arrValue(2)
                    Else
                        selectedReportBottomTab = String.Empty
                    End If
                    SelectedReportTopTab = arrValue(1)
                Else
                    SelectedReportTopTab = SelectedReportTopTabPath
                    selectedReportBottomTab = String.Empty
                End If
            End If

            ' filterName is passed straight through, so the name that DataBase finds reaches this
            ' method's caller.
            EnumerateFiltersforPowerExports(SelectedReportType, SelectedReportCategory, SelectedReportSubCategory, SelectedServer, SelectedReportTopTab, selectedReportBottomTab, filterName)
            System.Windows.Forms.Cursor.Current = Cursors.Default
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End Try
    End Function

#End Region

End Class

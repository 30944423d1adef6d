Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKIIS.Common

''' <summary>
''' Dialog for building, saving and applying an advanced filter. The user picks a field, operator
''' and value, and appends conditions to lstConditions joined by AND or OR, with optional brackets.
''' On OK the conditions and selected columns are stored through a SavedFilter in SavedFilters.src.
''' Outside power export they are also turned into a SELECT DISTINCT query handed back to the active
''' MDI child as ResultQuery. Callers set gAdvFilterInfo, and EditFilterName for edits, before
''' showing the form, and read IsCancelled or the power export result fields afterward.
''' </summary>
Public Class frmAdvancedFilter

    ''' <summary>
    ''' Created afresh in the first Activated of each showing from the values in gAdvFilterInfo. It
    ''' is used by the combo-loading, save and query calls, and set to Nothing in FormClosed.
    ''' </summary>
    Dim mobjFilterInfo As SavedFilter
    ''' <summary>
    ''' Reset to False in Load and set on the first Activated, so the Activated setup runs once per
    ''' showing even when Activated fires again, including the extra call raised from OnShown.
    ''' </summary>
    Dim mblnFormActivated As Boolean

    Const DESCRIPTION As String = "Specify a name for the filter. Click Select Fields button to select the fields you want to appear in the report. To filter by field values, you may select a field, and then an operator and a value from the corresponding drop-down lists, and then click Add to Filter to add the filter condition."

    ''' <summary>
    ''' Filled by the caller before the form is shown. This form reads its mode, report and field
    ''' details and writes back ReportType, FilterName, IsDirty and SelectedFieldsList.
    ''' </summary>
    Public gAdvFilterInfo As AdvancedFilterInfo
    ''' <summary>
    ''' Set when conditions are added or edited or the selected fields change. On OK it decides
    ''' whether editing a built-in filter under its own name asks for confirmation first.
    ''' </summary>
    Dim blnFilterModified As Boolean
    Public CurrentPath As String
    ''' <summary>
    ''' When not empty, names the saved filter being edited. On OK its rows are deleted before the
    ''' filter is saved again; the OK path clears it afterward, or when the user declines to
    ''' overwrite.
    ''' </summary>
    Public EditFilterName As String
    ''' <summary>
    ''' Stays True unless cmdOK_Click runs through to handing the query to the active child, so
    ''' closing by Cancel or any early exit reads as cancelled.
    ''' </summary>
    Public IsCancelled As Boolean = True
    Public CheckReportCategory As String
    ''' <summary>
    ''' These results serve power export callers. IsFilterSavedForPowerExport,
    ''' PowerExportFilterName, IsSavedfilter and SavedFilterName are set only after a successful
    ''' save in FilterOptionsforPowerExport. Isdeletepowerexportfilter records the answer in
    ''' DeletebycmdDeleteforPowerExport, and BuiltinPowerReportsID is read to look up the tab name
    ''' for built-in reports.
    ''' </summary>
    Public IsFilterSavedForPowerExport As Boolean = False
    Public PowerExportFilterName As String = String.Empty
    Public Isdeletepowerexportfilter As Boolean = False
    Public BuiltinPowerReportsID As String = String.Empty
    Public IsSavedfilter As Boolean = False
    Public SavedFilterName As String = String.Empty
    Private Sub frmFilter_AutoValidateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.AutoValidateChanged

    End Sub

    ''' <summary>
    ''' Shared by the Add/AND and OR buttons: builds one condition line as "prefix field operator
    ''' value" and appends it to lstConditions. Every line after the first starts with a
    ''' four-character prefix, "AND " or "OR  ", so the bracket toolbar, SetToolBarStatus and
    ''' IsValidFilter can find the condition text at position 5. For example, with one line already
    ''' listed, the OR button, field Size, operator &gt; and value 5 give "OR  Size &gt; 5".
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click, cmdOR.Click
    Try

      Dim intFieldType As Short
      'If you change the size of the Conditions list, you might need to modify this string.
      Dim strListEntry As String
      Dim blnOK As Boolean
      ' The sender's TabIndex tells the buttons apart: 9 selects the AND prefix and any other
      ' value the OR prefix.
      intFieldType = eventSender.TabIndex
      ' Item data -1 marks the "---Select Field---" placeholder inserted for power export, so
      ' nothing is added while it is selected.
      If GetItemData((cboField), cboField.SelectedIndex) = -1 Then
        MsgBox("Select a field.", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "ARKIIS")
        Exit Sub
      End If

      blnOK = True

      If (intFieldType = 9) Then
        cmdAdd.Text = ("&AND to Filter")
      End If

      cmdOR.Enabled = True
      strListEntry = vbNullString
      ' The first line gets no prefix, since there is nothing before it to join to.
      If (Me.lstConditions.Items.Count) Then
        strListEntry = CType(IIf(intFieldType = 9, "AND ", "OR  "), String)
      End If

      strListEntry = strListEntry & cboField.Text & Space(1)
      strListEntry = strListEntry & cboOperator.Text & Space(1)

      ' Operators whose text contains "Null" take no value, so only the field and operator are
      ' written, leaving a trailing space.
      If InStr(cboOperator.Text, "Null") = 0 Then
        ' The field's item data chooses how the value is written; it is set when the field list
        ' was loaded, or by cboField_SelectedIndexChanged for power export. Codes 202 and 203 pass
        ' the value through Quotes, and 7 requires a date, wrapped in # signs. Codes 3, 4 and 5
        ' require a numeric value, written as typed, and any other code is written as typed.
        Select Case GetItemData((cboField), cboField.SelectedIndex)

          Case 202, 203
            strListEntry = strListEntry & Quotes(cboValue.Text)
          Case 7
            If Not IsNothing(Trim(cboValue.Text)) Then
              blnOK = IsDate(Trim(cboValue.Text))
              If blnOK Then
                strListEntry = strListEntry & "#" & cboValue.Text & "#"
              Else
                MsgBox("Select a valid date.", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "ARKIIS")
              End If
            Else
              blnOK = False
              MsgBox("Select a valid date.", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "ARKIIS")
            End If
          Case 3, 4, 5
            If Not IsNothing(Trim(cboValue.Text)) Then
              blnOK = IsNumeric(Trim(cboValue.Text))
              If blnOK Then
                strListEntry = strListEntry & cboValue.Text
              Else
                MsgBox("Specify a valid value.", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "ARKIIS")
              End If
            Else
              blnOK = False
              MsgBox("Specify a valid value.", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "ARKIIS")
            End If
          Case Else
            strListEntry = strListEntry & cboValue.Text
        End Select
      End If


      ' A failed date or number check has already shown its message; the list stays unchanged and
      ' the filter is not marked modified.
      If blnOK Then
        lstConditions.Items.Add(strListEntry)
        ' Selecting the new line makes it the target of the bracket toolbar buttons, and lets
        ' SetToolBarStatus base the bracket-removal buttons on it.
        lstConditions.SelectedIndex = lstConditions.Items.Count - 1
        SetToolBarStatus()
        blnFilterModified = True
      End If


      Exit Sub
    Catch excep As Exception
      ErrorLog.ActiveErrorLogWriter.WriteToLog("frmAdvancedFilter", System.Reflection.MethodBase.GetCurrentMethod.Name, excep.Message)
    End Try
  End Sub

  Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
    Try
      Me.Close()
    Catch excep As Exception
      ErrorLog.ActiveErrorLogWriter.WriteToLog("frmAdvancedFilter", System.Reflection.MethodBase.GetCurrentMethod.Name, excep.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Validates and saves the filter, then for report windows rebuilds the report's query from what
  ''' was saved; power export is handed entirely to FilterOptionsforPowerExport. Otherwise the
  ''' active MDI child's form name sets the report type code used in every lookup. The filter is
  ''' saved through mobjFilterInfo and the child's filter list is refreshed. The column list, table
  ''' name and conditions are then read back from SavedFilters.src to compose a SELECT DISTINCT
  ''' statement, assigned to the child's ResultQuery.
  ''' </summary>
  Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

    Dim activeChild As Object

    Dim strFilterQuery As String
    Dim strQuery As String = String.Empty
    Dim intPos As Integer
    Dim row As Object
    Dim column As Object
    Dim adapter As OleDb.OleDbDataAdapter = Nothing
    Dim dsetAdvancedFilter As DataSet
    Dim strSelectCriteria As String

    Dim strFieldsListing As String = String.Empty

        Dim mydb As New DataBase()
        Dim FieldsList As String = String.Empty

    Dim tablename As String = String.Empty
        Dim fieldlist As String = String.Empty
        Dim connection As OleDb.OleDbConnection = Nothing
    Dim arkiisPathunutselect As String = String.Empty
    Dim selectquery As String = String.Empty

    Dim strCriteria As String = String.Empty
    Dim tabname As String = String.Empty

        Dim selectedtabname As String = String.Empty
        Dim intstring2 As Integer
        Dim intLen2 As Integer
        Try
            ' Disabled during the save so a second click cannot start another one; it is
            ' re-enabled on each exit path and in the Catch.
            cmdOK.Enabled = False
            txtFilterName.Text = Trim(txtFilterName.Text)
            If MainForm.IsPowerExport Then
                FilterOptionsforPowerExport()
                cmdOK.Enabled = True
                Exit Sub
            End If
            activeChild = MainForm.ActiveMdiChild
            ' The same name-to-code mapping appears in DeleteAdvancedFilterName: "5" for the
            ' built-in reports window, 3 for the custom reports window and "0" for anything else.
            ' The code is compared with [Report Type] in all the SQL below, and Option Strict Off
            ' lets the integer 3 be stored in the string.
            If activeChild.Name = "frmBuiltinReportsData" Then
                strSelectCriteria = "5"
                gAdvFilterInfo.ReportType = ReportTypeEnum.ReportTypeObjectBasedBuiltinReport
            ElseIf activeChild.Name = "frmCustomReportsData" Then
                strSelectCriteria = 3
                gAdvFilterInfo.ReportType = ReportTypeEnum.ReportTypeCustomReport
            Else
                strSelectCriteria = "0"
                gAdvFilterInfo.ReportType = ReportTypeEnum.ReportTypeWebSiteStandardReport
            End If

            ' Only an edit checks here for an empty name and validates before the FilterName is
            ' replaced.
            If Len(EditFilterName) Then
                If Len(txtFilterName.Text) = 0 Then
                    MsgBox("Filter name cannot be empty", MsgBoxStyle.Information, "ARKIIS")
                    cmdOK.Enabled = True
                    Exit Sub
                End If

                If Not IsValidFilter() Then
                    cmdOK.Enabled = True
                    Exit Sub
                End If
                ' With EditFilter set, FilterName is taken from EditFilterName, so the built-in
                ' overwrite prompt below compares the typed name with the name being edited.
                If gAdvFilterInfo.EditFilter Then
                    gAdvFilterInfo.FilterName = EditFilterName
                End If
            End If
            ' For an edit this repeats the check above on the same list, so it passes again; for a
            ' new filter it is the only check.
            If IsValidFilter() Then

                strCriteria = Trim(txtFilterName.Text)
                If gAdvFilterInfo.Mode = SavedFilter.SavedFilterModeEnum.SavedFilterModeEdit Then
                    If gAdvFilterInfo.FilterType = SavedFilter.FilterTypeEnum.FilterTypeAppDefinedObjectReportFilter Then
                        ' The overwrite prompt appears only in edit mode, for a filter of the
                        ' app-defined object report type, after conditions or fields changed. The
                        ' typed name must also match the current name, ignoring case. Answering No
                        ' clears EditFilterName, so the old filter is not deleted, and leaves the
                        ' dialog open for a new name.
                        If blnFilterModified = True Then
                            If LCase(gAdvFilterInfo.FilterName) = LCase(Trim(txtFilterName.Text)) Then
                                If MsgBox("You are about to modify a built-in filter. This operation cannot be undone. However, you can save a copy of this filter by specifying a different name." + vbCrLf + vbCrLf + "If you want to overwrite click Yes." + vbCrLf + "If you want to save this filter to a different name click No.", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "ARKIIS") = MsgBoxResult.No Then
                                    EditFilterName = String.Empty
                                    cmdOK.Enabled = True
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If
                    ' The name recorded in mobjFilterInfo is the one being edited, not the typed
                    ' name.
                    mobjFilterInfo.SetInfo(SavedFilter.FilterPropertyEnum.FilterPropertyFilterName, gAdvFilterInfo.FilterName)
                End If

                ' The old rows are removed before saving, so the saved filter, possibly under a
                ' new name, replaces the edited one rather than adding to it.
                If Len(EditFilterName) > 0 AndAlso gAdvFilterInfo.EditFilter Then
                    DeleteAdvancedFilterName()
                    EditFilterName = String.Empty
                End If

                ' After a successful save the filter's SQL is fetched into
                ' gAdvFilterInfo.DefaultSQLQuery and Me.Close() is called. Execution still
                ' continues below to build the query for the active child.
                If mobjFilterInfo.SaveFilter(strCriteria, lstConditions, cboSelectedFields, gAdvFilterInfo.FilterType) Then
                    mobjFilterInfo.GetSQLQueryOfFilter(strCriteria, gAdvFilterInfo.ReportID, SavedFilter.SavedFilterLookupField.SavedFilterLookupFieldReportID, gAdvFilterInfo.ReportType, gAdvFilterInfo.DefaultSQLQuery)
                    gAdvFilterInfo.FilterName = strCriteria
                    gAdvFilterInfo.IsDirty = True
                    cmdOK.Enabled = True
                    Me.Close()
                Else
                    cmdOK.Enabled = True
                    Exit Sub
                End If
            Else
                cmdOK.Enabled = True
                Exit Sub
            End If

            ' Reloads the saved filter names into the filter list of the matching report window;
            ' children with other names skip this.
            If activeChild.Name = "frmBuiltinReportsData" Then
                mydb.GetAdvancedFilterName(activeChild, frmBuiltinReportsData.cboAdvancedFilters)
            ElseIf activeChild.Name = "WebSites" Then
                mydb.GetAdvancedFilterName(activeChild, WebSites.cboAdvancedFilters)
            ElseIf activeChild.Name = "ApplicationPools" Then
                mydb.GetAdvancedFilterName(activeChild, ApplicationPools.cboAdvancedFilters)
            ElseIf activeChild.Name = "frmCustomReportsData" Then
                mydb.GetAdvancedFilterName(activeChild, frmCustomReportsData.cboAdvancedFilters)
            End If
            ' Each of these three counts must be non-zero: the report must have saved columns, and
            ' the named filter must have at least one field row and one table row. Otherwise the
            ' method returns with no query given to the child and IsCancelled left True.
            selectquery = "Select count ([Filter Name]) from tblSavedFilterColumnsList where [Report ID] = " & mydb.Quotes(activeChild.ReportID) & " AND [Report Type] = " & strSelectCriteria
            If mydb.NumberOfRecords(selectquery, "SavedFilters.src") = 0 Then
                cmdOK.Enabled = True
                Exit Sub
            End If

            selectquery = "Select count ([Field]) from tblSavedFilterColumnsList where [Report ID] = " & mydb.Quotes(activeChild.ReportID) & " AND [Report Type] = " & strSelectCriteria & " AND [Filter Name] = " & mydb.Quotes(txtFilterName.Text)

            If mydb.NumberOfRecords(selectquery, "SavedFilters.src") = 0 Then
                cmdOK.Enabled = True
                Exit Sub
            End If


            selectquery = "Select count ([Table Name]) from tblSavedFilterColumnsList where [Report ID] = " & mydb.Quotes(activeChild.ReportID) & " AND [Report Type] = " & strSelectCriteria & " AND [Filter Name] = " & mydb.Quotes(txtFilterName.Text)

            If mydb.NumberOfRecords(selectquery, "SavedFilters.src") = 0 Then
                cmdOK.Enabled = True
                Exit Sub
            End If


            ' The field list and table name are placed into the SELECT exactly as
            ' GetFieldNameAndTableNameforAdvancedFiltersorAnyExpression returns them. Custom
            ' report windows use their own _tableName instead of the stored table name.
            selectquery = "Select [Field] from tblSavedFilterColumnsList where [Filter Name] = " & mydb.Quotes(txtFilterName.Text) & " AND [Report ID] = " & mydb.Quotes(activeChild.ReportID) & " AND [Report Type] = " & strSelectCriteria
            strFieldsListing = mydb.GetFieldNameAndTableNameforAdvancedFiltersorAnyExpression(selectquery, "SavedFilters.src")


            If activeChild.Name = "frmCustomReportsData" Then
                tabname = activeChild._tableName
            Else
                selectquery = "Select [Table Name] from tblSavedFilterColumnsList where [Filter Name] = " & mydb.Quotes(txtFilterName.Text) & " AND [Report ID] = " & mydb.Quotes(activeChild.ReportID) & " AND [Report Type] = " & strSelectCriteria
                tabname = mydb.GetFieldNameAndTableNameforAdvancedFiltersorAnyExpression(selectquery, "SavedFilters.src")
            End If


            ' The query without the filter's conditions, with the child's
            ' advancedFilterWhereClause appended when it has one.
            If activeChild.advancedFilterWhereClause = String.Empty Then
                strQuery = "Select Distinct " & strFieldsListing & " from " & tabname
            Else
                strQuery = "Select Distinct " & strFieldsListing & " from " & tabname & " " & activeChild.advancedFilterWhereClause

            End If
            ' With no saved conditions the query is the same plain SELECT built just above.
            selectquery = "Select count ([Condition]) from tblSavedFilterConditions where [Report ID] = " & mydb.Quotes(activeChild.ReportID) & " AND [Report Type] = " & strSelectCriteria & " AND [Filter Name] = " & mydb.Quotes(txtFilterName.Text)
            If mydb.NumberOfRecords(selectquery, "SavedFilters.src") = 0 Then
                If activeChild.advancedFilterWhereClause = String.Empty Then
                    strQuery = "Select Distinct " & strFieldsListing & " from " & tabname
                Else
                    strQuery = "Select Distinct " & strFieldsListing & " from " & tabname & " " & activeChild.advancedFilterWhereClause
                End If
            Else
                ' Conditions are read directly through OleDb from SavedFilters.src in the startup
                ' folder, ordered by [Sno] so they are joined in the order they were listed.
                arkiisPathunutselect = Product.GetApplicationStartupPath
                arkiisPathunutselect = arkiisPathunutselect.TrimEnd("\") + "\" + "SavedFilters.src"
                selectquery = "Select [Condition] from tblSavedFilterConditions where [Filter Name]= " & mydb.Quotes(txtFilterName.Text) & " AND [Report ID]= " & mydb.Quotes(activeChild.ReportID) & " AND [Report Type] = " & strSelectCriteria & " ORDER BY [Sno]"

                If mydb.OpenConnection(connection, arkiisPathunutselect) Then
                    adapter = New OleDb.OleDbDataAdapter(selectquery, connection)
                    dsetAdvancedFilter = New DataSet
                    adapter.Fill(dsetAdvancedFilter, "AdvancedFilter")

                    ' Only the first column of each row is used, because of the Exit For; the
                    ' query selects only [Condition].
                    For Each row In dsetAdvancedFilter.Tables(0).Rows
                        For Each column In dsetAdvancedFilter.Tables(0).Columns

                            strFilterQuery = row(column).ToString
                            strCriteria = mydb.ParseFilterQuery(Trim(strFilterQuery))
                            ' A stored condition that does not begin with "AND " or "OR " is the
                            ' first line of the list. It gets the prefix " AND ( ", whose bracket
                            ' is closed by the ")" appended when strQuery is composed. For stored
                            ' lines "Size > 5" and "OR  Name = 'x'" with parsed forms p1 and p2,
                            ' FieldsList becomes "AND ( p1 p2" once trimmed.
                            intPos = InStr(Trim(strFilterQuery), "AND ")

                            If intPos <> 1 Then
                                intPos = InStr(Trim(strFilterQuery), "OR ")
                                If intPos <> 1 Then
                                    strCriteria = " AND ( " & strCriteria

                                End If
                            End If

                            ' For built-in reports the first bracketed name in the criterion is
                            ' swapped for the name ChangeFilterFieldName gives for the selected
                            ' tab. The span runs from the first "[" to the first "]". In "[Size] >
                            ' 5" these are at 1 and 6, so the length is 6 - (1 - 1) = 6 and the
                            ' text taken is "[Size]"; Replace then changes every occurrence of it.
                            If activeChild.Name = "frmBuiltinReportsData" Then

                                ' The selected tab is looked up for each condition and stored on
                                ' the child, as cboField_SelectedIndexChanged also does.
                                selectedtabname = mydb.GetSelectedTabName(activeChild.ReportID)

                                activeChild.SelectedTab = selectedtabname

                                strCriteria = Trim(strCriteria)
                                intstring2 = InStr(strCriteria, "[")
                                intLen2 = InStr(strCriteria, "]")

                                intLen2 = intLen2 - (intstring2 - 1)

                                tablename = Mid(strCriteria, intstring2, intLen2)
                                fieldlist = tablename

                                tablename = mydb.ChangeFilterFieldName(activeChild.SelectedTab, tablename, "")
                                strCriteria = Replace(strCriteria, fieldlist, tablename)

                                FieldsList = FieldsList & strCriteria & " "
                            Else
                                FieldsList = FieldsList & " " & strCriteria

                            End If

                            Exit For
                        Next
                    Next

                    ' Without an existing where clause, the leading AND or OR is dropped and
                    ' "where" is put in front. For example, "AND ( p1 p2" becomes "where  ( p1
                    ' p2", giving "... from T where  ( p1 p2)". With a where clause, the
                    ' conditions follow it with their leading AND kept.
                    If activeChild.advancedFilterWhereClause = String.Empty Then

                        If FieldsList.Trim.StartsWith("AND") Then
                            FieldsList = FieldsList.Trim.Remove(0, 3)
                            FieldsList = "where " & FieldsList
                        ElseIf FieldsList.Trim.StartsWith("OR") Then
                            FieldsList = FieldsList.Trim.Remove(0, 2)
                            FieldsList = "where " & FieldsList
                        End If

                        strQuery = "Select Distinct " & strFieldsListing & " from " & tabname & " " & FieldsList & ")"
                    Else
                        strQuery = "Select Distinct " & strFieldsListing & " from " & tabname & " " & activeChild.advancedFilterWhereClause & " " & FieldsList & ")"
                    End If

                End If
            End If

            ' Reaching here means the query was built; only this path clears IsCancelled.
            activeChild.ResultQuery = strQuery
            IsCancelled = False

            If activeChild.Name = "frmBuiltinReportsData" Then
                activeChild.IsFilterApplied = True
            End If
            cmdOK.Enabled = True
        Catch excep As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmAdvancedFilter", System.Reflection.MethodBase.GetCurrentMethod.Name, excep.Message)
            cmdOK.Enabled = True
        Finally
            ' The adapter and connection are released whatever path the method took; connection
            ' stays Nothing unless OpenConnection was reached.
            If adapter IsNot Nothing Then adapter.Dispose()
            If connection IsNot Nothing Then mydb.CloseConnection(connection)
            activeChild = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Initializes the dialog the first time it is activated in each showing. It builds
    ''' mobjFilterInfo from gAdvFilterInfo, then fills the field list, and in edit mode the existing
    ''' conditions too.
    ''' </summary>
    Private Sub frmFilter_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        Dim activeChild As Object
        Dim rstTable As Object
        Dim strCriteria As String
        Dim mydb As New DataBase()

        Try
            activeChild = MainForm.ActiveMdiChild
            ' Later activations, such as returning from frmFieldListSelection, stop here, so the
            ' lists and conditions are not reloaded over the user's edits.
            If mblnFormActivated Then Exit Sub
            mblnFormActivated = True
            Me.Refresh()
            Cursor.Current = Cursors.WaitCursor

            ' Copies the caller's settings into a new SavedFilter before the load calls below.
            mobjFilterInfo = New SavedFilter
            mobjFilterInfo.SetInfo(SavedFilter.FilterPropertyEnum.FilterPropertyAppPath, Product.GetApplicationStartupPath())
            mobjFilterInfo.SetInfo(SavedFilter.FilterPropertyEnum.FilterPropertyReportDatabaseName, gAdvFilterInfo.ReportDatabaseName)
            mobjFilterInfo.SetInfo(SavedFilter.FilterPropertyEnum.FilterPropertyReportTableName, gAdvFilterInfo.ReportTableName)
            mobjFilterInfo.SetInfo(SavedFilter.FilterPropertyEnum.FilterPropertyEditMode, gAdvFilterInfo.Mode)
            mobjFilterInfo.SetInfo(SavedFilter.FilterPropertyEnum.FilterPropertyReportID, gAdvFilterInfo.ReportID)
            mobjFilterInfo.SetInfo(SavedFilter.FilterPropertyEnum.FilterPropertySQLWhereClause, gAdvFilterInfo.SQLWhereClause)
            mobjFilterInfo.SetInfo(SavedFilter.FilterPropertyEnum.FilterPropertyDefaultSQLQuery, gAdvFilterInfo.DefaultSQLQuery)
            mobjFilterInfo.SetInfo(SavedFilter.FilterPropertyEnum.FilterPropertyFilterType, gAdvFilterInfo.FilterType)
            mobjFilterInfo.SetInfo(SavedFilter.FilterPropertyEnum.FilterPropertyReportType, gAdvFilterInfo.ReportType)

            ' In new mode under power export, the field list comes from
            ' frmFieldListSelection.FieldsList. It gets a "---Select Field---" placeholder at
            ' index 0 with item data -1, which cmdAdd_Click and cboField_SelectedIndexChanged
            ' treat as no field chosen. Otherwise SavedFilter loads fields from the caller's
            ' comma-separated list, with the custom report settings copied first.
            If (gAdvFilterInfo.Mode = SavedFilter.SavedFilterModeEnum.SavedFilterModeNew) Then
                If MainForm.IsPowerExport Then
                    rstTable = frmFieldListSelection.FieldsList
                    mydb.LoadFieldstoComboBoxObjects(rstTable, cboField)
                    cboField.Items.Insert(0, "---Select Field---")
                    SetItemData(cboField, 0, -1)
                Else
                    If gAdvFilterInfo.IsCustomReport Then
                        mobjFilterInfo.SetInfo(SavedFilter.FilterPropertyEnum.FilterPropertyCustomReportTempTableName, gAdvFilterInfo.CustomReportTempTableName)
                        mobjFilterInfo.SetInfo(SavedFilter.FilterPropertyEnum.FilterPropertyIsCustomReport, gAdvFilterInfo.IsCustomReport)
                    End If
                    mobjFilterInfo.LoadFieldsToCombo(cboField, gAdvFilterInfo.CommaSeparatedFieldsList)
                End If
            ElseIf (gAdvFilterInfo.Mode = SavedFilter.SavedFilterModeEnum.SavedFilterModeEdit) Then
                If MainForm.IsPowerExport = False Then

                    mobjFilterInfo.LoadFieldsToCombo(cboField, gAdvFilterInfo.CommaSeparatedFieldsList)
                    strCriteria = gAdvFilterInfo.FilterName
                    mobjFilterInfo.LoadFilterConditions(strCriteria, gAdvFilterInfo.ReportID, SavedFilter.SavedFilterLookupField.SavedFilterLookupFieldReportID, gAdvFilterInfo.ReportType, lstConditions)

                    SetToolBarStatus()
                    If lstConditions.Items.Count > 0 Then
                        cmdOR.Enabled = True
                    End If

                End If
            End If
            ' Selecting the first item raises cboField_SelectedIndexChanged, which loads the
            ' operators and values for it.
            If cboField.Items.Count > 0 Then cboField.SelectedIndex = 0


            Exit Sub
        Catch excep As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmAdvancedFilter", System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Description)
            Cursor.Current = Cursors.Default
        Finally
            Cursor.Current = Cursors.Default
            mydb = Nothing
            activeChild = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Runs before the first Activated. It clears the modified flag and the activation guard so
    ''' each showing starts fresh, and in edit mode shows the filter's current name.
    ''' </summary>
    Private Sub frmFilter_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

    Try
      blnFilterModified = False
      lblBanner.Text = DESCRIPTION
      mblnFormActivated = False
      If gAdvFilterInfo.Mode = SavedFilter.SavedFilterModeEnum.SavedFilterModeEdit Then
        txtFilterName.Text = gAdvFilterInfo.FilterName
        cboValue.Text = String.Empty
      End If
    Catch excep As Exception
      ErrorLog.ActiveErrorLogWriter.WriteToLog("frmAdvancedFilter", System.Reflection.MethodBase.GetCurrentMethod.Name, excep.Message)
    End Try
  End Sub


  ''' <summary>
  ''' Replaces the items of objComboBox with the elements of varFieldList, from index 0 to its upper
  ''' bound.
  ''' </summary>
  Public Function LoadFieldstoComboBoxforAdvancedFilter(ByVal varFieldList As Object, ByVal objComboBox As System.Windows.Forms.ComboBox) As Boolean
    Dim intCounter As Integer
        Try
            objComboBox.Items.Clear()
            For intCounter = 0 To UBound(varFieldList)
                objComboBox.Items.Add(varFieldList(intCounter))
            Next
        Catch excep As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmAdvancedFilter", System.Reflection.MethodBase.GetCurrentMethod.Name, excep.Message)
        End Try
    End Function

    ''' <summary>
    ''' Opens frmFieldListSelection modally with the currently selected columns. IsDirty is cleared
    ''' first, so if it is True when the dialog returns, the selection changed and the filter counts
    ''' as modified. With no selected fields the array is New Object(-1), an empty array.
    ''' </summary>
    Private Sub cmdSelectFields_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelectFields.Click
        Dim intCounter As Short
        Dim aryObjects As Object
        Try
            aryObjects = New Object(cboSelectedFields.Items.Count - 1) {}
            frmFieldListSelection.lstFields.Items.Clear()
            For intCounter = 0 To cboSelectedFields.Items.Count - 1
                aryObjects(intCounter) = cboSelectedFields.Items(intCounter).ToString
            Next
            gAdvFilterInfo.SelectedFieldsList = aryObjects
            gAdvFilterInfo.IsDirty = False
            frmFieldListSelection.gAdvFilterInfo = gAdvFilterInfo
            frmFieldListSelection.ShowDialog()
            Me.Refresh()
            If gAdvFilterInfo.IsDirty Then
                blnFilterModified = True
            End If
            If Not IsNothing(aryObjects) Then
                aryObjects = Nothing
            End If
        Catch excep As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmAdvancedFilter", System.Reflection.MethodBase.GetCurrentMethod.Name & "-cmdSelectedfields", Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' Joins the field names with commas and hands the string to mobjFilterInfo.LoadFieldsToCombo,
    ''' then selects the first item. For {"A","B"} the loop gives "A,B," and the trailing comma is
    ''' cut to "A,B"; an empty array gives an empty string.
    ''' </summary>
    Private Sub LoadAllFieldsToCombo(ByRef objCombo As Object, ByRef varFields As Object)

        Dim intCounter As Short
        Dim strFieldsList As String
        Try
            strFieldsList = String.Empty
            For intCounter = 0 To UBound(varFields)
                strFieldsList = strFieldsList & "" & varFields(intCounter) & ","
            Next
            If Len(strFieldsList) > 0 Then strFieldsList = Strings.Left(strFieldsList, Len(strFieldsList) - 1)
            mobjFilterInfo.LoadFieldsToCombo(objCombo, strFieldsList)
            If objCombo.Items.Count > 0 Then
                objCombo.SelectedItem = objCombo.Items.Item(0)
            End If

        Catch excep As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmAdvancedFilter", System.Reflection.MethodBase.GetCurrentMethod.Name, excep.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reacts to a new field choice; the placeholder (item data -1) clears the operator and value
    ''' lists. Otherwise the value list is loaded when gAdvFilterInfo.LoadFieldValues is set, and
    ''' the field's item data is set for power export. The operators matching that item data are
    ''' then loaded and the first one selected.
    ''' </summary>
    Private Sub cboField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboField.SelectedIndexChanged

        Cursor.Current = Cursors.WaitCursor
        Dim strResult() As String


        Try
            If GetItemData((cboField), cboField.SelectedIndex) <> -1 Then
                Dim tablename As String = String.Empty
                Dim servername As String = String.Empty
                Dim filterFieldName As String = String.Empty
                Dim mydb As New DataBase
                Dim activeChild As Object
                Try
                    activeChild = MainForm.ActiveMdiChild
                    cboValue.Text = ""
                    If gAdvFilterInfo.LoadFieldValues Then
                        If Not MainForm.IsPowerExport Then
                            ' Built-in report windows map the field through ChangeFilterFieldName
                            ' for the listed tabs; other tabs and windows use the field text and
                            ' the child's TableNameforSelectedField. The table name goes to
                            ' mobjFilterInfo. For the listed tabs, the server-name column is
                            ' qualified by the second space-separated word of tablename after the
                            ' ChangeFilterFieldName call: for "T1 a", servername is "a.[Server
                            ' name]".
                            If activeChild.Name = "frmBuiltinReportsData" Then
                                Dim selectedtabname As String = String.Empty
                                selectedtabname = mydb.GetSelectedTabName(activeChild.ReportID)
                                activeChild.SelectedTab = selectedtabname
                                Dim selectedtab As Object = activeChild.SelectedTab
                                If selectedtab = "ASP" OrElse selectedtab = "Compilation" OrElse selectedtab = "VirASP" OrElse selectedtab = "VirCompilation" OrElse selectedtab = "Recycling" Then
                                    filterFieldName = mydb.ChangeFilterFieldName(activeChild.SelectedTab, cboField.Text, tablename)
                                    mobjFilterInfo.SetInfo(SavedFilter.FilterPropertyEnum.FilterPropertyReportTableNameChanged, tablename)
                                    strResult = Split(Trim(tablename), " ")
                                    servername = strResult(1) & ".[Server name]"
                                ElseIf selectedtab = "Authentication" OrElse selectedtab = "Providers" OrElse selectedtab = "VirAuthentication" OrElse selectedtab = "VirProviders" Then
                                    filterFieldName = mydb.ChangeFilterFieldName(activeChild.SelectedTab, cboField.Text, tablename)
                                    mobjFilterInfo.SetInfo(SavedFilter.FilterPropertyEnum.FilterPropertyReportTableNameChanged, tablename)
                                    strResult = Split(Trim(tablename), " ")
                                    servername = strResult(1) & ".[Server name]"
                                Else
                                    filterFieldName = cboField.Text
                                    tablename = activeChild.TableNameforSelectedField
                                    mobjFilterInfo.SetInfo(SavedFilter.FilterPropertyEnum.FilterPropertyReportTableNameChanged, tablename)
                                    servername = "[Server name]"
                                End If
                            Else
                                filterFieldName = cboField.Text
                                mobjFilterInfo.SetInfo(SavedFilter.FilterPropertyEnum.FilterPropertyReportTableNameChanged, activeChild.TableNameforSelectedField)
                                servername = "[Server name]"

                            End If
                            mobjFilterInfo.LoadFieldValuesToCombo(cboValue, filterFieldName, servername)
                        End If
                    End If

                    ' Power export fields have no stored type, so one is chosen from the name
                    ' without brackets: 4 when mydb.IsNumeric accepts it, otherwise 202. This must
                    ' happen before the operators load, since they use the item data, and it
                    ' decides how cmdAdd_Click checks and writes the value.
                    If MainForm.IsPowerExport Then

                        Dim fieldname As String = String.Empty
                        fieldname = cboField.SelectedItem.ToString
                        fieldname = Replace(fieldname, "[", "")
                        fieldname = Replace(fieldname, "]", "")
                        If mydb.IsNumeric(fieldname) Then
                            SetItemData((cboField), cboField.SelectedIndex, 4)
                        Else
                            SetItemData((cboField), cboField.SelectedIndex, 202)
                        End If
                    End If

                    mobjFilterInfo.LoadFilterOperatorsToCombo(cboOperator, CType(GetItemData((cboField), cboField.SelectedIndex), Short))

                Catch excep As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("frmAdvancedFilter", System.Reflection.MethodBase.GetCurrentMethod.Name, excep.Message)
                Finally
                    mydb = Nothing
                    activeChild = Nothing
                End Try
            Else
                cboOperator.Items.Clear()
                cboValue.Items.Clear()
            End If
            Cursor.Current = Cursors.Default

            If cboOperator.Items.Count > 0 Then
                cboOperator.SelectedIndex = 0
            End If

        Catch excep As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmAdvancedFilter", System.Reflection.MethodBase.GetCurrentMethod.Name, excep.Message)
        End Try

    End Sub
    ''' <summary>
    ''' A close with CloseReason.None clears gAdvFilterInfo.IsDirty. The Cancel value is read and
    ''' written back unchanged, so closing is never blocked here.
    ''' </summary>
    Private Sub frmFilter_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            Dim Cancel As Boolean = eventArgs.Cancel
            Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
            If UnloadMode = System.Windows.Forms.CloseReason.None Then
                gAdvFilterInfo.IsDirty = False
            End If
            eventArgs.Cancel = Cancel
        Catch excep As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmAdvancedFilter", System.Reflection.MethodBase.GetCurrentMethod.Name, excep.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Releases mobjFilterInfo, so the next showing relies on Activated to create a new one.
    ''' Outside power export it also refreshes the advanced filter list on frmBuiltinReportsData.
    ''' </summary>
    Private Sub frmFilter_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            Dim strfilter As String = String.Empty
            gAdvFilterInfo.IsDirty = False
            mobjFilterInfo = Nothing
      If Not MainForm.IsPowerExport Then
        frmBuiltinReportsData.GetAdvancedFilterName()
      End If
        Catch excep As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmAdvancedFilter", System.Reflection.MethodBase.GetCurrentMethod.Name, excep.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clicking a line updates which bracket-removal buttons apply to it.
    ''' </summary>
    Private Sub lstConditions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstConditions.Click
        Try
            SetToolBarStatus()
        Catch excep As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmAdvancedFilter", System.Reflection.MethodBase.GetCurrentMethod.Name, excep.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Edits lstConditions from the toolbar, chosen by item name, with the first line as the target
    ''' when nothing is selected. Opening brackets go after the four-character prefix of later
    ''' lines, so "AND Size &gt; 5" becomes "AND (Size &gt; 5"; the first line simply gets a leading
    ''' "(". "delopen" and "delclose" remove one bracket only if one is at that spot.
    ''' SetToolBarStatus disables these items when the list is empty.
    ''' </summary>
    Private Sub tbrFilter_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles open.Click, closeFilter.Click, delopen.Click, delclose.Click, delete.Click, clear.Click
        Dim intSelectedItem As Short
    Dim msgCriterion As String
    Dim Button As System.Windows.Forms.ToolStripItem
        Try
            Button = eventSender
            intSelectedItem = lstConditions.SelectedIndex
            If intSelectedItem = -1 Then intSelectedItem = 0
            msgCriterion = GetItemString((lstConditions), intSelectedItem)
            Select Case Button.Name
                Case "open"
                    If intSelectedItem = 0 Then
                        msgCriterion = "(" & msgCriterion
                    Else
                        msgCriterion = Strings.Left(msgCriterion, 4) & "(" & Mid(msgCriterion, 5)
                    End If
                    SetItemString((lstConditions), intSelectedItem, msgCriterion)

                Case "closeFilter"
                    SetItemString((lstConditions), intSelectedItem, msgCriterion & ")")

                Case "delopen"
                    If intSelectedItem = 0 Then
                        If Strings.Left(msgCriterion, 1) = "(" Then msgCriterion = Mid(msgCriterion, 2)
                    Else
                        If Mid(msgCriterion, 5, 1) = "(" Then msgCriterion = Strings.Left(msgCriterion, 4) & Mid(msgCriterion, 6)
                    End If
                    SetItemString((lstConditions), intSelectedItem, msgCriterion)

                Case "delclose"
                    If Strings.Right(msgCriterion, 1) = ")" Then SetItemString((lstConditions), intSelectedItem, Strings.Left(msgCriterion, Len(msgCriterion) - 1))

                Case "delete"
                    ' Unlike the bracket buttons, delete acts only on an actual selection, not on
                    ' the first line by default.
                    If lstConditions.Items.Count > 0 And lstConditions.SelectedIndex >= 0 Then lstConditions.Items.RemoveAt(lstConditions.SelectedIndex)

                Case "clear"
                    lstConditions.Items.Clear()
                    lstConditions.Refresh()

            End Select


            ' Every button marks the filter modified, even when the click left the text unchanged.
            SetToolBarStatus()
            blnFilterModified = True
        Catch excep As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmAdvancedFilter", System.Reflection.MethodBase.GetCurrentMethod.Name, excep.Message)
        End Try
    End Sub
  ''' <summary>
  ''' Sets the Add/OR captions and the toolbar items from the list. An empty list offers only
  ''' "&amp;Add to Filter" with OR disabled, while a non-empty list offers AND and OR. Removing a
  ''' bracket is enabled only when the targeted line has one where tbrFilter_ButtonClick looks for
  ''' it: position 1 for the first line or no selection, position 5 otherwise.
  ''' </summary>
  Public Sub SetToolBarStatus()
        Dim indx As Short

        Dim strCriteria As String
        Try
            indx = lstConditions.SelectedIndex
            If lstConditions.Items.Count > 0 Then
                cmdAdd.Text = ("&AND to Filter")
                cmdOR.Text = ("&OR to Filter")
                cmdAdd.Enabled = True
                cmdOR.Enabled = True
            Else
                cmdAdd.Enabled = False
                cmdAdd.Enabled = True
                cmdOR.Enabled = False
                cmdAdd.Text = ("&Add to Filter")
            End If

            tbrFilter.Items.Item("clear").Enabled = lstConditions.Items.Count > 0
            tbrFilter.Items.Item("delete").Enabled = lstConditions.Items.Count > 0
            tbrFilter.Items.Item("open").Enabled = lstConditions.Items.Count > 0
            tbrFilter.Items.Item("closeFilter").Enabled = lstConditions.Items.Count > 0

            If lstConditions.Items.Count = 0 Then
                tbrFilter.Items.Item("delclose").Enabled = False
                tbrFilter.Items.Item("delopen").Enabled = False
            Else
                ' With no selection the first line is checked, matching the default target of the
                ' toolbar buttons.
                strCriteria = CType(IIf(indx = -1, GetItemString((lstConditions), 0), GetItemString((lstConditions), indx)), String)
                If indx <= 0 Then
                    tbrFilter.Items.Item("delopen").Enabled = Strings.Left(strCriteria, 1) = "("
                Else
                    tbrFilter.Items.Item("delopen").Enabled = Mid(strCriteria, 5, 1) = "("
                End If
                tbrFilter.Items.Item("delclose").Enabled = Strings.Right(strCriteria, 1) = ")"
            End If


        Catch excep As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmAdvancedFilter", System.Reflection.MethodBase.GetCurrentMethod.Name, excep.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Checks the conditions before saving, showing a message and returning False on failure. For
    ''' each line it strips the four-character prefix (except on the first line), counts and strips
    ''' leading "(" and trailing ")", and flags the line if what remains starts with AND or OR.
    ''' Counting stops at the first flagged line. Mismatched totals report missing brackets;
    ''' otherwise a flag reports an invalid expression. "(Size &gt; 5" and "OR  Name = 'x')" give
    ''' one of each and pass, as does an empty list.
    ''' </summary>
    Public Function IsValidFilter() As Boolean
        Dim blnFieldChecked As Boolean
        Dim intCounter As Short
        Dim strCriteria As String
        Dim intNoOpen As Short
        Dim intNoClose As Short
        Try
            For intCounter = 0 To lstConditions.Items.Count - 1
                If blnFieldChecked = False Then
                    strCriteria = GetItemString((lstConditions), intCounter)
                    If intCounter <> 0 Then strCriteria = Mid(strCriteria, 5)
                    While (Strings.Left(strCriteria, 1) = "(")
                        intNoOpen = intNoOpen + 1
                        strCriteria = Mid(strCriteria, 2)
                    End While
                    If Strings.Left(strCriteria, 3) = "AND" Then
                        blnFieldChecked = True
                    ElseIf Strings.Left(strCriteria, 2) = "OR" Then
                        blnFieldChecked = True
                    End If
                    While (Strings.Right(strCriteria, 1) = ")")
                        intNoClose = intNoClose + 1
                        strCriteria = Strings.Left(strCriteria, Len(strCriteria) - 1)
                    End While
                End If
            Next
            If intNoOpen <> intNoClose Then
                MsgBox("Missing brackets in filter expression", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "ARKIIS")
                IsValidFilter = False
            ElseIf blnFieldChecked Then
                MsgBox("The filter expression is invalid.", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "ARKIIS")
                IsValidFilter = False
            Else
                IsValidFilter = True

            End If
        Catch excep As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmAdvancedFilter", System.Reflection.MethodBase.GetCurrentMethod.Name, excep.Message)
        End Try
    End Function

    ''' <summary>
    ''' Allows only digits, ASCII letters, space and backspace (code 8) in the filter name, and
    ''' refuses a space while the trimmed name is empty, so a name cannot start with spaces. Any
    ''' other key beeps and is discarded by setting KeyChar to ChrW(0).
    ''' </summary>
    Private Sub txtFilterName_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtFilterName.KeyPress

        Try
            If (eventArgs.KeyChar >= "0"c And eventArgs.KeyChar <= "9"c) Or AscW(eventArgs.KeyChar) = 8 Or (eventArgs.KeyChar = " "c) Or (eventArgs.KeyChar >= "A"c And eventArgs.KeyChar <= "Z"c) Or (eventArgs.KeyChar >= "a"c And eventArgs.KeyChar <= "z"c) Then

                If eventArgs.KeyChar = " "c Then
                    If Trim(txtFilterName.Text) = String.Empty Then
                        Beep()
                        txtFilterName.Focus()
                        eventArgs.KeyChar = ChrW(0)
                    End If
                End If
            Else
                Beep()
                txtFilterName.Focus()
                eventArgs.KeyChar = ChrW(0)
            End If

        Catch excep As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod.Name, excep.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Empties every list and text box, and resets the toolbar to its empty state through
    ''' SetToolBarStatus.
    ''' </summary>
    Public Sub ResetAll()
        Try
            cboField.Items.Clear()
            cboOperator.Items.Clear()
            cboValue.Items.Clear()
            lstConditions.Items.Clear()
            cboField.Text = ""
            cboOperator.Text = ""
            cboValue.Text = ""
            txtFilterName.Text = ""
            SetToolBarStatus()
        Catch excep As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmAdvancedFilter", System.Reflection.MethodBase.GetCurrentMethod.Name, excep.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Enables both AND and OR regardless of the list. With conditions present it enables the
    ''' clear, delete and bracket-adding items but leaves the bracket-removal items as they were;
    ''' with none it falls back to SetToolBarStatus.
    ''' </summary>
    Public Sub EditAll()
        Try

            cmdAdd.Enabled = True
            cmdOR.Enabled = True
            cmdAdd.Text = "&AND to Filter"
            cmdOR.Text = "&OR to Filter"
            If lstConditions.Items.Count <> 0 Then

                tbrFilter.Items.Item("clear").Enabled = True
                tbrFilter.Items.Item("delete").Enabled = True
                tbrFilter.Items.Item("open").Enabled = True
                tbrFilter.Items.Item("closeFilter").Enabled = True

            Else
                SetToolBarStatus()
            End If
        Catch excep As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmAdvancedFilter", System.Reflection.MethodBase.GetCurrentMethod.Name, excep.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Removes the filter named EditFilterName for the active child's report from the three saved
    ''' filter tables, using the same report type codes as cmdOK_Click. If tblSavedFilters has no
    ''' matching row, it returns without touching the other two tables.
    ''' </summary>
    Public Sub DeleteAdvancedFilterName()
        Dim strSelectCriteria As String

        Dim strCondition As String
        Dim mymainform As Object
        Dim mydb As New DataBase
        Try
            mymainform = MainForm.ActiveMdiChild
            If mymainform.Name = "frmBuiltinReportsData" Then
                strSelectCriteria = "5"
            ElseIf mymainform.Name = "frmCustomReportsData" Then
                strSelectCriteria = 3
            Else
                strSelectCriteria = "0"
            End If
            strCondition = "Select count([Filter Name]) from tblSavedFilters where [Filter Name] = " & mydb.Quotes(EditFilterName) & " AND [Report ID] = " & mydb.Quotes(mymainform.ReportID) & " AND [Report Type] = " & strSelectCriteria
            If mydb.NumberOfRecords(strCondition, "SavedFilters.src") = 0 Then Exit Sub
            strCondition = "Delete * from tblSavedFilters where [Filter Name] = " & mydb.Quotes(EditFilterName) & " AND [Report ID] = " & mydb.Quotes(mymainform.ReportID) & " AND [Report Type] = " & strSelectCriteria
            mydb.DeleteRecord(strCondition, "SavedFilters.src", "")
            strCondition = "Delete * from tblSavedFilterConditions where [Filter Name] = " & mydb.Quotes(EditFilterName) & " AND [Report ID] = " & mydb.Quotes(mymainform.ReportID) & " AND [Report Type] = " & strSelectCriteria
            mydb.DeleteRecord(strCondition, "SavedFilters.src", "")
            strCondition = "Delete * from tblSavedFilterColumnsList where [Filter Name] = " & mydb.Quotes(EditFilterName) & " AND [Report ID] = " & mydb.Quotes(mymainform.ReportID) & " AND [Report Type] = " & strSelectCriteria
            mydb.DeleteRecord(strCondition, "SavedFilters.src", "")
        Catch excep As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmAdvancedFilter", System.Reflection.MethodBase.GetCurrentMethod.Name, excep.Message)
        Finally
            mymainform = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' The same deletion as DeleteAdvancedFilterName, but the report ID and type come from
    ''' gAdvFilterInfo, whose ReportType FilterOptionsforPowerExport sets before calling it.
    ''' </summary>
    Public Sub DeleteAdvancedFilterNameforPowerExport()
        Dim strCondition As String

        Dim mydb As New DataBase
        Dim strSelectCriteria As String = String.Empty
        Try
            strCondition = "Select count([Filter Name]) from tblSavedFilters where [Filter Name] = " & mydb.Quotes(EditFilterName) & " AND [Report ID] = " & mydb.Quotes(gAdvFilterInfo.ReportID) & " AND [Report Type] = " & gAdvFilterInfo.ReportType
            If mydb.NumberOfRecords(strCondition, "SavedFilters.src") = 0 Then Exit Sub
            strCondition = "Delete * from tblSavedFilters where [Filter Name] = " & mydb.Quotes(EditFilterName) & " AND [Report ID] = " & mydb.Quotes(gAdvFilterInfo.ReportID) & " AND [Report Type] = " & gAdvFilterInfo.ReportType
            mydb.DeleteRecord(strCondition, "SavedFilters.src", "")
            strCondition = "Delete * from tblSavedFilterConditions where [Filter Name] = " & mydb.Quotes(EditFilterName) & " AND [Report ID] = " & mydb.Quotes(gAdvFilterInfo.ReportID) & " AND [Report Type] = " & gAdvFilterInfo.ReportType
            mydb.DeleteRecord(strCondition, "SavedFilters.src", "")
            strCondition = "Delete * from tblSavedFilterColumnsList where [Filter Name] = " & mydb.Quotes(EditFilterName) & " AND [Report ID] = " & mydb.Quotes(gAdvFilterInfo.ReportID) & " AND [Report Type] = " & gAdvFilterInfo.ReportType
            mydb.DeleteRecord(strCondition, "SavedFilters.src", "")
        Catch excep As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmAdvancedFilter", System.Reflection.MethodBase.GetCurrentMethod.Name, excep.Message)
        Finally
            mydb = Nothing
        End Try

    End Sub
    ''' <summary>
    ''' Deletes the power export filter named EditFilterName after a Yes/No prompt. Yes removes its
    ''' rows from all three tables, sets Isdeletepowerexportfilter and hides the form rather than
    ''' closing it; No only clears the flag. Nothing is asked when tblSavedFilters has no matching
    ''' row.
    ''' </summary>
    Public Sub DeletebycmdDeleteforPowerExport()
        Dim strCondition As String

        Dim mydb As New DataBase
        Dim strSelectCriteria As String = String.Empty
        Try
            strCondition = "Select count([Filter Name]) from tblSavedFilters where [Filter Name] = " & mydb.Quotes(EditFilterName) & " AND [Report ID] = " & mydb.Quotes(gAdvFilterInfo.ReportID) & " AND [Report Type] = " & gAdvFilterInfo.ReportType
            If mydb.NumberOfRecords(strCondition, "SavedFilters.src") = 0 Then Exit Sub
            If MessageBox.Show("Are you sure want to delete the  " & mydb.Quotes(EditFilterName), "Delete Filter", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                strCondition = "Delete * from tblSavedFilters where [Filter Name] = " & mydb.Quotes(EditFilterName) & " AND [Report ID] = " & mydb.Quotes(gAdvFilterInfo.ReportID) & " AND [Report Type] = " & gAdvFilterInfo.ReportType
                mydb.DeleteRecord(strCondition, "SavedFilters.src", "")
                strCondition = "Delete * from tblSavedFilterConditions where [Filter Name] = " & mydb.Quotes(EditFilterName) & " AND [Report ID] = " & mydb.Quotes(gAdvFilterInfo.ReportID) & " AND [Report Type] = " & gAdvFilterInfo.ReportType
                mydb.DeleteRecord(strCondition, "SavedFilters.src", "")
                strCondition = "Delete * from tblSavedFilterColumnsList where [Filter Name] = " & mydb.Quotes(EditFilterName) & " AND [Report ID] = " & mydb.Quotes(gAdvFilterInfo.ReportID) & " AND [Report Type] = " & gAdvFilterInfo.ReportType
                mydb.DeleteRecord(strCondition, "SavedFilters.src", "")
                Isdeletepowerexportfilter = True
                Me.Visible = False
            Else
                Isdeletepowerexportfilter = False
            End If


        Catch excep As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmAdvancedFilter", System.Reflection.MethodBase.GetCurrentMethod.Name, excep.Message)
        Finally
            mydb = Nothing

        End Try

    End Sub
    ''' <summary>
    ''' Power export version of the OK path: it sets the report type from the MainForm flags,
    ''' validates, and confirms overwriting a built-in filter. It then maps built-in column names,
    ''' replaces the edited filter and saves. cmdOK_Click ignores the return value; success shows in
    ''' IsFilterSavedForPowerExport, PowerExportFilterName, IsSavedfilter and SavedFilterName, and
    ''' PowerExportFilterName is cleared at the start.
    ''' </summary>
    Public Function FilterOptionsforPowerExport() As Boolean
        Dim strCriteria As String = String.Empty
        Dim i As Integer = 0
        Dim mydb As New DataBase
        Dim fieldcount As Integer
        Dim selectedtabname As String = String.Empty
        Dim strSelectCriteria As String
        Try
            PowerExportFilterName = String.Empty

            ' The MainForm flags pick the report type in order: built-in power export first, then
            ' custom reports, else the web site standard type.
            If MainForm.IsBuiltinPowerExport Then
                strSelectCriteria = 5
                gAdvFilterInfo.ReportType = ReportTypeEnum.ReportTypeObjectBasedBuiltinReport
            ElseIf MainForm.IsCustomReports Then
                strSelectCriteria = 3
                gAdvFilterInfo.ReportType = ReportTypeEnum.ReportTypeCustomReport
            Else
                strSelectCriteria = 0
                gAdvFilterInfo.ReportType = ReportTypeEnum.ReportTypeWebSiteStandardReport
            End If
            ' The filter is saved under this report type, the one the wizard and the task runner look up.
            mobjFilterInfo.SetInfo(SavedFilter.FilterPropertyEnum.FilterPropertyReportType, gAdvFilterInfo.ReportType)

            If Len(txtFilterName.Text) = 0 Then
                MsgBox("Filter name cannot be empty", MsgBoxStyle.Information, "ARKIIS")
                Exit Function
            End If
            If Not IsValidFilter() Then
                Exit Function
            End If
            If gAdvFilterInfo.EditFilter Then
                gAdvFilterInfo.FilterName = EditFilterName
            End If

            If IsValidFilter() Then
                strCriteria = Trim(txtFilterName.Text)
                If gAdvFilterInfo.Mode = SavedFilter.SavedFilterModeEnum.SavedFilterModeEdit Then
                    If gAdvFilterInfo.FilterType = SavedFilter.FilterTypeEnum.FilterTypeAppDefinedObjectReportFilter Then
                        If blnFilterModified = True Then
                            If LCase(gAdvFilterInfo.FilterName) = LCase(Trim(txtFilterName.Text)) Then
                                If MsgBox("You are about to modify a built-in filter. This operation cannot be undone. However, you can save a copy of this filter by specifying a different name." + vbCrLf + vbCrLf + "If you want to overwrite click Yes." + vbCrLf + "If you want to save this filter to a different name click No.", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "ARKIIS") = MsgBoxResult.No Then
                                    EditFilterName = String.Empty
                                    Exit Function
                                End If
                            End If
                        End If
                    End If
                    mobjFilterInfo.SetInfo(SavedFilter.FilterPropertyEnum.FilterPropertyFilterName, gAdvFilterInfo.FilterName)
                End If
                ' For built-in power export, each selected column is renamed through
                ' ChangeFilterFieldName for the tab found from BuiltinPowerReportsID.
                ' cmdSelectedFields is then reloaded with the renamed list before SaveFilter
                ' stores it; if no tab name is found, the columns are saved unchanged.
                If MainForm.IsBuiltinPowerExport Then
                    selectedtabname = mydb.GetSelectedTabName(BuiltinPowerReportsID)
                    If selectedtabname <> String.Empty Then

                        i = 0

                        fieldcount = cboSelectedFields.Items.Count
                        ' Sized to the item count so every selected column has a slot; with no
                        ' items it is an empty array.
                        Dim fields(fieldcount - 1) As String
                        For Each item As String In cboSelectedFields.Items

                            fields(i) = mydb.ChangeFilterFieldName(selectedtabname, item, "")
                            i += 1
                        Next
                        mydb.LoadFieldstoComboBoxforAdvancedFilter(fields, cboSelectedFields)

                    End If
                End If
                If Len(EditFilterName) > 0 AndAlso gAdvFilterInfo.EditFilter Then
                    DeleteAdvancedFilterNameforPowerExport()
                    EditFilterName = String.Empty
                End If
                ' Closing does not end the method, so the saved-filter flags below are still set
                ' after Me.Close(). If SaveFilter returns False, none of the result fields are
                ' set.
                If mobjFilterInfo.SaveFilter(strCriteria, lstConditions, cboSelectedFields, gAdvFilterInfo.FilterType) Then
                    mobjFilterInfo.GetSQLQueryOfFilter(strCriteria, gAdvFilterInfo.ReportID, SavedFilter.SavedFilterLookupField.SavedFilterLookupFieldReportID, gAdvFilterInfo.ReportType, gAdvFilterInfo.DefaultSQLQuery)
                    gAdvFilterInfo.FilterName = strCriteria
                    gAdvFilterInfo.IsDirty = True
                    PowerExportFilterName = Trim(txtFilterName.Text)
                    IsFilterSavedForPowerExport = True
                    Me.Close()
                    IsSavedfilter = True
                    SavedFilterName = strCriteria
                End If

                Exit Function
            End If

        Catch excep As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmAdvancedFilter", System.Reflection.MethodBase.GetCurrentMethod.Name, excep.Message)
            mydb = Nothing
        Finally
            mydb = Nothing
        End Try
    End Function
  ''' <summary>
  ''' Because the Activated handler is guarded by mblnFormActivated, a later Activated from a window
  ''' manager after this call does not repeat the setup.
  ''' </summary>
  Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
      ' Mono raises Activated only through a window manager, and xvfb-run has none: a dialog that
      ' is not the active form when it is shown gets its Activated here, before Shown as on Windows.
      If Not Object.ReferenceEquals(Form.ActiveForm, Me) Then OnActivated(System.EventArgs.Empty)
      MyBase.OnShown(e)
  End Sub
  ''' <summary>
  ''' Leaves the value box empty when the dialog first appears, after Load and the first Activated
  ''' have run.
  ''' </summary>
  Private Sub frmAdvancedFilter_Shown(sender As System.Object, e As System.EventArgs) Handles MyBase.Shown
    cboValue.Text = ""
  End Sub
  ''' <summary>
  ''' Runs the confirmed deletion of the power export filter named EditFilterName.
  ''' </summary>
  Private Sub cmdDelete_Click(sender As System.Object, e As System.EventArgs)
    DeletebycmdDeleteforPowerExport()
  End Sub
End Class

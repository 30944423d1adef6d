' Builds and shows a built-in ASP.NET settings report for one server in an MDI child grid form.
' The selected tab picks a table, or a set of joined tables for Compilation and Providers, and the
' caller's field list becomes a SELECT DISTINCT query filtered on the server name. If the chosen
' table has no rows for that server, a ProcessStatusUpdater is started before the grid is loaded.
' Any quick or advanced filter saved for the report ID in the global database then replaces the
' plain query and is restored into the form's filter controls. The result and the query context go
' onto the form's properties, so the form can later refresh and filter on its own.
Option Strict Off
Option Explicit On

Imports Pelvera.ARKIIS.UIManagement
Imports Microsoft.Web.Administration
Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Application.Logging

Partial Public Class WebSites
    Inherits System.Windows.Forms.Form
    Implements Common.IToolBarUpdate
    Implements Common.IWebSitesInfo
    Implements Common.IFavoriteGroupsInfo

    ''' <summary>
    ''' fieldName is the caller's comma-separated column list; for Compilation and Providers it
    ''' holds up to three groups separated by "/", one group per joined table in order. The function
    ''' returns True only when the form is shown; on any exception it logs and returns the default
    ''' False.
    ''' </summary>
    Public Function DisplayASPdotNETSettingsforBuiltinReports(ByVal selectedTab As String, ByVal serverCollection As String, ByVal fieldName As String) As Boolean
        'This function displays the ASP.NET Security reports data
        Dim objDatabase As New Common.DataBase
        Dim bFound As Boolean
        Dim bAdvancedfilterApplied As Boolean
        Dim bQuickFilter As Boolean
        Dim sWhereClause As String = String.Empty
        Dim lngLeftCondIndex As Integer
        Dim lngRightConDindex As Integer
        Dim activeChild As Object
        Dim objUIManagement As UIManagement.Common
        Dim tempReportID As String = ""
        Dim arrfield() As String = Nothing
        Dim arrReportName() As String
        Dim arrReportID() As String
        Dim strWhereclause As String = String.Empty
        Dim iReport As Integer
        Dim i As Integer
        Dim ifield As Integer
        Dim separatedTableIndex As String = ""
        Dim selectedFields As String = ""
        Dim selectedTable As String = ""
        Dim selectedTableString As String = ""
        Dim tempIndex1 As String = ""
        Dim tempIndex2 As String = ""
        Dim filterCondtion As String
        Dim filterFieldName As String
        Dim operatorValue As String
        Dim value As String
        Dim advancedFilterName As String
        Dim OpenReportID As String
        Dim token As String

        ' activeChild, objUIManagement and objDatabase are all released again in the Finally
        ' block.
        activeChild = New Object()
        objUIManagement = New UIManagement.Common
        bQuickFilter = False
        bAdvancedfilterApplied = False
        filterCondtion = String.Empty
        advancedFilterName = String.Empty
        token = String.Empty
        value = String.Empty
        filterFieldName = String.Empty
        operatorValue = String.Empty

        ' These are parallel arrays. Position n of readArray is the alias for table n of
        ' readTable, and readArray1 pairs with readTable1 the same way, so the nth "/" group of
        ' fieldName is read from the nth table under the nth alias.
        Dim readArray() As String = {"Gen", "Batch", "Behavior"}
        Dim readArray1() As String = {"DotNetRoles", "DotNetUsers", "DotNetProfile"}
        Dim readTable() As String = {"tblCompilationGeneral", "tblCompilationBatch", "tblCompilationBehavior"}
        Dim readTable1() As String = {"tblDotNetRolesProvider", "tblDotNetUsersProvider", "tblDotNetProfileProvider"}

        Try
            objDatabase = New Common.DataBase

            ' When no child form is selected, a fresh report form is created. Otherwise the active
            ' MDI child is reused, and its field and operator combos are reset to a single
            ' placeholder item each.
            If IsChildformSelected = False Then
                objBuiltinReportsData = New frmBuiltinReportsData
                objBuiltinReportsData.MdiParent = MainForm
            Else
                objBuiltinReportsData = MainForm.ActiveMdiChild
                objBuiltinReportsData.MdiParent = MainForm
                objBuiltinReportsData.cmbSelectedField.Items.Clear() 'If child is already selected then clear the combobox and Reinsert to avoid duplicate entries
                objBuiltinReportsData.cmbSelectedOperators.Items.Clear()
                ' Inserting the placeholder at index 0 and then setting Text from item 0 leaves
                ' each combo showing its placeholder before the new field names are appended.
                objBuiltinReportsData.cmbSelectedField.Items.Insert(0, "---Select Field---")
                objBuiltinReportsData.cmbSelectedOperators.Items.Insert(0, "---Select Operator---")
                objBuiltinReportsData.cmbSelectedField.Text = objBuiltinReportsData.cmbSelectedField.Items.Item(0)
                objBuiltinReportsData.cmbSelectedOperators.Text = objBuiltinReportsData.cmbSelectedOperators.Items.Item(0)
                IsChildformSelected = True
            End If

            ' Repainting of the grid is frozen while it is rebuilt; the Catch and Finally blocks
            ' unlock it by passing IntPtr.Zero.
            LockWindowUpdate(objBuiltinReportsData.BuiltinReportsDataGrid.Handle)

            objBuiltinReportsData.Text = "Built-in Reports-Web Sites Reports-ASP.NET Settings"
            ' Report data is read from the ASP.NET settings database, while saved filters are
            ' looked up in IISGlobalDatabase.mdb.
            BuiltinReportsMDB = _DotNetMDBName

            mnuFilterStatus.Text = "Filter: Not Applied"
            BuiltinReportsTabName = selectedTab
            _serverName = serverCollection 'Assigning Server.
            Select Case selectedTab
                Case "Compilation"
                    selectedTable = "tblCompilationGeneral"
                    ' Each "/" group becomes one aliased table plus its alias-qualified fields.
                    ' For example, "[Server name],[Web Site Name]/[Batch Compilations]" gives
                    ' "tblCompilationGeneral Gen, tblCompilationBatch Batch" and "Gen.[Server
                    ' name], Gen.[Web Site Name], Batch.[Batch Compilations]". A fourth group
                    ' would index past the three-entry arrays, and the Catch would log the error.
                    arrReportName = Split(fieldName, "/")
                    If IsArray(arrReportName) Then
                        For iReport = 0 To UBound(arrReportName)
                            arrReportID = Split(arrReportName(iReport), ",")
                            selectedTableString = selectedTableString & readTable(iReport) & " " & readArray(iReport) & ", "
                            For i = 0 To UBound(arrReportID)
                                selectedFields = selectedFields & readArray(iReport) & "." & arrReportID(i) & ", "
                            Next
                        Next
                        ' This joins the aliases of the chosen groups on [Site Index]. It ends in
                        ' "AND ", which the server-name condition appended to
                        ' the query completes.
                        For i = 1 To UBound(arrReportName)
                            tempIndex1 = tempIndex1 & readArray(0) & ".[Site Index] = " & readArray(i) & ".[Site Index] AND "
                        Next

                        ' Cutting at the last comma drops the trailing ", " left by the loops, so
                        ' "Gen.[Server name], " becomes "Gen.[Server name]".
                        selectedFields = selectedFields.Substring(0, selectedFields.LastIndexOf(","))
                        selectedTableString = selectedTableString.Substring(0, selectedTableString.LastIndexOf(","))

                        ' With the example groups, the query is "Select Distinct Gen.[Server
                        ' name], Gen.[Web Site Name], Batch.[Batch Compilations] From
                        ' tblCompilationGeneral Gen, tblCompilationBatch Batch where Gen.[Site
                        ' Index] = Batch.[Site Index] AND Gen.[Server name] = " followed by the
                        ' quoted server. With a single group, the join part is empty.
                        _currentQuery = "Select Distinct " & selectedFields & " From " & selectedTableString & " where " & tempIndex1 & readArray(0) & ".[Server name] = " & objDatabase.Quotes(_serverName)
                    Else
                        _currentQuery = "Select G.[Server name],G.[Web Site Name],G.[Site Index], G.[Code Sub Directories],G.[Default Language],Batch.[Batch Compilations], B.[Number of Recompiles], B.[VB DOT NET Strict Compile Option] from tblCompilationGeneral G, tblCompilationBatch Batch, tblCompilationBehavior B Group By G.[Server name],G.[Web Site Name],G.[Site Index], G.[Code Sub Directories],G.[Default Language],Batch.[Batch Compilations], B.[Number of Recompiles], B.[VB DOT NET Strict Compile Option]"
                    End If

                    tempReportID = fieldName
                    ' Turning "/" into "," flattens all groups, so the field combo lists every
                    ' chosen column unqualified. For example, "a,b/c" becomes the items a, b and
                    ' c.
                    tempReportID = Replace(fieldName, "/", ",")
                    arrfield = Split(tempReportID, ",")
                    For ifield = 0 To UBound(arrfield)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(arrfield(ifield))
                    Next
                    ' The inner loop exits after its first pass, so each of the three table/alias
                    ' pairs is appended once. The result is "tblCompilationGeneral Gen,
                    ' tblCompilationBatch Batch, tblCompilationBehavior Behavior" whatever groups
                    ' were chosen, and it is handed to the form as TableNameforSelectedField.
                    For iReport = 0 To UBound(readTable)
                        For i = 0 To UBound(readArray)
                            separatedTableIndex = separatedTableIndex & readTable(iReport) & " " & readArray(iReport) & ", "
                            Exit For
                        Next
                    Next
                    separatedTableIndex = separatedTableIndex.Substring(0, separatedTableIndex.LastIndexOf(","))
                    ' arrfield now holds the alias-qualified names rather than the combo entries.
                    ' Items after the first keep the leading space left by ", ", for example "
                    ' Gen.[Web Site Name]". This array becomes the form's AllFieldName.
                    arrfield = Split(selectedFields, ",")

                ' Each single-table tab follows one pattern: the table name serves both as the
                ' count target and as TableNameforSelectedField, the query selects the given
                ' columns for this server, and each comma-separated column becomes a field combo
                ' item.
                Case "Globalization"
                    separatedTableIndex = "tblGlobalization"
                    selectedTable = "tblGlobalization"
                    _currentQuery = "select Distinct" & fieldName & " from " & separatedTableIndex & " where [Server name] = " & objDatabase.Quotes(_serverName)
                    tempReportID = fieldName
                    arrfield = Split(tempReportID, ",")
                    For ifield = 0 To UBound(arrfield)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(arrfield(ifield))
                    Next
                Case "Profile"
                    separatedTableIndex = "tblProfileProperties"
                    selectedTable = "tblProfileProperties"
                    _currentQuery = "select Distinct" & fieldName & " from " & separatedTableIndex & " where [Server name] = " & objDatabase.Quotes(_serverName)
                    tempReportID = fieldName
                    arrfield = Split(tempReportID, ",")
                    For ifield = 0 To UBound(arrfield)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(arrfield(ifield))
                    Next
                Case "Trust Levels"
                    separatedTableIndex = "tblTrustProperties"
                    selectedTable = "tblTrustProperties"
                    _currentQuery = "select Distinct " & fieldName & " from " & separatedTableIndex & " where [Server name] = " & objDatabase.Quotes(_serverName)
                    tempReportID = fieldName
                    arrfield = Split(tempReportID, ",")
                    For ifield = 0 To UBound(arrfield)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(arrfield(ifield))
                    Next
                Case "Application Settings"
                    separatedTableIndex = "tblApplicationSetting"
                    selectedTable = "tblApplicationSetting"
                    _currentQuery = "select Distinct " & fieldName & " from " & separatedTableIndex & " where [Server name] = " & objDatabase.Quotes(_serverName)
                    tempReportID = fieldName
                    arrfield = Split(tempReportID, ",")
                    For ifield = 0 To UBound(arrfield)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(arrfield(ifield))
                    Next
                ' Select Case compares strings exactly, so this branch runs only when selectedTab
                ' carries the trailing space. If no branch matches, selectedTable,
                ' separatedTableIndex and arrfield keep their initial values, and _currentQuery
                ' keeps whatever it held before the call.
                Case "Connection Strings "
                    separatedTableIndex = "tblConnectionStrings"
                    selectedTable = "tblConnectionStrings"
                    _currentQuery = "select Distinct " & fieldName & " from " & separatedTableIndex & " where [Server name] = " & objDatabase.Quotes(_serverName)
                    tempReportID = fieldName
                    arrfield = Split(tempReportID, ",")
                    For ifield = 0 To UBound(arrfield)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(arrfield(ifield))
                    Next
                Case "Machine Key"
                    separatedTableIndex = "tblMachineKeyProperties"
                    selectedTable = "tblMachineKeyProperties"
                    _currentQuery = "select Distinct " & fieldName & " from " & separatedTableIndex & " where [Server name] = " & objDatabase.Quotes(_serverName)
                    tempReportID = fieldName
                    arrfield = Split(tempReportID, ",")
                    For ifield = 0 To UBound(arrfield)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(arrfield(ifield))
                    Next
                Case "Pages and Controls"
                    separatedTableIndex = "tblPageProperties"
                    selectedTable = "tblPageProperties"
                    _currentQuery = "select Distinct " & fieldName & " from " & separatedTableIndex & " where [Server name] = " & objDatabase.Quotes(_serverName)
                    tempReportID = fieldName
                    arrfield = Split(tempReportID, ",")
                    For ifield = 0 To UBound(arrfield)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(arrfield(ifield))
                    Next
                ' Providers mirrors Compilation but uses readTable1 and readArray1. Its join is
                ' keyed on DotNetRoles.[Site Index], and its server condition is on
                ' DotNetRoles.[Server name].
                Case "Providers"
                    selectedTable = "tblDotNetProfileProvider"
                    arrReportName = Split(fieldName, "/")
                    If IsArray(arrReportName) Then
                        For iReport = 0 To UBound(arrReportName)
                            arrReportID = Split(arrReportName(iReport), ",")
                            selectedTableString = selectedTableString & readTable1(iReport) & " " & readArray1(iReport) & ", "
                            For i = 0 To UBound(arrReportID)
                                selectedFields = selectedFields & readArray1(iReport) & "." & arrReportID(i) & ", "
                            Next
                        Next
                        For i = 1 To UBound(arrReportName)
                            tempIndex1 = tempIndex1 & readArray1(0) & ".[Site Index] = " & readArray1(i) & ".[Site Index] AND "
                        Next
                        selectedFields = selectedFields.Substring(0, selectedFields.LastIndexOf(","))
                        selectedTableString = selectedTableString.Substring(0, selectedTableString.LastIndexOf(","))
                        _currentQuery = "Select Distinct " & selectedFields & " From " & selectedTableString & " where " & tempIndex1 & readArray1(0) & ".[Server name] = " & objDatabase.Quotes(_serverName)
                    Else
                        _currentQuery = "Select DotNetRoles.[Server name],DotNetRoles.[Web Site Name], DotNetRoles.[Site Index],DotNetRoles.[Provider Name],DotNetUsers.[Provider Name],DotNetProfile.[Provider Name] from tblDotNetRolesProvider DotNetRoles, tblDotNetUsersProvider DotNetUsers, tblDotNetProfileProvider DotNetProfile Group By DotNetRoles.[Server name],DotNetRoles.[Web Site Name], DotNetRoles.[Site Index],DotNetRoles.[Provider Name],DotNetUsers.[Provider Name],DotNetProfile.[Provider Name]"
                    End If
                    ' Unlike Compilation, the field combo here is filled from the database's field
                    ' list for the tab rather than from fieldName, so it can offer columns the
                    ' caller did not select.
                    tempReportID = objDatabase.GetFieldNameForBuiltinReports(selectedTab)
                    tempReportID = Replace(tempReportID, "/", ",")
                    arrfield = Split(tempReportID, ",")
                    For ifield = 0 To UBound(arrfield)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(arrfield(ifield))
                    Next
                    For iReport = 0 To UBound(readTable1)
                        For i = 0 To UBound(readArray1)
                            separatedTableIndex = separatedTableIndex & readTable1(iReport) & " " & readArray1(iReport) & ", "
                            Exit For
                        Next
                    Next
                    separatedTableIndex = separatedTableIndex.Substring(0, separatedTableIndex.LastIndexOf(","))
                    arrfield = Split(selectedFields, ",")
                Case "Session State"
                    separatedTableIndex = "tblSessionStateProperties"
                    selectedTable = "tblSessionStateProperties"
                    _currentQuery = "select Distinct " & fieldName & " from " & separatedTableIndex & " where [Server name] = " & objDatabase.Quotes(_serverName)
                    tempReportID = fieldName
                    arrfield = Split(tempReportID, ",")
                    For ifield = 0 To UBound(arrfield)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(arrfield(ifield))
                    Next
            End Select

            ' The tab, server and built-in flag are copied onto the UIManagement object before its
            ' ProcessStatusUpdater is started below.
            objUIManagement.IsBuiltinReportsSelected = True
            objUIManagement._serverName = _serverName
            objUIManagement.BuiltinReportsTabName = BuiltinReportsTabName

            ' The count targets only the primary table for the tab: tblCompilationGeneral for
            ' Compilation and tblDotNetProfileProvider for Providers. When that table has no rows
            ' for this server, the status process is started with the report form, or with the
            ' data form when IsRefreshSelected is set.
            tempIndex2 = "select count(*) from " & selectedTable & " where [Server name] = " & objDatabase.Quotes(_serverName)
            If objDatabase.NumberOfRecords(tempIndex2, _DotNetMDBName) = 0 Then

                objUIManagement.processStatusUpdater = New ProcessStatusUpdater(True)
                isCanceled = False
                If IsRefreshSelected = False Then
                    objUIManagement.processStatusUpdater.StartProcess(frmBuiltinReport, "", Nothing)
                Else
                    objUIManagement.processStatusUpdater.StartProcess(frmBuiltinReportsData, "", Nothing)
                End If
                ' This clears the class-level processStatusUpdater field, which is separate from
                ' the one just created on objUIManagement.
                If Not processStatusUpdater Is Nothing Then
                    processStatusUpdater = Nothing
                End If
            End If

            ' Report type "5" together with ReportIndex keys the saved filters for this report.
            ' With no saved row, the unfiltered query fills the grid. Otherwise the filtered query
            ' from GetFilterConditionforQuickFilterORAdvancedfilter is used, and when that call
            ' returns False the grid is not loaded and ResultQuery is left unchanged.
            If objDatabase.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDatabase.Quotes(ReportIndex) & " AND [Report Type] = " & objDatabase.Quotes("5"), "IISGlobalDatabase.mdb") = 0 Then
                objDatabase.ReadRecord(_currentQuery, objBuiltinReportsData.BuiltinReportsDataGrid, _DotNetMDBName, False, False)
                objBuiltinReportsData.ResultQuery = _currentQuery
            Else
                Dim strFilterquery As String = ""
                'GetFilterCondition function is used to generate and return a filter conditon for the selected report
                If GetFilterConditionforQuickFilterORAdvancedfilter(ReportIndex, "5", _currentQuery, strFilterquery) = True Then
                    objBuiltinReportsData.ResultQuery = strFilterquery
                    objDatabase.ReadRecord(strFilterquery, objBuiltinReportsData.BuiltinReportsDataGrid, _DotNetMDBName, False, False)
                End If
            End If
            OpenReportID = _currentQuery
            ' Mid keeps everything from the first lowercase "where" onward. For Trust Levels this
            ' gives "where [Server name] = " plus the quoted server, which the form stores as
            ' advancedFilterWhereClause.
            OpenReportID = Mid(OpenReportID, InStr(OpenReportID, "where"))

            activeChild = MainForm.ActiveMdiChild
            ' Commas are replaced before the product text, so "ASP DOT NET Settings,Compilation"
            ' becomes "ASP.NET Settings / Compilation".
            _reportNameForBuiltinReports = Replace(ReportName, ",", " / ")
            _reportNameForBuiltinReports = Replace(_reportNameForBuiltinReports, "ASP DOT NET", "ASP.NET")
            objBuiltinReportsData.txtSelectedReportName.Text = _reportNameForBuiltinReports
            objBuiltinReportsData.txtSelectedServer.Text = _serverName
            ' These properties give the form everything it needs to rerun, refresh or filter the
            ' report later without calling back into this method: query, database, server, names,
            ' field list, table list and report ID.
            objBuiltinReportsData.CurrentQuery = _currentQuery
            objBuiltinReportsData.CurrentDBName = _DotNetMDBName
            objBuiltinReportsData.ServerName = _serverName
            objBuiltinReportsData.ReportName = ReportName
            objBuiltinReportsData.ReportSubCategory = ReportSubcategory
            objBuiltinReportsData.SelectedTabforAdvanced = selectedTabForAdvancedFilter
            objBuiltinReportsData.AllFieldName = Nothing
            objBuiltinReportsData.AllFieldName = arrfield
            objBuiltinReportsData.TableNameforSelectedField = separatedTableIndex
            objBuiltinReportsData.ReportID = ReportIndex
            objBuiltinReportsData.RefreshServerName = _serverName
            objBuiltinReportsData.RefreshFieldName = fieldName
            objBuiltinReportsData.advancedFilterWhereClause = OpenReportID
            objBuiltinReportsData.txtEnteredValue.Text = ""
            ' The advanced filter combo is filled for this report, and the returned flag decides
            ' whether Edit and Delete are usable. bFound is reset afterwards, although it is not
            ' read again.
            bFound = objDatabase.GetAdvancedFilterName(objBuiltinReportsData, objBuiltinReportsData.cboAdvancedFilters)
            'if the advanced filter exists then the edit and delete button will be enabled else disabled
            If bFound = True Then
                objBuiltinReportsData.cmdEditFilter.Enabled = True
                objBuiltinReportsData.cmdDeleteFilter.Enabled = True
                bFound = False
            Else
                objBuiltinReportsData.cmdEditFilter.Enabled = False
                objBuiltinReportsData.cmdDeleteFilter.Enabled = False
            End If

            'checks whether the report id is stored in database,then filter already been applied
            If objDatabase.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDatabase.Quotes(ReportIndex) & " AND [Report Type] = " & objDatabase.Quotes("5"), "IISGlobalDatabase.mdb") Then
                objDatabase.IsQuickFilterApplied(ReportIndex, "5", bQuickFilter, filterCondtion)

                If (bQuickFilter = True) Then
                    If filterCondtion <> String.Empty Then
                        ' Any prefix before the first "[" is split off so the condition can be
                        ' parsed from the bracketed field. For "Gen.[Server name] = 'x'", InStr
                        ' gives 5, token becomes "Gen.", and sWhereClause becomes "[Server name] =
                        ' 'x'".
                        sWhereClause = Trim(filterCondtion)
                        lngLeftCondIndex = InStr(sWhereClause, "[")
                        lngRightConDindex = InStr(sWhereClause, "]")
                        If lngLeftCondIndex <> 1 Then
                            token = sWhereClause.Substring(0, lngLeftCondIndex - 1)
                            sWhereClause = sWhereClause.Remove(0, token.Length)
                        End If
                    End If

                    ' The parser fills field, operator and value from the stripped condition. The
                    ' prefix is then put back, so the combo shows "Gen.[Server name]" again. When
                    ' filterCondtion was empty, lngLeftCondIndex is 0 and the token prepended is
                    ' String.Empty, which leaves the field name unchanged.
                    If objDatabase.SeperatedFilterCondtions(sWhereClause, filterFieldName, operatorValue, value) Then
                        If lngLeftCondIndex <> 1 Then
                            filterFieldName = token + filterFieldName
                        End If
                        objBuiltinReportsData.cmbSelectedField.Text = Trim(filterFieldName)
                        objBuiltinReportsData.cmbSelectedOperators.Text = Trim(operatorValue)
                        objBuiltinReportsData.txtEnteredValue.Text = value
                        'INFO: Quick Filter status text update
                        objBuiltinReportsData.lblFilter.Text = "Filter: " & objBuiltinReportsData.cmbSelectedField.Text & " " & objBuiltinReportsData.cmbSelectedOperators.Text & " '" & objBuiltinReportsData.txtEnteredValue.Text & "' " & "(Quick Filter)"
                        objBuiltinReportsData.cboAdvancedFilters.Text = "---No Filter---"
                    End If
                Else
                    objDatabase.IsAdvancedFilterApplied(ReportIndex, "5", bAdvancedfilterApplied, advancedFilterName)
                    If (bAdvancedfilterApplied = True) Then
                        objBuiltinReportsData.cboAdvancedFilters.Text = advancedFilterName
                        If objBuiltinReportsData.cboAdvancedFilters.Text = "---No Filter---" Then
                            objBuiltinReportsData.cboAdvancedFilters.Text = advancedFilterName
                        End If
                        'INFO: Advance Filter status text update
                        objBuiltinReportsData.lblFilter.Text = "Filter: " + advancedFilterName + " (Advanced Filter)"
                        ' The quick filter controls are reset to their placeholders so only the
                        ' advanced filter appears as active.
                        objBuiltinReportsData.cmbSelectedField.Text = "---Select Field---"
                        objBuiltinReportsData.cmbSelectedOperators.Text = "---Select Operator---"
                        objBuiltinReportsData.txtEnteredValue.Text = String.Empty
                    End If
                End If
            Else
                objBuiltinReportsData.lblFilter.Text = "Filter: Not Applied"
            End If

            ' The return value becomes True only here, after the form is shown; every earlier
            ' exception skips it.
            objBuiltinReportsData.Show()
            DisplayASPdotNETSettingsforBuiltinReports = True
        Catch ex As Exception
            ' The error is logged under the method's own name, and the window lock is released
            ' before Finally releases it again.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            LockWindowUpdate(IntPtr.Zero)
        Finally
            LockWindowUpdate(IntPtr.Zero)
            ' The Finally block runs on both success and failure, so the window is always unlocked
            ' and the helper references are always dropped.
            processStatusUpdater = Nothing
            objDatabase = Nothing
            activeChild = Nothing
            objUIManagement = Nothing
        End Try

    End Function
End Class

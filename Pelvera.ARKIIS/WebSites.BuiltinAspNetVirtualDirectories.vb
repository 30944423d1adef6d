' Builds and shows the built-in report of ASP.NET settings for one server's virtual directories in
' an MDI child data form. DisplayASPdotNETVirtualDirectoriesforBuiltinReports picks the table, or
' the joined tables, for the selected tab and builds a SELECT limited to the server name. It then
' loads the grid either from that query or from a saved quick or advanced filter for the report.
' It reads form-level state such as IsChildformSelected, ReportIndex, ReportName and
' _DotNetMDBName, and writes _currentQuery, _serverName and BuiltinReportsTabName back. The grid
' window is locked from redrawing while it loads, and Finally releases the lock even when an error
' is logged.
Imports Pelvera.ARKIIS.Common
Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKIIS.UIManagement
Partial Public Class WebSites
    Inherits System.Windows.Forms.Form
    Implements IToolBarUpdate
    Implements IWebSitesInfo
    Implements IFavoriteGroupsInfo

#Region "Web Sites Built-in Reports"

    ''' <summary>
    ''' Returns True only when the whole sequence reaches Show; any exception is logged and the
    ''' Boolean result stays at its default False. For joined tabs, fieldName separates groups with
    ''' "/" and the columns within a group with ","; for single-table tabs it is placed verbatim
    ''' after Select Distinct. serverCollection is used as one server name and quoted into every
    ''' WHERE clause.
    ''' </summary>
    Public Function DisplayASPdotNETVirtualDirectoriesforBuiltinReports(ByVal selectedTab As String, ByVal serverCollection As String, ByVal fieldName As String) As Boolean
        Dim ObjDB As Pelvera.ARKIIS.Common.DataBase = New DataBase()
        Dim replaceString As String = String.Empty
        Dim selectedTableName As String = String.Empty
        Dim objPage As Object = New Object
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim m As Integer
        Dim index As Integer
        Dim indexforSubstring As Integer
        Dim FieldNames() As String
        Dim DBTable() As String
        Dim field As String
        Dim IsFilterExists As Boolean
        Dim currentWorkTable As String = ""
        Dim queryTables As String = ""
        Dim currentWorkHeader As String = ""
        Dim selectedFieldName As String = ""
        Dim FieldNameArray() As String = Nothing
        Dim selectedtable As String = ""
        Dim criteria As String = ""
        Dim checkQuery As String = ""
        Dim ObjcommonUIManagement As Pelvera.ARKIIS.UIManagement.Common = New Pelvera.ARKIIS.UIManagement.Common()
        Dim IsQuickfilterApplied As Boolean = False
        Dim IsAdvancedFilterApplied As Boolean = False
        Dim QuickFitlerFieldName As String = String.Empty
        Dim AdvancedFilterName As String = String.Empty
        Dim topString As String = String.Empty
        Dim seperatedString As String = String.Empty
        Dim QuickFilterOperator As String = String.Empty
        Dim QuickFilterCriteria As String = String.Empty
        ' These are parallel arrays: the i-th "/" group of fieldName is read from
        ' currentTableArray(i) under alias HeaderArray(i), or from the matching provider pair. A
        ' fieldName with more than three groups would index past these arrays and end in the Catch
        ' block.
        Dim HeaderArray() As String = {"Gen", "Batch", "Behavior"}
        Dim ProviderHeaderArray() As String = {"DotNetRoles", "DotNetUsers", "DotNetProfile"}
        Dim currentTableArray() As String = {"tblVirCompilationGeneral", "tblVirCompilationBatch", "tblVirCompilationBehaviour"}
        Dim providerTableArray() As String = {"tblVirDotNetRolesProvider", "tblVirDotNetUsersProvider", "tblVirDotNetProfileProvider"}
        Try
            ObjDB = New DataBase()
            ' The first call creates a new data form. Later calls reuse the active MDI child,
            ' empty its field and operator combos and reseed them with placeholder entries at
            ' index 0, so the fields added below are not appended to the previous report's.
            If (IsChildformSelected = False) Then
                objBuiltinReportsData = New frmBuiltinReportsData()
                objBuiltinReportsData.MdiParent = MainForm
            Else
                objBuiltinReportsData = CType(MainForm.ActiveMdiChild, frmBuiltinReportsData)
                objBuiltinReportsData.MdiParent = MainForm
                objBuiltinReportsData.cmbSelectedField.Items.Clear()
                objBuiltinReportsData.cmbSelectedOperators.Items.Clear()
                objBuiltinReportsData.cmbSelectedField.Items.Insert(0, "---Select Field---")
                objBuiltinReportsData.cmbSelectedOperators.Items.Insert(0, "---Select Operator---")
                objBuiltinReportsData.cmbSelectedField.Text = objBuiltinReportsData.cmbSelectedField.Items(0)
                objBuiltinReportsData.cmbSelectedOperators.Text = objBuiltinReportsData.cmbSelectedOperators.Items(0)
                IsChildformSelected = True
            End If

            objBuiltinReportsData.Text = "Built-in Reports-Virtual Directory Reports-ASP.NET Settings"
            BuiltinReportsMDB = _DotNetMDBName
            ' LockWindowUpdate stops the grid from redrawing while it is filled. The Catch and
            ' Finally blocks call it with zero to release the lock.
            LockWindowUpdate(CLng(objBuiltinReportsData.BuiltinReportsDataGrid.Handle))
            BuiltinReportsTabName = selectedTab
            mnuFilterStatus.Text = "Filter: Not Applied"
            _serverName = serverCollection
            ' Each Case label must match selectedTab exactly, including the trailing space in
            ' "VirConnection Strings ". An unmatched tab leaves currentWorkTable empty and keeps
            ' the previous _currentQuery.
            Select Case selectedTab
                Case "VirCompilation"
                    currentWorkTable = "tblVirCompilationGeneral"
                    ' Example: fieldName "[Site Index],[Web Site Name]/[Batch Compilations]" gives
                    ' currentWorkHeader "Gen.[Site Index], Gen.[Web Site Name], Batch.[Batch
                    ' Compilations], " and queryTables "tblVirCompilationGeneral Gen,
                    ' tblVirCompilationBatch Batch, " before trimming. Each column is prefixed
                    ' exactly as written, so a space after a comma ends up between the alias dot
                    ' and the column.
                    DBTable = Split(fieldName, "/")
                    If IsArray(DBTable) Then
                        For i = 0 To UBound(DBTable)
                            FieldNames = Split(DBTable(i), ",")
                            queryTables = queryTables & currentTableArray(i) & " " & HeaderArray(i) & ", "
                            For j = 0 To UBound(FieldNames)
                                currentWorkHeader = currentWorkHeader & HeaderArray(i) & "." & FieldNames(j) & ", "
                            Next
                        Next
                        ' Starts at 1 to join each other alias in the FROM list to Gen on [Site Index];
                        ' with three groups this gives
                        ' "Gen.[Site Index] = Batch.[Site Index] AND Gen.[Site Index] =
                        ' Behavior.[Site Index] AND ". The trailing AND is completed by the
                        ' server-name test in the query.
                        For j = 1 To UBound(DBTable)
                            criteria = criteria & HeaderArray(0) & ".[Site Index] = " & HeaderArray(j) & ".[Site Index]" & " AND "
                        Next
                        ' Cutting at the last comma drops the trailing ", " that both loops leave.
                        currentWorkHeader = currentWorkHeader.Substring(0, currentWorkHeader.LastIndexOf(","))
                        queryTables = queryTables.Substring(0, queryTables.LastIndexOf(","))
                        ' With one group, criteria is empty and the WHERE clause holds only the
                        ' server test. The server name passes through ObjDB.Quotes before it is
                        ' concatenated.
                        _currentQuery = "Select Distinct " & currentWorkHeader & " From " & queryTables & " where " & criteria & " Gen.[Server name] = " & ObjDB.Quotes(_serverName)
                    Else
                        ' This fallback query covers all three compilation tables. It groups their
                        ' columns instead of joining them on [Site Index] and has no server
                        ' filter.
                        _currentQuery = "Select Distinct G.[Server name],G.[Web Site Name],G.[Site Index], G.[Code Sub Directories],G.[Default Language],Batch.[Batch Compilations], B.[Number of Recompiles], B.[VB DOT NET Strict Compile Option] from tblVirCompilationGeneral G, tblVirCompilationBatch Batch, tblVirCompilationBehaviour B Group By G.[Server name],G.[Web Site Name],G.[Site Index], G.[Code Sub Directories],G.[Default Language],Batch.[Batch Compilations], B.[Number of Recompiles], B.[VB DOT NET Strict Compile Option]"
                    End If
                    selectedFieldName = fieldName
                    ' The field combo lists every column from all groups without alias prefixes,
                    ' e.g. "[Site Index]", "[Web Site Name]", "[Batch Compilations]".
                    selectedFieldName = Replace(fieldName, "/", ",")
                    FieldNameArray = Split(selectedFieldName, ",")
                    For j = 0 To UBound(FieldNameArray)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(FieldNameArray(j))
                    Next
                    ' The inner loop exits after its first pass, so each table is appended once
                    ' with its own alias. The result always names all three tables, whatever
                    ' number of groups fieldName had, and it becomes TableNameforSelectedField.
                    For m = 0 To UBound(currentTableArray)
                        For k = 0 To UBound(HeaderArray)
                            selectedtable = selectedtable & currentTableArray(m) & " " & HeaderArray(m) & ", "
                            Exit For
                        Next

                    Next
                    selectedtable = selectedtable.Substring(0, selectedtable.LastIndexOf(","))
                    ' AllFieldName gets the alias-prefixed names. Entries after the first keep the
                    ' leading space from the ", " separator, e.g. " Batch.[Batch Compilations]".
                    FieldNameArray = Split(currentWorkHeader, ",")
                Case "VirGlobalization"
                    selectedtable = "tblVirGlobalization"
                    currentWorkTable = "tblVirGlobalization"
                    ' Single-table tabs use fieldName directly as the column list and split it on
                    ' "," only to fill the field combo. A "/" in fieldName would stay inside both
                    ' the column list and the combo entries.
                    _currentQuery = "select Distinct " & fieldName & " from " & selectedtable & " where [Server name] = " & ObjDB.Quotes(_serverName)
                    selectedFieldName = fieldName
                    FieldNameArray = Split(selectedFieldName, ",")
                    For j = 0 To UBound(FieldNameArray)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(FieldNameArray(j))
                    Next
                Case "VirProfile"
                    selectedtable = "tblVirProfileProperties"
                    currentWorkTable = "tblVirProfileProperties"
                    _currentQuery = "select Distinct " & fieldName & " from " & selectedtable & " where [Server name] = " & ObjDB.Quotes(_serverName)
                    selectedFieldName = fieldName
                    FieldNameArray = Split(selectedFieldName, ",")
                    For j = 0 To UBound(FieldNameArray)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(FieldNameArray(j))
                    Next
                Case "VirTrust Levels"
                    selectedtable = "tblVirTrustProperties"
                    currentWorkTable = "tblVirTrustProperties"
                    _currentQuery = "select Distinct " & fieldName & " from " & selectedtable & " where [Server name] = " & ObjDB.Quotes(_serverName)
                    selectedFieldName = fieldName
                    FieldNameArray = Split(selectedFieldName, ",")
                    For j = 0 To UBound(FieldNameArray)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(FieldNameArray(j))
                    Next
                Case "VirApplication Settings"
                    selectedtable = "tblVirApplicationSetting"
                    currentWorkTable = "tblVirApplicationSetting"
                    _currentQuery = "select Distinct " & fieldName & " from " & selectedtable & " where [Server name] = " & ObjDB.Quotes(_serverName)
                    selectedFieldName = fieldName
                    FieldNameArray = Split(selectedFieldName, ",")
                    For j = 0 To UBound(FieldNameArray)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(FieldNameArray(j))
                    Next
                Case "VirConnection Strings "
                    selectedtable = "tblVirConnectionStrings"
                    currentWorkTable = "tblVirConnectionStrings"
                    _currentQuery = "select Distinct " & fieldName & " from " & selectedtable & " where [Server name] = " & ObjDB.Quotes(_serverName)
                    selectedFieldName = fieldName
                    FieldNameArray = Split(selectedFieldName, ",")
                    For j = 0 To UBound(FieldNameArray)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(FieldNameArray(j))
                    Next
                Case "VirMachine Key"
                    selectedtable = "tblVirMachineKeyProperties"
                    currentWorkTable = "tblVirMachineKeyProperties"
                    _currentQuery = "select Distinct " & fieldName & " from " & selectedtable & " where [Server name] = " & ObjDB.Quotes(_serverName)
                    selectedFieldName = fieldName
                    FieldNameArray = Split(selectedFieldName, ",")
                    For j = 0 To UBound(FieldNameArray)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(FieldNameArray(j))
                    Next
                Case "VirPages and Controls"
                    selectedtable = "tblVirPageProperties"
                    currentWorkTable = "tblVirPageProperties"
                    _currentQuery = "select Distinct " & fieldName & " from " & selectedtable & " where [Server name] = " & ObjDB.Quotes(_serverName)
                    selectedFieldName = fieldName
                    FieldNameArray = Split(selectedFieldName, ",")
                    For j = 0 To UBound(FieldNameArray)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(FieldNameArray(j))
                    Next
                Case "VirProviders"
                    ' currentWorkTable names only the profile-provider table, so the row-count
                    ' check below looks at that one table for the server.
                    currentWorkTable = "tblVirDotNetProfileProvider"
                    DBTable = Split(fieldName, "/")
                    If IsArray(DBTable) Then
                        For i = 0 To UBound(DBTable)
                            FieldNames = Split(DBTable(i), ",")
                            queryTables = queryTables & providerTableArray(i) & " " & ProviderHeaderArray(i) & ", "
                            For j = 0 To UBound(FieldNames)
                                currentWorkHeader = currentWorkHeader & ProviderHeaderArray(i) & "." & FieldNames(j) & ", "
                            Next
                        Next

                        currentWorkHeader = currentWorkHeader.Substring(0, currentWorkHeader.LastIndexOf(","))
                        queryTables = queryTables.Substring(0, queryTables.LastIndexOf(","))
                        ' This uses the same [Site Index] chaining as the compilation tab,
                        ' anchored on the DotNetRoles alias, whose server name closes the WHERE
                        ' clause. Building criteria after trimming is harmless because criteria is
                        ' separate from the two trimmed strings.
                        For j = 1 To UBound(DBTable)
                            criteria = criteria & ProviderHeaderArray(0) & ".[Site Index] = " & ProviderHeaderArray(j) & ".[Site Index]" & " AND "
                        Next
                        _currentQuery = "Select Distinct " & currentWorkHeader & " From " & queryTables & " where " & criteria & "DotNetRoles.[Server name] = " & ObjDB.Quotes(_serverName)
                    Else
                        _currentQuery = "Select Distinct DotNetRoles.[Server name],DotNetRoles.[Web Site Name], DotNetRoles.[Site Index],DotNetRoles.[Provider Name],DotNetUsers.[Provider Name],DotNetProfile.[Provider Name] from tblVirDotNetRolesProvider DotNetRoles, tblVirDotNetUsersProvider DotNetUsers, tblVirDotNetProfileProvider DotNetProfile Group By DotNetRoles.[Server name],DotNetRoles.[Web Site Name], DotNetRoles.[Site Index],DotNetRoles.[Provider Name],DotNetUsers.[Provider Name],DotNetProfile.[Provider Name]"
                    End If


                    ' Unlike the other tabs, the combo's fields come from
                    ' ObjDB.GetFieldNameForBuiltinReports for this tab, not from the fieldName
                    ' argument. Its "/" group separators are flattened to commas.
                    selectedFieldName = ObjDB.GetFieldNameForBuiltinReports(selectedTab)
                    selectedFieldName = Replace(selectedFieldName, "/", ",")
                    FieldNameArray = Split(selectedFieldName, ",")
                    For j = 0 To UBound(FieldNameArray)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(FieldNameArray(j))
                    Next

                    ' This is the same single-pass loop as the compilation tab and lists all three
                    ' provider tables with their aliases.
                    For m = 0 To UBound(providerTableArray)
                        For k = 0 To UBound(ProviderHeaderArray)
                            selectedtable = selectedtable & providerTableArray(m) & " " & ProviderHeaderArray(m) & ", "
                            Exit For
                        Next
                    Next
                    selectedtable = selectedtable.Substring(0, selectedtable.LastIndexOf(","))
                    FieldNameArray = Split(currentWorkHeader, ",")
                Case "VirSession State"
                    selectedtable = "tblVirSessionStateProperties"
                    currentWorkTable = "tblVirSessionStateProperties"
                    _currentQuery = "select Distinct " & fieldName & " from " & selectedtable & " where [Server name] = " & ObjDB.Quotes(_serverName)
                    selectedFieldName = fieldName
                    FieldNameArray = Split(selectedFieldName, ",")
                    For j = 0 To UBound(FieldNameArray)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(FieldNameArray(j))
                    Next
            End Select

            ' The new UIManagement.Common instance is given the report context before its
            ' processStatusUpdater is started below.
            ObjcommonUIManagement.IsBuiltinReportsSelected = True
            ObjcommonUIManagement._serverName = _serverName
            ObjcommonUIManagement.BuiltinReportsTabName = BuiltinReportsTabName

            ' Counts the rows for this server in the tab's table in the ASP.NET database. Zero
            ' means no data exists yet, so a ProcessStatusUpdater is started on the report form,
            ' or on the data form during a refresh. For the compilation tab, only
            ' tblVirCompilationGeneral is counted.
            checkQuery = "select count(*) from " & currentWorkTable & " where [Server name] = " & ObjDB.Quotes(_serverName)
            If ObjDB.NumberOfRecords(checkQuery, _DotNetMDBName) = 0 Then
                ObjcommonUIManagement.processStatusUpdater = New ProcessStatusUpdater(True)
                isCanceled = False
                If Not IsRefreshSelected Then
                    ObjcommonUIManagement.processStatusUpdater.StartProcess(frmBuiltinReport, "", Nothing)
                Else
                    ObjcommonUIManagement.processStatusUpdater.StartProcess(frmBuiltinReportsData, "", Nothing)
                End If
                ' This clears the form's own processStatusUpdater field, not the one created on
                ' ObjcommonUIManagement above.
                If processStatusUpdater IsNot Nothing Then
                    processStatusUpdater = Nothing
                End If
            End If
            ' A row in tblQuickAndAdvancedFilter of IISGlobalDatabase.mdb with this report's ID
            ' and Report Type "5" marks a saved filter. With none, the unfiltered _currentQuery
            ' fills the grid. Otherwise GetFilterConditionforQuickFilterORAdvancedfilter receives
            ' _currentQuery and field, and field is used as the query only when the call returns
            ' True; on False the grid is not loaded.
            If ObjDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & _
                                   ObjDB.Quotes(ReportIndex) & " AND [Report Type] = " & _
                                   ObjDB.Quotes("5"), "IISGlobalDatabase.mdb") = 0 Then
                ObjDB.ReadRecord(_currentQuery, objBuiltinReportsData.BuiltinReportsDataGrid, _DotNetMDBName, False, False)
                objBuiltinReportsData.ResultQuery = _currentQuery
            Else
                field = ""
                If GetFilterConditionforQuickFilterORAdvancedfilter(ReportIndex, "5", _currentQuery, field) = True Then
                    objBuiltinReportsData.ResultQuery = field
                    ObjDB.ReadRecord(field, objBuiltinReportsData.BuiltinReportsDataGrid, _DotNetMDBName, False, False)
                End If
            End If
            Dim sqlquery As String
            sqlquery = _currentQuery
            ' Keeps the text from the first "where" onward. For example, "select Distinct [A] from
            ' tblX where [Server name] = " plus the quoted server becomes "where [Server name] = "
            ' plus that server. The data form gets this as advancedFilterWhereClause.
            sqlquery = Mid(sqlquery, InStr(sqlquery, "where"))
            objPage = MainForm.ActiveMdiChild
            objBuiltinReportsData.txtSelectedServer.Text = _serverName
            ' Example: ReportName "ASP DOT NET,Compilation" is shown as "ASP.NET / Compilation".
            ' The unchanged ReportName is still passed to the form below.
            _reportNameForBuiltinReports = Replace(ReportName, ",", " / ")
            'If ReportName is having "ASP Dot net" then In that geting like "ASP.NET"
            _reportNameForBuiltinReports = Replace(_reportNameForBuiltinReports, "ASP DOT NET", "ASP.NET")
            objBuiltinReportsData.txtSelectedReportName.Text = _reportNameForBuiltinReports

            ' Copies the query, database, server, field list, table list and report identity onto
            ' the data form, so the form holds the full context of this report.
            objBuiltinReportsData.CurrentQuery = _currentQuery
            objBuiltinReportsData.CurrentDBName = _DotNetMDBName
            objBuiltinReportsData.ServerName = _serverName
            objBuiltinReportsData.ReportName = ReportName
            objBuiltinReportsData.ReportSubCategory = ReportSubcategory
            objBuiltinReportsData.SelectedTabforAdvanced = selectedTabForAdvancedFilter
            objBuiltinReportsData.AllFieldName = Nothing
            objBuiltinReportsData.AllFieldName = FieldNameArray
            objBuiltinReportsData.TableNameforSelectedField = selectedtable
            objBuiltinReportsData.ReportID = ReportIndex
            objBuiltinReportsData.RefreshServerName = _serverName
            objBuiltinReportsData.RefreshFieldName = fieldName
            objBuiltinReportsData.advancedFilterWhereClause = sqlquery
            objBuiltinReportsData.txtEnteredValue.Text = ""
            ' GetAdvancedFilterName receives the form and its advanced-filter combo. A True result
            ' enables editing and deleting saved filters.
            IsFilterExists = ObjDB.GetAdvancedFilterName(objBuiltinReportsData, objBuiltinReportsData.cboAdvancedFilters)
            If (IsFilterExists) Then
                objBuiltinReportsData.cmdEditFilter.Enabled = True
                objBuiltinReportsData.cmdDeleteFilter.Enabled = True
                IsFilterExists = False
            Else
                objBuiltinReportsData.cmdEditFilter.Enabled = False
                objBuiltinReportsData.cmdDeleteFilter.Enabled = False
            End If

            ' The same saved-filter test as above now sets the filter label and decides which
            ' controls display the saved filter.
            If ObjDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & _
                                   ObjDB.Quotes(ReportIndex) & " AND [Report Type] = " & _
                                   ObjDB.Quotes("5"), "IISGlobalDatabase.mdb") = 0 Then
                objBuiltinReportsData.lblFilter.Text = "Filter: Not Applied"
            Else

                ObjDB.IsQuickFilterApplied(ReportIndex, "5", IsQuickfilterApplied, QuickFitlerFieldName)
                If (IsQuickfilterApplied) Then

                    ' Text before the first "[", such as an alias "Gen.", is split off so that
                    ' SeperatedFilterCondtions sees the filter starting at the bracketed column;
                    ' it is put back on the field after parsing. Example: a name starting
                    ' "Gen.[Site Index]" gives index 5 and topString "Gen.". An empty name leaves
                    ' replaceString empty and index 0, so an empty prefix is prepended later.
                    If QuickFitlerFieldName <> String.Empty Then
                        replaceString = Trim(QuickFitlerFieldName)
                        index = InStr(replaceString, "[")
                        indexforSubstring = InStr(replaceString, "]")
                        If index <> 1 Then
                            topString = replaceString.Substring(0, index - 1)
                            replaceString = replaceString.Remove(0, topString.Length)
                        End If

                    End If
                    ' On success, QuickFilterOperator holds the column shown in the field combo,
                    ' QuickFilterCriteria holds the operator shown in the operator combo, and
                    ' seperatedString holds the value. The label then reads, for example, "Filter:
                    ' Gen.[Site Index] = '3' (Quick Filter)".
                    If ObjDB.SeperatedFilterCondtions(replaceString, QuickFilterOperator, QuickFilterCriteria, seperatedString) = True Then
                        If index <> 1 Then
                            QuickFilterOperator = topString & QuickFilterOperator
                        End If
                        objBuiltinReportsData.cmbSelectedField.Text = Trim(QuickFilterOperator)
                        objBuiltinReportsData.cmbSelectedOperators.Text = Trim(QuickFilterCriteria)
                        objBuiltinReportsData.txtEnteredValue.Text = seperatedString
                        objBuiltinReportsData.lblFilter.Text = "Filter: " & objBuiltinReportsData.cmbSelectedField.Text & " " & objBuiltinReportsData.cmbSelectedOperators.Text & " '" & objBuiltinReportsData.txtEnteredValue.Text & "' (Quick Filter)"
                        objBuiltinReportsData.cboAdvancedFilters.Text = "---No Filter---"

                    End If
                Else
                    ' When no quick filter is saved, a saved advanced filter's name is selected in
                    ' its combo. The quick-filter field, operator and value are reset to their
                    ' placeholders.
                    ObjDB.IsAdvancedFilterApplied(ReportIndex, "5", IsAdvancedFilterApplied, AdvancedFilterName)
                    If (IsAdvancedFilterApplied) Then
                        objBuiltinReportsData.cboAdvancedFilters.Text = AdvancedFilterName
                        If (objBuiltinReportsData.cboAdvancedFilters.Text = "---No Filter---") Then
                            objBuiltinReportsData.cboAdvancedFilters.Text = AdvancedFilterName
                        End If
                        objBuiltinReportsData.lblFilter.Text = "Filter: " & AdvancedFilterName & " (Advanced Filter)"
                        objBuiltinReportsData.cmbSelectedField.Text = "---Select Field---"
                        objBuiltinReportsData.cmbSelectedOperators.Text = "---Select Operator---"
                        objBuiltinReportsData.txtEnteredValue.Text = String.Empty
                    End If

                End If
            End If
            ' The True result is set only after the form has been shown.
            objBuiltinReportsData.Show()
            DisplayASPdotNETVirtualDirectoriesforBuiltinReports = True


        Catch ece As Exception
            ' Only the form name, method name and message are logged. The redraw lock is released
            ' here and again in Finally.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", System.Reflection.MethodBase.GetCurrentMethod.Name, ece.Message)
            LockWindowUpdate(CLng(IntPtr.Zero))
        Finally
            ' Finally runs on success and on failure, so the redraw lock is released and the
            ' status updater field is cleared on every exit.
            processStatusUpdater = Nothing
            LockWindowUpdate(CLng(IntPtr.Zero))
            ObjDB = Nothing
            objPage = Nothing
        End Try


    End Function


#End Region

End Class

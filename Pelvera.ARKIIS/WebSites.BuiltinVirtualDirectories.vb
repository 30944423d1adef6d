' Builds one built-in virtual-directory report for a single server and shows it in the built-in
' reports MDI child form. The report key picks the SQL: the ASP and authentication reports join
' several aliased tables on [Site Index], and each of the other reports reads one table. If the
' report's first table has no rows for the server, a ProcessStatusUpdater is started first. A
' saved quick or advanced filter stored under report type "5" can then replace the grid query, and
' the form's filter controls are restored from it. Window drawing on the grid stays locked until
' the Finally block releases it.
Imports Pelvera.ARKIIS.Common
Imports Pelvera.ARKIIS.UIManagement

Partial Public Class WebSites
    Inherits System.Windows.Forms.Form
    Implements Common.IToolBarUpdate
    Implements IWebSitesInfo
    Implements IFavoriteGroupsInfo

    ''' <summary>
    ''' Gets its result from fieldName. For "VirASP" and "VirAuthentication", fieldName holds
    ''' "/"-separated groups, and group i is a comma-separated column list for table i of the
    ''' matching arrays below. For every other report it is one comma-separated column list, pasted
    ''' verbatim into the SELECT. The function returns True only once the form is shown. On an
    ''' exception it logs the error and returns the default False.
    ''' </summary>
    Public Function DisplayWebSiteVirtualDirectoriesforBuiltinReports(ByVal selectedReport As String, ByVal serverName As String, ByVal fieldName As String) As Boolean
        Dim objDB As New DataBase()
        Dim m As String = String.Empty
        Dim SchemaName As String = String.Empty
        Dim columns() As String
        Dim strTableNames() As String
        Dim aspSettings(), aspTables(), authSettings(), authTables() As String
        Dim i, j, a3, p As Integer
        Dim strColumn As String = ""
        Dim o As New Object
        Dim selectedFieldName As String = ""
        Dim a4() As String = Nothing
        Dim isQuickFilter1 As String = ""
        Dim strAllFields As String = ""
        Dim selectedFields As String = ""
        Dim strComidtion As String = String.Empty
        Dim mInstance As New UIManagement.Common
        Dim IsQuickFilter As Boolean = False
        Dim isAdvancedFilter As Boolean = False

        Dim whereClause1 As String
        Dim qfItems As String = String.Empty
        Dim advancedFIlters As String = String.Empty
        Dim sSelectedFiled As String = String.Empty
        Dim values As String = String.Empty
        Dim field As String = String.Empty, operators As String = String.Empty
        Dim strAllFields1 As String = String.Empty
        Dim availableAdvancedFilter As Boolean

        ' These are parallel arrays. aspSettings(i) is the SQL alias for aspTables(i), and
        ' authSettings(i) is the alias for authTables(i), so reordering one array breaks the
        ' joins. A fieldName with more "/" groups than there are tables (6 ASP, 5 auth) indexes
        ' past the end; the exception is caught and the function returns False.
        aspSettings = New String() {"Behavior", "Debugging", "Sessions", "Limits", "Cache", "ComPlus"}
        authSettings = New String() {"AnonymousAuthentication", "BasicAuthentication", "WindowsAuthentication", "DigestAuthentication", "ClientCertificateMapAuthentication"}
        aspTables = New String() {"tblVirASPBehaviorSettings", "tblVirASPDebuggingSettings", "tblVirASPSessionSettings", "tblVirASPLimitsSettings", "tblVirASPCacheSettings", "tblVirASPComPlusSettings"}
        authTables = New String() {"tblVirAnonymousAuthentication", "tblVirBasicAuthentication", "tblVirWindowsAuthentication", "tblVirDigestAuthentication", "tblVirClntCertMapAuthentication"}

        Try
            ' A new form is created only when no child form is flagged. Otherwise the active MDI
            ' child is reused, and its field and operator combos are cleared and reseeded with a
            ' placeholder at index 0. The items added further down therefore start at index 1.
            If IsChildformSelected = False Then
                objBuiltinReportsData = New frmBuiltinReportsData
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

            'Lock Window Update for the datagrid
            LockWindowUpdate(objBuiltinReportsData.BuiltinReportsDataGrid.Handle)
            ' LockWindowUpdate above stops the grid repainting while it is refilled. Both the
            ' Catch and the Finally call LockWindowUpdate(0), so the lock is lifted on every path.
            objBuiltinReportsData.Text = "Built-in Reports-Virtual Directory Reports-Web Site Settings"
            BuiltinReportsMDB = _webSiteVirDirMDBName
            mnuFilterStatus.Text = "Filter: " + "Not Applied"
            'get the query based on the selected report and set the BuiltinReportsTabname
            BuiltinReportsTabName = selectedReport
            Me._serverName = serverName
            Me._webSiteSetting = True
            Me._dotNetSetting = False
            Select Case selectedReport
                Case "VirASP"
                    SchemaName = "tblVirASPBehaviorSettings"
                    ' Worked example: fieldName "[A],[B]/[C]" gives columns {"[A],[B]", "[C]"}.
                    ' The loop then builds strAllFields "tblVirASPBehaviorSettings Behavior,
                    ' tblVirASPDebuggingSettings Debugging, " and selectedFields "Behavior.[A],
                    ' Behavior.[B], Debugging.[C], ".
                    columns = Split(fieldName, "/")
                    If IsArray(columns) Then
                        For i = 0 To UBound(columns)
                            strTableNames = Split(columns(i), ",")
                            strAllFields = strAllFields + aspTables(i) + " " + aspSettings(i) + ", "
                            For j = 0 To UBound(strTableNames)
                                selectedFields = selectedFields + aspSettings(i) + "." + strTableNames(j) + ", "
                            Next
                        Next
                        ' Every other listed table is joined to aspSettings(0) on [Site Index], starting
                        ' at 1 to skip a self-join. Each term ends in " AND ", so the server
                        ' condition must follow directly. Example: "Behavior.[Site Index] =
                        ' Debugging.[Site Index] AND ".
                        For j = 1 To UBound(columns)
                            isQuickFilter1 = isQuickFilter1 + aspSettings(0) + ".[Site Index] = " + aspSettings(j) + ".[Site Index]" + " AND "
                        Next
                        ' LastIndexOf(",") cuts off the trailing ", " that each loop pass appends
                        ' to both lists.
                        selectedFields = selectedFields.Substring(0, selectedFields.LastIndexOf(","))
                        strAllFields = strAllFields.Substring(0, strAllFields.LastIndexOf(","))
                        ' For the example above this yields: "Select Distinct Behavior.[A],
                        ' Behavior.[B], Debugging.[C] From tblVirASPBehaviorSettings Behavior,
                        ' tblVirASPDebuggingSettings Debugging where Behavior.[Site Index] =
                        ' Debugging.[Site Index] AND Behavior.[Server name] = " followed by the
                        ' quoted server name. Only the Behavior table is filtered by server.
                        _currentQuery = "Select Distinct " + selectedFields + " From " + strAllFields + " where " + isQuickFilter1 + aspSettings(0) + ".[Server name] = " + objDB.Quotes(_serverName)
                    Else
                        _currentQuery = "Select Distinct B.[Server name], B.[Web Site Name], B.[Site Index], B.[Enable Buffering], B.[Script Language], D.[Send Errors To Browser], D.[Enable Client-side Debugging]," _
                            + " S.[Enable Session State], S.[Maximum Sessions], L.[Queue Length], L.[Response Buffering Limit],C.[Cache Directory Path], C.[Maximum Memory Cached Files], Com.[Partition ID] from tblVirASPBehaviorSettings B," _
                             + " tblVirASPDebuggingSettings D ,tblVirASPSessionSettings S, tblVirASPLimitsSettings L ," _
                             + "tblVirASPCacheSettings C ,tblVirASPComPlusSettings Com Group By B.[Site Index], B.[Web Site Name], B.[Server name], B.[Enable Buffering], B.[Script Language] ,D.[Send Errors To Browser], D.[Enable Client-side Debugging], S.[Enable Session State], S.[Maximum Sessions] ,L.[Queue Length], L.[Response Buffering Limit], C.[Cache Directory Path], C.[Maximum Memory Cached Files], Com.[Partition ID]"
                    End If

                    selectedFieldName = fieldName
                    ' The "/" group separators become commas, so the field combo lists every
                    ' requested column flat, without table aliases.
                    selectedFieldName = Replace(fieldName, "/", ",")
                    a4 = Split(selectedFieldName, ",")
                    For j = 0 To UBound(a4)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(a4(j))
                    Next

                    ' The inner loop exits after its first pass, so each table is added once with
                    ' its own alias. strColumn ends up naming all six ASP tables, whichever groups
                    ' fieldName actually used. It is later passed on as TableNameforSelectedField.
                    For a3 = 0 To UBound(aspTables)
                        For i = 0 To UBound(aspSettings)
                            strColumn = strColumn + aspTables(a3) + " " + aspSettings(a3) + ", "
                            Exit For
                        Next
                    Next

                    strColumn = strColumn.Substring(0, strColumn.LastIndexOf(","))
                    ' a4 is split again from the alias-qualified list, so AllFieldName gets
                    ' entries like "Behavior.[A]" and " Behavior.[B]". The ", " separator leaves a
                    ' leading space on every entry after the first.
                    a4 = Split(selectedFields, ",")
                Case "VirAuthentication"
                    SchemaName = "tblVirAnonymousAuthentication"
                    columns = Split(fieldName, "/")
                    If IsArray(columns) Then
                        For i = 0 To UBound(columns)
                            strTableNames = Split(columns(i), ",")
                            ' The pattern is the same as for ASP, but the aliases are
                            ' authentication names, e.g. "tblVirAnonymousAuthentication
                            ' AnonymousAuthentication, ".
                            strAllFields = strAllFields + authTables(i) + " " + authSettings(i) + ", "
                            For j = 0 To UBound(strTableNames)
                                selectedFields = selectedFields + authSettings(i) + "." + strTableNames(j) + ", "
                            Next

                        Next
                        For j = 1 To UBound(columns)
                            isQuickFilter1 = isQuickFilter1 + authSettings(0) + ".[Site Index] = " + authSettings(j) + ".[Site Index]" + " AND "
                        Next
                        For i = 0 To UBound(columns)
                            ' Unlike the ASP case, every listed auth table is filtered by server name.
                            ' Length - 4 strips the final "AND " and leaves one trailing space.
                            strComidtion = strComidtion + authSettings(i) + ".[Server name] = " + objDB.Quotes(_serverName) + " AND "
                        Next
                        strComidtion = strComidtion.Substring(0, strComidtion.Length - 4)
                        selectedFields = selectedFields.Substring(0, selectedFields.LastIndexOf(","))
                        strAllFields = strAllFields.Substring(0, strAllFields.LastIndexOf(","))
                        ' Example with two groups: "... where AnonymousAuthentication.[Site Index]
                        ' = BasicAuthentication.[Site Index] AND AnonymousAuthentication.[Server
                        ' name] = 'x' AND BasicAuthentication.[Server name] = 'x' ", where 'x'
                        ' stands for objDB.Quotes(_serverName).
                        _currentQuery = "Select Distinct " + selectedFields + " From " + strAllFields + " where " + isQuickFilter1 + strComidtion
                    Else
                        _currentQuery = "Select Distinct AnonymousAuthentication.[Server name], AnonymousAuthentication.[Web Site Name], AnonymousAuthentication.[Site Index], AnonymousAuthentication.[Enabled], " + _
                            "AnonymousAuthentication.[User name], BasicAuthentication.[Enabled], BasicAuthentication.[Default Logon Domain], WindowsAuthentication.[Enabled]," + _
                            "DigestAuthentication.[Enabled], ClientCertificateMapAuthentication.[Enabled]  from tblVirAnonymousAuthentication AnonymousAuthentication," + _
                            " tblVirBasicAuthentication BasicAuthentication, tblVirWindowsAuthentication WindowsAuthentication, tblVirDigestAuthentication DigestAuthentication," + _
                            " tblVirClntCertMapAuthentication ClientCertificateMapAuthentication  where AnonymousAuthentication.[Site Index]= WindowsAuthentication.[Site Index] Group By AnonymousAuthentication.[Server name], AnonymousAuthentication.[Web Site Name], AnonymousAuthentication.[Site Index], AnonymousAuthentication.[Enabled], " + _
                             "AnonymousAuthentication.[User name], BasicAuthentication.[Enabled], BasicAuthentication.[Default Logon Domain], WindowsAuthentication.[Enabled], " + _
                             "DigestAuthentication.[Enabled], ClientCertificateMapAuthentication.[Enabled]"
                    End If
                    ' Unlike the ASP case, the field combo is filled from
                    ' GetFieldNameForBuiltinReports for this report key, not from the caller's
                    ' fieldName.
                    selectedFieldName = objDB.GetFieldNameForBuiltinReports(selectedReport)
                    selectedFieldName = Replace(selectedFieldName, "/", ",")
                    a4 = Split(selectedFieldName, ",")
                    For j = 0 To UBound(a4)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(a4(j))
                    Next

                    ' As in the ASP case, the early Exit For lists each of the five auth tables
                    ' once with its alias.
                    For a3 = 0 To UBound(authTables)
                        For i = 0 To UBound(authSettings)
                            strColumn = strColumn + authTables(a3) + " " + authSettings(a3) + ", "
                            Exit For
                        Next
                    Next
                    strColumn = strColumn.Substring(0, strColumn.LastIndexOf(","))
                    a4 = Split(selectedFields, ",")

                Case "VirCGI"
                    ' Each single-table report uses the bare table name for both strColumn and
                    ' SchemaName. SchemaName drives the row-count check below. Column names are
                    ' not alias-qualified here, so a4 and the combo both hold fieldName's entries
                    ' as given.
                    strColumn = "tblVirCGIProperties"
                    SchemaName = "tblVirCGIProperties"
                    ' The query is "select Distinct <fieldName> from tblVirCGIProperties where
                    ' [Server name] = " plus the quoted server. The same shape repeats for every
                    ' single-table case below.
                    _currentQuery = "select Distinct " + fieldName + " from " + strColumn + " where [Server name] = " + objDB.Quotes(_serverName)
                    selectedFieldName = fieldName
                    a4 = Split(selectedFieldName, ",")
                    For j = 0 To UBound(a4)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(a4(j))
                    Next

                Case "VirtualDirectorySize"
                    strColumn = "tblVirtualDirectorySize"
                    SchemaName = "tblVirtualDirectorySize"
                    _currentQuery = "select Distinct " + fieldName + " from " + strColumn + " where [Server name] = " + objDB.Quotes(_serverName)
                    selectedFieldName = fieldName
                    a4 = Split(selectedFieldName, ",")
                    For j = 0 To UBound(a4)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(a4(j))
                    Next

                Case "VirCompression"
                    strColumn = "tblVirCompressionSettings"
                    SchemaName = "tblVirCompressionSettings"
                    _currentQuery = "select Distinct " + fieldName + " from " + strColumn + " where [Server name] = " + objDB.Quotes(_serverName)
                    selectedFieldName = fieldName
                    a4 = Split(selectedFieldName, ",")
                    For j = 0 To UBound(a4)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(a4(j))
                    Next


                Case "VirDefault Documents"
                    strColumn = "tblVirDefaultDocuments"
                    SchemaName = "tblVirDefaultDocuments"
                    _currentQuery = "select Distinct " + fieldName + " from " + strColumn + " where [Server name] = " + objDB.Quotes(_serverName)
                    selectedFieldName = fieldName
                    a4 = Split(selectedFieldName, ",")
                    For j = 0 To UBound(a4)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(a4(j))
                    Next


                Case "VirDirectory Browsing"
                    strColumn = "tblVirDirectoryBrowsing"
                    SchemaName = "tblVirDirectoryBrowsing"
                    _currentQuery = "select Distinct " + fieldName + " from " + strColumn + " where [Server name] = " + objDB.Quotes(_serverName)
                    selectedFieldName = fieldName
                    a4 = Split(selectedFieldName, ",")
                    For j = 0 To UBound(a4)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(a4(j))
                    Next


                Case "VirHandler MappingsPermission"
                    ' The permissions report is shown under the "VirHandler Mappings" tab name, so
                    ' it shares that tab and filter context with the mappings report while reading
                    ' tblVirHandlerMapPermissions.
                    BuiltinReportsTabName = "VirHandler Mappings"
                    strColumn = "tblVirHandlerMapPermissions"
                    SchemaName = "tblVirHandlerMapPermissions"
                    _currentQuery = "select Distinct " + fieldName + " from " + strColumn + " where [Server name] = " + objDB.Quotes(_serverName)
                    selectedFieldName = fieldName
                    a4 = Split(selectedFieldName, ",")
                    For j = 0 To UBound(a4)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(a4(j))
                    Next


                Case "VirHandler Mappings"
                    strColumn = "tblVirHandlerMappings"
                    SchemaName = "tblVirHandlerMappings"
                    _currentQuery = "select Distinct " + fieldName + " from " + strColumn + " where [Server name] = " + objDB.Quotes(_serverName)
                    selectedFieldName = fieldName
                    a4 = Split(selectedFieldName, ",")
                    For j = 0 To UBound(a4)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(a4(j))
                    Next


                Case "VirHTTP Response Headers"
                    strColumn = "tblVirCommonHTTPResponseHeaders"
                    SchemaName = "tblVirCommonHTTPResponseHeaders"
                    _currentQuery = "select Distinct " + fieldName + " from " + strColumn + " where [Server name] = " + objDB.Quotes(_serverName)
                    selectedFieldName = fieldName
                    a4 = Split(selectedFieldName, ",")
                    For j = 0 To UBound(a4)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(a4(j))
                    Next

            End Select
            ' The UIManagement.Common instance gets the server and tab name before any status
            ' process is started through it.
            mInstance.IsBuiltinReportsSelected = True
            mInstance._serverName = _serverName
            mInstance.BuiltinReportsTabName = BuiltinReportsTabName
            ' The row count looks only at SchemaName, the first table of the joined reports. If
            ' fieldName matched no case, SchemaName stays empty and _currentQuery keeps whatever
            ' value it held before this call.
            m = "select count(*) from " + SchemaName + " where [Server name] = " + objDB.Quotes(_serverName)
            ' Zero rows for this server starts the status updater. The owner is frmBuiltinReport
            ' on a first open, or frmBuiltinReportsData when IsRefreshSelected is True.
            If objDB.NumberOfRecords(m, mVariables._webSiteVirDirMDBName) = 0 Then
                mInstance.processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                isCanceled = False

                If IsRefreshSelected = False Then
                    mInstance.processStatusUpdater.StartProcess(frmBuiltinReport, "", Nothing)
                Else
                    mInstance.processStatusUpdater.StartProcess(frmBuiltinReportsData, "", Nothing)
                End If
                ' This clears the form's own processStatusUpdater field, which is separate from
                ' the mInstance.processStatusUpdater just started.
                If Not processStatusUpdater Is Nothing Then
                    processStatusUpdater = Nothing
                End If
            End If

            ' This checks IISGlobalDatabase.mdb for a saved filter under ReportIndex and report
            ' type "5". Without one, the unfiltered query fills the grid and becomes ResultQuery.
            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " + objDB.Quotes(ReportIndex) + " AND [Report Type] = " + objDB.Quotes("5"), "IISGlobalDatabase.mdb") = 0 Then
                objDB.ReadRecord(_currentQuery, objBuiltinReportsData.BuiltinReportsDataGrid, mVariables._webSiteVirDirMDBName, False, False)
                objBuiltinReportsData.ResultQuery = _currentQuery
            Else
                Dim rQuery As String = ""
                ' With a saved filter, rQuery receives the filtered query. If this call returns
                ' False, the grid is not reloaded and ResultQuery keeps its earlier value.
                If GetFilterConditionforQuickFilterORAdvancedfilter(ReportIndex, "5", _currentQuery, rQuery) Then

                    objBuiltinReportsData.ResultQuery = rQuery
                    objDB.ReadRecord(rQuery, objBuiltinReportsData.BuiltinReportsDataGrid, mVariables._webSiteVirDirMDBName, False, False)
                End If
            End If

            whereClause1 = _currentQuery
            ' Mid keeps the text from the first "where" onward, e.g. "where [Server name] = " plus
            ' the quoted server, for advancedFilterWhereClause. Every query built above writes
            ' "where" in lowercase.
            whereClause1 = Mid(whereClause1, InStr(whereClause1, "where"))

            o = MainForm.ActiveMdiChild

            ' Example: a ReportName of "Virtual Directory,ASP DOT NET" is shown as "Virtual
            ' Directory / ASP.NET".
            _reportNameForBuiltinReports = Replace(ReportName, ",", " / ")
            _reportNameForBuiltinReports = Replace(_reportNameForBuiltinReports, "ASP DOT NET", "ASP.NET")

            objBuiltinReportsData.txtSelectedReportName.Text = _reportNameForBuiltinReports
            objBuiltinReportsData.txtSelectedServer.Text = _serverName
            objBuiltinReportsData.CurrentQuery = _currentQuery
            objBuiltinReportsData.CurrentDBName = mVariables._webSiteVirDirMDBName
            objBuiltinReportsData.ServerName = _serverName
            objBuiltinReportsData.ReportName = ReportName
            objBuiltinReportsData.ReportSubCategory = ReportSubcategory
            objBuiltinReportsData.SelectedTabforAdvanced = selectedTabForAdvancedFilter
            objBuiltinReportsData.AllFieldName = Nothing
            ' For the ASP and auth reports, AllFieldName receives the alias-qualified column list.
            ' For the others it receives fieldName split on commas.
            objBuiltinReportsData.AllFieldName = a4
            objBuiltinReportsData.TableNameforSelectedField = strColumn
            objBuiltinReportsData.ReportID = ReportIndex
            objBuiltinReportsData.RefreshServerName = _serverName
            ' RefreshServerName and RefreshFieldName keep the caller's raw arguments, presumably
            ' for re-running the report later.
            objBuiltinReportsData.RefreshFieldName = fieldName
            objBuiltinReportsData.advancedFilterWhereClause = whereClause1
            objBuiltinReportsData.txtEnteredValue.Text = ""
            ' This fills cboAdvancedFilters for the form. Edit and Delete are enabled only when
            ' the call reports that filters are available.
            availableAdvancedFilter = objDB.GetAdvancedFilterName(objBuiltinReportsData, objBuiltinReportsData.cboAdvancedFilters)
            If availableAdvancedFilter = True Then
                objBuiltinReportsData.cmdEditFilter.Enabled = True
                objBuiltinReportsData.cmdDeleteFilter.Enabled = True
                availableAdvancedFilter = False
            Else
                objBuiltinReportsData.cmdEditFilter.Enabled = False
                objBuiltinReportsData.cmdDeleteFilter.Enabled = False
            End If

            ' The same saved-filter count as above decides whether the form's filter controls are
            ' restored from the stored filter or shown as "Not Applied".
            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " + objDB.Quotes(ReportIndex) + " AND [Report Type] = " + objDB.Quotes("5"), "IISGlobalDatabase.mdb") <> 0 Then
                objDB.IsQuickFilterApplied(ReportIndex, "5", IsQuickFilter, qfItems)
                If IsQuickFilter = True Then
                    If qfItems <> String.Empty Then
                        strAllFields1 = Trim(qfItems)
                        ' If the stored condition has a prefix before the first "[", the prefix is
                        ' cut off before parsing and put back on the field afterward. Example:
                        ' "Behavior.[Enable Buffering] = True" gives p = 10, prefix "Behavior."
                        ' and strAllFields1 "[Enable Buffering] = True".
                        p = InStr(strAllFields1, "[", CompareMethod.Binary)
                        If p = 1 Then
                        Else
                            sSelectedFiled = strAllFields1.Substring(0, p - 1)
                            strAllFields1 = strAllFields1.Remove(0, sSelectedFiled.Length)
                        End If
                    End If
                    ' The result is a field, an operator and a value loaded into the quick-filter
                    ' controls. lblFilter then reads, e.g., "Filter: Behavior.[Enable Buffering] =
                    ' 'True' (Quick Filter)", and the advanced combo is reset to "---No
                    ' Filter---".
                    If objDB.SeperatedFilterCondtions(strAllFields1, field, operators, values) = True Then
                        If Not p = 1 Then
                            field = sSelectedFiled + field
                        End If
                        objBuiltinReportsData.cmbSelectedField.Text = Trim(field)
                        objBuiltinReportsData.cmbSelectedOperators.Text = Trim(operators)
                        objBuiltinReportsData.txtEnteredValue.Text = values
                        objBuiltinReportsData.lblFilter.Text = "Filter: " + objBuiltinReportsData.cmbSelectedField.Text + " " + objBuiltinReportsData.cmbSelectedOperators.Text + " " + "'" + objBuiltinReportsData.txtEnteredValue.Text + "'" + " (Quick Filter)"
                        objBuiltinReportsData.cboAdvancedFilters.Text = "---No Filter---"
                    End If
                Else
                    ' A saved advanced filter is shown by name, and the quick-filter controls are
                    ' reset to their placeholders so that only one filter kind appears as active.
                    objDB.IsAdvancedFilterApplied(ReportIndex, "5", isAdvancedFilter, advancedFIlters)
                    If isAdvancedFilter = True Then
                        objBuiltinReportsData.cboAdvancedFilters.Text = advancedFIlters
                        If objBuiltinReportsData.cboAdvancedFilters.Text = "---No Filter---" Then
                            objBuiltinReportsData.cboAdvancedFilters.Text = advancedFIlters
                        End If

                        objBuiltinReportsData.lblFilter.Text = "Filter: " + advancedFIlters + " (Advanced Filter)"
                        objBuiltinReportsData.cmbSelectedField.Text = "---Select Field---"
                        objBuiltinReportsData.cmbSelectedOperators.Text = "---Select Operator---"
                        objBuiltinReportsData.txtEnteredValue.Text = String.Empty
                    End If
                End If

            Else
                objBuiltinReportsData.lblFilter.Text = "Filter: " + "Not Applied"
            End If

            ' The form is shown only after every property and filter control is set, and only then
            ' does the function return True.
            objBuiltinReportsData.Show()
            DisplayWebSiteVirtualDirectoriesforBuiltinReports = True

        Catch ex As Exception
            ' The log entry records the method name and the exception message. The return value
            ' stays False because it was never set on this path.
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("Web Site Settings Virtual Directories for BuiltinReports", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            'Unlocks the Window
            LockWindowUpdate(0)
        Finally
            ' This runs on every path. It clears the status updater reference, releases the window
            ' lock taken before the grid was filled, and drops the database helper.
            processStatusUpdater = Nothing
            'unlocks the window
            LockWindowUpdate(0)
            objDB = Nothing
            o = Nothing
        End Try
    End Function

End Class

' Builds and shows one built-in report of web site settings for a single server in an MDI child
' form, then restores any quick or advanced filter saved for that report. The one function picks
' or reuses the report form and builds a SELECT for the chosen report kind. Most kinds read one
' table. The ASP and Authentication kinds join several settings tables through aliases and a
' shared [Site Index]. It then counts rows to decide whether to start a ProcessStatusUpdater,
' fills the grid with either the plain or the filtered query, and hands the query, field lists and
' table names to the form. Class-level state such as _currentQuery, _serverName,
' objBuiltinReportsData and IsChildformSelected is written here.
Imports Pelvera.ARKIIS.Common
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.UI


Partial Public Class WebSites
    Inherits System.Windows.Forms.Form
#Region "Built-in Reports-Web Sites Reports-Web Site Settings"
    ''' <summary>
    ''' Displays the website settings for built-in reports.
    ''' </summary>
    ''' <param name="selectedReport">Selected report for built-in reports-web sites settings reports</param>
    ''' <param name="serverName">Selected server name</param>
    ''' <param name="fieldName">Selected server specific column</param>
    ''' <returns>True/False</returns>
    Public Function DisplayWebsiteSettingsforBuiltinReports(ByVal selectedReport As String, ByVal serverName As String, ByVal fieldName As String) As Boolean
        ' retVal first holds the GetAdvancedFilterName result and is reset to False afterwards; it
        ' becomes True only once the form has been shown, so any exception makes the function
        ' return False.
        Dim retVal As Boolean
        Dim dataBaseContent As DataBase = Nothing
        Dim ind As Integer
        Dim tableName As String
        Dim tblNameForSecondQuery As String
        Dim allFieldName() As String
        Dim i As Integer
        Dim tableIndex As Integer
        Dim selectedFieldsData() As String
        Dim reportFieldNames() As String
        Dim aspTableNames() As String
        Dim aspNodeNames() As String
        Dim authNodeNames() As String
        Dim authTableNames() As String
        Dim advancedFilterWhereClause As String
        Dim currentQueryForCount As String
        Dim id As Integer
        Dim selectedfields As String
        Dim allAspFields As String
        Dim aspTables As String
        Dim aspJoinFields As String
        Dim aspJoinTables As String
        Dim quickFiltered As Boolean
        Dim isAdvancedFiltered As Boolean
        Dim quickFilterFieldName As String
        Dim advFieldName As String
        Dim filterField As String
        Dim enteredValue As String
        Dim filterOperator As String
        Dim filterValue As String
        Dim aspLoc As Integer
        Dim authLoc As Integer
        Dim aspDel As String
        Dim asp As UIManagement.Common
        Dim progressForm As Object
        ' The accumulator strings start empty because the ASP and Authentication branches build
        ' them by appending with &.
        filterValue = String.Empty
        tblNameForSecondQuery = String.Empty
        Dim query As String = Nothing
        selectedfields = ""
        allFieldName = Nothing
        currentQueryForCount = ""
        tableName = ""
        allAspFields = ""
        aspTables = ""
        aspJoinFields = ""
        Dim aspTableName As String = ""
        aspJoinTables = String.Empty
        quickFiltered = False
        isAdvancedFiltered = False
        quickFilterFieldName = String.Empty
        advFieldName = String.Empty
        aspDel = String.Empty
        enteredValue = String.Empty
        filterField = String.Empty
        filterOperator = String.Empty
        asp = New UIManagement.Common
        ' These four arrays are parallel: index k of aspNodeNames is the alias for table
        ' aspTableNames(k), and likewise for the auth arrays. The slash-separated groups in
        ' fieldName map onto these indexes by position. A fieldName with more groups than entries
        ' raises an index error, which the Catch logs.
        aspNodeNames = New String() {"Behavior", "Debugging", "Sessions", "Limits", "Cache", "ComPlus"}
        authNodeNames = New String() {"AnonymousAuthentication", "BasicAuthentication", "WindowsAuthentication", "DigestAuthentication", "ClientCertificateMapAuthentication"}
        aspTableNames = New String() {"tblASPBehaviorSettings", "tblASPDebuggingSettings", "tblASPSessionSettings", "tblASPLimitsSettings", "tblASPCacheSettings", "tblASPComPlusSettings"}
        authTableNames = New String() {"tblAnonymousAuthentication", "tblBasicAuthentication", "tblWindowsAuthentication", "tblDigestAuthentication", "tblClntCertMapAuthentication"}
        Try
            ' With no child form selected, a new report form is created under MainForm. Otherwise
            ' the active MDI child is reused and its field and operator combos are cut back to
            ' their placeholder entries, so fields from an earlier report do not pile up.
            If Not IsChildformSelected Then
                objBuiltinReportsData = New frmBuiltinReportsData()
                objBuiltinReportsData.MdiParent = MainForm
            Else
                objBuiltinReportsData = CType(MainForm.ActiveMdiChild, frmBuiltinReportsData)
                objBuiltinReportsData.cmbSelectedField.Items.Clear()
                objBuiltinReportsData.cmbSelectedOperators.Items.Clear()
                objBuiltinReportsData.cmbSelectedField.Items.Insert(0, "---Select Field---")
                objBuiltinReportsData.cmbSelectedOperators.Items.Insert(0, "---Select Operator---")
                objBuiltinReportsData.cmbSelectedField.Text = CStr(objBuiltinReportsData.cmbSelectedField.Items(0))
                objBuiltinReportsData.cmbSelectedOperators.Text = CStr(objBuiltinReportsData.cmbSelectedOperators.Items(0))
                IsChildformSelected = True
            End If
            dataBaseContent = New DataBase()
            objBuiltinReportsData.Text = "Built-in Reports-Web Sites Reports-Web Site Settings"
            BuiltinReportsMDB = _webSiteMDBName
            mnuFilterStatus.Text = "Filter: Not Applied"
            ' Painting of the grid window is suspended while it is filled; the Finally block
            ' releases it with IntPtr.Zero on every path.
            LockWindowUpdate(objBuiltinReportsData.BuiltinReportsDataGrid.Handle)
            BuiltinReportsTabName = selectedReport
            _serverName = serverName
            _webSiteSetting = True
            _dotNetSetting = False
            ' Each case sets tableName (used for the row count), aspTableName (handed to the form
            ' as TableNameforSelectedField) and _currentQuery, and fills the field combo. A
            ' selectedReport matching no case leaves tableName empty and _currentQuery at its
            ' previous value.
            Select Case selectedReport
                Case "General"

                    aspTableName = "tblGeneral"
                    tableName = "tblGeneral"
                    ' fieldName is a comma list of columns placed straight into the SELECT, and
                    ' only the server name is quoted. For example "[Server name],[Web Site Name]"
                    ' gives select Distinct [Server name],[Web Site Name] from tblGeneral where
                    ' [Server name] = plus the quoted server, and each comma piece becomes one
                    ' combo entry.
                    _currentQuery = "select Distinct " & fieldName & " from " & aspTableName & " where [Server name] = " & dataBaseContent.Quotes(_serverName)
                    selectedfields = fieldName
                    allFieldName = Split(selectedfields, ",")
                    For i = 0 To UBound(allFieldName)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(allFieldName(i))
                    Next
                ' ApplicationPool reads the same tblGeneral table as General; only the field list
                ' passed in differs.
                Case "ApplicationPool"
                    aspTableName = "tblGeneral"
                    tableName = "tblGeneral"
                    _currentQuery = "select Distinct " & fieldName & " from " & aspTableName & " where [Server name] = " & dataBaseContent.Quotes(_serverName)
                    selectedfields = fieldName
                    allFieldName = Split(selectedfields, ",")
                    For i = 0 To UBound(allFieldName)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(allFieldName(i))
                    Next

                Case "WebSiteSize"
                    aspTableName = "tblWebSiteSize"
                    tableName = "tblWebSiteSize"
                    _currentQuery = "select Distinct " & fieldName & " from " & aspTableName & " where [Server name] = " & dataBaseContent.Quotes(_serverName)
                    selectedfields = fieldName
                    allFieldName = Split(selectedfields, ",")
                    For i = 0 To UBound(allFieldName)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(allFieldName(i))
                    Next
                Case "ASP"
                    tableName = "tblASPBehaviorSettings"
                    ' For ASP, fieldName holds one comma list per settings table, separated by
                    ' '/', in the order of aspTableNames.
                    reportFieldNames = Split(fieldName, "/")

                    If IsArray(reportFieldNames) Then
                        For tableIndex = 0 To UBound(reportFieldNames)
                            selectedFieldsData = Split(reportFieldNames(tableIndex), ",")
                            ' Groups are consumed in order, so the n-th group always takes the
                            ' n-th table and alias and a group cannot skip a table. Example:
                            ' "[Server name],[Enable Buffering]/[Send Errors To Browser]" gives
                            ' FROM tblASPBehaviorSettings Behavior, tblASPDebuggingSettings
                            ' Debugging with fields Behavior.[Server name], Behavior.[Enable
                            ' Buffering], Debugging.[Send Errors To Browser].
                            aspTables = aspTables & aspTableNames(tableIndex) & " " & aspNodeNames(tableIndex) & ", "
                            For i = 0 To UBound(selectedFieldsData)
                                allAspFields = allAspFields & aspNodeNames(tableIndex) & "." & selectedFieldsData(i) & ", "
                            Next
                        Next
                        ' Each other alias in the FROM list is joined to Behavior on [Site Index].
                        For i = 1 To UBound(reportFieldNames)
                            ' With a single group this loop does not run, and aspJoinFields stays
                            ' empty, leaving only the server-name condition.
                            aspJoinFields = aspJoinFields & aspNodeNames(0) & ".[Site Index] = " & aspNodeNames(i) & ".[Site Index]" & " AND "
                        Next
                        ' Cutting at the last comma drops the trailing ", " left by the append
                        ' loops.
                        allAspFields = allAspFields.Substring(0, allAspFields.LastIndexOf(","))
                        aspTables = aspTables.Substring(0, aspTables.LastIndexOf(","))
                        ' Only the Behavior alias is filtered by server; the other tables are tied
                        ' to it through [Site Index]. The example above ends with where
                        ' Behavior.[Site Index] = Debugging.[Site Index] AND Behavior.[Server
                        ' name] = plus the quoted server.
                        _currentQuery = "Select Distinct " & allAspFields & " From " & aspTables & " where " & aspJoinFields & aspNodeNames(0) & ".[Server name] = " & dataBaseContent.Quotes(_serverName)

                    Else
                        _currentQuery = "Select Distinct Behavior.[Server name], Behavior.[Web Site Name], Behavior.[Site Index], Behavior.[Enable Buffering], Behavior.[Script Language], Debugging.[Send Errors To Browser], Debugging.[Enable Client-side Debugging], Sessions.[Enable Session State], Sessions.[Maximum Sessions], Limits.[Queue Length], Limits.[Response Buffering Limit], Cache.[Cache Directory Path], Cache.[Maximum Memory Cached Files], ComPlus.[Partition ID] From tblASPBehaviorSettings Behavior, tblASPDebuggingSettings Debugging, tblASPSessionSettings Sessions, tblASPLimitsSettings Limits, tblASPCacheSettings Cache, tblASPComPlusSettings ComPlus where Behavior.[Site Index] = Debugging.[Site Index] AND Behavior.[Site Index] = Sessions.[Site Index] AND Behavior.[Site Index] = Limits.[Site Index] AND Behavior.[Site Index] = Cache.[Site Index] AND Behavior.[Site Index] = ComPlus.[Site Index] AND Behavior.[Server name] = 'host01.example' Group By Behavior.[Server name], Behavior.[Web Site Name], Behavior.[Site Index], Behavior.[Enable Buffering], Behavior.[Script Language], Debugging.[Send Errors To Browser], Debugging.[Enable Client-side Debugging], Sessions.[Enable Session State], Sessions.[Maximum Sessions], Limits.[Queue Length], Limits.[Response Buffering Limit], Cache.[Cache Directory Path], Cache.[Maximum Memory Cached Files], ComPlus.[Partition ID]"
                    End If


                    'Replacing '/' with ',' for Auth and Asp Reports
                    selectedfields = Replace(fieldName, "/", ",")

                    'If its ASP Report then split the field names
                    allFieldName = Split(selectedfields, ",")
                    ' The combo receives the bare column names without aliases, while allFieldName
                    ' is later replaced with the aliased list.
                    For i = 0 To UBound(allFieldName)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(allFieldName(i))
                    Next

                    'Add aspTable name to the whereclause
                    For ind = 0 To UBound(aspTableNames)
                        ' The inner loop exits after its first pass, so each table is appended
                        ' once. aspTableName ends as all six "table alias" pairs, however many
                        ' groups were selected.
                        For id = 0 To UBound(aspNodeNames)
                            aspTableName = aspTableName & aspTableNames(ind) & " " & aspNodeNames(ind) & ", "
                            Exit For
                        Next
                    Next
                    ' Removes the trailing ", " from the table list.
                    aspTableName = aspTableName.Substring(0, aspTableName.LastIndexOf(","))
                    ' allFieldName now holds the alias-qualified fields, for example
                    ' "Behavior.[Enable Buffering]". Every entry after the first keeps a leading
                    ' space from the ", " separator. This array, not the combo list, is what the
                    ' form receives as AllFieldName.
                    allFieldName = Split(allAspFields, ",")
                Case "Authentication"
                    tableName = "tblAnonymousAuthentication"
                    ' Authentication follows the ASP pattern over the five auth tables and
                    ' aliases.
                    reportFieldNames = Split(fieldName, "/")
                    If IsArray(reportFieldNames) Then
                        For tableIndex = 0 To UBound(reportFieldNames)
                            selectedFieldsData = Split(reportFieldNames(tableIndex), ",")
                            aspTables = aspTables & authTableNames(tableIndex) & " " & authNodeNames(tableIndex) & ", "
                            For i = 0 To UBound(selectedFieldsData)
                                allAspFields = allAspFields & authNodeNames(tableIndex) & "." & selectedFieldsData(i) & ", "
                            Next
                        Next
                        'add criteria for auth report
                        For i = 1 To UBound(reportFieldNames)
                            aspJoinFields = aspJoinFields & authNodeNames(0) & ".[Site Index] = " & authNodeNames(i) & ".[Site Index]" & " AND "
                        Next
                        ' Unlike ASP, every joined alias gets its own server-name condition. Two
                        ' groups give AnonymousAuthentication.[Server name] = 'x' AND
                        ' BasicAuthentication.[Server name] = 'x' AND.
                        For i = 0 To UBound(reportFieldNames)
                            aspJoinTables = aspJoinTables & authNodeNames(i) & ".[Server name] = " & dataBaseContent.Quotes(_serverName) & " AND "
                        Next
                        ' Dropping the last four characters removes the final "AND " and leaves a
                        ' trailing space.
                        aspJoinTables = aspJoinTables.Substring(0, aspJoinTables.Length - 4)
                        allAspFields = allAspFields.Substring(0, allAspFields.LastIndexOf(","))
                        aspTables = aspTables.Substring(0, aspTables.LastIndexOf(","))
                        _currentQuery = "Select Distinct " & allAspFields & " From " & aspTables & " where " & aspJoinFields & aspJoinTables
                    Else
                        _currentQuery = "Select Distinct AnonymousAuthentication.[Server name], AnonymousAuthentication.[Web Site Name], AnonymousAuthentication.[Site Index], AnonymousAuthentication.[Enabled], AnonymousAuthentication.[User name], BasicAuthentication.[Enabled], BasicAuthentication.[Default Logon Domain], WindowsAuthentication.[Enabled],DigestAuthentication.[Enabled], ClientCertificateMapAuthentication.[Enabled]  from tblAnonymousAuthentication AnonymousAuthentication, tblBasicAuthentication BasicAuthentication, tblWindowsAuthentication WindowsAuthentication, tblDigestAuthentication DigestAuthentication, tblClntCertMapAuthentication ClientCertificateMapAuthentication where AnonymousAuthentication.[Site Index] = BasicAuthentication.[Site index] AND AnonymousAuthentication.[Site Index]=WindowsAuthentication.[Site Index] AND AnonymousAuthentication.[Site Index]= DigestAuthentication.[Site Index] AND  AnonymousAuthentication.[Site Index]= ClientCertificateMapAuthentication.[Site Index] AND AnonymousAuthentication.[Site Index]= ClientCertificateMapAuthentication.[Site Index]  Group By AnonymousAuthentication.[Server name], AnonymousAuthentication.[Web Site Name], AnonymousAuthentication.[Site Index], AnonymousAuthentication.[Enabled], AnonymousAuthentication.[User name], BasicAuthentication.[Enabled], BasicAuthentication.[Default Logon Domain], WindowsAuthentication.[Enabled], DigestAuthentication.[Enabled], ClientCertificateMapAuthentication.[Enabled]"
                    End If


                    'Get the auth report fields from the arkiis.config file
                    selectedfields = dataBaseContent.GetFieldNameForBuiltinReports(selectedReport)

                    'Replacing '/' with ',' for Auth and Asp Reports
                    selectedfields = Replace(selectedfields, "/", ",")

                    'If its Web site settings-Authentication reports then split the selected table name and add all the selected fields
                    allFieldName = Split(selectedfields, ",")
                    ' The combo is filled from the list returned by GetFieldNameForBuiltinReports,
                    ' not from the fieldName parameter, so it can differ from the columns actually
                    ' queried.
                    For i = 0 To UBound(allFieldName)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(allFieldName(i))
                    Next

                    'Add AuthTable name to the whereclause
                    For ind = 0 To UBound(authTableNames)
                        ' As in the ASP case, each auth table is appended once, so aspTableName
                        ' lists all five aliased tables.
                        For id = 0 To UBound(authNodeNames)
                            aspTableName = aspTableName & authTableNames(ind) & " " & authNodeNames(ind) & ", "
                            Exit For
                        Next
                    Next
                    aspTableName = aspTableName.Substring(0, aspTableName.LastIndexOf(","))
                    ' allFieldName again becomes the alias-qualified list built from allAspFields.
                    allFieldName = Split(allAspFields, ",")

                Case "CGI"
                    aspTableName = "tblCGIProperties"
                    tableName = "tblCGIProperties"
                    _currentQuery = "select Distinct " & fieldName & " from " & aspTableName & " where [Server name] = " & dataBaseContent.Quotes(_serverName)
                    selectedfields = fieldName
                    allFieldName = Split(selectedfields, ",")
                    For i = 0 To UBound(allFieldName)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(allFieldName(i))
                    Next
                Case "Compression"
                    aspTableName = "tblCompressionSettings"
                    tableName = "tblCompressionSettings"
                    _currentQuery = "select Distinct " & fieldName & " from " & aspTableName & " where [Server name] = " & dataBaseContent.Quotes(_serverName)
                    selectedfields = fieldName
                    allFieldName = Split(selectedfields, ",")
                    For i = 0 To UBound(allFieldName)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(allFieldName(i))
                    Next
                Case "Default Documents"
                    aspTableName = "tblDefaultDocuments"
                    tableName = "tblDefaultDocuments"
                    _currentQuery = "select Distinct " & fieldName & " from " & aspTableName & " where [Server name] = " & dataBaseContent.Quotes(_serverName)
                    selectedfields = fieldName
                    allFieldName = Split(selectedfields, ",")
                    For i = 0 To UBound(allFieldName)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(allFieldName(i))
                    Next

                Case "Directory Browsing"
                    aspTableName = "tblDirectoryBrowsing"
                    tableName = "tblDirectoryBrowsing"
                    _currentQuery = "select Distinct " & fieldName & " from " & aspTableName & " where [Server name] = " & dataBaseContent.Quotes(_serverName)
                    selectedfields = fieldName
                    allFieldName = Split(selectedfields, ",")
                    For i = 0 To UBound(allFieldName)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(allFieldName(i))
                    Next

                ' This kind is relabelled "Handler Mappings" for BuiltinReportsTabName, which asp
                ' and the error log then carry. The query still reads tblHandlerMapPermissions.
                Case "Handler MappingsPermission"
                    BuiltinReportsTabName = "Handler Mappings"
                    aspTableName = "tblHandlerMapPermissions"
                    tableName = "tblHandlerMapPermissions"
                    _currentQuery = "select Distinct " & fieldName & " from " & aspTableName & " where [Server name] = " & dataBaseContent.Quotes(_serverName)
                    selectedfields = fieldName
                    allFieldName = Split(selectedfields, ",")
                    For i = 0 To UBound(allFieldName)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(allFieldName(i))

                    Next

                Case "Handler Mappings"
                    aspTableName = "tblHandlerMappings"
                    tableName = "tblHandlerMappings"
                    _currentQuery = "select Distinct " & fieldName & " from " & aspTableName & " where [Server name] = " & dataBaseContent.Quotes(_serverName)
                    selectedfields = fieldName
                    allFieldName = Split(selectedfields, ",")
                    For i = 0 To UBound(allFieldName)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(allFieldName(i))
                    Next
                Case "HTTP Response Headers"
                    aspTableName = "tblCommonHTTPResponseHeaders"
                    tableName = "tblCommonHTTPResponseHeaders"
                    _currentQuery = "select Distinct " & fieldName & " from " & aspTableName & " where [Server name] = " & dataBaseContent.Quotes(_serverName)
                    selectedfields = fieldName
                    allFieldName = Split(selectedfields, ",")
                    For i = 0 To UBound(allFieldName)
                        objBuiltinReportsData.cmbSelectedField.Items.Add(allFieldName(i))
                    Next
            End Select

            ' For ASP and Authentication, tableName is the first table only, so the count checks
            ' whether that table has rows for this server.
            currentQueryForCount = "select count(*) from " & tableName & " where [Server name] = " & dataBaseContent.Quotes(_serverName)
            asp.IsBuiltinReportsSelected = True
            asp._serverName = _serverName
            asp.BuiltinReportsTabName = BuiltinReportsTabName
            ' asp already carries the report flag, the server and the tab when this runs. When the
            ' count is zero, a ProcessStatusUpdater is started on frmBuiltinReport, or on
            ' frmBuiltinReportsData when IsRefreshSelected is set, after isCanceled is reset.
            If dataBaseContent.NumberOfRecords(currentQueryForCount, _webSiteMDBName) = 0 Then
                asp.processStatusUpdater = New ProcessStatusUpdater(True)
                isCanceled = False
                If Not IsRefreshSelected Then
                    asp.processStatusUpdater.StartProcess(frmBuiltinReport, "", Nothing)
                Else
                    asp.processStatusUpdater.StartProcess(frmBuiltinReportsData, "", Nothing)
                End If
                ' This clears the class-level processStatusUpdater field, not the one held by asp.
                If processStatusUpdater IsNot Nothing Then
                    processStatusUpdater = Nothing
                End If
            End If
            ' Report Type "5" together with ReportIndex keys this report's saved filters in
            ' tblQuickAndAdvancedFilter. With no saved row, the grid loads the plain query.
            ' Otherwise the grid loads only if GetFilterConditionforQuickFilterORAdvancedfilter
            ' returns True, using the full filtered query it writes into
            ' advancedFilterWhereClause.
            If dataBaseContent.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & dataBaseContent.Quotes(ReportIndex) & " AND [Report Type] = " & dataBaseContent.Quotes("5"), "IISGlobalDatabase.mdb") = 0 Then
                dataBaseContent.ReadRecord(_currentQuery, objBuiltinReportsData.BuiltinReportsDataGrid, _webSiteMDBName, False, False)
                objBuiltinReportsData.ResultQuery = _currentQuery
            Else
                advancedFilterWhereClause = ""
                If GetFilterConditionforQuickFilterORAdvancedfilter(ReportIndex, "5", _currentQuery, advancedFilterWhereClause) Then
                    objBuiltinReportsData.ResultQuery = advancedFilterWhereClause
                    dataBaseContent.ReadRecord(advancedFilterWhereClause, objBuiltinReportsData.BuiltinReportsDataGrid, _webSiteMDBName, False, False)
                End If
            End If

            query = _currentQuery
            ' Keeps the text from the first "where" onward. For example, "select Distinct [X] from
            ' tblGeneral where [Server name] = 'a'" becomes "where [Server name] = 'a'", which the
            ' form stores as advancedFilterWhereClause.
            query = Mid(query, InStr(query, "where"))

            'Storing the Report Name into a variable for update the details in the report
            _reportNameForBuiltinReports = Replace(ReportName, ",", " / ")
            _reportNameForBuiltinReports = Replace(_reportNameForBuiltinReports, "ASP DOT NET", "ASP.NET")
            objBuiltinReportsData.txtSelectedReportName.Text = _reportNameForBuiltinReports
            objBuiltinReportsData.txtSelectedServer.Text = _serverName
            objBuiltinReportsData.CurrentQuery = _currentQuery
            objBuiltinReportsData.CurrentDBName = _webSiteMDBName
            objBuiltinReportsData.ServerName = _serverName
            objBuiltinReportsData.ReportName = ReportName
            objBuiltinReportsData.ReportSubCategory = ReportSubcategory
            objBuiltinReportsData.SelectedTabforAdvanced = selectedTabForAdvancedFilter
            objBuiltinReportsData.AllFieldName = Nothing
            objBuiltinReportsData.AllFieldName = allFieldName
            ' For single-table reports this is one table name; for ASP and Authentication it is
            ' the full aliased table list built above.
            objBuiltinReportsData.TableNameforSelectedField = aspTableName
            objBuiltinReportsData.ReportID = ReportIndex
            objBuiltinReportsData.RefreshServerName = _serverName
            objBuiltinReportsData.RefreshFieldName = fieldName
            objBuiltinReportsData.advancedFilterWhereClause = query
            objBuiltinReportsData.txtEnteredValue.Text = ""
            'Check whether the Advanced filter name is available in the Tblavnedfilter table
            retVal = dataBaseContent.GetAdvancedFilterName(objBuiltinReportsData, objBuiltinReportsData.cboAdvancedFilters)
            ' Edit and Delete are enabled only when GetAdvancedFilterName reports saved advanced
            ' filters. retVal is then cleared so that only reaching Show returns True.
            If retVal Then
                objBuiltinReportsData.cmdEditFilter.Enabled = True
                objBuiltinReportsData.cmdDeleteFilter.Enabled = True
                retVal = False
            Else
                objBuiltinReportsData.cmdEditFilter.Enabled = False
                objBuiltinReportsData.cmdDeleteFilter.Enabled = False
            End If
            ' This repeats the saved-filter count. When a row exists, either the quick filter or
            ' the advanced filter is restored into the form's controls.
            If dataBaseContent.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & dataBaseContent.Quotes(ReportIndex) & " AND [Report Type] = " & dataBaseContent.Quotes("5"), "IISGlobalDatabase.mdb") <> 0 Then
                dataBaseContent.IsQuickFilterApplied(ReportIndex, "5", quickFiltered, quickFilterFieldName)
                If quickFiltered Then
                    If Not quickFilterFieldName = String.Empty Then
                        filterValue = Trim(quickFilterFieldName)
                        ' aspLoc is the 1-based position of the first '['. A value with no '['
                        ' gives aspLoc 0, and the Substring call with length -1 then raises and
                        ' sends control to the Catch.
                        aspLoc = InStr(filterValue, "[")
                        authLoc = InStr(filterValue, "]")

                        ' Text before the first '[' is split off into aspDel and removed from
                        ' filterValue. For "ASP [Enable Buffering] ...", aspLoc is 5, aspDel is
                        ' "ASP " and filterValue becomes "[Enable Buffering] ...".
                        If Not aspLoc = 1 Then

                            'Get the first data from the quickfilter value i.e ASP Enable Buffering from ASP Enable Buffering equal To "True"
                            aspDel = filterValue.Substring(0, aspLoc - 1)

                            'Remove the first (aspDelLength) characters from the filterValue i.e Enable Buffering equal To "True"
                            filterValue = filterValue.Remove(0, aspDel.Length)

                        End If
                    End If

                    ' When the condition cannot be separated, the controls keep their placeholder
                    ' text and the quick filter is not shown.
                    If dataBaseContent.SeperatedFilterCondtions(filterValue, filterField, filterOperator, enteredValue) Then
                        'Condition to check if third letter is not '[' then in this case the ASP/Auth reports selected either with one field
                        If Not aspLoc = 1 Then
                            ' The prefix split off earlier is put back, so the combo shows the
                            ' same field text that was saved.
                            filterField = aspDel + filterField
                        End If
                        objBuiltinReportsData.cmbSelectedField.Text = Trim(filterField)
                        objBuiltinReportsData.cmbSelectedOperators.Text = Trim(filterOperator)
                        objBuiltinReportsData.txtEnteredValue.Text = enteredValue
                        objBuiltinReportsData.lblFilter.Text = "Filter: " & objBuiltinReportsData.cmbSelectedField.Text & " " & objBuiltinReportsData.cmbSelectedOperators.Text & " '" & objBuiltinReportsData.txtEnteredValue.Text & "' (Quick Filter)"
                        ' A restored quick filter forces the advanced filter combo to its
                        ' no-filter entry so that only one filter appears active.
                        objBuiltinReportsData.cboAdvancedFilters.Text = "---No Filter---"
                    End If
                Else
                    ' Reached only when no quick filter is applied; a saved advanced filter name
                    ' is shown and the quick filter controls are reset to their placeholders.
                    dataBaseContent.IsAdvancedFilterApplied(ReportIndex, "5", isAdvancedFiltered, advFieldName)
                    If isAdvancedFiltered Then
                        objBuiltinReportsData.cboAdvancedFilters.Text = advFieldName
                        If objBuiltinReportsData.cboAdvancedFilters.Text = "---No Filter---" Then
                            objBuiltinReportsData.cboAdvancedFilters.Text = advFieldName
                        End If
                        objBuiltinReportsData.lblFilter.Text = "Filter: " & advFieldName & " (Advanced Filter)"
                        objBuiltinReportsData.cmbSelectedField.Text = "---Select Field---"
                        objBuiltinReportsData.cmbSelectedOperators.Text = "---Select Operator---"
                        objBuiltinReportsData.txtEnteredValue.Text = String.Empty
                    End If
                End If
            Else
                objBuiltinReportsData.lblFilter.Text = "Filter: Not Applied"
            End If
            ' The form is shown only after the grid, query, field lists and filter controls are
            ' all set.
            objBuiltinReportsData.Show()
            retVal = True
        Catch ex As Exception
            ' The log entry combines the method name with the current tab name; retVal stays False
            ' on this path.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("BuiltinReportsWebSiteSettings", System.Reflection.MethodBase.GetCurrentMethod.Name & "-" & BuiltinReportsTabName, ex.Message)
            LockWindowUpdate(IntPtr.Zero)
        Finally
            ' Runs on success and failure alike: it drops the class-level updater and the local
            ' objects, and releases the window lock.
            processStatusUpdater = Nothing
            LockWindowUpdate(IntPtr.Zero)
            dataBaseContent = Nothing
            progressForm = Nothing
            asp = Nothing
        End Try
        Return retVal
    End Function

#End Region
End Class

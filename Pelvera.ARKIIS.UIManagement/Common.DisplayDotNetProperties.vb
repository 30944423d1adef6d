Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Security
Imports System.Security.AccessControl
Imports System.Security.Permissions
Imports Pelvera.Office.Application

Imports Pelvera.ARKIIS.Common
Imports Microsoft.Web.Administration
Imports Pelvera.Office.Application.Word
Imports Pelvera.Office.Application.Excel
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.FileUtility
Imports Pelvera.ARKIIS.Common.Statistics

Partial Public  Class Common
    Implements IDisposable, ISchedule, ICustomReports
#Region " Component  Designer generated code"


#End Region

#Region " Display .Net Properties"

    ''' <summary>
    ''' Loads one .NET configuration category into the grid. At server level it covers one server;
    ''' when _isGroupLevel is set it covers every server in the table. The ByRef outputs are written
    ''' only at the end of the Try block, so after an exception they keep the caller's values,
    ''' except resultQuery, which may already have been set. bottomtabVisible is set False for the
    ''' single-grid categories and left as passed for Compilation and Providers.
    ''' </summary>
    Public Sub DisplayDotNetProperties(ByVal activeForm As Object, ByVal serverName As String, ByVal topselectedTabName As String, ByVal bottomSelectedTabName As String, ByVal MDBName As String, ByVal tableName As String, ByVal datagrid As DataGridView, ByRef currentQuery As String, ByRef resultQuery As String, ByRef tableNameforSelectedField As String, ByRef currentDBName As String, ByRef reportID As String, ByRef refreshServerName As String, ByRef advancedFilterWhereClause As String, Optional ByRef bottomtabVisible As Boolean = False)
        ' A new DataBase object is created on every call, so its power export and comparison flags
        ' hold only what the If block below sets. Every count and every grid read in this call
        ' goes through this one object, and _currentDBName is taken from it after the reads
        ' finish.
        Dim DB As New Pelvera.ARKIIS.Common.DataBase
        Dim filterquery As String = String.Empty
        Dim CountQuery As String = String.Empty
        Dim SelectedFields As String = String.Empty
        ' Left unassigned here. Each filtered branch sets it to an empty string just before
        ' passing it ByRef to GetFilterConditionforQuickFilterORAdvancedfilter, and that call is
        ' the only place it gets query text.
        Dim SelectField As String

        ' Holds the report number of the tab that was served. It keeps this empty initial value
        ' when neither the top nor the bottom tab name matches a case, and that empty value is
        ' what reaches reportID at the end.
        Dim reportNo As String = String.Empty

        Try

            ' Cleared on every call so a single-grid category never keeps the sub-tab name from an
            ' earlier call; only Compilation and Providers copy in the bottom tab name.
            _bottomSelectedTabName = ""
            ' Stored in the class field before the Select Case, which branches on the field rather
            ' than on the parameter. After any call, the field therefore names the top tab of the
            ' most recent call, even when that tab matched no case.
            _topSelectedTabName = topselectedTabName

            ' _serverName is quoted into every server-level count and select below, and it is
            ' handed back to the caller through refreshServerName.
            _serverName = serverName
            ' Records the database name for the rest of the class. The reads in this method use
            ' the MDBName parameter directly, not this field.
            _MDBName = MDBName
            ' Every category reads all columns of its table.
            SelectedFields = "*"
            ' Power export takes precedence over comparison reports: when both flags are set, only
            ' the power export path is given to DB. Either way, the database location is fixed
            ' before any query below runs.
            If ISPowerExport Then
                ' The path comes from the class field _applicationPathforPowerExport as it stands
                ' at the moment of this call.
                DB.ISPowerExport = True
                DB.PowerExportPath = _applicationPathforPowerExport
            ElseIf IsComparisonReports Then
                ' Reached only when ISPowerExport is false. The path handed to DB comes from
                ' _referenceapplicationPathforComparisonReports.
                DB.IsComparisonReports = True
                DB.ComparisonReportsPath = _referenceapplicationPathforComparisonReports
            Else
                ' Neither mode is active, so both flags are set to false explicitly and DB
                ' receives no alternate path.
                DB.ISPowerExport = False
                DB.IsComparisonReports = False
            End If


            ' Top tab names must match these labels exactly, including the trailing space in
            ' "Connection Strings ". With no match nothing is collected or read, reportID comes
            ' back empty, and currentQuery returns whatever _currentQuery held from the previous
            ' call.
            Select Case _topSelectedTabName
                Case "Compilation"
                    ' The sub-tab name is copied only for the categories that have sub-tabs. The
                    ' inner Select Case below branches on this field, which holds the empty string
                    ' set at the top of the call until this line runs.
                    _bottomSelectedTabName = bottomSelectedTabName
                    ' The count is taken per server at server level and over the whole table at
                    ' group level; a count of zero means nothing has been gathered yet for that
                    ' scope.
                    If Not _isGroupLevel Then
                        ' Example: tableName tblX and server WEB01 give select count(*) from tblX
                        ' where [Server name] = 'WEB01', with the quoting supplied by DB.Quotes.
                        CountQuery = "select count(*) from " & tableName & " where [Server name] = " & DB.Quotes(_serverName)
                    Else
                        ' At group level every row in the table counts, so rows gathered for any
                        ' one server are enough to skip collection for the whole group.
                        CountQuery = "select count(*) from " & tableName
                    End If
                    ' Collection starts only when the count is zero, and before the grid read
                    ' below, so the read runs after StartProcess returns. The count covers the
                    ' whole category table, so Compilation and Providers collect once for all of
                    ' their sub-tabs.
                    If DB.NumberOfRecords(CountQuery, MDBName) = 0 Then
                        ' The updater is stored in the class field processStatusUpdater rather
                        ' than in a local, so it is state shared with the rest of Common while the
                        ' collection runs.
                        processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                        ' Reset before StartProcess so the flag starts false for this collection
                        ' run.
                        isCanceled = False
                        ' The grid reads further down query the same table that was just counted
                        ' as empty. They therefore see only what exists once this call has
                        ' returned.
                        processStatusUpdater.StartProcess(activeForm)
                        ' Only the reference is dropped once StartProcess returns; a new updater
                        ' is created for each run.
                        If Not processStatusUpdater Is Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If

                    ' A bottom tab name that matches none of these cases leaves the grid unread
                    ' and reportID empty, even though collection above may already have run.
                    Select Case _bottomSelectedTabName
                        ' General, Batch and Behavior repeat identical steps with report numbers
                        ' 30, 31 and 32. Only reportNo differs between them, so any change to one
                        ' branch has to be made in all three.
                        Case "General"
                            ' The report number keys this tab's saved filter in
                            ' tblQuickAndAdvancedFilter, together with Report Type "0". Numbers 30
                            ' to 43 are each used by one tab only; reusing a number would make two
                            ' tabs share one saved filter.
                            reportNo = "30"
                            If _isGroupLevel Then
                                ' The group-level query has no WHERE clause. That is why a site or
                                ' pool condition is attached with WHERE rather than AND, and why
                                ' the advanced-filter where clause comes back empty at group
                                ' level.
                                _currentQuery = "Select " & SelectedFields & " from " & tableName
                            Else
                                ' Example: server WEB01 and tableName tblX give Select * from tblX
                                ' where [Server name] = 'WEB01'. This same text later becomes
                                ' currentQuery and, from the word where onward, the
                                ' advanced-filter clause.
                                _currentQuery = "Select " & SelectedFields & " from " & tableName & " where [Server name] = " & DB.Quotes(_serverName)
                            End If
                            ' Saved filters are always looked up in IISGlobalDatabase.mdb,
                            ' whatever MDBName is; only the data reads use MDBName. With no saved
                            ' filter for this report, the base query is read, narrowed by
                            ' SelectedSiteorPool when one is set.
                            If DB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DB.Quotes(reportNo) & " AND [Report Type] = " & DB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                ' In Visual Basic a Nothing string compares equal to String.Empty,
                                ' so an unset SelectedSiteorPool also takes the unfiltered read.
                                ' Example at server level: with [Site] = 'A' OR [Site] = 'B', the
                                ' read becomes Select * from tblX where [Server name] = 'WEB01'
                                ' AND ([Site] = 'A' OR [Site] = 'B').
                                If Not SelectedSiteorPool = String.Empty Then
                                    ' The site or pool condition is wrapped in parentheses so an
                                    ' OR inside it stays grouped under the AND with the server
                                    ' match.
                                    DB.ReadRecord(_currentQuery & If(_isGroupLevel, " WHERE (", " AND (") & SelectedSiteorPool & ")", datagrid, MDBName)
                                Else
                                    ' Unfiltered read of the whole scope: all columns of every row
                                    ' for this server, or of the entire table at group level.
                                    DB.ReadRecord(_currentQuery, datagrid, MDBName)
                                End If
                                ' resultQuery receives the base query only, without any site or
                                ' pool condition that may have narrowed the read above.
                                resultQuery = _currentQuery
                            Else
                                ' Cleared so that any filtered query comes only from this call.
                                SelectField = ""
                                ' On success, SelectField holds the complete filtered query built
                                ' from _currentQuery, and the grid is reloaded from it. On failure
                                ' the grid is not reloaded and resultQuery keeps its incoming
                                ' value. SelectedSiteorPool is not applied on this path.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(reportNo, "0", _currentQuery, SelectField) Then
                                    ' resultQuery carries the filtered text back to the caller.
                                    ' currentQuery, by contrast, later receives the unfiltered
                                    ' base query.
                                    resultQuery = SelectField
                                    ' The grid is reloaded from exactly the text returned in
                                    ' resultQuery, so the two stay in step.
                                    DB.ReadRecord(resultQuery, datagrid, MDBName)
                                End If
                            End If
                        Case "Batch"
                            ' Report 31 keys the Batch saved filter. The query shape is the same
                            ' as General, so the two tabs differ only in which saved filter they
                            ' pick up.
                            reportNo = "31"
                            If _isGroupLevel Then
                                _currentQuery = "Select " & SelectedFields & " from " & tableName
                            Else
                                _currentQuery = "Select " & SelectedFields & " from " & tableName & " where [Server name] = " & DB.Quotes(_serverName)
                            End If
                            ' A single saved row for report 31 with Report Type 0 is enough to
                            ' make the count nonzero and switch this tab to the filtered path.
                            If DB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DB.Quotes(reportNo) & " AND [Report Type] = " & DB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                If Not SelectedSiteorPool = String.Empty Then
                                    DB.ReadRecord(_currentQuery & If(_isGroupLevel, " WHERE (", " AND (") & SelectedSiteorPool & ")", datagrid, MDBName)
                                Else
                                    DB.ReadRecord(_currentQuery, datagrid, MDBName)
                                End If
                                ' As in General, the value handed back leaves out
                                ' SelectedSiteorPool even when it was applied to the read.
                                resultQuery = _currentQuery
                            Else
                                SelectField = ""
                                ' When this returns False, this method makes no read on this path,
                                ' so the grid keeps whatever it showed before the call.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(reportNo, "0", _currentQuery, SelectField) Then
                                    resultQuery = SelectField
                                    DB.ReadRecord(resultQuery, datagrid, MDBName)
                                End If
                            End If
                        Case "Behavior"
                            ' Behavior uses report number 32, the last of the three Compilation
                            ' sub-tabs.
                            reportNo = "32"
                            If _isGroupLevel Then
                                _currentQuery = "Select " & SelectedFields & " from " & tableName
                            Else
                                _currentQuery = "Select " & SelectedFields & " from " & tableName & " where [Server name] = " & DB.Quotes(_serverName)
                            End If
                            ' This counts saved filters, not data rows. Its result does not depend
                            ' on whether collection ran above.
                            If DB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DB.Quotes(reportNo) & " AND [Report Type] = " & DB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                If Not SelectedSiteorPool = String.Empty Then
                                    DB.ReadRecord(_currentQuery & If(_isGroupLevel, " WHERE (", " AND (") & SelectedSiteorPool & ")", datagrid, MDBName)
                                Else
                                    DB.ReadRecord(_currentQuery, datagrid, MDBName)
                                End If
                                resultQuery = _currentQuery
                            Else
                                SelectField = ""
                                ' SelectField is passed ByRef and is the only output of the filter
                                ' lookup used here. The Boolean result decides whether the grid is
                                ' reloaded at all.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(reportNo, "0", _currentQuery, SelectField) Then
                                    resultQuery = SelectField
                                    DB.ReadRecord(resultQuery, datagrid, MDBName)
                                End If
                            End If
                    End Select
                ' Each single-grid category follows the same steps as a Compilation sub-tab, with
                ' one report number for the whole category.
                Case "Globalization"
                    ' Categories without sub-tabs report the bottom tab strip as hidden.
                    bottomtabVisible = False
                    ' At server level, collection for Globalization starts as soon as this server
                    ' has no rows, even if other servers in the same table already do.
                    If Not _isGroupLevel Then
                        CountQuery = "select count(*) from " & tableName & " where [Server name] = " & DB.Quotes(_serverName)
                    Else
                        CountQuery = "select count(*) from " & tableName
                    End If
                    ' NumberOfRecords is given MDBName, the same database the grid reads use. The
                    ' saved-filter lookup below goes to IISGlobalDatabase.mdb instead.
                    If DB.NumberOfRecords(CountQuery, MDBName) = 0 Then
                        processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm)
                        If Not processStatusUpdater Is Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Globalization takes report number 33, the first number used by a category
                    ' without sub-tabs.
                    reportNo = "33"
                    If _isGroupLevel Then
                        _currentQuery = "Select " & SelectedFields & " from " & tableName
                    Else
                        _currentQuery = "Select " & SelectedFields & " from " & tableName & " where [Server name] = " & DB.Quotes(_serverName)
                    End If
                    ' Only a count of exactly zero takes the unfiltered path. Any positive count,
                    ' whether one saved filter or several, hands the base query to the
                    ' saved-filter builder.
                    If DB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DB.Quotes(reportNo) & " AND [Report Type] = " & DB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                        If Not SelectedSiteorPool = String.Empty Then
                            DB.ReadRecord(_currentQuery & If(_isGroupLevel, " WHERE (", " AND (") & SelectedSiteorPool & ")", datagrid, MDBName)
                        Else
                            DB.ReadRecord(_currentQuery, datagrid, MDBName)
                        End If
                        ' The query handed back is the same text that was read when
                        ' SelectedSiteorPool is empty. Otherwise it is the read minus the
                        ' bracketed site or pool condition.
                        resultQuery = _currentQuery
                    Else
                        SelectField = ""
                        If GetFilterConditionforQuickFilterORAdvancedfilter(reportNo, "0", _currentQuery, SelectField) Then
                            resultQuery = SelectField
                            DB.ReadRecord(resultQuery, datagrid, MDBName)
                        End If
                    End If
                ' Profile is a top-level category with report number 34. The Providers sub-tab
                ' named DotNet Profile is a separate report, number 40, with its own saved filter.
                Case "Profile"
                    bottomtabVisible = False
                    If Not _isGroupLevel Then
                        CountQuery = "select count(*) from " & tableName & " where [Server name] = " & DB.Quotes(_serverName)
                    Else
                        CountQuery = "select count(*) from " & tableName
                    End If
                    ' A single existing row is enough to skip collection. The method does not look
                    ' at how many rows there are or which columns they fill.
                    If DB.NumberOfRecords(CountQuery, MDBName) = 0 Then
                        processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm)
                        If Not processStatusUpdater Is Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' The same reportNo value is passed both to the saved-filter count and to the
                    ' filter builder, so the presence check and the filter that is applied always
                    ' refer to the same report.
                    reportNo = "34"
                    If _isGroupLevel Then
                        _currentQuery = "Select " & SelectedFields & " from " & tableName
                    Else
                        _currentQuery = "Select " & SelectedFields & " from " & tableName & " where [Server name] = " & DB.Quotes(_serverName)
                    End If
                    ' Report Type is passed as the string 0 both here and in the filter builder
                    ' call, so saved filters are matched on the pair of report number and type.
                    If DB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DB.Quotes(reportNo) & " AND [Report Type] = " & DB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                        If Not SelectedSiteorPool = String.Empty Then
                            DB.ReadRecord(_currentQuery & If(_isGroupLevel, " WHERE (", " AND (") & SelectedSiteorPool & ")", datagrid, MDBName)
                        Else
                            DB.ReadRecord(_currentQuery, datagrid, MDBName)
                        End If
                        resultQuery = _currentQuery
                    Else
                        SelectField = ""
                        If GetFilterConditionforQuickFilterORAdvancedfilter(reportNo, "0", _currentQuery, SelectField) Then
                            resultQuery = SelectField
                            DB.ReadRecord(resultQuery, datagrid, MDBName)
                        End If
                    End If
                ' Trust Levels sets bottomtabVisible to False before any database work. The caller
                ' therefore gets False back even if a later step throws, because this ByRef
                ' assignment has already taken place.
                Case "Trust Levels"
                    bottomtabVisible = False
                    If Not _isGroupLevel Then
                        CountQuery = "select count(*) from " & tableName & " where [Server name] = " & DB.Quotes(_serverName)
                    Else
                        CountQuery = "select count(*) from " & tableName
                    End If
                    If DB.NumberOfRecords(CountQuery, MDBName) = 0 Then
                        processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm)
                        If Not processStatusUpdater Is Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Report 35 is what reaches the caller through reportID when this category is
                    ' shown.
                    reportNo = "35"
                    If _isGroupLevel Then
                        _currentQuery = "Select " & SelectedFields & " from " & tableName
                    Else
                        _currentQuery = "Select " & SelectedFields & " from " & tableName & " where [Server name] = " & DB.Quotes(_serverName)
                    End If
                    If DB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DB.Quotes(reportNo) & " AND [Report Type] = " & DB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                        If Not SelectedSiteorPool = String.Empty Then
                            DB.ReadRecord(_currentQuery & If(_isGroupLevel, " WHERE (", " AND (") & SelectedSiteorPool & ")", datagrid, MDBName)
                        Else
                            DB.ReadRecord(_currentQuery, datagrid, MDBName)
                        End If
                        resultQuery = _currentQuery
                    Else
                        SelectField = ""
                        If GetFilterConditionforQuickFilterORAdvancedfilter(reportNo, "0", _currentQuery, SelectField) Then
                            resultQuery = SelectField
                            DB.ReadRecord(resultQuery, datagrid, MDBName)
                        End If
                    End If
                ' Application Settings follows the single-grid pattern with report number 36.
                Case "Application Settings"
                    bottomtabVisible = False
                    If Not _isGroupLevel Then
                        CountQuery = "select count(*) from " & tableName & " where [Server name] = " & DB.Quotes(_serverName)
                    Else
                        CountQuery = "select count(*) from " & tableName
                    End If
                    If DB.NumberOfRecords(CountQuery, MDBName) = 0 Then
                        processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm)
                        If Not processStatusUpdater Is Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Report 36 keys both the saved-filter lookup and the reportID returned at the
                    ' end of the call.
                    reportNo = "36"
                    If _isGroupLevel Then
                        _currentQuery = "Select " & SelectedFields & " from " & tableName
                    Else
                        _currentQuery = "Select " & SelectedFields & " from " & tableName & " where [Server name] = " & DB.Quotes(_serverName)
                    End If
                    ' The filter lookup database is fixed by name, so it does not follow the power
                    ' export or comparison paths set on DB above. Only the MDBName reads are
                    ' governed by those flags.
                    If DB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DB.Quotes(reportNo) & " AND [Report Type] = " & DB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                        If Not SelectedSiteorPool = String.Empty Then
                            DB.ReadRecord(_currentQuery & If(_isGroupLevel, " WHERE (", " AND (") & SelectedSiteorPool & ")", datagrid, MDBName)
                        Else
                            DB.ReadRecord(_currentQuery, datagrid, MDBName)
                        End If
                        resultQuery = _currentQuery
                    Else
                        SelectField = ""
                        If GetFilterConditionforQuickFilterORAdvancedfilter(reportNo, "0", _currentQuery, SelectField) Then
                            resultQuery = SelectField
                            DB.ReadRecord(resultQuery, datagrid, MDBName)
                        End If
                    End If
                Case "Connection Strings "
                    bottomtabVisible = False
                    If Not _isGroupLevel Then
                        CountQuery = "select count(*) from " & tableName & " where [Server name] = " & DB.Quotes(_serverName)
                    Else
                        CountQuery = "select count(*) from " & tableName
                    End If
                    If DB.NumberOfRecords(CountQuery, MDBName) = 0 Then
                        processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm)
                        If Not processStatusUpdater Is Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Connection Strings uses report number 37. The label it matches is fixed in
                    ' the Case line above.
                    reportNo = "37"
                    If _isGroupLevel Then
                        _currentQuery = "Select " & SelectedFields & " from " & tableName
                    Else
                        _currentQuery = "Select " & SelectedFields & " from " & tableName & " where [Server name] = " & DB.Quotes(_serverName)
                    End If
                    If DB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DB.Quotes(reportNo) & " AND [Report Type] = " & DB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                        If Not SelectedSiteorPool = String.Empty Then
                            DB.ReadRecord(_currentQuery & If(_isGroupLevel, " WHERE (", " AND (") & SelectedSiteorPool & ")", datagrid, MDBName)
                        Else
                            DB.ReadRecord(_currentQuery, datagrid, MDBName)
                        End If
                        resultQuery = _currentQuery
                    Else
                        SelectField = ""
                        If GetFilterConditionforQuickFilterORAdvancedfilter(reportNo, "0", _currentQuery, SelectField) Then
                            resultQuery = SelectField
                            DB.ReadRecord(resultQuery, datagrid, MDBName)
                        End If
                    End If
                ' Machine Key follows the single-grid pattern, collecting only when its scope has
                ' no rows.
                Case "Machine Key"
                    bottomtabVisible = False
                    If Not _isGroupLevel Then
                        CountQuery = "select count(*) from " & tableName & " where [Server name] = " & DB.Quotes(_serverName)
                    Else
                        CountQuery = "select count(*) from " & tableName
                    End If
                    If DB.NumberOfRecords(CountQuery, MDBName) = 0 Then
                        processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm)
                        If Not processStatusUpdater Is Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Report number 38 is returned through reportID for Machine Key.
                    reportNo = "38"
                    If _isGroupLevel Then
                        _currentQuery = "Select " & SelectedFields & " from " & tableName
                    Else
                        _currentQuery = "Select " & SelectedFields & " from " & tableName & " where [Server name] = " & DB.Quotes(_serverName)
                    End If
                    If DB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DB.Quotes(reportNo) & " AND [Report Type] = " & DB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                        If Not SelectedSiteorPool = String.Empty Then
                            DB.ReadRecord(_currentQuery & If(_isGroupLevel, " WHERE (", " AND (") & SelectedSiteorPool & ")", datagrid, MDBName)
                        Else
                            DB.ReadRecord(_currentQuery, datagrid, MDBName)
                        End If
                        resultQuery = _currentQuery
                    Else
                        SelectField = ""
                        If GetFilterConditionforQuickFilterORAdvancedfilter(reportNo, "0", _currentQuery, SelectField) Then
                            resultQuery = SelectField
                            DB.ReadRecord(resultQuery, datagrid, MDBName)
                        End If
                    End If
                ' Pages and Controls follows the same single-grid pattern.
                Case "Pages and Controls"
                    bottomtabVisible = False
                    If Not _isGroupLevel Then
                        CountQuery = "select count(*) from " & tableName & " where [Server name] = " & DB.Quotes(_serverName)
                    Else
                        CountQuery = "select count(*) from " & tableName
                    End If
                    If DB.NumberOfRecords(CountQuery, MDBName) = 0 Then
                        processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm)
                        If Not processStatusUpdater Is Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Report number 39 is the last single-grid number before the Providers
                    ' sub-tabs, which use 40 to 42.
                    reportNo = "39"
                    If _isGroupLevel Then
                        _currentQuery = "Select " & SelectedFields & " from " & tableName
                    Else
                        _currentQuery = "Select " & SelectedFields & " from " & tableName & " where [Server name] = " & DB.Quotes(_serverName)
                    End If
                    If DB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DB.Quotes(reportNo) & " AND [Report Type] = " & DB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                        If Not SelectedSiteorPool = String.Empty Then
                            DB.ReadRecord(_currentQuery & If(_isGroupLevel, " WHERE (", " AND (") & SelectedSiteorPool & ")", datagrid, MDBName)
                        Else
                            DB.ReadRecord(_currentQuery, datagrid, MDBName)
                        End If
                        resultQuery = _currentQuery
                    Else
                        SelectField = ""
                        If GetFilterConditionforQuickFilterORAdvancedfilter(reportNo, "0", _currentQuery, SelectField) Then
                            resultQuery = SelectField
                            DB.ReadRecord(resultQuery, datagrid, MDBName)
                        End If
                    End If
                ' Providers uses the bottom tab name just as Compilation does, but its sub-tab
                ' names differ. A Compilation sub-tab name such as General matches nothing here,
                ' so the grid is left unread.
                Case "Providers"
                    ' Like Compilation, Providers picks its grid from the bottom tab name, and it
                    ' checks and collects for the whole table before choosing the sub-tab.
                    _bottomSelectedTabName = bottomSelectedTabName
                    If Not _isGroupLevel Then
                        CountQuery = "select count(*) from " & tableName & " where [Server name] = " & DB.Quotes(_serverName)
                    Else
                        CountQuery = "select count(*) from " & tableName
                    End If
                    If DB.NumberOfRecords(CountQuery, MDBName) = 0 Then
                        processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm)
                        If Not processStatusUpdater Is Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If

                    Select Case _bottomSelectedTabName
                        ' Reports 40, 41 and 42 go to DotNet Profile, DotNet Roles and DotNet
                        ' Users. Each reads the tableName passed for this call, so the grid rows
                        ' differ between sub-tabs only through tableName and any saved filter.
                        Case "DotNet Profile"
                            reportNo = "40"
                            If _isGroupLevel Then
                                _currentQuery = "Select " & SelectedFields & " from " & tableName
                            Else
                                _currentQuery = "Select " & SelectedFields & " from " & tableName & " where [Server name] = " & DB.Quotes(_serverName)
                            End If
                            If DB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DB.Quotes(reportNo) & " AND [Report Type] = " & DB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                If Not SelectedSiteorPool = String.Empty Then
                                    DB.ReadRecord(_currentQuery & If(_isGroupLevel, " WHERE (", " AND (") & SelectedSiteorPool & ")", datagrid, MDBName)
                                Else
                                    DB.ReadRecord(_currentQuery, datagrid, MDBName)
                                End If
                                resultQuery = _currentQuery
                            Else
                                SelectField = ""
                                If GetFilterConditionforQuickFilterORAdvancedfilter(reportNo, "0", _currentQuery, SelectField) Then
                                    resultQuery = SelectField
                                    DB.ReadRecord(resultQuery, datagrid, MDBName)
                                End If
                            End If
                        ' DotNet Roles uses report number 41 and the same query and filter steps
                        ' as its sibling sub-tabs.
                        Case "DotNet Roles"
                            reportNo = "41"
                            If _isGroupLevel Then
                                _currentQuery = "Select " & SelectedFields & " from " & tableName
                            Else
                                _currentQuery = "Select " & SelectedFields & " from " & tableName & " where [Server name] = " & DB.Quotes(_serverName)
                            End If
                            If DB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DB.Quotes(reportNo) & " AND [Report Type] = " & DB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                If Not SelectedSiteorPool = String.Empty Then
                                    DB.ReadRecord(_currentQuery & If(_isGroupLevel, " WHERE (", " AND (") & SelectedSiteorPool & ")", datagrid, MDBName)
                                Else
                                    DB.ReadRecord(_currentQuery, datagrid, MDBName)
                                End If
                                resultQuery = _currentQuery
                            Else
                                SelectField = ""
                                If GetFilterConditionforQuickFilterORAdvancedfilter(reportNo, "0", _currentQuery, SelectField) Then
                                    resultQuery = SelectField
                                    DB.ReadRecord(resultQuery, datagrid, MDBName)
                                End If
                            End If
                        ' DotNet Users, report number 42, is the last Providers sub-tab.
                        Case "DotNet Users"
                            reportNo = "42"
                            If _isGroupLevel Then
                                _currentQuery = "Select " & SelectedFields & " from " & tableName
                            Else
                                _currentQuery = "Select " & SelectedFields & " from " & tableName & " where [Server name] = " & DB.Quotes(_serverName)
                            End If
                            If DB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DB.Quotes(reportNo) & " AND [Report Type] = " & DB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                If Not SelectedSiteorPool = String.Empty Then
                                    DB.ReadRecord(_currentQuery & If(_isGroupLevel, " WHERE (", " AND (") & SelectedSiteorPool & ")", datagrid, MDBName)
                                Else
                                    DB.ReadRecord(_currentQuery, datagrid, MDBName)
                                End If
                                resultQuery = _currentQuery
                            Else
                                SelectField = ""
                                If GetFilterConditionforQuickFilterORAdvancedfilter(reportNo, "0", _currentQuery, SelectField) Then
                                    resultQuery = SelectField
                                    DB.ReadRecord(resultQuery, datagrid, MDBName)
                                End If
                            End If
                    End Select
                ' Session State is the last category and uses report 43, the highest report number
                ' in this method.
                Case "Session State"
                    bottomtabVisible = False
                    If Not _isGroupLevel Then
                        CountQuery = "select count(*) from " & tableName & " where [Server name] = " & DB.Quotes(_serverName)
                    Else
                        CountQuery = "select count(*) from " & tableName
                    End If
                    If DB.NumberOfRecords(CountQuery, MDBName) = 0 Then
                        processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm)
                        If Not processStatusUpdater Is Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Report 43 pairs with Report Type 0 for the Session State saved filter.
                    reportNo = "43"
                    If _isGroupLevel Then
                        _currentQuery = "Select " & SelectedFields & " from " & tableName
                    Else
                        _currentQuery = "Select " & SelectedFields & " from " & tableName & " where [Server name] = " & DB.Quotes(_serverName)
                    End If
                    If DB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DB.Quotes(reportNo) & " AND [Report Type] = " & DB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                        If Not SelectedSiteorPool = String.Empty Then
                            DB.ReadRecord(_currentQuery & If(_isGroupLevel, " WHERE (", " AND (") & SelectedSiteorPool & ")", datagrid, MDBName)
                        Else
                            DB.ReadRecord(_currentQuery, datagrid, MDBName)
                        End If
                        resultQuery = _currentQuery
                    Else
                        SelectField = ""
                        If GetFilterConditionforQuickFilterORAdvancedfilter(reportNo, "0", _currentQuery, SelectField) Then
                            resultQuery = SelectField
                            DB.ReadRecord(resultQuery, datagrid, MDBName)
                        End If
                    End If
            End Select
            ' Read after the grid reads so it names the database the DB object last used.
            _currentDBName = DB._currentMDB
            ' Derived from _currentQuery. That holds the base query of the tab just read, or the
            ' previous call's query when no tab matched.
            Dim wherequery As String

            wherequery = _currentQuery
            ' At server level the clause is cut from the base query, never from resultQuery. The
            ' conditions of a saved filter are therefore not part of it.
            If Not _isGroupLevel Then
                ' Keeps the text from the first "where" onward. For example, "Select * from tblX
                ' where [Server name] = 'WEB01'" gives "where [Server name] = 'WEB01'", with the
                ' quoting done by DB.Quotes. The first match is the clause added above only as
                ' long as the table name itself does not contain that text.
                wherequery = If(InStr(wherequery, "where") > 0, Mid(wherequery, InStr(wherequery, "where")), "")
            Else
                ' Group-level queries carry no server condition, so the advanced filter receives
                ' an empty where clause.
                wherequery = ""
            End If
            ' currentQuery always receives the base query. A saved-filter query goes only to
            ' resultQuery.
            currentQuery = _currentQuery
            ' Mirrors the field set from DB just above, so the caller and the class agree on the
            ' database last read.
            currentDBName = _currentDBName
            serverName = _serverName
            ' tableNameforSelectedField echoes the tableName parameter unchanged.
            tableNameforSelectedField = tableName
            ' Empty when no tab matched, because reportNo then keeps its initial value.
            reportID = reportNo
            ' refreshServerName receives the server name stored at the start of this call, so it
            ' is the same name used in the server-level queries.
            refreshServerName = _serverName
            ' Example: at server level with WEB01 this is where [Server name] = 'WEB01'. At group
            ' level it is the empty string.
            advancedFilterWhereClause = wherequery
            ' Drops the method's only reference to DB. No Dispose or close call is made on it
            ' here.
            DB = Nothing
        Catch ex As Exception
            ' Errors are logged with the method name and message only and are not rethrown, so the
            ' caller's only sign of failure is ByRef values left unchanged.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("common", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            ' The reference is cleared on the error path as well, so DB is dropped whichever way
            ' the Try block ends.
            DB = Nothing

        End Try
    End Sub

#End Region

End Class

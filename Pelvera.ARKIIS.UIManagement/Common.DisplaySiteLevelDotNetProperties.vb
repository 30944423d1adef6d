' Loads a DataGridView with site-level .NET configuration rows for one server and website, read
' from an .mdb database. The query and a report ID are chosen from the selected top tab, and for
' the Compilation and Providers tabs also from the bottom tab. The method first stores the tab,
' server and database names in fields shared across the partial Common class. If the table has no
' rows for the server, it starts a ProcessStatusUpdater. It then reads either the unfiltered rows
' or a query that GetFilterConditionforQuickFilterORAdvancedfilter rewrites when saved filters
' exist in tblQuickAndAdvancedFilter. Finally it returns the query, database name, table, report
' ID, server and WHERE clause through ByRef parameters so the caller can refresh or filter the
' same view later.
#Region "Imports"
Imports System
Imports Pelvera.ARKIIS.Common
Imports System.Windows.Forms
Imports Microsoft.Web.Administration
Imports System.Reflection
Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Report.ReportViewer
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Report
Imports Pelvera.ARKIIS.Reporting
Imports System.Xml.XPath
#End Region
Partial Public Class Common
    Implements ISchedule, ICustomReports, IDisposable


#Region "Sub Procedures"

    ''' <summary>
    ''' Fills datagrid for the tab pair named by topselectedTabName and bottomSelectedTabName, and
    ''' passes the query state back through the ByRef parameters. Tab names are matched exactly and
    ''' case-sensitively, so an unknown top tab falls through the Select Case and loads nothing. In
    ''' that case the returned values come from whatever _currentQuery and _currentDBName already
    ''' held from an earlier call. Exceptions are logged and not rethrown, so callers get no failure
    ''' signal.
    ''' </summary>
    Public Sub DisplaySiteLevelDotNetSettingProperties(ByVal activeForm As Object, ByVal serverName As String, ByVal topselectedTabName As String, ByVal bottomSelectedTabName As String, ByVal MDBName As String, ByVal tableName As String, ByVal datagrid As DataGridView, ByRef currentQuery As String, ByRef resultQuery As String, ByRef tableNameforSelectedField As String, ByRef currentDBName As String, ByRef reportID As String, ByRef refreshServerName As String, ByRef advancedFilterWhereClause As String, Optional ByRef bottomtabVisible As Boolean = False)
        ' Receives the portion of _currentQuery from the first "where" onward; the caller uses it
        ' as advancedFilterWhereClause.
        Dim whereClause As String
        Dim objOutlookCommon As New Pelvera.ARKIIS.Common.DataBase
        ' Every query built below selects all columns; changing this value changes every tab's
        ' grid and the saved query text returned to the caller.
        Dim fieldNames As String = "*"
        ' Stays empty when Compilation or Providers is chosen with an unrecognised bottom tab, and
        ' that empty value is then returned through reportID.
        Dim dbReportID As String = String.Empty
        ' Output of GetFilterConditionforQuickFilterORAdvancedfilter; it is used only when that
        ' call returns True.
        Dim filterModifiedQuery As String = String.Empty
        Dim siteIndex As String = String.Empty
        Try
            ' Doubles single quotes so the website ID can be placed inside the '...' literal of
            ' [Site Index]; for example, an ID of a'b becomes a''b and the literal reads 'a''b'.
            siteIndex = Replace(_SelectedWebsiteID, "'", "''")
            ' Cleared on every call so that tabs without a bottom strip do not keep a bottom tab
            ' name from an earlier selection; only Compilation and Providers set it again.
            _bottomSelectedTabName = ""
            ' These shared fields are written before any database work, so they hold the new
            ' selection even if a later step throws.
            _topSelectedTabName = topselectedTabName
            _serverName = serverName
            _MDBName = MDBName

            ' Each case follows the same order: check whether the server has rows, start the
            ' status updater if it has none, build _currentQuery, then load either the plain or
            ' the filtered query depending on whether saved filters exist for that tab's report
            ' ID.
            Select Case _topSelectedTabName
                Case "Compilation"
                    ' Compilation has sub-tabs, so it keeps the bottom tab name and leaves the
                    ' caller's bottomtabVisible unchanged; the single-grid tabs below force it to
                    ' False.
                    _bottomSelectedTabName = bottomSelectedTabName
                    ' A count of zero for this server in the tab's table is the only condition
                    ' that starts the status updater.
                    If objOutlookCommon.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & objOutlookCommon.Quotes(_serverName), MDBName) = 0 Then
                        ' The updater is constructed with True and started on the caller's form,
                        ' and isCanceled is reset to False before the start, so a cancel left over
                        ' from an earlier run does not carry into this one.
                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)

                        ' After StartProcess returns, the shared reference is cleared so the next
                        ' call creates a fresh updater.
                        If Not processStatusUpdater Is Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Bottom tab names are compared exactly; a name other than General, Batch or
                    ' Behavior loads nothing and leaves dbReportID empty.
                    If _bottomSelectedTabName = "General" Then
                        ' The report ID is the key used to look up saved filters in
                        ' tblQuickAndAdvancedFilter, and it is returned to the caller through
                        ' reportID.
                        dbReportID = "115"
                        ' _currentQuery is the unfiltered base query; the filter helper rewrites
                        ' it, and the WHERE clause extracted at the end comes from it.
                        _currentQuery = "Select distinct " & fieldNames & " from " & tableName & " where [Server name] = " & objOutlookCommon.Quotes(_serverName) & " AND [Site Index] = '" & siteIndex & "'"
                        ' Counts saved filters for this report ID with report type "0" in
                        ' IISGlobalDatabase.mdb rather than in MDBName, so filter definitions are
                        ' kept apart from the data database.
                        If objOutlookCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objOutlookCommon.Quotes(dbReportID) & " AND [Report Type] = " & objOutlookCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            ' With no saved filter, the grid is loaded with the same text as
                            ' _currentQuery, and resultQuery is set to that base query.
                            objOutlookCommon.ReadRecord("Select distinct " & fieldNames & " from " & tableName & " where [Server name] = " & objOutlookCommon.Quotes(_serverName) & " AND [Site Index] = '" & siteIndex & "'", datagrid, MDBName)
                            resultQuery = _currentQuery
                        ElseIf GetFilterConditionforQuickFilterORAdvancedfilter(dbReportID, "0", _currentQuery, filterModifiedQuery) Then
                            resultQuery = filterModifiedQuery
                            objOutlookCommon.ReadRecord(resultQuery, datagrid, MDBName)
                        End If
                    ElseIf _bottomSelectedTabName = "Batch" Then
                        dbReportID = "116"
                        _currentQuery = "Select distinct " & fieldNames & " from " & tableName & " where [Server name] = " & objOutlookCommon.Quotes(_serverName) & " AND [Site Index] = '" & siteIndex & "'"
                        If objOutlookCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objOutlookCommon.Quotes(dbReportID) & " AND [Report Type] = " & objOutlookCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            objOutlookCommon.ReadRecord("Select distinct " & fieldNames & " from " & tableName & " where [Server name] = " & objOutlookCommon.Quotes(_serverName) & " AND [Site Index] = '" & siteIndex & "'", datagrid, MDBName)
                            resultQuery = _currentQuery
                        ElseIf GetFilterConditionforQuickFilterORAdvancedfilter(dbReportID, "0", _currentQuery, filterModifiedQuery) Then
                            resultQuery = filterModifiedQuery
                            objOutlookCommon.ReadRecord(resultQuery, datagrid, MDBName)
                        End If
                    ElseIf _bottomSelectedTabName = "Behavior" Then
                        dbReportID = "117"
                        _currentQuery = "Select distinct " & fieldNames & " from " & tableName & " where [Server name] = " & objOutlookCommon.Quotes(_serverName) & " AND [Site Index] = '" & siteIndex & "'"
                        If objOutlookCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objOutlookCommon.Quotes(dbReportID) & " AND [Report Type] = " & objOutlookCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            objOutlookCommon.ReadRecord("Select distinct " & fieldNames & " from " & tableName & " where [Server name] = " & objOutlookCommon.Quotes(_serverName) & " AND [Site Index] = '" & siteIndex & "'", datagrid, MDBName)
                            resultQuery = _currentQuery
                        ElseIf GetFilterConditionforQuickFilterORAdvancedfilter(dbReportID, "0", _currentQuery, filterModifiedQuery) Then
                            resultQuery = filterModifiedQuery
                            objOutlookCommon.ReadRecord(resultQuery, datagrid, MDBName)
                        End If
                    End If
                ' Single-grid tab: bottomtabVisible is forced to False so the caller hides the
                ' bottom strip.
                Case "Globalization"
                    bottomtabVisible = False
                    If objOutlookCommon.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & objOutlookCommon.Quotes(_serverName), MDBName) = 0 Then
                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)

                        If Not processStatusUpdater Is Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    dbReportID = "118"
                    _currentQuery = "Select distinct " & fieldNames & " from " & tableName & " where [Server name] = " & objOutlookCommon.Quotes(_serverName) & " AND [Site Index] = '" & siteIndex & "'"
                    If objOutlookCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objOutlookCommon.Quotes(dbReportID) & " AND [Report Type] = " & objOutlookCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                        ' The unfiltered read here uses "Select" without "distinct", while
                        ' _currentQuery and resultQuery hold the distinct form that callers reuse
                        ' on refresh.
                        objOutlookCommon.ReadRecord("Select " & fieldNames & " from " & tableName & " where [Server name] = " & objOutlookCommon.Quotes(_serverName) & " AND [Site Index] = '" & siteIndex & "'", datagrid, MDBName)
                        resultQuery = _currentQuery
                    ElseIf GetFilterConditionforQuickFilterORAdvancedfilter(dbReportID, "0", _currentQuery, filterModifiedQuery) Then
                        resultQuery = filterModifiedQuery
                        objOutlookCommon.ReadRecord(resultQuery, datagrid, MDBName)
                    End If
                ' Same flow as Globalization, with report ID 119 and the non-distinct unfiltered
                ' read.
                Case "Profile"
                    bottomtabVisible = False
                    If objOutlookCommon.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & objOutlookCommon.Quotes(_serverName), MDBName) = 0 Then
                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)

                        If Not processStatusUpdater Is Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    dbReportID = "119"
                    _currentQuery = "Select distinct " & fieldNames & " from " & tableName & " where [Server name] = " & objOutlookCommon.Quotes(_serverName) & " AND [Site Index] = '" & siteIndex & "'"
                    If objOutlookCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objOutlookCommon.Quotes(dbReportID) & " AND [Report Type] = " & objOutlookCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                        objOutlookCommon.ReadRecord("Select " & fieldNames & " from " & tableName & " where [Server name] = " & objOutlookCommon.Quotes(_serverName) & " AND [Site Index] = '" & siteIndex & "'", datagrid, MDBName)
                        resultQuery = _currentQuery
                    ElseIf GetFilterConditionforQuickFilterORAdvancedfilter(dbReportID, "0", _currentQuery, filterModifiedQuery) Then
                        resultQuery = filterModifiedQuery
                        objOutlookCommon.ReadRecord(resultQuery, datagrid, MDBName)
                    End If
                ' Same flow as Globalization, with report ID 120.
                Case "Trust Levels"
                    bottomtabVisible = False
                    If objOutlookCommon.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & objOutlookCommon.Quotes(_serverName), MDBName) = 0 Then
                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)

                        If Not processStatusUpdater Is Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    dbReportID = "120"
                    _currentQuery = "Select distinct " & fieldNames & " from " & tableName & " where [Server name] = " & objOutlookCommon.Quotes(_serverName) & " AND [Site Index] = '" & siteIndex & "'"
                    If objOutlookCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objOutlookCommon.Quotes(dbReportID) & " AND [Report Type] = " & objOutlookCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                        objOutlookCommon.ReadRecord("Select " & fieldNames & " from " & tableName & " where [Server name] = " & objOutlookCommon.Quotes(_serverName) & " AND [Site Index] = '" & siteIndex & "'", datagrid, MDBName)
                        resultQuery = _currentQuery
                    ElseIf GetFilterConditionforQuickFilterORAdvancedfilter(dbReportID, "0", _currentQuery, filterModifiedQuery) Then
                        resultQuery = filterModifiedQuery
                        objOutlookCommon.ReadRecord(resultQuery, datagrid, MDBName)
                    End If
                ' Same flow as Globalization, with report ID 121.
                Case "Application Settings"
                    bottomtabVisible = False
                    If objOutlookCommon.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & objOutlookCommon.Quotes(_serverName), MDBName) = 0 Then
                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)

                        If Not processStatusUpdater Is Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    dbReportID = "121"
                    _currentQuery = "Select distinct " & fieldNames & " from " & tableName & " where [Server name] = " & objOutlookCommon.Quotes(_serverName) & " AND [Site Index] = '" & siteIndex & "'"
                    If objOutlookCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objOutlookCommon.Quotes(dbReportID) & " AND [Report Type] = " & objOutlookCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                        objOutlookCommon.ReadRecord("Select " & fieldNames & " from " & tableName & " where [Server name] = " & objOutlookCommon.Quotes(_serverName) & " AND [Site Index] = '" & siteIndex & "'", datagrid, MDBName)
                        resultQuery = _currentQuery
                    ElseIf GetFilterConditionforQuickFilterORAdvancedfilter(dbReportID, "0", _currentQuery, filterModifiedQuery) Then
                        resultQuery = filterModifiedQuery
                        objOutlookCommon.ReadRecord(resultQuery, datagrid, MDBName)
                    End If
                ' The label ends with a space, so the caller must pass "Connection Strings "
                ' including the trailing space for this case to match.
                Case "Connection Strings "
                    bottomtabVisible = False
                    If objOutlookCommon.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & objOutlookCommon.Quotes(_serverName), MDBName) = 0 Then
                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)

                        If Not processStatusUpdater Is Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    dbReportID = "122"
                    _currentQuery = "Select distinct " & fieldNames & " from " & tableName & " where [Server name] = " & objOutlookCommon.Quotes(_serverName) & " AND [Site Index] = '" & siteIndex & "'"
                    If objOutlookCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objOutlookCommon.Quotes(dbReportID) & " AND [Report Type] = " & objOutlookCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                        objOutlookCommon.ReadRecord("Select " & fieldNames & " from " & tableName & " where [Server name] = " & objOutlookCommon.Quotes(_serverName) & " AND [Site Index] = '" & siteIndex & "'", datagrid, MDBName)
                        resultQuery = _currentQuery

                    ElseIf GetFilterConditionforQuickFilterORAdvancedfilter(dbReportID, "0", _currentQuery, filterModifiedQuery) Then
                        resultQuery = filterModifiedQuery
                        objOutlookCommon.ReadRecord(resultQuery, datagrid, MDBName)
                    End If
                ' Same flow as Globalization, with report ID 123.
                Case "Machine Key"
                    bottomtabVisible = False
                    If objOutlookCommon.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & objOutlookCommon.Quotes(_serverName), MDBName) = 0 Then
                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)

                        If Not processStatusUpdater Is Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    dbReportID = "123"
                    _currentQuery = "Select distinct " & fieldNames & " from " & tableName & " where [Server name] = " & objOutlookCommon.Quotes(_serverName) & " AND [Site Index] = '" & siteIndex & "'"
                    If objOutlookCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objOutlookCommon.Quotes(dbReportID) & " AND [Report Type] = " & objOutlookCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                        objOutlookCommon.ReadRecord("Select " & fieldNames & " from " & tableName & " where [Server name] = " & objOutlookCommon.Quotes(_serverName) & " AND [Site Index] = '" & siteIndex & "'", datagrid, MDBName)
                        resultQuery = _currentQuery
                    ElseIf GetFilterConditionforQuickFilterORAdvancedfilter(dbReportID, "0", _currentQuery, filterModifiedQuery) Then
                        resultQuery = filterModifiedQuery
                        objOutlookCommon.ReadRecord(resultQuery, datagrid, MDBName)
                    End If
                ' Same flow as Globalization, with report ID 124.
                Case "Pages and Controls"
                    bottomtabVisible = False
                    If objOutlookCommon.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & objOutlookCommon.Quotes(_serverName), MDBName) = 0 Then
                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)

                        If Not processStatusUpdater Is Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    dbReportID = "124"
                    _currentQuery = "Select distinct " & fieldNames & " from " & tableName & " where [Server name] = " & objOutlookCommon.Quotes(_serverName) & " AND [Site Index] = '" & siteIndex & "'"
                    If objOutlookCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objOutlookCommon.Quotes(dbReportID) & " AND [Report Type] = " & objOutlookCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                        objOutlookCommon.ReadRecord("Select " & fieldNames & " from " & tableName & " where [Server name] = " & objOutlookCommon.Quotes(_serverName) & " AND [Site Index] = '" & siteIndex & "'", datagrid, MDBName)
                        resultQuery = _currentQuery
                    ElseIf GetFilterConditionforQuickFilterORAdvancedfilter(dbReportID, "0", _currentQuery, filterModifiedQuery) Then
                        resultQuery = filterModifiedQuery
                        objOutlookCommon.ReadRecord(resultQuery, datagrid, MDBName)
                    End If
                ' Like Compilation, Providers has sub-tabs: it keeps the bottom tab name and
                ' leaves the caller's bottomtabVisible as it was.
                Case "Providers"
                    _bottomSelectedTabName = bottomSelectedTabName
                    If objOutlookCommon.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & objOutlookCommon.Quotes(_serverName), MDBName) = 0 Then
                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)

                        If Not processStatusUpdater Is Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Only DotNet Profile, DotNet Roles and DotNet Users are handled; any other
                    ' bottom tab loads nothing and leaves dbReportID empty.
                    If _bottomSelectedTabName = "DotNet Profile" Then
                        dbReportID = "125"
                        _currentQuery = "Select distinct " & fieldNames & " from " & tableName & " where [Server name] = " & objOutlookCommon.Quotes(_serverName) & " AND [Site Index] = '" & siteIndex & "'"
                        If objOutlookCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objOutlookCommon.Quotes(dbReportID) & " AND [Report Type] = " & objOutlookCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            objOutlookCommon.ReadRecord("Select distinct " & fieldNames & " from " & tableName & " where [Server name] = " & objOutlookCommon.Quotes(_serverName) & " AND [Site Index] = '" & siteIndex & "'", datagrid, MDBName)
                            resultQuery = _currentQuery
                        ElseIf GetFilterConditionforQuickFilterORAdvancedfilter(dbReportID, "0", _currentQuery, filterModifiedQuery) Then
                            resultQuery = filterModifiedQuery
                            objOutlookCommon.ReadRecord(resultQuery, datagrid, MDBName)
                        End If
                    ElseIf _bottomSelectedTabName = "DotNet Roles" Then
                        ' Same flow as DotNet Profile, keyed on report ID 126.
                        dbReportID = "126"
                        _currentQuery = "Select distinct " & fieldNames & " from " & tableName & " where [Server name] = " & objOutlookCommon.Quotes(_serverName) & " AND [Site Index] = '" & siteIndex & "'"
                        If objOutlookCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objOutlookCommon.Quotes(dbReportID) & " AND [Report Type] = " & objOutlookCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            objOutlookCommon.ReadRecord("Select distinct " & fieldNames & " from " & tableName & " where [Server name] = " & objOutlookCommon.Quotes(_serverName) & " AND [Site Index] = '" & siteIndex & "'", datagrid, MDBName)
                            resultQuery = _currentQuery
                        ElseIf GetFilterConditionforQuickFilterORAdvancedfilter(dbReportID, "0", _currentQuery, filterModifiedQuery) Then
                            resultQuery = filterModifiedQuery
                            objOutlookCommon.ReadRecord(resultQuery, datagrid, MDBName)
                        End If
                    ElseIf _bottomSelectedTabName = "DotNet Users" Then
                        ' Same flow as DotNet Profile, keyed on report ID 127.
                        dbReportID = "127"
                        _currentQuery = "Select distinct " & fieldNames & " from " & tableName & " where [Server name] = " & objOutlookCommon.Quotes(_serverName) & " AND [Site Index] = '" & siteIndex & "'"
                        If objOutlookCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objOutlookCommon.Quotes(dbReportID) & " AND [Report Type] = " & objOutlookCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            objOutlookCommon.ReadRecord("Select distinct " & fieldNames & " from " & tableName & " where [Server name] = " & objOutlookCommon.Quotes(_serverName) & " AND [Site Index] = '" & siteIndex & "'", datagrid, MDBName)
                            resultQuery = _currentQuery
                        ElseIf GetFilterConditionforQuickFilterORAdvancedfilter(dbReportID, "0", _currentQuery, filterModifiedQuery) Then
                            resultQuery = filterModifiedQuery
                            objOutlookCommon.ReadRecord(resultQuery, datagrid, MDBName)
                        End If
                    End If
                ' Same flow as Globalization, with report ID 128.
                Case "Session State"
                    bottomtabVisible = False
                    If objOutlookCommon.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & objOutlookCommon.Quotes(_serverName), MDBName) = 0 Then
                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)

                        If Not processStatusUpdater Is Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    dbReportID = "128"
                    _currentQuery = "Select distinct " & fieldNames & " from " & tableName & " where [Server name] = " & objOutlookCommon.Quotes(_serverName) & " AND [Site Index] = '" & siteIndex & "'"
                    If objOutlookCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objOutlookCommon.Quotes(dbReportID) & " AND [Report Type] = " & objOutlookCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                        objOutlookCommon.ReadRecord("Select " & fieldNames & " from " & tableName & " where [Server name] = " & objOutlookCommon.Quotes(_serverName) & " AND [Site Index] = '" & siteIndex & "'", datagrid, MDBName)
                        resultQuery = _currentQuery
                    ElseIf GetFilterConditionforQuickFilterORAdvancedfilter(dbReportID, "0", _currentQuery, filterModifiedQuery) Then
                        resultQuery = filterModifiedQuery
                        objOutlookCommon.ReadRecord(resultQuery, datagrid, MDBName)
                    End If
            End Select
            ' The database name is read from the DataBase instance's _currentMDB field after the
            ' reads above have run.
            _currentDBName = objOutlookCommon._currentMDB
            ' Works on _currentQuery rather than resultQuery, so the returned WHERE clause never
            ' contains conditions added by the quick or advanced filter.
            whereClause = _currentQuery
            ' InStr is case-sensitive and 1-based, so this finds the lowercase "where" every base
            ' query contains. For "Select distinct * from T where [Server name] = ..." it returns
            ' the text starting at "where [Server name]". If _currentQuery has no "where", InStr
            ' returns 0 and Mid throws, which the Catch logs; the ByRef outputs below are then
            ' left unassigned.
            whereClause = Mid(whereClause, InStr(whereClause, "where"))

            ' These assignments run only on success, and together they let the caller rebuild or
            ' filter the same view later without repeating the tab logic.
            currentQuery = _currentQuery
            currentDBName = _currentDBName
            ' The caller receives the table name exactly as passed in, not a value read from the
            ' database.
            tableNameforSelectedField = tableName
            ' Empty when no bottom tab matched, so a caller using reportID to open filter settings
            ' gets no report key in that case.
            reportID = dbReportID
            ' The server name is handed back so a later refresh targets the same server used for
            ' the counts and reads here.
            refreshServerName = _serverName
            advancedFilterWhereClause = whereClause

            ' Clears the local reference; the DataBase instance is not disposed here.
            objOutlookCommon = Nothing
        Catch EX As Exception
            ' Logged under the WebSites category with this method's name. The error is swallowed,
            ' so the grid and any ByRef values set before the failure stay as they were at that
            ' point.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", MethodBase.GetCurrentMethod().Name, EX.Message)
            objOutlookCommon = Nothing
        End Try
    End Sub


#End Region

End Class

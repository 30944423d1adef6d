Imports Pelvera.ARKIIS.Common
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKIIS.Reporting.ReportBuilder
Imports Pelvera.Office.Security
Imports Pelvera.ARKIIS.Reporting
Partial Public Class Common
    Implements ISchedule, ICustomReports, IDisposable

#Region "WWWServices"

    'This is to display the TASK pad and DataGrid for Sites level Website Object
    Public Sub DisplaySiteLevelWebSitesProperties(ByVal activeForm As Object, ByVal serverName As String, ByVal topselectedTabName As String, ByVal bottomSelectedTabName As String, ByVal MDBName As String, ByVal tableName As String, ByVal datagrid As DataGridView, ByRef currentQuery As String, ByRef resultQuery As String, ByRef tableNameforSelectedField As String, ByRef currentDBName As String, ByRef reportID As String, ByRef refreshServerName As String, ByRef advancedFilterWhereClause As String, Optional ByRef bottomtabVisible As Boolean = False)
        ' Fills the grid for one tab of the site-level website report. It uses the top tab name
        ' and, for tabs that have sub-tabs, the bottom tab name, and reads only rows for the
        ' current server and the site in _SelectedWebsiteID. It passes the query text, table,
        ' database, report ID and WHERE clause back through the ByRef parameters so the caller can
        ' refresh and filter the same report later.
        Dim Restriction As String
        ' Only ever set to "*" in this method, and placed right after "Select" or "Select
        ' distinct" in every statement, so each grid shows every column of tableName and the
        ' column set depends on the table the caller passes.
        Dim columns As String
        ' A single DataBase instance serves the row counts, the grid reads and Quotes for the
        ' whole call. _currentMDB is read from this same instance after the reads, so replacing it
        ' midway would change the name passed back in currentDBName.
        Dim database As New Pelvera.ARKIIS.Common.DataBase
        ' This empty start value never reaches a statement, because columns is set to "*" inside
        ' the Try before the first query is built.
        columns = String.Empty
        ' Holds the ID of the matched tab or sub-tab. The same string keys the saved-filter count,
        ' is passed to the filter lookup, and is handed back through reportID.
        Dim selectedReportID As String
        ' Only one branch runs per call, so at most one filter lookup writes to this variable.
        ' Whatever it holds after the Select is what the empty check at the end of the Try tests.
        Dim filterCondition As String = String.Empty
        ' Starts empty so that a null field still gives a usable string below, and so the
        ' write-back at the end never restores Nothing.
        Dim siteIndex As String = String.Empty
        ' Stays empty when no tab or sub-tab below matches. In that case reportID also comes back
        ' empty and the grid is left as it was.
        selectedReportID = String.Empty
        ' Any failure is only logged in the Catch below. The ByRef outputs then keep whatever
        ' values they had before the exception.
        Try
            ' Read once, before any collection starts. The same value is written back to the field
            ' at the end of the Try, so a change made to _SelectedWebsiteID while this call runs
            ' is replaced. After an exception the write-back is skipped, and such a change would
            ' remain.
            siteIndex = _SelectedWebsiteID
            ' Site index is placed inside single quotes in the SQL, so each quote is doubled. For
            ' example, a value of a'b becomes a''b. A null field becomes an empty string instead
            ' of throwing on Replace.
            Dim escapedSiteIndex As String = If(siteIndex, String.Empty).Replace("'", "''")
            ' Cleared first because only tabs with sub-tabs set it again. Without this, a stale
            ' sub-tab name from an earlier call would stay in the field for single-grid tabs.
            _bottomSelectedTabName = ""
            ' Both Select statements switch on the fields, not on the parameters. Labels are
            ' matched exactly, so under the default binary comparison "general", or "General "
            ' with a trailing space, reaches no case.
            _topSelectedTabName = topselectedTabName
            ' Every count and query below quotes this field, and refreshServerName is set from it
            ' at the end. The grid and the name handed back for refresh therefore come from the
            ' same value.
            _serverName = serverName
            ' Kept in class state only. The counts and reads below use the MDBName parameter
            ' directly, and currentDBName is filled from the DataBase object rather than from this
            ' field.
            _MDBName = MDBName
            ' Default column list for every branch. The tab groups that do not assign columns
            ' themselves, such as Authentication and Error Page, depend on this line.
            columns = "*"
            ' Each top tab and sub-tab has its own report ID, running from 86 to 114. The ID keys
            ' the saved quick and advanced filters, so two tabs must not share one. A top tab name
            ' not listed here leaves _currentQuery at its previous value.
            Select Case _topSelectedTabName
                ' A single-grid tab: one report ID and a plain read without DISTINCT, so rows that
                ' are identical in every column of tableName appear as separate grid rows here.
                Case "General"
                    ' Data is collected only when the table has no rows at all for this server.
                    ' The count ignores site index, so a site with no rows of its own does not
                    ' start a collection while other sites on the server have rows.
                    If database.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & database.Quotes(_serverName), MDBName) = 0 Then
                        ' isCanceled is reset before the run so that a cancel left over from an
                        ' earlier run does not stop this one.
                        processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                        isCanceled = False
                        ' The count and read that follow run only after StartProcess returns. If
                        ' the run adds no rows for this server, the count in the next call is
                        ' still 0 and another collection starts then.
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        ' The updater field is dropped once StartProcess returns, so each later
                        ' collection creates a fresh instance.
                        If (Not processStatusUpdater Is Nothing) Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' The report ID is assigned after the collection step and plays no part in it.
                    ' That step depends only on whether tableName has any rows for the server.
                    selectedReportID = "86"
                    ' Restates the default so this branch's query text does not depend on the
                    ' assignment made before the Select.
                    columns = "*"
                    ' Base query for this report. It is built before the filter check because the
                    ' filter lookup below uses it as its starting point, and the WHERE clause
                    ' passed back at the end is cut from it.
                    _currentQuery = "Select " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'"
                    ' Saved filters are looked up in IISGlobalDatabase.mdb, not in MDBName. Report
                    ' type "0" here must match the "0" passed to
                    ' GetFilterConditionforQuickFilterORAdvancedfilter, or a saved filter would be
                    ' found but never applied.
                    If database.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & database.Quotes(selectedReportID) & " AND [Report Type] = " & database.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                        ' With no saved filter, the grid shows every row for this server and site.
                        database.ReadRecord("Select " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'", datagrid, MDBName, False, False)
                        ' The read above builds its own copy of the statement rather than running
                        ' _currentQuery, but for this tab the two texts are identical. For server
                        ' WEB01 and site 5 both end in "[Site Index] = '5'", so resultQuery names
                        ' exactly what the grid now shows.
                        resultQuery = _currentQuery
                    Else
                        ' Cleared just before the lookup, so that the value seen afterwards, both
                        ' here and in the empty check at the end of the Try, comes only from this
                        ' lookup.
                        filterCondition = ""
                        ' filterCondition returns the complete query text to run, not just a
                        ' condition, since it goes straight to ReadRecord. When the call returns
                        ' False, the grid is not reloaded and resultQuery is not changed here.
                        If GetFilterConditionforQuickFilterORAdvancedfilter(selectedReportID, "0", _currentQuery, filterCondition) = True Then
                            ' resultQuery takes the filtered text, while _currentQuery keeps the
                            ' unfiltered base query, and so do currentQuery and
                            ' advancedFilterWhereClause, which are set from it.
                            resultQuery = filterCondition
                            ' Runs the filtered text as returned, with nothing added. In the
                            ' sub-tab branches this means DISTINCT applies only to unfiltered
                            ' reads, so a filtered sub-tab grid can list identical rows that the
                            ' unfiltered read would merge.
                            database.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                        End If
                    End If
                    ' Only single-grid tabs set this to False. Tabs with sub-tabs leave the
                    ' caller's value as it was, because the parameter is ByRef.
                    bottomtabVisible = False
                ' ASP groups six sub-tabs, report IDs 87 to 92, and all of them read the same
                ' tableName with the same conditions. The chosen sub-tab only picks the report ID,
                ' and so which saved filter applies.
                Case "ASP"
                    ' Stored in the field because the sub-tab Select below matches on the field,
                    ' not on the parameter.
                    _bottomSelectedTabName = bottomSelectedTabName
                    ' Every top tab runs this same count against the same tableName and server.
                    ' For a given table, the first tab opened on a server with no rows starts the
                    ' collection, and later tabs skip it once any row for that server exists.
                    If database.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & database.Quotes(_serverName), MDBName) = 0 Then
                        processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If (Not processStatusUpdater Is Nothing) Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    columns = "*"
                    ' A sub-tab name not listed here changes neither the grid nor _currentQuery.
                    ' The data collection above still runs for the top tab.
                    Select Case _bottomSelectedTabName
                        ' Matched against the field copied from bottomSelectedTabName just above.
                        ' An empty or Nothing bottom tab name equals no label, so nothing in this
                        ' group is read.
                        Case "Behavior"
                            selectedReportID = "87"
                            ' This text is built the same way in every sub-tab of every group;
                            ' only selectedReportID differs. With table T, server S1 and site 7,
                            ' Behavior and Cache both produce Select * from T where [Server name]
                            ' = (S1 quoted) AND [Site Index] = '7'. Different data per sub-tab can
                            ' therefore come only from the caller passing a different tableName.
                            _currentQuery = "Select " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'"
                            ' The filter count goes to the fixed IISGlobalDatabase.mdb whatever
                            ' MDBName is. One filter saved for report 87 is therefore found for
                            ' every server and every site that opens this sub-tab.
                            If database.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & database.Quotes(selectedReportID) & " AND [Report Type] = " & database.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                ' Sub-tab reads use DISTINCT, so identical rows show once in the
                                ' grid. resultQuery keeps the query without DISTINCT.
                                database.ReadRecord("Select distinct " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'", datagrid, MDBName, False, False)
                                resultQuery = _currentQuery
                            Else
                                filterCondition = ""
                                ' Same filter path as the top-level tabs, keyed by this sub-tab's
                                ' report ID.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(selectedReportID, "0", _currentQuery, filterCondition) = True Then
                                    resultQuery = filterCondition
                                    database.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                End If
                            End If
                        ' Debugging, Session, Limits, Cache and Com Plus repeat Behavior exactly
                        ' apart from the report ID, and the same shape recurs in every other
                        ' group. A change to the query or the filter path has to be made in each
                        ' case to keep them in step.
                        Case "Debugging"
                            selectedReportID = "88"
                            _currentQuery = "Select " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'"
                            ' Suppose a saved filter row exists, but the lookup returns False and
                            ' leaves filterCondition empty. The grid then keeps whatever it showed
                            ' before, reportID still comes back as 88, and resultQuery ends up as
                            ' the base query through the empty check at the end.
                            If database.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & database.Quotes(selectedReportID) & " AND [Report Type] = " & database.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                database.ReadRecord("Select distinct " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'", datagrid, MDBName, False, False)
                                resultQuery = _currentQuery
                            Else
                                filterCondition = ""
                                If GetFilterConditionforQuickFilterORAdvancedfilter(selectedReportID, "0", _currentQuery, filterCondition) = True Then
                                    resultQuery = filterCondition
                                    database.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                End If
                            End If
                        Case "Session"
                            selectedReportID = "89"
                            _currentQuery = "Select " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'"
                            If database.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & database.Quotes(selectedReportID) & " AND [Report Type] = " & database.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                ' DISTINCT over "*" merges rows only when every column matches.
                                ' Two rows for site 7 that differ in any one column both stay; two
                                ' rows equal in all columns show once.
                                database.ReadRecord("Select distinct " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'", datagrid, MDBName, False, False)
                                resultQuery = _currentQuery
                            Else
                                filterCondition = ""
                                If GetFilterConditionforQuickFilterORAdvancedfilter(selectedReportID, "0", _currentQuery, filterCondition) = True Then
                                    resultQuery = filterCondition
                                    database.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                End If
                            End If
                        Case "Limits"
                            selectedReportID = "90"
                            _currentQuery = "Select " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'"
                            If database.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & database.Quotes(selectedReportID) & " AND [Report Type] = " & database.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                database.ReadRecord("Select distinct " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'", datagrid, MDBName, False, False)
                                resultQuery = _currentQuery
                            Else
                                filterCondition = ""
                                If GetFilterConditionforQuickFilterORAdvancedfilter(selectedReportID, "0", _currentQuery, filterCondition) = True Then
                                    resultQuery = filterCondition
                                    database.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                End If
                            End If
                        ' Example: top tab ASP with bottom tab Cache passes the ASP collection
                        ' check, skips Behavior through Limits, and lands here with report ID 91.
                        ' When no filter is saved it reads the DISTINCT rows for the site.
                        Case "Cache"
                            selectedReportID = "91"
                            _currentQuery = "Select " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'"
                            If database.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & database.Quotes(selectedReportID) & " AND [Report Type] = " & database.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                database.ReadRecord("Select distinct " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'", datagrid, MDBName, False, False)
                                resultQuery = _currentQuery
                            Else
                                filterCondition = ""
                                If GetFilterConditionforQuickFilterORAdvancedfilter(selectedReportID, "0", _currentQuery, filterCondition) = True Then
                                    resultQuery = filterCondition
                                    database.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                End If
                            End If
                        ' The label includes the space, so "ComPlus" or "COM Plus" reaches no case
                        ' under the default comparison, and the grid is left unchanged for that
                        ' call.
                        Case "Com Plus"
                            selectedReportID = "92"
                            _currentQuery = "Select " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'"
                            If database.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & database.Quotes(selectedReportID) & " AND [Report Type] = " & database.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                database.ReadRecord("Select distinct " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'", datagrid, MDBName, False, False)
                                resultQuery = _currentQuery
                            Else
                                filterCondition = ""
                                If GetFilterConditionforQuickFilterORAdvancedfilter(selectedReportID, "0", _currentQuery, filterCondition) = True Then
                                    resultQuery = filterCondition
                                    database.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                End If
                            End If
                    End Select
                ' Like ASP, the sub-tab name is stored first. The collection check runs for the
                ' whole top tab before any sub-tab is picked.
                Case "Authentication"
                    ' Stored before the collection check, so the field already holds the new
                    ' sub-tab name if the count or collection below throws and control goes to the
                    ' Catch.
                    _bottomSelectedTabName = bottomSelectedTabName
                    If database.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & database.Quotes(_serverName), MDBName) = 0 Then
                        processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If (Not processStatusUpdater Is Nothing) Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' This group does not set columns itself and relies on the "*" set before the
                    ' outer Select.
                    Select Case _bottomSelectedTabName
                        ' The Authentication group uses report IDs 93 to 98, one per sub-tab, in
                        ' the order the cases are listed.
                        Case "Anonymous Authentication"
                            selectedReportID = "93"
                            ' columns is still the "*" set before the outer Select, so this
                            ' statement is character for character the one the ASP sub-tabs build
                            ' for the same server and site.
                            _currentQuery = "Select " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'"
                            ' The filter lookup runs in the same call that may have just started a
                            ' collection, so a saved filter is applied straight to freshly
                            ' collected rows.
                            If database.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & database.Quotes(selectedReportID) & " AND [Report Type] = " & database.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                database.ReadRecord("Select distinct " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'", datagrid, MDBName, False, False)
                                resultQuery = _currentQuery
                            Else
                                filterCondition = ""
                                If GetFilterConditionforQuickFilterORAdvancedfilter(selectedReportID, "0", _currentQuery, filterCondition) = True Then
                                    ' Example: with a row for report 93 and type 0 in
                                    ' tblQuickAndAdvancedFilter and a lookup that returns True,
                                    ' the grid shows the rows of the filtered text and resultQuery
                                    ' holds that text. advancedFilterWhereClause still holds the
                                    ' where part of the base query.
                                    resultQuery = filterCondition
                                    database.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                End If
                            End If
                        Case "Basic Authentication"
                            selectedReportID = "94"
                            _currentQuery = "Select " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'"
                            If database.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & database.Quotes(selectedReportID) & " AND [Report Type] = " & database.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                database.ReadRecord("Select distinct " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'", datagrid, MDBName, False, False)
                                resultQuery = _currentQuery
                            Else
                                filterCondition = ""
                                If GetFilterConditionforQuickFilterORAdvancedfilter(selectedReportID, "0", _currentQuery, filterCondition) = True Then
                                    resultQuery = filterCondition
                                    database.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                End If
                            End If
                        Case "Windows Authentication"
                            selectedReportID = "95"
                            _currentQuery = "Select " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'"
                            If database.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & database.Quotes(selectedReportID) & " AND [Report Type] = " & database.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                database.ReadRecord("Select distinct " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'", datagrid, MDBName, False, False)
                                resultQuery = _currentQuery
                            Else
                                filterCondition = ""
                                If GetFilterConditionforQuickFilterORAdvancedfilter(selectedReportID, "0", _currentQuery, filterCondition) = True Then
                                    resultQuery = filterCondition
                                    database.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                End If
                            End If
                        Case "Digest Authentication"
                            selectedReportID = "96"
                            _currentQuery = "Select " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'"
                            If database.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & database.Quotes(selectedReportID) & " AND [Report Type] = " & database.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                database.ReadRecord("Select distinct " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'", datagrid, MDBName, False, False)
                                resultQuery = _currentQuery
                            Else
                                filterCondition = ""
                                If GetFilterConditionforQuickFilterORAdvancedfilter(selectedReportID, "0", _currentQuery, filterCondition) = True Then
                                    resultQuery = filterCondition
                                    database.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                End If
                            End If
                        Case "Client Certificate Map Authentication"
                            selectedReportID = "97"
                            _currentQuery = "Select " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'"
                            If database.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & database.Quotes(selectedReportID) & " AND [Report Type] = " & database.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                database.ReadRecord("Select distinct " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'", datagrid, MDBName, False, False)
                                resultQuery = _currentQuery
                            Else
                                filterCondition = ""
                                If GetFilterConditionforQuickFilterORAdvancedfilter(selectedReportID, "0", _currentQuery, filterCondition) = True Then
                                    resultQuery = filterCondition
                                    database.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                End If
                            End If
                        Case "Forms Authentication"
                            selectedReportID = "98"
                            _currentQuery = "Select " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'"
                            If database.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & database.Quotes(selectedReportID) & " AND [Report Type] = " & database.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                database.ReadRecord("Select distinct " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'", datagrid, MDBName, False, False)
                                resultQuery = _currentQuery
                            Else
                                filterCondition = ""
                                If GetFilterConditionforQuickFilterORAdvancedfilter(selectedReportID, "0", _currentQuery, filterCondition) = True Then
                                    resultQuery = filterCondition
                                    database.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                End If
                            End If
                    End Select
                ' CGI has no sub-tab, so _bottomSelectedTabName stays at the empty value set at
                ' the top. The grid read has no DISTINCT, unlike the sub-tab reads.
                Case "CGI"
                    If database.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & database.Quotes(_serverName), MDBName) = 0 Then
                        processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If (Not processStatusUpdater Is Nothing) Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    selectedReportID = "99"
                    bottomtabVisible = False
                    ' bottomtabVisible is already set above, before the query runs, so it stays
                    ' False even if the read below throws.
                    _currentQuery = "Select " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'"
                    If database.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & database.Quotes(selectedReportID) & " AND [Report Type] = " & database.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                        database.ReadRecord("Select " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'", datagrid, MDBName, False, False)
                        resultQuery = _currentQuery
                    Else
                        filterCondition = ""
                        If GetFilterConditionforQuickFilterORAdvancedfilter(selectedReportID, "0", _currentQuery, filterCondition) = True Then
                            resultQuery = filterCondition
                            database.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                        End If
                    End If
                ' Compression passes through the same single-grid steps as CGI: collection check,
                ' report ID 100, base query, filter count, then either the plain read or the
                ' filtered read.
                Case "Compression"
                    If database.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & database.Quotes(_serverName), MDBName) = 0 Then
                        processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If (Not processStatusUpdater Is Nothing) Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    selectedReportID = "100"
                    _currentQuery = "Select " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'"
                    If database.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & database.Quotes(selectedReportID) & " AND [Report Type] = " & database.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                        database.ReadRecord("Select " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'", datagrid, MDBName, False, False)
                        resultQuery = _currentQuery
                    Else
                        filterCondition = ""
                        If GetFilterConditionforQuickFilterORAdvancedfilter(selectedReportID, "0", _currentQuery, filterCondition) = True Then
                            resultQuery = filterCondition
                            database.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                        End If
                    End If
                    ' Assigned only after the read, as in General and Directory Browsing. If the
                    ' count, the lookup or the read throws, the caller's bottomtabVisible keeps
                    ' its previous value instead of becoming False.
                    bottomtabVisible = False
                ' Default Documents, Directory Browsing, Failed Request Tracing, ISAPI Filters,
                ' MIME Types and Modules all follow the CGI pattern: one grid, one report ID, and
                ' no sub-tab.
                Case "Default Documents"
                    If database.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & database.Quotes(_serverName), MDBName) = 0 Then
                        processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If (Not processStatusUpdater Is Nothing) Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    selectedReportID = "101"
                    ' Set before the query, the same order that CGI, Failed Request Tracing, ISAPI
                    ' Filters, MIME Types and Modules use.
                    bottomtabVisible = False
                    _currentQuery = "Select " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'"
                    If database.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & database.Quotes(selectedReportID) & " AND [Report Type] = " & database.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                        database.ReadRecord("Select " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'", datagrid, MDBName, False, False)
                        resultQuery = _currentQuery
                    Else
                        filterCondition = ""
                        If GetFilterConditionforQuickFilterORAdvancedfilter(selectedReportID, "0", _currentQuery, filterCondition) = True Then
                            resultQuery = filterCondition
                            database.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                        End If
                    End If
                Case "Directory Browsing"
                    If database.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & database.Quotes(_serverName), MDBName) = 0 Then
                        processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If (Not processStatusUpdater Is Nothing) Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    selectedReportID = "102"
                    _currentQuery = "Select " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'"
                    If database.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & database.Quotes(selectedReportID) & " AND [Report Type] = " & database.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                        database.ReadRecord("Select " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'", datagrid, MDBName, False, False)
                        resultQuery = _currentQuery
                    Else
                        filterCondition = ""
                        If GetFilterConditionforQuickFilterORAdvancedfilter(selectedReportID, "0", _currentQuery, filterCondition) = True Then
                            resultQuery = filterCondition
                            database.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                        End If
                    End If
                    bottomtabVisible = False
                ' "Error Page" is both a top tab and one of its own sub-tabs. The inner Select
                ' matches the bottom tab name only.
                Case "Error Page"
                    _bottomSelectedTabName = bottomSelectedTabName
                    If database.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & database.Quotes(_serverName), MDBName) = 0 Then
                        processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If (Not processStatusUpdater Is Nothing) Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    Select Case _bottomSelectedTabName
                        ' Same label as the top-level General tab, but a different report ID: 103
                        ' here against 86. Saved filters for the two stay separate.
                        Case "General"
                            selectedReportID = "103"
                            _currentQuery = "Select " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'"
                            If database.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & database.Quotes(selectedReportID) & " AND [Report Type] = " & database.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                database.ReadRecord("Select distinct " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'", datagrid, MDBName, False, False)
                                resultQuery = _currentQuery
                            Else
                                filterCondition = ""
                                If GetFilterConditionforQuickFilterORAdvancedfilter(selectedReportID, "0", _currentQuery, filterCondition) = True Then
                                    resultQuery = filterCondition
                                    database.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                End If
                            End If
                        ' With top tab Error Page and an empty bottom tab name, neither case
                        ' matches. reportID then comes back empty, although the collection check
                        ' above has already run.
                        Case "Error Page"
                            selectedReportID = "104"
                            _currentQuery = "Select " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'"
                            If database.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & database.Quotes(selectedReportID) & " AND [Report Type] = " & database.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                database.ReadRecord("Select distinct " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'", datagrid, MDBName, False, False)
                                resultQuery = _currentQuery
                            Else
                                filterCondition = ""
                                If GetFilterConditionforQuickFilterORAdvancedfilter(selectedReportID, "0", _currentQuery, filterCondition) = True Then
                                    resultQuery = filterCondition
                                    database.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                End If
                            End If
                    End Select
                Case "Failed Request Tracing"
                    If database.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & database.Quotes(_serverName), MDBName) = 0 Then
                        processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If (Not processStatusUpdater Is Nothing) Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' 105 sits between the Error Page sub-tabs (103, 104) and the Handler Mappings
                    ' sub-tabs (106, 107), so the IDs follow the order of the cases in this
                    ' Select.
                    selectedReportID = "105"
                    bottomtabVisible = False
                    _currentQuery = "Select " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'"
                    If database.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & database.Quotes(selectedReportID) & " AND [Report Type] = " & database.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                        database.ReadRecord("Select " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'", datagrid, MDBName, False, False)
                        resultQuery = _currentQuery
                    Else
                        filterCondition = ""
                        If GetFilterConditionforQuickFilterORAdvancedfilter(selectedReportID, "0", _currentQuery, filterCondition) = True Then
                            resultQuery = filterCondition
                            database.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                        End If
                    End If
                ' Like Error Page, this top tab's name is reused as the name of one of its
                ' sub-tabs. The sub-tab gets report ID 107.
                Case "Handler Mappings"
                    _bottomSelectedTabName = bottomSelectedTabName
                    If database.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & database.Quotes(_serverName), MDBName) = 0 Then
                        processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If (Not processStatusUpdater Is Nothing) Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    Select Case _bottomSelectedTabName
                        ' Permission is report 106. Because the labels in this inner Select are
                        ' distinct, the order of the two cases does not affect which one matches.
                        Case "Permission"
                            selectedReportID = "106"
                            _currentQuery = "Select " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'"
                            If database.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & database.Quotes(selectedReportID) & " AND [Report Type] = " & database.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                database.ReadRecord("Select distinct " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'", datagrid, MDBName, False, False)
                                resultQuery = _currentQuery
                            Else
                                filterCondition = ""
                                If GetFilterConditionforQuickFilterORAdvancedfilter(selectedReportID, "0", _currentQuery, filterCondition) = True Then
                                    resultQuery = filterCondition
                                    database.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                End If
                            End If
                        ' Matches the bottom tab name only; a top tab of "Handler Mappings" alone
                        ' does not pick this sub-tab.
                        Case "Handler Mappings"
                            selectedReportID = "107"
                            _currentQuery = "Select " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'"
                            If database.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & database.Quotes(selectedReportID) & " AND [Report Type] = " & database.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                database.ReadRecord("Select distinct " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'", datagrid, MDBName, False, False)
                                resultQuery = _currentQuery
                            Else
                                filterCondition = ""
                                If GetFilterConditionforQuickFilterORAdvancedfilter(selectedReportID, "0", _currentQuery, filterCondition) = True Then
                                    resultQuery = filterCondition
                                    database.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                End If
                            End If
                    End Select
                ' Stores its sub-tab name first, like the other sub-tab groups, so
                ' _bottomSelectedTabName is set even when no sub-tab below matches.
                Case "HTTP Response Headers"
                    _bottomSelectedTabName = bottomSelectedTabName
                    If database.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & database.Quotes(_serverName), MDBName) = 0 Then
                        processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If (Not processStatusUpdater Is Nothing) Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Sub-tab "HTTP Response Headers" repeats the top tab name. "Common Headers"
                    ' is the other choice, with report ID 108.
                    Select Case _bottomSelectedTabName
                        Case "Common Headers"
                            selectedReportID = "108"
                            _currentQuery = "Select " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'"
                            If database.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & database.Quotes(selectedReportID) & " AND [Report Type] = " & database.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                database.ReadRecord("Select distinct " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'", datagrid, MDBName, False, False)
                                resultQuery = _currentQuery
                            Else
                                filterCondition = ""
                                If GetFilterConditionforQuickFilterORAdvancedfilter(selectedReportID, "0", _currentQuery, filterCondition) = True Then
                                    resultQuery = filterCondition
                                    database.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                End If
                            End If
                        Case "HTTP Response Headers"
                            selectedReportID = "109"
                            _currentQuery = "Select " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'"
                            If database.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & database.Quotes(selectedReportID) & " AND [Report Type] = " & database.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                database.ReadRecord("Select distinct " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'", datagrid, MDBName, False, False)
                                resultQuery = _currentQuery
                            Else
                                filterCondition = ""
                                If GetFilterConditionforQuickFilterORAdvancedfilter(selectedReportID, "0", _currentQuery, filterCondition) = True Then
                                    resultQuery = filterCondition
                                    database.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                End If
                            End If
                    End Select
                Case "ISAPI Filters"
                    If database.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & database.Quotes(_serverName), MDBName) = 0 Then
                        processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If (Not processStatusUpdater Is Nothing) Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    selectedReportID = "110"
                    bottomtabVisible = False
                    _currentQuery = "Select " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'"
                    If database.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & database.Quotes(selectedReportID) & " AND [Report Type] = " & database.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                        database.ReadRecord("Select " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'", datagrid, MDBName, False, False)
                        resultQuery = _currentQuery
                    Else
                        filterCondition = ""
                        If GetFilterConditionforQuickFilterORAdvancedfilter(selectedReportID, "0", _currentQuery, filterCondition) = True Then
                            resultQuery = filterCondition
                            database.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                        End If
                    End If
                Case "MIME Types"
                    If database.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & database.Quotes(_serverName), MDBName) = 0 Then
                        processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If (Not processStatusUpdater Is Nothing) Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    selectedReportID = "111"
                    bottomtabVisible = False
                    _currentQuery = "Select " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'"
                    If database.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & database.Quotes(selectedReportID) & " AND [Report Type] = " & database.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                        database.ReadRecord("Select " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'", datagrid, MDBName, False, False)
                        resultQuery = _currentQuery
                    Else
                        filterCondition = ""
                        If GetFilterConditionforQuickFilterORAdvancedfilter(selectedReportID, "0", _currentQuery, filterCondition) = True Then
                            resultQuery = filterCondition
                            database.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                        End If
                    End If
                Case "Modules"
                    If database.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & database.Quotes(_serverName), MDBName) = 0 Then
                        processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If (Not processStatusUpdater Is Nothing) Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    selectedReportID = "112"
                    bottomtabVisible = False
                    _currentQuery = "Select " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'"
                    If database.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & database.Quotes(selectedReportID) & " AND [Report Type] = " & database.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                        database.ReadRecord("Select " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'", datagrid, MDBName, False, False)
                        resultQuery = _currentQuery
                    Else
                        filterCondition = ""
                        If GetFilterConditionforQuickFilterORAdvancedfilter(selectedReportID, "0", _currentQuery, filterCondition) = True Then
                            resultQuery = filterCondition
                            database.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                        End If
                    End If
                ' Output Caching is the last case. A top tab name not listed anywhere falls out of
                ' the Select with selectedReportID empty and the grid untouched. The code after
                ' the Select still rewrites all the ByRef outputs from the current field values.
                Case "Output Caching"
                    _bottomSelectedTabName = bottomSelectedTabName
                    If database.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & database.Quotes(_serverName), MDBName) = 0 Then
                        processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If (Not processStatusUpdater Is Nothing) Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Caching General and Caching Profile are the only sub-tabs here. Any other
                    ' bottom tab name leaves the grid unchanged.
                    Select Case _bottomSelectedTabName
                        Case "Caching General"
                            selectedReportID = "113"
                            _currentQuery = "Select " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'"
                            If database.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & database.Quotes(selectedReportID) & " AND [Report Type] = " & database.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                database.ReadRecord("Select distinct " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'", datagrid, MDBName, False, False)
                                resultQuery = _currentQuery
                            Else
                                filterCondition = ""
                                ' As in every branch, the third argument is the unfiltered base
                                ' query just built. The lookup therefore starts from this server
                                ' and site, not from any earlier filtered text.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(selectedReportID, "0", _currentQuery, filterCondition) = True Then
                                    resultQuery = filterCondition
                                    database.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                End If
                            End If
                        Case "Caching Profile"
                            selectedReportID = "114"
                            _currentQuery = "Select " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'"
                            If database.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & database.Quotes(selectedReportID) & " AND [Report Type] = " & database.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                database.ReadRecord("Select distinct " & columns & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName) & " AND [Site Index] = '" & escapedSiteIndex & "'", datagrid, MDBName, False, False)
                                resultQuery = _currentQuery
                            Else
                                filterCondition = ""
                                If GetFilterConditionforQuickFilterORAdvancedfilter(selectedReportID, "0", _currentQuery, filterCondition) = True Then
                                    resultQuery = filterCondition
                                    database.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                End If
                            End If
                    End Select
            End Select
            ' Taken from the DataBase object after the reads, not from MDBName.
            _currentDBName = database._currentMDB
            ' Cut on a copy so that _currentQuery keeps the full statement. When no tab matched,
            ' _currentQuery still holds the query from the previous call, so the where clause
            ' passed back belongs to that earlier report while reportID comes back empty.
            Restriction = _currentQuery
            ' InStr and Mid are both 1-based, so the cut starts at the "where" keyword itself. For
            ' example, "Select * from T where [Server name] = 'S1' AND [Site Index] = '3'" gives
            ' "where [Server name] = 'S1' AND [Site Index] = '3'". The match is case-sensitive
            ' under the default binary compare, and the queries above use lowercase "where". Text
            ' with no "where" makes InStr return 0, Mid then throws, and the exception is logged
            ' by the Catch.
            Restriction = Mid(Restriction, InStr(Restriction, "where"))
            ' The caller gets the base query, without any saved filter and without DISTINCT.
            currentQuery = _currentQuery
            ' When no saved filter query was produced above, resultQuery is set to the base query.
            ' A filtered query assigned in a branch above is kept.
            If String.IsNullOrEmpty(filterCondition) Then resultQuery = _currentQuery
            ' Updated only on this path. After an exception, both _currentDBName and currentDBName
            ' keep their earlier values.
            currentDBName = _currentDBName
            serverName = _serverName
            ' Passes back the tableName parameter as received, since no branch assigns it a
            ' different value.
            tableNameforSelectedField = tableName
            ' Empty when no tab or sub-tab matched, because selectedReportID started empty.
            reportID = selectedReportID
            ' Set from the same field that every query in this call used, so the name handed back
            ' matches the server the grid was filled for.
            refreshServerName = _serverName
            ' Passes back only the WHERE part of the base query, for use by the advanced filter.
            advancedFilterWhereClause = Restriction
            ' Writes back the site index read at the start, so the field matches the site used in
            ' the queries above.
            _SelectedWebsiteID = siteIndex
            ' There is no Finally, so the reference is dropped here on success and again in the
            ' Catch on failure.
            database = Nothing
        Catch ex As Exception
            ' Only the message is logged, under the class name and this method's name. The error
            ' is not rethrown, so the caller sees no failure.
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", _
                                            System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            database = Nothing
        End Try
    End Sub

#End Region

   End Class

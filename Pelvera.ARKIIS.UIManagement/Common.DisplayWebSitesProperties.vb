Option Explicit On 

Imports System.Data.OleDb
Imports Pelvera.ARKIIS.Common
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.Utilities
Imports Pelvera.Office.Application.UI

Partial Public Class Common
    Implements ISchedule
    Implements ICustomReports
    Implements IDisposable


#Region "Web Sites Properties"


    ''' <summary>
    ''' Loads the grid for one settings view. The view is chosen by topselectedTabName and, for
    ''' views with sub-tabs, by bottomSelectedTabName. The scope is the server in serverName, or the
    ''' whole table when _isGroupLevel is set. If the table holds no rows for that scope, data
    ''' gathering is started first. When a saved filter exists for the view's report ID, the
    ''' filtered query replaces the plain one. resultQuery and bottomtabVisible are set inside the
    ''' cases; the other ByRef outputs are written only at the end of a run that raised no
    ''' exception.
    ''' </summary>
    Public Sub DisplayWebSitesProperties(ByVal activeForm As Object, ByVal serverName As String, ByVal topselectedTabName As String, ByVal bottomSelectedTabName As String, ByVal MDBName As String, ByVal tableName As String, ByVal datagrid As DataGridView, ByRef currentQuery As String, ByRef resultQuery As String, ByRef tableNameforSelectedField As String, ByRef currentDBName As String, ByRef reportID As String, ByRef refreshServerName As String, ByRef advancedFilterWhereClause As String, Optional ByRef bottomtabVisible As Boolean = False, Optional ByVal groupLevelQuery As String = "")
        ' strwhere is set to "*" in every view below, so each query selects all columns of
        ' tableName. A column list placed here would reach the grid, resultQuery and currentQuery
        ' alike, and the filter helper would receive it inside _currentQuery.
        Dim strwhere As String
        ' Declared outside the Try so that the Finally block can release it on every path. If the
        ' constructor throws, the Catch runs before _topSelectedTabName is assigned, so the log
        ' entry names the top tab left over from the previous call on this object.
        Dim DataBase As DataBase = Nothing
        ' Receives the server condition cut from _currentQuery after the outer Select, for example
        ' "where [Server name] = X". At group level it ends as an empty string. It leaves the
        ' method through advancedFilterWhereClause.
        Dim result As String = String.Empty
        ' Stays empty until a leaf view matches. Its value, "1" to "29", is both the key for the
        ' saved-filter count and the string returned through reportID. If a top tab matches but
        ' its sub-tab name does not, it is still empty when the outputs are written.
        Dim reportType As String = String.Empty

        Dim recordCount() As String = Nothing
        ' Holds the existence count query of the one view that runs. Each view builds it again
        ' from tableName and the scope, so no count query carries over from one view to another.
        Dim filterQuery As String = String.Empty
        ' Receives the query text produced by GetFilterConditionforQuickFilterORAdvancedfilter. It
        ' is read only after a True return from that helper, when it becomes resultQuery and is
        ' read into the grid.
        Dim advancefiletrQuery As String = String.Empty
        ' Everything from the first count query to the last ByRef write sits in this block. An
        ' exception from a database call, the filter helper or the Mid extraction at the end jumps
        ' to the Catch, so the outputs written after the outer Select are skipped together.
        Try
            ' The mode flags are set on this instance just below, before the first count query, so
            ' every query in this call runs with the mode chosen here.
            DataBase = New DataBase
            ' Cleared first so that views without sub-tabs do not keep a sub-tab name from an
            ' earlier call. Cases with sub-tabs set it again.
            _bottomSelectedTabName = ""
            ' Stored before the outer Select so that the Catch block can add the tab name to its
            ' log entry even when the failure happens inside a case.
            _topSelectedTabName = topselectedTabName
            ' The queries below and the final outputs read _serverName, not the parameter, so the
            ' field must be set before the outer Select runs.
            _serverName = serverName
            ' Kept on the object for other members. The reads in this method pass the MDBName
            ' argument directly and do not read this field.
            _MDBName = MDBName
            ' Power export wins when both modes are set on this object. Otherwise both modes are
            ' switched off explicitly on the new instance.
            If Me.ISPowerExport Then
                ' With power export on, the DataBase object gets the path held in
                ' _applicationPathforPowerExport. IsComparisonReports is not written on this
                ' branch.
                DataBase.ISPowerExport = True
                DataBase.PowerExportPath = _applicationPathforPowerExport
            ElseIf Me.IsComparisonReports Then
                ' Reached only when power export is off. The path comes from
                ' _referenceapplicationPathforComparisonReports, and ISPowerExport is not written
                ' on this branch.
                DataBase.IsComparisonReports = True
                DataBase.ComparisonReportsPath = _referenceapplicationPathforComparisonReports
            Else
                ' Neither mode is on for this object, so both flags are written False on the new
                ' instance.
                DataBase.ISPowerExport = False
                DataBase.IsComparisonReports = False
            End If
            ' Each leaf view sets its own report ID, from "1" to "29". That ID keys the saved
            ' filters in tblQuickAndAdvancedFilter and is returned through reportID, so
            ' renumbering a view detaches its stored filters. A top tab name that matches no case
            ' runs no query and leaves _currentQuery unchanged.
            Select Case _topSelectedTabName
                ' General has no sub-tabs and uses report ID "1". Its steps run inside a SyncLock
                ' block on obj1: the existence check, the optional gathering, the base query, the
                ' saved-filter lookup, the read, and the bottom tab flag.
                Case "General"
                    Dim obj1 As New Object
                    SyncLock obj1
                        ' Scope comes from the _isGroupLevel field, not from an argument. The same
                        ' field decides at the end of the method whether a server clause is
                        ' returned.
                        If Not _isGroupLevel Then
                            ' Single-server scope: only rows for this server decide whether data
                            ' must be gathered. Rows from other servers do not count.
                            filterQuery = "select count(*) from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                        Else
                            ' Group scope: any row in the table, from any server, counts as
                            ' existing data and suppresses gathering.
                            filterQuery = "select count(*) from " & tableName
                        End If
                        ' Data is gathered only when the count is zero. Once any row exists for
                        ' the scope, the stored data is shown and nothing is collected again here.
                        If DataBase.NumberOfRecords(filterQuery, MDBName) = 0 Then

                            ' A new updater is created for each gathering run and is assigned to
                            ' the shared field.
                            processStatusUpdater = New ProcessStatusUpdater(True)
                            ' Reset before the start so that a cancel from an earlier run is not
                            ' seen by this one.
                            isCanceled = False
                            ' activeForm is passed through untyped. The method uses it only in
                            ' these StartProcess calls. The grid read below runs after
                            ' StartProcess returns and reads whatever rows the table holds at that
                            ' point.
                            processStatusUpdater.StartProcess(activeForm, "", Nothing)
                            If (processStatusUpdater IsNot Nothing) Then

                                ' The reference is dropped as soon as StartProcess returns. The
                                ' Finally block also clears it on every exit.
                                processStatusUpdater = Nothing
                            End If
                        End If
                        ' Report ID for the General view.
                        reportType = "1"
                        strwhere = "*"

                        ' The scope is decided here a second time, from the same _isGroupLevel
                        ' field as the count query, so that the read covers the same rows as the
                        ' count.
                        If _isGroupLevel Then
                            ' Example: table T gives "Select * from T", which covers every
                            ' server's rows. The query contains no "where", and the group-level
                            ' branch at the end returns an empty clause without searching for one.
                            _currentQuery = "Select " & strwhere & " from " & tableName

                        Else
                            ' The lowercase "where" written here is what the clause extraction
                            ' after the outer Select searches for.
                            _currentQuery = "Select " & strwhere & " from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                        End If


                        ' Saved filters are looked up in IISGlobalDatabase.mdb, not in MDBName.
                        ' The lookup uses only the report ID and Report Type "0", with no server
                        ' name. So one saved filter applies to every server, and to group level,
                        ' for this view.
                        If (DataBase.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DataBase.Quotes(reportType) & " AND [Report Type] = " & DataBase.Quotes("0"), "IISGlobalDatabase.mdb") = 0) Then
                            ' With no saved filter, a non-empty SelectedSiteorPool is added in
                            ' parentheses as an extra AND condition.
                            If Not Me.SelectedSiteorPool = String.Empty Then
                                ' Example with group level off: table T and a SelectedSiteorPool
                                ' condition C give "Select * from T where [Server name] = " plus
                                ' the quoted server name, then " AND (C)". The condition text is
                                ' inserted as given, with only the parentheses added around it.
                                DataBase.ReadRecord(_currentQuery & " AND (" & Me.SelectedSiteorPool & ")", datagrid, MDBName, False, False)
                            Else
                                ' Without a site or pool condition, the grid gets every row of the
                                ' scope, read from MDBName. The two trailing False arguments are
                                ' the same on every read in this method.
                                DataBase.ReadRecord(_currentQuery, datagrid, MDBName, False, False)
                            End If
                            ' resultQuery gets the base query. It does not include the
                            ' SelectedSiteorPool condition that was used for the read just above.
                            resultQuery = _currentQuery
                        Else
                            ' Starts empty; the helper returns the filtered query through this
                            ' ByRef argument.
                            advancefiletrQuery = ""
                            ' SelectedSiteorPool is not appended on this path. If the helper
                            ' returns False, the grid is not reloaded and resultQuery keeps its
                            ' incoming value.
                            If GetFilterConditionforQuickFilterORAdvancedfilter(reportType, "0", _currentQuery, advancefiletrQuery) Then
                                ' The helper's text replaces the base query both for the read and
                                ' for resultQuery, so the query handed back is the one the grid
                                ' was filled from. currentQuery still returns the unfiltered base
                                ' query.
                                resultQuery = advancefiletrQuery
                                DataBase.ReadRecord(resultQuery, datagrid, MDBName, False, False)


                            End If
                        End If
                        ' Views without sub-tabs set this to False. Views with sub-tabs leave
                        ' bottomtabVisible as the caller passed it, which is False when the
                        ' argument is omitted.
                        bottomtabVisible = False

                    End SyncLock


                ' ASP has six sub-tabs, Behavior to Com Plus, with report IDs "2" to "7". All six
                ' read the same tableName with "Select *", so in this method they differ only in
                ' the saved filter they look up.
                Case "ASP"
                    ' Taken from the argument. The inner Select below then reads the field.
                    _bottomSelectedTabName = bottomSelectedTabName
                    ' Same scope rule as General: with group level off, only rows whose [Server
                    ' name] equals this server count toward the existence check.
                    If Not _isGroupLevel Then
                        filterQuery = "select count(*) from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                    Else
                        filterQuery = "select count(*) from " & tableName
                    End If
                    ' Gathering for every ASP sub-tab is decided once, before the sub-tab is
                    ' chosen, from the same table and scope.
                    If DataBase.NumberOfRecords(filterQuery, MDBName) = 0 Then

                        ' Same gathering step as for the other views, here for the ASP table.
                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        ' This runs before any ASP sub-tab is matched, so a sub-tab name that
                        ' matches none of the six can still start gathering when the table is
                        ' empty for the scope.
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If (processStatusUpdater IsNot Nothing) Then

                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' The ASP sub-tabs are chosen by the field set just above. An unmatched name
                    ' runs no query: reportType stays empty and _currentQuery keeps the value it
                    ' had from the previous call.
                    Select Case _bottomSelectedTabName
                        ' Behavior, report ID "2". The saved-filter count asks
                        ' IISGlobalDatabase.mdb for rows with Report ID "2" and Report Type "0". A
                        ' count above zero sends the base query to the filter helper instead of
                        ' reading it directly.
                        Case "Behavior"
                            ' Report ID for ASP Behavior, the key for this view's saved filters.
                            reportType = "2"
                            strwhere = "*"


                            ' Only the report ID line differs among the ASP sub-tabs. The base
                            ' query built here is the same text for all six, given the same table,
                            ' server and scope.
                            If _isGroupLevel Then
                                _currentQuery = "Select " & strwhere & " from " & tableName

                            Else
                                _currentQuery = "Select " & strwhere & " from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                            End If


                            ' Same saved-filter lookup as the other views, keyed by this sub-tab's
                            ' report ID.
                            If (DataBase.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DataBase.Quotes(reportType) & " AND [Report Type] = " & DataBase.Quotes("0"), "IISGlobalDatabase.mdb") = 0) Then
                                ' For Behavior the site or pool condition applies only while no
                                ' saved filter exists for report ID "2". Once one is stored, the
                                ' condition is no longer added to the read.
                                If Not Me.SelectedSiteorPool = String.Empty Then
                                    DataBase.ReadRecord(_currentQuery & " AND (" & Me.SelectedSiteorPool & ")", datagrid, MDBName, False, False)
                                Else
                                    DataBase.ReadRecord(_currentQuery, datagrid, MDBName, False, False)
                                End If
                                resultQuery = _currentQuery
                            Else
                                advancefiletrQuery = ""
                                ' On a False return nothing is read, so the grid keeps what it
                                ' showed before this call. currentQuery and reportID are still
                                ' written at the end, so they describe this view while the grid
                                ' does not.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(reportType, "0", _currentQuery, advancefiletrQuery) Then
                                    resultQuery = advancefiletrQuery
                                    DataBase.ReadRecord(resultQuery, datagrid, MDBName, False, False)


                                End If
                            End If

                        ' Debugging, report ID "3". It reads the same table and scope as Behavior,
                        ' and only the saved-filter key changes.
                        Case "Debugging"
                            ' Report ID for ASP Debugging.
                            reportType = "3"
                            strwhere = "*"


                            If _isGroupLevel Then
                                _currentQuery = "Select " & strwhere & " from " & tableName

                            Else
                                _currentQuery = "Select " & strwhere & " from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                            End If


                            ' This count always goes to IISGlobalDatabase.mdb, whatever MDBName
                            ' the caller passed. So a saved Debugging filter is used with every
                            ' data file, while the rows themselves come from MDBName.
                            If (DataBase.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DataBase.Quotes(reportType) & " AND [Report Type] = " & DataBase.Quotes("0"), "IISGlobalDatabase.mdb") = 0) Then
                                If Not Me.SelectedSiteorPool = String.Empty Then
                                    DataBase.ReadRecord(_currentQuery & " AND (" & Me.SelectedSiteorPool & ")", datagrid, MDBName, False, False)
                                Else
                                    DataBase.ReadRecord(_currentQuery, datagrid, MDBName, False, False)
                                End If
                                resultQuery = _currentQuery
                            Else
                                advancefiletrQuery = ""
                                If GetFilterConditionforQuickFilterORAdvancedfilter(reportType, "0", _currentQuery, advancefiletrQuery) Then
                                    resultQuery = advancefiletrQuery
                                    DataBase.ReadRecord(resultQuery, datagrid, MDBName, False, False)


                                End If
                            End If

                        ' Session, report ID "4". If anything in this sub-tab throws, the log
                        ' entry carries the method name and the top tab name "ASP" only, because
                        ' the sub-tab name is not part of the logged text.
                        Case "Session"
                            ' Report ID for ASP Session.
                            reportType = "4"
                            strwhere = "*"


                            If _isGroupLevel Then
                                _currentQuery = "Select " & strwhere & " from " & tableName

                            Else
                                _currentQuery = "Select " & strwhere & " from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                            End If


                            If (DataBase.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DataBase.Quotes(reportType) & " AND [Report Type] = " & DataBase.Quotes("0"), "IISGlobalDatabase.mdb") = 0) Then
                                If Not Me.SelectedSiteorPool = String.Empty Then
                                    DataBase.ReadRecord(_currentQuery & " AND (" & Me.SelectedSiteorPool & ")", datagrid, MDBName, False, False)
                                Else
                                    DataBase.ReadRecord(_currentQuery, datagrid, MDBName, False, False)
                                End If
                                resultQuery = _currentQuery
                            Else
                                advancefiletrQuery = ""
                                If GetFilterConditionforQuickFilterORAdvancedfilter(reportType, "0", _currentQuery, advancefiletrQuery) Then
                                    resultQuery = advancefiletrQuery
                                    DataBase.ReadRecord(resultQuery, datagrid, MDBName, False, False)


                                End If
                            End If

                        ' Limits, report ID "5". The clause returned through
                        ' advancedFilterWhereClause comes from this base query, not from a saved
                        ' filter, because the extraction at the end reads _currentQuery rather
                        ' than resultQuery.
                        Case "Limits"
                            ' Report ID for ASP Limits.
                            reportType = "5"
                            strwhere = "*"


                            If _isGroupLevel Then
                                _currentQuery = "Select " & strwhere & " from " & tableName

                            Else
                                _currentQuery = "Select " & strwhere & " from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                            End If


                            If (DataBase.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DataBase.Quotes(reportType) & " AND [Report Type] = " & DataBase.Quotes("0"), "IISGlobalDatabase.mdb") = 0) Then
                                If Not Me.SelectedSiteorPool = String.Empty Then
                                    DataBase.ReadRecord(_currentQuery & " AND (" & Me.SelectedSiteorPool & ")", datagrid, MDBName, False, False)
                                Else
                                    DataBase.ReadRecord(_currentQuery, datagrid, MDBName, False, False)
                                End If
                                resultQuery = _currentQuery
                            Else
                                advancefiletrQuery = ""
                                If GetFilterConditionforQuickFilterORAdvancedfilter(reportType, "0", _currentQuery, advancefiletrQuery) Then
                                    resultQuery = advancefiletrQuery
                                    DataBase.ReadRecord(resultQuery, datagrid, MDBName, False, False)


                                End If
                            End If

                        ' Cache, report ID "6". Like the other ASP sub-tabs it does not write
                        ' _bottomSelectedTabName, which keeps the argument value stored at the top
                        ' of the ASP case.
                        Case "Cache"
                            ' Report ID for ASP Cache.
                            reportType = "6"
                            strwhere = "*"

                            If _isGroupLevel Then
                                _currentQuery = "Select " & strwhere & " from " & tableName

                            Else
                                _currentQuery = "Select " & strwhere & " from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                            End If


                            If (DataBase.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DataBase.Quotes(reportType) & " AND [Report Type] = " & DataBase.Quotes("0"), "IISGlobalDatabase.mdb") = 0) Then
                                If Not Me.SelectedSiteorPool = String.Empty Then
                                    DataBase.ReadRecord(_currentQuery & " AND (" & Me.SelectedSiteorPool & ")", datagrid, MDBName, False, False)
                                Else
                                    DataBase.ReadRecord(_currentQuery, datagrid, MDBName, False, False)
                                End If
                                resultQuery = _currentQuery
                            Else

                                advancefiletrQuery = ""
                                If GetFilterConditionforQuickFilterORAdvancedfilter(reportType, "0", _currentQuery, advancefiletrQuery) Then
                                    resultQuery = advancefiletrQuery
                                    DataBase.ReadRecord(resultQuery, datagrid, MDBName, False, False)


                                End If
                            End If

                        ' Com Plus, report ID "7", is matched on this exact text, including the
                        ' space. With group level on, the read covers the whole table as "Select *
                        ' from T", and advancedFilterWhereClause comes back empty.
                        Case "Com Plus"
                            ' Report ID for ASP Com Plus.
                            reportType = "7"
                            strwhere = "*"



                            If _isGroupLevel Then
                                _currentQuery = "Select " & strwhere & " from " & tableName

                            Else
                                _currentQuery = "Select " & strwhere & " from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                            End If


                            If (DataBase.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DataBase.Quotes(reportType) & " AND [Report Type] = " & DataBase.Quotes("0"), "IISGlobalDatabase.mdb") = 0) Then
                                If Not Me.SelectedSiteorPool = String.Empty Then
                                    DataBase.ReadRecord(_currentQuery & " AND (" & Me.SelectedSiteorPool & ")", datagrid, MDBName, False, False)
                                Else
                                    DataBase.ReadRecord(_currentQuery, datagrid, MDBName, False, False)
                                End If
                                resultQuery = _currentQuery
                            Else
                                advancefiletrQuery = ""
                                If GetFilterConditionforQuickFilterORAdvancedfilter(reportType, "0", _currentQuery, advancefiletrQuery) Then
                                    resultQuery = advancefiletrQuery
                                    DataBase.ReadRecord(resultQuery, datagrid, MDBName, False, False)


                                End If
                            End If

                    End Select
                ' Authentication has six sub-tabs with report IDs "8" to "13", all reading the
                ' same tableName. As in ASP, the inner Select matches on the field, which at that
                ' point holds the same text as the argument.
                Case "Authentication"
                    ' Taken from the argument. The inner Select below reads the field, as in the
                    ' ASP case.
                    _bottomSelectedTabName = bottomSelectedTabName
                    If Not _isGroupLevel Then
                        filterQuery = "select count(*) from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                    Else
                        filterQuery = "select count(*) from " & tableName
                    End If
                    ' Gathering for every authentication sub-tab is decided once, from the shared
                    ' table, before the sub-tab is chosen.
                    If DataBase.NumberOfRecords(filterQuery, MDBName) = 0 Then

                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        ' The existence count here decides for all six authentication sub-tabs at
                        ' once, so a zero count starts gathering whichever sub-tab was requested,
                        ' including a name that matches none.
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If (processStatusUpdater IsNot Nothing) Then

                            processStatusUpdater = Nothing
                        End If
                    End If

                    ' An unmatched authentication sub-tab runs no query and leaves reportType
                    ' empty.
                    Select Case _bottomSelectedTabName
                        ' Anonymous Authentication, report ID "8". Traced with group level off: a
                        ' count in MDBName for this server, gathering only if that count is zero,
                        ' then a count in IISGlobalDatabase.mdb for Report ID "8". Zero there
                        ' means a direct read, and one or more means the helper builds the query.
                        Case "Anonymous Authentication"
                            ' Report ID for Anonymous Authentication.
                            reportType = "8"
                            strwhere = "*"


                            If _isGroupLevel Then
                                _currentQuery = "Select " & strwhere & " from " & tableName

                            Else
                                _currentQuery = "Select " & strwhere & " from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                            End If


                            ' Report Type is always "0" in these lookups, so a saved filter stored
                            ' under report ID "8" with any other Report Type is not counted here.
                            If (DataBase.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DataBase.Quotes(reportType) & " AND [Report Type] = " & DataBase.Quotes("0"), "IISGlobalDatabase.mdb") = 0) Then
                                If Not Me.SelectedSiteorPool = String.Empty Then
                                    DataBase.ReadRecord(_currentQuery & " AND (" & Me.SelectedSiteorPool & ")", datagrid, MDBName, False, False)
                                Else
                                    DataBase.ReadRecord(_currentQuery, datagrid, MDBName, False, False)
                                End If
                                resultQuery = _currentQuery
                            Else
                                advancefiletrQuery = ""
                                If GetFilterConditionforQuickFilterORAdvancedfilter(reportType, "0", _currentQuery, advancefiletrQuery) Then
                                    resultQuery = advancefiletrQuery
                                    DataBase.ReadRecord(resultQuery, datagrid, MDBName, False, False)


                                End If
                            End If

                        ' Basic Authentication, report ID "9". With group level off, the base
                        ' query passed to the helper already carries the server clause, so the
                        ' helper starts from a query limited to this server.
                        Case "Basic Authentication"
                            ' Report ID for Basic Authentication.
                            reportType = "9"
                            strwhere = "*"


                            If _isGroupLevel Then
                                _currentQuery = "Select " & strwhere & " from " & tableName

                            Else
                                _currentQuery = "Select " & strwhere & " from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                            End If


                            If (DataBase.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DataBase.Quotes(reportType) & " AND [Report Type] = " & DataBase.Quotes("0"), "IISGlobalDatabase.mdb") = 0) Then
                                If Not Me.SelectedSiteorPool = String.Empty Then
                                    DataBase.ReadRecord(_currentQuery & " AND (" & Me.SelectedSiteorPool & ")", datagrid, MDBName, False, False)
                                Else
                                    DataBase.ReadRecord(_currentQuery, datagrid, MDBName, False, False)
                                End If
                                resultQuery = _currentQuery
                            Else
                                advancefiletrQuery = ""
                                If GetFilterConditionforQuickFilterORAdvancedfilter(reportType, "0", _currentQuery, advancefiletrQuery) Then
                                    resultQuery = advancefiletrQuery
                                    DataBase.ReadRecord(resultQuery, datagrid, MDBName, False, False)


                                End If
                            End If

                        ' Windows Authentication, report ID "10". Report IDs are strings compared
                        ' for equality in the lookup, so "10" and "1" are separate keys even
                        ' though one begins with the other.
                        Case "Windows Authentication"
                            ' Report ID for Windows Authentication.
                            reportType = "10"
                            strwhere = "*"


                            If _isGroupLevel Then
                                _currentQuery = "Select " & strwhere & " from " & tableName

                            Else
                                _currentQuery = "Select " & strwhere & " from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                            End If


                            If (DataBase.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DataBase.Quotes(reportType) & " AND [Report Type] = " & DataBase.Quotes("0"), "IISGlobalDatabase.mdb") = 0) Then
                                If Not Me.SelectedSiteorPool = String.Empty Then
                                    DataBase.ReadRecord(_currentQuery & " AND (" & Me.SelectedSiteorPool & ")", datagrid, MDBName, False, False)
                                Else
                                    DataBase.ReadRecord(_currentQuery, datagrid, MDBName, False, False)
                                End If
                                resultQuery = _currentQuery
                            Else
                                advancefiletrQuery = ""
                                If GetFilterConditionforQuickFilterORAdvancedfilter(reportType, "0", _currentQuery, advancefiletrQuery) Then
                                    resultQuery = advancefiletrQuery
                                    DataBase.ReadRecord(resultQuery, datagrid, MDBName, False, False)


                                End If
                            End If

                        ' Digest Authentication, report ID "11". The caller's DataGridView is the
                        ' only grid passed to ReadRecord in this method, and every branch that
                        ' reads uses the same MDBName data file.
                        Case "Digest Authentication"
                            ' Report ID for Digest Authentication.
                            reportType = "11"
                            strwhere = "*"


                            If _isGroupLevel Then
                                _currentQuery = "Select " & strwhere & " from " & tableName

                            Else
                                _currentQuery = "Select " & strwhere & " from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                            End If


                            If (DataBase.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DataBase.Quotes(reportType) & " AND [Report Type] = " & DataBase.Quotes("0"), "IISGlobalDatabase.mdb") = 0) Then
                                If Not Me.SelectedSiteorPool = String.Empty Then
                                    DataBase.ReadRecord(_currentQuery & " AND (" & Me.SelectedSiteorPool & ")", datagrid, MDBName, False, False)
                                Else
                                    DataBase.ReadRecord(_currentQuery, datagrid, MDBName, False, False)
                                End If
                                resultQuery = _currentQuery
                            Else
                                advancefiletrQuery = ""
                                If GetFilterConditionforQuickFilterORAdvancedfilter(reportType, "0", _currentQuery, advancefiletrQuery) Then
                                    resultQuery = advancefiletrQuery
                                    DataBase.ReadRecord(resultQuery, datagrid, MDBName, False, False)


                                End If
                            End If

                        ' Client Certificate Map Authentication, report ID "12". The whole sub-tab
                        ' name must match, so this view is reached only with that full text as the
                        ' bottom tab name.
                        Case "Client Certificate Map Authentication"
                            ' Report ID for Client Certificate Map Authentication.
                            reportType = "12"
                            strwhere = "*"


                            If _isGroupLevel Then
                                _currentQuery = "Select " & strwhere & " from " & tableName

                            Else
                                _currentQuery = "Select " & strwhere & " from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                            End If

                            If (DataBase.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DataBase.Quotes(reportType) & " AND [Report Type] = " & DataBase.Quotes("0"), "IISGlobalDatabase.mdb") = 0) Then
                                If Not Me.SelectedSiteorPool = String.Empty Then
                                    DataBase.ReadRecord(_currentQuery & " AND (" & Me.SelectedSiteorPool & ")", datagrid, MDBName, False, False)
                                Else
                                    DataBase.ReadRecord(_currentQuery, datagrid, MDBName, False, False)
                                End If
                                resultQuery = _currentQuery
                            Else
                                advancefiletrQuery = ""
                                If GetFilterConditionforQuickFilterORAdvancedfilter(reportType, "0", _currentQuery, advancefiletrQuery) Then
                                    resultQuery = advancefiletrQuery
                                    DataBase.ReadRecord(resultQuery, datagrid, MDBName, False, False)


                                End If
                            End If

                        ' Forms Authentication, report ID "13", the last authentication sub-tab.
                        ' After this inner Select ends, control goes straight to the code after
                        ' the outer Select, with reportType holding "13".
                        Case "Forms Authentication"
                            ' Report ID for Forms Authentication.
                            reportType = "13"
                            strwhere = "*"


                            If _isGroupLevel Then
                                _currentQuery = "Select " & strwhere & " from " & tableName

                            Else
                                _currentQuery = "Select " & strwhere & " from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                            End If

                            If (DataBase.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DataBase.Quotes(reportType) & " AND [Report Type] = " & DataBase.Quotes("0"), "IISGlobalDatabase.mdb") = 0) Then
                                If Not Me.SelectedSiteorPool = String.Empty Then
                                    DataBase.ReadRecord(_currentQuery & " AND (" & Me.SelectedSiteorPool & ")", datagrid, MDBName, False, False)
                                Else
                                    DataBase.ReadRecord(_currentQuery, datagrid, MDBName, False, False)
                                End If
                                resultQuery = _currentQuery
                            Else
                                advancefiletrQuery = ""
                                If GetFilterConditionforQuickFilterORAdvancedfilter(reportType, "0", _currentQuery, advancefiletrQuery) Then
                                    resultQuery = advancefiletrQuery
                                    DataBase.ReadRecord(resultQuery, datagrid, MDBName, False, False)


                                End If
                            End If

                    End Select
                ' This view has no sub-tabs and does not set _bottomSelectedTabName, so the field
                ' stays empty from the reset at the top.
                Case "CGI"
                    ' CGI, report ID "14", is a single view. The existence check, the base query
                    ' and the saved-filter lookup run in sequence, with no inner Select.
                    If Not _isGroupLevel Then
                        filterQuery = "select count(*) from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                    Else
                        filterQuery = "select count(*) from " & tableName
                    End If
                    ' Same empty-table check and gathering step as the other views.
                    If DataBase.NumberOfRecords(filterQuery, MDBName) = 0 Then

                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If (processStatusUpdater IsNot Nothing) Then

                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Report ID for CGI.
                    reportType = "14"
                    strwhere = "*"


                    ' Example for CGI at group level: table T gives "Select * from T". Any
                    ' SelectedSiteorPool condition is then appended to that text after " AND (".
                    If _isGroupLevel Then
                        _currentQuery = "Select " & strwhere & " from " & tableName

                    Else
                        _currentQuery = "Select " & strwhere & " from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                    End If


                    ' With no saved CGI filter this count is zero. Storing one row for report ID
                    ' "14" and Report Type "0" switches every later CGI load, for every server, to
                    ' the helper path.
                    If (DataBase.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DataBase.Quotes(reportType) & " AND [Report Type] = " & DataBase.Quotes("0"), "IISGlobalDatabase.mdb") = 0) Then
                        If Not Me.SelectedSiteorPool = String.Empty Then
                            DataBase.ReadRecord(_currentQuery & " AND (" & Me.SelectedSiteorPool & ")", datagrid, MDBName, False, False)
                        Else
                            DataBase.ReadRecord(_currentQuery, datagrid, MDBName, False, False)
                        End If
                        resultQuery = _currentQuery

                    Else
                        advancefiletrQuery = ""
                        If GetFilterConditionforQuickFilterORAdvancedfilter(reportType, "0", _currentQuery, advancefiletrQuery) Then
                            resultQuery = advancefiletrQuery
                            DataBase.ReadRecord(resultQuery, datagrid, MDBName, False, False)


                        End If
                    End If
                    ' No sub-tabs here, so the bottom tabs are hidden.
                    bottomtabVisible = False
                ' Compression, report ID "15". Its body matches CGI apart from the report ID and
                ' the table the caller passes in tableName.
                Case "Compression"
                    If Not _isGroupLevel Then
                        filterQuery = "select count(*) from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                    Else
                        filterQuery = "select count(*) from " & tableName
                    End If
                    ' Only the count matters: zero rows for the scope start gathering, and a
                    ' single row of any content is enough to skip it.
                    If DataBase.NumberOfRecords(filterQuery, MDBName) = 0 Then

                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If (processStatusUpdater IsNot Nothing) Then

                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Report ID for Compression.
                    reportType = "15"
                    strwhere = "*"


                    If _isGroupLevel Then
                        _currentQuery = "Select " & strwhere & " from " & tableName

                    Else
                        _currentQuery = "Select " & strwhere & " from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                    End If


                    If (DataBase.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DataBase.Quotes(reportType) & " AND [Report Type] = " & DataBase.Quotes("0"), "IISGlobalDatabase.mdb") = 0) Then
                        If Not Me.SelectedSiteorPool = String.Empty Then
                            DataBase.ReadRecord(_currentQuery & " AND (" & Me.SelectedSiteorPool & ")", datagrid, MDBName, False, False)
                        Else
                            DataBase.ReadRecord(_currentQuery, datagrid, MDBName, False, False)
                        End If
                        resultQuery = _currentQuery

                    Else
                        advancefiletrQuery = ""
                        If GetFilterConditionforQuickFilterORAdvancedfilter(reportType, "0", _currentQuery, advancefiletrQuery) Then
                            resultQuery = advancefiletrQuery
                            DataBase.ReadRecord(resultQuery, datagrid, MDBName, False, False)


                        End If
                    End If
                    bottomtabVisible = False
                ' Default Documents, report ID "16". Like General, its steps run inside a SyncLock
                ' block, here on obj2, and it sets bottomtabVisible to False inside that block.
                Case "Default Documents"
                    Dim obj2 As New Object
                    SyncLock obj2
                        If Not _isGroupLevel Then
                            filterQuery = "select count(*) from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                        Else
                            filterQuery = "select count(*) from " & tableName
                        End If
                        ' Same empty-table check and gathering step, applied to the Default
                        ' Documents table.
                        If DataBase.NumberOfRecords(filterQuery, MDBName) = 0 Then

                            processStatusUpdater = New ProcessStatusUpdater(True)
                            isCanceled = False
                            processStatusUpdater.StartProcess(activeForm, "", Nothing)
                            If (processStatusUpdater IsNot Nothing) Then

                                processStatusUpdater = Nothing
                            End If
                        End If
                        ' Report ID for Default Documents.
                        reportType = "16"
                        strwhere = "*"


                        If _isGroupLevel Then
                            _currentQuery = "Select " & strwhere & " from " & tableName

                        Else
                            _currentQuery = "Select " & strwhere & " from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                        End If


                        ' A saved filter for report ID "16" makes the read go through the helper.
                        ' The site or pool condition is then not added, so resultQuery holds only
                        ' what the helper returned.
                        If (DataBase.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DataBase.Quotes(reportType) & " AND [Report Type] = " & DataBase.Quotes("0"), "IISGlobalDatabase.mdb") = 0) Then
                            If Not Me.SelectedSiteorPool = String.Empty Then
                                DataBase.ReadRecord(_currentQuery & " AND (" & Me.SelectedSiteorPool & ")", datagrid, MDBName, False, False)
                            Else
                                DataBase.ReadRecord(_currentQuery, datagrid, MDBName, False, False)
                            End If
                            resultQuery = _currentQuery
                        Else
                            advancefiletrQuery = ""
                            If GetFilterConditionforQuickFilterORAdvancedfilter(reportType, "0", _currentQuery, advancefiletrQuery) Then
                                resultQuery = advancefiletrQuery
                                DataBase.ReadRecord(resultQuery, datagrid, MDBName, False, False)


                            End If
                        End If
                        bottomtabVisible = False

                    End SyncLock


                ' Directory Browsing, report ID "17", a single view with the same sequence as CGI.
                Case "Directory Browsing"
                    If Not _isGroupLevel Then
                        filterQuery = "select count(*) from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                    Else
                        filterQuery = "select count(*) from " & tableName
                    End If
                    ' The count runs against MDBName with this view's tableName, so an empty
                    ' Directory Browsing table starts gathering even when other views' tables
                    ' already hold rows.
                    If DataBase.NumberOfRecords(filterQuery, MDBName) = 0 Then

                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If (processStatusUpdater IsNot Nothing) Then

                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Report ID for Directory Browsing.
                    reportType = "17"
                    strwhere = "*"

                    If _isGroupLevel Then
                        _currentQuery = "Select " & strwhere & " from " & tableName

                    Else
                        _currentQuery = "Select " & strwhere & " from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                    End If


                    ' Only the report ID differs from the other single views in this lookup.
                    ' Changing "17" here would also change the reportID returned and the saved
                    ' filters matched.
                    If (DataBase.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DataBase.Quotes(reportType) & " AND [Report Type] = " & DataBase.Quotes("0"), "IISGlobalDatabase.mdb") = 0) Then
                        If Not Me.SelectedSiteorPool = String.Empty Then
                            DataBase.ReadRecord(_currentQuery & " AND (" & Me.SelectedSiteorPool & ")", datagrid, MDBName, False, False)
                        Else
                            DataBase.ReadRecord(_currentQuery, datagrid, MDBName, False, False)
                        End If
                        resultQuery = _currentQuery
                    Else
                        advancefiletrQuery = ""
                        If GetFilterConditionforQuickFilterORAdvancedfilter(reportType, "0", _currentQuery, advancefiletrQuery) Then
                            resultQuery = advancefiletrQuery
                            DataBase.ReadRecord(resultQuery, datagrid, MDBName, False, False)


                        End If
                    End If
                    bottomtabVisible = False
                Case "Error Page"
                    ' Set from the argument, then overwritten by whichever inner case matches.
                    _bottomSelectedTabName = bottomSelectedTabName
                    ' Error Page has two sub-tabs, General "18" and Error Page "19". The sub-tab
                    ' "General" is a different view from the top tab General, report "1", because
                    ' the outer Select has already picked the top tab.
                    If Not _isGroupLevel Then
                        filterQuery = "select count(*) from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                    Else
                        filterQuery = "select count(*) from " & tableName
                    End If
                    ' The Error Page sub-tabs share this one check; data is gathered before either
                    ' sub-tab is read.
                    If DataBase.NumberOfRecords(filterQuery, MDBName) = 0 Then

                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If (processStatusUpdater IsNot Nothing) Then

                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' This inner Select reads the argument bottomSelectedTabName, not the field.
                    ' Each case below then writes the field again with the name it matched.
                    Select Case bottomSelectedTabName
                        ' Reached only under the Error Page top tab, so report ID "18" never
                        ' applies to the top-level General view.
                        Case "General"
                            ' Report ID for the Error Page General sub-tab.
                            reportType = "18"
                            ' The written name equals the argument already stored, so for a
                            ' matched sub-tab the field ends the same either way. An unmatched
                            ' name leaves the raw argument in the field.
                            _bottomSelectedTabName = "General"
                            strwhere = "*"

                            If _isGroupLevel Then
                                _currentQuery = "Select " & strwhere & " from " & tableName

                            Else
                                _currentQuery = "Select " & strwhere & " from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                            End If


                            ' Example: a saved filter stored under report ID "18" is used for this
                            ' sub-tab only, not for the top-level General view, whose key is "1".
                            If (DataBase.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DataBase.Quotes(reportType) & " AND [Report Type] = " & DataBase.Quotes("0"), "IISGlobalDatabase.mdb") = 0) Then
                                If Not Me.SelectedSiteorPool = String.Empty Then
                                    DataBase.ReadRecord(_currentQuery & " AND (" & Me.SelectedSiteorPool & ")", datagrid, MDBName, False, False)
                                Else
                                    DataBase.ReadRecord(_currentQuery, datagrid, MDBName, False, False)
                                End If
                                resultQuery = _currentQuery

                            Else
                                advancefiletrQuery = ""
                                If GetFilterConditionforQuickFilterORAdvancedfilter(reportType, "0", _currentQuery, advancefiletrQuery) Then
                                    resultQuery = advancefiletrQuery
                                    DataBase.ReadRecord(resultQuery, datagrid, MDBName, False, False)


                                End If
                            End If

                        ' Error Page sub-tab, report ID "19". The base query and scope are the
                        ' same as for the General sub-tab above.
                        Case "Error Page"
                            ' Report ID for the Error Page sub-tab, which has the same name as its
                            ' top tab.
                            reportType = "19"
                            ' Same rewrite of the field as for the General sub-tab. The value
                            ' already stored from the argument is "Error Page" as well.
                            _bottomSelectedTabName = "Error Page"
                            strwhere = "*"


                            If _isGroupLevel Then
                                _currentQuery = "Select " & strwhere & " from " & tableName

                            Else
                                _currentQuery = "Select " & strwhere & " from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                            End If


                            If (DataBase.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DataBase.Quotes(reportType) & " AND [Report Type] = " & DataBase.Quotes("0"), "IISGlobalDatabase.mdb") = 0) Then
                                If Not Me.SelectedSiteorPool = String.Empty Then
                                    DataBase.ReadRecord(_currentQuery & " AND (" & Me.SelectedSiteorPool & ")", datagrid, MDBName, False, False)
                                Else
                                    DataBase.ReadRecord(_currentQuery, datagrid, MDBName, False, False)
                                End If
                                resultQuery = _currentQuery
                            Else
                                advancefiletrQuery = ""
                                If GetFilterConditionforQuickFilterORAdvancedfilter(reportType, "0", _currentQuery, advancefiletrQuery) Then
                                    resultQuery = advancefiletrQuery
                                    DataBase.ReadRecord(resultQuery, datagrid, MDBName, False, False)


                                End If
                            End If
                    End Select
                ' A single view with no sub-tabs; the field stays empty from the reset.
                Case "Failed Request Tracing"
                    ' Failed Request Tracing, report ID "20", a single view. The field
                    ' _bottomSelectedTabName stays empty, and bottomtabVisible is set to False at
                    ' the end of the case.
                    If Not _isGroupLevel Then
                        filterQuery = "select count(*) from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                    Else
                        filterQuery = "select count(*) from " & tableName
                    End If
                    If DataBase.NumberOfRecords(filterQuery, MDBName) = 0 Then

                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If (processStatusUpdater IsNot Nothing) Then

                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Report ID for Failed Request Tracing.
                    reportType = "20"
                    strwhere = "*"


                    If _isGroupLevel Then
                        _currentQuery = "Select " & strwhere & " from " & tableName

                    Else
                        _currentQuery = "Select " & strwhere & " from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                    End If


                    ' A count above zero here for report ID "20" means the site or pool condition
                    ' is ignored for this view on every server.
                    If (DataBase.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DataBase.Quotes(reportType) & " AND [Report Type] = " & DataBase.Quotes("0"), "IISGlobalDatabase.mdb") = 0) Then
                        If Not Me.SelectedSiteorPool = String.Empty Then
                            DataBase.ReadRecord(_currentQuery & " AND (" & Me.SelectedSiteorPool & ")", datagrid, MDBName, False, False)
                        Else
                            DataBase.ReadRecord(_currentQuery, datagrid, MDBName, False, False)
                        End If
                        resultQuery = _currentQuery
                    Else
                        advancefiletrQuery = ""
                        If GetFilterConditionforQuickFilterORAdvancedfilter(reportType, "0", _currentQuery, advancefiletrQuery) Then
                            resultQuery = advancefiletrQuery
                            DataBase.ReadRecord(resultQuery, datagrid, MDBName, False, False)


                        End If
                    End If
                    ' Set only after the read path completes. An exception earlier in this case
                    ' leaves the caller's bottomtabVisible unchanged.
                    bottomtabVisible = False
                Case "Handler Mappings"
                    ' The field is first set from the argument, so an unmatched Handler Mappings
                    ' sub-tab name is still recorded in _bottomSelectedTabName.
                    _bottomSelectedTabName = bottomSelectedTabName
                    If Not _isGroupLevel Then
                        filterQuery = "select count(*) from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                    Else
                        filterQuery = "select count(*) from " & tableName
                    End If
                    ' The Handler Mappings sub-tabs share this one gathering check.
                    If DataBase.NumberOfRecords(filterQuery, MDBName) = 0 Then

                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If (processStatusUpdater IsNot Nothing) Then

                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Reads the argument, not the field, as in the Error Page case.
                    Select Case bottomSelectedTabName
                        ' Permission, report ID "21", the first Handler Mappings sub-tab. It
                        ' shares tableName, and therefore the existence check above, with the
                        ' Handler Mappings sub-tab.
                        Case "Permission"
                            ' Report ID for the Handler Mappings Permission sub-tab.
                            reportType = "21"
                            ' Rewrites the field with the matched name, which is the same text the
                            ' argument already put there.
                            _bottomSelectedTabName = "Permission"
                            strwhere = "*"


                            If _isGroupLevel Then
                                _currentQuery = "Select " & strwhere & " from " & tableName

                            Else
                                _currentQuery = "Select " & strwhere & " from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                            End If


                            If (DataBase.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DataBase.Quotes(reportType) & " AND [Report Type] = " & DataBase.Quotes("0"), "IISGlobalDatabase.mdb") = 0) Then
                                If Not Me.SelectedSiteorPool = String.Empty Then
                                    DataBase.ReadRecord(_currentQuery & " AND (" & Me.SelectedSiteorPool & ")", datagrid, MDBName, False, False)
                                Else
                                    DataBase.ReadRecord(_currentQuery, datagrid, MDBName, False, False)
                                End If
                                resultQuery = _currentQuery

                            Else
                                advancefiletrQuery = ""
                                If GetFilterConditionforQuickFilterORAdvancedfilter(reportType, "0", _currentQuery, advancefiletrQuery) Then
                                    resultQuery = advancefiletrQuery
                                    DataBase.ReadRecord(resultQuery, datagrid, MDBName, False, False)


                                End If
                            End If

                        ' Handler Mappings sub-tab, report ID "22". It has the same name as its
                        ' top tab, and only the inner Select tells it apart from Permission.
                        Case "Handler Mappings"
                            ' Report ID for the Handler Mappings sub-tab, which has the same name
                            ' as its top tab.
                            reportType = "22"
                            _bottomSelectedTabName = "Handler Mappings"
                            strwhere = "*"


                            If _isGroupLevel Then
                                _currentQuery = "Select " & strwhere & " from " & tableName

                            Else
                                _currentQuery = "Select " & strwhere & " from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                            End If


                            If (DataBase.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DataBase.Quotes(reportType) & " AND [Report Type] = " & DataBase.Quotes("0"), "IISGlobalDatabase.mdb") = 0) Then
                                If Not Me.SelectedSiteorPool = String.Empty Then
                                    DataBase.ReadRecord(_currentQuery & " AND (" & Me.SelectedSiteorPool & ")", datagrid, MDBName, False, False)
                                Else
                                    DataBase.ReadRecord(_currentQuery, datagrid, MDBName, False, False)
                                End If
                                resultQuery = _currentQuery
                            Else
                                advancefiletrQuery = ""
                                If GetFilterConditionforQuickFilterORAdvancedfilter(reportType, "0", _currentQuery, advancefiletrQuery) Then
                                    resultQuery = advancefiletrQuery
                                    DataBase.ReadRecord(resultQuery, datagrid, MDBName, False, False)


                                End If
                            End If

                    End Select
                Case "HTTP Response Headers"
                    ' Stored from the argument before the count, so even a failure in the count
                    ' query leaves the requested sub-tab name in the field.
                    _bottomSelectedTabName = bottomSelectedTabName
                    If Not _isGroupLevel Then
                        filterQuery = "select count(*) from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                    Else
                        filterQuery = "select count(*) from " & tableName
                    End If
                    ' The header sub-tabs share this one gathering check.
                    If DataBase.NumberOfRecords(filterQuery, MDBName) = 0 Then

                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If (processStatusUpdater IsNot Nothing) Then

                            processStatusUpdater = Nothing
                        End If
                    End If

                    ' Reads the argument, not the field.
                    Select Case bottomSelectedTabName
                        ' Common Headers, report ID "23". The base query is the same as for the
                        ' HTTP Response Headers sub-tab, and only the saved-filter key differs.
                        Case "Common Headers"
                            ' Report ID for Common Headers.
                            reportType = "23"
                            _bottomSelectedTabName = "Common Headers"
                            strwhere = "*"


                            If _isGroupLevel Then
                                _currentQuery = "Select " & strwhere & " from " & tableName

                            Else
                                _currentQuery = "Select " & strwhere & " from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                            End If


                            If (DataBase.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DataBase.Quotes(reportType) & " AND [Report Type] = " & DataBase.Quotes("0"), "IISGlobalDatabase.mdb") = 0) Then
                                If Not Me.SelectedSiteorPool = String.Empty Then
                                    DataBase.ReadRecord(_currentQuery & " AND (" & Me.SelectedSiteorPool & ")", datagrid, MDBName, False, False)
                                Else
                                    DataBase.ReadRecord(_currentQuery, datagrid, MDBName, False, False)
                                End If
                                resultQuery = _currentQuery

                            Else
                                advancefiletrQuery = ""
                                If GetFilterConditionforQuickFilterORAdvancedfilter(reportType, "0", _currentQuery, advancefiletrQuery) Then
                                    resultQuery = advancefiletrQuery
                                    DataBase.ReadRecord(resultQuery, datagrid, MDBName, False, False)


                                End If
                            End If

                        ' HTTP Response Headers sub-tab, report ID "24". Its name equals the top
                        ' tab name, so a caller passing the same text for both reaches this view.
                        Case "HTTP Response Headers"
                            ' Report ID for the HTTP Response Headers sub-tab, which has the same
                            ' name as its top tab.
                            reportType = "24"
                            _bottomSelectedTabName = "HTTP Response Headers"
                            strwhere = "*"


                            If _isGroupLevel Then
                                _currentQuery = "Select " & strwhere & " from " & tableName

                            Else
                                _currentQuery = "Select " & strwhere & " from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                            End If


                            If (DataBase.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DataBase.Quotes(reportType) & " AND [Report Type] = " & DataBase.Quotes("0"), "IISGlobalDatabase.mdb") = 0) Then
                                If Not Me.SelectedSiteorPool = String.Empty Then
                                    DataBase.ReadRecord(_currentQuery & " AND (" & Me.SelectedSiteorPool & ")", datagrid, MDBName, False, False)
                                Else
                                    DataBase.ReadRecord(_currentQuery, datagrid, MDBName, False, False)
                                End If
                                resultQuery = _currentQuery
                            Else
                                advancefiletrQuery = ""
                                If GetFilterConditionforQuickFilterORAdvancedfilter(reportType, "0", _currentQuery, advancefiletrQuery) Then
                                    resultQuery = advancefiletrQuery
                                    DataBase.ReadRecord(resultQuery, datagrid, MDBName, False, False)


                                End If
                            End If
                    End Select

                ' ISAPI Filters, report ID "25", a single view. _bottomSelectedTabName stays empty
                ' from the reset at the start of the method.
                Case "ISAPI Filters"
                    If Not _isGroupLevel Then
                        filterQuery = "select count(*) from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                    Else
                        filterQuery = "select count(*) from " & tableName
                    End If
                    ' Same empty-table check as the other single views.
                    If DataBase.NumberOfRecords(filterQuery, MDBName) = 0 Then

                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If (processStatusUpdater IsNot Nothing) Then

                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Report ID for ISAPI Filters.
                    reportType = "25"
                    strwhere = "*"


                    If _isGroupLevel Then
                        _currentQuery = "Select " & strwhere & " from " & tableName

                    Else
                        _currentQuery = "Select " & strwhere & " from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                    End If


                    ' As in every view, a filter saved once under report ID "25" changes the load
                    ' for every server and for group level alike.
                    If (DataBase.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DataBase.Quotes(reportType) & " AND [Report Type] = " & DataBase.Quotes("0"), "IISGlobalDatabase.mdb") = 0) Then
                        If Not Me.SelectedSiteorPool = String.Empty Then
                            DataBase.ReadRecord(_currentQuery & " AND (" & Me.SelectedSiteorPool & ")", datagrid, MDBName, False, False)
                        Else
                            DataBase.ReadRecord(_currentQuery, datagrid, MDBName, False, False)
                        End If
                        resultQuery = _currentQuery
                    Else
                        advancefiletrQuery = ""
                        If GetFilterConditionforQuickFilterORAdvancedfilter(reportType, "0", _currentQuery, advancefiletrQuery) Then
                            resultQuery = advancefiletrQuery
                            DataBase.ReadRecord(resultQuery, datagrid, MDBName, False, False)


                        End If
                    End If
                    bottomtabVisible = False
                ' MIME Types, report ID "26", a single view with the same sequence as CGI.
                Case "MIME Types"
                    If Not _isGroupLevel Then
                        filterQuery = "select count(*) from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                    Else
                        filterQuery = "select count(*) from " & tableName
                    End If
                    ' Same empty-table check as the other single views.
                    If DataBase.NumberOfRecords(filterQuery, MDBName) = 0 Then

                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If (processStatusUpdater IsNot Nothing) Then

                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Report ID for MIME Types.
                    reportType = "26"
                    strwhere = "*"


                    If _isGroupLevel Then
                        _currentQuery = "Select " & strwhere & " from " & tableName

                    Else
                        _currentQuery = "Select " & strwhere & " from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                    End If

                    ' Example: with no saved filter and an empty SelectedSiteorPool, the grid is
                    ' filled from the base query alone, and resultQuery returns that same text.
                    If (DataBase.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DataBase.Quotes(reportType) & " AND [Report Type] = " & DataBase.Quotes("0"), "IISGlobalDatabase.mdb") = 0) Then
                        If Not Me.SelectedSiteorPool = String.Empty Then
                            DataBase.ReadRecord(_currentQuery & " AND (" & Me.SelectedSiteorPool & ")", datagrid, MDBName, False, False)
                        Else
                            DataBase.ReadRecord(_currentQuery, datagrid, MDBName, False, False)
                        End If
                        resultQuery = _currentQuery
                    Else
                        advancefiletrQuery = ""
                        If GetFilterConditionforQuickFilterORAdvancedfilter(reportType, "0", _currentQuery, advancefiletrQuery) Then
                            resultQuery = advancefiletrQuery
                            DataBase.ReadRecord(resultQuery, datagrid, MDBName, False, False)


                        End If
                    End If
                    bottomtabVisible = False
                ' Modules, report ID "27", a single view with the same sequence as CGI.
                Case "Modules"
                    If Not _isGroupLevel Then
                        filterQuery = "select count(*) from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                    Else
                        filterQuery = "select count(*) from " & tableName
                    End If
                    ' Same empty-table check as the other single views.
                    If DataBase.NumberOfRecords(filterQuery, MDBName) = 0 Then

                        ' Each gathering run replaces the shared processStatusUpdater field with a
                        ' new updater created with True.
                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If (processStatusUpdater IsNot Nothing) Then

                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Report ID for Modules.
                    reportType = "27"
                    strwhere = "*"


                    If _isGroupLevel Then
                        _currentQuery = "Select " & strwhere & " from " & tableName

                    Else
                        _currentQuery = "Select " & strwhere & " from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                    End If


                    ' Same lookup shape as the other views, keyed by report ID "27" with Report
                    ' Type "0" in IISGlobalDatabase.mdb.
                    If (DataBase.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DataBase.Quotes(reportType) & " AND [Report Type] = " & DataBase.Quotes("0"), "IISGlobalDatabase.mdb") = 0) Then
                        If Not Me.SelectedSiteorPool = String.Empty Then
                            DataBase.ReadRecord(_currentQuery & " AND (" & Me.SelectedSiteorPool & ")", datagrid, MDBName, False, False)
                        Else
                            DataBase.ReadRecord(_currentQuery, datagrid, MDBName, False, False)
                        End If
                        resultQuery = _currentQuery
                    Else
                        advancefiletrQuery = ""
                        If GetFilterConditionforQuickFilterORAdvancedfilter(reportType, "0", _currentQuery, advancefiletrQuery) Then
                            resultQuery = advancefiletrQuery
                            DataBase.ReadRecord(resultQuery, datagrid, MDBName, False, False)


                        End If
                    End If
                    bottomtabVisible = False
                Case "Output Caching"
                    ' Output Caching has two sub-tabs, Caching General "28" and Caching Profile
                    ' "29". The field records the requested name before the count runs.
                    _bottomSelectedTabName = bottomSelectedTabName
                    If Not _isGroupLevel Then
                        filterQuery = "select count(*) from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                    Else
                        filterQuery = "select count(*) from " & tableName
                    End If
                    ' The caching sub-tabs share this one gathering check.
                    If DataBase.NumberOfRecords(filterQuery, MDBName) = 0 Then

                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If (processStatusUpdater IsNot Nothing) Then

                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Reads the argument, not the field. An unmatched name runs no query.
                    Select Case bottomSelectedTabName
                        ' Caching General, report ID "28". Like the other sub-tab views, it leaves
                        ' bottomtabVisible as the caller passed it.
                        Case "Caching General"
                            ' Report ID for Caching General.
                            reportType = "28"
                            _bottomSelectedTabName = "Caching General"
                            strwhere = "*"


                            If _isGroupLevel Then
                                _currentQuery = "Select " & strwhere & " from " & tableName

                            Else
                                _currentQuery = "Select " & strwhere & " from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                            End If


                            If (DataBase.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DataBase.Quotes(reportType) & " AND [Report Type] = " & DataBase.Quotes("0"), "IISGlobalDatabase.mdb") = 0) Then
                                If Not Me.SelectedSiteorPool = String.Empty Then
                                    DataBase.ReadRecord(_currentQuery & " AND (" & Me.SelectedSiteorPool & ")", datagrid, MDBName, False, False)
                                Else
                                    DataBase.ReadRecord(_currentQuery, datagrid, MDBName, False, False)
                                End If
                                resultQuery = _currentQuery
                            Else
                                advancefiletrQuery = ""
                                If GetFilterConditionforQuickFilterORAdvancedfilter(reportType, "0", _currentQuery, advancefiletrQuery) Then
                                    resultQuery = advancefiletrQuery
                                    DataBase.ReadRecord(resultQuery, datagrid, MDBName, False, False)


                                End If
                            End If

                        ' Caching Profile, report ID "29", the highest report ID in this method.
                        Case "Caching Profile"
                            ' Report ID for Caching Profile.
                            reportType = "29"
                            _bottomSelectedTabName = "Caching Profile"
                            strwhere = "*"


                            If _isGroupLevel Then
                                _currentQuery = "Select " & strwhere & " from " & tableName

                            Else
                                _currentQuery = "Select " & strwhere & " from " & tableName & " where [Server name] = " & DataBase.Quotes(_serverName)
                            End If


                            ' The last saved-filter lookup in the method. With no match it reads
                            ' directly, otherwise it reads the helper's query.
                            If (DataBase.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DataBase.Quotes(reportType) & " AND [Report Type] = " & DataBase.Quotes("0"), "IISGlobalDatabase.mdb") = 0) Then
                                If Not Me.SelectedSiteorPool = String.Empty Then
                                    DataBase.ReadRecord(_currentQuery & " AND (" & Me.SelectedSiteorPool & ")", datagrid, MDBName, False, False)
                                Else
                                    DataBase.ReadRecord(_currentQuery, datagrid, MDBName, False, False)
                                End If
                                resultQuery = _currentQuery
                            Else
                                advancefiletrQuery = ""
                                If GetFilterConditionforQuickFilterORAdvancedfilter(reportType, "0", _currentQuery, advancefiletrQuery) Then
                                    resultQuery = advancefiletrQuery
                                    DataBase.ReadRecord(resultQuery, datagrid, MDBName, False, False)


                                End If
                            End If
                    End Select
            End Select
            ' Read from the DataBase instance after the reads and before Finally releases it.
            _currentDBName = DataBase._currentMDB
            ' result starts as the full base query of the view just read. If no view matched, it
            ' is the query left in _currentQuery by an earlier call on this object.
            result = _currentQuery
            ' Group level is read from the field once more, so the returned clause follows the
            ' same scope as the queries built above.
            If Not _isGroupLevel Then
                ' Keeps the text from the first "where" to the end. For example, "Select * from T
                ' where [Server name] = X" gives "where [Server name] = X". If _currentQuery holds
                ' no lowercase "where", InStr returns 0 and Mid raises an exception. That
                ' exception is caught below, and the assignments after this line are then skipped.
                result = Mid(result, InStr(result, "where"))
            Else
                ' Group level carries no server condition, so the clause handed back is empty.
                result = ""
            End If

            ' The outputs from here on are written only after a run with no exceptions.
            currentQuery = _currentQuery
            ' The method does not assign _currentMDB itself. currentDBName gets whatever the
            ' DataBase instance holds there after this call's queries.
            currentDBName = _currentDBName
            ' serverName is passed ByVal, so this assignment is not seen by the caller. The server
            ' name reaches the caller through refreshServerName.
            serverName = _serverName
            ' tableName is not changed anywhere in this method, so this returns the caller's table
            ' name.
            tableNameforSelectedField = tableName
            ' Empty when no case matched the tab names.
            reportID = reportType
            ' Returns the server name this call used, which equals the serverName argument because
            ' _serverName was set from it at the start.
            refreshServerName = _serverName
            ' Holds the server condition, such as "where [Server name] = X", or an empty string at
            ' group level.
            advancedFilterWhereClause = result
        Catch ex As Exception
            ' Errors are logged with the method name and the top tab name, and are not rethrown.
            ' The caller can only see a failed load through the ByRef values, most of which then
            ' keep the values they had on entry.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodBase.GetCurrentMethod().Name & "-" & _topSelectedTabName, ex.Message)
        Finally
            ' Cleared on every exit, so no updater created by this call is still referenced
            ' afterwards.
            processStatusUpdater = Nothing

            ' The DataBase instance is created fresh for each call and released here.
            DataBase = Nothing
        End Try
    End Sub

#End Region

End Class

' Loads one group of stored ASP.NET application configuration rows for the current server and
' website into a DataGridView. The group is picked by the top tab name, and for Compilation and
' Providers also by a bottom tab name. Each branch works the same way. It counts the rows already
' stored for the server and site index, and starts a ProcessStatusUpdater if that count is zero.
' It then reads either the whole table or a query built from a saved quick/advanced filter for
' that branch's report ID. The query, database name, report ID and where clause end up in shared
' fields and ByRef parameters, so later refresh or filter calls can rebuild the same view. Any
' exception is logged and not rethrown.
Imports System.Data.OleDb

Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.Logging.ErrorLog

Imports Pelvera.ARKIIS.Common
Imports Pelvera.ARKIIS.Reporting

Imports Microsoft.Web.Administration

Partial Public Class Common
    Implements ISchedule
    Implements ICustomReports
    Implements IDisposable

    ''' <summary>
    ''' Chooses the data source from topselectedTabName and bottomSelectedTabName, fills datagrid,
    ''' and hands back through its ByRef parameters the state the caller needs to redo or filter
    ''' this view. The server name comes from serverName, but the site index comes from the shared
    ''' _SelectedWebsiteID field, so that field must be set before this is called. bottomtabVisible
    ''' is only ever set to False, and only by tabs that have no sub-tabs; Compilation and Providers
    ''' leave the caller's value as it was.
    ''' </summary>
    Public Sub DisplayDotNetApplicationSettings(ByVal activeForm As Object, ByVal serverName As String, ByVal topselectedTabName As String, ByVal bottomSelectedTabName As String, ByVal MDBName As String, ByVal tableName As String, ByVal datagrid As DataGridView, ByRef currentQuery As String, ByRef resultQuery As String, ByRef tableNameforSelectedField As String, ByRef currentDBName As String, ByRef reportID As String, ByRef refreshServerName As String, ByRef advancedFilterWhereClause As String, Optional ByRef bottomtabVisible As Boolean = False)
        ' One DataBase instance serves the whole call: the row-count checks, the saved-filter
        ' lookup against IISGlobalDatabase.mdb, and the grid reads. Its _currentMDB is read near
        ' the end to report which database was in use.
        Dim tmpMDB As New Pelvera.ARKIIS.Common.DataBase
        ' "*" makes every query below select all columns of the chosen table.
        Dim tmpColumn As String = String.Empty
        Dim result As String
        ' Site index filter value, taken from the shared _SelectedWebsiteID and written back to it
        ' unchanged at the end.
        Dim serverNameTmpWebsiteID As String = String.Empty
        Dim whereClause As String = String.Empty
        ' Despite its name, this receives the complete filtered query from
        ' GetFilterConditionforQuickFilterORAdvancedfilter, which is then run as is and returned
        ' as resultQuery.
        Dim advancedFilterTmpWhereClause As String
        ' Stays empty if the top tab name matches no case, so reportID then comes back as an empty
        ' string.
        Dim tmpReportID As String = String.Empty

        Try
            ' Cleared on every call so tabs without sub-tabs don't keep a sub-tab name left over
            ' from an earlier call. Only the Compilation and Providers branches set it again.
            _bottomSelectedTabName = ""
            _topSelectedTabName = topselectedTabName
            ' Copied into a local so every query in this call uses the same site index, even if
            ' the shared field changes while a ProcessStatusUpdater is running.
            serverNameTmpWebsiteID = _SelectedWebsiteID
            _serverName = serverName
            _MDBName = MDBName
            tmpColumn = "*"

            ' Tells the DataBase object which data path to use. If both flags are set, PowerExport
            ' wins because it is tested first. With neither set, both flags are cleared
            ' explicitly.
            If ISPowerExport = True Then
                tmpMDB.ISPowerExport = True
                tmpMDB.PowerExportPath = _applicationPathforPowerExport
            ElseIf IsComparisonReports = True Then
                tmpMDB.IsComparisonReports = True
                tmpMDB.ComparisonReportsPath = _applicationPathforComparisonReports
            Else
                tmpMDB.ISPowerExport = False
                tmpMDB.IsComparisonReports = False
            End If

            ' The match is an exact string comparison, so the caller must pass tab captions
            ' spelled exactly as in these case labels, including the trailing space in "Connection
            ' Strings ". If nothing matches, no query is built and _currentQuery keeps whatever
            ' value it held from an earlier call.
            Select Case _topSelectedTabName
                Case "Compilation"
                    'MAINTAIN THE PARENT TAB INDEX TO TRACK WHICH TAB INSIDE IIS IS SELECTED ASON CONFIGURATION FIRES
                    _bottomSelectedTabName = bottomSelectedTabName

                    ' The count check always uses the General table, whichever Compilation sub-tab
                    ' is selected. The status updater therefore starts only when no General rows
                    ' exist for this server and site, even if Batch or Behavior is showing.
                    If tmpMDB.NumberOfRecords("select distinct count(*) from tblApplicationCompilationGeneral where [Server name] = " & tmpMDB.Quotes(_serverName) & " AND [Site Index] = " & tmpMDB.Quotes(serverNameTmpWebsiteID), _applicationDotNetMDBName) = 0 Then
                        ' The same start sequence appears in every branch. isCanceled is reset
                        ' before StartProcess so a cancel from an earlier run doesn't end this one
                        ' early, and the reference is dropped once StartProcess returns.
                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If processStatusUpdater IsNot Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If

                    ' Each Compilation sub-tab has its own report ID and its own source table:
                    ' General is 173, Batch is 174 and Behavior is 175. Any other sub-tab name
                    ' loads nothing into the grid.
                    If _bottomSelectedTabName = "General" Then
                        tmpReportID = "173"
                        ' Built from the tableName passed in, not from the fixed table read below.
                        ' This is the text returned as currentQuery and resultQuery, and it is the
                        ' base that saved filters are applied to.
                        _currentQuery = "Select distinct " & tmpColumn & " from " & (tableName) & " where [Server name] = " & tmpMDB.Quotes(_serverName) & " AND [Site Index] = " & tmpMDB.Quotes(serverNameTmpWebsiteID)
                        ' Looks for a saved filter for this report ID with report type "0" in
                        ' IISGlobalDatabase.mdb. A count of zero means no filter is saved, so the
                        ' table is shown with only the server and site conditions.
                        If tmpMDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & tmpMDB.Quotes(tmpReportID) & " AND [Report Type] = " & tmpMDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            ' The two False arguments are passed unchanged to ReadRecord in every
                            ' branch. The grid is filled from the application's .NET database
                            ' (_applicationDotNetMDBName), not from the global database used for
                            ' the filter lookup.
                            tmpMDB.ReadRecord("Select distinct " & tmpColumn & " from tblApplicationCompilationGeneral where [Server name] = " & tmpMDB.Quotes(_serverName) & " AND [Site Index] = " & tmpMDB.Quotes(serverNameTmpWebsiteID), datagrid, _applicationDotNetMDBName, False, False)
                            resultQuery = _currentQuery
                        Else
                            advancedFilterTmpWhereClause = ""
                            ' With a saved filter, the base query goes in and the filtered query
                            ' comes out through advancedFilterTmpWhereClause. If the call returns
                            ' False, the grid is not reloaded and resultQuery keeps the value the
                            ' caller passed in.
                            If GetFilterConditionforQuickFilterORAdvancedfilter(tmpReportID, "0", _currentQuery, advancedFilterTmpWhereClause) Then
                                resultQuery = advancedFilterTmpWhereClause
                                tmpMDB.ReadRecord(resultQuery, datagrid, _applicationDotNetMDBName, False, False)
                            End If
                        End If
                    ElseIf _bottomSelectedTabName = "Batch" Then
                        tmpReportID = "174"
                        _currentQuery = "Select distinct " & tmpColumn & " from " & (tableName) & " where [Server name] = " & tmpMDB.Quotes(_serverName) & " AND [Site Index] = " & tmpMDB.Quotes(serverNameTmpWebsiteID)
                        If tmpMDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & tmpMDB.Quotes(tmpReportID) & " AND [Report Type] = " & tmpMDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            tmpMDB.ReadRecord("Select distinct " & tmpColumn & " from tblApplicationCompilationBatch where [Server name] = " & tmpMDB.Quotes(_serverName) & " AND [Site Index] = " & tmpMDB.Quotes(serverNameTmpWebsiteID), datagrid, _applicationDotNetMDBName, False, False)
                            resultQuery = _currentQuery
                        Else
                            advancedFilterTmpWhereClause = ""
                            If GetFilterConditionforQuickFilterORAdvancedfilter(tmpReportID, "0", _currentQuery, advancedFilterTmpWhereClause) Then
                                resultQuery = advancedFilterTmpWhereClause
                                tmpMDB.ReadRecord(resultQuery, datagrid, _applicationDotNetMDBName, False, False)
                            End If
                        End If
                    ElseIf _bottomSelectedTabName = "Behavior" Then
                        tmpReportID = "175"
                        _currentQuery = "Select distinct " & tmpColumn & " from " & (tableName) & " where [Server name] = " & tmpMDB.Quotes(_serverName) & " AND [Site Index] = " & tmpMDB.Quotes(serverNameTmpWebsiteID)
                        If tmpMDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & tmpMDB.Quotes(tmpReportID) & " AND [Report Type] = " & tmpMDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            tmpMDB.ReadRecord("Select distinct " & tmpColumn & " from tblApplicationCompilationBehaviour where [Server name] = " & tmpMDB.Quotes(_serverName) & " AND [Site Index] = " & tmpMDB.Quotes(serverNameTmpWebsiteID), datagrid, _applicationDotNetMDBName, False, False)
                            resultQuery = _currentQuery
                        Else
                            advancedFilterTmpWhereClause = ""
                            If GetFilterConditionforQuickFilterORAdvancedfilter(tmpReportID, "0", _currentQuery, advancedFilterTmpWhereClause) Then
                                resultQuery = advancedFilterTmpWhereClause
                                tmpMDB.ReadRecord(resultQuery, datagrid, _applicationDotNetMDBName, False, False)
                            End If
                        End If
                    End If
                ' Globalization and the seven tabs after it, up to Session State, follow one
                ' pattern. They hide the bottom tabs, check their single table for rows, then read
                ' it with or without the saved filter for their own report ID.
                Case "Globalization"
                    bottomtabVisible = False

                    If tmpMDB.NumberOfRecords("select distinct count(*) from tblApplicationGlobalization where [Server name] = " & tmpMDB.Quotes(_serverName) & " AND [Site Index] = " & tmpMDB.Quotes(serverNameTmpWebsiteID), _applicationDotNetMDBName) = 0 Then
                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If processStatusUpdater IsNot Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If

                    ' Each single-table tab has one fixed ID: Globalization 176, Profile 177,
                    ' Trust Levels 178, Application Settings 179, Connection Strings 180, Machine
                    ' Key 181, Pages and Controls 182, Session State 186. The caller gets it back
                    ' through reportID.
                    tmpReportID = "176"
                    _currentQuery = "Select distinct " & tmpColumn & " from " & (tableName) & " where [Server name] = " & tmpMDB.Quotes(_serverName) & " AND [Site Index] = " & tmpMDB.Quotes(serverNameTmpWebsiteID)
                    If tmpMDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & tmpMDB.Quotes(tmpReportID) & " AND [Report Type] = " & tmpMDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                        tmpMDB.ReadRecord("Select distinct " & tmpColumn & " from tblApplicationGlobalization where [Server name] = " & tmpMDB.Quotes(_serverName) & " AND [Site Index] = " & tmpMDB.Quotes(serverNameTmpWebsiteID), datagrid, _applicationDotNetMDBName, False, False)
                        resultQuery = _currentQuery
                    Else
                        advancedFilterTmpWhereClause = ""
                        If GetFilterConditionforQuickFilterORAdvancedfilter(tmpReportID, "0", _currentQuery, advancedFilterTmpWhereClause) Then
                            resultQuery = advancedFilterTmpWhereClause
                            tmpMDB.ReadRecord(resultQuery, datagrid, _applicationDotNetMDBName, False, False)
                        End If
                    End If
                ' Profile reads tblApplicationProfileProperties, the same table its empty check
                ' counts.
                Case "Profile"
                    bottomtabVisible = False

                    If tmpMDB.NumberOfRecords("select distinct count(*) from tblApplicationProfileProperties where [Server name] = " & tmpMDB.Quotes(_serverName) & " AND [Site Index] = " & tmpMDB.Quotes(serverNameTmpWebsiteID), _applicationDotNetMDBName) = 0 Then
                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If processStatusUpdater IsNot Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If

                    tmpReportID = "177"
                    _currentQuery = "Select distinct " & tmpColumn & " from " & (tableName) & " where [Server name] = " & tmpMDB.Quotes(_serverName) & " AND [Site Index] = " & tmpMDB.Quotes(serverNameTmpWebsiteID)
                    If tmpMDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & tmpMDB.Quotes(tmpReportID) & " AND [Report Type] = " & tmpMDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                        tmpMDB.ReadRecord("Select distinct " & tmpColumn & " from tblApplicationProfileProperties where [Server name] = " & tmpMDB.Quotes(_serverName) & " AND [Site Index] = " & tmpMDB.Quotes(serverNameTmpWebsiteID), datagrid, _applicationDotNetMDBName, False, False)
                        resultQuery = _currentQuery
                    Else
                        advancedFilterTmpWhereClause = ""
                        If GetFilterConditionforQuickFilterORAdvancedfilter(tmpReportID, "0", _currentQuery, advancedFilterTmpWhereClause) Then
                            resultQuery = advancedFilterTmpWhereClause
                            tmpMDB.ReadRecord(resultQuery, datagrid, _applicationDotNetMDBName, False, False)
                        End If
                    End If
                ' Trust Levels counts and reads tblApplicationTrustProperties.
                Case "Trust Levels"
                    bottomtabVisible = False

                    If tmpMDB.NumberOfRecords("select distinct count(*) from tblApplicationTrustProperties where [Server name] = " & tmpMDB.Quotes(_serverName) & " AND [Site Index] = " & tmpMDB.Quotes(serverNameTmpWebsiteID), _applicationDotNetMDBName) = 0 Then
                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If processStatusUpdater IsNot Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If

                    tmpReportID = "178"
                    _currentQuery = "Select distinct " & tmpColumn & " from " & (tableName) & " where [Server name] = " & tmpMDB.Quotes(_serverName) & " AND [Site Index] = " & tmpMDB.Quotes(serverNameTmpWebsiteID)
                    If tmpMDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & tmpMDB.Quotes(tmpReportID) & " AND [Report Type] = " & tmpMDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                        tmpMDB.ReadRecord("Select distinct " & tmpColumn & " from tblApplicationTrustProperties where [Server name] = " & tmpMDB.Quotes(_serverName) & " AND [Site Index] = " & tmpMDB.Quotes(serverNameTmpWebsiteID), datagrid, _applicationDotNetMDBName, False, False)
                        resultQuery = _currentQuery
                    Else
                        advancedFilterTmpWhereClause = ""
                        If GetFilterConditionforQuickFilterORAdvancedfilter(tmpReportID, "0", _currentQuery, advancedFilterTmpWhereClause) Then
                            resultQuery = advancedFilterTmpWhereClause
                            tmpMDB.ReadRecord(resultQuery, datagrid, _applicationDotNetMDBName, False, False)
                        End If
                    End If
                ' Application Settings counts and reads tblApplicationSetting.
                Case "Application Settings"
                    bottomtabVisible = False

                    If tmpMDB.NumberOfRecords("select distinct count(*) from tblApplicationSetting where [Server name] = " & tmpMDB.Quotes(_serverName) & " AND [Site Index] = " & tmpMDB.Quotes(serverNameTmpWebsiteID), _applicationDotNetMDBName) = 0 Then
                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If processStatusUpdater IsNot Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If

                    tmpReportID = "179"
                    _currentQuery = "Select distinct " & tmpColumn & " from " & (tableName) & " where [Server name] = " & tmpMDB.Quotes(_serverName) & " AND [Site Index] = " & tmpMDB.Quotes(serverNameTmpWebsiteID)
                    If tmpMDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & tmpMDB.Quotes(tmpReportID) & " AND [Report Type] = " & tmpMDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                        tmpMDB.ReadRecord("Select distinct " & tmpColumn & " from tblApplicationSetting where [Server name] = " & tmpMDB.Quotes(_serverName) & " AND [Site Index] = " & tmpMDB.Quotes(serverNameTmpWebsiteID), datagrid, _applicationDotNetMDBName, False, False)
                        resultQuery = _currentQuery
                    Else
                        advancedFilterTmpWhereClause = ""
                        If GetFilterConditionforQuickFilterORAdvancedfilter(tmpReportID, "0", _currentQuery, advancedFilterTmpWhereClause) Then
                            resultQuery = advancedFilterTmpWhereClause
                            tmpMDB.ReadRecord(resultQuery, datagrid, _applicationDotNetMDBName, False, False)
                        End If
                    End If
                ' This case label ends in a space, so only a top tab name with that same trailing
                ' space selects the connection strings table.
                Case "Connection Strings "
                    bottomtabVisible = False

                    If tmpMDB.NumberOfRecords("select distinct count(*) from tblApplicationConnectionStrings where [Server name] = " & tmpMDB.Quotes(_serverName) & " AND [Site Index] = " & tmpMDB.Quotes(serverNameTmpWebsiteID), _applicationDotNetMDBName) = 0 Then
                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If processStatusUpdater IsNot Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If

                    tmpReportID = "180"
                    _currentQuery = "Select distinct " & tmpColumn & " from " & (tableName) & " where [Server name] = " & tmpMDB.Quotes(_serverName) & " AND [Site Index] = " & tmpMDB.Quotes(serverNameTmpWebsiteID)
                    If tmpMDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & tmpMDB.Quotes(tmpReportID) & " AND [Report Type] = " & tmpMDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                        tmpMDB.ReadRecord("Select distinct " & tmpColumn & " from tblApplicationConnectionStrings where [Server name] = " & tmpMDB.Quotes(_serverName) & " AND [Site Index] = " & tmpMDB.Quotes(serverNameTmpWebsiteID), datagrid, _applicationDotNetMDBName, False, False)
                        resultQuery = _currentQuery
                    Else
                        advancedFilterTmpWhereClause = ""
                        If GetFilterConditionforQuickFilterORAdvancedfilter(tmpReportID, "0", _currentQuery, advancedFilterTmpWhereClause) Then
                            resultQuery = advancedFilterTmpWhereClause
                            tmpMDB.ReadRecord(resultQuery, datagrid, _applicationDotNetMDBName, False, False)
                        End If
                    End If
                ' Machine Key counts and reads tblApplicationMachineKeyProperties under report ID
                ' 181.
                Case "Machine Key"
                    bottomtabVisible = False

                    If tmpMDB.NumberOfRecords("select distinct count(*) from tblApplicationMachineKeyProperties where [Server name] = " & tmpMDB.Quotes(_serverName) & " AND [Site Index] = " & tmpMDB.Quotes(serverNameTmpWebsiteID), _applicationDotNetMDBName) = 0 Then
                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If processStatusUpdater IsNot Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If

                    tmpReportID = "181"
                    _currentQuery = "Select distinct " & tmpColumn & " from " & (tableName) & " where [Server name] = " & tmpMDB.Quotes(_serverName) & " AND [Site Index] = " & tmpMDB.Quotes(serverNameTmpWebsiteID)
                    If tmpMDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & tmpMDB.Quotes(tmpReportID) & " AND [Report Type] = " & tmpMDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                        tmpMDB.ReadRecord("Select distinct " & tmpColumn & " from tblApplicationMachineKeyProperties where [Server name] = " & tmpMDB.Quotes(_serverName) & " AND [Site Index] = " & tmpMDB.Quotes(serverNameTmpWebsiteID), datagrid, _applicationDotNetMDBName, False, False)
                        resultQuery = _currentQuery
                    Else
                        advancedFilterTmpWhereClause = ""
                        If GetFilterConditionforQuickFilterORAdvancedfilter(tmpReportID, "0", _currentQuery, advancedFilterTmpWhereClause) Then
                            resultQuery = advancedFilterTmpWhereClause
                            tmpMDB.ReadRecord(resultQuery, datagrid, _applicationDotNetMDBName, False, False)
                        End If
                    End If
                ' Pages and Controls counts and reads tblApplicationPageProperties under report ID
                ' 182.
                Case "Pages and Controls"
                    bottomtabVisible = False

                    If tmpMDB.NumberOfRecords("select distinct count(*) from tblApplicationPageProperties where [Server name] = " & tmpMDB.Quotes(_serverName) & " AND [Site Index] = " & tmpMDB.Quotes(serverNameTmpWebsiteID), _applicationDotNetMDBName) = 0 Then
                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If processStatusUpdater IsNot Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If

                    tmpReportID = "182"
                    _currentQuery = "Select distinct " & tmpColumn & " from " & (tableName) & " where [Server name] = " & tmpMDB.Quotes(_serverName) & " AND [Site Index] = " & tmpMDB.Quotes(serverNameTmpWebsiteID)
                    If tmpMDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & tmpMDB.Quotes(tmpReportID) & " AND [Report Type] = " & tmpMDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                        tmpMDB.ReadRecord("Select distinct " & tmpColumn & " from tblApplicationPageProperties where [Server name] = " & tmpMDB.Quotes(_serverName) & " AND [Site Index] = " & tmpMDB.Quotes(serverNameTmpWebsiteID), datagrid, _applicationDotNetMDBName, False, False)
                        resultQuery = _currentQuery
                    Else
                        advancedFilterTmpWhereClause = ""
                        If GetFilterConditionforQuickFilterORAdvancedfilter(tmpReportID, "0", _currentQuery, advancedFilterTmpWhereClause) Then
                            resultQuery = advancedFilterTmpWhereClause
                            tmpMDB.ReadRecord(resultQuery, datagrid, _applicationDotNetMDBName, False, False)
                        End If
                    End If
                Case "Providers"
                    'MAINTAIN THE PARENT TAB INDEX TO TRACK WHICH TAB INSIDE IIS IS SELECTED ASON CONFIGURATION FIRES
                    _bottomSelectedTabName = bottomSelectedTabName

                    ' As with Compilation, one table decides whether the status updater starts:
                    ' the profile provider table. The roles and users sub-tabs don't add their own
                    ' count.
                    If tmpMDB.NumberOfRecords("select distinct count(*) from tblApplicationDotNetProfileProvider where [Server name] = " & tmpMDB.Quotes(_serverName) & " AND [Site Index] = " & tmpMDB.Quotes(serverNameTmpWebsiteID), _applicationDotNetMDBName) = 0 Then
                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If processStatusUpdater IsNot Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If

                    ' Provider sub-tabs map to DotNet Profile 183, DotNet Roles 184 and DotNet
                    ' Users 185, each reading its own provider table. A sub-tab name outside these
                    ' three leaves the grid unchanged and reportID empty.
                    If _bottomSelectedTabName = "DotNet Profile" Then
                        tmpReportID = "183"
                        _currentQuery = "Select distinct " & tmpColumn & " from " & (tableName) & " where [Server name] = " & tmpMDB.Quotes(_serverName) & " AND [Site Index] = " & tmpMDB.Quotes(serverNameTmpWebsiteID)
                        If tmpMDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & tmpMDB.Quotes(tmpReportID) & " AND [Report Type] = " & tmpMDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            tmpMDB.ReadRecord("Select distinct " & tmpColumn & " from tblApplicationDotNetProfileProvider where [Server name] = " & tmpMDB.Quotes(_serverName) & " AND [Site Index] = " & tmpMDB.Quotes(serverNameTmpWebsiteID), datagrid, _applicationDotNetMDBName, False, False)
                            resultQuery = _currentQuery
                        Else
                            advancedFilterTmpWhereClause = ""
                            If GetFilterConditionforQuickFilterORAdvancedfilter(tmpReportID, "0", _currentQuery, advancedFilterTmpWhereClause) Then
                                resultQuery = advancedFilterTmpWhereClause
                                tmpMDB.ReadRecord(resultQuery, datagrid, _applicationDotNetMDBName, False, False)
                            End If
                        End If
                    ElseIf _bottomSelectedTabName = "DotNet Roles" Then
                        tmpReportID = "184"
                        _currentQuery = "Select distinct " & tmpColumn & " from " & (tableName) & " where [Server name] = " & tmpMDB.Quotes(_serverName) & " AND [Site Index] = " & tmpMDB.Quotes(serverNameTmpWebsiteID)
                        If tmpMDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & tmpMDB.Quotes(tmpReportID) & " AND [Report Type] = " & tmpMDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            tmpMDB.ReadRecord("Select distinct " & tmpColumn & " from tblApplicationDotNetRolesProvider where [Server name] = " & tmpMDB.Quotes(_serverName) & " AND [Site Index] = " & tmpMDB.Quotes(serverNameTmpWebsiteID), datagrid, _applicationDotNetMDBName, False, False)
                            resultQuery = _currentQuery
                        Else
                            advancedFilterTmpWhereClause = ""
                            If GetFilterConditionforQuickFilterORAdvancedfilter(tmpReportID, "0", _currentQuery, advancedFilterTmpWhereClause) Then
                                resultQuery = advancedFilterTmpWhereClause
                                tmpMDB.ReadRecord(resultQuery, datagrid, _applicationDotNetMDBName, False, False)
                            End If
                        End If
                    ElseIf _bottomSelectedTabName = "DotNet Users" Then
                        tmpReportID = "185"
                        _currentQuery = "Select distinct " & tmpColumn & " from " & (tableName) & " where [Server name] = " & tmpMDB.Quotes(_serverName) & " AND [Site Index] = " & tmpMDB.Quotes(serverNameTmpWebsiteID)
                        If tmpMDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & tmpMDB.Quotes(tmpReportID) & " AND [Report Type] = " & tmpMDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            tmpMDB.ReadRecord("Select distinct " & tmpColumn & " from tblApplicationDotNetUsersProvider where [Server name] = " & tmpMDB.Quotes(_serverName) & " AND [Site Index] = " & tmpMDB.Quotes(serverNameTmpWebsiteID), datagrid, _applicationDotNetMDBName, False, False)
                            resultQuery = _currentQuery
                        Else
                            advancedFilterTmpWhereClause = ""
                            If GetFilterConditionforQuickFilterORAdvancedfilter(tmpReportID, "0", _currentQuery, advancedFilterTmpWhereClause) Then
                                resultQuery = advancedFilterTmpWhereClause
                                tmpMDB.ReadRecord(resultQuery, datagrid, _applicationDotNetMDBName, False, False)
                            End If
                        End If
                    End If
                ' Session State counts and reads tblApplicationSessionStateProperties under report
                ' ID 186.
                Case "Session State"
                    bottomtabVisible = False

                    If tmpMDB.NumberOfRecords("select distinct count(*) from tblApplicationSessionStateProperties where [Server name] = " & tmpMDB.Quotes(_serverName) & " AND [Site Index] = " & tmpMDB.Quotes(serverNameTmpWebsiteID), _applicationDotNetMDBName) = 0 Then
                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If processStatusUpdater IsNot Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If

                    tmpReportID = "186"
                    _currentQuery = "Select distinct " & tmpColumn & " from " & (tableName) & " where [Server name] = " & tmpMDB.Quotes(_serverName) & " AND [Site Index] = " & tmpMDB.Quotes(serverNameTmpWebsiteID)
                    If tmpMDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & tmpMDB.Quotes(tmpReportID) & " AND [Report Type] = " & tmpMDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                        tmpMDB.ReadRecord("Select distinct " & tmpColumn & " from tblApplicationSessionStateProperties where [Server name] = " & tmpMDB.Quotes(_serverName) & " AND [Site Index] = " & tmpMDB.Quotes(serverNameTmpWebsiteID), datagrid, _applicationDotNetMDBName, False, False)
                        resultQuery = _currentQuery
                    Else
                        advancedFilterTmpWhereClause = ""
                        If GetFilterConditionforQuickFilterORAdvancedfilter(tmpReportID, "0", _currentQuery, advancedFilterTmpWhereClause) Then
                            resultQuery = advancedFilterTmpWhereClause
                            tmpMDB.ReadRecord(resultQuery, datagrid, _applicationDotNetMDBName, False, False)
                        End If
                    End If
            End Select

            ' Records whatever database the DataBase instance reports as current after the reads
            ' above, and returns it through currentDBName.
            _currentDBName = tmpMDB._currentMDB

            result = _currentQuery
            ' InStr gives the 1-based position of the lowercase "where" that the queries above
            ' contain, and Mid keeps the text from there to the end. For example, "Select distinct
            ' * from T where [Server name] = a AND [Site Index] = b" becomes "where [Server name]
            ' = a AND [Site Index] = b". If "where" is not found, InStr returns 0. Mid then
            ' throws, the catch block below handles it, and none of the ByRef outputs after this
            ' point are assigned.
            result = Mid(result, InStr(result, "where"))

            ' These assignments come after every read, so an exception anywhere above leaves the
            ' caller's currentQuery, currentDBName, tableNameforSelectedField, reportID,
            ' refreshServerName and advancedFilterWhereClause as they were passed in.
            currentQuery = _currentQuery
            currentDBName = _currentDBName
            ' The caller gets back the tableName it passed in, which is the table named in
            ' currentQuery, even where the grid was filled from a fixed table name.
            tableNameforSelectedField = tableName
            reportID = tmpReportID
            refreshServerName = _serverName
            ' Only the server and site conditions are returned here, never a saved filter's
            ' conditions, because the text comes from _currentQuery rather than resultQuery.
            advancedFilterWhereClause = result
            ' Writes the site index back to the shared field so later calls keep using the same
            ' website.
            _SelectedWebsiteID = serverNameTmpWebsiteID
            ' Only drops the reference to the DataBase instance; nothing else is done with it
            ' here.
            tmpMDB = Nothing
        Catch ex As Exception
            ' Logs the message under the "WebSites" category with this method's name, then returns
            ' normally. The caller gets no sign of the failure except unchanged ByRef values and a
            ' grid that may or may not have been reloaded.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            tmpMDB = Nothing
        End Try
    End Sub

End Class

Imports System.Windows.Forms
Imports System.Net.Mail
Imports System.IO

Imports Pelvera.Common.AppInstanceSelect
Imports Pelvera.ReportViewer.Manager

Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Application.Logging

Imports Pelvera.ARKIIS.Common
Imports Pelvera.ARKIIS.Reporting

Partial Public Class Common : Implements ISchedule
    Implements IDisposable, ICustomReports

#Region " Definitions "

    '----------------------------------------------------------------------
    ' Name of the Component or Module	: Common	
    ' Description		: For Common File for Mining the Data and Controlling
    '----------------------------------------------------------------------

#End Region

#Region " Constructor and Variable Declaration "

#End Region

#Region " Common Functions "

#Region "WebSites"
    ''' <summary>
    ''' Shows one website's application settings for the selected tab in the grid. If the tab's
    ''' table has no rows yet for this server and site, collection runs first. The user's saved
    ''' filter for the tab's report is applied when one exists. The ByRef arguments return the
    ''' query, database, table, report ID, server and where clause, so the caller can refresh or
    ''' filter the same view later.
    ''' </summary>
    Public Sub DisplayWebSitesApplicationSettings(ByVal activeForm As Object, ByVal serverName As String, ByVal topselectedTabName As String, ByVal bottomSelectedTabName As String, ByVal MDBName As String, ByVal tableName As String, ByVal datagrid As DataGridView, ByRef currentQuery As String, ByRef resultQuery As String, ByRef tableNameforSelectedField As String, ByRef currentDBName As String, ByRef reportID As String, ByRef refreshServerName As String, ByRef advancedFilterWhereClause As String, Optional ByRef bottomtabVisible As Boolean = False)

        ' A new DataBase per call, so the export and comparison flags set below apply only to this
        ' call's counts and reads.
        Dim DBCommon As New DataBase
        ' Concatenated into _currentQuery and into every unfiltered read, so the grid and the
        ' returned query select the same column list. Setting anything other than "*" here would
        ' change both at once, along with the base text that any saved filter is built on.
        Dim selectedfield As String = String.Empty
        Dim warningMsg As String = String.Empty
        ' Starts empty and is set only inside a matched tab or sub-tab branch. An unknown top tab
        ' caption therefore also returns an empty reportID, and no saved-filter count runs for it,
        ' because every filter lookup sits inside a branch.
        Dim repID As String = String.Empty
        ' A local copy taken before any query. Every count, read and _currentQuery in this call
        ' uses this one site value, even if _SelectedWebsiteID is changed by other code while a
        ' collection run is in progress.
        Dim selectedSiteIDs As String = String.Empty
        ' Everything from the field assignments to the output assignments sits inside this Try. A
        ' failure in a count, a read, a collection run or the where-clause cut all end in the one
        ' Catch below, which logs and returns normally.
        Try

            'Load the Top and Bottom Selected TabName
            _bottomSelectedTabName = String.Empty
            ' Only tabs with sub-tabs copy bottomSelectedTabName; the single-table tabs leave the
            ' field empty as cleared above.
            _topSelectedTabName = topselectedTabName
            ' The site index is compared with = and passed through Quotes, so it must hold a
            ' single value. It is written back unchanged at the end.
            selectedSiteIDs = _SelectedWebsiteID
            ' A class field used in every where clause below and handed back as refreshServerName,
            ' so a later refresh targets the same server that this call counted and read.
            _serverName = serverName
            ' Stored on the class only. The counts and reads in this method name
            ' _applicationWebSiteMDBName or "IISGlobalDatabase.mdb" directly, so the MDBName
            ' argument does not change which database this method reads.
            _MDBName = MDBName
            ' Every query below selects all columns; the grid shows whatever columns the table
            ' has.
            selectedfield = "*"

            ' These flags must be set before the first count or read, so every query in this call
            ' runs in the same mode. Power export wins when both flags are on, and then the
            ' comparison flags are left untouched.
            If ISPowerExport = True Then
                DBCommon.ISPowerExport = True
                ' The export path is read from _applicationPathforPowerExport at the moment of
                ' this call. A later change to that field does not reach this instance, because
                ' assigning a String keeps the value it had when assigned.
                DBCommon.PowerExportPath = Me._applicationPathforPowerExport
            ElseIf IsComparisonReports = True Then
                DBCommon.IsComparisonReports = True
                ' The comparison path comes from _applicationPathforComparisonReports and is set
                ' together with its flag, so in this call the flag is never on without a path.
                DBCommon.ComparisonReportsPath = Me._applicationPathforComparisonReports
            Else
                ' Neither mode is set, so both flags are cleared explicitly for the plain site
                ' database.
                DBCommon.ISPowerExport = False
                DBCommon.IsComparisonReports = False
            End If
            ' Matched on the exact tab caption. An unknown caption reads nothing, and the outputs
            ' below then come from whatever _currentQuery already held.
            Select Case _topSelectedTabName
                ' The top tab "General" counts and reads tblApplicationGeneral under report 145.
                ' The Error Page group also has a sub-tab captioned "General", but this Select
                ' matches only the top caption, so that sub-tab never reaches this case.
                Case "General"
                    ' A zero row count for this server and site means the tab's data has not been
                    ' collected yet, so collection runs before the grid is loaded.
                    If DBCommon.NumberOfRecords("select distinct count(*) from tblApplicationGeneral where [Server name] = " _
                    & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                    & DBCommon.Quotes(selectedSiteIDs), _applicationWebSiteMDBName) = 0 Then
                        ' processStatusUpdater is a class field; a new instance is made for each
                        ' collection run.
                        processStatusUpdater = New ProcessStatusUpdater(True)
                        ' Reset before each run so a cancel left from an earlier run is not
                        ' carried into this one.
                        isCanceled = False
                        ' activeForm is passed straight through, with an empty string and Nothing
                        ' as the other two arguments. For this tab _bottomSelectedTabName is still
                        ' empty here. The table is not counted again after the run, so the read
                        ' below goes ahead whether or not collection added rows.
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        ' The field is cleared after the run so no later call reuses this
                        ' instance.
                        If processStatusUpdater IsNot Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' The report ID keys the saved filter lookup and is returned as reportID. Each
                    ' tab and sub-tab has its own, from 145 to 172, so two reports given one ID
                    ' would share a saved filter.
                    repID = "145"
                    ' Built from the caller's tableName, not the literal table used in the
                    ' unfiltered read below. This is the query that is returned and that any saved
                    ' filter is applied to, so the caller must pass the table that belongs to this
                    ' tab.
                    _currentQuery = "Select distinct " & selectedfield & " from " & tableName & " where [Server name] = " & DBCommon.Quotes(_serverName) & " AND [Site Index] = " & DBCommon.Quotes(selectedSiteIDs)
                    ' Saved filters live in IISGlobalDatabase.mdb, not in the site database, and
                    ' are looked up by report ID with report type "0". A count of zero means no
                    ' filter is saved, and the table is read unfiltered.
                    If DBCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DBCommon.Quotes(repID) & " AND [Report Type] = " & DBCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                        ' The unfiltered read names its table directly, so it does not depend on
                        ' the caller's tableName.
                        DBCommon.ReadRecord("Select distinct " & selectedfield & " from tblApplicationGeneral where [Server name] = " _
                        & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                        & DBCommon.Quotes(selectedSiteIDs), datagrid, _applicationWebSiteMDBName)
                        ' The query handed back is _currentQuery, so a later refresh runs against
                        ' the caller's tableName.
                        resultQuery = _currentQuery
                    Else
                        ' Starts empty and is written by the helper from repID, report type "0"
                        ' and _currentQuery. Its value is used only when the helper returns True.
                        Dim resultConditionQuery As String = ""
                        ' The helper builds the filtered query from _currentQuery. If it returns
                        ' False, the grid is not reloaded and resultQuery keeps the value it came
                        ' in with.
                        If GetFilterConditionforQuickFilterORAdvancedfilter(repID, "0", _currentQuery, resultConditionQuery) Then
                            ' From here the grid and the returned resultQuery hold the same
                            ' filtered text, so a refresh from resultQuery shows the rows this
                            ' read shows.
                            resultQuery = resultConditionQuery
                            ' The filtered read runs on _applicationWebSiteMDBName, the site
                            ' database, even though the filter definition was found in
                            ' IISGlobalDatabase.mdb.
                            DBCommon.ReadRecord(resultQuery, datagrid, _applicationWebSiteMDBName)
                        End If
                    End If
                    ' General has no sub-tabs, so the bottom tab strip is hidden.
                    bottomtabVisible = False
                ' The ASP group has six sub-tabs: Behavior, Debugging, Session, Limits, Cache and
                ' Com Plus. They use reports 146 to 151, and each unfiltered read names its own
                ' tblApplicationASP...Settings table.
                Case "ASP"
                    ' ASP has sub-tabs; the sub-tab caption picks the table and report below.
                    _bottomSelectedTabName = bottomSelectedTabName
                    ' Only the Behavior table is counted. Collection runs when it is empty, even
                    ' when another ASP sub-tab is the one shown, and it does not run when only
                    ' that other table is empty.
                    If DBCommon.NumberOfRecords("select count(*) from tblApplicationASPBehaviorSettings where [Server name] = " _
                                   & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                                   & DBCommon.Quotes(selectedSiteIDs), _applicationWebSiteMDBName) = 0 Then
                        ' A fresh ProcessStatusUpdater per run, as in the General tab. Nothing
                        ' about the chosen sub-tab is passed to it as an argument.
                        processStatusUpdater = New ProcessStatusUpdater(True)
                        ' isCanceled is not declared in this method, so this reset is shared with
                        ' any other code of the class that reads or sets it.
                        isCanceled = False
                        ' _topSelectedTabName and _bottomSelectedTabName already hold this call's
                        ' captions when StartProcess runs, so any code that reads those fields
                        ' during the run sees the tab being shown.
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If processStatusUpdater IsNot Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' No Else follows the sub-tab chain, so an unknown sub-tab reads nothing and
                    ' leaves repID empty. bottomtabVisible is never set for the sub-tab groups, so
                    ' it keeps the caller's value.
                    If _bottomSelectedTabName = "Behavior" Then
                        ' Behavior is the first ASP sub-tab tested, and report 146 keys its saved
                        ' filter.
                        repID = "146"
                        ' Example: with tableName "tblApplicationASPBehaviorSettings" (33
                        ' characters), this gives "Select distinct * from
                        ' tblApplicationASPBehaviorSettings where [Server name] = " followed by
                        ' the quoted server, " AND [Site Index] = " and the quoted site index. The
                        ' where text then starts at character 58, and the clause returned at the
                        ' end is cut from there.
                        _currentQuery = "Select distinct " & selectedfield & " from " & tableName & " where [Server name] = " & DBCommon.Quotes(_serverName) & " AND [Site Index] = " & DBCommon.Quotes(selectedSiteIDs)
                        If DBCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DBCommon.Quotes(repID) & " AND [Report Type] = " & DBCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            ' This read and the Compression read are the only unfiltered reads
                            ' here without distinct. Every other unfiltered read, and
                            ' _currentQuery itself, uses Select distinct.
                            DBCommon.ReadRecord("Select " & selectedfield & " from tblApplicationASPBehaviorSettings where [Server name] = " _
                                                                            & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                                                                            & DBCommon.Quotes(selectedSiteIDs), datagrid, _applicationWebSiteMDBName)
                            ' The returned query keeps distinct. A refresh from it can therefore
                            ' show fewer rows than this read when the Behavior table holds
                            ' duplicate rows for this server and site.
                            resultQuery = _currentQuery
                        Else
                            Dim resultConditionQuery As String = ""
                            ' The helper is given report 146 only, so a filter saved under another
                            ' ASP report ID does not change this sub-tab.
                            If GetFilterConditionforQuickFilterORAdvancedfilter(repID, "0", _currentQuery, resultConditionQuery) Then
                                resultQuery = resultConditionQuery
                                DBCommon.ReadRecord(resultQuery, datagrid, _applicationWebSiteMDBName)
                            End If
                        End If
                    ElseIf _bottomSelectedTabName = "Debugging" Then
                        ' Debugging reads tblApplicationASPDebuggingSettings under report 147.
                        repID = "147"
                        ' Example: with tableName "tblApplicationASPDebuggingSettings" (34
                        ' characters), "where" starts at character 59 of this query.
                        ' advancedFilterWhereClause is taken from that point to the end.
                        _currentQuery = "Select distinct " & selectedfield & " from " & tableName & " where [Server name] = " & DBCommon.Quotes(_serverName) & " AND [Site Index] = " & DBCommon.Quotes(selectedSiteIDs)
                        If DBCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DBCommon.Quotes(repID) & " AND [Report Type] = " & DBCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            DBCommon.ReadRecord("Select distinct " & selectedfield & " from tblApplicationASPDebuggingSettings where [Server name] = " _
                                                                            & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                                                                           & DBCommon.Quotes(selectedSiteIDs), datagrid, _applicationWebSiteMDBName)
                            resultQuery = _currentQuery
                        Else
                            Dim resultConditionQuery As String = ""
                            If GetFilterConditionforQuickFilterORAdvancedfilter(repID, "0", _currentQuery, resultConditionQuery) Then
                                resultQuery = resultConditionQuery
                                DBCommon.ReadRecord(resultQuery, datagrid, _applicationWebSiteMDBName)
                            End If
                        End If
                    ElseIf _bottomSelectedTabName = "Session" Then
                        ' Session reads tblApplicationASPSessionSettings under report 148.
                        repID = "148"
                        ' Example: for tableName "tblApplicationASPSessionSettings" (32
                        ' characters), the where text begins at character 57 of this query.
                        _currentQuery = "Select distinct " & selectedfield & " from " & tableName & " where [Server name] = " & DBCommon.Quotes(_serverName) & " AND [Site Index] = " & DBCommon.Quotes(selectedSiteIDs)
                        If DBCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DBCommon.Quotes(repID) & " AND [Report Type] = " & DBCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            DBCommon.ReadRecord("Select distinct " & selectedfield & " from tblApplicationASPSessionSettings where [Server name] = " _
                                                                            & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                                                                            & DBCommon.Quotes(selectedSiteIDs), datagrid, _applicationWebSiteMDBName)
                            ' The returned unfiltered query is the distinct one built on
                            ' tableName, matching this read when tableName is
                            ' tblApplicationASPSessionSettings.
                            resultQuery = _currentQuery
                        Else
                            Dim resultConditionQuery As String = ""
                            If GetFilterConditionforQuickFilterORAdvancedfilter(repID, "0", _currentQuery, resultConditionQuery) Then
                                resultQuery = resultConditionQuery
                                DBCommon.ReadRecord(resultQuery, datagrid, _applicationWebSiteMDBName)
                            End If
                        End If
                    ElseIf _bottomSelectedTabName = "Limits" Then
                        ' Limits reads tblApplicationASPLimitsSettings under report 149.
                        repID = "149"
                        ' Example: with "tblApplicationASPLimitsSettings" (31 characters), "where"
                        ' is found at character 56, so the returned where clause begins there.
                        _currentQuery = "Select distinct " & selectedfield & " from " & tableName & " where [Server name] = " & DBCommon.Quotes(_serverName) & " AND [Site Index] = " & DBCommon.Quotes(selectedSiteIDs)
                        If DBCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DBCommon.Quotes(repID) & " AND [Report Type] = " & DBCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            DBCommon.ReadRecord("Select distinct " & selectedfield & " from tblApplicationASPLimitsSettings where [Server name] = " _
                                                                           & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                                                                           & DBCommon.Quotes(selectedSiteIDs), datagrid, _applicationWebSiteMDBName)
                            resultQuery = _currentQuery
                        Else
                            Dim resultConditionQuery As String = ""
                            If GetFilterConditionforQuickFilterORAdvancedfilter(repID, "0", _currentQuery, resultConditionQuery) Then
                                resultQuery = resultConditionQuery
                                DBCommon.ReadRecord(resultQuery, datagrid, _applicationWebSiteMDBName)
                            End If
                        End If
                    ElseIf _bottomSelectedTabName = "Cache" Then
                        ' Cache reads tblApplicationASPCacheSettings under report 150.
                        repID = "150"
                        ' Example: with "tblApplicationASPCacheSettings" (30 characters), "where"
                        ' sits at character 55 of this query.
                        _currentQuery = "Select distinct " & selectedfield & " from " & tableName & " where [Server name] = " & DBCommon.Quotes(_serverName) & " AND [Site Index] = " & DBCommon.Quotes(selectedSiteIDs)
                        If DBCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DBCommon.Quotes(repID) & " AND [Report Type] = " & DBCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            DBCommon.ReadRecord("Select distinct " & selectedfield & " from tblApplicationASPCacheSettings where [Server name] = " _
                                                                           & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                                                                           & DBCommon.Quotes(selectedSiteIDs), datagrid, _applicationWebSiteMDBName)
                            resultQuery = _currentQuery
                        Else
                            Dim resultConditionQuery As String = ""
                            If GetFilterConditionforQuickFilterORAdvancedfilter(repID, "0", _currentQuery, resultConditionQuery) Then
                                resultQuery = resultConditionQuery
                                DBCommon.ReadRecord(resultQuery, datagrid, _applicationWebSiteMDBName)
                            End If
                        End If
                    ElseIf _bottomSelectedTabName = "Com Plus" Then
                        ' The caption must match "Com Plus" exactly, including the space.
                        repID = "151"
                        ' Example: with "tblApplicationASPComPlusSettings" (32 characters, no
                        ' space, unlike the caption "Com Plus"), the where text starts at
                        ' character 57.
                        _currentQuery = "Select distinct " & selectedfield & " from " & tableName & " where [Server name] = " & DBCommon.Quotes(_serverName) & " AND [Site Index] = " & DBCommon.Quotes(selectedSiteIDs)
                        If DBCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DBCommon.Quotes(repID) & " AND [Report Type] = " & DBCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            DBCommon.ReadRecord("Select distinct " & selectedfield & " from tblApplicationASPComPlusSettings where [Server name] = " _
                                                                           & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                                                                           & DBCommon.Quotes(selectedSiteIDs), datagrid, _applicationWebSiteMDBName)
                            ' Report 151 is the last ASP ID. A caption outside these six leaves
                            ' repID empty and the grid as it was.
                            resultQuery = _currentQuery
                        Else
                            Dim resultConditionQuery As String = ""
                            If GetFilterConditionforQuickFilterORAdvancedfilter(repID, "0", _currentQuery, resultConditionQuery) Then
                                resultQuery = resultConditionQuery
                                DBCommon.ReadRecord(resultQuery, datagrid, _applicationWebSiteMDBName)
                            End If
                        End If
                    End If
                ' The Authentication group has six sub-tabs, reports 152 to 157, and each
                ' unfiltered read names a tblApplication...Authentication table of its own.
                Case "Authentication"
                    ' Authentication has sub-tabs, one table per authentication type.
                    _bottomSelectedTabName = bottomSelectedTabName
                    ' Only the anonymous authentication table is counted to decide whether
                    ' collection runs for every authentication sub-tab.
                    If DBCommon.NumberOfRecords("select distinct count(*) from tblApplicationAnonymousAuthentication where [Server name] = " _
                                                      & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                                                      & DBCommon.Quotes(selectedSiteIDs), _applicationWebSiteMDBName) = 0 Then
                        ' Started for every authentication sub-tab whenever the anonymous table is
                        ' empty for this server and site, including when a different sub-tab is
                        ' the one being shown.
                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If processStatusUpdater IsNot Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Anonymous Authentication is the first sub-tab tested, and report 152 keys
                    ' its saved filter.
                    If _bottomSelectedTabName = "Anonymous Authentication" Then
                        repID = "152"
                        ' Example: with tableName "tblApplicationAnonymousAuthentication" (37
                        ' characters), "where" starts at character 62 of this query.
                        _currentQuery = "Select distinct " & selectedfield & " from " & tableName & " where [Server name] = " & DBCommon.Quotes(_serverName) & " AND [Site Index] = " & DBCommon.Quotes(selectedSiteIDs)
                        If DBCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DBCommon.Quotes(repID) & " AND [Report Type] = " & DBCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            ' This is the same table that the collection count above checks, so
                            ' for this sub-tab the count and the read agree on what is present.
                            DBCommon.ReadRecord("Select distinct " & selectedfield & " from tblApplicationAnonymousAuthentication where [Server name] = " _
                                                                            & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                                                                            & DBCommon.Quotes(selectedSiteIDs), datagrid, _applicationWebSiteMDBName)
                            resultQuery = _currentQuery
                        Else
                            Dim resultConditionQuery As String = ""
                            If GetFilterConditionforQuickFilterORAdvancedfilter(repID, "0", _currentQuery, resultConditionQuery) Then
                                resultQuery = resultConditionQuery
                                DBCommon.ReadRecord(resultQuery, datagrid, _applicationWebSiteMDBName)
                            End If
                        End If
                    ElseIf _bottomSelectedTabName = "Basic Authentication" Then
                        ' Basic Authentication, report 153, follows the same saved-filter rule as
                        ' the other sub-tabs.
                        repID = "153"
                        ' Example: with "tblApplicationBasicAuthentication" (33 characters), the
                        ' where text starts at character 58.
                        _currentQuery = "Select distinct " & selectedfield & " from " & tableName & " where [Server name] = " & DBCommon.Quotes(_serverName) & " AND [Site Index] = " & DBCommon.Quotes(selectedSiteIDs)
                        If DBCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DBCommon.Quotes(repID) & " AND [Report Type] = " & DBCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            DBCommon.ReadRecord("Select distinct " & selectedfield & " from tblApplicationBasicAuthentication where [Server name] = " _
                                                                           & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                                                                           & DBCommon.Quotes(selectedSiteIDs), datagrid, _applicationWebSiteMDBName)
                            resultQuery = _currentQuery
                        Else
                            Dim resultConditionQuery As String = ""
                            If GetFilterConditionforQuickFilterORAdvancedfilter(repID, "0", _currentQuery, resultConditionQuery) Then
                                resultQuery = resultConditionQuery
                                DBCommon.ReadRecord(resultQuery, datagrid, _applicationWebSiteMDBName)
                            End If
                        End If
                    ElseIf _bottomSelectedTabName = "Windows Authentication" Then
                        ' Windows Authentication uses report 154.
                        repID = "154"
                        ' Example: with "tblApplicationWindowsAuthentication" (35 characters),
                        ' "where" is at character 60, so the returned clause starts there.
                        _currentQuery = "Select distinct " & selectedfield & " from " & tableName & " where [Server name] = " & DBCommon.Quotes(_serverName) & " AND [Site Index] = " & DBCommon.Quotes(selectedSiteIDs)
                        If DBCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DBCommon.Quotes(repID) & " AND [Report Type] = " & DBCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            DBCommon.ReadRecord("Select distinct " & selectedfield & " from tblApplicationWindowsAuthentication where [Server name] = " _
                                                                           & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                                                                           & DBCommon.Quotes(selectedSiteIDs), datagrid, _applicationWebSiteMDBName)
                            resultQuery = _currentQuery
                        Else
                            Dim resultConditionQuery As String = ""
                            If GetFilterConditionforQuickFilterORAdvancedfilter(repID, "0", _currentQuery, resultConditionQuery) Then
                                resultQuery = resultConditionQuery
                                DBCommon.ReadRecord(resultQuery, datagrid, _applicationWebSiteMDBName)
                            End If
                        End If
                    ElseIf _bottomSelectedTabName = "Digest Authentication" Then
                        ' Digest Authentication uses report 155.
                        repID = "155"
                        ' Example: with tableName "tblApplicationDigestAuthentication" (34
                        ' characters), the query is "Select distinct * from
                        ' tblApplicationDigestAuthentication where ..." and "where" starts at
                        ' character 59. Selecting the Authentication tab with the Digest sub-tab
                        ' returns reportID "155".
                        _currentQuery = "Select distinct " & selectedfield & " from " & tableName & " where [Server name] = " & DBCommon.Quotes(_serverName) & " AND [Site Index] = " & DBCommon.Quotes(selectedSiteIDs)
                        If DBCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DBCommon.Quotes(repID) & " AND [Report Type] = " & DBCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            DBCommon.ReadRecord("Select distinct " & selectedfield & " from tblApplicationDigestAuthentication where [Server name] = " _
                                                                          & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                                                                          & DBCommon.Quotes(selectedSiteIDs), datagrid, _applicationWebSiteMDBName)
                            resultQuery = _currentQuery
                        Else
                            Dim resultConditionQuery As String = ""
                            If GetFilterConditionforQuickFilterORAdvancedfilter(repID, "0", _currentQuery, resultConditionQuery) Then
                                resultQuery = resultConditionQuery
                                DBCommon.ReadRecord(resultQuery, datagrid, _applicationWebSiteMDBName)
                            End If
                        End If
                    ElseIf _bottomSelectedTabName = "Client Certificate Map Authentication" Then
                        ' The unfiltered read uses the short table name
                        ' tblApplicationClntCertMapAuthentication.
                        repID = "156"
                        ' Example: with tableName "tblApplicationClntCertMapAuthentication" (39
                        ' characters), "where" starts at character 64 of this query.
                        _currentQuery = "Select distinct " & selectedfield & " from " & tableName & " where [Server name] = " & DBCommon.Quotes(_serverName) & " AND [Site Index] = " & DBCommon.Quotes(selectedSiteIDs)
                        If DBCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DBCommon.Quotes(repID) & " AND [Report Type] = " & DBCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            ' The returned query is built on the caller's tableName, so a refresh
                            ' only matches this read when tableName is exactly this shortened
                            ' table name.
                            DBCommon.ReadRecord("Select distinct " & selectedfield & " from tblApplicationClntCertMapAuthentication where [Server name] = " _
                                                                          & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                                                                          & DBCommon.Quotes(selectedSiteIDs), datagrid, _applicationWebSiteMDBName)
                            resultQuery = _currentQuery
                        Else
                            Dim resultConditionQuery As String = ""
                            If GetFilterConditionforQuickFilterORAdvancedfilter(repID, "0", _currentQuery, resultConditionQuery) Then
                                resultQuery = resultConditionQuery
                                DBCommon.ReadRecord(resultQuery, datagrid, _applicationWebSiteMDBName)
                            End If
                        End If
                    ElseIf _bottomSelectedTabName = "Forms Authentication" Then
                        ' Forms Authentication uses report 157, the last of the authentication
                        ' group.
                        repID = "157"
                        ' Example: with "tblApplicationFormsAuthentication" (33 characters),
                        ' "where" is at character 58.
                        _currentQuery = "Select distinct " & selectedfield & " from " & tableName & " where [Server name] = " & DBCommon.Quotes(_serverName) & " AND [Site Index] = " & DBCommon.Quotes(selectedSiteIDs)
                        If DBCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DBCommon.Quotes(repID) & " AND [Report Type] = " & DBCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            DBCommon.ReadRecord("Select distinct " & selectedfield & " from tblApplicationFormsAuthentication where [Server name] = " _
                                                                           & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                                                                           & DBCommon.Quotes(selectedSiteIDs), datagrid, _applicationWebSiteMDBName)
                            resultQuery = _currentQuery
                        Else
                            Dim resultConditionQuery As String = ""
                            If GetFilterConditionforQuickFilterORAdvancedfilter(repID, "0", _currentQuery, resultConditionQuery) Then
                                resultQuery = resultConditionQuery
                                DBCommon.ReadRecord(resultQuery, datagrid, _applicationWebSiteMDBName)
                            End If
                        End If
                    End If
                ' The count uses distinct count(*), which still yields one row holding the total.
                ' The zero test therefore behaves like the plain count(*) used by the ASP,
                ' Compression and Handler Mappings tabs.
                Case "CGI"
                    ' CGI is a single-table tab; its own table decides whether collection runs.
                    If DBCommon.NumberOfRecords("select distinct count(*) from tblApplicationCGIProperties where [Server name] = " _
                                                    & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                                                    & DBCommon.Quotes(selectedSiteIDs), _applicationWebSiteMDBName) = 0 Then
                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If processStatusUpdater IsNot Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Report 158 belongs to CGI alone, so a saved filter for it does not affect
                    ' any other tab.
                    repID = "158"
                    ' Example: with tableName "tblApplicationCGIProperties" (27 characters),
                    ' "where" starts at character 52, so advancedFilterWhereClause begins there.
                    _currentQuery = "Select distinct " & selectedfield & " from " & tableName & " where [Server name] = " & DBCommon.Quotes(_serverName) & " AND [Site Index] = " & DBCommon.Quotes(selectedSiteIDs)
                    If DBCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DBCommon.Quotes(repID) & " AND [Report Type] = " & DBCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                        DBCommon.ReadRecord("Select distinct " & selectedfield & " from tblApplicationCGIProperties where [Server name] = " _
                                                                     & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                                                                     & DBCommon.Quotes(selectedSiteIDs), datagrid, _applicationWebSiteMDBName)
                        resultQuery = _currentQuery
                    Else
                        Dim resultConditionQuery As String = ""
                        If GetFilterConditionforQuickFilterORAdvancedfilter(repID, "0", _currentQuery, resultConditionQuery) Then
                            resultQuery = resultConditionQuery
                            DBCommon.ReadRecord(resultQuery, datagrid, _applicationWebSiteMDBName)
                        End If
                    End If
                    ' No sub-tabs for CGI, so the bottom strip is hidden.
                    bottomtabVisible = False
                ' A single-table tab under report 159. Its count has no distinct, which makes no
                ' difference for a single count(*) row.
                Case "Compression"
                    ' Compression counts and reads tblApplicationCompressionSettings for this
                    ' server and site.
                    If DBCommon.NumberOfRecords("select count(*) from tblApplicationCompressionSettings where [Server name] = " _
                                    & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                                    & DBCommon.Quotes(selectedSiteIDs), _applicationWebSiteMDBName) = 0 Then
                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If processStatusUpdater IsNot Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    repID = "159"
                    ' Example: with "tblApplicationCompressionSettings" (33 characters), "where"
                    ' starts at character 58 of this query.
                    _currentQuery = "Select distinct " & selectedfield & " from " & tableName & " where [Server name] = " & DBCommon.Quotes(_serverName) & " AND [Site Index] = " & DBCommon.Quotes(selectedSiteIDs)
                    If DBCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DBCommon.Quotes(repID) & " AND [Report Type] = " & DBCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                        ' Without distinct, duplicate rows show in this first read. A refresh from
                        ' the returned distinct query can show fewer rows.
                        DBCommon.ReadRecord("Select " & selectedfield & " from tblApplicationCompressionSettings where [Server name] = " _
                                                                       & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                                                                       & DBCommon.Quotes(selectedSiteIDs), datagrid, _applicationWebSiteMDBName)
                        resultQuery = _currentQuery
                    Else
                        Dim resultConditionQuery As String = ""
                        If GetFilterConditionforQuickFilterORAdvancedfilter(repID, "0", _currentQuery, resultConditionQuery) Then
                            resultQuery = resultConditionQuery
                            DBCommon.ReadRecord(resultQuery, datagrid, _applicationWebSiteMDBName)
                        End If
                    End If
                    bottomtabVisible = False
                ' The collection count and the unfiltered read both name
                ' tblApplicationDefaultDocuments, so the check and the display agree.
                Case "Default Documents"
                    ' Default Documents is a single-table tab, report 160.
                    If DBCommon.NumberOfRecords("select distinct count(*) from tblApplicationDefaultDocuments where [Server name] = " _
                                                    & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                                                    & DBCommon.Quotes(selectedSiteIDs), _applicationWebSiteMDBName) = 0 Then
                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If processStatusUpdater IsNot Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    repID = "160"
                    ' Example: with "tblApplicationDefaultDocuments" (30 characters), the where
                    ' text begins at character 55.
                    _currentQuery = "Select distinct " & selectedfield & " from " & tableName & " where [Server name] = " & DBCommon.Quotes(_serverName) & " AND [Site Index] = " & DBCommon.Quotes(selectedSiteIDs)
                    If DBCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DBCommon.Quotes(repID) & " AND [Report Type] = " & DBCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                        DBCommon.ReadRecord("Select distinct " & selectedfield & " from tblApplicationDefaultDocuments where [Server name] = " _
                                                                       & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                                                                       & DBCommon.Quotes(selectedSiteIDs), datagrid, _applicationWebSiteMDBName)
                        resultQuery = _currentQuery
                    Else
                        Dim resultConditionQuery As String = ""
                        If GetFilterConditionforQuickFilterORAdvancedfilter(repID, "0", _currentQuery, resultConditionQuery) Then
                            resultQuery = resultConditionQuery
                            DBCommon.ReadRecord(resultQuery, datagrid, _applicationWebSiteMDBName)
                        End If
                    End If
                    bottomtabVisible = False
                ' The collection count and the unfiltered read both name
                ' tblApplicationDirectoryBrowsing.
                Case "Directory Browsing"
                    ' Directory Browsing is a single-table tab, report 161.
                    If DBCommon.NumberOfRecords("select distinct count(*) from tblApplicationDirectoryBrowsing where [Server name] = " _
                                                    & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                                                    & DBCommon.Quotes(selectedSiteIDs), _applicationWebSiteMDBName) = 0 Then
                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If processStatusUpdater IsNot Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Report 161 keys this tab's saved filter in IISGlobalDatabase.mdb.
                    repID = "161"
                    ' The same query as the other tabs, split across lines; the where text must
                    ' stay in lower case because it is searched for after the Select.
                    _currentQuery = "Select distinct " & selectedfield & " from " & tableName & " where [Server name] = " _
                                                    & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                                                    & DBCommon.Quotes(selectedSiteIDs)
                    ' Example: with "tblApplicationDirectoryBrowsing" (31 characters), the split
                    ' query is the same text as a one-line one, and "where" is at character 56.
                    If DBCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DBCommon.Quotes(repID) & " AND [Report Type] = " & DBCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                        DBCommon.ReadRecord("Select distinct " & selectedfield & " from tblApplicationDirectoryBrowsing where [Server name] = " _
                                                                       & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                                                                       & DBCommon.Quotes(selectedSiteIDs), datagrid, _applicationWebSiteMDBName)
                        resultQuery = _currentQuery
                    Else
                        Dim resultConditionQuery As String = ""
                        If GetFilterConditionforQuickFilterORAdvancedfilter(repID, "0", _currentQuery, resultConditionQuery) Then
                            resultQuery = resultConditionQuery
                            DBCommon.ReadRecord(resultQuery, datagrid, _applicationWebSiteMDBName)
                        End If
                    End If
                    bottomtabVisible = False
                ' Two sub-tabs, "General" and "Error Page", under reports 162 and 163.
                ' bottomtabVisible is not touched here.
                Case "Error Page"
                    ' Error Page has sub-tabs, and one of them shares the caption of the top tab.
                    _bottomSelectedTabName = bottomSelectedTabName
                    ' The feature settings table alone decides whether collection runs for both
                    ' Error Page sub-tabs.
                    If DBCommon.NumberOfRecords("select distinct count(*) from tblApplicationErrorPageFeatureSettings where [Server name] = " _
                                                    & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                                                    & DBCommon.Quotes(selectedSiteIDs), _applicationWebSiteMDBName) = 0 Then
                        ' Started for both Error Page sub-tabs whenever the feature settings table
                        ' is empty, even when the error pages sub-tab is the one being shown.
                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If processStatusUpdater IsNot Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' This "General" is the Error Page sub-tab, not the top General tab. It is
                    ' told apart only by being inside this case, and it has its own report 162 and
                    ' table.
                    If _bottomSelectedTabName = "General" Then
                        ' Tested before "Error Page", and only inside this case, so the same
                        ' "General" caption cannot pick up the top tab's report 145.
                        repID = "162"
                        ' Example: with "tblApplicationErrorPageFeatureSettings" (38 characters),
                        ' "where" starts at character 63.
                        _currentQuery = "Select distinct " & selectedfield & " from " & tableName & " where [Server name] = " & DBCommon.Quotes(_serverName) & " AND [Site Index] = " & DBCommon.Quotes(selectedSiteIDs)
                        If DBCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DBCommon.Quotes(repID) & " AND [Report Type] = " & DBCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            DBCommon.ReadRecord("Select distinct " & selectedfield & " from tblApplicationErrorPageFeatureSettings where [Server name] = " _
                                                                         & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                                                                         & DBCommon.Quotes(selectedSiteIDs), datagrid, _applicationWebSiteMDBName)
                            resultQuery = _currentQuery
                        Else
                            Dim resultConditionQuery As String = ""
                            If GetFilterConditionforQuickFilterORAdvancedfilter(repID, "0", _currentQuery, resultConditionQuery) Then
                                resultQuery = resultConditionQuery
                                DBCommon.ReadRecord(resultQuery, datagrid, _applicationWebSiteMDBName)
                            End If
                        End If
                    ElseIf _bottomSelectedTabName = "Error Page" Then
                        ' The "Error Page" sub-tab reads tblApplicationErrorPages under report
                        ' 163, separate from the feature settings sub-tab.
                        repID = "163"
                        ' Example: with "tblApplicationErrorPages" (24 characters), "where" starts
                        ' at character 49 of this query.
                        _currentQuery = "Select distinct " & selectedfield & " from " & tableName & " where [Server name] = " & DBCommon.Quotes(_serverName) & " AND [Site Index] = " & DBCommon.Quotes(selectedSiteIDs)
                        If DBCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DBCommon.Quotes(repID) & " AND [Report Type] = " & DBCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            DBCommon.ReadRecord("Select distinct " & selectedfield & " from tblApplicationErrorPages where [Server name] = " _
                                                                         & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                                                                         & DBCommon.Quotes(selectedSiteIDs), datagrid, _applicationWebSiteMDBName)
                            resultQuery = _currentQuery
                        Else
                            Dim resultConditionQuery As String = ""
                            If GetFilterConditionforQuickFilterORAdvancedfilter(repID, "0", _currentQuery, resultConditionQuery) Then
                                resultQuery = resultConditionQuery
                                DBCommon.ReadRecord(resultQuery, datagrid, _applicationWebSiteMDBName)
                            End If
                        End If
                    End If
                ' Report 164. The count and the read name the same table,
                ' tblApplicationFailedRequestTracing.
                Case "Failed Request Tracing"
                    ' Failed Request Tracing is a single-table tab, report 164.
                    If DBCommon.NumberOfRecords("select distinct count(*) from tblApplicationFailedRequestTracing where [Server name] = " _
                                                    & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                                                    & DBCommon.Quotes(selectedSiteIDs), _applicationWebSiteMDBName) = 0 Then
                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If processStatusUpdater IsNot Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    repID = "164"
                    ' Example: with "tblApplicationFailedRequestTracing" (34 characters), the
                    ' where text starts at character 59.
                    _currentQuery = "Select distinct " & selectedfield & " from " & tableName & " where [Server name] = " & DBCommon.Quotes(_serverName) & " AND [Site Index] = " & DBCommon.Quotes(selectedSiteIDs)
                    If DBCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DBCommon.Quotes(repID) & " AND [Report Type] = " & DBCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                        DBCommon.ReadRecord("Select distinct " & selectedfield & " from tblApplicationFailedRequestTracing where [Server name] = " _
                                                                           & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                                                                           & DBCommon.Quotes(selectedSiteIDs), datagrid, _applicationWebSiteMDBName)
                        resultQuery = _currentQuery
                    Else
                        Dim resultConditionQuery As String = ""
                        If GetFilterConditionforQuickFilterORAdvancedfilter(repID, "0", _currentQuery, resultConditionQuery) Then
                            resultQuery = resultConditionQuery
                            DBCommon.ReadRecord(resultQuery, datagrid, _applicationWebSiteMDBName)
                        End If
                    End If
                    bottomtabVisible = False
                ' Two sub-tabs under reports 165 and 166. The sub-tab captioned like the top tab
                ' is matched only inside this case.
                Case "Handler Mappings"
                    ' Handler Mappings has a Permission sub-tab and a sub-tab with the same
                    ' caption as the top tab.
                    _bottomSelectedTabName = bottomSelectedTabName
                    ' The permissions table alone decides whether collection runs for both Handler
                    ' Mappings sub-tabs.
                    If DBCommon.NumberOfRecords("select count(*) from tblApplicationHandlerMapPermissions where [Server name] = " _
                                                    & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                                                    & DBCommon.Quotes(selectedSiteIDs), _applicationWebSiteMDBName) = 0 Then
                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If processStatusUpdater IsNot Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Permission is tested first. Its table is the one whose count decides
                    ' collection for the group.
                    If _bottomSelectedTabName = "Permission" Then
                        repID = "165"
                        ' Example: with "tblApplicationHandlerMapPermissions" (35 characters),
                        ' "where" starts at character 60.
                        _currentQuery = "Select distinct " & selectedfield & " from " & tableName & " where [Server name] = " & DBCommon.Quotes(_serverName) & " AND [Site Index] = " & DBCommon.Quotes(selectedSiteIDs)
                        If DBCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DBCommon.Quotes(repID) & " AND [Report Type] = " & DBCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            DBCommon.ReadRecord("Select distinct " & selectedfield & " from tblApplicationHandlerMapPermissions where [Server name] = " _
                                                                        & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                                                                        & DBCommon.Quotes(selectedSiteIDs), datagrid, _applicationWebSiteMDBName)
                            resultQuery = _currentQuery
                        Else
                            Dim resultConditionQuery As String = ""
                            If GetFilterConditionforQuickFilterORAdvancedfilter(repID, "0", _currentQuery, resultConditionQuery) Then
                                resultQuery = resultConditionQuery
                                DBCommon.ReadRecord(resultQuery, datagrid, _applicationWebSiteMDBName)
                            End If
                        End If
                    ElseIf _bottomSelectedTabName = "Handler Mappings" Then
                        ' The "Handler Mappings" sub-tab reads tblApplicationHandlerMappings under
                        ' report 166.
                        repID = "166"
                        ' Example: with "tblApplicationHandlerMappings" (29 characters), "where"
                        ' is at character 54.
                        _currentQuery = "Select distinct " & selectedfield & " from " & tableName & " where [Server name] = " & DBCommon.Quotes(_serverName) & " AND [Site Index] = " & DBCommon.Quotes(selectedSiteIDs)
                        If DBCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DBCommon.Quotes(repID) & " AND [Report Type] = " & DBCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            DBCommon.ReadRecord("Select distinct " & selectedfield & " from tblApplicationHandlerMappings where [Server name] = " _
                                                                           & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                                                                           & DBCommon.Quotes(selectedSiteIDs), datagrid, _applicationWebSiteMDBName)
                            resultQuery = _currentQuery
                        Else
                            Dim resultConditionQuery As String = ""
                            If GetFilterConditionforQuickFilterORAdvancedfilter(repID, "0", _currentQuery, resultConditionQuery) Then
                                resultQuery = resultConditionQuery
                                DBCommon.ReadRecord(resultQuery, datagrid, _applicationWebSiteMDBName)
                            End If
                        End If
                    End If
                ' Two sub-tabs under reports 167 and 168. As with the other sub-tab groups,
                ' bottomtabVisible keeps the caller's value.
                Case "HTTP Response Headers"
                    ' HTTP Response Headers has a Common Headers sub-tab and a sub-tab with the
                    ' same caption as the top tab.
                    _bottomSelectedTabName = bottomSelectedTabName
                    ' The common headers table alone decides whether collection runs for both
                    ' header sub-tabs.
                    If DBCommon.NumberOfRecords("select distinct count(*) from tblApplicationCommonHTTPResponseHeaders where [Server name] = " _
                                                    & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                                                    & DBCommon.Quotes(selectedSiteIDs), _applicationWebSiteMDBName) = 0 Then
                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If processStatusUpdater IsNot Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    If _bottomSelectedTabName = "Common Headers" Then
                        repID = "167"
                        ' Example: with "tblApplicationCommonHTTPResponseHeaders" (39 characters),
                        ' "where" starts at character 64.
                        _currentQuery = "Select distinct " & selectedfield & " from " & tableName & " where [Server name] = " & DBCommon.Quotes(_serverName) & " AND [Site Index] = " & DBCommon.Quotes(selectedSiteIDs)
                        If DBCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DBCommon.Quotes(repID) & " AND [Report Type] = " & DBCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            DBCommon.ReadRecord("Select distinct " & selectedfield & " from tblApplicationCommonHTTPResponseHeaders where [Server name] = " _
                                                                         & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                                                                         & DBCommon.Quotes(selectedSiteIDs), datagrid, _applicationWebSiteMDBName)
                            resultQuery = _currentQuery
                        Else
                            Dim resultConditionQuery As String = ""
                            If GetFilterConditionforQuickFilterORAdvancedfilter(repID, "0", _currentQuery, resultConditionQuery) Then
                                resultQuery = resultConditionQuery
                                DBCommon.ReadRecord(resultQuery, datagrid, _applicationWebSiteMDBName)
                            End If
                        End If
                    ElseIf _bottomSelectedTabName = "HTTP Response Headers" Then
                        ' The "HTTP Response Headers" sub-tab reads
                        ' tblApplicationHTTPResponseHeaders under report 168.
                        repID = "168"
                        ' Example: with "tblApplicationHTTPResponseHeaders" (33 characters),
                        ' "where" is at character 58 of this query.
                        _currentQuery = "Select distinct " & selectedfield & " from " & tableName & " where [Server name] = " & DBCommon.Quotes(_serverName) & " AND [Site Index] = " & DBCommon.Quotes(selectedSiteIDs)
                        If DBCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DBCommon.Quotes(repID) & " AND [Report Type] = " & DBCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            DBCommon.ReadRecord("Select distinct " & selectedfield & " from tblApplicationHTTPResponseHeaders where [Server name] = " _
                                                                           & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                                                                           & DBCommon.Quotes(selectedSiteIDs), datagrid, _applicationWebSiteMDBName)
                            resultQuery = _currentQuery
                        Else
                            Dim resultConditionQuery As String = ""
                            If GetFilterConditionforQuickFilterORAdvancedfilter(repID, "0", _currentQuery, resultConditionQuery) Then
                                resultQuery = resultConditionQuery
                                DBCommon.ReadRecord(resultQuery, datagrid, _applicationWebSiteMDBName)
                            End If
                        End If
                    End If
                ' A single-table tab under report 169 that hides the bottom strip, like the other
                ' single-table tabs.
                Case "MIME Types"
                    ' The table name is spelled tblApplicationMIMETypePropeties, and the count and
                    ' the read must both use that spelling.
                    If DBCommon.NumberOfRecords("select distinct count(*) from tblApplicationMIMETypePropeties where [Server name] = " _
                                                 & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                                                 & DBCommon.Quotes(selectedSiteIDs), _applicationWebSiteMDBName) = 0 Then
                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If processStatusUpdater IsNot Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    repID = "169"
                    ' Example: with tableName "tblApplicationMIMETypePropeties" (31 characters,
                    ' spelled as the table is), "where" starts at character 56.
                    _currentQuery = "Select distinct " & selectedfield & " from " & tableName & " where [Server name] = " & DBCommon.Quotes(_serverName) & " AND [Site Index] = " & DBCommon.Quotes(selectedSiteIDs)
                    If DBCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DBCommon.Quotes(repID) & " AND [Report Type] = " & DBCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                        DBCommon.ReadRecord("Select distinct " & selectedfield & " from tblApplicationMIMETypePropeties where [Server name] = " _
                                                                     & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                                                                     & DBCommon.Quotes(selectedSiteIDs), datagrid, _applicationWebSiteMDBName)
                        resultQuery = _currentQuery
                    Else
                        Dim resultConditionQuery As String = ""
                        If GetFilterConditionforQuickFilterORAdvancedfilter(repID, "0", _currentQuery, resultConditionQuery) Then
                            resultQuery = resultConditionQuery
                            DBCommon.ReadRecord(resultQuery, datagrid, _applicationWebSiteMDBName)
                        End If
                    End If
                    bottomtabVisible = False
                ' The count and the read both name tblApplicationModuleCollection, under report
                ' 170.
                Case "Modules"
                    ' Modules is a single-table tab, report 170.
                    If DBCommon.NumberOfRecords("select distinct count(*) from tblApplicationModuleCollection where [Server name] = " _
                                                 & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                                                 & DBCommon.Quotes(selectedSiteIDs), _applicationWebSiteMDBName) = 0 Then
                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If processStatusUpdater IsNot Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    repID = "170"
                    ' Example: with "tblApplicationModuleCollection" (30 characters), the where
                    ' text begins at character 55.
                    _currentQuery = "Select distinct " & selectedfield & " from " & tableName & " where [Server name] = " & DBCommon.Quotes(_serverName) & " AND [Site Index] = " & DBCommon.Quotes(selectedSiteIDs)
                    If DBCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DBCommon.Quotes(repID) & " AND [Report Type] = " & DBCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                        DBCommon.ReadRecord("Select distinct " & selectedfield & " from tblApplicationModuleCollection where [Server name] = " _
                                                                      & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                                                                      & DBCommon.Quotes(selectedSiteIDs), datagrid, _applicationWebSiteMDBName)
                        resultQuery = _currentQuery
                    Else
                        Dim resultConditionQuery As String = ""
                        If GetFilterConditionforQuickFilterORAdvancedfilter(repID, "0", _currentQuery, resultConditionQuery) Then
                            resultQuery = resultConditionQuery
                            DBCommon.ReadRecord(resultQuery, datagrid, _applicationWebSiteMDBName)
                        End If
                    End If
                    bottomtabVisible = False
                ' Two sub-tabs, reports 171 and 172, the highest IDs used in this method.
                Case "Output Caching"
                    ' Output Caching has a Caching General sub-tab and a Caching Profile sub-tab.
                    _bottomSelectedTabName = bottomSelectedTabName
                    ' The caching general table alone decides whether collection runs for both
                    ' caching sub-tabs.
                    If DBCommon.NumberOfRecords("select distinct count(*) from tblApplicationCachingGeneral where [Server name] = " _
                                                 & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                                                 & DBCommon.Quotes(selectedSiteIDs), _applicationWebSiteMDBName) = 0 Then
                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)
                        If processStatusUpdater IsNot Nothing Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Caching General is the sub-tab whose table decides collection for the group,
                    ' so its count and its read agree.
                    If _bottomSelectedTabName = "Caching General" Then
                        repID = "171"
                        ' Example: with "tblApplicationCachingGeneral" (28 characters), "where" is
                        ' at character 53.
                        _currentQuery = "Select distinct " & selectedfield & " from " & tableName & " where [Server name] = " & DBCommon.Quotes(_serverName) & " AND [Site Index] = " & DBCommon.Quotes(selectedSiteIDs)
                        If DBCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DBCommon.Quotes(repID) & " AND [Report Type] = " & DBCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            DBCommon.ReadRecord("Select distinct " & selectedfield & " from tblApplicationCachingGeneral where [Server name] = " _
                                                                           & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                                                                           & DBCommon.Quotes(selectedSiteIDs), datagrid, _applicationWebSiteMDBName)
                            resultQuery = _currentQuery
                        Else
                            Dim resultConditionQuery As String = ""
                            If GetFilterConditionforQuickFilterORAdvancedfilter(repID, "0", _currentQuery, resultConditionQuery) Then
                                resultQuery = resultConditionQuery
                                DBCommon.ReadRecord(resultQuery, datagrid, _applicationWebSiteMDBName)
                            End If
                        End If
                    ElseIf _bottomSelectedTabName = "Caching Profile" Then
                        ' Caching Profile reads tblApplicationCachingProfile under report 172.
                        repID = "172"
                        ' Example: with "tblApplicationCachingProfile" (28 characters), "where"
                        ' also starts at character 53.
                        _currentQuery = "Select distinct " & selectedfield & " from " & tableName & " where [Server name] = " & DBCommon.Quotes(_serverName) & " AND [Site Index] = " & DBCommon.Quotes(selectedSiteIDs)
                        If DBCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & DBCommon.Quotes(repID) & " AND [Report Type] = " & DBCommon.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            DBCommon.ReadRecord("Select distinct " & selectedfield & " from tblApplicationCachingProfile where [Server name] = " _
                                                                           & DBCommon.Quotes(_serverName) & " AND [Site Index] = " _
                                                                           & DBCommon.Quotes(selectedSiteIDs), datagrid, _applicationWebSiteMDBName)
                            resultQuery = _currentQuery
                        Else
                            Dim resultConditionQuery As String = ""
                            If GetFilterConditionforQuickFilterORAdvancedfilter(repID, "0", _currentQuery, resultConditionQuery) Then
                                resultQuery = resultConditionQuery
                                DBCommon.ReadRecord(resultQuery, datagrid, _applicationWebSiteMDBName)
                            End If
                        End If
                    End If
            End Select
            ' Taken from the same DataBase instance the queries ran on, once they have run.
            _currentDBName = DBCommon._currentMDB
            ' Taken from _currentQuery after the Select, so it reflects the last branch that built
            ' one. If no branch ran, it is whatever _currentQuery already held.
            Dim whereClause As String = _currentQuery
            ' Keeps the text from the first "where" to the end. For "Select distinct * from tblX
            ' where [Server name] = ..." InStr gives 29, so Mid returns "where [Server name] =
            ' ...". tableName must not contain "where", or the cut starts inside it. If
            ' _currentQuery has no "where", InStr gives 0, Mid raises, and the call ends in the
            ' Catch below.
            whereClause = Mid(whereClause, InStr(whereClause, "where"))
            ' The base query is returned without the saved filter; resultQuery carries the
            ' filtered form when a filter was applied.
            currentQuery = _currentQuery
            ' Returned as read from DBCommon._currentMDB after every query of this call has run.
            ' This method does not set that value itself.
            currentDBName = _currentDBName
            ' Returns the caller's tableName, the same table _currentQuery was built on.
            tableNameforSelectedField = tableName
            ' Empty when an unknown sub-tab was selected.
            reportID = repID
            ' The same class field used in every where clause of this call, so a refresh by server
            ' name matches the rows just shown.
            refreshServerName = _serverName
            ' Comes from _currentQuery, so it holds only the server and site conditions and never
            ' the saved filter's conditions.
            advancedFilterWhereClause = whereClause
            ' Reached only when nothing above threw. On failure, the field keeps whatever value it
            ' holds at that point.
            _SelectedWebsiteID = selectedSiteIDs
            ' Only drops the reference; nothing is closed here.
            DBCommon = Nothing

        Catch ex As Exception
            ' Logged under "WebSites" with this method's name and is not rethrown. Outputs
            ' assigned before the failure keep their new values, and the rest keep what the caller
            ' passed in.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            ' Runs whether the failure came before or during the Select, so the local is released
            ' on both paths. If StartProcess itself throws, the clearing of processStatusUpdater
            ' after it is skipped, and that class field keeps the instance.
            DBCommon = Nothing
        End Try
    End Sub

#End Region

#End Region

End Class

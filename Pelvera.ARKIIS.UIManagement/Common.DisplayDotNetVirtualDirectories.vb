Imports Pelvera.ARKIIS.Common
Imports System.IO
Imports Microsoft.Win32
Imports System.Security.Permissions
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Reflection

Imports System.Windows.Forms

Imports Pelvera.Office.Application.UI

Partial Public Class Common
    Implements ISchedule
    Implements ICustomReports
    Implements IDisposable


    ''' <summary>
    ''' Fills the grid with the ASP.NET settings of one site for the chosen top tab and, for
    ''' Compilation and Providers, the chosen bottom tab. If the table holds no rows for the server
    ''' and site, it first runs a load. A saved quick or advanced filter for the report replaces the
    ''' plain query when one exists. Results go back through the ByRef parameters. The caller's
    ''' ByRef values survive in two cases: when an exception is caught before the final assignments,
    ''' and when a filter could not be built.
    ''' </summary>
    Public Sub DisplayDotNetVirtualDirectories(ByVal activeForm As Object, ByVal serverName As String, ByVal topselectedTabName As String, ByVal bottomSelectedTabName As String, ByVal dirName As String, ByRef IsvirDirectories As Boolean, ByVal MDBName As String, ByVal tableName As String, ByVal datagrid As System.Windows.Forms.DataGridView, ByRef currentQuery As String, ByRef resultQuery As String, ByRef tableNameforSelectedField As String, ByRef currentDBName As String, ByRef reportID As String, ByRef refreshServerName As String, ByRef advancedFilterWhereClause As String, Optional ByRef bottomtabVisible As Boolean = False)
        ' Starts False by the Boolean default. Only the branches that list the whole site set it
        ' True: every root branch and DotNet Users. The directory branches assign False again,
        ' which changes nothing within the call but keeps each branch's result explicit.
        Dim isVirDir As Boolean
        ' A new DataBase is created on every call. The power export and comparison flags set below
        ' therefore never carry over from an earlier call, and every count and grid read in this
        ' method goes through this single instance.
        Dim db As New DataBase
        ' Filled from _SelectedWebsiteID at the start of the Try. It is then used as the [Site
        ' Index] value in every load check, base query and directory query, so all of them
        ' describe the same site.
        Dim selectedWebsiteIndex As String = String.Empty
        Dim sitename As String = String.Empty
        Dim strField As String = String.Empty
        ' Stays at its declared value until a tab case assigns one of "72" to "85". It feeds both
        ' the saved-filter lookup and the reportID output, so a path that never assigns it passes
        ' the declared value to both.
        Dim reportNumber As String = String.Empty
        ' Declared without a value. Each filter branch sets it to "" just before
        ' GetFilterConditionforQuickFilterORAdvancedfilter fills it, and it is read only after
        ' that call returns True.
        Dim filterCondition As String
        Try
            ' Cleared on every call because only Compilation and Providers set it. Other tabs must
            ' not leave the previous call's bottom tab in the shared field.
            _bottomSelectedTabName = ""
            ' The Select Case below tests this shared field rather than the parameter. Other
            ' members that read _topSelectedTabName then see the tab this call acted on, even when
            ' no case matched.
            _topSelectedTabName = topselectedTabName
            ' The site is taken from the shared selection, not from a parameter. It is written
            ' back unchanged at the end.
            selectedWebsiteIndex = _SelectedWebsiteID

            ' Every root test and every [Directory Name] condition below uses this local copy. The
            ' dirName parameter is not read again.
            Dim dirname1 As String = dirName
            ' Stored in the shared field before any query is built, because the load checks, the
            ' queries and the refreshServerName output all read _serverName rather than the
            ' parameter.
            _serverName = serverName
            ' Kept in the shared field for other members. The counts and reads in this method pass
            ' the MDBName parameter directly, and the saved-filter lookups go to the global
            ' database instead.
            _MDBName = MDBName
            ' Every query below selects all columns with DISTINCT. Duplicate rows in the table
            ' therefore show once in the grid.
            strField = "*"
            ' Power export wins over comparison reports when both are set. Otherwise both flags
            ' are cleared on db. This must run before the first NumberOfRecords or ReadRecord
            ' call, because every read below goes through the same db instance.
            If ISPowerExport = True Then
                ' The export path comes from the shared _applicationPathforPowerExport. When both
                ' modes are on, this branch runs alone, so the comparison flag and path are never
                ' assigned on this db.
                db.ISPowerExport = True
                db.PowerExportPath = _applicationPathforPowerExport
            ElseIf IsComparisonReports = True Then
                ' Reached only when ISPowerExport is False, so comparison mode sets only its own
                ' flag and path and leaves the export members as the new instance has them.
                db.IsComparisonReports = True
                db.ComparisonReportsPath = _referenceapplicationPathforComparisonReports
            Else
                ' In the plain case both flags are set False explicitly, so neither mode can
                ' affect where the counts and reads below go.
                db.ISPowerExport = False
                db.IsComparisonReports = False
            End If
            ' Select Case matches exact, case-sensitive strings. A tab name that matches no case
            ' leaves the grid untouched, while the ByRef outputs are still assigned from the
            ' shared fields below.
            Select Case _topSelectedTabName

                ' Compilation is split by bottom tab into General, Batch and Behavior, with report
                ' numbers "72", "73" and "74". The bottom tab is stored here so the shared field
                ' reflects it.
                Case "Compilation"

                    ' Stored before the load check so that the nested Select Case reads the shared
                    ' field. Compilation never assigns bottomtabVisible, so the caller's value
                    ' comes back unchanged, as it does for Providers.
                    _bottomSelectedTabName = bottomSelectedTabName
                    ' The count has no directory condition. A load starts only when the site has
                    ' no rows at all in this table, not when the selected directory alone has
                    ' none.
                    If db.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex) & "", MDBName) = 0 Then

                        ' The updater goes into the shared processStatusUpdater field, not a
                        ' local, so other members of the class can reach it while StartProcess
                        ' runs. isCanceled is not read again in this method. The grid query below
                        ' runs whatever that flag holds after the load.
                        processStatusUpdater = New ProcessStatusUpdater(True)
                        ' Cleared before starting so that a cancel from an earlier run does not
                        ' stop this one.
                        isCanceled = False
                        ' The load runs before any query is built. The grid below then reads rows
                        ' this run may just have written.
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)

                        ' The Nothing test means the field is cleared the same way whether or not
                        ' StartProcess already emptied it. In both cases no updater object stays
                        ' referenced after this block.
                        If Not (processStatusUpdater Is Nothing) Then
                            ' The field is dropped once StartProcess returns, so the next load
                            ' creates a fresh updater.
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' An unmatched bottom tab sets no report number and loads nothing.
                    ' _currentQuery then keeps whatever an earlier call left in it.
                    Select Case _bottomSelectedTabName
                        Case "General"
                            ' Worked example: top tab "Compilation", bottom tab "General", dirName
                            ' "Virtual Directories" and TreeviewImageKey "Virtual Directories"
                            ' take the root branch under report "72". With the same dirName and
                            ' any other image key, the directory branch runs and filters on
                            ' [Directory Name] = "Virtual Directories".
                            reportNumber = "72"
                            ' Both the directory name and the tree image key must equal "Virtual
                            ' Directories" to treat the node as the root. That case lists every
                            ' directory of the site and sets isVirDir True. Any other node is
                            ' limited to its own [Directory Name] and sets isVirDir False.
                            If dirname1 = "Virtual Directories" And TreeviewImageKey = "Virtual Directories" Then
                                ' _currentQuery always holds the unfiltered base query. The
                                ' filter, when used, is built from it, and the caller receives it
                                ' as currentQuery.
                                _currentQuery = "Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex)
                                ' Saved filters live in the global database, not in MDBName. They
                                ' are keyed by report number with report type "0". Zero rows means
                                ' no filter, so the plain query is read.
                                If db.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & db.Quotes(reportNumber) & " AND [Report Type] = " & db.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                    ' This read repeats the text of _currentQuery instead of
                                    ' passing the field. An edit to the base query must be made in
                                    ' both places, or the grid and the currentQuery output will
                                    ' describe different rows.
                                    db.ReadRecord("Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex), datagrid, MDBName, False, False)
                                    ' True here tells the caller that the grid holds every
                                    ' directory of the site, not one directory's rows.
                                    isVirDir = True
                                    ' Without a filter the result query and the base query are the
                                    ' same text.
                                    resultQuery = _currentQuery
                                Else
                                    ' The empty start value means that, when the call returns
                                    ' True, filterCondition holds only what the filter builder
                                    ' wrote.
                                    filterCondition = ""
                                    ' The filter text comes back through filterCondition. On False
                                    ' the grid is not reloaded, resultQuery keeps the caller's
                                    ' value and isVirDir stays False.
                                    If GetFilterConditionforQuickFilterORAdvancedfilter(reportNumber, "0", _currentQuery, filterCondition) = True Then
                                        ' From here the caller receives two different texts:
                                        ' currentQuery without the saved filter, and resultQuery
                                        ' with it.
                                        resultQuery = filterCondition
                                        ' The filter builder's output is passed to ReadRecord in
                                        ' the same position as the full Select statements
                                        ' elsewhere. Whatever
                                        ' GetFilterConditionforQuickFilterORAdvancedfilter returns
                                        ' through filterCondition must therefore be a complete
                                        ' query against MDBName, not only a condition.
                                        db.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                        ' Set only after the filtered read, so a failed filter
                                        ' build leaves isVirDir False even at the root node.
                                        isVirDir = True
                                    End If
                                End If
                            Else
                                ' Same as the root branch but limited to the selected directory.
                                ' The directory condition is part of _currentQuery, so a saved
                                ' filter is applied on top of it.
                                _currentQuery = "Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex) & " AND [Directory Name] = " & db.Quotes(dirname1)
                                ' The lookup is keyed only by report number and type, not by
                                ' server, site or directory. One saved filter per report therefore
                                ' covers every directory view of every site, and the directory
                                ' condition reaches the filter only through _currentQuery.
                                If db.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & db.Quotes(reportNumber) & " AND [Report Type] = " & db.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                    ' Same text as the _currentQuery built just above. Both must
                                    ' change together, as in the root branch.
                                    db.ReadRecord("Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex) & " AND [Directory Name] = " & db.Quotes(dirname1), datagrid, MDBName, False, False)
                                    isVirDir = False
                                    ' resultQuery and currentQuery end up equal on this unfiltered
                                    ' directory path, so the caller cannot tell the views apart by
                                    ' comparing them.
                                    resultQuery = _currentQuery
                                Else
                                    filterCondition = ""
                                    ' On False, _currentQuery already holds this directory's base
                                    ' query while the grid still shows earlier rows. At the end,
                                    ' currentQuery and advancedFilterWhereClause still take this
                                    ' new query and reportID takes "72", even though the grid was
                                    ' not reloaded.
                                    If GetFilterConditionforQuickFilterORAdvancedfilter(reportNumber, "0", _currentQuery, filterCondition) = True Then
                                        resultQuery = filterCondition
                                        db.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                        isVirDir = False
                                    End If
                                End If
                            End If
                        ' Batch repeats the General steps with report number "73".
                        Case "Batch"
                            ' Batch is report "73". The lookup matches the report number exactly,
                            ' so a filter saved under "72" for General has no effect here.
                            reportNumber = "73"
                            ' Example: dirName "/app1" with any image key takes the directory
                            ' branch with [Directory Name] = "/app1". Only the pair "Virtual
                            ' Directories" / "Virtual Directories" lists every directory. And
                            ' evaluates both sides, which has no effect with plain string
                            ' comparisons.
                            If dirname1 = "Virtual Directories" And TreeviewImageKey = "Virtual Directories" Then
                                _currentQuery = "Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex)
                                If db.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & db.Quotes(reportNumber) & " AND [Report Type] = " & db.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                    ' Unfiltered root read for report "73", identical in text to
                                    ' _currentQuery above.
                                    db.ReadRecord("Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex), datagrid, MDBName, False, False)
                                    isVirDir = True
                                    resultQuery = _currentQuery
                                Else
                                    filterCondition = ""
                                    ' Returns False when no filter query could be built. In that
                                    ' case nothing below in this branch runs, and the grid keeps
                                    ' whatever it showed before this call.
                                    If GetFilterConditionforQuickFilterORAdvancedfilter(reportNumber, "0", _currentQuery, filterCondition) = True Then
                                        resultQuery = filterCondition
                                        db.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                        isVirDir = True
                                    End If
                                End If
                            Else
                                ' The directory condition is added last, after server and site.
                                ' The where clause cut at the end then carries all three
                                ' conditions for a directory view.
                                _currentQuery = "Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex) & " AND [Directory Name] = " & db.Quotes(dirname1)
                                If db.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & db.Quotes(reportNumber) & " AND [Report Type] = " & db.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                    ' Unfiltered directory read for report "73". It must stay
                                    ' equal to _currentQuery above for the outputs to match the
                                    ' grid.
                                    db.ReadRecord("Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex) & " AND [Directory Name] = " & db.Quotes(dirname1), datagrid, MDBName, False, False)
                                    isVirDir = False
                                    resultQuery = _currentQuery
                                Else
                                    filterCondition = ""
                                    If GetFilterConditionforQuickFilterORAdvancedfilter(reportNumber, "0", _currentQuery, filterCondition) = True Then
                                        resultQuery = filterCondition
                                        ' Filtered directory read. The rows depend on how the
                                        ' builder combined the saved filter with the directory
                                        ' query passed in.
                                        db.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                        isVirDir = False
                                    End If
                                End If
                            End If
                        ' Behavior repeats the General steps with report number "74".
                        Case "Behavior"
                            ' Behavior is report "74", the last of the three Compilation reports.
                            ' Each bottom tab keeps its own saved filter.
                            reportNumber = "74"
                            If dirname1 = "Virtual Directories" And TreeviewImageKey = "Virtual Directories" Then
                                ' Root base query for report "74". It does not depend on the
                                ' bottom tab, so General, Batch and Behavior read the same rows
                                ' from tableName unless their saved filters differ.
                                _currentQuery = "Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex)
                                If db.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & db.Quotes(reportNumber) & " AND [Report Type] = " & db.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                    db.ReadRecord("Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex), datagrid, MDBName, False, False)
                                    isVirDir = True
                                    resultQuery = _currentQuery
                                Else
                                    filterCondition = ""
                                    ' The same _currentQuery text is passed to the builder for
                                    ' each Compilation bottom tab. Only reportNumber selects which
                                    ' saved filter is applied.
                                    If GetFilterConditionforQuickFilterORAdvancedfilter(reportNumber, "0", _currentQuery, filterCondition) = True Then
                                        resultQuery = filterCondition
                                        db.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                        isVirDir = True
                                    End If
                                End If
                            Else
                                ' Directory base query for report "74". In the Compilation block,
                                ' only the report number and the saved filter differ between
                                ' bottom tabs.
                                _currentQuery = "Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex) & " AND [Directory Name] = " & db.Quotes(dirname1)
                                If db.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & db.Quotes(reportNumber) & " AND [Report Type] = " & db.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                    db.ReadRecord("Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex) & " AND [Directory Name] = " & db.Quotes(dirname1), datagrid, MDBName, False, False)
                                    isVirDir = False
                                    resultQuery = _currentQuery
                                Else
                                    filterCondition = ""
                                    If GetFilterConditionforQuickFilterORAdvancedfilter(reportNumber, "0", _currentQuery, filterCondition) = True Then
                                        resultQuery = filterCondition
                                        db.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                        isVirDir = False
                                    End If
                                End If
                            End If
                    End Select

                ' Globalization has no bottom tab, so bottomtabVisible is cleared. The report
                ' number is set before the load check here; that order has no effect on the load.
                Case "Globalization"

                    ' Report numbers run from "72" to "85", and each is used by exactly one case
                    ' in this method. Globalization is "75".
                    reportNumber = "75"
                    ' Every tab without a bottom tab clears the caller's flag through this ByRef
                    ' parameter. Compilation and Providers leave it as passed.
                    bottomtabVisible = False
                    ' Same load check as Compilation: it runs only when the site has no rows in
                    ' this table.
                    If db.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex) & "", MDBName) = 0 Then

                        ' Each load creates a fresh updater. The earlier one was dropped when its
                        ' own StartProcess call returned.
                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        ' StartProcess is called with the caller's form and no further data, so it
                        ' takes the server, site and database from the shared fields set above.
                        ' That is why _serverName and _MDBName are stored before any load.
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)

                        If Not (processStatusUpdater Is Nothing) Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Same root and directory split as Compilation, with report number "75".
                    If dirname1 = "Virtual Directories" And TreeviewImageKey = "Virtual Directories" Then
                        ' Root base query for Globalization, built only after the load so that it
                        ' reads the rows just written.
                        _currentQuery = "Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex)
                        ' Counted in the global database whatever ISPowerExport or
                        ' IsComparisonReports chose for db, because the database name is passed
                        ' explicitly.
                        If db.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & db.Quotes(reportNumber) & " AND [Report Type] = " & db.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            db.ReadRecord("Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex), datagrid, MDBName, False, False)
                            isVirDir = True
                            resultQuery = _currentQuery
                        Else
                            filterCondition = ""
                            If GetFilterConditionforQuickFilterORAdvancedfilter(reportNumber, "0", _currentQuery, filterCondition) = True Then
                                ' When a filter exists and builds, the grid shows only its rows
                                ' and resultQuery is the filtered text. currentQuery still returns
                                ' the base query.
                                resultQuery = filterCondition
                                db.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                isVirDir = True
                            End If
                        End If
                    Else
                        ' Example: a tree node named "Default Site/app" gives [Directory Name]
                        ' compared with "Default Site/app". Only rows stored under exactly that
                        ' directory name appear.
                        _currentQuery = "Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex) & " AND [Directory Name] = " & db.Quotes(dirname1)
                        If db.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & db.Quotes(reportNumber) & " AND [Report Type] = " & db.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            db.ReadRecord("Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex) & " AND [Directory Name] = " & db.Quotes(dirname1), datagrid, MDBName, False, False)
                            ' False marks a single-directory view even when the directory rows
                            ' happen to cover the whole site.
                            isVirDir = False
                            resultQuery = _currentQuery
                        Else
                            filterCondition = ""
                            ' A False result here skips the read. reportID is still returned as
                            ' "75" at the end, so the caller sees the report number without
                            ' matching rows in the grid.
                            If GetFilterConditionforQuickFilterORAdvancedfilter(reportNumber, "0", _currentQuery, filterCondition) = True Then
                                resultQuery = filterCondition
                                db.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                isVirDir = False
                            End If
                        End If
                    End If
                ' Profile has a single report, "76". The report number is set after the load
                ' because the load check does not use it.
                Case "Profile"

                    ' Profile clears the bottom tab flag before its load check, in the same order
                    ' as the tabs after it.
                    bottomtabVisible = False
                    If db.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex) & "", MDBName) = 0 Then

                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)

                        If Not (processStatusUpdater Is Nothing) Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Assigned after the load. Nothing between the load check and the filter
                    ' lookup reads reportNumber, so this order matches the other tabs in effect.
                    reportNumber = "76"
                    ' Same root test as every other tab. TreeviewImageKey is a shared member that
                    ' this method reads but never sets.
                    If dirname1 = "Virtual Directories" And TreeviewImageKey = "Virtual Directories" Then
                        _currentQuery = "Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex)
                        If db.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & db.Quotes(reportNumber) & " AND [Report Type] = " & db.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            db.ReadRecord("Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex), datagrid, MDBName, False, False)
                            isVirDir = True
                            ' Unfiltered root view of report "76". resultQuery and currentQuery
                            ' are equal here.
                            resultQuery = _currentQuery
                        Else
                            filterCondition = ""
                            If GetFilterConditionforQuickFilterORAdvancedfilter(reportNumber, "0", _currentQuery, filterCondition) = True Then
                                resultQuery = filterCondition
                                db.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                isVirDir = True
                            End If
                        End If
                    Else

                        ' Profile directory query. The blank line before it has no meaning in the
                        ' code.
                        _currentQuery = "Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex) & " AND [Directory Name] = " & db.Quotes(dirname1)
                        If db.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & db.Quotes(reportNumber) & " AND [Report Type] = " & db.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            db.ReadRecord("Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex) & " AND [Directory Name] = " & db.Quotes(dirname1), datagrid, MDBName, False, False)
                            isVirDir = False
                            resultQuery = _currentQuery
                        Else
                            filterCondition = ""
                            ' Report "76" with a saved filter. The filter is built on top of the
                            ' directory query, so both sets of conditions apply when the builder
                            ' keeps the base text.
                            If GetFilterConditionforQuickFilterORAdvancedfilter(reportNumber, "0", _currentQuery, filterCondition) = True Then
                                resultQuery = filterCondition
                                db.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                isVirDir = False
                            End If
                        End If
                    End If
                ' Trust Levels has a single report, "77". It follows the same load, root and
                ' directory, and filter steps.
                Case "Trust Levels"

                    ' Trust Levels, Application Settings, Connection Strings, Machine Key and
                    ' Pages and Controls differ only in their case string and report number.
                    bottomtabVisible = False
                    ' Only the site's row count in tableName decides the load. Which tab is open
                    ' does not, so an earlier load for another tab that writes to the same table
                    ' can stop this one from running.
                    If db.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex) & "", MDBName) = 0 Then

                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)

                        If Not (processStatusUpdater Is Nothing) Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Trust Levels is report "77".
                    reportNumber = "77"
                    If dirname1 = "Virtual Directories" And TreeviewImageKey = "Virtual Directories" Then
                        _currentQuery = "Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex)
                        If db.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & db.Quotes(reportNumber) & " AND [Report Type] = " & db.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            ' Root read for "77". Like the others, it reads from MDBName through
                            ' db, whichever mode was set at the start.
                            db.ReadRecord("Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex), datagrid, MDBName, False, False)
                            isVirDir = True
                            resultQuery = _currentQuery
                        Else
                            filterCondition = ""
                            ' A filter row for "77" with report type "0" was found. Type "0" is
                            ' the only report type this method ever asks for.
                            If GetFilterConditionforQuickFilterORAdvancedfilter(reportNumber, "0", _currentQuery, filterCondition) = True Then
                                resultQuery = filterCondition
                                db.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                isVirDir = True
                            End If
                        End If
                    Else
                        ' Directory query for "77", limited by dirname1 as well as server and
                        ' site.
                        _currentQuery = "Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex) & " AND [Directory Name] = " & db.Quotes(dirname1)
                        If db.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & db.Quotes(reportNumber) & " AND [Report Type] = " & db.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            db.ReadRecord("Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex) & " AND [Directory Name] = " & db.Quotes(dirname1), datagrid, MDBName, False, False)
                            isVirDir = False
                            resultQuery = _currentQuery
                        Else
                            filterCondition = ""
                            ' A False return leaves resultQuery, the grid and isVirDir as they
                            ' were. Every other output is still assigned after the Select Case.
                            If GetFilterConditionforQuickFilterORAdvancedfilter(reportNumber, "0", _currentQuery, filterCondition) = True Then
                                resultQuery = filterCondition
                                db.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                isVirDir = False
                            End If
                        End If
                    End If
                ' Application Settings has a single report, "78". It follows the same steps as
                ' Trust Levels.
                Case "Application Settings"

                    ' Application Settings follows the single-report pattern with report "78".
                    bottomtabVisible = False
                    If db.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex) & "", MDBName) = 0 Then

                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)

                        If Not (processStatusUpdater Is Nothing) Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Application Settings is report "78".
                    reportNumber = "78"
                    If dirname1 = "Virtual Directories" And TreeviewImageKey = "Virtual Directories" Then
                        ' Root base query for "78". The where clause later cut from it holds only
                        ' the server and site conditions.
                        _currentQuery = "Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex)
                        If db.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & db.Quotes(reportNumber) & " AND [Report Type] = " & db.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            db.ReadRecord("Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex), datagrid, MDBName, False, False)
                            isVirDir = True
                            resultQuery = _currentQuery
                        Else
                            filterCondition = ""
                            ' The builder gets the unfiltered root query for "78" and returns the
                            ' full filtered query through filterCondition.
                            If GetFilterConditionforQuickFilterORAdvancedfilter(reportNumber, "0", _currentQuery, filterCondition) = True Then
                                resultQuery = filterCondition
                                db.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                isVirDir = True
                            End If
                        End If
                    Else
                        ' Directory base query for "78". The where clause later cut from it
                        ' includes the [Directory Name] condition.
                        _currentQuery = "Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex) & " AND [Directory Name] = " & db.Quotes(dirname1)
                        If db.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & db.Quotes(reportNumber) & " AND [Report Type] = " & db.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            db.ReadRecord("Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex) & " AND [Directory Name] = " & db.Quotes(dirname1), datagrid, MDBName, False, False)
                            isVirDir = False
                            resultQuery = _currentQuery
                        Else
                            filterCondition = ""
                            ' Filtered directory view for "78". resultQuery differs from
                            ' currentQuery only on this path and the root filtered path.
                            If GetFilterConditionforQuickFilterORAdvancedfilter(reportNumber, "0", _currentQuery, filterCondition) = True Then
                                resultQuery = filterCondition
                                db.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                isVirDir = False
                            End If
                        End If
                    End If

                ' The case string ends with a space, and Select Case compares exactly. The tab
                ' name passed in must carry the same trailing space for report "79" to load.
                Case "Connection Strings "

                    ' Example: a caller passing "Connection Strings" without the trailing space
                    ' matches no case. Nothing loads, the grid is untouched, reportID gets the
                    ' declared reportNumber, isVirDir comes back False and bottomtabVisible keeps
                    ' the caller's value.
                    bottomtabVisible = False

                    If db.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex) & "", MDBName) = 0 Then

                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)

                        If Not (processStatusUpdater Is Nothing) Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Connection Strings is report "79".
                    reportNumber = "79"
                    If dirname1 = "Virtual Directories" And TreeviewImageKey = "Virtual Directories" Then
                        ' Root base query for "79". It is reached only when the tab name carries
                        ' the trailing space.
                        _currentQuery = "Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex)
                        If db.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & db.Quotes(reportNumber) & " AND [Report Type] = " & db.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            db.ReadRecord("Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex), datagrid, MDBName, False, False)
                            isVirDir = True
                            resultQuery = _currentQuery
                        Else
                            filterCondition = ""
                            ' Saved filter for "79". The lookup uses the number, so the trailing
                            ' space in the tab name does not affect which filter is found.
                            If GetFilterConditionforQuickFilterORAdvancedfilter(reportNumber, "0", _currentQuery, filterCondition) = True Then
                                resultQuery = filterCondition
                                db.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                isVirDir = True
                            End If
                        End If
                    Else
                        ' Directory base query for "79".
                        _currentQuery = "Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex) & " AND [Directory Name] = " & db.Quotes(dirname1)
                        If db.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & db.Quotes(reportNumber) & " AND [Report Type] = " & db.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            db.ReadRecord("Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex) & " AND [Directory Name] = " & db.Quotes(dirname1), datagrid, MDBName, False, False)
                            isVirDir = False
                            resultQuery = _currentQuery
                        Else
                            filterCondition = ""
                            ' Same filter step for a single directory under "79".
                            If GetFilterConditionforQuickFilterORAdvancedfilter(reportNumber, "0", _currentQuery, filterCondition) = True Then
                                resultQuery = filterCondition
                                db.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                isVirDir = False
                            End If
                        End If
                    End If
                ' Machine Key has a single report, "80". It follows the same steps as Trust
                ' Levels.
                Case "Machine Key"

                    ' Machine Key follows the single-report pattern with report "80".
                    bottomtabVisible = False

                    If db.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex) & "", MDBName) = 0 Then

                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)

                        If Not (processStatusUpdater Is Nothing) Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Machine Key is report "80".
                    reportNumber = "80"
                    If dirname1 = "Virtual Directories" And TreeviewImageKey = "Virtual Directories" Then
                        ' Root base query for "80".
                        _currentQuery = "Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex)
                        If db.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & db.Quotes(reportNumber) & " AND [Report Type] = " & db.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            db.ReadRecord("Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex), datagrid, MDBName, False, False)
                            isVirDir = True
                            resultQuery = _currentQuery
                        Else
                            filterCondition = ""
                            ' A filter build for "80" that returns False still leaves
                            ' _currentQuery changed, so the outputs describe this query while the
                            ' grid shows the previous one.
                            If GetFilterConditionforQuickFilterORAdvancedfilter(reportNumber, "0", _currentQuery, filterCondition) = True Then
                                resultQuery = filterCondition
                                db.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                isVirDir = True
                            End If
                        End If
                    Else
                        ' Directory base query for "80".
                        _currentQuery = "Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex) & " AND [Directory Name] = " & db.Quotes(dirname1)
                        If db.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & db.Quotes(reportNumber) & " AND [Report Type] = " & db.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            db.ReadRecord("Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex) & " AND [Directory Name] = " & db.Quotes(dirname1), datagrid, MDBName, False, False)
                            isVirDir = False
                            resultQuery = _currentQuery
                        Else
                            filterCondition = ""
                            ' Same filter step for a single directory under "80".
                            If GetFilterConditionforQuickFilterORAdvancedfilter(reportNumber, "0", _currentQuery, filterCondition) = True Then
                                resultQuery = filterCondition
                                db.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                isVirDir = False
                            End If
                        End If
                    End If

                ' Pages and Controls has a single report, "81". It follows the same steps as Trust
                ' Levels.
                Case "Pages and Controls"

                    ' Pages and Controls follows the single-report pattern with report "81".
                    bottomtabVisible = False
                    If db.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex) & "", MDBName) = 0 Then

                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)

                        If Not (processStatusUpdater Is Nothing) Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Pages and Controls is report "81".
                    reportNumber = "81"
                    If dirname1 = "Virtual Directories" And TreeviewImageKey = "Virtual Directories" Then
                        ' Root base query for "81".
                        _currentQuery = "Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex)
                        If db.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & db.Quotes(reportNumber) & " AND [Report Type] = " & db.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            db.ReadRecord("Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex), datagrid, MDBName, False, False)
                            isVirDir = True
                            resultQuery = _currentQuery
                        Else
                            filterCondition = ""
                            ' Saved filter for "81" on the root view.
                            If GetFilterConditionforQuickFilterORAdvancedfilter(reportNumber, "0", _currentQuery, filterCondition) = True Then
                                resultQuery = filterCondition
                                db.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                isVirDir = True
                            End If
                        End If
                    Else
                        ' Directory base query for "81".
                        _currentQuery = "Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex) & " AND [Directory Name] = " & db.Quotes(dirname1)
                        If db.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & db.Quotes(reportNumber) & " AND [Report Type] = " & db.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            db.ReadRecord("Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex) & " AND [Directory Name] = " & db.Quotes(dirname1), datagrid, MDBName, False, False)
                            isVirDir = False
                            resultQuery = _currentQuery
                        Else
                            filterCondition = ""
                            ' Same filter step for a single directory under "81".
                            If GetFilterConditionforQuickFilterORAdvancedfilter(reportNumber, "0", _currentQuery, filterCondition) = True Then
                                resultQuery = filterCondition
                                db.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                isVirDir = False
                            End If
                        End If
                    End If

                ' Providers uses the bottom tab and leaves bottomtabVisible as the caller passed
                ' it. The load check runs once for the whole tab, before the bottom tab is
                ' examined.
                Case "Providers"

                    ' Stored before the load. Even a bottom tab that reaches Case Else triggers
                    ' the load, since the load check runs ahead of the bottom Select Case.
                    _bottomSelectedTabName = bottomSelectedTabName
                    ' One load check covers all three Providers reports and the Case Else path, so
                    ' switching between them never loads again while the site has rows.
                    If db.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex) & "", MDBName) = 0 Then

                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)

                        If Not (processStatusUpdater Is Nothing) Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    Select Case _bottomSelectedTabName
                        ' DotNet Profile is report "82", with the root and directory split as in
                        ' Compilation.
                        Case "DotNet Profile"
                            ' DotNet Profile is report "82". It is distinct from the top tab
                            ' Profile, which uses "76".
                            reportNumber = "82"
                            If dirname1 = "Virtual Directories" And TreeviewImageKey = "Virtual Directories" Then
                                ' Root base query for "82".
                                _currentQuery = "Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex)
                                If db.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & db.Quotes(reportNumber) & " AND [Report Type] = " & db.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                    db.ReadRecord("Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex), datagrid, MDBName, False, False)
                                    isVirDir = True
                                    resultQuery = _currentQuery
                                Else
                                    filterCondition = ""
                                    ' Saved filter for "82" on the root view.
                                    If GetFilterConditionforQuickFilterORAdvancedfilter(reportNumber, "0", _currentQuery, filterCondition) = True Then
                                        resultQuery = filterCondition
                                        db.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                        isVirDir = True
                                    End If
                                End If
                            Else
                                ' Directory base query for "82".
                                _currentQuery = "Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex) & " AND [Directory Name] = " & db.Quotes(dirname1)
                                If db.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & db.Quotes(reportNumber) & " AND [Report Type] = " & db.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                    db.ReadRecord("Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex) & " AND [Directory Name] = " & db.Quotes(dirname1), datagrid, MDBName, False, False)
                                    isVirDir = False
                                    resultQuery = _currentQuery
                                Else
                                    filterCondition = ""
                                    ' Same filter step for a single directory under "82".
                                    If GetFilterConditionforQuickFilterORAdvancedfilter(reportNumber, "0", _currentQuery, filterCondition) = True Then
                                        resultQuery = filterCondition
                                        db.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                        isVirDir = False
                                    End If
                                End If
                            End If
                        ' DotNet Roles is report "83", with the same steps as DotNet Profile.
                        Case "DotNet Roles"
                            ' DotNet Roles is report "83".
                            reportNumber = "83"
                            If dirname1 = "Virtual Directories" And TreeviewImageKey = "Virtual Directories" Then
                                ' Root base query for "83".
                                _currentQuery = "Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex)
                                If db.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & db.Quotes(reportNumber) & " AND [Report Type] = " & db.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                    db.ReadRecord("Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex), datagrid, MDBName, False, False)
                                    isVirDir = True
                                    resultQuery = _currentQuery
                                Else
                                    filterCondition = ""
                                    ' Saved filter for "83" on the root view.
                                    If GetFilterConditionforQuickFilterORAdvancedfilter(reportNumber, "0", _currentQuery, filterCondition) = True Then
                                        resultQuery = filterCondition
                                        db.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                        isVirDir = True
                                    End If
                                End If
                            Else
                                ' Directory base query for "83".
                                _currentQuery = "Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex) & " AND [Directory Name] = " & db.Quotes(dirname1)
                                If db.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & db.Quotes(reportNumber) & " AND [Report Type] = " & db.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                    db.ReadRecord("Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex) & " AND [Directory Name] = " & db.Quotes(dirname1), datagrid, MDBName, False, False)
                                    isVirDir = False
                                    resultQuery = _currentQuery
                                Else
                                    filterCondition = ""
                                    ' Same filter step for a single directory under "83".
                                    If GetFilterConditionforQuickFilterORAdvancedfilter(reportNumber, "0", _currentQuery, filterCondition) = True Then
                                        resultQuery = filterCondition
                                        db.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                        isVirDir = False
                                    End If
                                End If
                            End If
                        ' DotNet Users is report "84". It always lists the whole site, whatever node
                        ' is selected, and sets isVirDir True.
                        Case "DotNet Users"
                            ' DotNet Users is report "84". Neither dirname1 nor TreeviewImageKey
                            ' is read on this path.
                            reportNumber = "84"
                            ' Example: with dirName "/app1", DotNet Roles filters on [Directory
                            ' Name] = "/app1", while this query still lists the whole site. The
                            ' where clause output then has no directory condition.
                            _currentQuery = "Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex)
                            If db.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & db.Quotes(reportNumber) & " AND [Report Type] = " & db.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                db.ReadRecord("Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex), datagrid, MDBName, False, False)
                                isVirDir = True
                                resultQuery = _currentQuery
                            Else
                                filterCondition = ""
                                ' The filter is built on the site-wide query, so a saved filter
                                ' for "84" cannot narrow to the selected directory unless its own
                                ' conditions do.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(reportNumber, "0", _currentQuery, filterCondition) = True Then
                                    resultQuery = filterCondition
                                    db.ReadRecord(resultQuery, datagrid, MDBName, False, False)

                                    ' Set True even though a directory node may be selected,
                                    ' because the rows cover the whole site.
                                    isVirDir = True
                                End If
                            End If
                        ' Any other bottom tab is limited to the selected directory and sets
                        ' isVirDir False. No report number is assigned here.
                        Case Else
                            ' The directory condition is always applied here, with no root test. A
                            ' root node selection with an unknown bottom tab filters on [Directory
                            ' Name] = "Virtual Directories".
                            _currentQuery = "Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex) & " AND [Directory Name] = " & db.Quotes(dirname1)
                            ' No case has set reportNumber on this path, so the lookup and the
                            ' builder receive the value it was declared with. Whether a filter
                            ' applies depends on a row stored under that report ID.
                            If db.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & db.Quotes(reportNumber) & " AND [Report Type] = " & db.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                db.ReadRecord("Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex) & " AND [Directory Name] = " & db.Quotes(dirname1), datagrid, MDBName, False, False)
                                isVirDir = False
                                resultQuery = _currentQuery
                            Else
                                filterCondition = ""
                                ' The builder receives the declared reportNumber as the report ID.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(reportNumber, "0", _currentQuery, filterCondition) = True Then
                                    resultQuery = filterCondition
                                    db.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                    ' False is assigned on every outcome of this path except a
                                    ' failed build, where it stays at its starting False.
                                    isVirDir = False
                                End If
                            End If
                    End Select
                ' Session State has a single report, "85". The report number is set before the
                ' load check, which does not use it.
                Case "Session State"

                    ' Session State is report "85", the highest number in this method.
                    reportNumber = "85"
                    bottomtabVisible = False
                    ' Same load check as the other tabs. The report number assigned above plays no
                    ' part in it.
                    If db.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex) & "", MDBName) = 0 Then

                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, "", Nothing)

                        If Not (processStatusUpdater Is Nothing) Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Same root and directory split as the other single-report tabs.
                    If dirname1 = "Virtual Directories" And TreeviewImageKey = "Virtual Directories" Then
                        ' Root base query for "85".
                        _currentQuery = "Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex)
                        If db.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & db.Quotes(reportNumber) & " AND [Report Type] = " & db.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            db.ReadRecord("Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex), datagrid, MDBName, False, False)
                            isVirDir = True
                            resultQuery = _currentQuery
                        Else
                            filterCondition = ""
                            ' Saved filter for "85" on the root view.
                            If GetFilterConditionforQuickFilterORAdvancedfilter(reportNumber, "0", _currentQuery, filterCondition) = True Then
                                resultQuery = filterCondition
                                db.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                isVirDir = True
                            End If
                        End If
                    Else
                        ' Directory base query for "85".
                        _currentQuery = "Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex) & " AND [Directory Name] = " & db.Quotes(dirname1)
                        If db.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & db.Quotes(reportNumber) & " AND [Report Type] = " & db.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            db.ReadRecord("Select distinct " & strField & " from " & tableName & " where [Server name] = " & db.Quotes(_serverName) & " AND [Site Index] = " & db.Quotes(selectedWebsiteIndex) & " AND [Directory Name] = " & db.Quotes(dirname1), datagrid, MDBName, False, False)
                            isVirDir = False
                            resultQuery = _currentQuery
                        Else
                            filterCondition = ""
                            ' Same filter step for a single directory under "85".
                            If GetFilterConditionforQuickFilterORAdvancedfilter(reportNumber, "0", _currentQuery, filterCondition) = True Then
                                resultQuery = filterCondition
                                db.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                isVirDir = False
                            End If
                        End If
                    End If

            End Select
            ' Read from db after the queries have run, so it reflects the database db used in this
            ' call. It depends on the power export or comparison mode set above.
            _currentDBName = db._currentMDB
            ' A working copy, so the Mid step below does not shorten _currentQuery, which still
            ' goes out whole as currentQuery.
            Dim Query As String
            ' When no tab case matched, _currentQuery still holds the query from an earlier call.
            ' The where clause output then describes that earlier query, not this call's tab.
            Query = _currentQuery

            ' The search for "where" is case-sensitive. It finds the lowercase keyword every base
            ' query uses and keeps the text from there on. For example, "Select distinct * from T
            ' where [Server name] = 'S' AND [Site Index] = '1'" becomes "where [Server name] = 'S'
            ' AND [Site Index] = '1'". If _currentQuery holds no lowercase "where", InStr returns
            ' 0 and Mid raises an exception. The Catch below then handles it, and the ByRef
            ' outputs that follow are not assigned.
            Query = Mid(Query, InStr(Query, "where", CompareMethod.Binary))
            ' The caller gets the unfiltered base query even when a saved filter produced the
            ' grid's rows. resultQuery carries the filtered one.
            currentQuery = _currentQuery
            ' Reflects the database db worked against, which can differ from MDBName depending on
            ' the power export or comparison mode chosen above.
            currentDBName = _currentDBName
            ' The table name is passed through unchanged.
            tableNameforSelectedField = tableName
            ' This is empty when the bottom tab matched Case Else under Providers, or when no case
            ' matched.
            reportID = reportNumber
            ' Always equal to the serverName passed in, since _serverName was set from it at the
            ' start.
            refreshServerName = _serverName
            ' The where clause is cut from the base query, not from resultQuery. An advanced
            ' filter edited from it therefore starts without the saved filter's conditions.
            advancedFilterWhereClause = Query
            ' Assigned after the Mid step, so an exception there skips it. The value is the one
            ' read at the start in either case.
            _SelectedWebsiteID = selectedWebsiteIndex
            ' False unless a branch above set it. That includes a failed filter build and any
            ' unmatched tab.
            IsvirDirectories = isVirDir
            ' Clears the local reference on the success path. The Catch does the same on failure.
            db = Nothing

        Catch ex As Exception
            ' Only the message is logged and the exception is not rethrown. The caller cannot tell
            ' a failure from an empty result, except that outputs not yet assigned keep their
            ' earlier values.
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            ' Reached when any count, grid read, load or the Mid step throws. Outputs assigned
            ' before the failure keep their new values, and the rest keep the caller's.
            db = Nothing

        End Try

    End Sub


End Class

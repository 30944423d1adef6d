Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKIIS.Common
Imports System.Reflection
Imports System.Windows.Forms
Partial Public Class Common
    Implements ISchedule
    Implements ICustomReports
    Implements IDisposable

    ''' <summary>
    ''' Loads the grid for the selected top tab, and for the selected bottom tab where the top tab
    ''' has sub-tabs. Each tab pair maps to a fixed report ID from 44 to 71, which keys its saved
    ''' filter. The ByRef outputs are assigned only after the whole load succeeds. On an exception
    ''' most of them keep the caller's values, though the grid and the class fields may already have
    ''' changed.
    ''' </summary>
    Public Sub DisplayWebSitesVirtualDitectories(ByVal activeForm As Object, ByVal serverName As String, ByVal topselectedTabName As String, ByVal bottomSelectedTabName As String, ByVal dirName As String, ByRef IsvirDirectories As Boolean, ByVal MDBName As String, ByVal tableName As String, ByVal datagrid As DataGridView, ByRef currentQuery As String, ByRef resultQuery As String, ByRef tableNameforSelectedField As String, ByRef currentDBName As String, ByRef reportID As String, ByRef refreshServerName As String, ByRef advancedFilterWhereClause As String, Optional ByRef bottomtabVisible As Boolean = False)
        ' Declared without a value. Only the Mid cut after the Select Case assigns it, and nothing
        ' reads it before then. On an exception it is dropped with the other locals and never
        ' reaches advancedFilterWhereClause.
        Dim whereClause As String
        ' Handed to the filter builder, which writes the filtered query into it. Every filter
        ' branch resets it to "" first, so its value only means something between that reset and
        ' the builder's return in the same branch.
        Dim newQuery As String
        ' Stays False unless a branch loads the site-wide view. IsvirDirectories therefore also
        ' gets False when no tab matches or when a saved filter could not be applied.
        Dim isVirDir As Boolean
        ' One DataBase instance serves every count, read and filter lookup in this call. The
        ' export flags are set on it once, before the Select Case, so every query in every branch
        ' runs in the same mode.
        Dim objDB As New DataBase
        ' Set to "*" before any query text is built, so no count or select ever uses this starting
        ' value.
        Dim felds As String = String.Empty
        ' Filled from _SelectedWebsiteID before the first query. Every count and select below
        ' passes it through objDB.Quotes as the [Site Index] value, so all the data this call
        ' reads belongs to one site.
        Dim WebSitesID As String = String.Empty
        ' Filled from dirName. Each branch compares it with "Virtual Directories" to choose the
        ' scope, and the directory branches use it as the [Directory Name] value.
        Dim DirectoriesName As String = String.Empty
        ' Stays empty when the top or bottom tab name matches no case, and that empty value is
        ' what reportID returns.
        Dim rptID As String = String.Empty
        ' The Catch clause at the end names this local, so the caught exception is stored here and
        ' no new Catch-scoped variable is declared.
        Dim ex As Exception
        ' The field setup, every branch and all the ByRef assignments share this one Try. A
        ' failure in any count, read or filter call jumps straight to the Catch and passes over
        ' the block that copies the results out.
        Try

            ' Cleared first so that tabs without sub-tabs, such as General, CGI and Compression,
            ' never keep a bottom tab name from an earlier call. Only the cases that have sub-tabs
            ' copy the parameter in.
            _bottomSelectedTabName = ""
            ' The Select Case below reads this field, so it must be set before dispatch. The
            ' comparison is an exact match against the tab captions; a caption that matches no
            ' case loads nothing.
            _topSelectedTabName = topselectedTabName

            ' The site comes from this field, not from a parameter, so the caller must set
            ' _SelectedWebsiteID before calling. It is written back unchanged at the end.
            WebSitesID = _SelectedWebsiteID

            ' Copied without a check. Any value other than "Virtual Directories", including an
            ' empty one, takes the directory branch. For example, dirName "Scripts" adds a
            ' [Directory Name] condition holding the quoted form of Scripts.
            DirectoriesName = dirName

            ' Every query below reads the field rather than the parameter, so this assignment must
            ' come before any of them.
            _serverName = serverName

            ' The queries use the MDBName parameter directly. The field only keeps the name for
            ' other members of the class.
            _MDBName = MDBName

            ' All columns are selected. With DISTINCT, two rows count as duplicates only when
            ' every column matches.
            felds = "*"

            ' Power export is checked first, so when both flags are set only the power export path
            ' reaches objDB. objDB is new on each call, so the Else branch sets both flags to
            ' False explicitly.
            If ISPowerExport = True Then
                ' Set before the Select Case, so the first count of the first branch already runs
                ' in power export mode. The comparison flag is not written on this path.
                objDB.ISPowerExport = True
                ' The path comes from a class field and is passed on as it stands; this method
                ' does not check that it has been set.
                objDB.PowerExportPath = _applicationPathforPowerExport
            ElseIf IsComparisonReports = True Then
                ' Reached only when ISPowerExport is False, so this method never puts objDB into
                ' both modes at once.
                objDB.IsComparisonReports = True
                ' Handed to objDB before any query, just like the power export path above.
                objDB.ComparisonReportsPath = _referenceapplicationPathforComparisonReports
            Else
                objDB.ISPowerExport = False
                objDB.IsComparisonReports = False
            End If
            ' Exactly one Case runs per call. Each follows the same order: copy the bottom tab
            ' name where sub-tabs exist, run collection if the site has no rows in tableName, set
            ' rptID, then build _currentQuery and fill the grid with or without a saved filter. A
            ' top tab with no Case skips all of this, but the code after End Select still runs.
            Select Case _topSelectedTabName
                Case "General"
                    ' The count covers every directory of the site, not just the selected one.
                    ' Data collection is skipped whenever the site has any row in this table, even
                    ' if the chosen directory has none.
                    If objDB.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), MDBName) = 0 Then

                        ' Collection runs only when the table has no rows for this site. A new
                        ' updater is built for each collection, and the reference is dropped again
                        ' once StartProcess returns.
                        processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                        ' Reset before StartProcess so this run begins with the flag False,
                        ' whatever an earlier run left behind.
                        isCanceled = False
                        ' The calling form goes in as the first argument, with an empty string and
                        ' Nothing for the other two. The grid read below comes only after this
                        ' call returns.
                        processStatusUpdater.StartProcess(activeForm, String.Empty, Nothing)
                        ' The field goes back to Nothing, so the next tab that needs collection
                        ' builds a fresh updater instead of reusing this one.
                        If (Not processStatusUpdater Is Nothing) Then
                            ' The field was given a new object just above, so this test fails only
                            ' if the field became Nothing while StartProcess ran. Either way it is
                            ' Nothing before the grid is read.
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Every tab reads the table the caller passed; this method only chooses the
                    ' report ID and the filter scope.
                    ' Report ID 44 keys the saved filters for the top-level General tab and is
                    ' returned through reportID. The site-wide and directory views share it, so
                    ' one saved filter serves both scopes.
                    rptID = "44"
                    ' The site-wide view is used only when both the directory name and the tree
                    ' image key equal "Virtual Directories". Any other dirName is treated as a
                    ' single directory and added to the where clause.
                    If DirectoriesName = "Virtual Directories" And TreeviewImageKey = "Virtual Directories" Then
                        ' The base query is stored before the filter check. Both the filter
                        ' builder and the where clause returned at the end start from this text.
                        _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID)
                        ' Saved filters are read from IISGlobalDatabase.mdb, not from MDBName.
                        ' They are matched by report ID with Report Type "0". When no row matches,
                        ' the grid shows the unfiltered base rows.
                        If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            ' Fills the supplied DataGridView from MDBName. resultQuery then
                            ' reports the base query, since no filter was applied.
                            objDB.ReadRecord("Select " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), datagrid, MDBName, False, False)
                            ' isVirDir tells the caller which scope is shown: True for the whole
                            ' site, False for a single directory.
                            isVirDir = True
                            ' The grid was filled by a query without DISTINCT, but resultQuery
                            ' returns the DISTINCT text held in _currentQuery. Rows that repeat in
                            ' every column all appear in the grid, yet they would collapse to one
                            ' row if the caller reran resultQuery.
                            resultQuery = _currentQuery
                        Else
                            ' Cleared so the filter builder starts from an empty string rather
                            ' than a query built for an earlier branch.
                            newQuery = ""
                            ' The builder receives the base query and writes the filtered form
                            ' into newQuery. When it returns False, the grid is not reloaded and
                            ' resultQuery keeps the value the caller passed in. isVirDir also
                            ' stays as it was.
                            If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                ' The caller gets the filtered text through resultQuery, the same
                                ' text that fills the grid on the next line.
                                resultQuery = newQuery
                                ' The filtered query runs against MDBName, not against
                                ' IISGlobalDatabase.mdb where the filter was found.
                                objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                ' Set only after a successful reload. If the builder returns
                                ' False, isVirDir keeps False from its declaration, so the caller
                                ' is told directory scope even though this is the site-wide
                                ' branch.
                                isVirDir = True
                            End If
                        End If

                    Else
                        ' Adds [Directory Name] so that only the selected directory's rows appear.
                        ' The value goes through objDB.Quotes, like the server name and site
                        ' index.
                        _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName)
                        ' This lookup depends only on report ID 44 and report type "0", not on
                        ' dirName. The directory branch therefore finds the same saved filter as
                        ' the site-wide branch, whichever directory is chosen.
                        If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            ' As in the site-wide branch, this grid query has no DISTINCT while
                            ' _currentQuery has one. For example, dirName "Scripts" reads every
                            ' row for that server, site and directory, repeats included.
                            objDB.ReadRecord("Select " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName), datagrid, MDBName, False, False)
                            ' Directory scope, so the caller receives False through
                            ' IsvirDirectories.
                            isVirDir = False
                            ' This directory-level text is what the Mid cut at the end turns into
                            ' the returned where clause, so that clause carries the [Directory
                            ' Name] condition as well.
                            resultQuery = _currentQuery

                        Else
                            ' Cleared before the builder runs so a failed build cannot leave query
                            ' text from the site-wide branch in newQuery.
                            newQuery = ""
                            ' If the builder returns False, the directory view is not reloaded and
                            ' the grid keeps whatever it showed before this call.
                            If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                ' resultQuery is a ByRef parameter written directly, here before
                                ' the read. If ReadRecord then throws, the caller already holds
                                ' the filtered text, while the outputs copied after the Select
                                ' Case keep their old values.
                                resultQuery = newQuery
                                ' Runs the builder's output against MDBName with the same two
                                ' False arguments as every other grid read in this method.
                                objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                ' Gives the same value as when the builder fails, so in directory
                                ' scope IsvirDirectories cannot tell a filtered load from a
                                ' skipped one.
                                isVirDir = False
                            End If
                        End If

                    End If
                    ' Only tabs without sub-tabs set this flag. Cases with sub-tabs leave the
                    ' caller's value untouched, which is False when the argument is omitted.
                    bottomtabVisible = False

                ' ASP has six sub-tabs, Behavior, Debugging, Session, Limits, Cache and Com Plus,
                ' with report IDs 45 to 50 in that order.
                Case "ASP"
                    ' Copied in only for tabs that have sub-tabs; the If chain below compares
                    ' against this field.
                    _bottomSelectedTabName = bottomSelectedTabName
                    ' This check runs before the sub-tab is matched. Collection can therefore
                    ' start even when the bottom tab name matches none of the branches below.
                    If objDB.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), MDBName) = 0 Then

                        ' Same collection block as General. The count runs against the caller's
                        ' tableName, so the table passed in for ASP alone decides whether
                        ' collection starts, before any sub-tab is known.
                        processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                        isCanceled = False
                        ' The form passed in as activeForm goes to the updater. The Behavior to
                        ' Com Plus checks below run only after this call returns.
                        processStatusUpdater.StartProcess(activeForm, String.Empty, Nothing)
                        If (Not processStatusUpdater Is Nothing) Then
                            processStatusUpdater = Nothing
                        End If
                    End If

                    ' Sub-tab names must match exactly. An unmatched name loads nothing and leaves
                    ' rptID empty. It also leaves _currentQuery as the last call set it, and the
                    ' where clause returned at the end is cut from that older text.
                    If _bottomSelectedTabName = "Behavior" Then

                        ' All ASP sub-tabs read the same table with the same base query. Only the
                        ' report ID, and so the saved filter, differs between them.
                        ' Report ID 45 is used by both the site-wide and directory views of
                        ' Behavior.
                        rptID = "45"
                        ' VB's And evaluates both comparisons. Both are plain String compares, so
                        ' evaluating both has no side effect. If TreeviewImageKey holds anything
                        ' else, a dirName of "Virtual Directories" takes the directory branch and
                        ' is queried as a literal [Directory Name].
                        If DirectoriesName = "Virtual Directories" And TreeviewImageKey = "Virtual Directories" Then
                            ' The Behavior base query is the same text as General's site-wide
                            ' query. It becomes resultQuery on the unfiltered path and is also
                            ' where the returned where clause is cut from.
                            _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID)
                            ' Counts only the filters saved under report 45. A filter saved for
                            ' General under 44 does not apply here, even though the table and
                            ' query text are the same.
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                ' Unlike the General tab, this grid query keeps DISTINCT and so
                                ' matches _currentQuery word for word. The grid shows exactly the
                                ' rows that resultQuery would return.
                                objDB.ReadRecord("Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), datagrid, MDBName, False, False)
                                isVirDir = True
                                resultQuery = _currentQuery
                            Else
                                newQuery = ""
                                ' The builder gets report ID 45 and the site-wide base query. A
                                ' True return means newQuery now holds the text to run.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                    resultQuery = newQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                    isVirDir = True
                                End If
                            End If

                        Else
                            ' Adds the directory condition to the Behavior base query. For
                            ' example, dirName "App1" gives the site-wide text followed by AND
                            ' [Directory Name] and the quoted form of App1.
                            _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName)
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                ' This builds the same text as _currentQuery a second time instead
                                ' of reading the field. A change to one string must be copied to
                                ' the other, or the grid and resultQuery stop matching.
                                objDB.ReadRecord("Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName), datagrid, MDBName, False, False)
                                isVirDir = False
                                resultQuery = _currentQuery
                            Else
                                newQuery = ""
                                ' If this returns False, the grid keeps its earlier rows. rptID is
                                ' already 45, though, so reportID still tells the caller that
                                ' Behavior was chosen.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                    resultQuery = newQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)

                                    isVirDir = False
                                End If
                            End If

                        End If

                    ElseIf _bottomSelectedTabName = "Debugging" Then

                        ' Report ID 46 is used by both views of Debugging. Its table and base
                        ' query are the same as Behavior's.
                        rptID = "46"
                        ' Same scope test as Behavior. Both values must equal "Virtual
                        ' Directories" for the site-wide Debugging view.
                        If DirectoriesName = "Virtual Directories" And TreeviewImageKey = "Virtual Directories" Then
                            ' The Debugging base query is the same text as Behavior's, so only
                            ' report ID 46 keeps their saved filters apart.
                            _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID)
                            ' Looks up the filters saved under report 46 in IISGlobalDatabase.mdb.
                            ' A count of 0 sends the load to the unfiltered read on the next line.
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                objDB.ReadRecord("Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), datagrid, MDBName, False, False)
                                isVirDir = True
                                resultQuery = _currentQuery
                            Else
                                newQuery = ""
                                ' On True the Debugging grid is reloaded from newQuery. On False
                                ' neither resultQuery nor the grid changes in this call.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                    resultQuery = newQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                    isVirDir = True
                                End If
                            End If

                        Else
                            ' The directory-scoped Debugging text. It is also the string the
                            ' returned where clause is cut from, so that clause keeps the
                            ' [Directory Name] condition.
                            _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName)
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                ' The same DISTINCT text as _currentQuery, built again inline, so
                                ' the grid and resultQuery match.
                                objDB.ReadRecord("Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName), datagrid, MDBName, False, False)
                                isVirDir = False
                                resultQuery = _currentQuery
                            Else
                                newQuery = ""
                                ' The builder sees the directory-level base query. Whether the
                                ' saved filter keeps the directory condition depends on what it
                                ' writes into newQuery.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                    resultQuery = newQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                    isVirDir = False
                                End If
                            End If

                        End If

                    ElseIf _bottomSelectedTabName = "Session" Then

                        ' Report ID 47 is used by both views of Session.
                        rptID = "47"
                        If DirectoriesName = "Virtual Directories" And TreeviewImageKey = "Virtual Directories" Then
                            ' The site-wide Session base text. Only rptID 47 sets it apart from
                            ' the other ASP sub-tabs, which build the same string.
                            _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID)
                            ' Any count above 0, whether one saved filter or several, sends the
                            ' load to the builder. Only a count of exactly 0 reads the unfiltered
                            ' rows.
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                objDB.ReadRecord("Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), datagrid, MDBName, False, False)
                                isVirDir = True
                                resultQuery = _currentQuery
                            Else
                                newQuery = ""
                                ' The builder gets report ID 47 and report type "0", the same pair
                                ' the count above used, so it looks at the filters that count
                                ' found.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                    resultQuery = newQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                    isVirDir = True
                                End If
                            End If

                        Else
                            ' The Session directory query. A dirName with no rows for this site
                            ' still loads, and leaves the grid with no rows.
                            _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName)
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                ' Matches _currentQuery exactly, so a Session directory grid
                                ' loaded without a filter always agrees with resultQuery.
                                objDB.ReadRecord("Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName), datagrid, MDBName, False, False)
                                isVirDir = False
                                resultQuery = _currentQuery

                            Else
                                newQuery = ""
                                ' When this fails, isVirDir keeps False, the same value this
                                ' directory branch would set anyway.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                    resultQuery = newQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                    isVirDir = False
                                End If
                            End If

                        End If
                    ElseIf _bottomSelectedTabName = "Limits" Then

                        ' Report ID 48 is used by both views of Limits.
                        rptID = "48"
                        If DirectoriesName = "Virtual Directories" And TreeviewImageKey = "Virtual Directories" Then
                            ' The site-wide Limits base query. Its text is shared with every other
                            ' ASP sub-tab; only report ID 48 differs.
                            _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID)

                            ' Checks for filters saved under report 48. A filter saved for any
                            ' other ASP sub-tab has no effect on Limits.
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                ' The unfiltered site-wide Limits read, with DISTINCT, against
                                ' MDBName.
                                objDB.ReadRecord("Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), datagrid, MDBName, False, False)
                                isVirDir = True
                                resultQuery = _currentQuery
                            Else
                                newQuery = ""
                                ' A True return reloads the grid from the filtered text. A False
                                ' return leaves the grid showing whatever an earlier call loaded.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                    resultQuery = newQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                    isVirDir = True
                                End If
                            End If

                        Else
                            ' The directory form of the Limits query. The only condition added is
                            ' the quoted [Directory Name].
                            _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName)
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                ' Reads the Limits rows for one directory. The text equals
                                ' _currentQuery, so the caller can rerun resultQuery and get the
                                ' same rows.
                                objDB.ReadRecord("Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName), datagrid, MDBName, False, False)
                                isVirDir = False
                                resultQuery = _currentQuery
                            Else
                                newQuery = ""
                                ' Report ID 48 and the directory-level base query go to the
                                ' builder here.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                    resultQuery = newQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                    isVirDir = False
                                End If
                            End If

                        End If
                    ElseIf _bottomSelectedTabName = "Cache" Then
                        ' Report ID 49 is used by both views of Cache.
                        rptID = "49"
                        If DirectoriesName = "Virtual Directories" And TreeviewImageKey = "Virtual Directories" Then
                            ' The site-wide Cache base query, built again from _serverName and
                            ' WebSitesID.
                            _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID)
                            ' Checks for filters saved under report 49. Only this sub-tab's ID is
                            ' used, so filters from Limits or Session never affect Cache.
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                ' The unfiltered site-wide Cache read. It keeps DISTINCT, like
                                ' every ASP sub-tab.
                                objDB.ReadRecord("Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), datagrid, MDBName, False, False)
                                isVirDir = True
                                resultQuery = _currentQuery
                            Else
                                newQuery = ""
                                ' On a False return the Cache grid is not touched, and resultQuery
                                ' keeps the caller's value.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                    resultQuery = newQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                    isVirDir = True
                                End If
                            End If

                        Else
                            ' The directory form of the Cache query, using the same
                            ' DirectoriesName value every branch reads.
                            _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName)
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                ' Fills the grid with the Cache rows for one directory, using the
                                ' same text that goes back as resultQuery.
                                objDB.ReadRecord("Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName), datagrid, MDBName, False, False)
                                isVirDir = False
                                resultQuery = _currentQuery
                            Else
                                newQuery = ""
                                ' The builder gets report ID 49 and the directory query. On True,
                                ' newQuery becomes both resultQuery and the grid source.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                    resultQuery = newQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                    isVirDir = False
                                End If
                            End If

                        End If
                    ElseIf _bottomSelectedTabName = "Com Plus" Then

                        ' Report ID 50 is used by both views of Com Plus, the last ASP sub-tab.
                        ' Any other ASP bottom tab name falls through with nothing loaded.
                        rptID = "50"
                        If DirectoriesName = "Virtual Directories" And TreeviewImageKey = "Virtual Directories" Then
                            _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID)
                            ' Checks for filters saved under report 50, the last report ID among
                            ' the ASP sub-tabs.
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                ' The unfiltered site-wide Com Plus read, with DISTINCT, so it
                                ' matches _currentQuery.
                                objDB.ReadRecord("Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), datagrid, MDBName, False, False)
                                isVirDir = True
                                resultQuery = _currentQuery
                            Else
                                newQuery = ""
                                ' On True the Com Plus grid shows the filtered rows, and isVirDir
                                ' turns True on the next lines.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                    resultQuery = newQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                    isVirDir = True
                                End If
                            End If

                        Else
                            ' The Com Plus directory query. It is the text the where clause is
                            ' later cut from.
                            _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName)
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                ' The lowercase And here is the same SQL keyword as AND, so this
                                ' grid query selects the same rows as _currentQuery despite the
                                ' different spelling.
                                objDB.ReadRecord("Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " And [Directory Name] = " & objDB.Quotes(DirectoriesName), datagrid, MDBName, False, False)
                                isVirDir = False
                                resultQuery = _currentQuery
                            Else
                                newQuery = ""
                                ' The same builder call pattern as every sub-tab, here with report
                                ' ID 50.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                    resultQuery = newQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                    isVirDir = False
                                End If
                            End If

                        End If

                    End If
                ' Authentication has six sub-tabs with report IDs 51 to 56. As with ASP, the
                ' missing-data check runs before the sub-tab is matched.
                Case "Authentication"
                    ' Copied before the collection check, so the field already holds the sub-tab
                    ' name while collection runs.
                    _bottomSelectedTabName = bottomSelectedTabName
                    ' Same check as the other tabs: the count is scoped to server and site only
                    ' and runs against this tab's table.
                    If objDB.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), MDBName) = 0 Then
                        ' Collection for the Authentication tab. As with ASP, it depends only on
                        ' whether tableName has rows for this server and site, not on which
                        ' sub-tab is chosen.
                        processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                        isCanceled = False
                        ' Runs with the caller's form. The six sub-tab comparisons below start
                        ' only after it returns.
                        processStatusUpdater.StartProcess(activeForm, String.Empty, Nothing)
                        If (Not processStatusUpdater Is Nothing) Then
                            processStatusUpdater = Nothing
                        End If
                    End If

                    ' The names must match in full, including the word "Authentication". All six
                    ' sub-tabs read the same table.
                    If _bottomSelectedTabName = "Anonymous Authentication" Then
                        ' Report ID 51 is used by both views of Anonymous Authentication.
                        rptID = "51"
                        ' Anonymous Authentication uses the same two-value scope test as every
                        ' other sub-tab.
                        If DirectoriesName = "Virtual Directories" And TreeviewImageKey = "Virtual Directories" Then
                            ' The site-wide base query for Anonymous Authentication. The other
                            ' five Authentication sub-tabs build the same text.
                            _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID)
                            ' Checks for filters saved under report 51 with report type "0".
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                ' The unfiltered read keeps DISTINCT, so the grid matches
                                ' resultQuery.
                                objDB.ReadRecord("Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), datagrid, MDBName, False, False)
                                isVirDir = True
                                resultQuery = _currentQuery
                            Else
                                newQuery = ""
                                ' On True, newQuery, built from the site-wide base, fills the
                                ' Anonymous Authentication grid.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                    resultQuery = newQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                    isVirDir = True
                                End If
                            End If

                        Else
                            ' The directory form of the Anonymous Authentication query.
                            _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName)
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                ' The same text as _currentQuery, read into the supplied grid from
                                ' MDBName.
                                objDB.ReadRecord("Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName), datagrid, MDBName, False, False)
                                isVirDir = False
                                resultQuery = _currentQuery
                            Else
                                newQuery = ""
                                ' On False the grid keeps its earlier contents, and resultQuery
                                ' keeps the caller's value.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                    resultQuery = newQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                    isVirDir = False
                                End If
                            End If
                        End If
                    ElseIf _bottomSelectedTabName = "Basic Authentication" Then
                        ' Report ID 52 is used by both views of Basic Authentication.
                        rptID = "52"
                        If DirectoriesName = "Virtual Directories" And TreeviewImageKey = "Virtual Directories" Then
                            ' The site-wide Basic Authentication base query.
                            _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID)
                            ' Checks for filters saved under report 52. Saved filters from the
                            ' other Authentication sub-tabs are not counted.
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                ' The unfiltered site-wide Basic Authentication read.
                                objDB.ReadRecord("Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), datagrid, MDBName, False, False)
                                isVirDir = True
                                resultQuery = _currentQuery
                            Else
                                newQuery = ""
                                ' The builder is given report ID 52 and the site-wide text.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                    resultQuery = newQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                    isVirDir = True
                                End If
                            End If
                        Else
                            ' The directory form of the Basic Authentication query, which also
                            ' feeds the returned where clause.
                            _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName)
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                ' As in Com Plus, the lowercase And here behaves the same as AND,
                                ' so the grid rows match _currentQuery.
                                objDB.ReadRecord("Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " And [Directory Name] = " & objDB.Quotes(DirectoriesName), datagrid, MDBName, False, False)
                                isVirDir = False
                                resultQuery = _currentQuery
                            Else
                                newQuery = ""
                                ' On True the filtered Basic Authentication rows replace the grid
                                ' contents.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                    resultQuery = newQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                    isVirDir = False
                                End If
                            End If
                        End If
                    ElseIf _bottomSelectedTabName = "Windows Authentication" Then
                        ' Report ID 53 is used by both views of Windows Authentication.
                        rptID = "53"
                        If DirectoriesName = "Virtual Directories" And TreeviewImageKey = "Virtual Directories" Then
                            ' The site-wide Windows Authentication base query.
                            _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID)
                            ' Checks for filters saved under report 53. Zero saved filters leads
                            ' to the plain read on the next line.
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                objDB.ReadRecord("Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), datagrid, MDBName, False, False)
                                isVirDir = True
                                resultQuery = _currentQuery
                            Else
                                newQuery = ""
                                ' Report ID 53 goes to the builder together with the site-wide
                                ' base.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                    resultQuery = newQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                    isVirDir = True
                                End If
                            End If

                        Else
                            ' The Windows Authentication directory query. A dirName with no rows
                            ' gives an empty grid, not an error.
                            _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName)
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                ' Reads the directory rows with DISTINCT; the text equals
                                ' _currentQuery.
                                objDB.ReadRecord("Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName), datagrid, MDBName, False, False)
                                isVirDir = False
                                resultQuery = _currentQuery
                            Else
                                newQuery = ""
                                ' On True, resultQuery and the grid both take the filtered
                                ' directory text.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                    resultQuery = newQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                    isVirDir = False
                                End If
                            End If

                        End If
                    ElseIf _bottomSelectedTabName = "Digest Authentication" Then
                        ' Report ID 54 is used by both views of Digest Authentication.
                        rptID = "54"
                        If DirectoriesName = "Virtual Directories" And TreeviewImageKey = "Virtual Directories" Then
                            ' The site-wide Digest Authentication base query.
                            _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID)
                            ' Checks for filters saved under report 54.
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                objDB.ReadRecord("Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), datagrid, MDBName, False, False)
                                isVirDir = True
                                resultQuery = _currentQuery
                            Else
                                newQuery = ""
                                ' On True the grid is reloaded, and isVirDir becomes True for the
                                ' site-wide scope.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                    resultQuery = newQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                    isVirDir = True
                                End If
                            End If
                        Else
                            ' The directory form of the Digest Authentication query.
                            _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName)
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                ' The directory read keeps DISTINCT, matching the text that goes
                                ' back as resultQuery.
                                objDB.ReadRecord("Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName), datagrid, MDBName, False, False)
                                isVirDir = False
                                resultQuery = _currentQuery
                            Else
                                newQuery = ""
                                ' Report ID 54 with the directory-level base; a False return
                                ' leaves everything unchanged.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                    resultQuery = newQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                    isVirDir = False
                                End If
                            End If
                        End If
                    ElseIf _bottomSelectedTabName = "Client Certificate Map Authentication" Then
                        ' Report ID 55 is used by both views of Client Certificate Map
                        ' Authentication.
                        rptID = "55"
                        If DirectoriesName = "Virtual Directories" And TreeviewImageKey = "Virtual Directories" Then
                            ' The site-wide Client Certificate Map Authentication base query.
                            _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID)
                            ' Checks for filters saved under report 55.
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                objDB.ReadRecord("Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), datagrid, MDBName, False, False)
                                isVirDir = True
                                resultQuery = _currentQuery
                            Else
                                newQuery = ""
                                ' The builder gets report ID 55 and the site-wide base text.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                    resultQuery = newQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                    isVirDir = True
                                End If
                            End If
                        Else
                            ' The directory form of the Client Certificate Map Authentication
                            ' query.
                            _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName)
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                ' Reads the directory rows with the same DISTINCT text as
                                ' _currentQuery.
                                objDB.ReadRecord("Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName), datagrid, MDBName, False, False)
                                isVirDir = False
                                resultQuery = _currentQuery
                            Else
                                newQuery = ""
                                ' On True the filtered directory rows fill the grid.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                    resultQuery = newQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                    isVirDir = False
                                End If
                            End If

                        End If
                    ElseIf _bottomSelectedTabName = "Forms Authentication" Then
                        ' Report ID 56 is used by both views of Forms Authentication. An unmatched
                        ' Authentication sub-tab loads nothing.
                        rptID = "56"
                        If DirectoriesName = "Virtual Directories" And TreeviewImageKey = "Virtual Directories" Then
                            ' The site-wide Forms Authentication base query, the last
                            ' Authentication sub-tab.
                            _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID)
                            ' Checks for filters saved under report 56.
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                objDB.ReadRecord("Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), datagrid, MDBName, False, False)
                                isVirDir = True
                                resultQuery = _currentQuery
                            Else
                                newQuery = ""
                                ' The builder gets report ID 56. On False the grid and resultQuery
                                ' are left alone.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                    resultQuery = newQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                    isVirDir = True
                                End If
                            End If
                        Else
                            ' The directory form of the Forms Authentication query.
                            _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName)
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                ' The directory read with DISTINCT, matching _currentQuery.
                                objDB.ReadRecord("Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName), datagrid, MDBName, False, False)
                                isVirDir = False
                                resultQuery = _currentQuery
                            Else
                                newQuery = ""
                                ' On True, resultQuery takes the filtered directory text before
                                ' the read runs.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                    resultQuery = newQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                    isVirDir = False
                                End If
                            End If
                        End If
                    End If
                ' CGI has no sub-tabs. _bottomSelectedTabName stays "" from the reset at the top.
                Case "CGI"
                    ' A site with no CGI rows in this table triggers collection before the grid is
                    ' read.
                    If objDB.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), MDBName) = 0 Then
                        ' CGI copies no bottom tab name, so _bottomSelectedTabName stays ""
                        ' through collection as well.
                        processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                        isCanceled = False
                        ' Same call as the other tabs. The CGI scope test and read below run only
                        ' after it returns.
                        processStatusUpdater.StartProcess(activeForm, String.Empty, Nothing)
                        If (Not processStatusUpdater Is Nothing) Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Report ID 57 keys the saved filters for CGI in both views.
                    rptID = "57"
                    ' Hides the bottom tab strip for a tab with no sub-tabs. From here on it is
                    ' set before the load rather than after it, as the General tab does.
                    bottomtabVisible = False
                    ' Both values must equal "Virtual Directories" for the site-wide CGI view;
                    ' anything else loads a single directory.
                    If DirectoriesName = "Virtual Directories" And TreeviewImageKey = "Virtual Directories" Then
                        ' The site-wide CGI base query, with DISTINCT.
                        _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID)
                        If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            ' Like General, this grid query drops DISTINCT while _currentQuery
                            ' keeps it. Rows that repeat in every column all appear in the CGI
                            ' grid.
                            objDB.ReadRecord("Select " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), datagrid, MDBName, False, False)
                            isVirDir = True
                            resultQuery = _currentQuery
                        Else
                            newQuery = ""
                            ' The builder gets report ID 57. Only the filtered text, never this
                            ' base without DISTINCT, reaches the grid on this path.
                            If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                resultQuery = newQuery
                                objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                isVirDir = True
                            End If
                        End If
                    Else
                        ' The CGI directory query. It is the source of the returned where clause.
                        _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName)
                        If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            ' Without DISTINCT, unlike _currentQuery, so the grid may hold repeats
                            ' that resultQuery would not return.
                            objDB.ReadRecord("Select " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName), datagrid, MDBName, False, False)
                            isVirDir = False
                            resultQuery = _currentQuery
                        Else
                            newQuery = ""
                            ' On True the filtered CGI directory rows fill the grid.
                            If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                resultQuery = newQuery
                                objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                isVirDir = False
                            End If
                        End If
                    End If
                ' Compression has no sub-tabs and uses report ID 58. The same site-wide emptiness
                ' check decides whether collection runs first.
                Case "Compression"
                    ' The same emptiness check as CGI, against the caller's tableName for
                    ' Compression.
                    If objDB.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), MDBName) = 0 Then

                        processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                        isCanceled = False
                        ' The form passed in as activeForm goes to the updater. The Compression
                        ' load starts only after it returns.
                        processStatusUpdater.StartProcess(activeForm, String.Empty, Nothing)
                        If (Not processStatusUpdater Is Nothing) Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Set before the scope test, so reportID returns 58 even when the filter
                    ' builder fails.
                    rptID = "58"
                    ' Set before the load, so the caller gets False here even if a later query
                    ' throws.
                    bottomtabVisible = False
                    ' Both values must equal "Virtual Directories" for the site-wide Compression
                    ' view.
                    If DirectoriesName = "Virtual Directories" And TreeviewImageKey = "Virtual Directories" Then
                        _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID)
                        If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            ' No DISTINCT here, unlike _currentQuery, as in General and CGI.
                            objDB.ReadRecord("Select " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), datagrid, MDBName, False, False)
                            isVirDir = True
                            resultQuery = _currentQuery
                        Else
                            newQuery = ""
                            ' The builder gets report ID 58 and the site-wide base.
                            If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                resultQuery = newQuery
                                objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                isVirDir = True
                            End If
                        End If
                    Else
                        ' The Compression directory query, the source of the returned where
                        ' clause.
                        _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName)
                        If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            ' The directory read, also without DISTINCT.
                            objDB.ReadRecord("Select " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName), datagrid, MDBName, False, False)
                            isVirDir = False
                            resultQuery = _currentQuery
                        Else
                            newQuery = ""
                            ' On True, resultQuery and the grid take the filtered Compression
                            ' directory text.
                            If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                resultQuery = newQuery
                                objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                isVirDir = False
                            End If
                        End If

                    End If
                ' Default Documents has no sub-tabs and uses report ID 59.
                Case "Default Documents"
                    ' Collection check for Default Documents, scoped to server and site only.
                    If objDB.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), MDBName) = 0 Then
                        processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, String.Empty, Nothing)
                        If (Not processStatusUpdater Is Nothing) Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Report ID 59 is used by both scopes and comes back through reportID.
                    rptID = "59"
                    ' Like CGI, this is set before the load.
                    bottomtabVisible = False
                    If DirectoriesName = "Virtual Directories" And TreeviewImageKey = "Virtual Directories" Then
                        ' The site-wide Default Documents base query.
                        _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID)
                        If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            ' This grid query drops DISTINCT while _currentQuery keeps it.
                            objDB.ReadRecord("Select " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), datagrid, MDBName, False, False)
                            isVirDir = True
                            resultQuery = _currentQuery
                        Else
                            newQuery = ""
                            ' On True the grid is reloaded from the filtered text built under
                            ' report 59.
                            If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                resultQuery = newQuery
                                objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                isVirDir = True
                            End If
                        End If
                    Else
                        ' The Default Documents directory query.
                        _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName)
                        If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            ' The directory read without DISTINCT.
                            objDB.ReadRecord("Select " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName), datagrid, MDBName, False, False)
                            isVirDir = False
                            resultQuery = _currentQuery
                        Else
                            newQuery = ""
                            ' Report ID 59 goes to the builder with the directory-level base.
                            If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                resultQuery = newQuery
                                objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                isVirDir = False
                            End If
                        End If
                    End If
                ' Directory Browsing has no sub-tabs and uses report ID 60.
                Case "Directory Browsing"
                    ' Collection check for Directory Browsing, run before rptID is set.
                    If objDB.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), MDBName) = 0 Then
                        processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, String.Empty, Nothing)
                        If (Not processStatusUpdater Is Nothing) Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Report ID 60 is used by both scopes of Directory Browsing.
                    rptID = "60"
                    ' Hides the bottom tab strip for this tab, which has no sub-tabs.
                    bottomtabVisible = False
                    If DirectoriesName = "Virtual Directories" And TreeviewImageKey = "Virtual Directories" Then
                        ' The site-wide Directory Browsing base query.
                        _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID)
                        If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            ' No DISTINCT in this grid read, unlike _currentQuery.
                            objDB.ReadRecord("Select " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), datagrid, MDBName, False, False)
                            isVirDir = True
                            resultQuery = _currentQuery
                        Else
                            newQuery = ""
                            ' The builder gets report ID 60 and the site-wide base.
                            If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                resultQuery = newQuery
                                objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                isVirDir = True
                            End If
                        End If
                    Else
                        ' The directory form of the Directory Browsing query.
                        _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName)
                        If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            ' The directory grid read, without DISTINCT.
                            objDB.ReadRecord("Select " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName), datagrid, MDBName, False, False)
                            isVirDir = False
                            resultQuery = _currentQuery
                        Else
                            newQuery = ""
                            ' On True the filtered directory rows fill the grid.
                            If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                resultQuery = newQuery
                                objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                isVirDir = False
                            End If
                        End If

                    End If
                ' Error Page has two sub-tabs, "General" (61) and "Error Page" (62). This
                ' "General" is a sub-tab and is different from the top tab "General" with report
                ' ID 44, so their saved filters are kept apart.
                Case "Error Page"
                    ' Copied in because Error Page has sub-tabs. bottomtabVisible keeps the
                    ' caller's value in this Case.
                    _bottomSelectedTabName = bottomSelectedTabName
                    ' Collection check for Error Page. It runs before either sub-tab name is
                    ' compared.
                    If objDB.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), MDBName) = 0 Then
                        processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, String.Empty, Nothing)
                        If (Not processStatusUpdater Is Nothing) Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Report ID 61 belongs to the Error Page sub-tab named "General", not to the
                    ' top-level General tab.
                    If _bottomSelectedTabName = "General" Then
                        rptID = "61"
                        ' Scope test for the sub-tab named "General".
                        If DirectoriesName = "Virtual Directories" And TreeviewImageKey = "Virtual Directories" Then
                            ' The site-wide base query for the sub-tab named "General".
                            _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID)
                            ' Checks for filters saved under report 61, which is separate from the
                            ' 44 used by the top-level General tab.
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                ' This sub-tab's grid read keeps DISTINCT, unlike the top-level
                                ' General tab's read.
                                objDB.ReadRecord("Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), datagrid, MDBName, False, False)
                                isVirDir = True
                                resultQuery = _currentQuery
                            Else
                                newQuery = ""
                                ' The builder gets report ID 61 and the site-wide base.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                    resultQuery = newQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                    isVirDir = True
                                End If
                            End If
                        Else
                            ' The directory form of the query for the sub-tab named "General".
                            _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName)
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                ' The directory read with DISTINCT, matching _currentQuery.
                                objDB.ReadRecord("Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName), datagrid, MDBName, False, False)
                                isVirDir = False
                                resultQuery = _currentQuery
                            Else
                                newQuery = ""
                                ' On True, resultQuery and the grid take the filtered text.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                    resultQuery = newQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                    isVirDir = False
                                End If
                            End If

                        End If
                    ElseIf _bottomSelectedTabName = "Error Page" Then
                        ' Report ID 62 belongs to the "Error Page" sub-tab under the Error Page
                        ' top tab.
                        rptID = "62"
                        ' Scope test for the "Error Page" sub-tab.
                        If DirectoriesName = "Virtual Directories" And TreeviewImageKey = "Virtual Directories" Then
                            ' The site-wide base query for the "Error Page" sub-tab.
                            _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID)
                            ' Checks for filters saved under report 62.
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                ' The unfiltered site-wide read, with DISTINCT.
                                objDB.ReadRecord("Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), datagrid, MDBName, False, False)
                                isVirDir = True
                                resultQuery = _currentQuery
                            Else
                                newQuery = ""
                                ' The builder gets report ID 62; a False return leaves the grid
                                ' unchanged.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                    resultQuery = newQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                    isVirDir = True
                                End If
                            End If
                        Else
                            ' The directory form of the "Error Page" sub-tab query.
                            _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName)
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                ' The directory read, matching _currentQuery.
                                objDB.ReadRecord("Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName), datagrid, MDBName, False, False)
                                isVirDir = False
                                resultQuery = _currentQuery
                            Else
                                newQuery = ""
                                ' On True the filtered "Error Page" directory rows fill the grid.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                    resultQuery = newQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                    isVirDir = False
                                End If
                            End If

                        End If
                    End If
                ' Failed Request Tracing has no sub-tabs and uses report ID 63.
                Case "Failed Request Tracing"
                    ' Collection check for Failed Request Tracing, against the caller's tableName.
                    If objDB.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), MDBName) = 0 Then
                        processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, String.Empty, Nothing)
                        If (Not processStatusUpdater Is Nothing) Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Report ID 63 is used by both scopes of Failed Request Tracing.
                    rptID = "63"
                    ' Set before the load, like the other tabs without sub-tabs after General.
                    bottomtabVisible = False
                    If DirectoriesName = "Virtual Directories" And TreeviewImageKey = "Virtual Directories" Then
                        ' The site-wide Failed Request Tracing base query.
                        _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID)
                        If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            ' This grid read drops DISTINCT while _currentQuery keeps it.
                            objDB.ReadRecord("Select " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), datagrid, MDBName, False, False)
                            isVirDir = True
                            resultQuery = _currentQuery
                        Else
                            newQuery = ""
                            ' The builder gets report ID 63 with the site-wide base.
                            If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                resultQuery = newQuery
                                objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                isVirDir = True
                            End If
                        End If
                    Else
                        ' The Failed Request Tracing directory query.
                        _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName)
                        If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            ' The directory read, without DISTINCT.
                            objDB.ReadRecord("Select " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName), datagrid, MDBName, False, False)
                            isVirDir = False
                            resultQuery = _currentQuery
                        Else
                            newQuery = ""
                            ' On True the filtered directory rows fill the grid.
                            If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                resultQuery = newQuery
                                objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                isVirDir = False
                            End If

                        End If
                    End If
                ' Handler Mappings has two sub-tabs, "Permission" (64) and "Handler Mappings"
                ' (65). The second has the same name as the top tab, so the comparison below must
                ' test the bottom tab name, not the top one.
                Case "Handler Mappings"
                    ' Copied in so the "Permission" and "Handler Mappings" comparisons below read
                    ' the caller's bottom tab name.
                    _bottomSelectedTabName = bottomSelectedTabName
                    ' Collection check for Handler Mappings, run before the sub-tab is matched.
                    If objDB.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), MDBName) = 0 Then
                        processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, String.Empty, Nothing)
                        If (Not processStatusUpdater Is Nothing) Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' An exact match on "Permission". Any other bottom tab name falls through to
                    ' the "Handler Mappings" comparison.
                    If _bottomSelectedTabName = "Permission" Then
                        ' Report ID 64 is used by both views of the Permission sub-tab.
                        rptID = "64"
                        ' Scope test for the Permission sub-tab.
                        If DirectoriesName = "Virtual Directories" And TreeviewImageKey = "Virtual Directories" Then
                            ' The site-wide Permission base query.
                            _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID)
                            ' Checks for filters saved under report 64.
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                ' The unfiltered site-wide Permission read, with DISTINCT.
                                objDB.ReadRecord("Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), datagrid, MDBName, False, False)
                                isVirDir = True
                                resultQuery = _currentQuery
                            Else
                                newQuery = ""
                                ' The builder gets report ID 64 and the site-wide base.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                    resultQuery = newQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                    isVirDir = True
                                End If
                            End If

                        Else
                            ' The directory form of the Permission query.
                            _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName)
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                ' The directory read with DISTINCT, matching _currentQuery.
                                objDB.ReadRecord("Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName), datagrid, MDBName, False, False)

                                isVirDir = False
                                resultQuery = _currentQuery
                            Else
                                newQuery = ""
                                ' On True the filtered Permission directory rows fill the grid.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                    resultQuery = newQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                    isVirDir = False
                                End If
                            End If
                        End If
                    ElseIf _bottomSelectedTabName = "Handler Mappings" Then
                        ' Report ID 65 is used by both views of the Handler Mappings sub-tab.
                        rptID = "65"
                        ' Scope test for the "Handler Mappings" sub-tab.
                        If DirectoriesName = "Virtual Directories" And TreeviewImageKey = "Virtual Directories" Then
                            ' The site-wide base query for the "Handler Mappings" sub-tab.
                            _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID)
                            ' Checks for filters saved under report 65.
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                ' The unfiltered read with DISTINCT.
                                objDB.ReadRecord("Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), datagrid, MDBName, False, False)
                                isVirDir = True
                                resultQuery = _currentQuery
                            Else
                                newQuery = ""
                                ' The builder gets report ID 65; on False the grid and resultQuery
                                ' stay as they were.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                    resultQuery = newQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                    isVirDir = True
                                End If
                            End If

                        Else
                            ' The directory form of the "Handler Mappings" sub-tab query.
                            _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName)
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                ' The directory read, matching _currentQuery.
                                objDB.ReadRecord("Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName), datagrid, MDBName, False, False)
                                isVirDir = False
                                resultQuery = _currentQuery
                            Else
                                newQuery = ""
                                ' On True the filtered rows replace the grid contents.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                    resultQuery = newQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                    isVirDir = False
                                End If
                            End If

                        End If
                    End If

                ' HTTP Response Headers has two sub-tabs, "Common Headers" (66) and "HTTP Response
                ' Headers" (67). The second has the same name as its top tab.
                Case "HTTP Response Headers"
                    ' Copied in for the "Common Headers" and "HTTP Response Headers" comparisons
                    ' below.
                    _bottomSelectedTabName = bottomSelectedTabName
                    ' Collection check for HTTP Response Headers, made before either sub-tab is
                    ' compared.
                    If objDB.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), MDBName) = 0 Then
                        processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, String.Empty, Nothing)
                        If (Not processStatusUpdater Is Nothing) Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' An exact match on "Common Headers". Otherwise the sub-tab named like the top
                    ' tab is tried next.
                    If _bottomSelectedTabName = "Common Headers" Then
                        ' Report ID 66 is used by both views of Common Headers.
                        rptID = "66"
                        ' Scope test for Common Headers.
                        If DirectoriesName = "Virtual Directories" And TreeviewImageKey = "Virtual Directories" Then
                            ' The site-wide Common Headers base query.
                            _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID)
                            ' Checks for filters saved under report 66.
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                ' The unfiltered read with DISTINCT, so it matches _currentQuery.
                                objDB.ReadRecord("Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), datagrid, MDBName, False, False)
                                isVirDir = True
                                resultQuery = _currentQuery
                            Else
                                newQuery = ""
                                ' The builder gets report ID 66 and the site-wide base.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                    resultQuery = newQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                    isVirDir = True
                                End If
                            End If

                        Else
                            ' The directory form of the Common Headers query.
                            _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName)
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                ' The directory read with DISTINCT.
                                objDB.ReadRecord("Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName), datagrid, MDBName, False, False)
                                isVirDir = False
                                resultQuery = _currentQuery
                            Else
                                newQuery = ""
                                ' On True the filtered Common Headers directory rows fill the
                                ' grid.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                    resultQuery = newQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                    isVirDir = False
                                End If
                            End If
                        End If
                    ElseIf _bottomSelectedTabName = "HTTP Response Headers" Then
                        ' Report ID 67 is used by both views of the HTTP Response Headers sub-tab.
                        rptID = "67"
                        ' Scope test for the "HTTP Response Headers" sub-tab.
                        If DirectoriesName = "Virtual Directories" And TreeviewImageKey = "Virtual Directories" Then
                            ' The site-wide base query for that sub-tab.
                            _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID)
                            ' Checks for filters saved under report 67.
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                ' The unfiltered read with DISTINCT.
                                objDB.ReadRecord("Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), datagrid, MDBName, False, False)
                                isVirDir = True
                                resultQuery = _currentQuery
                            Else
                                newQuery = ""
                                ' The builder gets report ID 67 with the site-wide base.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                    resultQuery = newQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                    isVirDir = True
                                End If
                            End If
                        Else
                            ' The directory form of the "HTTP Response Headers" sub-tab query.
                            _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName)
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                ' The directory read, matching _currentQuery.
                                objDB.ReadRecord("Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName), datagrid, MDBName, False, False)
                                isVirDir = False
                                resultQuery = _currentQuery
                            Else
                                newQuery = ""
                                ' On True, resultQuery and the grid take the filtered directory
                                ' text.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                    resultQuery = newQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                    isVirDir = False
                                End If
                            End If
                        End If
                    End If
                ' MIME Types has no sub-tabs and uses report ID 68.
                Case "MIME Types"
                    ' Collection check for MIME Types, scoped to server and site.
                    If objDB.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), MDBName) = 0 Then
                        processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, String.Empty, Nothing)
                        If (Not processStatusUpdater Is Nothing) Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Report ID 68 is used by both scopes of MIME Types.
                    rptID = "68"
                    ' Set before the load, as for the other tabs without sub-tabs.
                    bottomtabVisible = False
                    If DirectoriesName = "Virtual Directories" And TreeviewImageKey = "Virtual Directories" Then
                        ' The site-wide MIME Types base query.
                        _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID)
                        If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            ' This grid read drops DISTINCT while _currentQuery keeps it.
                            objDB.ReadRecord("Select " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), datagrid, MDBName, False, False)
                            isVirDir = True
                            resultQuery = _currentQuery
                        Else
                            newQuery = ""
                            ' The builder gets report ID 68 and the site-wide base.
                            If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                resultQuery = newQuery
                                objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                isVirDir = True
                            End If
                        End If
                    Else
                        ' The MIME Types directory query.
                        _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName)
                        If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            ' The directory read, without DISTINCT.
                            objDB.ReadRecord("Select " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName), datagrid, MDBName, False, False)
                            isVirDir = False
                            resultQuery = _currentQuery
                        Else
                            newQuery = ""
                            ' On True the filtered MIME Types directory rows fill the grid.
                            If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                resultQuery = newQuery
                                objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                isVirDir = False
                            End If
                        End If
                    End If
                ' Modules has no sub-tabs and uses report ID 69.
                Case "Modules"
                    ' Collection check for Modules, against the caller's tableName.
                    If objDB.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), MDBName) = 0 Then
                        processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, String.Empty, Nothing)
                        If (Not processStatusUpdater Is Nothing) Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' Report ID 69 is used by both scopes of Modules.
                    rptID = "69"
                    ' Set before the load, so the caller gets False here even if a query below
                    ' throws.
                    bottomtabVisible = False
                    If DirectoriesName = "Virtual Directories" And TreeviewImageKey = "Virtual Directories" Then
                        ' The site-wide Modules base query.
                        _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID)
                        If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            ' This grid read drops DISTINCT while _currentQuery keeps it.
                            objDB.ReadRecord("Select " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), datagrid, MDBName, False, False)
                            isVirDir = True
                            resultQuery = _currentQuery
                        Else
                            newQuery = ""
                            ' The builder gets report ID 69 and the site-wide base.
                            If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                resultQuery = newQuery
                                objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                isVirDir = True
                            End If
                        End If
                    Else
                        ' The Modules directory query, the source of the returned where clause.
                        _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName)
                        If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                            ' The directory read, without DISTINCT.
                            objDB.ReadRecord("Select " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName), datagrid, MDBName, False, False)
                            isVirDir = False
                            resultQuery = _currentQuery
                        Else
                            newQuery = ""
                            ' On True the filtered Modules directory rows fill the grid.
                            If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                resultQuery = newQuery
                                objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                isVirDir = False
                            End If
                        End If

                    End If
                ' Output Caching has two sub-tabs, "Caching General" (70) and "Caching Profile"
                ' (71). These are the highest report IDs this method uses.
                Case "Output Caching"
                    ' Copied in for the "Caching General" and "Caching Profile" comparisons below.
                    _bottomSelectedTabName = bottomSelectedTabName
                    ' Collection runs before the sub-tab is matched here too, so an unknown Output
                    ' Caching sub-tab can still start it.
                    If objDB.NumberOfRecords("select count(*) from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), MDBName) = 0 Then
                        processStatusUpdater = New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)
                        isCanceled = False
                        processStatusUpdater.StartProcess(activeForm, String.Empty, Nothing)
                        If (Not processStatusUpdater Is Nothing) Then
                            processStatusUpdater = Nothing
                        End If
                    End If
                    ' An exact match on "Caching General". Otherwise "Caching Profile" is tried
                    ' next.
                    If _bottomSelectedTabName = "Caching General" Then
                        ' Report ID 70 is used by both views of Caching General.
                        rptID = "70"
                        ' Scope test for Caching General.
                        If DirectoriesName = "Virtual Directories" And TreeviewImageKey = "Virtual Directories" Then
                            ' The site-wide Caching General base query.
                            _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID)
                            ' Checks for filters saved under report 70.
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                ' The unfiltered read with DISTINCT.
                                objDB.ReadRecord("Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), datagrid, MDBName, False, False)
                                isVirDir = True
                                resultQuery = _currentQuery
                            Else
                                newQuery = ""
                                ' The builder gets report ID 70 and the site-wide base.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                    resultQuery = newQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                    isVirDir = True
                                End If
                            End If
                        Else
                            ' The directory form of the Caching General query.
                            _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName)
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                ' The directory read, matching _currentQuery.
                                objDB.ReadRecord("Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName), datagrid, MDBName, False, False)
                                isVirDir = False
                                resultQuery = _currentQuery
                            Else
                                newQuery = ""
                                ' On True the filtered Caching General directory rows fill the
                                ' grid.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                    resultQuery = newQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                    isVirDir = False
                                End If
                            End If
                        End If
                    ElseIf _bottomSelectedTabName = "Caching Profile" Then
                        ' Report ID 71 is used by both views of Caching Profile. An unmatched
                        ' Output Caching sub-tab loads nothing.
                        rptID = "71"
                        ' Scope test for Caching Profile.
                        If DirectoriesName = "Virtual Directories" And TreeviewImageKey = "Virtual Directories" Then
                            ' The site-wide Caching Profile base query.
                            _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID)
                            ' Checks for filters saved under report 71.
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                ' The unfiltered read with DISTINCT.
                                objDB.ReadRecord("Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID), datagrid, MDBName, False, False)
                                isVirDir = True
                                resultQuery = _currentQuery
                            Else
                                newQuery = ""
                                ' The builder gets report ID 71; on False the grid and resultQuery
                                ' are unchanged.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                    resultQuery = newQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                    isVirDir = True
                                End If
                            End If
                        Else
                            ' The directory form of the Caching Profile query.
                            _currentQuery = "Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName)
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(rptID) & " AND [Report Type] = " & objDB.Quotes("0"), "IISGlobalDatabase.mdb") = 0 Then
                                ' The directory read, matching _currentQuery.
                                objDB.ReadRecord("Select distinct " & felds & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & " AND [Site Index] = " & objDB.Quotes(WebSitesID) & " AND [Directory Name] = " & objDB.Quotes(DirectoriesName), datagrid, MDBName, False, False)
                                isVirDir = False
                                resultQuery = _currentQuery
                            Else
                                newQuery = ""
                                ' On True the filtered Caching Profile directory rows fill the
                                ' grid.
                                If GetFilterConditionforQuickFilterORAdvancedfilter(rptID, "0", _currentQuery, newQuery) Then
                                    resultQuery = newQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                    isVirDir = False
                                End If
                            End If
                        End If
                    End If
            End Select


            ' Taken from objDB after every query has run. objDB is released just below, so this is
            ' the last point at which it can be read.
            _currentDBName = objDB._currentMDB

            ' Starts from the base query kept in the field. When no tab or sub-tab matched, this
            ' is whatever text an earlier call stored there.
            whereClause = _currentQuery
            ' Keeps the text from the first "where" to the end of the base query. For example,
            ' "Select distinct * from T where [Server name] = 'S' AND [Site Index] = '3'" gives
            ' "where [Server name] = 'S' AND [Site Index] = '3'". The match is the first
            ' occurrence, so a table name containing "where" would cut the text early. If the text
            ' holds no "where", InStr returns 0 and Mid throws. The Catch then runs and none of
            ' the ByRef outputs below are assigned.
            whereClause = Mid(whereClause, InStr(whereClause, "where"))

            ' From here on the ByRef outputs are set, all after the load. An exception anywhere
            ' above skips every one of them.
            currentQuery = _currentQuery
            ' The value comes from objDB._currentMDB, not from the MDBName parameter, so the field
            ' and this output both report what objDB last recorded.
            currentDBName = _currentDBName
            ' The caller gets the table that was actually queried. It is the same table that was
            ' passed in, since no case changes it.
            tableNameforSelectedField = tableName
            ' Empty when no top or bottom tab matched, as rptID is only set inside the matching
            ' branch.
            reportID = rptID
            ' Receives the same server name this load used for every query.
            refreshServerName = _serverName
            ' This where clause comes from the base query, never from resultQuery. Conditions from
            ' a saved quick or advanced filter are therefore not part of it.
            advancedFilterWhereClause = whereClause

            ' Written back unchanged; this method never switches to a different site.
            _SelectedWebsiteID = WebSitesID
            ' Copied out last. It is False unless the site-wide view was actually loaded in this
            ' call.
            IsvirDirectories = isVirDir

            ' The reference is released on both the normal path and the error path, so nothing in
            ' this method holds objDB after the call.
            objDB = Nothing
        Catch ex
            ' Errors are logged under "WebSites" with the method name and message, and are not
            ' rethrown. The caller sees a failure only as ByRef outputs that were never updated.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", MethodBase.GetCurrentMethod().Name, ex.Message)
            ' The ByRef outputs assigned after the Select Case keep the caller's values. Fields
            ' set before the failure, such as _serverName, _MDBName, _topSelectedTabName and
            ' possibly _currentQuery, keep their new values.
            objDB = Nothing
        End Try
    End Sub
End Class

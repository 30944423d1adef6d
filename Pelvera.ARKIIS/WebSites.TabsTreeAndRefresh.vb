Imports Microsoft.Web.Administration
Imports Microsoft.VisualBasic.Compatibility
Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKIIS.Common

''' <summary>
''' The web sites report window's tabs, server tree, refresh, context menu and the state it shows
''' to the main window (IToolBarUpdate, IWebSitesInfo).
''' </summary>
Partial Public Class WebSites
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set while code, not the user, is choosing a bottom tab (here or in
    ''' DisplayWebSitesProperties). TabControl_SelectedIndexChanged rebuilds and selects the bottom
    ''' tabs, which raises SelectedIndexChanged; the flag keeps that event from re-entering
    ''' bottomTab_SelectedIndexChanged and showing the report a second time.
    ''' </summary>
    Private _isBottomTabChanging As Boolean

#Region "Tabs"

    ''' <summary>
    ''' Adds the top tabs of the Web Site Settings or the ASP.NET Settings report, in the order
    ''' DBSupport.GetReportIDforTabPages counts them. The tab change handler is held off while the
    ''' tabs are added; the tree selection shows the first report.
    ''' </summary>
    Private Sub AddTabs()
        ' Clearing and adding pages changes TopTab's selected index. With the handler detached
        ' those changes show no report. The Finally reattaches it even when GetTopTabs throws, so
        ' user clicks on the tabs keep working.
        RemoveHandler TopTab.SelectedIndexChanged, AddressOf TabControl_SelectedIndexChanged
        Try
            ' The old pages go first, so a switch between the two reports does not leave the other
            ' report's tabs behind.
            TopTab.TabPages.Clear()
            For Each tabName As String In DBSupport.GetTopTabs(_webSiteSetting)
                ' The tab text is both key and caption, so later lookups by name, such as "ISAPI
                ' Filters" in websiteTree_AfterSelect, compare against the caption.
                TopTab.TabPages.Add(tabName, tabName)
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            AddHandler TopTab.SelectedIndexChanged, AddressOf TabControl_SelectedIndexChanged
        End Try
    End Sub

    ''' <summary>
    ''' A bottom tab picked by the user shows its report: the top tab's report is shown again with
    ''' that bottom tab, which the top tab handler rebuilds and selects through _bottomTabTag.
    ''' </summary>
    Private Sub bottomTab_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles bottomTab.SelectedIndexChanged
        ' Read before anything else, because the top tab handler rebuilds the bottom tabs and the
        ' selected index can change while it runs.
        Dim index As Integer = bottomTab.SelectedIndex
        ' Skips three cases: re-entry from a selection made in code, a disabled top tab, and the
        ' index -1 reported while the tab pages are cleared.
        If _isBottomTabChanging Or Not TopTab.Enabled Or index < 0 Then Exit Sub
        Try
            _isBottomTabChanging = True
            ' TabControl_SelectedIndexChanged reads _bottomTabTag to pick the bottom tab when it
            ' rebuilds them. For example, a click on the third bottom tab sets it to 2.
            _bottomTabTag = index
            TabControl_SelectedIndexChanged(TopTab, e)
            ' The rebuilt tabs may be fewer than before. The bound check keeps SelectTab from
            ' throwing when the clicked index no longer exists.
            If index < bottomTab.TabCount Then bottomTab.SelectTab(index)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            ' Reset so that a later top tab change by the user does not reuse this bottom tab
            ' index.
            _bottomTabTag = -1
            _isBottomTabChanging = False
        End Try
    End Sub

#End Region

#Region "Server tree"

    ''' <summary>
    ''' Shows the report of the selected server, web site, application or virtual directory, as
    ''' tvwFavorites_AfterSelect does for the favourite groups. Selections made in code (action
    ''' Unknown) and the selection of a right click do not refresh the report.
    ''' </summary>
    Private Sub websiteTree_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles websiteTree.AfterSelect
        Try
            ' The action is Unknown when SelectedNode is set in code, as this handler and
            ' websiteTree_AfterCollapse do. Those selections therefore do not reload the report.
            If e.Action = TreeViewAction.Unknown Or e.Node Is Nothing Then Exit Sub
            ' The flag is one-shot: it swallows exactly one AfterSelect and is then cleared, so
            ' the next left click shows its report.
            If _isNodeRightClick Then
                _isNodeRightClick = False
                Exit Sub
            End If
            ' "No server(s) added to the list" is the only node without an image key.
            If e.Node.ImageKey = String.Empty Or e.Node.ImageKey = "No server" Then
                ' The placeholder node has no server to report on. The report area is swapped for
                ' the no-data panel, the grid is unbound and the main window's toolbar commands
                ' are disabled.
                NoDataPanel.Visible = True
                TopTab.Visible = False
                bottomTab.Visible = False
                DataGrid.DataSource = Nothing
                MainForm.ToolstripMenuEnable(False)
                Exit Sub
            End If
            Cursor.Current = Cursors.WaitCursor
            ' Switches the window to server tree mode. The favourites tree loses its selection and
            ' group name, so the report follows _serverName instead of a group.
            _isWebSiteTreeLevel = True
            _isFavoriteTreelevel = False
            _groupName = String.Empty
            tvwFavorites.SelectedNode = Nothing
            ' Setting the node in code raises AfterSelect again with action Unknown, which the
            ' first check of this handler ignores.
            websiteTree.SelectedNode = e.Node
            ' The server is the root of the selected node.
            Dim serverNode As TreeNode = e.Node
            ' Walks up to the root. For example, a virtual directory under "Virtual Directories",
            ' under a web site, under server S, yields S. The root's Name holds the server name
            ' used for IIS connections and for the database rows.
            Do While serverNode.Parent IsNot Nothing
                serverNode = serverNode.Parent
            Loop
            _serverName = serverNode.Name
            NoDataPanel.Visible = False
            TopTab.Visible = True
            MainForm.ToolstripMenuEnable(True)
            ' Virtual directories and applications have no ISAPI Filters tab (index 11).
            If _webSiteSetting AndAlso TopTab.TabCount > 11 Then
                If e.Node.ImageKey = "VirtualDirectory" Or e.Node.ImageKey = "Virtual Directories" Or e.Node.ImageKey = "application" Then
                    If TopTab.TabPages(11).Text = "ISAPI Filters" Then TopTab.TabPages.RemoveAt(11)
                ElseIf TopTab.TabPages(11).Text <> "ISAPI Filters" Then
                    TopTab.TabPages.Insert(11, "ISAPI Filters", "ISAPI Filters")
                End If
            End If
            ' _topTabTag is a one-time request from the Reports pane; selecting another tab raises
            ' the tab change, which shows the report.
            If _topTabTag > 0 And _topTabTag < TopTab.TabCount And TopTab.SelectedIndex <> _topTabTag Then
                TopTab.SelectTab(_topTabTag)
            Else
                TabControl_SelectedIndexChanged(TopTab, e)
            End If
            ' Cleared after use, so the next tree selection stays on the tab the user is on.
            _topTabTag = -1
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            ' Restored in the Finally, so an exception while loading the report cannot leave the
            ' wait cursor showing.
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Loads the children of a node the first time it opens (its only child is "Loading"): the web
    ''' sites of a server; the applications and the "Virtual Directories" of a web site.
    ''' </summary>
    Private Sub websiteTree_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles websiteTree.AfterExpand
        ' Declared outside the Try so the Finally can dispose the remote connection whether
        ' loading succeeds or not.
        Dim manager As ServerManager = Nothing
        Dim serverNode As TreeNode = e.Node
        Try
            ' "Loading" is the placeholder child added to each new server or web site node. Any
            ' other set of children means the node was already filled, so reopening it does not
            ' query IIS again.
            If e.Node.Nodes.Count <> 1 OrElse e.Node.Nodes(0).Text <> "Loading" Then Exit Sub
            Cursor.Current = Cursors.WaitCursor
            Do While serverNode.Parent IsNot Nothing
                serverNode = serverNode.Parent
            Loop
            ' Connects to IIS on the server named by the root node. If this throws, the error is
            ' logged and the "Loading" child stays, because clearing comes after, so the next
            ' expand tries again.
            manager = ServerManager.OpenRemote(serverNode.Name)
            e.Node.Nodes.Clear()
            If e.Node.ImageKey = "Server" Then
                For Each webSite As Site In manager.Sites
                    ' The site name is both key and text. The site ID is stored in Tag as a string
                    ' and is what later expands and reports use to find the site.
                    Dim siteNode As TreeNode = e.Node.Nodes.Add(webSite.Name, webSite.Name, "WebSite", "WebSite")
                    siteNode.Tag = CStr(webSite.Id)
                    ' The placeholder gives the site an expand glyph and is replaced on the first
                    ' expand.
                    siteNode.Nodes.Add("Loading", "Loading", "WebSite", "WebSite")
                Next
            ElseIf e.Node.ImageKey = "WebSite" Then
                For Each webSite As Site In manager.Sites
                    ' Compared as strings because Tag holds CStr of the ID.
                    If CStr(webSite.Id) = CStr(e.Node.Tag) Then
                        Dim directoriesNode As TreeNode = Nothing
                        For Each siteApplication As Microsoft.Web.Administration.Application In webSite.Applications
                            ' The application "/" is the site root itself, so it gets no node of
                            ' its own.
                            If siteApplication.Path <> "/" Then
                                ' The text is the last path segment and the key keeps the full
                                ' path; for example "/shop/admin" shows as "admin". The site ID is
                                ' copied to Tag so the application's report can find its site.
                                e.Node.Nodes.Add(siteApplication.Path, Mid(siteApplication.Path, InStrRev(siteApplication.Path, "/") + 1), "application", "application").Tag = e.Node.Tag
                            End If
                            ' Virtual directories of every application, the root application
                            ' included, are gathered under one "Virtual Directories" node. A
                            ' directory whose path is "/" is the application's own root and is
                            ' skipped.
                            For Each directory As VirtualDirectory In siteApplication.VirtualDirectories
                                If directory.Path <> "/" Then
                                    ' The folder node is made only on the first directory found,
                                    ' so a site without virtual directories gets no empty folder.
                                    If directoriesNode Is Nothing Then
                                        directoriesNode = e.Node.Nodes.Add("Virtual Directories", "Virtual Directories", "Virtual Directories", "Virtual Directories")
                                        directoriesNode.Tag = e.Node.Tag
                                    End If
                                    ' Named like applications: the path "/images" shows as
                                    ' "images". Each child carries the site ID in Tag, as the
                                    ' folder does.
                                    directoriesNode.Nodes.Add(directory.Path, Mid(directory.Path, InStrRev(directory.Path, "/") + 1), "VirtualDirectory", "VirtualDirectory").Tag = e.Node.Tag
                                End If
                            Next
                        Next
                    End If
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            ' Disposing the ServerManager releases the remote configuration connection. The
            ' Finally also runs after the early Exit Sub, when manager is still Nothing.
            If manager IsNot Nothing Then manager.Dispose()
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Selects the collapsed node (in code, so the report stays) and takes its server.
    ''' </summary>
    Private Sub websiteTree_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles websiteTree.AfterCollapse
        Try
            ' Set in code, so AfterSelect sees action Unknown and keeps the current report. This
            ' keeps the selection off a child node that the collapse has just hidden.
            websiteTree.SelectedNode = e.Node
            ' Only a server node carries the server name in Name. Collapsing a lower node leaves
            ' _serverName as it was.
            If e.Node.ImageKey = "Server" Then _serverName = e.Node.Name
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

#End Region

#Region "Context menu and keys"

    ''' <summary>F5 refreshes the report, as the Refresh button does.</summary>
    Private Sub Report_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGrid.KeyUp, websiteTree.KeyUp
        Try
            ' KeyData equals Keys.F5 only when no modifier is held, so Ctrl+F5 or Shift+F5 do
            ' nothing here.
            If e.KeyData = Keys.F5 Then RefreshIcon_Click(sender, e)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    ''' <summary>A right click on the grid or the server tree opens the report's context menu.</summary>
    Private Sub Report_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGrid.MouseUp, websiteTree.MouseUp
        Try
            If e.Button = Windows.Forms.MouseButtons.Right Then
                ' The menu's commands go through MainForm, which acts on its active child. The
                ' menu therefore opens only for the window that is that child.
                If MainForm.ActiveMdiChild IsNot Me Then Exit Sub
                Activate()
                ' The point is in the coordinates of the clicked control, which is also passed as
                ' the menu's owner.
                ctMenu.Show(CType(sender, Control), New Point(e.X, e.Y))
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    Private Sub menuExport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuExport.Click
        ' Export and print preview differ only in this flag: False exports, and menuPrintPreview
        ' passes True.
        MainForm.ExportReport(False)
    End Sub

    Private Sub menuPrintPreview_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuPrintPreview.Click
        MainForm.ExportReport(True)
    End Sub

    Private Sub menuRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuRefresh.Click
        RefreshIcon_Click(sender, e)
    End Sub

    Private Sub menuFilter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuFilter.Click
        ' Filter and Customize click the main window's own menu items, so the context menu does
        ' exactly what the main menu does.
        MainForm.FilterToolStripMenuItem.PerformClick()
    End Sub

    Private Sub menuCustomize_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuCustomize.Click
        MainForm.Customize.PerformClick()
    End Sub

#End Region

#Region "Refresh"

    ''' <summary>
    ''' Shows the report of the current top and bottom tab again, as the Filter dialog asks once it
    ''' has rewritten the filter table, with only the rows that the table's condition for this
    ''' server and tabs keeps.
    ''' </summary>
    Public Sub DisplayWebSitesProperties()
        ' Read before the rebuild. It is -1 when the report has no bottom tabs, so no bottom tab
        ' is reselected.
        Dim bottom As Integer = IIf(bottomTab.Visible, bottomTab.SelectedIndex, -1)
        Dim db As New DataBase
        Dim condition As String = String.Empty
        Try
            ' Keeps bottomTab_SelectedIndexChanged from reloading the report while the tabs are
            ' rebuilt and reselected here.
            _isBottomTabChanging = True
            _bottomTabTag = bottom
            ' Shows the report of the current tabs, which the stored filter below then narrows.
            TabControl_SelectedIndexChanged(TopTab, EventArgs.Empty)
            If bottom >= 0 And bottom < bottomTab.TabCount Then bottomTab.SelectTab(bottom)
            ' The filter table follows the report: tblDotNetFilter for ASP.NET Settings,
            ' tblWebSiteFilter otherwise. GetFilterCondition returns the condition through its
            ' ByRef argument and returns True only when one is stored for this server and these
            ' tabs; otherwise the report stays unfiltered.
            If db.GetFilterCondition(_serverName, IIf(_dotNetSetting, "tblDotNetFilter", "tblWebSiteFilter"), condition, _topSelectedTabName, _bottomSelectedTabName) Then
                ' The condition is joined with " where " when the query has none yet, found by a
                ' case-insensitive search, and with " and " otherwise. So "select * from T"
                ' becomes "select * from T where C", and "select * from T where A=1" becomes
                ' "select * from T where A=1 and C".
                ResultQuery = ResultQuery & IIf(InStr(1, ResultQuery, " where ", CompareMethod.Text) = 0, " where ", " and ") & condition
                db.ReadRecord(ResultQuery, DataGrid, CurrentDBName, False, False)
                mnuFilterStatus.Text = "Filter: Applied"
            End If
        Finally
            ' There is no Catch, so an exception goes to the caller, but both fields are still
            ' reset.
            _bottomTabTag = -1
            _isBottomTabChanging = False
        End Try
    End Sub

    ''' <summary>
    ''' One routine serves both reports; DisplayWebSitesProperties picks the filter table from
    ''' _dotNetSetting.
    ''' </summary>
    Public Sub DisplayDotNetProperties()
        DisplayWebSitesProperties()
    End Sub

    ''' <summary>
    ''' Carries the collector chosen in RefreshReport to processStatusUpdater_ProcessStart, which
    ''' the progress window raises. It is set just before StartProcess and cleared in
    ''' RefreshReport's Finally.
    ''' </summary>
    Private _refreshCollector As Action

    ''' <summary>
    ''' Deletes this server's rows of every table of the current top tab (one per bottom tab) in
    ''' the report database and collects them again from IIS: through this window's collector of the
    ''' tab, under its progress window, where it has one; else the report collects them when the tab
    ''' is shown again.
    ''' </summary>
    Private Sub RefreshReport(ByVal mdbName As String, ByVal tableOf As Func(Of String, String, String), ByVal collector As Action)
        Dim db As New DataBase
        Dim bottoms As New List(Of String)
        Try
            Cursor.Current = Cursors.WaitCursor
            ' Each bottom tab has its own table, so every one is emptied. With no bottom tabs, the
            ' empty name asks the lookup for the top tab's single table.
            If bottomTab.Visible Then
                For Each page As TabPage In bottomTab.TabPages
                    bottoms.Add(page.Text)
                Next
            Else
                bottoms.Add(String.Empty)
            End If
            For Each bottom As String In bottoms
                ' Deletes only the rows of _serverName, so other servers' data stay. The server
                ' name goes through db.Quotes before it joins the SQL.
                db.DeleteRecord("Delete * from " & tableOf(_topSelectedTabName, bottom) & " where [Server name] = " & db.Quotes(_serverName), mdbName, "")
            Next
            ' A tab without a collector only loses its rows here; the report collects them again
            ' when shown below.
            If collector IsNot Nothing Then
                ' Builds the database path in the application folder. TrimEnd avoids a doubled
                ' backslash whether or not the startup path ends with one: "C:\App\" and "x.mdb"
                ' give "C:\App\x.mdb".
                _mdbPath = Product.GetApplicationStartupPath.TrimEnd("\"c) & "\" & mdbName
                _refreshCollector = collector
                ' Cleared before the run, so a cancel left over from an earlier run does not stop
                ' this one.
                isCanceled = False
                processStatusUpdater = New ProcessStatusUpdater(True)
                ' StartProcess raises ProcessStart, whose handler runs _refreshCollector under the
                ' progress window.
                processStatusUpdater.StartProcess(Me, "", Nothing)
            End If
            ' Keeps the user's bottom tab across the reload that follows.
            _bottomTabTag = bottomTab.SelectedIndex
            TabControl_SelectedIndexChanged(TopTab, EventArgs.Empty)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            ' Dropped in the Finally, so a later refresh creates its own progress window and never
            ' reruns this collector.
            processStatusUpdater = Nothing
            _refreshCollector = Nothing
            _bottomTabTag = -1
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>Runs the collector that RefreshReport chose, under the progress window.</summary>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As Pelvera.Office.Application.UI.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Try
            ' The event can come with no collector set, and then it does nothing.
            If _refreshCollector IsNot Nothing Then _refreshCollector()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    Private Sub websiteRefresh()
        Dim db As New DataBase
        Dim collector As Action = Nothing
        ' Matched on the exact tab caption, case and spaces included. A tab not listed leaves
        ' collector as Nothing, so its rows are only deleted and then collected by the report.
        Select Case _topSelectedTabName
            Case "Directory Browsing" : collector = AddressOf CollectDirectoryBrowsingData
            Case "Error Page" : collector = AddressOf CollectErrorPageData
            Case "Failed Request Tracing" : collector = AddressOf CollectFRTracingData
            Case "Handler Mappings" : collector = AddressOf CollectHandlerMappingData
            Case "HTTP Response Headers" : collector = AddressOf CollectHTTPHeadersData
            Case "ISAPI Filters" : collector = AddressOf CollectISAPIFiltersData
            Case "MIME Types" : collector = AddressOf CollectMIMETypeData
            Case "Modules" : collector = AddressOf CollectModuleData
            Case "Output Caching" : collector = AddressOf CollectOutputCachingData
            Case "Compilation" : collector = AddressOf CollectCompilationData
            Case "Globalization" : collector = AddressOf CollectGlobalizationData
            Case "Profile" : collector = AddressOf CollectProfileData
            Case "Trust Levels" : collector = AddressOf CollectTrustData
            Case "Application Settings" : collector = AddressOf CollectApplicationSettingData
            Case "Connection Strings " : collector = AddressOf CollectConnectionStringsData
            Case "Machine Key" : collector = AddressOf CollectMachineKeyData
            Case "Pages and Controls" : collector = AddressOf CollectPagesData
            Case "Providers" : collector = AddressOf CollectProviderData
            Case "Session State" : collector = AddressOf CollectSessionStateData
        End Select
        ' The two reports use different databases and table lookups. The lambda adapts the ByRef
        ' lookup to the Func that RefreshReport calls once per bottom tab.
        If _webSiteSetting Then
            RefreshReport(_webSiteMDBName, Function(top, bottom) TableName(AddressOf db.GetTableNameforWebSiteSettings, top, bottom), collector)
        Else
            RefreshReport(_DotNetMDBName, Function(top, bottom) TableName(AddressOf db.GetTableNameforDotNetSettings, top, bottom), collector)
        End If
    End Sub

    Private Sub virtualDirectoryRefresh()
        Dim db As New DataBase
        ' Read now, so the collector later runs for the site that was selected when the refresh
        ' started.
        Dim site As String = _SelectedWebSiteID
        ' Unlike the server-level collectors, these take the site ID.
        Dim collector As Action(Of String) = Nothing
        Select Case _topSelectedTabName
            Case "General" : collector = AddressOf CollectVirdirGeneralData
            Case "ASP" : collector = AddressOf CollectVirDirASPSettingData
            Case "Authentication" : collector = AddressOf CollectVirDirAuthenticationData
            Case "CGI" : collector = AddressOf CollectVirDirCGIData
            Case "Compression" : collector = AddressOf CollectVirDirCompression
            Case "Default Documents" : collector = AddressOf CollectVirDirDefaultDocData
            Case "Directory Browsing" : collector = AddressOf CollectVirDirBrowsingData
            Case "Error Page" : collector = AddressOf CollectVirDirErrorPageData
            Case "Failed Request Tracing" : collector = AddressOf CollectVirDirFailedRequestData
            Case "Handler Mappings" : collector = AddressOf CollectVirDirHandlerMappingData
            Case "HTTP Response Headers" : collector = AddressOf CollectVirDirHTTPHeadersData
            Case "MIME Types" : collector = AddressOf CollectVirDirMIMETypeData
            Case "Modules" : collector = AddressOf CollectVirDirModuleData
            Case "Output Caching" : collector = AddressOf CollectVirDirCatchingData
            Case "Compilation" : collector = AddressOf CollectVirDirCompilationData
            Case "Globalization" : collector = AddressOf CollectVirDirGlobalizationData
            Case "Profile" : collector = AddressOf CollectVirDirProfileData
            Case "Trust Levels" : collector = AddressOf CollectVirDirTrustData
            Case "Application Settings" : collector = AddressOf CollectVirDirApplicationSetting
            Case "Connection Strings " : collector = AddressOf CollectVirDirConnectionStringsData
            Case "Machine Key" : collector = AddressOf CollectVirDirMachineKeyData
            Case "Pages and Controls" : collector = AddressOf CollectVirDirPagesData
            Case "Providers" : collector = AddressOf CollectVirDirProviderData
            Case "Session State" : collector = AddressOf CollectVirDirSessionStateData
        End Select
        Dim run As Action = Nothing
        ' Wrapped in a parameterless Action so RefreshReport treats every level alike. It stays
        ' Nothing when the tab has no collector.
        If collector IsNot Nothing Then run = Sub() collector(site)
        If _webSiteSetting Then
            RefreshReport(_webSiteVirDirMDBName, Function(top, bottom) TableName(AddressOf db.GetTableNameforVirWebSiteSettings, top, bottom), run)
        Else
            RefreshReport(_DotNetMDBName, Function(top, bottom) TableName(AddressOf db.GetTableNameforVirDotNetSettings, top, bottom), run)
        End If
    End Sub

    Private Sub ApplicationRefresh()
        Dim db As New DataBase
        If _webSiteSetting Then
            ' Applications have no collector here: their rows are deleted and the report collects
            ' them again when shown.
            RefreshReport(_applicationWebSiteMDBName, Function(top, bottom) TableName(AddressOf db.GetWebSiteApplicationTableName, top, bottom), Nothing)
        Else
            RefreshReport(_applicationDotNetMDBName, Function(top, bottom) TableName(AddressOf db.GetDotNetApplicationTableName, top, bottom), Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Matches the DataBase table name lookups, which return the name through the ByRef argument;
    ''' TableName ignores the Object result.
    ''' </summary>
    Private Delegate Function TableLookup(ByVal topTab As String, ByRef table As String, ByVal bottomTab As String) As Object

    ''' <summary>
    ''' Turns such a lookup into a plain function. If the lookup leaves table unset, the result is
    ''' the empty string.
    ''' </summary>
    Private Shared Function TableName(ByVal lookup As TableLookup, ByVal topTab As String, ByVal bottomTab As String) As String
        Dim table As String = String.Empty
        lookup(topTab, table, bottomTab)
        Return table
    End Function

    ''' <summary>
    ''' Empties the data tables of the current top tab, so that the report collects them again for
    ''' the group or server shown.
    ''' </summary>
    Private Sub DeleteTablesForFavorites(ByVal isGroupLevel As Boolean)
        Dim db As New DataBase
        ' DataBase picks which data tables to empty from the top tab and the two report flags.
        db.DeleteTablesForFavorites(_topSelectedTabName, _webSiteSetting, _dotNetSetting)
    End Sub

#End Region

#Region "Advanced filters"

    ''' <summary>Clears the advanced filter dialog before it is filled for a new or edited filter.</summary>
    Public Function resetAdvancedFilter() As Boolean
        ' Clears each list and text separately. It returns False and logs when any step throws,
        ' True otherwise.
        Try
            frmAdvancedFilter.cboField.Items.Clear()
            frmAdvancedFilter.cboOperator.Items.Clear()
            frmAdvancedFilter.cboSelectedFields.Items.Clear()
            frmAdvancedFilter.cboValue.Items.Clear()
            frmAdvancedFilter.cboValue.Text = String.Empty
            frmAdvancedFilter.txtFilterName.Text = String.Empty
            frmAdvancedFilter.lstConditions.Items.Clear()
            Return True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>The saved filters of the report are read again when the list opens.</summary>
    Private Sub cboAdvancedFilters_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAdvancedFilters.DropDown
        Dim db As New DataBase
        ' Saved before the list is refilled, because reloading it can change the text.
        Dim selected As String = cboAdvancedFilters.Text
        Try
            ' Refills the combo from the database. The result, whether any saved filter exists,
            ' enables or disables Edit and Delete.
            Dim found As Boolean = db.GetAdvancedFilterName(Me, cboAdvancedFilters)
            cmdEditFilter.Enabled = found
            cmdDeleteFilter.Enabled = found
            ' The user's filter is shown again only if it still exists after the reload.
            If cboAdvancedFilters.Items.Contains(selected) Then cboAdvancedFilters.Text = selected
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    ''' <summary>The operators offered for the quick filter follow the type of the chosen field.</summary>
    Private Sub cmbSelectedField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSelectedField.SelectedIndexChanged
        Dim db As New DataBase
        Try
            ' An entry whose item data is -1 has no type to load operators for, so the operators
            ' stay as they are.
            If cmbSelectedField.SelectedIndex < 0 OrElse VB6.GetItemData(cmbSelectedField, cmbSelectedField.SelectedIndex) = -1 Then Exit Sub
            cmbSelectedOperators.Items.Clear()
            txtEnteredValue.Text = String.Empty
            ' The chosen field's item data is passed as a Short to pick which operators are
            ' loaded.
            db.LoadFilterOperatorsToCombo(cmbSelectedOperators, CShort(VB6.GetItemData(cmbSelectedField, cmbSelectedField.SelectedIndex)))
            If cmbSelectedOperators.Items.Count > 0 Then
                ' Removing and then inserting puts the prompt at index 0 exactly once, whether or
                ' not the loader added it.
                cmbSelectedOperators.Items.Remove("---Select Operator---")
                cmbSelectedOperators.Items.Insert(0, "---Select Operator---")
                cmbSelectedOperators.SelectedIndex = 0
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the advanced filter dialog for a new filter of the report, then applies the saved
    ''' filter, as cmdEditFilter_Click does for an existing one.
    ''' </summary>
    Private Sub cmdCreateNewFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCreateNewFilter.Click
        Dim db As New DataBase
        Dim filter As AdvancedFilterInfo
        Try
            ' Without field names there is no report to filter, so the dialog does not open.
            If AllFieldName Is Nothing OrElse AllFieldName.Length = 0 Then Exit Sub
            resetAdvancedFilter()
            ' Kept so that a cancelled dialog restores the filter that was showing.
            CurrentFilterName = cboAdvancedFilters.Text
            filter = New AdvancedFilterInfo()
            filter.ReportID = ReportID
            filter.ReportType = mVariables.ReportTypeEnum.ReportTypeWebSiteStandardReport
            frmAdvancedFilter.CurrentPath = Product.GetApplicationStartupPath()
            filter.ReportDatabaseName = CurrentDBName
            filter.DefaultSQLQuery = CurrentQuery
            filter.EditFilter = False
            filter.SQLWhereClause = advancedFilterWhereClause
            sqlWhereClause = advancedFilterWhereClause
            filter.CommaSeparatedFieldsList = String.Join(",", AllFieldName)
            filter.ReportTableName = TableNameforSelectedField
            filter.FieldsList = AllFieldName
            filter.Mode = SavedFilter.SavedFilterModeEnum.SavedFilterModeNew
            filter.FilterType = SavedFilter.FilterTypeEnum.FilterTypeUserDefinedObjectReportFilter
            ' Set before ResetAll and ShowDialog, which prepare and run the dialog for this
            ' filter.
            frmAdvancedFilter.gAdvFilterInfo = filter
            frmAdvancedFilter.ResetAll()
            frmAdvancedFilter.SetToolBarStatus()
            ' Modal, so the code below runs only after the dialog closes.
            frmAdvancedFilter.ShowDialog()
            ' Reloaded after the dialog, so a newly saved filter appears in the list.
            Dim found As Boolean = db.GetAdvancedFilterName(Me, cboAdvancedFilters)
            cmdEditFilter.Enabled = found
            cmdDeleteFilter.Enabled = found
            If Not frmAdvancedFilter.IsCancelled Then
                ' An empty ResultQuery leaves the grid and filter status unchanged.
                If ResultQuery <> String.Empty Then
                    db.ReadRecord(ResultQuery, DataGrid, CurrentDBName, False, False)
                    cboAdvancedFilters.Text = frmAdvancedFilter.txtFilterName.Text
                    mnuFilterStatus.Text = "Filter: " & cboAdvancedFilters.Text & " (Advanced Filter)"
                    isAppliedFilter = True
                    ' The quick filter controls go back to their prompts while the advanced filter
                    ' is applied.
                    cmbSelectedField.Text = "---Select Field---"
                    cmbSelectedOperators.Text = "---Select Operator---"
                    txtEnteredValue.Text = String.Empty
                    UpdateFilter()
                    ' Records the applied advanced filter, by name, for this report.
                    db.InsertFilterCondition(ReportID, "0", False, True, String.Empty, cboAdvancedFilters.Text)
                End If
                ' Set back to True, so the next opening counts as cancelled unless the user saves.
                frmAdvancedFilter.IsCancelled = True
            Else
                cboAdvancedFilters.Text = CurrentFilterName
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

#End Region

#Region "Main window state"

    Public ReadOnly Property isFilterEnabled() As Boolean Implements IToolBarUpdate.isFilterEnabled
        Get
            ' Filtering is offered only while a report is shown; the top tabs are hidden whenever
            ' the no-data panel is up.
            Return TopTab.Visible
        End Get
    End Property

    Public ReadOnly Property isTreeviewChecked() As Boolean Implements IToolBarUpdate.isTreeviewChecked
        Get
            Return _treeviewVisible
        End Get
    End Property

    ''' <summary>
    ''' These flags and the path tell the main window what kind of node the report is about; each
    ''' getter only returns a field set elsewhere in this class.
    ''' </summary>
    Public ReadOnly Property isWebsitesServerLevel() As Boolean Implements IWebSitesInfo.isWebsitesServerLevel
        Get
            Return _serverLevel
        End Get
    End Property

    Public ReadOnly Property isDirectoryLevel() As Boolean Implements IWebSitesInfo.isDirectoryLevel
        Get
            Return _DirectoryLevel
        End Get
    End Property

    Public ReadOnly Property isApplicationLevel() As Boolean Implements IWebSitesInfo.isApplicationLevel
        Get
            Return _IsApplicationLevel
        End Get
    End Property

    Public ReadOnly Property isSitesLevel() As Boolean Implements IWebSitesInfo.isSitesLevel
        Get
            Return _SiteLevel
        End Get
    End Property

    Public ReadOnly Property selectedNodePath() As String Implements IWebSitesInfo.selectedNodePath
        Get
            Return _selectedNodeFullPath
        End Get
    End Property

#End Region

End Class

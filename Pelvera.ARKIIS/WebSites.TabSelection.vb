' Rebuilds the WebSites report view each time the top settings tab changes. The selected tree
' node's image key picks a level: group, server, site, application or virtual directory. The
' web-site-settings chain or the ASP.NET-settings chain then does the work for that level. It sets
' the level flags, refills the bottom tabs for the chosen top tab, sets the window title and
' resolves the group name. It asks the Common helper for the selected properties, maps the tab
' pair to a table through DataBase, and passes everything to a Display routine that fills DataGrid
' and the form's query fields. When this form is the active MDI child, the field list and the
' quick or advanced filter controls are then restored from the global database, while painting
' stays locked, the cursor shows as busy and TopTab stays disabled.
Option Strict Off
Option Explicit On

Imports Microsoft.Win32
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System
Imports System.Security
Imports System.Management
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports vs = Microsoft.Web.Administration
Imports comobj = Microsoft.Web.Administration
Imports System.Security.Principal
Imports Pelvera.Office.Application.Word
Imports Pelvera.Office.Application.Excel


Imports Pelvera.ARKIIS.UIManagement
Imports Pelvera.ARKIIS.Common
Imports Pelvera.ARKIIS.UIManagement.ARKServiceConnect
Imports Pelvera.ARKIIS.UIManagement.Utility
Imports Pelvera.ARKIIS.UIManagement.Definitions
Imports Pelvera.ARKIIS.UIManagement.ServerDetails
Imports Pelvera.ARKIIS.UIManagement.Reporting

Partial Public Class WebSites
    Inherits System.Windows.Forms.Form

#Region "TopTab and Bottom Tab Selected Index Changed Event"
    Private Sub TabControl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopTab.SelectedIndexChanged

        ' With On Error Resume Next, any runtime error in this handler moves execution to the next
        ' statement instead of ending it. A failed helper call, a missing selected node or a
        ' failed cast therefore does not stop the rest of the refresh. Later steps run with
        ' whatever values the variables already hold.
        On Error Resume Next
        ' Declared as Object so that, under Option Strict Off, CurrentQuery,
        ' TableNameforSelectedField, CurrentDBName, ReportID and the field-list members are bound
        ' at run time on whichever form is the active MDI child.
        Dim Ctl As Object
        Dim objDataBase As Pelvera.ARKIIS.Common.DataBase
        Dim bIsExists As Boolean
        Dim groupNamereturn As String

        Dim strSelTable As String
        Dim objCommon As Pelvera.ARKIIS.UIManagement.Common

        Dim bIsAdvanced As Boolean
        Dim SAdvanced As String
        Dim vfieldname As String
        Dim voperator As String
        Dim vvalue As String
        Dim bIsQuick As Boolean
        Dim vFilerequires As String
        Dim treeviewimagekey1 As String

        ' New helper instances are created per event; objCommon is released to Nothing at the end
        ' of the handler.
        objDataBase = New Pelvera.ARKIIS.Common.DataBase
        objCommon = New Pelvera.ARKIIS.UIManagement.Common
        strSelTable = String.Empty

        ' Every result variable starts empty or False, so a branch that skips a helper call still
        ' leaves a known value for the title, the group flag and the filter steps.
        bIsQuick = False    ' Variable Declaration 
        bIsAdvanced = False
        vfilerequires = String.Empty
        SAdvanced = String.Empty
        vfieldname = String.Empty
        voperator = String.Empty
        vvalue = String.Empty
        bIsExists = False
        groupNamereturn = String.Empty
        treeviewimagekey1 = String.Empty


        ' LockWindowUpdate stops this window from repainting while tab pages are cleared and
        ' re-added and the grid reloads, so intermediate states are not drawn; passing IntPtr.Zero
        ' releases it.
        LockWindowUpdate(Me.Handle)

        ' Taken from the web-site tree even when the favorites tree drives this refresh.
        _selectedNodeFullPath = websiteTree.SelectedNode.FullPath

        ' The top tab caption is the key for every Select Case below; the bottom name is cleared
        ' so a value from the previous tab is not reused.
        _topSelectedTabName = TopTab.SelectedTab.Text
        _bottomSelectedTabName = ""

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' Disabled so that no further tab change can be made until this load finishes; it is
        ' re-enabled at the end and at the early exits.
        TopTab.Enabled = False

        ' The image key of the selected node decides the level. From the favorites tree, a missing
        ' node, a blank key or ShowLines being False all fall back to "group". If neither tree
        ' flag is set, the key stays empty, no level branch matches, and only the toolbar and
        ' filter steps run.
        If _isWebSiteTreeLevel = True Then
            treeviewimagekey1 = websiteTree.SelectedNode.ImageKey
        ElseIf _isFavoriteTreelevel = True Then
            If tvwFavorites.ShowLines = True Then
                If IsNothing(tvwFavorites.SelectedNode) = False Then
                    treeviewimagekey1 = tvwFavorites.SelectedNode.ImageKey

                    If treeviewimagekey1.Trim = String.Empty Then
                        treeviewimagekey1 = "group"
                    End If
                Else
                    treeviewimagekey1 = "group"
                End If
            Else
                treeviewimagekey1 = "group"
            End If
        End If

        ' Web-site settings for a group node ("group" or "GARight"), handled as server level but
        ' with the favorites group as context.
        If (treeviewimagekey1 = "group" Or treeviewimagekey1 = "GARight") And _webSiteSetting = True Then
            _serverLevel = True
            _SiteLevel = False
            _DirectoryLevel = False
            _IsApplicationLevel = False

            _IsApplicationLevel = False
            ' The bottom tab set depends only on the top tab caption, and the same table is
            ' repeated in every level branch. Pages are added by caption, so their order fixes
            ' which page an index in _bottomTabTag picks. A top tab without sub-pages hides
            ' bottomTab.
            Select Case _topSelectedTabName
                Case "ASP"
                    bottomTab.TabPages.Clear()
                    bottomTab.TabPages.Add("Behavior")
                    bottomTab.TabPages.Add("Debugging")
                    bottomTab.TabPages.Add("Session")
                    bottomTab.TabPages.Add("Limits")
                    bottomTab.TabPages.Add("Cache")
                    bottomTab.TabPages.Add("Com Plus")
                    bottomTab.Visible = True
                Case "Authentication"
                    bottomTab.Visible = True
                    bottomTab.TabPages.Clear()
                    bottomTab.TabPages.Add("Anonymous Authentication")
                    bottomTab.TabPages.Add("Basic Authentication")
                    bottomTab.TabPages.Add("Windows Authentication")
                    bottomTab.TabPages.Add("Digest Authentication")
                    bottomTab.TabPages.Add("Client Certificate Map Authentication")
                    bottomTab.TabPages.Add("Forms Authentication")

                Case "Error Page"
                    bottomTab.Visible = True
                    bottomTab.TabPages.Clear()
                    bottomTab.TabPages.Add("General")
                    bottomTab.TabPages.Add("Error Page")
                Case "Handler Mappings"
                    bottomTab.Visible = True
                    bottomTab.TabPages.Clear()
                    bottomTab.TabPages.Add("Permission")
                    bottomTab.TabPages.Add("Handler Mappings")
                Case "HTTP Response Headers"
                    bottomTab.Visible = True
                    bottomTab.TabPages.Clear()
                    bottomTab.TabPages.Add("Common Headers")
                    bottomTab.TabPages.Add("HTTP Response Headers")
                Case "Output Caching"
                    bottomTab.Visible = True
                    bottomTab.TabPages.Clear()
                    bottomTab.TabPages.Add("Caching General")
                    bottomTab.TabPages.Add("Caching Profile")
                Case Else
                    ' The pages are not cleared here, so the selected page's caption is set to
                    ' empty. The later SelectedTab.Text read then gives an empty bottom name for
                    ' the table lookup.
                    bottomTab.Visible = False
                    _bottomSelectedTabName = ""
                    bottomTab.SelectedTab.Text = ""
            End Select

            ' The form-level TreeviewImageKey is the value handed to GetSelectedProperties.
            TreeviewImageKey = treeviewimagekey1

            ' With no group chosen, the default group comes from tblFavoriteWebSites in the global
            ' database. The first query counts distinct group names, and the second lists them
            ' with their use flag and description. The Boolean result goes to bIsExists and the
            ' name is read from groupNamereturn. These queries span all servers, unlike the
            ' ASP.NET group branch.
            If _groupName = String.Empty Then
                bIsExists = objDataBase.GetGroupNamebyDefault("Select Count(*) from (Select distinct [Group Name] from tblFavoriteWebSites)", "Select distinct [Group Name],[Use this Group],[Group Description] from tblFavoriteWebSites", _globalDatabase, groupNamereturn)
            Else
                groupNamereturn = _groupName.Trim
                bIsExists = True
            End If

            ' The last argument is True only in the two group branches; all other levels pass
            ' False.
            objCommon.GetSelectedProperties(TreeviewImageKey, _webSiteSetting, _dotNetSetting, False, _SelectedWebSiteID, bIsExists, groupNamereturn, True)


            ' When _bottomTabTag is not -1 it is used as an index into the freshly rebuilt pages
            ' and overrides the visible selection. For example, with top tab "ASP" and
            ' _bottomTabTag = 2 the pages are Behavior (0), Debugging (1), Session (2), so the
            ' bottom name becomes "Session". With -1 the caption of the selected page is used.
            If _bottomTabTag <> -1 Then
                _bottomSelectedTabName = bottomTab.TabPages.Item(_bottomTabTag).Text
            Else
                _bottomSelectedTabName = bottomTab.SelectedTab.Text
            End If

            ' The table lookup needs both tab names, so it must follow the bottom-name step;
            ' strSelTable then goes to the display call.
            objDataBase.GetTableNameforWebSiteSettings(_topSelectedTabName, strSelTable, _bottomSelectedTabName)

            ' Group refreshes call DeleteTablesForFavorites with True every time, before the
            ' display routine runs.
            DeleteTablesForFavorites(True)

            ' CurrentQuery, ResultQuery, TableNameforSelectedField, CurrentDBName and ReportID
            ' passed here are the same form members read later through Ctl when this form is the
            ' active child.
            objCommon.DisplayWebSitesProperties(Me, _serverName, _topSelectedTabName, _bottomSelectedTabName, _webSiteMDBName, strSelTable, DataGrid, CurrentQuery, ResultQuery, TableNameforSelectedField, CurrentDBName, ReportID, RefreshServerName, advancedFilterWhereClause, _BottomTabvisible, "")

            ' The title names the group; for a group "Prod" it reads "Web Sites Report - Web Sites
            ' Settings - Group Name (Prod)".
            Me.Text = "Web Sites Report" & " - " & "Web Sites Settings" & " - " & "Group Name (" & groupNamereturn & ")"


        ElseIf (treeviewimagekey1 = "Server" And _webSiteSetting = True) Then
            ' Web-site settings for a single server node.
            _serverLevel = True
            _SiteLevel = False
            _DirectoryLevel = False
            _IsApplicationLevel = False
            Select Case _topSelectedTabName
                Case "ASP"
                    bottomTab.TabPages.Clear()
                    bottomTab.TabPages.Add("Behavior")
                    bottomTab.TabPages.Add("Debugging")
                    bottomTab.TabPages.Add("Session")
                    bottomTab.TabPages.Add("Limits")
                    bottomTab.TabPages.Add("Cache")
                    bottomTab.TabPages.Add("Com Plus")
                    bottomTab.Visible = True
                Case "Authentication"
                    bottomTab.Visible = True
                    bottomTab.TabPages.Clear()
                    bottomTab.TabPages.Add("Anonymous Authentication")
                    bottomTab.TabPages.Add("Basic Authentication")
                    bottomTab.TabPages.Add("Windows Authentication")
                    bottomTab.TabPages.Add("Digest Authentication")
                    bottomTab.TabPages.Add("Client Certificate Map Authentication")
                    bottomTab.TabPages.Add("Forms Authentication")

                Case "Error Page"
                    bottomTab.Visible = True
                    bottomTab.TabPages.Clear()
                    bottomTab.TabPages.Add("General")
                    bottomTab.TabPages.Add("Error Page")
                Case "Handler Mappings"
                    bottomTab.Visible = True
                    bottomTab.TabPages.Clear()
                    bottomTab.TabPages.Add("Permission")
                    bottomTab.TabPages.Add("Handler Mappings")
                Case "HTTP Response Headers"
                    bottomTab.Visible = True
                    bottomTab.TabPages.Clear()
                    bottomTab.TabPages.Add("Common Headers")
                    bottomTab.TabPages.Add("HTTP Response Headers")
                Case "Output Caching"
                    bottomTab.Visible = True
                    bottomTab.TabPages.Clear()
                    bottomTab.TabPages.Add("Caching General")
                    bottomTab.TabPages.Add("Caching Profile")
                Case Else
                    bottomTab.Visible = False
                    _bottomSelectedTabName = ""
                    bottomTab.SelectedTab.Text = ""
            End Select

            ' Server-level title ends with the server name instead of a group name.
            Me.Text = "Web Sites Report" & " - " & "Web Sites Settings" & " - " & _serverName

            TreeviewImageKey = treeviewimagekey1

            ' Unlike the group branch, an empty _groupName triggers no default lookup: the name
            ' stays empty and bIsExists False. A chosen group is still passed through.
            If _groupName = String.Empty Then
                groupNamereturn = String.Empty
                bIsExists = False
            Else
                groupNamereturn = _groupName.Trim
                bIsExists = True
            End If

            objCommon.GetSelectedProperties(TreeviewImageKey, _webSiteSetting, _dotNetSetting, False, _SelectedWebSiteID, bIsExists, groupNamereturn, False)


            If _bottomTabTag <> -1 Then
                _bottomSelectedTabName = bottomTab.TabPages.Item(_bottomTabTag).Text
            Else
                _bottomSelectedTabName = bottomTab.SelectedTab.Text
            End If

            objDataBase.GetTableNameforWebSiteSettings(_topSelectedTabName, strSelTable, _bottomSelectedTabName)

            ' From the web-site tree, the tables are cleared only on the first visit to a server
            ' node. Tag 0 marks the node as not yet visited and is set to 1 after clearing, so
            ' later tab changes on that node skip the clearing. From the favorites tree they are
            ' cleared on every call.
            If _isWebSiteTreeLevel = True Then
                If websiteTree.SelectedNode.Tag = 0 Then
                    DeleteTablesForFavorites(False)
                    websiteTree.SelectedNode.Tag = 1
                End If
            ElseIf _isFavoriteTreelevel = True Then
                DeleteTablesForFavorites(False)
            End If

            ' Server level uses the same display routine as the group branch.
            objCommon.DisplayWebSitesProperties(Me, _serverName, _topSelectedTabName, _bottomSelectedTabName, _webSiteMDBName, strSelTable, DataGrid, CurrentQuery, ResultQuery, TableNameforSelectedField, CurrentDBName, ReportID, RefreshServerName, advancedFilterWhereClause, _BottomTabvisible, "")

        ElseIf (_webSiteSetting = True And treeviewimagekey1 = "WebSite") Then

            ' Web-site settings for one web site node.
            _serverLevel = False
            _SiteLevel = True
            _DirectoryLevel = False
            _IsApplicationLevel = False

            Select Case _topSelectedTabName
                Case "ASP"
                    bottomTab.TabPages.Clear()
                    bottomTab.TabPages.Add("Behavior")
                    bottomTab.TabPages.Add("Debugging")
                    bottomTab.TabPages.Add("Session")
                    bottomTab.TabPages.Add("Limits")
                    bottomTab.TabPages.Add("Cache")
                    bottomTab.TabPages.Add("Com Plus")
                    bottomTab.Visible = True
                Case "Authentication"
                    bottomTab.Visible = True
                    bottomTab.TabPages.Clear()
                    bottomTab.TabPages.Add("Anonymous Authentication")
                    bottomTab.TabPages.Add("Basic Authentication")
                    bottomTab.TabPages.Add("Windows Authentication")
                    bottomTab.TabPages.Add("Digest Authentication")
                    bottomTab.TabPages.Add("Client Certificate Map Authentication")
                    bottomTab.TabPages.Add("Forms Authentication")

                Case "Error Page"
                    bottomTab.Visible = True
                    bottomTab.TabPages.Clear()
                    bottomTab.TabPages.Add("General")
                    bottomTab.TabPages.Add("Error Page")
                Case "Handler Mappings"
                    bottomTab.Visible = True
                    bottomTab.TabPages.Clear()
                    bottomTab.TabPages.Add("Permission")
                    bottomTab.TabPages.Add("Handler Mappings")
                Case "HTTP Response Headers"
                    bottomTab.Visible = True
                    bottomTab.TabPages.Clear()
                    bottomTab.TabPages.Add("Common Headers")
                    bottomTab.TabPages.Add("HTTP Response Headers")
                Case "Output Caching"
                    bottomTab.Visible = True
                    bottomTab.TabPages.Clear()
                    bottomTab.TabPages.Add("Caching General")
                    bottomTab.TabPages.Add("Caching Profile")
                Case Else
                    bottomTab.Visible = False
                    _bottomSelectedTabName = ""
                    bottomTab.SelectedTab.Text = ""
            End Select

            Me.Text = "Web Sites Report" & " - " & "Web Sites Settings" & " - " & _serverName

            TreeviewImageKey = treeviewimagekey1
            ' The site ID is the Tag of whichever tree is active and is mirrored into SiteIndex.
            If _isWebSiteTreeLevel = True Then
                _SelectedWebSiteID = websiteTree.SelectedNode.Tag
                SiteIndex = _SelectedWebSiteID
            ElseIf _isFavoriteTreelevel = True Then
                _SelectedWebSiteID = tvwFavorites.SelectedNode.Tag
                SiteIndex = _SelectedWebSiteID
            End If

            ' Same group handling as the server branch: no default lookup when _groupName is
            ' empty.
            If _groupName = String.Empty Then
                groupNamereturn = String.Empty
                bIsExists = False
            Else
                groupNamereturn = _groupName.Trim
                bIsExists = True
            End If

            objCommon.GetSelectedProperties(TreeviewImageKey, _webSiteSetting, _dotNetSetting, False, _SelectedWebSiteID, bIsExists, groupNamereturn, False)

            If _bottomTabTag <> -1 Then
                _bottomSelectedTabName = bottomTab.TabPages.Item(_bottomTabTag).Text
            Else
                _bottomSelectedTabName = bottomTab.SelectedTab.Text
            End If

            objDataBase.GetTableNameforWebSiteSettings(_topSelectedTabName, strSelTable, _bottomSelectedTabName)

            ' Site level has its own display routine but shares the table-name mapping with the
            ' server and group levels.
            objCommon.DisplaySiteLevelWebSitesProperties(Me, _serverName, _topSelectedTabName, _bottomSelectedTabName, _webSiteMDBName, strSelTable, DataGrid, CurrentQuery, ResultQuery, TableNameforSelectedField, CurrentDBName, ReportID, RefreshServerName, advancedFilterWhereClause, _BottomTabvisible)

        ElseIf _webSiteSetting = True And treeviewimagekey1 = "application" Then
            ' Web-site settings for an application node.
            _serverLevel = False
            _SiteLevel = False
            _DirectoryLevel = False
            _IsApplicationLevel = True

            Select Case _topSelectedTabName
                Case "ASP"
                    bottomTab.TabPages.Clear()
                    bottomTab.TabPages.Add("Behavior")
                    bottomTab.TabPages.Add("Debugging")
                    bottomTab.TabPages.Add("Session")
                    bottomTab.TabPages.Add("Limits")
                    bottomTab.TabPages.Add("Cache")
                    bottomTab.TabPages.Add("Com Plus")
                    bottomTab.Visible = True
                Case "Authentication"
                    bottomTab.Visible = True
                    bottomTab.TabPages.Clear()
                    bottomTab.TabPages.Add("Anonymous Authentication")
                    bottomTab.TabPages.Add("Basic Authentication")
                    bottomTab.TabPages.Add("Windows Authentication")
                    bottomTab.TabPages.Add("Digest Authentication")
                    bottomTab.TabPages.Add("Client Certificate Map Authentication")
                    bottomTab.TabPages.Add("Forms Authentication")

                Case "Error Page"
                    bottomTab.Visible = True
                    bottomTab.TabPages.Clear()
                    bottomTab.TabPages.Add("General")
                    bottomTab.TabPages.Add("Error Page")
                Case "Handler Mappings"
                    bottomTab.Visible = True
                    bottomTab.TabPages.Clear()
                    bottomTab.TabPages.Add("Permission")
                    bottomTab.TabPages.Add("Handler Mappings")
                Case "HTTP Response Headers"
                    bottomTab.Visible = True
                    bottomTab.TabPages.Clear()
                    bottomTab.TabPages.Add("Common Headers")
                    bottomTab.TabPages.Add("HTTP Response Headers")
                Case "Output Caching"
                    bottomTab.Visible = True
                    bottomTab.TabPages.Clear()
                    bottomTab.TabPages.Add("Caching General")
                    bottomTab.TabPages.Add("Caching Profile")
                Case Else
                    bottomTab.Visible = False
                    _bottomSelectedTabName = ""
                    bottomTab.SelectedTab.Text = ""
            End Select

            ' Application reports use their own title prefix.
            Me.Text = "Applications Report" & " - " & "Web Site Settings" & " - " & _serverName

            ' Application nodes are read only from the web-site tree. The node Tag gives the site
            ' ID and the node caption becomes DirectoryName.
            TreeviewImageKey = treeviewimagekey1
            _SelectedWebSiteID = websiteTree.SelectedNode.Tag
            SiteIndex = _SelectedWebSiteID
            DirectoryName = websiteTree.SelectedNode.Text

            ' No group context at this level: False and an empty name are passed.
            objCommon.GetSelectedProperties(TreeviewImageKey, _webSiteSetting, _dotNetSetting, False, _SelectedWebSiteID, False, "", False)

            If _bottomTabTag <> -1 Then
                _bottomSelectedTabName = bottomTab.TabPages.Item(_bottomTabTag).Text
            Else
                _bottomSelectedTabName = bottomTab.SelectedTab.Text
            End If

            ' Applications use a separate table-name map and their own database,
            ' _applicationWebSiteMDBName.
            objDataBase.GetWebSiteApplicationTableName(_topSelectedTabName, strSelTable, _bottomSelectedTabName)

            objCommon.DisplayWebSitesApplicationSettings(Me, _serverName, _topSelectedTabName, _bottomSelectedTabName, _applicationWebSiteMDBName, strSelTable, DataGrid, CurrentQuery, ResultQuery, TableNameforSelectedField, CurrentDBName, ReportID, RefreshServerName, advancedFilterWhereClause, _BottomTabvisible)

        ElseIf _webSiteSetting = True And (treeviewimagekey1 = "VirtualDirectory" Or treeviewimagekey1 = "Virtual Directories") Then
            ' Web-site settings for a virtual directory node; both key spellings lead here.
            _serverLevel = False
            _SiteLevel = False
            _DirectoryLevel = True
            _IsApplicationLevel = False

            Select Case _topSelectedTabName
                Case "ASP"
                    bottomTab.TabPages.Clear()
                    bottomTab.TabPages.Add("Behavior")
                    bottomTab.TabPages.Add("Debugging")
                    bottomTab.TabPages.Add("Session")
                    bottomTab.TabPages.Add("Limits")
                    bottomTab.TabPages.Add("Cache")
                    bottomTab.TabPages.Add("Com Plus")
                    bottomTab.Visible = True
                Case "Authentication"
                    bottomTab.Visible = True
                    bottomTab.TabPages.Clear()
                    bottomTab.TabPages.Add("Anonymous Authentication")
                    bottomTab.TabPages.Add("Basic Authentication")
                    bottomTab.TabPages.Add("Windows Authentication")
                    bottomTab.TabPages.Add("Digest Authentication")
                    bottomTab.TabPages.Add("Client Certificate Map Authentication")
                    bottomTab.TabPages.Add("Forms Authentication")

                Case "Error Page"
                    bottomTab.Visible = True
                    bottomTab.TabPages.Clear()
                    bottomTab.TabPages.Add("General")
                    bottomTab.TabPages.Add("Error Page")
                Case "Handler Mappings"
                    bottomTab.Visible = True
                    bottomTab.TabPages.Clear()
                    bottomTab.TabPages.Add("Permission")
                    bottomTab.TabPages.Add("Handler Mappings")
                Case "HTTP Response Headers"
                    bottomTab.Visible = True
                    bottomTab.TabPages.Clear()

                    bottomTab.TabPages.Add("Common Headers")
                    bottomTab.TabPages.Add("HTTP Response Headers")
                Case "Output Caching"
                    bottomTab.Visible = True
                    bottomTab.TabPages.Clear()
                    bottomTab.TabPages.Add("Caching General")
                    bottomTab.TabPages.Add("Caching Profile")
                Case Else
                    bottomTab.Visible = False
                    _bottomSelectedTabName = ""
                    bottomTab.SelectedTab.Text = ""
            End Select

            Me.Text = "Virtual Directories Report" & " - " & "Web Sites Settings" & " - " & _serverName

            ' As at application level, the site ID and directory name come from the web-site tree
            ' node's Tag and caption.
            TreeviewImageKey = treeviewimagekey1
            _SelectedWebSiteID = websiteTree.SelectedNode.Tag
            SiteIndex = _SelectedWebSiteID
            DirectoryName = websiteTree.SelectedNode.Text
            objCommon.GetSelectedProperties(TreeviewImageKey, _webSiteSetting, _dotNetSetting, False, _SelectedWebSiteID, False, "", False)

            If _bottomTabTag <> -1 Then
                _bottomSelectedTabName = bottomTab.TabPages.Item(_bottomTabTag).Text
            Else
                _bottomSelectedTabName = bottomTab.SelectedTab.Text
            End If

            ' Virtual directories have their own table map. DirectoryName and
            ' ISVirtualDirectoriesSelected are passed in addition to the arguments the other
            ' levels use.
            objDataBase.GetTableNameforVirWebSiteSettings(_topSelectedTabName, strSelTable, _bottomSelectedTabName)
            objCommon.DisplayWebSitesVirtualDitectories(Me, _serverName, _topSelectedTabName, _bottomSelectedTabName, DirectoryName, ISVirtualDirectoriesSelected, _webSiteVirDirMDBName, strSelTable, DataGrid, CurrentQuery, ResultQuery, TableNameforSelectedField, CurrentDBName, ReportID, RefreshServerName, advancedFilterWhereClause, _BottomTabvisible)

        End If

        ' A separate chain handles ASP.NET settings and is evaluated after the web-site chain, so
        ' if both setting flags are set, both displays run and this one runs last. The group and
        ' server branches re-read the top tab and clear the bottom name so values left by the
        ' web-site chain are not carried over.
        If (treeviewimagekey1 = "group" Or treeviewimagekey1 = "GARight") And _dotNetSetting = True Then
            _topSelectedTabName = TopTab.SelectedTab.Text
            _bottomSelectedTabName = ""
            _serverLevel = True
            _SiteLevel = False
            _DirectoryLevel = False
            _IsApplicationLevel = False
            ' Only Compilation and Providers have sub-pages among ASP.NET top tabs; any other
            ' caption hides bottomTab.
            Select Case _topSelectedTabName
                Case "Compilation"
                    bottomTab.Visible = True
                    bottomTab.TabPages.Clear()
                    bottomTab.TabPages.Add("General")
                    bottomTab.TabPages.Add("Batch")
                    bottomTab.TabPages.Add("Behavior")

                Case "Providers"
                    bottomTab.Visible = True
                    bottomTab.TabPages.Clear()
                    bottomTab.TabPages.Add("DotNet Profile")
                    bottomTab.TabPages.Add("DotNet Roles")
                    bottomTab.TabPages.Add("DotNet Users")
                Case Else
                    bottomTab.Visible = False
                    _bottomSelectedTabName = ""
                    bottomTab.SelectedTab.Text = ""
            End Select

            TreeviewImageKey = treeviewimagekey1

            ' Unlike the web-site group branch, both default-group queries are limited to the
            ' current _serverName, quoted through objDataBase.Quotes.
            If _groupName = String.Empty Then
                bIsExists = objDataBase.GetGroupNamebyDefault("Select Count(*) from (Select distinct [Group Name] from tblFavoriteWebSites where [Server Name] = " & objDataBase.Quotes(_serverName) & ")", "Select distinct [Group Name],[Use this Group],[Group Description] from tblFavoriteWebSites where [Server Name] = " & objDataBase.Quotes(_serverName), _globalDatabase, groupNamereturn)
            Else
                groupNamereturn = _groupName.Trim
                bIsExists = True
            End If
            Me.Text = "Web Sites Report" & " - " & "ASP.NET Settings" & " - " & "Group Name (" & groupNamereturn & ")"

            ' Group-level request (last argument True) with the resolved or chosen group.
            objCommon.GetSelectedProperties(TreeviewImageKey, _webSiteSetting, _dotNetSetting, False, _SelectedWebSiteID, bIsExists, groupNamereturn, True)

            If _bottomTabTag <> -1 Then
                _bottomSelectedTabName = bottomTab.TabPages.Item(_bottomTabTag).Text
            Else
                _bottomSelectedTabName = bottomTab.SelectedTab.Text
            End If


            ' ASP.NET settings map tab names to tables with their own lookup; group and server
            ' levels share it and DisplayDotNetProperties.
            objDataBase.GetTableNameforDotNetSettings(_topSelectedTabName, strSelTable, _bottomSelectedTabName)
            DeleteTablesForFavorites(True)
            objCommon.DisplayDotNetProperties(Me, _serverName, _topSelectedTabName, _bottomSelectedTabName, _DotNetMDBName, strSelTable, DataGrid, CurrentQuery, ResultQuery, TableNameforSelectedField, CurrentDBName, ReportID, RefreshServerName, advancedFilterWhereClause, _BottomTabvisible)
        ElseIf (treeviewimagekey1 = "Server" And _dotNetSetting = True) Then
            _topSelectedTabName = TopTab.SelectedTab.Text
            _bottomSelectedTabName = ""
            _serverLevel = True
            _SiteLevel = False
            _DirectoryLevel = False
            _IsApplicationLevel = False
            Select Case _topSelectedTabName
                Case "Compilation"
                    bottomTab.Visible = True
                    bottomTab.TabPages.Clear()
                    bottomTab.TabPages.Add("General")
                    bottomTab.TabPages.Add("Batch")
                    bottomTab.TabPages.Add("Behavior")

                Case "Providers"
                    bottomTab.Visible = True
                    bottomTab.TabPages.Clear()
                    bottomTab.TabPages.Add("DotNet Profile")
                    bottomTab.TabPages.Add("DotNet Roles")
                    bottomTab.TabPages.Add("DotNet Users")
                Case Else
                    bottomTab.Visible = False
                    _bottomSelectedTabName = ""
                    bottomTab.SelectedTab.Text = ""
            End Select
            Me.Text = "Web Sites Report" & " - " & "ASP.NET Settings" & " - " & _serverName

            TreeviewImageKey = treeviewimagekey1

            ' An empty _groupName again means no group context at server level.
            If _groupName = String.Empty Then
                groupNamereturn = String.Empty
                bIsExists = False
            Else
                groupNamereturn = _groupName.Trim
                bIsExists = True
            End If

            objCommon.GetSelectedProperties(TreeviewImageKey, _webSiteSetting, _dotNetSetting, False, _SelectedWebSiteID, bIsExists, groupNamereturn, False)

            If _bottomTabTag <> -1 Then
                _bottomSelectedTabName = bottomTab.TabPages.Item(_bottomTabTag).Text
            Else
                _bottomSelectedTabName = bottomTab.SelectedTab.Text
            End If

            objDataBase.GetTableNameforDotNetSettings(_topSelectedTabName, strSelTable, _bottomSelectedTabName)
            ' Same first-visit rule as the web-site server branch: Tag 0 triggers clearing once
            ' and is then set to 1.
            If _isWebSiteTreeLevel = True Then
                If websiteTree.SelectedNode.Tag = 0 Then
                    DeleteTablesForFavorites(False)
                    websiteTree.SelectedNode.Tag = 1
                End If
            ElseIf _isFavoriteTreelevel = True Then
                DeleteTablesForFavorites(False)
            End If
            objCommon.DisplayDotNetProperties(Me, _serverName, _topSelectedTabName, _bottomSelectedTabName, _DotNetMDBName, strSelTable, DataGrid, CurrentQuery, ResultQuery, TableNameforSelectedField, CurrentDBName, ReportID, RefreshServerName, advancedFilterWhereClause, _BottomTabvisible)
        ElseIf _dotNetSetting = True And treeviewimagekey1 = "WebSite" Then
            _serverLevel = False
            _SiteLevel = True
            _DirectoryLevel = False
            _IsApplicationLevel = False
            Select Case _topSelectedTabName
                Case "Compilation"
                    bottomTab.Visible = True
                    bottomTab.TabPages.Clear()
                    bottomTab.TabPages.Add("General")
                    bottomTab.TabPages.Add("Batch")
                    bottomTab.TabPages.Add("Behavior")

                Case "Providers"
                    bottomTab.Visible = True
                    bottomTab.TabPages.Clear()
                    bottomTab.TabPages.Add("DotNet Profile")
                    bottomTab.TabPages.Add("DotNet Roles")
                    bottomTab.TabPages.Add("DotNet Users")
                Case Else
                    bottomTab.Visible = False
                    _bottomSelectedTabName = ""
                    bottomTab.SelectedTab.Text = ""
            End Select
            Me.Text = "Web Sites Report" & " - " & "ASP.NET Settings" & " - " & _serverName

            TreeviewImageKey = treeviewimagekey1
            ' The site ID comes from whichever tree is active; SiteIndex is set after both cases.
            If _isWebSiteTreeLevel = True Then
                _SelectedWebSiteID = websiteTree.SelectedNode.Tag
            ElseIf _isFavoriteTreelevel = True Then
                _SelectedWebSiteID = tvwFavorites.SelectedNode.Tag
            End If
            SiteIndex = _SelectedWebSiteID

            If _groupName = String.Empty Then
                groupNamereturn = String.Empty
                bIsExists = False
            Else
                groupNamereturn = _groupName.Trim
                bIsExists = True
            End If

            objCommon.GetSelectedProperties(TreeviewImageKey, _webSiteSetting, _dotNetSetting, False, _SelectedWebSiteID, bIsExists, groupNamereturn, False)

            If _bottomTabTag <> -1 Then
                _bottomSelectedTabName = bottomTab.TabPages.Item(_bottomTabTag).Text
            Else
                _bottomSelectedTabName = bottomTab.SelectedTab.Text
            End If
            objDataBase.GetTableNameforDotNetSettings(_topSelectedTabName, strSelTable, _bottomSelectedTabName)
            ' Site level uses its own ASP.NET display routine over the shared ASP.NET table map.
            objCommon.DisplaySiteLevelDotNetSettingProperties(Me, _serverName, _topSelectedTabName, _bottomSelectedTabName, _DotNetMDBName, strSelTable, DataGrid, CurrentQuery, ResultQuery, TableNameforSelectedField, CurrentDBName, ReportID, RefreshServerName, advancedFilterWhereClause, _BottomTabvisible)
        ElseIf treeviewimagekey1 = "application" And _dotNetSetting = True Then
            _serverLevel = False
            _SiteLevel = False
            _DirectoryLevel = False
            _IsApplicationLevel = True
            Select Case _topSelectedTabName
                Case "Compilation"
                    bottomTab.Visible = True
                    bottomTab.TabPages.Clear()
                    bottomTab.TabPages.Add("General")
                    bottomTab.TabPages.Add("Batch")
                    bottomTab.TabPages.Add("Behavior")

                Case "Providers"
                    bottomTab.Visible = True
                    bottomTab.TabPages.Clear()
                    bottomTab.TabPages.Add("DotNet Profile")
                    bottomTab.TabPages.Add("DotNet Roles")
                    bottomTab.TabPages.Add("DotNet Users")
                Case Else
                    bottomTab.Visible = False
                    _bottomSelectedTabName = ""
                    bottomTab.SelectedTab.Text = ""
            End Select
            Me.Text = "Applications Report" & " - " & "ASP.NET Settings" & " - " & _serverName

            TreeviewImageKey = treeviewimagekey1
            _SelectedWebSiteID = websiteTree.SelectedNode.Tag
            SiteIndex = _SelectedWebSiteID
            DirectoryName = websiteTree.SelectedNode.Text

            objCommon.GetSelectedProperties(TreeviewImageKey, _webSiteSetting, _dotNetSetting, False, _SelectedWebSiteID, False, "", False)
            If _bottomTabTag <> -1 Then
                _bottomSelectedTabName = bottomTab.TabPages.Item(_bottomTabTag).Text
            Else
                _bottomSelectedTabName = bottomTab.SelectedTab.Text
            End If

            ' Applications have their own ASP.NET table map and database,
            ' _applicationDotNetMDBName.
            objDataBase.GetDotNetApplicationTableName(_topSelectedTabName, strSelTable, _bottomSelectedTabName)
            objCommon.DisplayDotNetApplicationSettings(Me, _serverName, _topSelectedTabName, _bottomSelectedTabName, _applicationDotNetMDBName, strSelTable, DataGrid, CurrentQuery, ResultQuery, TableNameforSelectedField, CurrentDBName, ReportID, RefreshServerName, advancedFilterWhereClause, _BottomTabvisible)
        ElseIf (treeviewimagekey1 = "VirtualDirectory" Or treeviewimagekey1 = "Virtual Directories") And _dotNetSetting = True Then
            _serverLevel = False
            _SiteLevel = False
            _DirectoryLevel = True
            _IsApplicationLevel = False
            Select Case _topSelectedTabName
                Case "Compilation"
                    bottomTab.Visible = True
                    bottomTab.TabPages.Clear()
                    bottomTab.TabPages.Add("General")
                    bottomTab.TabPages.Add("Batch")
                    bottomTab.TabPages.Add("Behavior")

                Case "Providers"
                    bottomTab.Visible = True
                    bottomTab.TabPages.Clear()
                    bottomTab.TabPages.Add("DotNet Profile")
                    bottomTab.TabPages.Add("DotNet Roles")
                    bottomTab.TabPages.Add("DotNet Users")
                Case Else
                    bottomTab.Visible = False
                    _bottomSelectedTabName = ""
                    bottomTab.SelectedTab.Text = ""
            End Select
            Me.Text = "Virtual Directories Report" & " - " & "ASP.NET Settings" & " - " & _serverName

            TreeviewImageKey = treeviewimagekey1
            _SelectedWebSiteID = websiteTree.SelectedNode.Tag
            SiteIndex = _SelectedWebSiteID
            DirectoryName = websiteTree.SelectedNode.Text
            objCommon.GetSelectedProperties(TreeviewImageKey, _webSiteSetting, _dotNetSetting, False, _SelectedWebSiteID, False, "", False)

            If _bottomTabTag <> -1 Then
                _bottomSelectedTabName = bottomTab.TabPages.Item(_bottomTabTag).Text
            Else
                _bottomSelectedTabName = bottomTab.SelectedTab.Text
            End If

            ' Virtual directories use their own table map but the same _DotNetMDBName as the
            ' server and site levels.
            objDataBase.GetTableNameforVirDotNetSettings(_topSelectedTabName, strSelTable, _bottomSelectedTabName)
            objCommon.DisplayDotNetVirtualDirectories(Me, _serverName, _topSelectedTabName, _bottomSelectedTabName, DirectoryName, ISVirtualDirectoriesSelected, _DotNetMDBName, strSelTable, DataGrid, CurrentQuery, ResultQuery, TableNameforSelectedField, CurrentDBName, ReportID, RefreshServerName, advancedFilterWhereClause, _BottomTabvisible)
        End If

        ' Asks the MDI parent to refresh its toolbar for the new view. The parent must implement
        ' IToolBarUpdate2 for the cast to succeed.
        DirectCast(MdiParent, Pelvera.ARKIIS.Common.IToolBarUpdate2).SendRequestInvalidateToolBar()

        ' The main form's active MDI child may be a different report form.
        Ctl = My.Forms.MainForm.ActiveMdiChild

        ' When another child is active, the field and filter controls are left as they are.
        ' Painting, cursor and TopTab are restored before leaving.
        If Not (Ctl.Name = Me.Name) Then
            LockWindowUpdate(IntPtr.Zero)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            TopTab.Enabled = True
            Exit Sub
        End If

        ' Field names are enumerated from the active report's current query, table and database,
        ' with cmbSelectedField passed along. Because Ctl has this form's name here, these are
        ' this form's own values.
        AllFieldName = Nothing

        AllFieldName = objDataBase.EnumerateFieldName(Ctl.CurrentQuery, cmbSelectedField, Ctl.TableNameforSelectedField, Ctl.CurrentDBName, "")

        ' The same list is shared with the field-selection dialog and kept as RefreshFieldName.
        Ctl.AllFieldName = AllFieldName

        My.Forms.frmFieldListSelection.FieldsList = Ctl.AllFieldName

        Ctl.RefreshFieldName = Ctl.AllFieldName

        ' Each filter control is reset to its first entry before any saved filter is restored;
        ' this requires every list to hold at least one item.
        cboAdvancedFilters.Text = cboAdvancedFilters.Items.Item(0).ToString
        cmbSelectedField.Text = cmbSelectedField.Items.Item(0).ToString
        cmbSelectedOperators.Text = cmbSelectedOperators.Items.Item(0).ToString
        txtEnteredValue.Text = ""

        ' The result decides whether Edit and Delete are enabled. bIsAdvanced is then reset so the
        ' applied-filter check below starts from False rather than this result.
        bIsAdvanced = objDataBase.GetAdvancedFilterName(Ctl, cboAdvancedFilters)

        If bIsAdvanced = True Then
            cmdEditFilter.Enabled = True
            cmdDeleteFilter.Enabled = True
            bIsAdvanced = False
        Else
            cmdEditFilter.Enabled = False
            cmdDeleteFilter.Enabled = False
        End If


        ' Repeats the active-child check before the filter restore; on a mismatch only TopTab is
        ' re-enabled here.
        If Not (Ctl.Name = Me.Name) Then
            TopTab.Enabled = True
            Exit Sub
        End If

        ' Painting is locked again while the filter controls are rewritten.
        LockWindowUpdate(Me.Handle)

        ' Counts saved filter rows for this report with Report Type "0" in IISGlobalDatabase.mdb;
        ' with none, the status shows that no filter is applied. A quick filter takes precedence,
        ' and the advanced filter is looked at only when no quick filter is applied. If rows exist
        ' but neither kind is applied, mnuFilterStatus keeps its previous text.
        If objDataBase.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & _
                                                        objDataBase.Quotes(Ctl.ReportID) & " AND [Report Type] = " & objDataBase.Quotes("0"), "IISGlobalDatabase.mdb") <> 0 Then

            objDataBase.IsQuickFilterApplied(Ctl.ReportID, "0", bIsQuick, vFilerequires)

            If bIsQuick = True Then

                ' The stored condition is split into field, operator and value. For example,
                ' "Port", "=" and "80" give "Filter: Port = '80' (Quick Filter)", and the advanced
                ' combo is set to "---No Filter---" so only the quick filter shows as active.
                If objDataBase.SeperatedFilterCondtions(vFilerequires, vfieldname, voperator, vvalue) = True Then
                    cmbSelectedField.Text = Trim(vfieldname)
                    cmbSelectedOperators.Text = Trim(voperator)
                    txtEnteredValue.Text = vvalue
                    mnuFilterStatus.Text = "Filter: " & vfieldname & " " & voperator & " " & "'" & vvalue & "'" & " (Quick Filter)"
                    cboAdvancedFilters.Text = "---No Filter---"
                End If
            Else

                objDataBase.IsAdvancedFilterApplied(Ctl.ReportID, "0", bIsAdvanced, SAdvanced)

                ' An applied advanced filter is shown by name, and the quick-filter controls go
                ' back to their select prompts.
                If bIsAdvanced = True Then
                    cboAdvancedFilters.Text = SAdvanced

                    ' Assigns the name a second time when the combo still reads "---No Filter---"
                    ' after the first assignment.
                    If cboAdvancedFilters.Text = "---No Filter---" Then
                        cboAdvancedFilters.Text = SAdvanced
                    End If
                    mnuFilterStatus.Text = "Filter: " & SAdvanced & " (Advanced Filter)"

                    cmbSelectedField.Text = "---Select Field---"
                    cmbSelectedOperators.Text = "---Select Operator---"
                    txtEnteredValue.Text = String.Empty
                End If

            End If

        Else
            mnuFilterStatus.Text = "Filter: Not Applied"
        End If


        ' Restores painting, the normal cursor and TopTab once the refresh is complete.
        LockWindowUpdate(IntPtr.Zero)

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        objCommon = Nothing
        TopTab.Enabled = True


        ' Releases the window lock once more at the very end of the handler.
        LockWindowUpdate(IntPtr.Zero)

    End Sub

#End Region

End Class

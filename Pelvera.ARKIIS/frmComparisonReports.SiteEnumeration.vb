' Fills the form's two server tree views and reads back what the user checked, using
' Microsoft.Web.Administration to list the sites and virtual directories on a remote IIS server
' and OleDb to store directory rows in an Access file. AddWebSiteorDirectory gives each stored
' server a root node with a "Loading" child, and EnumWebSite adds one node per site under the root
' whose key is the shared field _ServerName. The two directory enumerators find the site that
' matches a selected node by name and id, and insert one row per directory through the Collect
' methods. _ServerName must name the target server before any enumerator runs. The recursive
' Retrieve methods collect checked nodes into dictionaries, and most methods log exceptions to
' ErrorLog instead of rethrowing them.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports Microsoft.Web.Administration

Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.Excel
Imports vyrvMngr = Pelvera.ReportViewer.Manager
Imports rvGlobal = Pelvera.ReportViewer.Manager.Global

Partial Public Class frmComparisonReports
    Inherits System.Windows.Forms.Form
    Implements IComparer

    ''' <summary>
    ''' Walks the subtree depth-first. Each checked node whose parent's ImageKey isn't "server" is
    ''' matched by trimmed FullPath against the keys of dicBaselineorCommon. A match is copied into
    ''' dicCommon with its first path segment replaced by commonServerName, so "SRV1\Default Web
    ''' Site\apps" with "COMMON" becomes "COMMON\Default Web Site\apps", keeping the original value.
    ''' Paths without a backslash are ignored.
    ''' </summary>
    Private Sub RetrieveSelectedVirDirforWholeIISServer(ByVal tvwNode As TreeNode, ByRef dicCommon As Dictionary(Of String, String), ByVal dicBaselineorCommon As Dictionary(Of String, String), ByVal commonServerName As String)
        Try
            Dim node As TreeNode
            Dim strBaselineorCommonpath As String
            Dim Temp() As String
            Dim newKey As String, KeyValue As KeyValuePair(Of String, String)
            For Each node In tvwNode.Nodes
                If (node.ImageKey = "Check" Or node.ImageKey = "Uncheck") Then
                    If ((node.ImageKey = "Check") AndAlso (Not (node.Parent.ImageKey = "server"))) Then
                        For Each KeyValue In dicBaselineorCommon
                            If KeyValue.Key.Trim = node.FullPath.Trim Then
                                strBaselineorCommonpath = node.FullPath
                                If strBaselineorCommonpath.Contains("\") Then
                                    Temp = Split(strBaselineorCommonpath, "\")
                                    newKey = ""
                                    newKey = Replace(strBaselineorCommonpath.Substring(0, strBaselineorCommonpath.IndexOf("\")), Temp(0), commonServerName)
                                    newKey = newKey & strBaselineorCommonpath.Substring(strBaselineorCommonpath.IndexOf("\"))
                                    ' If newKey is already in dicCommon, Add throws and the Catch
                                    ' of this call ends the loop over the remaining siblings at
                                    ' this level. The caller's level carries on with its own
                                    ' nodes.
                                    dicCommon.Add(newKey, KeyValue.Value)
                                End If
                            End If
                        Next
                    End If
                End If
                ' Recursion runs whatever the check state, so checked descendants of unchecked
                ' nodes are still found.
                RetrieveSelectedVirDirforWholeIISServer(node, dicCommon, dicBaselineorCommon, commonServerName)
            Next node
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodBase.GetCurrentMethod().Name, exp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds every checked leaf (a node with no children) to dicSelectedSite, keyed by the node's
    ''' Tag with FullPath as the value. Checked nodes that have children are only descended into. A
    ''' repeated Tag makes Add throw, and that is logged here, ending the sibling loop at that
    ''' level.
    ''' </summary>
    Private Sub RetrieveSelectedReports(ByVal tvwNode As TreeNode)
        Try
            Dim node As TreeNode
            For Each node In tvwNode.Nodes
                If node.ImageKey = "Check" Or node.ImageKey = "Uncheck" Then
                    If node.Nodes.Count = 0 AndAlso node.ImageKey = "Check" Then
                        dicSelectedSite.Add(node.Tag, node.FullPath)
                    End If
                End If
                RetrieveSelectedReports(node)
            Next node
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodBase.GetCurrentMethod().Name, exp.Message)
        End Try
    End Sub

    'adjusting the size of the treeview based on the Inclusive/Exclusive selection
    Private Sub Resizetreeview()
        Try
            ' In site or directory mode a single full-width tree is shown. In whole-server mode
            ' two half-width trees sit side by side only when both boxes are checked. Whole-server
            ' mode with neither box checked leaves the current layout unchanged.
            If rdoWebSites.Checked = True Or rdoVirtualDirectory.Checked = True Then
                tvwVirtualReports.Visible = False
                tvwReportSelection.Width = 634
                tvwReportSelection.Height = 266
            ElseIf rdoWholeServer.Checked = True Then
                If chkWebSites.Checked = True And chkVitualDirectories.Checked = True Then
                    tvwVirtualReports.Visible = True
                    tvwReportSelection.Width = 316
                    tvwReportSelection.Height = 266
                    tvwVirtualReports.Width = 316
                    tvwVirtualReports.Height = 266

                ElseIf chkWebSites.Checked = True Or chkVitualDirectories.Checked = True Then
                    tvwVirtualReports.Visible = False
                    tvwReportSelection.Width = 634
                    tvwReportSelection.Height = 266
                End If
            End If
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodBase.GetCurrentMethod().Name, exp.Message)
        End Try
    End Sub

    'Enumerating the servers from the database
    Private Sub EnumerateServers()
        Dim objDB As New Common.DataBase
        Dim strCurrentLoadedServerNames As String = String.Empty

        Try
            ' Any row in tblServerList means servers are already known, so the nodes are built
            ' directly. Otherwise the user is asked for a server first.
            If objDB.NumberOfRecords("select count(*) from tblServerList", "IISGlobalDatabase.mdb") <> 0 Then
                AddWebSiteorDirectory()

            Else
                Dim frmServer As New ConnectServer
                ' ShowDialog blocks until the ConnectServer form closes, so _serverName is read
                ' only after the user has finished with it.
                frmServer.ShowDialog()
                frmServer.BringToFront()
                strCurrentLoadedServerNames = frmServer._serverName
                frmServer.Dispose()
                frmServer = Nothing

                ' In VB, comparing a String with = to Nothing is also True for "", so a null or an
                ' empty name both skip the node build.
                If Not strCurrentLoadedServerNames = Nothing Then
                    AddWebSiteorDirectory()
                End If

                Exit Sub
            End If

        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodBase.GetCurrentMethod().Name, exp.Message)
        Finally
            objDB = Nothing
        End Try
    End Sub

    'Adding the Nodes for each servername in the database
    Private Sub AddWebSiteorDirectory()
        Dim objDB As New Common.DataBase
        Dim strCurrentLoadedServerNames As String = String.Empty
        Dim strServerNamesArray As String()
        Dim strServerName As String
        strServerNamesArray = Nothing

        Try
            Cursor.Current = Cursors.WaitCursor
            ' Nodes are built only when tvwBaseline is empty, so repeated calls don't add
            ' duplicate servers. tvwCompare is filled in the same loop and is not checked
            ' separately.
            If tvwBaseline.Nodes.Count = 0 Then
                strCurrentLoadedServerNames = objDB.LoadServers()
                ' LoadServers returns a comma-separated list, e.g. "web1,web2" gives two server
                ' nodes. Splitting an empty string gives one empty element, so one node with an
                ' empty key would still be added.
                strServerNamesArray = Split(strCurrentLoadedServerNames, ",")

                tvwBaseline.ImageList = imgWebSiteReports
                tvwCompare.ImageList = imgWebSiteReports

                For Each strServerName In strServerNamesArray
                    ' The raw name is the node key and the upper-cased name is only its display
                    ' text. Later lookups such as Nodes(_ServerName) go by the key.
                    tvwBaseline.Nodes.Add(strServerName, UCase(strServerName), "Server", "Server")
                    ' The placeholder child lets the server node expand before any sites have been
                    ' fetched. EnumWebSite's error path looks for a node with this text.
                    tvwBaseline.Nodes(strServerName).Nodes.Add("Loading", "Loading", "WebSite", "WebSite")

                    tvwCompare.Nodes.Add(strServerName, UCase(strServerName), "Server", "Server")
                    tvwCompare.Nodes(strServerName).Nodes.Add("Loading", "Loading", "WebSite", "WebSite")
                Next
            End If
            Cursor.Current = Cursors.Default
        Catch exp As Exception
            Cursor.Current = Cursors.Default
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodBase.GetCurrentMethod().Name, exp.Message)
        Finally
            objDB = Nothing
            strServerNamesArray = Nothing
        End Try
    End Sub

    'Enumerating the Websites in the servers
    Private Function EnumWebSite(ByVal treeview As System.Windows.Forms.TreeView, ByVal imageKey As String) As Boolean
        Dim newNode As New TreeNode

        Dim svrManager As ServerManager = Nothing
        Dim iInd As Integer

        Dim Sites As Site = Nothing

        Dim strName As String
        Dim strId As String
        Dim objDB As New Common.DataBase
        Dim blnAdded As Boolean = False
        ' OpenRemote runs before the Try, so an exception from it reaches the caller rather than
        ' the log below.
        svrManager = ServerManager.OpenRemote(_ServerName)

        Try
            Cursor.Current = Cursors.WaitCursor
            ' Each site becomes a child of the server node, keyed and labelled by its name, with
            ' its numeric Id stored as a string in Tag. The directory enumerators later match on
            ' both values. Site nodes are added next to the existing "Loading" placeholder, which
            ' this method does not remove on success.
            For iInd = 0 To svrManager.Sites.Count - 1
                Sites = svrManager.Sites(iInd)

                strName = Sites.Name
                strId = Sites.Id

                newNode = treeview.Nodes(_ServerName).Nodes.Add(strName, strName, imageKey, imageKey)
                newNode.Tag = strId
                Sites = Nothing

                ' In virtual-directory mode each site gets its own placeholder, so it can be
                ' expanded to load its directories.
                If rdoVirtualDirectory.Checked = True Then
                    newNode.Nodes.Add("Loading", "Loading", "WebSite", "WebSite")
                End If
            Next iInd
            ' Reached only when every site was added; any exception leaves the result False.
            blnAdded = True
        Catch exp As Exception
            ' On failure, if the node just below the selection in visible order is a "Loading"
            ' placeholder, the server is marked with the "No server" images, unchecked, and
            ' stripped of the placeholder so it can't be expanded again.
            If treeview.SelectedNode.NextVisibleNode.Text = "Loading" Then
                MsgBox("Unable to connect to " & objDB.Quotes(_ServerName), MsgBoxStyle.Information)
                treeview.Nodes(_ServerName).ImageKey = "No server"
                treeview.Nodes(_ServerName).SelectedImageKey = "No server"
                treeview.Nodes(_ServerName).StateImageKey = "No server"
                treeview.SelectedNode.NextVisibleNode.Remove()
                treeview.Nodes(_ServerName).Checked = False
            End If
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodBase.GetCurrentMethod().Name, exp.Message)
            blnAdded = False
            Cursor.Current = Cursors.Default
        Finally
            If Not svrManager Is Nothing Then
                ' The remote ServerManager is disposed on both success and failure.
                svrManager.Dispose()
                svrManager = Nothing
            End If

            newNode = Nothing
            objDB = Nothing
            Cursor.Current = Cursors.Default
        End Try
        Return blnAdded
    End Function

    'Enumerating the Virtual Directories and storing the information into the database.
    Private Function EnumVirtualDirectory(ByVal selectedNode As TreeNode, ByVal selectedIndex As Integer) As Boolean
        Dim svrManager As ServerManager = Nothing

        Dim app As Microsoft.Web.Administration.Application = Nothing
        Dim iInd As Integer, vDir As VirtualDirectory = Nothing

        Dim mdbPath As String
        Dim strWebSiteName As String, strWebSiteId As String, fullPath As String, dirName As String, level As String
        Dim blnAdded As Boolean = False

        Try
            Cursor.Current = Cursors.WaitCursor

            'Constructing the Tinymdb path
            mdbPath = applicationPath & "\Baseline Data\WebSiteVirDirData.mdb"

            svrManager = ServerManager.OpenRemote(_ServerName)

            'Fetching from the IIS Metabase if the LocalService.Node.Text equals the websites Index
            For iInd = 0 To svrManager.Sites.Count - 1
                Dim sites As Site
                sites = svrManager.Sites(iInd)
                strWebSiteName = sites.Name
                strWebSiteId = sites.Id
                ' Only the site whose name equals the node text and whose Id equals the node Tag
                ' is read, so two sites with the same name are told apart by id.
                If (strWebSiteName = selectedNode.Text) And (strWebSiteId = selectedNode.Tag) Then
                    For Each app In sites.Applications
                        For Each vDir In app.VirtualDirectories
                            fullPath = vDir.Path
                            ' The "/" entries are the root directories of the site's applications
                            ' and are skipped.
                            If fullPath <> "/" Then
                                ' For vDir.Path "/apps/sales", dirName is "sales" and Mid keeps
                                ' the first 11-5-1=5 characters, "/apps", giving "SRV1\Default Web
                                ' Site\apps" and level "Child". For "/sales" the kept prefix has
                                ' length 0, so the row is "SRV1\Default Web Site" with level
                                ' "Root".
                                dirName = Mid(fullPath, InStrRev(fullPath, "/") + 1)
                                fullPath = _ServerName & "\" & sites.Name & Mid(vDir.Path, 1, Len(vDir.Path) - Len(dirName) - 1)
                                fullPath = Replace(fullPath, "/", "\")
                                If Mid(vDir.Path, 1, Len(vDir.Path) - Len(dirName) - 1) = "" Then
                                    level = "Root"
                                Else
                                    level = "Child"
                                End If
                                ' Set before the insert, so True means at least one non-root
                                ' directory was found, not that a row was written.
                                blnAdded = True
                                CollectVirDirectoryInfo(selectedIndex, fullPath, dirName, level, mdbPath)
                            End If
                        Next
                    Next
                End If
            Next iInd

        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodBase.GetCurrentMethod().Name, exp.Message)
            Cursor.Current = Cursors.Default
        Finally
            app = Nothing
            vDir = Nothing
            If Not svrManager Is Nothing Then
                svrManager.Dispose()
                svrManager = Nothing
            End If
            Cursor.Current = Cursors.Default
            ' Assigned in Finally, so the result is returned even when enumeration fails partway.
            EnumVirtualDirectory = blnAdded
        End Try
    End Function

    'Enumerating the Virtual Directories and storing the information into the database.
    Private Sub EnumVirtualDirectoryfullInfo(ByVal selectedNode As TreeNode, ByVal selectedIndex As Integer)
        Dim svrManager As ServerManager = Nothing
        Dim app As Microsoft.Web.Administration.Application = Nothing
        Dim iInd As Integer, vDir As VirtualDirectory = Nothing
        Dim mdbPath As String
        Dim strWebSiteName As String, strWebSiteId As String, virtualPath As String

        Try
            Cursor.Current = Cursors.WaitCursor

            'Constructing the Tinymdb path
            mdbPath = applicationPath & "\Baseline Data\WebSiteVirDirData.mdb"

            svrManager = ServerManager.OpenRemote(_ServerName)
            'Fetching from the IIS Metabase if the LocalService.Node.Text equals the websites Index
            For iInd = 0 To svrManager.Sites.Count - 1
                Dim sites As Site
                sites = svrManager.Sites(iInd)
                strWebSiteName = sites.Name
                strWebSiteId = sites.Id
                If (strWebSiteName = selectedNode.Text) And (strWebSiteId = selectedNode.Tag) Then
                    For Each app In sites.Applications
                        For Each vDir In app.VirtualDirectories
                            virtualPath = vDir.Path

                            If virtualPath <> "/" Then
                                virtualPath = StripStartTags(virtualPath)

                                CollectVirDirectoryfullInfo(selectedIndex, strWebSiteName, virtualPath, mdbPath)
                            End If
                        Next
                    Next
                End If
            Next iInd
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodBase.GetCurrentMethod().Name, exp.Message)
            Cursor.Current = Cursors.Default
        Finally
            app = Nothing
            vDir = Nothing
            If Not svrManager Is Nothing Then
                svrManager.Dispose()
                svrManager = Nothing
            End If
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    'Insert the virtual directory information for a particular website in the database
    Private Function CollectVirDirectoryInfo(ByVal WebSiteId As String, ByVal virDirectoryPath As String, ByVal virDirectoryName As String, ByVal directoryLevel As String, ByVal virDirectoryMDBPath As String) As Boolean
        Dim oleDbConnection1 As OleDbConnection = Nothing
        Dim objDB As Common.DataBase = Nothing
        Dim oleDbDataAdapter1 As New OleDbDataAdapter
        objDB = New Common.DataBase
        Dim blnAdded As Boolean = False

        Try
            Cursor.Current = Cursors.WaitCursor
            ' OpenConnection fills oleDbConnection1 through its ByRef argument, and the insert
            ' runs only if that succeeds. On False the method just cleans up.
            If (objDB.OpenConnection(oleDbConnection1, virDirectoryMDBPath)) Then
                'Inserting into the WebSiteVirDirData.mdb which is in Baseline Data folder
                oleDbDataAdapter1.InsertCommand = New OleDbCommand("INSERT INTO [tblVirDirInfo] ([Server Name],[Directory FullPath],[Directory Name],[Site Index],[Directory Level]) VALUES (?,?,?,?,?)", oleDbConnection1)
                ' OleDb binds "?" markers by position, not by name, so the five Adds must stay in
                ' the same order as the column list in the INSERT.
                oleDbDataAdapter1.InsertCommand.Parameters.Add("@Server Name", OleDbType.VarChar, 1024, "Server Name").Value = _ServerName
                oleDbDataAdapter1.InsertCommand.Parameters.Add("@Directory FullPath", OleDbType.VarChar, 1024, "Directory FullPath").Value = virDirectoryPath
                oleDbDataAdapter1.InsertCommand.Parameters.Add("@Directory Name", OleDbType.VarChar, 1024, "Directory  Name").Value = virDirectoryName
                oleDbDataAdapter1.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = WebSiteId
                oleDbDataAdapter1.InsertCommand.Parameters.Add("@Directory Level", OleDbType.VarChar, 1024, "Directory Level").Value = directoryLevel

                oleDbDataAdapter1.InsertCommand.ExecuteNonQuery()
            End If
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonreport", System.Reflection.MethodBase.GetCurrentMethod().Name, exp.Message)
            ' The Catch disposes the adapter and closes the connection itself, then sets the
            ' variables to Nothing. The Nothing checks in Finally then skip a second dispose or
            ' close.
            If Not (oleDbDataAdapter1 Is Nothing) Then
                oleDbDataAdapter1.Dispose()
                oleDbDataAdapter1 = Nothing
            End If
            objDB.CloseConnection(oleDbConnection1)
            oleDbConnection1 = Nothing
            objDB = Nothing
            Cursor.Current = Cursors.Default
        Finally
            ' The command is disposed before the adapter that holds it. After a failure the
            ' adapter is already Nothing, so this is skipped.
            If Not (oleDbDataAdapter1 Is Nothing) AndAlso Not (oleDbDataAdapter1.InsertCommand Is Nothing) Then
                oleDbDataAdapter1.InsertCommand.Dispose()
                oleDbDataAdapter1.InsertCommand = Nothing
            End If
            If Not (oleDbDataAdapter1 Is Nothing) Then
                oleDbDataAdapter1.Dispose()
                oleDbDataAdapter1 = Nothing
            End If
            If Not (objDB Is Nothing) Then
                objDB.CloseConnection(oleDbConnection1)
            End If
            oleDbConnection1 = Nothing
            objDB = Nothing
            Cursor.Current = Cursors.Default

        End Try
        Return blnAdded
    End Function

    'Store the full information about the Virtual Directorie and store into the database for LocalService Info
    Private Function CollectVirDirectoryfullInfo(ByVal WebSiteId As String, ByVal websiteName As String, ByVal virDirectoryName As String, ByVal virDirectoryMDBPath As String) As Boolean
        Dim oleDbConnection1 As OleDbConnection = Nothing
        Dim objDB As Common.DataBase = Nothing
        Dim oleDbDataAdapter1 As New OleDbDataAdapter
        objDB = New Common.DataBase
        Dim blnAdded As Boolean = False

        Try
            Cursor.Current = Cursors.WaitCursor
            ' Works like CollectVirDirectoryInfo, writing four positional parameters to
            ' tblVirDirfullInfo. The parameter order must match its column list.
            If (objDB.OpenConnection(oleDbConnection1, virDirectoryMDBPath)) Then
                'Inserting into the WebSiteVirDirData.mdb which is in Baseline Data folder
                oleDbDataAdapter1.InsertCommand = New OleDbCommand("INSERT INTO [tblVirDirfullInfo] ([Server Name],[Web Site Name],[Directory Name],[Site Index]) VALUES (?,?,?,?)", oleDbConnection1)
                oleDbDataAdapter1.InsertCommand.Parameters.Add("@Server Name", OleDbType.VarChar, 1024, "Server Name").Value = _ServerName
                oleDbDataAdapter1.InsertCommand.Parameters.Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = websiteName
                oleDbDataAdapter1.InsertCommand.Parameters.Add("@Directory Name", OleDbType.VarChar, 1024, "Directory  Name").Value = virDirectoryName
                oleDbDataAdapter1.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = WebSiteId

                oleDbDataAdapter1.InsertCommand.ExecuteNonQuery()
            End If
        Catch exp As Exception
            ' Cleanup is done here before logging, and the Nothing checks in Finally keep it from
            ' running twice.
            If Not (oleDbDataAdapter1 Is Nothing) Then
                oleDbDataAdapter1.Dispose()
                oleDbDataAdapter1 = Nothing
            End If
            objDB.CloseConnection(oleDbConnection1)
            oleDbConnection1 = Nothing
            objDB = Nothing
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonreport", System.Reflection.MethodBase.GetCurrentMethod().Name, exp.Message)
            Cursor.Current = Cursors.Default
        Finally
            If Not (oleDbDataAdapter1 Is Nothing) AndAlso Not (oleDbDataAdapter1.InsertCommand Is Nothing) Then
                oleDbDataAdapter1.InsertCommand.Dispose()
                oleDbDataAdapter1.InsertCommand = Nothing
            End If
            If Not (oleDbDataAdapter1 Is Nothing) Then
                oleDbDataAdapter1.Dispose()
                oleDbDataAdapter1 = Nothing
            End If
            If Not (objDB Is Nothing) Then
                objDB.CloseConnection(oleDbConnection1)
            End If
            oleDbConnection1 = Nothing
            objDB = Nothing
            Cursor.Current = Cursors.Default
        End Try
        Return blnAdded
    End Function

    ''''' -- changed to avoid colapsing of tree view
    Private Sub tvwCompare_AfterCollapse(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwCompare.AfterCollapse
        Try
            'change the cursor position
            Cursor.Position = New Point(Cursor.Position.X + 10, Cursor.Position.Y + 10)
            ' Collapses raised from code report TreeViewAction.Unknown and leave the flag
            ' untouched. Only collapses started by the user set IsblnExpandActivatedforCompare.
            If e.Action = TreeViewAction.Unknown Then Exit Sub
            IsblnExpandActivatedforCompare = True
        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodBase.GetCurrentMethod().Name, exp.Message)
        End Try
    End Sub
End Class

' Walks the server, web site and report tree views of the export wizard to gather what the user
' selected. Server-level walks store the current server and site in the shared fields
' SelectedServer, SelectedWebSiteName and _Servername. Report walks then pair each checked report
' leaf with those values through InsertSelectedReportValues, so the server fields must be set
' before reports are walked. Selection comes from the Checked property for web sites, but from an
' ImageKey of "Check" when virtual directory, built-in virtual directory or application reports
' are active. At "Step 6" selected sites go to InsertSelectedWebsitesorDirectories; at other steps
' they are listed under a server node in objAddserver.tvwViewSites.
Imports System.Windows.Forms
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKIIS.Common
Imports vb = Microsoft.VisualBasic


Partial Public Class frmPowerExport
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Searches every descendant of WebSiteNode depth-first for a node whose ImageKey is "Check",
    ''' the marker used for selected virtual directories. A match sets
    ''' isVirtualDirectorySubNodeSelected and CheckorNotCheck, and neither is cleared here, so a
    ''' caller must reset them before a fresh check. The findings come back through these two fields
    ''' rather than through the return value. Exceptions are logged and end the scan.
    ''' </summary>
    Private Function CheckVirtualDirectories(ByVal WebSiteNode As TreeNode) As Boolean
        Try
            For Each chldWebNode As TreeNode In WebSiteNode.Nodes
                If chldWebNode.ImageKey = "Check" Then
                    isVirtualDirectorySubNodeSelected = True
                    CheckorNotCheck = "Check"
                End If
                ' Recursion runs for every child, matched or not, so a marked node deep below an
                ' unmarked one is still found.
                CheckVirtualDirectories(chldWebNode)
            Next
        Catch Ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, Ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Reads the server-level nodes of tvwCommon and routes each selection. For ordinary reports,
    ''' each server node with children becomes a "Server" node in objAddserver.tvwViewSites and its
    ''' subtree goes to EnumerateTreeNodes. For custom reports only checked server nodes count, and
    ''' at Step 6 they are passed with empty site fields. The Finally block restores the default
    ''' cursor even after a logged error.
    ''' </summary>
    Private Function EnumerateSelectedSitesorDirectories(ByVal tvwCommon As TreeView) As Boolean
        Dim _webSiteNode As TreeNode
        Dim objServerSiteNodes As TreeNodeCollection = Nothing
        Try
            Cursor.Current = Cursors.WaitCursor

            ' The "Server" and "Done" image keys used for the nodes added below are looked up in
            ' this list.
            objAddserver.tvwViewSites.ImageList = imgWebSiteReports

            ' Custom report trees keep their servers one level down, under the first root node;
            ' Nodes.Item(0) needs at least one root, otherwise it throws and the error is logged.
            If _isCustomReports Then
                objServerSiteNodes = tvwCommon.Nodes.Item(0).Nodes
            Else
                objServerSiteNodes = tvwCommon.Nodes
            End If


            Cursor.Current = Cursors.WaitCursor
            For Each _webSiteNode In objServerSiteNodes
                If _isCustomReports = False Then
                    ' Server nodes without children are skipped entirely, so they get no entry in
                    ' tvwViewSites.
                    If _webSiteNode.Nodes.Count > 0 Then
                        ' _Servername is a shared field that EnumerateTreeNodes reads for every
                        ' site below, so it must be set before that call.
                        _Servername = _webSiteNode.Text
                        ' EnumerateTreeNodes starts at this node. Clearing the server's own check
                        ' keeps it from recording the server itself as a selected web site in the
                        ' Checked-based mode.
                        If _webSiteNode.Checked Then
                            _webSiteNode.Checked = False
                        End If
                        ' objServerNode is kept in a field so EnumerateTreeNodes can add the
                        ' selected sites under it when the wizard is not at Step 6.
                        objServerNode = objAddserver.tvwViewSites.Nodes.Add(_Servername, _Servername, "Server", "Server")
                        EnumerateTreeNodes(_webSiteNode)
                    End If
                Else
                    If _webSiteNode.Checked Then
                        _Servername = _webSiteNode.Text.Trim
                        ' At any step other than "Step 6", custom-report servers add nothing here.
                        If lblCount.Text = "Step 6" Then
                            InsertSelectedWebsitesorDirectories(_Servername, String.Empty, String.Empty, String.Empty, String.Empty)
                        End If
                    End If

                End If
            Next
            objServerSiteNodes = Nothing
            Cursor.Current = Cursors.Default
        Catch Ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, Ex.Message)
            Cursor.Current = Cursors.Default
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Function


    ''' <summary>
    ''' Visits tvwnode and then its descendants in pre-order, recording each selected node against
    ''' the server in _Servername. In virtual directory or application modes a node counts when its
    ''' ImageKey is "Check", and the site name joins parent and node text: parent "Default Web Site"
    ''' and node "images" give "Default Web Site\images". In web site mode the Checked property
    ''' decides, and the node text serves as both site and parent name, with the virtual directory
    ''' name left empty.
    ''' </summary>
    Private Function EnumerateTreeNodes(ByVal tvwnode As TreeNode) As Boolean
        Dim ChildtreeNode As TreeNode
        Dim webSiteName As String = String.Empty
        Dim selectedparentVirtualorapplicationName As String = String.Empty
        Dim typeofVirtualDirectoryorApplication As String = String.Empty
        Dim selectedVirtualorapplicationname As String = String.Empty
        Try
            Cursor.Current = Cursors.WaitCursor
            If MainForm.IsVirtualDirectoryReports = True Or IsBuiltinVirtualDirectory = True Or MainForm.IsApplicationsReports = True Then
                ' Checkboxes are turned off on the display tree in these modes, since selection
                ' here is shown by image rather than by check state.
                objAddserver.tvwViewSites.CheckBoxes = False
                ' A marked node needs a parent node, because the parent's text forms both the
                ' parent name and the combined name.
                If tvwnode.ImageKey = "Check" Then
                    selectedVirtualorapplicationname = tvwnode.Text
                    webSiteName = tvwnode.Parent.Text & "\" & tvwnode.Text
                    selectedparentVirtualorapplicationName = tvwnode.Parent.Text
                    ' Tag is read as the directory or application type; a Tag of Nothing gives a
                    ' Nothing string.
                    typeofVirtualDirectoryorApplication = tvwnode.Tag
                    If lblCount.Text = "Step 6" Then
                        InsertSelectedWebsitesorDirectories(_Servername, typeofVirtualDirectoryorApplication, selectedparentVirtualorapplicationName, selectedVirtualorapplicationname, webSiteName)
                    Else
                        ' Outside Step 6 the entry is only displayed, with the "Done" image, under
                        ' the server node created by EnumerateSelectedSitesorDirectories.
                        objServerNode.Nodes.Add(webSiteName, webSiteName, "Done", "Done")
                    End If
                End If
            Else
                If tvwnode.Checked Then
                    webSiteName = tvwnode.Text
                    typeofVirtualDirectoryorApplication = tvwnode.Tag
                    selectedparentVirtualorapplicationName = tvwnode.Text
                    If lblCount.Text = "Step 6" Then
                        InsertSelectedWebsitesorDirectories(_Servername, typeofVirtualDirectoryorApplication, selectedparentVirtualorapplicationName, selectedVirtualorapplicationname, webSiteName)
                    Else
                        objServerNode.Nodes.Add(webSiteName, webSiteName, "Done", "Done")

                    End If
                Else
                    webSiteName = tvwnode.Text
                End If
            End If


            ' Children are walked even when this node was not selected, so selected sites anywhere
            ' below are found.
            If tvwnode.Nodes.Count > 0 Then
                For Each ChildtreeNode In tvwnode.Nodes
                    EnumerateTreeNodes(ChildtreeNode)
                Next ChildtreeNode
            End If
        Catch Ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, Ex.Message)

        End Try
    End Function


    ''' <summary>
    ''' Reports whether any node in the first four levels of tvwCommon is checked; deeper nodes are
    ''' not examined. On an exception the error is logged and the function returns False.
    ''' </summary>
    Private Function CheckWebSiteSelected(ByVal tvwCommon As TreeView) As Boolean
        Dim ChildtreeNodeofWebNode As TreeNode
        Dim boolIsWebSiteSelected As Boolean = False
        Try
            Cursor.Current = Cursors.WaitCursor
            For Each subMainNode As TreeNode In tvwCommon.Nodes
                If subMainNode.Checked = True Then
                    boolIsWebSiteSelected = True
                    ' Exit For leaves only the innermost loop, so the outer loops keep scanning.
                    ' The flag is never cleared inside them, so the result stays True.
                    Exit For
                End If
                For Each SubNode As TreeNode In subMainNode.Nodes
                    If SubNode.Checked Then
                        boolIsWebSiteSelected = True
                        Exit For
                    End If
                    For Each SubNodeChild As TreeNode In SubNode.Nodes
                        If SubNodeChild.Checked Then
                            boolIsWebSiteSelected = True
                            Exit For
                        End If
                        For Each ChildtreeNodeofWebNode In SubNodeChild.Nodes
                            If ChildtreeNodeofWebNode.Checked Then
                                boolIsWebSiteSelected = True
                                Exit For
                            End If
                        Next
                    Next
                Next
            Next

            If boolIsWebSiteSelected Then
                CheckWebSiteSelected = True
                boolIsWebSiteSelected = False
            Else
                CheckWebSiteSelected = False
            End If

            Cursor.Current = Cursors.Default
        Catch Ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, Ex.Message)
            Cursor.Current = Cursors.Default
        End Try

    End Function


    ''' <summary>
    ''' Runs the report-leaf walk over each root of tvwCommon. Results reach
    ''' InsertSelectedReportValues paired with whatever SelectedServer and SelectedWebSiteName hold
    ''' at the time of the call.
    ''' </summary>
    Private Sub EnumerateReportsInformations(ByVal tvwCommon As TreeView)
        Dim commonNode As TreeNode
        Try
            Cursor.Current = Cursors.WaitCursor
            For Each commonNode In tvwCommon.Nodes
                GettreeviewNodesforReports(commonNode)
            Next
            Cursor.Current = Cursors.Default
        Catch Ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, Ex.Message)
            Cursor.Current = Cursors.Default
        End Try

    End Sub


    ''' <summary>
    ''' Finds the site to record reports for below a server node. In virtual directory or
    ''' application modes, the first node marked "Check" triggers one report walk, using its
    ''' parent's text as the site name. enumeratedTime, reset per server by
    ''' EnumerateServerInformation, blocks any further walk for that server. In web site mode only
    ''' the first checked child at each level is used: its Name becomes the site, its reports are
    ''' recorded, and the search continues inside that child only.
    ''' </summary>
    Private Function GettreeviewNodesforServer(ByVal commonNode As TreeNode) As Boolean

        Try

            For Each ChildtreeNode As TreeNode In commonNode.Nodes
                If MainForm.IsVirtualDirectoryReports = True Or IsBuiltinVirtualDirectory = True Or MainForm.IsApplicationsReports = True Then
                    If ChildtreeNode.ImageKey = "Check" Then
                        ' Once enumeratedTime is above zero, the loop moves to the next sibling
                        ' without recursing, so a second marked directory on the same server adds
                        ' no reports.
                        If enumeratedTime = 0 Then
                            SelectedWebSiteName = ChildtreeNode.Parent.Text
                            EnumerateReportsInformations(tvwReports)
                            enumeratedTime = enumeratedTime + 1
                        Else
                            Continue For
                        End If
                        Exit For
                    ElseIf ChildtreeNode.ImageKey = "" And ChildtreeNode.Text = "Loading" Then
                    Else
                        ' Unmarked nodes are searched recursively; placeholder children with the
                        ' text "Loading" and no image key are skipped by the branch above.
                        GettreeviewNodesforServer(ChildtreeNode)

                    End If

                Else
                    If ChildtreeNode.Checked Then
                        ' The node's Name, its key, is used here rather than its Text.
                        SelectedWebSiteName = ChildtreeNode.Name
                        EnumerateReportsInformations(tvwReports)
                        GettreeviewNodesforServer(ChildtreeNode)
                        Exit For
                    Else
                    End If
                End If
            Next
        Catch Ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, Ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Sets SelectedServer from each server node's Name, then gathers that server's reports. The
    ''' collection is chosen by the isCustomreports parameter, while the branch below reads the
    ''' _isCustomReports field. For custom reports, a checked server has all its checked reports
    ''' recorded with no site lookup.
    ''' </summary>
    Private Sub EnumerateServerInformation(ByVal tvwCommon As TreeView, Optional ByVal isCustomreports As Boolean = False)
        Dim commonNode As TreeNode
        Dim tvwServercollection As TreeNodeCollection = Nothing
        Try
            Cursor.Current = Cursors.WaitCursor


            If Not isCustomreports Then
                tvwServercollection = tvwCommon.Nodes
            Else
                tvwServercollection = tvwCommon.Nodes.Item(0).Nodes
            End If

            For Each commonNode In tvwServercollection

                SelectedServer = commonNode.Name
                If MainForm.IsVirtualDirectoryReports = True Or IsBuiltinVirtualDirectory = True Or MainForm.IsApplicationsReports = True Then
                    If commonNode.ImageKey = "Check" Then
                    End If
                Else
                    If commonNode.Checked Then

                    End If
                End If
                ' Resetting the counter for each server lets GettreeviewNodesforServer record
                ' reports once per server rather than once overall.
                enumeratedTime = 0
                If _isCustomReports Then
                    If (commonNode.Checked) Then
                        ' SelectedWebSiteName is not set on this path, so these reports carry
                        ' whatever value it already held.
                        EnumerateReportsInformations(tvwReports)
                    End If
                Else
                    GettreeviewNodesforServer(commonNode)
                End If
            Next
            Cursor.Current = Cursors.Default
            Exit Sub
        Catch Ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, Ex.Message)
            Cursor.Current = Cursors.Default
        Finally
            tvwServercollection = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Walks the report tree depth-first and, for every checked leaf, records the report with the
    ''' current server, site and filter state. The five category headings named below are never
    ''' recorded themselves, but the recursive call at the end of the loop still walks their
    ''' children.
    ''' </summary>
    Private Function GettreeviewNodesforReports(ByVal commonNode As TreeNode) As Boolean
        Dim blnCheck As Boolean
        Dim selectedFilterName As String = String.Empty, EditCheck As String

        Dim objDB As New Pelvera.ARKIIS.Common.DataBase
        Dim strQueryValues As String = String.Empty
        Dim txtsplitbase() As String
        Try
            Cursor.Current = Cursors.WaitCursor
            For Each commonchildNode As TreeNode In commonNode.Nodes

                If commonchildNode.Text = "Web Site Settings" Or commonchildNode.Text = "ASP.NET Settings" Or commonchildNode.Text = "Web Sites Reports" Or commonchildNode.Text = "Virtual Directories Reports" Or commonchildNode.Text = "Applications Reports" Then
                ElseIf commonchildNode.Nodes.Count = 0 Then
                    If commonchildNode.Checked Then
                        ' FullPath joins ancestor texts with "\", and the replacement gives, for
                        ' example, "Web Sites Reports-Summary" from "Web Sites Reports\Summary".
                        ' This is the form matched against [Report Name] in tblSchedule.
                        selectedReportName = commonchildNode.FullPath
                        txtsplitbase = Split(selectedReportName, "\")
                        If selectedReportName <> String.Empty Then
                            If selectedReportName.Contains("\") Then
                                selectedReportName = Replace(selectedReportName, "\", "-")
                            End If
                        End If
                        ' When an existing task is being edited, the stored row for this task,
                        ' report and server in IISGlobalDatabase.mdb decides whether a filter is
                        ' kept; without a matching row the report gets no filter.
                        If IsEditbyTaskManager Then
                            If objDB.NumberOfRecords("Select count(*) from tblSchedule where [Task Name] = " & objDB.Quotes(EditTaskName) & " AND [Report Name] = " & objDB.Quotes(selectedReportName) & " AND [Server Name] = " & objDB.Quotes(SelectedServer), "IISGlobalDatabase.mdb") <> 0 Then

                                objDB.ReadRecordAdvancedFilterforPowerExport("Select [Filter Name] from tblSchedule where [Task Name] = " & objDB.Quotes(EditTaskName) & " AND [Report Name] = " & objDB.Quotes(selectedReportName) & " AND [Server Name] = " & objDB.Quotes(SelectedServer), "IISGlobalDatabase.mdb", selectedFilterName)
                                ' A stored filter name of "Not Applied" still counts as an edit
                                ' when the row's [Filter] value reads as True. Any other stored
                                ' name is kept as an edit directly.
                                If selectedFilterName = "Not Applied" Then
                                    objDB.ReadRecordAdvancedFilterforPowerExport("Select [Filter] from tblSchedule where [Task Name] = " & objDB.Quotes(EditTaskName) & " AND [Report Name] = " & objDB.Quotes(selectedReportName) & " AND [Server Name] = " & objDB.Quotes(SelectedServer), "IISGlobalDatabase.mdb", blnCheck)
                                    If blnCheck = True Then
                                        strQueryValues = selectedFilterName
                                        EditCheck = "Edit"
                                    Else
                                        strQueryValues = selectedFilterName
                                        EditCheck = String.Empty
                                    End If
                                Else
                                    strQueryValues = selectedFilterName
                                    EditCheck = "Edit"
                                End If
                            Else
                                EditCheck = String.Empty
                            End If
                        Else
                            EditCheck = String.Empty
                        End If

                        ' Normalises the outcome. No edit becomes "None" with "Not Applied" and
                        ' IsFilterNothing set to True; an edit passes the stored filter name with
                        ' IsFilterNothing set to False.
                        If EditCheck = String.Empty Then
                            EditCheck = "None"
                            strQueryValues = "Not Applied"
                            IsFilterNothing = True
                        Else
                            EditCheck = "Edit"
                            strQueryValues = selectedFilterName
                            IsFilterNothing = False
                        End If


                        ' The server and site come from fields set earlier by the server-level
                        ' walks, so this call must follow them.
                        InsertSelectedReportValues(selectedReportName, SelectedServer, SelectedWebSiteName, EditCheck, strQueryValues)
                        EditCheck = String.Empty
                    End If
                End If
                ' Recursion runs for every child, headings and leaves alike, so reports nested
                ' under any branch are reached.
                GettreeviewNodesforReports(commonchildNode)
            Next
            Cursor.Current = Cursors.Default
        Catch Ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, Ex.Message)
            Cursor.Current = Cursors.Default
        End Try

    End Function

End Class

' Validates the report-selection step of the comparison form and connects the baseline and
' comparison servers. Tree nodes act as checkboxes through their ImageKey, which is "Check" or
' "Uncheck". Nodes with any other key are never toggled, but their children are still walked.
' CheckVirtualDirectories scans the descendants of a node and raises the shared CheckorNotCheck
' flag. CheckValidforthridStep reads that flag and clears it before scanning the next tree. The
' two browse handlers put a server name from a ConnectServer dialog into a text box; once both
' names are present, differ and pass IsValidServer, they rebuild tvwBaselineAndCompare from
' commonsite.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Windows.Forms
Imports Microsoft
Imports Microsoft.Web.Administration
Imports Microsoft.VisualBasic.Compatibility
Imports Pelvera.ARKIIS.Common
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.UI
Imports System.Globalization
Partial Public Class frmComparisonReports
    Inherits System.Windows.Forms.Form
    Implements IComparer


    ''' <summary>
    ''' Returns True only when the report trees hold at least one checked node below their top-level
    ''' nodes. Whole-server mode with both web sites and virtual directories selected needs a
    ''' checked node in both tvwReportSelection and tvwVirtualReports; every other mode checks
    ''' tvwReportSelection alone. Each failed rule shows a message and returns False. Any exception
    ''' is logged and also yields False.
    ''' </summary>
    Private Function CheckValidforthridStep() As Boolean
        Try
            Dim Isvalid As Boolean = True
            ' The outcome rests on CheckorNotCheck, which only CheckVirtualDirectories sets to
            ' "Check". This method clears it to "" after each tree passes, so the next tree's scan
            ' cannot be satisfied by the earlier tree's result.
            If (rdoWholeServer.Checked = True) Then
                If chkWebSites.Checked And chkVitualDirectories.Checked Then
                    ' Example: one top-level site whose children are keyed "Uncheck" and "Check".
                    ' The scan sets the flag, the test passes, and the flag is reset before
                    ' tvwVirtualReports is examined the same way.
                    Dim NodeCount As Integer = tvwReportSelection.Nodes.Count
                    If NodeCount = 0 Then
                        MessageBox.Show("No web sites reports found.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return False
                    End If
                    ' Only descendants of each top-level node are examined, so checking a
                    ' top-level node by itself does not satisfy the rule.
                    For i As Integer = 0 To NodeCount - 1
                        CheckVirtualDirectories(tvwReportSelection.Nodes(i))
                    Next
                    If CheckorNotCheck <> "Check" Then
                        MessageBox.Show("Select atleast one web site report to proceed.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return False
                    Else
                        CheckorNotCheck = ""
                    End If
                    NodeCount = tvwVirtualReports.Nodes.Count
                    If NodeCount = 0 Then
                        MessageBox.Show("No virtual directory reports found.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return False
                    End If
                    For i As Integer = 0 To NodeCount - 1
                        CheckVirtualDirectories(tvwVirtualReports.Nodes(i))
                    Next
                    If CheckorNotCheck <> "Check" Then
                        MessageBox.Show("Select atleast one virtual directory report to proceed.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return False
                    Else
                        CheckorNotCheck = ""
                    End If
                    Return True
                End If
                ' Whole-server mode without both options selected falls through to the same
                ' single-tree check used in the other mode.
                Dim NodeCount1 As Integer = tvwReportSelection.Nodes.Count
                If NodeCount1 = 0 Then
                    MessageBox.Show("No reports are found.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return False
                End If
                For i As Integer = 0 To NodeCount1 - 1
                    CheckVirtualDirectories(tvwReportSelection.Nodes(i))
                Next
                If CheckorNotCheck <> "Check" Then
                    MessageBox.Show("Select atleast one report to proceed.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return False
                Else
                    CheckorNotCheck = ""
                End If
                Return True

            Else
                ' Not in whole-server mode: only tvwReportSelection must contain a checked
                ' descendant.
                Dim NodeCount1 As Integer = tvwReportSelection.Nodes.Count
                If NodeCount1 = 0 Then
                    MessageBox.Show("No reports are found.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return False
                End If
                For i As Integer = 0 To NodeCount1 - 1
                    CheckVirtualDirectories(tvwReportSelection.Nodes(i))
                Next
                If CheckorNotCheck <> "Check" Then
                    MessageBox.Show("Select atleast one report to proceed.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return False
                Else
                    CheckorNotCheck = ""
                End If
            End If
            Return True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodInfo.GetCurrentMethod().Name, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Walks every descendant of the given node depth-first and never looks at the node itself. On
    ''' any node keyed "Check" it sets both isVirtualDirectorySubNodeSelected and CheckorNotCheck.
    ''' Neither flag is ever cleared here, so callers must reset them between scans. A node with no
    ''' children leaves both flags untouched.
    ''' </summary>
    Private Function CheckVirtualDirectories(ByVal WebSiteNode As TreeNode) As Boolean
        Try
            For Each SitesubNode As TreeNode In WebSiteNode.Nodes
                If SitesubNode.ImageKey = "Check" Then
                    'Virtual Directory checked
                    isVirtualDirectorySubNodeSelected = True
                    CheckorNotCheck = "Check"
                End If
                ' Recursion runs for every child, including nodes with other image keys, so a
                ' checked node beneath a site or header node is still found.
                CheckVirtualDirectories(SitesubNode)
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReport", System.Reflection.MethodInfo.GetCurrentMethod().Name, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Recursively sets every checkbox-style descendant to "Uncheck". Nodes with other image keys
    ''' keep their image, but their children are still visited. The passed node itself is not
    ''' changed.
    ''' </summary>
    Private Function ChangeTreeviewImageKeyUncheck(ByVal treeNode As TreeNode) As Boolean
        Try
            For Each subNode As TreeNode In treeNode.Nodes
                If subNode.ImageKey = "Check" Or subNode.ImageKey = "Uncheck" Then
                    ' SelectedImageKey is set alongside ImageKey so the node shows the same state
                    ' while it is selected.
                    subNode.ImageKey = "Uncheck"
                    subNode.SelectedImageKey = "Uncheck"
                End If
                ChangeTreeviewImageKeyUncheck(subNode)
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodInfo.GetCurrentMethod().Name, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Sets the given node to "Check" when every direct checkbox-style child is "Check", and to
    ''' "Uncheck" otherwise. Only one level is inspected. Children with other image keys are
    ''' ignored, so a node with no checkbox-style children becomes "Check". Example: children
    ''' "Check" and "Uncheck" give the parent "Uncheck".
    ''' </summary>
    Private Function ChangeTreeviewImageKeyForParent(ByVal treenode As TreeNode) As Boolean
        Try
            Dim flag As Boolean = True
            For Each subNode As TreeNode In treenode.Nodes
                If subNode.ImageKey = "Check" Or subNode.ImageKey = "Uncheck" Then
                    If subNode.ImageKey <> "Check" Then
                        flag = False
                        ' The first unchecked child decides the result, so the loop stops there.
                        Exit For
                    End If
                End If
            Next

            If flag Then
                treenode.ImageKey = "Check"
                treenode.SelectedImageKey = "Check"
            Else
                treenode.ImageKey = "Uncheck"
                treenode.SelectedImageKey = "Uncheck"
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodInfo.GetCurrentMethod().Name, ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Mirror of ChangeTreeviewImageKeyUncheck: recursively sets every checkbox-style descendant to
    ''' "Check", leaving the passed node and nodes with other keys unchanged.
    ''' </summary>
    Private Function ChangeTreeviewImageKeycheck(ByVal treeNode As TreeNode) As Boolean
        Try
            For Each subNode As TreeNode In treeNode.Nodes
                If subNode.ImageKey = "Check" Or subNode.ImageKey = "Uncheck" Then
                    subNode.ImageKey = "Check"
                    subNode.SelectedImageKey = "Check"
                End If
                ChangeTreeviewImageKeycheck(subNode)
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodInfo.GetCurrentMethod().Name, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Toggles a clicked checkbox-style node in tvwCompare between "Check" and "Uncheck". Clicks on
    ''' nodes with any other image key do nothing.
    ''' </summary>
    Private Sub tvwCompare_NodeMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvwCompare.NodeMouseClick
        Try
            If (e.Node.ImageKey = "Check" Or e.Node.ImageKey = "Uncheck") Then
                ' This first block reassigns the keys a node already has, so the net effect of the
                ' whole handler is the flip below.
                If (e.Node.ImageKey = "Check") Then
                    e.Node.ImageKey = "Check"
                    e.Node.SelectedImageKey = "Check"
                ElseIf (e.Node.ImageKey = "Uncheck") Then
                    e.Node.ImageKey = "Uncheck"
                    e.Node.SelectedImageKey = "Uncheck"
                End If
                ' ElseIf is what keeps a node just changed to "Uncheck" from being flipped back in
                ' the same click.
                If (e.Node.ImageKey = "Check") Then
                    e.Node.ImageKey = "Uncheck"
                    e.Node.SelectedImageKey = "Uncheck"
                ElseIf (e.Node.ImageKey = "Uncheck") Then
                    e.Node.ImageKey = "Check"
                    e.Node.SelectedImageKey = "Check"
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodInfo.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the select-all checkbox to the descendants of every top-level node in tvwCompare.
    ''' The top-level nodes themselves keep their image.
    ''' </summary>
    Private Sub chkSelectAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelectAll.CheckedChanged
        Try
            If chkSelectAll.Checked Then
                For Each node As TreeNode In tvwCompare.Nodes
                    ChangeTreeviewImageKeycheck(node)
                Next
            ElseIf Not chkSelectAll.Checked Then
                For Each node As TreeNode In tvwCompare.Nodes
                    ChangeTreeviewImageKeyUncheck(node)
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodInfo.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows ConnectServer. On OK it discards both server trees and calls AddWebSiteorDirectory to
    ''' fill them again. Cancelling leaves the trees as they were.
    ''' </summary>
    Private Sub cmdAddServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddServer.Click
        Dim frm As New ConnectServer
        Dim Temp As Integer
        Dim Temp1 As Integer
        Dim objSql As New DataBase
        Try
            Cursor.Current = Cursors.WaitCursor
            Temp1 = tvwBaseline.Nodes.Count
            frm.ShowDialog()
            If frm.DialogResult = Windows.Forms.DialogResult.OK Then
                Temp = objSql.NumberOfRecords("Select Count(*) from tblServerList", "IISGlobalDatabase.mdb")
                tvwBaseline.Nodes.Clear()
                tvwCompare.Nodes.Clear()
                AddWebSiteorDirectory()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodInfo.GetCurrentMethod().Name, ex.Message)
            Cursor.Current = Cursors.Default
        Finally
            ' Runs on every path, so the dialog is disposed and the wait cursor is cleared even
            ' after a logged exception.
            frm.Dispose()
            frm = Nothing
            objSql = Nothing
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Probes a server by opening a remote ServerManager and reading its sites. Returns True on
    ''' success. An empty or blank name shows a prompt and returns the default False. Any failure
    ''' shows a message, is logged, and returns False.
    ''' </summary>
    Private Function IsValidServer(ByVal serverName As String) As Boolean
        Dim objServer As Microsoft.Web.Administration.ServerManager = Nothing
        Dim flag As Boolean = False
        Cursor.Current = Cursors.WaitCursor
        Try
            ' The name is trimmed and upper-cased before use, so "  web01 " is both tested for
            ' emptiness and opened as "WEB01".
            serverName = UCase(Trim(serverName))
            If Len(serverName) = 0 Then
                MsgBox("Please enter server name.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly)
                Exit Function
            End If
            objServer = ServerManager.OpenRemote(serverName)
            ' Reading Sites is the probe itself: a failure to reach or read the remote server
            ' surfaces as an exception handled below.
            Dim x As Microsoft.Web.Administration.SiteCollection = objServer.Sites
            Return True
        Catch ex As Exception
            If TypeOf (ex) Is System.Runtime.InteropServices.COMException Then
                Dim ex1 As System.Runtime.InteropServices.COMException = ex
                ' This one COM error code gets a fixed message. Any other COM error shows its code
                ' in hexadecimal followed by its message.
                If ex1.ErrorCode = -2147023174 Then
                    MsgBox("RPC server is unavailable.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly)
                Else
                    MsgBox(Hex(ex1.ErrorCode) + vbCrLf + ex1.Message, MsgBoxStyle.Information + MsgBoxStyle.OkOnly)
                End If
            ElseIf TypeOf (ex) Is System.UnauthorizedAccessException Then
                MsgBox("Access is denied.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly)
            Else
                MsgBox(ex.Message, MsgBoxStyle.Information + MsgBoxStyle.OkOnly)
            End If
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmcomparisonReports", System.Reflection.MethodInfo.GetCurrentMethod().Name, ex.Message)
            Cursor.Current = Cursors.Default
            Return False
        Finally
            ' The ServerManager is disposed on success, on failure and on the empty-name exit; it
            ' stays Nothing if OpenRemote threw.
            If objServer IsNot Nothing Then objServer.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Sets the baseline server from the dialog. Once both server names are filled, it checks that
    ''' they differ, validates both, and rebuilds tvwBaselineAndCompare. A cancelled dialog, or a
    ''' missing comparison name, leaves the tree untouched.
    ''' </summary>
    Private Sub cmdBrowseForBaselineServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseForBaselineServer.Click
        Dim objTreenode As TreeNode
        Dim frm As New ConnectServer
        Dim Temp As Integer
        Dim objSql As New DataBase
        Dim compareInfo As CompareInfo = CultureInfo.InvariantCulture.CompareInfo
        Try
            Cursor.Current = Cursors.WaitCursor
            Temp = tvwBaseline.Nodes.Count
            frm.Text = "Baseline server"
            frm.ShowDialog()
            If frm.DialogResult = Windows.Forms.DialogResult.OK Then
                _ServerName = frm._serverName
                ' An empty name returned by the dialog keeps the previous text rather than
                ' clearing it.
                If _ServerName <> String.Empty Then
                    txtBaseline.Text = _ServerName
                End If
                If txtBaseline.Text = String.Empty And txtCompare.Text = String.Empty Then
                    Exit Sub
                End If
                If Not (txtBaseline.Text = String.Empty Or txtCompare.Text = String.Empty) Then
                    ' CompareInfo.Compare with no options is culture-invariant and case-sensitive
                    ' on the trimmed names; only an exact match is rejected, and then the baseline
                    ' name is cleared.
                    If (compareInfo.Compare(Trim(txtBaseline.Text), Trim(txtCompare.Text)) = 0) Then
                        MessageBox.Show("Select a different server to compare.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        txtBaseline.Text = String.Empty
                        txtBaseline.Focus()
                        Exit Sub
                    End If
                    ' The baseline is validated first, so when both servers fail only the baseline
                    ' message appears and focus goes to its text box.
                    If (IsValidServer(txtBaseline.Text) = False) Then
                        txtBaseline.Focus()
                        Exit Sub
                    End If
                    If (IsValidServer(txtCompare.Text) = False) Then
                        txtCompare.Focus()
                        Exit Sub
                    End If
                    processStatusUpdater = New ProcessStatusUpdater(True)
                    isCanceled = False
                    _IsCount = False
                    ' The loop below reads commonsite, HeaderText and NodeImage, form state that
                    ' this method does not set itself.
                    processStatusUpdater.StartProcess(Me, "", Nothing)
                    If processStatusUpdater IsNot Nothing Then
                        processStatusUpdater = Nothing
                    End If

                    ' The select-all box is unchecked and disabled before the rebuild, and turned
                    ' back on only when sites are listed with web sites selected.
                    tvwBaselineAndCompare.Nodes.Clear()
                    chkSelectWebSiteorVirAll.Checked = False
                    chkSelectWebSiteorVirAll.Enabled = False
                    tvwBaselineAndCompare.Nodes.Add(HeaderText, HeaderText, "server", "server")
                    For Each pair As KeyValuePair(Of String, String) In commonsite
                        ' Each site node uses the pair's key as its node key and the pair's value
                        ' as its text, all under a single header node keyed by HeaderText.
                        objTreenode = tvwBaselineAndCompare.Nodes(HeaderText).Nodes.Add(pair.Key, pair.Value, NodeImage, NodeImage)
                        ' Whenever virtual directories are selected, each site gets a child keyed
                        ' "Loading", which lets the node be expanded. With web sites only, sites
                        ' are added with no children.
                        If chkWebSites.Checked And chkVitualDirectories.Checked Then
                            objTreenode.Nodes.Add("Loading", "Loading", "WebSite", "WebSite")
                        ElseIf chkVitualDirectories.Checked Then
                            objTreenode.Nodes.Add("Loading", "Loading", "WebSite", "WebSite")
                        ElseIf chkWebSites.Checked Then
                        End If
                    Next
                    If chkWebSites.Checked = True AndAlso commonsite.Count <> 0 Then
                        chkSelectWebSiteorVirAll.Enabled = True
                        chkSelectWebSiteorVirAll.Checked = True
                    End If
                    tvwBaselineAndCompare.Nodes(HeaderText).Expand()
                    cmdExcludedFiles.Enabled = True
                    ' Both temporary virtual-directory collections are emptied after every
                    ' rebuild, alongside the new tree.
                    objtempBaselineVirDir.Clear()
                    objtempCompareVirDir.Clear()
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodInfo.GetCurrentMethod().Name, ex.Message)
            Cursor.Current = Cursors.Default
        Finally
            frm.Dispose()
            frm = Nothing
            objSql = Nothing
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the baseline handler, for the comparison server. When the two names match, the
    ''' comparison name is the one cleared and focused.
    ''' </summary>
    Private Sub cmdBrowseForComparisonServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseForComparisonServer.Click
        Dim objTreenode As TreeNode
        Dim frm As New ConnectServer
        Dim Temp As Integer
        Dim objSql As New DataBase
        Dim compareInfo As CompareInfo = CultureInfo.InvariantCulture.CompareInfo
        Try
            Cursor.Current = Cursors.WaitCursor
            Temp = tvwBaseline.Nodes.Count
            frm.Text = "Compare server"
            frm.ShowDialog()
            If frm.DialogResult = Windows.Forms.DialogResult.OK Then
                _ServerName = frm._serverName
                If _ServerName <> String.Empty Then
                    txtCompare.Text = _ServerName
                End If
                If txtBaseline.Text = String.Empty And txtCompare.Text = String.Empty Then
                    Exit Sub
                End If
                If Not (txtBaseline.Text = String.Empty Or txtCompare.Text = String.Empty) Then
                    ' Same case-sensitive invariant comparison of the trimmed names as in the
                    ' baseline handler.
                    If (compareInfo.Compare(Trim(txtBaseline.Text), Trim(txtCompare.Text)) = 0) Then
                        MessageBox.Show("Select a different server to compare.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        txtCompare.Text = String.Empty
                        txtCompare.Focus()
                        Exit Sub
                    End If
                    If (IsValidServer(txtBaseline.Text) = False) Then
                        txtBaseline.Focus()
                        Exit Sub
                    End If
                    If (IsValidServer(txtCompare.Text) = False) Then
                        txtCompare.Focus()
                        Exit Sub
                    End If
                    ' At this point DialogResult is already known to be OK, so the rebuild always
                    ' runs once both servers validate.
                    If frm.DialogResult = Windows.Forms.DialogResult.OK Then
                        processStatusUpdater = New ProcessStatusUpdater(True)
                        isCanceled = False
                        _IsCount = False
                        processStatusUpdater.StartProcess(Me, "", Nothing)
                        If processStatusUpdater IsNot Nothing Then
                            processStatusUpdater = Nothing
                        End If
                        tvwBaselineAndCompare.Nodes.Clear()
                        chkSelectWebSiteorVirAll.Checked = False
                        chkSelectWebSiteorVirAll.Enabled = False
                        tvwBaselineAndCompare.Nodes.Add(HeaderText, HeaderText, "server", "server")

                        For Each pair As KeyValuePair(Of String, String) In commonsite
                            ' Builds the same header and site layout as the baseline handler, so
                            ' the tree looks identical whichever server was browsed last.
                            objTreenode = tvwBaselineAndCompare.Nodes(HeaderText).Nodes.Add(pair.Key, pair.Value, NodeImage, NodeImage)
                            If chkWebSites.Checked And chkVitualDirectories.Checked Then
                                objTreenode.Nodes.Add("Loading", "Loading", "WebSite", "WebSite")
                            ElseIf chkVitualDirectories.Checked Then
                                objTreenode.Nodes.Add("Loading", "Loading", "WebSite", "WebSite")
                            ElseIf chkWebSites.Checked Then
                            End If
                        Next
                        If chkWebSites.Checked = True AndAlso commonsite.Count <> 0 Then
                            chkSelectWebSiteorVirAll.Enabled = True
                            chkSelectWebSiteorVirAll.Checked = True
                        End If
                        tvwBaselineAndCompare.Nodes(HeaderText).Expand()
                        cmdExcludedFiles.Enabled = True
                        objtempBaselineVirDir.Clear()
                        objtempCompareVirDir.Clear()
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodInfo.GetCurrentMethod().Name, ex.Message)
            Cursor.Current = Cursors.Default
        Finally
            ' Runs on every exit, including the early Exit Sub returns, so the dialog is always
            ' disposed and the cursor reset.
            frm.Dispose()
            frm = Nothing
            objSql = Nothing
            Cursor.Current = Cursors.Default
        End Try
    End Sub
End Class

' Fills the baseline and compare tree views of the comparison report form on demand, and checks
' the user's selections before the report's second step. An unloaded server or web site node holds
' a child whose text is "Loading". Expanding such a node either lists its web sites through
' EnumWebSite or reads its virtual directories from tblVirDirInfo in WebSiteVirDirData.mdb under
' the Baseline Data folder; the placeholder is then removed. Image keys carry node state: "Server"
' and "WebSite" mark the node kind, and "Check" and "Uncheck" mark whether it is selected.
' CheckValidforSecondStep reads those keys through CheckVirtualDirectories and the shared
' CheckorNotCheck field, so the trees must be filled and clicked before it runs.
Imports System.IO
Imports Microsoft.Web.Administration
Imports Pelvera.ARKIIS.UIManagement
Imports Pelvera.ARKIIS.Common
Imports System.Data.OleDb
Imports Pelvera.Office.Application.Logging
Partial Public Class frmComparisonReports
    Inherits System.Windows.Forms.Form
    Implements IComparer

    ' Variable used in the tvwCompare Node expansion

#Region "  Tvw AfterExpand Event to load the Virtual Directories "

    ''' <summary>
    ''' Runs on every expansion of a compare-tree node but only does work while the node still holds
    ''' its "Loading" placeholder, so a node is loaded once. A server node gets its web sites from
    ''' EnumWebSite. A web site node gets one child per tblVirDirInfo row for its server name and
    ''' site index. When chkSelectAll is ticked, the expanded node is then marked checked.
    ''' </summary>
    Private Sub tvwCompare_AfterExpand(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwCompare.AfterExpand
        ' Nudges the mouse pointer 10 pixels right and 10 pixels down on each expansion.
        System.Windows.Forms.Cursor.Position = New Point(System.Windows.Forms.Cursor.Position.X + 10, System.Windows.Forms.Cursor.Position.Y + 10)
        ' Mono reports every expansion, by mouse too, with TreeViewAction.Unknown: each one loads.

        IsblnExpandActivatedforCompare = True
        Dim objDatabase As New DataBase
        Dim objConnection As OleDbConnection = Nothing
        Dim objcommand As OleDbCommand = Nothing
        Dim objAdapater As OleDbDataAdapter = Nothing
        Dim objDataSet As New DataSet
        Dim objNode As TreeNode
        Dim curNode As TreeNode
        Dim RootNode As TreeNode

        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Dim strSQL As String
            Dim strVirDir As String


            Dim intCount As Integer
            Dim fullPath As String
            Dim strPhysicalPath As String
            Dim strWebSiteName As String
            Dim strDBPath As String
            ' The row query below opens this file directly, while the count query goes through
            ' _webSiteVirDirMDBName instead.
            strDBPath = String.Concat(applicationPath, "\Baseline Data\WebSiteVirDirData.mdb")
            ' Selecting the expanded node makes SelectedNode, curNode and RootNode all refer to
            ' the same node; the rest of the handler reads it mostly through SelectedNode.
            tvwCompare.SelectedNode = e.Node
            curNode = tvwCompare.SelectedNode
            RootNode = tvwCompare.SelectedNode
            ' The node's Tag holds the site index and is converted to Integer implicitly, so a Tag
            ' of Nothing becomes 0; only the web site branches use the value.
            Dim sSiteID As Integer = tvwCompare.SelectedNode.Tag


            ' Both settings are made before any DataBase call in this handler.
            objDatabase.IsComparisonReports = True
            objDatabase.ComparisonReportsPath = applicationPath & "\Baseline Data"

            ' A web site node loads only while its last child is still "Loading". Its server name
            ' comes from its parent's text, so web site nodes are expected to sit directly under a
            ' server node.
            If tvwCompare.SelectedNode.ImageKey = "WebSite" And tvwCompare.SelectedNode.LastNode.Text = "Loading" Then


                fullPath = e.Node.FullPath
                _ServerName = e.Node.Parent.Text

                Dim query As String
                ' Server name and site index pass through Quotes and are concatenated into the SQL
                ' text.
                query = "select count(*) from tblVirDirInfo where [Server name] = " & objDatabase.Quotes(_ServerName) & " AND [Site Index]= " & objDatabase.Quotes(sSiteID)

                Dim blnRecordExists As Integer

                blnRecordExists = objDatabase.NumberOfRecords(query, _webSiteVirDirMDBName)

                ' When no rows are stored for this server and site, EnumVirtualDirectory is called
                ' and a True result enables chkSelectAll; when rows already exist, chkSelectAll is
                ' enabled straight away.
                If blnRecordExists = 0 Then
                    ' DoEvents lets pending window messages run before the tree's redraw is
                    ' locked; the lock is lifted by passing a zero handle once enumeration
                    ' returns.
                    System.Windows.Forms.Application.DoEvents()
                    mVariables.LockWindowUpdate(CLng(tvwCompare.Handle))
                    If EnumVirtualDirectory(RootNode, sSiteID) Then
                        chkSelectAll.Enabled = True
                    End If

                    mVariables.LockWindowUpdate(CLng(System.IntPtr.Zero))

                Else
                    chkSelectAll.Enabled = True
                End If
            ElseIf tvwCompare.SelectedNode.ImageKey = "Server" And tvwCompare.SelectedNode.LastNode.Text = "Loading" Then

                Dim strFlag As String

                System.Windows.Forms.Application.DoEvents()

                mVariables.LockWindowUpdate(CLng(tvwCompare.Handle))

                ' For a server node, the node's own text is the server name and is stored in the
                ' shared _ServerName.
                _ServerName = RootNode.Text

                ' If Web sitePage is Loaded first this code will enumerate
                ' the sites present in that particular component.
                If rdoVirtualDirectory.Checked = False Then
                    ' With the virtual directory option off, sites are added with the "Uncheck"
                    ' flag and a True result enables chkSelectAll. With it on, the flag is
                    ' "WebSite", the result is ignored and chkSelectAll stays as it was.
                    strFlag = "Uncheck"
                    If EnumWebSite(tvwCompare, strFlag) Then
                        chkSelectAll.Enabled = True
                    End If
                ElseIf rdoVirtualDirectory.Checked = True Then
                    strFlag = "WebSite"
                    EnumWebSite(tvwCompare, strFlag)
                End If

                mVariables.LockWindowUpdate(CLng(System.IntPtr.Zero))

            End If

            ' After expansion the next visible node is the first child. New rows are appended with
            ' Nodes.Add, so the placeholder stays first and the Remove below takes it out. Server
            ' nodes add nothing in this block but still lose the placeholder.
            If tvwCompare.SelectedNode.NextVisibleNode.Text = "Loading" Then
                If tvwCompare.SelectedNode.ImageKey = "Server" Then

                Else



                    fullPath = e.Node.FullPath

                    _ServerName = e.Node.Parent.Text

                    ' Same filter as the count query, but it fetches whole rows from the file at
                    ' strDBPath.
                    strSQL = "select * from tblVirDirInfo where [Server name] = " & objDatabase.Quotes(_ServerName) & " AND [Site Index]= " & objDatabase.Quotes(sSiteID)

                    If objDatabase.OpenConnection(objConnection, strDBPath) Then
                        objcommand = New OleDbCommand(strSQL, objConnection)
                        objAdapater = New OleDbDataAdapter(objcommand)
                        objAdapater.Fill(objDataSet)
                        Dim dtVirDir As DataTable = objDataSet.Tables(0)
                        ' Columns are read by position: column 1 is the virtual directory path and
                        ' column 2 the physical path, so the table's column order matters.
                        For Each objrow As DataRow In dtVirDir.Rows
                            ' If converting to Node then u need to put the full Path list the youcan change and give.
                            strVirDir = objrow(1)
                            strPhysicalPath = objrow(2)
                            strWebSiteName = ""


                            Dim stringarray() As String
                            ' Splitting on backslash: "\a\b\c\d\e" gives six parts with an empty
                            ' first part, and "a\b\c" gives three.
                            stringarray = Split(strVirDir, "\", , CompareMethod.Binary)


                            ' StartsWith returns a Boolean; Trim turns it into "True" or "False"
                            ' and If converts that back. With a leading backslash, parts from
                            ' index 4 onward are kept. Example: "\a\b\c\d\e" keeps "\d\e". A path
                            ' with too few parts keeps nothing, because the loop runs zero times.
                            If Trim(strVirDir.StartsWith("\")) Then

                                If IsArray(stringarray) Then

                                    intCount = stringarray.Length()

                                    If (intCount > 1) Then

                                        For i = 4 To intCount - 1

                                            strWebSiteName = strWebSiteName & "\" & stringarray(i)

                                        Next

                                    End If
                                    ' The physical path is appended in every case. With
                                    ' "\a\b\c\d\e" and physical path P the text is "\d\e\P", or
                                    ' just "\P" when no parts were kept, before StripStartTags
                                    ' rewrites it.
                                    strWebSiteName = strWebSiteName & "\" & strPhysicalPath
                                    strWebSiteName = StripStartTags(strWebSiteName)
                                    ' The name serves as both key and text, every new child starts
                                    ' unchecked, and its Tag repeats the parent's site index.
                                    objNode = curNode.Nodes.Add(strWebSiteName, strWebSiteName, "Uncheck", "Uncheck")
                                    objNode.Tag = sSiteID

                                End If
                            Else
                                ' Without a leading backslash, parts from index 2 onward are kept:
                                ' "a\b\c" with physical path P gives "\c\P" before StripStartTags.
                                If IsArray(stringarray) Then

                                    intCount = stringarray.Length()

                                    If (intCount > 1) Then

                                        For i = 2 To intCount - 1

                                            strWebSiteName = strWebSiteName & "\" & stringarray(i)

                                        Next

                                    End If
                                    strWebSiteName = strWebSiteName & "\" & strPhysicalPath
                                    strWebSiteName = StripStartTags(strWebSiteName)
                                    objNode = curNode.Nodes.Add(strWebSiteName, strWebSiteName, "Uncheck", "Uncheck")
                                    objNode.Tag = sSiteID

                                End If
                            End If


                        Next


                    End If
                End If

                ' The placeholder is a child of the expanded node: Mono's root collection would not
                ' remove it, the node itself does.
                tvwCompare.SelectedNode.NextVisibleNode.Remove()
                ' With select-all on, the expanded node is switched to "Check" if it showed a
                ' check image at all, and ChangeTreeviewImageKeycheck is then applied to it.
                If chkSelectAll.Checked Then
                    If curNode.ImageKey = "Check" Or curNode.ImageKey = "Uncheck" Then
                        curNode.ImageKey = "Check"
                        curNode.SelectedImageKey = "Check"
                    End If
                    ChangeTreeviewImageKeycheck(curNode)
                End If
            End If

        Catch ex As Exception
            ' Any failure is logged with the method name and message, and the handler ends; the
            ' Finally block still closes the connection and restores the cursor.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            System.Windows.Forms.Cursor.Current = Cursors.Default
        Finally

            ' objConnection stays Nothing unless OpenConnection ran, so a server node expansion,
            ' or one without a placeholder, closes nothing.
            If Not objConnection Is Nothing Then
                objDatabase.CloseConnection(objConnection)
            End If

            Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
            ' used for change cursor to hand can use anytime changes for every connection

            objAdapater = Nothing
            objcommand = Nothing
            objDataSet = Nothing


            RootNode = Nothing
            curNode = Nothing
            objNode = Nothing
        End Try
    End Sub


    ' Tvw AfterCollapse Event to unload the Virtual Directories 
    Private Sub tvwReference_AfterCollapse(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwBaseline.AfterCollapse
        ' Handles collapses of tvwBaseline. A collapse reported with TreeViewAction.Unknown leaves
        ' IsblnExpandActivatedforBaseline untouched; any other collapse sets it after the same
        ' pointer nudge the expand handlers make.
        Try
            System.Windows.Forms.Cursor.Position = New Point(System.Windows.Forms.Cursor.Position.X + 10, System.Windows.Forms.Cursor.Position.Y + 10)
            If e.Action = TreeViewAction.Unknown Then Exit Sub
            IsblnExpandActivatedforBaseline = True
        Catch ex As Exception
            ' Errors are only logged; the collapse itself is not affected.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ' Tvw AfterExpand Event to load the Virtual Directories 

    Private Sub tvwReference_AfterExpand(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwBaseline.AfterExpand
        ' Baseline counterpart of the compare-tree handler, with three differences. The count
        ' query counts distinct rows. The results of EnumVirtualDirectory and EnumWebSite are
        ' discarded, so chkSelectAll is never enabled here. No select-all marking follows the
        ' load.
        System.Windows.Forms.Cursor.Position = New Point(System.Windows.Forms.Cursor.Position.X + 10, System.Windows.Forms.Cursor.Position.Y + 10)
        ' Mono reports every expansion, by mouse too, with TreeViewAction.Unknown: each one loads.
        IsblnExpandActivatedforBaseline = True
        Dim objDatabase As New DataBase
        Dim objConnection As OleDbConnection = Nothing
        Dim objcommand As OleDbCommand = Nothing
        Dim objAdapater As OleDbDataAdapter = Nothing
        Dim objDataSet As New DataSet
        Dim objNode As TreeNode
        Dim curNode As TreeNode
        Dim RootNode As TreeNode
        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Dim strSQL As String
            Dim strVirDir As String


            Dim intCount As Integer
            Dim fullPath As String
            Dim strPhysicalPath As String
            Dim strWebSiteName As String
            Dim strDBPath As String
            strDBPath = String.Concat(applicationPath, "\Baseline Data\WebSiteVirDirData.mdb")
            tvwBaseline.SelectedNode = e.Node
            curNode = tvwBaseline.SelectedNode
            RootNode = tvwBaseline.SelectedNode
            Dim sSiteID As Integer = tvwBaseline.SelectedNode.Tag


            objDatabase.IsComparisonReports = True
            objDatabase.ComparisonReportsPath = applicationPath & "\Baseline Data"

            If tvwBaseline.SelectedNode.ImageKey = "WebSite" And tvwBaseline.SelectedNode.LastNode.Text = "Loading" Then

                fullPath = e.Node.FullPath
                _ServerName = e.Node.Parent.Text

                Dim query As String
                ' The select distinct subquery makes duplicate rows for one server and site count
                ' once; only zero versus nonzero matters below.
                query = "select count(*) from (select distinct * from tblVirDirInfo where [Server name] = " & objDatabase.Quotes(_ServerName) & " AND [Site Index]= " & objDatabase.Quotes(sSiteID) & ")"

                Dim blnRecordExists As Integer

                blnRecordExists = objDatabase.NumberOfRecords(query, _webSiteVirDirMDBName)

                If blnRecordExists = 0 Then
                    System.Windows.Forms.Application.DoEvents()
                    mVariables.LockWindowUpdate(CLng(tvwBaseline.Handle))
                    ' Enumeration runs only when no rows are stored, and its return value is not
                    ' used.
                    EnumVirtualDirectory(RootNode, sSiteID)
                    mVariables.LockWindowUpdate(CLng(System.IntPtr.Zero))

                End If

            ElseIf tvwBaseline.SelectedNode.ImageKey = "Server" And tvwBaseline.SelectedNode.LastNode.Text = "Loading" Then

                Dim strFlag As String
                System.Windows.Forms.Application.DoEvents()

                mVariables.LockWindowUpdate(CLng(tvwBaseline.Handle))
                ' If Web sitePage is Loaded first this code will enumerate
                ' the sites present in that particular component.
                _ServerName = RootNode.Text
                ' Both option states call EnumWebSite, only with a different flag: "Uncheck" when
                ' the virtual directory option is off, "WebSite" when it is on.
                If rdoVirtualDirectory.Checked = False Then
                    strFlag = "Uncheck"
                    EnumWebSite(tvwBaseline, strFlag)
                ElseIf rdoVirtualDirectory.Checked = True Then
                    strFlag = "WebSite"
                    EnumWebSite(tvwBaseline, strFlag)
                End If
                mVariables.LockWindowUpdate(CLng(System.IntPtr.Zero))
            End If

            ' Same placeholder test and row-to-node mapping as the compare tree: parts from index
            ' 4 on when the virtual path starts with a backslash, otherwise from index 2 on, then
            ' the physical path.
            If tvwBaseline.SelectedNode.NextVisibleNode.Text = "Loading" Then

                If tvwBaseline.SelectedNode.ImageKey = "Server" Then

                Else
                    fullPath = e.Node.FullPath

                    _ServerName = e.Node.Parent.Text

                    strSQL = "select * from tblVirDirInfo where [Server name] = " & objDatabase.Quotes(_ServerName) & " AND [Site Index]= " & objDatabase.Quotes(sSiteID)

                    If objDatabase.OpenConnection(objConnection, strDBPath) Then
                        objcommand = New OleDbCommand(strSQL, objConnection)
                        objAdapater = New OleDbDataAdapter(objcommand)
                        objAdapater.Fill(objDataSet)
                        Dim dtVirDir As DataTable = objDataSet.Tables(0)
                        For Each objrow As DataRow In dtVirDir.Rows
                            ' If converting to Node then u need to put the full Path list the youcan change and give.
                            strVirDir = objrow(1)
                            strPhysicalPath = objrow(2)
                            strWebSiteName = ""


                            Dim stringarray() As String
                            stringarray = Split(strVirDir, "\", , CompareMethod.Binary)


                            If Trim(strVirDir.StartsWith("\")) Then

                                If IsArray(stringarray) Then

                                    intCount = stringarray.Length()

                                    If (intCount > 1) Then

                                        For i = 4 To intCount - 1

                                            strWebSiteName = strWebSiteName & "\" & stringarray(i)

                                        Next

                                    End If
                                    strWebSiteName = strWebSiteName & "\" & strPhysicalPath
                                    strWebSiteName = StripStartTags(strWebSiteName)
                                    objNode = curNode.Nodes.Add(strWebSiteName, strWebSiteName, "Uncheck", "Uncheck")
                                    objNode.Tag = sSiteID

                                End If
                            Else
                                If IsArray(stringarray) Then

                                    intCount = stringarray.Length()

                                    If (intCount > 1) Then

                                        For i = 2 To intCount - 1

                                            strWebSiteName = strWebSiteName & "\" & stringarray(i)

                                        Next

                                    End If
                                    strWebSiteName = strWebSiteName & "\" & strPhysicalPath
                                    strWebSiteName = StripStartTags(strWebSiteName)
                                    objNode = curNode.Nodes.Add(strWebSiteName, strWebSiteName, "Uncheck", "Uncheck")
                                    objNode.Tag = sSiteID

                                End If
                            End If


                        Next


                    End If
                End If
                ' Removing the placeholder stops later expansions of this node from loading it
                ' again, even when no rows were found.
                tvwBaseline.SelectedNode.NextVisibleNode.Remove()
            End If

        Catch ex As Exception
            ' Failures are logged and swallowed, and the cursor returns to default.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            System.Windows.Forms.Cursor.Current = Cursors.Default
        Finally
            If Not objConnection Is Nothing Then
                objDatabase.CloseConnection(objConnection)
            End If
            Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
            ' used for change cursor to hand can use anytime changes for every connection

            objAdapater = Nothing
            objcommand = Nothing
            objDataSet = Nothing
            RootNode = Nothing
            curNode = Nothing
            objNode = Nothing
        End Try
    End Sub

#End Region

#Region "Custom Methods/Functions"


    ''' <summary>
    ''' Toggles a clicked baseline node between "Check" and "Uncheck". The key is read before every
    ''' root of tvwBaseline goes through ChangeTreeviewImageKeyUncheck, so the node's earlier state
    ''' survives that pass. A node whose key is neither value, such as "Server" or "WebSite", is not
    ''' toggled.
    ''' </summary>
    Private Sub tvwReference_NodeMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvwBaseline.NodeMouseClick
        Dim CheckorUncheck As String = String.Empty
        Try
            ' Captured first because the loop below may rewrite the clicked node's image key.
            CheckorUncheck = e.Node.ImageKey
            Dim objTreeNode As TreeNode
            For Each objTreeNode In tvwBaseline.Nodes
                ChangeTreeviewImageKeyUncheck(objTreeNode)
            Next
            ' Restores the captured key; the following block then flips it, so "Check" ends as
            ' "Uncheck" and the reverse.
            If CheckorUncheck = "Check" Then
                e.Node.ImageKey = "Check"
                e.Node.SelectedImageKey = "Check"
            ElseIf CheckorUncheck = "Uncheck" Then
                e.Node.ImageKey = "Uncheck"
                e.Node.SelectedImageKey = "Uncheck"
            End If

            If CheckorUncheck = "Check" Then
                e.Node.ImageKey = "Uncheck"
                e.Node.SelectedImageKey = "Uncheck"
            ElseIf CheckorUncheck = "Uncheck" Then
                e.Node.ImageKey = "Check"
                e.Node.SelectedImageKey = "Check"
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Checks the selections for the chosen comparison option. It shows a message and returns False
    ''' at the first problem. Web sites and virtual directories need a checked node in both trees;
    ''' whole server needs both server text boxes filled and a checked node in
    ''' tvwBaselineAndCompare. With no option selected it returns True.
    ''' </summary>
    Private Function CheckValidforSecondStep() As Boolean
        Try
            ' The result starts True; each failing test sets False and exits at once.
            CheckValidforSecondStep = True
            If rdoWebSites.Checked Then


                Dim tvw As TreeView
                Dim tvwcount As Integer
                tvw = tvwBaseline
                tvwcount = tvw.Nodes.Count()
                If tvwcount = 0 Then
                    MessageBox.Show("Select a baseline server.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    CheckValidforSecondStep = False
                    Exit Function
                End If
                ' CheckVirtualDirectories walks each root node. Afterwards the shared
                ' CheckorNotCheck field must equal "Check" for the tree to count as having a
                ' selection.
                For i As Integer = 0 To tvwcount - 1
                    CheckVirtualDirectories(tvw.Nodes(i))
                Next
                If CheckorNotCheck <> "Check" Then
                    MsgBox("Select a baseline web site.", MsgBoxStyle.Information, "ARKIIS")
                    CheckValidforSecondStep = False
                    Exit Function
                End If
                ' To Handle the CheckorNotCheck variable for the next node and consider the same variable for check validate condition.
                CheckorNotCheck = ""
                tvw = tvwCompare
                tvwcount = tvw.Nodes.Count()
                If tvwcount = 0 Then
                    MessageBox.Show("Select a server to be compared.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    CheckValidforSecondStep = False
                    Exit Function
                End If
                For i As Integer = 0 To tvwcount - 1
                    CheckVirtualDirectories(tvw.Nodes(i))
                Next
                If CheckorNotCheck <> "Check" Then
                    MsgBox("Select a web site to be compared.", MsgBoxStyle.Information, "ARKIIS")
                    CheckValidforSecondStep = False
                    Exit Function
                End If
                ' Cleared after success so the next check, or a later call, starts from an empty
                ' value.
                CheckorNotCheck = ""
            ElseIf rdoVirtualDirectory.Checked Then
                ' Same two-tree check as the web site option, differing only in the messages
                ' shown.
                Dim tvw As TreeView
                Dim tvwcount As Integer
                tvw = tvwBaseline
                tvwcount = tvw.Nodes.Count()
                If tvwcount = 0 Then
                    MessageBox.Show("Select a baseline server.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    CheckValidforSecondStep = False
                    Exit Function
                End If
                For i As Integer = 0 To tvwcount - 1
                    CheckVirtualDirectories(tvw.Nodes(i))
                Next
                If CheckorNotCheck <> "Check" Then
                    MsgBox("Select a baseline virtual directory.", MsgBoxStyle.Information, "ARKIIS")
                    CheckValidforSecondStep = False
                    Exit Function
                End If
                ' To Handle the CheckorNotCheck variable for the next node and consider the same variable for check validate condition.
                CheckorNotCheck = ""
                tvw = tvwCompare
                tvwcount = tvw.Nodes.Count()
                If tvwcount = 0 Then
                    MessageBox.Show("Select a server to be compared.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    CheckValidforSecondStep = False
                    Exit Function
                End If
                For i As Integer = 0 To tvwcount - 1
                    CheckVirtualDirectories(tvw.Nodes(i))
                Next
                If CheckorNotCheck <> "Check" Then
                    MsgBox("Select a virtual directory to be compared.", MsgBoxStyle.Information, "ARKIIS")
                    CheckValidforSecondStep = False
                    Exit Function
                End If
                CheckorNotCheck = ""
            ElseIf rdoWholeServer.Checked Then
                ' Whole server mode checks the two server text boxes first and moves focus to
                ' whichever is empty.
                If txtBaseline.Text = String.Empty Then

                    MessageBox.Show("Select a baseline server.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    CheckValidforSecondStep = False
                    txtBaseline.Focus()
                    Exit Function
                End If
                If txtCompare.Text = String.Empty Then

                    MessageBox.Show("Select a server to be compared.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    CheckValidforSecondStep = False
                    txtCompare.Focus()
                    Exit Function
                End If
                ' An empty common tree is reported according to which of chkWebSites and
                ' chkVitualDirectories are ticked; with neither ticked, no message shows and the
                ' function returns True.
                If tvwBaselineAndCompare.Nodes.Count = 0 Then
                    If chkWebSites.Checked And chkVitualDirectories.Checked Then
                        MessageBox.Show("No common web site/virtual directory found. Select a different server to compare.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        CheckValidforSecondStep = False
                        Exit Function
                    ElseIf chkWebSites.Checked Then
                        MessageBox.Show("No common web site found. Select a different server to compare.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        CheckValidforSecondStep = False
                        Exit Function
                    ElseIf chkVitualDirectories.Checked Then
                        MessageBox.Show("No common virtual directory found. Select a different server to compare.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        CheckValidforSecondStep = False
                        Exit Function

                    End If

                Else

                    Dim tvwcount As Integer
                    tvwcount = tvwBaselineAndCompare.Nodes.Count()
                    If tvwcount = 0 Then
                        CheckValidforSecondStep = False
                        Exit Function
                    End If
                    ' A checked node anywhere under the common tree's roots passes. Without one,
                    ' the message again depends on the two check boxes, and with neither ticked
                    ' the result stays True.
                    For i As Integer = 0 To tvwcount - 1
                        CheckVirtualDirectories(tvwBaselineAndCompare.Nodes(i))
                    Next
                    If CheckorNotCheck <> "Check" Then
                        If chkWebSites.Checked And chkVitualDirectories.Checked Then
                            MessageBox.Show("Select atleast one web site or virtual directory to compare.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)

                            CheckValidforSecondStep = False
                            Exit Function
                        ElseIf chkWebSites.Checked Then
                            MessageBox.Show("Select atleast one web site to compare.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)

                            CheckValidforSecondStep = False
                            Exit Function
                        ElseIf chkVitualDirectories.Checked Then
                            MessageBox.Show("Select atleast one virtual directory to compare.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)

                            CheckValidforSecondStep = False
                            Exit Function
                        End If


                    Else
                        ' The shared field is cleared here only when a checked node was found.
                        CheckorNotCheck = ""
                    End If
                End If
            End If
        Catch ex As Exception
            ' Logging and then returning False means an unexpected error blocks the second step
            ' rather than letting it proceed.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            Return False
        End Try
    End Function

#End Region



End Class

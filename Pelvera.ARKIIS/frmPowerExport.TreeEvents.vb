' Handles the tree views and the Back button of the power export wizard. Checking a node in the
' reports tree cascades the check to its child nodes. In built-in mode, it also keeps only one
' report category checked, records that category in the IsBuiltinWebSite,
' IsBuiltinVirtualDirectory and IsBuiltinApplicationPool flags, and calls
' ChangeTableNamebyEditTaskManager to map the active flag to a table and its column names.
' GetDescriptionforStep2 and ChangeFilterDatagridHeader read the same flags later in the wizard.
' Selecting a report opens the Access database next to the executable and fills the field list and
' description panel. cmdBack_Click uses lblCount's text as the current step, and
' AddWebSiteorDirectory fills the server tree that its own AfterCheck handler cascades.
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKIIS.Common

Partial Public Class frmPowerExport
    Inherits System.Windows.Forms.Form

#Region "Declarations"

#End Region

#Region "Form Events"

    ''' <summary>
    ''' Runs for every check change, including those this form makes in code. WinForms reports those
    ''' with TreeViewAction.Unknown, so the e.Action tests keep programmatic unchecks from cascading
    ''' again or switching the category.
    ''' </summary>
    Private Sub tvwReports_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwReports.AfterCheck
        Dim Path As String
        Dim objSplit() As String
        Dim objProcess As New Process

        Try
            Cursor.Current = Cursors.WaitCursor
            System.Threading.Thread.Sleep(9)
            ' FullPath joins node texts with the tree's path separator, so objSplit(0) is the root
            ' category. For example, checking "Web Sites Reports\Web Site Settings\X" gives "Web
            ' Sites Reports".
            Path = e.Node.FullPath
            Dim node As TreeNode
            objSplit = Split(Path, "\")
            ' Set from the first check event seen, even a programmatic one, so the header is never
            ' left empty once any node has changed.
            If BuiltinReportsHeader = String.Empty Then
                BuiltinReportsHeader = objSplit(0)
            End If
            ' In built-in mode the three categories exclude each other: a user check under one
            ' root clears the other two roots and all their descendants.
            If MainForm.IsBuiltinPowerExport Then
                If e.Action <> TreeViewAction.Unknown Then
                    If IsArray(objSplit) Then
                        BuiltinReportsHeader = objSplit(0)
                    End If

                    ' The roots are used by position: Nodes(0) is web sites, Nodes(1) is virtual
                    ' directories and Nodes(2) is application pools. Any root text other than the
                    ' first two falls to the Else branch and is treated as application pools.
                    If objSplit(0) = "Web Sites Reports" Then
                        ' Setting Checked here raises AfterCheck again with an Unknown action, so
                        ' that nested call skips this category block and the cascade.
                        tvwReports.Nodes(2).Checked = False
                        tvwReports.Nodes(1).Checked = False
                        node = tvwReports.Nodes(2)
                        CheckAllChildNodes(node, False)
                        node = tvwReports.Nodes(1)
                        CheckAllChildNodes(node, False)
                        IsBuiltinApplicationPool = False
                        IsBuiltinWebSite = True
                        IsBuiltinVirtualDirectory = False
                    ElseIf objSplit(0) = "Virtual Directories Reports" Then
                        tvwReports.Nodes(2).Checked = False
                        tvwReports.Nodes(0).Checked = False
                        node = tvwReports.Nodes(2)
                        CheckAllChildNodes(node, False)
                        node = tvwReports.Nodes(0)
                        CheckAllChildNodes(node, False)
                        IsBuiltinApplicationPool = False
                        IsBuiltinWebSite = False
                        IsBuiltinVirtualDirectory = True
                    Else
                        tvwReports.Nodes(1).Checked = False
                        tvwReports.Nodes(0).Checked = False
                        node = tvwReports.Nodes(1)
                        CheckAllChildNodes(node, False)
                        node = tvwReports.Nodes(0)
                        CheckAllChildNodes(node, False)
                        IsBuiltinApplicationPool = True
                        IsBuiltinWebSite = False
                        IsBuiltinVirtualDirectory = False
                    End If
                    ' Pushes the user's new state down the clicked node's subtree. This runs after
                    ' the other roots are cleared, so the new selection is not undone.
                    If e.Node.Nodes.Count > 0 Then
                        CheckAllChildNodes(e.Node, e.Node.Checked)
                    End If
                End If
                ' Called even for programmatic events, so the table name and EditNode always
                ' follow the flags just set.
                ChangeTableNamebyEditTaskManager()
            Else
                If e.Action <> TreeViewAction.Unknown Then
                    If e.Node.Nodes.Count > 0 Then
                        CheckAllChildNodes(e.Node, e.Node.Checked)
                    End If
                End If
            End If

            ' Root nodes are skipped because their Parent is Nothing. Leaf and branch nodes alike
            ' pass their parent to GetAllChildNodesselected.
            If e.Action <> TreeViewAction.Unknown Then
                If e.Node.Level <> 0 Then
                    If e.Node.GetNodeCount(True) = 0 Then
                        GetAllChildNodesselected(e.Node.Parent)
                    Else
                        GetAllChildNodesselected(e.Node.Parent)
                    End If
                End If
            End If

            ' Set after every check event, including programmatic ones. cmdBack_Click clears it
            ' when the wizard returns to step 2.
            IsEditReports = True
        Catch ex As Exception
            ' Errors are logged and swallowed so one bad node does not close the form. Finally
            ' restores the cursor on both paths.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            Cursor.Current = Cursors.Default
        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Maps the active built-in category to EditNode (0, 1, 2, the same order as the report tree
    ''' roots), the table TableNamebyEditTaskManager names, and bracketed column names for later
    ''' queries. The virtual directory case sets VirDirCommon and VirSiteIndexCommon but leaves
    ''' WebSiteorAppPoolCommon at its previous value. If no flag is set, nothing changes.
    ''' </summary>
    Private Sub ChangeTableNamebyEditTaskManager()
        Try
            If MainForm.IsBuiltinPowerExport Then
                If IsBuiltinWebSite = True Then
                    EditNode = 0
                    TableNamebyEditTaskManager = "tblWebsitesBuiltinPowerReports"
                    WebSiteorAppPoolCommon = "[Web Site Name]"
                ElseIf IsBuiltinVirtualDirectory = True Then
                    EditNode = 1
                    TableNamebyEditTaskManager = "tblVirDirBuiltinPowerReports"
                    VirDirCommon = "[Virtual Directory Name]"
                    VirSiteIndexCommon = "[Site Index]"
                ElseIf IsBuiltinApplicationPool = True Then
                    EditNode = 2
                    TableNamebyEditTaskManager = "tblAppPoolBuiltinPowerReports"
                    WebSiteorAppPoolCommon = "[Application Pool Name]"
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Chooses the step-2 instruction from the report mode flags on MainForm, tested in order so
    ''' the first true flag wins. Built-in mode then narrows the text by the active category. If no
    ''' category flag is set, the label keeps its previous text.
    ''' </summary>
    Private Sub GetDescriptionforStep2()
        Try
            If MainForm.IsWebSiteReports Then
                lblStepDescription.Text = "Select the desired web sites or the server(s) to generate reports."
            ElseIf MainForm.IsVirtualDirectoryReports Then
                lblStepDescription.Text = "Select the desired virtual directories or the server(s) to generate reports."
            ElseIf MainForm.IsApplicationsReports Then
                lblStepDescription.Text = "Select the desired applications or the server(s) to generate reports."
            ElseIf MainForm.IsApplicationPoolReports Then
                lblStepDescription.Text = "Select the desired application pools or the server(s) to generate reports."
            ElseIf MainForm.IsCustomReports Then
                lblStepDescription.Text = "Select the desired server(s) to generate reports. Click + Servers... button to add a server to the list."
            ElseIf MainForm.IsBuiltinPowerExport Then
                If IsBuiltinWebSite = True Then
                    lblStepDescription.Text = "Select the desired web sites or the server(s) to generate reports."
                ElseIf IsBuiltinVirtualDirectory = True Then
                    lblStepDescription.Text = "Select the desired virtual directories or the server(s) to generate reports."
                ElseIf IsBuiltinApplicationPool = True Then
                    lblStepDescription.Text = "Select the desired application pools or the server(s) to generate reports."
                End If
            Else
                lblStepDescription.Text = "Select the desired web sites or the server(s) to generate reports."
            End If
            ' The custom reports text already includes the "+ Servers..." hint, so only the other
            ' modes get it appended. For web site mode this gives "...to generate reports. Click +
            ' Servers... button to add a", a line break, then "server to the list."
            If MainForm.IsCustomReports = False Then
                lblStepDescription.Text = lblStepDescription.Text + " Click + Servers... button to add a " + vbNewLine + "server to the list."
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the description label and the field list for the selected report node. Selections made
    ''' in code (Unknown action) return before any database work, so no connection is opened on that
    ''' path.
    ''' </summary>
    Private Sub tvwReports_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwReports.AfterSelect

        Dim reportFields As String
        Dim selectedReportID As String
        Dim strSQL As String
        Dim Field() As String
        Dim Item As Integer
        Dim DataSetReports As New DataSet
        Dim rowItem As Object
        Dim a As Object
        Dim DataAdapterReports As OleDb.OleDbDataAdapter
        Dim cmdCommand As OleDb.OleDbCommand
        Dim objDB As New DataBase

        Dim objOleDBConnection As OleDb.OleDbConnection = Nothing

        Dim strDatabaseName As String
        Dim strDatabasePath As String

        Try
            If e.Action = TreeViewAction.Unknown Then
                Exit Sub
            End If
            Cursor.Current = Cursors.WaitCursor

            strDatabaseName = "IISGlobalDatabase.mdb"
            ' The trailing backslash is trimmed first so exactly one separator comes before the
            ' database file name, whether or not the startup path ends in one.
            strDatabasePath = Product.GetApplicationStartupPath.TrimEnd("\"c) & "\" & strDatabaseName

            objDB.OpenConnection(objOleDBConnection, strDatabasePath)

            Dim strReportType As String
            ' Chooses the [Report Type] value that filters both queries below, so a report ID is
            ' matched only within the current mode.
            If MainForm.IsBuiltinPowerExport Then
                strReportType = "5"
            ElseIf MainForm.IsCustomReports Then
                strReportType = "3"
            Else
                strReportType = "0"
            End If

            ' Category headers have no fields. The field list and its title are hidden, and the
            ' description label grows to 246 to fill the freed space.
            If tvwReports.SelectedNode.Text = "Web Sites Reports" Or tvwReports.SelectedNode.Text = "Virtual Directories Reports" Or tvwReports.SelectedNode.Text = "Applications Reports" Then
                lstFields.Visible = False
                lblFieldTitle.Visible = False
                lblDescription.Height = 246
                lstFields.Visible = False
                lblDescription.Text = tvwReports.SelectedNode.Text & " contains the list of reports under web site settings and ASP.NET settings."
                lstFields.Items.Clear()
                lstFields.Items.Add("No Fields", 0)
                If tvwReports.SelectedNode.Text = "Application Pools Reports" Then
                    lblDescription.Text = tvwReports.SelectedNode.Text & " contains the list of reports"
                End If
            ElseIf tvwReports.SelectedNode.Text = "Application Pools Reports" Then
                lstFields.Visible = False
                lblFieldTitle.Visible = False
                lblDescription.Height = 246
                lstFields.Visible = False
                lblDescription.Text = tvwReports.SelectedNode.Text & " contains the application pool information"
            ElseIf tvwReports.SelectedNode.Text = "Custom Reports" And tvwReports.SelectedNode.ImageKey = "custom" Then
                lstFields.Visible = False
                lblFieldTitle.Visible = False
                lblDescription.Height = 246
                lstFields.Visible = False
                lblDescription.Text = "List of available custom reports created with default and custom fields."
            Else

                ' The two section header nodes fall through with no changes, so the panel keeps
                ' whatever the last selection showed.
                If Not (tvwReports.SelectedNode.Text = "Web Site Settings" Or tvwReports.SelectedNode.Text = "ASP.NET Settings") Then

                    Panel1.Visible = True
                    lstFields.Visible = True
                    lblFieldTitle.Visible = True
                    lblDescription.Height = 62

                    'To get selected report name
                    If _isCustomReports = False Then
                        ' The report ID is stored in the node's Tag. A Tag of Nothing is sent as
                        ' an empty string rather than a null parameter.
                        selectedReportID = CStr(tvwReports.SelectedNode.Tag)
                        DataSetReports.Reset()
                        'Get the column names
                        strSQL = "Select [Report Fields] from tblPowerReportSettings where [Report ID]= ? AND [Report Type] = ?"

                        cmdCommand = New OleDb.OleDbCommand(strSQL, objOleDBConnection)
                        cmdCommand.Parameters.AddWithValue("@ReportID", If(selectedReportID, String.Empty))
                        cmdCommand.Parameters.AddWithValue("@ReportType", strReportType)

                        DataAdapterReports = New OleDb.OleDbDataAdapter(cmdCommand)

                        DataAdapterReports.Fill(DataSetReports)
                        lstFields.Items.Clear()
                        ' Only column 0 of each row is read, and the inner loop exits after one
                        ' pass. [Report Fields] is comma-separated, so "Name,State,Port" adds
                        ' three items. Parts are not trimmed, so "Name, State" adds " State".
                        For Each rowItem In DataSetReports.Tables(0).Rows
                            For Each a In DataSetReports.Tables(0).Columns
                                reportFields = rowItem(0).ToString
                                Field = Split(reportFields, ",")
                                For Item = 0 To UBound(Field)
                                    lstFields.Items.Add(Field(Item))
                                Next
                                Exit For
                            Next
                        Next
                        ' Reset drops the table from the first query so the next Fill builds a
                        ' fresh Tables(0) with only the description column.
                        DataSetReports.Reset()

                        cmdCommand.Dispose()
                        DataAdapterReports.Dispose()

                        'Get the column names
                        strSQL = "select [Report Description] from tblPowerReports where [Report ID]= ? AND [Report Type] = ?"

                        cmdCommand = New OleDb.OleDbCommand(strSQL, objOleDBConnection)
                        cmdCommand.Parameters.AddWithValue("@ReportID", If(selectedReportID, String.Empty))
                        cmdCommand.Parameters.AddWithValue("@ReportType", strReportType)

                        DataAdapterReports = New OleDb.OleDbDataAdapter(cmdCommand)

                        DataAdapterReports.Fill(DataSetReports)
                        ' Each row overwrites the label, so if several rows match, the last
                        ' description is the one shown.
                        For Each rowItem In DataSetReports.Tables(0).Rows
                            For Each a In DataSetReports.Tables(0).Columns
                                lblDescription.Text = CStr(rowItem(0))
                                Exit For
                            Next
                        Next

                    Else  'For custom reports, the report type, fields, and description will be loaded from tblCustomReports table.

                        ' Custom reports are looked up by the trimmed node text, quoted through
                        ' objDB.Quotes. This loads from tblCustomReports through _globalDatabase
                        ' instead of the connection opened above, and it fills both lstFields and
                        ' lblDescription.
                        objDB.LoadFieldstoListBox("Select [Default Fields], [Custom Fields], [Custom Report Description] from tblCustomReports " + "where [Custom Report Name] = " + objDB.Quotes(e.Node.Text.Trim) + " AND [Custom Fields] order by [Sno]", _globalDatabase, lstFields, True, True, lblDescription, True, False, Nothing)

                    End If
                End If
            End If

            ' Closed here on success and in the Catch block on failure. Finally only drops the
            ' references and restores the cursor.
            objDB.CloseConnection(objOleDBConnection)

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmPowerReports", Reflection.MethodBase.GetCurrentMethod.Name & "-tvwBuiltinReports_AfterSelect", ex.Message)
            Cursor.Current = Cursors.Default
            objDB.CloseConnection(objOleDBConnection)
        Finally
            DataSetReports = Nothing
            objDB = Nothing
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Moves the wizard back one step based on the exact text of lblCount. "Step 1" has no branch,
    ''' so Back does nothing there.
    ''' </summary>
    Private Sub cmdBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBack.Click
        Try
            ' IsSpaceClick absorbs exactly one click: it is cleared and the click is ignored.
            If IsSpaceClick Then
                IsSpaceClick = False
                Exit Sub
            Else
                Cursor.Current = Cursors.WaitCursor
                If lblCount.Text = "Step 6" Then
                    lblCount.Text = "Step 5"
                    lblSteps.Text = "Step 5 of 6 : Specify Schedule setting"
                    lblStepDescription.Text = "Specify task details such as Task Name, Run As and task schedule settings for the selected reports."
                    pnlSelectServer.Visible = True
                    pnlFilter.Visible = True
                    pnlExport.Visible = True
                    pnlTask1.Visible = True
                    pnlSummary.Visible = False
                    pnlSelectServer.Visible = False
                    cmdBack.Enabled = True
                    cmdNext.Text = "&Next >"
                    ' Step 5 holds the task settings, so focus goes to the task name field.
                    txtTaskName.Focus()
                ElseIf lblCount.Text = "Step 2" Then
                    lblCount.Text = "Step 1"
                    lblSteps.Text = "Step 1 of 6 : Select Reports"
                    lblStepDescription.Text = "Select the desired report(s) available under different report categories."
                    pnlSelectServer.Visible = False
                    pnlFilter.Visible = False
                    pnlExport.Visible = False
                    pnlTask1.Visible = False
                    pnlSummary.Visible = False
                    cmdBack.Enabled = False
                    ' Returning to step 1 disables Back and sets IsSelectbackforWebSite for code
                    ' that runs later in the wizard.
                    IsSelectbackforWebSite = True
                ElseIf lblCount.Text = "Step 3" Then
                    lblCount.Text = "Step 2"
                    lblSteps.Text = "Step 2 of 6 : Select Server"
                    ' The step-2 text depends on the report mode and category, so it is rebuilt
                    ' rather than set to a fixed string.
                    GetDescriptionforStep2()
                    pnlSelectServer.Visible = True
                    pnlFilter.Visible = False
                    pnlExport.Visible = False
                    pnlTask1.Visible = False
                    pnlSummary.Visible = False
                    cmdBack.Enabled = True
                    cmdNext.Text = "&Next >"
                    ' Clearing IsEditReports here pairs with the report tree's AfterCheck, which
                    ' sets it again once the user changes a report.
                    IsEditReports = False
                ElseIf lblCount.Text = "Step 4" Then
                    lblCount.Text = "Step 3"
                    lblSteps.Text = "Step 3 of 6 : Specify report criteria"
                    lblStepDescription.Text = "Specify the filter settings for each report listed below by clicking None or Edit under Filter column. You can " + vbNewLine + "create or select the desired advanced filter that is already saved."
                    pnlSelectServer.Visible = True
                    pnlFilter.Visible = True
                    pnlExport.Visible = False
                    pnlTask1.Visible = False
                    pnlSummary.Visible = False
                    cmdBack.Enabled = True
                    cmdNext.Text = "&Next >"
                    ' Going back to step 3 sets EditExport, and going back to step 4 sets EditTask
                    ' below, so later steps can tell they are being revisited.
                    EditExport = True
                ElseIf lblCount.Text = "Step 5" Then
                    lblCount.Text = "Step 4"
                    lblSteps.Text = "Step 4 of 6: Specify Delivery Option"
                    lblStepDescription.Text = "Specify export format, export location and printer settings. These settings will be applied to all of the " + vbNewLine + "selected report(s). By default, all reports will be exported to a task name sub-folder of the form which will be " + vbNewLine + "created in the specified export path or printed to the selected printer."
                    pnlSelectServer.Visible = True
                    pnlFilter.Visible = True
                    pnlExport.Visible = True
                    pnlTask1.Visible = False
                    pnlSummary.Visible = False
                    pnlSelectServer.Visible = False
                    cmdBack.Enabled = True
                    cmdNext.Text = "&Next >"
                    EditTask = True
                End If
                Cursor.Current = Cursors.Default
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Fills the server tree only when it is empty, so repeated calls do not add duplicate servers.
    ''' LoadServers returns a comma-separated list that is split into one node per server.
    ''' </summary>
    Private Sub AddWebSiteorDirectory()
        Dim key As TreeNode
        Dim objDB As New DataBase
        Dim serverlist As String
        serverlist = String.Empty
        Dim servers As String()
        servers = Nothing
        key = Nothing

        Try
            Cursor.Current = Cursors.WaitCursor

            If tvwWebSiteCollection.Nodes.Count = 0 Then
                serverlist = objDB.LoadServers(False, "")
                servers = Split(serverlist, ",")
                ' An all-blank list shows a single red message node with no images. Its red
                ' ForeColor is the marker the custom branch tests before reusing Nodes(0).
                If serverlist.Trim <> String.Empty Then
                    tvwWebSiteCollection.ImageList = imgWebSiteReports
                    tvwWebSiteCollection.ShowRootLines = True
                    tvwWebSiteCollection.HideSelection = False
                    If _isCustomReports = False Then
                        ' Outside custom mode, each server becomes a root keyed by its name, with
                        ' its text in upper case. A "Loading" placeholder child makes the expand
                        ' glyph appear before any sites are loaded.
                        tvwWebSiteCollection.CheckBoxes = False
                        For Each server As String In servers
                            tvwWebSiteCollection.Nodes.Add(server, UCase(server), "Server", "Server")
                            tvwWebSiteCollection.Nodes.Item(server).Nodes.Add("Loading", "Loading", "WebSite", "WebSite")
                        Next
                    Else   'For custom reports
                        ' In custom mode, servers become checkable children of one "Server(s)"
                        ' root, which is then expanded so every server shows at once.
                        tvwWebSiteCollection.CheckBoxes = True   'To enable the checkbox.
                        If tvwWebSiteCollection.Nodes.Count <> 0 Then
                            If tvwWebSiteCollection.Nodes(0).ForeColor <> Color.Red Then
                                key = tvwWebSiteCollection.Nodes(0)
                            End If
                        Else
                            key = tvwWebSiteCollection.Nodes.Add("Server(s)", "Server(s)", "custom", "custom")
                        End If

                        For Each server As String In servers
                            key.Nodes.Add(server, UCase(server), "Server", "Server")
                        Next
                        key.ExpandAll()
                    End If
                Else
                    tvwWebSiteCollection.ImageList = Nothing

                    key = tvwWebSiteCollection.Nodes.Add("No server(s) added to the list", "No server(s) added to the list")
                    tvwWebSiteCollection.ShowRootLines = False
                    tvwWebSiteCollection.HideSelection = True
                    key.ForeColor = Color.Red
                    key = Nothing
                End If
            End If

            Cursor.Current = Cursors.Default

        Catch ex As Exception
            Cursor.Current = Cursors.Default
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            objDB = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' In built-in mode the grid keeps one "Web Site Name" column whose header is relabelled for
    ''' the active category. The other modes each relabel the column named for their own category.
    ''' Both lookups are by column name, so the named column must exist in the grid.
    ''' </summary>
    Private Sub ChangeFilterDatagridHeader()
        Try
            If MainForm.IsBuiltinPowerExport Then
                If IsBuiltinWebSite Then
                    Filterdatagrid.Columns.Item("Web Site Name").HeaderText = mVariables.WEBSITES
                ElseIf IsBuiltinVirtualDirectory Then
                    Filterdatagrid.Columns.Item("Web Site Name").HeaderText = VIRDIR
                ElseIf IsBuiltinApplicationPool Then
                    Filterdatagrid.Columns.Item("Web Site Name").HeaderText = APPPOOL

                End If
            Else
                If MainForm.IsWebSiteReports Then
                    Filterdatagrid.Columns.Item("Web Site Name").HeaderText = mVariables.WEBSITES

                ElseIf MainForm.IsVirtualDirectoryReports Then
                    Filterdatagrid.Columns.Item("Virtual Directory Name").HeaderText = VIRDIR

                ElseIf MainForm.IsApplicationPoolReports Then
                    Filterdatagrid.Columns.Item("Application Pool Name").HeaderText = APPPOOL
                ElseIf MainForm.IsApplicationsReports Then
                    Filterdatagrid.Columns.Item("Application Name").HeaderText = APP
                End If
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A user check on a server whose image key is "No server" shows an error and unchecks the
    ''' node. That uncheck raises an Unknown-action event, which the guards below ignore.
    ''' </summary>
    Private Sub tvwWebSiteCollection_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwWebSiteCollection.AfterCheck
        Try
            Cursor.Current = Cursors.WaitCursor
            If e.Action <> TreeViewAction.Unknown Then
                If e.Node.Level = 0 Then
                    If e.Node.ImageKey = "No server" Then
                        MsgBox("Unable to connect to the server", MsgBoxStyle.Critical, "ARKIIS")
                        e.Node.Checked = False
                        Exit Sub
                    Else
                        ' Runs the AfterExpand handler with this event's arguments and then
                        ' expands the node, before the check is cascaded to the node's children
                        ' below.
                        tvwWebSiteCollection_AfterExpand(tvwWebSiteCollection, e)
                        e.Node.Expand()
                    End If
                End If
            End If

            If e.Action <> TreeViewAction.Unknown Then
                If e.Node.Nodes.Count > 0 Then
                    CheckAllChildNodes(e.Node, e.Node.Checked)
                End If
            End If

            If e.Action <> TreeViewAction.Unknown Then
                If e.Node.Level <> 0 Then
                    ' Unlike the reports tree, only leaf nodes pass their parent to
                    ' GetAllChildNodesselected here.
                    If e.Node.GetNodeCount(True) = 0 Then
                        GetAllChildNodesselected(e.Node.Parent)
                    End If
                End If
            End If

            ' Any check change in the server tree also marks the selection as edited, the same
            ' flag the reports tree sets.
            IsEditReports = True
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Collapsing a node only sets blnActivated; the tree itself is left unchanged.
    ''' </summary>
    Private Sub tvwWebSiteCollection_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwWebSiteCollection.AfterCollapse
        Try
            blnActivated = True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

#End Region

End Class

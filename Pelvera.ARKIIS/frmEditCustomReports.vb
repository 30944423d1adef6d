' Runs a three-step wizard. The user picks a saved custom report, chooses IIS servers, and fills
' in per-site custom field values before the report is passed to a frmCustomReportsData window.
' The current step is held as a string in pnlDescription.Tag ("Step 1" to "Step 3"). cmdNext_Click
' and cmdBack_Click read and rewrite that tag to switch panels, labels and buttons, and the Finish
' state is recognised by the Next button's caption. A report name maps to its data table by
' replacing spaces with underscores and adding the prefix tblData_; LoadServers, DataCollection,
' the Finish step and cmdDelete_Click all build table names this way. DataCollection fills
' summaryGrid while the _isValueInsertedCase flag is raised, so loading does not trigger the
' copying done in summaryGrid_CellValueChanged.
Imports Pelvera.Office.Application.Logging
Imports Microsoft.Web.Administration
Imports System.Threading
Imports System.Data.OleDb


''' <summary>
''' Besides being the wizard form, the class implements three interfaces whose read-only properties
''' near the end return private fields. A form that opened this one, or a dialog opened from it, can
''' read the outcome through these properties.
''' </summary>
Public Class frmEditCustomReports
    Implements ARKIIS.Common.ICustomReportInfo, ARKIIS.Common.ICustomReports, ARKIIS.Common.IReportPaneInfo

    Private _iseditServer As Boolean = False
    ''' <summary>
    ''' Name of the report whose servers were last loaded into tvwServers, so Step 1 to Step 2
    ''' reloads the tree only when the selection changes.
    ''' </summary>
    Private _editCustomReportName As String = String.Empty
    Private _customCurrentQuery As String = String.Empty
    Private _customResultQuery As String = String.Empty
    ''' <summary>
    ''' Set only when Finish runs, and returned through SavedCustomReportName.
    ''' </summary>
    Private _savedCustomReportName As String = String.Empty
    Private _currentQuery As String
    ''' <summary>
    ''' Copied from the site-loading helper's ICustomReports flag on each server pass in
    ''' DataCollection, and put back to False before DataCollection exits on a cancel.
    ''' </summary>
    Private _isCancelSites As Boolean = False
    ''' <summary>
    ''' Form that opened this wizard; the Finish step casts it to frmCustomReportsData when editing
    ''' was started from outside the main form.
    ''' </summary>
    Private _activeForm As Object = Nothing
    ''' <summary>
    ''' Constructor flags: _isEditReports preselects _editCustomReportNamebydata on load, and
    ''' together with _isReportbyMainForm decides whether Finish reuses _activeForm.
    ''' </summary>
    Private _isEditReports As Boolean = False
    Private _editCustomReportNamebydata As String = String.Empty
    Private _isReportbyMainForm As Boolean = False
    ''' <summary>
    ''' Returned through isEditReportPane. It is copied from the New/Edit dialog's own flag, or set
    ''' to True after a delete, so a caller can tell that the report list may have changed.
    ''' </summary>
    Private _isSavedReportInfo As Boolean = False
    ''' <summary>
    ''' Names of reports the caller reports as in use; GetCurrentuse blocks deletion of any name
    ''' found here.
    ''' </summary>
    Private _reportCollection As List(Of String)


    ''' <summary>
    ''' Loads the form
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        Dim objCommon As New Common.DataBase()
        Try
            ' Start on Step 1: only the report list panel is shown, Refresh is hidden and Back is
            ' disabled because there is no earlier step.
            Me.pnlTaskDetails.Visible = True
            Me.pnlServerSelection.Visible = False
            Me.pnlColumnValueSelection.Visible = False
            Me.cmdRefresh.Visible = False
            Me.cmdBack.Enabled = False
            pnlDescription.Tag = "Step 1"
            Me.lblSteps.Text = "Step 1 of 3 : Custom Report selection"
            Me.lblStepDescription.Text = "This window shows the list of available custom reports. Click New to create a custom report. Select a custom report " & vbCrLf & " and click Edit / Delete / Next to edit / delete / generate the selected custom report."
            ' Fills the list with one row per distinct report name and description;
            ' SetDeleteCommand then enables buttons according to what was loaded.
            objCommon.LoadCustomReportsinListView("Select distinct [Custom Report Name], [Custom Report Description] from tblCustomReports", _globalDatabase, Me.lstReportDetails)
            SetDeleteCommand()
            ' In edit mode the report named by the caller is selected and focused, so Next can
            ' proceed with it directly.
            If _isEditReports Then
                SetSavedItemSelected(_editCustomReportNamebydata.Trim())
                Me.lstReportDetails.Focus()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmEditCustomReports", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            objCommon = Nothing
            ' Called in Finally so the base Load processing still runs when loading the list
            ' fails.
            MyBase.OnLoad(e)
        End Try
    End Sub

    Private Sub SetDeleteCommand()
        Try
            ' Edit, Delete and Next are disabled when the list is empty or its first item is drawn
            ' in red, so a red first row counts as having no selectable report.
            If Me.lstReportDetails.Items.Count = 0 OrElse Me.lstReportDetails.Items(0).ForeColor = Color.Red Then
                Me.cmdDelete.Enabled = False
                Me.cmdEdit.Enabled = False
                Me.cmdNext.Enabled = False
            Else
                Me.cmdDelete.Enabled = True
                Me.cmdEdit.Enabled = True
                Me.cmdNext.Enabled = True
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmEditCustomReports", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Performs the appropriate actions to view the next step and them following the fifth step will perform data insertion action
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdNext.Click
        Dim customReportName As String = String.Empty
        Dim customReportDescription As String
        Dim objCommon As Common.DataBase
        Dim tablename As String = String.Empty
        customReportDescription = String.Empty
        Try
            ' Moving from Step 1 needs a selected report; the server tree is rebuilt only for a
            ' different report than last time, so returning to Step 1 and forward again keeps the
            ' existing server checks.
            If pnlDescription.Tag = "Step 1" Then
                If Me.lstReportDetails.SelectedItems.Count <> 0 Then
                    customReportName = Me.lstReportDetails.SelectedItems(0).Text.Trim()
                    If _editCustomReportName.Trim <> customReportName.Trim Then
                        _editCustomReportName = customReportName
                        tablename = customReportName.Trim()
                        ' Example: report "Web Audit" becomes table tblData_Web_Audit, whose
                        ' distinct server names seed the tree.
                        tablename = tablename.Replace(" ", "_")
                        LoadServers("tblData_" & tablename.Trim())
                        ' LoadServers always leaves one root node. The root gets children only
                        ' when servers were found; in that case it is checked and expanded.
                        If tvwServers.Nodes(0).Nodes.Count <> 0 Then
                            tvwServers.Nodes(0).Expand()
                            tvwServers.Nodes(0).Checked = True
                            Dim mTVWarg As New TreeViewEventArgs(tvwServers.Nodes(0), TreeViewAction.Expand)
                            ' Setting Checked in code raises AfterCheck with Action Unknown, which
                            ' the handler ignores. Calling the handler directly with an Expand
                            ' action makes it cascade the check to every server under the root.
                            tvwServers_AfterCheck(sender, mTVWarg)
                            mTVWarg = Nothing
                        End If
                    End If
                Else
                    ' With nothing selected the wizard stays on Step 1.
                    MessageBox.Show("Select alteast one report to proceed.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                pnlDescription.Tag = "Step 2"
                pnlTaskDetails.Visible = True
                pnlServerSelection.Visible = True
                pnlColumnValueSelection.Visible = False
                cmdRefresh.Visible = False
                cmdNext.Text = "&Next >"
                cmdBack.Enabled = True
                txtServerName.Focus()
                Me.lblSteps.Text = "Step 2 of 3 : Select Server"
                Me.lblStepDescription.Text = "Select the desired server for which the selected custom report has to be generated. Enter a server name and click Add to " & vbCrLf & " add a server to the list."
            ElseIf pnlDescription.Tag = "Step 2" Then
                objCommon = New Common.DataBase()
                ' The move to Step 3 happens only when objCommon.CheckServerAvailable accepts the
                ' tree; otherwise the wizard stays on Step 2 with its panels unchanged.
                If objCommon.CheckServerAvailable(Me.tvwServers) Then
                    pnlDescription.Tag = "Step 3"
                    pnlTaskDetails.Visible = True
                    pnlServerSelection.Visible = True
                    pnlColumnValueSelection.Visible = True
                    cmdRefresh.Visible = True
                    cmdBack.Enabled = True
                    Me.lblSteps.Text = "Step 3 of 3 : Custom Values selection"
                    Me.lblStepDescription.Text = "This step shows the list of web sites saved in the selected custom report and the newly created web sites in the selected " & vbCrLf & "IIS servers, default and custom fields added in the selected custom report. Select the desired value from the available" & vbCrLf & "values under each custom field in the grid. Click Refresh to reload the web sites from IIS servers, custom field values, Back to " & vbCrLf & "change the server. Click Finish to generate the custom report with the selected values."
                    ' The report name is read again from the list selection. An empty result skips
                    ' the grid load, but the caption still becomes Finish.
                    customReportName = GetCustomReportName(customReportDescription)
                    If customReportName <> String.Empty Then
                        ' Suppresses CellValueChanged copying while DataCollection adds rows and
                        ' combo columns.
                        _isValueInsertedCase = True
                        DataCollection(customReportName)
                        _isValueInsertedCase = False
                    End If
                    cmdNext.Text = "&Finish"
                Else
                    Exit Sub
                End If
            ElseIf cmdNext.Text = "&Finish" Then
                Cursor.Current = Cursors.WaitCursor
                cmdNext.Enabled = False
                objCommon = New Common.DataBase
                customReportName = GetCustomReportName(customReportDescription)
                tablename = customReportName.Trim()
                tablename = tablename.Replace(" ", "_")
                ' The report table is emptied and then refilled from the grid, so after Finish it
                ' holds exactly the rows shown in summaryGrid.
                objCommon.DeleteRecord("Delete * from tblData_" & tablename.Trim(), _globalDatabase, "")
                objCommon.InsertValues(customReportName, Me.summaryGrid, False, "", "")
                _savedCustomReportName = customReportName
                Dim formCustomReports As frmCustomReportsData
                ' The report opens in the existing data form only when editing was started from
                ' outside the main form; in every other case a new data form is created.
                If _isEditReports Then
                    If Not _isReportbyMainForm Then
                        formCustomReports = DirectCast(_activeForm, frmCustomReportsData)
                    Else
                        formCustomReports = New frmCustomReportsData()
                    End If
                Else
                    formCustomReports = New frmCustomReportsData()
                End If
                formCustomReports.SetCustomReportInfo(customReportName.Trim(), customReportDescription.Trim(), _isEditReports, _isReportbyMainForm)
                ' The wizard is closed before the data form is parented to MainForm and shown.
                Me.Close()
                Threading.Thread.Sleep(100)
                formCustomReports.MdiParent = MainForm
                formCustomReports.Refresh()
                formCustomReports.Show()
                formCustomReports = Nothing
                cmdNext.Enabled = True
                Cursor.Current = Cursors.Default
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmEditCustomReports", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            objCommon = Nothing
            ' Reset here as well, so an exception during loading cannot leave grid edits
            ' permanently ignored.
            _isValueInsertedCase = False
        End Try
    End Sub

    ''' <summary>
    ''' Returns the selected report's name and passes back its description (the second column)
    ''' through the ByRef argument. With no selection it shows a message and returns an empty
    ''' string; if an exception is logged, the function ends without a Return and so gives Nothing.
    ''' </summary>
    Private Function GetCustomReportName(ByRef customReportDescription As String) As String
        Dim customReportName As String = String.Empty
        Try
            If Me.lstReportDetails.SelectedItems.Count <> 0 Then
                customReportName = Me.lstReportDetails.SelectedItems(0).Text.Trim()
                customReportDescription = Me.lstReportDetails.SelectedItems(0).SubItems(1).Text.Trim()
            Else
                MessageBox.Show("Select alteast one custom report to proceed", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            Return customReportName
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmEditCustomReports", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' True while code fills summaryGrid; summaryGrid_CellValueChanged does nothing while it is
    ''' set.
    ''' </summary>
    Private _isValueInsertedCase As Boolean = False

    ''' <summary>
    ''' Rebuilds summaryGrid for a report. It first loads the rows already saved in the report's
    ''' table, then adds combo columns for the custom fields, then appends site rows read from each
    ''' checked server.
    ''' </summary>
    Private Sub DataCollection(ByVal customReportName As String)
        Dim loadNode As TreeNode = Nothing
        Dim serverName As String = String.Empty
        Dim objDisplayProperties As New UIManagement.Common
        Dim currentSelectedProperty As String = String.Empty
        Dim databaseTableName As String = String.Empty
        Dim defaultSelectedField As String = String.Empty
        Dim defaultSelectedFieldTableName As String = String.Empty
        Dim defaultSelectedFieldTableAlias As String = String.Empty
        Dim defaultSelectedTable As String = String.Empty
        Dim defaultSelectedFieldTable As String = String.Empty
        Dim objCommon As New Common.DataBase()
        Dim mdbsitename() As String = Nothing
        Dim query As String = String.Empty
        Dim customProperty As String = String.Empty
        Dim tableName As String = customReportName.Trim()
        tableName = tableName.Replace(" ", "_")
        Try
            summaryGrid.Columns.Clear()
            ' [Default Fields] holds a comma-separated list of column names that decides which
            ' columns every query below selects.
            defaultSelectedField = objCommon.GetFieldNameAndTableNameforAdvancedFiltersorAnyExpression("Select [Default Fields] from tblCustomReports where [Custom Report Name] = " & objCommon.Quotes(customReportName.Trim()), _globalDatabase)
            mdbsitename = defaultSelectedField.Split(",")
            For Each currentSelectedFieldName As String In mdbsitename
                defaultSelectedFieldTable &= "Source.[" & currentSelectedFieldName.Trim() & "], "
            Next
            ' Removes the trailing comma. Example: "Site Name, Server Name" becomes "Source.[Site
            ' Name], Source.[Server Name]".
            defaultSelectedFieldTable = defaultSelectedFieldTable.Trim.Substring(0, defaultSelectedFieldTable.Trim.LastIndexOf(","))
            objCommon.ReadRecordIndependent("Select " & defaultSelectedFieldTable & " from " & "tblData_" & tableName.Trim() & " Source", summaryGrid, _globalDatabase, False, True, False)
            ' The count is used as a Boolean, so any saved row makes the combo columns be built
            ' with the report name (True); an empty table builds them without saved values.
            If objCommon.NumberOfRecords("Select Count(*) from tblData_" & tableName.Trim(), _globalDatabase) Then
                ' Invoked on the form's thread with the custom field query, database, grid, flag
                ' and report name packed in the order the delegate expects.
                Me.Invoke(New Common.DataBase.ThreadCreateComboBoxColumn(AddressOf objCommon.CreateComboBoxColumn), New Object() {"Select [Custom Fields] from tblCustomReports where [Custom Report Name] = " & objCommon.Quotes(customReportName) & " order by [Sno]", _globalDatabase, Me.summaryGrid, True, customReportName.Trim()})
            Else
                Me.Invoke(New Common.DataBase.ThreadCreateComboBoxColumn(AddressOf objCommon.CreateComboBoxColumn), New Object() {"Select [Custom Fields] from tblCustomReports where [Custom Report Name] = " & objCommon.Quotes(customReportName) & " order by [Sno]", _globalDatabase, Me.summaryGrid, False, String.Empty})
            End If
            ' Only checked server nodes under the root are read; the root itself is not a server.
            For Each loadNode In Me.tvwServers.Nodes(0).Nodes
                If loadNode.Checked Then
                    serverName = loadNode.Text
                    If serverName <> String.Empty Then
                        objDisplayProperties.GetSelectedProperties("Server", True, False, False, String.Empty, False, "", False)
                        ' databaseTableName starts empty and is given only to this call before
                        ' being used as the source table in the queries below.
                        objDisplayProperties.DisplayWebSitesProperties(Me, serverName, "General", String.Empty, _webSiteMDBName, "tblGeneral", Nothing, _currentQuery, currentSelectedProperty, databaseTableName, defaultSelectedTable, defaultSelectedFieldTableName, defaultSelectedFieldTableAlias, customProperty, False, "")
                        ' While the report table is still empty, every site of the server is read
                        ' from the site table.
                        If objCommon.NumberOfRecords("Select Count(*) from tblData_" & tableName.Trim(), _globalDatabase) = 0 Then
                            objCommon.ReadRecordIndependent("Select " & defaultSelectedFieldTable & " from " & databaseTableName & " Source where [Server Name] = " & objCommon.Quotes(serverName.Trim()), summaryGrid, _webSiteMDBName, False, False, False)
                        Else
                            ' Otherwise only sites whose Site Index is not yet saved for this
                            ' server are added; the IN clauses join tables across the two database
                            ' files. Example: sites 1 and 2 are saved and the server has 1, 2 and
                            ' 3, so only site 3 is appended.
                            query = "Select " & defaultSelectedFieldTable.Trim() & " from " & databaseTableName & " Source IN " & _webSiteMDBName & " where Source.[Server Name] = " & objCommon.Quotes(serverName.Trim()) & " AND Source.[Site Index] not in (Select Destination.[Site Index] from tblData_" & tableName & " Destination IN " & _globalDatabase & " where Destination.[Server Name] = " & objCommon.Quotes(serverName.Trim()) & ")"
                            ' The query is run only when its count of new sites is nonzero.
                            If objCommon.NumberOfRecords("Select Count(*) from ( " & query & ")", _webSiteMDBName) Then
                                objCommon.ReadRecordIndependent(query, summaryGrid, _webSiteMDBName, False, False, True)
                            End If
                        End If
                    End If
                End If
                ' Checked after every node, including unchecked ones; on cancel the flag is reset
                ' and the grid keeps whatever rows were loaded so far.
                _isCancelSites = DirectCast(objDisplayProperties, Common.ICustomReports).ISCancelSiteCollection
                If _isCancelSites Then
                    _isCancelSites = False
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmEditCustomReports", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            objDisplayProperties = Nothing
            objCommon = Nothing
        Finally
            objDisplayProperties = Nothing
            objCommon = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Runs a query against a database file under the application path and appends every result row
    ''' to the DataTable already bound to dataGrid, then rebinds the grid.
    ''' </summary>
    Public Sub AddSiteIndextoDatabase(ByVal query As String, ByVal mdbName As String, ByVal dataGrid As DataGridView)
        Dim dataController As OleDbCommand                                                      'Sql Command
        Dim dataConnection As OleDbConnection = Nothing                                         'OLE Connection                    
        Dim tempDataTable As New DataTable                                                      'Data Table to temporisly store the record to the table                     
        Dim dataReader As OleDbDataReader                                                       'Data reader to hold the connection
        Dim currentRow As DataRow                                                               'Data Row to be added in Data grid
        Dim currentRowCollection As New DataGridViewRowCollection(dataGrid)
        Dim TableColumnCount As Short
        Dim index As Short
        Dim rowCount As Integer
        Dim connectionString As String
        connectionString = _applicationPath & "\" & mdbName
        rowCount = dataGrid.Rows.Count
        Dim objCommon As New Common.DataBase()
        Try
            ' dataGrid.DataSource must already be a DataTable whose first columns line up, by
            ' position, with the query's columns.
            tempDataTable = dataGrid.DataSource
            If objCommon.OpenConnection(dataConnection, connectionString) Then
                dataController = New OleDbCommand(query, dataConnection)
                dataReader = dataController.ExecuteReader()
                TableColumnCount = dataReader.FieldCount
                If dataReader.HasRows Then                              'to retrieve the records from database
                    Do While dataReader.Read()
                        currentRow = tempDataTable.NewRow()
                        For index = 0 To TableColumnCount - 1
                            ' Every field is read with GetString, so each selected column must
                            ' hold text. On a failure the exception is logged and the rebinding
                            ' below is skipped.
                            currentRow(index) = dataReader.GetString(index)
                        Next
                        tempDataTable.Rows.Add(currentRow)
                        rowCount += 1
                    Loop
                End If
            End If
            ' Clearing the source and the columns before rebinding makes the grid build its
            ' columns again from the table.
            dataGrid.DataSource = Nothing
            dataGrid.Columns.Clear()
            dataGrid.DataSource = tempDataTable
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            ' The connection is closed in Finally whether the read succeeded or failed.
            objCommon.CloseConnection(dataConnection)
            dataConnection = Nothing
            dataReader = Nothing
            dataController = Nothing
            currentRow = Nothing
            objCommon = Nothing
        End Try
    End Sub

    Private Sub cmdBack_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdBack.Click
        Try

            ' Going back does not clear the grid or the server checks. Moving forward from Step 2
            ' reloads the grid, and the tree is kept when the same report is chosen.
            If pnlDescription.Tag = "Step 3" Then
                pnlDescription.Tag = "Step 2"
                pnlTaskDetails.Visible = True
                pnlServerSelection.Visible = True
                pnlColumnValueSelection.Visible = False
                txtServerName.Focus()
                cmdNext.Text = "&Next >"
                cmdRefresh.Visible = False
                cmdBack.Enabled = True
                Me.lblSteps.Text = "Step 2 of 3 : Select Server"
                Me.lblStepDescription.Text = "Select the desired server for which the selected custom report has to be generated. Enter a server name and click Add to " & vbCrLf & " add a server to the list."
            ElseIf pnlDescription.Tag = "Step 2" Then
                ' Back from Step 2 returns to report selection and disables Back, since Step 1 is
                ' the first step.
                pnlDescription.Tag = "Step 1"
                pnlTaskDetails.Visible = True
                pnlServerSelection.Visible = False
                pnlColumnValueSelection.Visible = False
                Me.lstReportDetails.Focus()
                cmdNext.Text = "&Next >"
                cmdRefresh.Visible = False
                cmdBack.Enabled = False
                Me.lblSteps.Text = "Step 1 of 3 : Custom Report selection"
                Me.lblStepDescription.Text = "This window shows the list of available custom reports. Click New to create a custom report. Select a custom report" & vbCrLf & " and click Edit / Delete / Next to edit / delete / generate the selected custom report."
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmEditCustomReports", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClose.Click
        Try
            ' The wizard closes only after the user confirms.
            If MessageBox.Show("Are you sure you want to close Custom Reports wizard?", "ARKIIS", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                Me.Close()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmEditCustomReports", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    Private Sub cmdNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdNew.Click
        Dim objCommon As New Common.DataBase()
        Dim selectedCustomReportName As String = String.Empty
        Try
            ' Opens the report definition dialog in create mode and waits for it. The interface
            ' properties are read after it closes, so they reflect what the user saved.
            Dim customReportPane As New frmCustomReports(False, "", "")
            customReportPane.ShowDialog()
            _isSavedReportInfo = DirectCast(customReportPane, ARKIIS.Common.IReportPaneInfo).isEditReportPane
            selectedCustomReportName = DirectCast(customReportPane, ARKIIS.Common.ICustomReportInfo).SavedCustomReportName
            customReportPane = Nothing
            ' The list is reloaded, and any newly saved report is selected so the user can
            ' continue with it.
            objCommon.LoadCustomReportsinListView("Select distinct [Custom Report Name], [Custom Report Description] from tblCustomReports", _globalDatabase, Me.lstReportDetails)
            If selectedCustomReportName <> String.Empty Then
                SetSavedItemSelected(selectedCustomReportName)
            End If
            SetDeleteCommand()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmEditCustomReports", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            objCommon = Nothing
        End Try
    End Sub

    Private Sub cmdEdit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdEdit.Click
        Dim objCommon As New Common.DataBase()
        Dim selectedReportName As String = String.Empty
        Dim selectedCustomReportDescription As String = String.Empty
        Dim selectedCustomReportName As String = String.Empty
        Dim report As frmCustomReports
        Try
            If Me.lstReportDetails.SelectedItems.Count <> 0 Then
                ' When several items are selected, the last one wins because each pass overwrites
                ' the name and description.
                For Each prevlstReportDetails As ListViewItem In Me.lstReportDetails.SelectedItems
                    selectedReportName = prevlstReportDetails.SubItems(0).Text
                    selectedCustomReportDescription = prevlstReportDetails.SubItems(1).Text
                Next
                ' Opens the same dialog in edit mode for the chosen report, then reloads the list
                ' and reselects the report under the name the dialog saved.
                report = New frmCustomReports(True, selectedReportName.Trim(), selectedCustomReportDescription)
                report.ShowDialog()
                _isSavedReportInfo = DirectCast(report, ARKIIS.Common.IReportPaneInfo).isEditReportPane
                selectedCustomReportName = DirectCast(report, ARKIIS.Common.ICustomReportInfo).SavedCustomReportName
                report = Nothing
                objCommon.LoadCustomReportsinListView("Select distinct [Custom Report Name], [Custom Report Description] from tblCustomReports", _globalDatabase, Me.lstReportDetails)
                SetSavedItemSelected(selectedCustomReportName)
                SetDeleteCommand()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmEditCustomReports", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            objCommon = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds tvwServers for a report table. It takes distinct server names when the table has
    ''' rows and calls the default server loader when it is empty; either source is a
    ''' comma-separated string.
    ''' </summary>
    Private Sub LoadServers(ByVal tableName As String)
        Dim objCommon As New Common.DataBase()
        Dim servername As String
        Dim serverList() As String = Nothing
        Dim assignServerName As String = String.Empty
        Dim loadNode As TreeNode = Nothing
        Try
            ' The query returns one count, so zero means the report has no saved data yet.
            If objCommon.NumberOfRecords("Select distinct Count(*) from " & tableName, _globalDatabase) = 0 Then
                assignServerName = objCommon.LoadServers(False, "")
            Else
                assignServerName = objCommon.LoadServers(True, "Select distinct [Server Name] from " & tableName)
            End If
            If assignServerName.Trim <> String.Empty Then
                serverList = Split(assignServerName, ",")
            End If
            Me.tvwServers.Nodes.Clear()
            ' serverList stays Nothing for an empty or blank server string, which leads to the red
            ' placeholder branch.
            If IsArray(serverList) Then
                Me.tvwServers.ShowLines = True
                Me.tvwServers.CheckBoxes = True
                loadNode = Me.tvwServers.Nodes.Add("Server(s)", "Server(s)")
                For Each servername In serverList
                    If servername.Trim() <> String.Empty Then
                        ' The key keeps the original casing while the text is upper-cased.
                        ' TreeNodeCollection key lookups ignore case, so cmdAddServer's duplicate
                        ' check still finds these nodes.
                        loadNode.Nodes.Add(servername, UCase(servername))
                    End If
                Next
            Else
                Me.tvwServers.ShowLines = False
                Me.tvwServers.CheckBoxes = False
                ' A red placeholder root without check boxes; cmdAddServer recognises it by its
                ' colour and replaces it when the first server is added.
                loadNode = Me.tvwServers.Nodes.Add("No server(s) found", "No server(s) found")
                loadNode.ForeColor = Color.Red
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmEditCustomReports", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            serverList = Nothing
            objCommon = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Selects and focuses the first list item whose trimmed name equals the given name; nothing
    ''' changes when no item matches.
    ''' </summary>
    Private Sub SetSavedItemSelected(ByVal savedCustomReportName As String)
        Try
            Dim reportName As String
            For Each prevlstReportDetails As ListViewItem In Me.lstReportDetails.Items
                reportName = prevlstReportDetails.SubItems(0).Text.Trim()
                If savedCustomReportName.Trim() = reportName.Trim Then
                    Me.lstReportDetails.Focus()
                    prevlstReportDetails.Selected = True
                    Exit For
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmEditCustomReports", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    Private Sub cmdDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdDelete.Click
        Dim objCommon As New Common.DataBase()
        Dim reportname As String = String.Empty
        Dim custreportDescription As String = String.Empty
        Dim tablename As String = String.Empty
        Dim isReportinuse As Boolean = False
        Try
            ' Deletion needs a selected item; SetDeleteCommand still runs afterwards so the
            ' buttons match the remaining list.
            If Me.lstReportDetails.SelectedItems.Count <> 0 AndAlso Me.lstReportDetails.Items.Count <> 0 Then
                reportname = Me.lstReportDetails.SelectedItems(0).Text
                ' The in-use check happens before the prompt, but its result is applied only after
                ' the user confirms.
                isReportinuse = GetCurrentuse(reportname.Trim())
                If MessageBox.Show("Do you want to delete the custom report '" & reportname & "' ?", "ARKIIS", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    If Not isReportinuse Then
                        ' Marks that the report list changed, for readers of isEditReportPane.
                        _isSavedReportInfo = True
                        Me.lstReportDetails.SelectedItems(0).Remove()
                        ' After the list item is removed, the definition rows, the data table, the
                        ' filter criteria, schedule entries named "Custom Reports-" plus the
                        ' report name, and task entries with the same name are all deleted in
                        ' turn.
                        objCommon.DeleteCustomReportsinListView(reportname.Trim(), custreportDescription, _globalDatabase, Me.lstReportDetails)
                        tablename = reportname.Trim()
                        tablename = tablename.Replace(" ", "_")
                        objCommon.DeleteTable("DROP TABLE tblData_" & tablename.Trim(), _globalDatabase)
                        objCommon.DeleteFilterCriteria(UIManagement.Common.ReportType.CustomReports, reportname.Trim())
                        objCommon.DeleteRecord("Delete * from tblSchedule where [Report Name] = " & objCommon.Quotes("Custom Reports-" & reportname.Trim()) & " AND [Report Type] = " & objCommon.Quotes("Custom Reports"), _globalDatabase, "")
                        objCommon.DeleteRecord("Delete * from tblCustomStandardPowerReports where [Task Name] = " & objCommon.Quotes(reportname.Trim), _globalDatabase, "")
                    Else
                        MessageBox.Show("The custom report '" & reportname & "' is currently in use. Unable to delete the report.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                End If
            End If
            SetDeleteCommand()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmEditCustomReports", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            objCommon = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Reports True when the trimmed name matches any trimmed entry in _reportCollection. If the
    ''' constructor got no collection, the loop throws, the exception is logged, and the function
    ''' returns the default False.
    ''' </summary>
    Private Function GetCurrentuse(ByVal deletereportName As String) As Boolean
        Try
            For Each reportname As String In _reportCollection
                If deletereportName.Trim = reportname.Trim Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmEditCustomReports", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Function

    Private Sub tvwServers_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwServers.AfterCheck
        Try
            Threading.Thread.Sleep(9)
            Cursor.Current = Cursors.WaitCursor
            ' Changes made in code arrive with Action Unknown and are skipped by every branch, so
            ' checks set by CheckAllChildNodes do not re-enter this logic.
            If e.Action <> TreeViewAction.Unknown AndAlso e.Node.Level = 0 Then
                ' A root marked with the "No server" image key cannot be checked; it is unchecked
                ' again after the message.
                If e.Node.ImageKey = "No server" Then
                    MsgBox("Unable to connect to the server", MsgBoxStyle.Critical, "ARKIIS")
                    e.Node.Checked = False
                    Exit Sub
                Else
                    If e.Node.Nodes.Count > 0 Then
                        e.Node.Expand()
                    End If
                End If
            End If
            If e.Action <> TreeViewAction.Unknown AndAlso e.Node.Nodes.Count > 0 Then
                'If the current node is being checked or unchecked, then
                'set all the notes below it to the same state as this one
                CheckAllChildNodes(e.Node, e.Node.Checked)
            End If
            ' When a leaf server node is checked or unchecked by the user, its parent is handed to
            ' GetAllChildNodesselected.
            If e.Action <> TreeViewAction.Unknown AndAlso e.Node.Level <> 0 Then
                If e.Node.GetNodeCount(True) = 0 Then
                    GetAllChildNodesselected(e.Node.Parent)
                End If
            End If
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmEditCustomReports", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub cmdAddServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddServer.Click
        Dim objIISCommonCoreFunction As New IISCommonCoreFunction
        Dim isValidconnection As Boolean = False
        Dim servergroupNode As TreeNode = Nothing
        Dim servernode As TreeNode = Nothing
        Try
            Dim serverName As String = String.Empty
            ' The name is trimmed and upper-cased before validation, so the key and the text of
            ' the new node are both upper case.
            serverName = UCase(Trim(txtServerName.Text))
            If Len(serverName) = 0 Then
                MsgBox("Please enter server name.", MsgBoxStyle.Information)
                txtServerName.Focus()
                Exit Sub
            End If
            ' The name is added only after a remote ServerManager connection succeeds; on failure
            ' IsValidServer has already shown the reason.
            isValidconnection = objIISCommonCoreFunction.IsValidServer(serverName)
            If isValidconnection Then
                ' An empty tree, which happens only when LoadServers failed before adding a root,
                ' ignores the add.
                If Me.tvwServers.Nodes.Count <> 0 Then
                    servergroupNode = tvwServers.Nodes(0)
                    If servergroupNode.Nodes.ContainsKey(serverName) Then
                        MessageBox.Show("Server already exists.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        txtServerName.SelectAll()
                        txtServerName.Focus()
                    Else
                        ' The red placeholder root is swapped for a real checkable "Server(s)"
                        ' root before the first server is added.
                        If servergroupNode.ForeColor = Color.Red Then
                            tvwServers.Nodes.Clear()
                            servergroupNode = tvwServers.Nodes.Add("Server(s)", "Server(s)")
                            Me.tvwServers.ShowLines = True
                            Me.tvwServers.CheckBoxes = True
                        End If
                        servergroupNode.Nodes.Add(serverName, serverName)
                        txtServerName.Clear()
                        txtServerName.Focus()
                    End If
                End If
            Else
                txtServerName.SelectAll()
                txtServerName.Focus()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ConnectServer", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            MessageBox.Show("ARKIIS is unable to proceed." & vbCrLf & vbCrLf & "Please ensure IIS 7.x is installed on the computer running ARKIIS.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            objIISCommonCoreFunction = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Checks whether a server's IIS configuration can be opened remotely, showing a message box
    ''' for each kind of failure.
    ''' </summary>
    Protected Class IISCommonCoreFunction                       'IIS common core function implementation
        Public Function IsValidServer(ByVal serverName As String) As Boolean                  'Check Server Connection 
            Dim serverManager As ServerManager = Nothing
            Dim isValidconnection As Boolean = False
            Cursor.Current = Cursors.WaitCursor
            Try
                serverName = UCase(Trim(serverName))
                If Len(serverName) = 0 Then
                    MsgBox("Please enter server name.", MsgBoxStyle.Information)
                    Exit Function
                End If
                ' Reading Sites after OpenRemote makes the connection actually be used. The server
                ' counts as valid only if both steps finish without an exception.
                serverManager = ServerManager.OpenRemote(serverName)                'Master Server Manager
                Dim connectedWebsites As SiteCollection = serverManager.Sites
                isValidconnection = True
            Catch exception As Exception
                If TypeOf exception Is System.Runtime.InteropServices.COMException Then
                    Dim comException As System.Runtime.InteropServices.COMException = exception
                    ' One specific COM error code gets a fixed message; any other COM error shows
                    ' its code in hexadecimal with the exception text.
                    If comException.ErrorCode = -2147023174 Then
                        MsgBox("RPC server is unavailable.", MsgBoxStyle.Information)
                    Else
                        MsgBox(Hex(comException.ErrorCode) & vbCrLf & comException.Message, MsgBoxStyle.Information)
                    End If
                ElseIf TypeOf exception Is UnauthorizedAccessException Then
                    MsgBox("Access is denied.", MsgBoxStyle.Information)
                Else
                    MsgBox(exception.Message, MsgBoxStyle.Information)
                End If
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ConnectServer", System.Reflection.MethodBase.GetCurrentMethod().Name, exception.Message)
                Cursor.Current = Cursors.Default
                isValidconnection = False
            Finally
                ' The ServerManager is disposed whether the check passed or failed.
                If serverManager IsNot Nothing Then serverManager.Dispose()
            End Try
            Return isValidconnection
        End Function
    End Class

    Public ReadOnly Property CustomCurrentQuery() As String Implements Common.ICustomReportInfo.CustomCurrentQuery
        Get
            Return _customCurrentQuery
        End Get
    End Property

    Public ReadOnly Property CustomResultQuery() As String Implements Common.ICustomReportInfo.CustomResultQuery
        Get
            Return _customResultQuery
        End Get
    End Property

    ''' <summary>
    ''' Empty until Finish runs; then holds the name of the report that was generated.
    ''' </summary>
    Public ReadOnly Property SavedCustomReportName() As String Implements Common.ICustomReportInfo.SavedCustomReportName
        Get
            Return _savedCustomReportName
        End Get
    End Property

    ''' <summary>
    ''' Reads False after DataCollection returns, because a cancel flag is reset before that method
    ''' exits.
    ''' </summary>
    Public ReadOnly Property ISCancelSiteCollection() As Boolean Implements Common.ICustomReports.ISCancelSiteCollection
        Get
            Return _isCancelSites
        End Get
    End Property

    ''' <summary>
    ''' True after a delete, or when the last New/Edit dialog reported its own flag as True.
    ''' </summary>
    Public ReadOnly Property isEditReportPane() As Boolean Implements Common.IReportPaneInfo.isEditReportPane
        Get
            Return _isSavedReportInfo
        End Get
    End Property

    ''' <summary>
    ''' The arguments are stored before InitializeComponent, so OnLoad can use them. When
    ''' reportCollection is omitted, GetCurrentuse treats every report as not in use.
    ''' </summary>
    Public Sub New(ByVal activeForm As Object, Optional ByVal isEdit As Boolean = False, Optional ByVal editCustomReportName As String = "", Optional ByVal isReportbyMainForm As Boolean = False, Optional ByVal reportCollection As List(Of String) = Nothing)
        _activeForm = activeForm
        _isEditReports = isEdit
        _editCustomReportNamebydata = editCustomReportName
        _isReportbyMainForm = isReportbyMainForm
        _reportCollection = reportCollection
        InitializeComponent()
    End Sub

    Private Sub cmdRefresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdRefresh.Click
        Dim objCommon As New Common.DataBase()
        Dim customReportName As String = String.Empty
        Dim custreportDescription As String = String.Empty
        Try
            customReportName = GetCustomReportName(custreportDescription)
            If customReportName <> String.Empty Then
                ' The site database's tblGeneral table, the one named in DisplayWebSitesProperties
                ' calls, is emptied first so the reload collects site data from the servers again.
                objCommon.DeleteRecord("Delete * from tblGeneral", _webSiteMDBName, "")
                _isValueInsertedCase = True
                DataCollection(customReportName)
                _isValueInsertedCase = False
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmEditCustomReports", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            objCommon = Nothing
        End Try
    End Sub

    Private Sub summaryGrid_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles summaryGrid.CellValueChanged
        Try
            ' Edits made by the loading code are ignored; only changes made while the flag is down
            ' are copied to the same site's rows.
            If Not _isValueInsertedCase Then
                Dim cellValue As String = summaryGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
                Dim siteIndex As String
                ' The grid must have a "Site Index" column; without one the lookup throws and the
                ' change is only logged.
                Dim siteIndexIndex As Short = summaryGrid.Columns("Site Index").Index
                siteIndex = summaryGrid.Rows(e.RowIndex).Cells(siteIndexIndex).Value
                InsertSelectedValuesforSameWebSite(e.RowIndex, e.ColumnIndex, siteIndex, cellValue)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmEditCustomReports", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Rows for one site are expected to be next to each other. Starting beside the edited row, it
    ''' walks down and then up, fills only empty cells in the same column, and stops at the first
    ''' row with a different Site Index.
    ''' </summary>
    Private Sub InsertSelectedValuesforSameWebSite(ByVal rowIndex As Integer, ByVal columnIndex As Short, ByVal siteIndex As String, ByVal cellValue As String)
        Dim index As Integer
        Dim siteIndexIndex As Short = summaryGrid.Columns("Site Index").Index
        index = rowIndex + 1
        Try
            While index < summaryGrid.Rows.Count
                If summaryGrid.Rows(index).Cells(siteIndexIndex).Value = siteIndex Then
                    If summaryGrid.Rows(index).Cells(columnIndex).Value Is Nothing Then
                        ' Each assignment raises CellValueChanged again and starts a nested call.
                        ' Those calls fill only cells that are still empty, so the chain ends.
                        ' Example: rows 3 to 5 share site "7"; editing row 4 fills rows 5 and 3 if
                        ' they are empty.
                        summaryGrid.Rows(index).Cells(columnIndex).Value = cellValue.ToString()
                    End If
                Else
                    Exit While
                End If
                index = index + 1
            End While
            ' Row 0 has no row above it, so the upward walk is skipped.
            If rowIndex <> 0 Then
                index = rowIndex - 1
                While index <> -1
                    If summaryGrid.Rows(index).Cells(siteIndexIndex).Value = siteIndex Then
                        If summaryGrid.Rows(index).Cells(columnIndex).Value Is Nothing Then
                            summaryGrid.Rows(index).Cells(columnIndex).Value = cellValue.ToString()
                        End If
                    Else
                        Exit While
                    End If
                    index = index - 1
                End While
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmEditCustomReports", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try

    End Sub


    Private Sub summaryGrid_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles summaryGrid.CurrentCellDirtyStateChanged
        ' Commits the edit as soon as the cell becomes dirty, so a combo box choice raises
        ' CellValueChanged right away instead of when the cell loses focus.
        summaryGrid.CommitEdit(DataGridViewDataErrorContexts.CurrentCellChange)
    End Sub

    ''' <summary>
    ''' Handling DataError without any action stops the grid from showing its default error dialog
    ''' for values it cannot display.
    ''' </summary>
    Private Sub summaryGrid_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles summaryGrid.DataError
    End Sub

    Private Sub txtServerName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtServerName.KeyPress
        ' Typed characters are upper-cased to match the UCase applied to server names in
        ' cmdAddServer.
        e.KeyChar = UCase(e.KeyChar)
    End Sub

End Class

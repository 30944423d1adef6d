' Builds and shows the built-in application pool reports for one server.
' CollectBuiltinReportServers chooses the server: it prompts through ConnectServer when no servers
' are stored, and otherwise uses the first value its query returns or
' SelectedServerinConnectServer. It then hands that server to
' DisplayAppPoolPropertiesforBuiltinReports. That method builds a SELECT for the chosen tab, fills
' the grid of the shared objBuiltinReportsdata form, and restores any saved quick or advanced
' filter into the form's controls. Both methods share _serverName and _currentQuery with the rest
' of the class, and CollectBuiltinReportServers keeps IsBuiltinReportsSelected set to True while
' it runs.
Imports Microsoft.VisualBasic.Compatibility
Imports System.Data.OleDb
Imports System.Reflection
Imports Pelvera.Office
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.UI
Imports Pelvera.ARKIIS.Common
Partial Public Class ApplicationPools
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Displays Builtin report data in a datagrid based on the selected options.
    ''' </summary>
    Public Function DisplayAppPoolPropertiesforBuiltinReports(ByVal selectedTab As String, ByVal serverCollection As String, ByVal fieldName As String) As Boolean
        ' Returns True only after the form has been shown; if any step throws, the exception is
        ' logged and the default False is returned.
        Dim db As New DataBase
        Dim advancedFilterString As String = String.Empty
        Dim quickFilterWhereCondition As String = String.Empty
        Dim activeChildForm As New Object
        Dim quickFilterQuery As String
        Dim quickFilterIndex As Integer
        Dim mainTables() As String = Nothing
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim tableIndex As Integer
        Dim closingBracketIndex As Integer
        Dim matchField As String = String.Empty
        Dim tempWhereClause As String
        Dim finalQuery As String = ""
        Dim selectedField As String = ""
        Dim allfields As String = String.Empty
        Dim subFields As String = String.Empty
        Dim isQuickFilterApplied As Boolean = False
        Dim isAdvancedFilterApplied As Boolean = False
        Dim countQuery As String
        Dim quickFilterName As String = String.Empty
        Dim filterCondition As String
        Dim joinClauseForAppPool As String = String.Empty
        Dim RemovedField As String = String.Empty
        Dim advfilter As String = ""
        Dim sFilterCondtion As String = String.Empty
        Dim sEditedFilterCondition As String = String.Empty

        ' These two arrays run in parallel: tables(i) is the SQL alias used for
        ' notAliasedTables(i). The Recycling case relies on that order, so the first slash group
        ' of fieldName reads from Gen, the second from PeriodicRestart and the third from
        ' EventLog.
        Dim tables As String() = New String(2) {"Gen", "PeriodicRestart", "EventLog"}
        Dim notAliasedTables As String() = New String(2) {"tblRecycleGeneral", "tblPeriodicRestart", "tblRecycleEventLog"}

        Try
            ' Stored in the shared field so the count query, the grid query and the form's refresh
            ' properties all use the same server.
            _serverName = serverCollection
            Cursor.Current = Cursors.WaitCursor

            ' When no child form is selected, a new data form is created. Otherwise the active MDI
            ' child is reused and cast to the data form. Its field and operator combos are cleared
            ' and reseeded with the placeholder items at index 0, so fields from the previous
            ' report do not remain.
            If ISChildFormSelected = False Then
                objBuiltinReportsdata = New frmBuiltinReportsData
                objBuiltinReportsdata.MdiParent = MainForm

            Else

                objBuiltinReportsdata = MainForm.ActiveMdiChild
                objBuiltinReportsdata.MdiParent = MainForm

                objBuiltinReportsdata.cmbSelectedField.Items.Clear()
                objBuiltinReportsdata.cmbSelectedOperators.Items.Clear()

                objBuiltinReportsdata.cmbSelectedField.Items.Insert(0, SELECT_ITEM)
                objBuiltinReportsdata.cmbSelectedOperators.Items.Insert(0, SELECT_OPERATOR)

                objBuiltinReportsdata.cmbSelectedField.Text = objBuiltinReportsdata.cmbSelectedField.Items(0)
                objBuiltinReportsdata.cmbSelectedOperators.Text = objBuiltinReportsdata.cmbSelectedOperators.Items(0)
                ISChildFormSelected = True

            End If
            objBuiltinReportsdata.Text = "Built-in Reports-Application Pools Reports"
            mnuFilterStatus.Text = "Filter: Not Applied"

            Select Case selectedTab
                Case "Recycling"
                    Dim strarr() As String
                    Dim tempstrarr() As String
                    joinClauseForAppPool = "tblRecycleGeneral"
                    ' fieldName holds comma-separated fields in up to three slash-separated
                    ' groups, because k indexes the three-element arrays. For example,
                    ' "[A],[B]/[C]/[D]" gives "Gen.[A], Gen.[B], PeriodicRestart.[C],
                    ' EventLog.[D], " and one aliased table entry per group.
                    strarr = Split(fieldName, "/")
                    If IsArray(strarr) Then
                        For k = 0 To UBound(strarr)
                            tempstrarr = Split(strarr(k), ",")
                            RemovedField = RemovedField & notAliasedTables(k) & " " & tables(k) & ", "
                            For i = 0 To UBound(tempstrarr)
                                allfields = allfields & tables(k) & "." & tempstrarr(i) & ", "
                            Next
                        Next
                        ' Joins every group's table to Gen on the application pool name. For i = 0
                        ' the condition compares Gen with itself, which is always true. Each
                        ' condition ends in " AND ", so the server condition appended below closes
                        ' the WHERE clause.
                        For i = 0 To UBound(strarr)
                            advfilter = advfilter & tables(0) & ".[Application Pool Name] = " & tables(i) & ".[Application Pool Name]" & " AND "
                        Next
                        ' Cuts off the trailing comma and space left by the loops; this needs at
                        ' least one comma, so an empty list would throw.
                        allfields = allfields.Substring(0, allfields.LastIndexOf(","))
                        RemovedField = RemovedField.Substring(0, RemovedField.LastIndexOf(","))
                        'forming the currenquery
                        _currentQuery = "Select Distinct " & allfields & " From " & RemovedField & " where " & advfilter & tables(0) & ".[Server name] = " & db.Quotes(_serverName)
                    Else
                        _currentQuery = "Select Distinct Gen.[Server name], Gen.[Application Pool Name], Gen.[Disable Recycling for Configuration Changes], EventLog.[Private Memory Limit (KB)], EventLog.[Virtual Memory Limit (KB)], EventLog.[Request Limit], PeriodicRestart.[Isapi Reported Unhealthy], PeriodicRestart.[Virtual Memory Limit Exceeded] from tblRecycleGeneral Gen, tblRecycleEventLog EventLog, tblPeriodicRestart PeriodicRestart Group By Gen.[Server name], Gen.[Application Pool Name], Gen.[Disable Recycling for Configuration Changes], EventLog.[Private Memory Limit (KB)], EventLog.[Virtual Memory Limit (KB)], EventLog.[Request Limit], PeriodicRestart.[Isapi Reported Unhealthy], PeriodicRestart.[Virtual Memory Limit Exceeded] "
                    End If

                    ' The combo gets the unqualified field names: slashes become commas, so
                    ' "[A],[B]/[C]" lists [A], [B] and [C].
                    selectedField = fieldName
                    selectedField = Replace(selectedField, "/", ",")
                    mainTables = Split(selectedField, ",")
                    For i = 0 To UBound(mainTables)
                        objBuiltinReportsdata.cmbSelectedField.Items.Add(mainTables(i))
                    Next

                    ' The inner loop exits after one pass, so this produces "tblRecycleGeneral
                    ' Gen, tblPeriodicRestart PeriodicRestart, tblRecycleEventLog EventLog"
                    ' whatever the number of groups in fieldName; the result is passed to the form
                    ' as the table name for the selected field.
                    For tableIndex = 0 To UBound(notAliasedTables)
                        For j = 0 To UBound(tables)
                            finalQuery = finalQuery & notAliasedTables(tableIndex) & " " & tables(tableIndex) & ", "
                            Exit For
                        Next
                    Next
                    finalQuery = finalQuery.Substring(0, finalQuery.LastIndexOf(","))
                    ' mainTables now holds the alias-qualified names, such as "Gen.[A]" and "
                    ' Gen.[B]" with its leading space, for AllFieldName. The combo keeps the
                    ' unqualified names added above.
                    mainTables = Split(allfields, ",")

                Case "CPU"
                    ' The CPU, Process Model and Rapid Fail Protection tabs each query a single
                    ' table, so fieldName is used as given and split only on commas for the combo.
                    joinClauseForAppPool = "tblCPUSettings"
                    finalQuery = "tblCPUSettings"
                    _currentQuery = "select Distinct " & fieldName & " from " & finalQuery & " where [Server name] = " & db.Quotes(_serverName)
                    selectedField = fieldName
                    mainTables = Split(selectedField, ",")
                    For i = 0 To UBound(mainTables)
                        objBuiltinReportsdata.cmbSelectedField.Items.Add(mainTables(i))
                    Next

                Case "Process Model"
                    joinClauseForAppPool = "tblProcessModelSettings"
                    finalQuery = "tblProcessModelSettings"
                    _currentQuery = "select Distinct " & fieldName & " from " & finalQuery & " where [Server name] = " & db.Quotes(_serverName)
                    selectedField = fieldName
                    mainTables = Split(selectedField, ",")
                    For i = 0 To UBound(mainTables)
                        objBuiltinReportsdata.cmbSelectedField.Items.Add(mainTables(i))
                    Next

                Case "Rapid Fail Protection"
                    joinClauseForAppPool = "tblRapidFailProtection"
                    finalQuery = "tblRapidFailProtection"
                    _currentQuery = "select Distinct " & fieldName & " from " & finalQuery & " where [Server name] = " & db.Quotes(_serverName)
                    selectedField = fieldName
                    mainTables = Split(selectedField, ",")
                    For i = 0 To UBound(mainTables)
                        objBuiltinReportsdata.cmbSelectedField.Items.Add(mainTables(i))
                    Next

            End Select

            'Construct count query to check for data

            countQuery = "select count(*) from " & joinClauseForAppPool & " where [Server name] = " & db.Quotes(_serverName)   ' To check table is empty or not. 
            ' When the main table has no rows for this server, a status updater is started before
            ' the grid is read. It attaches to the report form on first display and to the data
            ' form when a refresh is in progress. The reference is cleared once StartProcess
            ' returns.
            If db.NumberOfRecords(countQuery, _appPoolMDBName) = 0 Then
                processStatusUpdater = New ProcessStatusUpdater(True)
                isCanceled = False

                If (IsRefreshSelected = False) Then
                    processStatusUpdater.StartProcess(frmBuiltinReport)
                Else
                    processStatusUpdater.StartProcess(frmBuiltinReportsData)
                End If

                If (Not processStatusUpdater Is Nothing) Then
                    processStatusUpdater = Nothing
                End If
            End If

            ' Report Type "5" with this ReportIndex identifies a saved filter in the global
            ' database. With no saved filter the plain query fills the grid. Otherwise the
            ' filtered query that the helper writes into tempWhereClause is both run and recorded
            ' as ResultQuery; if the helper returns False, the grid is not refilled.
            If (db.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & db.Quotes(ReportIndex) & " AND [Report Type] = " & db.Quotes("5"), "IISGlobalDatabase.mdb") = 0) Then
                db.ReadRecord(_currentQuery, objBuiltinReportsdata.BuiltinReportsDataGrid, _appPoolMDBName)
                objBuiltinReportsdata.ResultQuery = _currentQuery
            Else
                tempWhereClause = ""
                If (GetFilterConditionforQuickFilterORAdvancedfilter(ReportIndex, BuiltinReportType, _currentQuery, tempWhereClause) = True) Then
                    objBuiltinReportsdata.ResultQuery = tempWhereClause
                    db.ReadRecord(tempWhereClause, objBuiltinReportsdata.BuiltinReportsDataGrid, _appPoolMDBName)
                End If
            End If

            quickFilterQuery = _currentQuery

            ' Keeps everything from the first lowercase "where" onward. For the CPU tab this is
            ' "where [Server name] = ...". InStr returns 0 when the text is missing, and Mid then
            ' throws, which lands in the Catch below.
            quickFilterQuery = Mid(quickFilterQuery, InStr(quickFilterQuery, "where"))
            activeChildForm = MainForm.ActiveMdiChild
            objBuiltinReportsdata.txtSelectedServer.Text = _serverName
            ' Display name only: "A,B" becomes "A / B", and "ASP DOT NET" becomes "ASP.NET"; the
            ' raw ReportName is still passed to the form.
            _reportNameForBuiltinReports = Replace(ReportName, ",", " / ")
            _reportNameForBuiltinReports = Replace(_reportNameForBuiltinReports, "ASP DOT NET", "ASP.NET")
            objBuiltinReportsdata.txtSelectedReportName.Text = _reportNameForBuiltinReports

            ' These properties hold the query, database, fields and server the data form needs to
            ' refresh or filter the report later without calling back into this method.
            objBuiltinReportsdata.CurrentQuery = _currentQuery
            objBuiltinReportsdata.CurrentDBName = _appPoolMDBName
            objBuiltinReportsdata.ServerName = _serverName
            objBuiltinReportsdata.ReportName = ReportName
            objBuiltinReportsdata.ReportSubCategory = ReportSubcategory
            objBuiltinReportsdata.SelectedTabforAdvanced = selectedTabForAdvancedFilter
            objBuiltinReportsdata.AllFieldName = Nothing
            objBuiltinReportsdata.AllFieldName = mainTables
            objBuiltinReportsdata.TableNameforSelectedField = finalQuery
            objBuiltinReportsdata.ReportID = ReportIndex
            objBuiltinReportsdata.RefreshServerName = _serverName
            objBuiltinReportsdata.RefreshFieldName = fieldName
            objBuiltinReportsdata.advancedFilterWhereClause = quickFilterQuery

            objBuiltinReportsdata.txtEnteredValue.Text = ""
            ' The result is held as a String and converted to Boolean by the If. Edit and Delete
            ' are enabled only when it converts to True, and text that cannot be converted throws
            ' into the Catch.
            filterCondition = db.GetAdvancedFilterName(objBuiltinReportsdata, objBuiltinReportsdata.cboAdvancedFilters)

            If filterCondition Then
                objBuiltinReportsdata.cmdEditFilter.Enabled = True
                objBuiltinReportsdata.cmdDeleteFilter.Enabled = True
                filterCondition = False
            Else
                objBuiltinReportsdata.cmdEditFilter.Enabled = False
                objBuiltinReportsdata.cmdDeleteFilter.Enabled = False
            End If

            ' The same saved-filter count as above decides whether a quick or an advanced filter
            ' has to be restored into the controls.
            If (db.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & db.Quotes(ReportIndex) & " AND [Report Type] = " & db.Quotes("5"), "IISGlobalDatabase.mdb") <> 0) Then
                db.IsQuickFilterApplied(ReportIndex, BuiltinReportType, isQuickFilterApplied, quickFilterName)

                If (isQuickFilterApplied = True) Then

                    ' Any prefix before the first "[" is removed before the condition is split.
                    ' For example, "Gen.[Server name] = 'x'" has "[" at position 5, so matchField
                    ' is "Gen." and the rest is "[Server name] = 'x'". The prefix is put back on
                    ' the field name after splitting.
                    If (quickFilterName <> String.Empty) Then
                        quickFilterWhereCondition = Trim(quickFilterName)
                        quickFilterIndex = InStr(quickFilterWhereCondition, "[")
                        closingBracketIndex = InStr(quickFilterWhereCondition, "]")

                        If (quickFilterIndex <> 1) Then
                            matchField = quickFilterWhereCondition.Substring(0, quickFilterIndex - 1)
                            quickFilterWhereCondition = quickFilterWhereCondition.Remove(0, matchField.Length)
                        End If
                    End If
                    ' The helper splits the condition into field, operator and value. These fill
                    ' the combos and text box, and the label is built from them and marked as a
                    ' quick filter. The advanced filter box is reset to NoFilter, so only one kind
                    ' of filter shows as active.
                    If (db.SeperatedFilterCondtions(quickFilterWhereCondition, sFilterCondtion, sEditedFilterCondition, subFields) = True) Then
                        If (quickFilterIndex <> 1) Then
                            sFilterCondtion = matchField & sFilterCondtion
                        End If
                        objBuiltinReportsdata.cmbSelectedField.Text = Trim(sFilterCondtion)
                        objBuiltinReportsdata.cmbSelectedOperators.Text = Trim(sEditedFilterCondition)
                        objBuiltinReportsdata.txtEnteredValue.Text = subFields
                        objBuiltinReportsdata.lblFilter.Text = "Filter: " & objBuiltinReportsdata.cmbSelectedField.Text & " " & objBuiltinReportsdata.cmbSelectedOperators.Text & " '" & objBuiltinReportsdata.txtEnteredValue.Text & "' " & "(Quick Filter)"
                        objBuiltinReportsdata.cboAdvancedFilters.Text = NoFilter
                    End If

                Else
                    ' This runs only when no quick filter is applied. A saved advanced filter is
                    ' shown by name, and the quick filter controls go back to their placeholders.
                    db.IsAdvancedFilterApplied(ReportIndex, BuiltinReportType, isAdvancedFilterApplied, advancedFilterString)

                    If (isAdvancedFilterApplied = True) Then
                        objBuiltinReportsdata.cboAdvancedFilters.Text = advancedFilterString
                        If objBuiltinReportsdata.cboAdvancedFilters.Text = NoFilter Then
                            objBuiltinReportsdata.cboAdvancedFilters.Text = advancedFilterString
                        End If
                        objBuiltinReportsdata.lblFilter.Text = "Filter: " & advancedFilterString & " " & "(Advanced Filter)"
                        objBuiltinReportsdata.cmbSelectedField.Text = SELECT_ITEM
                        objBuiltinReportsdata.cmbSelectedOperators.Text = SELECT_OPERATOR
                        objBuiltinReportsdata.txtEnteredValue.Text = String.Empty
                    End If
                End If
            Else
                objBuiltinReportsdata.lblFilter.Text = "Filter: Not Applied"
            End If

            objBuiltinReportsdata.Show()
            DisplayAppPoolPropertiesforBuiltinReports = True

        Catch ex As Exception
            ' Clears the database reference and restores the cursor here too; the Finally block
            ' repeats both steps on every path.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ApplicationPoolsReportsforBuiltinReports", MethodBase.GetCurrentMethod().Name, ex.Message)
            If Not db Is Nothing Then db = Nothing
            Cursor.Current = Cursors.Default
        Finally

            If Not db Is Nothing Then db = Nothing
            Cursor.Current = Cursors.Default
            If (Not activeChildForm Is Nothing) Then
                activeChildForm = Nothing
            End If

        End Try

    End Function


    ''' <summary>
    ''' Resolves one server and opens its report. When tblServerList is empty the user is prompted
    ''' for a server. Otherwise query is run against mdbName, and only the first column of the first
    ''' row is used, unless SelectedServerinConnectServer is set, in which case that value wins.
    ''' </summary>
    Public Sub CollectBuiltinReportServers(ByVal query As String, ByVal mdbName As String, ByVal selectedTab As String, ByVal fieldName As String)
        Dim dataAdapater As OleDbDataAdapter = Nothing
        Dim odbConnection As OleDbConnection = Nothing
        dataAdapater = Nothing
        Dim dbName As String = String.Empty
        Dim dataSet1 As DataSet = Nothing
        Dim db As DataBase = New DataBase
        Dim column As Object
        ' Set to True for the whole call and reset in Finally, so other code can tell a built-in
        ' report is being collected.
        IsBuiltinReportsSelected = True
        Dim CurrrentAppPath As String = Product.GetApplicationStartupPath
        Dim appPath As Object
        Dim serverCollection As String
        Dim objConnectServer As ConnectServer

        ' Trimming the trailing backslash avoids a doubled separator: both "C:\App\" and "C:\App"
        ' give "C:\App\" followed by mdbName.
        dbName = CurrrentAppPath.TrimEnd("\") + "\" + mdbName

        Try
            ' With no stored servers, the modal ConnectServer dialog supplies the server and the
            ' report is shown at once. Exit Sub still runs the Finally block, which closes a
            ' connection that was never opened.
            If db.NumberOfRecords("select count(*) from tblServerList", "IISGlobalDatabase.mdb") = 0 Then
                objConnectServer = New ConnectServer()
                objConnectServer.ShowDialog()
                objConnectServer.BringToFront()
                _serverName = objConnectServer._serverName
                serverCollection = _serverName
                DisplayAppPoolPropertiesforBuiltinReports(selectedTab, serverCollection, fieldName)
                objConnectServer = Nothing
                Exit Sub
            End If

            If db.OpenConnection(odbConnection, dbName) = True Then
                dataAdapater = New OleDbDataAdapter(query, odbConnection)
                dataSet1 = New DataSet
                dataAdapater.Fill(dataSet1, "ResultTable")
                ' Both loops exit after their first pass, so at most one report is displayed. An
                ' empty result table displays nothing.
                For Each appPath In dataSet1.Tables(0).Rows
                    For Each column In dataSet1.Tables(0).Columns
                        If SelectedServerinConnectServer = "" Then
                            serverCollection = appPath(column)
                        Else
                            serverCollection = SelectedServerinConnectServer
                        End If
                        ' All four known tabs make the same call; any other tab name displays
                        ' nothing.
                        Select Case selectedTab
                            Case "Recycling"
                                DisplayAppPoolPropertiesforBuiltinReports(selectedTab, serverCollection, fieldName)

                            Case "CPU"
                                DisplayAppPoolPropertiesforBuiltinReports(selectedTab, serverCollection, fieldName)

                            Case "Process Model"
                                DisplayAppPoolPropertiesforBuiltinReports(selectedTab, serverCollection, fieldName)

                            Case "Rapid Fail Protection"

                                DisplayAppPoolPropertiesforBuiltinReports(selectedTab, serverCollection, fieldName)
                        End Select
                        Exit For
                    Next
                    Exit For
                Next

            End If
        Catch ex As Exception
            ' LockWindowUpdate(0) releases any window-drawing lock, so the UI can repaint after a
            ' failure.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("CollectServers for Built-in Reports", ex.Message)

            LockWindowUpdate(0)
        Finally
            ' Runs on every path: it closes the connection, clears the flag set at entry, and
            ' disposes the adapter and dataset only if they were created.
            db.CloseConnection(odbConnection)
            IsBuiltinReportsSelected = False
            If Not (dataAdapater Is Nothing) Then
                dataAdapater.Dispose()
                dataAdapater = Nothing
            End If
            If Not (dataSet1 Is Nothing) Then
                dataSet1.Dispose()
                dataSet1 = Nothing
            End If
        End Try
    End Sub
End Class

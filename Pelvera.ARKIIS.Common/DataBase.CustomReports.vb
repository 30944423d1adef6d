Option Strict Off
Option Explicit On
Imports Pelvera.Office.Application.Logging
Imports System.Data.OleDb
Imports System.Text
Imports System.Windows.Forms
Imports System.Drawing
Partial Public Class DataBase
    Implements IDisposable
#Region "Global Variables"
#End Region
#Region "Functions and Subs"
#Region "Database Normalization"
    '''<summary>
    ''' To delete the table
    '''</summary>
    Public Sub DeleteTable(ByVal query As String, ByVal mdbName As String)
        ' Runs the given statement against the database file mdbName in the application folder,
        ' and only when OpenConnection returns True. A failure of the statement itself is logged
        ' with fixed text and swallowed, so the caller never gets an exception from it. Failures
        ' around it, such as opening the connection, go to the outer handler, which also only
        ' logs.
        Dim cnDeleteTable As Object
        cnDeleteTable = Nothing
        Dim cmd As New OleDbCommand
        Try
            If OpenConnection(cnDeleteTable, _applicationPath & "\" & mdbName) = True Then
                cmd.Connection = cnDeleteTable
                cmd.CommandText = query
                Try
                    ' Any exception here is logged with a constant message and not rethrown, so
                    ' control goes on to Finally as on a normal exit.
                    cmd.ExecuteNonQuery()
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", "DeleteTable", "Table Already Deleted [Error message: " & 0 & "]")
                End Try
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            ' Finally runs after this handler too and repeats the same cleanup. The exception is
            ' not rethrown, so the caller gets no sign that anything failed.
            CloseConnection(cnDeleteTable)
            cnDeleteTable = Nothing
            cmd.Dispose()
            cmd = Nothing
        Finally
            CloseConnection(cnDeleteTable)
            cmd.Dispose()
            cmd = Nothing
            cnDeleteTable = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Builds the data table for a custom report from the comma-separated default field list and
    ''' the custom field names in the list box. When isEditReports is True, the old table is dropped
    ''' first. Every field becomes a Text (255) column, and a final [Last Scanned Date] DateTime
    ''' column follows them. In edit mode the same ordered field list is then written into every
    ''' saved filter of the report, and its quick filter row is deleted. Any exception is logged and
    ''' rethrown.
    ''' </summary>
    Public Function CreateCustomReportTable(ByVal customReportName As String, ByVal defaultFields As String, ByVal lstCsutomFields As ListBox, ByVal mdbName As String, ByVal isEditReports As Boolean)
        Dim cmd As New OleDbCommand
        Dim cnCreateTable As Object
        cnCreateTable = Nothing
        Dim cmdDefault As OleDbDataAdapter
        cmdDefault = New OleDbDataAdapter
        Dim arryDefaultFields() As String
        arryDefaultFields = Nothing
        Dim defaultSelectedFields As StringBuilder
        defaultSelectedFields = New StringBuilder()
        Dim defaultSelectedFieldsString As String
        defaultSelectedFieldsString = String.Empty
        Dim customSelectedFields As String
        customSelectedFields = String.Empty
        Dim reportTableName As String
        reportTableName = String.Empty

        Dim customSelectedFieldsCollection As StringBuilder
        customSelectedFieldsCollection = New StringBuilder()
        Dim customSelectedFieldsStr As String
        customSelectedFieldsStr = String.Empty

        Dim editCustomString As StringBuilder
        editCustomString = New StringBuilder
        Dim filedsToUpdate As String
        filedsToUpdate = String.Empty
        Try
            ' Split keeps empty entries, so "Name,,Owner" gives three entries with an empty middle
            ' one, which the loop below skips.
            arryDefaultFields = Split(defaultFields.ToString(), ",")
            If OpenConnection(cnCreateTable, _applicationPath & "\" & mdbName) = True Then
                If isEditReports = True Then
                    cmd.Connection = cnCreateTable
                    ' Table name rule shared by the methods here: trim, turn spaces into
                    ' underscores, then add the tblData_ prefix, so " Asset List " gives
                    ' [tblData_Asset_List]. If that table does not exist, DROP throws, and the
                    ' outer handler logs and rethrows, so no new table is created.
                    reportTableName = customReportName.Trim()
                    reportTableName = reportTableName.Replace(" ", "_")
                    cmd.CommandText = "DROP TABLE " & BracketIdentifier("tblData_" & reportTableName.Trim())
                    cmd.ExecuteNonQuery()
                End If
                ' Each non-empty field adds "[field] Text (255), " to the definition builder and,
                ' in edit mode, "[field], " to the filter field list.
                For Each defaultField As String In arryDefaultFields
                    If defaultField <> String.Empty Then
                        defaultSelectedFields.Append(BracketIdentifier(defaultField) & " Text (255), ")
                        If isEditReports = True Then
                            editCustomString.Append(BracketIdentifier(defaultField) & ", ")
                        End If

                    End If
                    ' This is recomputed on every pass by cutting the text at its last comma,
                    ' which drops the trailing ", ". Name,Owner gives "[Name] Text (255), [Owner]
                    ' Text (255)". Trim runs before Substring, but the cut is still right, because
                    ' trimming removes only the space after that comma and leaves its index
                    ' unchanged.
                    defaultSelectedFieldsString = defaultSelectedFields.ToString().Trim().Substring(0, defaultSelectedFields.ToString().LastIndexOf(","))
                    If isEditReports = True Then
                        filedsToUpdate = editCustomString.ToString().Trim().Substring(0, editCustomString.ToString().LastIndexOf(","))
                    End If
                Next
                ' The builder is emptied and reused, so the custom fields' definitions are
                ' collected apart from the defaults into customSelectedFields, with the same
                ' trailing-comma cut on each pass.
                defaultSelectedFields = New StringBuilder()
                For Each customField As String In lstCsutomFields.Items
                    If customField <> String.Empty Then
                        defaultSelectedFields.Append(BracketIdentifier(customField) & " Text (255), ")
                        If isEditReports = True Then
                            customSelectedFieldsCollection.Append(BracketIdentifier(customField) & ", ")
                        End If

                    End If
                    customSelectedFields = defaultSelectedFields.ToString().Trim().Substring(0, defaultSelectedFields.ToString().LastIndexOf(","))
                    If isEditReports = True Then
                        customSelectedFieldsStr = customSelectedFieldsCollection.ToString().Trim().Substring(0, customSelectedFieldsCollection.ToString().LastIndexOf(","))
                    End If
                Next
                cmd.Connection = cnCreateTable
                reportTableName = customReportName.Trim()
                reportTableName = reportTableName.Replace(" ", "_")
                ' Column order is defaults, then custom fields, then [Last Scanned Date].
                ' InsertValues maps values to columns by position in this order. The custom part
                ' and its leading comma are left out when there are no custom fields. Defaults
                ' Name,Owner with custom Color give CREATE TABLE [tblData_Asset_List]([Name] Text
                ' (255), [Owner] Text (255),[Color] Text (255),[Last Scanned Date] DateTime).
                cmd.CommandText = "CREATE TABLE " & BracketIdentifier("tblData_" & reportTableName.Trim()) & "(" & defaultSelectedFieldsString & If(customSelectedFields <> String.Empty, "," & customSelectedFields, "") & ",[Last Scanned Date] DateTime)"
                cmd.ExecuteNonQuery()
            End If
            If isEditReports = True Then
                ' The new column list, in table order and ending with [Last Scanned Date],
                ' replaces the Field value of every saved filter of this report in
                ' SavedFilters.src, and their stored conditions are removed. This file name is
                ' fixed here and is not taken from mdbName.
                UpdateFilter(customReportName.Trim(), ReportTypeEnum.ReportTypeCustomReport, filedsToUpdate & If(customSelectedFieldsStr <> String.Empty, ", " & customSelectedFieldsStr, "") & ", [Last Scanned Date]", "SavedFilters.src")
                Dim quickFilterApplied As Boolean = False
                ' The delete below runs only when quickFilterApplied is True after this call. The
                ' quick filter row is removed from the global database, not from mdbName.
                IsQuickFilterApplied(customReportName.Trim(), ReportTypeEnum.ReportTypeCustomReport, quickFilterApplied, "")
                If quickFilterApplied = True Then
                    DeleteRecord("Delete * from tblQuickAndAdvancedFilter where [Report ID] = " & Quotes(customReportName.Trim()) & " AND [Report Type] = " & Quotes(ReportTypeEnum.ReportTypeCustomReport), _globalDatabase, "")
                End If
            End If
        Catch ex As Exception
            ' Logs and rethrows, so the caller sees failures such as a DROP of a missing table or
            ' a bracket in a field name rejected by BracketIdentifier. Finally still runs and
            ' closes the connection again.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            CloseConnection(cnCreateTable)
            Throw
        Finally
            CloseConnection(cnCreateTable)
            arryDefaultFields = Nothing
            defaultFields = Nothing
            defaultSelectedFields = Nothing
            customSelectedFieldsCollection = Nothing
            customSelectedFieldsStr = String.Empty
            editCustomString = Nothing
            filedsToUpdate = String.Empty
            If Not cmdDefault Is Nothing Then
                cmdDefault.Dispose()
            End If
            cmdDefault = Nothing
            cmd = Nothing
            cnCreateTable = Nothing
        End Try
    End Function
    ''' <summary>
    ''' For report reportID of type reportType, reads each distinct saved filter name from the
    ''' column list table, deletes that filter's conditions, and sets its Field column to
    ''' updateFields. reportType goes into the SQL without quotes and is compared as it stands,
    ''' while IDs and names go through Quotes. Errors are logged, not rethrown, so an edit that
    ''' calls this carries on even if the filters were not updated.
    ''' </summary>
    Public Sub UpdateFilter(ByVal reportID As String, ByVal reportType As String, ByVal updateFields As String, ByVal mdbName As String)
        Dim drfilters As OleDbDataReader
        drfilters = Nothing
        Dim cmdfilters As OleDbCommand
        cmdfilters = Nothing
        Dim cnUpdate As Object
        cnUpdate = Nothing
        Dim filterName As String
        filterName = String.Empty
        Dim cmdUpdateFilter As OleDbDataAdapter
        cmdUpdateFilter = New OleDbDataAdapter
        Try
            If OpenConnection(cnUpdate, _applicationPath & "\" & mdbName) = True Then
                cmdfilters = New OleDbCommand("Select distinct [Filter Name] from tblsavedfiltercolumnslist where [Report ID] = " + Quotes(reportID) + " AND [Report Type] = " + reportType, cnUpdate)
                drfilters = cmdfilters.ExecuteReader
                If drfilters.HasRows Then
                    ' For every filter name read, its conditions are removed before its field list
                    ' is replaced, so no condition stays tied to the old column list.
                    While drfilters.Read()
                        filterName = drfilters.GetString(0)
                        cmdfilters = New OleDbCommand("Delete * from tblsavedfilterconditions where [Filter Name] = " + Quotes(filterName.Trim()) + " AND [Report ID] = " + Quotes(reportID) + " AND [Report Type] = " + reportType, cnUpdate)
                        cmdfilters.ExecuteNonQuery()
                        cmdUpdateFilter.UpdateCommand = New OleDbCommand("UPDATE tblsavedfiltercolumnslist SET [Field] = " & Quotes(updateFields) & " WHERE [Filter Name] = " & Quotes(filterName) & " AND [Report ID] = " & Quotes(reportID) & " AND [Report Type] = " & reportType, cnUpdate)
                        cmdUpdateFilter.UpdateCommand.Parameters.Add("@Field", OleDbType.VarChar, 1024, "Field").Value = updateFields
                        cmdUpdateFilter.UpdateCommand.ExecuteNonQuery()
                    End While
                End If
                ' This cleanup runs only on the success path, after the connection opened. The
                ' Catch repeats it for failures, since there is no Finally.
                If Not cmdUpdateFilter Is Nothing Then
                    cmdUpdateFilter.Dispose()
                    cmdUpdateFilter = Nothing
                End If
                CloseConnection(cnUpdate)
                cmdfilters.Dispose()
                cmdfilters = Nothing
                drfilters = Nothing
                cnUpdate = Nothing
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            If Not cmdUpdateFilter Is Nothing Then
                cmdUpdateFilter.Dispose()
                cmdUpdateFilter = Nothing
            End If
            CloseConnection(cnUpdate)
            If Not cmdfilters Is Nothing Then
                cmdfilters.Dispose()
            End If
            cmdfilters = Nothing
            drfilters = Nothing
            cnUpdate = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Deletes the report's row from tblCustomReports in the global database, matched by trimmed
    ''' name. The list view is not cleared here. The red placeholder is added only if the list has
    ''' no items at the time of the check, so it shows only when the report's item was removed
    ''' before this call.
    ''' </summary>
    Public Sub DeleteCustomReportsinListView(ByVal customreportName As String, ByVal customReportDescription As String, ByVal mdbName As String, ByVal lstCustomView As ListView)
        Dim customreportInsert As ListViewItem
        customreportInsert = Nothing
        Try
            DeleteRecord("Delete * from tblCustomReports where [Custom Report Name] = " + Quotes(customreportName.Trim()), _globalDatabase, "")
            If lstCustomView.Items.Count = 0 Then
                customreportInsert = New ListViewItem(New String() {"No reports configured. Please click New to create a custom report."})
                lstCustomView.Items.AddRange(New ListViewItem() {customreportInsert})
                customreportInsert.ForeColor = Color.Red
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            customreportInsert = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Fills the list view from query, reading column 0 as the report name and column 1 as the
    ''' description, both as strings, then selects the first item. With no rows, the list is
    ''' replaced by one red placeholder item. If the connection does not open, the list is left
    ''' unchanged. A null in either column makes GetString throw; this is logged and leaves the list
    ''' holding the rows read so far.
    ''' </summary>
    Public Sub LoadCustomReportsinListView(ByVal query As String, ByVal mdbName As String, ByVal lstCustomView As ListView)
        Dim cnCustomReports As Object
        cnCustomReports = Nothing
        Dim customReportDataReader As OleDbDataReader
        Dim oleDbCmdCustomReports As OleDbCommand
        Dim message As String
        message = String.Empty
        Dim customReportDescription As String
        customReportDescription = String.Empty
        Dim customreportInsert As ListViewItem
        Try
            If OpenConnection(cnCustomReports, _applicationPath & "\" & mdbName) = True Then
                oleDbCmdCustomReports = New OleDbCommand(query, cnCustomReports)
                customReportDataReader = oleDbCmdCustomReports.ExecuteReader()
                If customReportDataReader.HasRows = True Then
                    lstCustomView.Items.Clear()
                    While customReportDataReader.Read
                        message = customReportDataReader.GetString(0)
                        customReportDescription = customReportDataReader.GetString(1)
                        customreportInsert = New ListViewItem(New String() {message, customReportDescription})
                        lstCustomView.Items.AddRange(New ListViewItem() {customreportInsert})
                        ' The "report" key names an image in the list view's image list; with no
                        ' matching entry the item shows no icon.
                        customreportInsert.ImageKey = "report"
                    End While
                    If lstCustomView.Items.Count <> 0 Then
                        lstCustomView.Items.Item(0).Selected = True
                    End If
                Else
                    lstCustomView.Items.Clear()
                    message = "No reports configured. Click New to create a custom report."
                    customreportInsert = New ListViewItem(New String() {message})
                    lstCustomView.Items.AddRange(New ListViewItem() {customreportInsert})
                    customreportInsert.ForeColor = Color.Red
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            CloseConnection(cnCustomReports)
            customReportDataReader = Nothing
            oleDbCmdCustomReports = Nothing
            cnCustomReports = Nothing
            customreportInsert = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' For each field name returned by query, adds an editable drop-down column whose choices are
    ''' that field's values from tblCustomFields, then adds a read-only Last Scanned Date text
    ''' column. When iseditCustomReports is True, each column is filled from the report's existing
    ''' data table right after it is added. Errors are only logged, and columns added before a
    ''' failure stay in the grid.
    ''' </summary>
    Public Function CreateComboBoxColumn(ByVal query As String, ByVal mdbName As String, ByVal dataGrid As DataGridView, Optional ByVal iseditCustomReports As Boolean = False, Optional ByVal customReportName As String = "")
        Dim cnCreateCombo As Object
        cnCreateCombo = Nothing
        Dim drCombo As OleDbDataReader
        Dim strCmdCombo As OleDbCommand
        Dim customField As String
        customField = String.Empty
        Dim comboBoxCommon As DataGridViewComboBoxColumn
        comboBoxCommon = New DataGridViewComboBoxColumn()
        Dim lastScannedDateColumn As New DataGridViewTextBoxColumn()
        Try
            If OpenConnection(cnCreateCombo, _applicationPath & "\" & mdbName) = True Then
                strCmdCombo = New OleDbCommand(query, cnCreateCombo)
                drCombo = strCmdCombo.ExecuteReader
                If drCombo.HasRows Then
                    While drCombo.Read
                        customField = drCombo.GetString(0).Trim()
                        comboBoxCommon = New DataGridViewComboBoxColumn()
                        ' Reuses the open connection. The returned column already holds the
                        ' allowed values; header, style and editability are set on it afterwards.
                        ' The header text is also the data-table column that
                        ' LoadValuestoComboBoxColumn selects.
                        comboBoxCommon = RetrieveAlternativeTitles(customField, cnCreateCombo)
                        With comboBoxCommon
                            .HeaderText = customField.ToString()
                            .FlatStyle = FlatStyle.Popup
                            .ReadOnly = False
                        End With
                        dataGrid.Columns.AddRange(New DataGridViewColumn() {comboBoxCommon})
                        If iseditCustomReports = True Then
                            ' Loading waits until the column is in the grid, because Index is -1
                            ' before that. The grid must already have at least as many rows as the
                            ' table; otherwise the loader throws on the first missing row and logs
                            ' it.
                            LoadValuestoComboBoxColumn(dataGrid, comboBoxCommon.HeaderText, comboBoxCommon.Index, customReportName)
                        End If
                    End While
                End If
                With lastScannedDateColumn
                    .HeaderText = "Last Scanned Date"
                    .ReadOnly = True
                End With
                ' Added last, matching the final [Last Scanned Date] column of the table built by
                ' CreateCustomReportTable.
                dataGrid.Columns.AddRange(New DataGridViewColumn() {lastScannedDateColumn})
                If iseditCustomReports = True Then
                    LoadValuestoComboBoxColumn(dataGrid, lastScannedDateColumn.HeaderText, lastScannedDateColumn.Index, customReportName)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            CloseConnection(cnCreateCombo)
            drCombo = Nothing
            strCmdCombo = Nothing
            comboBoxCommon = Nothing
            cnCreateCombo = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Copies one column of the report table in the global database into grid column columnIndex.
    ''' The n-th record read goes to grid row n, so rows are matched only by position. Errors,
    ''' including a missing grid row, are logged and end the load for this column.
    ''' </summary>
    Public Sub LoadValuestoComboBoxColumn(ByVal dataGridCommon As DataGridView, ByVal columnHeader As String, ByVal columnIndex As Short, ByVal customReportName As String)
        Dim cnLoadValue As Object
        cnLoadValue = Nothing
        Dim strCmdloadvalue As OleDbCommand
        strCmdloadvalue = New OleDbCommand
        Dim drCommon As OleDbDataReader
        Dim index As Integer
        Dim reportTableName As String
        reportTableName = String.Empty
        Try
            If OpenConnection(cnLoadValue, _applicationPath & "\" & _globalDatabase) = True Then
                strCmdloadvalue.Connection = cnLoadValue
                reportTableName = customReportName.Trim()
                reportTableName = reportTableName.Replace(" ", "_")
                strCmdloadvalue.CommandText = "Select " + BracketIdentifier(columnHeader) + " from " & BracketIdentifier("tblData_" & reportTableName.Trim())
                drCommon = strCmdloadvalue.ExecuteReader
                If drCommon.HasRows Then
                    index = 0
                    While drCommon.Read()
                        If (columnHeader.Trim() = "Last Scanned Date") Then
                            ' The date column takes the DateTime as it is. GetDateTime throws on a
                            ' null, which ends this column's load with a logged error.
                            dataGridCommon.Rows(index).Cells(columnIndex).Value = drCommon.GetDateTime(0)
                        Else
                            ' A drop-down cell is set only to a non-blank value found among its
                            ' items. A stored Red shows only if the column lists Red; any other
                            ' value leaves the cell empty, so the grid is never given a value it
                            ' cannot show.
                            If drCommon.GetString(0).Trim() <> String.Empty Then
                                With CType(dataGridCommon.Rows(index).Cells(columnIndex), DataGridViewComboBoxCell).Items()
                                    If .Contains(drCommon.GetString(0)) Then
                                        dataGridCommon.Rows(index).Cells(columnIndex).Value = drCommon.GetString(0)
                                    End If
                                End With
                            End If
                        End If
                        ' The row index moves on for every record, including skipped ones, which
                        ' keeps the positional match.
                        index = index + 1
                    End While
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            CloseConnection(cnLoadValue)
            drCommon = Nothing
            cnLoadValue = Nothing
            strCmdloadvalue = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Removes all filter data for a report: first the quick/advanced filter row in the global
    ''' database, then saved filters, their column lists and their conditions in the filter
    ''' database. reportType is quoted only in the first delete. If a DeleteRecord call throws, the
    ''' later deletes are skipped and the error is only logged.
    ''' </summary>
    Public Sub DeleteFilterCriteria(ByVal reportType As String, ByVal reportID As String)
        Try
            DeleteRecord("Delete * from tblQuickAndAdvancedFilter where [Report Type] = " + Quotes(reportType) + " AND [Report ID] = " + Quotes(reportID), _globalDatabase, "")
            DeleteRecord("Delete * from tblsavedFilters where [Report Type] = " + reportType + " AND [Report ID] = " + Quotes(reportID), _filterDatabase, "")
            DeleteRecord("Delete * from  tblsavedFilterColumnsList where [Report Type] = " + reportType + " AND [Report ID] = " + Quotes(reportID), _filterDatabase, "")
            DeleteRecord("Delete * from   tblsavedFilterConditions where [Report Type] = " + reportType + " AND [Report ID] = " + Quotes(reportID), _filterDatabase, "")
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub
    Public Function RetrieveAlternativeTitles(ByVal customFieldName As String, ByVal objCn As Object) As DataGridViewComboBoxColumn
        ' Finds every stored value of the named custom field in tblCustomFields and returns them
        ' as the item list of a new combo-box column, using the caller's open connection.
        RetrieveAlternativeTitles = Populate("SELECT [Custom Field Value] FROM tblCustomFields where [Custom Field Name] = " + Quotes(customFieldName), objCn)
    End Function
    ''' <summary>
    ''' Runs sqlCommand on the given open connection and adds the first column of each row, read as
    ''' a string, to a new combo-box column's items. On any error, including a null value, it logs
    ''' and returns the column with the items added so far.
    ''' </summary>
    Public Function Populate(ByVal sqlCommand As String, ByVal objCn As Object) As DataGridViewComboBoxColumn
        Dim objCmd As OleDbCommand
        objCmd = New OleDbCommand(sqlCommand, objCn)
        Dim drTable As OleDbDataReader
        Dim alternativeTitleCollection As DataGridViewComboBoxColumn
        alternativeTitleCollection = New DataGridViewComboBoxColumn()
        Try
            drTable = objCmd.ExecuteReader
            If drTable.HasRows Then
                While drTable.Read
                    alternativeTitleCollection.Items.Add(drTable.GetString(0))
                End While
            End If
            Populate = alternativeTitleCollection
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            Populate = alternativeTitleCollection
        Finally
            ' Closing the reader leaves the caller's connection free for its next command. Setting
            ' objCn and alternativeTitleCollection to Nothing clears only the local variables: the
            ' caller's connection stays open, and the column already assigned as the return value
            ' is still returned.
            If Not drTable Is Nothing Then
                drTable.Close()
            End If
            objCmd = Nothing
            drTable = Nothing
            alternativeTitleCollection = Nothing
            objCn = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Appends rows to the report's table in the global database. With isSchedule False the rows
    ''' come from the grid's cells. With isSchedule True they come from dataQuery run against the
    ''' database at dataCollectionPath, a full path not joined to the application folder. In both
    ''' modes values are matched to the table's columns by position, and every INSERT is built as
    ''' literal SQL text. Any error is logged and stops further inserts; rows already inserted stay.
    ''' </summary>
    Public Sub InsertValues(ByVal customReportName As String, ByVal dataGrid As DataGridView, Optional ByVal isSchedule As Boolean = False, Optional ByVal dataCollectionPath As String = "", Optional ByVal dataQuery As String = "")
        Dim cnInsertValues As Object
        cnInsertValues = Nothing
        Dim columnCollection() As Object
        columnCollection = Nothing
        Dim columns As String
        Dim rowValues As StringBuilder
        Dim arrColumns As String()
        arrColumns = Nothing
        Dim cmdDefault As OleDbDataAdapter
        cmdDefault = New OleDbDataAdapter
        Dim strColumn As StringBuilder
        strColumn = New StringBuilder()
        columns = String.Empty
        Dim values As String
        values = String.Empty
        Dim getValuesfromDataGrid As String
        getValuesfromDataGrid = String.Empty
        Dim dateTimeValues As Date
        ' The date part of every generated Last Scanned Date comes from this moment; the time part
        ' is read again with Now for each row.
        dateTimeValues = Now
        Dim reportTableName As String
        reportTableName = String.Empty
        reportTableName = customReportName.Trim()
        reportTableName = reportTableName.Replace(" ", "_")
        Dim customTableName As String
        customTableName = "tblData_" & reportTableName.Trim()
        Try
            ' The 1=2 condition makes the query return no rows, so only its column layout reaches
            ' GetFieldsCollection; the result is then used as the list of column names.
            GetFieldsCollection("Select * from " & BracketIdentifier(customTableName) & " where 1=2", _globalDatabase, columnCollection)
            ' Under Option Strict Off this cast succeeds only if the array is a String array at
            ' run time. Otherwise the exception is logged and nothing is inserted.
            arrColumns = CType(columnCollection, String())
            If OpenConnection(cnInsertValues, _applicationPath & "\" & _globalDatabase) = True Then
                If Not arrColumns Is Nothing Then
                    For Each column As String In arrColumns
                        strColumn.Append(BracketIdentifier(column) & ",")
                    Next
                    columns = strColumn.ToString()
                    ' Builds text such as "[Name],[Owner],[Last Scanned Date]" and drops the final
                    ' comma. If no column list came back, columns stays empty.
                    columns = columns.Substring(0, columns.LastIndexOf(","))
                End If
                If isSchedule = False Then
                    For Each row As DataGridViewRow In dataGrid.Rows
                        rowValues = New StringBuilder()
                        ' Cell i goes to table column i, so the grid's columns must be in the
                        ' table's order. An empty Last Scanned Date cell gets the current date as
                        ' MM/dd/yyyy plus the time as h:m:s tt, so five seconds after 1:02 in the
                        ' afternoon gives 1:2:5 PM. Other empty cells become ''.
                        For index As Short = 0 To CType(row.Cells.Count - 1, Short)
                            If row.Cells(index).Value Is Nothing Then
                                If dataGrid.Columns(index).HeaderText = "Last Scanned Date" Then
                                    getValuesfromDataGrid = dateTimeValues.ToString("MM/dd/yyyy") & " " & Now.ToString("h:m:s tt")
                                Else
                                    getValuesfromDataGrid = String.Empty
                                End If
                            Else
                                If dataGrid.Columns(index).HeaderText = "Last Scanned Date" Then
                                    getValuesfromDataGrid = row.Cells(index).FormattedValue.ToString()
                                Else
                                    getValuesfromDataGrid = row.Cells(index).FormattedValue.ToString()
                                End If
                            End If
                            ' Every value, dates included, is wrapped in single quotes with inner
                            ' quotes doubled, so O'Brien becomes 'O''Brien'.
                            rowValues.Append("'" & getValuesfromDataGrid.Replace("'", "''") & "'" & ",")
                        Next
                        values = rowValues.ToString()
                        ' Trimming first does not move the last comma, because the text ends with
                        ' that comma.
                        values = values.Trim().Substring(0, values.Trim().LastIndexOf(","))
                        cmdDefault.InsertCommand = New OleDbCommand("INSERT INTO " & BracketIdentifier(customTableName) & "(" & columns & ") VALUES (" & values & ")", cnInsertValues)
                        cmdDefault.InsertCommand.ExecuteNonQuery()
                        rowValues = Nothing
                        values = String.Empty
                    Next
                    If Not (cmdDefault.InsertCommand Is Nothing) Then
                        cmdDefault.InsertCommand.Dispose()
                        cmdDefault.InsertCommand = Nothing
                        cmdDefault.Dispose()
                        cmdDefault = Nothing
                    End If
                Else
                    Dim drInsert As OleDbDataReader
                    drInsert = Nothing
                    Dim cnDataCollection As Object
                    cnDataCollection = Nothing
                    Dim cmdinsert As OleDbCommand
                    cmdinsert = Nothing
                    Try
                    ' The source connection is closed by the inner Finally. An exception still
                    ' reaches the outer handler, which logs it and closes the main connection.
                    If OpenConnection(cnDataCollection, dataCollectionPath) = True Then
                        cmdinsert = New OleDbCommand(dataQuery, cnDataCollection)
                        drInsert = cmdinsert.ExecuteReader()
                        If drInsert.HasRows Then
                            While drInsert.Read()
                                rowValues = New StringBuilder()
                                Dim columnCount As Short
                                columnCount = 0
                                ' Walks the table's columns in order while taking source fields by
                                ' position. Double fields are written unquoted through CStr; all
                                ' other types become quoted text with quotes doubled. Once the
                                ' source runs out of fields, the remaining columns get '', except
                                ' Last Scanned Date, which gets the current date and time. Table
                                ' [Name],[Size],[Last Scanned Date] with source row PC1, 12.5
                                ' gives 'PC1',12.5,'<current date and time>'.
                                For Each column As String In arrColumns
                                    If columnCount <= (drInsert.FieldCount - 1) Then
                                        If drInsert.GetFieldType(columnCount).ToString() = "System.Double" Then
                                            getValuesfromDataGrid = CStr(drInsert.GetDouble(columnCount))
                                            rowValues.Append(getValuesfromDataGrid & ",")
                                        Else
                                            getValuesfromDataGrid = Convert.ToString(drInsert.GetValue(columnCount))
                                            rowValues.Append("'" & getValuesfromDataGrid.Replace("'", "''") & "'" & ",")
                                        End If
                                        columnCount = columnCount + 1
                                    Else
                                        If column = "Last Scanned Date" Then
                                            getValuesfromDataGrid = dateTimeValues.ToString("MM/dd/yyyy") & " " & Now.ToString("h:m:s tt")
                                        Else
                                            getValuesfromDataGrid = String.Empty
                                        End If
                                        rowValues.Append("'" & getValuesfromDataGrid & "'" & ",")
                                    End If
                                Next
                                values = rowValues.ToString()
                                values = values.Trim().Substring(0, values.Trim().LastIndexOf(","))
                                cmdDefault.InsertCommand = New OleDbCommand("INSERT INTO " & BracketIdentifier(customTableName) & "(" & columns & ") VALUES (" & values & ")", cnInsertValues)
                                cmdDefault.InsertCommand.ExecuteNonQuery()
                                rowValues = Nothing
                                values = String.Empty
                            End While
                            ' With no source rows this block is never reached and nothing is
                            ' inserted.
                            If Not (cmdDefault.InsertCommand Is Nothing) Then
                                cmdDefault.InsertCommand.Dispose()
                                cmdDefault.InsertCommand = Nothing
                                cmdDefault.Dispose()
                                cmdDefault = Nothing
                            End If
                        End If
                        drInsert = Nothing
                        cmdinsert = Nothing
                    End If
                    Finally
                        CloseConnection(cnDataCollection)
                    End Try
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            ' Runs whether or not an insert failed, so the global-database connection is closed in
            ' every case.
            CloseConnection(cnInsertValues)
            cnInsertValues = Nothing
            strColumn = Nothing
            rowValues = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Wraps a table or column name in square brackets for the SQL built here, so Last Scanned Date
    ''' becomes [Last Scanned Date]. A null name, or one that holds [ or ], throws
    ''' ArgumentException, because a bracket inside would end the delimited name early and let the
    ''' rest be read as SQL. An empty name is not rejected and gives [].
    ''' </summary>
    Private Shared Function BracketIdentifier(ByVal name As String) As String
        If name Is Nothing OrElse name.IndexOfAny(New Char() {"["c, "]"c}) >= 0 Then
            Throw New ArgumentException("Invalid object name: " & name)
        End If
        Return "[" & name & "]"
    End Function
#End Region
#End Region
End Class

' Keeps a per-category table of selected reports in the .mdb database and shows it in
' Filterdatagrid, where the user attaches filters to each report or views the selected items. The
' MainForm category flags pick the table in every method, and the same flags are always tested in
' the same order: web sites, virtual directories, applications, application pools, built-in, then
' custom. InsertSelectedReportValues writes one row with positional OleDb parameters and reloads
' and styles the grid. Filterdatagrid_CellContentClick reads that row back, splits its Report Name
' on "-" to rebuild the report parts, and opens frmPowerExportFilter or frmAddServer.
' ClearTableValues and ClearTableforTask empty the tables. The methods also share form-level
' state: Index, AllFields, IsCreateFilter, ReportID and objAddserver.
Imports System.Data.OleDb
Imports Pelvera.ARKIIS.Common
Imports Pelvera.Office.Application.Logging.ErrorLog
Imports System.Reflection

Partial Public Class frmPowerExport
    Inherits System.Windows.Forms.Form

    'FileName	: frmPowerExport.vb
    'Description: This module handles the power export actions
#Region "Declaration"

    'Variable Declaration

#End Region

#Region "Methods"


    'Eventname : InsertSelectedReportValues
    Private Sub InsertSelectedReportValues(ByVal reportName As String, ByVal serverName As String, ByVal websiteName As String, ByVal filter As String, ByVal filterNamebyEdit As String)
        Dim DatabasePath As String
        Dim databaseName As String
        ' The adapter only holds the InsertCommand below. Finally disposes it on every exit.
        Dim daPowerExport As New OleDbDataAdapter
        ' Starts as Nothing so that Finally closes the connection only if it was set by the time
        ' the method exits.
        Dim connection As OleDbConnection = Nothing
        Dim DB As New DataBase
        Dim Querystring As String = String.Empty
        Try
            Cursor.Current = Cursors.WaitCursor
            databaseName = "IISGlobalDatabase.mdb"
            ' TrimEnd("\") keeps exactly one separator. For example, "C:\App\" and "C:\App" both
            ' give "C:\App\IISGlobalDatabase.mdb".
            DatabasePath = Product.GetApplicationStartupPath().TrimEnd("\") & "\" & databaseName
            DB.OpenConnection(connection, DatabasePath)


            ' Backslashes become "-". For example, "Web Sites\Summary" becomes "Web
            ' Sites-Summary", which Filterdatagrid_CellContentClick later splits on "-" into
            ' separate fields.
            If reportName <> String.Empty Then
                If reportName.Contains("\") Then
                    reportName = Replace(reportName, "\", "-")
                End If
            End If

            Dim strReportType As String = String.Empty

            ' This runs before the category branches, so only the shortened name is stored for
            ' custom reports.
            If MainForm.IsCustomReports Then
                Dim ReportWithoutWhiteSpace As String = reportName.Trim()
                ' Keeps the second dash-separated part: " Custom - Sales " gives "Sales". A name
                ' with no "-" has no element 1, so the exception goes to Catch and no row is
                ' inserted.
                Dim Splitstring As String() = ReportWithoutWhiteSpace.Split("-")
                reportName = Splitstring(1).Trim()
            End If

            ' Only the first true flag is used. If no flag is set, nothing is inserted and
            ' Querystring stays empty for ReadRecord.
            If MainForm.IsWebSiteReports Then
                strReportType = "Web Sites Standard Reports"
                ' OleDb binds "?" placeholders by position, not by name, so the Parameters.Add
                ' order must match the column list. The "@..." names are only labels.
                daPowerExport.InsertCommand = New OleDbCommand("INSERT INTO [tblSelectedWebSitePowerReports]([Report Type],[Report Name],[Server Name],[Web Site Name],[Filter],[Filter Name]) VALUES (?,?,?,?,?,?)", connection)
                ' This Report Type text is stored in the row and compared word for word in
                ' Filterdatagrid_CellContentClick, so both places must use the same string.
                daPowerExport.InsertCommand.Parameters.Add("@Report Type", OleDbType.VarChar, 1024, "Report Type").Value = strReportType
                daPowerExport.InsertCommand.Parameters.Add("@Report Name", OleDbType.VarChar, 1024, "Report Name").Value = reportName
                daPowerExport.InsertCommand.Parameters.Add("@Server Name", OleDbType.VarChar, 1024, "Server Name").Value = serverName
                ' The name column always holds the literal "View". The grid styles it as a link,
                ' and clicking it opens frmAddServer instead of showing a stored name.
                daPowerExport.InsertCommand.Parameters.Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = "View"
                ' filter and filterNamebyEdit are stored as given. The click handler treats a
                ' Filter value of "None" as having no filter yet.
                daPowerExport.InsertCommand.Parameters.Add("@Filter", OleDbType.VarChar, 1024, "Filter").Value = filter
                daPowerExport.InsertCommand.Parameters.Add("@FilterName", OleDbType.VarChar, 1024, "FilterName").Value = filterNamebyEdit
                daPowerExport.InsertCommand.ExecuteNonQuery()
                Querystring = "Select * from tblSelectedWebSitePowerReports"
            ElseIf MainForm.IsVirtualDirectoryReports Then
                strReportType = "Virtual Directories Standard Reports"
                ' Same six-column layout as the web site branch, but the name column is Virtual
                ' Directory Name.
                daPowerExport.InsertCommand = New OleDbCommand("INSERT INTO [tblSelectedVirtualDirPowerReports]([Report Type],[Report Name],[Server Name],[Virtual Directory Name],[Filter],[Filter Name]) VALUES (?,?,?,?,?,?)", connection)
                daPowerExport.InsertCommand.Parameters.Add("@Report Type", OleDbType.VarChar, 1024, "Report Type").Value = strReportType
                daPowerExport.InsertCommand.Parameters.Add("@Report Name", OleDbType.VarChar, 1024, "Report Name").Value = reportName
                daPowerExport.InsertCommand.Parameters.Add("@Server Name", OleDbType.VarChar, 1024, "Server Name").Value = serverName
                daPowerExport.InsertCommand.Parameters.Add("@Virtual Directory Name", OleDbType.VarChar, 1024, "Virtual Directory Name").Value = "View"
                daPowerExport.InsertCommand.Parameters.Add("@Filter", OleDbType.VarChar, 1024, "Filter").Value = filter
                daPowerExport.InsertCommand.Parameters.Add("@FilterName", OleDbType.VarChar, 1024, "FilterName").Value = filterNamebyEdit
                daPowerExport.InsertCommand.ExecuteNonQuery()
                Querystring = "Select * from tblSelectedVirtualDirPowerReports"
            ElseIf MainForm.IsApplicationsReports Then
                strReportType = "Applications Standard Reports"
                ' Same layout, with Application Name as the name column.
                daPowerExport.InsertCommand = New OleDbCommand("INSERT INTO [tblSelectedApplicationsPowerReports]([Report Type],[Report Name],[Server Name],[Application Name],[Filter],[Filter Name]) VALUES (?,?,?,?,?,?)", connection)
                daPowerExport.InsertCommand.Parameters.Add("@Report Type", OleDbType.VarChar, 1024, "Report Type").Value = strReportType
                daPowerExport.InsertCommand.Parameters.Add("@Report Name", OleDbType.VarChar, 1024, "Report Name").Value = reportName
                daPowerExport.InsertCommand.Parameters.Add("@Server Name", OleDbType.VarChar, 1024, "Server Name").Value = serverName
                daPowerExport.InsertCommand.Parameters.Add("@Application Name", OleDbType.VarChar, 1024, "Application Name").Value = "View"
                daPowerExport.InsertCommand.Parameters.Add("@Filter", OleDbType.VarChar, 1024, "Filter").Value = filter
                daPowerExport.InsertCommand.Parameters.Add("@FilterName", OleDbType.VarChar, 1024, "FilterName").Value = filterNamebyEdit
                daPowerExport.InsertCommand.ExecuteNonQuery()
                Querystring = "Select * from tblSelectedApplicationsPowerReports"
            ElseIf MainForm.IsApplicationPoolReports Then
                strReportType = "Application Pool Standard Reports"
                ' Same layout, with Application Pool Name as the name column.
                daPowerExport.InsertCommand = New OleDbCommand("INSERT INTO [tblSelectedApplicationPoolPowerReports]([Report Type],[Report Name],[Server Name],[Application Pool Name],[Filter],[Filter Name]) VALUES (?,?,?,?,?,?)", connection)
                daPowerExport.InsertCommand.Parameters.Add("@Report Type", OleDbType.VarChar, 1024, "Report Type").Value = strReportType
                daPowerExport.InsertCommand.Parameters.Add("@Report Name", OleDbType.VarChar, 1024, "Report Name").Value = reportName
                daPowerExport.InsertCommand.Parameters.Add("@Server Name", OleDbType.VarChar, 1024, "Server Name").Value = serverName
                daPowerExport.InsertCommand.Parameters.Add("@Application Pool Name", OleDbType.VarChar, 1024, "Application Pool Name").Value = "View"
                daPowerExport.InsertCommand.Parameters.Add("@Filter", OleDbType.VarChar, 1024, "Filter").Value = filter
                daPowerExport.InsertCommand.Parameters.Add("@FilterName", OleDbType.VarChar, 1024, "FilterName").Value = filterNamebyEdit
                daPowerExport.InsertCommand.ExecuteNonQuery()
                Querystring = "Select * from tblSelectedApplicationPoolPowerReports"
            ElseIf MainForm.IsBuiltinPowerExport Then
                strReportType = "Built-in Reports"
                ' Built-in reports reuse the Web Site Name column, so the grid styling below
                ' targets that column for this category.
                daPowerExport.InsertCommand = New OleDbCommand("INSERT INTO [tblSelectedBuiltinPowerReports]([Report Type],[Report Name],[Server Name],[Web Site Name],[Filter],[Filter Name]) VALUES (?,?,?,?,?,?)", connection)
                daPowerExport.InsertCommand.Parameters.Add("@Report Type", OleDbType.VarChar, 1024, "Report Type").Value = strReportType
                daPowerExport.InsertCommand.Parameters.Add("@Report Name", OleDbType.VarChar, 1024, "Report Name").Value = reportName
                daPowerExport.InsertCommand.Parameters.Add("@Server Name", OleDbType.VarChar, 1024, "Server Name").Value = serverName
                daPowerExport.InsertCommand.Parameters.Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = "View"
                daPowerExport.InsertCommand.Parameters.Add("@Filter", OleDbType.VarChar, 1024, "Filter").Value = filter
                daPowerExport.InsertCommand.Parameters.Add("@FilterName", OleDbType.VarChar, 1024, "FilterName").Value = filterNamebyEdit
                daPowerExport.InsertCommand.ExecuteNonQuery()
                Querystring = "Select * from tblSelectedBuiltinPowerReports"
            ElseIf MainForm.IsCustomReports Then
                strReportType = "Custom Reports"
                ' The custom table has no name column, so only five placeholders are bound here.
                ' The grid styling below skips the name column for custom reports.
                daPowerExport.InsertCommand = New OleDbCommand("INSERT INTO [tblSelectedCustomPowerReports]([Report Type],[Report Name],[Server Name],[Filter],[Filter Name]) VALUES (?,?,?,?,?)", connection)
                daPowerExport.InsertCommand.Parameters.Add("@Report Type", OleDbType.VarChar, 1024, "Report Type").Value = strReportType
                daPowerExport.InsertCommand.Parameters.Add("@Report Name", OleDbType.VarChar, 1024, "Report Name").Value = reportName
                daPowerExport.InsertCommand.Parameters.Add("@Server Name", OleDbType.VarChar, 1024, "Server Name").Value = serverName
                daPowerExport.InsertCommand.Parameters.Add("@Filter", OleDbType.VarChar, 1024, "Filter").Value = filter
                daPowerExport.InsertCommand.Parameters.Add("@FilterName", OleDbType.VarChar, 1024, "FilterName").Value = filterNamebyEdit
                daPowerExport.InsertCommand.ExecuteNonQuery()
                Querystring = "Select * from tblSelectedCustomPowerReports"
            End If
            ' ReadRecord takes the database file name rather than this connection, so the
            ' connection is closed first. Finally also closes it when it is not Nothing.
            DB.CloseConnection(connection)
            'Assigning the datatble values to grid
            DB.ReadRecord(Querystring, Filterdatagrid, databaseName, True, False)

            'Changed fore color for Filtering and for Item Collection
            If MainForm.IsWebSiteReports Then
                ' Columns are looked up by name, so the table just read must contain this column
                ' or the lookup fails into Catch. Blue underlined text marks the cells that
                ' CellContentClick responds to.
                Filterdatagrid.Columns("Web Site Name").DefaultCellStyle.ForeColor = Color.Blue
                Filterdatagrid.Columns("Web Site Name").DefaultCellStyle.Font = New Font(Control.DefaultFont, FontStyle.Underline)

            ElseIf MainForm.IsVirtualDirectoryReports Then
                Filterdatagrid.Columns("Virtual Directory Name").DefaultCellStyle.ForeColor = Color.Blue
                Filterdatagrid.Columns("Virtual Directory Name").DefaultCellStyle.Font = New Font(Control.DefaultFont, FontStyle.Underline)

            ElseIf MainForm.IsApplicationsReports Then
                Filterdatagrid.Columns("Application Name").DefaultCellStyle.ForeColor = Color.Blue
                Filterdatagrid.Columns("Application Name").DefaultCellStyle.Font = New Font(Control.DefaultFont, FontStyle.Underline)

            ElseIf MainForm.IsApplicationPoolReports Then
                Filterdatagrid.Columns("Application Pool Name").DefaultCellStyle.ForeColor = Color.Blue
                Filterdatagrid.Columns("Application Pool Name").DefaultCellStyle.Font = New Font(Control.DefaultFont, FontStyle.Underline)

            ElseIf MainForm.IsBuiltinPowerExport Then
                Filterdatagrid.Columns("Web Site Name").DefaultCellStyle.ForeColor = Color.Blue
                Filterdatagrid.Columns("Web Site Name").DefaultCellStyle.Font = New Font(Control.DefaultFont, FontStyle.Underline)

            ElseIf MainForm.IsCustomReports Then
            End If
            ' The Filter column is styled for every category, custom included, because every
            ' selected-reports table has it.
            Filterdatagrid.Columns("Filter").DefaultCellStyle.ForeColor = Color.Blue
            Filterdatagrid.Columns("Filter").DefaultCellStyle.Font = New Font(Control.DefaultFont, FontStyle.Underline)


            ' A new style object is built for alternating rows, so the default row style set above
            ' is not changed.
            Dim style As New DataGridViewCellStyle()
            With style

                .BackColor = Color.Beige
                .ForeColor = Color.Brown

            End With

            'Assigning Cell style values for Alternate rows
            Filterdatagrid.AlternatingRowsDefaultCellStyle = style
            ' The grid keeps its own reference through AlternatingRowsDefaultCellStyle. Clearing
            ' the local variable does not remove the style.
            style = Nothing
        Catch ex As Exception
            ' The logged name gets "-Insert Values" added so these entries can be told apart from
            ' other errors in the log. The cursor is reset here and again in Finally.
            ActiveErrorLogWriter.WriteToLog("frmPowerExport", MethodBase.GetCurrentMethod().Name & "-Insert Values", ex.Message)
            Cursor.Current = Cursors.Default
        Finally
            Cursor.Current = Cursors.Default
            daPowerExport.Dispose()
            If connection IsNot Nothing Then DB.CloseConnection(connection)
            ' Index is incremented on every call, whether or not the insert and reload succeeded.
            DB = Nothing
            'Increment the Index value
            Index = Index + 1
        End Try
    End Sub

    'Eventname : ClearTableValues
    Private Sub ClearTableValues()
        Dim DB As DataBase
        Dim databaseName As String
        Dim Querystring As String
        ' Starts empty, so with no category flag set the delete statement ends with no table name.
        Dim TableName As String = String.Empty
        DB = New DataBase
        databaseName = "IISGlobalDatabase.mdb"

        Try
            Cursor.Current = Cursors.WaitCursor
            ' Uses the same flag order as InsertSelectedReportValues, so the table cleared here is
            ' the one that the insert would fill.
            If MainForm.IsWebSiteReports Then
                TableName = "tblSelectedWebSitePowerReports"
            ElseIf MainForm.IsVirtualDirectoryReports Then
                TableName = "tblSelectedVirtualDirPowerReports"
            ElseIf MainForm.IsApplicationsReports Then
                TableName = "tblSelectedApplicationsPowerReports"
            ElseIf MainForm.IsApplicationPoolReports Then
                TableName = "tblSelectedApplicationPoolPowerReports"
            ElseIf MainForm.IsBuiltinPowerExport Then
                TableName = "tblSelectedBuiltinPowerReports"
            ElseIf MainForm.IsCustomReports Then
                TableName = "tblSelectedCustomPowerReports"
            End If
            ' "Delete * from" is the Access SQL form for removing all rows. TableName always comes
            ' from the fixed list above, never from user input.
            Querystring = "Delete * from " + TableName

            ' Like ReadRecord, DeleteRecord is given the database file name, not a path or an open
            ' connection.
            DB.DeleteRecord(Querystring, databaseName, "")
        Catch ex As Exception
            ActiveErrorLogWriter.WriteToLog("frmpowerExport", MethodBase.GetCurrentMethod().Name, ex.Message)
            Cursor.Current = Cursors.Default
        Finally
            DB = Nothing
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    'Action    : This is used to clear the Selected reports by Task Manager
    Private Sub ClearTableforTask(ByVal tableName As String)
        ' Unlike ClearTableValues, this ignores the MainForm flags and clears whichever table the
        ' caller names.
        Dim DB As New DataBase
        Dim databaseName As String
        Dim Querystring As String

        databaseName = "IISGlobalDatabase.mdb"
        Try
            Cursor.Current = Cursors.WaitCursor
            ' tableName is joined into the SQL exactly as given, without brackets, so the caller
            ' must pass an exact table name.
            Querystring = "Delete * from " + tableName
            DB.DeleteRecord(Querystring, databaseName, "")
        Catch ex As Exception
            ' Any failure is only logged. The caller gets no signal, and the table may still hold
            ' rows.
            ActiveErrorLogWriter.WriteToLog("frmpowerExport", MethodBase.GetCurrentMethod().Name, ex.Message)
            Cursor.Current = Cursors.Default
        Finally
            DB = Nothing
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    'Eventname : Filterdatagrid_CellContentClick
    'Action    : Checks the condition for Filter and Web Sites column for every Reports
    Private Sub Filterdatagrid_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Filterdatagrid.CellContentClick
        Dim Len As Integer
        Dim strReportID As String = String.Empty
        Dim reportType As String = String.Empty
        Dim custRepName As String = String.Empty
        Dim ReportsType As String = String.Empty
        Dim ReportsTypeString As String = String.Empty
        Dim serverName As String = String.Empty
        Dim ReportFields() As String = Nothing
        Dim websiteName As String = String.Empty
        Dim VirtualDirectoryName As String = String.Empty
        Dim edtfilterstring As String = String.Empty
        ' The filter dialog is created on every click, even when the clicked column never shows
        ' it. Finally disposes it in every case.
        Dim frmpowerexportfilter As New frmPowerExportFilter
        Dim filterName As String = String.Empty
        Dim Querystring As String
        Dim DB As New DataBase
        Dim CustReportFilter As String = String.Empty
        Dim CustReportType As String = String.Empty
        Try
            Cursor.Current = Cursors.WaitCursor
            'Condition for Clickable coloumn for datagrid
            If e.RowIndex < 0 Then
                Return
            End If
            ' Columns are matched on header text, not column name. The FILTER, WEBSITES, VIRDIR,
            ' APPPOOL and APP values must equal the grid's header texts.
            If Filterdatagrid.Columns(e.ColumnIndex).HeaderText = mVariables.FILTER Then
                ' AllFields is cleared before GetAdvancedFilterValues runs, so values from an
                ' earlier click are not passed to the filter dialog.
                AllFields = Nothing
                Dim rowIndex As Integer = e.RowIndex
                reportType = CType(Filterdatagrid.Rows(rowIndex).Cells("Report Type").Value, String)
                ' The stored Report Type is kept here because reportType is rewritten below.
                ' UpdateFilter needs the stored text to find the row.
                CustReportType = reportType
                custRepName = CType(Filterdatagrid.Rows(rowIndex).Cells("Report Name").Value, String)
                serverName = CType(Filterdatagrid.Rows(rowIndex).Cells("Server Name").Value, String)
                filterName = CType(Filterdatagrid.Rows(rowIndex).Cells("Filter").Value, String)
                edtfilterstring = CType(Filterdatagrid.Rows(rowIndex).Cells("Filter Name").Value, String)
                ' "None" in the Filter cell means the row has no filter yet, so the dialog opens
                ' to create one. Any other value opens it to edit.
                If filterName = "None" Then
                    IsCreateFilter = True
                Else
                    IsCreateFilter = False
                End If

                ' Report type codes are "5" for built-in, "0" for the four standard categories and
                ' "3" for custom. Built-in reports pass an empty reportType.
                If reportType = "Built-in Reports" Then
                    strReportID = "5"
                    ReportsType = "5"
                    reportType = ""
                    ReportFields = Split(custRepName, "-")
                    If IsArray(ReportFields) Then
                        ' Len is the highest index, one less than the field count. For example,
                        ' "Application Pools Reports-Srv-Pool" has 3 fields, so Len is 2.
                        Len = UBound(ReportFields, 1)
                        If ReportFields(0) = "Application Pools Reports" Then
                            If Len >= 2 Then
                                ReportsTypeString = "Application Pools Reports"
                                ' Fields 1 and 2 are joined again. In the example above,
                                ' websiteName becomes "Srv-Pool". Fields after index 2 are
                                ' ignored.
                                websiteName = ReportFields(1) + "-" + ReportFields(2)
                                VirtualDirectoryName = String.Empty

                            ElseIf Len = 1 Then
                                ReportsTypeString = "Application Pools Reports"
                                websiteName = ReportFields(1)
                                VirtualDirectoryName = String.Empty

                            End If
                        Else
                            ' For other built-in names, field 1 is the report category and the
                            ' rest is the item. "X-Web Sites Reports-A-B" gives "Web Sites
                            ' Reports" and "A-B". With Len 0 or 1, both stay empty.
                            If Len >= 3 Then
                                ReportsTypeString = ReportFields(1)
                                websiteName = ReportFields(2) + "-" + ReportFields(3)
                                VirtualDirectoryName = String.Empty

                            ElseIf Len = 2 Then
                                ReportsTypeString = ReportFields(1)
                                websiteName = ReportFields(2)
                                VirtualDirectoryName = String.Empty

                            End If
                        End If
                    End If
                    'Condition for Web sites Reports
                ElseIf reportType = "Web Sites Standard Reports" Then
                    ' This is the name the filter lookup uses, without the word "Standard" that is
                    ' stored in the row.
                    reportType = "Web Sites Reports"
                    strReportID = "0"
                    ReportsType = "0"
                    ' Expects "prefix-type-site[-directory]". For example,
                    ' "R-Summary-Default-Docs" gives Summary, Default and Docs. With fewer than
                    ' three fields, fields 1 and 2 raise an exception that Catch logs.
                    ReportFields = Split(custRepName, "-")
                    ReportsTypeString = ReportFields(1)
                    websiteName = ReportFields(2)
                    Len = UBound(ReportFields, 1)
                    If Len > 2 Then
                        VirtualDirectoryName = ReportFields(3)
                    Else
                        VirtualDirectoryName = String.Empty
                    End If
                    'Condition for Virtual Directory Reports
                ElseIf reportType = "Virtual Directories Standard Reports" Then
                    reportType = "Virtual Directories Reports"
                    strReportID = "0"
                    ReportsType = "0"
                    ' Uses the same field layout as web site reports: field 2 is the site and
                    ' field 3, if present, is the directory.
                    ReportFields = Split(custRepName, "-")
                    ReportsTypeString = ReportFields(1)
                    websiteName = ReportFields(2)
                    Len = UBound(ReportFields, 1)
                    If Len > 2 Then
                        VirtualDirectoryName = ReportFields(3)
                    Else
                        VirtualDirectoryName = String.Empty
                    End If

                    'Condition for Applications Reports
                ElseIf reportType = "Applications Standard Reports" Then
                    reportType = "Applications Reports"
                    strReportID = "0"
                    ReportsType = "0"
                    ' Uses the same field layout as web site reports, with field 3 kept only when
                    ' there are more than three fields.
                    ReportFields = Split(custRepName, "-")
                    ReportsTypeString = ReportFields(1)
                    websiteName = ReportFields(2)
                    Len = UBound(ReportFields, 1)
                    If Len > 2 Then
                        VirtualDirectoryName = ReportFields(3)
                    Else
                        VirtualDirectoryName = String.Empty
                    End If

                    'Condition for Application Pool Reports
                ElseIf reportType = "Application Pool Standard Reports" Then
                    reportType = "Application Pools Reports"
                    ReportsTypeString = "Application Pools Reports"
                    strReportID = "0"
                    ReportsType = "0"
                    ' Expects "prefix-pool[-directory]". With a single field, ReportFields(1)
                    ' raises an exception that Catch logs.
                    ReportFields = Split(custRepName, "-")
                    If IsArray(ReportFields) Then
                        Len = UBound(ReportFields, 1)
                        If Len >= 2 Then
                            VirtualDirectoryName = ReportFields(2)
                        Else
                            VirtualDirectoryName = String.Empty
                        End If
                        websiteName = ReportFields(1)
                    Else
                        websiteName = custRepName
                        VirtualDirectoryName = String.Empty
                    End If
                    'Condition for Custom Reports
                ElseIf reportType = "Custom Reports" Then
                    reportType = "Custom Reports"
                    ' Custom reports use their whole trimmed Report Name as the item name, without
                    ' splitting.
                    strReportID = CType(3, String)
                    ReportsType = CType(3, String)
                    ReportsTypeString = reportType
                    websiteName = custRepName.Trim()
                    VirtualDirectoryName = String.Empty

                End If

                'Getting AdvancedFilterValues
                GetAdvancedFilterValues(strReportID, reportType, ReportsTypeString, serverName, websiteName, VirtualDirectoryName, CustReportFilter)
                'Getting ObjectFilter values 
                If IsCreateFilter = True Then
                    ' This is the form-level ReportID member, not the local strReportID set above.
                    frmpowerexportfilter.ReportID = ReportID
                    frmpowerexportfilter.ReportType = ReportsType
                    frmpowerexportfilter.AllFields = Nothing
                    ' An empty EditbyTaskManagerFilter starts the dialog in create mode. The edit
                    ' branch below passes the stored filter name instead.
                    frmpowerexportfilter.EditbyTaskManagerFilter = String.Empty
                    frmpowerexportfilter.AllFields = AllFields
                    'For Maintaining the FilterString  while creating the new Filter
                    If MainForm.IsCustomReports = True Then
                        frmpowerexportfilter.CustomReportName = custRepName.Trim()
                    End If
                    frmpowerexportfilter.ShowDialog()
                ElseIf edtfilterstring <> String.Empty Then
                    frmpowerexportfilter.ReportID = ReportID
                    frmpowerexportfilter.ReportType = ReportsType
                    frmpowerexportfilter.AllFields = Nothing
                    frmpowerexportfilter.AllFields = AllFields
                    frmpowerexportfilter.EditbyTaskManagerFilter = edtfilterstring
                    'For Maintaining the FilterString  while editing the Filter
                    If MainForm.IsCustomReports = True Then
                        frmpowerexportfilter.CustomReportName = custRepName.Trim()
                    End If
                    If edtfilterstring <> String.Empty Then
                        ' String values are quoted through DB.Quotes. ReportsType is a numeric
                        ' code, so it is added without quotes. The count is read from
                        ' "SavedFilters.src", not from the .mdb database.
                        Querystring = "Select Count(*) from tblSavedFilters where [Filter Name] = " & DB.Quotes(edtfilterstring) & " AND [Report ID] = " & DB.Quotes(ReportID) & " AND [Report Type] = " & ReportsType
                        ' A missing saved filter only triggers a warning. The dialog still opens
                        ' so that the user can pick another filter.
                        If DB.NumberOfRecords(Querystring, "SavedFilters.src") = 0 Then
                            'Display message if the filter is deleted
                            MessageBox.Show("Selected filter has been deleted. Create or select a different filter for the report, if necessary.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If
                    End If
                    frmpowerexportfilter.ShowDialog()
                End If
                ' On cancel, the flag is reset and the method returns, leaving both the grid and
                ' the table unchanged.
                If frmpowerexportfilter.IspowerexportFilterCancel = True Then
                    frmpowerexportfilter.IspowerexportFilterCancel = False
                    Return
                ElseIf frmpowerexportfilter.FilterSelected = String.Empty Then
                    ' Clearing the filter resets the cell and the stored row to "None"/"Not
                    ' Applied", the same pair of values that create mode checks for.
                    Filterdatagrid.Rows(rowIndex).Cells("Filter").Value = "None"
                    Filterdatagrid.Rows(rowIndex).Cells("Filter Name").Value = "Not Applied"
                    ' UpdateFilter updates one column per call, so each column gets its own call.
                    ' It finds the row by the stored type, name and server.
                    UpdateFilter(CustReportType, custRepName, serverName, "None", "[Filter]")
                    UpdateFilter(CustReportType, custRepName, serverName, "Not Applied", "[Filter Name]")
                Else
                    ' "Edit" in the Filter cell makes the next click open the dialog in edit mode
                    ' for the chosen filter name.
                    Filterdatagrid.Rows(rowIndex).Cells("Filter").Value = "Edit"
                    Filterdatagrid.Rows(rowIndex).Cells("Filter Name").Value = frmpowerexportfilter.FilterSelected
                    UpdateFilter(CustReportType, custRepName, serverName, "Edit", "[Filter]")
                    UpdateFilter(CustReportType, custRepName, serverName, frmpowerexportfilter.FilterSelected, "[Filter Name]")
                End If
            ElseIf Filterdatagrid.Columns(e.ColumnIndex).HeaderText = mVariables.WEBSITES Or Filterdatagrid.Columns(e.ColumnIndex).HeaderText = VIRDIR Or Filterdatagrid.Columns(e.ColumnIndex).HeaderText = APPPOOL Or Filterdatagrid.Columns(e.ColumnIndex).HeaderText = APP Then
                'Opens frmAddServer to show the Tree view of the selected server(s) with its websites
                objAddserver = New frmAddServer
                'Change label and its discription for web sites reports
                If MainForm.IsWebSiteReports Then
                    ' The dialog title and description follow the same category flags. For
                    ' built-in reports they depend on the IsBuiltin flags, and if none of those is
                    ' set, the form's own defaults remain.
                    objAddserver.Text = "Selected web sites"
                    objAddserver.lblDescription.Text = "      Displays the selected server with web sites for web sites reports"
                ElseIf MainForm.IsVirtualDirectoryReports Then
                    objAddserver.Text = "Selected virtual directories"
                    objAddserver.lblDescription.Text = "      Displays the selected server with virtual directories for virtual directory reports"
                ElseIf MainForm.IsApplicationPoolReports Then
                    objAddserver.Text = "Selected application pools"
                    objAddserver.lblDescription.Text = "      Displays the selected server with application pools for Application Pools Reports"
                ElseIf MainForm.IsBuiltinPowerExport Then
                    If IsBuiltinWebSite Then
                        objAddserver.Text = "Selected web sites"
                        objAddserver.lblDescription.Text = "      Displays the selected server with web sites for web sites reports"
                    ElseIf IsBuiltinVirtualDirectory Then
                        objAddserver.Text = "Selected virtual directories"
                        objAddserver.lblDescription.Text = "      Displays the selected server with virtual directories for virtual directory reports"
                    ElseIf IsBuiltinApplicationPool Then
                        objAddserver.Text = "Selected application pools"
                        objAddserver.lblDescription.Text = "      Displays the selected server with application pools for Application Pools Reports"
                    End If
                ElseIf MainForm.IsApplicationsReports Then
                    objAddserver.Text = "Selected applications"
                    objAddserver.lblDescription.Text = "      Displays the selected server with applications for application reports"
                Else
                    objAddserver.Text = "Selected web sites"
                    objAddserver.lblDescription.Text = "      Displays the selected server with web sites for web sites reports"
                End If
                ' tvwWebSiteCollection is passed to EnumerateSelectedSitesorDirectories before the
                ' dialog's tree is expanded and shown modally.
                EnumerateSelectedSitesorDirectories(tvwWebSiteCollection)
                objAddserver.tvwViewSites.ExpandAll()
                objAddserver.ShowDialog()
            End If
        Catch ex As Exception
            ActiveErrorLogWriter.WriteToLog("frmpowerExport", MethodBase.GetCurrentMethod().Name, ex.Message)
            Cursor.Current = Cursors.Default
        Finally
            ' objAddserver is a form-level field, so it is disposed and cleared on every exit. It
            ' may be Nothing after a Filter column click.
            If objAddserver IsNot Nothing Then objAddserver.Dispose()
            objAddserver = Nothing
            ' The filter dialog is disposed here whether or not it was shown. Its results have
            ' already been read above.
            frmpowerexportfilter.Dispose()
            frmpowerexportfilter = Nothing
            DB = Nothing
            Cursor.Current = Cursors.Default
        End Try
    End Sub

#End Region

End Class

' Builds the summary of reports for a scheduled export task and checks the schedule inputs the
' user entered on the form. StoreSelectedReportValuesforSummary picks the selected-reports table
' for whichever report category flag on MainForm is set. ReadRecordfromSelectedReports then reads
' that table from IISGlobalDatabase.mdb in the application startup folder and calls
' InsertSummaryValues once per row. Each call writes one row into the table named by
' ScheduleTable, using the export and print settings that GetExportType copies from the form
' controls into shared form fields, and may reload Summarygrid. UpdateFilter writes a filter value
' back to the same category table. DeleteForIdleTask removes a named job from a COM job scheduler
' only when its first schedule is idle-triggered, and the Check functions validate weekday,
' day-of-month and daily-interval inputs.
Imports Pelvera.ARKIIS.Common
Imports Pelvera.Office.Application
Imports System.Security.Permissions
Imports Microsoft.Win32
Imports System.IO
Imports System.Drawing.Printing
Imports Pelvera.ReportViewer.Manager
Imports Microsoft.VisualBasic.Compatibility

Partial Public Class frmPowerExport
    Inherits System.Windows.Forms.Form

#Region "Variables"
    'Variable use to Hold the Schedule Table
#End Region

    '---------------------------------------------------------------------------
    ' Procedure	: DeleteForIdleTask
    ' DateTime	: 1/4/2005 7:14:40 PM
    ' Purpose	: Delete Existing If any schedule task for Idle event exists
    '---------------------------------------------------------------------------
    Protected Function DeleteForIdleTask(ByVal taskName As String) As Boolean
        ' With On Error Resume Next, a failing late-bound call does not throw. The code reads
        ' Err.Number after the key steps, logs the error and leaves, and Exit Function then
        ' returns the Boolean default False.
        On Error Resume Next
        Dim scheduleinfo As Object
        Dim objt As Object
        Dim task
        Dim i As Integer
        Dim Tasks As Object = Nothing
        Dim mainObj As Object = Nothing
        Dim taskDetail As Object = Nothing
        Dim result As Object = Nothing
        Dim type As Object
        Dim sTaskName As String = String.Empty
        Dim objDatabase As New Pelvera.ARKIIS.Common.DataBase
        Dim IsDeleted As Boolean = False
        Dim objValue As New Object
        Dim e As EventArgs = Nothing

        'This routine is used to thrown an error if the task is not created in view 
        '--------------------------------------------------------------------------
        Err.Clear()

        ' Late-bound creation of the scheduler COM object. If the ProgID cannot be created, Err is
        ' set and the function logs it and returns False.
        mainObj = CreateObject("VSSSCHEDULEMGR.JobScheduler")
        If Err.Number <> 0 Then

            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Description)
            Exit Function
        End If

        ' The handle is assigned before any task query. An error here also ends the call with
        ' False.
        mainObj.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"
        If Err.Number <> 0 Then

            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Description)
            Exit Function
        End If

        ' Err is cleared so that the check below reports only a failure of GetTasks.
        Err.Clear()
        ' The result is used as an array of job file names, walked with UBound below.
        Tasks = mainObj.GetTasks(Tasks)
        If Err.Number <> 0 Then

            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Description)
            Exit Function
        End If
        ' Adds the extension so both "Nightly" and "Nightly.job" name the same job. The test is
        ' case-sensitive, so "Nightly.JOB" becomes "Nightly.JOB.job".
        If Microsoft.VisualBasic.Right(taskName, 4) <> ".job" Then
            taskName = taskName + ".job"
        End If

        If Not (Tasks Is Nothing) Then

            ' Each listed name is lowercased in place and compared with the lowercased task name,
            ' so "Report.job" matches "report.job". The job lookup itself still uses taskName as
            ' passed, with ".job" appended.
            For i = 0 To UBound(Tasks)
                Tasks(i) = LCase(Tasks(i))
                If LCase(taskName) = Tasks(i) Then
                    taskDetail = mainObj.job(taskName)
                    ' Only the schedule at index 1 is inspected. Err is not cleared between these
                    ' three calls, so the single check below catches a failure in any of them.
                    result = taskDetail.schedule(1)
                    objValue = result.ScheduleType
                    If Err.Number <> 0 Then
                        Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Description)
                        Return IsDeleted
                    End If
                    ' A match whose schedule is not idle-triggered returns False at once, without
                    ' deleting and without scanning further. Otherwise the result of DeleteTask
                    ' becomes the return value.
                    If objValue = ScheduleTypeforIdle.RUN_ON_IDLE Then
                        IsDeleted = mainObj.DeleteTask(taskName)
                        Exit For
                    Else
                        Return IsDeleted
                    End If

                End If
            Next
        End If
        ' The COM references are dropped before returning. If no name matched, IsDeleted is still
        ' False.
        If Not Tasks Is Nothing Then
            Tasks = Nothing
        End If

        If Not mainObj Is Nothing Then
            mainObj = Nothing
        End If

        If Not taskDetail Is Nothing Then
            taskDetail = Nothing
        End If
        objDatabase = Nothing
        Return IsDeleted
    End Function


    ''' <summary>
    ''' Loads every selected report of the active category into the task summary. isCustomReports is
    ''' passed through so that custom report names get a prefix later.
    ''' </summary>
    Private Sub StoreSelectedReportValuesforSummary(Optional ByVal isCustomReports As Boolean = False)
        Dim SQuery As String = String.Empty
        Dim MDBName As String = String.Empty
        Try

            ' Only the file name is set here. ReadRecordfromSelectedReports joins it to the
            ' application startup path.
            MDBName = "IISGlobalDatabase.mdb"

            ' Flags are tested in a fixed order: web site, virtual directory, applications,
            ' application pool, built-in, custom. The first true one wins. UpdateFilter uses the
            ' same order, so both methods work on the same table. If no flag is set, SQuery stays
            ' empty and is still passed on, and the failure is logged there.
            If (MainForm.IsWebSiteReports = True) Then
                SQuery = "Select [Server Name],[Report Type],[Report Name],[Filter],[Filter Name] from tblSelectedWebSitePowerReports"

            ElseIf (MainForm.IsVirtualDirectoryReports = True) Then
                SQuery = "Select [Server Name],[Report Type],[Report Name],[Filter],[Filter Name] from tblSelectedVirtualDirPowerReports"

            ElseIf (MainForm.IsApplicationsReports = True) Then
                SQuery = "Select [Server Name],[Report Type],[Report Name],[Filter],[Filter Name] from tblSelectedApplicationsPowerReports"

            ElseIf (MainForm.IsApplicationPoolReports = True) Then
                SQuery = "Select [Server Name],[Report Type],[Report Name],[Filter],[Filter Name] from tblSelectedApplicationPoolPowerReports"

                ' For PowerExports
            ElseIf (MainForm.IsBuiltinPowerExport = True) Then
                SQuery = "Select [Server Name],[Report Type],[Report Name],[Filter],[Filter Name] from tblSelectedBuiltinPowerReports"

            ElseIf (MainForm.IsCustomReports = True) Then
                SQuery = "Select [Server Name],[Report Type],[Report Name],[Filter],[Filter Name] from tblSelectedCustomPowerReports"
            End If

            Me.ReadRecordfromSelectedReports(SQuery, MDBName, isCustomReports)

        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub
    '----------------------------------------------------------------------
    '=======================================================================
    'Procedure	:	UpdateFilter
    'DateTime	:	29.11.2007
    'Purpose	:	Update The Filter Details for each report
    '=======================================================================
    '----------------------------------------------------------------------
    Private Sub UpdateFilter(ByVal reportType As String, ByVal reportName As String, ByVal serverName As String, ByVal filterType As String, ByVal filterColumn As String)
        Dim objDatabase As New Pelvera.ARKIIS.Common.DataBase
        Dim V_MDBName As String
        Try

            Dim V_WhereClause As String
            Dim V_TableName As String

            V_MDBName = "IISGlobalDatabase.mdb"

            ' Identifies one selected report by its type, name and server together. Each value is
            ' wrapped by objDatabase.Quotes before it is joined into the SQL text.
            V_WhereClause = "[Report Type] =  " & objDatabase.Quotes(reportType) & " AND [Report Name] = " & objDatabase.Quotes(reportName) & " AND [Server Name] = " & objDatabase.Quotes(serverName)

            ' Picks the table in the same flag order as StoreSelectedReportValuesforSummary. When
            ' no flag is set, nothing is updated.
            If (MainForm.IsWebSiteReports = True) Then
                V_TableName = "tblSelectedWebSitePowerReports"
                objDatabase.UpdateTableWithDefaultFieldValue(V_MDBName, V_TableName, filterColumn, filterType, filterColumn, V_WhereClause)
            ElseIf (MainForm.IsVirtualDirectoryReports = True) Then
                V_TableName = "tblSelectedVirtualDirPowerReports"
                objDatabase.UpdateTableWithDefaultFieldValue(V_MDBName, V_TableName, filterColumn, filterType, filterColumn, V_WhereClause)
            ElseIf (MainForm.IsApplicationsReports = True) Then
                V_TableName = "tblSelectedApplicationsPowerReports"
                objDatabase.UpdateTableWithDefaultFieldValue(V_MDBName, V_TableName, filterColumn, filterType, filterColumn, V_WhereClause)
            ElseIf (MainForm.IsApplicationPoolReports) Then
                V_TableName = "tblSelectedApplicationPoolPowerReports"
                objDatabase.UpdateTableWithDefaultFieldValue(V_MDBName, V_TableName, filterColumn, filterType, filterColumn, V_WhereClause)
            ElseIf (MainForm.IsBuiltinPowerExport = True) Then
                V_TableName = "tblSelectedBuiltinPowerReports"
                objDatabase.UpdateTableWithDefaultFieldValue(V_MDBName, V_TableName, filterColumn, filterType, filterColumn, V_WhereClause)
            ElseIf MainForm.IsCustomReports = True Then
                V_TableName = "tblSelectedCustomPowerReports"
                objDatabase.UpdateTableWithDefaultFieldValue(V_MDBName, V_TableName, filterColumn, filterType, filterColumn, V_WhereClause)
            End If

        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            ' Releases the helper whether or not the update threw.
            objDatabase = Nothing

        End Try
    End Sub

    '---------------------------------------------------------------------------
    ' Procedure	: GetExportType
    ' DateTime	: 5/21/2004 2:05:27 PM
    ' Purpose	: Get the Export Type for the selected Report
    '---------------------------------------------------------------------------
    Private Sub GetExportType()
        ' Copies the print and export choices into IsExport, IsPrint, ExportType, ExportDir,
        ' PrinterName and IsTimeStamFolder, which InsertSummaryValues writes to the database. If
        ' neither chkPrint nor chkExport is checked, no branch runs, and the fields keep the
        ' values from the previous call.
        Try

            'For the Radio buttons 
            '---------------------
            If Me.chkPrint.CheckState = CheckState.Checked And Me.chkExport.CheckState = CheckState.Checked Then
                ' Export and print together. The format comes from the first checked radio button
                ' and falls back to "HTML" when none is checked.
                Me.IsExport = True
                Me.IsPrint = True
                If Me.rdoHTML.Checked = True Then
                    Me.ExportType = "HTML"
                ElseIf Me.rdoCSV.Checked = True Then
                    Me.ExportType = "CSV"
                ElseIf Me.rdoMDB.Checked = True Then
                    Me.ExportType = "MDB"
                ElseIf Me.rdoPDF.Checked = True Then
                    Me.ExportType = "PDF"
                ElseIf Me.rdoTIFF.Checked = True Then
                    Me.ExportType = "TIFF"
                ElseIf Me.rdoXLS.Checked = True Then
                    Me.ExportType = "XLS"
                Else
                    Me.ExportType = "HTML"
                End If
                Me.PrinterName = Me.cmbPrint.Text
                Me.ExportDir = Me.txtExportPath.Text
                ' Only Checked and Unchecked are handled. An Indeterminate checkbox leaves
                ' IsTimeStamFolder unchanged.
                If Me.chkExportSubFolder.CheckState = CheckState.Checked Then
                    Me.IsTimeStamFolder = True
                ElseIf Me.chkExportSubFolder.CheckState = CheckState.Unchecked Then
                    Me.IsTimeStamFolder = False
                End If
            ElseIf Me.chkExport.CheckState = CheckState.Checked Then
                ' Export only. PrinterName is cleared so that no printer is stored with the row.
                Me.IsExport = True
                Me.IsPrint = False
                If Me.rdoHTML.Checked = True Then
                    Me.ExportType = "HTML"
                ElseIf Me.rdoCSV.Checked = True Then
                    Me.ExportType = "CSV"
                ElseIf Me.rdoMDB.Checked = True Then
                    Me.ExportType = "MDB"
                ElseIf Me.rdoPDF.Checked = True Then
                    Me.ExportType = "PDF"
                ElseIf Me.rdoTIFF.Checked = True Then
                    Me.ExportType = "TIFF"
                ElseIf Me.rdoXLS.Checked = True Then
                    Me.ExportType = "XLS"
                Else
                    Me.ExportType = "HTML"
                End If
                Me.ExportDir = Me.txtExportPath.Text
                Me.PrinterName = String.Empty
                If Me.chkExportSubFolder.CheckState = CheckState.Checked Then
                    Me.IsTimeStamFolder = True
                ElseIf Me.chkExportSubFolder.CheckState = CheckState.Unchecked Then
                    Me.IsTimeStamFolder = False
                End If
            ElseIf Me.chkPrint.CheckState = CheckState.Checked Then
                ' Print only. All export settings are blanked, and the time-stamp folder flag is
                ' forced off.
                Me.IsExport = False
                Me.IsPrint = True
                Me.PrinterName = Me.cmbPrint.Text
                Me.ExportDir = String.Empty
                Me.ExportType = String.Empty
                Me.IsTimeStamFolder = False
            End If
        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub


    '---------------------------------------------------------------------------
    ' Procedure	: ReadRecordfromSelectedReports
    ' DateTime	: 1/19/2006 7:48:48 PM
    '---------------------------------------------------------------------------
    Private Sub ReadRecordfromSelectedReports(ByVal strQuery As String, ByVal MDBName As String, ByVal isCustomReports As Boolean)
        Dim cnnDatabase As OleDb.OleDbConnection = Nothing
        Dim adpAdapter As OleDb.OleDbDataAdapter = Nothing
        Dim strDbName As String = String.Empty
        Dim dsDataSet As DataSet = Nothing
        Dim objDatabase As New Pelvera.ARKIIS.Common.DataBase
        ' Any trailing backslash is trimmed before one is added, so "C:\App\" and "C:\App" both
        ' give "C:\App\IISGlobalDatabase.mdb".
        strDbName = Product.GetApplicationStartupPath.TrimEnd("\") & "\" & MDBName
        Try
            ' If the connection cannot be opened, no rows are read. The Finally block still closes
            ' it and releases the helper.
            If objDatabase.OpenConnection(cnnDatabase, strDbName) Then
                adpAdapter = New OleDb.OleDbDataAdapter(strQuery, cnnDatabase)
                dsDataSet = New DataSet
                adpAdapter.Fill(dsDataSet, "ResultTable")
                Dim i As Object
                ' Each selected-report row produces one InsertSummaryValues call, so a task gets
                ' one summary row per selected report. An exception ends the loop, and the rows
                ' after it are not inserted.
                For Each i In dsDataSet.Tables(0).Rows
                    Dim strServerName, filter, ReportType, filterName, reportName As String
                    strServerName = i("Server Name")
                    ReportType = i("Report Type")
                    reportName = i("Report Name")
                    filter = i("Filter")
                    filterName = i("Filter Name")

                    ' The prefix is added only when the caller asked for it and the custom
                    ' category is active. For example, " Report A " becomes "Custom Reports-Report
                    ' A".
                    If isCustomReports = True AndAlso MainForm.IsCustomReports Then
                        reportName = "Custom Reports" + "-" + reportName.Trim
                    End If
                    Call Me.InsertSummaryValues(strServerName, ReportType, reportName, filter, filterName)

                Next
            End If
        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("frmPowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            ' Cleanup runs on both success and failure. The connection is closed first, then the
            ' adapter and data set are disposed.
            objDatabase.CloseConnection(cnnDatabase)
            If adpAdapter IsNot Nothing Then
                adpAdapter.Dispose()
                adpAdapter = Nothing
            End If
            If dsDataSet IsNot Nothing Then
                dsDataSet.Dispose()
                dsDataSet = Nothing
            End If
            objDatabase = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Inserts one summary row for the task named in txtTaskName. GetExportType is called on every
    ''' insert, so each row reflects the controls as they are at that moment.
    ''' </summary>
    Private Sub InsertSummaryValues(ByVal serverName As String, ByVal reportType As String, ByVal reportName As String, ByVal filter As String, ByVal filterName As String)

        Dim adpDataAdapter As New OleDb.OleDbDataAdapter
        Dim DbConnection As Object = Nothing
        Dim objDatabase As New Pelvera.ARKIIS.Common.DataBase
        Dim exportFormat As String
        Dim strGridQuery As String
        Dim filterValue As Boolean = False
        Dim exportDirectory As String = String.Empty
        Try
            Dim strDbName As String
            Dim bracketedTable As String
            Dim strHistoryStatus As String
            Dim taskName As String
            Dim strConfigStatus As String
            Dim strDbPath As String

            strDbName = "IISGlobalDatabase.mdb"
            ' Brackets let the SQL text use a table name that contains spaces.
            bracketedTable = "[" & ScheduleTable & "]"
            strDbPath = Product.GetApplicationStartupPath.TrimEnd("\") & "\" & strDbName

            taskName = txtTaskName.Text

            ' "Edit" maps to True and "None" to False. Any other text leaves the default False.
            If filter = "Edit" Then
                filterValue = True
            ElseIf filter = "None" Then
                filterValue = False
            End If


            ' Must run before the parameters are built, because ExportType, PrinterName, IsExport,
            ' IsPrint and IsTimeStamFolder are read from the fields it sets.
            GetExportType()

            If IsEditbyTaskManager Then
                exportDirectory = ExportDir
            Else
                exportDirectory = ExportDir
            End If
            objDatabase.OpenConnection(DbConnection, strDbPath)

            ' OleDb binds "?" placeholders by position, not by name. The Parameters.Add calls
            ' below must stay in the same order as the column list, and their "@" names are only
            ' labels.
            adpDataAdapter.InsertCommand = New OleDb.OleDbCommand("INSERT INTO " & bracketedTable & " ([Task Name],[Server Name],[Report Type],[Report Name],[Export Format],[Export Directory],[Printer],[Filter],[Filter Name],[Export],[Print],[Time-stamp],[Created Date],[Last Modified Date]) VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?)", DbConnection)

            adpDataAdapter.InsertCommand.Parameters.Add("@Task Name", OleDb.OleDbType.VarChar, 1024, "Task Name").Value = taskName
            adpDataAdapter.InsertCommand.Parameters.Add("@Server Name", OleDb.OleDbType.VarChar, 1024, "Server Name").Value = serverName
            adpDataAdapter.InsertCommand.Parameters.Add("@Report Type", OleDb.OleDbType.VarChar, 1024, "Report Type").Value = reportType
            adpDataAdapter.InsertCommand.Parameters.Add("@Report Name", OleDb.OleDbType.VarChar, 1024, "Report Name").Value = reportName
            adpDataAdapter.InsertCommand.Parameters.Add("@Export Format", OleDb.OleDbType.VarChar, 1024, "Export Format").Value = ExportType
            adpDataAdapter.InsertCommand.Parameters.Add("@Export Directory", OleDb.OleDbType.VarChar, 1024, "Export Directory").Value = exportDirectory
            adpDataAdapter.InsertCommand.Parameters.Add("@Printer", OleDb.OleDbType.VarChar, 1024, "Printer").Value = PrinterName
            ' The filter flag is sent as a Boolean. The text form "Edit" or "None" is not stored.
            adpDataAdapter.InsertCommand.Parameters.Add("@Filter", OleDb.OleDbType.Boolean, 1024, "Filter").Value = filterValue
            adpDataAdapter.InsertCommand.Parameters.Add("@Filter Name", OleDb.OleDbType.VarChar, 1024, "Filter Name").Value = filterName

            adpDataAdapter.InsertCommand.Parameters.Add("@Export", OleDb.OleDbType.Boolean, 1024, "Export").Value = IsExport
            adpDataAdapter.InsertCommand.Parameters.Add("@Print", OleDb.OleDbType.Boolean, 1024, "Print").Value = IsPrint
            adpDataAdapter.InsertCommand.Parameters.Add("@Time-stamp", OleDb.OleDbType.Boolean, 1024, "Time-stamp").Value = IsTimeStamFolder

            ' When the task is edited through the task manager, the original creation date is
            ' kept. Otherwise a new task is stamped with the current date and time.
            If IsEditbyTaskManager Then
                adpDataAdapter.InsertCommand.Parameters.Add("@Created Date", OleDb.OleDbType.VarChar, 1024, "Created Date").Value = Me.LastCreatedDate
            Else
                adpDataAdapter.InsertCommand.Parameters.Add("@Created Date", OleDb.OleDbType.VarChar, 1024, "Created Date").Value = FormatDateTime(Now, DateFormat.GeneralDate)
            End If

            ' The last-modified stamp is always the current date and time, in general date format.
            adpDataAdapter.InsertCommand.Parameters.Add("@Last Modified Date", OleDb.OleDbType.VarChar, 1024, "Last Modified Date").Value = FormatDateTime(Now, DateFormat.GeneralDate)


            ' Adds exactly one row. The connection is closed straight afterwards, and the Finally
            ' block closes it again only while DbConnection is not Nothing.
            adpDataAdapter.InsertCommand.ExecuteNonQuery()
            objDatabase.CloseConnection(DbConnection)

            ' Re-reads every row stored for this task so the grid shows the whole summary, not
            ' just the new row.
            strGridQuery = "Select [Server Name],[Report Type],[Report Name],[Export Format],[Export Directory],[Printer] from " & bracketedTable & " where [Task Name] = " & objDatabase.Quotes(taskName)

            ' While IsAlreadyLoaded is False, the grid is reloaded after every insert. A task with
            ' three selected reports therefore reads the table three times.
            If Me.IsAlreadyLoaded = False Then
                objDatabase.ReadRecord(strGridQuery, Me.Summarygrid, strDbName, False, False)
            End If

        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("frmPowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name & "-Insert Values", ex.Message)
        Finally
            ' The command is disposed before the adapter that holds it, and the adapter is then
            ' released even if the insert failed.
            If adpDataAdapter.InsertCommand IsNot Nothing Then
                adpDataAdapter.InsertCommand.Dispose()
                adpDataAdapter.InsertCommand = Nothing
            End If
            If adpDataAdapter IsNot Nothing Then
                adpDataAdapter.Dispose()
                adpDataAdapter = Nothing
            End If
            If DbConnection IsNot Nothing Then objDatabase.CloseConnection(DbConnection)
            objDatabase = Nothing
            DbConnection = Nothing
        End Try

    End Sub
    '''' <summary>
    ''''  Checks whether at least one day of the week is selected
    '''' </summary>
    '''' <returns>boolean</returns>
    '''' <remarks></remarks>
    Private Function CheckForValidWeeks() As Boolean

        ' Returns True on the first checked day, testing Monday through Sunday. If no day is
        ' checked, it returns False, and if an exception occurs, the False set on entry stands.
        Try
            CheckForValidWeeks = False
            If chkMon.Checked = True Then
                CheckForValidWeeks = True
                Exit Function
            ElseIf chkTue.Checked = True Then
                CheckForValidWeeks = True
                Exit Function
            ElseIf chkWed.Checked = True Then
                CheckForValidWeeks = True
                Exit Function
            ElseIf chkThu.Checked = True Then
                CheckForValidWeeks = True
                Exit Function
            ElseIf chkFri.Checked = True Then
                CheckForValidWeeks = True
                Exit Function
            ElseIf chkSat.Checked = True Then
                CheckForValidWeeks = True
                Exit Function
            ElseIf chkSun.Checked = True Then
                CheckForValidWeeks = True
                Exit Function
            Else
                CheckForValidWeeks = False
                Exit Function
            End If

        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("frmPowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name & "-Insert Values", ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Checks the day number in numMonths against the months chosen for a monthly schedule. Val
    ''' reads the leading digits of the text, so an empty box counts as 0 and passes the upper
    ''' limits.
    ''' </summary>
    Private Function CheckForValidSelectedMonths() As Boolean
        Dim objfrmSelectMonths As frmSelectmonths
        Dim result As String
        Dim Isleap As Boolean
        Dim IsvalidMonth As Boolean = False
        Dim IsEvenmonthSelected As Boolean = False

        ' Built from IsEditMode and selectedMonths. Only its ChooosedMonths value is used below.
        objfrmSelectMonths = New frmSelectmonths(IsEditMode, selectedMonths)
        Try
            CheckForValidSelectedMonths = False
            result = objfrmSelectMonths.ChooosedMonths
            ' A February-only selection allows days 1 to 28. Day 29 passes only when the current
            ' year is a leap year, and 30 or 31 never pass.
            If Trim(selectedMonths) = "FEBRUARY" Then
                If Val(numMonths.Text) > 28 Then
                    Isleap = DateTime.IsLeapYear(Now.Year)
                    If Isleap = True Then
                        If Val(numMonths.Text) = 29 Then
                            CheckForValidSelectedMonths = True
                            Exit Function
                        Else
                            CheckForValidSelectedMonths = False
                            Exit Function
                        End If
                    Else
                        CheckForValidSelectedMonths = False
                        Exit Function
                    End If

                Else
                    CheckForValidSelectedMonths = True
                    Exit Function
                End If
            ElseIf selectedMonths = String.Empty Then
                IsvalidMonth = True
            Else
                Dim selectedMonthList() As String
                ' The chosen months are split on "|", and each entry is trimmed and compared with
                ' the trimmed entries of ThirtyOneDayMonths. One match is enough to allow day 31.
                selectedMonthList = Split(result, "|")
                Dim i As String
                For Each i In selectedMonthList
                    Dim j As String
                    For Each j In ThirtyOneDayMonths
                        If Trim(i) = Trim(j) Then
                            IsvalidMonth = True
                            Exit For
                        End If
                    Next
                Next
                ' A day up to 31 is allowed when at least one selected month appears in
                ' ThirtyOneDayMonths. Otherwise the limit is 30. For example, day 31 fails unless
                ' such a month is selected.
                If IsvalidMonth = True Then
                    If Val(numMonths.Text) > 31 Then
                        CheckForValidSelectedMonths = False
                    Else
                        CheckForValidSelectedMonths = True
                    End If
                    ' The flag is reset after use. The result has already been assigned above.
                    IsvalidMonth = False
                Else
                    If Val(numMonths.Text) > 30 Then
                        CheckForValidSelectedMonths = False
                    Else
                        CheckForValidSelectedMonths = True
                    End If
                End If
            End If

        Catch ex As Exception
            ' An exception is logged, and the function returns the False assigned on entry.
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            objfrmSelectMonths = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Only the "Daily" schedule is checked, and it fails when numDaily is 0. Every other schedule
    ''' type, and any text not in the list, returns the True set on entry.
    ''' </summary>
    Private Function CheckScheduleValue() As Boolean
        Try
            CheckScheduleValue = True
            ' The comparison is exact text, so the combo box entries must match these strings,
            ' including case.
            If cmbSchedule.Text = "Daily" Then
                If numDaily.Value = 0 Then
                    CheckScheduleValue = False
                    Exit Function
                End If
            ElseIf cmbSchedule.Text = "Weekly" Then
                Exit Function

            ElseIf cmbSchedule.Text = "Monthly" Then
                Exit Function
            ElseIf cmbSchedule.Text = "Once" Then
                Exit Function
            ElseIf cmbSchedule.Text = "At System Startup" Then
            ElseIf cmbSchedule.Text = "At Logon" Then
            ElseIf cmbSchedule.Text = "When idle" Then
            End If

        Catch ex As Exception
            ' An exception here is logged, and the value already assigned is returned, normally
            ' True.
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Function

End Class

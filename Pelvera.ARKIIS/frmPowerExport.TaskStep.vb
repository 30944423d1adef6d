' Backs the task-scheduling step of the power export form. It validates the task name and run-as
' user, checks the scheduler's job list for a name clash, and stores the chosen IIS items for the
' task in the IISGlobalDatabase.mdb Access file. Two sets of flags decide both the target table
' (in GetTableNameforTask) and the column set written (in InsertSelectedWebsitesorDirectories):
' the report-type flags on MainForm and the form's own IsBuiltin* flags. The two methods must
' therefore stay in agreement. The schedule helpers turn the day checkboxes and time strings into
' the text forms used elsewhere, and write the day list into the shared selectedDays field; the
' constructor seeds the form-wide fields before the designer controls are built.
Imports System
Imports Pelvera.Win.SystemCommand
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ReportViewer
Imports System.Drawing.Imaging
Imports Microsoft.Web.Administration.IISAdmin
Imports System.Threading
Imports Pelvera.ARKIIS.Common
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports Microsoft.Web.Administration
Imports Pelvera.ARKIIS.UIManagement
Imports Pelvera.ARKIIS.Reporting
Imports System.IO

Partial Public Class frmPowerExport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Check taskName existance
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CheckforStep5wizard() As Boolean
        ' Returns True only when both text boxes are filled and the name is either free or taken
        ' while IsEditbyTaskManager is set. In the second case the old tbltempSchedule rows for
        ' the name are deleted first, so they can be written again. Any exception is logged and
        ' the function keeps its default value of False.
        Try
            Cursor.Current = Cursors.WaitCursor
            ' A name of only spaces, e.g. "   ", counts as empty because of Trim. This early exit,
            ' like the run-as one below, skips CheckScheduleValue.
            If Trim(txtTaskName.Text) = String.Empty Then
                MsgBox("Task name cannot be empty", MsgBoxStyle.Information, "ARKIIS")
                CheckforStep5wizard = False
                txtTaskName.Focus()
                Exit Function
            End If
            ' Unlike the task name, the run-as text is not trimmed, so a value made only of spaces
            ' passes this test. GetUserName is called before returning False.
            If txtRunAs.Text = String.Empty Then
                MsgBox("User name cannot be empty.", MsgBoxStyle.Information, "ARKIIS")
                GetUserName()
                txtRunAs.Focus()
                Return False
            End If

            If Trim(txtTaskName.Text) = String.Empty = False Then

                ' GetTaskExists appends ".job" and compares case-insensitively, so a typed "Daily
                ' Export" clashes with an existing "daily export.job".
                If GetTaskExists(txtTaskName.Text) Then
                    If IsEditbyTaskManager = True Then
                        DeleteTaskInformation(txtTaskName.Text)
                        CheckforStep5wizard = True
                    Else
                        CheckforStep5wizard = False
                        MessageBox.Show("Task '" & txtTaskName.Text & "' already exists. Enter a different task name.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        txtTaskName.Focus()
                    End If
                Else

                    CheckforStep5wizard = True
                End If
            Else
                CheckforStep5wizard = True
            End If
            ' Runs after the duplicate check whether it produced True or False, but never after
            ' the two early exits above.
            CheckScheduleValue()
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            Cursor.Current = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Delete task parameter from database
    ''' </summary>
    ''' <param name="taskName"></param>
    ''' <remarks></remarks>
    Private Sub DeleteTaskInformation(ByVal taskName As String)
        ' Removes the tbltempSchedule rows for the task. The parameter only decides whether the
        ' delete runs; the row filter is built from the trimmed txtTaskName text, passed through
        ' objDatabase.Quotes. The Finally block restores the default cursor whether or not the
        ' delete failed.
        Dim objDatabase As New DataBase
        Try
            Cursor.Current = Cursors.WaitCursor
            If taskName = String.Empty = False Then
                objDatabase.DeleteRecord("Delete * from tbltempSchedule where [Task Name] = " & objDatabase.Quotes(Trim(txtTaskName.Text)), "IISGlobalDatabase.mdb", "")
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            Cursor.Current = Cursors.Default
        Finally
            objDatabase = Nothing
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Get All TaskName
    ''' </summary>
    ''' <param name="taskName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetTaskExists(ByVal taskName As String) As Boolean
        Dim objScheduleMgr As Object = Nothing
        Dim vTasks As Object = Nothing
        Dim aTask As Object = Nothing
        Dim i As Integer
        'Open existing job file
        Dim bJobFound As Boolean = False
        On Error Resume Next
        ' Under AT option, each job has a file(extention .job) associated with it.
        ' These files are placed in windows\tasks (Win NT) or winnt\tasks (Win 95)
        ' directories.
        Err.Clear()
        Cursor.Current = Cursors.WaitCursor
        ' Creates a late-bound COM object. With On Error Resume Next active, each step checks
        ' Err.Number and jumps to ExitOnError while bJobFound is still False, so any failure
        ' reports the task as not existing.
        objScheduleMgr = CreateObject("VSSSCHEDULEMGR.JobScheduler")
        If Err.Number <> 0 Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Description)
            GoTo ExitOnError
        End If
        objScheduleMgr.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"
        If Err.Number <> 0 Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Description)
            GoTo ExitOnError
        End If
        ' Clears any leftover error state, so the check after GetTasks reflects only that call.
        Err.Clear()
        vTasks = objScheduleMgr.GetTasks(aTask)
        If Err.Number <> 0 Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Description)
            GoTo ExitOnError
        End If
        ' Scheduler entries are compared as job file names, so "Nightly" is looked up as
        ' "Nightly.job". The EndsWith test is case-sensitive, so a name already ending in ".job"
        ' is left unchanged.
        If taskName.EndsWith(".job") = False Then
            taskName = taskName & ".job"
        End If
        If Not vTasks Is Nothing Then
        Else
            GoTo ExitOnError
        End If
        ' Walks the returned names from index 0 to UBound and stops at the first case-insensitive
        ' match.
        For i = 0 To UBound(vTasks)
            If LCase(vTasks(i)) = LCase(taskName) Then
                bJobFound = True
                Exit For
            End If
        Next
' Reached both on failure and after the loop. It drops the COM and array references, then returns
' the flag.
ExitOnError:
        'CleanUp
        If Not vTasks Is Nothing Then
            vTasks = Nothing
        End If
        If Not objScheduleMgr Is Nothing Then
            objScheduleMgr = Nothing
        End If
        If Not aTask Is Nothing Then
            aTask = Nothing
        End If
        Return bJobFound
    End Function

    ''' <summary>
    ''' insert selected Websites,Virtual directories,Application Pools,
    ''' Application names and Application paths
    ''' </summary>
    ''' <param name="serverName"></param>
    ''' <param name="siteIndex"></param>
    ''' <param name="webSiteName"></param>
    ''' <param name="directoryName"></param>
    ''' <param name="directoryPath"></param>
    ''' <remarks></remarks>
    Private Sub InsertSelectedWebsitesorDirectories(ByVal serverName As String, ByVal siteIndex As String, ByVal webSiteName As String, Optional ByVal directoryName As String = "", Optional ByVal directoryPath As String = "")
        ' Writes one row per call for a single selected item, tagged with the txtTaskName text,
        ' into the table for the current report type. Failures are logged, not raised, so the
        ' caller cannot tell whether the row was stored.
        Dim dataAdapter As New OleDbDataAdapter
        Dim dbConnection As Object = Nothing
        Dim DataBase As New DataBase
        Dim dbName As String
        Dim dblocation As String
        Dim taskName As String
        Dim tableName As String = String.Empty
        Dim siteorDirectory As String = String.Empty
        Try
            dbName = "IISGlobalDatabase.mdb"
            ' The trailing backslash is trimmed before one is added, so a startup folder given
            ' with or without a final separator yields a single one before the file name.
            dblocation = Product.GetApplicationStartupPath().TrimEnd("\"c) & "\" & dbName
            taskName = txtTaskName.Text
            ' siteorDirectory receives the name of the key column, but this method picks its
            ' column list from the report flags below, not from that value.
            tableName = GetTableNameforTask(siteorDirectory)
            ' An empty table name means no report flag matched. The method exits here before any
            ' connection is opened, which is why the Finally block checks dbConnection for
            ' Nothing.
            If tableName.Length = 0 Then
                ErrorLog.ActiveErrorLogWriter.WriteToLog("frmPowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name & "-Insert Values", "TableName cannot be empty")
                Exit Sub
            End If
            DataBase.OpenConnection(dbConnection, dblocation)

            ' The flags are tested here in a different order than in GetTableNameforTask. A
            ' builtin web site selection matches none of these tests and is written by the final
            ' Else into whatever table GetTableNameforTask chose.
            If MainForm.IsVirtualDirectoryReports Or IsBuiltinVirtualDirectory Then
                ' OleDb binds "?" placeholders by position, so each Add call must follow the order
                ' of the column list; the "@..." names are only labels. The table name cannot be a
                ' parameter, so it is concatenated inside brackets.
                dataAdapter.InsertCommand = New OleDbCommand("INSERT INTO [" & tableName & "]([Task Name],[Server Name],[Site Index],[Virtual Directory Name],[Virtual Directory Path]) VALUES (?,?,?,?,?)", dbConnection)
                dataAdapter.InsertCommand.Parameters.Add("@Task Name", OleDbType.VarChar, 1024, "Task Name").Value = taskName
                dataAdapter.InsertCommand.Parameters.Add("@Server Name", OleDbType.VarChar, 1024, "Server Name").Value = serverName
                dataAdapter.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = siteIndex
                dataAdapter.InsertCommand.Parameters.Add("@Virtual Directory Name", OleDbType.VarChar, 1024, "Virtual Directory Name").Value = directoryName
                dataAdapter.InsertCommand.Parameters.Add("@Virtual Directory Path", OleDbType.VarChar, 1024, "Virtual Directory Path").Value = directoryPath
                dataAdapter.InsertCommand.ExecuteNonQuery()
            ElseIf MainForm.IsApplicationsReports Then
                ' Here directoryName and directoryPath fill the application name and path columns
                ' rather than the virtual directory ones.
                dataAdapter.InsertCommand = New OleDbCommand("INSERT INTO [" & tableName & "]([Task Name],[Server Name],[Site Index],[Application Name],[Application Path]) VALUES (?,?,?,?,?)", dbConnection)
                dataAdapter.InsertCommand.Parameters.Add("@Task Name", OleDbType.VarChar, 1024, "Task Name").Value = taskName
                dataAdapter.InsertCommand.Parameters.Add("@Server Name", OleDbType.VarChar, 1024, "Server Name").Value = serverName
                dataAdapter.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = siteIndex
                dataAdapter.InsertCommand.Parameters.Add("@Application Name", OleDbType.VarChar, 1024, "Application Name").Value = directoryName
                dataAdapter.InsertCommand.Parameters.Add("@Application Path", OleDbType.VarChar, 1024, "Application Path").Value = directoryPath
                dataAdapter.InsertCommand.ExecuteNonQuery()
            ElseIf MainForm.IsApplicationPoolReports Or IsBuiltinApplicationPool Then
                ' webSiteName carries the application pool name in this branch. siteIndex and the
                ' optional directory arguments are not written.
                dataAdapter.InsertCommand = New OleDbCommand("INSERT INTO [" & tableName & "]([Task Name],[Server Name],[Application Pool Name]) VALUES (?,?,?)", dbConnection)
                dataAdapter.InsertCommand.Parameters.Add("@Task Name", OleDbType.VarChar, 1024, "Task Name").Value = taskName
                dataAdapter.InsertCommand.Parameters.Add("@Server Name", OleDbType.VarChar, 1024, "Server Name").Value = serverName
                dataAdapter.InsertCommand.Parameters.Add("@Application Pool Name", OleDbType.VarChar, 1024, "Application Pool Name").Value = webSiteName
                dataAdapter.InsertCommand.ExecuteNonQuery()
            ElseIf MainForm.IsCustomReports Then

                ' Custom reports store only the task and server names; every other argument is
                ' ignored.
                dataAdapter.InsertCommand = New OleDbCommand("INSERT INTO [" & tableName & "]([Task Name],[Server Name]) VALUES (?,?)", dbConnection)
                dataAdapter.InsertCommand.Parameters.Add("@Task Name", OleDbType.VarChar, 1024, "Task Name").Value = taskName
                dataAdapter.InsertCommand.Parameters.Add("@Server Name", OleDbType.VarChar, 1024, "Server Name").Value = serverName
                dataAdapter.InsertCommand.ExecuteNonQuery()
            Else
                dataAdapter.InsertCommand = New OleDbCommand("INSERT INTO [" & tableName & "]([Task Name],[Server Name],[Site Index],[Web Site Name]) VALUES (?,?,?,?)", dbConnection)
                dataAdapter.InsertCommand.Parameters.Add("@Task Name", OleDbType.VarChar, 1024, "Task Name").Value = taskName
                dataAdapter.InsertCommand.Parameters.Add("@Server Name", OleDbType.VarChar, 1024, "Server Name").Value = serverName
                dataAdapter.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = siteIndex
                dataAdapter.InsertCommand.Parameters.Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = webSiteName
                dataAdapter.InsertCommand.ExecuteNonQuery()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmPowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name & "-Insert Values", ex.Message)
        Finally
            ' CloseConnection runs only when OpenConnection set dbConnection, including when the
            ' insert itself threw.
            If dbConnection IsNot Nothing Then
                DataBase.CloseConnection(dbConnection)
            End If
            dataAdapter.Dispose()
            DataBase = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Get Work nodes of Websites/Virtual Directories.Application Pools,Application
    ''' and and Application paths
    ''' </summary>
    ''' <param name="siteorDirectory"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetTableNameforTask(ByRef siteorDirectory As String) As String
        ' Maps the active report type to a table and, through the ByRef argument, to the name of
        ' the column that holds the selected item. The standard MainForm flags are checked first.
        ' The builtin tables are considered only when MainForm.IsBuiltinPowerExport is set, and
        ' then the form's own IsBuiltin* flags choose between them. If nothing matches, the
        ' function returns "" and siteorDirectory is left unchanged.
        Dim tableName As String = String.Empty
        Try
            If MainForm.IsWebSiteReports Then
                tableName = "tblWebsitesStandardPowerReports"
                siteorDirectory = "Web Site Name"
            ElseIf MainForm.IsVirtualDirectoryReports Then
                tableName = "tblVirDirStandardPowerReports"
                siteorDirectory = "Virtual Directory Name"
            ElseIf MainForm.IsApplicationsReports Then
                tableName = "tblApplicationsStandardPowerReports"
                siteorDirectory = "Application Name"
            ElseIf MainForm.IsApplicationPoolReports Then
                tableName = "tblAppPoolStandardPowerReports"
                siteorDirectory = "Application Pool Name"
            ElseIf MainForm.IsCustomReports Then
                tableName = "tblCustomStandardPowerReports"
                siteorDirectory = "Server Name"
            ElseIf MainForm.IsBuiltinPowerExport Then
                If IsBuiltinWebSite Then
                    tableName = "tblWebsitesBuiltinPowerReports"
                    siteorDirectory = "Web Site Name"
                ElseIf IsBuiltinVirtualDirectory Then
                    tableName = "tblVirDirBuiltinPowerReports"
                    siteorDirectory = "Virtual Directory Name"
                ElseIf IsBuiltinApplicationPool Then
                    tableName = "tblAppPoolBuiltinPowerReports"
                    siteorDirectory = "Application Pool Name"
                End If
            End If
            Return tableName
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Get Formatted time string 
    ''' </summary>
    ''' <param name="time"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetFormattedTime(ByVal time As String) As String
        ' Converts 12-hour text to a 24-hour "HH:mm" string. For example, "2:05 PM" has its colon
        ' at position 2, giving hour 2, which PM raises to 14; with minute 5 the result is
        ' "14:05". "12:30 AM" drops to hour 0 and gives "00:30", while "12:15 PM" stays at 12. A
        ' string without a colon makes Mid receive a negative length and throw; the error is
        ' logged and "" is returned.
        Dim strMinute As String
        Dim strHour As String
        Dim iHour As Integer
        Dim iMinute As Integer
        Dim iDotPos As Integer
        Dim strAMPM As String
        Dim formattedtime As String = ""
        Try

            ' Extract hour and minute
            iDotPos = InStr(time, ":")
            iHour = CInt(Mid(time, 1, iDotPos - 1))
            iMinute = InStr(time, " ")
            ' Minute converts the whole string to a Date, so it must parse as a time; otherwise
            ' the error path returns "".
            iMinute = Minute(time)
            ' Extract AM or PM
            strAMPM = Strings.Right(time, 2)
            ' Adjust AM/PM hour
            If LCase(strAMPM) = "pm" Then
                If iHour < 12 Then iHour = iHour + 12
            Else
                If iHour = 12 Then iHour = iHour - 12
            End If

            ' Format hour and minute to a string
            formattedtime = Format(iHour, "0#") & ":" & Format(iMinute, "0#")
            Return formattedtime
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            Return formattedtime
        End Try
    End Function

    ''' <summary>
    ''' Check for leap year
    ''' </summary>
    ''' <param name="YYYY"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetLeapYear(ByVal YYYY As Long) As Boolean
        Try
            ' DateSerial rolls an out-of-range day into the next month: 29 February in a year
            ' without that day becomes 1 March, so Month returns 3 and the result is False. On
            ' exception the function returns its current value, which is False unless already set.
            If Month(DateSerial(YYYY, 2, 29)) = 2 Then
                GetLeapYear = True
            Else
                GetLeapYear = False
            End If
            Return GetLeapYear
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            Return GetLeapYear
        End Try
    End Function

    ''' <summary>
    ''' Get selected days based on schedule
    ''' </summary>
    ''' <param name="isForTempTask"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetSelectedDays(Optional ByVal isForTempTask As Boolean = False) As String
        ' Builds the checked days, in Sunday-to-Saturday order, in one of two formats, and also
        ' stores the result in selectedDays. With Monday and Wednesday checked, the default format
        ' gives "MONDAY | WEDNESDAY" and the temp-task format gives "mon, wed". With no box
        ' checked, both formats give "". Errors return "" without updating selectedDays.
        Dim strDays As String = ""
        Try
            If isForTempTask = False Then
                If chkSun.Checked = True Then
                    strDays = strDays & "SUNDAY | "
                End If
                If chkMon.Checked = True Then
                    strDays = strDays & "MONDAY | "
                End If
                If chkTue.Checked = True Then
                    strDays = strDays & "TUESDAY | "
                End If
                If chkWed.Checked = True Then
                    strDays = strDays & "WEDNESDAY | "
                End If
                If chkThu.Checked = True Then
                    strDays = strDays & "THURSDAY | "
                End If
                If chkFri.Checked = True Then
                    strDays = strDays & "FRIDAY | "
                End If
                If chkSat.Checked = True Then
                    strDays = strDays & "SATURDAY | "
                End If
                ' Drops the final three-character separator " | ", so "MONDAY | WEDNESDAY | "
                ' becomes "MONDAY | WEDNESDAY".
                If strDays.EndsWith(" | ") Then
                    strDays = Mid(strDays, 1, Len(strDays) - 3)
                End If
                strDays = UCase(strDays)
                selectedDays = strDays

            Else
                If chkSun.Checked = True Then
                    strDays = strDays & "sun, "
                End If
                If chkMon.Checked = True Then
                    strDays = strDays & "mon, "
                End If
                If chkTue.Checked = True Then
                    strDays = strDays & "tue, "
                End If
                If chkWed.Checked = True Then
                    strDays = strDays & "wed, "
                End If
                If chkThu.Checked = True Then
                    strDays = strDays & "thu, "
                End If
                If chkFri.Checked = True Then
                    strDays = strDays & "fri, "
                End If
                If chkSat.Checked = True Then
                    strDays = strDays & "sat, "
                End If
                If strDays.Trim.EndsWith(",") Then
                    ' Trim removes only the trailing space, so LastIndexOf on the untrimmed string
                    ' still finds the last comma at the same index. "mon, wed, " therefore becomes
                    ' "mon, wed".
                    strDays = strDays.Trim.Substring(0, strDays.LastIndexOf(","))
                End If
                selectedDays = strDays

            End If
            Return strDays
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Load Constructor
    ''' </summary>
    ''' <param name="iscustomReports"></param>
    Public Sub New(Optional ByVal iscustomReports As Boolean = False)
        ' The field defaults are set before InitializeComponent, so any handler raised while the
        ' designer builds the controls sees them.
        IsCreateFilter = False
        IsFilterNothing = False
        Index = 0
        Password = String.Empty
        isBottomTabAdded = False
        CheckTopTabAdded = String.Empty
        ' Stored with the trailing backslash trimmed, matching the path building in
        ' InsertSelectedWebsitesorDirectories.
        _applicationPath = Product.GetApplicationStartupPath().TrimEnd("\"c)
        IsEditWebSite = False
        IsBuiltinApplicationPool = False
        IsBuiltinWebSite = False
        IsBuiltinVirtualDirectory = False
        IsExport = False
        IsPrint = False
        EditExport = False
        IsTimeStamFolder = False
        EditTask = False
        _webSiteMDBName = "WebSiteData.mdb"
        _DotNetMDBName = "WebSiteDotNetData.mdb"
        _webSiteVirDirMDBName = "WebSiteVirDirData.mdb"
        _BuiltinReportsMDBName = "BuiltinReportsMDB.mdb"
        ' The default month lists use the same two formats that GetSelectedDays produces for days:
        ' uppercase names joined by " | ", and short names joined by ", ". All twelve months are
        ' preselected.
        selectedMonths = "JANUARY | FEBRUARY | MARCH | APRIL | MAY | JUNE | JULY | AUGUST | SEPTEMBER | OCTOBER | NOVEMBER | DECEMBER"
        tempselectedMonths = "Jan, Feb, Mar, Apr, May, Jun, Jul, Aug, Sep, Oct, Nov, Dec"
        AllMonths = New String() {"January", "February", "March", "April", "May", "June", "July", "August", "September", "October", "November", "December"}
        ' Lists the seven months that have 31 days, in the same uppercase form as selectedMonths.
        ThirtyOneDayMonths = New String() {"JANUARY", "MARCH", "MAY", "JULY", "AUGUST", "OCTOBER", "DECEMBER"}
        AdvancedScheduleDetails = New AdvancedScheduleInfo()
        IsEditMode = False
        blnActivated = False
        isVirtualDirectorySubNodeSelected = False
        IsEditbyTaskManager = False
        EditTaskName = String.Empty
        EditTab = String.Empty
        EditNode = 0
        WebSiteName = String.Empty
        VirtualDirectoryName = String.Empty
        VirSiteIndex = String.Empty
        TableNamebyEditTaskManager = String.Empty
        WebSiteorAppPoolCommon = String.Empty
        VirDirCommon = String.Empty
        VirSiteIndexCommon = String.Empty
        ScheduleTable = String.Empty
        IsAlreadyLoaded = False
        isProcessCanceled = False
        LastCreatedDate = String.Empty
        IsSelectbackforWebSite = False
        IsBuiltinReportsChanged = False
        BuiltinReportsHeader = String.Empty
        _beforeSelectedReports = String.Empty
        IsEditReports = False
        IsSpaceClick = False
        _isCustomReports = False
        enumeratedTime = 0
        InitializeComponent()
        ' IsEditMode and _isCustomReports are False while InitializeComponent runs and take their
        ' final values only afterwards.
        IsEditMode = True
        _isCustomReports = iscustomReports
    End Sub

    ''' <summary>
    ''' Shows the option groups that apply to the chosen schedule. Text matching no case leaves the
    ''' current visibility unchanged.
    ''' </summary>
    Private Sub cmbSchedule_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSchedule.SelectedIndexChanged
        Dim strScheduleval As String
        Try

            strScheduleval = cmbSchedule.Text
            ' Reset to True on every change; only the "Once" case turns it off again.
            AdvancedScheduleDetails.IsStartDateEnabled = True
            Select Case strScheduleval
                Case "Daily"
                    grpDaily.Visible = True
                    grpMonthly.Visible = False
                    grpOnce.Visible = False
                    grpWeekly.Visible = False
                    grpIdle.Visible = False
                    lblStartTime.Visible = True
                    dtpStartTime.Visible = True
                    cmdAdvanced.Visible = True
                Case "Weekly"
                    grpDaily.Visible = True
                    grpMonthly.Visible = False
                    grpOnce.Visible = True
                    grpWeekly.Visible = True
                    grpIdle.Visible = True
                    ' Choosing Weekly always checks Monday, so at least one day is set. Days
                    ' checked earlier stay checked.
                    chkMon.Checked = True
                    lblStartTime.Visible = True
                    dtpStartTime.Visible = True
                    cmdAdvanced.Visible = True
                Case "Monthly"
                    grpDaily.Visible = True
                    grpMonthly.Visible = True
                    grpOnce.Visible = True
                    grpWeekly.Visible = True
                    grpIdle.Visible = True
                    ' Monthly fills in defaults only where nothing is set yet: the day radio
                    ' button, then the first item of each combo. An empty combo list makes
                    ' Items(0) throw; the error is caught and logged.
                    If rdoDay.Checked = False And rdoMonths.Checked = False Then
                        rdoDay.Checked = True
                    End If
                    If cmbWeeks.Text = String.Empty Then
                        cmbWeeks.Text = cmbWeeks.Items(0)
                    End If
                    If cmbWeekDay.Text = String.Empty Then
                        cmbWeekDay.Text = cmbWeekDay.Items(0)
                    End If
                    lblStartTime.Visible = True
                    dtpStartTime.Visible = True
                    cmdAdvanced.Visible = True
                ' Startup and logon triggers have no time of day, so the start time picker and the
                ' Advanced button are hidden.
                Case "At System Startup"
                    grpDaily.Visible = False
                    grpMonthly.Visible = False
                    grpOnce.Visible = False
                    grpWeekly.Visible = False
                    grpIdle.Visible = False
                    lblStartTime.Visible = False
                    dtpStartTime.Visible = False
                    cmdAdvanced.Visible = False
                Case "At Logon"
                    grpDaily.Visible = False
                    grpMonthly.Visible = False
                    grpOnce.Visible = False
                    grpWeekly.Visible = False
                    grpIdle.Visible = False
                    lblStartTime.Visible = False
                    dtpStartTime.Visible = False
                    cmdAdvanced.Visible = False
                Case "Once"
                    grpDaily.Visible = True
                    grpMonthly.Visible = False
                    grpOnce.Visible = True
                    grpWeekly.Visible = False
                    grpIdle.Visible = False
                    lblStartTime.Visible = True
                    dtpStartTime.Visible = True
                    cmdAdvanced.Visible = True
                    AdvancedScheduleDetails.IsStartDateEnabled = False
                ' "When idle" shows the Once and Idle groups but hides the start time and the
                ' Advanced button.
                Case "When idle"
                    grpDaily.Visible = True
                    grpMonthly.Visible = False
                    grpOnce.Visible = True
                    grpWeekly.Visible = False
                    grpIdle.Visible = True
                    lblStartTime.Visible = False
                    dtpStartTime.Visible = False
                    cmdAdvanced.Visible = False
            End Select

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Blocks the calling thread for 1000 ms. It is Shared and touches no form state.
    ''' </summary>
    Public Shared Sub ThreadMethod()
        Thread.Sleep(1000)
    End Sub

End Class

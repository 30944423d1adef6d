' Lists the report tasks that the external job scheduler holds for ARKIISTaskRunner.exe and shows
' the selected task's properties and report settings. From this list the user can edit, run or
' delete a task, or open its export folder. Every scheduler call goes through a late-bound COM
' object created from the VSSSCHEDULEMGR.JobScheduler ProgID. Report settings live in
' IISGlobalDatabase.mdb, keyed by [Task Name] in tblSchedule and in the per-type report tables
' named in deleteTable. The two stores are reconciled repeatedly: database rows for tasks the
' scheduler no longer lists are deleted, and runner jobs without tblSchedule rows are deleted from
' the scheduler while the list is built. Building the list resets iindex and fills the tree and
' tasklistDatagrid row by row; selecting a node loads the detail panels and records
' SelectedTaskName, which Edit, Run and Delete act on.
#Region " Imports "

Imports Pelvera.ARKIIS.UIManagement.GeneralOptions
Imports Pelvera.ARKIIS.Common
Imports Pelvera.Office.Application.Logging
Imports Microsoft.Web.Administration
Imports System.Drawing.Drawing2D
Imports Pelvera.ARKIIS.Reporting
Imports System.Resources
Imports System.ComponentModel
Imports System.Reflection
#End Region

Partial Public Class frmScheduledTask
    Inherits Form
#Region "     Variables  "
    ''' <summary>
    ''' Row cursor into tasklistDatagrid. GetTaskExists resets it to 0 before a rebuild, and
    ''' LoadTaskProperties and GetCreatedDate write row iindex before it is advanced.
    ''' LoadTaskPropertiesinListBox advances it as well, so it is only meaningful as a row index
    ''' during a rebuild.
    ''' </summary>
    Protected iindex As Integer = 0
    ''' <summary>
    ''' Node text of the last task whose properties loaded successfully, without the '.job' suffix.
    ''' Edit, Run and Delete act on this name; a later selection that fails to load leaves it
    ''' unchanged.
    ''' </summary>
    Protected SelectedTaskName As String = String.Empty
    ' Variable Decalrations.

    Dim deleteTable() As String = {"tblSchedule", "tblWebsitesStandardPowerReports", "tblWebsitesBuiltinPowerReports", _
                "tblVirDirStandardPowerReports", "tblApplicationsStandardPowerReports", "tblVirDirBuiltinPowerReports", _
                "tblAppPoolStandardPowerReports", "tblAppPoolBuiltinPowerReports", "tblCustomStandardPowerReports"}

    ''' <summary>
    ''' Values handed to frmPowerExport.EditNode by cmdEdit_Click. The four standard-report
    ''' constants all equal 0, so for standard reports the edit form learns the type from
    ''' TableNamebyEditTaskManager and the MainForm flags. Only the built-in subgroups get distinct
    ''' values 0, 1 and 2.
    ''' </summary>
    Protected Const WebSiteReport As Integer = 0
    Protected Const VirDirReport As Integer = 0
    Protected Const AppReport As Integer = 0
    Protected Const AppPoolreport As Integer = 0
    Protected Const webSiteBuiltinReports As Integer = 0
    Protected Const VirDirBuiltinReports As Integer = 1
    Protected Const AppPoolBuiltinReports As Integer = 2
    Protected Const CustomReports As Integer = 3


    ''' <summary>
    ''' Set by the KeyPress handlers when Space is pressed on Run, Edit, Delete or Close. The next
    ''' guarded action (Edit, Delete, Run now or the list refresh) sees it, clears it and does
    ''' nothing, so Space does not trigger those actions.
    ''' </summary>
    Dim IsSpaceClick As Boolean = False
#End Region
#Region "     Form_Load  "

    ''' <summary>
    ''' Purges database rows for tasks that have vanished from the scheduler before building the
    ''' list, so the tree and grid are filled only from tasks present in both stores. The buttons
    ''' stay disabled until a node is selected.
    ''' </summary>
    Private Sub ScheduledTask_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            pnlIndividualtask.Visible = False

            '
            ' Finding the task names not existing in the task manager and deleting them from the database.
            '
            DeleteIfTaskNotExistsinDatabase()
            'Loading the task present task manager and database.
            cmdEdit.Enabled = False
            cmdDelete.Enabled = False
            cmdRun.Enabled = False
            ' GetTaskExists returns False when no listed job both runs ARKIISTaskRunner.exe and
            ' has tblSchedule rows, and also when it exits early on a scheduler error; either way
            ' the form closes itself.
            If Not GetTaskExists() Then
                Me.Close()
                Me.Refresh()
            End If
        Catch ex As Exception
            ' Failures here are only logged; the form stays open in whatever state it had reached.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmScheduledTask", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Walks every distinct [Task Name] in tblSchedule and, for each name the scheduler no longer
    ''' lists as an ARKIIS task, deletes that name's rows from all nine tables in deleteTable. The
    ''' read uses an OleDb connection opened here; the deletes go through DeleteRecord with the
    ''' database file name. The function has no Return, so its result is always False, and the
    ''' caller uses it only for its side effect.
    ''' </summary>
    Private Function DeleteIfTaskNotExistsinDatabase() As Boolean
        Dim objDB As pelvera.ARKIIS.Common.DataBase = Nothing
        Dim dataAdapter As OleDb.OleDbDataAdapter = Nothing
        Dim objConnection As OleDb.OleDbConnection = Nothing
        Dim scheduleSet As New DataSet
        objDB = New DataBase
        Dim globalDatabase As String = "IISGlobalDatabase.mdb"
        ' Trimming trailing backslashes before adding one keeps the path well formed: 'C:\App\'
        ' and 'C:\App' both give 'C:\App\IISGlobalDatabase.mdb'.
        Dim dbFilepath As String = pelvera.ARKIIS.Common.Product.GetApplicationStartupPath.TrimEnd("\"c) & "\" & globalDatabase
        Dim rowitem As Object
        Dim deleteTask As String = String.Empty
        Try
            ' If the connection cannot be opened, nothing is read or purged and control falls
            ' through to Finally.
            If objDB.OpenConnection(objConnection, dbFilepath) Then
                ' Selecting distinct names means each task is checked against the scheduler once,
                ' not once per schedule row.
                dataAdapter = New OleDb.OleDbDataAdapter("Select distinct [Task Name] from tblSchedule", objConnection)
                dataAdapter.Fill(scheduleSet, "Result table")
                For Each rowitem In scheduleSet.Tables(0).Rows
                    deleteTask = rowitem("Task Name")
                    ' IsTaskExistsinTaskManager also closes this form when the scheduler lists no
                    ' jobs at all and returns False, so in that case every task name read here is
                    ' purged.
                    If Not IsTaskExistsinTaskManager(taskName:=deleteTask) Then
                        For Each repName As String In deleteTable
                            ' The task name goes through objDB.Quotes before being concatenated
                            ' into the DELETE text. The name is removed from every table in the
                            ' array whether or not that table holds rows for it.
                            objDB.DeleteRecord("Delete * from " & repName & " where [Task Name] = " & objDB.Quotes(deleteTask), _
                              "IISGlobalDatabase.mdb", "")
                        Next
                    End If
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmScheduledTask", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            ' Runs on success and on failure, so the connection opened above is handed back to
            ' CloseConnection on every path.
            objDB.CloseConnection(objConnection)
            objDB = Nothing
            scheduleSet = Nothing
            dataAdapter = Nothing
            objConnection = Nothing
        End Try

    End Function
#End Region
#Region "  Schedule Task Properties Management  "

    ''' <summary>
    ''' Rebuilds the tree view and tasklistDatagrid from the scheduler's job list and returns True
    ''' when at least one task was added. A job is kept only if its ApplicationName is the
    ''' ARKIISTaskRunner.exe in the program folder and tblSchedule has rows for its name. A runner
    ''' job without rows is deleted from the scheduler. Errors are handled with On Error Resume Next
    ''' plus explicit Err.Number checks after creating the scheduler, setting its handle and listing
    ''' tasks; each check logs and exits, which returns False.
    ''' </summary>
    Private Function GetTaskExists() As Boolean

        On Error Resume Next
        Dim objArkiis As Object = Nothing
        Dim tasksList As Object = Nothing
        Dim Obj As Object = Nothing
        Dim comboParameters As Object = Nothing
        Dim retrievedArray As Object = Nothing
        Dim taskCount As Integer
        Dim i As Integer = 0
        Dim jobName As String = String.Empty
        Dim taskManage As New pelvera.ARKIIS.Common.DataBase
        Dim taskObj As Object = Nothing
        Dim schdObj As Object = Nothing
        Dim taskDescription As String = String.Empty
        Dim j As Integer = 0
        Dim taskToCheck As String = String.Empty
        Dim rowExistsbyeditCount As Boolean = False
        Dim deletedFlag As Boolean
        Dim getUbound As Integer
        Dim taskOrschdObj As Integer = 0
        'Clearing Error Information.
        Dim addList As String = String.Empty
        Err.Clear()
        ' The node image keys 'task' and 'SelectedTask' used below come from this image list.
        tvwTasks.ImageList = imgTask
        ' If an error occurs then log the error message 

        objArkiis = CreateObject(progid:="VSSSCHEDULEMGR.JobScheduler")


        If Err.Number <> 0 Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmScheduledTask", System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Description)
            Exit Function
        End If
        ' Every method here sets this same handle on its fresh scheduler object before calling
        ' job, GetTasks, StartTask or DeleteTask on it.
        objArkiis.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"

        If Err.Number <> 0 Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmScheduledTask", System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Description)
            Exit Function
        End If

        ' Clearing here means the check after the listing reports only errors raised by GetTasks
        ' or UBound.
        Err.Clear()

        tasksList = objArkiis.GetTasks(Obj)

        ' A negative upper bound means the scheduler returned an empty list. The form closes and
        ' the function returns False before any node or grid row is touched.
        getUbound = UBound(tasksList)
        If getUbound < 0 Then
            Me.Close()
            Exit Function
        End If

        If Err.Number <> 0 Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmScheduledTask", System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Description)
            Exit Function
        End If

        'Retrieving all the tasknames from Arkiis object and binding it to the treeview.

        If Not tasksList Is Nothing Then

            ' Clearing the nodes and resetting iindex together keeps node order, grid row order
            ' and the row cursor in step for the rebuild.
            tvwTasks.Nodes.Clear()
            iindex = 0
            ' Binding tasknames to the grid and treeview.

            For i = 0 To UBound(tasksList)
                jobName = tasksList(i)
                taskObj = objArkiis.job(jobName)
                schdObj = taskObj.schedule(1)

                'Loading nodes in the Treeview.

                If taskObj.ApplicationName = Product.GetApplicationProgramFilePath & "\ARKIISTaskRunner.exe" Then

                    ' Only jobs launched through ARKIISTaskRunner.exe get here; jobs of other
                    ' programs are skipped unchanged. Example: 'Nightly.job ' trims to
                    ' 'Nightly.job', so addList is 'Nightly', the key looked up in tblSchedule.
                    jobName = Trim(jobName)
                    addList = jobName.Substring(0, jobName.LastIndexOf(".job"))
                    'Finding the taskname is existing but corresponding report tables has been deleted.
                    If taskManage.NumberOfRecords("Select Count(*) from tblSchedule where [Task Name] = " & taskManage.Quotes(addList), "IISGlobalDatabase.mdb") Then
                        ' A nonzero count from NumberOfRecords converts to True. RowCount is
                        ' raised to the number of tasks kept so far, including this one, before
                        ' LoadTaskProperties writes row iindex. The third kept task sets RowCount
                        ' to 3 and is written to row 2.
                        tasklistDatagrid.RowCount = taskCount + 1
                        jobName = jobName.Substring(0, jobName.LastIndexOf(".job"))
                        ' Node key and node text are both the bare task name. tvwTasks_AfterSelect
                        ' and the first-node load below re-append '.job' themselves.
                        tvwTasks.Nodes.Add(jobName, jobName, "task", "SelectedTask")
                        ' Receives the full scheduler name including '.job'; LoadTaskProperties
                        ' strips the suffix itself.
                        LoadTaskProperties(tasksList(i))
                        taskCount += 1
                    Else
                        ' A runner job with no tblSchedule rows is removed from the scheduler,
                        ' keeping the two stores consistent from this side. jobName still carries
                        ' the '.job' form that the scheduler lists.
                        deletedFlag = objArkiis.DeleteTask(jobName)
                    End If
                End If
            Next

            'Loading the properties of the first node of the treeview.

            If taskCount > 0 Then
                ' Fills the properties box for the first node without selecting it, so AfterSelect
                ' does not run and the buttons stay disabled until the user picks a node.
                LoadTaskPropertiesinListBox(taskName:=tvwTasks.Nodes(0).Name & ".job")
                rowExistsbyeditCount = True
            Else
                rowExistsbyeditCount = False
            End If
        End If

        If Not retrievedArray Is Nothing Then
            retrievedArray = Nothing
        End If
        If Not objArkiis Is Nothing Then
            objArkiis = Nothing
        End If
        If Not tasksList Is Nothing Then
            tasksList = Nothing
        End If
        taskManage = Nothing
        ' rowExistsbyeditCount stays False when tasksList is Nothing, so an unreadable list is
        ' treated like an empty one.
        Return rowExistsbyeditCount
    End Function


    ''' <summary>
    ''' Returns True only when the scheduler lists a job whose name equals taskName (with '.job'
    ''' appended if missing) and whose ApplicationName is the ARKIISTaskRunner.exe in the program
    ''' folder. Names are compared with =, whereas RunTask and DeleteSelectedTask lower-case both
    ''' sides. A same-named job of another program, a scheduler that cannot be created, and an empty
    ''' job list all yield False.
    ''' </summary>
    Private Function IsTaskExistsinTaskManager(ByVal taskName As String) As Boolean

        On Error Resume Next
        Dim objArkiis As Object = Nothing
        Dim TasksList As Object = Nothing
        Dim obj As Object = Nothing
        Dim retrievedArray As Object = Nothing
        Dim taskmgr As New pelvera.ARKIIS.Common.DataBase
        Dim i As Integer
        Dim taskObj As Object
        Dim schdObj As Object
        Dim taskDescription As String = String.Empty
        Dim j As Integer = 0
        Dim taskToCheck As String = String.Empty
        Dim rowExistsbyeditCount As Boolean = False
        Dim result As Boolean = False
        'Clearing Error Information.

        Err.Clear()
        objArkiis = CreateObject(progid:="VSSSCHEDULEMGR.JobScheduler")


        If Err.Number <> 0 Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmTask Manager", System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Description)
            Exit Function
        End If
        objArkiis.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"

        If Err.Number <> 0 Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmTask Manager", System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Description)
            Exit Function
        End If

        Err.Clear()

        TasksList = objArkiis.GetTasks(Obj)

        ' When the list is empty the form is closed from inside this check, so a caller looping
        ' over many names, such as the load-time purge, can see the form close mid-loop.
        If UBound(TasksList) < 0 Then
            result = False
            Me.Close()
            Return result
        End If
        ' Callers pass either bare node text ('Nightly') or the full name ('Nightly.job');
        ' normalising here lets both match the scheduler's listed names.
        If Not taskName.EndsWith(".job") Then
            taskName = taskName & ".job"
        End If

        If Err.Number <> 0 Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmTask Manager", System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Description)
            Exit Function
        End If
        If Not TasksList Is Nothing Then

            For i = 0 To UBound(TasksList)
                taskToCheck = TasksList(i)
                If taskToCheck = taskName Then
                    taskObj = objArkiis.job(taskToCheck)
                    schdObj = taskObj.schedule(1)
                    ' The application path check stops a same-named job belonging to another
                    ' program from counting as an ARKIIS task.
                    If taskObj.ApplicationName = Product.GetApplicationProgramFilePath & "\ARKIISTaskRunner.exe" Then
                        result = True
                        Return result
                    End If
                End If
            Next


        End If
        If Not TasksList Is Nothing Then
            TasksList = Nothing
        End If
        If Not objArkiis Is Nothing Then
            objArkiis = Nothing
        End If
        If Not retrievedArray Is Nothing Then
            retrievedArray = Nothing
        End If
        taskmgr = Nothing
        Return result
    End Function

    ''' <summary>
    ''' Converts a weekday and a week-of-month value into display words by comparing them with
    ''' GetWeekDays and GetWeeks members. A value matching no member leaves its ByRef string as the
    ''' caller passed it. The 'Not specified' pair is written only when weekDays equals Nothing and
    ''' weeks does not, because the first test passes whenever weekDays is set or weeks is Nothing.
    ''' </summary>
    Private Sub GetWeekandWeekdays(ByVal weekDays As Object, ByVal weeks As Object, ByRef specifiedWeekday As String, ByRef specifiedWeek As String)
        Try
            If (Not weekDays = Nothing) Or (weeks = Nothing) Then
                If weekDays = GetWeekDays.MONDAY Then
                    specifiedWeekday = "Monday"
                ElseIf weekDays = GetWeekDays.TUESDAY Then
                    specifiedWeekday = "Tuesday"
                ElseIf weekDays = GetWeekDays.WEDNESDAY Then
                    specifiedWeekday = "Wednesday"
                ElseIf weekDays = GetWeekDays.THURSDAY Then
                    specifiedWeekday = "Thursday"
                ElseIf weekDays = GetWeekDays.FRIDAY Then
                    specifiedWeekday = "Friday"
                ElseIf weekDays = GetWeekDays.SATURDAY Then
                    specifiedWeekday = "Saturday"
                ElseIf weekDays = GetWeekDays.SUNDAY Then
                    specifiedWeekday = "Sunday"
                End If
                If weeks = GetWeeks.FIRST Then
                    specifiedWeek = "First"
                ElseIf weeks = GetWeeks.SECOND Then
                    specifiedWeek = "Second"
                ElseIf weeks = GetWeeks.THIRD Then
                    specifiedWeek = "Third"
                ElseIf weeks = GetWeeks.FOURTH Then
                    specifiedWeek = "Fourth"
                ElseIf weeks = GetWeeks.LAST Then
                    specifiedWeek = "Last"
                End If
            Else
                specifiedWeekday = "Not specified"
                specifiedWeek = "Not specified"
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmTask Manager", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Fills rxtScheduleProperties for one task, given its name with '.job', and returns True once
    ''' every section is written. It re-checks the task against the scheduler and tblSchedule first
    ''' and returns False before clearing the box. A failed check therefore leaves the previous
    ''' task's text in place and lets tvwTasks_AfterSelect report the failure. Sections are appended
    ''' in display order: name, Run As, created and modified dates, first schedule, last and next
    ''' run time, status.
    ''' </summary>
    Private Function LoadTaskPropertiesinListBox(ByVal taskName As String) As Boolean
        On Error Resume Next
        Dim objArkiis As Object = Nothing
        Dim retrievedArray As Object = Nothing
        Dim obj As Object = Nothing

        Dim i As Integer = 0
        Dim taskManage As New pelvera.ARKIIS.Common.DataBase
        Dim taskObj As Object = Nothing
        Dim schdObj As Object = Nothing
        Dim taskDescription As String = String.Empty
        Dim j As Integer = 0
        Dim taskToCheck As String = String.Empty
        Dim rowExistsbyeditCount As Boolean = False
        Dim retrievedRunAs As String = String.Empty
        Dim getStatus As String = String.Empty
        Dim resuiredVal As Object = Nothing
        Dim fontCollection As Font
        Dim createdDate As String = String.Empty
        Dim lastModifiedDate As String = String.Empty
        Dim dbCon As New pelvera.ARKIIS.Common.DataBase
        Dim err_ As String = String.Empty
        Dim getSchedulesResult As String = String.Empty
        ' Captured before any section changes the selection font, so every label uses the box's
        ' original family and size in bold.
        fontCollection = Me.rxtScheduleProperties.SelectionFont
        Dim createddate_ As String = String.Empty
        Dim lastModifieddate_ As String = String.Empty
        'Clearing Error Information.

        Err.Clear()
        tvwTasks.ImageList = imgTask

        ' If the scheduler cannot be created, the function returns False before touching the box.
        objArkiis = CreateObject(progid:="VSSSCHEDULEMGR.JobScheduler")

        If Err.Number <> 0 Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmTaskManager", System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Description)
            Exit Function
        End If

        objArkiis.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"

        ' The job is fetched before the existence check. Under On Error Resume Next a missing job
        ' only leaves taskObj empty, and the check below then returns False.
        taskObj = objArkiis.job(taskName)
        schdObj = taskObj.schedule(1)

        ' Strips the suffix for display and for database lookups: 'Nightly.job' becomes 'Nightly'.
        taskName = taskName.Substring(0, taskName.LastIndexOf(".job"))
        If IsTaskExistsinTaskManager(taskName) Then
            ' A task that exists in the scheduler but has no tblSchedule rows is also rejected,
            ' the same rule GetTaskExists applies when filling the tree.
            If dbCon.NumberOfRecords("Select count(*) from tblSchedule where [Task Name] = " & dbCon.Quotes(taskName), "IISGlobalDatabase.mdb") = 0 Then
                Return False
            End If
        Else
            Return False
        End If
        Me.rxtScheduleProperties.Clear()
        ' The wait cursor is set only after the early returns above; it is restored at the end of
        ' the successful path.
        Cursor.Current = Cursors.WaitCursor
        ' Loading Task Name.

        Me.rxtScheduleProperties.SelectionFont = New Font("Tahoma", 10)
        ' Each section assigns a Tahoma font and then immediately replaces it with the bold
        ' captured font, so the second assignment is what the inserted label uses. SelectedText
        ' inserts at the caret, which sits at the end after Clear, so each assignment appends in
        ' order.
        Me.rxtScheduleProperties.SelectionFont = New Font(fontCollection.FontFamily, fontCollection.Size, FontStyle.Bold)
        ' ZoomFactor 3 is reset to 1 by the Run As section, which runs on both of its branches, so
        ' the box ends at zoom 1.
        Me.rxtScheduleProperties.ZoomFactor = 3
        Me.rxtScheduleProperties.SelectedText = "Task Name:" & Chr(13)
        Me.rxtScheduleProperties.SelectedText = taskName & Chr(13) & Chr(13) & Chr(0)
        '
        'Loading Run As user.
        '
        If Not taskObj.account = Nothing Then
            ' The account is compared with Nothing late-bound. An empty or missing account shows
            ' 'Not a valid user', the same text LoadTaskProperties puts in the grid.
            Me.rxtScheduleProperties.SelectionFont = New Font("Tahoma", 10)
            Me.rxtScheduleProperties.SelectionFont = New Font(fontCollection.FontFamily, fontCollection.Size, FontStyle.Bold)
            Me.rxtScheduleProperties.ZoomFactor = 1

            Me.rxtScheduleProperties.SelectedText = "Run As:" & Chr(13)

            Me.rxtScheduleProperties.SelectedText = taskObj.account + Chr(13) + Chr(13)
        Else
            Me.rxtScheduleProperties.SelectionFont = New Font("Tahoma", 10)
            Me.rxtScheduleProperties.SelectionFont = New Font(fontCollection.FontFamily, fontCollection.Size, FontStyle.Bold)
            Me.rxtScheduleProperties.ZoomFactor = 1
            Me.rxtScheduleProperties.SelectedText = "Run As:" & Chr(13)
            Me.rxtScheduleProperties.SelectedText = "Not a valid user" & Chr(13) & Chr(13)
        End If
        '
        'Loading Created Date of the schedule
        '
        GetCreatedDateforTask(taskName, createddate_, lastModifieddate_)

        ' Both dates come from tblSchedule through GetCreatedDateforTask rather than from the
        ' scheduler; an empty result prints 'Not Specified'.
        Me.rxtScheduleProperties.SelectionFont = New Font("Tahoma", 10)
        Me.rxtScheduleProperties.SelectionFont = New Font(fontCollection.FontFamily, fontCollection.Size, FontStyle.Bold)
        Me.rxtScheduleProperties.ZoomFactor = 1
        Me.rxtScheduleProperties.SelectedText = "Created Date:" & Chr(13)
        If createddate_ <> String.Empty Then
            Me.rxtScheduleProperties.SelectedText = createddate_ & Chr(13) & Chr(13)
        Else
            Me.rxtScheduleProperties.SelectedText = "Not Specified" & Chr(13) & Chr(13)
        End If

        'Loading Last Modified Date of the schedule
        '
        Me.rxtScheduleProperties.SelectionFont = New Font("Tahoma", 10)
        Me.rxtScheduleProperties.SelectionFont = New Font(fontCollection.FontFamily, fontCollection.Size, FontStyle.Bold)
        Me.rxtScheduleProperties.ZoomFactor = 1
        Me.rxtScheduleProperties.SelectedText = "Last Modified Date:" & Chr(13)
        If lastModifieddate_ <> String.Empty Then
            Me.rxtScheduleProperties.SelectedText = lastModifieddate_ & Chr(13) & Chr(13)
        Else
            Me.rxtScheduleProperties.SelectedText = "Not Specified" & Chr(13) & Chr(13)
        End If


        '
        'Loading Schedule.
        '
        Me.rxtScheduleProperties.SelectionFont = New Font("Tahoma", 10)
        Me.rxtScheduleProperties.SelectionFont = New Font(fontCollection.FontFamily, fontCollection.Size, FontStyle.Bold)
        Me.rxtScheduleProperties.ZoomFactor = 1
        Me.rxtScheduleProperties.SelectedText = "Schedule:" & Chr(13)
        'Get Schedules for the chosen task name.
        retrievedArray = taskObj.GetSchedules(resuiredVal)
        ' Only element 0 of the GetSchedules result is shown, so a task with several schedules
        ' displays just its first.
        getSchedulesResult = CStr(retrievedArray(0))
        Me.rxtScheduleProperties.SelectionFont = New Font("Tahoma", 10)
        ' The schedule text is the only value written in Regular style. The other values stay bold
        ' because the bold font set for each label is still the selection font when the value is
        ' appended after it.
        Me.rxtScheduleProperties.SelectionFont = New Font(fontCollection.FontFamily, fontCollection.Size, FontStyle.Regular)
        Me.rxtScheduleProperties.ZoomFactor = 1
        Me.rxtScheduleProperties.SelectedText = retrievedArray(0) & Chr(13) & Chr(13)
        '
        'Loading Last run time
        '
        If Not taskObj.LastRunTime = Nothing Then
            ' A run-time string of '0/0/0', a tab and '0:00' is treated like an absent value and
            ' shown as 'Never'. Any other value goes through FormatDateTime with its default
            ' general format.
            If Not taskObj.LastRunTime = "0/0/0" & Chr(9) & "0:00" Then

                Me.rxtScheduleProperties.SelectionFont = New Font("Tahoma", 10)
                Me.rxtScheduleProperties.SelectionFont = New Font(fontCollection.FontFamily, fontCollection.Size, FontStyle.Bold)
                Me.rxtScheduleProperties.ZoomFactor = 1
                Me.rxtScheduleProperties.SelectedText = "Last Run Time:" & Chr(13)
                Me.rxtScheduleProperties.SelectedText = FormatDateTime(taskObj.LastRunTime) & Chr(13) & Chr(13)
            Else
                Me.rxtScheduleProperties.SelectionFont = New Font("Tahoma", 10)
                Me.rxtScheduleProperties.SelectionFont = New Font(fontCollection.FontFamily, fontCollection.Size, FontStyle.Bold)
                Me.rxtScheduleProperties.ZoomFactor = 1
                Me.rxtScheduleProperties.SelectedText = "Last Run Time:" & Chr(13)
                Me.rxtScheduleProperties.SelectedText = "Never" & Chr(13) & Chr(13)
            End If
        Else
            Me.rxtScheduleProperties.SelectionFont = New Font("Tahoma", 10)
            Me.rxtScheduleProperties.SelectionFont = New Font(fontCollection.FontFamily, fontCollection.Size, FontStyle.Bold)
            Me.rxtScheduleProperties.ZoomFactor = 1
            Me.rxtScheduleProperties.SelectedText = "Last Run Time:" & Chr(13)
            Me.rxtScheduleProperties.SelectedText = "Never" & Chr(13) & Chr(13)
        End If

        '
        'Loading Next run time
        '
        If Not taskObj.NextRunTime = Nothing Then
            ' Same sentinel handling as the last run time, except that an absent next run prints
            ' 'Not specified'.
            If Not taskObj.NextRunTime = "0/0/0" & Chr(9) & "0:00" Then

                Me.rxtScheduleProperties.SelectionFont = New Font("Tahoma", 10)
                Me.rxtScheduleProperties.SelectionFont = New Font(fontCollection.FontFamily, fontCollection.Size, FontStyle.Bold)
                Me.rxtScheduleProperties.ZoomFactor = 1
                Me.rxtScheduleProperties.SelectedText = "Next Run Time:" & Chr(13)
                Me.rxtScheduleProperties.SelectedText = FormatDateTime(taskObj.NextRunTime) & Chr(13) & Chr(13)
            Else
                Me.rxtScheduleProperties.SelectionFont = New Font("Tahoma", 10)
                Me.rxtScheduleProperties.SelectionFont = New Font(fontCollection.FontFamily, fontCollection.Size, FontStyle.Bold)
                Me.rxtScheduleProperties.ZoomFactor = 1
                Me.rxtScheduleProperties.SelectedText = "Next Run Time:" & Chr(13)
                Me.rxtScheduleProperties.SelectedText = "Not specified" & Chr(13) & Chr(13)
            End If
        Else
            Me.rxtScheduleProperties.SelectionFont = New Font("Tahoma", 10)
            Me.rxtScheduleProperties.SelectionFont = New Font(fontCollection.FontFamily, fontCollection.Size, FontStyle.Bold)
            Me.rxtScheduleProperties.ZoomFactor = 1
            Me.rxtScheduleProperties.SelectedText = "Next Run Time:" & Chr(13)
            Me.rxtScheduleProperties.SelectedText = "Not specified" & Chr(13) & Chr(13)
        End If

        '
        'Loading the Current Status.
        '
        If Not taskObj.Status = Nothing Then
            ' A status code that matches no GetScheduleStatus name leaves getStatus empty, so the
            ' Status label is followed by a blank line.
            GetStatusforSchedule(taskObj.Status, getStatus)

            Me.rxtScheduleProperties.SelectionFont = New Font("Tahoma", 10)
            Me.rxtScheduleProperties.SelectionFont = New Font(fontCollection.FontFamily, fontCollection.Size, FontStyle.Bold)
            Me.rxtScheduleProperties.ZoomFactor = 1
            Me.rxtScheduleProperties.SelectedText = "Status:" & Chr(13)
            Me.rxtScheduleProperties.SelectedText = getStatus & Chr(13)
        Else
            Me.rxtScheduleProperties.SelectionFont = New Font("Tahoma", 10)
            Me.rxtScheduleProperties.SelectionFont = New Font(fontCollection.FontFamily, fontCollection.Size, FontStyle.Bold)
            Me.rxtScheduleProperties.ZoomFactor = 1
            Me.rxtScheduleProperties.SelectedText = "Status:" & Chr(13)
            Me.rxtScheduleProperties.SelectedText = "Unknown Status" & Chr(13)
        End If

        ' Advances the shared row cursor even though no grid row is written here; the next rebuild
        ' resets it in GetTaskExists.
        iindex += 1
        rowExistsbyeditCount = True
        Cursor.Current = Cursors.Default
        If Not retrievedArray Is Nothing Then
            retrievedArray = Nothing
        End If
        If Not objArkiis Is Nothing Then
            objArkiis = Nothing
        End If
        If Not obj Is Nothing Then
            obj = Nothing
        End If

        taskManage = Nothing
        Return rowExistsbyeditCount
    End Function

    ''' <summary>
    ''' Sets retrievedRunAs to the first entry of the task's GetSchedules result and returns True.
    ''' It sets 'Not scheduled properly.' and returns False when the task is missing from the
    ''' scheduler or has no tblSchedule rows. If the scheduler cannot be created, it returns False
    ''' with retrievedRunAs untouched, and LoadTaskProperties turns that empty value into the same
    ''' text.
    ''' </summary>
    Private Function GetRunAsforCommonDataGrid(ByVal taskName As String, ByRef retrievedRunAs As String) As Boolean

        On Error Resume Next
        Dim objArkiis As Object = Nothing
        Dim retrievedArray As Object = Nothing
        Dim obj As Object = Nothing

        Dim i As Integer = 0
        Dim taskManage As New pelvera.ARKIIS.Common.DataBase
        Dim taskObj As Object = Nothing
        Dim schdObj As Object = Nothing
        Dim taskDescription As String = String.Empty
        Dim j As Integer = 0
        Dim taskToCheck As String = String.Empty
        Dim rowExistsbyeditCount As Boolean = False
        Dim resuiredVal As Object = Nothing
        Dim fontCollection As Font
        Dim createdDate As String = String.Empty
        Dim lastModifiedDate As String = String.Empty
        Dim dbCon As New pelvera.ARKIIS.Common.DataBase
        Dim err_ As String = String.Empty
        Dim getSchedulesResult As String = String.Empty
        fontCollection = Me.rxtScheduleProperties.SelectionFont
        Dim createddate_ As String = String.Empty
        'Clearing Error Information.

        Err.Clear()
        tvwTasks.ImageList = imgTask

        objArkiis = CreateObject(progid:="VSSSCHEDULEMGR.JobScheduler")

        If Err.Number <> 0 Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmScheduledTask", System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Description)
            Exit Function
        End If

        objArkiis.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"


        ' Accepts the name with or without '.job'. For a bare name, LastIndexOf gives -1,
        ' Substring raises, and On Error Resume Next skips the assignment, leaving taskName as
        ' passed.
        taskName = taskName.Substring(0, taskName.LastIndexOf(".job"))
        If IsTaskExistsinTaskManager(taskName) Then
            If dbCon.NumberOfRecords("Select count(*) from tblSchedule where [Task Name] = " & dbCon.Quotes(taskName), "IISGlobalDatabase.mdb") = 0 Then
                retrievedRunAs = "Not scheduled properly."
                Return False
            End If
        Else
            retrievedRunAs = "Not scheduled properly."
            Return False
        End If
        ' The suffix is added back because the scheduler's job lookup takes the full name.
        taskObj = objArkiis.job(taskName & ".job")
        schdObj = taskObj.schedule(1)

        retrievedArray = taskObj.GetSchedules(resuiredVal)
        retrievedRunAs = retrievedArray(0)
        ' Assigning to the function name sets the return value; without it the function would
        ' report False after a successful read.
        GetRunAsforCommonDataGrid = True
        Cursor.Current = Cursors.Default
        If Not retrievedArray Is Nothing Then
            retrievedArray = Nothing
        End If
        If Not objArkiis Is Nothing Then
            objArkiis = Nothing
        End If
        If Not obj Is Nothing Then
            obj = Nothing
        End If

        taskManage = Nothing
    End Function
    ''' <summary>
    ''' Gets whether the task is running or not in task Manager.
    ''' </summary>
    ''' <param name="taskName">Name of the task</param>
    ''' <returns>true/false, not running/running</returns>
    ''' <remarks>false denotes task is running</remarks>
#End Region
#Region " Task Manager Management  "
    ''' <summary>
    ''' Returns True only when the task's status maps to some text other than 'Running'. False also
    ''' comes back when the scheduler cannot be created or the task reports no status.
    ''' cmdDelete_Click refuses the delete on every False.
    ''' </summary>
    Private Function ISTaskRunning(ByVal taskName As String) As Boolean
        On Error Resume Next
        Dim objArkiis As Object = Nothing
        Dim retrievedArray As Object = Nothing
        Dim taskObj As Object = Nothing
        Dim schdObj As Object = Nothing
        Dim taskDescription As String = String.Empty
        Dim retrievedStatus As String = String.Empty
        Dim hasRun As Boolean = False
        'Clearing Error Information.
        Err.Clear()
        Dim done As Boolean = False
        tvwTasks.ImageList = imgTask

        objArkiis = CreateObject(progid:="VSSSCHEDULEMGR.JobScheduler")

        If Err.Number <> 0 Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmScheduledTask", System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Description)
            Exit Function
        End If

        objArkiis.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"
        ' Bare names such as SelectedTaskName get the '.job' suffix the scheduler lookup needs.
        If Not taskName.EndsWith(".job") Then
            taskName = taskName & ".job"
        End If
        taskObj = objArkiis.job(taskName)
        schdObj = taskObj.schedule(1)

        If Not taskObj.Status = Nothing Then
            GetStatusforSchedule(taskObj.Status, getStatus:=retrievedStatus)
            If retrievedStatus = "Running" Then
                done = False
            Else
                done = True
            End If
        End If
        Return done
    End Function
#End Region
#Region "  Load Task properties in Grid and List Boxes  "

    ''' <summary>
    ''' Writes cells 0 to 2 of grid row iindex for one scheduler job given with '.job': the bare
    ''' task name, the account or 'Not a valid user', and the first schedule description.
    ''' GetCreatedDate then fills cells 3 and 4 of the same row, and only after that is iindex
    ''' advanced, so the two calls must stay in this order. The row must already exist;
    ''' GetTaskExists raises RowCount before each call.
    ''' </summary>
    Private Sub LoadTaskProperties(ByVal taskName As String)
        On Error Resume Next
        Dim objArkiis As Object = Nothing
        Dim retrievedArray As Object = Nothing
        Dim obj As Object = Nothing

        Dim i As Integer = 0
        Dim taskManage As New pelvera.ARKIIS.Common.DataBase
        Dim taskObj As Object = Nothing
        Dim schdObj As Object = Nothing
        Dim taskDescription As String = String.Empty
        Dim rowExistsbyeditCount As Boolean = False
        Dim retrievedRunAs As String = String.Empty

        'Clearing Error Information.

        Err.Clear()
        tvwTasks.ImageList = imgTask

        objArkiis = CreateObject(progid:="VSSSCHEDULEMGR.JobScheduler")


        If Err.Number <> 0 Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmScheduledTask", System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Description)
            Exit Sub
        End If

        objArkiis.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"

        taskObj = objArkiis.job(taskName)
        schdObj = taskObj.schedule(1)

        ' From here taskName is bare, e.g. 'Nightly', which is what the grid shows and what the
        ' database is keyed on.
        taskName = taskName.Substring(0, taskName.LastIndexOf(".job"))
        tasklistDatagrid.Rows(iindex).Cells(0).Value = taskName
        If Not taskObj.account = Nothing Then
            tasklistDatagrid.Rows(iindex).Cells(1).Value = (taskObj.account)
        Else
            tasklistDatagrid.Rows(iindex).Cells(1).Value = "Not a valid user"
        End If

        GetRunAsforCommonDataGrid(taskName, retrievedRunAs)
        ' An empty result, such as when the scheduler could not be created inside the call, is
        ' shown with the same text as the failure path.
        If retrievedRunAs = String.Empty Then
            retrievedRunAs = "Not scheduled properly."
        End If
        tasklistDatagrid.Rows(iindex).Cells(2).Value = retrievedRunAs

        GetCreatedDate(taskName)
        iindex += 1

        If Not objArkiis Is Nothing Then
            objArkiis = Nothing
        End If
        If Not obj Is Nothing Then
            obj = Nothing
        End If
        If Not retrievedArray Is Nothing Then
            retrievedArray = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Maps a status string to display text by comparing it with GetScheduleStatus member names:
    ''' 'SCHED_S_TASK_READY' gives 'Ready' and 'SCHED_S_TASK_RUNNING' gives 'Running'. A string
    ''' matching no name leaves getStatus unchanged, and callers start it empty, so unknown codes
    ''' yield an empty status. RunTask, ISTaskRunning and the export-folder link test the exact
    ''' texts produced here, so changing one of them changes those decisions.
    ''' </summary>
    Protected Sub GetStatusforSchedule(ByVal status As String, ByRef getStatus As String)
        Try
            If status = GetScheduleStatus.SCHED_E_ACCOUNT_DBASE_CORRUPT.ToString Then
                getStatus = "Account Corrupted"
            ElseIf status = GetScheduleStatus.SCHED_E_ACCOUNT_INFORMATION_NOT_SET.ToString Then
                getStatus = "Account information not set"
            ElseIf status = GetScheduleStatus.SCHED_E_ACCOUNT_NAME_NOT_FOUND.ToString Then
                getStatus = "No account information"
            ElseIf status = GetScheduleStatus.SCHED_E_CANNOT_OPEN_TASK.ToString Then
                getStatus = "Cannot open task"
            ElseIf status = GetScheduleStatus.SCHED_E_INVALID_TASK.ToString Then
                getStatus = "Invalid task"
            ElseIf status = GetScheduleStatus.SCHED_E_NO_SECURITY_SERVICES.ToString Then
                getStatus = "No security services"
            ElseIf status = GetScheduleStatus.SCHED_E_SERVICE_NOT_INSTALLED.ToString Then
                getStatus = "Task Scheduler Service not installed"
            ElseIf status = GetScheduleStatus.SCHED_E_TASK_NOT_READY.ToString Then
                getStatus = "Not Ready"
            ElseIf status = GetScheduleStatus.SCHED_E_TASK_NOT_RUNNING.ToString Then
                getStatus = "Not running"
            ElseIf status = GetScheduleStatus.SCHED_E_TRIGGER_NOT_FOUND.ToString Then
                getStatus = "No Trigger"
            ElseIf status = GetScheduleStatus.SCHED_E_UNKNOWN_OBJECT_VERSION.ToString Then
                getStatus = "Unsupported"
            ElseIf status = GetScheduleStatus.SCHED_S_EVENT_TRIGGER.ToString Then
                getStatus = "No Trigger"
            ElseIf status = GetScheduleStatus.SCHED_S_TASK_DISABLED.ToString Then
                getStatus = "Disabled"
            ElseIf status = GetScheduleStatus.SCHED_S_TASK_HAS_NOT_RUN.ToString Then
                getStatus = "Not run yet"
            ElseIf status = GetScheduleStatus.SCHED_S_TASK_NO_MORE_RUNS.ToString Then
                getStatus = "No more runs"
            ElseIf status = GetScheduleStatus.SCHED_S_TASK_NO_VALID_TRIGGERS.ToString Then
                getStatus = "No triggers"
            ElseIf status = GetScheduleStatus.SCHED_S_TASK_NOT_SCHEDULED.ToString Then
                getStatus = "Not scheduled"
            ElseIf status = GetScheduleStatus.SCHED_S_TASK_READY.ToString Then
                getStatus = "Ready"
            ElseIf status = GetScheduleStatus.SCHED_S_TASK_RUNNING.ToString Then
                getStatus = "Running"
            ElseIf status = GetScheduleStatus.SCHED_S_TASK_TERMINATED.ToString Then
                getStatus = "Terminated"
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmScheduledTask", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the task's [Created Date] and [Last Modified Date] from tblSchedule into the ByRef
    ''' strings with two single-value reads. A failure is logged and the strings keep whatever the
    ''' reads left; LoadTaskPropertiesinListBox prints 'Not Specified' for an empty one.
    ''' </summary>
    Protected Sub GetCreatedDateforTask(ByVal taskName As String, ByRef createdDate As String, ByRef lastModifiedDate As String)
        Dim dataBaseConnection As New pelvera.ARKIIS.Common.DataBase
        Dim queryOutput As String = String.Empty
        Dim globalDatabase As String = "IISGlobalDatabase.mdb"
        Dim query_created As String = "Select [Created Date] from tblSchedule where [Task Name] = " & dataBaseConnection.Quotes(taskName)
        Dim query_modify As String = "Select[Last Modified Date] from tblSchedule where [Task Name] = " & dataBaseConnection.Quotes(taskName)
        Try

            dataBaseConnection.ReadRecordAdvancedFilterforPowerExport(query_created, globalDatabase, createdDate)
            dataBaseConnection.ReadRecordAdvancedFilterforPowerExport(query_modify, globalDatabase, lastModifiedDate)

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmScheduledTask", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            dataBaseConnection = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Fills individualDatagrid with the task's report, server, filter, export format, export
    ''' directory and printer from tblSchedule. When the task has no rows left, it rebuilds the task
    ''' list through cmdTasks_Click instead of reading.
    ''' </summary>
    Protected Sub DisplayIndividualtask(ByVal taskName As String)
        Dim scheduleDb As New pelvera.ARKIIS.Common.DataBase
        Dim queryOutput As String = String.Empty
        Dim globalDatabase As String = "IISGlobalDatabase.mdb"
        Dim query As String = "Select [Report Name],[Server Name],[Filter],[Export Format],[Export Directory],[Printer] from tblSchedule where [Task Name] = " & scheduleDb.Quotes(taskName)
        Dim checkRecords As String = "Select Count(*) from tblSchedule where [Task Name] = " & scheduleDb.Quotes(taskName)
        Dim errText As String = String.Empty
        Dim myobj = New Object
        Dim Myargs As EventArgs = Nothing
        Try
            If scheduleDb.NumberOfRecords(checkRecords, globalDatabase) = 0 Then

                ' cmdTasks_Click ignores its arguments, so a placeholder sender and Nothing event
                ' args are enough.
                cmdTasks_Click(myobj, Myargs)

                Exit Sub
            End If
            scheduleDb.ReadRecord(query, Me.individualDatagrid, globalDatabase, False, False)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmScheduledTask", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            scheduleDb = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Writes the task's [Report Type] from tblSchedule into cell 3 of row iindex, or 'No reports
    ''' available' when it is empty. It puts the link text into cell 4, which
    ''' tasklistDatagrid_CellContentClick handles. The blue underlined look is set on column 4's
    ''' default style, so it covers every row; it is reapplied on each call.
    ''' </summary>
    Sub GetCreatedDate(ByVal taskName As String)

        Dim dataBaseConnection As New pelvera.ARKIIS.Common.DataBase
        Dim queryOutput As String = String.Empty
        Dim globalDatabase As String = "IISGlobalDatabase.mdb"
        Dim query As String = "Select [Report Type] from tblSchedule where [Task Name] = " & dataBaseConnection.Quotes(taskName)
        Dim errText As String = String.Empty
        Dim getReportType As String = String.Empty
        Try
            dataBaseConnection.ReadRecordAdvancedFilterforPowerExport(query, globalDatabase, getReportType)
            If getReportType <> String.Empty Then
                tasklistDatagrid.Rows(iindex).Cells(3).Value = getReportType
            Else
                tasklistDatagrid.Rows(iindex).Cells(3).Value = "No reports available"
            End If
            tasklistDatagrid.Rows(iindex).Cells(4).Value = "Click here to view details"
            tasklistDatagrid.Columns(4).DefaultCellStyle.ForeColor = Color.Blue
            tasklistDatagrid.Columns(4).DefaultCellStyle.Font = New Font(Control.DefaultFont, FontStyle.Underline)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmScheduledTask", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            dataBaseConnection = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Loads the selected task into the right-hand panels and enables Edit, Delete and Run. A task
    ''' gone from the scheduler has its rows purged from every table in deleteTable; the user is
    ''' told and the list is rebuilt. A task whose properties cannot be loaded is reported and the
    ''' list is rebuilt as well.
    ''' </summary>
    Private Sub tvwTasks_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwTasks.AfterSelect
        Dim dataBaseConnection As String = String.Empty
        Dim dBase As New pelvera.ARKIIS.Common.DataBase

        Try

            ' Selections reported with action Unknown, as code-driven changes are, are ignored, so
            ' programmatic node changes start no scheduler or database work.
            If e.Action = TreeViewAction.[Unknown] Then
                Return
            End If
            'Change the color of the selected node.
            e.Node.ForeColor = Color.Black
            'On Node selection of tree view, the label control and text box control will be visible as true with properties of the associated Task name.
            dataBaseConnection = tvwTasks.SelectedNode.Text
            'Finding the task name not existing in the task manager and delete it.
            If Not IsTaskExistsinTaskManager(dataBaseConnection) Then
                ' dataBaseConnection holds the node text here, which is the bare task name used as
                ' the database key.
                For Each tables As String In deleteTable
                    dBase.DeleteRecord("Delete * from " & tables & " where [Task Name] = " & dBase.Quotes(dataBaseConnection), "IISGlobalDatabase.mdb", "")
                Next
                MessageBox.Show(text:="Unable to retrieve task information for '" & dataBaseConnection & "'.", _
                          caption:="ARKIIS", buttons:=MessageBoxButtons.OK, icon:=MessageBoxIcon.Information)
                cmdTasks_Click(sender, e)
                Exit Sub
            End If

            If Not dataBaseConnection.EndsWith(".job") Then
                dataBaseConnection = dataBaseConnection & ".job"
            End If


            ' The tree is disabled while the scheduler and database are queried so that another
            ' selection cannot start mid-load; Finally re-enables it on every path.
            tvwTasks.Enabled = False

            'Loading Tasks properties in Listbox
            If LoadTaskPropertiesinListBox(taskName:=dataBaseConnection) Then
                ' Re-reads the node text because dataBaseConnection now carries '.job', while the
                ' database and SelectedTaskName use the bare name.
                dataBaseConnection = tvwTasks.SelectedNode.Text
                DisplayIndividualtask(dataBaseConnection)
                txtTName.Text = dataBaseConnection
                cmdEdit.Enabled = True
                cmdDelete.Enabled = True
                cmdRun.Enabled = True
                SelectedTaskName = tvwTasks.SelectedNode.Text
                pnlIndividualtask.Visible = True

            Else
                ' Strips the suffix again so the message shows 'Nightly' rather than
                ' 'Nightly.job'.
                dataBaseConnection = dataBaseConnection.Substring(0, dataBaseConnection.LastIndexOf(".job"))
                MessageBox.Show(text:="Unable to retrieve task information for '" & dataBaseConnection & "'.", _
                                caption:="ARKIIS", buttons:=MessageBoxButtons.OK, icon:=MessageBoxIcon.Exclamation)
                cmdTasks_Click(sender, e)

            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmScheduledTask", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            tvwTasks.Enabled = True
        Finally
            dBase = Nothing
            tvwTasks.Enabled = True
        End Try
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        ' Closing the Scheduled Task windows.
        Me.Close()
    End Sub

    Private Sub cmdTasks_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdTasks.Click
        RefreshTaskorViewTasksList()
    End Sub

    ''' <summary>
    ''' Opens frmPowerExport in edit mode for SelectedTaskName, configured from the task's [Report
    ''' Type] in tblSchedule; built-in reports also use the prefix of [Report Name]. That choice
    ''' sets the constructor flag, EditNode, the report table, the key column names and the MainForm
    ''' type flags. After the dialog closes, the individual grid and the properties box are reloaded
    ''' so edits show at once.
    ''' </summary>
    Private Sub cmdEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdEdit.Click

        Dim povObject As frmPowerExport

        Dim dataBasepath As String = "IISGlobalDatabase.mdb"
        Dim reportQuery As String = String.Empty
        Dim dataBaseConnection As New pelvera.ARKIIS.Common.DataBase
        Dim selectReportType As String = String.Empty
        Dim getreportName As String = String.Empty
        Dim splitArr() As String = Nothing
        Dim getFirstparam As String = String.Empty
        Dim edittaskCheck As Boolean = False
        Try
            ' A pending Space keypress suppresses this click once and is cleared here.
            If IsSpaceClick Then
                IsSpaceClick = False
                Exit Sub
            End If
            ' A task gone from the scheduler is purged from every table in deleteTable and the
            ' list rebuilt, instead of opening the editor.
            If Not IsTaskExistsinTaskManager(SelectedTaskName) Then
                For Each table As String In deleteTable
                    dataBaseConnection.DeleteRecord("Delete * from " & table & " where [Task Name] = " & dataBaseConnection.Quotes(SelectedTaskName), "IISGlobalDatabase", "")
                Next
                MessageBox.Show(text:="The selected task name '" & SelectedTaskName & "' is currently deleted.", _
                    caption:="ARKIIS", buttons:=MessageBoxButtons.OK, icon:=MessageBoxIcon.Information)
                cmdTasks_Click(sender, e)
                dataBaseConnection = Nothing
                Exit Sub
            End If

            reportQuery = "Select [Report Type] from tblSchedule where [Task Name] = " & dataBaseConnection.Quotes(SelectedTaskName)
            dataBaseConnection.ReadRecordAdvancedFilterforPowerExport(reportQuery, dataBasepath, selectReportType)
            ' A blank [Report Type] means the task has no report to edit, so the list is rebuilt
            ' and the editor is not opened.
            If selectReportType.Trim = String.Empty Then
                MessageBox.Show(text:="The selected task name '" & SelectedTaskName & "' has no reports to be edited.", _
                     caption:="ARKIIS", buttons:=MessageBoxButtons.OK, icon:=MessageBoxIcon.Information)
                cmdTasks_Click(sender, e)
                dataBaseConnection = Nothing
                Exit Sub

            End If

            ' Only 'Custom Reports' constructs the edit form with True; every other type uses
            ' False.
            If selectReportType.Trim = "Custom Reports" Then
                povObject = New frmPowerExport(True)
            Else
                povObject = New frmPowerExport(False)
            End If
            reportQuery = "Select [Report Name] from tblSchedule where [Task Name] = " & dataBaseConnection.Quotes(SelectedTaskName)
            dataBaseConnection.ReadRecordAdvancedFilterforPowerExport(reportQuery, dataBasepath, getreportName)
            povObject.IsEditbyTaskManager = True
            povObject.EditTaskName = SelectedTaskName
            ' MainForm.IsPowerExport and the type flags below are shared state set before
            ' ShowDialog. Each recognised report type leaves exactly one type flag True; a type
            ' matching no branch sets only IsPowerExport.
            MainForm.IsPowerExport = True


            If selectReportType.Trim = "Built-in Reports" Then
                MainForm.IsBuiltinPowerExport = True
                MainForm.IsWebSiteReports = False
                MainForm.IsVirtualDirectoryReports = False
                MainForm.IsApplicationPoolReports = False
                MainForm.IsApplicationsReports = False
                MainForm.IsCustomReports = False
                ' Built-in report names are split on '-' and the trimmed first part selects the
                ' subgroup. Example: 'Virtual Directories Reports - Sizes' gives 'Virtual
                ' Directories Reports ', which trims to a match and sets EditNode 1 with
                ' tblVirDirBuiltinPowerReports. Split returns an array even for a name without
                ' '-', which is then compared whole.
                splitArr = Split(getreportName, "-")
                If IsArray(splitArr) Then
                    getFirstparam = splitArr(0)
                    If Trim(getFirstparam) = "Web Sites Reports" Then
                        povObject.EditNode = webSiteBuiltinReports
                        povObject.TableNamebyEditTaskManager = "tblWebsitesBuiltinPowerReports"
                        povObject.WebSiteorAppPoolCommon = "[Web Site Name]"

                        povObject.IsBuiltinWebSite = True
                        povObject.IsBuiltinVirtualDirectory = False
                        povObject.IsBuiltinApplicationPool = False

                    ElseIf Trim(getFirstparam) = "Virtual Directories Reports" Then
                        povObject.EditNode = VirDirBuiltinReports

                        povObject.TableNamebyEditTaskManager = "tblVirDirBuiltinPowerReports"
                        povObject.VirDirCommon = "[Virtual Directory Name]"
                        povObject.VirSiteIndexCommon = "[Site Index]"

                        povObject.IsBuiltinWebSite = False
                        povObject.IsBuiltinVirtualDirectory = True
                        povObject.IsBuiltinApplicationPool = False
                    ElseIf Trim(getFirstparam) = "Application Pools Reports" Then
                        povObject.EditNode = AppPoolBuiltinReports

                        povObject.TableNamebyEditTaskManager = "tblAppPoolBuiltinPowerReports"
                        povObject.WebSiteorAppPoolCommon = "[Application Pool Name]"

                        povObject.IsBuiltinWebSite = False
                        povObject.IsBuiltinVirtualDirectory = False
                        povObject.IsBuiltinApplicationPool = True
                    End If
                End If
            Else
                ' Standard and custom types are matched on the whole trimmed [Report Type]. Each
                ' branch picks the table and the key column names that frmPowerExport uses for
                ' that report kind.
                If Trim(selectReportType) = "Web Sites Standard Reports" Then
                    povObject.EditNode = WebSiteReport
                    povObject.TableNamebyEditTaskManager = "tblWebsitesStandardPowerReports"
                    povObject.WebSiteorAppPoolCommon = "[Web Site Name]"
                    MainForm.IsBuiltinPowerExport = False
                    MainForm.IsWebSiteReports = True
                    MainForm.IsVirtualDirectoryReports = False
                    MainForm.IsApplicationPoolReports = False
                    MainForm.IsApplicationsReports = False
                    MainForm.IsCustomReports = False

                ElseIf Trim(selectReportType) = "Virtual Directories Standard Reports" Then
                    povObject.EditNode = VirDirReport

                    povObject.TableNamebyEditTaskManager = "tblVirDirStandardPowerReports"
                    povObject.VirDirCommon = "[Virtual Directory Name]"
                    povObject.VirSiteIndexCommon = "[Site Index]"

                    MainForm.IsBuiltinPowerExport = False
                    MainForm.IsWebSiteReports = False
                    MainForm.IsVirtualDirectoryReports = True
                    MainForm.IsApplicationPoolReports = False
                    MainForm.IsApplicationsReports = False
                    MainForm.IsCustomReports = False
                ElseIf Trim(selectReportType) = "Applications Standard Reports" Then
                    povObject.EditNode = AppReport

                    povObject.TableNamebyEditTaskManager = "tblApplicationsStandardPowerReports"
                    ' Applications reports reuse VirDirCommon and VirSiteIndexCommon, with
                    ' [Application Name] as the name column.
                    povObject.VirDirCommon = "[Application Name]"
                    povObject.VirSiteIndexCommon = "[Site Index]"

                    MainForm.IsBuiltinPowerExport = False
                    MainForm.IsWebSiteReports = False
                    MainForm.IsVirtualDirectoryReports = False
                    MainForm.IsApplicationPoolReports = False
                    MainForm.IsApplicationsReports = True
                    MainForm.IsCustomReports = False

                ElseIf Trim(selectReportType) = "Application Pool Standard Reports" Then
                    povObject.EditNode = AppPoolreport
                    povObject.TableNamebyEditTaskManager = "tblAppPoolStandardPowerReports"
                    povObject.WebSiteorAppPoolCommon = "[Application Pool Name]"

                    MainForm.IsBuiltinPowerExport = False
                    MainForm.IsWebSiteReports = False
                    MainForm.IsVirtualDirectoryReports = False
                    MainForm.IsApplicationPoolReports = True
                    MainForm.IsApplicationsReports = False
                    MainForm.IsCustomReports = False

                ElseIf selectReportType.Trim = "Custom Reports" Then
                    povObject.EditNode = 0
                    povObject.TableNamebyEditTaskManager = "tblCustomStandardPowerReports"
                    povObject.WebSiteorAppPoolCommon = "[Server Name]"

                    MainForm.IsBuiltinPowerExport = False
                    MainForm.IsWebSiteReports = False
                    MainForm.IsVirtualDirectoryReports = False
                    MainForm.IsApplicationPoolReports = False
                    MainForm.IsApplicationsReports = False
                    MainForm.IsCustomReports = True
                    edittaskCheck = True
                End If
            End If
            ' The dialog is modal, so the reload below runs only after the edit form closes.
            povObject.ShowDialog()

            DisplayIndividualtask(SelectedTaskName)
            ' LoadTaskPropertiesinListBox expects the suffix, so it is appended to the bare
            ' selected name.
            LoadTaskPropertiesinListBox(SelectedTaskName & ".job")
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmScheduledTask", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            povObject = Nothing
            dataBaseConnection = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Starts the named task after checking that it still exists in the scheduler (purging its rows
    ''' otherwise) and still has tblSchedule rows. Only the statuses 'Ready', 'Not run yet' and 'Not
    ''' scheduled' allow a start, and a task whose first schedule is RUN_ON_IDLE is still refused
    ''' with a message. Once StartTask has been called the function returns True; StartTask's own
    ''' result only decides whether a message is shown, and every other path returns False.
    ''' </summary>
    Protected Function RunTask(ByVal taskName As String) As Boolean
        On Error Resume Next

        Dim objArkiis As Object = Nothing
        Dim taskObj As Object = Nothing
        Dim retrievedStatus As String = String.Empty
        Dim db As New pelvera.ARKIIS.Common.DataBase
        Dim started, errorStatus As Boolean
        Dim getSchedule As Object
        Dim scheduleType As Object
        Dim ARKIISObj As Object
        Dim jobsList As Object = Nothing
        Err.Clear()
        Dim MYOBJ1 = New Object
        Dim MyArgs As EventArgs = Nothing

        ' A task missing from the scheduler is purged from every table in deleteTable, the list is
        ' rebuilt, and False is returned.
        If Not IsTaskExistsinTaskManager(taskName) Then
            For Each table As String In deleteTable
                db.DeleteRecord("Delete * from " & table & " where [Task Name] = " & db.Quotes(taskName), "IISGlobalDatabase", "")
            Next
            MessageBox.Show(text:="The selected task name '" & taskName & "' is currently deleted.", _
                caption:="ARKIIS", buttons:=MessageBoxButtons.OK, icon:=MessageBoxIcon.Information)
            cmdTasks_Click(MYOBJ1, MyArgs)
            db = Nothing
            Exit Function
        End If

        ' The count runs against mVariables._globalDatabase; zero rows means there is nothing to
        ' run, and the list is rebuilt.
        If db.NumberOfRecords("Select distinct Count(*) from tblSchedule where [Task Name] = " & db.Quotes(taskName), mVariables._globalDatabase) = 0 Then
            MessageBox.Show(text:="The selected task name '" & taskName & "' has no reports to run.", _
                caption:="ARKIIS", buttons:=MessageBoxButtons.OK, icon:=MessageBoxIcon.Information)
            cmdTasks_Click(MYOBJ1, MyArgs)
            db = Nothing
            Exit Function
        End If

        ARKIISObj = CreateObject(progid:="VSSSCHEDULEMGR.JobScheduler")
        If Err.Number <> 0 Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmScheduledTask", System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Description)
            Exit Function
        End If
        ARKIISObj.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"

        If Err.Number <> 0 Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmScheduledTask", System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Description)
            Exit Function
        End If
        Err.Clear()

        jobsList = ARKIISObj.GetTasks(objArkiis)
        If Err.Number <> 0 Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmScheduledTask", System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Description)
            Exit Function
        End If
        Dim jlu As Integer
        If Not taskName.EndsWith(".job") Then
            taskName = taskName & ".job"
        End If
        If Not jobsList Is Nothing Then
            For jlu = 0 To UBound(jobsList)
                ' Compare the value of the selected tasknames with the tasks retrieved from the ARKIIS object.

                If Not LCase(jobsList(jlu)) = Nothing Then
                    ' Both sides are lower-cased, so a listed 'Nightly.JOB' matches a selected
                    ' 'nightly' once '.job' has been appended.
                    If LCase(jobsList(jlu)) = LCase(taskName) Then

                        ' The job is looked up with taskName as normalised here, not with the
                        ' listed spelling.
                        taskObj = ARKIISObj.job(taskName)
                        'Get the status of the selected task name.
                        If Not taskObj.Status = Nothing Then
                            GetStatusforSchedule(taskObj.Status, getStatus:=retrievedStatus)

                            ' If task status is Ready or not run or task not scheduled then run the task in the Sub task

                            If retrievedStatus = "Ready" Or retrievedStatus = "Not run yet" Or retrievedStatus = "Not scheduled" Then

                                ' Only the first schedule's type is checked for run-on-idle.
                                getSchedule = taskObj.schedule(1)
                                scheduleType = getSchedule.ScheduleType

                                ' If the schedule type is Run on Idle, inform the user about the particular schedule type.
                                If scheduleType = GetRunType.RUN_ON_IDLE Then
                                    ' RUN_ON_IDLE is 7 by its position in GetRunType, and
                                    ' ScheduleType is compared with that number.
                                    MessageBox.Show(text:="Task can be run only when the system is idle.", _
                                                caption:="ARKIIS", buttons:=MessageBoxButtons.OK, icon:=MessageBoxIcon.Information)
                                    Exit Function
                                End If

                                ' Run the selected task.
                                started = ARKIISObj.StartTask(taskName)

                                If started Then
                                Else
                                    MessageBox.Show(text:="'" & SelectedTaskName & "' is not able to run.", _
                                                caption:="ARKIIS", buttons:=MessageBoxButtons.OK, icon:=MessageBoxIcon.Information)
                                End If
                                'Set the status to success.
                                started = True

                                ' Exit For ends the search at the first matching job.
                                RunTask = started
                                Exit For
                            ElseIf retrievedStatus = "Running" Then
                                MessageBox.Show(text:="Task '" & SelectedTaskName & "' is already running.", _
                                                caption:="ARKIIS", buttons:=MessageBoxButtons.OK, icon:=MessageBoxIcon.Information)
                                RunTask = False
                                Exit Function

                            Else
                                ' Any other status, including an empty one from an unknown code,
                                ' is named in the message and the run is refused.
                                MessageBox.Show(text:="The selected task is " & retrievedStatus & _
                                            ". Unable to run the task.", caption:="ARKIIS", _
                                            buttons:=MessageBoxButtons.OK, icon:=MessageBoxIcon.Information)
                                RunTask = False
                                Exit Function
                            End If
                        Else
                            ' A matching job with no status only shows this message; the loop
                            ' carries on and the function returns False.
                            MessageBox.Show(text:="The selected task is not been scheduled. Unable to run the task.", _
                                            caption:="ARKIIS", _
                                            buttons:=MessageBoxButtons.OK, icon:=MessageBoxIcon.Information)
                        End If
                    End If

                End If
            Next

        End If


        If Not jobsList Is Nothing Then
            jobsList = Nothing
        End If
        If Not objArkiis Is Nothing Then
            objArkiis = Nothing
        End If
        If Not retrievedStatus Is Nothing Then
            retrievedStatus = Nothing
        End If
        db = Nothing

    End Function
    ''' <summary>
    ''' Runs the selected task through RunNowTask, which honours a pending Space keypress.
    ''' </summary>
    Private Sub cmdRun_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRun.Click

        RunNowTask()
    End Sub

    ''' <summary>
    ''' Deletes SelectedTaskName from the scheduler, then its rows from tblSchedule and from the one
    ''' report table its report type maps to. A task already gone from the scheduler is purged from
    ''' all tables instead. A task that ISTaskRunning does not report as idle is refused, and the
    ''' user must confirm with Yes.
    ''' </summary>
    Private Sub cmdDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDelete.Click

        Dim globalDatabase As String = "IISGlobalDatabase.mdb"
        Dim povObject As New frmPowerExport(False)
        Dim itemExists As New pelvera.ARKIIS.Common.DataBase
        Dim queryrecord As String = String.Empty
        Dim reportTypeText As String = String.Empty
        Dim reportName As String = String.Empty
        Dim getFirstparam As String = String.Empty
        Dim splitArr() As String = Nothing
        Dim deleteTableName As String = String.Empty
        Try
            If IsSpaceClick Then
                IsSpaceClick = False
                Exit Sub
            End If
            'Deleting the Task name if it is present in the database but not exists in task manager
            If Not IsTaskExistsinTaskManager(SelectedTaskName) Then
                For Each table As String In deleteTable
                    itemExists.DeleteRecord("Delete * from " & table & " where [Task Name] = " & itemExists.Quotes(SelectedTaskName), "IISGlobalDatabase", "")
                Next
                MessageBox.Show(text:="The selected task name '" & SelectedTaskName & "' is currently deleted.", _
                   caption:="ARKIIS", buttons:=MessageBoxButtons.OK, icon:=MessageBoxIcon.Information)
                cmdTasks_Click(sender, e)
                Exit Sub
            End If
            ' ISTaskRunning returns False both for a running task and when the status cannot be
            ' read, so either case refuses the delete.
            If Not ISTaskRunning(SelectedTaskName) Then
                MessageBox.Show(text:="Unable to delete the task since the task '" & SelectedTaskName & "' is running.", _
                         caption:="ARKIIS", buttons:=MessageBoxButtons.OK, icon:=MessageBoxIcon.Information)
                Exit Sub
            End If
            If MessageBox.Show(text:="Are you sure want to delete '" & SelectedTaskName & "'", caption:="ARKIIS", buttons:=MessageBoxButtons.YesNo, icon:=MessageBoxIcon.Question) = DialogResult.Yes Then

                ' Database rows are touched only after the scheduler deletion succeeded, so a
                ' failed deletion leaves both stores unchanged.
                If DeleteSelectedTask(SelectedTaskName) Then
                    'Perform deletion of tasks only after verifying the deletion.
                    queryrecord = "Select [Report Type] from tblSchedule where [Task Name] = " & itemExists.Quotes(SelectedTaskName)
                    ' Report type and name are read before tblSchedule is cleared, because the
                    ' DELETE below removes the rows these reads depend on.
                    itemExists.ReadRecordAdvancedFilterforPowerExport(queryrecord, globalDatabase, reportTypeText)

                    queryrecord = "Select [Report Name] from tblSchedule where [Task Name] = " & itemExists.Quotes(SelectedTaskName)
                    itemExists.ReadRecordAdvancedFilterforPowerExport(queryrecord, globalDatabase, reportName)

                    itemExists.DeleteRecord("Delete * from tblSchedule where [Task Name] = " & itemExists.Quotes(SelectedTaskName), "IISGlobalDatabase.mdb", "")

                    ' The table mapping mirrors cmdEdit_Click: built-in reports go by the first
                    ' '-' part of [Report Name], all others by the whole [Report Type].
                    If reportTypeText.Trim <> String.Empty Then
                        If Trim(reportTypeText) = "Built-in Reports" Then
                            splitArr = Split(reportName, "-")
                            If IsArray(splitArr) Then
                                getFirstparam = splitArr(0)
                                If Trim(getFirstparam) = "Web Sites Reports" Then
                                    deleteTableName = "tblWebsitesBuiltinPowerReports"
                                ElseIf Trim(getFirstparam) = "Virtual Directories Reports" Then
                                    deleteTableName = "tblVirDirBuiltinPowerReports"
                                ElseIf Trim(getFirstparam) = "Application Pools Reports" Then
                                    deleteTableName = "tblAppPoolBuiltinPowerReports"
                                End If
                            End If
                        Else
                            If Trim(reportTypeText) = "Web Sites Standard Reports" Then
                                deleteTableName = "tblWebsitesStandardPowerReports"
                            ElseIf Trim(reportTypeText) = "Virtual Directories Standard Reports" Then

                                deleteTableName = "tblVirDirStandardPowerReports"
                            ElseIf Trim(reportTypeText) = "Applications Standard Reports" Then

                                deleteTableName = "tblApplicationsStandardPowerReports"
                            ElseIf Trim(reportTypeText) = "Application Pool Standard Reports" Then
                                deleteTableName = "tblAppPoolStandardPowerReports"
                            ElseIf Trim(reportTypeText) = "Custom Reports" Then
                                deleteTableName = "tblCustomStandardPowerReports"
                            End If
                        End If
                        itemExists.DeleteRecord("Delete * from " & deleteTableName & " where [Task Name] = " & itemExists.Quotes(SelectedTaskName), "IISGlobalDatabase.mdb", "")
                    End If
                    ' Rebuilds the list so the deleted task disappears and the detail panel is
                    ' hidden.
                    cmdTasks_Click(sender, e)
                End If
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmScheduledTask", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            povObject = Nothing
            itemExists = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Deletes the first scheduler job whose name matches taskName case-insensitively, with '.job'
    ''' appended if missing, and returns DeleteTask's result. No match, or a failure creating the
    ''' scheduler or listing its jobs, returns False without a message. A failing DeleteTask shows a
    ''' message naming SelectedTaskName.
    ''' </summary>
    Protected Function DeleteSelectedTask(ByVal taskName As String) As Boolean
        On Error Resume Next

        Dim objArkiis As Object = Nothing
        Dim retrievedArray As Object = Nothing
        Dim taskObj As Object = Nothing
        Dim retrievedStatus As String = String.Empty
        Dim db As New pelvera.ARKIIS.Common.DataBase
        Dim started, errorStatus As Boolean
        Dim getSchedule As Object
        Dim scheduleType As Object
        Dim ARKIISObj As Object
        Dim jobsList As Object = Nothing
        Err.Clear()
        ARKIISObj = CreateObject(progid:="VSSSCHEDULEMGR.JobScheduler")

        If Err.Number <> 0 Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmScheduledTask", System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Description)
            Exit Function
        End If
        ARKIISObj.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"

        If Err.Number <> 0 Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmScheduledTask", System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Description)
            Exit Function
        End If
        Err.Clear()

        jobsList = ARKIISObj.GetTasks(objArkiis)

        If Err.Number <> 0 Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmScheduledTask", System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Description)
            Exit Function
        End If
        Dim jlu As Integer
        If Not taskName.EndsWith(".job") Then
            taskName = taskName & ".job"
        End If
        If Not jobsList Is Nothing Then
            For jlu = 0 To UBound(jobsList)
                ' Compare the value of the selected tasknames with the tasks retrieved from the ARKIIS object.

                If Not LCase(jobsList(jlu)) = Nothing Then
                    If LCase(jobsList(jlu)) = LCase(taskName) Then

                        ' The name passed is taskName as normalised here, not the listed spelling.
                        errorStatus = ARKIISObj.DeleteTask(taskName)

                        If errorStatus Then
                        Else
                            MessageBox.Show(text:="'" & SelectedTaskName & "' is not able to Delete.", _
                                        caption:="ARKIIS", buttons:=MessageBoxButtons.OK, icon:=MessageBoxIcon.Information)
                        End If
                        DeleteSelectedTask = errorStatus
                        Exit For

                    End If

                End If
            Next

        End If


        If Not jobsList Is Nothing Then
            jobsList = Nothing
        End If
        If Not objArkiis Is Nothing Then
            objArkiis = Nothing
        End If
        If Not retrievedStatus Is Nothing Then
            retrievedStatus = Nothing
        End If
    End Function

#End Region

#Region "     Open Folder Operation from datagrid "

    ''' <summary>
    ''' Opens out the file locations stored under tblSchedule    
    ''' </summary>
    ''' <remarks>tblSchedule is used to bind the export directory for the specified task</remarks>
    Private Function openFile(ByVal taskName As String) As Boolean
        ' The path is built from the task's [Export Directory] plus '\' and the task name; for
        ' example 'D:\Exports' and 'Nightly' give 'D:\Exports\Nightly'.
        Dim objConnect As New OleDb.OleDbConnection
        Dim dbCon As New pelvera.ARKIIS.Common.DataBase
        Dim filePath As String = String.Empty
        Dim globalDatabase As String = "IISGlobalDatabase.mdb"
        Dim dbquery As String = "Select distinct [Export Directory] from tblSchedule where [Task Name] = " & dbCon.Quotes(taskName)
        Try

            dbCon.ReadRecordAdvancedFilterforPowerExport(dbquery, globalDatabase, filePath)
            filePath &= "\" & taskName
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmScheduledTask", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            dbCon = Nothing
            objConnect = Nothing
        End Try
        Try
            If Not filePath = String.Empty Then
                ' Process.Start with a folder path hands it to the shell. If that throws, the
                ' handler below tries xdg-open on an existing directory.
                Process.Start(filePath)
            End If
        Catch ex As Exception
            Try
                ' Mono has no shell that opens a folder: an existing one is handed to xdg-open.
                If Not IO.Directory.Exists(filePath) Then Throw ex
                ' Backslashes become the platform separator, and the path is quoted so that spaces
                ' survive as one argument.
                Process.Start("xdg-open", ControlChars.Quote & filePath.Replace("\"c, IO.Path.DirectorySeparatorChar) & ControlChars.Quote)
            Catch
                ' Any failure of the fallback, including a directory that does not exist, ends in
                ' this warning.
                MessageBox.Show(text:="Unable to open the export folder. Ensure the export folder exists.", _
                            caption:="ARKIIS", buttons:=MessageBoxButtons.OK, icon:=MessageBoxIcon.Warning)
            End Try
        End Try
    End Function

    ''' <summary>
    ''' Handles clicks on link column 4 only. The row's task is looked up in the scheduler, and its
    ''' export folder is opened only when the status text is 'Ready'. 'Not run yet' and other
    ''' statuses get a warning naming the reason, and a missing status is reported as not scheduled.
    ''' </summary>
    Private Sub tasklistDatagrid_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles tasklistDatagrid.CellContentClick
        On Error Resume Next
        ' Header clicks carry row index -1 and are ignored.
        If e.RowIndex < 0 Then
            Exit Sub
        End If
        Select Case e.ColumnIndex.ToString
            Case "4"
                Dim objArkiis As Object = Nothing
                Dim retrievedArray As Object = Nothing
                Dim obj As Object = Nothing

                Dim i As Integer = 0
                Dim taskManage As New pelvera.ARKIIS.Common.DataBase
                Dim taskObj As Object = Nothing
                Dim schdObj As Object = Nothing
                Dim taskDescription As String = String.Empty
                Dim j As Integer = 0
                Dim taskToCheck As String = String.Empty
                Dim rowExistsbyeditCount As Boolean = False
                Dim retrievedStatus As String = String.Empty
                Dim resuiredVal As Object = Nothing
                Dim jobName As String = String.Empty

                'Clearing Error Information.

                Err.Clear()
                tvwTasks.ImageList = imgTask

                objArkiis = CreateObject(progid:="VSSSCHEDULEMGR.JobScheduler")

                If Err.Number <> 0 Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("frmScheduledTask", System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Description)
                    Exit Sub
                End If

                objArkiis.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"

                i = e.RowIndex
                ' Cell 0 holds the bare task name. jobName gets the suffix for the scheduler,
                ' while taskDescription keeps the bare form used in the export path.
                jobName = CStr(tasklistDatagrid.Rows(i).Cells(0).Value)
                taskDescription = CStr(tasklistDatagrid.Rows(i).Cells(0).Value)

                If Not jobName.EndsWith(".job") Then
                    jobName = jobName & ".job"
                End If
                taskObj = objArkiis.job(jobName)
                schdObj = taskObj.schedule(1)
                If Not taskObj.Status = Nothing Then
                    GetStatusforSchedule(taskObj.Status, getStatus:=retrievedStatus)
                    If retrievedStatus = "Ready" Then
                        openFile(taskDescription)
                    ElseIf retrievedStatus = "Not run yet" Then
                        MessageBox.Show(text:="Unable to open the export folder since the scheduled task has not run yet.", _
                            caption:="ARKIIS", buttons:=MessageBoxButtons.OK, icon:=MessageBoxIcon.Warning)
                    Else
                        ' An unknown status code leaves retrievedStatus empty, so this message
                        ' then ends without a status word.
                        MessageBox.Show(text:="Unable to open the export folder, the scheduled task is " & retrievedStatus.ToLower, _
                            caption:="ARKIIS", buttons:=MessageBoxButtons.OK, icon:=MessageBoxIcon.Warning)
                    End If
                Else
                    MessageBox.Show(text:="Unable to open the export folder, the task has not been scheduled.", _
                        caption:="ARKIIS", buttons:=MessageBoxButtons.OK, icon:=MessageBoxIcon.Information)
                End If
                If Not resuiredVal Is Nothing Then
                    resuiredVal = Nothing
                End If
                If Not objArkiis Is Nothing Then
                    objArkiis = Nothing
                End If
                If Not obj Is Nothing Then
                    obj = Nothing
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Restores the normal cursor when the pointer leaves the link column.
    ''' </summary>
    Private Sub tasklistDatagrid_CellMouseLeave(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles tasklistDatagrid.CellMouseLeave
        Try

            If e.ColumnIndex.ToString = "4" Then
                Cursor.Current = Cursors.Default
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmScheduledTask", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows a hand cursor over data cells of the link column; row -1 is the header and keeps the
    ''' normal cursor.
    ''' </summary>
    Private Sub tasklistDatagrid_CellMouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles tasklistDatagrid.CellMouseMove
        Try
            If e.ColumnIndex.ToString = "4" Then
                If e.RowIndex >= 0 Then
                    Cursor.Current = Cursors.Hand
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmScheduledTask", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Swallowing the character and raising IsSpaceClick makes the next guarded action return
    ''' without doing anything; the Edit, Delete and Close handlers below do the same.
    ''' </summary>
    Private Sub cmdRun_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmdRun.KeyPress
        Try

            If e.KeyChar = " "c Then
                IsSpaceClick = True
                e.KeyChar = Chr(0)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmScheduledTask", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    Private Sub cmdEdit_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmdEdit.KeyPress
        Try

            If e.KeyChar = " "c Then
                IsSpaceClick = True
                e.KeyChar = Chr(0)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmScheduledTask", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    Private Sub cmdDelete_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmdDelete.KeyPress
        Try

            If e.KeyChar = " "c Then
                IsSpaceClick = True
                e.KeyChar = Chr(0)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmScheduledTask", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    Private Sub cmdClose_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmdClose.KeyPress
        Try

            If e.KeyChar = " "c Then
                IsSpaceClick = True
                e.KeyChar = Chr(0)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmScheduledTask", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    Private Sub tvwTasks_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tvwTasks.MouseLeave
        Try
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmScheduledTask", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A hand cursor over the whole tree marks its nodes as clickable; MouseLeave restores the
    ''' default.
    ''' </summary>
    Private Sub tvwTasks_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwTasks.MouseMove
        Try
            Cursor.Current = Cursors.Hand
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmScheduledTask", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try

    End Sub

    Private Sub cmdTasks_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdTasks.MouseLeave
        Try
            Cursor.Current = System.Windows.Forms.Cursors.Default
            Me.cmdTasks.ForeColor = Color.Black
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmScheduledTask", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' cmdTasks behaves like a link: hand cursor and blue text on hover, default cursor and black
    ''' text when the pointer leaves.
    ''' </summary>
    Private Sub cmdTasks_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdTasks.MouseMove
        Try
            Cursor.Current = System.Windows.Forms.Cursors.Hand
            Me.cmdTasks.ForeColor = Color.Blue
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmScheduledTask", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Splits Panel1 evenly between the tree and the properties box. The Double from '/ 2' is
    ''' rounded to Integer, so a 301-pixel panel gives 150 to each, because 150.5 rounds to even.
    ''' </summary>
    Private Sub SplitContainer1_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SplitContainer1.SizeChanged
        Dim getControlHeight As Integer = Me.SplitContainer1.Panel1.Height / 2
        Me.tvwTasks.Height = getControlHeight
        Me.rxtScheduleProperties.Height = getControlHeight

    End Sub

    ''' <summary>
    ''' Applies the same half-and-half split once the form is first displayed.
    ''' </summary>
    Private Sub frmScheduledTask_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim getControlHeight As Integer = Me.SplitContainer1.Panel1.Height / 2
        Me.tvwTasks.Height = getControlHeight
        Me.rxtScheduleProperties.Height = getControlHeight
    End Sub

    ''' <summary>
    ''' Rebuilds the task list: hides the detail panel, disables Edit, Delete, Run and the refresh
    ''' button, and calls GetTaskExists with window updates locked so the tree and grid repaint
    ''' once. Every exit path unlocks with LockWindowUpdate(0) and re-enables cmdTasks; when no task
    ''' remains, the form closes.
    ''' </summary>
    Private Sub RefreshTaskorViewTasksList()
        Try
            If IsSpaceClick Then
                IsSpaceClick = False
                Exit Sub
            End If
            Cursor.Current = Cursors.WaitCursor
            ' Passes the form's window handle as an Int32 to LockWindowUpdate.
            LockWindowUpdate(Me.Handle.ToInt32)
            cmdTasks.Enabled = False
            pnlIndividualtask.Visible = False
            cmdEdit.Enabled = False
            cmdDelete.Enabled = False
            cmdRun.Enabled = False
            ' Load common task properties.

            If Not GetTaskExists() Then
                LockWindowUpdate(0)
                cmdTasks.Enabled = True
                Cursor.Current = Cursors.Default
                Me.Close()
                Me.Refresh()
                Exit Sub
            End If
            LockWindowUpdate(0)
            cmdTasks.Enabled = True
            Cursor.Current = Cursors.Default

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmScheduledTask", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            Cursor.Current = Cursors.Default
            cmdTasks.Enabled = True
            LockWindowUpdate(0)
        End Try
    End Sub
    ''' <summary>
    ''' Runs SelectedTaskName through RunTask under a wait cursor, unless a Space keypress is
    ''' pending.
    ''' </summary>
    Private Sub RunNowTask()
        Try
            If IsSpaceClick Then
                IsSpaceClick = False
                Exit Sub
            End If
            Cursor.Current = Cursors.WaitCursor
            RunTask(SelectedTaskName)
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmScheduledTask", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            Cursor.Current = Cursors.Default
        End Try

    End Sub


#End Region

    ''' <summary>
    ''' These four handlers carry no Handles clause and forward to the same logic as the buttons;
    ''' EditTask_Click and DeleteTask_Click pass their own sender and e through.
    ''' </summary>
    Private Sub RefreshTask_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RefreshTaskorViewTasksList()
    End Sub

    Private Sub TaskRunNow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RunNowTask()
    End Sub

    Private Sub EditTask_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        cmdEdit_Click(sender, e)
    End Sub

    Private Sub DeleteTask_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        cmdDelete_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Members take the implicit values 0 to 7 in declaration order. RunTask compares the
    ''' scheduler's ScheduleType with RUN_ON_IDLE by that value, so inserting or reordering members
    ''' changes the check.
    ''' </summary>
    Public Enum GetRunType
        RUN_DAILY
        RUN_WEEKLY
        RUN_MONTHLYDATE
        RUN_MONTHLYDOW
        RUN_ONCE
        RUN_AT_SYSTEMSTART
        RUN_AT_LOGON
        RUN_ON_IDLE

    End Enum
    ''' <summary>
    ''' GetStatusforSchedule compares status strings with these member names through ToString, so
    ''' each name must equal the scheduler's status text exactly; member order and values play no
    ''' part there.
    ''' </summary>
    Public Enum GetScheduleStatus
        SCHED_S_TASK_READY
        SCHED_S_TASK_RUNNING
        SCHED_S_TASK_DISABLED
        SCHED_S_TASK_HAS_NOT_RUN
        SCHED_S_TASK_NO_MORE_RUNS
        SCHED_S_TASK_NOT_SCHEDULED
        SCHED_S_TASK_TERMINATED
        SCHED_S_TASK_NO_VALID_TRIGGERS
        SCHED_S_EVENT_TRIGGER
        SCHED_E_TRIGGER_NOT_FOUND
        SCHED_E_TASK_NOT_READY
        SCHED_E_TASK_NOT_RUNNING
        SCHED_E_SERVICE_NOT_INSTALLED
        SCHED_E_CANNOT_OPEN_TASK
        SCHED_E_INVALID_TASK
        SCHED_E_ACCOUNT_INFORMATION_NOT_SET
        SCHED_E_ACCOUNT_NAME_NOT_FOUND
        SCHED_E_ACCOUNT_DBASE_CORRUPT
        SCHED_E_NO_SECURITY_SERVICES
        SCHED_E_UNKNOWN_OBJECT_VERSION
    End Enum

    ''' <summary>
    ''' Compared by value in GetWeekandWeekdays, where MONDAY to SUNDAY are 0 to 6.
    ''' </summary>
    Public Enum GetWeekDays
        MONDAY
        TUESDAY
        WEDNESDAY
        THURSDAY
        FRIDAY
        SATURDAY
        SUNDAY
    End Enum

    ''' <summary>
    ''' Compared by value in GetWeekandWeekdays, where FIRST to LAST are 0 to 4.
    ''' </summary>
    Public Enum GetWeeks
        FIRST
        SECOND
        THIRD
        FOURTH
        LAST
    End Enum
End Class

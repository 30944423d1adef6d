' Stand-in for VSSSCHEDULEMGR.JobScheduler, the COM wrapper of the Windows Task Scheduler that
' ARKIIS (Power Export, Scheduled Tasks), its cleanup wizard and Pelvera.Office.Application's
' ScheduleTaskSettings reach through CreateObject("VSSSCHEDULEMGR.JobScheduler").
' There is no Task Scheduler here: the tasks are kept in one XML file, ScheduledTasks.xml beside
' this DLL, or the file that the environment variable ARKIIS_SCHEDULER_TASKS names. Nothing starts
' a task by the clock; StartTask starts its program at once (an .exe through mono under Mono).
' Only the members that the callers use are here.
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Xml.Serialization

<ComVisible(True), ProgId("VSSSCHEDULEMGR.JobScheduler")>
Public Class JobScheduler

    Private Shared ReadOnly Serializer As New XmlSerializer(GetType(List(Of VSSScheduleJobDef)))
    Private _tasks As List(Of VSSScheduleJobDef)

    ''' <summary>The key that the callers hand over before any other call.</summary>
    Public Property ScheduleHandle As String

    ''' <summary>The file that holds the tasks.</summary>
    Public Shared ReadOnly Property TasksFile As String
        Get
            Dim file As String = Environment.GetEnvironmentVariable("ARKIIS_SCHEDULER_TASKS")
            If String.IsNullOrEmpty(file) Then file = Path.Combine(Path.GetDirectoryName(GetType(JobScheduler).Assembly.Location), "ScheduledTasks.xml")
            Return file
        End Get
    End Property

    Private ReadOnly Property Tasks As List(Of VSSScheduleJobDef)
        Get
            If _tasks Is Nothing Then
                _tasks = New List(Of VSSScheduleJobDef)
                If File.Exists(TasksFile) Then
                    Using reader As New StreamReader(TasksFile)
                        _tasks = CType(Serializer.Deserialize(reader), List(Of VSSScheduleJobDef))
                    End Using
                End If
            End If
            Return _tasks
        End Get
    End Property

    ''' <summary>The names of all tasks as job files ("Nightly.job"), also handed back through the argument.</summary>
    Public Function GetTasks(ByRef taskNames As Object) As Object
        Dim names() As String = Tasks.Select(Function(t) t.Name & ".job").ToArray()
        taskNames = names
        Return names
    End Function

    ''' <summary>Adds a new task; it is kept once SaveTask is called.</summary>
    Public Sub Addtask(ByVal taskName As String)
        If Find(taskName) IsNot Nothing Then Throw New IOException("The task '" & taskName & "' already exists.")
        Tasks.Add(New VSSScheduleJobDef With {.Name = BareName(taskName)})
    End Sub

    Public Function EditTask(ByVal taskName As String) As VSSScheduleJobDef
        Return Job(taskName)
    End Function

    ''' <summary>The task of that name, with or without ".job"; a missing one raises file not found (53).</summary>
    Public Function Job(ByVal taskName As String) As VSSScheduleJobDef
        Dim found As VSSScheduleJobDef = Find(taskName)
        If found Is Nothing Then Throw New FileNotFoundException("The task '" & taskName & "' does not exist.", BareName(taskName) & ".job")
        Return found
    End Function

    ''' <summary>Writes every task, with the changes made through EditTask, to the tasks file.</summary>
    Public Sub SaveTask()
        Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(TasksFile)))
        Using writer As New StreamWriter(TasksFile)
            Serializer.Serialize(writer, Tasks)
        End Using
    End Sub

    Public Function DeleteTask(ByVal taskName As String) As Boolean
        Dim found As VSSScheduleJobDef = Find(taskName)
        If found Is Nothing Then Return False
        Tasks.Remove(found)
        SaveTask()
        Return True
    End Function

    ''' <summary>Runs the task now: starts its program with its parameters, an .exe through mono under Mono.</summary>
    Public Function StartTask(ByVal taskName As String) As Boolean
        Dim task As VSSScheduleJobDef = Find(taskName)
        If task Is Nothing OrElse String.IsNullOrEmpty(task.ApplicationName) Then Return False
        Dim program As String = task.ApplicationName.Replace("\"c, Path.DirectorySeparatorChar)
        Dim start As New ProcessStartInfo(program, task.Parameters)
        If Type.GetType("Mono.Runtime") IsNot Nothing AndAlso program.EndsWith(".exe", StringComparison.OrdinalIgnoreCase) Then
            ' The runtime copy named after the program (made by the build) lets others see it by name.
            Dim runtime As String = Path.ChangeExtension(program, Nothing)
            start = New ProcessStartInfo(If(File.Exists(runtime), runtime, "mono"), """" & program & """ " & task.Parameters)
        End If
        start.UseShellExecute = False
        task.ProcessId = Process.Start(start).Id
        task.LastRun = Now.ToString("o")
        SaveTask()
        Return True
    End Function

    Private Function Find(ByVal taskName As String) As VSSScheduleJobDef
        Return Tasks.FirstOrDefault(Function(t) String.Equals(t.Name, BareName(taskName), StringComparison.OrdinalIgnoreCase))
    End Function

    Private Shared Function BareName(ByVal taskName As String) As String
        taskName = Trim(taskName)
        If taskName.EndsWith(".job", StringComparison.OrdinalIgnoreCase) Then taskName = taskName.Substring(0, taskName.Length - 4)
        Return taskName
    End Function

End Class

''' <summary>One task: its program, account, idle wait, trigger and the state of its last run.</summary>
Public Class VSSScheduleJobDef

    Public Name As String
    Public Account As String
    <XmlIgnore> Public Password As String
    Public ApplicationName As String
    Public Parameters As String
    Public IdleMinutes As Integer
    Public IdleDeadline As Integer
    Public LastRun As String
    Public ProcessId As Integer
    Public Trigger As New VSSScheduleJob

    ''' <summary>The task's trigger; a task here has one, index 1.</summary>
    Public Function Schedule(ByVal index As Integer) As VSSScheduleJob
        Return Trigger
    End Function

    Public Function EditSchedule(ByVal index As Integer) As VSSScheduleJob
        Return Trigger
    End Function

    ''' <summary>The readable text of each trigger.</summary>
    Public Function GetSchedules(ByRef schedules As Object) As Object
        schedules = New String() {Trigger.Text}
        Return schedules
    End Function

    ''' <summary>The status as the Task Scheduler names it (SCHED_S_TASK_...).</summary>
    Public ReadOnly Property Status As String
        Get
            If IsRunning() Then Return "SCHED_S_TASK_RUNNING"
            If String.IsNullOrEmpty(LastRun) Then Return "SCHED_S_TASK_HAS_NOT_RUN"
            Return "SCHED_S_TASK_READY"
        End Get
    End Property

    Public ReadOnly Property LastRunTime As String
        Get
            If String.IsNullOrEmpty(LastRun) Then Return ""
            Return CStr(Date.Parse(LastRun, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind))
        End Get
    End Property

    Public ReadOnly Property NextRunTime As String
        Get
            Dim nextRun As Date = Trigger.NextRun(Now)
            Return If(nextRun = Date.MinValue, "", CStr(nextRun))
        End Get
    End Property

    Public Sub SetTaskIdleTime(ByVal idleMinutes As Integer, ByVal deadlineMinutes As Integer)
        Me.IdleMinutes = idleMinutes
        IdleDeadline = deadlineMinutes
    End Sub

    Public Sub GetTaskIdleTime(ByRef idleMinutes As Object, ByRef deadlineMinutes As Object)
        idleMinutes = Me.IdleMinutes
        deadlineMinutes = IdleDeadline
    End Sub

    Public Sub GetDaysInterval(ByRef days As Object)
        days = Trigger.DaysInterval
    End Sub

    Public Sub GetWeekInfo(ByRef weeks As Object, ByRef weekDays As Object)
        weeks = Trigger.WeeksInterval
        weekDays = Trigger.WeekDays
    End Sub

    Public Sub GetMonthlyDateInfo(ByRef day As Object, ByRef months As Object)
        day = Trigger.MonthDay
        months = Trigger.Months
    End Sub

    Public Sub GetMonthlyDOWInfo(ByRef week As Object, ByRef weekDay As Object, ByRef months As Object)
        week = Trigger.Week
        weekDay = Trigger.WeekDay
        months = Trigger.Months
    End Sub

    Friend Function IsRunning() As Boolean
        If ProcessId = 0 Then Return False
        Try
            Return Not Process.GetProcessById(ProcessId).HasExited
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class

''' <summary>
''' A trigger. ScheduleType: 0 daily, 1 weekly, 2 monthly on a date, 3 monthly on a week day,
''' 4 once, 5 at system startup, 6 at logon, 7 when idle. Week 0 to 4 is first to last, WeekDay
''' 0 to 6 is Monday to Sunday; week days and months are lists of names ("MONDAY | FRIDAY").
''' </summary>
Public Class VSSScheduleJob

    Private Shared ReadOnly WeekNames() As String = {"First", "Second", "Third", "Fourth", "Last"}
    Private _startDate As String = ""

    Public ScheduleType As Integer
    Public StartTime As String = ""
    Public EndDate As String = ""
    Public DaysInterval As Integer = 1
    Public WeeksInterval As Integer = 1
    Public WeekDays As String = ""
    Public MonthDay As Integer = 1
    Public Week As Integer
    Public WeekDay As Integer
    Public Months As String = ""
    Public RepeatInterval As Integer
    Public RepeatDuration As Integer
    Public RepeatFlag As Integer

    ''' <summary>A trigger always has a start date: an empty one leaves it as it was.</summary>
    Public Property StartDate As String
        Get
            Return _startDate
        End Get
        Set(ByVal value As String)
            If value <> "" Then _startDate = value
        End Set
    End Property

    Public Sub SetDaysInterval(ByVal days As Integer)
        DaysInterval = days
    End Sub

    Public Sub SetWeekInfo(ByVal weeks As Integer, ByVal weekDays As String)
        WeeksInterval = weeks
        Me.WeekDays = weekDays
    End Sub

    Public Sub SetMonthlyDateInfo(ByVal day As Integer, ByVal months As String)
        MonthDay = day
        Me.Months = months
    End Sub

    Public Sub SetMonthlyDOWInfo(ByVal week As Integer, ByVal weekDay As Integer, ByVal months As String)
        Me.Week = week
        Me.WeekDay = weekDay
        Me.Months = months
    End Sub

    ''' <summary>Repeats the task every interval minutes for duration minutes; zeros turn it off.</summary>
    Public Sub SetRepeatTask(ByVal duration As Integer, ByVal interval As Integer, ByVal stopAtEnd As Integer)
        RepeatDuration = duration
        RepeatInterval = interval
        RepeatFlag = stopAtEnd
    End Sub

    Public Sub GetRepeatTask(ByRef interval As Object, ByRef duration As Object, ByRef stopAtEnd As Object)
        interval = RepeatInterval
        duration = RepeatDuration
        stopAtEnd = RepeatFlag
    End Sub

    ''' <summary>The first time after the given one at which the trigger fires; MinValue if none.</summary>
    Friend Function NextRun(ByVal after As Date) As Date
        If ScheduleType > 4 Then Return Date.MinValue
        Dim start As Date = Today, last As Date = Date.MaxValue, parsed As Date, time As TimeSpan
        If Date.TryParse(StartDate, parsed) Then start = parsed.Date
        If Date.TryParse(EndDate, parsed) Then last = parsed.Date
        If Not TimeSpan.TryParse(StartTime, time) AndAlso Date.TryParse(StartDate, parsed) Then time = parsed.TimeOfDay
        Dim day As Date = If(start > after.Date, start, after.Date)
        Do While day <= last AndAlso day < after.AddYears(5)
            If Fires(day, start) AndAlso day + time > after Then Return day + time
            day = day.AddDays(1)
        Loop
        Return Date.MinValue
    End Function

    Private Function Fires(ByVal day As Date, ByVal start As Date) As Boolean
        Select Case ScheduleType
            Case 0
                Return (day - start).Days Mod Math.Max(DaysInterval, 1) = 0
            Case 1
                Dim firstWeek As Date = start.AddDays(-CInt(start.DayOfWeek))
                Return Listed(WeekDays, day.DayOfWeek.ToString) AndAlso ((day - firstWeek).Days \ 7) Mod Math.Max(WeeksInterval, 1) = 0
            Case 2
                Return Listed(Months, day.ToString("MMMM", CultureInfo.InvariantCulture)) AndAlso day.Day = MonthDay
            Case 3
                Dim inWeek As Boolean = If(Week >= 4, day.AddDays(7).Month <> day.Month, (day.Day - 1) \ 7 = Week)
                Return Listed(Months, day.ToString("MMMM", CultureInfo.InvariantCulture)) AndAlso (CInt(day.DayOfWeek) + 6) Mod 7 = WeekDay AndAlso inWeek
            Case Else
                Return day = start
        End Select
    End Function

    ''' <summary>True when the list ("JANUARY | MARCH", "Jan,Mar") holds the name or its short form.</summary>
    Private Shared Function Listed(ByVal list As String, ByVal name As String) As Boolean
        Return list.ToUpperInvariant.Split("|"c, ","c).Any(Function(item) item.Trim <> "" AndAlso name.ToUpperInvariant.StartsWith(item.Trim))
    End Function

    ''' <summary>The trigger as a sentence, as the Scheduled Tasks window shows it.</summary>
    Friend ReadOnly Property Text As String
        Get
            Dim parsed As Date, startDay As String = StartDate, result As String
            If Date.TryParse(StartDate, parsed) Then startDay = parsed.ToShortDateString
            Select Case ScheduleType
                Case 0 : result = "At " & StartTime & " every " & DaysInterval & " day(s)"
                Case 1 : result = "At " & StartTime & " every " & WeekDays & " of every " & WeeksInterval & " week(s)"
                Case 2 : result = "At " & StartTime & " on day " & MonthDay & " of " & Months
                Case 3 : result = "At " & StartTime & " on the " & WeekNames(Math.Min(Math.Max(Week, 0), 4)) & " " & CType((WeekDay + 1) Mod 7, DayOfWeek).ToString & " of " & Months
                Case 4 : Return "At " & StartTime & " on " & startDay
                Case 5 : Return "At system startup"
                Case 6 : Return "At logon"
                Case Else : Return "When the computer is idle"
            End Select
            result &= ", starting " & startDay
            If Date.TryParse(EndDate, parsed) Then result &= ", ending " & parsed.ToShortDateString
            If RepeatInterval > 0 Then result &= ", every " & RepeatInterval & " minute(s) for " & RepeatDuration & " minute(s)"
            Return result
        End Get
    End Property

End Class

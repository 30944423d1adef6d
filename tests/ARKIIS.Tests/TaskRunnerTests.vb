Imports System.IO
Imports System.Reflection
Imports Pelvera.ARKIIS.Common
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.Schedule
Imports Xunit

' The task runner (ARKIISTaskRunner) behind its licence check (TaskRun below).
Public Class TaskRunnerTests

    ''' <summary>
    ''' Builds a data folder, fills a task's rows into its global database, runs the task in a
    ''' separate application domain, then reads the exported CSV to check that only the task's
    ''' chosen sites reached it.
    ''' </summary>
    <Fact>
    Public Sub ATaskRowIsCollectedFromTheServerAndExportedToTheTaskFolder()
        ' NewDataFolder also writes InstallStateFile beside the test host, pointing "ProgramData"
        ' at this folder, so the program's classes resolve their data folder here.
        Dim dataFolder As String = NewDataFolder("runner")
        Dim exportFolder As String = Path.Combine(dataFolder, "Export")
        Dim writer As IErrorLogWriter = Nothing
        Try
            ' The writer is opened before the database is created, so any failure from
            ' CheckandCreateDB or the run is logged into the data folder.
            writer = ErrorLog.CreateErrorLogWriter(LogFileType.TextFile)
            writer.ErrorLogPath = dataFolder
            ' The False call has to succeed because the connection below opens the
            ' IISGlobalDatabase.mdb it leaves in dataFolder.
            Assert.True(New DataBase().CheckandCreateDB(dataFolder, False))
            ' The task as Power Export's Finish saves it: its report row and its chosen sites.
            Using connection As New Jet.JetConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Path.Combine(dataFolder, "IISGlobalDatabase.mdb"))
                connection.Open()
                Dim command As Data.Common.DbCommand = connection.CreateCommand()
                ' Export is True and Print is False, so the run's only output is the CSV file in
                ' exportFolder.
                command.CommandText = "INSERT INTO tblSchedule ([Task Name],[Server Name],[Report Type],[Report Name],[Export Format],[Export Directory],[Printer],[Filter],[Filter Name],[Export],[Print],[Time-stamp],[Created Date],[Last Modified Date]) " &
                    "VALUES ('Nightly','WEB01','Web Sites Standard Reports','Web Sites Reports-Web Site Settings-General','CSV','" & exportFolder & "','',False,'',True,False,False,'','')"
                command.ExecuteNonQuery()
                ' Sites are stored per task and server, with a text index; this row and the next
                ' pair with the schedule row through 'Nightly' and 'WEB01'.
                command.CommandText = "INSERT INTO tblWebsitesStandardPowerReports ([Task Name],[Server Name],[Site Index],[Web Site Name]) VALUES ('Nightly','WEB01','1','Default Web Site')"
                command.ExecuteNonQuery()
                command.CommandText = "INSERT INTO tblWebsitesStandardPowerReports ([Task Name],[Server Name],[Site Index],[Web Site Name]) VALUES ('Nightly','WEB01','2','Intranet')"
                command.ExecuteNonQuery()
            End Using

            ' Blocks until the task's run is done and its domain is unloaded, so the file read
            ' next is complete.
            TaskRun.Run("Nightly", dataFolder)

            ' The export lands in a subfolder named after the task, with the file named server,
            ' hyphen, report name: WEB01 and 'Web Sites Reports-Web Site Settings-General' give
            ' 'WEB01-Web Sites Reports-Web Site Settings-General.csv'.
            Dim exported As String = File.ReadAllText(Path.Combine(exportFolder, "Nightly", "WEB01-Web Sites Reports-Web Site Settings-General.csv"))
            Assert.Contains("Default Web Site", exported)
            Assert.Contains("Intranet", exported)
            Assert.DoesNotContain("Extranet", exported)
        Finally
            ErrorLog.CloseErrorLogWriter(writer)
            ' NewDataFolder created this file, so it is removed here along with the folder.
            File.Delete(InstallStateFile)
            Directory.Delete(dataFolder, True)
        End Try
    End Sub

    ' Started without a task name (the runner started by hand), the runner logs so and closes.
    <Fact>
    Public Sub TheRunnerWithoutATaskNameLogsItAndCloses()
        Dim dataFolder As String = NewDataFolder("runner")
        ' The runner process reads InstallState beside its own program, so the file is copied next
        ' to the runner's assembly.
        Dim program As String = GetType(ARKIISTaskRunner.frmSchedule).Assembly.Location
        Dim installState As String = Path.Combine(Path.GetDirectoryName(program), Path.GetFileName(InstallStateFile))
        File.Copy(InstallStateFile, installState, True)
        ' No argument follows the program path, which is what makes this a run without a task
        ' name.
        Dim runner As Process = Process.Start(New ProcessStartInfo("mono", """" & program & """") With {.UseShellExecute = False})
        Try
            ' Gives the runner at most 60 seconds, and it must exit with code 0.
            Assert.True(runner.WaitForExit(60000))
            Assert.Equal(0, runner.ExitCode)
            ' Every file under "Power Export" is read and joined, since the log's exact name and
            ' subfolder are not fixed by the test.
            Dim logs As String() = Directory.GetFiles(Path.Combine(dataFolder, "Power Export"), "*", SearchOption.AllDirectories)
            Assert.Contains("No task name at run time", String.Join("", logs.Select(Function(log) File.ReadAllText(log))))
        Finally
            ' Reached only after a timeout or a failed assertion, so no stray runner is left
            ' behind.
            If Not runner.HasExited Then runner.Kill()
            File.Delete(installState)
            File.Delete(InstallStateFile)
            Directory.Delete(dataFolder, True)
        End Try
    End Sub

    ' ScheduleTaskSettings, as the cleanup wizard asks it, answers from the scheduler: a task is running
    ' while the program that Run started still runs.
    <Fact>
    Public Sub ATaskIsRunningWhileTheProgramItStartedRuns()
        Dim tasksFile As String = Path.Combine(Path.GetTempPath(), "arkiis-tasks-" & Guid.NewGuid().ToString("N") & ".xml")
        ' Sends the scheduler's task store to a file used only by this test.
        Environment.SetEnvironmentVariable("ARKIIS_SCHEDULER_TASKS", tasksFile)
        Try
            Dim scheduler As New VSSSCHEDULEMGR.JobScheduler()
            scheduler.Addtask("Nightly")
            ' The task starts the 'sleep' program with '2', so the process it starts lives about
            ' two seconds.
            scheduler.EditTask("Nightly").ApplicationName = "sleep"
            scheduler.EditTask("Nightly").Parameters = "2"
            scheduler.SaveTask()
            ' The lookup in "NIGHTLY" ignores case. With the second argument True, the same task
            ' is not reported.
            Assert.True(ScheduleTaskSettings.IsTaskExists("NIGHTLY", False))
            Assert.False(ScheduleTaskSettings.IsTaskExists("NIGHTLY", True))
            Assert.False(ScheduleTaskSettings.IsTaskRunning("Nightly"))

            ' StartTask takes the task's file name, with '.job' appended.
            Assert.True(scheduler.StartTask("Nightly.job"))
            Assert.True(ScheduleTaskSettings.IsTaskRunning("Nightly"))
            ' Three seconds outlasts the two-second sleep, so by then the started process has
            ' ended.
            Threading.Thread.Sleep(3000)
            Assert.False(ScheduleTaskSettings.IsTaskRunning("Nightly"))
        Finally
            Environment.SetEnvironmentVariable("ARKIIS_SCHEDULER_TASKS", Nothing)
            File.Delete(tasksFile)
        End Try
    End Sub

End Class

''' <summary>
''' A task run of the task runner (ARKIISTaskRunner) in an application domain of its own, as in a
''' runner process before its licence check: the check that other tests of this process made is
''' not seen there. Load's steps after the check (run folder and its scratch databases), then
''' frmSchedule's Shown, which runs every tblSchedule row of the task.
''' </summary>
Public Class TaskRun
    Inherits MarshalByRefObject

    ''' <summary>
    ''' TaskRun derives from MarshalByRefObject, so the unwrapped object is a proxy and RunHere
    ''' executes inside the new domain. Unload runs even when RunHere throws.
    ''' </summary>
    Public Shared Sub Run(ByVal task As String, ByVal dataFolder As String)
        Dim domain As AppDomain = AppDomain.CreateDomain("runner", Nothing, AppDomain.CurrentDomain.SetupInformation)
        Try
            CType(domain.CreateInstanceAndUnwrap(GetType(TaskRun).Assembly.FullName, GetType(TaskRun).FullName), TaskRun).RunHere(task, dataFolder)
        Finally
            AppDomain.Unload(domain)
        End Try
    End Sub

    Public Sub RunHere(ByVal task As String, ByVal dataFolder As String)
        Dim writer As IErrorLogWriter = ErrorLog.CreateErrorLogWriter(LogFileType.TextFile)
        Try
            Dim runner As New ARKIISTaskRunner.frmSchedule()
            ' TaskName is private, so it is set by reflection, and renaming that field breaks this
            ' call.
            GetType(ARKIISTaskRunner.frmSchedule).GetField("TaskName", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(runner, task)
            runner.applicationPath = Path.Combine(dataFolder, "Power Export", task, "run")
            Directory.CreateDirectory(runner.applicationPath)
            ' Logs go to the task's folder, dataFolder\Power Export\<task>, one level above the
            ' run folder.
            writer.ErrorLogPath = Path.GetDirectoryName(runner.applicationPath)
            Assert.True(runner.CheckandCreateDB(runner.applicationPath))
            ' Calls the Shown handler directly, with the form as its sender, so the task runs
            ' without the form ever being shown.
            GetType(ARKIISTaskRunner.frmSchedule).GetMethod("frmSchedule_Shown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(runner, {runner, EventArgs.Empty})
        Finally
            ErrorLog.CloseErrorLogWriter(writer)
        End Try
    End Sub

End Class

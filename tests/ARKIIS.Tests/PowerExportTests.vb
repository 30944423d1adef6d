Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Pelvera.ARKIIS
Imports Pelvera.ARKIIS.Common
Imports Pelvera.Office.Application.Logging
Imports Xunit

''' <summary>
''' Power Export and Scheduled Tasks of the main program, from the step after its
''' licence check. The main window is the program's own (My.Forms.MainForm, whose report kind the
''' wizard reads); its menu items open the modal windows, which a timer answers as a user would.
''' The scheduler keeps this test's tasks in a file of its own (ARKIIS_SCHEDULER_TASKS).
''' </summary>
Public Class PowerExportTests
    Implements IDisposable

    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance

    Private ReadOnly dataFolder As String = NewDataFolder("power")
    Private ReadOnly exportFolder As String = Path.Combine(dataFolder, "Export")
    Private ReadOnly currentFolder As String = Environment.CurrentDirectory
    Private ReadOnly writer As IErrorLogWriter
    Private ReadOnly db As New DataBase

    Public Sub New()
        Environment.SetEnvironmentVariable("ARKIIS_SCHEDULER_TASKS", Path.Combine(dataFolder, "ScheduledTasks.xml"))
        ' As the program's Startup: its application object (the Run As account), log, databases.
        MyProject.GetProperty("Application", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Environment.CurrentDirectory = dataFolder
        writer = ErrorLog.CreateErrorLogWriter(LogFileType.Debug)
        writer.ErrorLogPath = dataFolder
        Assert.True(db.CheckandCreateDB(dataFolder, False))
        db.AddServerToDB(New List(Of String) From {"WEB01", "WEB02"})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        MainWindow().Dispose()
        Environment.SetEnvironmentVariable("ARKIIS_SCHEDULER_TASKS", Nothing)
        Environment.CurrentDirectory = currentFolder
        ErrorLog.CloseErrorLogWriter(writer)
        File.Delete(InstallStateFile)
        Directory.Delete(dataFolder, True)
    End Sub

    Private Shared ReadOnly MyProject As Type = GetType(MainForm).Assembly.GetType("Pelvera.ARKIIS.My.MyProject")

    ''' <summary>The program's main window, My.Forms.MainForm.</summary>
    Private Shared Function MainWindow() As MainForm
        Dim forms As Object = MyProject.GetProperty("Forms", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Return CType(forms.GetType().GetProperty("MainForm", Flags).GetValue(forms), MainForm)
    End Function

    Private Shared Function [When](ByVal ready As Func(Of Boolean), ByVal act As Action) As Tuple(Of Func(Of Boolean), Action)
        Return Tuple.Create(ready, act)
    End Function

    Private Shared Function Open(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().FirstOrDefault()
    End Function

    ''' <summary>
    ''' Runs action while a timer answers each message box (Yes, else OK) and plays the steps in
    ''' turn, each once it is ready; returns the messages. A step is posted, so that the modal
    ''' window it opens runs in its own loop. After 90 seconds the top modal window is closed, posted
    ''' too, so that the question its closing asks is answered.
    ''' </summary>
    Private Shared Function Driving(ByVal action As Action, ByVal ParamArray steps As Tuple(Of Func(Of Boolean), Action)()) As List(Of String)
        Dim messages As New List(Of String), index As Integer = 0
        Dim poster As New Form(), deadline As Date = Now.AddSeconds(90)
        Dim handle As IntPtr = poster.Handle
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each open As Form In Application.OpenForms
                                       Dim text As FieldInfo = open.GetType().GetField("msgbox_text", Flags)
                                       If text IsNot Nothing Then
                                           messages.Add(CStr(text.GetValue(open)))
                                           Dim answers = open.Controls.OfType(Of Button)().OrderBy(Function(b) b.Text.Replace("&", "") <> "Yes")
                                           answers.First(Function(b) "Yes OK".Contains(b.Text.Replace("&", ""))).PerformClick()
                                           Return
                                       End If
                                   Next
                                   If Now > deadline Then
                                       Dim last As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal)
                                       If last IsNot Nothing Then poster.BeginInvoke(New Action(AddressOf last.Close))
                                       deadline = Now.AddSeconds(10)
                                   ElseIf index < steps.Length AndAlso steps(index).Item1.Invoke() Then
                                       index += 1
                                       poster.BeginInvoke(steps(index - 1).Item2)
                                   End If
                               End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Dispose()
            poster.Dispose()
        End Try
        Assert.Equal(steps.Length, index)
        Return messages
    End Function

    ''' <summary>
    ''' Power Export > Web Sites Reports. Next without a report is refused; two reports, two
    ''' sites of WEB01, a new saved filter for one report (Web Site Name = Intranet), CSV, the task
    ''' name and its password; Finish saves the task in the scheduler (the task runner with the task
    ''' as its parameter) and in tblSchedule with its sites, and the task runner then exports the
    ''' reports of those sites, the filtered one with Intranet only.
    ''' </summary>
    <Fact>
    Public Sub PowerExportSavesATaskThatTheTaskRunnerRuns()
        Dim main As MainForm = MainWindow()
        Dim wizard As frmPowerExport = Nothing
        Dim atStep = Function(name As String) As Boolean
                         wizard = Open(Of frmPowerExport)()
                         Return wizard IsNot Nothing AndAlso wizard.lblCount.Text = name AndAlso wizard.cmdNext.Enabled AndAlso Open(Of frmPassword)() Is Nothing AndAlso
                             Open(Of frmPowerExportFilter)() Is Nothing AndAlso Open(Of frmAdvancedFilter)() Is Nothing
                     End Function
        Dim messages As List(Of String) = Driving(
            Sub() main.WebSiteSettingsToolStripMenuItem.PerformClick(),
            [When](Function() atStep("Step 1"), Sub() wizard.cmdNext.PerformClick()),
            [When](Function() atStep("Step 1"),
                   Sub()
                       Dim settings As TreeNode = wizard.tvwReports.Nodes("WebSiteReports").Nodes("WebSiteSettings")
                       settings.Nodes("General").Checked = True
                       settings.Nodes("ASP").Nodes("Session").Checked = True
                       wizard.cmdNext.PerformClick()
                   End Sub),
            [When](Function() atStep("Step 2"),
                   Sub()
                       Dim server As TreeNode = wizard.tvwWebSiteCollection.Nodes("WEB01")
                       server.Expand()
                       server.Nodes("Default Web Site").Checked = True
                       server.Nodes("Intranet").Checked = True
                       wizard.cmdNext.PerformClick()
                   End Sub),
            [When](Function() atStep("Step 3"),
                   Sub() GetType(DataGridView).GetMethod("OnCellContentClick", Flags).Invoke(wizard.Filterdatagrid, {New DataGridViewCellEventArgs(wizard.Filterdatagrid.Columns("Filter").Index, 0)})),
            [When](Function() Open(Of frmPowerExportFilter)() IsNot Nothing, Sub() Open(Of frmPowerExportFilter)().cmdNew.PerformClick()),
            [When](Function() Open(Of frmAdvancedFilter)() IsNot Nothing,
                   Sub()
                       Dim filter As frmAdvancedFilter = Open(Of frmAdvancedFilter)()
                       filter.txtFilterName.Text = "OnlyIntranet"
                       filter.cboField.SelectedIndex = filter.cboField.Items.IndexOf("[Web Site Name]")
                       filter.cboOperator.SelectedIndex = 0
                       filter.cboValue.Text = "Intranet"
                       filter.cmdAdd.PerformClick()
                       filter.cmdOK.PerformClick()
                   End Sub),
            [When](Function() Open(Of frmAdvancedFilter)() Is Nothing AndAlso Open(Of frmPowerExportFilter)()?.lstFilters.SelectedIndex > 0,
                   Sub() Open(Of frmPowerExportFilter)().cmdOK.PerformClick()),
            [When](Function() atStep("Step 3"), Sub() wizard.cmdNext.PerformClick()),
            [When](Function() atStep("Step 4"),
                   Sub()
                       wizard.rdoCSV.Checked = True
                       wizard.cmdNext.PerformClick()
                   End Sub),
            [When](Function() atStep("Step 5"),
                   Sub()
                       wizard.txtTaskName.Text = "Nightly"
                       wizard.cmdNext.PerformClick()
                   End Sub),
            [When](Function() Open(Of frmPassword)() IsNot Nothing,
                   Sub()
                       Dim password As frmPassword = Open(Of frmPassword)()
                       password.txtPassword.Text = "secret"
                       password.txtConfirm.Text = "secret"
                       password.cmdOK.PerformClick()
                   End Sub),
            [When](Function() atStep("Step 6"), Sub() wizard.cmdNext.PerformClick()))
        Assert.Equal({"Select atleast one report to proceed.", "Task created successfully"}, messages.ToArray())

        Dim task As VSSSCHEDULEMGR.VSSScheduleJobDef = New VSSSCHEDULEMGR.JobScheduler().Job("Nightly")
        Assert.Equal(Product.GetApplicationProgramFilePath() & "\ARKIISTaskRunner.exe", task.ApplicationName)
        Assert.Equal("""Nightly"" ""1""", task.Parameters)
        Assert.Equal(2, db.NumberOfRecords("select count(*) from tblSchedule where [Task Name] = 'Nightly' and [Export Format] = 'CSV'", "IISGlobalDatabase.mdb"))
        Assert.Equal(2, db.NumberOfRecords("select count(*) from tblWebsitesStandardPowerReports where [Task Name] = 'Nightly'", "IISGlobalDatabase.mdb"))

        TaskRun.Run("Nightly", dataFolder)
        Dim general As String = File.ReadAllText(Path.Combine(exportFolder, "Nightly", "WEB01-Web Sites Reports-Web Site Settings-General.csv"))
        Assert.Contains("OnlyIntranet", general)
        Assert.Contains("WEB01,Intranet", general)
        Assert.DoesNotContain("Default Web Site", general)
        Dim session As String = File.ReadAllText(Path.Combine(exportFolder, "Nightly", "WEB01-Web Sites Reports-Web Site Settings-ASP-Session.csv"))
        Assert.Contains("WEB01,Default Web Site", session)
        Assert.Contains("WEB01,Intranet", session)
        Assert.DoesNotContain("Extranet", session)
    End Sub

    ''' <summary>
    ''' Power Export > Scheduled Tasks lists a task saved as the wizard saves it. Its export
    ''' folder link is refused before the task has run; Run starts the task's program through the
    ''' scheduler; then the link opens the folder (xdg-open, as Mono has no shell for a folder); Edit
    ''' reopens the wizard with the task's report; Delete removes it from the scheduler and the tables.
    ''' </summary>
    <Fact>
    Public Sub ScheduledTasksListRunEditAndDeleteATask()
        Dim scheduler As New VSSSCHEDULEMGR.JobScheduler()
        scheduler.Addtask("Nightly")
        scheduler.EditTask("Nightly").ApplicationName = Product.GetApplicationProgramFilePath() & "\ARKIISTaskRunner.exe"
        scheduler.EditTask("Nightly").Parameters = """Nightly"" ""1"""
        scheduler.SaveTask()
        db.DeleteRecord("INSERT INTO tblSchedule ([Task Name],[Server Name],[Report Type],[Report Name],[Export Format],[Export Directory],[Printer],[Filter],[Filter Name],[Export],[Print],[Time-stamp],[Created Date],[Last Modified Date]) " &
            "VALUES ('Nightly','WEB01','Web Sites Standard Reports','Web Sites Reports-Web Site Settings-General','CSV','" & exportFolder & "','',False,'Not Applied',True,False,False,'','')", "IISGlobalDatabase.mdb")
        db.DeleteRecord("INSERT INTO tblWebsitesStandardPowerReports ([Task Name],[Server Name],[Site Index],[Web Site Name]) VALUES ('Nightly','WEB01','2','Intranet')", "IISGlobalDatabase.mdb")

        Dim main As MainForm = MainWindow()
        ' Shown's licence check left out: Mono raises Shown once, unless its flag says it is raised.
        AddHandler main.Load, Sub() GetType(Form).GetField("shown_raised", Flags).SetValue(main, True)
        main.Show()
        main.mnutaskManager.PerformClick()
        Dim tasks As frmScheduledTask = main.MdiChildren.OfType(Of frmScheduledTask)().Single()
        Assert.Equal({"Nightly"}, tasks.tvwTasks.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())
        Assert.Equal("Nightly", tasks.tasklistDatagrid.Rows(0).Cells(0).Value)
        Dim openFolder As Action = Sub() GetType(DataGridView).GetMethod("OnCellContentClick", Flags).Invoke(tasks.tasklistDatagrid, {New DataGridViewCellEventArgs(4, 0)})
        Assert.Equal({"Unable to open the export folder since the scheduled task has not run yet."}, Driving(openFolder).ToArray())

        ' The task chosen in the list as a user does, then Run.
        tasks.tvwTasks.SelectedNode = tasks.tvwTasks.Nodes(0)
        GetType(frmScheduledTask).GetMethod("tvwTasks_AfterSelect", Flags).Invoke(tasks, {tasks.tvwTasks, New TreeViewEventArgs(tasks.tvwTasks.Nodes(0), TreeViewAction.ByMouse)})
        Assert.Empty(Driving(Sub() tasks.cmdRun.PerformClick()))
        Assert.NotEqual(0, New VSSSCHEDULEMGR.JobScheduler().Job("Nightly").ProcessId)
        For wait As Integer = 1 To 100
            If New VSSSCHEDULEMGR.JobScheduler().Job("Nightly").Status = "SCHED_S_TASK_READY" Then Exit For
            Threading.Thread.Sleep(100)
        Next

        Dim opener As String = Path.Combine(dataFolder, "xdg-open"), searchPath As String = Environment.GetEnvironmentVariable("PATH")
        File.WriteAllText(opener, "#!/bin/sh" & vbLf & "echo ""$1"" > """ & opener & ".txt""" & vbLf)
        Process.Start("chmod", "+x """ & opener & """").WaitForExit()
        Directory.CreateDirectory(Path.Combine(exportFolder, "Nightly"))
        Environment.SetEnvironmentVariable("PATH", dataFolder & Path.PathSeparator & searchPath)
        Try
            Assert.Empty(Driving(openFolder))
            For wait As Integer = 1 To 50
                If File.Exists(opener & ".txt") Then Exit For
                Threading.Thread.Sleep(100)
            Next
            Assert.Equal(Path.Combine(exportFolder, "Nightly"), File.ReadAllText(opener & ".txt").Trim())
        Finally
            Environment.SetEnvironmentVariable("PATH", searchPath)
        End Try

        Dim editedReports As TreeNode = Nothing, title As String = String.Empty
        Assert.Equal({"Are you sure want to close the Power Export wizard?"}, Driving(Sub() tasks.cmdEdit.PerformClick(),
            [When](Function() Open(Of frmPowerExport)() IsNot Nothing,
                   Sub()
                       Dim wizard As frmPowerExport = Open(Of frmPowerExport)()
                       title = wizard.Text
                       editedReports = wizard.tvwReports.Nodes("WebSiteReports").Nodes("WebSiteSettings")
                       wizard.cmdCancel.PerformClick()
                   End Sub)).ToArray())
        Assert.Equal("Power Export - Edit Task [Nightly]", title)
        Assert.True(editedReports.Nodes("General").Checked)
        Assert.False(editedReports.Nodes("CGI").Checked)

        Assert.Equal({"Are you sure want to delete 'Nightly'"}, Driving(Sub() tasks.cmdDelete.PerformClick()).ToArray())
        Assert.Empty(CType(New VSSSCHEDULEMGR.JobScheduler().GetTasks(Nothing), String()))
        Assert.Equal(0, db.NumberOfRecords("select count(*) from tblSchedule", "IISGlobalDatabase.mdb"))
        Assert.Equal(0, db.NumberOfRecords("select count(*) from tblWebsitesStandardPowerReports", "IISGlobalDatabase.mdb"))
    End Sub

    ''' <summary>
    ''' Scheduled Tasks opens on a task saved as the wizard saves it when a later task of the
    ''' task runner has no row in tblSchedule; that task is removed from the scheduler.
    ''' </summary>
    <Fact>
    Public Sub ScheduledTasksOpenWhenALaterTaskHasNoRow()
        Dim scheduler As New VSSSCHEDULEMGR.JobScheduler()
        For Each name As String In {"Nightly", "Weekly"}
            scheduler.Addtask(name)
            scheduler.EditTask(name).ApplicationName = Product.GetApplicationProgramFilePath() & "\ARKIISTaskRunner.exe"
            scheduler.EditTask(name).Parameters = """" & name & """ ""1"""
        Next
        scheduler.SaveTask()
        db.DeleteRecord("INSERT INTO tblSchedule ([Task Name],[Server Name],[Report Type],[Report Name],[Export Format],[Export Directory],[Printer],[Filter],[Filter Name],[Export],[Print],[Time-stamp],[Created Date],[Last Modified Date]) " &
            "VALUES ('Nightly','WEB01','Web Sites Standard Reports','Web Sites Reports-Web Site Settings-General','CSV','" & exportFolder & "','',False,'Not Applied',True,False,False,'','')", "IISGlobalDatabase.mdb")

        Dim main As MainForm = MainWindow()
        AddHandler main.Load, Sub() GetType(Form).GetField("shown_raised", Flags).SetValue(main, True)
        main.Show()
        Assert.Empty(Driving(Sub() main.mnutaskManager.PerformClick()))
        Dim tasks As frmScheduledTask = main.MdiChildren.OfType(Of frmScheduledTask)().Single()
        Assert.Equal({"Nightly"}, tasks.tvwTasks.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())
        Assert.Equal({"Nightly.job"}, CType(New VSSSCHEDULEMGR.JobScheduler().GetTasks(Nothing), String()))
    End Sub

End Class

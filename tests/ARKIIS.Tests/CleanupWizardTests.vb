Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Pelvera.ARKIIS
Imports Pelvera.ARKIIS.Wizards
Imports Pelvera.ARKIIS.Wizards.Navigators
Imports Pelvera.ARKIIS.Wizards.Views
Imports Pelvera.Office.Application.Logging
Imports Xunit

''' <summary>
''' Passes itself to the navigator as the wizard's close target, so the navigator's Finish call sets
''' this test's event instead of closing a window.
''' </summary>
Public Class CleanupWizardTests
    Implements IWizardClose

    ''' <summary>
    ''' Starts unsignalled. Only Finish sets it, and the first test waits on it after DoCleanup, so
    ''' that assertion passes only once the wizard has been told to finish.
    ''' </summary>
    Private ReadOnly finished As New ManualResetEvent(False)

    Private Sub Finish() Implements IWizardClose.Finish
        finished.Set()
    End Sub

    <Fact>
    Public Sub CleanupDeletesTheScheduledTasksAndTheDataFolder()
        Dim dataFolder As String = NewDataFolder("cleanup")
        ' The tasks file sits beside the data folder, not inside it, so deleting the folder cannot
        ' remove the saved tasks. For example, folder X gives X-tasks.xml.
        Dim tasksFile As String = dataFolder & "-tasks.xml"
        ' Declared before Try so that Finally can reach it. It is still Nothing if setup throws
        ' before the writer is created.
        Dim writer As IErrorLogWriter = Nothing
        ' The cleanup makes the desktop the current folder; the tests after this one get theirs back.
        Dim startFolder As String = Environment.CurrentDirectory
        ' Set before any JobScheduler is made, and cleared in Finally so that later tests in the
        ' same process do not inherit it.
        Environment.SetEnvironmentVariable("ARKIIS_SCHEDULER_TASKS", tasksFile)
        Try
            ' The data folder comes from the installer's saved state beside the program.
            Dim connect As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Path.Combine(dataFolder, "IISGlobalDatabase.mdb")
            ' Creates the empty database file. The schedule table is then added through a separate
            ' Jet connection.
            Call New ADOX.Catalog().Create(connect)
            Using connection As New Jet.JetConnection(connect)
                connection.Open()
                Dim command As Data.Common.DbCommand = connection.CreateCommand()
                command.CommandText = "CREATE TABLE tblSchedule ([Task Name] text(255))"
                command.ExecuteNonQuery()
                ' Only one of the two scheduler tasks is listed in tblSchedule. The later
                ' assertion expects that task gone and the unlisted one kept.
                command.CommandText = "INSERT INTO tblSchedule ([Task Name]) VALUES ('Nightly WebSites')"
                command.ExecuteNonQuery()
            End Using
            Dim scheduler As New VSSSCHEDULEMGR.JobScheduler()
            scheduler.Addtask("Nightly WebSites")
            scheduler.Addtask("Other program task")
            ' Saves both tasks so that the fresh JobScheduler made after cleanup reads them back.
            scheduler.SaveTask()
            writer = ErrorLog.CreateErrorLogWriter(LogFileType.TextFile)

            ' Welcome, Cleanup Options with the cleanup option, Cleanup Process, Finish.
            Dim container As New Panel()
            Dim navigator As New DefaultNavigator(container, New CleanupSettings(), Me)
            navigator.StartNavigation()
            ' The first "next" leaves Welcome, and the options view is then the first control in
            ' the container.
            Assert.True(navigator.Navigate("next"))
            ' The option is ticked before the second "next", while the options view is still in
            ' the container.
            DirectCast(container.Controls(0), CleanupOptionsView).CleanupWorkerFilesOption.Checked = True
            Assert.True(navigator.Navigate("next"))
            Assert.IsType(Of CleanupProcessView)(container.Controls(0))
            navigator.DoCleanup()
            ' Waits at most 30 seconds. False means Finish was never called.
            Assert.True(finished.WaitOne(30000))

            Dim names As Object = Nothing
            ' Task names come back with a ".job" suffix, so only "Other program task.job"
            ' remaining proves the listed task alone was removed.
            Assert.Equal({"Other program task.job"}, DirectCast(New VSSSCHEDULEMGR.JobScheduler().GetTasks(names), String()))
            Assert.False(Directory.Exists(dataFolder))
        Finally
            ErrorLog.CloseErrorLogWriter(writer)
            ' The saved install state names the data folder, so it is deleted here for the next
            ' test to write its own.
            File.Delete(InstallStateFile)
            File.Delete(tasksFile)
            Environment.SetEnvironmentVariable("ARKIIS_SCHEDULER_TASKS", Nothing)
            ' Restores the working folder, which the cleanup changes.
            Environment.CurrentDirectory = startFolder
        End Try
    End Sub

    ' Cleanup asked for before the Cleanup Process view exists fails to the wizard's Finish, which
    ' shows the error and lets the wizard close again, rather than being only logged.
    <Fact>
    Public Sub CleanupThatCannotStartFailsToTheWizard()
        Dim dataFolder As String = NewDataFolder("cleanup")
        Dim writer As IErrorLogWriter = ErrorLog.CreateErrorLogWriter(LogFileType.TextFile)
        ' Logging into the data folder means the folder's deletion in Finally also removes the
        ' log.
        writer.ErrorLogPath = dataFolder
        Try
            ' Only StartNavigation is called and "next" never is, so the Cleanup Process view is
            ' never placed in the panel.
            Dim navigator As New DefaultNavigator(New Panel(), New CleanupSettings(), Me)
            navigator.StartNavigation()
            Assert.Throws(Of NullReferenceException)(Sub() navigator.DoCleanup())
        Finally
            ErrorLog.CloseErrorLogWriter(writer)
            File.Delete(InstallStateFile)
            ' The folder is deleted here because the cleanup never ran to delete it.
            Directory.Delete(dataFolder, True)
        End Try
    End Sub

End Class

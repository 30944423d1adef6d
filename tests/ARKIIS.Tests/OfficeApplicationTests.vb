Imports System.IO
Imports System.Windows.Forms
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.UI
Imports Xunit

''' <summary>
''' Checks the Office application library's error log writer and process status updater as the
''' program uses them. The log tests create a writer, point it at a fresh temporary folder, write or
''' fail, then close it so ErrorLog.ActiveErrorLogWriter is cleared again. The updater tests do
''' their checking inside the ProcessStart handler, because StartProcess raises it before returning
''' and the status window is open only while it runs. The asserts after StartProcess read values
''' captured there. The updater field is WithEvents, so its ProcessCancel reaches the handler that
''' counts the questions and answers them with confirmCancel.
''' </summary>
Public Class OfficeApplicationTests

    ''' <summary>
    ''' Each call gives a new path under the temp folder, not yet created, so no two tests share a
    ''' log file.
    ''' </summary>
    Private Shared Function NewFolder() As String
        Return Path.Combine(Path.GetTempPath(), "arkiis-office-" & Guid.NewGuid().ToString("N"))
    End Function

    <Fact>
    Public Sub ErrorLogWriterWritesEachEntryUnderTheLogPathSetAfterCreation()
        Dim folder As String = NewFolder()
        ' Creating the writer makes it the active writer until CloseErrorLogWriter is called.
        Dim writer As Object = ErrorLog.CreateErrorLogWriter(LogFileType.Debug)
        writer.ProductName = "ARKIIS"
        writer.ProductLongName = "Admin Report Kit for IIS 7"
        writer.ProductVersion = "2.1"
        writer.ErrorLogPath = Path.Combine(folder, "Log")
        Assert.Same(writer, ErrorLog.ActiveErrorLogWriter)

        Dim log As IErrorLogWriter = writer
        log.WriteToLog("DataBase", "ReadRecord", "no table")
        log.WriteToLog("Wizard", "Finish", 5, "bad call")
        log.WriteToLog("Startup", "OnThreadException", New InvalidOperationException("boom"))
        ErrorLog.CloseErrorLogWriter(writer)
        Assert.Null(ErrorLog.ActiveErrorLogWriter)

        ' The test expects the file name to be ProductName followed by ErrorLog.txt, and the first
        ' line to join the long name and the version.
        Dim logFile As String = Path.Combine(folder, "Log", "ARKIISErrorLog.txt")
        Assert.Equal(logFile, writer.ErrorLogFile)
        Dim lines() As String = File.ReadAllLines(logFile)
        Assert.Equal("#Product: Admin Report Kit for IIS 7 2.1", lines(0))
        Dim text As String = File.ReadAllText(logFile)
        ' Entries are tab-separated fields; the four-argument overload adds the number as a field
        ' of its own, and an exception is written with its type name and message.
        Assert.Contains(vbTab & "DataBase" & vbTab & "ReadRecord" & vbTab & "no table", text)
        Assert.Contains(vbTab & "Wizard" & vbTab & "Finish" & vbTab & "5" & vbTab & "bad call", text)
        Assert.Contains("System.InvalidOperationException: boom", text)
    End Sub

    <Fact>
    Public Sub ErrorLogWriterRefusesAFileWithoutALogHeader()
        Dim folder As String = NewFolder()
        Directory.CreateDirectory(folder)
        ' A file that is already there but whose first line is not a log header makes setting
        ' ErrorLogPath throw.
        File.WriteAllText(Path.Combine(folder, "ARKIISErrorLog.txt"), "not a log" & vbCrLf)
        Dim writer As IErrorLogWriter = ErrorLog.CreateErrorLogWriter(LogFileType.Normal)
        writer.ProductName = "ARKIIS"
        Assert.Throws(Of HeaderCheckingFailedException)(Sub() writer.ErrorLogPath = folder)
        ErrorLog.CloseErrorLogWriter(writer)
    End Sub

    Private WithEvents updater As ProcessStatusUpdater
    Private confirmCancel As Boolean
    Private cancelQuestions As Integer

    ''' <summary>
    ''' Counts each question the updater asks before cancelling; True in confirmCancel keeps the
    ''' cancel request.
    ''' </summary>
    Private Sub updater_ProcessCancel(ByVal sender As Object, ByVal e As ProcessCancelEventArgs) Handles updater.ProcessCancel
        cancelQuestions += 1
        e.Cancel = confirmCancel
    End Sub

    <Fact>
    Public Sub ProcessStatusUpdaterRunsTheStartedWorkAndShowsItsStatus()
        Dim owner As New Form With {.Text = "ARKIIS"}
        Dim shownText As String = Nothing, shownPercent As Integer = -1, name As String = Nothing
        updater = New ProcessStatusUpdater(True)
        AddHandler updater.ProcessStart, Sub(sender As Object, e As ProcessStartEventArgs)
                                             name = e.ProcessName
                                             ' Here 2 / 3 * 100 is 66.67, and the bar shows 67, so
                                             ' the percent is rounded rather than cut off.
                                             updater.OnProcessStatusUpdate("Processing 'DefaultAppPool'", 2 / 3 * 100)
                                             Dim window As Form = Application.OpenForms.Cast(Of Form)().Last()
                                             shownText = window.Controls(0).Text
                                             shownPercent = DirectCast(window.Controls(1), ProgressBar).Value
                                         End Sub
        updater.StartProcess(owner, "Data Collect", Nothing)
        Assert.Equal("Data Collect", name)
        Assert.Equal("Processing 'DefaultAppPool'", shownText)
        Assert.Equal(67, shownPercent)
        ' Once StartProcess returns, only the owner may still carry that title.
        Assert.DoesNotContain(Application.OpenForms.Cast(Of Form)(), Function(f) f.Text = "ARKIIS" AndAlso f IsNot owner)
    End Sub

    <Fact>
    Public Sub ProcessStatusUpdaterCancelsOnlyWhenOfferedAndConfirmed()
        Dim done As Integer = 0
        updater = New ProcessStatusUpdater(True)
        AddHandler updater.ProcessStart, Sub(sender As Object, e As ProcessStartEventArgs)
                                             ' The status window's only button is its cancel
                                             ' button; a click before CanCancel is set leaves no
                                             ' request.
                                             Dim cancelButton As Button = Application.OpenForms.Cast(Of Form)().Last().Controls.OfType(Of Button)().Single()
                                             cancelButton.PerformClick()
                                             Assert.False(updater.IsCancelRequested)
                                             updater.CanCancel = True
                                             For item As Integer = 1 To 5
                                                 ' Item 2: the click requests a cancel, and
                                                 ' CancelProcess asks question 1 with confirmCancel
                                                 ' False, so the request is dropped and done becomes
                                                 ' 2. Item 3 sets done to 3. Item 4: CancelProcess
                                                 ' asks question 2 with confirmCancel True, so the
                                                 ' request stays and the loop exits before done is
                                                 ' set. The asking comes from CancelProcess, not from
                                                 ' the click.
                                                 If item = 2 Or item = 4 Then cancelButton.PerformClick()
                                                 confirmCancel = (item = 4)
                                                 If updater.IsCancelRequested Then
                                                     updater.CancelProcess()
                                                     If updater.IsCancelRequested Then Exit For
                                                     Assert.True(cancelButton.Enabled)
                                                 End If
                                                 done = item
                                             Next
                                         End Sub
        updater.StartProcess(Nothing, "", Nothing)
        Assert.Equal(2, cancelQuestions)
        Assert.Equal(3, done)
    End Sub

End Class

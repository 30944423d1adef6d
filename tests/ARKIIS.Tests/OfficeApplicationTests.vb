Imports System.IO
Imports Pelvera.Office.Application.Logging
Imports Xunit

Public Class OfficeApplicationTests

    Private Shared Function NewFolder() As String
        Return Path.Combine(Path.GetTempPath(), "arkiis-office-" & Guid.NewGuid().ToString("N"))
    End Function

    <Fact>
    Public Sub ErrorLogWriterWritesEachEntryUnderTheLogPathSetAfterCreation()
        Dim folder As String = NewFolder()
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

        Dim logFile As String = Path.Combine(folder, "Log", "ARKIISErrorLog.txt")
        Assert.Equal(logFile, writer.ErrorLogFile)
        Dim lines() As String = File.ReadAllLines(logFile)
        Assert.Equal("#Product: Admin Report Kit for IIS 7 2.1", lines(0))
        Dim text As String = File.ReadAllText(logFile)
        Assert.Contains(vbTab & "DataBase" & vbTab & "ReadRecord" & vbTab & "no table", text)
        Assert.Contains(vbTab & "Wizard" & vbTab & "Finish" & vbTab & "5" & vbTab & "bad call", text)
        Assert.Contains("System.InvalidOperationException: boom", text)
    End Sub

    <Fact>
    Public Sub ErrorLogWriterRefusesAFileWithoutALogHeader()
        Dim folder As String = NewFolder()
        Directory.CreateDirectory(folder)
        File.WriteAllText(Path.Combine(folder, "ARKIISErrorLog.txt"), "not a log" & vbCrLf)
        Dim writer As IErrorLogWriter = ErrorLog.CreateErrorLogWriter(LogFileType.Normal)
        writer.ProductName = "ARKIIS"
        Assert.Throws(Of HeaderCheckingFailedException)(Sub() writer.ErrorLogPath = folder)
        ErrorLog.CloseErrorLogWriter(writer)
    End Sub

End Class

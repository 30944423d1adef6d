Imports System.IO
Imports Xunit

''' <summary>
''' Each test builds its own temporary folder holding a ComparisonSettings.xml, an empty error log
''' and the report files, so the folder and the log's content belong to that test alone.
''' </summary>
Public Class ReportProcessorTests

    <Fact>
    Public Sub ProcessFilesCutsHeaderLinesAndReturnsKeys()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "arkiis-proc-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        File.WriteAllText(Path.Combine(folder, "ComparisonSettings.xml"),
            "<Settings><ARKIIS><Lines>1</Lines><Report>WebSites</Report><Key1>Site Name</Key1></ARKIIS></Settings>")
        Dim log As String = Path.Combine(folder, "error.log")
        File.WriteAllText(log, "")
        Dim reference As String = Path.Combine(folder, "WebSites.csv")
        Dim target As String = Path.Combine(folder, "Target.csv")
        ' Both files open with one header line before the column row, and they differ only in the
        ' Port of their data row.
        File.WriteAllLines(reference, {"Report,WebSites,header", "Site Name,Port,Path", "Default,80,c:\web"})
        File.WriteAllLines(target, {"Report,WebSites,header", "Site Name,Port,Path", "Default,8080,c:\web"})

        Dim processedReference As String = Nothing, processedTarget As String = Nothing
        Dim keys() As String = Nothing
        Dim proc As New Pelvera.ReportProcessor.Processor(log)
        ' The section name and the folder that holds the settings are passed in, and the processed
        ' file paths and keys come back through the ByRef arguments.
        Assert.True(proc.ProcessFiles(reference, target, "ARKIIS", folder, processedReference, processedTarget, keys))

        Assert.Equal({"Site Name"}, keys)
        ' Each file had three lines and Lines is 1, so two lines remain and the column row now
        ' comes first.
        Assert.Equal({"Site Name,Port,Path", "Default,80,c:\web"}, File.ReadAllLines(processedReference))
        Assert.Equal({"Site Name,Port,Path", "Default,8080,c:\web"}, File.ReadAllLines(processedTarget))
        ' The processed copies go under a ProcessedFiles subfolder of the given folder, and
        ' backslashes in the returned path become slashes before the prefix is compared.
        Assert.StartsWith(Path.Combine(folder, "ProcessedFiles"), processedReference.Replace("\", "/"))
    End Sub

    <Fact>
    Public Sub ProcessFilesRefusesAReportMissingFromTheSettings()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "arkiis-proc-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        ' The settings list only AppPools, so WebSites.csv has no matching entry.
        File.WriteAllText(Path.Combine(folder, "ComparisonSettings.xml"),
            "<Settings><ARKIIS><Lines>1</Lines><Report>AppPools</Report><Key1>Name</Key1></ARKIIS></Settings>")
        Dim log As String = Path.Combine(folder, "error.log")
        File.WriteAllText(log, "")
        Dim reference As String = Path.Combine(folder, "WebSites.csv")
        File.WriteAllLines(reference, {"a,b,c"})
        Dim processedReference As String = Nothing, processedTarget As String = Nothing
        Dim keys() As String = Nothing
        Assert.False(New Pelvera.ReportProcessor.Processor(log).ProcessFiles(reference, reference, "ARKIIS", folder, processedReference, processedTarget, keys))
        ' When the report is refused, the output path stays Nothing.
        Assert.Null(processedReference)
        ' The logged message names the report taken from the reference file's name.
        Assert.Contains("Unable to retrieve the report settings for 'WebSites", File.ReadAllText(log))
    End Sub
End Class

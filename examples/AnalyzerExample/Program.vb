Imports System.IO
Imports Pelvera.Office.Application.Logging

' Compares the WebSites report of the Reference folder with the one of the Compared folder through
' ARK UI Management's ARKAnalyzer and shows the result in the analyzer window.
Module Program
    Sub Main()
        Dim folder As String = Path.Combine(Application.StartupPath, "AnalyzerReports")
        ErrorLog.CreateErrorLogWriter(LogFileType.Normal).ErrorLogPath = Path.Combine(Application.StartupPath, "Log")
        Dim host As New Form With {.Text = "ARK Analyzer example", .IsMdiContainer = True, .Size = New Size(1200, 850)}
        Dim analyzer As New UI_Management.ARKAnalyzer(host)
        analyzer.InitializeComparisonSettingsFile(Application.StartupPath)
        analyzer.SetReportInfo(1, "WebSites", New List(Of String) From {"Site Name"}, Application.StartupPath)
        AddHandler host.Shown, Sub() analyzer.StartDirectcomparision(host, New List(Of String) From {"WebSites"},
            Path.Combine(folder, "Reference"), New List(Of String) From {Path.Combine(folder, "Compared")}, "CUSTOM")
        Application.Run(host)
    End Sub
End Module

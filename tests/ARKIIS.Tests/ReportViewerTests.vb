Imports System.IO
Imports Xunit

''' <summary>
''' One test fills a 120-row table, exports it in six formats and reads each file back with the
''' library for that format.
''' </summary>
Public Class ReportViewerTests

    <Fact>
    Public Sub ExportWritesEveryFormatWithTheTableRows()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "arkiis-export-" & Guid.NewGuid().ToString("N"))
        Dim table As New DataTable()
        table.Columns.Add("Site Name")
        table.Columns.Add("Port")
        ' The rows run from Site1 on port 8001 up to Site120 on port 8120.
        For index As Integer = 1 To 120
            table.Rows.Add("Site" & index, (8000 + index).ToString())
        Next
        Dim report As New Pelvera.ReportViewer.Manager.Main("Admin Report Kit for IIS 7", "2.1", "ARKIIS7", folder, "", False,
            "This is a 30-day evaluation version.", 10, False, False, False, False)
        report.AddReportHeader("Report Name", "Web Sites")
        report.CreateReportUsingDataTable(table)
        report.LoadReportViewer()
        For Each exportFormat As String In {"HTML", "CSV", "MDB", "PDF", "TIFF", "XLS"}
            ' Each call writes "WEB01-Web Sites" into the folder, with an extension that depends
            ' on the format (.html, .csv, .mdb, .pdf, .tif, .xls).
            report.Export(folder, "WEB01-Web Sites", exportFormat, True, "")
        Next

        Dim html As String = File.ReadAllText(Path.Combine(folder, "WEB01-Web Sites.html"))
        Assert.Contains("<td>Site120</td><td>8120</td>", html)
        Assert.Contains("This is a 30-day evaluation version.", html)
        Dim csv As String() = File.ReadAllLines(Path.Combine(folder, "WEB01-Web Sites.csv"))
        ' The CSV holds the report header, the evaluation line and a blank line before the column
        ' row, so 4 lines plus 120 rows gives 124.
        Assert.Equal({"Report Name,Web Sites", "Evaluation,This is a 30-day evaluation version.", "", "Site Name,Port", "Site1,8001"}, csv.Take(5))
        Assert.Equal(124, csv.Length)
        Using stream As New FileStream(Path.Combine(folder, "WEB01-Web Sites.xls"), FileMode.Open)
            Dim sheet = New NPOI.HSSF.UserModel.HSSFWorkbook(stream).GetSheetAt(0)
            Assert.Equal("Site120", sheet.GetRow(sheet.LastRowNum).GetCell(0).StringCellValue)
            ' LastRowNum is zero-based, so 123 means 124 rows, with the same four lines before the
            ' data as in the CSV.
            Assert.Equal(123, sheet.LastRowNum)
        End Using
        ' 120 rows of 10 points fill three letter pages.
        Assert.Equal(3, PdfSharp.Pdf.IO.PdfReader.Open(Path.Combine(folder, "WEB01-Web Sites.pdf")).PageCount)
        Using tiff = SixLabors.ImageSharp.Image.Load(Path.Combine(folder, "WEB01-Web Sites.tif"))
            ' The TIFF has one frame for each page, the same count as the PDF.
            Assert.Equal(3, tiff.Frames.Count)
        End Using
        Using connection As New Jet.JetConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Path.Combine(folder, "WEB01-Web Sites.mdb"))
            connection.Open()
            Dim rows As New DataTable()
            ' The table in the database is named after the report header's value, "Web Sites", and
            ' row index 119 is the last one, Site120.
            rows.Load(New Jet.JetCommand("SELECT [Site Name], [Port] FROM [Web Sites]", connection).ExecuteReader())
            Assert.Equal(120, rows.Rows.Count)
            Assert.Equal("8120", rows.Rows(119)("Port"))
        End Using
    End Sub
End Class

Imports System.IO
Imports System.Text
Imports System.Drawing.Printing
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts
Imports PdfSharp.Pdf
Imports NPOI.HSSF.UserModel
Imports SixLabors.ImageSharp.Formats.Tiff
Imports SixLabors.ImageSharp.Formats.Tiff.Constants

''' <summary>
''' Builds a report from a DataTable and its header lines, shows it, exports it as HTML, CSV, MDB,
''' PDF, TIFF or XLS and prints it. Without a corporate licence the evaluation message is printed
''' under the header lines.
''' </summary>
Public Class Main
    Private ReadOnly _productName As String
    Private ReadOnly _applicationPath As String
    Private ReadOnly _evalMessage As String
    Private ReadOnly _fontSize As Single
    Private ReadOnly _showViewer As Boolean
    Private ReadOnly _headers As New List(Of KeyValuePair(Of String, String))
    Private _report As New DataTable("Report")
    Private _viewer As ReportViewerForm

    Public Sub New(ByVal productName As String, ByVal productVersion As String, ByVal productShortName As String,
                   ByVal applicationPath As String, ByVal errorLogFile As String, ByVal isCorporate As Boolean,
                   ByVal evalMessage As String, ByVal fontSize As FontSize, ByVal showViewer As Boolean,
                   ByVal option2 As Boolean, ByVal option3 As Boolean, ByVal option4 As Boolean)
        _productName = productName
        _applicationPath = applicationPath
        ' A corporate licence leaves the message empty, and HeaderLines then adds no evaluation
        ' line.
        _evalMessage = If(isCorporate, "", evalMessage)
        ' A size the enumeration does not hold falls back to ten points.
        _fontSize = If([Enum].IsDefined(GetType(FontSize), fontSize), CSng(fontSize), CSng(FontSize.Ten))
        _showViewer = showViewer
    End Sub

    Public Sub AddReportHeader(ByVal name As String, ByVal value As String)
        ' A header added once the report was loaded starts the next report of this instance.
        If _viewer IsNot Nothing Then _viewer = Nothing : _headers.Clear()
        ' A null value becomes "", so CsvField, which calls IndexOfAny on the value, and
        ' HtmlEncode always get a string.
        _headers.Add(New KeyValuePair(Of String, String)(name, If(value, "")))
    End Sub

    Public Sub CreateReportUsingDataTable(ByVal table As DataTable)
        ' The copy keeps the caller's later changes to the table out of the report.
        _report = table.Copy()
    End Sub

    ''' <summary>Prepares the viewer window; it is shown when the constructor asked for it.</summary>
    Public Sub LoadReportViewer()
        ' The window title is the product name and the report name, for example "Product - Sales".
        _viewer = New ReportViewerForm(Me, _productName & " - " & ReportName())
        If _showViewer Then _viewer.Show()
    End Sub

    ''' <summary>Asks for a format, a folder (or its time-stamped sub-folder) and a file name, then exports there.</summary>
    Public Sub ShowExportDialog()
        ' The default folder is applicationPath\Export. In the file name, every invalid character
        ' and both slashes become a split point and the pieces are joined with "-", so "Sales/Q1"
        ' becomes "Sales-Q1".
        Using dialog As New ExportDialog(Path.Combine(_applicationPath, "Export"), String.Join("-", ReportName().Split(Path.GetInvalidFileNameChars().Concat({"\"c, "/"c}).ToArray())))
            If dialog.ShowDialog() = DialogResult.OK Then
                ' Folder is read again for the message, after the export.
                Export(dialog.Folder, dialog.FileName, dialog.Format, True, "")
                MessageBox.Show("Report exported to " & dialog.Folder, _productName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End Using
    End Sub

    ''' <summary>Writes folder\fileName with the extension of the format.</summary>
    Public Sub Export(ByVal folder As String, ByVal fileName As String, ByVal format As String, ByVal option1 As Boolean, ByVal option2 As String)
        ' CreateDirectory also creates missing parent folders and does nothing for an existing
        ' folder, so a new time-stamped sub-folder is made here.
        Directory.CreateDirectory(folder)
        ' An unknown format throws in Extension at this point, after the folder exists but before
        ' anything is written.
        Dim target As String = Path.Combine(folder, fileName & Extension(format))
        Select Case format.ToUpperInvariant()
            ' The HTML title is the file name without its extension.
            Case "HTML", "HTM" : File.WriteAllText(target, ToHtml(fileName), Encoding.UTF8)
            Case "CSV" : File.WriteAllText(target, ToCsv(), Encoding.UTF8)
            Case "MDB" : WriteMdb(target)
            ' The arguments are a letter page with half-inch margins in inches. WritePdf
            ' multiplies them by 72, giving 612 by 792 points with 36-point margins, the same as
            ' DefaultLayout.
            Case "PDF" : WritePdf(target, 8.5D, 11D, 0.5D, 0.5D, 0.5D, 0.5D)
            Case "TIFF", "TIF" : WriteTiff(target)
            Case "XLS" : WriteXls(target)
        End Select
    End Sub

    ''' <summary>
    ''' Prints the report on the named printer with the page size and margins given in inches. A
    ''' printer this machine does not have gets the pages through the printer stand-in.
    ''' </summary>
    Public Sub PrintReportData(ByVal printerName As String, ByVal exportFolder As String, ByVal fileName As String, ByVal format As String,
                               ByVal option1 As Boolean, ByVal isPrinterValid As Boolean, ByVal pageWidth As Decimal, ByVal pageHeight As Decimal,
                               ByVal paperName As String, ByVal leftMargin As Decimal, ByVal rightMargin As Decimal,
                               ByVal topMargin As Decimal, ByVal bottomMargin As Decimal)
        ' Inches become points at 72 per inch, so an 8.5-inch width becomes 612 and a 0.25-inch
        ' margin becomes 18.
        PrintPages(New ReportLayout(_headers, _evalMessage, _report, _fontSize, pageWidth * 72, pageHeight * 72,
                                    leftMargin * 72, rightMargin * 72, topMargin * 72, bottomMargin * 72), printerName, fileName)
    End Sub

    Friend Sub PrintPages(ByVal layout As ReportLayout, ByVal printerName As String, ByVal documentName As String)
        ' The name must match an installed printer name exactly; otherwise the pages go to
        ' Printer.Spool instead.
        If PrinterSettings.InstalledPrinters.Cast(Of String)().Contains(printerName) Then
            ' The lambda captures this counter. It is the index of the next page to draw and grows
            ' once per PrintPage event.
            Dim page As Integer = 0
            Using document As New PrintDocument()
                document.DocumentName = documentName
                document.PrinterSettings.PrinterName = printerName
                AddHandler document.PrintPage, Sub(sender, e)
                                                   ' On a printer the Display unit is a hundredth of an
                                                   ' inch, so the canvas factor 100/72 turns points
                                                   ' into those units. For example, 72 points become
                                                   ' 100 units, or one inch.
                                                   e.Graphics.PageUnit = GraphicsUnit.Display
                                                   layout.DrawPage(New GdiCanvas(e.Graphics, layout.FontSize, layout.LineHeight, 100 / 72.0F), page)
                                                   page += 1
                                                   ' For example, with three pages the handler draws
                                                   ' indices 0, 1 and 2, and after the third call page
                                                   ' is 3, so HasMorePages becomes false and printing
                                                   ' stops.
                                                   e.HasMorePages = page < layout.PageCount
                                               End Sub
                document.Print()
            End Using
        Else
            ' The pages are rendered as images with 100 passed to RenderPages and handed over with
            ' the printer and document names.
            Printer.Spool.Print(printerName, documentName, layout.RenderPages(100))
        End If
    End Sub

    Friend Function DefaultLayout() As ReportLayout
        ' 612 by 792 points is an 8.5 by 11 inch page, and 36 points is a half-inch margin.
        Return New ReportLayout(_headers, _evalMessage, _report, _fontSize, 612, 792, 36, 36, 36, 36)
    End Function

    Friend Function ReportName() As String
        For Each header In _headers
            ' The first "Report Name" header wins. The key must match exactly, including case.
            If header.Key = "Report Name" Then Return header.Value
        Next
        ' Without that header the table name is used, and an empty table name gives "Report".
        Return If(_report.TableName = "", "Report", _report.TableName)
    End Function

    Private Shared Function Extension(ByVal format As String) As String
        Select Case format.ToUpperInvariant()
            Case "HTML", "HTM" : Return ".html"
            Case "TIFF", "TIF" : Return ".tif"
            ' These four extensions are the lower-cased format, so "Csv" gives ".csv".
            Case "CSV", "MDB", "PDF", "XLS" : Return "." & format.ToLowerInvariant()
        End Select
        Throw New ArgumentException("Unknown export format: " & format)
    End Function

    Private Function HeaderLines() As List(Of KeyValuePair(Of String, String))
        ' The copy keeps the evaluation line out of _headers.
        Dim lines As New List(Of KeyValuePair(Of String, String))(_headers)
        If Not String.IsNullOrEmpty(_evalMessage) Then lines.Add(New KeyValuePair(Of String, String)("Evaluation", _evalMessage))
        Return lines
    End Function

    Private Function ToHtml(ByVal title As String) As String
        Dim html As New StringBuilder()
        ' The charset declaration matches the UTF-8 encoding Export writes the file with.
        html.AppendLine("<html><head><meta charset=""utf-8""><title>" & Net.WebUtility.HtmlEncode(title) & "</title></head><body>")
        For Each header In HeaderLines()
            html.AppendLine("<p><b>" & Net.WebUtility.HtmlEncode(header.Key) & ":</b> " & Net.WebUtility.HtmlEncode(header.Value) & "</p>")
        Next
        html.AppendLine("<table border=""1"" cellspacing=""0"" cellpadding=""3""><tr>")
        For Each column As DataColumn In _report.Columns
            html.Append("<th>" & Net.WebUtility.HtmlEncode(column.ColumnName) & "</th>")
        Next
        html.AppendLine("</tr>")
        For Each row As DataRow In _report.Rows
            html.Append("<tr>")
            For Each value In row.ItemArray
                ' Convert.ToString turns DBNull into "", so null cells come out empty.
                html.Append("<td>" & Net.WebUtility.HtmlEncode(Convert.ToString(value)) & "</td>")
            Next
            html.AppendLine("</tr>")
        Next
        html.AppendLine("</table></body></html>")
        Return html.ToString()
    End Function

    Private Function ToCsv() As String
        Dim csv As New StringBuilder()
        For Each header In HeaderLines()
            csv.AppendLine(CsvField(header.Key) & "," & CsvField(header.Value))
        Next
        ' Without an evaluation message its line stays, empty: Pelvera.ReportProcessor reads the
        ' table of a report whose first line is "name,value" after the second blank line.
        If csv.Length > 0 AndAlso String.IsNullOrEmpty(_evalMessage) Then csv.AppendLine()
        If csv.Length > 0 Then csv.AppendLine()
        csv.AppendLine(String.Join(",", _report.Columns.Cast(Of DataColumn)().Select(Function(c) CsvField(c.ColumnName))))
        For Each row As DataRow In _report.Rows
            csv.AppendLine(String.Join(",", row.ItemArray.Select(Function(v) CsvField(Convert.ToString(v)))))
        Next
        Return csv.ToString()
    End Function

    Private Shared Function CsvField(ByVal value As String) As String
        ' Quoting happens only when a comma, quote or line break is present. For example, say
        ' "hi", ok becomes "say ""hi"", ok".
        If value.IndexOfAny({","c, """"c, ControlChars.Cr, ControlChars.Lf}) < 0 Then Return value
        Return """" & value.Replace("""", """""") & """"
    End Function

    ''' <summary>An Access database with the report's rows in a table named after the report.</summary>
    Private Sub WriteMdb(ByVal target As String)
        ' Create builds a new database file, so an earlier export with the same name is removed
        ' first.
        If File.Exists(target) Then File.Delete(target)
        Dim connectionString As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & target
        ' The late-bound ADOX catalog creates the empty Jet 4.0 database. Create returns an open
        ' connection, which is closed at once so the OleDb connection below can open the file.
        CreateObject("ADOX.Catalog").Create(connectionString).Close()
        Using connection As New OleDb.OleDbConnection(connectionString)
            connection.Open()
            WriteMdbTable(connection, ReportName(), _report.Columns.Cast(Of DataColumn)().Select(Function(c) c.ColumnName).ToList(),
                          _report.Rows.Cast(Of DataRow)().Select(Function(r) r.ItemArray).ToList())
            ' This header table also holds the evaluation line when there is one.
            WriteMdbTable(connection, "Report Header", New List(Of String) From {"Name", "Value"},
                          HeaderLines().Select(Function(h) New Object() {h.Key, h.Value}).ToList())
        End Using
    End Sub

    Private Shared Sub WriteMdbTable(ByVal connection As OleDb.OleDbConnection, ByVal tableName As String, ByVal columns As List(Of String), ByVal rows As List(Of Object()))
        ' Every column is created as Memo, so all values are stored as text. Brackets let names
        ' contain spaces, such as "Report Header".
        Using command As New OleDb.OleDbCommand("CREATE TABLE [" & tableName & "] (" & String.Join(", ", columns.Select(Function(c) "[" & c & "] Memo")) & ")", connection)
            command.ExecuteNonQuery()
        End Using
        ' For columns A and B this gives INSERT INTO [T] ([A], [B]) VALUES (?, ?).
        Dim insert As String = "INSERT INTO [" & tableName & "] ([" & String.Join("], [", columns) & "]) VALUES (" & String.Join(", ", columns.Select(Function(c) "?")) & ")"
        For Each values In rows
            Using command As New OleDb.OleDbCommand(insert, connection)
                For Each value In values
                    ' OleDb binds "?" parameters by position, so the values must be added in
                    ' column order. Converting to strings fits the Memo columns.
                    command.Parameters.AddWithValue("?", Convert.ToString(value))
                Next
                command.ExecuteNonQuery()
            End Using
        Next
    End Sub

    Private Sub WritePdf(ByVal target As String, ByVal width As Decimal, ByVal height As Decimal, ByVal left As Decimal, ByVal right As Decimal, ByVal top As Decimal, ByVal bottom As Decimal)
        ' A font resolver that was already set is kept; otherwise the failsafe resolver lets
        ' PDFsharp find a font for the text.
        If GlobalFontSettings.FontResolver Is Nothing Then GlobalFontSettings.FontResolver = New PdfSharp.Snippets.Font.FailsafeFontResolver()
        Dim layout As New ReportLayout(_headers, _evalMessage, _report, _fontSize, width * 72, height * 72, left * 72, right * 72, top * 72, bottom * 72)
        Using document As New PdfDocument()
            document.Info.Title = ReportName()
            document.Options.NoCompression = True
            ' Each layout page becomes one PDF page of the layout's size in points, and XGraphics
            ' draws in points, so the canvas gets no scale factor.
            For index As Integer = 0 To layout.PageCount - 1
                Dim page As PdfPage = document.AddPage()
                page.Width = XUnit.FromPoint(layout.PageWidth)
                page.Height = XUnit.FromPoint(layout.PageHeight)
                Using graphics As XGraphics = XGraphics.FromPdfPage(page)
                    layout.DrawPage(New PdfCanvas(graphics, layout.FontSize), index)
                End Using
            Next
            document.Save(target)
        End Using
    End Sub

    Private Sub WriteTiff(ByVal target As String)
        ' The variable starts as Nothing so that Finally disposes only an image that was actually
        ' created.
        Dim tiff As SixLabors.ImageSharp.Image = Nothing
        Try
            ' The TIFF uses the default letter layout, rendered with 150 passed to RenderPages.
            For Each page As Bitmap In DefaultLayout().RenderPages(150)
                Using stream As New MemoryStream()
                    ' Each GDI+ bitmap goes through an in-memory PNG so ImageSharp can load it.
                    ' The bitmap is disposed at once, so only one page bitmap is held at a time.
                    page.Save(stream, Imaging.ImageFormat.Png)
                    page.Dispose()
                    stream.Position = 0
                    Dim frame = SixLabors.ImageSharp.Image.Load(stream)
                    ' The first page becomes the multi-page image. The root frame of each later
                    ' page is appended to it, and the loaded page image is then disposed.
                    If tiff Is Nothing Then
                        tiff = frame
                    Else
                        tiff.Frames.AddFrame(frame.Frames.RootFrame)
                        frame.Dispose()
                    End If
                End Using
            Next
            ' Pages are stored with 8 bits per pixel and LZW compression, one frame per page.
            SixLabors.ImageSharp.ImageExtensions.Save(tiff, target, New TiffEncoder With {.BitsPerPixel = TiffBitsPerPixel.Bit8, .Compression = TiffCompression.Lzw})
        Finally
            If tiff IsNot Nothing Then tiff.Dispose()
        End Try
    End Sub

    Private Sub WriteXls(ByVal target As String)
        ' HSSF writes the binary .xls format.
        Dim workbook As New HSSFWorkbook()
        Dim sheet = workbook.CreateSheet("Report")
        ' This one bold style is shared by every header-name and column-title cell.
        Dim bold = workbook.CreateCellStyle()
        Dim boldFont = workbook.CreateFont()
        boldFont.IsBold = True
        bold.SetFont(boldFont)
        Dim rowIndex As Integer = 0
        For Each header In HeaderLines()
            Dim line = sheet.CreateRow(rowIndex)
            line.CreateCell(0).SetCellValue(header.Key)
            line.GetCell(0).CellStyle = bold
            line.CreateCell(1).SetCellValue(header.Value)
            rowIndex += 1
        Next
        ' A blank row follows the header lines. For example, three headers fill rows 0 to 2, row 3
        ' stays empty, the titles go in row 4 and the data starts at row 5.
        If rowIndex > 0 Then rowIndex += 1
        Dim titles = sheet.CreateRow(rowIndex)
        For column As Integer = 0 To _report.Columns.Count - 1
            titles.CreateCell(column).SetCellValue(_report.Columns(column).ColumnName)
            titles.GetCell(column).CellStyle = bold
        Next
        For Each row As DataRow In _report.Rows
            ' The index grows before each row is created, so the first data row falls right under
            ' the titles.
            rowIndex += 1
            Dim line = sheet.CreateRow(rowIndex)
            For column As Integer = 0 To _report.Columns.Count - 1
                ' Every value is written as text, with DBNull written as "".
                line.CreateCell(column).SetCellValue(Convert.ToString(row(column)))
            Next
        Next
        ' FileMode.Create overwrites an existing file with the same name.
        Using stream As New FileStream(target, FileMode.Create, FileAccess.Write)
            workbook.Write(stream)
        End Using
    End Sub
End Class

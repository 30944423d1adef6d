Imports PdfSharp.Drawing

''' <summary>
''' Lays the report out on pages (sizes in points): the header lines and the evaluation message on
''' the first page, then the table, its column titles repeated on every page.
''' </summary>
Friend Class ReportLayout
    ''' <summary>
    ''' One "Key: Value" line per header, in list order, then the evaluation message only when it is
    ''' not empty. When the list is non-empty it also takes space away from the first page's rows.
    ''' </summary>
    Private ReadOnly _headerLines As New List(Of String)
    Private ReadOnly _table As DataTable
    ''' <summary>
    ''' Margins in points. _contentWidth is the page width minus the left and right margins, and the
    ''' table columns share it.
    ''' </summary>
    Private ReadOnly _left, _top, _contentWidth As Single
    Private ReadOnly _firstPageRows, _rowsPerPage As Integer
    Public ReadOnly FontSize, LineHeight, PageWidth, PageHeight As Single

    Public Sub New(ByVal headers As List(Of KeyValuePair(Of String, String)), ByVal evalMessage As String, ByVal table As DataTable, ByVal fontSize As Single,
                   ByVal pageWidth As Single, ByVal pageHeight As Single, ByVal left As Single, ByVal right As Single, ByVal top As Single, ByVal bottom As Single)
        For Each header In headers
            _headerLines.Add(header.Key & ": " & header.Value)
        Next
        If Not String.IsNullOrEmpty(evalMessage) Then _headerLines.Add(evalMessage)
        _table = table
        Me.FontSize = fontSize
        Me.LineHeight = fontSize * 1.5F
        Me.PageWidth = pageWidth
        Me.PageHeight = pageHeight
        _left = left
        _top = top
        _contentWidth = pageWidth - left - right
        ' Rows that fit below the column titles: the usable height divided by the line height,
        ' rounded down, minus one line for the titles, never below 1. With a 792 pt page, 36 pt
        ' top and bottom margins and font size 10: LineHeight is 15, 720 / 15 = 48, so 47 rows.
        _rowsPerPage = Math.Max(1, CInt(Math.Floor((pageHeight - top - bottom) / LineHeight)) - 1)
        ' The first page loses one line per header line plus the blank line DrawPage adds after
        ' them. With 3 header lines and 47 rows per page, the first page holds 43 rows.
        _firstPageRows = Math.Max(1, _rowsPerPage - If(_headerLines.Count > 0, _headerLines.Count + 1, 0))
    End Sub

    Public ReadOnly Property PageCount As Integer
        Get
            ' The first page always counts, even for an empty table. The remaining rows are
            ' divided over full pages, rounded up: 100 rows with 43 on the first page leaves 57,
            ' and 57 / 47 rounds up to 2, so 3 pages.
            Return 1 + CInt(Math.Ceiling(Math.Max(0, _table.Rows.Count - _firstPageRows) / _rowsPerPage))
        End Get
    End Property

    Public Sub DrawPage(ByVal canvas As IReportCanvas, ByVal page As Integer)
        Dim y As Single = _top
        ' Index of the page's first row. Page 1 starts right after the first page's rows, and each
        ' later page adds one _rowsPerPage.
        Dim first As Integer = If(page = 0, 0, _firstPageRows + (page - 1) * _rowsPerPage)
        Dim count As Integer = If(page = 0, _firstPageRows, _rowsPerPage)
        If page = 0 AndAlso _headerLines.Count > 0 Then
            For Each line In _headerLines
                canvas.DrawText(line, _left, y, _contentWidth, False)
                y += LineHeight
            Next
            ' Blank line between the header block and the table, matching the extra line reserved
            ' in _firstPageRows.
            y += LineHeight
        End If
        ' Every column gets an equal share of the content width. Math.Max keeps a table with no
        ' columns from dividing by zero.
        Dim columnWidth As Single = _contentWidth / Math.Max(1, _table.Columns.Count)
        For column As Integer = 0 To _table.Columns.Count - 1
            canvas.DrawText(_table.Columns(column).ColumnName, _left + column * columnWidth, y, columnWidth, True)
        Next
        y += LineHeight
        ' The rule sits 2 points above the first data row, under the column titles.
        canvas.DrawLine(_left, y - 2, _left + _contentWidth, y - 2)
        ' The upper bound is clamped to the row count, so the last page draws only the rows that
        ' remain.
        For index As Integer = first To Math.Min(first + count, _table.Rows.Count) - 1
            For column As Integer = 0 To _table.Columns.Count - 1
                ' Convert.ToString turns a DBNull cell into an empty string.
                canvas.DrawText(Convert.ToString(_table.Rows(index)(column)), _left + column * columnWidth, y, columnWidth, False)
            Next
            y += LineHeight
        Next
    End Sub

    ''' <summary>Every page drawn on a white bitmap with the given resolution.</summary>
    Public Function RenderPages(ByVal dpi As Integer) As List(Of Bitmap)
        Dim pages As New List(Of Bitmap)
        For index As Integer = 0 To PageCount - 1
            ' Points are 1/72 inch, so a 612 × 792 pt page at 96 dpi becomes an 816 × 1056 pixel
            ' bitmap.
            Dim page As New Bitmap(CInt(PageWidth / 72 * dpi), CInt(PageHeight / 72 * dpi))
            page.SetResolution(dpi, dpi)
            Using graphics As Graphics = Graphics.FromImage(page)
                graphics.Clear(Color.White)
                ' GdiCanvas scales by dpi / 72, so DrawPage keeps working in points whatever the
                ' resolution.
                DrawPage(New GdiCanvas(graphics, FontSize, LineHeight, dpi / 72.0F), index)
            End Using
            pages.Add(page)
        Next
        Return pages
    End Function
End Class

''' <summary>
''' Coordinates and widths are in points. y is the top of the text line, and width is the cell width
''' the text must fit in.
''' </summary>
Friend Interface IReportCanvas
    Sub DrawText(ByVal text As String, ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal bold As Boolean)
    Sub DrawLine(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
End Interface

Friend Class GdiCanvas
    Implements IReportCanvas
    Private ReadOnly _graphics As Graphics
    Private ReadOnly _regular, _bold As Font
    Private ReadOnly _lineHeight As Single
    ''' <summary>
    ''' NoWrap with ellipsis trimming keeps each cell on one line and cuts overlong text with "…".
    ''' </summary>
    Private ReadOnly _format As New StringFormat(StringFormatFlags.NoWrap) With {.Trimming = StringTrimming.EllipsisCharacter}

    ''' <summary>Scale turns points into the graphics' page units.</summary>
    Public Sub New(ByVal graphics As Graphics, ByVal fontSize As Single, ByVal lineHeight As Single, ByVal scale As Single)
        _graphics = graphics
        ' The transform applies to everything drawn later on this Graphics. At 96 dpi the scale is
        ' 96 / 72 ≈ 1.333.
        _graphics.ScaleTransform(scale, scale)
        ' GraphicsUnit.World makes the font size follow the scale transform, so it is measured in
        ' points like the layout.
        _regular = New Font("Arial", fontSize, FontStyle.Regular, GraphicsUnit.World)
        _bold = New Font("Arial", fontSize, FontStyle.Bold, GraphicsUnit.World)
        _lineHeight = lineHeight
    End Sub

    Public Sub DrawText(ByVal text As String, ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal bold As Boolean) Implements IReportCanvas.DrawText
        ' The rectangle is 2 points narrower than the cell, leaving a gap before the next column,
        ' and one line high.
        _graphics.DrawString(text, If(bold, _bold, _regular), Brushes.Black, New RectangleF(x, y, width - 2, _lineHeight), _format)
    End Sub

    Public Sub DrawLine(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single) Implements IReportCanvas.DrawLine
        _graphics.DrawLine(Pens.Black, x1, y1, x2, y2)
    End Sub
End Class

Friend Class PdfCanvas
    Implements IReportCanvas
    Private ReadOnly _graphics As XGraphics
    Private ReadOnly _regular, _bold As XFont

    ''' <summary>
    ''' No scaling is applied here, since XGraphics already draws in points.
    ''' </summary>
    Public Sub New(ByVal graphics As XGraphics, ByVal fontSize As Single)
        _graphics = graphics
        _regular = New XFont("Arial", fontSize, XFontStyleEx.Regular)
        _bold = New XFont("Arial", fontSize, XFontStyleEx.Bold)
    End Sub

    Public Sub DrawText(ByVal text As String, ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal bold As Boolean) Implements IReportCanvas.DrawText
        Dim font As XFont = If(bold, _bold, _regular)
        ' Characters are dropped from the end one at a time until the text plus "..." fits within
        ' width - 2. If no prefix fits, only "..." is drawn.
        If _graphics.MeasureString(text, font).Width > width - 2 Then
            Dim length As Integer = text.Length
            Do While length > 0 AndAlso _graphics.MeasureString(text.Substring(0, length) & "...", font).Width > width - 2
                length -= 1
            Loop
            text = text.Substring(0, length) & "..."
        End If
        ' TopLeft alignment makes y the top of the text, as in the GDI canvas rectangle.
        _graphics.DrawString(text, font, XBrushes.Black, x, y, XStringFormats.TopLeft)
    End Sub

    Public Sub DrawLine(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single) Implements IReportCanvas.DrawLine
        _graphics.DrawLine(XPens.Black, x1, y1, x2, y2)
    End Sub
End Class

''' <summary>
''' Shows the report page by page, as it will be printed, with Print and Export commands.
''' </summary>
Friend Class ReportViewerForm
    Inherits Form
    Private ReadOnly _report As Main
    ''' <summary>
    ''' Every page is rendered once, at 96 dpi, in the constructor. Moving between pages only swaps
    ''' which bitmap is shown.
    ''' </summary>
    Private ReadOnly _pages As List(Of Bitmap)
    Private ReadOnly _pagePicture As New PictureBox With {.SizeMode = PictureBoxSizeMode.AutoSize}
    Private ReadOnly _pageLabel As New ToolStripLabel()
    Private _page As Integer

    Public Sub New(ByVal report As Main, ByVal title As String)
        _report = report
        _pages = report.DefaultLayout().RenderPages(96)
        Text = title
        Size = New Size(900, 700)
        Dim pagePanel As New Panel With {.Dock = DockStyle.Fill, .AutoScroll = True, .BackColor = Color.Gray}
        pagePanel.Controls.Add(_pagePicture)
        Dim tools As New ToolStrip()
        tools.Items.Add("Print", Nothing, Sub() PrintReport())
        tools.Items.Add("Export...", Nothing, Sub() _report.ShowExportDialog())
        tools.Items.Add(New ToolStripSeparator())
        tools.Items.Add("< Previous", Nothing, Sub() ShowPage(_page - 1))
        tools.Items.Add(_pageLabel)
        tools.Items.Add("Next >", Nothing, Sub() ShowPage(_page + 1))
        Controls.Add(pagePanel)
        Controls.Add(tools)
        ShowPage(0)
    End Sub

    ''' <summary>Prints the pages on the printer picked in the print dialog.</summary>
    Private Sub PrintReport()
        Using dialog As New PrintDialog With {.PrinterSettings = New Printing.PrinterSettings()}
            ' Printing uses a new layout from DefaultLayout, not the screen bitmaps, and runs only
            ' when the dialog returns OK.
            If dialog.ShowDialog(Me) = DialogResult.OK Then _report.PrintPages(_report.DefaultLayout(), dialog.PrinterSettings.PrinterName, _report.ReportName())
        End Using
    End Sub

    Private Sub ShowPage(ByVal page As Integer)
        ' Out-of-range pages are ignored, so Previous on the first page and Next on the last page
        ' do nothing.
        If page < 0 OrElse page >= _pages.Count Then Return
        _page = page
        _pagePicture.Image = _pages(page)
        ' The label is one-based, while _page is zero-based.
        _pageLabel.Text = "Page " & (page + 1) & " of " & _pages.Count
    End Sub
End Class

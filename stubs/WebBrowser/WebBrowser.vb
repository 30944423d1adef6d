' Stand-in for Internet Explorer's browser control (System.Windows.Forms.WebBrowser), in which
' frmPreviewforComparison shows a comparison's HTML preview: Mono's WebBrowser has no HTML engine
' here, and its print, page setup, save-as and print-preview dialogs throw NotImplementedException.
' No engine is rebuilt: the page's text is shown without its markup, Save As copies the page, Page
' Setup, Print and Print Preview take that text as a print document through the framework's
' dialogs, with the printer stand-in of stubs/Printer as Mono's printer where it finds none; a
' printer Mono does not list gets the pages through stubs/Printer's Spool.
'
' How a project joins it (VB takes a type of the project's own sources over the framework's one of
' the same name): <Compile Include="..\stubs\WebBrowser\WebBrowser.vb" Link="WebBrowser.vb" />
' and a ProjectReference to stubs/Printer/Printer.vbproj.
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.IO
Imports System.Text.RegularExpressions

Namespace Global.System.Windows.Forms

    Public Class WebBrowser
        Inherits TextBox

        Private _page As String
        Private _printing As Queue(Of String)
        Private ReadOnly _document As PrintDocument
        Private _standIn As Boolean

        Public Sub New()
            ' Mono's page setup, preview and printing need a printer it lists. Where it has none, the
            ' printer stand-in is listed while this browser is up (released in Dispose).
            _standIn = Printer.Cups.Serve()
            _document = New PrintDocument()
            Multiline = True
            [ReadOnly] = True
            WordWrap = False
            ScrollBars = ScrollBars.Both
            AddHandler _document.BeginPrint, Sub() _printing = New Queue(Of String)(Lines)
            AddHandler _document.PrintPage, Sub(sender, e) e.HasMorePages = DrawPage(e.Graphics, e.MarginBounds, _printing)
        End Sub

        ''' <summary>Shows the page (a local file): a line for each table row or paragraph.</summary>
        Public Sub Navigate(ByVal url As Uri)
            _page = url.LocalPath
            Dim html As String = Regex.Replace(Regex.Replace(File.ReadAllText(_page), "\s+", " "), "<(/tr|br|/p|hr|/h\d)[^>]*>", vbLf, RegexOptions.IgnoreCase)
            html = Regex.Replace(Regex.Replace(html, "<t[hd][ >]", "|$&", RegexOptions.IgnoreCase), "<[^>]*>|&nbsp;", " ")
            Text = String.Join(vbCrLf, Net.WebUtility.HtmlDecode(html).Split(CChar(vbLf)).
                Select(Function(line) Regex.Replace(line, " +", " ").Trim()).Where(Function(line) line <> "" AndAlso line <> "|"))
            [Select](0, 0)
        End Sub

        Public Sub ShowSaveAsDialog()
            Using dialog As New SaveFileDialog With {.FileName = Path.GetFileName(_page), .Filter = "Web page (*.htm)|*.htm"}
                If dialog.ShowDialog() = DialogResult.OK Then File.Copy(_page, dialog.FileName, True)
            End Using
        End Sub

        Public Sub ShowPageSetupDialog()
            Using dialog As New PageSetupDialog With {.Document = _document}
                dialog.ShowDialog()
            End Using
        End Sub

        Public Sub ShowPrintDialog()
            Using dialog As New PrintDialog With {.Document = _document}
                If dialog.ShowDialog() = DialogResult.OK Then Print()
            End Using
        End Sub

        Public Sub ShowPrintPreviewDialog()
            ' Mono's preview leaves its own print controller on the document, which Print would use.
            Dim controller As PrintController = _document.PrintController
            Using dialog As New PrintPreviewDialog With {.Document = _document}
                dialog.ShowDialog()
            End Using
            _document.PrintController = controller
        End Sub

        Public Sub Print()
            If PrinterSettings.InstalledPrinters.Cast(Of String)().Contains(_document.PrinterSettings.PrinterName) Then
                _document.Print()
                Return
            End If
            Dim lines As New Queue(Of String)(Me.Lines)
            Dim pages As New List(Of Bitmap)
            Do
                pages.Add(New Bitmap(850, 1100))
                Using page As Graphics = Graphics.FromImage(pages(pages.Count - 1))
                    page.Clear(Color.White)
                    If Not DrawPage(page, New Rectangle(100, 100, 650, 900), lines) Then Exit Do
                End Using
            Loop
            Printer.Spool.Print(_document.PrinterSettings.PrinterName, Path.GetFileNameWithoutExtension(_page), pages)
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso _standIn Then
                _standIn = False
                Printer.Cups.Release()
            End If
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>Draws the lines that fit; True while lines are left for another page.</summary>
        Private Function DrawPage(ByVal page As Graphics, ByVal bounds As Rectangle, ByVal lines As Queue(Of String)) As Boolean
            Dim top As Single = bounds.Top
            Do While lines.Count > 0 AndAlso top + Font.Height <= bounds.Bottom
                page.DrawString(lines.Dequeue(), Font, Brushes.Black, bounds.Left, top)
                top += Font.Height
            Loop
            Return lines.Count > 0
        End Function

    End Class

End Namespace

' Stand-in for a printer that this machine does not have (Mono finds no printers without a CUPS
' server): the pages that would be printed are written as PNG files into a folder named after the
' printer, under ARKIIS_PRINTER_ROOT (default: the temp folder's "ARKIIS printers").
Imports System.IO

Public Class Spool
    Public Shared Sub Print(ByVal printerName As String, ByVal documentName As String, ByVal pages As IList(Of Bitmap))
        Dim root As String = Environment.GetEnvironmentVariable("ARKIIS_PRINTER_ROOT")
        If String.IsNullOrEmpty(root) Then root = Path.Combine(Path.GetTempPath(), "ARKIIS printers")
        Dim folder As String = Path.Combine(root, If(String.IsNullOrEmpty(printerName), "Default", printerName))
        Directory.CreateDirectory(folder)
        documentName = String.Join("-", documentName.Split(Path.GetInvalidFileNameChars().Concat({"\"c, "/"c}).ToArray()))
        For index As Integer = 0 To pages.Count - 1
            pages(index).Save(Path.Combine(folder, documentName & " - page " & (index + 1) & ".png"), Imaging.ImageFormat.Png)
        Next
    End Sub
End Class

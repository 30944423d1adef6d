' Stand-in for a printer that this machine does not have (Mono finds no printers without a CUPS
' server): the pages that would be printed are written as PNG files into a folder named after the
' printer, under ARKIIS_PRINTER_ROOT (default: the temp folder's "ARKIIS printers").
Imports System.IO

Public Class Spool
    Public Shared Sub Print(ByVal printerName As String, ByVal documentName As String, ByVal pages As IList(Of Bitmap))
        Dim file As String = Target(printerName, documentName)
        For index As Integer = 0 To pages.Count - 1
            pages(index).Save(file & " - page " & (index + 1) & ".png", Imaging.ImageFormat.Png)
        Next
    End Sub

    ''' <summary>Where a document goes: its name, made a file name, in the printer's folder (created).</summary>
    Friend Shared Function Target(ByVal printerName As String, ByVal documentName As String) As String
        Dim root As String = Environment.GetEnvironmentVariable("ARKIIS_PRINTER_ROOT")
        If String.IsNullOrEmpty(root) Then root = Path.Combine(Path.GetTempPath(), "ARKIIS printers")
        Dim folder As String = Path.Combine(root, If(String.IsNullOrEmpty(printerName), "Default", printerName))
        Directory.CreateDirectory(folder)
        Return Path.Combine(folder, String.Join("-", documentName.Split(Path.GetInvalidFileNameChars().Concat({"\"c, "/"c}).ToArray())))
    End Function
End Class

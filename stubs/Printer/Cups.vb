' Stand-in for the CUPS server through which Mono (System.Drawing.Printing, by way of libcups) finds
' the printers of a Linux machine: with none, every PrinterSettings is invalid, and Mono's page
' setup dialog and print preview answer "No printers are installed.". This one lists a single
' printer, the printer stand-in of Spool, with its paper sizes; the documents that Mono prints to it
' (PostScript files, under the names Mono gives them) go to that printer's folder, beside Spool's
' pages. It answers, on a loopback port, the IPP operations and the PPD request that libcups makes.
Imports System.Drawing.Printing
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Public Class Cups

    ''' <summary>The printer stand-in's name in Mono's list of printers.</summary>
    Public Const PrinterName As String = "Stand-in"

    Private Shared _server As String
    Private Shared _listener As TcpListener
    Private Shared _users As Integer
    Private Shared _jobs As Integer

    <Runtime.InteropServices.DllImport("libcups")>
    Private Shared Sub cupsSetServer(ByVal server As String)
    End Sub

    ''' <summary>
    ''' Starts the stand-in server for a user, who calls Release when done, and points libcups at it:
    ''' this thread at once, threads that have not asked it yet through CUPS_SERVER. Where Mono finds
    ''' printers of this machine, nothing is started and it returns False.
    ''' </summary>
    Public Shared Function Serve() As Boolean
        If _listener Is Nothing Then
            If PrinterSettings.InstalledPrinters.Count > 0 Then Return False
            Dim listener As New TcpListener(IPAddress.Loopback, 0)
            listener.Start()
            _listener = listener
            _server = "127.0.0.1:" & CType(listener.LocalEndpoint, IPEndPoint).Port
            Environment.SetEnvironmentVariable("CUPS_SERVER", _server)
            cupsSetServer(_server)
            Dim accept As New Thread(Sub()
                                         Try
                                             Do
                                                 Dim client As TcpClient = listener.AcceptTcpClient()
                                                 Dim connection As New Thread(Sub() Answer(client)) With {.IsBackground = True}
                                                 connection.Start()
                                             Loop
                                         Catch stopped As Exception
                                             ' Release stopped the listener.
                                         End Try
                                     End Sub) With {.IsBackground = True}
            accept.Start()
        End If
        _users += 1
        Return True
    End Function

    ''' <summary>
    ''' Ends a use. After the last one the server stops and Mono forgets its printer: the list, which
    ''' it reads again, and the name it keeps as its default printer.
    ''' </summary>
    Public Shared Sub Release()
        _users -= 1
        If _users > 0 Then Return
        _listener.Stop()
        _listener = Nothing
        Environment.SetEnvironmentVariable("CUPS_SERVER", Nothing)
        cupsSetServer(Nothing)
        Dim printing As Type = GetType(PrinterSettings).Assembly.GetType("System.Drawing.Printing.PrintingServicesUnix")
        printing.GetField("default_printer", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).SetValue(Nothing, "")
        Dim printers As PrinterSettings.StringCollection = PrinterSettings.InstalledPrinters
    End Sub

    ''' <summary>Answers the HTTP requests of one connection: GET the printer's PPD, POST IPP.</summary>
    Private Shared Sub Answer(ByVal client As TcpClient)
        Using client
            Try
                ServeConnection(client.GetStream())
            Catch failed As Exception
                ' The connection ends; libcups reports its request as failed.
            End Try
        End Using
    End Sub

    Private Shared Sub ServeConnection(ByVal stream As NetworkStream)
        Do
            Dim request As String = ReadLine(stream)
            If String.IsNullOrEmpty(request) Then Return
            Dim headers As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            Dim line As String = ReadLine(stream)
            Do While line <> ""
                headers(line.Substring(0, line.IndexOf(":"c))) = line.Substring(line.IndexOf(":"c) + 1).Trim()
                line = ReadLine(stream)
            Loop
            If headers.ContainsKey("Expect") Then Send(stream, "100 Continue", Nothing, Nothing)
            Dim body As New MemoryStream()
            If headers.ContainsKey("Content-Length") Then
                Copy(stream, body, CInt(headers("Content-Length")))
            ElseIf headers.ContainsKey("Transfer-Encoding") Then
                Dim size As Integer = Convert.ToInt32(ReadLine(stream).Split(";"c)(0), 16)
                Do While size > 0
                    Copy(stream, body, size)
                    ReadLine(stream)
                    size = Convert.ToInt32(ReadLine(stream).Split(";"c)(0), 16)
                Loop
                ReadLine(stream)
            End If
            If request.StartsWith("GET ") Then
                Send(stream, "200 OK", "application/vnd.cups-ppd", Encoding.ASCII.GetBytes(Ppd()))
            Else
                Send(stream, "200 OK", "application/ipp", Ipp(body.ToArray()))
            End If
        Loop
    End Sub

    ''' <summary>
    ''' The answer to an IPP request: the printer's attributes for CUPS-Get-Default,
    ''' CUPS-Get-Printers and Get-Printer-Attributes; a new job for Create-Job; for Send-Document,
    ''' the document that follows the attributes is written to the printer's folder.
    ''' </summary>
    Private Shared Function Ipp(ByVal request As Byte()) As Byte()
        Dim attributes As New Dictionary(Of String, Byte())
        Dim at As Integer = 8
        Do While request(at) <> 3
            If request(at) < &H10 Then
                at += 1
            Else
                Dim nameLength As Integer = request(at + 1) * 256 + request(at + 2)
                Dim valueAt As Integer = at + 3 + nameLength
                Dim value As Byte() = request.Skip(valueAt + 2).Take(request(valueAt) * 256 + request(valueAt + 1)).ToArray()
                If nameLength > 0 Then attributes(Encoding.UTF8.GetString(request, at + 3, nameLength)) = value
                at = valueAt + 2 + value.Length
            End If
        Loop
        Dim answer As New MemoryStream()
        answer.Write({2, 0, 0, 0, request(4), request(5), request(6), request(7), 1}, 0, 9)
        Attribute(answer, &H47, "attributes-charset", "utf-8")
        Attribute(answer, &H48, "attributes-natural-language", "en")
        Select Case request(2) * 256 + request(3)
            Case &H4001, &H4002, &HB
                answer.WriteByte(4)
                Attribute(answer, &H42, "printer-name", PrinterName)
                Attribute(answer, &H45, "printer-uri-supported", "ipp://" & _server & "/printers/" & PrinterName)
                Attribute(answer, &H41, "printer-info", "ARKIIS printer stand-in")
                Attribute(answer, &H41, "printer-make-and-model", "ARKIIS printer stand-in")
                Attribute(answer, &H23, "printer-type", New Byte() {0, 0, 0, 12})
                Attribute(answer, &H23, "printer-state", New Byte() {0, 0, 0, 3})
                Attribute(answer, &H22, "printer-is-accepting-jobs", New Byte() {1})
            Case &H5
                answer.WriteByte(2)
                Attribute(answer, &H21, "job-id", BitConverter.GetBytes(Interlocked.Increment(_jobs)).Reverse().ToArray())
            Case &H6
                File.WriteAllBytes(Spool.Target(PrinterName, Encoding.UTF8.GetString(attributes("document-name"))) & ".ps", request.Skip(at + 1).ToArray())
                answer.WriteByte(2)
                Attribute(answer, &H21, "job-id", attributes("job-id"))
                Attribute(answer, &H23, "job-state", New Byte() {0, 0, 0, 9})
        End Select
        answer.WriteByte(3)
        Return answer.ToArray()
    End Function

    ''' <summary>The printer's PPD: its paper sizes (in points), one tray, one resolution.</summary>
    Private Shared Function Ppd() As String
        Dim text As New StringBuilder()
        For Each line As String In {"PPD-Adobe: ""4.3""", "FormatVersion: ""4.3""", "FileVersion: ""1.0""", "LanguageVersion: English",
                                    "LanguageEncoding: ISOLatin1", "PCFileName: ""STANDIN.PPD""", "Manufacturer: ""ARKIIS""",
                                    "Product: ""(Printer stand-in)""", "ModelName: ""ARKIIS printer stand-in""",
                                    "ShortNickName: ""ARKIIS printer stand-in""", "NickName: ""ARKIIS printer stand-in""", "PSVersion: ""(3010.000) 0""",
                                    "OpenUI *InputSlot/Media Source: PickOne", "DefaultInputSlot: Tray", "InputSlot Tray/Tray: """"", "CloseUI: *InputSlot",
                                    "OpenUI *Resolution/Resolution: PickOne", "DefaultResolution: 100dpi", "Resolution 100dpi/100 dpi: """"", "CloseUI: *Resolution",
                                    "OpenUI *PageSize/Media Size: PickOne", "DefaultPageSize: Letter",
                                    "PageSize Letter/US Letter: ""<</PageSize[612 792]>>setpagedevice""",
                                    "PageSize Legal/US Legal: ""<</PageSize[612 1008]>>setpagedevice""",
                                    "PageSize A4/A4: ""<</PageSize[595 842]>>setpagedevice""", "CloseUI: *PageSize",
                                    "DefaultImageableArea: Letter", "ImageableArea Letter/US Letter: ""0 0 612 792""",
                                    "ImageableArea Legal/US Legal: ""0 0 612 1008""", "ImageableArea A4/A4: ""0 0 595 842""",
                                    "DefaultPaperDimension: Letter", "PaperDimension Letter/US Letter: ""612 792""",
                                    "PaperDimension Legal/US Legal: ""612 1008""", "PaperDimension A4/A4: ""595 842"""}
            text.Append("*" & line & vbLf)
        Next
        Return text.ToString()
    End Function

    ''' <summary>Writes an attribute: its tag, name and value (text, or the bytes of a number).</summary>
    Private Shared Sub Attribute(ByVal answer As Stream, ByVal tag As Byte, ByVal name As String, ByVal value As Object)
        answer.WriteByte(tag)
        For Each part As Byte() In {Encoding.UTF8.GetBytes(name), If(TypeOf value Is String, Encoding.UTF8.GetBytes(CStr(value)), CType(value, Byte()))}
            answer.Write({CByte(part.Length \ 256), CByte(part.Length Mod 256)}, 0, 2)
            answer.Write(part, 0, part.Length)
        Next
    End Sub

    Private Shared Sub Send(ByVal stream As Stream, ByVal status As String, ByVal type As String, ByVal content As Byte())
        Dim head As String = "HTTP/1.1 " & status & vbCrLf & If(content Is Nothing, "", "Content-Type: " & type & vbCrLf & "Content-Length: " & content.Length & vbCrLf) & vbCrLf
        stream.Write(Encoding.ASCII.GetBytes(head), 0, head.Length)
        If content IsNot Nothing Then stream.Write(content, 0, content.Length)
    End Sub

    Private Shared Function ReadLine(ByVal stream As Stream) As String
        Dim line As New StringBuilder()
        Dim c As Integer = stream.ReadByte()
        Do While c >= 0 AndAlso c <> 10
            If c <> 13 Then line.Append(ChrW(c))
            c = stream.ReadByte()
        Loop
        Return If(c < 0 AndAlso line.Length = 0, Nothing, line.ToString())
    End Function

    Private Shared Sub Copy(ByVal source As Stream, ByVal target As Stream, ByVal count As Integer)
        Dim buffer(count - 1) As Byte
        Dim read As Integer = 0
        Do While read < count
            Dim got As Integer = source.Read(buffer, read, count - read)
            If got = 0 Then Throw New EndOfStreamException()
            read += got
        Loop
        target.Write(buffer, 0, count)
    End Sub

End Class

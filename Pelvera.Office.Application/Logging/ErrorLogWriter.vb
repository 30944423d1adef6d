Imports System.IO

Namespace Logging

    ''' <summary>
    ''' Writes the error log file ErrorLogPath\ProductName + "ErrorLog.txt", one line per entry:
    ''' date and time, source, method and the details, separated by tabs. The file stays open, shared
    ''' for reading, until the writer is closed; it follows ErrorLogPath when that changes.
    ''' </summary>
    Public NotInheritable Class ErrorLogWriter
        Implements IErrorLogWriter

        ''' <summary>
        ''' Normal and Debug files begin with this mark; OpenLogFile writes it on a new file and
        ''' requires an existing file's first line to start with it before appending.
        ''' </summary>
        Private Const HEADER_MARK As String = "#Product: "

        Private ReadOnly _type As LogFileType
        ''' <summary>
        ''' Guards _stream, _openFile and _closed; WriteToLog, the ErrorLogPath setter and Close all
        ''' take it, so opening, writing and closing never overlap.
        ''' </summary>
        Private ReadOnly _lock As New Object()
        Private _stream As StreamWriter
        Private _openFile As String
        ''' <summary>
        ''' Set by Close so that WriteToLog drops entries; only setting ErrorLogPath clears it
        ''' again.
        ''' </summary>
        Private _closed As Boolean
        Private _errorLogPath As String = Path.Combine(System.Windows.Forms.Application.StartupPath, "Log")
        Private _productName As String = String.Empty
        Private _productLongName As String = String.Empty
        Private _productVersion As String = String.Empty

        Friend Sub New(ByVal type As LogFileType)
            _type = type
        End Sub

        Public ReadOnly Property ErrorLogFile() As String Implements IErrorLogWriter.ErrorLogFile
            Get
                ' With the folder C:\App\Log and ProductName "Pel" this gives
                ' C:\App\Log\PelErrorLog.txt; an empty ProductName gives plain ErrorLog.txt.
                Return Path.Combine(_errorLogPath, _productName & "ErrorLog.txt")
            End Get
        End Property

        Public Property ErrorLogPath() As String Implements IErrorLogWriter.ErrorLogPath
            Get
                Return _errorLogPath
            End Get
            Set(ByVal value As String)
                SyncLock _lock
                    ' The folder changes before the open, so if OpenLogFile throws, no stream is
                    ' left open and the exception leaves this setter, unlike in WriteToLog.
                    _errorLogPath = value
                    _closed = False
                    OpenLogFile()
                End SyncLock
            End Set
        End Property

        Public Property ProductName() As String Implements IErrorLogWriter.ProductName
            Get
                Return _productName
            End Get
            Set(ByVal value As String)
                ' Takes no lock and reopens nothing; the next WriteToLog sees that ErrorLogFile no
                ' longer matches _openFile and switches files then.
                _productName = value
            End Set
        End Property

        Public Property ProductLongName() As String Implements IErrorLogWriter.ProductLongName
            Get
                Return _productLongName
            End Get
            Set(ByVal value As String)
                _productLongName = value
            End Set
        End Property

        Public Property ProductVersion() As String Implements IErrorLogWriter.ProductVersion
            Get
                Return _productVersion
            End Get
            Set(ByVal value As String)
                _productVersion = value
            End Set
        End Property

        ''' <summary>
        ''' Never throws: the callers write from their own Catch blocks, so a log that cannot be
        ''' written loses the entry rather than raise a second error.
        ''' </summary>
        Public Sub WriteToLog(ByVal source As String, ByVal method As String, ByVal ParamArray details() As Object) Implements IErrorLogWriter.WriteToLog
            Try
                Dim entry As New Global.System.Text.StringBuilder()
                ' The time is taken before the lock is waited on, so lines in the file can be
                ' slightly out of time order.
                entry.Append(DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")).Append(ControlChars.Tab)
                entry.Append(source).Append(ControlChars.Tab).Append(method)
                If details IsNot Nothing Then
                    For Each detail As Object In details
                        entry.Append(ControlChars.Tab).Append(DescribeDetail(detail))
                    Next
                End If
                SyncLock _lock
                    If _closed Then Exit Sub
                    ' Opens on the first entry, or after ProductName or the folder changed; if
                    ' opening fails, the outer Catch loses this entry and _stream stays Nothing,
                    ' so the next entry tries again.
                    If _stream Is Nothing OrElse Not String.Equals(_openFile, ErrorLogFile) Then OpenLogFile()
                    _stream.WriteLine(entry.ToString())
                End SyncLock
            Catch
            End Try
        End Sub

        Private Function DescribeDetail(ByVal detail As Object) As String
            Dim ex As Exception = TryCast(detail, Exception)
            If ex Is Nothing Then
                ' A Nothing detail still adds an empty tab-separated field, so later fields keep
                ' their column.
                Return If(detail Is Nothing, String.Empty, detail.ToString())
            ElseIf _type = LogFileType.Debug Then
                Return ex.ToString()
            End If
            ' Normal and TextFile logs get one line such as "System.IO.IOException: Disk full";
            ' Debug gets ex.ToString(), with stack trace and inner exceptions.
            Return ex.GetType().FullName & ": " & ex.Message
        End Function

        ''' <summary>
        ''' Opens ErrorLogFile for appending, creating its folder. A new Normal or Debug file gets the
        ''' header; an existing one must already begin with it.
        ''' </summary>
        Private Sub OpenLogFile()
            Dim logFile As String = ErrorLogFile
            ' The old stream is closed first, so a failed open leaves nothing open rather than the
            ' previous file.
            CloseStream()
            Dim isNewFile As Boolean
            Try
                Directory.CreateDirectory(_errorLogPath)
                ' An existing empty file counts as new and receives the header.
                isNewFile = Not File.Exists(logFile) OrElse New FileInfo(logFile).Length = 0
                If Not isNewFile AndAlso _type <> LogFileType.TextFile Then
                    Dim firstLine As String
                    ' Opened with FileShare.ReadWrite so the header check also works while another
                    ' process holds the file open for writing.
                    Using reader As New StreamReader(New FileStream(logFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                        firstLine = reader.ReadLine()
                    End Using
                    If firstLine Is Nothing OrElse Not firstLine.StartsWith(HEADER_MARK) Then
                        Throw New HeaderCheckingFailedException(String.Format("The file '{0}' is not an error log file: it does not begin with a log header.", logFile))
                    End If
                End If
                ' Others may read, write, rename or delete the file while it is open; AutoFlush
                ' puts each entry on disk at once.
                _stream = New StreamWriter(New FileStream(logFile, FileMode.Append, FileAccess.Write, FileShare.ReadWrite Or FileShare.Delete))
                _stream.AutoFlush = True
                _openFile = logFile
            Catch ex As HeaderCheckingFailedException
                ' Rethrown as is, so that the catch below does not wrap it in a
                ' FileOpenFailedException.
                Throw
            Catch ex As Exception
                Throw New FileOpenFailedException(String.Format("The error log file '{0}' could not be opened: {1}", logFile, ex.Message), ex)
            End Try
            If isNewFile AndAlso _type <> LogFileType.TextFile Then
                ' With both names empty, Trim leaves just "#Product: ", which still passes the
                ' StartsWith check when the file is reopened.
                _stream.WriteLine(HEADER_MARK & (_productLongName & " " & _productVersion).Trim())
                _stream.WriteLine("#Log: " & _type.ToString() & ", created " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
            End If
        End Sub

        Private Sub CloseStream()
            If _stream IsNot Nothing Then
                _stream.Close()
                _stream = Nothing
                ' Clearing _openFile makes the next WriteToLog reopen instead of writing to a
                ' closed stream.
                _openFile = Nothing
            End If
        End Sub

        Friend Sub Close()
            SyncLock _lock
                CloseStream()
                ' The writer stays silent until ErrorLogPath is set again.
                _closed = True
            End SyncLock
        End Sub

    End Class

End Namespace

Namespace Logging

    Public Interface IErrorLogWriter

        ''' <summary>
        ''' Writes one entry: where it happened, then each detail (a message, an error number, an
        ''' exception, ...) in the order given.
        ''' </summary>
        Sub WriteToLog(ByVal source As String, ByVal method As String, ByVal ParamArray details() As Object)

        ''' <summary>The full path of the log file: ErrorLogPath\ProductName + "ErrorLog.txt".</summary>
        ReadOnly Property ErrorLogFile() As String

        ''' <summary>The folder of the log file; setting it creates the folder and opens the file there.</summary>
        Property ErrorLogPath() As String

        Property ProductName() As String
        Property ProductLongName() As String
        Property ProductVersion() As String

    End Interface

End Namespace

Namespace Logging

    ''' <summary>
    ''' The kind of log file a writer keeps. Normal and Debug files begin with a header naming the
    ''' product, which is checked before an existing file is appended to; Debug entries also carry
    ''' an exception's stack trace. A TextFile log holds the entries alone.
    ''' </summary>
    Public Enum LogFileType
        Normal = 0
        Debug = 1
        TextFile = 2
    End Enum

End Namespace

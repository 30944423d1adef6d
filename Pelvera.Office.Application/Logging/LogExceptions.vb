Namespace Logging

    ''' <summary>
    ''' Thrown when the log folder cannot be created or the log file cannot be opened.
    ''' </summary>
    Public Class FileOpenFailedException
        Inherits Exception

        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub
    End Class

    ''' <summary>
    ''' Thrown when an existing log file does not begin with a log header, so it is not appended to.
    ''' </summary>
    Public Class HeaderCheckingFailedException
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

End Namespace

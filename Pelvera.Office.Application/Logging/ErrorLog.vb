Namespace Logging

    ''' <summary>
    ''' Makes the program's error log writer and keeps the one in use, which all code reaches
    ''' through ActiveErrorLogWriter.
    ''' </summary>
    Public NotInheritable Class ErrorLog

        Private Shared _activeErrorLogWriter As IErrorLogWriter

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property ActiveErrorLogWriter() As IErrorLogWriter
            Get
                Return _activeErrorLogWriter
            End Get
        End Property

        ''' <summary>
        ''' Creates a writer of the given type and makes it the active one. Its file opens when
        ''' ErrorLogPath is set, or at the first entry in the default folder (Log beside the program).
        ''' </summary>
        Public Shared Function CreateErrorLogWriter(ByVal type As LogFileType) As IErrorLogWriter
            Dim writer As New ErrorLogWriter(type)
            _activeErrorLogWriter = writer
            Return writer
        End Function

        ''' <summary>Closes the writer's file; a closed active writer is no longer active.</summary>
        Public Shared Sub CloseErrorLogWriter(ByVal writer As IErrorLogWriter)
            If writer Is Nothing Then Exit Sub
            Dim ownWriter As ErrorLogWriter = TryCast(writer, ErrorLogWriter)
            If ownWriter IsNot Nothing Then ownWriter.Close()
            If writer Is _activeErrorLogWriter Then
                _activeErrorLogWriter = Nothing
            End If
        End Sub

    End Class

End Namespace

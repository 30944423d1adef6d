Namespace Text

    Public NotInheritable Class StringFormat

        Private Sub New()
        End Sub

        ''' <summary>Returns the text in double quotes, for a name shown in a message.</summary>
        Public Shared Function Quotes(ByVal text As String) As String
            Return ControlChars.Quote & text & ControlChars.Quote
        End Function

    End Class

End Namespace

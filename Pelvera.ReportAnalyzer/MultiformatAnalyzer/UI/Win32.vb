Namespace MultiformatAnalyzer.UI
    ''' <summary>
    ''' The Windows calls of the analyzer windows.
    ''' </summary>
    Public NotInheritable Class Win32
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Holds back the drawing of the window with the given handle until it is called with 0.
        ''' The Office library's LockWindowUpdate does this without user32.
        ''' </summary>
        Public Shared Function LockWindowUpdate(ByVal hWnd As Integer) As Boolean
            Return Pelvera.Office.Application.UI.UIManagement.LockWindowUpdate(New IntPtr(hWnd))
        End Function
    End Class
End Namespace

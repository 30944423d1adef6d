Namespace UI

    Public NotInheritable Class UIManagement

        Private Shared _lockedControl As Control

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Holds back the layout of the control with the given handle while it is filled, until it
        ''' is called again with IntPtr.Zero, which lays it out and repaints it at once. As with the
        ''' Windows call of this name, one control at a time: it returns False while another is held.
        ''' </summary>
        Public Shared Function LockWindowUpdate(ByVal hWnd As IntPtr) As Boolean
            If hWnd = IntPtr.Zero Then
                If _lockedControl Is Nothing Then Return False
                Dim released As Control = _lockedControl
                _lockedControl = Nothing
                If Not released.IsDisposed Then
                    released.ResumeLayout(True)
                    released.Invalidate(True)
                End If
                Return True
            End If
            Dim target As Control = Control.FromHandle(hWnd)
            If target Is Nothing OrElse _lockedControl IsNot Nothing Then Return False
            target.SuspendLayout()
            _lockedControl = target
            Return True
        End Function

    End Class

End Namespace

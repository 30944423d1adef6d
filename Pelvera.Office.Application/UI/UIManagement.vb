Namespace UI

    Public NotInheritable Class UIManagement

        Private Shared _lockedControl As Control

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Holds back the layout of the control with the given handle while it is filled, until it
        ''' is called again with IntPtr.Zero, which lays it out and repaints it at once. As with the
        ''' Windows call of this name, one control at a time: it returns False while another is held.
        ''' A text box's text is laid out once, on release, too (see HoldTextLayout).
        ''' </summary>
        Public Shared Function LockWindowUpdate(ByVal hWnd As IntPtr) As Boolean
            If hWnd = IntPtr.Zero Then
                If _lockedControl Is Nothing Then Return False
                Dim released As Control = _lockedControl
                _lockedControl = Nothing
                If Not released.IsDisposed Then
                    released.ResumeLayout(True)
                    HoldTextLayout(released, "ResumeRecalc", "ResumeUpdate")
                    released.Invalidate(True)
                End If
                Return True
            End If
            Dim target As Control = Control.FromHandle(hWnd)
            If target Is Nothing OrElse _lockedControl IsNot Nothing Then Return False
            target.SuspendLayout()
            HoldTextLayout(target, "SuspendRecalc", "SuspendUpdate")
            _lockedControl = target
            Return True
        End Function

        ''' <summary>
        ''' Mono lays a text box's text out again, from the changed line on, at each insertion and at
        ''' each change of its selection's font or colour. Its text document (TextBoxBase's field
        ''' "document", which only Mono has) holds that back between Suspend... and Resume... and
        ''' lays the lines held back out on Resume.
        ''' </summary>
        Private Shared Sub HoldTextLayout(ByVal box As Control, ByVal ParamArray steps As String())
            Dim documentField As Reflection.FieldInfo = GetType(TextBoxBase).GetField("document", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            If documentField Is Nothing OrElse Not TypeOf box Is TextBoxBase Then Return
            Dim document As Object = documentField.GetValue(box)
            For Each [step] As String In steps
                Dim method As Reflection.MethodInfo = document.GetType().GetMethod([step], Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                method.Invoke(document, If(method.GetParameters().Length = 0, Nothing, New Object() {True}))
            Next
        End Sub

    End Class

End Namespace

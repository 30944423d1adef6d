Imports System.Runtime.ExceptionServices

Namespace UI

    ''' <summary>
    ''' Runs a piece of work behind a progress window. StartProcess shows the window, raises
    ''' ProcessStart so that the handler does the work, and returns when the handler has returned.
    ''' The work runs on the caller's thread; OnProcessStatusUpdate and IsCancelRequested keep the
    ''' window painted and its Cancel button answering meanwhile. Cancel (offered while CanCancel is
    ''' True) only sets IsCancelRequested; the work then calls CancelProcess, whose ProcessCancel
    ''' handler confirms the cancel with e.Cancel or lets the work go on.
    ''' </summary>
    Public Class ProcessStatusUpdater

        Public Event ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs)
        Public Event ProcessCancel(ByVal sender As Object, ByVal e As ProcessCancelEventArgs)

        Private Const PUMP_INTERVAL_MS As Integer = 50

        Private ReadOnly _isModal As Boolean
        Private _window As ProcessStatusWindow
        Private _cancelRequested As Boolean
        Private _canCancel As Boolean
        Private _marqueeStyle As Boolean
        Private _lastPump As DateTime = DateTime.MinValue

        ''' <param name="isModal">True shows the progress window as a dialog that blocks its owner;
        ''' False shows it beside the owner, which stays usable.</param>
        Public Sub New(ByVal isModal As Boolean)
            _isModal = isModal
        End Sub

        Public Property CanCancel() As Boolean
            Get
                Return _canCancel
            End Get
            Set(ByVal value As Boolean)
                _canCancel = value
                UpdateWindow(Sub(w) w.CancelButton.Enabled = value AndAlso Not _cancelRequested)
            End Set
        End Property

        ''' <summary>True: the bar runs to and fro, with no percentage; False: it shows the percentage.</summary>
        Public Property MarqueeStyle() As Boolean
            Get
                Return _marqueeStyle
            End Get
            Set(ByVal value As Boolean)
                _marqueeStyle = value
                UpdateWindow(Sub(w) w.ProgressBar.Style = If(value, ProgressBarStyle.Marquee, ProgressBarStyle.Continuous))
            End Set
        End Property

        Public ReadOnly Property IsCancelRequested() As Boolean
            Get
                PumpEvents(False)
                Return _cancelRequested
            End Get
        End Property

        ''' <summary>
        ''' Shows the progress window over owner (a form, or Nothing) and raises ProcessStart with
        ''' processName. An exception of the work is thrown on to the caller once the window is closed.
        ''' state is taken for the callers' call form; every caller passes Nothing.
        ''' </summary>
        Public Sub StartProcess(ByVal owner As Object, Optional ByVal processName As String = "", Optional ByVal state As Object = Nothing)
            Dim ownerWindow As IWin32Window = TryCast(owner, IWin32Window)
            Dim failure As ExceptionDispatchInfo = Nothing
            _cancelRequested = False
            _window = New ProcessStatusWindow(Me, TryCast(owner, Form))
            Try
                If _isModal Then
                    AddHandler _window.Shown, Sub()
                                                  failure = RunProcess(processName)
                                                  _window.Close()
                                              End Sub
                    _window.ShowDialog(ownerWindow)
                Else
                    _window.Show(ownerWindow)
                    PumpEvents(True)
                    failure = RunProcess(processName)
                    _window.Close()
                End If
            Finally
                _window.Dispose()
                _window = Nothing
            End Try
            If failure IsNot Nothing Then failure.Throw()
        End Sub

        Private Function RunProcess(ByVal processName As String) As ExceptionDispatchInfo
            Try
                _window.IsRunning = True
                RaiseEvent ProcessStart(Me, New ProcessStartEventArgs(processName))
                Return Nothing
            Catch ex As Exception
                Return ExceptionDispatchInfo.Capture(ex)
            Finally
                _window.IsRunning = False
            End Try
        End Function

        ''' <summary>
        ''' Shows the status text and, when given, the percentage done (0 to 100; values outside are
        ''' held to that range, and NaN leaves the bar as it is).
        ''' </summary>
        Public Sub OnProcessStatusUpdate(ByVal statusText As String, Optional ByVal percentCompleted As Double = Double.NaN)
            UpdateWindow(Sub(w)
                             w.StatusLabel.Text = statusText
                             If Not Double.IsNaN(percentCompleted) Then
                                 w.ProgressBar.Value = CInt(Math.Max(0, Math.Min(100, percentCompleted)))
                             End If
                         End Sub)
            PumpEvents(True)
        End Sub

        ''' <summary>
        ''' Asks the ProcessCancel handler whether the requested cancel goes ahead. With e.Cancel set,
        ''' IsCancelRequested stays True; otherwise the request is dropped and Cancel is offered again.
        ''' </summary>
        Public Sub CancelProcess()
            Dim e As New ProcessCancelEventArgs()
            RaiseEvent ProcessCancel(Me, e)
            _cancelRequested = e.Cancel
            UpdateWindow(Sub(w) w.CancelButton.Enabled = _canCancel AndAlso Not _cancelRequested)
        End Sub

        Friend Sub RequestCancel()
            If Not _canCancel Then Exit Sub
            _cancelRequested = True
            UpdateWindow(Sub(w) w.CancelButton.Enabled = False)
        End Sub

        ''' <summary>Changes the window on its own thread; work on another thread only posts the change.</summary>
        Private Sub UpdateWindow(ByVal change As Action(Of ProcessStatusWindow))
            Dim window As ProcessStatusWindow = _window
            If window Is Nothing OrElse window.IsDisposed Then Exit Sub
            If window.InvokeRequired Then
                window.BeginInvoke(change, window)
            Else
                change(window)
            End If
        End Sub

        ''' <summary>Lets the window paint and take a Cancel click, at most every PUMP_INTERVAL_MS unless forced.</summary>
        Private Sub PumpEvents(ByVal force As Boolean)
            If _window Is Nothing OrElse _window.InvokeRequired Then Exit Sub
            If Not force AndAlso (DateTime.Now - _lastPump).TotalMilliseconds < PUMP_INTERVAL_MS Then Exit Sub
            _lastPump = DateTime.Now
            System.Windows.Forms.Application.DoEvents()
        End Sub

    End Class

    ''' <summary>The progress window of ProcessStatusUpdater: status text, progress bar and Cancel.</summary>
    Friend NotInheritable Class ProcessStatusWindow
        Inherits Form

        Friend ReadOnly StatusLabel As New Label()
        Friend ReadOnly ProgressBar As New ProgressBar()
        Friend Shadows ReadOnly CancelButton As New Button()
        Friend IsRunning As Boolean
        Private ReadOnly _updater As ProcessStatusUpdater

        Friend Sub New(ByVal updater As ProcessStatusUpdater, ByVal owner As Form)
            _updater = updater
            Me.Text = If(owner IsNot Nothing AndAlso owner.Text <> String.Empty, owner.Text, System.Windows.Forms.Application.ProductName)
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.ControlBox = False
            Me.ShowInTaskbar = False
            Me.StartPosition = If(owner IsNot Nothing, FormStartPosition.CenterParent, FormStartPosition.CenterScreen)
            Me.ClientSize = New Size(420, 110)
            StatusLabel.SetBounds(12, 12, 396, 34)
            StatusLabel.Text = "Please wait..."
            ProgressBar.SetBounds(12, 50, 396, 18)
            ProgressBar.Style = If(updater.MarqueeStyle, ProgressBarStyle.Marquee, ProgressBarStyle.Continuous)
            CancelButton.SetBounds(333, 76, 75, 23)
            CancelButton.Text = "&Cancel"
            CancelButton.Enabled = updater.CanCancel
            AddHandler CancelButton.Click, Sub() _updater.RequestCancel()
            Me.Controls.AddRange(New Control() {StatusLabel, ProgressBar, CancelButton})
        End Sub

        ''' <summary>While the work runs, closing the window asks for a cancel instead.</summary>
        Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
            If IsRunning Then
                e.Cancel = True
                _updater.RequestCancel()
            End If
            MyBase.OnFormClosing(e)
        End Sub

    End Class

End Namespace

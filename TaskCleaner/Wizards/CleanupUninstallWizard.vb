' Hosts the cleanup-and-uninstall wizard form. On load, it builds a DefaultNavigator over the
' container panel, the CleanupSettings object and the form itself. It then copies each activated
' view's banner text and button support onto the form. Next and Back pass through to the
' navigator. Finish first checks that no application instance is running, then has the navigator
' start cleanup. Closing returns through IWizardClose.Finish, which may run on another thread.
' Finish navigates to the finish step, stores the uninstall choice and closes with OK, while
' _closeWizard blocks any close during cleanup.
Imports Pelvera.Office.Application.UI
Imports Pelvera.ARKIIS.Wizards.Views
Imports Pelvera.ARKIIS.Wizards.Navigators
Imports Pelvera.Office.Application.Logging

Namespace Wizards

Partial Public Class CleanupUninstallWizard
    Implements IWizardClose

    ''' <summary>
    ''' Matches SetUninstallInvoke so Finish can pass it through Invoke with the uninstall flag as
    ''' its single argument.
    ''' </summary>
    Delegate Sub SetUninstallInvokeCallBack(ByVal uninstallInvoke As Boolean)

    Friend WithEvents Navigator As Pelvera.Office.Application.UI.NavigatorBase

    ''' <summary>
    ''' Passed to the navigator, which hands it to every view it creates; Finish later reads
    ''' UninstallProduct from it.
    ''' </summary>
    Private _cleanupSettings As New CleanupSettings()
    ''' <summary>
    ''' True lets the form close normally; the Finish click clears it, and a successful finish or
    ''' a cleanup that fails to start sets it back.
    ''' </summary>
    Private _closeWizard As Boolean = True

#Region "Constructor"

    Public Sub New()
        InitializeComponent()
    End Sub

#End Region

#Region "Control Event Handlers"

    Private Sub NextButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextButton.Click

        Navigator.Navigate("next")

    End Sub

    Private Sub BackButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackButton.Click

        Navigator.Navigate("back")

    End Sub

    Private Sub TaskCancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TaskCancelButton.Click

        ' The navigator decides whether the current step allows cancelling; if it does not, the
        ' click does nothing.
        If Navigator.CanCancel() Then
            ' A Cancel result means FormClosing will still ask the user to confirm before the form
            ' closes.
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        End If

    End Sub

    Private Sub FinishButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FinishButton.Click

        ' Returns before _closeWizard is touched, so the form can still be closed normally after
        ' this warning.
        If My.Application.EnsureApplicationInstanceRunning Then
            MessageBox.Show("ARKIIS Uninstall Wizard is unable to proceed as ARKIIS application is running currently. Close all ARKIIS application instances and try again.", _
                            "ARKIIS Uninstall Wizard", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        Try
            ' Cleared before cleanup starts, so FormClosing cancels every close until Finish or
            ' the catch below sets it back.
            _closeWizard = False
            DirectCast(Navigator, DefaultNavigator).DoCleanup()
        Catch ex As Exception
            _closeWizard = True
            ErrorLog.ActiveErrorLogWriter.WriteToLog("CleanupUninstallWizard", "FinishButton_Click", ex.Message)
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Stop)
        End Try

    End Sub

#End Region

#Region " Form Event Handlers "

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

        Try
            '..Initialize navigator
            Me.Navigator = New DefaultNavigator(Me.ContainerPanel, _cleanupSettings, Me)
            '..Direct navigator to start navigation within wizard
            Me.Navigator.StartNavigation()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("CleanupUninstallWizard", "OnLoad", ex.Message)
        Finally
            ' Runs in Finally, so the base load handling and the Load event still happen when
            ' navigator setup throws.
            MyBase.OnLoad(e)
        End Try

    End Sub

#End Region

#Region "Navigator Event Handlers"

    Private Sub Navigator_ViewActivated(ByVal sender As Object, ByVal e As Pelvera.Office.Application.UI.ViewActivatedEventArgs) Handles Navigator.ViewActivated

        BannerTitleLabel.Text = e.BannerTitle
        BannerDescriptionLabel.Text = e.BannerDescription
        '..Switch the state of the task navigation buttons
        If IsNothing(e.View) = False Then
            With CType(e.View, IWizardViewTransition)
                FinishButton.Enabled = .SupportsFinish
                TaskCancelButton.Enabled = .SupportsCancel
                BackButton.Enabled = .SupportsBack
                NextButton.Enabled = .SupportsNext
            End With
        Else
            ' With no view, only Cancel stays enabled, so the user can still leave the wizard.
            BackButton.Enabled = False
            NextButton.Enabled = False
            FinishButton.Enabled = False
            TaskCancelButton.Enabled = True
        End If

    End Sub

#End Region

#Region "IWizardClose Interface"

    Private Sub WizardContainer_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        If Not _closeWizard Then
            ' Blocks every close, including Cancel clicks and the window's close button, while
            ' cleanup runs.
            e.Cancel = True : Exit Sub
        End If

        ' Only the OK result set by a successful Finish skips the prompt; No is the default
        ' button.
        If Me.DialogResult <> Windows.Forms.DialogResult.OK Then
            Dim nResult As MsgBoxResult = MessageBox.Show("Are you sure you want to cancel the uninstall process?", _
                          "ARKIIS Uninstall Wizard", MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                          MessageBoxDefaultButton.Button2)
            If nResult = MsgBoxResult.No Then
                e.Cancel = True
            End If
        End If

    End Sub

    Public Sub Finish() Implements IWizardClose.Finish
        ' When called from a worker thread, the call is re-run on the UI thread, and this call
        ' waits for it and then returns.
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf Finish))
            Exit Sub
        End If
        Try

            ' A False result leaves the wizard open with _closeWizard still False.
            Dim isFinishSuccess As Boolean = Me.Navigator.Navigate("finish")
            If isFinishSuccess Then
                ' Must be set before Close, otherwise FormClosing would cancel the close.
                _closeWizard = True
                Me.Invoke(New SetUninstallInvokeCallBack(AddressOf SetUninstallInvoke), _cleanupSettings.UninstallProduct)
                ' OK makes FormClosing skip the cancel confirmation.
                Me.DialogResult = DialogResult.OK
                Me.Close()
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("CleanupUninstallWizard.IWizardClose", "Finish", ex.Message)
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Public Sub SetUninstallInvoke(ByVal uninstallInvoke As Boolean)
        My.Application.InvokeUninstall = uninstallInvoke
    End Sub

#End Region

End Class

End Namespace

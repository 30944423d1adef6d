' Wizard page where the user picks the cleanup to run. The choices are written into the
' CleanupSettings object passed to the constructor. Validate blocks progress unless at least one
' of the two check boxes is ticked. Save then turns those boxes into cleanup flags. The buttons
' follow the Navigator's view names: Cancel is always offered, Finish only on the last page, and
' Back and Next only when a neighbouring view exists.
Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Application.Logging

Namespace Wizards.Views

    Partial Friend Class CleanupOptionsView
        Implements IWizardViewTransition

        Dim _cleanupSettings As CleanupSettings

        ''' <summary>
        ''' Save writes its flags into this settings object, so it must be the one the later cleanup
        ''' page reads.
        ''' </summary>
        Friend Sub New(ByVal viewName As String, ByVal settings As CleanupSettings)
            MyBase.New(viewName)
            _cleanupSettings = settings
            InitializeComponent()
        End Sub

        Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish
            Get
                ' An empty next-view name means no page follows, so Finish appears only on the
                ' last page.
                Return Navigator.NextViewName = String.Empty
            End Get
        End Property

        Public ReadOnly Property SupportsBack() As Boolean Implements IWizardViewTransition.SupportsBack
            Get
                Return Not (Navigator.PreviousViewName = String.Empty)
            End Get
        End Property

        Public ReadOnly Property SupportsNext() As Boolean Implements IWizardViewTransition.SupportsNext
            Get
                Return Not (Navigator.NextViewName = String.Empty)
            End Get
        End Property

        Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardViewTransition.ValidateOnBack
            Get
                Return False
            End Get
        End Property

        Public Overrides Function Validate() As Boolean
            ' Or evaluates both boxes, and either one being checked is enough to pass.
            If CleanupWorkerFilesOption.Checked = True Or UninstallARKIISOption.Checked = True Then
                Return True
            End If
            MessageBox.Show("Select atleast one cleanup option to proceed", "ARKIIS Uninstall Wizard", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End Function

        ''' <summary>
        ''' MyBase.Save runs in Finally, so it is called even when setting a flag throws; that error
        ''' is only logged.
        ''' </summary>
        Public Overrides Sub Save()
            Try
                ' Scheduled-task and worker-file cleanup both follow the worker-files box, while
                ' UninstallProduct is True whatever is checked. For example, with only the
                ' uninstall box checked, Save gives False, False, False, True.
                _cleanupSettings.CleanupScheduleTasks = CleanupWorkerFilesOption.Checked
                _cleanupSettings.CleanupStoredProfiles = False
                _cleanupSettings.CleanupWorkerFiles = CleanupWorkerFilesOption.Checked
                _cleanupSettings.UninstallProduct = True
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("CleanupOptionsView", "Save", ex.Message)
            Finally
                MyBase.Save()
            End Try
        End Sub

        Private Sub UninstallARKIISOption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UninstallARKIISOption.CheckedChanged
            ' Only the uninstall box marks the page dirty; there is no such handler for the
            ' worker-files box.
            MyBase.IsDirty = True
        End Sub
    End Class

End Namespace

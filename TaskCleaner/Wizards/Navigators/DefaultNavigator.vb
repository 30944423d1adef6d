Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.UI
Imports Pelvera.ARKIIS.Wizards.Views

Namespace Wizards.Navigators
''' <summary>
''' The Navigators namespace contains the pages to navigate in the Wizard.
''' This is an example of a typical navigator used to navigate within the wizard.
''' </summary>
''' <remarks></remarks>
Class DefaultNavigator
    Inherits NavigatorBase

    Private _cleanupSettings As CleanupSettings
    Private _cleanupProcessView As CleanupProcessView
    Private _wizardClose As IWizardClose

    Public Sub New(ByVal containerPanel As Panel, ByVal settings As CleanupSettings, ByVal wizardClose As IWizardClose)
        MyBase.New(containerPanel)
        '..Setting this property to TRUE will add the Welcome page directly
        '..to the ViewNames list and show it automatically.
        Me.IsWelcomeViewAttached = True

        '..Assign the setting object
        _cleanupSettings = settings
        ' Passed on to the process view so that it can close the wizard.
        _wizardClose = wizardClose
    End Sub

    ''' <summary>Adds the views to the ViewNames list.</summary>
    Protected Overrides Sub Initialize()

        ' The order in which names are added here is the page order for Next and Back.
        ViewNames.AddLast("Welcome")
        ViewNames.AddLast("CleanupOptions")
        ViewNames.AddLast("CleanupProcess")

    End Sub

    ''' <summary>Creates the view object for the given view name.</summary>
    ''' <param name="viewName">A name from the <see cref="NavigatorBase.ViewNames"/> list.</param>
    ''' <returns>A <see cref="FormView"/> object.</returns>
    ''' <remarks>A value of NULL can be returned if the view could not be created for the given name.</remarks>
    Protected Overrides Function CreateFormView(ByVal viewName As String) As Office.Application.UI.FormView

        Dim createdView As FormView = Nothing
        Select Case viewName
            Case "Welcome"
                createdView = New Views.WelcomeView(viewName, _cleanupSettings)
            Case "CleanupOptions"
                createdView = New Views.CleanupOptionsView(viewName, _cleanupSettings)
            Case "CleanupProcess"
                ' A reference is kept so DoCleanup can start this page's work after the page is
                ' created.
                _cleanupProcessView = New CleanupProcessView(viewName, _cleanupSettings, _wizardClose)
                createdView = _cleanupProcessView
        End Select

        ' An unknown name returns Nothing.
        Return createdView

    End Function

    Public Sub DoCleanup()
        ' Any error, including this view not having been created yet, is logged and passed on
        ' to the caller, the wizard's Finish, which shows it.
        Try
            _cleanupProcessView.Start()
        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("DefaultNavigator", "DoCleanup", ex.Message)
            Throw
        End Try
    End Sub

End Class
End Namespace

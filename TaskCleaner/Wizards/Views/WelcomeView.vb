' First wizard page; it takes no input and stores the CleanupSettings object it is given. Its
' buttons are derived from the Navigator: Cancel is always offered, Finish only when no view
' follows, and Back and Next only when a previous or next view name is set.
Imports Pelvera.Office.Application.UI

Namespace Wizards.Views

    Partial Friend Class WelcomeView
        Implements IWizardViewTransition

        Dim _cleanupSettings As CleanupSettings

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
                ' Finish shows here only if the Navigator has no next view after this page.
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

        ''' <summary>
        ''' Going Back from this page skips validation.
        ''' </summary>
        Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardViewTransition.ValidateOnBack
            Get
                Return False
            End Get
        End Property

    End Class

End Namespace

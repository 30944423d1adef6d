Namespace UI

    ''' <summary>
    ''' A wizard view's say in the wizard's buttons on its page, and whether moving back from it
    ''' validates it first.
    ''' </summary>
    Public Interface IWizardViewTransition
        ReadOnly Property SupportsCancel() As Boolean
        ReadOnly Property SupportsFinish() As Boolean
        ReadOnly Property SupportsBack() As Boolean
        ReadOnly Property SupportsNext() As Boolean
        ReadOnly Property ValidateOnBack() As Boolean
    End Interface

    ''' <summary>The view now shown by a navigator (Nothing when it could not be made) and its banner texts.</summary>
    Public Class ViewActivatedEventArgs
        Inherits EventArgs

        Private ReadOnly _view As FormView

        Public Sub New(ByVal view As FormView)
            _view = view
        End Sub

        Public ReadOnly Property View() As FormView
            Get
                Return _view
            End Get
        End Property

        Public ReadOnly Property BannerTitle() As String
            Get
                Return If(_view Is Nothing, String.Empty, _view.Title)
            End Get
        End Property

        Public ReadOnly Property BannerDescription() As String
            Get
                Return If(_view Is Nothing, String.Empty, _view.Description)
            End Get
        End Property
    End Class

End Namespace

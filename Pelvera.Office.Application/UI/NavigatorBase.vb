Namespace UI

    ''' <summary>
    ''' Leads through a wizard's views in the order of ViewNames, showing one at a time in the
    ''' container panel. A derived navigator fills ViewNames in Initialize and makes each view in
    ''' CreateFormView; a view is made the first time it is shown and kept, so going back finds it
    ''' as it was left. ViewActivated tells the wizard which view is shown.
    ''' </summary>
    Public MustInherit Class NavigatorBase

        Private Const WELCOME_VIEW_NAME As String = "Welcome"

        Public Event ViewActivated(ByVal sender As Object, ByVal e As ViewActivatedEventArgs)

        Private ReadOnly _containerPanel As Panel
        Private ReadOnly _viewNames As New LinkedList(Of String)
        Private ReadOnly _views As New List(Of FormView)
        Private _currentNode As LinkedListNode(Of String)
        Private _isWelcomeViewAttached As Boolean

        Protected Sub New(ByVal containerPanel As Panel)
            _containerPanel = containerPanel
        End Sub

        ''' <summary>The names of the views, in page order.</summary>
        Protected ReadOnly Property ViewNames() As LinkedList(Of String)
            Get
                Return _viewNames
            End Get
        End Property

        ''' <summary>True: the "Welcome" view is the first page (added to ViewNames if missing); False: it is left out.</summary>
        Protected Property IsWelcomeViewAttached() As Boolean
            Get
                Return _isWelcomeViewAttached
            End Get
            Set(ByVal value As Boolean)
                _isWelcomeViewAttached = value
            End Set
        End Property

        Protected MustOverride Sub Initialize()

        ''' <summary>Makes the view for a name of ViewNames; Nothing when there is none.</summary>
        Protected MustOverride Function CreateFormView(ByVal viewName As String) As FormView

        ''' <summary>Fills ViewNames and shows the first view.</summary>
        Public Sub StartNavigation()
            _viewNames.Clear()
            _views.Clear()
            Initialize()
            If _isWelcomeViewAttached Then
                If Not _viewNames.Contains(WELCOME_VIEW_NAME) Then _viewNames.AddFirst(WELCOME_VIEW_NAME)
            Else
                _viewNames.Remove(WELCOME_VIEW_NAME)
            End If
            _currentNode = _viewNames.First
            ActivateCurrentView()
        End Sub

        Public ReadOnly Property NextViewName() As String
            Get
                If _currentNode Is Nothing OrElse _currentNode.Next Is Nothing Then Return String.Empty
                Return _currentNode.Next.Value
            End Get
        End Property

        Public ReadOnly Property PreviousViewName() As String
            Get
                If _currentNode Is Nothing OrElse _currentNode.Previous Is Nothing Then Return String.Empty
                Return _currentNode.Previous.Value
            End Get
        End Property

        ''' <summary>
        ''' "next" validates and saves the shown view, then shows the next one; "back" shows the
        ''' previous one, validating first only when the view asks for it (ValidateOnBack);
        ''' "finish" validates and saves the shown view. Returns False when the move is refused.
        ''' </summary>
        Public Function Navigate(ByVal direction As String) As Boolean
            Dim view As FormView = CurrentView()
            Select Case direction.ToLowerInvariant()
                Case "next"
                    If _currentNode Is Nothing OrElse _currentNode.Next Is Nothing Then Return False
                    If view IsNot Nothing Then
                        If Not view.Validate() Then Return False
                        view.Save()
                    End If
                    _currentNode = _currentNode.Next
                Case "back"
                    If _currentNode Is Nothing OrElse _currentNode.Previous Is Nothing Then Return False
                    Dim transition As IWizardViewTransition = TryCast(view, IWizardViewTransition)
                    If transition IsNot Nothing AndAlso transition.ValidateOnBack AndAlso Not view.Validate() Then Return False
                    _currentNode = _currentNode.Previous
                Case "finish"
                    If view Is Nothing OrElse Not view.Validate() Then Return False
                    view.Save()
                    Return True
                Case Else
                    Return False
            End Select
            ActivateCurrentView()
            Return True
        End Function

        ''' <summary>Whether the shown view lets the wizard be cancelled.</summary>
        Public Function CanCancel() As Boolean
            Dim transition As IWizardViewTransition = TryCast(CurrentView(), IWizardViewTransition)
            Return transition Is Nothing OrElse transition.SupportsCancel
        End Function

        ''' <summary>Tells the wizard again about the shown view, after its button states changed.</summary>
        Public Sub SendInvalidateRequest(ByVal view As FormView)
            If view IsNot Nothing AndAlso view Is CurrentView() Then
                RaiseEvent ViewActivated(Me, New ViewActivatedEventArgs(view))
            End If
        End Sub

        Private Function CurrentView() As FormView
            If _currentNode Is Nothing Then Return Nothing
            Return _views.Find(Function(v) v.ViewName = _currentNode.Value)
        End Function

        Private Sub ActivateCurrentView()
            Dim view As FormView = CurrentView()
            If view Is Nothing AndAlso _currentNode IsNot Nothing Then
                view = CreateFormView(_currentNode.Value)
                If view IsNot Nothing Then
                    view.Navigator = Me
                    view.Dock = DockStyle.Fill
                    _views.Add(view)
                End If
            End If
            _containerPanel.SuspendLayout()
            _containerPanel.Controls.Clear()
            If view IsNot Nothing Then _containerPanel.Controls.Add(view)
            _containerPanel.ResumeLayout(True)
            RaiseEvent ViewActivated(Me, New ViewActivatedEventArgs(view))
        End Sub

    End Class

End Namespace

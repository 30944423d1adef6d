Namespace UI

    ''' <summary>
    ''' One page of a wizard, shown by a NavigatorBase in its container panel. Validate decides
    ''' whether the page may be left; Save keeps what was entered on it.
    ''' </summary>
    Public Class FormView
        Inherits UserControl

        Private ReadOnly _viewName As String
        Private _title As String = String.Empty
        Private _description As String = String.Empty
        Private _isDirty As Boolean
        Private _navigator As NavigatorBase

        Public Sub New(ByVal viewName As String)
            _viewName = viewName
        End Sub

        ''' <summary>The name the navigator made this view for, one of its ViewNames.</summary>
        Friend ReadOnly Property ViewName() As String
            Get
                Return _viewName
            End Get
        End Property

        ''' <summary>The banner title of the page.</summary>
        Public Property Title() As String
            Get
                Return _title
            End Get
            Set(ByVal value As String)
                _title = value
            End Set
        End Property

        ''' <summary>The banner description of the page.</summary>
        Public Property Description() As String
            Get
                Return _description
            End Get
            Set(ByVal value As String)
                _description = value
            End Set
        End Property

        ''' <summary>True once the page holds changes that Save has not kept yet.</summary>
        Public Property IsDirty() As Boolean
            Get
                Return _isDirty
            End Get
            Set(ByVal value As Boolean)
                _isDirty = value
            End Set
        End Property

        ''' <summary>The navigator that shows this view.</summary>
        Public Property Navigator() As NavigatorBase
            Get
                Return _navigator
            End Get
            Friend Set(ByVal value As NavigatorBase)
                _navigator = value
            End Set
        End Property

        ''' <summary>Returns False to keep the wizard on this page.</summary>
        Public Overridable Shadows Function Validate() As Boolean
            Return True
        End Function

        Public Overridable Sub Save()
            _isDirty = False
        End Sub

    End Class

End Namespace

''' <summary>
''' Event data that carries one PosButtonAction, set once in the constructor and exposed read-only
''' through Action.
''' </summary>
Public Class ActionSelectedEventArgs

    Inherits EventArgs

    Private _Action As PosButtonAction
    Public ReadOnly Property Action() As PosButtonAction
        Get
            Return Me._Action
        End Get
    End Property

    Public Sub New(ByVal pbaAction As PosButtonAction)

        Me._Action = pbaAction

    End Sub

End Class

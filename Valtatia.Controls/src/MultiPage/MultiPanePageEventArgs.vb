' Carries the page that a MultiPaneControl event such as PageAdded or PageRemoved is about; only
' code in this assembly can create it.
Namespace MultiPageContainer.MultiPage
Public Class MultiPanePageEventArgs : Inherits EventArgs

    Private _Page As MultiPanePage
    Public ReadOnly Property Page As MultiPanePage
        Get
            Return _Page
        End Get
    End Property

    ' Constructor; assigns page value to property
    Friend Sub New(mppPage As MultiPanePage)
        _Page = mppPage
    End Sub

End Class
End Namespace

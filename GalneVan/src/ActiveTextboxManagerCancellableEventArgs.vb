''' <summary>
''' Passed with ActiveTextboxManager.BeforeEnterKey: a handler sets Cancel to stop the Enter key
''' moving along the textbox chain.
''' </summary>
Public Class ActiveTextboxManagerCancellableEventArgs
    Inherits System.ComponentModel.CancelEventArgs
End Class

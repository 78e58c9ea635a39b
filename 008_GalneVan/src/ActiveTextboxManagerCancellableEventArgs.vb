''' <summary>
''' Raised by ActiveTextboxManager before it acts on the Enter key; setting Cancel stops the move to
''' the next textbox.
''' </summary>
Public Class ActiveTextboxManagerCancellableEventArgs
    Inherits System.ComponentModel.CancelEventArgs
End Class

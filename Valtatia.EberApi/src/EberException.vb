''' <summary>
''' Raised when an Eber reply carries an "error" field, or when a looked-up item is not there. The
''' message is the text that the operator is shown.
''' </summary>
Public Class EberException
    Inherits Exception

    Public Sub New(strMessage As String)
        MyBase.New(strMessage)
    End Sub

End Class

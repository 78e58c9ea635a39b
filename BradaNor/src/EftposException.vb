''' <summary>
''' Raised by the EFTPOS library when an operation can't be carried out.
''' </summary>
Public Class EftposException
    Inherits Exception

    Public Sub New(ByVal strMessage As String)
        MyBase.New(strMessage)
    End Sub
End Class

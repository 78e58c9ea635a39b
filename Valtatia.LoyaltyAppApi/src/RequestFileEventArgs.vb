''' <summary>
''' Raised by LoyaltyAppLayout for a file that a layout names (e.g. an img src); the handler sets Bytes.
''' </summary>
Public Class RequestFileEventArgs
    Inherits EventArgs

    Public ReadOnly Property FileName As String
    Public Property Bytes As Byte()

    Public Sub New(strFileName As String)
        _FileName = strFileName
    End Sub
End Class

''' <summary>
''' Event data that carries the object delivered by a drop; it is set once through the Friend
''' constructor and is read-only to handlers.
''' </summary>
Public Class DataDroppedEventArgs
    Inherits EventArgs

    Private _Data As Object

    Public ReadOnly Property Data() As Object
        Get
            Return _Data
        End Get
    End Property


    Friend Sub New(ByVal objData As Object)
        Me._Data = objData
    End Sub

End Class

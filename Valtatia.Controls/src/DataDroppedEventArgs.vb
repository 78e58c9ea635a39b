''' <summary>
''' Carries the object delivered by a drop; it is set once through the assembly-only constructor and
''' is read-only afterwards.
''' </summary>
Public Class DataDroppedEventArgs : Inherits EventArgs

    Private _Data As Object
    Public ReadOnly Property Data() As Object
        Get
            Return _Data
        End Get
    End Property

    Friend Sub New(ByVal objData As Object)
        _Data = objData
    End Sub
End Class

''' <summary>
''' Declares an empty class whose parameterless constructor does nothing.
''' </summary>
Public Class Wastage
    Public Sub New()

    End Sub

End Class

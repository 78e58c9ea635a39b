''' <summary>
''' Carries the SaleLine involved in an added, deleted or updated sale-line event as EventArgs
''' payloads. Each class stores the values passed to its constructor and exposes them only through
''' read-only properties. The delete arguments also keep an integer Index, and the update arguments
''' keep the name of the changed property.
''' </summary>
Public Class SaleLineAddedEventArgs : Inherits EventArgs

    Private _SaleLine As SaleLine
    Public ReadOnly Property SaleLine() As SaleLine
        Get
            Return _SaleLine
        End Get
    End Property

    Public Sub New(ByVal slSaleLine As SaleLine)
        _SaleLine = slSaleLine
    End Sub

End Class

Public Class SaleLineDeleteEventArgs : Inherits EventArgs

    Private _SaleLine As SaleLine
    Public ReadOnly Property SaleLine() As SaleLine
        Get
            Return _SaleLine
        End Get
    End Property

    ''' <summary>
    ''' Set from whatever the raiser passes in; nothing here checks its range.
    ''' </summary>
    Private _Index As Integer
    Public ReadOnly Property Index() As Integer
        Get
            Return _Index
        End Get
    End Property

    Public Sub New(ByVal slSaleLine As SaleLine, ByVal intIndex As Integer)
        _SaleLine = slSaleLine
        _Index = intIndex
    End Sub

End Class

Public Class SaleLineUpdatedEventArgs : Inherits EventArgs

    Private _SaleLine As SaleLine
    Public ReadOnly Property SaleLine() As SaleLine
        Get
            Return _SaleLine
        End Get
    End Property

    Private _PropertyName As String
    Public ReadOnly Property PropertyName() As String
        Get
            Return _PropertyName
        End Get
    End Property

    Public Sub New(ByVal slSaleLine As SaleLine, ByVal strPropertyName As String)
        _SaleLine = slSaleLine
        _PropertyName = strPropertyName
    End Sub

End Class

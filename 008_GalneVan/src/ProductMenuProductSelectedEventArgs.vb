''' <summary>
''' Passed when a product is picked from the product menu. Handlers report back through Close and
''' Result.
''' </summary>
Public Class ProductMenuProductSelectedEventArgs
    Inherits EventArgs

    Private _ProductCode As String

    Public ReadOnly Property ProductCode As String
        Get
            Return _ProductCode
        End Get
    End Property

    Public Property [Close] As Boolean
        Get
            Return m_Close
        End Get
        Set(ByVal value As Boolean)
            m_Close = value
        End Set
    End Property
    Private m_Close As Boolean

    Public Property Result As Nullable(Of Boolean)
        Get
            Return m_Result
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            m_Result = value
        End Set
    End Property
    ''' <summary>
    ''' Nothing means no handler has set a result.
    ''' </summary>
    Private m_Result As Nullable(Of Boolean)

    Public Sub New(ByVal strProductCode As String)
        _ProductCode = strProductCode
    End Sub
End Class

''' <summary>
''' Pairs a supplier name with that supplier's own code for a product. Both are set only by the
''' constructor and exposed through read-only properties.
''' </summary>
Public Class ProductSupplier
    Public Sub New(ByVal strSupplierName As String, ByVal strSupplierProductCode As String)
        _SupplierName = strSupplierName
        _SupplierProductCode = strSupplierProductCode
    End Sub

    Public ReadOnly Property SupplierName() As String
        Get
            Return _SupplierName
        End Get
    End Property

    Public ReadOnly Property SupplierProductCode As String
        Get
            Return _SupplierProductCode
        End Get
    End Property

    Private _SupplierName As String
    Private _SupplierProductCode As String
End Class

''' <summary>
''' The server's answer to RequestOperatorLogOn: whether the operator may log on here, and the
''' sale they left open elsewhere, if any.
''' </summary>
Public Class PosOperatorLogOnResult
    Public Sub New(ByVal blnSuccess As Boolean, ByVal lngSaleID As Long?)
        Me.Success = blnSuccess
        Me.SaleID = lngSaleID
    End Sub

    Public ReadOnly Property Success As Boolean
    Public ReadOnly Property SaleID As Long?
End Class

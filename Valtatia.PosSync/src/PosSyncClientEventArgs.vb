''' <summary>
''' The server asks this terminal to unload a sale. A handler sets RequestDenied to refuse.
''' </summary>
Public Class ServerRequestUnloadSaleEventArgs
    Inherits EventArgs

    Public Sub New(ByVal lngSaleID As Long)
        Me.SaleID = lngSaleID
    End Sub

    Public ReadOnly Property SaleID As Long
    Public Property RequestDenied As Boolean
End Class

''' <summary>
''' The server asks this terminal to log an operator out. A handler sets RequestDenied to refuse.
''' </summary>
Public Class ServerRequestLogOutOperatorEventArgs
    Inherits EventArgs

    Public Sub New(ByVal intOperatorCode As Integer)
        Me.OperatorCode = intOperatorCode
    End Sub

    Public ReadOnly Property OperatorCode As Integer
    Public Property RequestDenied As Boolean
End Class

''' <summary>
''' The server broadcast an operator's status.
''' </summary>
Public Class ServerBroadcastUserUpdatedEventArgs
    Inherits EventArgs

    Public Sub New(ByVal intOperatorCode As Integer, _
                   ByVal strTerminal As String, _
                   ByVal lngSaleID As Long?, _
                   ByVal decTotal As Decimal?, _
                   ByVal blnInTender As Boolean?)
        Me.OperatorCode = intOperatorCode
        Me.Terminal = strTerminal
        Me.SaleID = lngSaleID
        Me.Total = decTotal
        Me.InTender = blnInTender
    End Sub

    Public ReadOnly Property OperatorCode As Integer
    Public ReadOnly Property Terminal As String
    Public ReadOnly Property SaleID As Long?
    Public ReadOnly Property Total As Decimal?
    Public ReadOnly Property InTender As Boolean?
End Class

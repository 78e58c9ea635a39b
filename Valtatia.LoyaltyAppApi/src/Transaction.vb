''' <summary>
''' A loyalty app order as the client sees it, made from an order in a merchant/orders reply.
''' </summary>
Public Class Transaction
    Public ReadOnly Property TransactionID As Integer
    ''' <summary>
    ''' Kept in the kind the service sends (UTC for a trailing Z), so ToLocalTime works.
    ''' </summary>
    Public ReadOnly Property TransactionTimestamp As Date
    Public ReadOnly Property Amount As Decimal
    Public ReadOnly Property PointsEarned As Decimal
    Public ReadOnly Property PointsSpent As Decimal
    ''' <summary>
    ''' The content of the QR code that the customer scans.
    ''' </summary>
    Public ReadOnly Property Token As String
    Public ReadOnly Property TransactionType As TransactionTypeEnum
    Public ReadOnly Property TransactionStatus As TransactionStatusEnum

    Friend Sub New(objOrder As MerchantGetOrdersOrdersResponse)
        _TransactionID = objOrder.id
        _TransactionTimestamp = objOrder.created_at
        _Amount = objOrder.amount
        _PointsEarned = objOrder.points_earned
        _PointsSpent = objOrder.points_spent
        _Token = objOrder.token

        ' The order types are the strings that LoyaltyApiBase sends and filters on.
        Select Case objOrder.order_type
            Case "counter"
                _TransactionType = TransactionTypeEnum.PayWithCash
            Case "loyalty"
                _TransactionType = TransactionTypeEnum.PayWithPoints
            Case "refund"
                _TransactionType = TransactionTypeEnum.Refund
            Case Else
                _TransactionType = TransactionTypeEnum.Unknown
        End Select

        ' The states are the strings of the state filter in GetTransactions, plus cancelled.
        Select Case objOrder.state
            Case "pending"
                _TransactionStatus = TransactionStatusEnum.Pending
            Case "accepted"
                _TransactionStatus = TransactionStatusEnum.Complete
            Case "cancelled"
                _TransactionStatus = TransactionStatusEnum.Cancelled
            Case Else
                _TransactionStatus = TransactionStatusEnum.Unknown
        End Select
    End Sub
End Class

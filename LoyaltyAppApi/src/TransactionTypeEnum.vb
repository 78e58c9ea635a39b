''' <summary>
''' Values are implicit (PayWithCash 0, PayWithPoints 1, Refund 2), so inserting a member shifts
''' them; Unknown stays 255.
''' </summary>
Public Enum TransactionTypeEnum
    ''' <summary>
    ''' A customer is paying cash and earning loyalty points
    ''' </summary>
    PayWithCash
    ''' <summary>
    ''' A customer is paying with his/her loyalty points
    ''' </summary>
    PayWithPoints
    ''' <summary>
    ''' The customer returns some products, the loyalty points are refunded.
    ''' </summary>
    Refund
    ''' <summary>
    ''' The system could not determine the type of the payment
    ''' </summary>
    Unknown = 255
End Enum

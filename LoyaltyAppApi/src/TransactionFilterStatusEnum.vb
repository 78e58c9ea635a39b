''' <summary>
''' Filter values numbered apart from TransactionStatusEnum (Pending is 1 here, 0 there), so
''' casting between them gives the wrong status.
''' </summary>
Public Enum TransactionFilterStatusEnum
    ''' <summary>
    ''' All statuses
    ''' </summary>
    Any = 0
    ''' <summary>
    ''' Pending transactions, eg. those awaiting the customer to scan their QR code
    ''' </summary>
    Pending = 1
    ''' <summary>
    ''' Complete transactions
    ''' </summary>
    Complete = 2
End Enum

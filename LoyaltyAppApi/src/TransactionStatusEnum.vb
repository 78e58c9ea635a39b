''' <summary>
''' The status of a transaction
''' </summary>
Public Enum TransactionStatusEnum
    ''' <summary>
    ''' The transaction is waiting to be paid off or cancelled
    ''' </summary>
    Pending = 0
    ''' <summary>
    ''' The transaction has been paid off by the customer
    ''' </summary>
    Complete = 1
    ''' <summary>
    ''' The transaction is cancelled
    ''' </summary>
    Cancelled = 2
    ''' <summary>
    ''' The system could not determine the status of the transaction
    ''' </summary>
    Unknown = 255
End Enum

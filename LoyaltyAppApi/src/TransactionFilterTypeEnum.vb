''' <summary>
''' Filter values; PayWithCash is 1 here but 0 in TransactionTypeEnum, so casting between them
''' mismatches. There is no Refund filter.
''' </summary>
Public Enum TransactionFilterTypeEnum
    ''' <summary>
    ''' All types
    ''' </summary>
    Any = 0
    ''' <summary>
    ''' Pay-with-cash transactions
    ''' </summary>
    PayWithCash = 1
    ''' <summary>
    ''' Pay-with-points transactions
    ''' </summary>
    PayWithPoints = 2
End Enum

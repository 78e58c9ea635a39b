Public Enum TransactionStatus
    ''' <summary>
    ''' Being 0, an unset status reads as TransactionError, never Approved.
    ''' </summary>
    TransactionError
    Approved
    Declined
    Cancelled
    ' Names the till uses for Approved.
    Success = Approved
    Succeeded = Approved
End Enum

Public Enum TransactionType
    ''' <summary>
    ''' Sale follows the explicit -1 as 0, so TestTerminal is 4.
    ''' </summary>
    NotApplicable = -1
    Sale
    Refund
    Settlement
    PowerFail
    TestTerminal
End Enum

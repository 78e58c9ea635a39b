''' <summary>
''' Narrows GetTransactions. Any, Date.MinValue and Date.MaxValue leave a field unfiltered.
''' </summary>
Public Class Filter
    Public Property TransactionType As TransactionFilterTypeEnum = TransactionFilterTypeEnum.Any
    Public Property TransactionStatus As TransactionFilterStatusEnum = TransactionFilterStatusEnum.Any
    Public Property StartTimestamp As Date = Date.MinValue
    Public Property EndTimestamp As Date = Date.MaxValue
End Class

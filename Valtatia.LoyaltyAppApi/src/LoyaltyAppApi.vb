''' <summary>
''' Interface of the main class of Loyalty App client API.
''' </summary>
Public Interface ILoyaltyApi

#Region "Properties"
    ''' <summary>
    ''' Checks if client session is open. This informs whether you can use the API or not.
    ''' </summary>
    ReadOnly Property IsSessionOpen As Boolean


    ''' <summary>
    ''' Unique ID of the device. This is set by the server when the device gets registered.
    ''' </summary>
    Property DeviceUid As Guid

    ''' <summary>
    ''' Current cash-to-points multiplier at your store.
    ''' </summary>
    ReadOnly Property StoreMultiplier As Decimal

    ''' <summary>
    ''' Current point balance of the store. This is the total number of points that all customers are authorized to use against the balance of points in said store.
    ''' </summary>
    ReadOnly Property StoreBalance As Decimal

#End Region

#Region "Methods"

    ''' <summary>
    ''' Open a new client session with the service. 
    ''' </summary>
    ''' <param name="strEmail">The e-mail used during registration of the cashier.</param>
    ''' <param name="strPassword">Password used during registration of the cashier.</param>
    ''' <param name="strPinCode">Optional pin code of the cashier.</param>
    Sub OpenSession(ByVal strEmail As String, ByVal strPassword As String, Optional ByVal strPinCode As String = Nothing)

    ''' <summary>
    ''' Open a new client session with the service. 
    ''' </summary>
    ''' <param name="strEmail">The e-mail used during registration of the cashier.</param>
    ''' <param name="strPassword">Password used during registration of the cashier.</param>
    ''' <param name="strPinCode">Optional pin code of the cashier.</param>
    Function OpenSessionAsync(ByVal strEmail As String, ByVal strPassword As String, Optional ByVal strPinCode As String = Nothing) As System.Threading.Tasks.Task

    ''' <summary>
    ''' Close the active client session.
    ''' </summary>
    Sub CloseSession()

    ''' <summary>
    ''' Close the active client session.
    ''' </summary>
    Function CloseSessionAsync() As System.Threading.Tasks.Task


    ''' <summary>
    ''' Verify a pin code that the cashier input at the till.
    ''' </summary>
    ''' <param name="strPinCode">Pin code to be verified.</param>
    ''' <returns>Wheter the pin code could be verified.</returns>
    Function VerifyPinCode(ByVal strPinCode As String) As Boolean

    ''' <summary>
    ''' Verify a pin code that the cashier input at the till.
    ''' </summary>
    ''' <param name="strPinCode">Pin code to be verified.</param>
    ''' <returns>Wheter the pin code could be verified.</returns>
    Function VerifyPinCodeAsync(ByVal strPinCode As String) As System.Threading.Tasks.Task(Of Boolean)


    ''' <summary>
    ''' Update balance of the store.
    ''' </summary>
    Sub UpdateStoreBalance()

    ''' <summary>
    ''' Update balance of the store.
    ''' </summary>
    Function UpdateStoreBalanceAsync() As System.Threading.Tasks.Task


    ''' <summary>
    ''' Begins paying with cash.
    ''' </summary>
    ''' <param name="decAmount">Amount to be paid.</param>
    ''' <returns>A validated transaction.</returns>
    Function BeginPayWithCash(ByVal decAmount As Decimal) As Transaction

    ''' <summary>
    ''' Begins paying with cash.
    ''' </summary>
    ''' <param name="decAmount">Amount to be paid.</param>
    ''' <returns>A validated transaction.</returns>
    Function BeginPayWithCashAsync(ByVal decAmount As Decimal) As System.Threading.Tasks.Task(Of Transaction)


    ''' <summary>
    ''' Begins paying with points.
    ''' </summary>
    ''' <param name="decAmount">Amount to be paid.</param>
    ''' <returns>A validated transaction.</returns>
    Function BeginPayWithPoints(ByVal decAmount As Decimal) As Transaction

    ''' <summary>
    ''' Begins paying with points.
    ''' </summary>
    ''' <param name="decAmount">Amount to be paid.</param>
    ''' <returns>A validated transaction.</returns>
    Function BeginPayWithPointsAsync(ByVal decAmount As Decimal) As System.Threading.Tasks.Task(Of Transaction)


    ''' <summary>
    ''' Begins refunding a given transaction.
    ''' </summary>
    ''' <param name="decAmount">Amount to be refunded (must be positive).</param>
    ''' <param name="intTransactionID">ID of succesful and validated transaction to be refunded.</param>
    ''' <returns>A validated transaction.</returns>
    Function BeginRefund(ByVal decAmount As Decimal, ByVal intTransactionID As Integer) As Transaction

    ''' <summary>
    ''' Begins refunding a given transaction.
    ''' </summary>
    ''' <param name="decAmount">Amount to be refunded (must be positive).</param>
    ''' <param name="intTransactionID">ID of succesful and validated transaction to be refunded.</param>
    ''' <returns>A validated transaction.</returns>
    Function BeginRefundAsync(ByVal decAmount As Decimal, ByVal intTransactionID As Integer) As System.Threading.Tasks.Task(Of Transaction)


    ''' <summary>
    ''' Cancels the validated transaction.
    ''' </summary>
    ''' <param name="intTransactionID">ID of transaction to be cancelled.</param>
    Sub CancelTransaction(ByVal intTransactionID As Integer)

    ''' <summary>
    ''' Cancels the validated transaction.
    ''' </summary>
    ''' <param name="intTransactionID">ID of transaction to be cancelled.</param>
    Function CancelTransactionAsync(ByVal intTransactionID As Integer) As System.Threading.Tasks.Task


    ''' <summary>
    ''' Get all transactions in the store.
    ''' </summary>
    ''' <returns>All transaction data the store's data.</returns>
    Function GetTransactions() As List(Of Transaction)

    ''' <summary>
    ''' Get all transactions in the store.
    ''' </summary>
    ''' <returns>All transaction data the store's data.</returns>
    Function GetTransactionsASync() As System.Threading.Tasks.Task(Of List(Of Transaction))

    ''' <summary>
    ''' Get all transactions that satisfy a filter passed as a parameter.
    ''' </summary>
    ''' <param name="fFilter">Filter by which the transactions will be filtered.</param>
    ''' <returns>Filtered list of transaction data.</returns>
    Function GetTransactions(ByVal fFilter As Filter) As List(Of Transaction)

    ''' <summary>
    ''' Get all transactions that satisfy a filter passed as a parameter.
    ''' </summary>
    ''' <param name="fFilter">Filter by which the transactions will be filtered.</param>
    ''' <returns>Filtered list of transaction data.</returns>
    Function GetTransactionsASync(ByVal fFilter As Filter) As System.Threading.Tasks.Task(Of List(Of Transaction))


    ''' <summary>
    ''' Get the current status of a selected transaction.
    ''' </summary>
    ''' <param name="tTransaction">Transaction whose status is to be checked.</param>
    ''' <returns>Status of the transaction.</returns>
    Function GetTransactionStaus(ByVal tTransaction As Transaction) As TransactionStatusEnum

    ''' <summary>
    ''' Get the current status of a selected transaction.
    ''' </summary>
    ''' <param name="tTransaction">Transaction whose status is to be checked.</param>
    ''' <returns>Status of the transaction.</returns>
    Function GetTransactionStausAsync(ByVal tTransaction As Transaction) As System.Threading.Tasks.Task(Of TransactionStatusEnum)

#End Region

End Interface

''' <summary>
''' Filter values do not share numbers with TransactionStatusEnum. Pending is 1 here but 0
''' there, and Complete is 2 here but 1 there. Map between the two by name and never by casting
''' the integer, or a Pending status (0) turns into Any. There is no filter value for Cancelled.
''' </summary>
Public Enum TransactionFilterStatusEnum As Integer
    ''' <summary>
    ''' Zero is the default, so a filter left unset places no restriction on status.
    ''' </summary>
    Any = 0
    Pending = 1
    Complete = 2
End Enum

''' <summary>
''' The numbering is offset by one from TransactionTypeEnum: PayWithCash is 1 here but 0 there,
''' and PayWithPoints is 2 here but 1 there. Convert by name, not by integer value. There is no
''' filter value for Refund.
''' </summary>
Public Enum TransactionFilterTypeEnum As Integer
    ''' <summary>
    ''' Zero is the default, so a filter left unset places no restriction on type.
    ''' </summary>
    Any = 0
    PayWithCash = 1
    PayWithPoints = 2
End Enum

''' <summary>
''' Pending is 0, the default value of any enum, so a status field that was never assigned reads
''' as Pending rather than Unknown.
''' </summary>
Public Enum TransactionStatusEnum As Integer
    Pending = 0
    Complete = 1
    Cancelled = 2
    ''' <summary>
    ''' Unknown is 255 rather than 3, so a range check of 0 to 2 treats it as not a known
    ''' status. Casting an Integer to this enum is not checked, so values outside the listed
    ''' ones can still occur.
    ''' </summary>
    Unknown = 255
End Enum

''' <summary>
''' The numbers here are one lower than the matching members of TransactionFilterTypeEnum, so a
''' cast from the filter picks the wrong type.
''' </summary>
Public Enum TransactionTypeEnum As Integer
    ''' <summary>
    ''' PayWithCash is 0, the default value, so a type field that was never assigned reads as
    ''' PayWithCash rather than Unknown.
    ''' </summary>
    PayWithCash = 0
    PayWithPoints = 1
    Refund = 2
    ''' <summary>
    ''' Unknown uses 255, the same value as TransactionStatusEnum.Unknown, which keeps it clear
    ''' of the 0 to 2 range of known types.
    ''' </summary>
    Unknown = 255
End Enum

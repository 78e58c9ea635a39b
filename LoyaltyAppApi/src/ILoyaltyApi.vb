''' <summary>
''' StoreBalance keeps its last loaded value until UpdateStoreBalance is called. StoreMultiplier
''' turns the cash balance into points: a balance of 50 with multiplier 2 gives 100 points.
''' </summary>
Public Interface ILoyaltyApi

    ''' <summary>
    ''' Gets a value indicating whether the current session is still open
    ''' </summary>
    ReadOnly Property IsSessionOpen As Boolean
    ''' <summary>
    ''' Device-specific but globally unique identifier required to open a session and provided by Loyalty service.
    ''' </summary>
    Property DeviceUid As Guid
    ''' <summary>
    ''' The loyalty multiplier of the store (if set). The store balance in loyalty points is calculated by applying the store multiplier to the store cash balance.
    ''' </summary>
    ReadOnly Property StoreMultiplier As Decimal
    ''' <summary>
    ''' The current loyalty point/cash balance. Note that this value is only populated if you've called UpdateStoreBalance().
    ''' </summary>
    ReadOnly Property StoreBalance As Decimal

    ''' <summary>
    ''' Opens a new session with the loyalty service
    ''' </summary>
    ''' <param name="strEmail">The store administrator e-mail</param>
    ''' <param name="strPassword">The store administrator password</param>
    ''' <param name="strPinCode">Store pin code</param>
    Sub OpenSession(strEmail As String, strPassword As String, Optional strPinCode As String = Nothing)

    ''' <summary>
    ''' Closes the current session
    ''' </summary>
    Sub CloseSession()

    ''' <summary>
    ''' Verifies if the provided pin code is correct
    ''' </summary>
    ''' <param name="strPinCode">Pin code entered by the user</param>
    ''' <returns>True, if the pin code is correct</returns>
    Function VerifyPinCode(strPinCode As String) As Boolean

    ''' <summary>
    ''' Reloads the current loyalty point/cash balance
    ''' </summary>
    Sub UpdateStoreBalance()

    ''' <summary>
    ''' Starts a pay-with-cash transaction
    ''' </summary>
    ''' <param name="decAmount">The total price to be paid in cash</param>
    ''' <returns>An instance of Transaction class</returns>
    Function BeginPayWithCash(decAmount As Decimal) As Transaction

    ''' <summary>
    ''' Starts a pay-with-points transaction
    ''' </summary>
    ''' <param name="decAmount">Total price to be paid with loyalty points</param>
    ''' <returns>An instance of Transaction class</returns>
    Function BeginPayWithPoints(decAmount As Decimal) As Transaction

    ''' <summary>
    ''' Refunds items previously bought by the user in part or completely.
    ''' </summary>
    ''' <param name="decAmount">Value of items being refunded</param>
    ''' <param name="intTransactionID">ID of the initial pay transaction providing the raw data (product names/prices)</param>
    Function BeginRefund(decAmount As Decimal, intTransactionID As Integer) As Transaction

    ''' <summary>
    ''' Cancels an existing transaction.
    ''' </summary>
    ''' <param name="intTransactionID">Transaction ID</param>
    Sub CancelTransaction(intTransactionID As Integer)

    ''' <summary>
    ''' Gets a full list of transactions
    ''' </summary>
    ''' <returns>A generic set of Transaction objects</returns>
    Function GetTransactions() As List(Of Transaction)

    ''' <summary>
    ''' Gets a filtered list of transactions
    ''' </summary>
    ''' <param name="fFilter">Filtering parameter</param>
    ''' <returns>A generic set of Transaction objects</returns>
    Function GetTransactions(fFilter As Filter) As List(Of Transaction)

    ''' <summary>
    ''' Gets the status of a transaction
    ''' </summary>
    ''' <param name="tTransaction">Transaction object, as given by the BeginPayWithCash or BeginPayWithPoints functions</param>
    ''' <returns>Current status of the transaction</returns>
    Function GetTransactionStaus(tTransaction As Transaction) As TransactionStatusEnum

End Interface

''' <summary>
''' Declares the contract for an EFTPOS provider. Callers start sales, refunds, settlements and
''' power-fail checks, and each call returns a TransactionResult. The provider reports progress
''' through its five events. Writable properties set the limits and prompt. Read-only properties
''' expose the amounts, reference, authorisation, surcharge and type of the last transaction.
''' </summary>
Public Interface IEftposProvider

#Region "Events"

    Event TransactionBegin(sender As Object, e As TransactionBeginEventArgs)
    Event TransactionDisplay(sender As Object, e As TransactionDisplayEventArgs)
    Event TransactionComplete(sender As Object, e As TransactionCompleteEventArgs)
    Event TransactionError(sender As Object, e As TransactionErrorEventArgs)
    Event PrintReceipt(sender As Object, e As PrintReceiptEventArgs)

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' blnIsMoto marks a mail or telephone order sale, and decCashOut is the cash-out part
    ''' alongside decSaleAmount.
    ''' </summary>
    Function PerformSale(owner As IWin32Window, decSaleAmount As Decimal, decCashOut As Decimal, blnIsMoto As Boolean) As TransactionResult
    Function PerformRefund(owner As IWin32Window, decRefundAmount As Decimal, decCashIn As Decimal, blnIsMoto As Boolean) As TransactionResult
    Function PerformSettlement(owner As IWin32Window) As TransactionResult
    ''' <summary>
    ''' strLastTransactionRef has the same string type that TransactionReference exposes.
    ''' </summary>
    Function PerformPowerFail(owner As IWin32Window, strLastTransactionRef As String) As TransactionResult
    Sub ShowControlPanel(owner As IWin32Window)

#End Region

#Region "Public Properties"

    Property AllowAmount As Boolean
    Property MaxAmount As Decimal
    ReadOnly Property Amount As Decimal
    Property AllowCashOut As Boolean
    Property MaxCashOut As Decimal
    ReadOnly Property CashOut As Decimal
    Property Prompt As String
    ReadOnly Property TransactionReference As String
    ReadOnly Property TransactionAuth As String
    ReadOnly Property Surcharge As Decimal
    ReadOnly Property LastTransactionType As TransactionType

#End Region

End Interface

''' <summary>
''' The flow shared by the providers other than PC-EFTPOS (manual, Tyro, Linkly TCP): the same
''' transaction, settlement and power-fail dialogs as clsEftposProviderPCEFTPOS, with the terminal
''' behind the Start, Cancel and Report calls.
''' </summary>
Public MustInherit Class clsEftposProviderBase : Implements IEftposProvider, IDisposable

    ''' <summary>
    ''' Each event pairs with a step of the flow: Begin raises TransactionBegin, ReportDisplay
    ''' TransactionDisplay, ReportReceipt PrintReceipt, ReportComplete TransactionComplete and
    ''' ReportError TransactionError.
    ''' </summary>
    Public Event PrintReceipt(ByVal sender As Object, ByVal e As PrintReceiptEventArgs) Implements IEftposProvider.PrintReceipt
    Public Event TransactionBegin(ByVal sender As Object, ByVal e As TransactionBeginEventArgs) Implements IEftposProvider.TransactionBegin
    Public Event TransactionDisplay(ByVal sender As Object, ByVal e As TransactionDisplayEventArgs) Implements IEftposProvider.TransactionDisplay
    Public Event TransactionComplete(ByVal sender As Object, ByVal e As TransactionCompleteEventArgs) Implements IEftposProvider.TransactionComplete
    Public Event TransactionError(ByVal sender As Object, ByVal e As TransactionErrorEventArgs) Implements IEftposProvider.TransactionError

    ''' <summary>
    ''' Holds the amounts entered in the dialog when the operator starts; ReportComplete replaces
    ''' them with the terminal's, and ReportError and the power-fail cancel report whatever is held.
    ''' </summary>
    Private m_decAmount As Decimal
    Private m_decCashOut As Decimal
    ''' <summary>
    ''' Cleared by Begin and filled by ReportComplete. PerformPowerFail seeds the reference with the
    ''' last known one, which the power-fail start handler reads before Begin clears it.
    ''' </summary>
    Private m_strTransactionReference As String = ""
    Private m_strTransactionAuthNo As String = ""
    ''' <summary>
    ''' Set by each Perform method before its dialog opens; the transaction start handler reads it
    ''' to tell a sale from a refund.
    ''' </summary>
    Private m_intTransactionType As TransactionType
    ''' <summary>
    ''' WithEvents lets the Handles clauses below follow whichever form each Perform method assigns
    ''' last.
    ''' </summary>
    Private WithEvents m_frmTransaction As frmEftposTransaction
    Private WithEvents m_frmSettle As frmEftposSettle
    Private WithEvents m_frmPowerFail As frmEftposPowerFail
    ''' <summary>Whichever of the three dialogs is open; they share the members used here.</summary>
    Private m_frmActive As Object

    Public Property AllowAmount As Boolean = True Implements IEftposProvider.AllowAmount
    ''' <summary>
    ''' Defaults to zero, and the transaction dialog rejects any amount above it, so a caller must
    ''' set it above zero before PerformSale or PerformRefund.
    ''' </summary>
    Public Property MaxAmount As Decimal Implements IEftposProvider.MaxAmount
    Public Property AllowCashOut As Boolean Implements IEftposProvider.AllowCashOut
    Public Property MaxCashOut As Decimal = 1000 Implements IEftposProvider.MaxCashOut
    Public Property Prompt As String = "" Implements IEftposProvider.Prompt

    Public ReadOnly Property Amount As Decimal Implements IEftposProvider.Amount
        Get
            Return m_decAmount
        End Get
    End Property
    Public ReadOnly Property CashOut As Decimal Implements IEftposProvider.CashOut
        Get
            Return m_decCashOut
        End Get
    End Property
    Public ReadOnly Property TransactionReference As String Implements IEftposProvider.TransactionReference
        Get
            Return m_strTransactionReference
        End Get
    End Property
    Public ReadOnly Property TransactionAuth As String Implements IEftposProvider.TransactionAuth
        Get
            Return m_strTransactionAuthNo
        End Get
    End Property
    ''' <summary>None of these terminals reports a surcharge.</summary>
    Public ReadOnly Property Surcharge As Decimal Implements IEftposProvider.Surcharge
        Get
            Return 0
        End Get
    End Property
    Public ReadOnly Property LastTransactionType As TransactionType Implements IEftposProvider.LastTransactionType
        Get
            Return m_intTransactionType
        End Get
    End Property

#Region "Terminal"
    ''' <summary>
    ''' Called on the UI thread from the dialog handlers after Begin. Each operation must end in
    ''' ReportComplete or ReportError, the only places that take the dialog out of its
    ''' in-transaction state.
    ''' </summary>
    Friend MustOverride Sub StartTransaction(intType As TransactionType, decAmount As Decimal, decCashOut As Decimal, blnIsMoto As Boolean)
    Friend MustOverride Sub StartSettlement()
    Friend MustOverride Sub StartRecovery(strLastTransactionRef As String)
    ''' <summary>
    ''' Called only while the active dialog is in a transaction; the dialog stays open until the
    ''' terminal's answer arrives.
    ''' </summary>
    Friend MustOverride Sub CancelTransaction()
    Public MustOverride Sub ShowControlPanel(owner As IWin32Window) Implements IEftposProvider.ShowControlPanel

    ''' <summary>
    ''' Owner for further windows a provider shows during an operation; Nothing outside Perform.
    ''' </summary>
    Friend ReadOnly Property ActiveDialog As IWin32Window
        Get
            Return CType(m_frmActive, IWin32Window)
        End Get
    End Property

    ''' <summary>
    ''' The event is raised even with no dialog open; the status line is set only while one is.
    ''' Members of m_frmActive are resolved at run time by late binding on Object.
    ''' </summary>
    Friend Sub ReportDisplay(strText As String)
        RaiseEvent TransactionDisplay(Me, New TransactionDisplayEventArgs(New String() {strText}))
        If m_frmActive IsNot Nothing Then m_frmActive.StatusText = strText
    End Sub

    Friend Sub ReportReceipt(rtType As ReceiptType, strReceipt As String)
        RaiseEvent PrintReceipt(Me, New PrintReceiptEventArgs(rtType, strReceipt))
    End Sub

    ''' <summary>
    ''' The terminal's answer. An approval closes the dialog; anything else leaves it open with
    ''' cancel enabled, as the PC-EFTPOS provider does.
    ''' </summary>
    Friend Sub ReportComplete(intType As TransactionType, blnSuccess As Boolean, strText As String, decAmount As Decimal, decCashOut As Decimal, strReference As String, strAuthNo As String)
        ' Requires an open dialog, since m_frmActive is used without a check. The terminal's
        ' values are stored first so event handlers reading Amount, Reference and the like see the
        ' final ones.
        m_intTransactionType = intType
        m_decAmount = decAmount
        m_decCashOut = decCashOut
        m_strTransactionReference = strReference
        m_strTransactionAuthNo = strAuthNo
        Dim tsResult As TransactionStatus = If(blnSuccess, TransactionStatus.Approved, TransactionStatus.Declined)
        ' An approval shows Approved; a decline shows the terminal's own text.
        m_frmActive.StatusText = If(blnSuccess, "Approved", strText)
        m_frmActive.StatusType = If(blnSuccess, StatusType.Success, StatusType.Fail)
        m_frmActive.StateInTransaction = False
        ' Once StateInTransaction is False, the transaction form enables cancel anyway and
        ' re-enables start, so after a decline the operator can retry or close.
        m_frmActive.StateCancelEnabled = Not blnSuccess
        ' The result is stored on the form before the event and before closing, so Perform reads
        ' it once ShowDialog returns.
        m_frmActive.CompleteOperation(New TransactionResult(tsResult, strText, decAmount, decCashOut))
        RaiseEvent TransactionComplete(Me, New TransactionCompleteEventArgs(intType, decAmount, decCashOut, blnSuccess, tsResult, strReference, strAuthNo, 0))
        ' Setting DialogResult ends the modal ShowDialog in Perform; a decline leaves the dialog
        ' open.
        If blnSuccess Then m_frmActive.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' Reports the amounts and type recorded at the start, not any from the terminal, with status
    ''' TransactionError.
    ''' </summary>
    Friend Sub ReportError(strText As String)
        m_frmActive.StatusText = strText
        m_frmActive.StatusType = StatusType.Fail
        m_frmActive.StateInTransaction = False
        m_frmActive.StateCancelEnabled = True
        m_frmActive.CompleteOperation(New TransactionResult(TransactionStatus.TransactionError, strText, m_decAmount, m_decCashOut))
        RaiseEvent TransactionError(Me, New TransactionErrorEventArgs(m_intTransactionType, m_decAmount, m_decCashOut, strText))
    End Sub
#End Region

#Region "Dialogs"
    ''' <summary>
    ''' Clears reference and auth so a failed attempt never shows the previous ones, and puts the
    ''' dialog in transaction, which on the transaction form disables start and the amount boxes.
    ''' </summary>
    Private Sub Begin(frm As Object, intType As TransactionType, decAmount As Decimal, decCashOut As Decimal)
        m_intTransactionType = intType
        m_strTransactionReference = ""
        m_strTransactionAuthNo = ""
        frm.StatusText = ""
        frm.StatusType = StatusType.Normal
        frm.StateInTransaction = True
        frm.StateCancelEnabled = True
        RaiseEvent TransactionBegin(Me, New TransactionBeginEventArgs(intType, decAmount, decCashOut))
    End Sub

    Private Sub m_frmTransaction_TransactionStart(decAmount As Decimal, decCashOut As Decimal, blnIsMoto As Boolean) Handles m_frmTransaction.TransactionStart
        m_decAmount = decAmount
        m_decCashOut = decCashOut
        Dim intType As TransactionType = m_intTransactionType
        ' Begin runs before StartTransaction so the dialog is already in transaction when a
        ' provider answers at once inside the call, as the manual provider does.
        Begin(m_frmTransaction, intType, decAmount, decCashOut)
        StartTransaction(intType, decAmount, decCashOut, blnIsMoto)
    End Sub

    Private Sub m_frmSettle_TransactionStart() Handles m_frmSettle.TransactionStart
        Begin(m_frmSettle, TransactionType.Settlement, 0, 0)
        StartSettlement()
    End Sub

    Private Sub m_frmPowerFail_TransactionStart() Handles m_frmPowerFail.TransactionStart
        ' Taken before Begin, which clears m_strTransactionReference; in the other order
        ' StartRecovery would receive an empty reference.
        Dim strLastTransactionRef As String = m_strTransactionReference
        Begin(m_frmPowerFail, TransactionType.PowerFail, 0, 0)
        ' Begin enabled cancel; recovery runs to its answer without one.
        m_frmPowerFail.StateCancelEnabled = False
        StartRecovery(strLastTransactionRef)
    End Sub

    ''' <summary>Cancels on the terminal while a transaction runs, else closes the dialog.</summary>
    Private Sub Dialog_TransactionCancel() Handles m_frmTransaction.TransactionCancel, m_frmSettle.TransactionCancel
        ' While in a transaction, cancel goes to the terminal; otherwise the dialog closes keeping
        ' its stored result, which on the transaction form is Cancelled unless an operation has
        ' completed.
        If m_frmActive.StateInTransaction Then
            CancelTransaction()
        Else
            m_frmActive.DialogResult = DialogResult.Cancel
        End If
    End Sub

    ''' <summary>
    ''' Closing the power-fail dialog records Cancelled with whatever amounts are held from the last
    ''' operation.
    ''' </summary>
    Private Sub m_frmPowerFail_TransactionCancel() Handles m_frmPowerFail.TransactionCancel
        m_frmPowerFail.CompleteOperation(New TransactionResult(TransactionStatus.Cancelled, m_decAmount, m_decCashOut))
        m_frmPowerFail.DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' m_frmActive is set before ShowDialog so Report calls made during the modal loop reach the
    ''' form; the Finally clears it and disposes the form even if ShowDialog throws.
    ''' </summary>
    Private Function Perform(frm As Form, owner As IWin32Window) As TransactionResult
        m_frmActive = frm
        Try
            frm.ShowDialog(owner)
            Return CType(m_frmActive.Result, TransactionResult)
        Finally
            m_frmActive = Nothing
            frm.Dispose()
        End Try
    End Function

    Public Function PerformSale(owner As IWin32Window, decSaleAmount As Decimal, decCashOut As Decimal, blnIsMoto As Boolean) As TransactionResult Implements IEftposProvider.PerformSale
        m_intTransactionType = TransactionType.Sale
        m_frmTransaction = New frmEftposTransaction(Prompt, AllowAmount, decSaleAmount, MaxAmount, AllowCashOut, MaxCashOut, decCashOut, blnIsMoto)
        Return Perform(m_frmTransaction, owner)
    End Function

    Public Function PerformRefund(owner As IWin32Window, decRefundAmount As Decimal, decCashIn As Decimal, blnIsMoto As Boolean) As TransactionResult Implements IEftposProvider.PerformRefund
        m_intTransactionType = TransactionType.Refund
        ' Cash out is disabled with a zero maximum; decCashIn only fills the disabled box and
        ' comes back with the start.
        m_frmTransaction = New frmEftposTransaction(Prompt, AllowAmount, decRefundAmount, MaxAmount, False, 0, decCashIn, blnIsMoto)
        Return Perform(m_frmTransaction, owner)
    End Function

    ''' <summary>The settle dialog starts with no result, like the PC-EFTPOS one.</summary>
    Public Function PerformSettlement(owner As IWin32Window) As TransactionResult Implements IEftposProvider.PerformSettlement
        m_intTransactionType = TransactionType.Settlement
        m_frmSettle = New frmEftposSettle("Ready to settle")
        Return Perform(m_frmSettle, owner)
    End Function

    Public Function PerformPowerFail(owner As IWin32Window, strLastTransactionRef As String) As TransactionResult Implements IEftposProvider.PerformPowerFail
        m_intTransactionType = TransactionType.PowerFail
        m_strTransactionReference = strLastTransactionRef
        m_frmPowerFail = New frmEftposPowerFail
        ' Cancel starts enabled so the operator can close before starting recovery.
        m_frmPowerFail.StateCancelEnabled = True
        Return Perform(m_frmPowerFail, owner)
    End Function
#End Region

    ''' <summary>
    ''' The base holds nothing to release; providers with a connection or device override it.
    ''' </summary>
    Public Overridable Sub Dispose() Implements IDisposable.Dispose
    End Sub

End Class

''' <summary>
''' Drives a Tyro terminal through its SDK (stubs/Tyro stands in for both here).
''' </summary>
Public Class clsEftposProviderTyro
    Inherits clsEftposProviderBase

    Private WithEvents m_objTerminal As New Tyro.Terminal
    ''' <summary>
    ''' The operation started last; Receipt marks settlement receipts by it and Completed applies
    ''' the recovery check only when it is PowerFail.
    ''' </summary>
    Private m_intType As TransactionType
    ''' <summary>
    ''' Reference passed to StartRecovery, compared with the reference of the recovered result.
    ''' </summary>
    Private m_strLastRef As String

    Friend Overrides Sub StartTransaction(intType As TransactionType, decAmount As Decimal, decCashOut As Decimal, blnIsMoto As Boolean)
        m_intType = intType
        If intType = TransactionType.Refund Then
            m_objTerminal.Refund(decAmount, GenerateUnique())
        Else
            m_objTerminal.Purchase(decAmount, decCashOut, GenerateUnique())
        End If
    End Sub

    Friend Overrides Sub StartSettlement()
        m_intType = TransactionType.Settlement
        m_objTerminal.Settle()
    End Sub

    Friend Overrides Sub StartRecovery(strLastTransactionRef As String)
        m_intType = TransactionType.PowerFail
        m_strLastRef = strLastTransactionRef
        m_objTerminal.RecoverLast()
    End Sub

    Friend Overrides Sub CancelTransaction()
        m_objTerminal.Cancel()
    End Sub

    Public Overrides Sub ShowControlPanel(owner As IWin32Window)
        MessageBox.Show(owner, m_objTerminal.Status(), "Tyro terminal", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub m_objTerminal_Display(strText As String) Handles m_objTerminal.Display
        ReportDisplay(strText)
    End Sub

    Private Sub m_objTerminal_Receipt(blnMerchantCopy As Boolean, strText As String) Handles m_objTerminal.Receipt
        ' During a settlement every receipt is a settlement receipt whatever the copy flag says;
        ' otherwise the flag picks merchant or customer copy.
        ReportReceipt(If(m_intType = TransactionType.Settlement, ReceiptType.Settlement, If(blnMerchantCopy, ReceiptType.MerchantCopy, ReceiptType.CustomerCopy)), strText)
    End Sub

    Private Sub m_objTerminal_Completed(objResult As Tyro.TerminalResult) Handles m_objTerminal.Completed
        Dim intType As TransactionType = If(objResult.Kind = "SETTLEMENT", TransactionType.Settlement, If(objResult.Kind = "REFUND", TransactionType.Refund, TransactionType.Sale))
        ' While recovering, an empty reference shows the terminal's text as an error and a
        ' reference equal to m_strLastRef means the till already recorded that transaction; only a
        ' different reference is reported as complete.
        If m_intType = TransactionType.PowerFail AndAlso (objResult.Reference = "" OrElse objResult.Reference = m_strLastRef) Then
            ReportError(If(objResult.Reference = "", objResult.Text, "Last transaction already processed."))
        Else
            ReportComplete(intType, objResult.Approved, objResult.Text, objResult.Amount, objResult.CashOut, objResult.Reference, objResult.AuthCode)
        End If
    End Sub
End Class

''' <summary>
''' The PC-EFTPOS provider's jobs, run against the stand-in terminal in stubs/PcEftpos.
''' </summary>
Public Class PcEftposProviderTests
    ''' <summary>
    ''' Receipts from every PrintReceipt event, in order. The list is new for each test, because
    ''' xUnit makes a new instance per test.
    ''' </summary>
    Private ReadOnly m_lstReceipts As New List(Of PrintReceiptEventArgs)

    ''' <summary>
    ''' Each test gets its provider from here with a ceiling of 100. Tests that need cash out or a
    ''' lower ceiling change the provider after it is made.
    ''' </summary>
    Private Function NewProvider() As clsEftposProviderPCEFTPOS
        Dim objProvider As New clsEftposProviderPCEFTPOS With {.Prompt = "EFTPOS Sale", .MaxAmount = 100}
        AddHandler objProvider.PrintReceipt, Sub(s, e) m_lstReceipts.Add(e)
        Return objProvider
    End Function

    ''' <summary>
    ''' Arms the Start click before PerformSale, so the timer fires inside the transaction dialog.
    ''' The result is returned as it stands, for the caller to check or ignore.
    ''' </summary>
    Private Function Sale(objProvider As clsEftposProviderPCEFTPOS, decAmount As Decimal, decCash As Decimal) As TransactionResult
        Press("frmEftposTransaction", "butStart")
        Return objProvider.PerformSale(Nothing, decAmount, decCash, False)
    End Function

    <Fact>
    Public Sub PurchaseWithCashOutIsApprovedAndPrintsBothCopies()
        Using objProvider = NewProvider()
            objProvider.AllowCashOut = True
            ' A 42.50 purchase with 20 cash out. Cash out is allowed on the line above.
            Dim objResult = Sale(objProvider, 42.5D, 20D)
            Assert.Equal(TransactionStatus.Success, objResult.Result)
            Assert.Equal(TransactionType.Sale, objProvider.LastTransactionType)
            Assert.Equal(42.5D, objProvider.Amount)
            Assert.Equal(20D, objProvider.CashOut)
            Assert.NotEqual("", objProvider.TransactionReference)
            Assert.NotEqual("", objProvider.TransactionAuth)
            ' Merchant copy first, then customer copy; index 1 below is therefore the customer
            ' copy.
            Assert.Equal(New ReceiptType() {ReceiptType.Merchant, ReceiptType.Customer}, m_lstReceipts.Select(Function(r) r.Type).ToArray())
            Assert.Contains("CASH", m_lstReceipts(1).Receipt)
            ' 62.50 is the 42.50 purchase plus the 20.00 cash out.
            Assert.Contains("62.50", m_lstReceipts(1).Receipt)
        End Using
    End Sub

    <Fact>
    Public Sub RefundIsApproved()
        Using objProvider = NewProvider()
            Press("frmEftposTransaction", "butStart")
            Dim objResult = objProvider.PerformRefund(Nothing, 7.25D, 0, False)
            ' Each job is checked against the status this provider reports for it: Succeeded for a
            ' refund here, Success for a sale above.
            Assert.Equal(TransactionStatus.Succeeded, objResult.Result)
            Assert.Equal(TransactionType.Refund, objProvider.LastTransactionType)
            Assert.Equal(7.25D, objProvider.Amount)
            ' The merchant copy starts with its heading, followed on the next line by REFUND.
            Assert.StartsWith("MERCHANT COPY" & vbCrLf & "REFUND", m_lstReceipts(0).Receipt)
        End Using
    End Sub

    <Fact>
    Public Sub OperatorCancelStopsTheTerminalAndEndsDeclined()
        Using objProvider = NewProvider()
            Dim lstComplete As New List(Of TransactionCompleteEventArgs)
            ' The operator cancels once the terminal prompts for the card, then closes the dialog.
            AddHandler objProvider.TransactionDisplay, Sub(s, e) If e.Message(0) = "PRESENT CARD" Then PressNow("frmEftposTransaction", "butCancel")
            ' Records each completion, then clicks Cancel again, this time to close the dialog
            ' after the terminal has stopped.
            AddHandler objProvider.TransactionComplete, Sub(s, e)
                                                            lstComplete.Add(e)
                                                            PressNow("frmEftposTransaction", "butCancel")
                                                        End Sub
            Dim objResult = Sale(objProvider, 10D, 0D)
            Assert.Equal(TransactionStatus.Declined, objResult.Result)
            ' Exactly one completion event is raised, and it reports failure.
            Assert.False(lstComplete.Single().Success)
        End Using
    End Sub

    <Fact>
    Public Sub AmountAboveMaxAmountDoesNotStartAndClosingReadsCancelled()
        Using objProvider = NewProvider()
            Dim intBegun As Integer
            AddHandler objProvider.TransactionBegin, Sub(s, e) intBegun += 1
            ' A ceiling of 5 against a 10 sale means no transaction may begin, so TransactionBegin
            ' must never fire and intBegun stays 0.
            objProvider.MaxAmount = 5
            Press("frmEftposTransaction", "butStart")
            ' Start is clicked but nothing starts, so this one-shot timer closes the dialog after
            ' 300 ms. It stops itself on its first tick.
            Dim tmr As New Timer With {.Interval = 300}
            AddHandler tmr.Tick, Sub()
                                     tmr.Stop()
                                     PressNow("frmEftposTransaction", "butCancel")
                                 End Sub
            tmr.Start()
            Dim objResult = objProvider.PerformSale(Nothing, 10D, 0D, False)
            ' Closing the dialog with no transaction reads Cancelled, not Declined.
            Assert.Equal(TransactionStatus.Cancelled, objResult.Result)
            Assert.Equal(0, intBegun)
        End Using
    End Sub

    <Fact>
    Public Sub SettlementPrintsTheTotalsOfWhatTheTerminalProcessed()
        Using objProvider = NewProvider()
            ' A 30 sale, then a 5 refund, both on the same provider.
            Sale(objProvider, 30D, 0D)
            Press("frmEftposTransaction", "butStart")
            objProvider.PerformRefund(Nothing, 5D, 0, False)
            ' Cleared so that Single sees only the settlement receipt.
            m_lstReceipts.Clear()
            Press("frmEftposSettle", "butStart")
            Dim objResult = objProvider.PerformSettlement(Nothing)
            Assert.Equal(TransactionStatus.Approved, objResult.Result)
            Dim objReceipt = m_lstReceipts.Single()
            Assert.Equal(ReceiptType.Settlement, objReceipt.Type)
            ' 25.00 is the 30 sale less the 5 refund.
            Assert.Contains("25.00", objReceipt.Receipt)
        End Using
    End Sub

    <Fact>
    Public Sub PowerFailRecoversTheLastTransactionUnlessItIsTheOneAlreadyRecorded()
        Using objProvider = NewProvider()
            Sale(objProvider, 12D, 0D)
            Dim strRef As String = objProvider.TransactionReference
            ' Cleared so that only the receipt printed by the recovery is left.
            m_lstReceipts.Clear()

            Press("frmEftposPowerFail", "butStart")
            ' An empty reference recovers the last transaction, and only the customer copy is
            ' printed again.
            Dim objResult = objProvider.PerformPowerFail(Nothing, "")
            Assert.Equal(TransactionStatus.Approved, objResult.Result)
            Assert.Equal(TransactionType.Sale, objProvider.LastTransactionType)
            Assert.Equal(12D, objProvider.Amount)
            Assert.Equal(strRef, objProvider.TransactionReference)
            Assert.Equal(ReceiptType.Customer, m_lstReceipts.Single().Type)

            Dim strError As String = Nothing
            AddHandler objProvider.TransactionError, Sub(s, e) strError = e.ErrorText
            Press("frmEftposPowerFail", "butStart")
            Press("frmEftposPowerFail", "butCancel")
            ' The reference passed is the one just recovered, so nothing new is recovered. The
            ' queued Start and Cancel clicks close the dialog, and the result is Cancelled.
            objResult = objProvider.PerformPowerFail(Nothing, strRef)
            Assert.Equal(TransactionStatus.Cancelled, objResult.Result)
        End Using
    End Sub
End Class

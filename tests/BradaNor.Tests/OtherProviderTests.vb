''' <summary>
''' The manual, Tyro and Linkly TCP providers that the till chooses from, run against the stand-ins
''' in stubs/Tyro and stubs/Linkly.
''' </summary>
Public Class OtherProviderTests
    ''' <summary>
    ''' Collects the receipt of every PrintReceipt event raised by a provider passed through
    ''' Prepare, in the order raised; xUnit makes a new instance of the class for each test, so each
    ''' test starts with an empty list.
    ''' </summary>
    Private ReadOnly m_lstReceipts As New List(Of PrintReceiptEventArgs)

    ''' <summary>
    ''' Gives every provider here the same prompt and a ceiling of 100, and hooks its receipts into
    ''' m_lstReceipts before any job is run.
    ''' </summary>
    Private Function Prepare(objProvider As IEftposProvider) As IEftposProvider
        objProvider.Prompt = "EFTPOS Sale"
        objProvider.MaxAmount = 100
        AddHandler objProvider.PrintReceipt, Sub(s, e) m_lstReceipts.Add(e)
        Return objProvider
    End Function

    <Fact>
    Public Sub ManualSaleIsWhatTheOperatorConfirms()
        Using objProvider As New clsEftposProviderManual
            Prepare(objProvider)
            ' Press only arms a timer and returns, so both clicks are queued before PerformSale
            ' blocks. The timers tick inside the dialog's modal loop and click each button once
            ' its form is visible and the button enabled: Start first, then the first answer on
            ' the question dialog.
            Press("frmEftposTransaction", "butStart")
            Press("frmEftposTYROQuestion", "butResponse1")
            Dim objResult = objProvider.PerformSale(Nothing, 15D, 0, False)
            Assert.Equal(TransactionStatus.Success, objResult.Result)
            Assert.Equal(15D, objProvider.Amount)
        End Using
    End Sub

    <Fact>
    Public Sub TyroSettlementTotalsWhatItProcessedAndRecoveryReturnsTheLastSale()
        Using objProvider As New clsEftposProviderTyro
            Prepare(objProvider)
            objProvider.AllowCashOut = True
            Press("frmEftposTransaction", "butStart")
            ' A 40 purchase with 10 cash out, which works only because AllowCashOut was set above.
            Assert.Equal(TransactionStatus.Approved, objProvider.PerformSale(Nothing, 40D, 10D, False).Result)
            Dim strRef As String = objProvider.TransactionReference
            ' The receipt types are compared by name: the merchant copy first, then the customer
            ' copy.
            Assert.Equal({"MerchantCopy", "Customer"}, m_lstReceipts.Select(Function(r) r.Type.ToString()).ToArray())

            ' Recovery with an empty reference returns the sale just made, with the same reference
            ' and the 10 cash out.
            Press("frmEftposPowerFail", "butStart")
            Assert.Equal(TransactionStatus.Approved, objProvider.PerformPowerFail(Nothing, "").Result)
            Assert.Equal(strRef, objProvider.TransactionReference)
            Assert.Equal(10D, objProvider.CashOut)

            Press("frmEftposTransaction", "butStart")
            Assert.Equal(TransactionStatus.Approved, objProvider.PerformRefund(Nothing, 5D, 0, False).Result)
            ' Cleared so the settlement receipt is looked for only among receipts printed after
            ' this point.
            m_lstReceipts.Clear()
            Press("frmEftposSettle", "butStart")
            Assert.Equal(TransactionStatus.Approved, objProvider.PerformSettlement(Nothing).Result)
            ' 45.00 is the 40 purchase plus the 10 cash out, less the 5 refund.
            Assert.Contains("NET                        45.00", m_lstReceipts.Single(Function(r) r.Type = ReceiptType.Settlement).Receipt)
        End Using
    End Sub

    <Fact>
    Public Sub TyroCancelDeclinesAndCloses()
        Using objProvider As New clsEftposProviderTyro
            Prepare(objProvider)
            ' Both handlers click Cancel. The first fires on the terminal's first message and
            ' stops the sale. The second closes the dialog once the transaction completes, and the
            ' sale ends Declined.
            AddHandler objProvider.TransactionDisplay, Sub(s, e) PressNow("frmEftposTransaction", "butCancel")
            AddHandler objProvider.TransactionComplete, Sub(s, e) PressNow("frmEftposTransaction", "butCancel")
            Press("frmEftposTransaction", "butStart")
            Assert.Equal(TransactionStatus.Declined, objProvider.PerformSale(Nothing, 20D, 0, False).Result)
        End Using
    End Sub

    <Fact>
    Public Sub LinklySaleAndRecoveryRunOverTcp()
        Dim objServer As New Linkly.LinklyServer(0)
        ' Port 0 lets the server pick a free port, which is read back from objServer.Port.
        ' ClientAddress is Shared, so it is set before the provider is made.
        EftposProviderLinklyTCP.ClientAddress = "127.0.0.1:" & objServer.Port
        Using objProvider As New EftposProviderLinklyTCP
            Prepare(objProvider)
            Press("frmEftposTransaction", "butStart")
            Assert.Equal(TransactionStatus.Approved, objProvider.PerformSale(Nothing, 33.3D, 0, False).Result)
            Assert.Equal(33.3D, objProvider.Amount)
            ' The 33.3 amount appears with two decimals on the customer copy.
            Assert.Contains("33.30", m_lstReceipts.Single(Function(r) r.Type = ReceiptType.Customer).Receipt)

            ' The till already holds this transaction: nothing is recovered and the operator closes.
            Press("frmEftposPowerFail", "butStart")
            Press("frmEftposPowerFail", "butCancel")
            ' The reference passed is the one the provider already holds. Start and then Cancel
            ' are clicked from the two armed timers, and the result is Cancelled.
            Assert.Equal(TransactionStatus.Cancelled, objProvider.PerformPowerFail(Nothing, objProvider.TransactionReference).Result)
        End Using
    End Sub

    <Fact>
    Public Sub LinklyClientNotRunningEndsInAnError()
        ' Binding to port 0 and stopping at once gives a port number that was free a moment ago
        ' and now has no listener, so the provider's connection fails.
        Dim tlFree As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        tlFree.Start()
        EftposProviderLinklyTCP.ClientAddress = "127.0.0.1:" & CType(tlFree.LocalEndpoint, Net.IPEndPoint).Port
        tlFree.Stop()
        Using objProvider As New EftposProviderLinklyTCP
            Prepare(objProvider)
            Dim strError As String = Nothing
            ' The handler keeps the error text and clicks Cancel, so the dialog closes and
            ' PerformSale can return.
            AddHandler objProvider.TransactionError, Sub(s, e)
                                                         strError = e.ErrorText
                                                         PressNow("frmEftposTransaction", "butCancel")
                                                     End Sub
            Press("frmEftposTransaction", "butStart")
            Assert.Equal(TransactionStatus.TransactionError, objProvider.PerformSale(Nothing, 5D, 0, False).Result)
            Assert.StartsWith("EFTPOS client not reachable", strError)
        End Using
    End Sub
End Class

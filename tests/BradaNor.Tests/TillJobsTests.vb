''' <summary>
''' The PC-EFTPOS jobs as the till meets them: a settlement cancelled after the day's sales, and
''' the recovery of the last transaction by a provider made after the till restarts.
''' </summary>
Public Class TillJobsTests

    ''' <summary>
    ''' Sets the ceiling to exactly the amount and allows cash out only when some is asked for. For
    ''' example, 30 with 10 cash out gives MaxAmount 30 and AllowCashOut True, while 20 with 0 gives
    ''' AllowCashOut False. It then arms the Start click.
    ''' </summary>
    Private Shared Function Sale(objProvider As clsEftposProviderPCEFTPOS, decAmount As Decimal, decCash As Decimal) As TransactionResult
        objProvider.MaxAmount = decAmount
        objProvider.AllowCashOut = decCash > 0
        Press("frmEftposTransaction", "butStart")
        Return objProvider.PerformSale(Nothing, decAmount, decCash, False)
    End Function

    <Fact>
    Public Sub SettlementCancelledAfterASaleStopsOnTheTerminal()
        Using objProvider As New clsEftposProviderPCEFTPOS
            Sale(objProvider, 20D, 0D)
            Dim lstReceipts As New List(Of ReceiptType)
            Dim strError As String = Nothing
            AddHandler objProvider.PrintReceipt, Sub(s, e) lstReceipts.Add(e.Type)
            ' Cancels the settlement as soon as the terminal's first message line starts with
            ' SETTLEMENT. The error handler below then closes the dialog.
            AddHandler objProvider.TransactionDisplay, Sub(s, e) If e.Message(0).StartsWith("SETTLEMENT") Then PressNow("frmEftposSettle", "butCancel")
            AddHandler objProvider.TransactionError, Sub(s, e)
                                                         strError = e.ErrorText
                                                         PressNow("frmEftposSettle", "butCancel")
                                                     End Sub
            Press("frmEftposSettle", "butStart")
            ' A settlement cancelled on the terminal ends as a TransactionError, not Cancelled,
            ' and carries the terminal's text.
            Assert.Equal(TransactionStatus.TransactionError, objProvider.PerformSettlement(Nothing).Result)
            Assert.Equal("OPERATOR CANCELLED", strError)
            Assert.DoesNotContain(ReceiptType.Settlement, lstReceipts)
        End Using
    End Sub

    <Fact>
    Public Sub PowerFailRecoveryAfterARestartFindsTheTerminalsLastSale()
        ' GetTempFileName creates the file, and deleting it leaves a unique path with nothing at
        ' it. That path is put in PCEFTPOS_STATE for this process.
        Dim strState As String = IO.Path.GetTempFileName()
        IO.File.Delete(strState)
        Environment.SetEnvironmentVariable("PCEFTPOS_STATE", strState)
        Try
            Dim strRef As String
            ' objBefore is disposed before objAfter exists, as at a till restart. objAfter must
            ' still find the sale made here.
            Using objBefore As New clsEftposProviderPCEFTPOS
                Sale(objBefore, 30D, 10D)
                strRef = objBefore.TransactionReference
            End Using
            Using objAfter As New clsEftposProviderPCEFTPOS
                ' A power-fail error leaves the dialog open for the operator, who closes it.
                Dim tmrOperator As New Timer With {.Interval = 5000}
                AddHandler tmrOperator.Tick, Sub()
                                                 tmrOperator.Stop()
                                                 PressNow("frmEftposPowerFail", "butCancel")
                                             End Sub
                tmrOperator.Start()
                Press("frmEftposPowerFail", "butStart")
                Assert.Equal(TransactionStatus.Approved, objAfter.PerformPowerFail(Nothing, "").Result)
                Assert.Equal(TransactionType.Sale, objAfter.LastTransactionType)
                Assert.Equal(strRef, objAfter.TransactionReference)
                Assert.Equal(30D, objAfter.Amount)
                Assert.Equal(10D, objAfter.CashOut)
            End Using
        Finally
            ' Runs even when an assertion fails, so later tests don't inherit the variable or the
            ' file.
            Environment.SetEnvironmentVariable("PCEFTPOS_STATE", Nothing)
            IO.File.Delete(strState)
        End Try
    End Sub
End Class

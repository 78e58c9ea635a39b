''' <summary>
''' The Tyro and Linkly TCP jobs that the till runs across a power failure, and the operator's
''' cancel over TCP: each provider is made again, as the till makes it when it starts again.
''' </summary>
Public Class TyroLinklyJobsTests

    ''' <summary>A recovery that finds nothing ends in an error; the operator then closes the dialog.</summary>
    Private Shared Function NewProvider(Of T As {clsEftposProviderBase, New})() As T
        ' The error handler clicks only on frmEftposPowerFail. PressNow finds no such form during
        ' a sale, so the handler clicks nothing then.
        Dim objProvider As New T With {.Prompt = "EFTPOS Sale", .MaxAmount = 100}
        AddHandler objProvider.TransactionError, Sub(s, e) PressNow("frmEftposPowerFail", "butCancel")
        Return objProvider
    End Function

    <Fact>
    Public Sub TyroRecoversASaleApprovedBeforeTheTillLostPower()
        ' A unique path with no file at it yet, put in TYRO_TERMINAL_STATE for this process only
        ' until the Finally below.
        Dim strState As String = IO.Path.GetTempFileName()
        IO.File.Delete(strState)
        Environment.SetEnvironmentVariable("TYRO_TERMINAL_STATE", strState)
        Try
            Dim strRef As String
            ' Disposed before objAfter is made, so the recovery below runs in a provider that
            ' never saw the sale.
            Using objBefore = NewProvider(Of clsEftposProviderTyro)()
                Press("frmEftposTransaction", "butStart")
                Assert.Equal(TransactionStatus.Approved, objBefore.PerformSale(Nothing, 27.5D, 0, False).Result)
                strRef = objBefore.TransactionReference
            End Using
            Using objAfter = NewProvider(Of clsEftposProviderTyro)()
                Press("frmEftposPowerFail", "butStart")
                Assert.Equal(TransactionStatus.Approved, objAfter.PerformPowerFail(Nothing, "").Result)
                Assert.Equal(TransactionType.Sale, objAfter.LastTransactionType)
                Assert.Equal(27.5D, objAfter.Amount)
                Assert.Equal(strRef, objAfter.TransactionReference)
            End Using
        Finally
            Environment.SetEnvironmentVariable("TYRO_TERMINAL_STATE", Nothing)
            IO.File.Delete(strState)
        End Try
    End Sub

    <Fact>
    Public Sub LinklyClientFinishesASaleTheTillLeftAndRecoveryReturnsIt()
        ' Port 0 lets the server pick a free port; the Shared ClientAddress points every provider
        ' made after this at it.
        Dim objServer As New Linkly.LinklyServer(0)
        EftposProviderLinklyTCP.ClientAddress = "127.0.0.1:" & objServer.Port
        ' The till sends the purchase and goes away before the answer.
        Using tcTill As New Net.Sockets.TcpClient("127.0.0.1", objServer.Port), swTill As New IO.StreamWriter(tcTill.GetStream())
            swTill.WriteLine("PURCHASE|12.5|5|REF1")
        End Using
        ' Sleeps a fixed multiple of Tyro.Terminal.StepDelay, so the server has time to finish the
        ' purchase with no till attached.
        Threading.Thread.Sleep(Tyro.Terminal.StepDelay * 6)
        Using objProvider = NewProvider(Of EftposProviderLinklyTCP)()
            Press("frmEftposPowerFail", "butStart")
            ' Recovery returns the values from the line sent above: reference REF1, amount 12.5
            ' and cash out 5.
            Assert.Equal(TransactionStatus.Approved, objProvider.PerformPowerFail(Nothing, "").Result)
            Assert.Equal("REF1", objProvider.TransactionReference)
            Assert.Equal(12.5D, objProvider.Amount)
            Assert.Equal(5D, objProvider.CashOut)
        End Using
    End Sub

    <Fact>
    Public Sub LinklyCancelByTheOperatorDeclines()
        Dim objServer As New Linkly.LinklyServer(0)
        EftposProviderLinklyTCP.ClientAddress = "127.0.0.1:" & objServer.Port
        Using objProvider = NewProvider(Of EftposProviderLinklyTCP)()
            ' Cancel is clicked on the first terminal message, and again at completion to close
            ' the dialog; the sale ends Declined.
            AddHandler objProvider.TransactionDisplay, Sub(s, e) PressNow("frmEftposTransaction", "butCancel")
            AddHandler objProvider.TransactionComplete, Sub(s, e) PressNow("frmEftposTransaction", "butCancel")
            Press("frmEftposTransaction", "butStart")
            Assert.Equal(TransactionStatus.Declined, objProvider.PerformSale(Nothing, 20D, 0, False).Result)
        End Using
    End Sub
End Class

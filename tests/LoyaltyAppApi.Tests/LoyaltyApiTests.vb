Imports Valtatia.LoyaltyAppApi

''' <summary>
''' Each job of the loyalty app client, run through LoyaltyApiProduction (as GalneVan makes it) against stubs/LoyaltyApp.
''' </summary>
Public Class LoyaltyApiTests
    Implements IClassFixture(Of StandIn)

    ''' <summary>
    ''' Tests call Scan on this shared server to play a customer accepting an order in the app.
    ''' </summary>
    Private ReadOnly m_siServer As StandIn

    Public Sub New(siServer As StandIn)
        m_siServer = siServer
    End Sub

    ''' <summary>
    ''' Each call makes a client with a new random DeviceUid and a ten-second timeout, then opens a
    ''' session with the PIN, so tests do not share session state.
    ''' </summary>
    Private Function Open() As LoyaltyApiProduction
        Dim labApi As New LoyaltyApiProduction With {.DeviceUid = Guid.NewGuid(), .TimeoutMS = 10000}
        labApi.OpenSession(StandIn.Email, StandIn.Password, StandIn.Pin)
        Return labApi
    End Function

    <Fact>
    Public Sub OpenSession_WithPin_ReadsStoreFigures()
        Dim labApi As LoyaltyApiProduction = Open()
        Assert.True(labApi.IsSessionOpen)
        ' The store figures are checked straight after OpenSession, with no refresh call, so
        ' opening the session fills them.
        Assert.Equal(100D, labApi.StoreMultiplier)
        Assert.True(labApi.StoreBalance > 0)
    End Sub

    <Fact>
    Public Sub CloseSession_ClearsSession()
        Dim labApi As LoyaltyApiProduction = Open()
        labApi.CloseSession()
        Assert.False(labApi.IsSessionOpen)
        Assert.Equal(0D, labApi.StoreBalance)
        ' After CloseSession the balance reads zero and any refresh throws
        ' InvalidOperationException, since it needs an open session.
        Assert.Throws(Of InvalidOperationException)(Sub() labApi.UpdateStoreBalance())
    End Sub

    <Fact>
    Public Sub VerifyPinCode_RightIsTrue_WrongIsFalse()
        Dim labApi As LoyaltyApiProduction = Open()
        Assert.True(labApi.VerifyPinCode(StandIn.Pin))
        Assert.False(labApi.VerifyPinCode("0000"))
    End Sub

    <Fact>
    Public Sub UpdateStoreBalance_FollowsAcceptedEarn()
        Dim labApi As LoyaltyApiProduction = Open()
        Dim decBefore As Decimal = labApi.StoreBalance
        ' Scanning accepts the earn; after the refresh the balance has fallen by exactly the 12.5
        ' earned, so earned points come out of the store's balance.
        m_siServer.Scan(labApi.BeginPayWithCash(12.5D).Token)
        labApi.UpdateStoreBalance()
        Assert.Equal(decBefore - 12.5D, labApi.StoreBalance)
    End Sub

    <Fact>
    Public Sub BeginPayWithCash_GivesPendingEarn()
        Dim tTransaction As Transaction = Open().BeginPayWithCash(20D)
        Assert.Equal(TransactionTypeEnum.PayWithCash, tTransaction.TransactionType)
        Assert.Equal(TransactionStatusEnum.Pending, tTransaction.TransactionStatus)
        Assert.Equal(20D, tTransaction.Amount)
        ' Points earned equal the cash amount: 20 for 20.
        Assert.Equal(20D, tTransaction.PointsEarned)
        Assert.False(String.IsNullOrEmpty(tTransaction.Token))
        Assert.InRange(tTransaction.TransactionTimestamp.ToLocalTime, Date.Now.AddMinutes(-1), Date.Now.AddMinutes(1))
    End Sub

    <Fact>
    Public Sub BeginPayWithPoints_CompletesWhenScanned()
        Dim labApi As LoyaltyApiProduction = Open()
        Dim tTransaction As Transaction = labApi.BeginPayWithPoints(7.5D)
        Assert.Equal(TransactionTypeEnum.PayWithPoints, tTransaction.TransactionType)
        Assert.Equal(7.5D, tTransaction.PointsSpent)
        ' The status is asked for again after the scan rather than read from tTransaction, so it
        ' shows the server's current state: Pending before, Complete after.
        Assert.Equal(TransactionStatusEnum.Pending, labApi.GetTransactionStaus(tTransaction))
        m_siServer.Scan(tTransaction.Token)
        Assert.Equal(TransactionStatusEnum.Complete, labApi.GetTransactionStaus(tTransaction))
    End Sub

    <Fact>
    Public Sub BeginRefund_TakesBackEarnedPoints()
        Dim labApi As LoyaltyApiProduction = Open()
        Dim tSale As Transaction = labApi.BeginPayWithCash(30D)
        m_siServer.Scan(tSale.Token)
        ' A refund takes a negative amount and the sale's ID; its PointsEarned is negative too,
        ' taking back 10 of the 30 earned.
        Dim tRefund As Transaction = labApi.BeginRefund(-10D, tSale.TransactionID)
        Assert.Equal(TransactionTypeEnum.Refund, tRefund.TransactionType)
        Assert.Equal(-10D, tRefund.PointsEarned)
    End Sub

    <Fact>
    Public Sub CancelTransaction_CancelsPendingOrder()
        Dim labApi As LoyaltyApiProduction = Open()
        Dim tTransaction As Transaction = labApi.BeginPayWithPoints(3D)
        ' A pending order can be cancelled; once scanned, the same call fails with invalid_state
        ' (see OrderErrors_ThrowLoyaltyException).
        labApi.CancelTransaction(tTransaction.TransactionID)
        Assert.Equal(TransactionStatusEnum.Cancelled, labApi.GetTransactionStaus(tTransaction))
    End Sub

    <Fact>
    Public Sub GetTransactions_ReadsEveryPage()
        Dim labApi As LoyaltyApiProduction = Open()
        Dim lstIds As New List(Of Integer)
        ' Eleven new orders, for amounts 1 to 11, make sure there are more than ten results; the
        ' checks then require no repeated IDs and every new ID present, which fails if any page is
        ' skipped or read twice.
        For i As Integer = 1 To 11
            lstIds.Add(labApi.BeginPayWithCash(i).TransactionID)
        Next
        Dim lstAll As List(Of Transaction) = labApi.GetTransactions()
        Assert.True(lstAll.Count > 10)
        Assert.Equal(lstAll.Count, lstAll.Select(Function(t) t.TransactionID).Distinct().Count())
        Assert.Empty(lstIds.Except(lstAll.Select(Function(t) t.TransactionID)))
    End Sub

    <Fact>
    Public Sub GetTransactions_Filter_KeepsOnlyMatches()
        Dim labApi As LoyaltyApiProduction = Open()
        Dim tPending As Transaction = labApi.BeginPayWithPoints(1D)
        Dim tAccepted As Transaction = labApi.BeginPayWithPoints(2D)
        m_siServer.Scan(tAccepted.Token)
        labApi.BeginPayWithCash(2D)

        Dim lstFound As List(Of Transaction) = labApi.GetTransactions(New Filter With {
            .TransactionType = TransactionFilterTypeEnum.PayWithPoints, .TransactionStatus = TransactionFilterStatusEnum.Complete,
            .StartTimestamp = Date.Now.AddMinutes(-5)})
        Assert.Contains(lstFound, Function(t) t.TransactionID = tAccepted.TransactionID)
        Assert.DoesNotContain(lstFound, Function(t) t.TransactionID = tPending.TransactionID)
        Assert.All(lstFound, Sub(t)
                                 Assert.Equal(TransactionTypeEnum.PayWithPoints, t.TransactionType)
                                 Assert.Equal(TransactionStatusEnum.Complete, t.TransactionStatus)
                             End Sub)
        ' An end before every order finds none.
        Assert.Empty(labApi.GetTransactions(New Filter With {.EndTimestamp = Date.Now.AddHours(-1)}))
    End Sub

    <Fact>
    Public Sub OpenSession_WrongPassword_ThrowsLoyaltyExceptionFromErrorBody()
        Dim labApi As New LoyaltyApiProduction
        ' Without a PIN the two-argument OpenSession is used; ErrorCode and Errors come from the
        ' server's error body.
        Dim leError As LoyaltyException = Assert.Throws(Of LoyaltyException)(Sub() labApi.OpenSession(StandIn.Email, "wrong"))
        Assert.Equal("invalid_credentials", leError.ErrorCode)
        Assert.Equal({"Invalid email or password."}, leError.Errors)
        ' A failed open leaves no session behind.
        Assert.False(labApi.IsSessionOpen)
    End Sub

    <Fact>
    Public Sub OrderErrors_ThrowLoyaltyException()
        Dim labApi As LoyaltyApiProduction = Open()
        ' An amount far above the store's balance is refused with insufficient_balance, and a
        ' scanned order can no longer be cancelled.
        Assert.Equal("insufficient_balance", Assert.Throws(Of LoyaltyException)(Sub() labApi.BeginPayWithCash(10000000D)).ErrorCode)
        Dim tTransaction As Transaction = labApi.BeginPayWithPoints(4D)
        m_siServer.Scan(tTransaction.Token)
        Assert.Equal("invalid_state", Assert.Throws(Of LoyaltyException)(Sub() labApi.CancelTransaction(tTransaction.TransactionID)).ErrorCode)
    End Sub
    <Fact>
    Public Async Function AsyncCalls_RunEveryJob() As Task
        Dim labApi As New LoyaltyApiProduction
        Await Assert.ThrowsAsync(Of LoyaltyException)(Function() labApi.OpenSessionAsync(StandIn.Email, "wrong"))
        Await labApi.OpenSessionAsync(StandIn.Email, StandIn.Password, StandIn.Pin)
        Assert.True(Await labApi.VerifyPinCodeAsync(StandIn.Pin))
        Assert.False(Await labApi.VerifyPinCodeAsync("0000"))

        Dim tSale As Transaction = Await labApi.BeginPayWithCashAsync(5D)
        m_siServer.Scan(tSale.Token)
        ' decBefore is read after the scan but before the refresh, because StoreBalance does not
        ' yet show the scan; the refresh then takes off the 5 earned.
        Dim decBefore As Decimal = labApi.StoreBalance
        Await labApi.UpdateStoreBalanceAsync()
        Assert.Equal(decBefore - 5D, labApi.StoreBalance)
        Assert.Equal(TransactionStatusEnum.Complete, Await labApi.GetTransactionStausAsync(tSale))
        Assert.Equal(TransactionTypeEnum.Refund, (Await labApi.BeginRefundAsync(-5D, tSale.TransactionID)).TransactionType)

        Dim tPay As Transaction = Await labApi.BeginPayWithPointsAsync(2D)
        Await labApi.CancelTransactionAsync(tPay.TransactionID)
        Assert.Contains(Await labApi.GetTransactionsASync(), Function(t) t.TransactionID = tPay.TransactionID AndAlso t.TransactionStatus = TransactionStatusEnum.Cancelled)
        ' Filtering by PayWithCash must leave out the pay-with-points order that the unfiltered
        ' list holds.
        Assert.DoesNotContain(Await labApi.GetTransactionsASync(New Filter With {.TransactionType = TransactionFilterTypeEnum.PayWithCash}), Function(t) t.TransactionID = tPay.TransactionID)

        Await labApi.CloseSessionAsync()
        Assert.False(labApi.IsSessionOpen)
    End Function
End Class

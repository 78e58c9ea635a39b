Imports Valtatia.EberApi
Imports Valtatia.EberApi.Models

''' <summary>
''' Each job of EberIntegration against the stand-in, which starts with the members and rewards of
''' stubs/Eber/eber-data.json: Ava (1001, ava@example.com, 500 points) and Ben (1002, phone only,
''' 40 points); rewards 11 ($5 off, 100 points) and 13 (free coffee, 80 points). Points are
''' compared before and after, since the tests share one stand-in.
''' </summary>
Public Class EberIntegrationTests
    Implements IClassFixture(Of EberStandIn)

    ''' <summary>
    ''' QR code that the stub maps to member 1001. The companion constant does the same for member
    ''' 1002.
    ''' </summary>
    Private Const AVA_QR As String = "AVAQRCODEABCDEFGHIJKLMNOPQRSTUVWXYZ01001"

    Private Const BEN_QR As String = "BENQRCODEABCDEFGHIJKLMNOPQRSTUVWXYZ01002"

    ''' <summary>
    ''' Reads a member's balance by QR code; Single makes the test fail if the member has more than
    ''' one points entry.
    ''' </summary>
    Private Shared Async Function PointsOf(strQrCode As String) As Task(Of Integer)
        Return (Await EberIntegration.GetUserInfoAsync(strQrCode:=strQrCode)).Points.Single().Points
    End Function

    <Fact>
    Public Async Function IdentifiesMemberByQrCode() As Task
        ' Only the fourth positional argument, the QR code, is given, so the member is identified
        ' by QR code alone.
        Dim user As UserInfo = Await EberIntegration.GetUserInfoAsync(Nothing, Nothing, Nothing, AVA_QR, Nothing)

        Assert.Equal(1001, user.ID)
        Assert.Equal("ava@example.com", user.Email)
        ' CreatedAt is converted to UTC before its date is taken, so the check does not depend on
        ' the machine's time zone.
        Assert.Equal(New Date(2023, 1, 10), user.CreatedAt.ToUniversalTime().Date)
    End Function

    <Fact>
    Public Async Function UnknownMemberGivesTheServersErrorAsEberException() As Task
        ' The server's error text must come through unchanged as the EberException message.
        Dim ex = Await Assert.ThrowsAsync(Of EberException)(Function() EberIntegration.GetUserInfoAsync(Nothing, Nothing, "nobody@example.com", Nothing, Nothing))

        Assert.Equal("User not found.", ex.Message)
    End Function

    <Fact>
    Public Async Function IssuesPointsForASaleWithItsItems() As Task
        Dim intBefore As Integer = Await PointsOf(BEN_QR)
        Dim items As New List(Of SaleItem) From {New SaleItem("Tea", 7.5D, 2, 3.75D, "TEA", "Drinks")}

        ' Identifies the member by phone and country. An amount of 12.80 must add 12 points, as
        ' checked below.
        Dim intTransactionID As Integer = Await EberIntegration.IssuePointsAsync(Nothing, "0498765432", "AU", Nothing, 12.8D, Nothing, Nothing, "S-1", Nothing, Nothing, Nothing, items)

        Assert.True(intTransactionID > 0)
        Assert.Equal(intBefore + 12, Await PointsOf(BEN_QR))
    End Function

    <Fact>
    Public Async Function RedeemsARewardForPoints() As Task
        Dim intBefore As Integer = Await PointsOf(AVA_QR)

        ' Synchronous redemption of reward 11, which costs 100 points and gives a redeem amount of
        ' 5.
        Dim issued As IssuedReward = EberIntegration.RedeemReward(1001, 11, 1, "STORE1", "OP1", 42)

        Assert.False(String.IsNullOrEmpty(issued.Hash))
        Assert.Equal(5D, issued.Reward.RedeemAmount.Value)
        Assert.Equal(intBefore - 100, Await PointsOf(AVA_QR))
    End Function

    <Fact>
    Public Async Function ListsAvailableRewardsAndFindsOneByHash() As Task
        Dim issued As IssuedReward = Await EberIntegration.RedeemRewardAsync(1001, 13, 1, "STORE1", "OP1", 43)

        Dim available As AvailableRewards = Await EberIntegration.GetAvailableRewardsAsync(1001)
        Dim found As IssuedReward = Await EberIntegration.GetIssuedRewardAsync(1001, issued.Hash)

        ' The just-redeemed reward must appear in the available list and also be found on its own
        ' by its hash.
        Assert.Contains(available.IssuedRewards, Function(r) r.Hash = issued.Hash)
        Assert.Equal(issued.ID, found.ID)
        Assert.Equal("COFFEE", found.Reward.RedeemSKU)
    End Function

    <Fact>
    Public Async Function UsesAnIssuedRewardOnce() As Task
        Dim issued As IssuedReward = EberIntegration.RedeemReward(1001, 13, 1, "STORE1", "OP1", 44)

        ' Using the reward returns the same issued reward. After that it is gone from the
        ' available list, and a second use throws EberException.
        Dim used As IssuedReward = Await EberIntegration.UseIssuedRewardAsync(issued.ID, issued.Hash, "STORE1", "OP1")

        Assert.Equal(issued.ID, used.ID)
        Assert.DoesNotContain(EberIntegration.GetAvailableRewards(1001).IssuedRewards, Function(r) r.Hash = issued.Hash)
        Assert.Throws(Of EberException)(Function() EberIntegration.UseIssuedReward(issued.ID, issued.Hash, "STORE1", "OP1"))
    End Function

    <Fact>
    Public Async Function ListsPointTransactionsAndVoidsOne() As Task
        Dim intBefore As Integer = Await PointsOf(AVA_QR)
        ' Issues points by email with named arguments only; an amount of 30 must give 30 points.
        Dim intTransactionID As Integer = EberIntegration.IssuePoints("ava@example.com", decAmount:=30D, strTransactionNo:="S-2")

        Dim listed As List(Of PointsTransaction) = EberIntegration.GetPointTransactions(1001, Date.Today, Date.Today)
        ' Voiding restores the balance read before the issue. A second void of the same
        ' transaction must throw.
        EberIntegration.VoidPointTransaction(intTransactionID)

        Assert.Equal(30, listed.Single(Function(t) t.ID = intTransactionID).Points)
        Assert.Equal(intBefore, Await PointsOf(AVA_QR))
        Await Assert.ThrowsAsync(Of EberException)(Function() EberIntegration.VoidPointTransactionAsync(intTransactionID))
    End Function

End Class

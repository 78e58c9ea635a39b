Imports System.Net
Imports System.Net.Sockets
Imports System.ServiceModel
Imports GalneVan.PCSWebService

''' <summary>
''' Drives GalneVan's PCSWebService client, bound as GiftCard and clsPcsProductQuery bind it, against stubs/PcsWebService.
''' </summary>
Public Class PcsWebServiceTests
    Implements IDisposable

    Private Const Password As String = "head-office-secret"
    Private ReadOnly m_pProcess As Process
    ''' <summary>
    ''' Temporary product list that the server process reads when it starts; Dispose deletes it.
    ''' </summary>
    Private ReadOnly m_strProducts As String = IO.Path.GetTempFileName()
    Private ReadOnly m_wsClient As PCSWebServicesSoapClient

    Public Sub New()
        ' A single tab-separated product line; ProductQueriedAtAnotherSite reads back its code,
        ' description, weight flag, price 33 and weight 12.345, so the field order matters.
        IO.File.WriteAllText(m_strProducts, "BEEF1" & vbTab & "Rump steak" & vbTab & "true" & vbTab & "30" & vbTab & "33" & vbTab & "18.5" & vbTab & "true" & vbTab & "0" & vbTab & "12.345" & vbLf)
        ' Listening on port 0 lets the OS pick a free port, which is released at once so the
        ' server process can bind it.
        Dim tlFree As New TcpListener(IPAddress.Loopback, 0)
        tlFree.Start()
        Dim intPort As Integer = CType(tlFree.LocalEndpoint, IPEndPoint).Port
        tlFree.Stop()
        Dim strExe As String = IO.Path.Combine(IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location), "PcsWebService.exe")
        m_pProcess = Process.Start(New ProcessStartInfo("mono", $"""{strExe}"" {intPort} {Password} ""{m_strProducts}""") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' The stand-in prints one line once it listens.
        m_pProcess.StandardOutput.ReadLine()
        ' Plain HTTP to the chosen port; the ReadLine above must return first so the server is
        ' listening before Open.
        m_wsClient = New PCSWebServicesSoapClient(New BasicHttpBinding With {.Name = "PCSWebServicesSoap"}, New EndpointAddress($"http://127.0.0.1:{intPort}/"))
        m_wsClient.Open()
    End Sub

    ''' <summary>The auth key as GiftCard.GetAuth makes it: from the head office's clock and the site password.</summary>
    Private Function Auth(Optional strPassword As String = Password) As String
        ' A new key is made for each call from the server's current time, so requests use its
        ' clock rather than the local one.
        Return Security.GenerateAuth(m_wsClient.GetDateTime(), strPassword)
    End Function

    <Fact>
    Public Sub GiftCardSoldToppedUpPaidWithAndChecked()
        ' A newly created card is inactive until ActivateGiftCard.
        Dim rgcCard = m_wsClient.CreateGiftCardWithExpiry(Auth(), "GC-1001", 50D, "Shop 1", New Date(2031, 6, 30))
        Assert.False(rgcCard.Active)
        rgcCard = m_wsClient.ActivateGiftCard(Auth(), rgcCard.GiftCardID, "Shop 1")
        Assert.True(rgcCard.Active)
        Assert.Equal(50D, rgcCard.CurrentValue)
        m_wsClient.AddValueToGiftCard(Auth(), rgcCard.GiftCardID, 20D, "Shop 1")
        ' Balance trace: 50 initial + 20 top-up − 64.5 spent = 5.5, while InitialValue stays 50.
        m_wsClient.DeductValueFromGiftCard(Auth(), rgcCard.GiftCardID, 64.5D, "Shop 2")

        Dim rgcChecked = m_wsClient.QueryGiftCardByCode(Auth(), "GC-1001")
        Assert.Equal(rgcCard.GiftCardID, rgcChecked.GiftCardID)
        Assert.Equal(5.5D, rgcChecked.CurrentValue)
        Assert.Equal(50D, rgcChecked.InitialValue)
        Assert.Equal(New Date(2031, 6, 30), rgcChecked.Expiry.Value)
        ' Passing Nothing clears the expiry.
        Assert.Null(m_wsClient.SetGiftCardExpiry(Auth(), rgcCard.GiftCardID, Nothing).Expiry)
    End Sub

    <Fact>
    Public Sub GiftCardRefusalsComeBackAsFaults()
        Dim rgcCard = m_wsClient.CreateGiftCardWithExpiry(Auth(), "GC-2002", 10D, "Shop 1", Nothing)
        ' Runs an action, asserts it throws FaultException and returns the message, so each
        ' refusal is matched by a fragment of its text.
        Dim fnFault = Function(a As Action) Assert.Throws(Of FaultException)(a).Message
        Assert.Contains("has not been activated", fnFault(Sub() m_wsClient.DeductValueFromGiftCard(Auth(), rgcCard.GiftCardID, 1D, "Shop 1")))
        m_wsClient.ActivateGiftCard(Auth(), rgcCard.GiftCardID, "Shop 1")
        Assert.Contains("already active", fnFault(Sub() m_wsClient.ActivateGiftCard(Auth(), rgcCard.GiftCardID, "Shop 1")))
        Assert.Contains("already exists", fnFault(Sub() m_wsClient.CreateGiftCardWithExpiry(Auth(), "GC-2002", 10D, "Shop 1", Nothing)))
        ' 10.01 is one cent over the 10 on the card.
        Assert.Contains("Insufficient funds", fnFault(Sub() m_wsClient.DeductValueFromGiftCard(Auth(), rgcCard.GiftCardID, 10.01D, "Shop 1")))
        Assert.Contains("not found", fnFault(Sub() m_wsClient.QueryGiftCardByCode(Auth(), "GC-9999")))
        ' A key made with the wrong password is refused.
        Assert.Contains("Authentication failed", fnFault(Sub() m_wsClient.QueryGiftCardByID(Auth("wrong"), rgcCard.GiftCardID)))
        ' None of the refused calls changed the balance.
        Assert.Equal(10D, m_wsClient.QueryGiftCardByID(Auth(), rgcCard.GiftCardID).CurrentValue)
    End Sub

    <Fact>
    Public Sub ProductQueriedAtAnotherSite()
        ' The lower-case code still finds BEEF1, so the lookup ignores case; an unknown code
        ' returns Nothing rather than a fault.
        Dim slLevel As StockLevel = m_wsClient.QueryProduct("beef1")
        Assert.Equal("BEEF1", slLevel.ProductCode)
        Assert.Equal("Rump steak", slLevel.Description)
        Assert.True(slLevel.WeightBased)
        Assert.Equal(33D, slLevel.PriceIncTax)
        Assert.Equal(12.345D, slLevel.Weight)
        Assert.Null(m_wsClient.QueryProduct("LAMB9"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The client is closed before the server process is killed.
        CType(m_wsClient, IDisposable).Dispose()
        If Not m_pProcess.HasExited Then m_pProcess.Kill()
        m_pProcess.Dispose()
        IO.File.Delete(m_strProducts)
    End Sub
End Class

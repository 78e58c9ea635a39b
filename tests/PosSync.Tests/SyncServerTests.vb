Imports System.Collections.Concurrent
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports Valtatia.PosSync.Server

''' <summary>
''' The sync server host on a free local port with two tills, T1 and T2, talking to it through
''' PosSyncClient as GalneVan does.
''' </summary>
Public Class SyncServerTests
    Implements IDisposable

    ''' <summary>
    ''' Field initialisers run in order: the port is chosen, the host listens on it, then both tills
    ''' connect, so these declarations must stay in this order.
    ''' </summary>
    Private ReadOnly m_intPort As Integer = FreePort()
    Private ReadOnly m_pshHost As New PosSyncHost(m_intPort)
    Private ReadOnly m_pscT1 As PosSyncClient = Connect("T1")
    Private ReadOnly m_pscT2 As PosSyncClient = Connect("T2")

    ' What each till was asked or told; a handler denies when its till's flag is set.
    Private ReadOnly m_bcUnloadsAtT1 As New BlockingCollection(Of Long)
    Private ReadOnly m_bcLogOutsAtT1 As New BlockingCollection(Of Integer)
    Private ReadOnly m_bcBroadcastsAtT2 As New BlockingCollection(Of ServerBroadcastUserUpdatedEventArgs)
    ''' <summary>
    ''' Set by a test before the request that should be denied; the handlers copy it into
    ''' RequestDenied.
    ''' </summary>
    Private m_blnT1Refuses As Boolean

    Public Sub New()
        ' The handlers record every request T1 receives so tests can check whether, and for what,
        ' the server asked T1.
        AddHandler m_pscT1.ServerRequestUnloadSale, Sub(s, e)
                                                         m_bcUnloadsAtT1.Add(e.SaleID)
                                                         e.RequestDenied = m_blnT1Refuses
                                                     End Sub
        AddHandler m_pscT1.ServerRequestLogOutOperator, Sub(s, e)
                                                             m_bcLogOutsAtT1.Add(e.OperatorCode)
                                                             e.RequestDenied = m_blnT1Refuses
                                                         End Sub
        AddHandler m_pscT2.ServerBroadcastUserUpdated, Sub(s, e) m_bcBroadcastsAtT2.Add(e)
    End Sub

    ''' <summary>
    ''' Gives a port the OS has just reported free; also used for a port with no listener.
    ''' </summary>
    Private Shared Function FreePort() As Integer
        Dim tlProbe As New TcpListener(IPAddress.Loopback, 0)
        tlProbe.Start()
        FreePort = CType(tlProbe.LocalEndpoint, IPEndPoint).Port
        tlProbe.Stop()
    End Function

    Private Function Connect(strTerminal As String) As PosSyncClient
        Dim pscClient As New PosSyncClient("127.0.0.1", m_intPort)
        pscClient.Connect(strTerminal, New Version(2023, 7, 1001, 0))
        Return pscClient
    End Function

    ''' <summary>The first broadcast to reach T2 that fits; earlier ones are passed over.</summary>
    Private Function NextBroadcast(fnFits As Func(Of ServerBroadcastUserUpdatedEventArgs, Boolean)) As ServerBroadcastUserUpdatedEventArgs
        ' Other broadcasts may arrive first, so they are taken and dropped until one fits; each
        ' wait is at most five seconds, failing the test if nothing arrives.
        Dim e As ServerBroadcastUserUpdatedEventArgs = Nothing
        Do
            Assert.True(m_bcBroadcastsAtT2.TryTake(e, 5000), "no broadcast reached T2")
        Loop Until fnFits(e)
        Return e
    End Function

    ''' <summary>Retries an ownership request while the server has not yet seen a till go.</summary>
    Private Function TakeWithin(pscClient As PosSyncClient, lngSaleID As Long) As Boolean
        ' Retries RequestSaleOwnership until it returns True or five seconds pass.
        Return SpinWait.SpinUntil(Function() pscClient.RequestSaleOwnership(lngSaleID), 5000)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Both tills are disposed before the host.
        m_pscT1.Dispose()
        m_pscT2.Dispose()
        m_pshHost.Dispose()
    End Sub

    <Fact>
    Public Sub TillConnectsAndPings()
        Assert.True(m_pscT1.Ping())
        Assert.True(m_pscT2.Ping())
    End Sub

    <Fact>
    Public Sub TillWithTwoPartVersionConnects()
        Using pscT3 As New PosSyncClient("127.0.0.1", m_intPort)
            pscT3.Connect("T3", New Version(2, 9))
            Assert.True(pscT3.Ping())
        End Using
    End Sub

    <Fact>
    Public Sub TillReconnectsRightAfterDisconnecting()
        ' Five quick disconnect and reconnect cycles under the same terminal name, each checked
        ' with a Ping.
        For intI As Integer = 1 To 5
            m_pscT1.Disconnect()
            m_pscT1.Connect("T1", New Version(2023, 7, 1001, 0))
            Assert.True(m_pscT1.Ping())
        Next
    End Sub

    <Fact>
    Public Sub SaleOwnedElsewhereIsUnloadedThereBeforeItIsGranted()
        m_pscT1.NotifySaleCreated(100)
        Assert.True(m_pscT1.RequestSaleOwnership(100))
        ' The first owner gets the sale without any unload request.
        Assert.Equal(0, m_bcUnloadsAtT1.Count)

        Assert.True(m_pscT2.RequestSaleOwnership(100))
        ' Take blocks until T1's handler records the unload, showing the server asked T1 before
        ' granting T2.
        Assert.Equal(100L, m_bcUnloadsAtT1.Take())

        ' T2 owns it now, so T1 may not take it into tender.
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() m_pscT1.NotifySaleInTender(100, True))
        ' The refusal is an error from the server, not a lost connection.
        Assert.IsNotType(Of PosSyncDisconnectedException)(ex)
        m_pscT2.NotifySaleInTender(100, True)
        ' The owner may take the sale into tender, and T1 may still report it leaving tender
        ' without error.
        m_pscT1.NotifySaleInTender(100, False)
    End Sub

    <Fact>
    Public Sub SaleIsDeniedWhileItsOwnerRefusesToUnloadIt()
        ' Reporting the sale in tender makes T1 its owner without NotifySaleCreated.
        m_pscT1.NotifySaleInTender(101, True)
        m_blnT1Refuses = True
        ' With T1 refusing, T2 is denied; T1 was still asked, and its connection stays usable.
        Assert.False(m_pscT2.RequestSaleOwnership(101))
        Assert.Equal(101L, m_bcUnloadsAtT1.Take())
        Assert.True(m_pscT1.Ping())
    End Sub

    <Fact>
    Public Sub UnloadedCompletedAndDeletedSalesAreFreeForAnotherTill()
        m_pscT1.NotifySaleCreated(1)
        m_pscT1.NotifySaleCreated(2)
        m_pscT1.NotifySaleCreated(3)
        m_pscT1.NotifySaleUnloaded(1)
        m_pscT1.NotifySaleCompleted(2)
        m_pscT1.NotifySaleDeleted(3)
        ' Refusal is turned on so any request to T1 would deny; T2 getting all three sales shows
        ' the server never asked.
        m_blnT1Refuses = True

        Assert.True(m_pscT2.RequestSaleOwnership(1))
        Assert.True(m_pscT2.RequestSaleOwnership(2))
        Assert.True(m_pscT2.RequestSaleOwnership(3))
        Assert.Equal(0, m_bcUnloadsAtT1.Count)
    End Sub

    <Fact>
    Public Sub OperatorLoggingOnElsewhereIsLoggedOutAndBringsTheirSale()
        Assert.True(m_pscT1.RequestOperatorLogOn(7).Success)
        m_pscT1.NotifySaleCreated(300)
        m_pscT1.NotifyOperatorUpdated(7, "T1", 300, 12.5D, False)

        Dim plorResult As PosOperatorLogOnResult = m_pscT2.RequestOperatorLogOn(7)
        Assert.True(plorResult.Success)
        ' The result carries the sale the operator had at T1, here 300.
        Assert.Equal(300L, plorResult.SaleID)
        ' The server asked T1 to log the operator out before granting the logon.
        Assert.Equal(7, m_bcLogOutsAtT1.Take())

        ' The sale went with the operator, so T1 is not asked to unload it.
        m_blnT1Refuses = True
        Assert.True(m_pscT2.RequestSaleOwnership(300))
    End Sub

    <Fact>
    Public Sub OperatorLogOnIsDeniedWhileTheOtherTillRefuses()
        Assert.True(m_pscT1.RequestOperatorLogOn(8).Success)
        m_blnT1Refuses = True
        Dim plorResult As PosOperatorLogOnResult = m_pscT2.RequestOperatorLogOn(8)
        Assert.False(plorResult.Success)
        ' A denied logon carries no sale.
        Assert.Null(plorResult.SaleID)

        ' Once logged off at T1, the operator logs on at T2 without T1 being asked.
        m_pscT1.NotifyOperatorLoggedOff(8)
        Assert.True(m_pscT2.RequestOperatorLogOn(8).Success)
        ' The count stays at 1: only the first, refused request reached T1.
        Assert.Equal(1, m_bcLogOutsAtT1.Count)
    End Sub

    <Fact>
    Public Sub OperatorUpdateIsBroadcastAndListedInTheStatuses()
        m_pscT1.NotifyOperatorUpdated(9, "T1", 400, 99.95D, True)
        ' Takes the first broadcast, whatever it is.
        Dim e As ServerBroadcastUserUpdatedEventArgs = NextBroadcast(Function(b) True)
        Assert.Equal(Tuple.Create(9, "T1", CType(400L, Long?), CType(99.95D, Decimal?), CType(True, Boolean?)),
                     Tuple.Create(e.OperatorCode, e.Terminal, e.SaleID, e.Total, e.InTender))

        ' An update with no terminal, sale, total or tender still lists the operator, with those
        ' fields null.
        m_pscT1.NotifyOperatorUpdated(10, Nothing, Nothing, Nothing, Nothing)
        Dim lstStatuses As List(Of OperatorStatus) = m_pscT2.RequestOperatorStatuses()
        ' The statuses are sorted before comparing because their order is not relied on; only 9
        ' and 10 appear since xUnit makes a new class instance, and so a new host, for each test.
        Assert.Equal({9, 10}, lstStatuses.Select(Function(os) os.OperatorCode).OrderBy(Function(i) i))
        Dim os9 As OperatorStatus = lstStatuses.Single(Function(os) os.OperatorCode = 9)
        Assert.Equal(Tuple.Create("T1", CType(400L, Long?), CType(99.95D, Decimal?), CType(True, Boolean?)),
                     Tuple.Create(os9.Terminal, os9.SaleID, os9.Total, os9.InTender))
        Dim os10 As OperatorStatus = lstStatuses.Single(Function(os) os.OperatorCode = 10)
        Assert.Null(os10.Terminal)
        Assert.Null(os10.SaleID)
    End Sub

    <Fact>
    Public Sub DroppedTillGivesUpItsSalesAndOperators()
        Dim blnLost As Boolean
        ' Set once T1's client notices that the socket has gone.
        AddHandler m_pscT1.ConnectionLost, Sub(s, a) blnLost = True
        Assert.True(m_pscT1.RequestOperatorLogOn(11).Success)
        m_pscT1.NotifySaleCreated(500)
        m_pscT1.NotifyOperatorUpdated(11, "T1", 500, 5D, False)

        ' Cut T1's socket without saying goodbye.
        Dim fiStream = GetType(PosSyncClient).GetField("m_nsStream", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        ' Closing the private stream drops the socket without any goodbye message.
        CType(fiStream.GetValue(m_pscT1), NetworkStream).Close()

        ' The server announces the freed operator with no terminal, and the broadcast still
        ' carries sale 500.
        Dim e As ServerBroadcastUserUpdatedEventArgs = NextBroadcast(Function(b) b.Terminal Is Nothing)
        Assert.Equal(Tuple.Create(11, CType(500L, Long?)), Tuple.Create(e.OperatorCode, e.SaleID))

        ' Both the operator and the sale are free, so the operator picks the sale up at T2.
        Assert.Equal(500L, m_pscT2.RequestOperatorLogOn(11).SaleID)
        ' T1 is not asked to log the operator out, since the server had already freed them.
        Assert.Equal(0, m_bcLogOutsAtT1.Count)
        Assert.True(SpinWait.SpinUntil(Function() blnLost, 5000))
    End Sub

    <Fact>
    Public Sub DisconnectedTillGivesUpItsSalesAndCanNoLongerPing()
        m_pscT1.NotifySaleCreated(600)
        m_pscT1.Disconnect()
        ' After Disconnect, Ping returns False while other calls throw
        ' PosSyncDisconnectedException.
        Assert.False(m_pscT1.Ping())
        Assert.Throws(Of PosSyncDisconnectedException)(Sub() m_pscT1.NotifySaleCreated(601))
        ' The server may not have handled the disconnect yet, hence the retry.
        Assert.True(TakeWithin(m_pscT2, 600))
        Assert.Equal(0, m_bcUnloadsAtT1.Count)
    End Sub

    <Fact>
    Public Sub ConnectingWhereNoServerListensFails()
        ' A port that has just been freed has no listener, so Connect fails with
        ' PosSyncConnectionFailedException.
        Dim pscClient As New PosSyncClient("127.0.0.1", FreePort())
        Assert.Throws(Of PosSyncConnectionFailedException)(Sub() pscClient.Connect("T3", New Version(1, 0, 0, 0)))
    End Sub
End Class

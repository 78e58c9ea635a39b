Imports System.Net
Imports System.Threading

''' <summary>Encapsulates POS-to-POS communications.</summary>
Public Class PosComms
    Implements IDisposable

    ''' <summary>Heartbeat timeout in seconds.</summary>
    Private Const HEARTBEAT_TIMEOUT_SECONDS As Integer = 15
    ''' <summary>Heartbeat period in seconds.</summary>
    Private Const HEARTBEAT_PERIOD As Integer = 5
    ''' <summary>Duplicate sequence numbers will be dropped if they are lower than the last known sequence
    ''' number, minus this threshold.</summary>
    Private Const SEQUENCE_ACCEPT_RANGE As UInteger = 5

    ''' <summary>Raised when a peer comes online.</summary>
    Public Event PeerOnline(ByVal sender As Object, ByVal e As PosPeerEventArgs)
    ''' <summary>Raised when a peer goes offline.</summary>
    Public Event PeerOffline(ByVal sender As Object, ByVal e As PosPeerEventArgs)
    ''' <summary>Raised when a peer is updated.</summary>
    Public Event PeerUpdated(ByVal sender As Object, ByVal e As PosPeerEventArgs)
    ''' <summary>Raised when a peer reports a sale change.</summary>
    Public Event SaleUpdated(ByVal sender As Object, ByVal e As PosPeerEventArgs)

    ''' <summary>Types of packet that can be transmitted or received.</summary>
    Private Enum PacketTypes As Byte
        ''' <summary>Sent when a new POS comes online.</summary>
        SignOn = 0
        ''' <summary>Sent when a POS shuts down.</summary>
        SignOff = 1
        ''' <summary>Sent regularly to indicate that a POS is online and what it is doing.</summary>
        CurrentStatus = 2
        ''' <summary>Sent when a sale is changed.</summary>
        SaleUpdated = 3
    End Enum

    ''' <summary>Object that encapsulates an incoming or outgoing message.</summary>
    Private Class StatusPacket
        Public Property ClientID As Guid
        Public Property SequenceNumber As UInteger
        Public Property PacketType As PacketTypes
        Public Property TerminalName As String
        Public Property Version As Version
        Public Property UserID As Integer?
        Public Property SaleID As Long?
        Public Property InTender As Boolean

        ''' <summary>Creates a new instance of <see cref="PosComms.StatusPacket"></see>.</summary>
        Private Sub New()
        End Sub

        ''' <summary>Creates a new instance of <see cref="PosComms.StatusPacket"></see> to send a
        ''' sign-off packet.</summary>
        Public Sub New(ByVal gClientID As Guid, ByVal intSequenceNumber As UInteger, ByVal bytPacketType As PacketTypes)
            Me.ClientID = gClientID
            Me.SequenceNumber = intSequenceNumber
            Me.PacketType = bytPacketType
        End Sub

        ''' <summary>Creates a new instance of <see cref="PosComms.StatusPacket"></see>.</summary>
        Public Sub New(ByVal gClientID As Guid, ByVal intSequenceNumber As UInteger, ByVal bytPacketType As PacketTypes, ByVal strTerminalName As String, ByVal vVersion As Version, ByVal intUserID As Integer?, ByVal lngSaleID As Long?, ByVal blnInTender As Boolean)
            Me.ClientID = gClientID
            Me.SequenceNumber = intSequenceNumber
            Me.PacketType = bytPacketType
            Me.TerminalName = strTerminalName
            Me.Version = vVersion
            Me.UserID = intUserID
            ' The Long sale ID is kept as Long here and written as Long.
            Me.SaleID = lngSaleID
            Me.InTender = blnInTender
        End Sub

        ''' <summary>Deserialises a status packet.</summary>
        Public Shared Function Deserialize(ByVal pcdData As PosCommsData) As StatusPacket
            ' Used only by Deserialize, which fills every property read from the data.
            Dim spThis As New StatusPacket

            spThis.ClientID = pcdData.ReadGuid
            spThis.SequenceNumber = pcdData.ReadUInteger
            ' A byte outside PacketTypes is kept as it is. ProcessPacket has no case for it, so
            ' such a packet only advances the sequence number.
            spThis.PacketType = pcdData.ReadByte

            ' This field order and the SignOff condition must match Serialize exactly. Sign-off
            ' packets carry only the client ID, sequence number and type.
            If spThis.PacketType <> PacketTypes.SignOff Then
                spThis.TerminalName = pcdData.ReadString
                spThis.Version = pcdData.ReadVersion
                spThis.UserID = pcdData.ReadIntegerNullable
                spThis.SaleID = pcdData.ReadLongNullable
                spThis.InTender = pcdData.ReadBoolean
            End If

            Return spThis
        End Function

        ''' <summary>Serialises the status packet.</summary>
        Public Sub Serialize(ByVal pcdData As PosCommsData)
            pcdData.WriteGuid(Me.ClientID)
            pcdData.WriteUInteger(Me.SequenceNumber)
            pcdData.WriteByte(Me.PacketType)

            ' Must match Deserialize field for field. Sign-off packets stop after the type byte.
            If Me.PacketType <> PacketTypes.SignOff Then
                pcdData.WriteString(Me.TerminalName)
                pcdData.WriteVersion(Me.Version)
                pcdData.WriteIntegerNullable(Me.UserID)
                ' On the wire the sale ID is a nullable Long, as the packet holds it.
                pcdData.WriteLongNullable(If(Me.SaleID Is Nothing, CType(Nothing, Long?), Me.SaleID))
                pcdData.WriteBoolean(Me.InTender)
            End If
        End Sub
    End Class

    ''' <summary>Multicast manager.</summary>
    Private WithEvents m_mmManager As MulticastManager
    ''' <summary>Synchronisation object for threading.</summary>
    Private m_objSyncRoot As New Object()
    ''' <summary>One more than the last sequence number transmitted on the outgoing link.</summary>
    Private m_intSequenceNumber As UInteger
    ''' <summary>Multicast endpoint.</summary>
    Private m_iepMulticast As IPEndPoint
    ''' <summary>Unique identifier of this POS instance.</summary>
    Private m_gClientID As Guid = Guid.NewGuid

    ''' <summary>Current sale ID.</summary>
    Private m_lngSaleID As Long?
    ''' <summary>Current user ID.</summary>
    Private m_intUserID As Integer?
    ''' <summary>Whether the POS is currently in a sale or not.</summary>
    Private m_blnInTender As Boolean

    ''' <summary>List of peers on the network.</summary>
    Private m_lstPeers As New List(Of PosPeer)

    ''' <summary>Time the previous <see cref="PacketTypes.CurrentStatus"></see> packet was sent.</summary>
    Private m_dtLastHeartbeatUtc As Date
    ''' <summary>Heartbeat timer.</summary>
    Private m_tHeartbeatTimer As System.Threading.Timer

    ''' <summary>Whether this object has been disposed.</summary>
    Private m_blnDisposed As Boolean

    Private _TerminalName As String
    Public ReadOnly Property TerminalName() As String
        Get
            Return _TerminalName
        End Get
    End Property

    Private _Version As Version
    Public ReadOnly Property Version() As Version
        Get
            Return _Version
        End Get
    End Property

    ''' <summary>Gets or sets the Multicast endpoint to use.</summary>
    Public Property MulticastEndpoint() As IPEndPoint
        Get
            Return Me.m_iepMulticast
        End Get
        Set(ByVal value As IPEndPoint)
            If Me.m_iepMulticast Is Nothing AndAlso value IsNot Nothing Then
                ' Multicast endpoint previously not set, now specified.  Open the multicast service.
                Me.m_iepMulticast = value
                Me.Open()
            ElseIf Me.m_iepMulticast IsNot Nothing AndAlso value Is Nothing Then
                ' Multicast endpoint previously set, now specified as nothing.  Close the multicast service.
                Me.m_iepMulticast = value
                Me.Close()
            ElseIf Me.m_iepMulticast IsNot Nothing AndAlso value IsNot Nothing Then
                ' Multicast endpoint previously set, now being updated.
                If Not Me.m_iepMulticast.Address.Equals(value.Address) OrElse Me.m_iepMulticast.Port <> value.Port Then
                    ' Endpoint address or port has changed.  Restart the multicast service.
                    Me.m_iepMulticast = value
                    Me.Close()
                    Me.Open()
                End If
            End If
        End Set
    End Property

    ''' <summary>Gets or sets the sale ID of the sale this POS is currently working with.</summary>
    Public Property SaleID() As Long?
        Get
            Return Me.m_lngSaleID
        End Get
        Set(ByVal value As Long?)
            ' A status packet is sent only on a real change, including null to value and value to
            ' null. Setting 5 when the ID is already 5 sends nothing.
            If value.HasValue <> Me.m_lngSaleID.HasValue OrElse (Me.m_lngSaleID.HasValue AndAlso value.Value <> Me.m_lngSaleID.Value) Then
                Me.m_lngSaleID = value
                Me.SendCurrentStatus()
            End If
        End Set
    End Property

    ''' <summary>Gets or sets the user ID of the user currently signed in to this POS.</summary>
    Public Property UserID() As Integer?
        Get
            Return Me.m_intUserID
        End Get
        Set(ByVal value As Integer?)
            If value.HasValue <> Me.m_intUserID.HasValue OrElse (Me.m_intUserID.HasValue AndAlso value.Value <> Me.m_intUserID.Value) Then
                Me.m_intUserID = value
                Me.SendCurrentStatus()
            End If
        End Set
    End Property

    ''' <summary>Gets or sets whether the POS is currently in a sale or not.</summary>
    Public Property InTender() As Boolean
        Get
            Return Me.m_blnInTender
        End Get
        Set(ByVal value As Boolean)
            If Me.m_blnInTender <> value Then
                Me.m_blnInTender = value
                Me.SendCurrentStatus()
            End If
        End Set
    End Property

    ''' <summary>Creates a new instance of <see cref="PosComms"></see>.</summary>
    Public Sub New(ByVal strName As String, ByVal vVersion As Version)
        Me._TerminalName = strName
        Me._Version = vVersion
    End Sub

    ''' <summary>Tells this class to send a <see cref="PacketTypes.SaleUpdated"></see> packet.</summary>
    Public Sub InformSaleUpdated()
        ' Before an endpoint is set there is no manager, so nothing is sent.
        If Me.m_mmManager IsNot Nothing Then
            Me.Send(PacketTypes.SaleUpdated)
        End If
    End Sub

    ''' <summary>Opens the comms system.</summary>
    Private Sub Open()
        If Me.m_iepMulticast IsNot Nothing Then
            ' Start the heartbeat.
            Me.m_dtLastHeartbeatUtc = Date.UtcNow
            ' The timer ticks every second, both for the timeout check and to decide when a
            ' heartbeat is due. It is not the heartbeat period itself.
            Me.m_tHeartbeatTimer = New System.Threading.Timer(New TimerCallback(AddressOf HeartbeatTimerCallback), Nothing, TimeSpan.FromSeconds(1), TimeSpan.FromSeconds(1))
            Me.m_mmManager = New MulticastManager(Me.m_iepMulticast)
            ' Broadcast a discovery message.
            Me.Send(PacketTypes.SignOn)
        End If
    End Sub

    ''' <summary>Closes the comms system.</summary>
    Private Sub [Close]()
        ' Say goodbye.
        If Me.m_mmManager IsNot Nothing Then
            Me.Send(PacketTypes.SignOff)
        End If
        ' Stop the heartbeat.
        If Me.m_tHeartbeatTimer IsNot Nothing Then
            Me.m_tHeartbeatTimer.Dispose()
            Me.m_tHeartbeatTimer = Nothing
        End If
        ' Stop the multicast client.
        If Me.m_mmManager IsNot Nothing Then
            Me.m_mmManager.Dispose()
            Me.m_mmManager = Nothing
        End If
    End Sub

    ''' <summary>Sends the current status of this POS.</summary>
    Private Sub SendCurrentStatus()
        ' Before an endpoint is set there is no manager, so nothing is sent.
        If Me.m_mmManager IsNot Nothing Then
            Me.Send(PacketTypes.CurrentStatus)
        End If
    End Sub

    ''' <summary>Broadcasts the specified packet type.</summary>
    Private Sub Send(ByVal bytPacketType As PacketTypes)
        ' One lock covers building, sending and incrementing, so two callers cannot send the same
        ' sequence number.
        SyncLock Me.m_objSyncRoot
            Dim bytPacketData() As Byte
            Dim spPacket As StatusPacket

            Using pcdData As New PosCommsData
                If bytPacketType <> PacketTypes.SignOff Then
                    spPacket = New StatusPacket(Me.m_gClientID, Me.m_intSequenceNumber, bytPacketType, Me.TerminalName, Me.Version, Me.m_intUserID, Me.m_lngSaleID, Me.m_blnInTender)
                Else
                    spPacket = New StatusPacket(Me.m_gClientID, Me.m_intSequenceNumber, bytPacketType)
                End If
                spPacket.Serialize(pcdData)
                bytPacketData = pcdData.GetPacket
            End Using

            ' Send the data.
            Me.m_mmManager.Send(bytPacketData)

            ' Increment the sequence number.
            If Me.m_intSequenceNumber < UInteger.MaxValue Then
                Me.m_intSequenceNumber += 1
            Else
                Me.m_intSequenceNumber = 0
            End If
        End SyncLock
    End Sub

    ''' <summary>Process an incoming packet.</summary>
    Private Sub m_mmManager_PacketReceived(ByVal sender As Object, ByVal e As MulticastManager.PacketReceivedEventArgs) Handles m_mmManager.PacketReceived
        Dim spPacket As StatusPacket
        Dim ppPeer As PosPeer

        Using pcdData As New PosCommsData(e.Data)
            spPacket = StatusPacket.Deserialize(pcdData)
        End Using

        ' Packets carrying this instance's own client ID are ignored, so a terminal never lists
        ' itself as a peer.
        If spPacket.ClientID <> Me.m_gClientID Then
            ' Any exception while handling the peer is swallowed and the packet is dropped.
            ' Deserialisation above is outside this Try.
            Try
                ' Received a packet from another client.  Find the peer and handle it.
                SyncLock Me.m_lstPeers
                    ' Try to find the peer object.
                    ppPeer = Nothing
                    For Each ppLoop In Me.m_lstPeers
                        If ppLoop.ClientID = spPacket.ClientID Then
                            ppPeer = ppLoop
                            Exit For
                        End If
                    Next
                    ' The first packet from an unknown client skips the sequence check. Its number
                    ' is passed to the new PosPeer instead.
                    If ppPeer IsNot Nothing Then
                        ' Found the peer in our list.
                        If Me.CheckSequenceNumber(ppPeer, spPacket.SequenceNumber) Then
                            ' Packet has not been processed by us before.  Process the packet.
                            Me.ProcessPacket(ppPeer, spPacket)
                        End If
                    Else
                        ' Not found in our list.  Create a new peer and add it.
                        Me.ProcessPacket(ppPeer, spPacket)
                    End If
                End SyncLock
            Catch
            End Try
        End If
    End Sub

    ''' <summary>Processes the specified incoming packet.</summary>
    Private Sub ProcessPacket(ByVal ppPeer As PosPeer, ByVal spPacket As StatusPacket)
        Select Case spPacket.PacketType
            Case PacketTypes.SignOn
                If ppPeer Is Nothing Then
                    ' Peer does not exist.  Add it.
                    Me.AddPeer(spPacket)
                    ' Replying at once lets the newcomer add this terminal without waiting for the
                    ' next heartbeat.
                    Me.SendCurrentStatus()
                Else
                    ' Already received a sign-on packet.  Update the status.
                    Me.UpdatePeer(ppPeer, spPacket)
                End If

            Case PacketTypes.SignOff
                ' A sign-off from a client not in the list is ignored.
                If ppPeer IsNot Nothing Then
                    Me.RemovePeer(ppPeer)
                End If

            Case PacketTypes.CurrentStatus
                If ppPeer Is Nothing Then
                    ' Peer does not exist.  Add it.
                    Me.AddPeer(spPacket)
                    Me.SendCurrentStatus()
                Else
                    ' Comes from a known peer.  Update the status.
                    Me.UpdatePeer(ppPeer, spPacket)
                End If

            Case PacketTypes.SaleUpdated
                If ppPeer Is Nothing Then
                    ' Peer does not exist.  Add it.
                    Me.AddPeer(spPacket)
                    Me.SendCurrentStatus()
                    ' AddPeer has just added the peer for this client ID, so GetPeer finds it
                    ' here.
                    RaiseEvent SaleUpdated(Me, New PosPeerEventArgs(Me.GetPeer(spPacket)))
                Else
                    ' Comes from a known peer.  Update the status.
                    Me.UpdatePeer(ppPeer, spPacket)
                    RaiseEvent SaleUpdated(Me, New PosPeerEventArgs(ppPeer))
                End If
        End Select
    End Sub

    ''' <summary>Retrieves the <see cref="PosPeer"></see> corresponding to the specified packet.</summary>
    Private Function GetPeer(ByVal spPacket As StatusPacket) As PosPeer
        Dim ppPeer As PosPeer = Nothing

        For Each ppLoop In Me.m_lstPeers
            If ppLoop.ClientID = spPacket.ClientID Then
                ppPeer = ppLoop
                Exit For
            End If
        Next

        Return ppPeer
    End Function

    ''' <summary>Adds the specified peer to the list of known peers.</summary>
    Private Sub AddPeer(ByVal spPacket As StatusPacket)
        Dim ppPeer As New PosPeer(spPacket.ClientID, spPacket.SequenceNumber, spPacket.TerminalName, spPacket.Version)
        ppPeer.UserID = spPacket.UserID
        ' Kept as Long? because PosPeer holds the sale ID as Long?.
        ppPeer.SaleID = If(spPacket.SaleID Is Nothing, CType(Nothing, Long?), CType(spPacket.SaleID, Long))
        ppPeer.InTender = spPacket.InTender
        ppPeer.LastSeenUtc = Date.UtcNow

        Me.m_lstPeers.Add(ppPeer)

        RaiseEvent PeerOnline(Me, New PosPeerEventArgs(ppPeer))
    End Sub

    ''' <summary>Updates the status of the specified POS according to the specified packet.</summary>
    Private Sub UpdatePeer(ByVal ppPeer As PosPeer, ByVal spPacket As StatusPacket)
        Dim blnChanged As Boolean
        Dim blnUserIDChanged As Boolean
        Dim blnSaleIDChanged As Boolean
        Dim blnInTenderChanged As Boolean

        If ppPeer.TerminalName <> spPacket.TerminalName Then
            ppPeer.TerminalName = spPacket.TerminalName
            blnChanged = True
        End If
        If ppPeer.Version <> spPacket.Version Then
            ppPeer.Version = spPacket.Version
            blnChanged = True
        End If

        ' A change counts when the ID appears, disappears, or both sides hold different values.
        If If(ppPeer.UserID Is Nothing, False, True) <> If(spPacket.UserID Is Nothing, False, True) OrElse (ppPeer.UserID IsNot Nothing AndAlso spPacket.UserID IsNot Nothing AndAlso ppPeer.UserID <> spPacket.UserID) Then
            ppPeer.UserID = spPacket.UserID
            blnUserIDChanged = True
            blnChanged = True
        End If
        If If(ppPeer.SaleID Is Nothing, False, True) <> If(spPacket.SaleID Is Nothing, False, True) OrElse (ppPeer.SaleID IsNot Nothing AndAlso spPacket.SaleID IsNot Nothing AndAlso ppPeer.SaleID <> spPacket.SaleID) Then
            ppPeer.SaleID = If(spPacket.SaleID Is Nothing, CType(Nothing, Long?), CType(spPacket.SaleID, Long))
            blnSaleIDChanged = True
            blnChanged = True
        End If
        If ppPeer.InTender <> spPacket.InTender Then
            ppPeer.InTender = spPacket.InTender
            blnInTenderChanged = True
            blnChanged = True
        End If

        ' Every accepted packet refreshes this, even with no changes, and that is what keeps the
        ' peer from timing out.
        ppPeer.LastSeenUtc = Date.UtcNow

        ' PeerUpdated is raised only when a field actually changed. The flags tell handlers which
        ' of user, sale or tender changed.
        If blnChanged Then
            RaiseEvent PeerUpdated(Me, New PosPeerEventArgs(ppPeer, blnUserIDChanged, blnSaleIDChanged, blnInTenderChanged))
        End If
    End Sub

    ''' <summary>Removes the specified peer from the list of known peers.</summary>
    Private Sub RemovePeer(ByVal ppPeer As PosPeer)
        Me.m_lstPeers.Remove(ppPeer)

        RaiseEvent PeerOffline(Me, New PosPeerEventArgs(ppPeer))
    End Sub

    ''' <summary>Checks the specified sequence number against one received from the specified peer to
    ''' check whether or not a packet should be processed or discarded.</summary>
    Private Function CheckSequenceNumber(ByVal ppPeer As PosPeer, ByVal intSequenceNumber As UInteger) As Boolean
        ' A packet is accepted only if its number is strictly above the last one accepted from
        ' this peer, so repeats and late arrivals are dropped. In the top SEQUENCE_ACCEPT_RANGE
        ' numbers, a number below SEQUENCE_ACCEPT_RANGE is also accepted, so the sender's wrap
        ' back to 0 is followed. For example, with the last number at UInteger.MaxValue - 2, the
        ' number 3 is accepted and becomes the new last, while 10 is dropped.
        If ppPeer.LastSequenceNumber < UInteger.MaxValue - SEQUENCE_ACCEPT_RANGE Then
            ' Can accept a packet with a number exceeding the last known sequence number.
            If intSequenceNumber > ppPeer.LastSequenceNumber Then
                ' Greater than last known sequence number.  Accept it.
                ppPeer.LastSequenceNumber = intSequenceNumber
                Return True
            Else
                ' Less than or same as last known sequence number.
                Return False
            End If
        Else
            ' Close to the upper bound of the range of sequence numbers.  Therefore, accept numbers
            ' greater than the alst known sequence number, or less than the lower limit of the
            ' tolerance.
            If intSequenceNumber > ppPeer.LastSequenceNumber OrElse intSequenceNumber < SEQUENCE_ACCEPT_RANGE Then
                ppPeer.LastSequenceNumber = intSequenceNumber
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>Callback for the heartbeat timer.</summary>
    Private Sub HeartbeatTimerCallback(ByVal state As Object)
        Try
            ' Timed-out peers are collected first and removed afterwards, because removing from a
            ' List during For Each throws InvalidOperationException.
            Dim lstPeersToRemove As New List(Of PosPeer)
            Dim tsPeerTimeout As TimeSpan = TimeSpan.FromSeconds(HEARTBEAT_TIMEOUT_SECONDS)
            Dim tsHeartbeatPeriod As TimeSpan = TimeSpan.FromSeconds(HEARTBEAT_PERIOD)
            Dim dtNowUtc As Date = Date.UtcNow

            ' This lock is taken before Send takes m_objSyncRoot, and the receive path does the
            ' same. Taking them in the opposite order anywhere could deadlock. PeerOffline and the
            ' other peer events are raised on timer or receive threads while m_lstPeers is locked.
            SyncLock Me.m_lstPeers
                ' Go through list of peers to check if any have timed out.
                For Each ppPeer In Me.m_lstPeers
                    ' A peer is dropped at the first one-second tick more than 15 seconds after
                    ' its last accepted packet. That is about three missed heartbeats, since peers
                    ' send every 5 to 6 seconds.
                    If ppPeer.LastSeenUtc + tsPeerTimeout < dtNowUtc Then
                        ' Come on, we haven't checked in since ''... To the naughty step!
                        lstPeersToRemove.Add(ppPeer)
                    End If
                Next

                ' Now remove the peers from the list that need removing.
                For Each ppPeer In lstPeersToRemove
                    Me.m_lstPeers.Remove(ppPeer)
                    RaiseEvent PeerOffline(Me, New PosPeerEventArgs(ppPeer))
                Next

                ' Send the heartbeat packet.
                If Me.m_dtLastHeartbeatUtc + tsHeartbeatPeriod < dtNowUtc Then
                    Me.SendCurrentStatus()
                    Me.m_dtLastHeartbeatUtc = dtNowUtc
                End If
            End SyncLock
        Catch
        End Try
    End Sub

#Region " IDisposable Support "

    ''' <summary>Cleans up any unmanaged resources.</summary>
    Protected Overridable Sub Dispose(ByVal blnDisposing As Boolean)
        If Not Me.m_blnDisposed Then
            If blnDisposing Then
                ' Say goodbye.
                If Me.m_mmManager IsNot Nothing Then
                    ' Same order as Close: sign off first, then stop the timer, then dispose the
                    ' manager.
                    Me.Send(PacketTypes.SignOff)
                End If
                ' Stop the heartbeat.
                If Me.m_tHeartbeatTimer IsNot Nothing Then
                    Me.m_tHeartbeatTimer.Dispose()
                    Me.m_tHeartbeatTimer = Nothing
                End If
                ' Stop the multicast client.
                If Me.m_mmManager IsNot Nothing Then
                    Me.m_mmManager.Dispose()
                    Me.m_mmManager = Nothing
                End If
            End If
        End If
        ' The flag is set even when blnDisposing is False. Any later call does nothing.
        Me.m_blnDisposed = True
    End Sub

    ''' <summary>Cleans up managed and unmanaged resources.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
    End Sub

#End Region
End Class

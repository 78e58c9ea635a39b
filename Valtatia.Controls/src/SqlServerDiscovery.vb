' Finds SQL Server instances on the local networks by broadcasting a one-byte request to UDP port
' 1434 from each unicast address of every interface that is up and supports multicast, then
' parsing the replies. SendProbe creates one ProbeClient per address and arms a one-shot timer.
' Each parsed reply entry raises ServerDiscovered. When the timer fires, or AbortProbe or Dispose
' runs, all clients are disposed and ProbeComplete is raised. The timer field doubles as the
' "probe active" flag. Events are raised on the threads that run the socket and timer callbacks,
' not on the caller's thread.
Imports System.Net.Sockets
Imports System.Text
Imports System.Net
Imports System.Threading

Friend Class SqlServerDiscovery
    Implements IDisposable
    Private m_blnDisposed As Boolean
    ''' <summary>
    ''' This list is touched by the caller's thread and by the timer callback, so every access takes
    ''' a lock on the list itself.
    ''' </summary>
    Private m_lstProbeClients As New List(Of ProbeClient)

    ''' <summary>
    ''' A non-Nothing value means a probe is running; clearing it with Interlocked.Exchange is what
    ''' ends the probe.
    ''' </summary>
    Private m_tProbeTimeoutTimer As System.Threading.Timer

    Public Event ServerDiscovered(ByVal sender As Object, ByVal e As ServerFoundEventArgs)

    Public Event ProbeComplete(ByVal sender As Object, ByVal e As EventArgs)

    Public Sub New()
        ' Default timeout is 5000 ms, i.e. five seconds.
        Me.ProbeTimeout = 5000
    End Sub

    ''' <summary>
    ''' Gets/Sets the probe timeout period in milliseconds.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ProbeTimeout As Integer

    ''' <summary>
    ''' ProbeTimeout is read only when the timer is armed at the end, so changing it during a probe
    ''' has no effect until the next one.
    ''' </summary>
    Public Sub SendProbe()
        If Not m_tProbeTimeoutTimer Is Nothing Then
            Throw New InvalidOperationException("Probe is already active.")
        End If

        Dim ifList() As System.Net.NetworkInformation.NetworkInterface
        ifList = System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
        For i As Integer = 0 To ifList.Length - 1
            With ifList(i)
                ' Every unicast address of a qualifying interface gets its own socket, so a
                ' machine with two addresses sends two requests.
                If .SupportsMulticast AndAlso .OperationalStatus = System.Net.NetworkInformation.OperationalStatus.Up Then
                    For Each uni As System.Net.NetworkInformation.IPAddressInformation In .GetIPProperties().UnicastAddresses
                        StartProbeClient(uni.Address)
                    Next
                End If
            End With
        Next

        ' A period of -1 makes the timer fire once, ProbeTimeout milliseconds after all requests
        ' are sent.
        Me.m_tProbeTimeoutTimer = New Threading.Timer(New Threading.TimerCallback(AddressOf ProbeTimeoutCallback), Nothing, Me.ProbeTimeout, -1)
    End Sub

    Public Sub AbortProbe()
        ' Whichever of AbortProbe and the timer callback swaps out a non-Nothing timer does the
        ' cleanup; the other gets Nothing and does nothing, so ProbeComplete is raised at most
        ' once per probe and calling AbortProbe when idle is a no-op.
        Dim tTimer As System.Threading.Timer = Interlocked.Exchange(Me.m_tProbeTimeoutTimer, Nothing)
        If Not tTimer Is Nothing Then
            tTimer.Dispose()

            StopAllProbeClients()
            RaiseEvent ProbeComplete(Me, EventArgs.Empty)
        End If
    End Sub

    Private Sub StartProbeClient(ByVal iaLocalAddress As IPAddress)
        Dim pcClient As New ProbeClient(iaLocalAddress)
        SyncLock m_lstProbeClients
            Me.m_lstProbeClients.Add(pcClient)

            ' The handler is attached before the request goes out, so a reply to this request is
            ' raised only after a subscriber is in place.
            AddHandler pcClient.PacketReceived, AddressOf PacketReceived

            pcClient.SendProbe()
        End SyncLock
    End Sub

    Private Sub StopAllProbeClients()
        SyncLock Me.m_lstProbeClients
            ' Clients are removed from the end of the list, and each handler is detached before
            ' disposal so a late packet is not forwarded after the probe ends.
            Do While Me.m_lstProbeClients.Count > 0
                Dim pcClient As ProbeClient = Me.m_lstProbeClients(Me.m_lstProbeClients.Count - 1)

                RemoveHandler pcClient.PacketReceived, AddressOf PacketReceived

                pcClient.Dispose()
                Me.m_lstProbeClients.Remove(pcClient)
            Loop
        End SyncLock
    End Sub

    Private Sub ProbeTimeoutCallback(ByVal state As Object)
        Dim tTimer As System.Threading.Timer = Interlocked.Exchange(Me.m_tProbeTimeoutTimer, Nothing)
        If Not tTimer Is Nothing Then
            tTimer.Dispose()

            StopAllProbeClients()
            RaiseEvent ProbeComplete(Me, EventArgs.Empty)
        End If
    End Sub

    Private Sub PacketReceived(ByVal strData As String)
        ' Entries are separated by ";;" and each entry is a flat key;value;key;value sequence. If
        ' parsing throws, the exception reaches ReceiveCallback's general catch, and the rest of
        ' that packet is dropped.
        For Each strServer As String In strData.Split(New String() {";;"}, StringSplitOptions.None)
            Dim subProperties() As String = strServer.Split(";"c)
            Dim qProperties As New Queue(Of String)
            For Each subProperty As String In subProperties
                qProperties.Enqueue(subProperty)
            Next
            ProcessEntry(qProperties)
        Next
    End Sub

    Private Sub ProcessEntry(ByVal qProperties As Queue(Of String))
        Dim strServerName As String = Nothing
        Dim strInstanceName As String = Nothing
        Dim dicProperties As New Dictionary(Of String, String)

        ' Each key is followed by its value. An entry with an odd number of tokens makes Dequeue
        ' throw on an empty queue, and a repeated key makes Dictionary.Add throw.
        Do While qProperties.Count > 0
            Dim strKey As String = qProperties.Dequeue()
            Select Case strKey
                Case "ServerName"
                    strServerName = qProperties.Dequeue()
                    dicProperties.Add(strKey, strServerName)
                Case "InstanceName"
                    strInstanceName = qProperties.Dequeue()
                    dicProperties.Add(strKey, strInstanceName)
                Case Else
                    dicProperties.Add(strKey, qProperties.Dequeue())
            End Select
        Loop

        ' Example: tokens ServerName, HOST, InstanceName, SQLEXPRESS, Version, 1 give DataSource
        ' "HOST\SQLEXPRESS" and three dictionary pairs. Without InstanceName the result is just
        ' "HOST". An entry with no ServerName raises no event.
        If Not strServerName Is Nothing Then
            Dim strDataSource As String
            If Not strInstanceName Is Nothing Then
                strDataSource = strServerName & "\" & strInstanceName
            Else
                strDataSource = strServerName
            End If

            RaiseEvent ServerDiscovered(Me, New ServerFoundEventArgs(strDataSource, dicProperties))
        End If
    End Sub

    Private Class ProbeClient
        Implements IDisposable
        Private m_ucClient As UdpClient
        Private m_blnDisposed As Boolean

        Public Event PacketReceived(ByVal strData As String)

        Public Sub New(ByVal iaLocalAddress As IPAddress)
            ' Port 0 lets the system pick a free port on this local address, so replies come back
            ' to this same socket.
            m_ucClient = New UdpClient(New IPEndPoint(iaLocalAddress, 0))
            Me.m_ucClient.EnableBroadcast = True
            Me.m_ucClient.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.Broadcast, 1)
            ' DontRoute keeps the broadcast on the directly attached network.
            Me.m_ucClient.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.DontRoute, 1)

            ' Receiving starts in the constructor, before SendProbe, so no reply can arrive while
            ' nothing is listening.
            Me.m_ucClient.BeginReceive(AddressOf ReceiveCallback, Me.m_ucClient)
        End Sub

        Public Sub SendProbe()
            Try
                ' Send failures are swallowed so one unusable address does not stop the probe on
                ' the others.
                Me.m_ucClient.Send(New Byte() {2}, 1, New IPEndPoint(IPAddress.Broadcast, 1434))
            Catch ex As Exception
            End Try
        End Sub

        Private Sub ReceiveCallback(ByVal ar As IAsyncResult)
            Try
                Dim epAny As New IPEndPoint(IPAddress.Any, 1434)
                Dim baBuffer() As Byte = Me.m_ucClient.EndReceive(ar, epAny)
                ' A usable reply has a type byte, a two-byte length at offsets 1 and 2, and text
                ' from offset 3. E.g. bytes 05 0A 00 followed by ten ASCII bytes yield a
                ' ten-character string. A length beyond the buffer throws and is swallowed below.
                If baBuffer.Length > 3 Then
                    If baBuffer(0) = &H5 Then
                        Dim strData As String = Encoding.ASCII.GetString(baBuffer, 3, BitConverter.ToUInt16(baBuffer, 1))
                        RaiseEvent PacketReceived(strData)
                    End If
                End If
            Catch ex As ObjectDisposedException
                Return
            Catch ex As NullReferenceException
                Return
            Catch ex As Exception
            End Try

            Try
                ' Every other outcome re-arms the receive, so one bad datagram does not stop
                ' listening.
                Me.m_ucClient.BeginReceive(AddressOf ReceiveCallback, Me.m_ucClient)
            Catch ex As Exception
            End Try
        End Sub

        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.m_blnDisposed Then
                If disposing Then
                    Me.m_ucClient.Close()
                    Me.m_ucClient = Nothing
                End If
            End If

            Me.m_blnDisposed = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
    End Class

    ''' <summary>
    ''' Event arguments for a found server.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ServerFoundEventArgs
        Inherits EventArgs

        Private m_strDataSource As String
        ''' <summary>
        ''' The dictionary holds every key/value pair of the entry, ServerName and InstanceName
        ''' included, and handlers get this same instance.
        ''' </summary>
        Private m_dicProperties As Dictionary(Of String, String)

        ''' <summary>
        ''' Gets the data source of the found server.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property DataSource As String
            Get
                Return m_strDataSource
            End Get
        End Property

        ''' <summary>
        ''' Gets the additional properties discovered for the server.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Properties As Dictionary(Of String, String)
            Get
                Return m_dicProperties
            End Get
        End Property

        Friend Sub New(ByVal strDataSource As String, ByVal dicProperties As Dictionary(Of String, String))
            m_strDataSource = strDataSource
            m_dicProperties = dicProperties
        End Sub
    End Class

    ''' <summary>
    ''' Disposing during a probe goes through AbortProbe, so subscribers still receive
    ''' ProbeComplete.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.m_blnDisposed Then
            If disposing Then
                AbortProbe()
            End If
        End If

        Me.m_blnDisposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class

Imports System.IO
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' Represents one connected point-of-sale client over a TcpClient. Incoming bytes are read
''' asynchronously and split into length-prefixed frames. Responses are matched to waiting Command
''' objects by RequestID. Requests are handed to the owning PosSyncServer on thread-pool threads.
''' </summary>
Public Class PosDevice
    Implements IDisposable

#Region " Member variables "

    ''' <summary>
    ''' Owning server. It receives RegisterDevice once in the constructor and DeviceLost when the
    ''' connection fails.
    ''' </summary>
    Private m_pssServer As PosSyncServer

    Private m_tcClient As TcpClient
    Private m_nsStream As NetworkStream

    ''' <summary>
    ''' Scratch buffer of 1024 bytes for each BeginRead. Its contents are copied into the callback's
    ''' ByteBuffer, so a frame longer than 1024 bytes is simply assembled over several reads.
    ''' </summary>
    Private m_abytReceiveBuffer(0 To 1023) As Byte
    ''' <summary>
    ''' One lock guards both the pending-command list and every write to the stream. This lets a
    ''' 4-byte length prefix and its payload never interleave with another thread's frame.
    ''' </summary>
    Private ReadOnly m_objSyncRoot As New Object
    ''' <summary>
    ''' Commands still waiting for a reply. They are searched by RequestID when a response packet
    ''' arrives.
    ''' </summary>
    Private m_lstCommands As New List(Of Command)

    Private m_blnDisposed As Boolean
#End Region

#Region " Properties "

    ''' <summary>
    ''' Generated once per instance, so each connection gets its own ID even when the same client
    ''' reconnects.
    ''' </summary>
    Public ReadOnly Property ClientID As Guid = Guid.NewGuid

    Public ReadOnly Property ClientName As String
        Get
            Return m_strClientName
        End Get
    End Property
    ''' <summary>
    ''' Stays Nothing until SetClientDetails is called.
    ''' </summary>
    Private m_strClientName As String

    Public ReadOnly Property ClientVersion As Version
        Get
            Return m_vClientVersion
        End Get
    End Property
    Private m_vClientVersion As Version
#End Region

    ''' <summary>
    ''' The first read is started before RegisterDevice is called, so ReceiveCallback can already be
    ''' running when the server learns of the device.
    ''' </summary>
    Friend Sub New(pssServer As PosSyncServer, tcClient As TcpClient)
        m_pssServer = pssServer
        m_tcClient = tcClient

        m_nsStream = m_tcClient.GetStream()

        m_nsStream.BeginRead(m_abytReceiveBuffer, 0, m_abytReceiveBuffer.Length, AddressOf ReceiveCallback, Nothing)

        m_pssServer.RegisterDevice(Me)
    End Sub

#Region " Instance methods "

    Friend Sub SetClientDetails(strClientName As String, vClientVersion As Version)
        m_strClientName = strClientName
        m_vClientVersion = vClientVersion
    End Sub

    ''' <summary>
    ''' Frames the packet as a 4-byte length from BitConverter (host byte order) followed by the
    ''' body. For example, a 300-byte body on a little-endian host is preceded by 2C 01 00 00.
    ''' Holding the shared lock keeps the prefix and body adjacent on the wire.
    ''' </summary>
    Friend Sub SendPacket(spPacket As SyncPacket)
        Dim abytPacket As Byte() = spPacket.Compile
        Dim abytLength As Byte() = BitConverter.GetBytes(abytPacket.Length)

        SyncLock m_objSyncRoot
            m_nsStream.Write(abytLength, 0, abytLength.Length)
            m_nsStream.Write(abytPacket, 0, abytPacket.Length)
        End SyncLock
    End Sub

#Region " Requests and responses "

    ''' <summary>
    ''' Blocks until the POS answers or the command times out. A TimeoutException from DoCommand
    ''' propagates unchanged, and a reply that is neither UnloadSaleOkay nor UnloadSaleFail is
    ''' treated as a protocol error.
    ''' </summary>
    Friend Function RequestUnloadSale(lngSaleID As Long) As Boolean
        Dim spprResponse As SyncPacketPosResponse = Me.DoCommand(New SyncPacketServerRequest(SyncPacketServerRequestType.RequestUnloadSale, lngSaleID))
        If spprResponse.PosResponseType = SyncPacketPosResponseType.UnloadSaleOkay Then
            Return True
        ElseIf spprResponse.PosResponseType = SyncPacketPosResponseType.UnloadSaleFail Then
            Return False
        Else
            Throw New Exception("Incorrect response type received.")
        End If
    End Function

    ''' <summary>
    ''' Same pattern as RequestUnloadSale, mapping the LogOutOperator reply types to True or False.
    ''' </summary>
    Friend Function RequestLogOutOperator(intOperatorCode As Integer) As Boolean
        Dim spprResponse As SyncPacketPosResponse = Me.DoCommand(New SyncPacketServerRequest(SyncPacketServerRequestType.RequestLogOutOperator, intOperatorCode))
        If spprResponse.PosResponseType = SyncPacketPosResponseType.LogOutOperatorOkay Then
            Return True
        ElseIf spprResponse.PosResponseType = SyncPacketPosResponseType.LogOutOperatorFail Then
            Return False
        Else
            Throw New Exception("Incorrect response type received.")
        End If
    End Function

    ''' <summary>
    ''' Registers a Command under the request's own RequestID, sends it, and waits for the reply.
    ''' Both response overloads of DispatchResponse feed the same command list. A
    ''' SyncPacketServerResponse carrying this ID would therefore complete the command, and it is
    ''' rejected here as the wrong packet type.
    ''' </summary>
    Friend Function DoCommand(spsrRequest As SyncPacketServerRequest) As SyncPacketPosResponse
        Dim spResponse As SyncPacket
        Using cCommand As New Command(Me, spsrRequest, spsrRequest.RequestID)
            spResponse = cCommand.Process
        End Using

        If TypeOf spResponse Is SyncPacketPosResponse Then
            Dim spprResponse As SyncPacketPosResponse = DirectCast(spResponse, SyncPacketPosResponse)
            If spprResponse.RequestID <> spsrRequest.RequestID Then
                Throw New Exception("Incorrect RequestID returned in response.")
            Else
                Return spprResponse
            End If
        Else
            Throw New Exception("Incorrect packet type received.")
        End If
    End Function

#End Region
#End Region


    ''' <summary>
    ''' Static locals in an instance method are kept per instance. They carry partial-frame state
    ''' from one callback to the next. Only one read is outstanding at a time, because the next
    ''' BeginRead is issued at the end. Mode 0 waits for the 4-byte length and mode 1 waits for that
    ''' many body bytes. For example, if 6 bytes arrive and the first 4 decode to 10, the mode
    ''' becomes 1. The 2 remaining bytes are too few, so the loop exits and parsing resumes once 8
    ''' more bytes arrive.
    ''' </summary>
    Private Sub ReceiveCallback(ar As IAsyncResult)
        Static intReadMode As Integer = 0
        Static bbBuffer As New ByteBuffer
        Static intSize As Integer

        Dim blnStopReading As Boolean = False

        Try
            ' A zero-byte read means the peer closed the socket. Raising an exception routes this
            ' into the same teardown as any other failure.
            Dim intReadIn As Integer = m_nsStream.EndRead(ar)
            If intReadIn = 0 Then
                Throw New IOException("Connection closed by the remote device.")
            End If
            bbBuffer.Fill(m_abytReceiveBuffer, 0, intReadIn)

            ' One read can contain several whole frames plus part of the next, so the loop keeps
            ' consuming until a length or body is incomplete.
            Do
                Dim spPacket As SyncPacket = Nothing

                Select Case intReadMode
                    Case 0
                        'Length
                        If bbBuffer.BufferLevel < 4 Then
                            Exit Do
                        End If

                        intSize = BitConverter.ToInt32(bbBuffer.ReadBytes(4), 0)
                        intReadMode = 1

                    Case 1
                        'Data
                        If bbBuffer.BufferLevel < intSize Then
                            Exit Do
                        End If

                        'Message type and deserialisation
                        spPacket = SyncPacket.Parse(bbBuffer.ReadBytes(intSize))
                        intReadMode = 0
                End Select

                If spPacket IsNot Nothing Then
                    ' Handler errors are swallowed so that one bad packet does not end the
                    ' connection.
                    Try
                        If Me.HandlePacket(spPacket, intSize) Then
                            blnStopReading = True
                            Exit Do
                        End If
                    Catch
                    End Try
                End If
            Loop

            ' Reading is rearmed only after buffered frames are handled. A True result from
            ' HandlePacket would leave the stream open but unread.
            If Not blnStopReading Then
                m_nsStream.BeginRead(m_abytReceiveBuffer, 0, m_abytReceiveBuffer.Length, AddressOf Me.ReceiveCallback, Nothing)
            End If
        Catch ex As Exception
            ' Close and Dispose failures are ignored so that DeviceLost is still reached.
            Try
                m_nsStream.Close()
            Catch
            End Try
            Try
                m_nsStream.Dispose()
            Catch
            End Try
            m_tcClient = Nothing

            m_pssServer.DeviceLost(Me)
        End Try
    End Sub

    ''' <summary>
    ''' Responses are delivered inline, since SetResponse only stores the packet and signals an
    ''' event. Requests run elsewhere: while this thread is busy, no replies reach any Command, and
    ''' such a Command would wait until its timeout. Packet types other than these four are ignored.
    ''' </summary>
    Private Function HandlePacket(spPacket As SyncPacket, intSize As Integer) As Boolean
        If TypeOf spPacket Is SyncPacketPosResponse Then
            Me.DispatchResponse(DirectCast(spPacket, SyncPacketPosResponse))
        ElseIf TypeOf spPacket Is SyncPacketServerResponse Then
            Me.DispatchResponse(DirectCast(spPacket, SyncPacketServerResponse))
        ElseIf TypeOf spPacket Is SyncPacketServerRequest Then
            'Requests: dispatch on its own thread so as not to block communications
            ThreadPool.QueueUserWorkItem(Sub(objState)
                                             Try
                                                 m_pssServer.HandleServerRequest(Me, DirectCast(spPacket, SyncPacketServerRequest))
                                             Catch

                                             End Try
                                         End Sub)

        ElseIf TypeOf spPacket Is SyncPacketPosRequest Then
            'Requests: dispatch on its own thread so as not to block communications
            ThreadPool.QueueUserWorkItem(Sub(objState)
                                             Try
                                                 m_pssServer.HandlePosRequest(Me, DirectCast(spPacket, SyncPacketPosRequest))
                                             Catch

                                             End Try
                                         End Sub)
        End If

        Return False
    End Function

#Region " Commands "

    ''' <summary>
    ''' Returns the device's shared lock so that Command.Process writes under the same lock as
    ''' SendPacket. Registering before sending ensures that a fast reply already finds the command.
    ''' </summary>
    Private Function RegisterCommand(cCommand As Command) As Object
        SyncLock m_objSyncRoot
            m_lstCommands.Add(cCommand)
        End SyncLock

        Return m_objSyncRoot
    End Function

#Region " Dispatch response "

    ''' <summary>
    ''' The first command with a matching ID gets the packet. A reply with no match, such as one
    ''' arriving after its command timed out, is silently dropped.
    ''' </summary>
    Private Sub DispatchResponse(spsrResponse As SyncPacketServerResponse)
        SyncLock m_objSyncRoot
            For Each cCommand As Command In m_lstCommands
                If cCommand.RequestID = spsrResponse.RequestID Then
                    cCommand.SetResponse(spsrResponse)
                    Return
                End If
            Next
        End SyncLock
    End Sub

    Private Sub DispatchResponse(spprResponse As SyncPacketPosResponse)
        SyncLock m_objSyncRoot
            For Each cCommand As Command In m_lstCommands
                If cCommand.RequestID = spprResponse.RequestID Then
                    cCommand.SetResponse(spprResponse)
                    Return
                End If
            Next
        End SyncLock
    End Sub

#End Region

    ''' <summary>
    ''' Does nothing if the command was already removed. Process relies on this, because it can call
    ''' this method after a failed write and then rethrow.
    ''' </summary>
    Private Sub UnregisterCommand(cCommand As Command)
        SyncLock m_objSyncRoot
            If m_lstCommands.Contains(cCommand) Then
                m_lstCommands.Remove(cCommand)
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' One request/reply exchange. Process blocks the calling thread until SetResponse signals or
    ''' the timeout expires, and Dispose releases the wait handle.
    ''' </summary>
    Private Class Command
        Implements IDisposable

        ''' <summary>
        ''' 5 seconds per request.
        ''' </summary>
        Private Const TIMEOUT_MILLIS As Integer = 5 * 1000

        Public ReadOnly Property RequestID As Guid

        Private m_pdDevice As PosDevice

        Private m_spRequest As SyncPacket
        Private m_spResponse As SyncPacket

        ''' <summary>
        ''' Starts unsignalled and is set once by SetResponse.
        ''' </summary>
        Private m_mreComplete As Threading.ManualResetEvent

        Private m_blnDisposed As Boolean

        Public Sub New(pdDevice As PosDevice, spPacket As SyncPacket, gRequestID As Guid)
            Me.RequestID = gRequestID

            m_pdDevice = pdDevice
            m_spRequest = spPacket
            m_mreComplete = New Threading.ManualResetEvent(False)
        End Sub

        ''' <summary>
        ''' Steps are register, write, wait, unregister. WaitAny returns 0 when the event is set and
        ''' WaitTimeout otherwise. A reply that arrives between the timeout and unregistering is
        ''' stored but never returned.
        ''' </summary>
        Public Function Process() As SyncPacket
            Dim objSyncRoot As Object = m_pdDevice.RegisterCommand(Me)

            Try
                Dim abytPacket As Byte() = m_spRequest.Compile
                Dim abytLength As Byte() = BitConverter.GetBytes(abytPacket.Length)

                SyncLock objSyncRoot
                    m_pdDevice.m_nsStream.Write(abytLength, 0, abytLength.Length)
                    m_pdDevice.m_nsStream.Write(abytPacket, 0, abytPacket.Length)
                End SyncLock
            Catch
                m_pdDevice.UnregisterCommand(Me)
                Throw
            End Try

            'Wait for a response flag, timeouts etc.
            Dim intWait As Integer = Threading.WaitHandle.WaitAny(New Threading.WaitHandle() {m_mreComplete}, TIMEOUT_MILLIS)

            'unregister with parent
            m_pdDevice.UnregisterCommand(Me)

            'return value or throw exception
            If intWait = 0 Then
                Return m_spResponse
            Else
                Throw New TimeoutException
            End If
        End Function

        Public Sub SetResponse(spResponse As SyncPacket)
            m_spResponse = spResponse
            m_mreComplete.Set()
        End Sub

#Region " IDisposable "

        ''' <summary>
        ''' Releases the event once, and later calls do nothing. DoCommand's Using block disposes it
        ''' only after Process has returned.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not m_blnDisposed Then
                If disposing Then
                    If m_mreComplete IsNot Nothing Then
                        m_mreComplete.Dispose()
                        m_mreComplete = Nothing
                    End If
                End If
            End If
            m_blnDisposed = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Me.Dispose(True)
        End Sub
#End Region
    End Class
#End Region

#Region " IDisposable "

    ''' <summary>
    ''' Closes and disposes only the stream, ignoring errors from either call. Repeat calls skip
    ''' this work because of m_blnDisposed.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not m_blnDisposed Then
            If disposing Then
                If m_nsStream IsNot Nothing Then
                    Try
                        m_nsStream.Close()
                    Catch

                    End Try

                    Try
                        m_nsStream.Dispose()
                    Catch

                    End Try
                End If
            End If
        End If
        m_blnDisposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
    End Sub
#End Region
End Class

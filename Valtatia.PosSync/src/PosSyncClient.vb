Imports System.Net.Sockets
Imports System.IO

Public Class PosSyncClient
   Implements IDisposable

#Region "Constants"
   Private Const NETWORK_READ_TIMEOUT As Integer = 5000
   Private Const NETWORK_WRITE_TIMEOUT As Integer = 5000

   ''' <summary>
   ''' Per-command wait for a matching reply, counted after the request has been written.
   ''' </summary>
   Private Const NETWORK_PROCESS_TIMEOUT As Integer = 15000

#End Region

#Region "Command Internal Class"
   ''' <summary>
   ''' One outstanding request. It registers with the client, sends its framed packet, then blocks
   ''' until the receive loop hands over the response with the same RequestID or the process timeout
   ''' elapses.
   ''' </summary>
   Private Class Command
      Implements IDisposable

#Region "Private Variables"
      Private m_pscClient As PosSyncClient

      Private m_spRequest As SyncPacket
      Private m_spResponse As SyncPacket

      Private m_mreComplete As Threading.ManualResetEvent

      Private m_blnDisposed As Boolean
#End Region

#Region "Public Properties"
      Public ReadOnly Property RequestID As Guid

#End Region

      Public Sub New(pscClient As PosSyncClient, spPacket As SyncPacket, gRequestID As Guid)
         Me.RequestID = gRequestID

         Me.m_pscClient = pscClient

         Me.m_spRequest = spPacket
         Me.m_mreComplete = New Threading.ManualResetEvent(False)
      End Sub

#Region "Public Methods"
      Public Function Process() As SyncPacket
         ' Register ourselves for a reply
         Dim objSyncRoot = Me.m_pscClient.RegisterCommand(Me)

         ' Process the command by sending it to the server, and then waiting for
         ' either a response or a processing timeout
         Dim bytResponse() As Byte

         ' We write the packet length of the byte array as well, so that we can know
         ' how much to read in sizable chunks for performance
         bytResponse = Me.m_spRequest.Compile()
         ' The frame is the 4-byte Int32 length in the machine's byte order, then the packet. A
         ' 300-byte packet is preceded by 2C 01 00 00 on a little-endian machine.
         Dim bytLength() As Byte = BitConverter.GetBytes(bytResponse.Length)

         ' Both writes sit under the same lock as server-request replies, so two frames never
         ' interleave on the stream.
         Try
            SyncLock objSyncRoot
               Me.m_pscClient.m_nsStream.Write(bytLength, 0, bytLength.Length)
               Me.m_pscClient.m_nsStream.Write(bytResponse, 0, bytResponse.Length)
            End SyncLock
         Catch
            ' Unregister ourselves before passing the failure on
            Me.m_pscClient.UnregisterCommand(Me)
            Throw
         End Try

         ' With one handle, WaitAny returns 0 when SetResponse signals and WaitHandle.WaitTimeout
         ' otherwise. The 15000 ms count only after both writes finish, and each write may block
         ' up to 5000 ms, so a call can take about 25 s before failing.
         Dim intResponse As Integer = Threading.WaitHandle.WaitAny( _
            New Threading.WaitHandle() {Me.m_mreComplete}, _
            NETWORK_PROCESS_TIMEOUT)

         ' Unregister ourselves
         Me.m_pscClient.UnregisterCommand(Me)

         ' The command is already unregistered here, so a reply arriving later finds no command
         ' and is discarded.
         If intResponse = 0 Then
            ' We got a response!
            Return Me.m_spResponse
         Else
            ' We timed out
            Throw New TimeoutException()
         End If
      End Function

      ''' <summary>
      ''' Called under the client's lock from DispatchResponse. The response is stored before the
      ''' event is set, so the waiting thread never reads it unset. UnregisterCommand takes the same
      ''' lock, so this is never called once Process has unregistered, which lets DoCommand dispose
      ''' the event right afterwards.
      ''' </summary>
      Public Sub SetResponse(spResponse As SyncPacket)
         Me.m_spResponse = spResponse
         Me.m_mreComplete.Set()
      End Sub

#End Region

#Region "Dispose Pattern"
      ''' <summary>
      ''' Only the event handle needs releasing. DoCommand disposes through Using after Process has
      ''' unregistered.
      ''' </summary>
      Protected Overridable Sub Dispose(ByVal disposing As Boolean)
         If Not Me.m_blnDisposed Then
            If disposing Then
               If Not Me.m_mreComplete Is Nothing Then
                  Me.m_mreComplete.Dispose()
                  Me.m_mreComplete = Nothing
               End If
            End If
         End If
         Me.m_blnDisposed = True
      End Sub

      Public Sub Dispose() Implements IDisposable.Dispose
         Dispose(True)
      End Sub
#End Region

   End Class


#End Region

#Region "Network Events"
   Public Event ServerRequestUnloadSale(sender As Object, e As ServerRequestUnloadSaleEventArgs)
   Public Event ServerRequestLogOutOperator(sender As Object, e As ServerRequestLogOutOperatorEventArgs)

   Public Event ServerBroadcastUserUpdated(sender As Object, e As ServerBroadcastUserUpdatedEventArgs)

   Public Event ConnectionLost(sender As Object, e As EventArgs)

#End Region

#Region "Private Variables"
   Private m_strHost As String
   Private m_intPort As Integer

   Private m_blnShouldBeConnected As Boolean

   Private m_strClientName As String
   Private m_vClientVersion As Version

   Private m_tcClient As TcpClient
   Private m_nsStream As NetworkStream

   ''' <summary>
   ''' Size of one read, not a packet limit; the ByteBuffer in ReceiveCallback reassembles longer
   ''' packets.
   ''' </summary>
   Private m_abytReceiveBuffer(1023) As Byte

   Private m_objSyncRoot As New Object()
   Private m_lstCommands As New List(Of Command)

   Private m_blnDisposed As Boolean

#End Region

#Region "Constructors"
   Public Sub New(strHost As String, intPort As Integer)
      Me.m_strHost = strHost
      Me.m_intPort = intPort
   End Sub

#End Region

#Region "Public Methods"
   ''' <summary>
   ''' m_blnShouldBeConnected is set before opening the socket, so a read error during the online
   ''' handshake counts as a lost connection. A failure opening the socket raises
   ''' PosSyncConnectionFailedException; a failed handshake raises PosSyncDisconnectedException.
   ''' Both leave the client torn down.
   ''' </summary>
   Public Sub Connect(strClientName As String, vClientVersion As Version)
      Me.m_strClientName = strClientName
      Me.m_vClientVersion = vClientVersion

      SyncLock Me.m_objSyncRoot
         Me.m_blnShouldBeConnected = True
      End SyncLock

      Try
         ' Attempt to establish a connection
         Me.m_tcClient = New TcpClient()
         Me.m_tcClient.Connect(Me.m_strHost, Me.m_intPort)

         ' Set timeouts
         Me.m_tcClient.ReceiveTimeout = NETWORK_READ_TIMEOUT
         Me.m_tcClient.SendTimeout = NETWORK_WRITE_TIMEOUT

         ' Hook into the stream
         Me.m_nsStream = Me.m_tcClient.GetStream()

         Me.m_nsStream.ReadTimeout = NETWORK_READ_TIMEOUT
         ' These bound each synchronous Write in Process and HandleServerRequest to 5000 ms.
         Me.m_nsStream.WriteTimeout = NETWORK_WRITE_TIMEOUT

         ' Hook the stream to the network receive callback
         Me.m_nsStream.BeginRead(Me.m_abytReceiveBuffer, 0, Me.m_abytReceiveBuffer.Length, AddressOf ReceiveCallback, Me.m_nsStream)
      Catch
         ' We failed to reconnect and/or set things up
         Me.Disconnect()
         Throw New PosSyncConnectionFailedException()
      End Try


      Try
         ' Connection worked, although connection may have just dropped since,
         ' so we will try to send the notify client online packet
         Me.NotifyClientOnline(strClientName, vClientVersion)
      Catch
         ' Connection must have dropped after the connection was established, so 
         ' we'll tear down the connection and throw a "disconnection" message
         Me.Disconnect()
         Throw New PosSyncDisconnectedException()
      End Try
   End Sub

   ''' <summary>
   ''' NotifyClientOffline is attempted only while a stream exists. Its failure is ignored because
   ''' the teardown follows regardless; a successful reply also makes the receive loop stop and close
   ''' its stream.
   ''' </summary>
   Public Sub Disconnect()
      ' Sets a flag that we don't want to be connected, and flags any unexpected
      ' disconnection as an expected one
      SyncLock Me.m_objSyncRoot
         Me.m_blnShouldBeConnected = False
      End SyncLock

      ' Check if we're set up to be disconnected
      ' (If everything went according to plan, we'd be "soft" disconnected here) 
      If Not Me.m_nsStream Is Nothing Then
         Try
            Me.NotifyClientOffline()
         Catch
            ' Don't really care if it errors here
         End Try
      End If

      ' Tear down the connection if there is any left of it
      Me.TearDownConnection()
   End Sub

   ''' <summary>
   ''' Makes up to four attempts (0 To 3). Each attempt first notifies the server offline on any
   ''' remaining stream and tears it down, so attempts never overlap. exLastError is reset per
   ''' attempt, so after the loop it holds only the final attempt's failure. It is Nothing only when
   ''' an attempt reached ReconnectOkay.
   ''' </summary>
   Private Sub Reconnect()
      Dim exLastError As Exception = Nothing

      For intI As Integer = 0 To 3
         ' Check if we're set up to be disconnected
         If Not Me.m_nsStream Is Nothing Then
            Try
               Me.NotifyClientOffline()
            Catch
               ' Don't really care if it errors here
            End Try
         End If

         ' Tear down the connection if there is any left of it
         Me.TearDownConnection()

         exLastError = Nothing

         Try
            ' Attempt to establish a connection
            Me.m_tcClient = New TcpClient()
            Me.m_tcClient.Connect(Me.m_strHost, Me.m_intPort)

            ' Set timeouts
            Me.m_tcClient.ReceiveTimeout = NETWORK_READ_TIMEOUT
            Me.m_tcClient.SendTimeout = NETWORK_WRITE_TIMEOUT

            ' Hook into the stream
            Me.m_nsStream = Me.m_tcClient.GetStream()

            Me.m_nsStream.ReadTimeout = NETWORK_READ_TIMEOUT
            Me.m_nsStream.WriteTimeout = NETWORK_WRITE_TIMEOUT
         Catch ex As Exception
            exLastError = ex
            ' A socket failure moves to the next attempt without starting a read.
            GoTo ReconnectFailed
         End Try


         ' Hook the stream to the network receive callback
         Me.m_nsStream.BeginRead(Me.m_abytReceiveBuffer, 0, Me.m_abytReceiveBuffer.Length, AddressOf ReceiveCallback, Me.m_nsStream)

         Try
            ' Connection worked, although connection may have just dropped since,
            ' so we will try to send the notify client online packet
            Me.NotifyClientOnline(Me.m_strClientName, Me.m_vClientVersion)
         Catch ex As Exception
            ' Connection must have dropped after the connection was established, so 
            ' we'll try again
            exLastError = ex
            GoTo ReconnectFailed
         End Try

         ' We have re-established connection
         GoTo ReconnectOkay

ReconnectFailed:
      Next

ReconnectOkay:
      ' Did an exception occur?
      If Not exLastError Is Nothing Then
         ' This might be too extreme, but the server will ask sales to be re-claimed
         ' at a convenient time
         Throw New PosSyncConnectionFailedException()
      Else
         ' This may well be a false-positive, as the connection won't work until
         ' the connection has been properly negotiated with the server...
      End If
   End Sub

   ''' <summary>
   ''' Only drops the reference; the socket and the pending read stay open. The next command fails
   ''' and is reported as PosSyncDisconnectedException. When the pending read completes, its
   ''' callback fails too and raises ConnectionLost if the client should be connected.
   ''' </summary>
   Public Sub Debug_KillConnection()
      Me.m_nsStream = Nothing
   End Sub

   ''' <summary>
   ''' Unlike the other commands, a transport failure or timeout returns False after teardown
   ''' instead of throwing. An unexpected response type still throws.
   ''' </summary>
   Public Function Ping() As Boolean
      ' Execute the command
      Dim spsrResponse As SyncPacketServerResponse

      Try
         spsrResponse = Me.DoCommand(New SyncPacketPosRequest(SyncPacketPosRequestType.Ping))
      Catch ex As Exception
         ' Something went wrong
         Me.TearDownConnection()

         Return False
      End Try

      ' Inspect the response
      If spsrResponse.ServerResponseType <> SyncPacketServerResponseType.Pong Then
         ' Something is definitely wrong here
         Throw New Exception("Incorrect response type received.")
      End If

      Return True
   End Function

   ''' <summary>
   ''' False means the server answered SaleOwnershipFailed. Transport failures throw
   ''' PosSyncDisconnectedException, so False never means the connection dropped.
   ''' </summary>
   Public Function RequestSaleOwnership(lngSaleID As Long) As Boolean
      ' Execute the command
      Dim spsrResponse As SyncPacketServerResponse

      Try
         spsrResponse = Me.DoCommand(New SyncPacketPosRequest(SyncPacketPosRequestType.RequestSaleOwnership, lngSaleID))
      Catch ex As Exception
         ' Something went wrong
         Me.TearDownConnection()

         Throw New PosSyncDisconnectedException()
      End Try

      ' Inspect the response
      If spsrResponse.ServerResponseType = SyncPacketServerResponseType.SaleOwnershipFailed Then
         Return False
      ElseIf spsrResponse.ServerResponseType <> SyncPacketServerResponseType.SaleOwnershipOkay Then
         ' Something is definitely wrong here
         Throw New Exception("Incorrect response type received.")
      End If

      Return True
   End Function

   Public Sub NotifySaleCreated(lngSaleID As Long)
      ' Execute the command
      Dim spsrResponse As SyncPacketServerResponse

      Try
         spsrResponse = Me.DoCommand(New SyncPacketPosRequest(SyncPacketPosRequestType.NotifySaleCreated, lngSaleID))
      Catch ex As Exception
         ' Something went wrong
         Me.TearDownConnection()

         Throw New PosSyncDisconnectedException()
      End Try

      ' Inspect the response
      If spsrResponse.ServerResponseType <> SyncPacketServerResponseType.NotifySaleCreatedOkay Then
         ' Something is definitely wrong here
         Throw New Exception("Incorrect response type received.")
      End If
   End Sub

   Public Sub NotifySaleCompleted(lngSaleID As Long)
      ' Execute the command
      Dim spsrResponse As SyncPacketServerResponse

      Try
         spsrResponse = Me.DoCommand(New SyncPacketPosRequest(SyncPacketPosRequestType.NotifySaleCompleted, lngSaleID))
      Catch ex As Exception
         ' Something went wrong
         Me.TearDownConnection()

         Throw New PosSyncDisconnectedException()
      End Try

      ' Inspect the response
      If spsrResponse.ServerResponseType <> SyncPacketServerResponseType.NotifySaleCompletedOkay Then
         ' Something is definitely wrong here
         Throw New Exception("Incorrect response type received.")
      End If
   End Sub

   Public Sub NotifySaleDeleted(lngSaleID As Long)
      ' Execute the command
      Dim spsrResponse As SyncPacketServerResponse

      Try
         spsrResponse = Me.DoCommand(New SyncPacketPosRequest(SyncPacketPosRequestType.NotifySaleDeleted, lngSaleID))
      Catch ex As Exception
         ' Something went wrong
         Me.TearDownConnection()

         Throw New PosSyncDisconnectedException()
      End Try

      ' Inspect the response
      If spsrResponse.ServerResponseType <> SyncPacketServerResponseType.NotifySaleDeletedOkay Then
         ' Something is definitely wrong here
         Throw New Exception("Incorrect response type received.")
      End If
   End Sub

   Public Sub NotifySaleUnloaded(lngSaleID As Long)
      ' Execute the command
      Dim spsrResponse As SyncPacketServerResponse

      Try
         spsrResponse = Me.DoCommand(New SyncPacketPosRequest(SyncPacketPosRequestType.NotifySaleUnloaded, lngSaleID))
      Catch ex As Exception
         ' Something went wrong
         Me.TearDownConnection()

         Throw New PosSyncDisconnectedException()
      End Try

      ' Inspect the response
      If spsrResponse.ServerResponseType <> SyncPacketServerResponseType.NotifySaleUnloadedOkay Then
         ' Something is definitely wrong here
         Throw New Exception("Incorrect response type received.")
      End If
   End Sub

   ''' <summary>
   ''' A denial throws a plain Exception and leaves the connection open, unlike transport failures,
   ''' which tear it down.
   ''' </summary>
   Public Sub NotifySaleInTender(lngSaleID As Long, blnTenderState As Boolean)
      ' Execute the command
      Dim spsrResponse As SyncPacketServerResponse

      Try
         spsrResponse = Me.DoCommand(New SyncPacketPosRequest(SyncPacketPosRequestType.NotifySaleInTender, lngSaleID, blnTenderState))
      Catch ex As Exception
         ' Something went wrong
         Me.TearDownConnection()

         Throw New PosSyncDisconnectedException()
      End Try

      ' Inspect the response
      If spsrResponse.ServerResponseType = SyncPacketServerResponseType.NotifySaleInTenderFailed Then
         ' Not our sale, so this is informational only
         Throw New Exception("Server denied sale tender request.")
      ElseIf spsrResponse.ServerResponseType <> SyncPacketServerResponseType.NotifySaleInTenderOkay Then
         ' Something is definitely wrong here
         Throw New Exception("Incorrect response type received.")
      End If
   End Sub

   ''' <summary>
   ''' Okay carries the response's SaleID into the result; a failure carries Nothing.
   ''' </summary>
   Public Function RequestOperatorLogOn(intOperatorCode As Integer) As PosOperatorLogOnResult
      ' Execute the command
      Dim spsrResponse As SyncPacketServerResponse

      Try
         spsrResponse = Me.DoCommand(New SyncPacketPosRequest(SyncPacketPosRequestType.RequestOperatorLogOn, intOperatorCode))
      Catch ex As Exception
         ' Something went wrong
         Me.TearDownConnection()

         Throw New PosSyncDisconnectedException()
      End Try

      ' Inspect the response
      If spsrResponse.ServerResponseType = SyncPacketServerResponseType.OperatorLogOnFailed Then
         Return New PosOperatorLogOnResult(False, Nothing)
      ElseIf spsrResponse.ServerResponseType = SyncPacketServerResponseType.OperatorLogOnOkay Then
         Return New PosOperatorLogOnResult(True, spsrResponse.SaleID)
      Else
         ' Something is definitely wrong here
         Throw New Exception("Incorrect response type received.")
      End If
   End Function

   Public Sub NotifyOperatorLoggedOff(intOperatorCode As Integer)
      ' Execute the command
      Dim spsrResponse As SyncPacketServerResponse

      Try
         spsrResponse = Me.DoCommand(New SyncPacketPosRequest(SyncPacketPosRequestType.NotifyOperatorLoggedOff, intOperatorCode))
      Catch ex As Exception
         ' Something went wrong
         Me.TearDownConnection()

         Throw New PosSyncDisconnectedException()
      End Try

      ' Inspect the response
      If spsrResponse.ServerResponseType <> SyncPacketServerResponseType.NotifyOperatorLogOffOkay Then
         Throw New Exception("Incorrect response type received.")
      End If
   End Sub

#End Region

#Region "Private Methods"
   ''' <summary>
   ''' Clears m_blnShouldBeConnected first, so the read that fails after the stream is dropped is
   ''' not reported as ConnectionLost. Safe to call repeatedly: a missing stream is skipped and
   ''' close errors are ignored.
   ''' </summary>
   Private Sub TearDownConnection()
      SyncLock Me.m_objSyncRoot
         ' Since we are trying to tear down the connection, stop future reconnects
         Me.m_blnShouldBeConnected = False
      End SyncLock

      ' Tear down the connection
      Try
         If Not Me.m_nsStream Is Nothing Then
            Me.m_nsStream.Close()
            Me.m_nsStream.Dispose()
            Me.m_nsStream = Nothing
         End If
      Catch
         ' Don't care if an error occurs here
      End Try

      Me.m_tcClient = Nothing
   End Sub

   Private Sub NotifyClientOnline(strClientName As String, vClientVersion As Version)
      ' Execute the command
      Dim spsrResponse As SyncPacketServerResponse = Me.DoCommand( _
         New SyncPacketPosRequest(SyncPacketPosRequestType.NotifyClientOnline, strClientName, vClientVersion))

      ' Inspect the response
      If spsrResponse.ServerResponseType = SyncPacketServerResponseType.NotifyClientOnlineFailed Then
         Throw New Exception("Server denied online request.")
      ElseIf spsrResponse.ServerResponseType <> SyncPacketServerResponseType.NotifyClientOnlineOkay Then
         ' Something is definitely wrong here
         Throw New Exception("Incorrect response type received.")
      End If
   End Sub

   Private Sub NotifyClientOffline()
      ' Execute the command
      Dim spsrResponse As SyncPacketServerResponse = Me.DoCommand( _
         New SyncPacketPosRequest(SyncPacketPosRequestType.NotifyClientOffline))

      ' Inspect the response
      If spsrResponse.ServerResponseType <> SyncPacketServerResponseType.NotifyClientOfflineOkay Then
         ' Something is definitely wrong here
         Throw New Exception("Incorrect response type received.")
      End If
   End Sub

#End Region

#Region "Initialized Broadcast"
   Public Sub NotifyOperatorUpdated(intOperatorCode As Integer, strTerminal As String, lngSaleID As Long?, decTotal As Decimal?, blnInTender As Boolean?)
      ' Execute the command
      Dim spsrResponse As SyncPacketServerResponse

      Try
         spsrResponse = Me.DoCommand(New SyncPacketPosRequest(SyncPacketPosRequestType.NotifyOperatorUpdated, intOperatorCode, strTerminal, lngSaleID, decTotal, blnInTender))
      Catch ex As Exception
         ' Something went wrong
         Me.TearDownConnection()

         Throw New PosSyncDisconnectedException()
      End Try

      ' Inspect the response
      If spsrResponse.ServerResponseType <> SyncPacketServerResponseType.NotifyOperatorUpdatedOkay Then
         ' Something is definitely wrong here
         Throw New Exception("Incorrect response type received.")
      End If
   End Sub

#End Region

#Region "Operator Statuses"
   Public Function RequestOperatorStatuses() As List(Of OperatorStatus)
      ' Execute the command
      Dim spsrResponse As SyncPacketServerResponse

      Try
         spsrResponse = Me.DoCommand(New SyncPacketPosRequest(SyncPacketPosRequestType.RequestOperatorStatuses))
      Catch ex As Exception
         ' Something went wrong
         Me.TearDownConnection()

         Throw New PosSyncDisconnectedException()
      End Try

      ' Inspect the response
      If spsrResponse.ServerResponseType = SyncPacketServerResponseType.OperatorStatuses Then
         Return spsrResponse.OperatorStatuses
      Else
         ' Something is definitely wrong here
         Throw New Exception("Incorrect response type received.")
      End If
   End Function

#End Region

#Region "Command Wrapper"
   ''' <summary>
   ''' Every public operation goes through here. The dispatcher matches on RequestID for both
   ''' response kinds, so a SyncPacketPosResponse can reach a waiting command too; only a
   ''' SyncPacketServerResponse is accepted. The callers turn any exception from here, including the
   ''' timeout, into teardown plus PosSyncDisconnectedException, and the original exception is not
   ''' kept.
   ''' </summary>
   Private Function DoCommand(spprRequest As SyncPacketPosRequest) As SyncPacketServerResponse
      Dim spResponse As SyncPacket

      Using cCommand As New Command(Me, spprRequest, spprRequest.RequestID)
         spResponse = cCommand.Process()
      End Using

      If TypeOf spResponse Is SyncPacketServerResponse Then
         Dim sspResponse As SyncPacketServerResponse = CType(spResponse, SyncPacketServerResponse)

         ' Check the RequestID
         If sspResponse.RequestID <> spprRequest.RequestID Then
            Throw New Exception("Incorrect RequestID returned in response.")
         End If

         Return sspResponse
      Else
         ' Something is definitely wrong here
         Throw New Exception("Incorrect packet type received.")
      End If
   End Function

#End Region

#Region "Command Handlers"
   ''' <summary>
   ''' Runs on a pool thread. Every failure is swallowed, including a write after the stream has
   ''' been torn down, so no exception escapes onto the pool thread.
   ''' </summary>
   Private Sub HandleServerRequest(spsrRequest As SyncPacketServerRequest)
      Try
         Select Case spsrRequest.ServerRequestType
            Case SyncPacketServerRequestType.Ping
               ' Create the reply
               Dim spprResponse As New SyncPacketPosResponse(SyncPacketPosResponseType.Pong, spsrRequest.RequestID)
               Dim bytResponse() As Byte = spprResponse.Compile()
               Dim bytLength() As Byte = BitConverter.GetBytes(bytResponse.Length)

               SyncLock Me.m_objSyncRoot
                  Me.m_nsStream.Write(bytLength, 0, bytLength.Length)
                  Me.m_nsStream.Write(bytResponse, 0, bytResponse.Length)
               End SyncLock

            Case SyncPacketServerRequestType.RequestUnloadSale
               ' Define our event args
               Dim sruseArguments As New ServerRequestUnloadSaleEventArgs(spsrRequest.SaleID)

               ' Do the event
               Try
                  RaiseEvent ServerRequestUnloadSale(Me, sruseArguments)
               Catch
                  ' We don't care if anyone catches our event 
               End Try

               ' Create the reply
               Dim spprResponse As SyncPacketPosResponse

               ' The reply defaults to Okay. Only a handler that sets RequestDenied, before
               ' returning or throwing, turns it into a denial.
               If sruseArguments.RequestDenied Then
                  spprResponse = New SyncPacketPosResponse(SyncPacketPosResponseType.UnloadSaleFail, spsrRequest.RequestID)
               Else
                  spprResponse = New SyncPacketPosResponse(SyncPacketPosResponseType.UnloadSaleOkay, spsrRequest.RequestID)
               End If

               Dim bytResponse() As Byte = spprResponse.Compile()
               Dim bytLength() As Byte = BitConverter.GetBytes(bytResponse.Length)

               SyncLock Me.m_objSyncRoot
                  Me.m_nsStream.Write(bytLength, 0, bytLength.Length)
                  Me.m_nsStream.Write(bytResponse, 0, bytResponse.Length)
               End SyncLock

            Case SyncPacketServerRequestType.RequestLogOutOperator
               ' Define our event args
               Dim sruloArguments As New ServerRequestLogOutOperatorEventArgs(spsrRequest.OperatorCode)

               ' Do the event
               Try
                  RaiseEvent ServerRequestLogOutOperator(Me, sruloArguments)
               Catch
                  ' We don't care if anyone catches our event
               End Try

               ' Create the reply
               Dim spprResponse As SyncPacketPosResponse

               If sruloArguments.RequestDenied Then
                  spprResponse = New SyncPacketPosResponse(SyncPacketPosResponseType.LogOutOperatorFail, spsrRequest.RequestID)
               Else
                  spprResponse = New SyncPacketPosResponse(SyncPacketPosResponseType.LogOutOperatorOkay, spsrRequest.RequestID)
               End If

               Dim bytResponse() As Byte = spprResponse.Compile()
               Dim bytLength() As Byte = BitConverter.GetBytes(bytResponse.Length)

               SyncLock Me.m_objSyncRoot
                  Me.m_nsStream.Write(bytLength, 0, bytLength.Length)
                  Me.m_nsStream.Write(bytResponse, 0, bytResponse.Length)
               End SyncLock
         End Select
      Catch
      End Try
   End Sub

   Private Sub HandlePosRequest(spprRequest As SyncPacketPosRequest)

   End Sub

   Private Sub HandleServerBroadcast(spsbBroadcast As SyncPacketServerBroadcast)
      Select Case spsbBroadcast.ServerBroadcastType
         Case SyncPacketServerBroadcastType.OperatorStatusUpdated
            ' Trigger our event...
            Try
               ' OperatorCode is read with .Value, so a broadcast without one throws inside this
               ' Try and raises no event. Other broadcast types are ignored.
               RaiseEvent ServerBroadcastUserUpdated(Me, New ServerBroadcastUserUpdatedEventArgs( _
                  spsbBroadcast.OperatorCode.Value, _
                  spsbBroadcast.Terminal, _
                  spsbBroadcast.SaleID, _
                  spsbBroadcast.Total, _
                  spsbBroadcast.InTender))
            Catch
               ' We don't care if anyone catches our event
            End Try
      End Select
   End Sub

#End Region

#Region "Receive Methods"
   ''' <summary>
   ''' Runs on an I/O thread each time a read completes. A frame is a 4-byte length followed by that
   ''' many packet bytes, and one read can hold part of a frame or several frames. The static locals
   ''' therefore keep the parse state between calls; in Visual Basic they belong to this instance,
   ''' not to the class.
   ''' </summary>
   Private Sub ReceiveCallback(ar As IAsyncResult)
      ' 0 means the next bytes are a length prefix; 1 means a body of intPacketLength bytes is
      ' awaited.
      Static siState As Integer = 0
      Static bbBuffer As New ByteBuffer()
      Static intPacketLength As Integer
      Static nsParseStream As NetworkStream = Nothing

      ' The stream this read was started on
      Dim nsStream As NetworkStream = CType(ar.AsyncState, NetworkStream)

      Try
         Dim intBytesReceived As Integer = nsStream.EndRead(ar)

         ' A read from a stream that has since been replaced is ignored
         If Not nsStream Is Me.m_nsStream AndAlso Not Me.m_nsStream Is Nothing Then
            Exit Sub
         End If

         ' A new stream starts with a fresh parse state
         If Not nsStream Is nsParseStream Then
            nsParseStream = nsStream
            siState = 0
            bbBuffer = New ByteBuffer()
            intPacketLength = 0
         End If

         ' A zero-length read means the server has closed the connection
         If intBytesReceived = 0 Then
            Throw New IOException("The connection was closed by the server.")
         End If

         ' Fill the buffer
         bbBuffer.Fill(Me.m_abytReceiveBuffer, 0, intBytesReceived)

         ' "Do" the buffer
         Dim spPacket As SyncPacket
         Dim blnEndLoop As Boolean = False

         ' Keep consuming until the buffer holds less than a whole prefix or body. A single read
         ' carrying several frames thus dispatches them all before the next read starts.
         Do
            ' Reset the packet
            spPacket = Nothing

            ' What is our state?
            Select Case siState
               Case 0 ' Awaiting Length
                  If bbBuffer.BufferLevel >= 4 Then
                     intPacketLength = BitConverter.ToInt32(bbBuffer.ReadBytes(4), 0)

                     ' A negative length can never describe a packet
                     If intPacketLength < 0 Then
                        siState = 0
                        ' The state returns to 0 before throwing. The catch below then tears down
                        ' the connection and raises ConnectionLost if the client should be
                        ' connected.
                        Throw New IOException("Invalid packet length received from the server.")
                     End If

                     ' Update our state
                     siState = 1
                  Else
                     ' Don't do anything else
                     Exit Do
                  End If

               Case 1 ' Awaiting Data
                  ' The receive buffer is 1024 bytes, so a longer body arrives over several
                  ' callbacks. A 3000-byte packet needs at least three reads before this state
                  ' moves on.
                  If bbBuffer.BufferLevel >= intPacketLength Then
                     spPacket = SyncPacket.Parse(bbBuffer.ReadBytes(intPacketLength))

                     ' Update our state
                     siState = 0
                  Else
                     ' Don't do anything else
                     Exit Do
                  End If
            End Select

            ' Check if everything comes together
            If Not spPacket Is Nothing AndAlso Me.HandlePacket(spPacket, intPacketLength) Then
               ' HandlePacket returns True only after the reply to NotifyClientOffline has been
               ' dispatched. The waiting Disconnect gets its answer before the stream is closed,
               ' and no further read is started.
               blnEndLoop = True
               Exit Do
            End If
         Loop

         ' Start receiving again
         If Not blnEndLoop Then
            Me.m_nsStream.BeginRead(Me.m_abytReceiveBuffer, 0, Me.m_abytReceiveBuffer.Length, AddressOf ReceiveCallback, Me.m_nsStream)
         Else
            ' The reply to NotifyClientOffline ends the loop. Disconnect or Reconnect, which sent it,
            ' tears the connection down, so only this read's own stream is closed here
            nsStream.Close()
         End If
      Catch ex As Exception
         ' TearDownConnection and Disconnect clear m_blnShouldBeConnected. Errors after a
         ' deliberate close, including the pending read failing once the stream is gone, therefore
         ' stay silent. ConnectionLost fires only for the first failure of a connection that was
         ' meant to stay up.
         Dim blnShouldBeConnected As Boolean

         SyncLock Me.m_objSyncRoot
            blnShouldBeConnected = Me.m_blnShouldBeConnected
         End SyncLock

         ' If we got disconnected unexpectedly, and we should be connected, dispose of the connection
         ' but don't delete the state
         If blnShouldBeConnected AndAlso (nsStream Is Me.m_nsStream OrElse Me.m_nsStream Is Nothing) Then
            Me.TearDownConnection()

            ' Trigger our event
            RaiseEvent ConnectionLost(Me, EventArgs.Empty)
         End If
      End Try
   End Sub

   ''' <summary>
   ''' Returns True only for the reply to NotifyClientOffline, which ends the receive loop.
   ''' </summary>
   Private Function HandlePacket(spPacket As SyncPacket, intSize As Integer) As Boolean
      ' Check the type of the packet
      If TypeOf spPacket Is SyncPacketPosResponse Then
         ' Client response
         Me.DispatchResponse(CType(spPacket, SyncPacketPosResponse))
      ElseIf TypeOf spPacket Is SyncPacketServerResponse Then
         ' Error or response to a client request
         Me.DispatchResponse(CType(spPacket, SyncPacketServerResponse))

         ' Check for the shutdown packet
         If CType(spPacket, SyncPacketServerResponse).ServerResponseType = SyncPacketServerResponseType.NotifyClientOfflineOkay Then
            Return True
         End If
      ElseIf TypeOf spPacket Is SyncPacketServerRequest Then
         ' Client request
         Threading.ThreadPool.QueueUserWorkItem(AddressOf Me.HandleServerRequest, CType(spPacket, SyncPacketServerRequest))
      ElseIf TypeOf spPacket Is SyncPacketPosRequest Then
         ' Completely independent of the called procedure
         Threading.ThreadPool.QueueUserWorkItem(AddressOf Me.HandlePosRequest, CType(spPacket, SyncPacketPosRequest))
      ElseIf TypeOf spPacket Is SyncPacketServerBroadcast Then
         ' Suitable for asynchronous processing
         Threading.ThreadPool.QueueUserWorkItem(AddressOf Me.HandleServerBroadcast, CType(spPacket, SyncPacketServerBroadcast))
      End If

      Return False
   End Function

#End Region

#Region "Command Registrar"
   ''' <summary>
   ''' Returning the lock lets Process serialize its writes on the same object that guards the
   ''' command list and server-request replies.
   ''' </summary>
   Private Function RegisterCommand(cCommand As Command) As Object
      SyncLock Me.m_objSyncRoot
         Me.m_lstCommands.Add(cCommand)
      End SyncLock

      ' Return the root object to save a method call
      Return Me.m_objSyncRoot
   End Function

   ''' <summary>
   ''' Runs under the lock, so it cannot race with UnregisterCommand. Only the first command with
   ''' the matching RequestID is signalled, and a reply with no match is dropped.
   ''' </summary>
   Private Sub DispatchResponse(spsrResponse As SyncPacketServerResponse)
      Dim cCommand As Command

      SyncLock Me.m_objSyncRoot
         For Each cCommand In Me.m_lstCommands
            If cCommand.RequestID = spsrResponse.RequestID Then
               cCommand.SetResponse(spsrResponse)

               ' Exit the dispatcher
               Exit Sub
            End If
         Next cCommand
      End SyncLock
   End Sub

   Private Sub DispatchResponse(spprResponse As SyncPacketPosResponse)
      Dim cCommand As Command

      SyncLock Me.m_objSyncRoot
         For Each cCommand In Me.m_lstCommands
            If cCommand.RequestID = spprResponse.RequestID Then
               cCommand.SetResponse(spprResponse)

               ' Exit the dispatcher
               Exit Sub
            End If
         Next cCommand
      End SyncLock
   End Sub

   Private Sub UnregisterCommand(cCommand As Command)
      SyncLock Me.m_objSyncRoot
         If Me.m_lstCommands.Contains(cCommand) Then
            Me.m_lstCommands.Remove(cCommand)
         End If
      End SyncLock
   End Sub

#End Region

#Region "Dispose Pattern"
   ''' <summary>
   ''' Disposing sends NotifyClientOffline before tearing down, so it can block on the network for
   ''' up to a command's timeout.
   ''' </summary>
   Protected Overridable Sub Dispose(disposing As Boolean)
      If Not Me.m_blnDisposed Then
         If disposing Then
            Me.Disconnect()
         End If
      End If
      Me.m_blnDisposed = True
   End Sub

   Public Sub Dispose() Implements IDisposable.Dispose
      Dispose(True)
   End Sub
#End Region

End Class

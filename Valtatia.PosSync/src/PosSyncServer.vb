Public Class PosSyncServer
    Implements IDisposable

#Region "Events"

    Public Event PosNotifyClientOffline(ByVal sender As Object, ByVal e As PosNotifyClientOfflineEventArgs)
    Public Event PosNotifyClientOnline(ByVal sender As Object, ByVal e As PosNotifyClientOnlineEventArgs)
    Public Event PosDeviceLost(ByVal sender As Object, ByVal e As PosDeviceLostEventArgs)
    Public Event PosRequestSaleOwnership(ByVal sender As Object, ByVal e As PosRequestSaleOwnershipEventArgs)
    Public Event PosNotifySaleCreated(ByVal sender As Object, ByVal e As PosNotifySaleCreatedEventArgs)
    Public Event PosNotifySaleCompleted(ByVal sender As Object, ByVal e As PosNotifySaleCompletedEventArgs)
    Public Event PosNotifySaleUnloaded(ByVal sender As Object, ByVal e As PosNotifySaleUnloadedEventArgs)
    Public Event PosNotifySaleInTender(ByVal sender As Object, ByVal e As PosNotifySaleInTenderEventArgs)
    Public Event PosNotifySaleDeleted(ByVal sender As Object, ByVal e As PosNotifySaleDeletedEventArgs)
    Public Event PosRequestOperatorLogOn(ByVal sender As Object, ByVal e As PosRequestOperatorLogOnEventArgs)
    Public Event PosNotifyOperatorLoggedOff(ByVal sender As Object, ByVal e As PosNotifyOperatorLoggedOffEventArgs)
    Public Event PosNotifyOperatorUpdated(ByVal sender As Object, ByVal e As PosNotifyOperatorUpdatedEventArgs)
    Public Event PosRequestOperatorStatuses(ByVal sender As Object, ByVal e As PosRequestOperatorStatusesEventArgs)

#End Region

#Region "Member Variables"

    Private m_intListenPort As Int32
    Private m_tlListener As System.Net.Sockets.TcpListener
    Private m_objSyncRoot As New Object()
    Private m_tWatchdog As Threading.Timer
    Private m_lstDevices As New List(Of PosDevice)
    Private m_blnDisposed As Boolean
#End Region

#Region "Constructors"

    ''' <summary>
    ''' Creates a new instance of the PosSyncServer class.
    ''' </summary>
    Public Sub New(ByVal intListenPort As Int32)

        'store the listen port value
        m_intListenPort = intListenPort

        'create the tcp listener
        m_tlListener = New System.Net.Sockets.TcpListener(System.Net.IPAddress.Any, m_intListenPort)

        'start listening
        m_tlListener.Start()

        'begin accepting connections
        m_tlListener.BeginAcceptTcpClient(AddressOf AcceptCallback, Nothing)

        'start the watchdog timer
        m_tWatchdog = New Threading.Timer(AddressOf WatchdogTimer, Nothing, TimeSpan.FromSeconds(10), TimeSpan.FromMilliseconds(-1))

    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Requests that a device unload a sale from the POS.
    ''' </summary>
    ''' <param name="gClientID">The ID of the client that should unload the sale.</param>
    ''' <param name="lngSaleID">The ID of the sale that should be unloaded.</param>
    ''' <returns>Boolen indicating whether the sale was successfully unloaded.  True if the unload operation was denied.</returns>
    Public Function RequestUnloadSale(ByVal gClientID As Guid, ByVal lngSaleID As Int64) As Boolean

        'declare local variables
        Dim pdDevice As PosDevice
        Dim pdTarget As PosDevice = Nothing

        'enclose in a synclock block to ensure that our search is thread safe
        SyncLock m_objSyncRoot
            'iterate through the devices
            For Each pdDevice In m_lstDevices
                'check against the client ID
                If pdDevice.ClientID = gClientID Then
                    'found it
                    pdTarget = pdDevice

                    'exit the loop
                    Exit For

                End If

            Next

        End SyncLock

        'check for a target device
        If pdTarget IsNot Nothing Then
            'have the target unload the sale
            Return pdTarget.RequestUnloadSale(lngSaleID)
        Else
            'the sale is considered unloaded successfully
            Return True
        End If

    End Function

    ''' <summary>
    ''' Requests that a device log an operator out of the POS.
    ''' </summary>
    ''' <param name="gClientID">The ID of the client that should log the operator out.</param>
    ''' <param name="intOperatorCode">The code of the operator that should be logged out.</param>
    ''' <returns>Boolen indicating whether the operator was successfully logged out.  True if the operation log out was denied.</returns>
    Public Function RequestLogOutOperator(ByVal gClientID As Guid, ByVal intOperatorCode As Int32) As Boolean

        'declare local variables
        Dim pdDevice As PosDevice
        Dim pdTarget As PosDevice = Nothing

        'enclose in a synclock block to ensure that our search is thread safe
        SyncLock m_objSyncRoot
            'iterate through the devices
            For Each pdDevice In m_lstDevices
                'check against the client ID
                If pdDevice.ClientID = gClientID Then
                    'found it
                    pdTarget = pdDevice

                    'exit the loop
                    Exit For

                End If

            Next

        End SyncLock

        'check for a target device
        If pdTarget IsNot Nothing Then
            'have the target log out the operator
            Return pdTarget.RequestLogOutOperator(intOperatorCode)
        Else
            'the operator is considered logged out successfully
            Return True
        End If

    End Function

    ''' <summary>
    ''' Sends a Server Broacast packet to every connected device.
    ''' </summary>
    Public Sub BroadcastOperatorUpdated(ByVal intOperatorCode As Int32, ByVal strTerminalName As String, ByVal lngSaleID As Long?, ByVal decTotal As Decimal?, ByVal blnInTender As Boolean?)

        'create a new collection to act as a work list
        Dim lstDevices As New List(Of PosDevice)

        'create a new broadcast packet
        Dim spPacket As New SyncPacketServerBroadcast(SyncPacketServerBroadcastType.OperatorStatusUpdated, intOperatorCode, strTerminalName, lngSaleID, decTotal, blnInTender)

        'use the SyncRoot object to copy our device list
        SyncLock m_objSyncRoot

            'copy the device list
            lstDevices.AddRange(m_lstDevices)

        End SyncLock

        'spawn a thread to update the devices
        Threading.ThreadPool.QueueUserWorkItem(Sub(callstate As Object)
                                                   Try
                                                       'run a parallel loop over our worklist
                                                       Parallel.ForEach(lstDevices, Sub(pdDevice As PosDevice)
                                                                                        'send the packet
                                                                                        Try
                                                                                            'send the packet
                                                                                            pdDevice.SendPacket(spPacket)
                                                                                        Catch

                                                                                        End Try
                                                                                    End Sub)
                                                   Catch

                                                   End Try
                                               End Sub)

    End Sub

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Handles the watchdog timer.
    ''' </summary>
    Private Sub WatchdogTimer()

        Try

            'create a new collection to act as a work list
            Dim lstDevices As New List(Of PosDevice)

            'use the SyncRoot object to copy our device list
            SyncLock m_objSyncRoot

                'copy the device list
                lstDevices.AddRange(m_lstDevices)

            End SyncLock

            'run a parallel loop over our worklist
            Parallel.ForEach(lstDevices, Sub(pdDevice As PosDevice)

                                             'declare a variable to track each device's state
                                             Dim blnLive As Boolean = True

                                             'verify that the device is reachable
                                             Try

                                                 'ping the device and check the response
                                                 'this causes a response error to be thrown
                                                 'in the event that the device's socket is no longer valid.
                                                 'if this is the case, the ping will throw an error (which should never
                                                 'happen but is wrapped in a try-catch to deal with potential framework exceptions)
                                                 If pdDevice.DoCommand(New SyncPacketServerRequest(SyncPacketServerRequestType.Ping)).PosResponseType <> SyncPacketServerResponseType.Pong Then
                                                     'the device is dead or something really bad happened
                                                     blnLive = False
                                                 End If
                                             Catch
                                                 'treat the device as lost
                                                 blnLive = False
                                             End Try

                                             'check for no server response
                                             If Not blnLive Then
                                                 'fire the PosDeviceLost event
                                                 DeviceLost(pdDevice)

                                                 'attempt to dispose of the device
                                                 Try
                                                     'call dispose
                                                     pdDevice.Dispose()
                                                 Catch

                                                 End Try
                                             End If

                                         End Sub)

        Catch ex As Exception

        Finally

            'reset the watchdog to run again in 10 seconds
            Try
                m_tWatchdog.Change(TimeSpan.FromSeconds(10), TimeSpan.FromMilliseconds(-1))
            Catch

            End Try

        End Try

    End Sub

#Region "Socket Handlers"

    ''' <summary>
    ''' Handles accepting new devices and creates a new PosDevice class for them.
    ''' </summary>
    Private Sub AcceptCallback(ByVal ar As IAsyncResult)

        'attempt to grab the client
        Try
            Dim tcp As System.Net.Sockets.TcpClient = m_tlListener.EndAcceptTcpClient(ar)

            'create a new PosDevice instance
            Dim pdDevice As New PosDevice(Me, tcp)

        Catch ex As Exception
            'any errors experienced here will cause the accepting of the device to fail silently
        End Try

        'begin accepting connections again
        Try
            m_tlListener.BeginAcceptTcpClient(AddressOf AcceptCallback, Nothing)
        Catch

        End Try

    End Sub

#End Region

#Region "Packet Handlers"

    ''' <summary>
    ''' Handles server requests.
    ''' </summary>
    ''' <param name="pdDevice">The sender of the packet.</param>
    ''' <param name="spPacket">The packet itself.</param>
    Friend Sub HandleServerRequest(ByVal pdDevice As PosDevice, ByVal spPacket As SyncPacketServerRequest)


    End Sub

    ''' <summary>
    ''' Handles POS requests.
    ''' </summary>
    ''' <param name="pdDevice">The sender of the packet.</param>
    ''' <param name="spPacket">The packet itself.</param>
    Friend Sub HandlePosRequest(ByVal pdDevice As PosDevice, ByVal spPacket As SyncPacketPosRequest)

        'take action based on the PosRequestType
        Select Case spPacket.PosRequestType

            Case SyncPacketPosRequestType.Ping

                'simply return a pong
                pdDevice.SendPacket(New SyncPacketServerResponse(SyncPacketServerResponseType.Pong, spPacket.RequestID))

            Case SyncPacketPosRequestType.RequestSaleOwnership

                'ask the subscribers if we can assume ownership of the sale
                Dim e As New PosRequestSaleOwnershipEventArgs(pdDevice, spPacket.SaleID.Value)
                Try
                    RaiseEvent PosRequestSaleOwnership(Me, e)
                Catch
                    'deny the request on error
                    e.RequestDenied = True
                End Try

                'return the device's response
                If e.RequestDenied Then
                    pdDevice.SendPacket(New SyncPacketServerResponse(SyncPacketServerResponseType.SaleOwnershipFailed, spPacket.RequestID))
                Else
                    pdDevice.SendPacket(New SyncPacketServerResponse(SyncPacketServerResponseType.SaleOwnershipOkay, spPacket.RequestID))
                End If

            Case SyncPacketPosRequestType.NotifySaleCreated

                'fire the subscriber event
                Dim e As New PosNotifySaleCreatedEventArgs(pdDevice, spPacket.SaleID.Value)
                Try
                    RaiseEvent PosNotifySaleCreated(Me, e)
                Catch

                End Try

                'send the response
                pdDevice.SendPacket(New SyncPacketServerResponse(SyncPacketServerResponseType.NotifySaleCreatedOkay, spPacket.RequestID))

            Case SyncPacketPosRequestType.NotifySaleCompleted

                'fire the subscriber event
                Dim e As New PosNotifySaleCompletedEventArgs(pdDevice, spPacket.SaleID.Value)
                Try
                    RaiseEvent PosNotifySaleCompleted(Me, e)
                Catch

                End Try

                'send the response
                pdDevice.SendPacket(New SyncPacketServerResponse(SyncPacketServerResponseType.NotifySaleCompletedOkay, spPacket.RequestID))

            Case SyncPacketPosRequestType.NotifySaleUnloaded

                'fire the subscriber event
                Dim e As New PosNotifySaleUnloadedEventArgs(pdDevice, spPacket.SaleID.Value)
                Try
                    RaiseEvent PosNotifySaleUnloaded(Me, e)
                Catch

                End Try

                'send the response
                pdDevice.SendPacket(New SyncPacketServerResponse(SyncPacketServerResponseType.NotifySaleUnloadedOkay, spPacket.RequestID))

            Case SyncPacketPosRequestType.NotifySaleInTender

                'ask the subscribers if we can set a sale to intender
                Dim e As New PosNotifySaleInTenderEventArgs(pdDevice, spPacket.SaleID.Value, spPacket.InTender.Value)
                Try
                    RaiseEvent PosNotifySaleInTender(Me, e)
                Catch
                    'deny the request on error
                    e.RequestDenied = True
                End Try

                'return the device's response
                If e.RequestDenied Then
                    pdDevice.SendPacket(New SyncPacketServerResponse(SyncPacketServerResponseType.NotifySaleInTenderFailed, spPacket.RequestID))
                Else
                    pdDevice.SendPacket(New SyncPacketServerResponse(SyncPacketServerResponseType.NotifySaleInTenderOkay, spPacket.RequestID))
                End If

            Case SyncPacketPosRequestType.NotifyClientOnline

                'create an event args
                Dim e As New PosNotifyClientOnlineEventArgs(pdDevice)

                'store the client name and version number on the device
                pdDevice.SetClientDetails(spPacket.ClientName, spPacket.ClientVersion)

                'fire the PosNotifyClientOnline event
                Try
                    RaiseEvent PosNotifyClientOnline(Me, e)
                Catch
                    'deny the request on error
                    e.RequestDenied = True
                End Try

                'return the PosResponse to the device
                If e.RequestDenied Then
                    pdDevice.SendPacket(New SyncPacketServerResponse(SyncPacketServerResponseType.NotifyClientOnlineFailed, spPacket.RequestID))
                Else
                    pdDevice.SendPacket(New SyncPacketServerResponse(SyncPacketServerResponseType.NotifyClientOnlineOkay, spPacket.RequestID))
                End If

            Case SyncPacketPosRequestType.NotifyClientOffline

                'create the event args
                Dim e As New PosNotifyClientOfflineEventArgs(pdDevice)

                'the existence of deregistration packets means that for every deregistration,
                'the device could otherwise be reported twice; once here and
                'once when the SocketException is trapped after the client drops connection.
                'in order to avoid this situation, a boolean is used in DeviceLost to 
                'ensure the PosDeviceLost event only fires for devices that are still registered.

                'fire the PosNotifyClientOffline event
                Try
                    RaiseEvent PosNotifyClientOffline(Me, e)
                Catch

                End Try

                'return the PosResponse to the device
                pdDevice.SendPacket(New SyncPacketServerResponse(SyncPacketServerResponseType.NotifyClientOfflineOkay, spPacket.RequestID))

                'unregister the device
                UnregisterDevice(pdDevice)

                'dispose of the device
                Try
                    pdDevice.Dispose()
                Catch

                End Try

            Case SyncPacketPosRequestType.RequestOperatorLogOn

                'ask the subscribers if this operator can log in
                Dim e As New PosRequestOperatorLogOnEventArgs(pdDevice, spPacket.OperatorCode.Value)
                Try
                    RaiseEvent PosRequestOperatorLogOn(Me, e)
                Catch
                    'deny the request on error
                    e.RequestDenied = True
                End Try

                'return the device's response
                If e.RequestDenied Then
                    pdDevice.SendPacket(New SyncPacketServerResponse(SyncPacketServerResponseType.OperatorLogOnFailed, spPacket.RequestID))
                Else
                    pdDevice.SendPacket(New SyncPacketServerResponse(SyncPacketServerResponseType.OperatorLogOnOkay, spPacket.RequestID, e.SaleID))
                End If

            Case SyncPacketPosRequestType.NotifyOperatorLoggedOff

                'fire the subscriber event
                Dim e As New PosNotifyOperatorLoggedOffEventArgs(pdDevice, spPacket.OperatorCode.Value)
                Try
                    RaiseEvent PosNotifyOperatorLoggedOff(Me, e)
                Catch

                End Try

                'send the response
                pdDevice.SendPacket(New SyncPacketServerResponse(SyncPacketServerResponseType.NotifyOperatorLogOffOkay, spPacket.RequestID))

            Case SyncPacketPosRequestType.NotifyOperatorUpdated

                'create the event args
                Dim e As New PosNotifyOperatorUpdatedEventArgs(pdDevice, spPacket.OperatorCode.Value, spPacket.Terminal, spPacket.SaleID, spPacket.Total, spPacket.InTender)

                'return the PosResponse to the device before firing the event
                pdDevice.SendPacket(New SyncPacketServerResponse(SyncPacketServerResponseType.NotifyOperatorUpdatedOkay, spPacket.RequestID))

                'fire the PosNotifyOperatorUpdated event
                Try
                    RaiseEvent PosNotifyOperatorUpdated(Me, e)
                Catch
                    'ignore
                End Try


            Case SyncPacketPosRequestType.RequestOperatorStatuses

                'create a new instance of the PosRequestOperatorStatusesEventArgs class
                Dim e As New PosRequestOperatorStatusesEventArgs(pdDevice)

                'fire the event
                Try
                    RaiseEvent PosRequestOperatorStatuses(Me, e)
                Catch
                    'ignore
                End Try

                'return the operator statuses to the device
                pdDevice.SendPacket(New SyncPacketServerResponse(SyncPacketServerResponseType.OperatorStatuses, spPacket.RequestID, e.OperatorStatuses))

            Case SyncPacketPosRequestType.NotifySaleDeleted

                'fire the subscriber event
                Dim e As New PosNotifySaleDeletedEventArgs(pdDevice, spPacket.SaleID.Value)
                Try
                    RaiseEvent PosNotifySaleDeleted(Me, e)
                Catch

                End Try

                'send the response
                pdDevice.SendPacket(New SyncPacketServerResponse(SyncPacketServerResponseType.NotifySaleDeletedOkay, spPacket.RequestID))

        End Select

    End Sub

#End Region

#Region "Device Tracking"

    ''' <summary>
    ''' Registers a new device.
    ''' </summary>
    ''' <param name="pdDevice">The device to register.</param>
    Friend Sub RegisterDevice(ByVal pdDevice As PosDevice)

        'lock the list and add the device
        SyncLock m_objSyncRoot
            m_lstDevices.Add(pdDevice)
        End SyncLock

    End Sub

    ''' <summary>
    ''' Unregisters a device.
    ''' </summary>
    ''' <param name="pdDevice">The device to deregister.</param>
    Private Sub UnregisterDevice(ByVal pdDevice As PosDevice)

        'lock the list and remove the device
        SyncLock m_objSyncRoot

            'simply remove the device
            If m_lstDevices.Contains(pdDevice) Then m_lstDevices.Remove(pdDevice)

        End SyncLock

    End Sub

    Friend Sub DeviceLost(ByVal pdDevice As PosDevice)

        'deregister the device
        Dim blnRemoved As Boolean

        SyncLock m_objSyncRoot
            If m_lstDevices.Contains(pdDevice) Then
                blnRemoved = True
                m_lstDevices.Remove(pdDevice)
            End If
        End SyncLock

        'fire the event only if it was removed
        If blnRemoved Then
            Try
                RaiseEvent PosDeviceLost(Me, New PosDeviceLostEventArgs(pdDevice))
            Catch ex As Exception
                'ignore
            End Try
        End If

    End Sub

#End Region

#End Region

#Region "IDisposable Support"

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.m_blnDisposed Then
            If disposing Then
                ' dispose of the watchdog timer
                If m_tWatchdog IsNot Nothing Then
                    m_tWatchdog.Dispose()
                    m_tWatchdog = Nothing
                End If

                'stop listening
                If m_tlListener IsNot Nothing Then
                    m_tlListener.Stop()
                    m_tlListener = Nothing
                End If

                'dispose of the registered devices
                Dim lstDevices As New List(Of PosDevice)
                SyncLock m_objSyncRoot
                    lstDevices.AddRange(m_lstDevices)
                    m_lstDevices.Clear()
                End SyncLock
                For Each pdDevice As PosDevice In lstDevices
                    Try
                        pdDevice.Dispose()
                    Catch

                    End Try
                Next

            End If


        End If
        Me.m_blnDisposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
    End Sub

#End Region

End Class

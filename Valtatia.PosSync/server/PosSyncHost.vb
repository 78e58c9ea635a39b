Imports Valtatia.Logging

''' <summary>
''' Keeps the shared state of the tills behind a PosSyncServer: one owner per sale, one terminal
''' per operator, and each operator's last status. A request that another terminal stands in the
''' way of is passed to that terminal (unload the sale, log the operator out), and granted only
''' if it complies. A terminal that goes offline or is lost gives up its sales and operators.
''' </summary>
Public Class PosSyncHost
    Implements IDisposable

    ''' <summary>
    ''' The Handles clauses below are bound through WithEvents on this field, so the server's events
    ''' reach these handlers once the constructor has assigned it.
    ''' </summary>
    Private WithEvents m_pssServer As PosSyncServer

    ' Every table is guarded by m_objSyncRoot, which is never held while a terminal is asked
    ' something, because that terminal's answer may arrive through another handler.
    Private ReadOnly m_objSyncRoot As New Object
    ''' <summary>
    ''' Sale ID to the terminal holding it; a missing key means the sale is free. Terminals are
    ''' compared with Is, so one PosDevice instance stands for one terminal.
    ''' </summary>
    Private ReadOnly m_dicSaleOwners As New Dictionary(Of Long, PosDevice)
    Private ReadOnly m_dicOperatorDevices As New Dictionary(Of Integer, PosDevice)
    ''' <summary>
    ''' Entries here are replaced but never removed, so an operator who logged off stays listed with
    ''' Terminal set to Nothing and keeps the ID of the sale they left.
    ''' </summary>
    Private ReadOnly m_dicOperatorStatuses As New Dictionary(Of Integer, OperatorStatus)

    ''' <summary>
    ''' The port goes straight to PosSyncServer, which Dispose later disposes.
    ''' </summary>
    Public Sub New(ByVal intPort As Integer)
        m_pssServer = New PosSyncServer(intPort)
    End Sub

#Region "Sales"

    ''' <summary>
    ''' The owner is read in one lock section and written in another, with RequestUnloadSale in
    ''' between, so no lock is held while the owner is asked. Example: terminal A holds sale 42 and
    ''' B asks for it; if A agrees, B becomes the owner at once, and A's later unload notice leaves
    ''' 42 with B because ReleaseSale checks the owner.
    ''' </summary>
    Private Sub m_pssServer_PosRequestSaleOwnership(sender As Object, e As PosRequestSaleOwnershipEventArgs) Handles m_pssServer.PosRequestSaleOwnership
        Dim pdOwner As PosDevice = Me.GetSaleOwner(e.SaleID)
        If (pdOwner IsNot Nothing AndAlso pdOwner IsNot e.Device) Then
            If (m_pssServer.RequestUnloadSale(pdOwner.ClientID, e.SaleID) = False) Then
                Log.LogInfo("PosSync", String.Format("{0} denied sale {1}: {2} keeps it", e.Device.ClientName, e.SaleID, pdOwner.ClientName))
                e.RequestDenied = True
                Return
            End If
        End If
        Me.SetSaleOwner(e.SaleID, e.Device)
    End Sub

    ''' <summary>
    ''' A newly created sale goes to its creator, overwriting any existing entry.
    ''' </summary>
    Private Sub m_pssServer_PosNotifySaleCreated(sender As Object, e As PosNotifySaleCreatedEventArgs) Handles m_pssServer.PosNotifySaleCreated
        Me.SetSaleOwner(e.SaleID, e.Device)
    End Sub

    ''' <summary>
    ''' Unlike an ownership request, a sale held elsewhere is not negotiated here: the holder is not
    ''' asked and the tender is simply denied.
    ''' </summary>
    Private Sub m_pssServer_PosNotifySaleInTender(sender As Object, e As PosNotifySaleInTenderEventArgs) Handles m_pssServer.PosNotifySaleInTender
        ' Only a terminal that holds the sale, or finds it free, may take it into tender.
        If (e.InTender = False) Then Return
        SyncLock m_objSyncRoot
            Dim pdOwner As PosDevice = Nothing
            If (m_dicSaleOwners.TryGetValue(e.SaleID, pdOwner) AndAlso pdOwner IsNot e.Device) Then
                e.RequestDenied = True
            Else
                m_dicSaleOwners(e.SaleID) = e.Device
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' The unload only frees the sale if the reporting terminal still holds it.
    ''' </summary>
    Private Sub m_pssServer_PosNotifySaleUnloaded(sender As Object, e As PosNotifySaleUnloadedEventArgs) Handles m_pssServer.PosNotifySaleUnloaded
        SyncLock m_objSyncRoot
            Me.ReleaseSale(e.SaleID, e.Device)
        End SyncLock
    End Sub

    ''' <summary>
    ''' A completed sale is removed whichever terminal reports it.
    ''' </summary>
    Private Sub m_pssServer_PosNotifySaleCompleted(sender As Object, e As PosNotifySaleCompletedEventArgs) Handles m_pssServer.PosNotifySaleCompleted
        SyncLock m_objSyncRoot
            m_dicSaleOwners.Remove(e.SaleID)
        End SyncLock
    End Sub

    Private Sub m_pssServer_PosNotifySaleDeleted(sender As Object, e As PosNotifySaleDeletedEventArgs) Handles m_pssServer.PosNotifySaleDeleted
        SyncLock m_objSyncRoot
            m_dicSaleOwners.Remove(e.SaleID)
        End SyncLock
    End Sub

    ''' <summary>
    ''' The lock is released before returning, so the owner may have changed by the time the caller
    ''' acts on it.
    ''' </summary>
    Private Function GetSaleOwner(ByVal lngSaleID As Long) As PosDevice
        Dim pdOwner As PosDevice = Nothing
        SyncLock m_objSyncRoot
            m_dicSaleOwners.TryGetValue(lngSaleID, pdOwner)
        End SyncLock
        Return pdOwner
    End Function

    Private Sub SetSaleOwner(ByVal lngSaleID As Long, ByVal pdDevice As PosDevice)
        SyncLock m_objSyncRoot
            m_dicSaleOwners(lngSaleID) = pdDevice
        End SyncLock
    End Sub

    ''' <summary>
    ''' Called under the lock. A sale that another terminal has taken since stays with it.
    ''' </summary>
    Private Sub ReleaseSale(ByVal lngSaleID As Long, ByVal pdDevice As PosDevice)
        Dim pdOwner As PosDevice = Nothing
        ' The Is check makes a stale unload from a terminal that has already lost the sale leave
        ' the new owner in place.
        If (m_dicSaleOwners.TryGetValue(lngSaleID, pdOwner) AndAlso pdOwner Is pdDevice) Then m_dicSaleOwners.Remove(lngSaleID)
    End Sub

#End Region

#Region "Operators"

    ''' <summary>
    ''' Same pattern as a sale request: the other terminal is looked up under the lock and then
    ''' asked to log the operator out outside it.
    ''' </summary>
    Private Sub m_pssServer_PosRequestOperatorLogOn(sender As Object, e As PosRequestOperatorLogOnEventArgs) Handles m_pssServer.PosRequestOperatorLogOn
        Dim pdOther As PosDevice = Nothing
        SyncLock m_objSyncRoot
            m_dicOperatorDevices.TryGetValue(e.OperatorCode, pdOther)
        End SyncLock
        If (pdOther IsNot Nothing AndAlso pdOther IsNot e.Device) Then
            If (m_pssServer.RequestLogOutOperator(pdOther.ClientID, e.OperatorCode) = False) Then
                Log.LogInfo("PosSync", String.Format("Operator {0} denied at {1}: busy at {2}", e.OperatorCode, e.Device.ClientName, pdOther.ClientName))
                e.RequestDenied = True
                Return
            End If
        End If

        ' The operator brings the sale they left open, unless another terminal has taken it.
        Dim osStatus As OperatorStatus
        SyncLock m_objSyncRoot
            ' Takes the operator off the old terminal and frees the sale it held for them, while
            ' the status keeps the sale ID; when pdOther is Nothing this changes nothing.
            Me.ReleaseOperator(e.OperatorCode, pdOther)
            osStatus = Nothing
            m_dicOperatorStatuses.TryGetValue(e.OperatorCode, osStatus)
            If (osStatus IsNot Nothing AndAlso osStatus.SaleID.HasValue) Then
                Dim pdOwner As PosDevice = Nothing
                ' Example: operator 7 left sale 42 open. If 42 is free or already this terminal's,
                ' e.SaleID becomes 42 and this terminal claims it. If terminal C has taken 42, the
                ' operator logs on without it.
                If (m_dicSaleOwners.TryGetValue(osStatus.SaleID.Value, pdOwner) = False OrElse pdOwner Is e.Device) Then
                    e.SaleID = osStatus.SaleID
                    m_dicSaleOwners(osStatus.SaleID.Value) = e.Device
                End If
            End If
            ' Total is carried over from the previous status only when e.SaleID carries a sale,
            ' InTender starts as Nothing, and Terminal is the log-on terminal's name.
            osStatus = New OperatorStatus(e.OperatorCode, e.Device.ClientName, e.SaleID, If(e.SaleID.HasValue, osStatus.Total, Nothing), Nothing)
            m_dicOperatorDevices(e.OperatorCode) = e.Device
            m_dicOperatorStatuses(e.OperatorCode) = osStatus
        End SyncLock
        Me.Broadcast(osStatus)
    End Sub

    ''' <summary>
    ''' ReleaseOperator returns Nothing when the operator is not on the reporting terminal, so a
    ''' stale log-off changes nothing and broadcasts nothing.
    ''' </summary>
    Private Sub m_pssServer_PosNotifyOperatorLoggedOff(sender As Object, e As PosNotifyOperatorLoggedOffEventArgs) Handles m_pssServer.PosNotifyOperatorLoggedOff
        Dim osStatus As OperatorStatus
        SyncLock m_objSyncRoot
            osStatus = Me.ReleaseOperator(e.OperatorCode, e.Device)
        End SyncLock
        If (osStatus IsNot Nothing) Then Me.Broadcast(osStatus)
    End Sub

    ''' <summary>
    ''' The status is taken as the terminal reports it and moves the operator to the sender; the
    ''' sale owner table is not touched here.
    ''' </summary>
    Private Sub m_pssServer_PosNotifyOperatorUpdated(sender As Object, e As PosNotifyOperatorUpdatedEventArgs) Handles m_pssServer.PosNotifyOperatorUpdated
        Dim osStatus As New OperatorStatus(e.OperatorCode, e.Terminal, e.SaleID, e.Total, e.InTender)
        SyncLock m_objSyncRoot
            m_dicOperatorDevices(e.OperatorCode) = e.Device
            m_dicOperatorStatuses(e.OperatorCode) = osStatus
        End SyncLock
        Me.Broadcast(osStatus)
    End Sub

    ''' <summary>
    ''' Copied under the lock, so the caller gets the entries as they stood at that moment.
    ''' </summary>
    Private Sub m_pssServer_PosRequestOperatorStatuses(sender As Object, e As PosRequestOperatorStatusesEventArgs) Handles m_pssServer.PosRequestOperatorStatuses
        SyncLock m_objSyncRoot
            e.OperatorStatuses.AddRange(m_dicOperatorStatuses.Values)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Called under the lock. Takes the operator off pdDevice, which gives up the operator's sale;
    ''' the status keeps the sale, so the operator can pick it up at the next log-on. Returns the
    ''' new status, or Nothing when the operator was not on pdDevice.
    ''' </summary>
    Private Function ReleaseOperator(ByVal intOperatorCode As Integer, ByVal pdDevice As PosDevice) As OperatorStatus
        Dim pdCurrent As PosDevice = Nothing
        ' The Is check ignores a terminal that no longer holds the operator.
        If (m_dicOperatorDevices.TryGetValue(intOperatorCode, pdCurrent) = False OrElse pdCurrent IsNot pdDevice) Then Return Nothing
        m_dicOperatorDevices.Remove(intOperatorCode)

        Dim osStatus As OperatorStatus = Nothing
        ' If no status exists, the operator is still taken off the terminal, but nothing is
        ' returned, so nothing is broadcast.
        If (m_dicOperatorStatuses.TryGetValue(intOperatorCode, osStatus) = False) Then Return Nothing
        If (osStatus.SaleID.HasValue) Then Me.ReleaseSale(osStatus.SaleID.Value, pdDevice)
        ' A new status object replaces the old one; Terminal set to Nothing marks the operator as
        ' logged off.
        osStatus = New OperatorStatus(intOperatorCode, Nothing, osStatus.SaleID, osStatus.Total, osStatus.InTender)
        m_dicOperatorStatuses(intOperatorCode) = osStatus
        Return osStatus
    End Function

    ''' <summary>
    ''' Each caller invokes this only after its lock section has ended, so sending to terminals
    ''' never happens under m_objSyncRoot.
    ''' </summary>
    Private Sub Broadcast(ByVal osStatus As OperatorStatus)
        m_pssServer.BroadcastOperatorUpdated(osStatus.OperatorCode, osStatus.Terminal, osStatus.SaleID, osStatus.Total, osStatus.InTender)
    End Sub

#End Region

#Region "Terminals"

    ''' <summary>
    ''' Only logged; a terminal coming online changes no table.
    ''' </summary>
    Private Sub m_pssServer_PosNotifyClientOnline(sender As Object, e As PosNotifyClientOnlineEventArgs) Handles m_pssServer.PosNotifyClientOnline
        Log.LogInfo("PosSync", String.Format("{0} online ({1})", e.Device.ClientName, e.Device.ClientVersion))
    End Sub

    Private Sub m_pssServer_PosNotifyClientOffline(sender As Object, e As PosNotifyClientOfflineEventArgs) Handles m_pssServer.PosNotifyClientOffline
        Log.LogInfo("PosSync", e.Device.ClientName & " offline")
        Me.ReleaseDevice(e.Device)
    End Sub

    Private Sub m_pssServer_PosDeviceLost(sender As Object, e As PosDeviceLostEventArgs) Handles m_pssServer.PosDeviceLost
        Log.LogInfo("PosSync", e.Device.ClientName & " lost")
        Me.ReleaseDevice(e.Device)
    End Sub

    ''' <summary>
    ''' Operators are released first, which frees their sales through ReleaseSale; then any sale
    ''' still owned by the terminal is dropped. ToList takes the keys first because removing from a
    ''' Dictionary while enumerating it throws.
    ''' </summary>
    Private Sub ReleaseDevice(ByVal pdDevice As PosDevice)
        Dim lstReleased As New List(Of OperatorStatus)
        SyncLock m_objSyncRoot
            For Each intOperatorCode As Integer In m_dicOperatorDevices.Where(Function(kvp) kvp.Value Is pdDevice).Select(Function(kvp) kvp.Key).ToList
                Dim osStatus As OperatorStatus = Me.ReleaseOperator(intOperatorCode, pdDevice)
                If (osStatus IsNot Nothing) Then lstReleased.Add(osStatus)
            Next
            For Each lngSaleID As Long In m_dicSaleOwners.Where(Function(kvp) kvp.Value Is pdDevice).Select(Function(kvp) kvp.Key).ToList
                m_dicSaleOwners.Remove(lngSaleID)
            Next
        End SyncLock
        ' Broadcast after the lock is released, one message per operator that was on the terminal.
        lstReleased.ForEach(AddressOf Me.Broadcast)
    End Sub

#End Region

    ''' <summary>
    ''' Only the server is disposed; the tables are left as they are.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        m_pssServer.Dispose()
    End Sub
End Class

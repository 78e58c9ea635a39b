' Keeps one shared sync-server connection for the terminal and mirrors local operator and sale
' state to it. A self-rearming watchdog timer pings the server. The network event handlers update
' a shared operator-status table and pass server requests to the UI thread. Every Notify/Request
' call is wrapped in a loop: a PosSyncDisconnectedException runs the blocking Reconnect, then the
' call is retried. Local state is saved even when no client exists, so SendCurrentStatus can
' replay it after a new connection. Callers must log an operator on and create or load a sale
' before the total and tender updates reach the server.
Imports System.Threading
Imports System.Windows.Forms
Imports Valtatia.Logging
Imports Valtatia.PosSync

Partial Public Class PosSync
	''' <summary>
	''' WithEvents wires the Handles methods below to whichever client instance is currently
	''' assigned, so replacing the field moves the subscriptions to the new client.
	''' </summary>
	Private Shared WithEvents ms_pscClient As PosSyncClient

  Private Shared ms_tWatchdog As Threading.Timer
  ''' <summary>
  ''' Guards creation and disposal of the client, and the operator-status dictionary, between the
  ''' watchdog thread, network events and UI callers.
  ''' </summary>
  Private Shared ms_objSyncRoot As New Object
  Private Shared ms_intOperatorCode As Integer? = Nothing
  Private Shared ms_lngSaleID As Long? = Nothing
  Private Shared ms_decTotal As Decimal? = Nothing
  Private Shared ms_blnInTender As Boolean
  ''' <summary>
  ''' Set by Connect and cleared by Close; the watchdog does nothing while it is False.
  ''' </summary>
  Private Shared ms_blnShouldBeConnected As Boolean
  ''' <summary>
  ''' Unlike ms_lngSaleID, this is not cleared when a sale completes, unloads or is deleted, so
  ''' SetTenderState can still address the last sale afterwards.
  ''' </summary>
  Private Shared ms_lngLastSaleID As Long
  ''' <summary>
  ''' Keyed by operator code. It is rebuilt by RefreshOperators and updated by server broadcasts.
  ''' </summary>
  Private Shared ms_dicOperatorStatuses As New Dictionary(Of Integer, OperatorStatus)

  Shared Sub New()
    ' One-shot timer with an infinite period. WatchdogTimer re-arms it after each run, so runs
    ' never overlap even if a reconnect blocks for a long time.
    ms_tWatchdog = New Threading.Timer(Sub(objState) WatchdogTimer(), Nothing, TimeSpan.FromSeconds(5), Timeout.InfiniteTimeSpan)
  End Sub

  Private Shared Sub WatchdogTimer()
    Try
      If (ms_blnShouldBeConnected = True) Then
        UpdateConnection()
        ' A failed ping is turned into an exception so it shares the Catch path with connection
        ' errors.
        If (ms_pscClient Is Nothing = False AndAlso ms_pscClient.Ping() = False) Then Throw New Exception
      End If
    Catch
      Reconnect()
    End Try
    ' Copied to a local because Close can set the field to Nothing from another thread between the
    ' check and the Change call.
    Dim tWatchdog As Threading.Timer = ms_tWatchdog
    If (tWatchdog Is Nothing = False) Then
      Try
        ' The ObjectDisposedException is swallowed because Close may dispose the timer while this
        ' run is still finishing.
        tWatchdog.Change(TimeSpan.FromSeconds(5), TimeSpan.FromMilliseconds(-1))
      Catch ex As ObjectDisposedException
      End Try
    End If
  End Sub
  Public Shared Sub Connect()
    ms_blnShouldBeConnected = True
    ' Close disposes and nulls the timer, so a Connect after a Close must create it again.
    If (ms_tWatchdog Is Nothing = True) Then ms_tWatchdog = New Threading.Timer(Sub(objState) WatchdogTimer(), Nothing, TimeSpan.FromSeconds(5), Timeout.InfiniteTimeSpan)
    Reconnect()
  End Sub
  Public Shared Sub Close()
    ms_blnShouldBeConnected = False
    ' The watchdog is stopped before the client is disposed so it cannot start a reconnect on the
    ' client being torn down.
    If (ms_tWatchdog Is Nothing = False) Then ms_tWatchdog.Dispose() : ms_tWatchdog = Nothing
    If (ms_pscClient Is Nothing = False) Then ms_pscClient.Dispose() : ms_pscClient = Nothing
  End Sub
	Public Shared Sub UpdateConnection()
		SyncLock (ms_objSyncRoot)
			' Creates a client only when none exists and a server and positive port are
			' configured; an existing healthy client is left alone.
			If (ms_pscClient Is Nothing = True AndAlso String.IsNullOrEmpty(Config.SyncServer) = False AndAlso Config.SyncPort > 0) Then
				Try
					ms_pscClient = New PosSyncClient(Config.SyncServer, Config.SyncPort)
					' Operators are fetched and the local status replayed right after connecting,
					' so the server and the local table agree before any other call.
					ms_pscClient.Connect(Settings.TerminalName, POSVersion)
					RefreshOperators()
					SendCurrentStatus()
				Catch
					' On any failure the half-built client is discarded so the next watchdog run
					' tries again from scratch.
					If (ms_pscClient Is Nothing = False) Then ms_pscClient.Dispose()
					ms_pscClient = Nothing
				End Try
			ElseIf (ms_pscClient Is Nothing = False) Then
				' Clearing the server or port in config drops the live client and the cached
				' operator statuses.
				If (String.IsNullOrEmpty(Config.SyncServer) = True OrElse Config.SyncPort = 0) Then
					ms_pscClient.Dispose()
					ms_pscClient = Nothing
					ms_dicOperatorStatuses.Clear()
				End If
			Else
				' Do nothing
			End If
		End SyncLock
	End Sub
  Public Shared Sub Reconnect()
    Using mreComplete As New ManualResetEvent(False)
		' Runs the reconnecting dialog on its own STA thread, because a WinForms message loop
		' needs STA. The thread is a background thread so it cannot keep the process alive.
		Dim thrReconnect As New Thread(Sub()
																		 Do
                                       Using frmDialog As New frmPosSyncReconnecting
                                         ' Blocks until the dialog's message loop ends. If
                                         ' replaying the status then throws, the loop shows the
                                         ' dialog again.
                                         Application.Run(frmDialog)
                                         Try
                                           SendCurrentStatus()
                                           mreComplete.Set()
                                           Exit Do
                                         Catch : End Try
                                       End Using
                                     Loop
                                   End Sub) With {.Name = "POS Sync Reconnect",
                                                  .IsBackground = True}
    thrReconnect.TrySetApartmentState(ApartmentState.STA)
		thrReconnect.Start()

    ' The caller stays blocked until the status has been resent successfully. Because of this, the
    ' retry loops elsewhere call Reconnect and then simply repeat their call.
    mreComplete.WaitOne()
    End Using
  End Sub
	Public Shared Function InternalReconnect() As Boolean
		SyncLock (ms_objSyncRoot)
			' Any existing client is always thrown away first, even a working one, along with its
			' cached operator list.
			If (ms_pscClient Is Nothing = False) Then
				Try
					ms_pscClient.Dispose()
				Catch : End Try
				ms_pscClient = Nothing
				ms_dicOperatorStatuses.Clear()
			End If

			If (String.IsNullOrEmpty(Config.SyncServer) = False AndAlso Config.SyncPort > 0) Then
				Try
					ms_pscClient = New PosSyncClient(Config.SyncServer, Config.SyncPort)
					ms_pscClient.Connect(Settings.TerminalName, POSVersion)
					RefreshOperators()
					SendCurrentStatus()
					Return True
				Catch
					If (ms_pscClient Is Nothing = False) Then ms_pscClient.Dispose()
					ms_pscClient = Nothing
					Return False
				End Try
			Else
				' With no server configured there is nothing to connect to, and this counts as
				' success.
				Return True
			End If
		End SyncLock
	End Function
	Public Shared Function GetOperatorStatuses() As Dictionary(Of Integer, OperatorStatus)
		' Returns a copy taken under the lock, so callers can enumerate it while broadcasts change
		' the live dictionary.
		Dim dicReturn As New Dictionary(Of Integer, OperatorStatus)
		SyncLock (ms_objSyncRoot)
			For Each kvpThis As KeyValuePair(Of Integer, OperatorStatus) In ms_dicOperatorStatuses
				dicReturn.Add(kvpThis.Key, kvpThis.Value)
			Next kvpThis
		End SyncLock
		Return dicReturn
	End Function
	Public Shared Function RequestOperator(intOperatorCode As Integer) As Boolean
		' Asking again for the operator who is already active returns True without a server call.
		If (ms_intOperatorCode Is Nothing OrElse ms_intOperatorCode.Value <> intOperatorCode) Then
			If (ms_pscClient Is Nothing = False) Then
				Dim posResult As PosOperatorLogOnResult
				Do
					Try
						posResult = ms_pscClient.RequestOperatorLogOn(intOperatorCode)
					Catch ex As PosSyncDisconnectedException
						Reconnect()
						Continue Do
					End Try
					Exit Do
				Loop
				' A null result from the server is treated as a refusal.
				If (posResult Is Nothing) Then Return False
				If (posResult.Success = True) Then
					ms_intOperatorCode = intOperatorCode
					' The server may hand back a sale already open for this operator. A missing
					' SaleID stores 0 in ms_lngLastSaleID through GetValueOrDefault.
					ms_lngSaleID = posResult.SaleID
          ms_lngLastSaleID = posResult.SaleID.GetValueOrDefault
					ms_decTotal = Nothing
					ms_blnInTender = False
				Else
					Return False
				End If
			Else
				' With no client the terminal works offline and every logon is allowed.
				Return True
			End If
		Else
			' Do nothing
		End If
		Return True
	End Function
	Public Shared Sub OnLogOffOperator()
		If (ms_pscClient Is Nothing = False) Then

			' Close any active sale
			If (ms_lngSaleID Is Nothing = False AndAlso ms_blnInTender = True) Then
				' Mark out of tender if necessary
				ms_blnInTender = False : Do : Try : ms_pscClient.NotifySaleInTender(ms_lngSaleID, ms_blnInTender) : Catch ex As PosSyncDisconnectedException : Reconnect() : Continue Do : End Try : Exit Do : Loop
			End If
			If (ms_intOperatorCode Is Nothing = False AndAlso ms_intOperatorCode Is Nothing = False) Then
				Do
					Try
						ms_pscClient.NotifyOperatorLoggedOff(ms_intOperatorCode)
					Catch ex As PosSyncDisconnectedException
						Reconnect()
						Continue Do
					End Try
					Exit Do
				Loop
			End If
		End If

		' Clear saved states
		ms_lngSaleID = Nothing
		ms_decTotal = Nothing
		ms_blnInTender = False
		ms_intOperatorCode = Nothing
	End Sub
  Public Shared Sub OnSaleCreated(lngSaleID As Long)
    If (ms_pscClient Is Nothing = False) Then
      Do
        Try
          ms_pscClient.NotifySaleCreated(lngSaleID)
        Catch ex As PosSyncDisconnectedException
          Reconnect()
          Continue Do
        End Try
        Exit Do
      Loop
    End If

    ' Set saved states
    ms_lngSaleID = lngSaleID
    ms_lngLastSaleID = lngSaleID
    ' A new sale starts with a total of 0. A later SetTotal(0) therefore sends nothing, and a
    ' SetTotal(12.50) sends one update.
    ms_decTotal = 0
    ms_blnInTender = False
  End Sub
  Public Shared Sub OnSaleDeleted()
		If (ms_pscClient Is Nothing = False) Then
			If (ms_lngSaleID Is Nothing = False) Then
  Do
    Try
					ms_pscClient.NotifySaleDeleted(ms_lngSaleID)
        Catch ex As PosSyncDisconnectedException
          Reconnect()
          Continue Do
        End Try
        Exit Do
      Loop
			End If
		End If

		' Clear saved states
		ms_lngSaleID = Nothing
		ms_decTotal = Nothing
		ms_blnInTender = False
	End Sub

	''' <summary>
	''' Returns True without asking the server when the sale is already the active one, or when
	''' running offline; returns False when the server refuses ownership.
	''' </summary>
	Public Shared Function RequestSaleLoad(lngSaleID As Long) As Boolean
		If (ms_lngSaleID Is Nothing OrElse ms_lngSaleID.Value <> lngSaleID) Then
			If (ms_pscClient Is Nothing = False) Then
				Dim blnOwns As Boolean
  Do
    Try
					blnOwns = ms_pscClient.RequestSaleOwnership(lngSaleID)
    Catch ex As PosSyncDisconnectedException
      Reconnect()
      Continue Do
    End Try
    Exit Do
  Loop
	If (blnOwns = True) Then
		ms_lngSaleID = lngSaleID
		ms_lngLastSaleID = lngSaleID
		ms_decTotal = 0
		ms_blnInTender = False
	Else
		Return False
	End If
			Else
				Return True
			End If
		Else
			' Do nothing
		End If
		Return True
	End Function
	Public Shared Sub OnUnloadSale()
		If (ms_pscClient Is Nothing = False) Then
			If (ms_lngSaleID Is Nothing = False) Then

				' Mark out of tender if necessary
				If (ms_blnInTender = True) Then
					' Tender is cleared on the server before the unload notification, in the same
					' order as at logoff.
					Do : Try : ms_pscClient.NotifySaleInTender(ms_lngSaleID, False) : Catch ex As PosSyncDisconnectedException : Reconnect() : Continue Do : End Try : Exit Do : Loop
				End If

				' Unload sale
				Do : Try : ms_pscClient.NotifySaleUnloaded(ms_lngSaleID) : Catch ex As PosSyncDisconnectedException : Reconnect() : Continue Do : End Try : Exit Do : Loop
			End If
		End If

		' Clear saved states
		ms_lngSaleID = Nothing
		ms_decTotal = Nothing
		ms_blnInTender = False
	End Sub

	Public Shared Sub SetTotal(decTotal As Decimal)
		' Sends only on change. For example, with a stored 12.50, SetTotal(12.50) does nothing and
		' SetTotal(15) sends one operator update.
		If (ms_decTotal Is Nothing OrElse ms_decTotal.Value <> decTotal) Then

			' Save state
			ms_decTotal = decTotal
			If (ms_pscClient Is Nothing = False AndAlso ms_intOperatorCode Is Nothing = False) Then

				' Update server
    Do
      Try
					' Operator updates carry the terminal, sale, total and tender together, so the
					' server always receives a complete snapshot.
					ms_pscClient.NotifyOperatorUpdated(ms_intOperatorCode, Settings.TerminalName, ms_lngSaleID, ms_decTotal, ms_blnInTender)
      Catch ex As PosSyncDisconnectedException
        Reconnect()
        Continue Do
      End Try
      Exit Do
    Loop
  End If
		Else
			' Do nothing
		End If
	End Sub
	Public Shared Sub SetTenderState(blnInTender As Boolean)
		' The new state is stored even when offline, so SendCurrentStatus can replay it later.
		If (ms_blnInTender <> blnInTender) Then

			' Save state
			ms_blnInTender = blnInTender
			If (ms_pscClient Is Nothing = False) Then

				' Update sale
  Do
    Try
					' Uses the last sale ID, which stays valid after OnSaleCompleted has cleared
					' ms_lngSaleID.
					ms_pscClient.NotifySaleInTender(ms_lngLastSaleID, blnInTender)
    Catch ex As PosSyncDisconnectedException
      Reconnect()
      Continue Do
    End Try
    Exit Do
  Loop
End If
			If (ms_pscClient Is Nothing = False AndAlso ms_intOperatorCode Is Nothing = False) Then

				' Update operator
  Do
    Try
					ms_pscClient.NotifyOperatorUpdated(ms_intOperatorCode, Settings.TerminalName, ms_lngSaleID, ms_decTotal, ms_blnInTender)
    Catch ex As PosSyncDisconnectedException
      Reconnect()
      Continue Do
    End Try
    Exit Do
  Loop
End If
		Else
			' Do nothing
		End If
	End Sub
	Public Shared Sub OnSaleCompleted()
		If (ms_pscClient Is Nothing = False AndAlso ms_lngSaleID Is Nothing = False) Then
			Do
				Try
					ms_pscClient.NotifySaleCompleted(ms_lngSaleID)
				Catch ex As PosSyncDisconnectedException
					Reconnect()
					Continue Do
				End Try
				Exit Do
			Loop
			' Sale and total are cleared before the operator update, so the server sees the
			' operator with no open sale.
			ms_lngSaleID = Nothing
			ms_decTotal = Nothing
			If (ms_intOperatorCode Is Nothing = False) Then
				Do
					Try
						ms_pscClient.NotifyOperatorUpdated(ms_intOperatorCode, Settings.TerminalName, ms_lngSaleID, ms_decTotal, ms_blnInTender)
					Catch ex As PosSyncDisconnectedException
						Reconnect()
						Continue Do
					End Try
					Exit Do
				Loop
			End If
		End If
		' Also cleared here for the offline path, where the block above is skipped.
		ms_lngSaleID = Nothing
    ms_decTotal = Nothing
  End Sub

	''' <summary>
	''' Upserts the broadcast status under the lock. BeginInvoke then posts the UI notification
	''' without making the network thread wait for the UI.
	''' </summary>
	Private Shared Sub ms_pscClient_ServerBroadcastUserUpdated(sender As Object, e As ServerBroadcastUserUpdatedEventArgs) Handles ms_pscClient.ServerBroadcastUserUpdated
		Dim osThis As New OperatorStatus(e.OperatorCode, e.Terminal, e.SaleID, e.Total, e.InTender)
		SyncLock (ms_objSyncRoot)
			If (ms_dicOperatorStatuses.ContainsKey(osThis.OperatorCode) = True) Then
				ms_dicOperatorStatuses(e.OperatorCode) = osThis
			Else
				ms_dicOperatorStatuses.Add(e.OperatorCode, osThis)
			End If
		End SyncLock

		' InvokeOnDisplayThread
		g_objDisplayManager.PrimaryForm.BeginInvoke(Sub() DispatchOperatorsUpdated())
	End Sub
	Private Shared Sub ms_pscClient_ServerRequestLogOutOperator(sender As Object, e As ServerRequestLogOutOperatorEventArgs) Handles ms_pscClient.ServerRequestLogOutOperator
		If (ms_intOperatorCode Is Nothing = False AndAlso ms_intOperatorCode.Value = e.OperatorCode) Then
			' A logout is refused while in tender or while a dialog owned by the primary or sale
			' screen is open.
			If (ms_blnInTender = True OrElse IsOperatorBusy()) Then
				Log.LogInfo("PosSync: Server requested operator logout, but operator is busy. Denying.")
				e.RequestDenied = True
			Else
				Log.LogInfo("PosSync: Server requested operator logout. Complying.")

				' InvokeOnDisplayThread
        g_objDisplayManager.PrimaryForm.Invoke(Sub() DispatchServerRequestLogOutOperator())
        Log.LogInfo("PosSync: Sale screen logged off operator. Responding affirmative to server.")
			End If
		End If
	End Sub
  Private Shared Sub ms_pscClient_ServerRequestUnloadSale(sender As Object, e As ServerRequestUnloadSaleEventArgs) Handles ms_pscClient.ServerRequestUnloadSale
    ' Only a request for this terminal's active sale, with an operator logged on, is considered;
    ' any other sale is ignored and not denied.
    If (ms_intOperatorCode Is Nothing = False AndAlso ms_lngSaleID Is Nothing = False AndAlso ms_lngSaleID.Value = e.SaleID) Then
      If (ms_blnInTender = True OrElse IsOperatorBusy()) Then
        Log.LogInfo("PosSync: Server requested sale unload, but operator is busy. Denying.")
        e.RequestDenied = True
      Else
        Log.LogInfo("PosSync: Server requested sale unload. Complying.")

        ' InvokeOnDisplayThread
        g_objDisplayManager.PrimaryForm.Invoke(Sub() DispatchServerRequestUnloadSale())
        Log.LogInfo("Sale screen unloaded sale. Responding affirmative to server.")
      End If
    End If
  End Sub
  Private Shared Sub ms_pscClient_ConnectionLost(sender As Object, e As EventArgs) Handles ms_pscClient.ConnectionLost
    ' Blocks this event's thread until the status has been resent on a new connection.
    Reconnect()
  End Sub
  Private Shared Sub SendCurrentStatus()
		If (ms_pscClient Is Nothing = False) Then
      If (ms_lngSaleID Is Nothing = False) Then
        ' Reclaims ownership of the active sale, then restores its tender flag. Exceptions are not
        ' caught here and go back to the caller.
        ms_pscClient.RequestSaleOwnership(ms_lngSaleID)
        ms_pscClient.NotifySaleInTender(ms_lngSaleID, ms_blnInTender)
      End If
    End If
    If (ms_pscClient Is Nothing = False AndAlso ms_intOperatorCode Is Nothing = False) Then
      ms_pscClient.NotifyOperatorUpdated(ms_intOperatorCode, Settings.TerminalName, ms_lngSaleID, ms_decTotal, ms_blnInTender)
    End If
  End Sub
  Private Shared Sub RefreshOperators()
    Dim lstOperators As List(Of OperatorStatus)
    ' A lost connection is the callers' to handle: they drop the client and the watchdog reconnects.
    lstOperators = ms_pscClient.RequestOperatorStatuses

    SyncLock (ms_objSyncRoot)
      ' The table is rebuilt from scratch; if the server returns an operator code twice, the later
      ' entry wins.
      ms_dicOperatorStatuses.Clear()
      For Each osThis As OperatorStatus In lstOperators
        If (ms_dicOperatorStatuses.ContainsKey(osThis.OperatorCode) = True) Then
          ms_dicOperatorStatuses(osThis.OperatorCode) = osThis
        Else
          ms_dicOperatorStatuses.Add(osThis.OperatorCode, osThis)
        End If
      Next
    End SyncLock
  End Sub
  Private Shared Function IsOperatorBusy() As Boolean
    Dim frmPrimaryForm As Form = Nothing
    Dim frmSaleScreen As Form = Nothing

    If (Application.OpenForms.Count > 0) Then
      ' Forms are checked in open order. A form is tested only after both the primary form and a
      ' sale screen have been seen before it in the list.
      For Each frmThis As Form In Application.OpenForms
        ' Find the primary form
        If (TypeOf frmThis Is frmPrimary) = True Then frmPrimaryForm = frmThis : Continue For

        ' If the primary form has been found, try to find the sale screen
				If (frmPrimaryForm Is Nothing = False AndAlso ((TypeOf frmThis Is frmSaleSalesScreen) OrElse TypeOf frmThis Is frmSaleSalesScreenMenu)) Then
          frmSaleScreen = frmThis
          Continue For
        End If

				' If the primary form and sale screen have both been found, check if this form is modal to either
				If (frmPrimaryForm Is Nothing = False AndAlso frmSaleScreen Is Nothing = False) Then
					' Any form owned directly or through a chain of owners by the primary form or
					' the sale screen, such as a modal dialog, counts as busy.
					If (DoesFormHaveOwnerRecurse(frmThis, frmPrimaryForm) = True) Then Return True
					If (DoesFormHaveOwnerRecurse(frmThis, frmSaleScreen) = True) Then Return True
				End If

			Next frmThis
		End If
		Return False
	End Function
  Private Shared Function DoesFormHaveOwnerRecurse(fStartingForm As Form, fParentForm As Form) As Boolean
    Dim fThis As Form = fStartingForm
    ' Walks up the Owner chain; the starting form itself is never compared with the parent.
    Do While (fThis Is Nothing = False AndAlso fThis.Owner Is Nothing = False)
      If (Object.ReferenceEquals(fThis.Owner, fParentForm) = True) Then Return True
      fThis = fThis.Owner
    Loop
    Return False
  End Function
End Class

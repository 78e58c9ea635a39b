' Provides instance-level events for the shared sync connection: each new PosSync instance
' registers itself, and Dispose removes it again. The static dispatchers, which the network
' handlers reach through the UI thread, raise the event only on the most recently registered
' instance. A screen that creates its own instance therefore takes over the notifications until it
' is disposed, and the previous instance receives them again afterwards.
Imports System.Windows.Forms

Imports Valtatia.Logging
Imports Valtatia.PosSync

Partial Public Class PosSync
  Implements IDisposable

	Public Event OperatorsUpdated As EventHandler
	Public Event ServerRequestLogOutOperator As EventHandler
	Public Event ServerRequestUnloadSale As EventHandler

  ''' <summary>
  ''' Also used as the lock object, so registration and dispatch never overlap.
  ''' </summary>
  Private Shared ms_lstInstances As New List(Of PosSync)
  Private Shared Sub RegisterInstance(psInstance As PosSync)
    SyncLock (ms_lstInstances)
      If (ms_lstInstances.Contains(psInstance) = False) Then
        ms_lstInstances.Add(psInstance)
      End If
    End SyncLock
  End Sub
  Private Shared Sub UnregisterInstance(psInstance As PosSync)
    SyncLock (ms_lstInstances)
      ms_lstInstances.Remove(psInstance)
    End SyncLock
  End Sub

	Private Shared Sub DispatchOperatorsUpdated()
    SyncLock (ms_lstInstances)
      If (ms_lstInstances.Count > 0) Then
        ' Only the last instance in the list is notified, never all of them.
        ms_lstInstances(ms_lstInstances.Count - 1).OnOperatorsUpdated()
      End If
    End SyncLock
  End Sub
	Private Shared Sub DispatchServerRequestLogOutOperator()
    SyncLock (ms_lstInstances)
      If (ms_lstInstances.Count > 0) Then
        ms_lstInstances(ms_lstInstances.Count - 1).OnServerRequestLogOutOperator()
      End If
    End SyncLock
  End Sub
  Private Shared Sub DispatchServerRequestUnloadSale()
    SyncLock (ms_lstInstances)
      If (ms_lstInstances.Count > 0) Then
        ms_lstInstances(ms_lstInstances.Count - 1).OnServerRequestUnloadSale()
      End If
    End SyncLock
  End Sub

  Public Sub New()
    RegisterInstance(Me)
    Log.LogDebug("PosSync", "PosSync proxy created")
  End Sub
	Private Sub OnOperatorsUpdated()
		RaiseEvent OperatorsUpdated(Me, EventArgs.Empty)
	End Sub
	Private Sub OnServerRequestLogOutOperator()
		RaiseEvent ServerRequestLogOutOperator(Me, EventArgs.Empty)
	End Sub
  Private Sub OnServerRequestUnloadSale()
    RaiseEvent ServerRequestUnloadSale(Me, EventArgs.Empty)
  End Sub

  Private m_blnDisposed As Boolean
  Protected Overridable Sub Dispose(disposing As Boolean)
    ' The flag makes repeated Dispose calls do nothing after the first.
    If (Not Me.m_blnDisposed) Then
      If (disposing) Then
        ' Unregistering here returns the notifications to the previously created instance that is
        ' still registered.
        UnregisterInstance(Me)
        Log.LogDebug("PosSync", "PosSync proxy destroyed")
      End If
      Me.m_blnDisposed = True
    End If
  End Sub
  Public Sub Dispose() Implements IDisposable.Dispose
    Me.Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub
End Class

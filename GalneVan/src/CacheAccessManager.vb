' Loads a named data cache on a background thread, with the actual loading done by whoever handles
' RequestLoadData. A one-count semaphore marks a load in progress. The caller that obtains it sets
' the state to Loading and starts the thread. The completion handler then sets Loaded or Failed
' and releases it. Callers can start a load without waiting, start one and block, or block only
' while data is missing or loading.
#Region "Directives"
Imports System.Threading
Imports Valtatia.Logging
#End Region

Public Class CacheAccessManager

    Public Event RequestLoadData(sender As Object, e As EventArgs)

    Private Class LockObject
        Private m_sSemaphore As New Semaphore(1, 1)

        Public Sub Obtain()
            m_sSemaphore.WaitOne()
        End Sub

        Public Function TryObtain() As Boolean
            ' The 1 ms timeout returns False while a load holds the semaphore, so a refresh
            ' requested during a load is skipped rather than queued.
            Return m_sSemaphore.WaitOne(1)
        End Function

        Public Sub Release()
            m_sSemaphore.Release()
        End Sub

        ''' <summary>
        ''' Blocks until the current load releases, then releases again at once so other waiters
        ''' also pass; returns immediately when no load is running.
        ''' </summary>
        Public Sub WaitForRelease()
            m_sSemaphore.WaitOne()
            m_sSemaphore.Release()
        End Sub
    End Class

    Private Class BackgroundTask
        Public Sub Run(strName As String)
            m_tThread = New Thread(AddressOf ThreadProc)
            m_tThread.IsBackground = True
            m_tThread.Name = "BackgroundTask(" & strName & ")"
            m_tThread.Start()
        End Sub

        Private Sub ThreadProc()
            ' Catching here ensures Complete is raised even when a DoWork handler throws, which is
            ' what releases the semaphore.
            Try
                RaiseEvent DoWork(Me, EventArgs.Empty)
                RaiseEvent Complete(Me, New CompleteEventArgs(True))
            Catch ex As Exception
                RaiseEvent Complete(Me, New CompleteEventArgs(False))
            End Try
        End Sub

        Public Event DoWork(sender As Object, e As EventArgs)
        Public Event Complete(sender As Object, e As CompleteEventArgs)

        Public Class CompleteEventArgs
            Inherits EventArgs

            Public ReadOnly Property Success As Boolean

            Sub New(blnSuccess As Boolean)
                Me.Success = blnSuccess
            End Sub
        End Class

        Private m_tThread As Thread
    End Class

    Public Enum CacheState
        NotLoaded
        Loading
        Loaded
        Failed
    End Enum

    Public ReadOnly Property State As CacheState
        Get
            SyncLock m_objSyncRoot
                Return Me.m_csState
            End SyncLock
        End Get
    End Property
    Private WithEvents m_btBackgroundLoad As BackgroundTask
    Private m_csState As CacheState
    Private m_strName As String

    Private m_objSyncRoot As Object = New Object()
    Private m_loLock As New LockObject()

    Sub New(strName As String)
        m_strName = strName
        Me.m_btBackgroundLoad = New BackgroundTask()
    End Sub

    Public Sub AsyncRefreshData()
        SyncLock m_objSyncRoot
            If m_loLock.TryObtain() Then
                m_csState = CacheState.Loading
                m_btBackgroundLoad.Run(m_strName)
            End If
        End SyncLock
    End Sub

    Public Sub RefreshData()
        SyncLock m_objSyncRoot
            If m_loLock.TryObtain() Then
                m_csState = CacheState.Loading
                m_btBackgroundLoad.Run(m_strName)
            End If
        End SyncLock
        ' Waiting happens outside the SyncLock because the Complete handler needs m_objSyncRoot
        ' before it can release.
        m_loLock.WaitForRelease()
    End Sub

    Public Sub WaitForDataReady()
        Dim blnWait As Boolean
        SyncLock m_objSyncRoot
            ' A NotLoaded state waits even if TryObtain fails, for example after MarkNotLoaded
            ' during a running load; Loaded and Failed return without waiting.
            If Me.m_csState = CacheState.NotLoaded Then
                If m_loLock.TryObtain() Then
                    m_csState = CacheState.Loading
                    m_btBackgroundLoad.Run(m_strName)
                End If
                blnWait = True
            Else
                If m_csState = CacheState.Loading Then
                    blnWait = True
                End If
            End If
        End SyncLock
        If blnWait Then
            m_loLock.WaitForRelease()
        End If
    End Sub

    ''' <summary>
    ''' Starts no load itself; the next WaitForDataReady call triggers one.
    ''' </summary>
    Public Sub MarkNotLoaded()
        SyncLock m_objSyncRoot
            m_csState = CacheState.NotLoaded
        End SyncLock
    End Sub

    Private Sub m_btBackgroundLoad_DoWork(sender As Object, e As EventArgs) Handles m_btBackgroundLoad.DoWork
        Try
            Log.LogDebug("Performing data cache: " & m_strName)
            RaiseEvent RequestLoadData(Me, EventArgs.Empty)
            Log.LogDebug("Data cache complete: " & m_strName)
        Catch ex As Exception
            Log.LogError("Error caching data: " & m_strName, ex)
            ' Rethrowing makes ThreadProc report failure, so the state becomes Failed.
            Throw
        End Try
    End Sub

    Private Sub m_btBackgroundLoad_Complete(sender As Object, e As BackgroundTask.CompleteEventArgs) Handles m_btBackgroundLoad.Complete
        SyncLock m_objSyncRoot
            If e.Success Then
                m_csState = CacheState.Loaded
            Else
                m_csState = CacheState.Failed
            End If
        End SyncLock
        ' Released only after the state is set, so released waiters read the final state.
        m_loLock.Release()
    End Sub
End Class

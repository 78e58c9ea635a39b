''' <summary>
''' Runs a background thread that waits for either a feed signal or a closing signal, up to the
''' given timeout each time. It raises WatchdogExpired when a wait times out after at least one Feed
''' since the last expiry. Feed sets an auto-reset event, so several calls made before the thread
''' waits count only once. If the constructor captured a SynchronizationContext, the event is posted
''' to it; otherwise it is raised on the watchdog thread. Dispose signals closing, waits up to one
''' second for the thread to confirm, then disposes the events.
''' </summary>
Public Class Watchdog
    Implements IDisposable

    Public Event WatchdogExpired As EventHandler

    Private m_tsTimeout As TimeSpan
    Private m_scSyncContext As Threading.SynchronizationContext
    Private m_areFeed As Threading.AutoResetEvent
    Private m_areClosing As Threading.ManualResetEvent
    Private m_areClosed As Threading.ManualResetEvent
    Private m_tWatchdogThread As Threading.Thread
    Private m_blnDisposed As Boolean

    Public Sub New(ByVal tsTimeout As TimeSpan)
        m_tsTimeout = tsTimeout
        m_scSyncContext = Threading.SynchronizationContext.Current

        m_areFeed = New Threading.AutoResetEvent(False)
        m_areClosing = New Threading.ManualResetEvent(False)
        m_areClosed = New Threading.ManualResetEvent(False)

        m_tWatchdogThread = New Threading.Thread(AddressOf WatchdogThreadProc)
        m_tWatchdogThread.Name = "Watchdog"
        m_tWatchdogThread.IsBackground = True
        m_tWatchdogThread.Start()
    End Sub

    Public Sub Feed()
        m_areFeed.Set()
    End Sub

    Private Sub WatchdogThreadProc()
        Try
            Dim blnWatchdogFed As Boolean

            Do
                Try
                    ' Index 0 means a feed, 1 means closing, and any other value is WaitTimeout,
                    ' meaning the full timeout passed with neither signal. Example: with a
                    ' 5-second timeout, a Feed followed by 5 seconds of silence raises one expiry.
                    ' More silence raises nothing until the next Feed.
                    Select Case Threading.WaitHandle.WaitAny({m_areFeed, m_areClosing}, CInt(m_tsTimeout.TotalMilliseconds))
                        Case 0
                            blnWatchdogFed = True
                        Case 1
                            Exit Do
                        Case Else
                            If blnWatchdogFed Then
                                blnWatchdogFed = False

                                If m_scSyncContext IsNot Nothing Then
                                    m_scSyncContext.Post(Sub() RaiseEvent WatchdogExpired(Me, EventArgs.Empty), Nothing)
                                Else
                                    RaiseEvent WatchdogExpired(Me, EventArgs.Empty)
                                End If
                            End If
                    End Select
                Catch
                    ' Once disposal has begun, an exception from waiting on the released events
                    ' ends the loop. Before that, the loop keeps waiting.
                    If m_blnDisposed Then Exit Do
                End Try
            Loop
        Catch
        Finally
            m_areClosed?.Set()
        End Try
    End Sub

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If m_blnDisposed = False Then
            If disposing Then
                If m_tWatchdogThread IsNot Nothing AndAlso m_tWatchdogThread.IsAlive Then
                    m_areClosing.Set()
                    ' The thread is a background thread, so it does not keep the process alive if
                    ' it fails to confirm within the one-second wait.
                    m_areClosed.WaitOne(1000)
                End If

                If m_areFeed IsNot Nothing Then
                    m_areFeed.Dispose()
                    m_areFeed = Nothing
                End If

                If m_areClosing IsNot Nothing Then
                    m_areClosing.Dispose()
                    m_areClosing = Nothing
                End If

                If m_areClosed IsNot Nothing Then
                    m_areClosed.Dispose()
                    m_areClosed = Nothing
                End If
            End If
        End If
        m_blnDisposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class

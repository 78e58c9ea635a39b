' Runs a background thread that waits on a list of wait handles and raises Triggered on that
' thread when one is signalled. Index 0 always holds the exit event. Callers get trigger handles
' from AddEvent and Set them from any thread. The list is shared under a lock and copied on each
' pass.
Imports System.Threading

Public Class ThreadedEventLoop
    Implements IDisposable

    Public Class TriggeredEventArgs
        Inherits EventArgs

        Public ReadOnly Property Trigger As AutoResetEvent

        Friend Sub New(ByVal areTrigger As AutoResetEvent)
            _Trigger = areTrigger
        End Sub
    End Class

    Public Event Triggered(ByVal sender As Object, ByVal e As ThreadedEventLoop.TriggeredEventArgs)

    Public Sub New()
        m_lstEvents = New List(Of WaitHandle)

        m_mreThreadExit = New ManualResetEvent(False)
        ' Adding it first keeps the exit event at index 0, which WaitAny favours when several
        ' handles are signalled together.
        m_lstEvents.Add(m_mreThreadExit)

        m_mreThreadExited = New ManualResetEvent(False)

        m_tThread = New Thread(AddressOf ThreadProc)
        m_tThread.IsBackground = True
        m_tThread.Start()
    End Sub

    Public Function AddEvent() As AutoResetEvent
        Dim are As AutoResetEvent

        are = New AutoResetEvent(False)

        SyncLock m_lstEvents
            ' The running wait uses its own copy, so a new event is watched from the next pass, up
            ' to a second later.
            m_lstEvents.Add(are)
        End SyncLock

        Return are
    End Function

    Public Sub RemoveEvent(ByVal areEvent As AutoResetEvent)
        SyncLock m_lstEvents
            ' Removing does not dispose the event, which stays with the caller.
            m_lstEvents.Remove(areEvent)
        End SyncLock
    End Sub

    Private Sub ThreadProc()
        Dim warEvents() As WaitHandle
        Dim intTriggeredEventIndex As Integer

        Try
            Do
                Try
                    SyncLock m_lstEvents
                        warEvents = m_lstEvents.ToArray
                    End SyncLock

                    ' On the 1000 ms timeout WaitAny returns WaitHandle.WaitTimeout, which the
                    ' range test skips, so the list is re-read at least once a second.
                    intTriggeredEventIndex = WaitHandle.WaitAny(warEvents, 1000)

                    If intTriggeredEventIndex >= 0 AndAlso intTriggeredEventIndex < 256 Then
                        If intTriggeredEventIndex = 0 Then
                            m_mreThreadExited.Set()
                            Exit Do
                        Else
                            ' Handlers run on this worker thread, and any exception they throw is
                            ' swallowed below so the loop goes on.
                            RaiseEvent Triggered(Me, New ThreadedEventLoop.TriggeredEventArgs(CType(warEvents(intTriggeredEventIndex), AutoResetEvent)))
                        End If
                    End If
                Catch ex As ThreadAbortException
                    Throw

                Catch ex As Exception

                End Try
            Loop

        Catch ex As ThreadAbortException
        Catch ex As Exception
        End Try
    End Sub

    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not m_blnDisposed Then
            If disposing Then
                m_mreThreadExit.Set()

                ' Waits up to 500 ms for the exit signal, then up to 500 ms more on Join.
                Dim blnExited As Boolean = m_mreThreadExited.WaitOne(500)
                If Not blnExited Then
                    blnExited = m_tThread.Join(500)
                End If

                ' A thread still inside a handler keeps its handles and exits on its next pass.
                If blnExited Then
                    m_mreThreadExit.Dispose()
                    m_mreThreadExit = Nothing

                    m_mreThreadExited.Dispose()
                    m_mreThreadExited = Nothing
                End If

                m_tThread = Nothing
            End If
        End If

        m_blnDisposed = True
    End Sub

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub

    Private m_blnDisposed As Boolean
    Private m_lstEvents As List(Of WaitHandle)
    Private m_mreThreadExit As ManualResetEvent
    Private m_mreThreadExited As ManualResetEvent
    Private m_tThread As Thread
End Class

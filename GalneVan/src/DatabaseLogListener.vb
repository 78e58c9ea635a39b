' Collects log entries from any thread into an in-memory queue and writes them to the database
' from one background thread. WriteLog enqueues under m_objSyncRoot and signals m_areLogWaiting.
' LogSubmitThread then waits 250 ms and calls ProcessLogQueue, which opens one connection, deletes
' rows older than 28 days and drains the queue. Dispose signals m_mreExiting, waits for the thread
' to end and clears m_tLogThread, after which WriteLog drops entries.
Imports Valtatia.Logging
Imports System.Collections.Concurrent
Imports System.Data.SqlClient
Imports System.Threading

Public Class DatabaseLogListener : Implements ILogListener, IDisposable
    Private m_objSyncRoot As New Object
    Private m_llMinLogLevel As LogLevel
    Public Property MinLogLevel As LogLevel Implements ILogListener.MinLogLevel
        Get
            Return m_llMinLogLevel
        End Get
        Set(value As LogLevel)
            m_llMinLogLevel = value
        End Set
    End Property
    Private m_qLogQueue As New Queue(Of LogEntry)

    ''' <summary>
    ''' A tag with no entry of its own reports MinLogLevel as it is at the time of reading, so later
    ''' changes to MinLogLevel still apply to that tag.
    ''' </summary>
    Private ReadOnly _tagLogLevels As New ConcurrentDictionary(Of String, LogLevel)
    Public Property LogLevelForTag(tag As String) As LogLevel Implements ILogListener.LogLevelForTag
        Get
            Dim result As LogLevel
            If Not _tagLogLevels.TryGetValue(tag, result) Then
                result = MinLogLevel
            End If
            Return result
        End Get
        Set(ByVal llValue As LogLevel)
            _tagLogLevels(tag) = llValue
        End Set
    End Property

    ''' <summary>
    ''' Auto-reset, so several WriteLog signals made before the thread wakes produce one wake-up.
    ''' That is enough because ProcessLogQueue drains the whole queue.
    ''' </summary>
    Private m_areLogWaiting As New AutoResetEvent(False)
    Private m_mreExiting As New ManualResetEvent(False)
    Private m_mreExited As New ManualResetEvent(False)
    Private m_tLogThread As New Thread(AddressOf LogSubmitThread)
    Public Sub New()

        m_tLogThread.IsBackground = True
        m_tLogThread.Name = "Database log submit thread"
        m_tLogThread.Start()
    End Sub
    Public Sub WriteLog(leEntry As LogEntry) Implements ILogListener.WriteLog
        SyncLock m_objSyncRoot
            ' Checked under the same lock that Dispose uses to clear it, so no entry is queued and
            ' no Set is made once the event is being disposed.
            If m_tLogThread IsNot Nothing Then
                m_qLogQueue.Enqueue(leEntry)
                m_areLogWaiting.Set()
            End If
        End SyncLock
    End Sub

    Private Sub LogSubmitThread()
        Try
            Do
                Try
                    ' WaitAny returns the lowest signalled index, so pending entries are written
                    ' before an exit request is acted on.
                    Select Case WaitHandle.WaitAny(New WaitHandle() {m_areLogWaiting, m_mreExiting})
                        Case 0
                            Thread.Sleep(250)
                            ProcessLogQueue()
                        Case 1
                            Exit Do
                    End Select
                Catch
                    Thread.Sleep(250)
                End Try
            Loop
        Catch
        Finally
            ' Set even when the loop ends through an exception, so the wait in Dispose always
            ' returns.
            m_mreExited.Set()
        End Try

    End Sub

    Private Sub ProcessLogQueue()
        Using sqlConn As New SqlConnection(g_strConnectionString)
            sqlConn.Open()
            DbPcsPosLog.DeleteOlderThan(DateTime.Now.AddDays(-28), sqlConn, Nothing)
            Do
                Dim leEntry As LogEntry
                ' The lock covers only the dequeue, so WriteLog callers never wait on SQL work.
                SyncLock m_objSyncRoot
                    If m_qLogQueue.Count > 0 Then
                        leEntry = m_qLogQueue.Dequeue
                    Else
                        Exit Do
                    End If
                End SyncLock
                Dim strText As String = leEntry.Text
                If leEntry.Exception IsNot Nothing Then
                    ' Example: text "Save failed" with an InvalidOperationException "Bad state"
                    ' becomes "Save failed - InvalidOperationException: Bad state".
                    strText &= " - " & leEntry.Exception.GetType.Name & ": " & leEntry.Exception.Message
                End If
                DbPcsPosLog.WriteLog(Settings.TerminalName, If(String.IsNullOrEmpty(leEntry.Tag), Nothing, leEntry.Tag), leEntry.Level, strText, sqlConn, Nothing)
            Loop
            sqlConn.Close()
        End Using
    End Sub

    Private m_blnDisposed As Boolean
    Protected Overridable Overloads Sub Dispose(disposing As Boolean)
        If Not m_blnDisposed Then
            If disposing Then
                ' The thread must stop before the events it waits on are disposed. m_tLogThread is
                ' cleared under the lock before m_areLogWaiting is disposed.
                m_mreExiting.Set()
                m_mreExited.WaitOne()
                m_tLogThread.Join()
                SyncLock m_objSyncRoot
                    m_tLogThread = Nothing
                    m_areLogWaiting.Dispose()
                    m_areLogWaiting = Nothing
                End SyncLock
                m_mreExiting.Dispose()
                m_mreExiting = Nothing
                m_mreExited.Dispose()
                m_mreExited = Nothing
            End If
            m_blnDisposed = True
        End If
    End Sub
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class

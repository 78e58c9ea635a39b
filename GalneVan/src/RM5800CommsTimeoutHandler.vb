' Runs every device operation on one dedicated worker thread and lets callers notice a stalled
' device. Public Write, Read and Flush calls wrap their request in a CommsCommand, queue it, and
' block in ExecuteCommand. ProcessingThread dequeues the command, performs it on an RM5800ComIO in
' chunks, and pulses a tick event after each chunk that moves data. A caller treats any 500 ms
' without a tick or completion as a timeout: the NoResume variants throw, while the others raise
' TimeoutOccurred, keep waiting, and raise TimeoutResolved when the command finishes. Exceptions
' raised on the worker are stored on the command and rethrown on the calling thread.
Imports System.Threading

Public Class RM5800CommsTimeoutHandler
    Implements IDisposable

#Region "Events"
    Public Event TimeoutOccurred As EventHandler
    Public Event TimeoutResolved As EventHandler
#End Region

#Region "Member variables"
    ''' <summary>
    ''' Writes go out in pieces of at most 4096 bytes and reads in pieces of at most 64, so a tick
    ''' can reach the waiting caller between pieces.
    ''' </summary>
    Private Const WRITE_BLOCK_SIZE As Integer = 4096
    Private Const READ_BLOCK_SIZE As Integer = 64

    Private m_rciInstance As RM5800ComIO

    Private m_tProcessingThread As Thread
    Private ReadOnly m_qCommandQueue As New Queue(Of CommsCommand)
    ''' <summary>
    ''' Set by ExecuteCommand after each enqueue, and by Dispose, to wake the worker.
    ''' </summary>
    Private m_areCommandWaiting As AutoResetEvent
    ''' <summary>
    ''' Set by the worker after each chunk; ExecuteCommand takes it as proof of progress and starts
    ''' a fresh 500 ms wait.
    ''' </summary>
    Private m_areCommandTick As AutoResetEvent
    Private m_blnDisposed As Boolean
    ''' <summary>
    ''' The worker reads this only after waking, so Dispose must also signal m_areCommandWaiting for
    ''' the stop to take effect.
    ''' </summary>
    Private m_blnStopRequested As Boolean
#End Region

#Region "Construction, Run, Finally"
    Public Sub New(ByVal strPort As String)
        ' The port is opened here on the constructing thread, so that thread holds the port mutex.
        m_rciInstance = New RM5800ComIO(strPort)
        m_areCommandWaiting = New AutoResetEvent(False)
        m_areCommandTick = New AutoResetEvent(False)
        ' A foreground thread keeps the process running until Dispose stops it.
        m_tProcessingThread = New Thread(AddressOf ProcessingThread) With _
          {
      .IsBackground = False,
      .Name = "Printer comms thread"
    }
        m_tProcessingThread.Start()
    End Sub

    Private Sub ProcessingThread()
        Try
            ' This loop ends once Dispose requests a stop. An exception reaching the outer Catch
            ' also ends the thread, and that exception is swallowed.
            Do While Not m_blnStopRequested
                If m_areCommandWaiting.WaitOne Then
                    Dim ccCommand As CommsCommand

                    ' One command is taken per wake-up. An empty queue, as after the wake-up from
                    ' Dispose, leaves ccCommand Nothing, and the loop goes back to check the stop
                    ' flag.
                    SyncLock m_qCommandQueue
                        If m_qCommandQueue.Count > 0 Then
                            ccCommand = m_qCommandQueue.Dequeue()
                        Else
                            ccCommand = Nothing
                        End If
                    End SyncLock
                    If Not ccCommand Is Nothing Then
                        Try
                            ' Locking the port object keeps all chunks of one command together on
                            ' the device.
                            SyncLock m_rciInstance
                                Select Case ccCommand.Command
                                    Case CommandEnum.Write
                                        Dim intOffset As Integer
                                        Dim intNow As Integer
                                        Dim intLastBlockSize As Integer

                                        intOffset = 0
                                        intLastBlockSize = 0
                                        ' For example, a 10000-byte write goes out as 4096, 4096
                                        ' and 1808 bytes with a tick after each; an empty array
                                        ' writes nothing and sends no tick.
                                        Do While intOffset < ccCommand.Data.Length
                                            intNow = Math.Min(ccCommand.Data.Length - intOffset, WRITE_BLOCK_SIZE)
                                            m_rciInstance.Write(ccCommand.Data, intOffset, intNow)
                                            intOffset += intNow
                                            m_areCommandTick.Set()
                                        Loop
                                        Exit Select

                                    Case CommandEnum.Read
                                        Dim intOffset As Integer
                                        Dim intNow As Integer
                                        Dim intRead As Integer
                                        Dim intTotalRead As Integer

                                        ' Allocates the full requested size up front; with Length
                                        ' 0 the array is empty and the loop below does not run.
                                        ReDim ccCommand.Data(0 To ccCommand.Length - 1)

                                        intOffset = 0
                                        intTotalRead = 0
                                        Do While intOffset < ccCommand.Length
                                            intNow = Math.Min(ccCommand.Length - intOffset, READ_BLOCK_SIZE)
                                            intRead = m_rciInstance.Read(ccCommand.Data, intOffset, intNow)
                                            intTotalRead += intRead
                                            intOffset += intRead
                                            ' The port object returns 0 both on failure and when
                                            ' no data arrives, and either case ends the read early
                                            ' without a retry.
                                            If intRead = 0 Then
                                                Exit Do
                                            Else
                                                m_areCommandTick.Set()
                                            End If
                                        Loop

                                        ' Trims Data to what actually arrived: Length 150 with
                                        ' reads of 64 and then 0 leaves a 64-byte array, and
                                        ' nothing read leaves it empty.
                                        If intTotalRead < ccCommand.Length Then
                                            ReDim Preserve ccCommand.Data(0 To intTotalRead - 1)
                                        End If
                                        Exit Select

                                    Case CommandEnum.Flush
                                        m_rciInstance.Flush()

                                    Case Else
                                        ' Ignore
                                End Select
                            End SyncLock
                        Catch x As Exception
                            ' Any exception from the port, such as a Win32Exception or
                            ' IOException, goes back to the caller instead of ending the worker.
                            ccCommand.Exception = x
                        End Try
                        ' Completion is signalled after failures too, so the caller's wait always
                        ' ends.
                        If Not ccCommand.CommandComplete Is Nothing Then
                            Try
                                ccCommand.CommandComplete.Set()
                            Catch exDisposed As ObjectDisposedException
                                ' The caller has already stopped waiting for this command.
                            End Try
                        End If
                    End If
                End If
            Loop
        Catch
            ' Ignore
        End Try
    End Sub

#End Region

#Region "Public functions"
    ''' <summary>
    ''' ParamArray lets callers pass single bytes or one array. The call returns only when the whole
    ''' array has been written, or it rethrows the worker's exception.
    ''' </summary>
    Public Sub Write(ByVal ParamArray abytData As Byte())
        ExecuteCommand(New CommsCommand With _
                       {
                         .Command = CommandEnum.Write,
                         .Data = abytData
                       })
    End Sub

    ''' <summary>
    ''' Like Write, but throws TimeoutException after the first 500 ms with no progress; the command
    ''' is still queued or running and may reach the device afterwards.
    ''' </summary>
    Public Sub WriteNoResume(ByVal ParamArray abytData As Byte())
        ExecuteCommand(New CommsCommand With _
                       {
                         .Command = CommandEnum.Write,
                         .Data = abytData,
                         .NoResume = True
                       })
    End Sub

    ''' <summary>
    ''' The returned array can be shorter than intLength when the port stops delivering data.
    ''' </summary>
    Public Function Read(ByVal intLength As Integer) As Byte()
        Dim ccCommand As New CommsCommand With {.Command = CommandEnum.Read, .Length = intLength}

        ExecuteCommand(ccCommand)

        Return ccCommand.Data
    End Function

    Public Function ReadNoResume(ByVal intLength As Integer) As Byte()
        Dim ccCommand As New CommsCommand With {.Command = CommandEnum.Read, .Length = intLength, .NoResume = True}

        ExecuteCommand(ccCommand)

        Return ccCommand.Data
    End Function

    Public Sub Flush()
        ExecuteCommand(New CommsCommand With _
                       {
                         .Command = CommandEnum.Flush
                       })
    End Sub

    Public Sub FlushNoResume()
        ExecuteCommand(New CommsCommand With _
                       {
                         .Command = CommandEnum.Flush,
                         .NoResume = True
                       })
    End Sub

#End Region

#Region "ExecuteCommand"
    ''' <summary>
    ''' Queues the command, then blocks the caller until the worker signals completion. Ticks from
    ''' the worker count as progress, and each 500 ms without a tick or completion is treated as a
    ''' timeout. Once the command completes, any exception the worker stored on it is rethrown here.
    ''' </summary>
    Private Sub ExecuteCommand(ByVal ccCommand As CommsCommand)
        Using meCommandComplete As New ManualResetEvent(False)
            Dim blnTimedOut As Boolean
            Dim intWaitHandle As Integer

            ' This completion event belongs to one call and is disposed when the Using block ends;
            ' the worker's ObjectDisposedException catch covers a Set that arrives after that.
            ccCommand.CommandComplete = meCommandComplete
            SyncLock m_qCommandQueue
                m_qCommandQueue.Enqueue(ccCommand)
                ' The enqueue and the wake-up signal happen under the same lock the worker takes
                ' to dequeue.
                m_areCommandWaiting.Set()
            End SyncLock
            Do While True
                ' Wait for command to complete, or operation ticker to fire quickly, in which case we don't worry about it
                intWaitHandle = WaitHandle.WaitAny(New WaitHandle() { _
                                                     m_areCommandTick, _
                                                     meCommandComplete
                                                   }, 500)
                ' WaitAny returns 0 for a tick, 1 for completion, or WaitHandle.WaitTimeout (258)
                ' after 500 ms with neither. A tick just restarts the wait, so only more than 500
                ' ms of silence counts as a timeout.
                If intWaitHandle <> 0 Then
                    If intWaitHandle = 1 Then
                        ' Command completed
                        If blnTimedOut Then
                            ' Complete; fire time-out resolved event
                            RaiseEvent TimeoutResolved(Me, EventArgs.Empty)
                        End If
                        Exit Do
                    Else
                        ' Timeout; fire event
                        If ccCommand.NoResume Then
                            Throw New TimeoutException("Timed out communicating with RM5800 device")
                        End If

                        ' TimeoutOccurred fires again for each further 500 ms of silence, while
                        ' TimeoutResolved fires once at completion.
                        blnTimedOut = True
                        RaiseEvent TimeoutOccurred(Me, EventArgs.Empty)
                    End If
                End If
            Loop
        End Using

        ' The worker's exception is rethrown here, on the caller's thread.
        If Not ccCommand.Exception Is Nothing Then
            Throw ccCommand.Exception
        End If
    End Sub
#End Region

#Region "Dispose"
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not m_blnDisposed Then
            If disposing Then
                ' The flag is set before the wake-up, so the worker finds the queue empty, sees
                ' the flag and leaves its loop.
                m_blnStopRequested = True
                If Not m_areCommandWaiting Is Nothing Then
                    m_areCommandWaiting.Set()
                End If
                If Not m_tProcessingThread Is Nothing Then
                    ' Bounded: a worker stuck in a read on a silent device must not hang Dispose.
                    m_tProcessingThread.Join(500)
                End If
                If Not m_areCommandWaiting Is Nothing Then
                    m_areCommandWaiting.Dispose()
                End If
                m_areCommandWaiting = Nothing
                m_tProcessingThread = Nothing

                If Not m_areCommandTick Is Nothing Then
                    m_areCommandTick.Dispose()
                End If
                m_areCommandTick = Nothing

                If Not m_rciInstance Is Nothing Then
                    ' Disposing the port object closes the handle and releases its mutex, so
                    ' another instance can open the same port.
                    m_rciInstance.Dispose()
                End If
                m_rciInstance = Nothing
            End If
            m_blnDisposed = True
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(disposing:=True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#Region "Inner class: CommsCommand, CommandEnum"
    Private Enum CommandEnum
        Write
        Read
        Flush
    End Enum

    ''' <summary>
    ''' Carries a request to the worker and its result back. Data is the input for Write and the
    ''' output for Read, Length is used only by Read, and Exception holds any failure on the worker.
    ''' </summary>
    Private Class CommsCommand
        Public Command As CommandEnum
        Public Data As Byte()
        Public Length As Integer
        Public Exception As Exception
        Public CommandComplete As ManualResetEvent
        Public NoResume As Boolean
    End Class
#End Region

End Class

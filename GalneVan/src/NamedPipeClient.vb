' Client end of a local named pipe whose incoming bytes arrive through an asynchronous read loop
' into a CrossThreadBuffer, so ReadByte can wait with a timeout on the caller's thread. Connect
' opens the pipe and starts the first BeginRead. OnRead hands each chunk to the buffer and starts
' the next read; on end of stream or error it disconnects and raises Disconnected. Write starts
' BeginWrite and waits for OnWrite to signal completion.
Imports System.IO.Pipes
Imports System.Threading

Public Class NamedPipeClient
    Implements IDisposable

    Private Const READ_BUFFER_SIZE As Integer = 1024

    Public Event Disconnected As EventHandler

    Private m_strName As String

    Private m_npcsPipe As NamedPipeClientStream

    Private m_ctbReceiveBuffer As CrossThreadBuffer

    Private m_areWriteCompleted As New AutoResetEvent(False)
    Private m_areDataReady As New AutoResetEvent(False)

    Private m_acWriteCallback As AsyncCallback
    Private m_acReadCallback As AsyncCallback
    ''' <summary>
    ''' One buffer serves every read. This works because only one read is outstanding and
    ''' CrossThreadBuffer.Write copies the bytes out before the next BeginRead.
    ''' </summary>
    Private m_abytBuffer(READ_BUFFER_SIZE - 1) As Byte

    Private m_blnConnected As Boolean

    Private m_blnDisposed As Boolean


    Public ReadOnly Property Connected As Boolean
        Get
            Return m_blnConnected
        End Get
    End Property

    Public Sub New(ByVal strName As String)
        m_strName = strName
    End Sub

    Public Sub Connect(ByVal intTimeoutMs As Integer)
        ' "." names the local machine, and Asynchronous lets BeginRead and BeginWrite run
        ' overlapped.
        m_npcsPipe = New NamedPipeClientStream(".", m_strName, PipeDirection.InOut, PipeOptions.Asynchronous)

        Try
            m_npcsPipe.Connect(intTimeoutMs)
        Catch ex As Exception
            ' A failed connect leaves no stream behind, so Connect can simply be called again.
            m_npcsPipe.Dispose()
            m_npcsPipe = Nothing
            Throw
        End Try

        m_ctbReceiveBuffer = New CrossThreadBuffer()

        m_acWriteCallback = New AsyncCallback(AddressOf OnWrite)
        m_acReadCallback = New AsyncCallback(AddressOf OnRead)

        m_blnConnected = True

        ' The pipe is passed as state so the callbacks act on this stream even after the field is
        ' cleared.
        m_npcsPipe.BeginRead(m_abytBuffer, 0, READ_BUFFER_SIZE, m_acReadCallback, m_npcsPipe)
    End Sub

    Public Sub Disconnect()
        ' Cleared first so that a ReadByte failing on the buffer disposed below reports a timeout.
        m_blnConnected = False

        If m_npcsPipe IsNot Nothing Then
            If m_npcsPipe?.IsConnected Then
                m_npcsPipe?.Close()
            End If

            m_npcsPipe?.Dispose()
            m_npcsPipe = Nothing

            m_ctbReceiveBuffer?.Dispose()
            m_ctbReceiveBuffer = Nothing
        End If
    End Sub

    Public Sub Write(ByVal abytData() As Byte, ByVal intOffset As Integer, intLength As Integer, ByVal intTimeoutMs As Integer)
        ' The zero wait just clears a stale completion signal, so the wait below answers only this
        ' write.
        m_areWriteCompleted.WaitOne(0)

        m_npcsPipe.BeginWrite(abytData, intOffset, intLength, m_acWriteCallback, m_npcsPipe)

        If Not m_areWriteCompleted.WaitOne(intTimeoutMs) Then
            ' On timeout the connection is torn down and listeners are told before the exception
            ' is thrown.
            Disconnect()
            RaiseEvent Disconnected(Me, EventArgs.Empty)

            Throw New TimeoutException("Timeout writing data")
        End If
    End Sub

    Public Function ReadByte(ByVal intTimeoutMs As Integer) As Byte
        Dim abytReadResult(0) As Byte

        ' A single byte is requested, so fewer than one means the wait timed out. Disconnect drops
        ' the receive buffer, before the read or during its wait, and that failure times out too.
        Try
            If m_ctbReceiveBuffer.Read(abytReadResult, 0, abytReadResult.Length, intTimeoutMs) < abytReadResult.Length Then
                Throw New TimeoutException("Timeout reading data")
            End If
        Catch When Not m_blnConnected
            Throw New TimeoutException("Timeout reading data")
        End Try

        Return abytReadResult(0)
    End Function

    Private Sub OnWrite(ByVal ar As IAsyncResult)
        Dim pipe = TryCast(ar.AsyncState, NamedPipeClientStream)

        Try
            ' An EndWrite failure is swallowed and still signals completion, so Write returns
            ' normally.
            pipe.EndWrite(ar)

        Catch 'Ignore
        Finally
            Try
                m_areWriteCompleted?.Set()
            Catch ex As ObjectDisposedException
                ' Disposed while the write was pending; nobody waits for it any more.
            End Try
        End Try

    End Sub

    Private Sub OnRead(ByVal ar As IAsyncResult)
        Dim pipe = TryCast(ar.AsyncState, NamedPipeClientStream)

        If pipe IsNot Nothing Then
            Try
                Dim intRead = pipe.EndRead(ar)
                ' Zero bytes means the other end closed the pipe; throwing sends that case through
                ' the disconnect path.
                If intRead = 0 Then
                    Throw New Exception()
                End If

                m_ctbReceiveBuffer.Write(m_abytBuffer, 0, intRead)
                m_areDataReady.Set()

            Catch
                Disconnect()
                RaiseEvent Disconnected(Me, EventArgs.Empty)
                ' Cleared so the Finally block does not start another read on a closed pipe.
                pipe = Nothing

            Finally
                If pipe IsNot Nothing Then
                    Try
                        ' Starting the next read only after handling this chunk keeps exactly one
                        ' read outstanding on the shared buffer.
                        pipe.BeginRead(m_abytBuffer, 0, READ_BUFFER_SIZE, m_acReadCallback, pipe)
                    Catch ex As ObjectDisposedException
                        ' The pipe was closed by Disconnect or Dispose in the meantime.
                    End Try
                End If
            End Try
        End If
    End Sub

    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not m_blnDisposed Then
            If disposing Then
                ' Disconnect runs before the events are disposed. OnWrite copes with a missing
                ' event through ?. and the ObjectDisposedException catch.
                Disconnect()

                If m_areDataReady IsNot Nothing Then
                    m_areDataReady?.Dispose()
                    m_areDataReady = Nothing
                End If

                If m_areWriteCompleted IsNot Nothing Then
                    m_areWriteCompleted?.Dispose()
                    m_areWriteCompleted = Nothing
                End If
            End If

            m_blnDisposed = True
        End If
    End Sub

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class

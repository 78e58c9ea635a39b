' Passes bytes from a writer thread to a reader, in whatever sizes each side likes. Writes enqueue
' whole chunks on a concurrent queue and signal an event. Read copies out of the current chunk,
' tracked by m_abytReadBuffer and m_intReadPos, and dequeues the next chunk only when that one is
' used up. While the queue is empty, it waits on the event.
Imports System.Threading

Public Class CrossThreadBuffer
    Implements IDisposable

    Private m_areDataReady As AutoResetEvent
    Private m_cqQueue As Concurrent.ConcurrentQueue(Of Byte())
    Private m_abytReadBuffer As Byte()
    Private m_intReadPos As Integer

    Private m_blnDisposed As Boolean

    Public ReadOnly Property DataAvailable As Boolean
        Get
            Return (m_abytReadBuffer IsNot Nothing AndAlso m_abytReadBuffer.Length > m_intReadPos) OrElse
                    m_cqQueue.Count > 0
        End Get
    End Property

    Public Sub New()
        m_areDataReady = New AutoResetEvent(False)
        m_cqQueue = New Concurrent.ConcurrentQueue(Of Byte())
    End Sub

    Public Sub Write(ByVal abytData() As Byte)
        ' The caller's array is queued as it is, unlike the overload below, which copies.
        m_cqQueue.Enqueue(abytData)
        m_areDataReady.Set()
    End Sub

    Public Function Read(ByVal abytBuffer As Byte(), intOffset As Integer, intLength As Integer, Optional ByVal intTimeoutMs As Integer = 0) As Integer
        Dim intRead As Integer

        ' Loops until intLength bytes are copied or a wait times out. For example, chunks of 3 and
        ' 5 bytes read with intLength 4 give all 3 bytes, then 1 from the second chunk, leaving
        ' its position at 1.
        Do While intRead < intLength
            If m_abytReadBuffer Is Nothing OrElse m_intReadPos >= m_abytReadBuffer.Length Then
                m_abytReadBuffer = Nothing
                m_intReadPos = 0

                ' Clears signals left by chunks already taken. A Write after this point is either
                ' dequeued below or sets the event before the wait, so no signal is missed.
                m_areDataReady.Reset()

                Do While m_abytReadBuffer Is Nothing
                    If Not m_cqQueue.TryDequeue(m_abytReadBuffer) Then
                        If Not m_areDataReady.WaitOne(intTimeoutMs) Then
                            ' Returns the partial count on timeout; a timeout of 0 checks once
                            ' without blocking.
                            Return intRead
                        End If
                    End If
                Loop
            End If

            Dim intCopy As Integer = Math.Min(m_abytReadBuffer.Length - m_intReadPos, intLength - intRead)

            Array.Copy(m_abytReadBuffer, m_intReadPos, abytBuffer, intOffset + intRead, intCopy)

            m_intReadPos += intCopy
            intRead += intCopy

            If m_intReadPos >= m_abytReadBuffer.Length Then
                m_abytReadBuffer = Nothing
                m_intReadPos = 0

                m_areDataReady.Reset()
            End If
        Loop

        Return intRead
    End Function

    Public Sub Write(ByVal abytBuffer() As Byte, ByVal intOffset As Integer, ByVal intLength As Integer)
        ' A length of 0 gives an empty chunk, which Read dequeues and drops without copying
        ' anything.
        Dim abytData(intLength - 1) As Byte

        Array.Copy(abytBuffer, intOffset, abytData, 0, intLength)

        m_cqQueue.Enqueue(abytData)
        m_areDataReady.Set()
    End Sub

    ''' <summary>
    ''' The queue and event are dropped here, so a Read or Write after disposal fails with an
    ''' exception.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not m_blnDisposed Then
            If disposing Then

                m_cqQueue = Nothing

                If m_areDataReady IsNot Nothing Then
                    m_areDataReady.Dispose()
                    m_areDataReady = Nothing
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

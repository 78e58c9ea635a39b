''' <summary>
''' Growable first-in, first-out byte store. The valid data always occupies indexes 0 to
''' BufferLevel - 1. Every member locks the instance, so a Fill and a drain on different threads
''' do not interleave.
''' </summary>
Friend Class ByteBuffer
    Private Const BUFFER_GROW_SIZE As Integer = 32
    Private m_abytBuffer As Byte()
    Private m_intBufferLevel As Integer

    ''' <summary>
    ''' Create a new ByteBuffer. 
    ''' </summary>
    Public Sub New()
        ' Starts with room for 32 bytes.
        m_abytBuffer = New Byte(BUFFER_GROW_SIZE - 1) {}
    End Sub

    ''' <summary>
    ''' Retrieve current buffer level
    ''' </summary>
    Public ReadOnly Property BufferLevel() As Integer
        Get
            SyncLock Me
                Return m_intBufferLevel
            End SyncLock
        End Get
    End Property

    ''' <summary>
    ''' Fill Buffer with bytes from the given array
    ''' </summary>
    ''' <param name="abytData">Byte array to use as source</param>
    Public Sub Fill(ByVal abytData As Byte())
        SyncLock Me
            ' ReDim takes an upper bound, so the new length is level + incoming + 33. For
            ' example, level 30 plus 10 incoming bytes in a 32-byte array grows it to 73. The
            ' slack means small follow-up fills do not reallocate.
            If m_abytBuffer.Length < m_intBufferLevel + abytData.Length Then _
                ReDim Preserve m_abytBuffer(m_intBufferLevel + abytData.Length + BUFFER_GROW_SIZE)

            ' Copy incomming data into the buffer
            Array.Copy(abytData, 0, m_abytBuffer, m_intBufferLevel, abytData.Length)
            m_intBufferLevel += abytData.Length
        End SyncLock
    End Sub

    ''' <summary>
    ''' Fill Buffer with bytes from the given array
    ''' </summary>
    ''' <param name="abytData">Byte array to use as source</param>
    ''' <param name="intOffset">Offset in the array to be used as source</param>
    ''' <param name="intLength">The number of bytes to be used as source</param>
    Public Sub Fill(ByVal abytData As Byte(), ByVal intOffset As Integer, ByVal intLength As Integer)
        SyncLock Me
            ' Same growth rule as the other Fill. Only intLength bytes from intOffset onwards
            ' are counted.
            If m_abytBuffer.Length < m_intBufferLevel + intLength Then _
                ReDim Preserve m_abytBuffer(m_intBufferLevel + intLength + BUFFER_GROW_SIZE)

            ' Copy incomming data into the buffer
            Array.Copy(abytData, intOffset, m_abytBuffer, m_intBufferLevel, intLength)
            m_intBufferLevel += intLength
        End SyncLock
    End Sub

    ''' <summary>
    ''' Read bytes from the buffer and remove them from the buffer. 
    ''' </summary>
    ''' <param name="intLength">The number of bytes to be read from the buffer</param>
    ''' <returns>A byte array holding the requested number of bytes</returns>
    Public Function ReadBytes(ByVal intLength As Integer) As Byte()
        ' A request larger than BufferLevel throws and leaves the buffer unchanged.
        ReadBytes = New Byte(intLength - 1) {}

        SyncLock Me
            If intLength > m_intBufferLevel Then Throw New System.IndexOutOfRangeException("Not enough bytes in buffer to fulfill drain request.")

            Array.Copy(m_abytBuffer, ReadBytes, intLength)
            ' The remaining bytes shift down to index 0. Each drain costs time in proportion
            ' to what is left.
            Array.Copy(m_abytBuffer, intLength, m_abytBuffer, 0, m_intBufferLevel - intLength)
            m_intBufferLevel -= intLength
        End SyncLock
    End Function

    ''' <summary>
    ''' Peek bytes from the buffer without removing them from the buffer.
    ''' </summary>
    ''' <param name="intLength">The number of bytes to be peeked from the buffer</param>
    ''' <returns>A byte array holding the requested number of bytes</returns>
    Public Function PeekBytes(ByVal intLength As Integer) As Byte()
        ' Same bounds rule as ReadBytes, but the data and the level stay as they are.
        PeekBytes = New Byte(intLength - 1) {}

        SyncLock Me
            If intLength > m_intBufferLevel Then Throw New System.IndexOutOfRangeException("Not enough bytes in buffer to fulfill drain request.")

            Array.Copy(m_abytBuffer, PeekBytes, intLength)
        End SyncLock
    End Function

    ''' <summary>
    ''' Convert all bytes in the buffer to a MemoryStream.
    ''' </summary>
    ''' <remarks>All bytes in the buffer will be used.</remarks>
    Public Function ToMemoryStream() As System.IO.MemoryStream
        SyncLock Me
            Dim abytData() As Byte

            ' With an empty buffer the upper bound is -1, which gives a zero-length array and
            ' an empty stream.
            ReDim abytData(m_intBufferLevel - 1)

            Array.Copy(m_abytBuffer, abytData, m_intBufferLevel)

            ' The stream wraps a copy and removes nothing, so later Fill or ReadBytes calls do
            ' not change it.
            Return New System.IO.MemoryStream(abytData)
        End SyncLock
    End Function

    ''' <summary>
    ''' Discard the requested number of bytes from the buffer.
    ''' </summary>
    ''' <param name="intLength">The number of bytes to be discarded</param>
    Public Sub Discard(ByVal intLength As Integer)
        SyncLock Me
            If intLength > m_intBufferLevel Then Throw New System.IndexOutOfRangeException("Not enough bytes in buffer to fulfill drain request.")

            ' Same shift as ReadBytes, without returning the dropped bytes.
            Array.Copy(m_abytBuffer, intLength, m_abytBuffer, 0, m_intBufferLevel - intLength)
            m_intBufferLevel -= intLength
        End SyncLock
    End Sub
End Class

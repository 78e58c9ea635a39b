''' <summary>
''' Accumulates bytes in a growable array that is read and trimmed from the front. The Append
''' overloads write after the last filled slot and grow the array in whole 1024-byte steps when it
''' runs out of room. ReadByte and Remove take bytes off the front by shifting the rest down, and
''' ToByteArray copies out just the filled part. m_intFullness counts the leading slots that hold
''' data, and slots beyond it are spare capacity.
''' </summary>
Public Class ByteArrayBuilder
    Private Const GROW_SIZE As Integer = 1024 ' resize buffer by 1024 bytes at a time

    Private m_abytBuffer() As Byte
    ''' <summary>
    ''' Number of valid bytes at the start of m_abytBuffer; the array's own length is only its
    ''' capacity.
    ''' </summary>
    Private m_intFullness As Integer

    Public Sub New()
        ReDim m_abytBuffer(GROW_SIZE - 1)
    End Sub

    ''' <summary>
    ''' Length of the array builder, i.e. number of bytes added to it
    ''' </summary>
    Public ReadOnly Property Length() As Integer
        Get
            Return (m_intFullness)
        End Get
    End Property

    Public Sub Clear()
        ' Reallocating drops any capacity grown by earlier appends and returns to a single
        ' 1024-byte block.
        ReDim m_abytBuffer(GROW_SIZE - 1)
        m_intFullness = 0
    End Sub

    Public Sub Append(ByVal abytData() As Byte)
        Dim intNewFullness As Integer = (m_intFullness + abytData.Length)
        If (intNewFullness > m_abytBuffer.Length) Then
            ' Rounds up to the next multiple of GROW_SIZE; / is floating division here, so with
            ' 1000 bytes held and 100 appended, 1100/1024 rounds up to 2, giving a 2048-byte
            ' buffer.
            Dim intNewLength As Integer = CInt(Math.Ceiling(intNewFullness / GROW_SIZE) * GROW_SIZE)
            ReDim Preserve m_abytBuffer(intNewLength - 1)
        End If
        Array.Copy(abytData, 0, m_abytBuffer, m_intFullness, abytData.Length)
        m_intFullness = intNewFullness
    End Sub

    Public Sub Append(ByVal bytValue As Byte)
        Dim intNewFullness As Integer = (m_intFullness + 1)
        If (intNewFullness > m_abytBuffer.Length) Then
            Dim intNewLength As Integer = CInt(Math.Ceiling(intNewFullness / GROW_SIZE) * GROW_SIZE)
            ReDim Preserve m_abytBuffer(intNewLength - 1)
        End If
        m_abytBuffer(m_intFullness) = bytValue
        m_intFullness = intNewFullness
    End Sub

    Public Sub Append(ByVal abytData() As Byte, ByVal intOffset As Integer, ByVal intLength As Integer)
        Dim intNewFullness As Integer = (m_intFullness + intLength)
        If (intNewFullness > m_abytBuffer.Length) Then
            Dim intNewLength As Integer = CInt(Math.Ceiling(intNewFullness / GROW_SIZE) * GROW_SIZE)
            ReDim Preserve m_abytBuffer(intNewLength - 1)
        End If
        Array.Copy(abytData, intOffset, m_abytBuffer, m_intFullness, intLength)
        m_intFullness = intNewFullness
    End Sub

    ''' <summary>
    ''' Reads the first byte from the array buffer. If there are no bytes, returns -1
    ''' </summary>
    Public Function ReadByte() As Integer
        If (m_intFullness <= 0) Then
            Return (-1)
        End If
        Dim intValue As Integer = m_abytBuffer(0)
        ' Shifts every remaining byte down one slot, so each read costs time in proportion to
        ' Length.
        Array.Copy(m_abytBuffer, 1, m_abytBuffer, 0, m_intFullness - 1)
        m_intFullness -= 1
        Return (intValue)
    End Function

    ''' <summary>
    ''' Removes the first "n" bytes from the byte array
    ''' </summary>
    Public Sub Remove(ByVal intLength As Integer)
        ' intLength must lie between 0 and Length, since the copy count must not be negative or
        ' Array.Copy throws.
        Array.Copy(m_abytBuffer, intLength, m_abytBuffer, 0, m_intFullness - intLength)
        m_intFullness -= intLength
    End Sub

    Public Function ToByteArray() As Byte()
        ' With nothing held the upper bound is -1, which yields an empty array rather than
        ' failing.
        Dim abytBuffer(m_intFullness - 1) As Byte
        Array.Copy(m_abytBuffer, abytBuffer, m_intFullness)
        Return (abytBuffer)
    End Function
End Class

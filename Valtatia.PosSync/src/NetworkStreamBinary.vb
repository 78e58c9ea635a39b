''' <summary>
''' Reads and writes fixed binary encodings of numbers, GUIDs, decimals, versions, strings and byte
''' arrays over a wrapped Stream. Each Write method produces exactly the bytes its matching Read
''' method consumes. Every read goes through ReadBytes, which blocks until the full count arrives or
''' throws at end of stream. Every write goes straight to the stream through WriteBytes. Multi-byte
''' numbers use BitConverter, so they travel in the host's byte order, and strings and byte arrays
''' carry a length prefix ahead of their bytes.
''' </summary>
Public Class NetworkStreamBinary
    Private m_sStream As System.IO.Stream

    Public Sub New(ByVal sStream As System.IO.Stream)
        MyBase.New()
        m_sStream = sStream
    End Sub

    ' --------------------------------------------------------------------------------------------
    '  Reading
    ' --------------------------------------------------------------------------------------------

    Public Function ReadByte() As Byte
        Return Me.ReadBytes(1)(0)
    End Function

    Public Function ReadBoolean() As Boolean
        ' Any nonzero byte reads as True, and WriteBoolean emits 255 for True and 0 for False.
        Return (Me.ReadBytes(1)(0) <> 0)
    End Function

    Public Function ReadShort() As Short
        Return System.BitConverter.ToInt16(Me.ReadBytes(2), 0)
    End Function

    Public Function ReadUShort() As UShort
        Return System.BitConverter.ToUInt16(Me.ReadBytes(2), 0)
    End Function

    Public Function ReadInteger() As Integer
        Return System.BitConverter.ToInt32(Me.ReadBytes(4), 0)
    End Function

    Public Function ReadUInteger() As UInteger
        Return System.BitConverter.ToUInt32(Me.ReadBytes(4), 0)
    End Function

    Public Function ReadLong() As Long
        Return System.BitConverter.ToInt64(Me.ReadBytes(8), 0)
    End Function

    Public Function ReadULong() As ULong
        Return System.BitConverter.ToUInt64(Me.ReadBytes(8), 0)
    End Function

    Public Function ReadSingle() As Single
        Return System.BitConverter.ToSingle(Me.ReadBytes(4), 0)
    End Function

    Public Function ReadDouble() As Double
        Return System.BitConverter.ToDouble(Me.ReadBytes(8), 0)
    End Function

    Public Function ReadGuid() As System.Guid
        ' A GUID travels as the 16 bytes of Guid.ToByteArray, and this constructor turns them back
        ' into the same value.
        Dim abytData As Byte() = Me.ReadBytes(16)
        Return New System.Guid(abytData)
    End Function

    Public Function ReadDecimal() As Decimal
        ' Four 32-bit words, 16 bytes in all, come in the order Decimal.GetBits returns them and
        ' WriteDecimal writes them: the low, middle and high parts of the 96-bit integer, then the
        ' sign and scale word.
        Dim aintData(3) As Integer
        aintData(0) = System.BitConverter.ToInt32(Me.ReadBytes(4), 0)
        aintData(1) = System.BitConverter.ToInt32(Me.ReadBytes(4), 0)
        aintData(2) = System.BitConverter.ToInt32(Me.ReadBytes(4), 0)
        aintData(3) = System.BitConverter.ToInt32(Me.ReadBytes(4), 0)
        Return New Decimal(aintData)
    End Function

    Public Function ReadString() As String
        Dim intLength As UInteger
        ' The prefix is two bytes, so a string can hold at most 65535 UTF-8 bytes. The count is in
        ' bytes, not characters; for example, "é" costs 2.
        intLength = System.BitConverter.ToUInt16(Me.ReadBytes(2), 0)
        Dim abytData As Byte() = Me.ReadBytes(CInt(intLength))
        Return System.Text.Encoding.UTF8.GetString(abytData)
    End Function

    Public Function ReadVersion() As System.Version
        Dim intMajor As Integer = System.BitConverter.ToInt32(Me.ReadBytes(4), 0)
        Dim intMinor As Integer = System.BitConverter.ToInt32(Me.ReadBytes(4), 0)
        Dim intBuild As Integer = System.BitConverter.ToInt32(Me.ReadBytes(4), 0)
        Dim intRevision As Integer = System.BitConverter.ToInt32(Me.ReadBytes(4), 0)
        ' System.Version rejects negative parts, so a build or revision that was sent unset
        ' (-1) is left unset here.
        If intBuild < 0 Then Return New System.Version(intMajor, intMinor)
        ' The four parts always take 16 bytes. For example, parts 1, 2, 3, -1 give 1.2.3, and
        ' parts 1, 2, -1, -1 give 1.2. A negative build returns two parts even when the revision
        ' is set.
        If intRevision < 0 Then Return New System.Version(intMajor, intMinor, intBuild)
        Return New System.Version(intMajor, intMinor, intBuild, intRevision)
    End Function

    Public Function ReadByteArray() As Byte()
        Dim intLength As Integer = System.BitConverter.ToInt32(Me.ReadBytes(4), 0)
        If intLength < 0 Then Throw New System.IO.InvalidDataException
        ' On a seekable stream, the length is checked against the bytes left before ReadBytes
        ' allocates an array of that size, so a corrupt length fails at once. A non-seekable
        ' stream skips this check and relies on ReadBytes reaching end of stream.
        If m_sStream.CanSeek AndAlso intLength > m_sStream.Length - m_sStream.Position Then Throw New System.IO.EndOfStreamException
        Return Me.ReadBytes(intLength)
    End Function

    Private Function ReadBytes(ByVal intLength As Integer) As Byte()
        ReadBytes = New Byte(intLength - 1) {}

        Dim intPos As Integer = 0
        ' Stream.Read may return fewer bytes than asked for, so the loop keeps filling the rest of
        ' the array. A return of 0 means the stream ended early. A length of 0 returns an empty
        ' array without reading.
        Do While intPos < intLength
            Dim intRead As Integer = m_sStream.Read(ReadBytes, intPos, intLength - intPos)
            If intRead = 0 Then Throw New System.IO.EndOfStreamException
            intPos += intRead
        Loop
    End Function

    ' --------------------------------------------------------------------------------------------
    '  Writing
    ' --------------------------------------------------------------------------------------------

    Public Sub WriteByte(ByVal bytData As Byte)
        Call Me.WriteBytes(New Byte() {bytData})
    End Sub

    Public Sub WriteBoolean(ByVal blnData As Boolean)
        Call Me.WriteBytes(New Byte() {If(blnData, Byte.MaxValue, Byte.MinValue)})
    End Sub

    Public Sub WriteShort(ByVal shtData As Short)
        Call Me.WriteBytes(System.BitConverter.GetBytes(shtData))
    End Sub

    Public Sub WriteUShort(ByVal shtData As UShort)
        Call Me.WriteBytes(System.BitConverter.GetBytes(shtData))
    End Sub

    Public Sub WriteInteger(ByVal intData As Integer)
        Call Me.WriteBytes(System.BitConverter.GetBytes(intData))
    End Sub

    Public Sub WriteUInteger(ByVal intData As UInteger)
        Call Me.WriteBytes(System.BitConverter.GetBytes(intData))
    End Sub

    Public Sub WriteLong(ByVal lngData As Long)
        Call Me.WriteBytes(System.BitConverter.GetBytes(lngData))
    End Sub

    Public Sub WriteULong(ByVal lngData As ULong)
        Call Me.WriteBytes(System.BitConverter.GetBytes(lngData))
    End Sub

    Public Sub WriteSingle(ByVal sngData As Single)
        Call Me.WriteBytes(System.BitConverter.GetBytes(sngData))
    End Sub

    Public Sub WriteDouble(ByVal dblData As Double)
        Call Me.WriteBytes(System.BitConverter.GetBytes(dblData))
    End Sub

    Public Sub WriteGuid(ByVal gData As Guid)
        Call Me.WriteBytes(gData.ToByteArray)
    End Sub

    Public Sub WriteDecimal(ByVal decData As Decimal)
        Dim aintData() As Integer = Decimal.GetBits(decData)
        Call Me.WriteBytes(System.BitConverter.GetBytes(aintData(0)))
        Call Me.WriteBytes(System.BitConverter.GetBytes(aintData(1)))
        Call Me.WriteBytes(System.BitConverter.GetBytes(aintData(2)))
        Call Me.WriteBytes(System.BitConverter.GetBytes(aintData(3)))
    End Sub

    Public Sub WriteString(ByVal strData As String)
        Dim abytData As Byte() = System.Text.Encoding.UTF8.GetBytes(strData)
        ' CType to UShort throws OverflowException before anything is written when the UTF-8 form
        ' exceeds 65535 bytes. A Nothing string makes GetBytes throw instead.
        Call Me.WriteBytes(System.BitConverter.GetBytes(CType(abytData.Length, UShort)))
        Call Me.WriteBytes(abytData)
    End Sub

    Public Sub WriteVersion(ByVal vVersion As System.Version)
        ' Build and Revision are -1 on a Version created without them. That -1 is written as it
        ' is, so ReadVersion can rebuild a version with the same number of parts.
        Call Me.WriteBytes(System.BitConverter.GetBytes(vVersion.Major))
        Call Me.WriteBytes(System.BitConverter.GetBytes(vVersion.Minor))
        Call Me.WriteBytes(System.BitConverter.GetBytes(vVersion.Build))
        Call Me.WriteBytes(System.BitConverter.GetBytes(vVersion.Revision))
    End Sub

    Public Sub WriteByteArray(ByVal abytData As Byte())
        ' The length goes first as a four-byte signed integer, then the raw bytes, so an empty
        ' array writes just the four-byte prefix.
        Call Me.WriteBytes(System.BitConverter.GetBytes(abytData.Length))
        Call Me.WriteBytes(abytData)
    End Sub

    Private Sub WriteBytes(ByVal abytData As Byte())
        Call m_sStream.Write(abytData, 0, abytData.Length)
    End Sub
End Class

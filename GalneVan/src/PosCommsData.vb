Imports System.IO

''' <summary>
''' Packs and unpacks values in a fixed order with no type tags, so the reader must call the Read
''' methods in exactly the same order and with the same types as the writer used. Each Nullable
''' variant adds a one-byte presence flag in front of its value.
''' </summary>
Friend Class PosCommsData
    Implements IDisposable

    ''' <summary>
    ''' Serves as the growing output buffer when sending and as the read cursor over the received
    ''' bytes when receiving.
    ''' </summary>
    Private m_msStream As MemoryStream

#Region "Constructors"
    ''' <summary>
    ''' Initializes a new instance of the <see cref="PosCommsData"/> class for sending data.
    ''' </summary>
    Public Sub New()
        m_msStream = New MemoryStream
    End Sub

    ''' <summary>
    ''' Initializes a new instance of the <see cref="PosCommsData"/> class for receiving data.
    ''' </summary>
    ''' <param name="abytData">The raw data.</param>
    Public Sub New(ByVal abytData As Byte())
        ' A stream built over an existing array cannot grow, so this instance is only for reading.
        ' Each Read call moves on from where the last one stopped.
        m_msStream = New MemoryStream(abytData)
    End Sub
#End Region

#Region "Write Methods"
    ''' <summary>
    ''' Writes the data of the specified type into the underlying raw data.
    ''' </summary>
    ''' <param name="bytData">The data.</param>
    Public Sub WriteByte(ByVal bytData As Byte)
        m_msStream.WriteByte(bytData)
    End Sub

    ''' <summary>
    ''' Writes the data of the specified type into the underlying raw data.
    ''' </summary>
    ''' <param name="bytData">The data.</param>
    Public Sub WriteByteNullable(ByVal bytData As Byte?)
        If bytData.HasValue Then
            ' The flag is 255 for present and 0 for absent. The readers use CBool, so any nonzero
            ' flag byte counts as present.
            m_msStream.WriteByte(255) ' Mark as not-null
            m_msStream.WriteByte(bytData.Value)
        Else
            m_msStream.WriteByte(0)
        End If
    End Sub

    ''' <summary>
    ''' Writes the data of the specified type into the underlying raw data.
    ''' </summary>
    ''' <param name="blnData">The data.</param>
    Public Sub WriteBoolean(ByVal blnData As Boolean)
        If blnData Then
            m_msStream.WriteByte(255)
        Else
            m_msStream.WriteByte(0)
        End If
    End Sub

    ''' <summary>
    ''' Writes the data of the specified type into the underlying raw data.
    ''' </summary>
    ''' <param name="blnData">The data.</param>
    Public Sub WriteBooleanNullable(ByVal blnData As Boolean?)
        If blnData.HasValue Then
            m_msStream.WriteByte(255)
            If blnData.Value Then
                m_msStream.WriteByte(255)
            Else
                m_msStream.WriteByte(0)
            End If
        Else
            m_msStream.WriteByte(0)
        End If

    End Sub

    ''' <summary>
    ''' Writes the data of the specified type into the underlying raw data.
    ''' </summary>
    ''' <param name="intData">The data.</param>
    Public Sub WriteInteger(ByVal intData As Integer)
        Dim abytData As Byte() = BitConverter.GetBytes(intData)
        ' Integers are written as four bytes in BitConverter's host byte order, which is
        ' little-endian on Windows. For example, WriteInteger(5) gives 05 00 00 00, and
        ' WriteIntegerNullable(5) gives FF 05 00 00 00, five bytes in all.
        m_msStream.Write(abytData, 0, abytData.Length)
    End Sub

    ''' <summary>
    ''' Writes the data of the specified type into the underlying raw data.
    ''' </summary>
    ''' <param name="intData">The data.</param>
    Public Sub WriteIntegerNullable(ByVal intData As Integer?)
        If intData.HasValue Then
            m_msStream.WriteByte(255)
            Dim abytData As Byte() = BitConverter.GetBytes(intData.Value)
            m_msStream.Write(abytData, 0, abytData.Length)
        Else
            m_msStream.WriteByte(0)
        End If
    End Sub

    ''' <summary>
    ''' Writes the data of the specified type into the underlying raw data.
    ''' </summary>
    ''' <param name="intData">The data.</param>
    Public Sub WriteUInteger(ByVal intData As UInteger)
        Dim abytData As Byte() = BitConverter.GetBytes(intData)
        m_msStream.Write(abytData, 0, abytData.Length)
    End Sub

    ''' <summary>
    ''' Writes the data of the specified type into the underlying raw data.
    ''' </summary>
    ''' <param name="intData">The data.</param>
    Public Sub WriteUIntegerNullable(ByVal intData As UInteger?)
        If intData.HasValue Then
            m_msStream.WriteByte(255)
            Dim abytData As Byte() = BitConverter.GetBytes(intData.Value)
            m_msStream.Write(abytData, 0, abytData.Length)
        Else
            m_msStream.WriteByte(0)
        End If
    End Sub

    ''' <summary>
    ''' Writes the data of the specified type into the underlying raw data.
    ''' </summary>
    ''' <param name="lngData">The data.</param>
    Public Sub WriteLong(ByVal lngData As Long)
        Dim abytData As Byte() = BitConverter.GetBytes(lngData)
        m_msStream.Write(abytData, 0, abytData.Length)
    End Sub

    ''' <summary>
    ''' Writes the data of the specified type into the underlying raw data.
    ''' </summary>
    ''' <param name="lngData">The data.</param>
    Public Sub WriteLongNullable(ByVal lngData As Long?)
        If lngData.HasValue Then
            m_msStream.WriteByte(255)
            Dim abytData As Byte() = BitConverter.GetBytes(lngData.Value)
            m_msStream.Write(abytData, 0, abytData.Length)
        Else
            m_msStream.WriteByte(0)
        End If
    End Sub

    ''' <summary>
    ''' Writes the data of the specified type into the underlying raw data.
    ''' </summary>
    ''' <param name="strData">The data.</param>
    Public Sub WriteString(ByVal strData As String)
        Dim abytData As Byte() = Text.Encoding.UTF8.GetBytes(strData)
        ' The length prefix is a single byte, so the UTF-8 form must be at most 255 bytes, or
        ' CByte throws an OverflowException. The limit is on bytes, not characters. For example,
        ' "abc" gives 03 61 62 63.
        m_msStream.WriteByte(CByte(abytData.Length))
        m_msStream.Write(abytData, 0, abytData.Length)
    End Sub

    ''' <summary>
    ''' Writes the data of the specified type into the underlying raw data.
    ''' </summary>
    ''' <param name="strData">The data.</param>
    Public Sub WriteStringNullable(ByVal strData As String)
        If strData IsNot Nothing Then
            m_msStream.WriteByte(255)
            Dim abytData As Byte() = Text.Encoding.UTF8.GetBytes(strData)
            ' Same 255-byte limit on the encoded length as in WriteString. The full layout here is
            ' flag, length, bytes.
            m_msStream.WriteByte(CByte(abytData.Length))
            m_msStream.Write(abytData, 0, abytData.Length)
        Else
            m_msStream.WriteByte(0)
        End If
    End Sub

    ''' <summary>
    ''' Writes the data of the specified type into the underlying raw data.
    ''' </summary>
    ''' <param name="gGuid">The data.</param>
    Public Sub WriteGuid(ByVal gGuid As Guid)
        ' Always 16 bytes, with no length prefix. ReadGuid relies on this fixed size.
        Dim abytData As Byte() = gGuid.ToByteArray
        m_msStream.Write(abytData, 0, abytData.Length)
    End Sub

    ''' <summary>
    ''' Writes the data of the specified type into the underlying raw data.
    ''' </summary>
    ''' <param name="gGuid">The data.</param>
    Public Sub WriteGuidNullable(ByVal gGuid As Guid?)
        If gGuid.HasValue Then
            m_msStream.WriteByte(255)
            Dim abytData As Byte() = gGuid.Value.ToByteArray
            m_msStream.Write(abytData, 0, abytData.Length)
        Else
            m_msStream.WriteByte(0)
        End If
    End Sub

    ''' <summary>
    ''' Writes the data of the specified type into the underlying raw data.
    ''' </summary>
    ''' <param name="vData">The data.</param>
    Public Sub WriteVersion(ByVal vData As Version)
        ' Each of the four parts takes four bytes, 16 bytes in all (17 bytes in the Nullable
        ' form). The parts are written as Integers, so both ends must use this same layout.
        m_msStream.Write(BitConverter.GetBytes(vData.Major), 0, 4)
        m_msStream.Write(BitConverter.GetBytes(vData.Minor), 0, 4)
        m_msStream.Write(BitConverter.GetBytes(vData.Build), 0, 4)
        m_msStream.Write(BitConverter.GetBytes(vData.Revision), 0, 4)
    End Sub

    ''' <summary>
    ''' Writes the data of the specified type into the underlying raw data.
    ''' </summary>
    ''' <param name="vData">The data.</param>
    Public Sub WriteVersionNullable(ByVal vData As Version)
        If vData IsNot Nothing Then
            m_msStream.WriteByte(255)
            m_msStream.Write(BitConverter.GetBytes(vData.Major), 0, 4)
            m_msStream.Write(BitConverter.GetBytes(vData.Minor), 0, 4)
            m_msStream.Write(BitConverter.GetBytes(vData.Build), 0, 4)
            m_msStream.Write(BitConverter.GetBytes(vData.Revision), 0, 4)
        Else
            m_msStream.WriteByte(0)
        End If
    End Sub
#End Region

#Region "Read Methods"
    ''' <summary>
    ''' Reads the data of the specified type from the underlying raw data.
    ''' </summary>
    ''' <returns>The data.</returns>
    Public Function ReadByte() As Byte
        ' At the end of the stream, MemoryStream.ReadByte returns -1, and CByte rejects that with
        ' an OverflowException instead of returning a value.
        Return CByte(m_msStream.ReadByte)
    End Function

    ''' <summary>
    ''' Reads the data of the specified type from the underlying raw data.
    ''' </summary>
    ''' <returns>The data.</returns>
    Public Function ReadByteNullable() As Byte?
        ' Any nonzero flag byte means a value follows. A zero flag means nothing else was written
        ' for this field, so no value bytes are skipped.
        If CBool(m_msStream.ReadByte) Then
            Return CByte(m_msStream.ReadByte)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Reads the data of the specified type from the underlying raw data.
    ''' </summary>
    ''' <returns>The data.</returns>
    Public Function ReadBoolean() As Boolean
        Return CBool(m_msStream.ReadByte)
    End Function

    ''' <summary>
    ''' Reads the data of the specified type from the underlying raw data.
    ''' </summary>
    ''' <returns>The data.</returns>
    Public Function ReadBooleanNullable() As Boolean?
        If CBool(m_msStream.ReadByte) Then
            Return CBool(m_msStream.ReadByte)
        Else
            Dim blnResult As Boolean? = Nothing
            Return blnResult
        End If
    End Function

    ''' <summary>
    ''' Reads the data of the specified type from the underlying raw data.
    ''' </summary>
    ''' <returns>The data.</returns>
    Public Function ReadInteger() As Integer
        ' The array size 3 is the upper bound in VB, so this holds the four bytes that
        ' WriteInteger produced.
        Dim abytData(3) As Byte
        m_msStream.Read(abytData, 0, 4)
        Return BitConverter.ToInt32(abytData, 0)
    End Function

    ''' <summary>
    ''' Reads the data of the specified type from the underlying raw data.
    ''' </summary>
    ''' <returns>The data.</returns>
    Public Function ReadIntegerNullable() As Integer?
        Dim abytData(3) As Byte
        If CBool(m_msStream.ReadByte) Then
            m_msStream.Read(abytData, 0, 4)
            Return BitConverter.ToInt32(abytData, 0)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads the data of the specified type from the underlying raw data.
    ''' </summary>
    ''' <returns>The data.</returns>
    Public Function ReadUInteger() As UInteger
        Dim abytData(3) As Byte
        m_msStream.Read(abytData, 0, 4)
        Return BitConverter.ToUInt32(abytData, 0)
    End Function

    ''' <summary>
    ''' Reads the data of the specified type from the underlying raw data.
    ''' </summary>
    ''' <returns>The data.</returns>
    Public Function ReadUIntegerNullable() As UInteger?
        Dim abytData(3) As Byte
        If CBool(m_msStream.ReadByte) Then
            m_msStream.Read(abytData, 0, 4)
            Return BitConverter.ToUInt32(abytData, 0)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads the data of the specified type from the underlying raw data.
    ''' </summary>
    ''' <returns>The data.</returns>
    Public Function ReadLong() As Long
        Dim abytData(7) As Byte
        m_msStream.Read(abytData, 0, 8)
        Return BitConverter.ToInt64(abytData, 0)
    End Function

    ''' <summary>
    ''' Reads the data of the specified type from the underlying raw data.
    ''' </summary>
    ''' <returns>The data.</returns>
    Public Function ReadLongNullable() As Long?
        Dim abytData(7) As Byte
        If CBool(m_msStream.ReadByte) Then
            m_msStream.Read(abytData, 0, 8)
            Return BitConverter.ToInt64(abytData, 0)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads the data of the specified type from the underlying raw data.
    ''' </summary>
    ''' <returns>The data.</returns>
    Public Function ReadString() As String
        ' The length is read as the single prefix byte written by WriteString, so it falls in the
        ' range 0 to 255.
        Dim intLength As Integer = m_msStream.ReadByte
        ' When the length is 0, the upper bound -1 makes an empty array, and the call returns an
        ' empty string rather than Nothing.
        Dim abytData(intLength - 1) As Byte
        m_msStream.Read(abytData, 0, intLength)
        Return Text.Encoding.UTF8.GetString(abytData)
    End Function

    ''' <summary>
    ''' Reads the data of the specified type from the underlying raw data.
    ''' </summary>
    ''' <returns>The data.</returns>
    Public Function ReadStringNullable() As String
        If CBool(m_msStream.ReadByte) Then
            Dim intLength As Integer = m_msStream.ReadByte
            Dim abytData(intLength - 1) As Byte
            m_msStream.Read(abytData, 0, intLength)
            Return Text.Encoding.UTF8.GetString(abytData)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads the data of the specified type from the underlying raw data.
    ''' </summary>
    ''' <returns>The data.</returns>
    Public Function ReadGuid() As Guid
        ' The array size 15 is the upper bound, so this is the 16 bytes that WriteGuid produced.
        Dim abytData(15) As Byte
        m_msStream.Read(abytData, 0, abytData.Length)
        Return New Guid(abytData)
    End Function

    ''' <summary>
    ''' Reads the data of the specified type from the underlying raw data.
    ''' </summary>
    ''' <returns>The data.</returns>
    Public Function ReadGuidNullable() As Guid?
        If CBool(m_msStream.ReadByte) Then
            Dim abytData(15) As Byte
            m_msStream.Read(abytData, 0, abytData.Length)
            Return New Guid(abytData)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Reads the data of the specified type from the underlying raw data.
    ''' </summary>
    ''' <returns>The data.</returns>
    Public Function ReadVersion() As Version
        ' One four-byte array is reused for all four parts. Each Read overwrites it before
        ' conversion.
        Dim abytData(3) As Byte

        m_msStream.Read(abytData, 0, 4)
        Dim intMajor As Integer = BitConverter.ToInt32(abytData, 0)

        m_msStream.Read(abytData, 0, 4)
        Dim intMinor As Integer = BitConverter.ToInt32(abytData, 0)

        m_msStream.Read(abytData, 0, 4)
        Dim intBuild As Integer = BitConverter.ToInt32(abytData, 0)

        m_msStream.Read(abytData, 0, 4)
        Dim intRevision As Integer = BitConverter.ToInt32(abytData, 0)

        If intBuild < 0 Then Return New Version(intMajor, intMinor)
        If intRevision < 0 Then Return New Version(intMajor, intMinor, intBuild)
        Return New Version(intMajor, intMinor, intBuild, intRevision)
    End Function

    ''' <summary>
    ''' Reads the data of the specified type from the underlying raw data.
    ''' </summary>
    ''' <returns>The data.</returns>
    Public Function ReadVersionNullable() As Version
        Dim abytData(3) As Byte
        If CBool(m_msStream.ReadByte) Then
            m_msStream.Read(abytData, 0, 4)
            Dim intMajor As Integer = BitConverter.ToInt32(abytData, 0)

            m_msStream.Read(abytData, 0, 4)
            Dim intMinor As Integer = BitConverter.ToInt32(abytData, 0)

            m_msStream.Read(abytData, 0, 4)
            Dim intBuild As Integer = BitConverter.ToInt32(abytData, 0)

            m_msStream.Read(abytData, 0, 4)
            Dim intRevision As Integer = BitConverter.ToInt32(abytData, 0)

            If intBuild < 0 Then Return New Version(intMajor, intMinor)
            If intRevision < 0 Then Return New Version(intMajor, intMinor, intBuild)
            Return New Version(intMajor, intMinor, intBuild, intRevision)
        Else
            Return Nothing
        End If
    End Function
#End Region


    ''' <summary>
    ''' Gets the packet of data.
    ''' </summary>
    ''' <returns>The packet of data as an array of bytes.</returns>
    Public Function GetPacket() As Byte()
        ' ToArray copies the whole content regardless of the current position, so read progress
        ' does not shorten the packet.
        Return m_msStream.ToArray
    End Function

#Region "IDisposable Support"
    Private m_blnDisposed As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Only the managed stream is released. The flag is set either way, so later calls do
        ' nothing.
        If Not Me.m_blnDisposed Then
            If disposing Then
                m_msStream.Dispose()
            End If
        End If
        Me.m_blnDisposed = True
    End Sub

    ''' <summary>
    ''' Disposes of this object.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub
#End Region

End Class

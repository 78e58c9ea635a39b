Imports System.IO.Ports

''' <summary>
''' Scale implementation that uses serial port.
''' </summary>
''' <remarks></remarks>
Public Class clsScaleSerial
    Inherits clsScale
    Implements IDisposable

    ''' <summary>
    ''' Raised with the raw packet slices and the parsed weight, just before WeightObtained.
    ''' </summary>
    Public Event Sample As EventHandler(Of ScaleSerialSampleEventArgs)

    Private m_spPort As SerialPort
    Private m_blnDisposed As Boolean

    Private m_strComPort As String
    Private m_intBaudRate As Integer
    Private m_pParity As Parity
    Private m_intDataBits As Integer
    Private m_sbStopBits As StopBits
    Private m_blnXonXoff As Boolean
    Private m_blnRtsCts As Boolean
    Private m_blnDsrDtr As Boolean

    ''' <summary>
    ''' Byte patterns in which -1 matches any byte.
    ''' </summary>
    Private m_aintLeading As Integer()
    Private m_aintTrailing As Integer()
    Private m_strEnquire As String

    Private m_blnEnabled As Boolean
    ''' <summary>
    ''' Each asynchronous read returns at most 21 bytes. Longer packets are assembled in
    ''' m_babBuffer.
    ''' </summary>
    Private m_abytBuffer As Byte() = New Byte(21 - 1) {}
    ''' <summary>
    ''' Accumulates bytes across reads, so a packet split between two reads can still be
    ''' matched.
    ''' </summary>
    Private m_babBuffer As New ByteArrayBuilder

    Private m_tEnquiryTimer As Threading.Timer


#Region " Constructor & properties "

    Public Sub New(strComPort As String, intBaudRate As Integer, pParity As Parity, intDataBits As Integer, sbStopBits As StopBits, blnXonXoff As Boolean, blnRtsCts As Boolean, blnDsrDtr As Boolean, strLeading As String, strTrailing As String, strEnquire As String)
        MyBase.New()

        ' Build a new serial port connnection
        m_strComPort = strComPort
        m_intBaudRate = intBaudRate
        m_pParity = pParity
        m_intDataBits = intDataBits
        m_sbStopBits = sbStopBits
        m_blnXonXoff = blnXonXoff
        m_blnRtsCts = blnRtsCts
        m_blnDsrDtr = blnDsrDtr

        ' Patterns and the enquiry string come from hex text such as "0A ?? 0D". Malformed
        ' text gives an empty pattern or string rather than an error.
        m_aintLeading = HexToWildcardBytes(strLeading)
        m_aintTrailing = HexToWildcardBytes(strTrailing)
        m_strEnquire = HexToString(strEnquire)

        ' Trailing chars must be set, everything else is optional
        If m_aintTrailing Is Nothing OrElse m_aintTrailing.Length = 0 Then
            ' Without a trailing pattern, the end of a packet's body cannot be found.
            Throw New ApplicationException("Scale trailing chars must be set.")
        End If
    End Sub

    ''' <summary>
    ''' This is only a stored flag. Reading and weight events do not check it.
    ''' </summary>
    Public Overrides Property DeviceEnabled As Boolean
        Get
            SyncLock Me
                Return m_blnEnabled
            End SyncLock
        End Get
        Set(value As Boolean)
            SyncLock Me
                m_blnEnabled = value
            End SyncLock
        End Set
    End Property

#End Region

#Region " Public methods "

    Public Overrides Sub StartScale()

        ' Create a new serial port connection
        m_spPort = New SerialPort(m_strComPort, m_intBaudRate, m_pParity, m_intDataBits, m_sbStopBits)
        m_spPort.Encoding = System.Text.Encoding.ASCII
        m_spPort.ReadTimeout = 50

        ' Setup the ser
        If m_blnXonXoff Then
            m_spPort.Handshake = Handshake.XOnXOff
        Else
            m_spPort.Handshake = Handshake.None
        End If

        If m_blnRtsCts Then
            ' XOnXOff Or RequestToSend gives RequestToSendXOnXOff, so both kinds of flow
            ' control can be active together.
            m_spPort.Handshake = m_spPort.Handshake Or Handshake.RequestToSend
            m_spPort.RtsEnable = True
        End If

        If m_blnDsrDtr Then
            m_spPort.DtrEnable = True
        End If

        ' Open the connection
        m_spPort.Open()

        ' Start to monitor the stream asynchronously
        m_spPort.BaseStream.BeginRead(m_abytBuffer, 0, m_abytBuffer.Length, AddressOf OnRead, Nothing)

        ' Start to monitor the stream using a timer
        If m_strEnquire.Length > 0 Then
            ' Polls every 250 ms only when an enquiry string is configured. Otherwise the
            ' scale must send weights unprompted.
            m_tEnquiryTimer = New System.Threading.Timer(AddressOf EnquireCallback, Nothing, TimeSpan.FromMilliseconds(250), TimeSpan.FromMilliseconds(250))
        End If
    End Sub

    Public Overrides Sub StopScale()

        ' Stop monitoring the stream with timer
        If m_tEnquiryTimer IsNot Nothing Then
            m_tEnquiryTimer.Change(Threading.Timeout.Infinite, Threading.Timeout.Infinite)
            m_tEnquiryTimer.Dispose()
            m_tEnquiryTimer = Nothing
        End If

        ' Close the port
        If m_spPort IsNot Nothing Then
            If m_spPort.IsOpen Then m_spPort.Close()
            m_spPort.Dispose()
            m_spPort = Nothing
        End If

    End Sub


#End Region

#Region " Private methods "

    ''' <summary>
    ''' Turns each pair of hex digits into one character. "-", space and "," are ignored. An
    ''' empty, odd-length or invalid value gives an empty string.
    ''' </summary>
    Private Function HexToString(strHex As String) As String
        ' Sanitise the value by removing all "-", " " and ","
        Dim aintLoop As Integer
        Dim strRes As String = String.Empty
        strHex = strHex.Replace("-", "").Replace(" ", "").Replace(",", "").ToUpper()

        If strHex.Length > 0 AndAlso (strHex.Length And 1) = 0 Then
            Try
                ' The length is even here, so the division is exact.
                For aintLoop = 0 To strHex.Length / 2 - 1
                    strRes &= Chr(Integer.Parse(strHex.Substring(aintLoop * 2, 2), System.Globalization.NumberStyles.HexNumber))
                Next
            Catch ex As Exception
                strRes = String.Empty
            End Try
        End If

        Return strRes
    End Function


    ''' <summary>
    ''' Like HexToString, but "??" becomes -1 as a wildcard, so "0A ?? 0D" gives {10, -1, 13}.
    ''' An empty, odd-length or invalid value gives an empty array.
    ''' </summary>
    Private Function HexToWildcardBytes(strHex As String) As Integer()
        ' Sanitise the value by removing all "-", " " and ","
        Dim aintLoop As Integer
        Dim lstResult As New List(Of Integer)
        strHex = strHex.Replace("-", "").Replace(" ", "").Replace(",", "").ToUpper()

        If strHex.Length > 0 AndAlso (strHex.Length And 1) = 0 Then
            Try
                For aintLoop = 0 To strHex.Length / 2 - 1
                    If strHex.Substring(aintLoop * 2, 2) = "??" Then
                        lstResult.Add(-1)
                    Else
                        lstResult.Add(Integer.Parse(strHex.Substring(aintLoop * 2, 2), System.Globalization.NumberStyles.HexNumber))
                    End If
                Next
            Catch ex As Exception
                lstResult.Clear()
            End Try
        End If

        Return lstResult.ToArray
    End Function


    Private Sub EnquireCallback(state As Object)
        Try
            ' The port is checked too, because a tick can still run while StopScale is closing
            ' it.
            If m_strEnquire.Length > 0 AndAlso m_spPort IsNot Nothing AndAlso m_spPort.IsOpen Then
                m_spPort.Write(m_strEnquire)
            End If
        Catch
            ''Ignore errors
        End Try
    End Sub

    ''' <summary>
    ''' Runs on an I/O thread for each completed read, and ends by starting the next read.
    ''' </summary>
    Private Sub OnRead(ar As IAsyncResult)
        Dim intReadCount As Integer

        ' Try to read from the serial port
        Try
            ' If EndRead fails, for example after StopScale has closed the port, no further
            ' read is started.
            intReadCount = m_spPort.BaseStream.EndRead(ar)
        Catch
            ' Ignore errors
            Return
        End Try

        If intReadCount > 0 Then
            ' Add the readings to the buffer memory stream
            m_babBuffer.Append(m_abytBuffer, 0, intReadCount)

            ' Make sure the whole stream doesn't grow indefinitely
            If m_babBuffer.Length > 512 Then
                m_babBuffer.Remove(m_babBuffer.Length - 512)
            End If

            Try
                ' Keep processing the stream while there are packets
                Do
                    ' A fresh copy is taken on each pass. The offsets below index into this
                    ' copy, not into m_babBuffer.
                    Dim abytBuffer As Byte() = m_babBuffer.ToByteArray
                    Dim intStartIndex As Integer = 0
                    Dim intBodyIndex As Integer = 0

                    ' Find the leading offset
                    If m_aintLeading.Length > 0 Then
                        ' Do not attempt to process this buffer until leading chars is available
                        If abytBuffer.Length < m_aintLeading.Length Then
                            Exit Do
                        End If

                        ' Find at which offset the start of the packet begins
                        intStartIndex = GetIndex(abytBuffer, m_aintLeading)
                        ' No leading match yet, so the bytes are kept until more data arrives.
                        If intStartIndex < 0 Then
                            Exit Do
                        End If

                        ' Find at which offset the body of the packet begins
                        intBodyIndex = intStartIndex + m_aintLeading.Length
                    End If

                    ' Find the trailing offset
                    Dim intEndIndex As Integer = -1
                    If m_aintTrailing.Length > 0 Then
                        ' Do not attempt to process this buffer until trailing chars is available
                        If abytBuffer.Length - intBodyIndex < m_aintTrailing.Length Then
                            Exit Do
                        End If

                        ' Find at which offset the end of the packet begins
                        intEndIndex = GetIndex(abytBuffer, m_aintTrailing, intBodyIndex)
                        ' The trailing pattern is only searched after the body start, so it
                        ' cannot match inside the leading bytes.
                        If intEndIndex < 0 Then
                            Exit Do
                        End If
                    End If

                    ' Make sure everything is synched up with the data before we process 
                    If intBodyIndex >= 0 AndAlso intEndIndex >= 0 AndAlso intEndIndex - intBodyIndex >= 0 Then
                        ' Remove everything from the buffer up to (not including) the trailing bytes
                        m_babBuffer.Remove(intEndIndex + m_aintTrailing.Length)

                        ' Pass the start index (beginning of the 'start of transmisssion' character(s)), the offset of where the body 
                        ' is, the end index and the end of transmission index (beginning of the trailing bytes after the body)
                        Try
                            ' Parse errors are dropped after the packet has already been
                            ' removed, so a bad packet is discarded rather than retried.
                            ProcessScaleData(abytBuffer, intStartIndex, intBodyIndex, intEndIndex, intEndIndex + m_aintTrailing.Length)
                        Catch
                            ' Ignore errors
                        End Try
                        ' Another complete packet may already be waiting in the buffer.
                        Continue Do
                    End If

                    Exit Do
                Loop
            Catch
                ' Ignore errors
            End Try
        End If

        Try
            ' Continue monitoring the stream
            m_spPort.BaseStream.BeginRead(m_abytBuffer, 0, m_abytBuffer.Length, AddressOf OnRead, Nothing)
        Catch
            ' Ignore errors
            Return
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first offset at or after intStartPos where the pattern matches, or -1.
    ''' Pattern values outside 0-255 match any byte.
    ''' </summary>
    Private Function GetIndex(abytBuffer As Byte(), aintToMatch As Integer(), Optional intStartPos As Integer = 0) As Integer
        For aintStartPos As Integer = intStartPos To abytBuffer.Length - aintToMatch.Length
            Dim blnFound As Boolean = True

            ' Loop through every byte and see if they match the pattern
            For aintLoop As Integer = 0 To aintToMatch.Length - 1
                ' Check if this byte has to be matched or it is just a wildcard
                If aintToMatch(aintLoop) >= 0 AndAlso aintToMatch(aintLoop) <= 255 Then
                    If abytBuffer(aintStartPos + aintLoop) <> aintToMatch(aintLoop) Then
                        blnFound = False
                        Exit For
                    End If
                End If
            Next

            If blnFound Then Return aintStartPos
        Next

        Return -1
    End Function

    ''' <summary>
    ''' The four slices cover [0, start), [start, body), [body, end) and [end, final) of the
    ''' buffer copy.
    ''' </summary>
    Private Sub ProcessScaleData(abytData As Byte(), intStartOffset As Integer, intBodyOffset As Integer, intEndOffset As Integer, intFinalOffset As Integer)
        ' Take a slice of the buffer for the leading bytes
        Dim abytLeading As Byte() = abytData.Take(intStartOffset).ToArray
        Dim abytTrailing As Byte() = abytData.Skip(intStartOffset).Take(intBodyOffset - intStartOffset).ToArray

        ' Take a slice of the buffer for the body
        Dim abytBody As Byte() = abytData.Skip(intBodyOffset).Take(intEndOffset - intBodyOffset).ToArray

        ' Take a slice of the buffer for the trailing
        Dim abytFinal As Byte() = abytData.Skip(intEndOffset).Take(intFinalOffset - intEndOffset).ToArray

        ' Parse the body so we can work out the weight. This example assumes the scale sends something like "126.8" or "0.58"
        Dim strBody As String = System.Text.Encoding.ASCII.GetString(abytBody)
        ' Throws on a non-numeric body. OnRead catches this and drops the packet.
        Dim decWeight As Decimal = Decimal.Parse(strBody, System.Globalization.CultureInfo.InvariantCulture)

        ' Scale value is assumed to be in grams, so convert it to KG
        If Not strBody.Contains(".") Then
            ' A body without a decimal point is read as grams, so "1268" gives 1.268 kg.
            ' "126.8" is taken as kilograms already.
            decWeight = decWeight / 1000
        End If

        ' Fire off a sample event in case anything else wants to do something with the data
        RaiseEvent Sample(Me, New ScaleSerialSampleEventArgs(abytLeading, abytTrailing, abytBody, abytFinal, decWeight))

        ' Fire off the weight obtained event
        OnWeightObtained(decWeight)
    End Sub

#End Region

#Region " IDisposable support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.m_blnDisposed Then
            If disposing Then
                StopScale()
            End If

        End If
        Me.m_blnDisposed = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

End Class

' Bridges a scale driven by a separate ScaleModule process, reached over the local named pipe
' "rm5800", to the ScaleBase weight reporting. Connect checks that the process runs and is set for
' continuous output, then opens the pipe through RM5800ScaleDriver and resets price and tare to
' zero. A thread-pool timer then polls the scale every READ_TIMER_MS, and each poll is reported
' through OnWeightObtained. Every exchange goes through CheckoutDialogPacketizer, which frames
' requests, serialises each send with its reply under a mutex, and parses replies into Packet
' objects. SetParams and the timer share the tare and price fields under one lock.
Imports System.IO
Imports Valtatia.Logging

Public Class ScaleEvvazoRM5800Overlay
    Inherits ScaleBase
    Implements IDisposable

    'Device spec: Evvazo RM-5800
    'Comms protocol: Checkout dialog

#Region "Constants"
    Private Const LOG_TAG As String = "ScaleOL"
    Private Const PIPE_NAME As String = "rm5800"
    ''' <summary>
    ''' Pipe timeouts in milliseconds: connecting gets 250, each write 100, and each byte read 1000,
    ''' so an unanswered exchange stalls a caller for about a second per byte awaited.
    ''' </summary>
    Private Const CONNECT_TIMEOUT_MS As Integer = 250
    Private Const WRITE_TIMEOUT_MS As Integer = 100
    Private Const READ_TIMEOUT_MS As Integer = 1000
    Private Const LOG_SCALE_COMMS As Boolean = False
    ''' <summary>
    ''' Used both as the enquiry timer's start delay and period and as the sleep step while waiting
    ''' for ScaleModule to finish starting.
    ''' </summary>
    Private Const READ_TIMER_MS As Integer = 100
    ''' <summary>
    ''' Maximum number of clear-and-retry rounds SetValues makes when the scale rejects the tare
    ''' with code "12".
    ''' </summary>
    Private Const SET_TARE_RETRY As Integer = 20
#End Region

#Region "Structures"

#End Region

#Region "Enums"
    ''' <summary>
    ''' Kinds of reply ReadPacket can produce: a single ACK or NAK byte, a framed data record, or
    ''' Invalid for anything else, including a frame whose first field is not a record number.
    ''' </summary>
    Private Enum PacketTypeEnum
        Ack
        Nak
        Data
        Invalid
    End Enum

    ''' <summary>
    ''' OK is the first member, so its value is 0 and it is the default that RM5800ScaleData holds
    ''' when built from the three-value constructor.
    ''' </summary>
    Private Enum RM5800StatusEnum
        OK
        GeneralFailure
        Unstable
        Negative
        Overload
    End Enum
#End Region

#Region "Classes"
    ''' <summary>
    ''' Owns one pipe connection and its packetizer, and turns the record-level exchanges into
    ''' price/tare setting and weight reads. Connect must succeed before SetValues or ReadScale,
    ''' since both go through the packetizer that Connect creates.
    ''' </summary>
    Private Class RM5800ScaleDriver
        Implements IDisposable

#Region "Members"
        Private m_strPipeName As String
        ''' <summary>
        ''' Declared WithEvents so that m_npcPipe_Disconnected runs when the pipe raises
        ''' Disconnected; reassigning the field moves the handler to the new client.
        ''' </summary>
        Private WithEvents m_npcPipe As NamedPipeClient
        Private m_cdpProtocol As CheckoutDialogPacketizer
        Private m_blnReconnect As Boolean
        Private m_blnDisposed As Boolean
#End Region

#Region "Properties"
        ''' <summary>
        ''' False both when no pipe has been created and when the pipe reports it is not connected.
        ''' </summary>
        Public ReadOnly Property Connected As Boolean
            Get
                Return If(m_npcPipe?.Connected, False)
            End Get
        End Property
#End Region

#Region "Constructor"
        Public Sub New(ByVal strPipeName As String)
            m_strPipeName = strPipeName
        End Sub

#End Region
#Region "Public"
        ''' <summary>
        ''' Lists the entries under the local pipe namespace and looks for an exact, case-sensitive
        ''' match, for example "\\.\pipe\rm5800".
        ''' </summary>
        Public Function DoesPipeExist() As Boolean
            For Each strPipe As String In Directory.GetFiles("\\.\pipe\")
                If strPipe = "\\.\pipe\" & m_strPipeName Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' On a failed connect the half-built client is disposed and cleared before rethrowing, so
        ''' Connected reads False afterwards. Only after success is the packetizer created and
        ''' automatic reconnection enabled.
        ''' </summary>
        Public Sub Connect()
            m_npcPipe = New NamedPipeClient(m_strPipeName)
            Try
                m_npcPipe.Connect(CONNECT_TIMEOUT_MS)
            Catch
                m_npcPipe?.Dispose()
                m_npcPipe = Nothing
                Throw
            End Try
            m_cdpProtocol = New CheckoutDialogPacketizer(m_npcPipe)
            m_blnReconnect = True
        End Sub

        Public Sub Disconnect()
            ' Reconnection is switched off first so that a Disconnected event raised while tearing
            ' down the pipe does not open a new one.
            m_blnReconnect = False
            m_cdpProtocol?.Dispose()
            m_cdpProtocol = Nothing
            m_npcPipe?.Disconnect()
            m_npcPipe?.Dispose()
            m_npcPipe = Nothing
        End Sub

        ''' <summary>
        ''' Sends the unit price and tare and returns only when the scale acknowledges them; any
        ''' other outcome ends in an ApplicationException carrying the scale's status code.
        ''' </summary>
        Public Sub SetValues(ByVal decUnitPrice As Decimal, ByVal decTare As Decimal)
            Dim strResponse As String
            Dim intTryCount As Integer
            Log.LogDebug(LOG_TAG, $"Setting price and tare values: PriceInit={decUnitPrice:C2}, Tare={decTare:0.000}kg")
            ' Loop exits: "00" returns, "99" (no usable reply) throws at once, "12" retries, and
            ' every other code drops to the Select below.
            Do
                strResponse = TrySetSaleData(decUnitPrice, decTare)
                If strResponse = "00" Then
                    Exit Sub
                End If
                If strResponse = "99" Then
                    Throw New ApplicationException("Invalid data returned from scale")
                End If
                ' A tare rejection clears the scale with price 0 and tare 0, then resends the real
                ' values. With SET_TARE_RETRY at 20 the real values are sent at most 21 times
                ' before a "12" reaches the Select and is thrown.
                If strResponse = "12" Then
                    If intTryCount < SET_TARE_RETRY Then
                        TrySetSaleData(0, 0)
                        intTryCount += 1
                        Continue Do
                    End If
                End If
                ' Reached for any code other than "00" and "99", and for "12" once the retries are
                ' used up; the Select then always throws.
                Exit Do
            Loop

            Select Case strResponse
                Case "01"
                    Throw New ApplicationException($"Scale error setting tare and price: General failure returned from scale")
                Case "02"
                    Throw New ApplicationException($"Scale error setting tare and price: Pairty error returned from scale")
                Case "10"
                    Throw New ApplicationException($"Scale error setting tare and price: Invalid command issued")
                Case "11"
                    Throw New ApplicationException($"Scale error setting tare and price: Unit price is invalid. Price sent = {decUnitPrice:C2}")
                Case "12"
                    Throw New ApplicationException($"Scale error setting tare and price. Scale rejected tare. This will happen if the scale is not stable.")
                Case "13"
                    Throw New ApplicationException($"Scale error setting tare and price: No valid text received")
                Case "20"
                    Throw New ApplicationException($"Scale error setting tare and price: Scale is not stable")
                Case "21"
                    Throw New ApplicationException($"Scale error setting tare and price: No weight change since last weight operation")
                Case "22"
                    Throw New ApplicationException($"Scale error setting tare and price: Price calculation not yet complete")
                Case "30"
                    Throw New ApplicationException($"Scale error setting tare and price: Scale is below range")
                Case "31"
                    Throw New ApplicationException($"Scale error setting tare and price: Scale underloaded or negative")
                Case "32"
                    Throw New ApplicationException($"Scale error setting tare and price: Scale is over range")
                Case Else
                    Throw New ApplicationException($"Scale error setting tare and price: Status={strResponse}")
            End Select
        End Sub

        ''' <summary>
        ''' Polls once: an enquiry is answered with either a data record or a NAK. A NAK is followed
        ''' by a record 8 request whose first field is a status code. Parsing and protocol problems
        ''' come back as a GeneralFailure result rather than an exception; only pipe errors and a
        ''' record 11 reply throw.
        ''' </summary>
        Public Function ReadScale() As RM5800ScaleData
            Dim pktResponse As Packet
            Dim decWeight, decUnitPrice, decTotalPrice As Decimal
            'Send enquire
            pktResponse = m_cdpProtocol.SendEnquire

            Select Case pktResponse.PacketType
                Case PacketTypeEnum.Nak
                    'Status error, get status code
                    pktResponse = m_cdpProtocol.SendRequest(8)
                    If pktResponse.RecordNum = 11 Then
                        'checksum value response, not implemented
                        Throw New ApplicationException("Scale requested checksum value, not implemented")
                    End If
                    ' Only "20", "31" and "32" map to distinct statuses (Unstable, Negative,
                    ' Overload); every other code, known or not, becomes GeneralFailure.
                    Select Case pktResponse.Fields(0)
                        Case "01"
                            'General failure
                            Return New RM5800ScaleData(RM5800StatusEnum.GeneralFailure)
                        Case "02"
                            'Parity error
                            Return New RM5800ScaleData(RM5800StatusEnum.GeneralFailure)
                        Case "10"
                            'Invalid command
                            Return New RM5800ScaleData(RM5800StatusEnum.GeneralFailure)
                        Case "11"
                            'Invalid price
                            Return New RM5800ScaleData(RM5800StatusEnum.GeneralFailure)
                        Case "12"
                            'Invalid tare
                            Return New RM5800ScaleData(RM5800StatusEnum.GeneralFailure)
                        Case "13"
                            'Invalid args
                            Return New RM5800ScaleData(RM5800StatusEnum.GeneralFailure)
                        Case "20"
                            'Scale not stable
                            Return New RM5800ScaleData(RM5800StatusEnum.Unstable)
                        Case "21"
                            'Scale has not moved
                            Return New RM5800ScaleData(RM5800StatusEnum.GeneralFailure)
                        Case "22"
                            'Price calculation not yet complete
                            Return New RM5800ScaleData(RM5800StatusEnum.GeneralFailure)
                        Case "30"
                            'Scale is below 5% range
                            Return New RM5800ScaleData(RM5800StatusEnum.GeneralFailure)
                        Case "31"
                            'Scale is underloaded/negative
                            Return New RM5800ScaleData(RM5800StatusEnum.Negative)
                        Case "32"
                            'Scale is overloaded
                            Return New RM5800ScaleData(RM5800StatusEnum.Overload)
                        Case Else
                            'Unknown error code
                            Return New RM5800ScaleData(RM5800StatusEnum.GeneralFailure)
                    End Select
                ' A good reading is record 2 with exactly four fields: a status that must be "3",
                ' the weight in grams and two prices in cents, all as decimal text.
                Case PacketTypeEnum.Data
                    'Response from scale is record 2, scale status, weight, unit price and price
                    If pktResponse.RecordNum <> 2 Then
                        Log.LogDebug(LOG_TAG, $"Expected record 2, got record {pktResponse.RecordNum}")
                        Return New RM5800ScaleData(RM5800StatusEnum.GeneralFailure)
                    End If
                    If pktResponse.Fields Is Nothing OrElse pktResponse.Fields.Count <> 4 Then
                        Log.LogDebug(LOG_TAG, $"Expected 4 fields, got {pktResponse.Fields.Count}")
                        Return New RM5800ScaleData(RM5800StatusEnum.GeneralFailure)
                    End If
                    If pktResponse.Fields(0) <> "3" Then
                        Log.LogDebug(LOG_TAG, $"Expected status 3, got {pktResponse.Fields(0)}")
                        Return New RM5800ScaleData(RM5800StatusEnum.GeneralFailure)
                    End If
                    If Not Decimal.TryParse(pktResponse.Fields(1), decWeight) Then
                        Log.LogDebug(LOG_TAG, $"Failed to parse weight: ""{pktResponse.Fields(1)}""")
                        Return New RM5800ScaleData(RM5800StatusEnum.GeneralFailure)
                    End If
                    If Not Decimal.TryParse(pktResponse.Fields(2), decUnitPrice) Then
                        Log.LogDebug(LOG_TAG, $"Failed to parse unit price: ""{pktResponse.Fields(2)}""")
                        Return New RM5800ScaleData(RM5800StatusEnum.GeneralFailure)
                    End If
                    If Not Decimal.TryParse(pktResponse.Fields(3), decTotalPrice) Then
                        Log.LogDebug(LOG_TAG, $"Failed to parse total price: ""{pktResponse.Fields(3)}""")
                        Return New RM5800ScaleData(RM5800StatusEnum.GeneralFailure)
                    End If
                    'Success
                    Return New RM5800ScaleData(decWeight / 1000, decUnitPrice / 100, decTotalPrice / 100)
                ' Covers ACK and Invalid replies, neither of which is a valid answer to an
                ' enquiry.
                Case Else
                    Log.LogDebug(LOG_TAG, $"Got wrong packet type: got {pktResponse.PacketType}")
                    Return New RM5800ScaleData(RM5800StatusEnum.GeneralFailure)
            End Select
        End Function
#End Region

#Region "Private"
        ''' <summary>
        ''' Sends record 3 with the price and tare and reduces the reply to a two-character status:
        ''' "00" for ACK, the scale's code after a NAK, or "99" when no usable reply arrives.
        ''' </summary>
        Private Function TrySetSaleData(ByVal decUnitPrice As Decimal, ByVal decTare As Decimal) As String
            Dim strPrice As String
            Dim strTare As String
            Dim pktResponse As Packet

            ' Price goes as cents padded to six digits and tare as grams padded to four, so 12.34
            ' becomes "001234" and 0.125 kg becomes "0125".
            strPrice = (decUnitPrice * 100).ToString("000000")
            strTare = (decTare * 1000).ToString("0000")
            pktResponse = m_cdpProtocol.SendRequest(3, strPrice, strTare)

            If pktResponse.PacketType = PacketTypeEnum.Ack Then
                Return "00"
            ElseIf pktResponse.PacketType = PacketTypeEnum.Nak Then
                'Get error code
                pktResponse = m_cdpProtocol.SendRequest(8)
                If pktResponse.RecordNum = 11 Then
                    'checksum value response, not implemented
                    Throw New ApplicationException("Scale requested checksum value, not implemented")
                End If
                ' A status reply with no fields has no code to report, so it is treated like an
                ' invalid reply.
                If pktResponse.Fields Is Nothing OrElse pktResponse.Fields.Length = 0 Then
                    Return "99"
                End If
                Return pktResponse.Fields(0)
            Else
                'Valid response not received
                Return "99"
            End If

        End Function

        ''' <summary>
        ''' Raised by the pipe client when the connection drops. While reconnection is enabled it
        ''' replaces the client and packetizer. Failures are swallowed, leaving the overlay's
        ''' watchdog to rebuild the connection through Connected.
        ''' </summary>
        Private Sub m_npcPipe_Disconnected(sender As Object, e As EventArgs) Handles m_npcPipe.Disconnected
            'Attempt reconnection if requested
            If m_blnReconnect Then
                m_npcPipe?.Disconnect()
                m_npcPipe?.Dispose()
                m_npcPipe = Nothing
                Try
                    m_npcPipe = New NamedPipeClient(m_strPipeName)
                    m_npcPipe.Connect(CONNECT_TIMEOUT_MS)
                    ' The new packetizer is put in place before the old one is disposed, so
                    ' m_cdpProtocol never reads as Nothing while the swap is in progress.
                    Dim cdpOld As CheckoutDialogPacketizer = m_cdpProtocol
                    m_cdpProtocol = New CheckoutDialogPacketizer(m_npcPipe)
                    cdpOld?.Dispose()
                Catch

                End Try
            End If
        End Sub
#End Region

#Region "IDisposable"
        ''' <summary>
        ''' Disposing disconnects, which also disposes the packetizer and pipe; the flag makes
        ''' repeat calls do nothing.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not m_blnDisposed Then
                If disposing Then
                    Disconnect()
                End If
                m_blnDisposed = True
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region
    End Class

    ''' <summary>
    ''' Result of one ReadScale. The status-only constructor leaves the three amounts at zero, and
    ''' the amount constructor leaves Status at its default, OK.
    ''' </summary>
    Private Class RM5800ScaleData

#Region "Properties"
        Public ReadOnly Property Status As RM5800StatusEnum

        Public ReadOnly Property Weight As Decimal

        Public ReadOnly Property UnitPrice As Decimal

        Public ReadOnly Property TotalPrice As Decimal
#End Region

#Region "Constructors"
        Public Sub New(ByVal rseStatus As RM5800StatusEnum)
            Status = rseStatus
        End Sub

        Public Sub New(ByVal decWeight As Decimal, ByVal decUnitPrice As Decimal, ByVal decTotalPrice As Decimal)
            Me.Weight = decWeight
            Me.UnitPrice = decUnitPrice
            Me.TotalPrice = decTotalPrice
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' Implements the request/response framing over the pipe. Each public call writes one frame and
    ''' then blocks reading exactly one reply frame, all under one mutex. That keeps a reply from
    ''' being taken by a different caller when the timer thread and a SetParams caller use the pipe
    ''' at the same time.
    ''' </summary>
    Private Class CheckoutDialogPacketizer
        Implements IDisposable

#Region "Constants"
        Private Const EOT As Byte = &H4
        Private Const ENQ As Byte = &H5
        Private Const STX As Byte = &H2
        Private Const ETX As Byte = &H3
        Private Const ACK As Byte = &H6
        Private Const ESC As Byte = &H1B
        Private Const NAK As Byte = &H15
#End Region

#Region "Members"
        Private m_npcPipe As NamedPipeClient
        ''' <summary>
        ''' Mutex is owned by a thread, which is why each WaitOne is paired with ReleaseMutex in a
        ''' Finally on the same thread.
        ''' </summary>
        Private m_mMutex As Threading.Mutex
        Private m_fsLogFile As FileStream
        Private m_swLogWriter As StreamWriter
        Private m_blnDisposed As Boolean
#End Region

#Region "Constructors"
        Public Sub New(ByVal npcPipe As NamedPipeClient)
            m_npcPipe = npcPipe
            m_mMutex = New Threading.Mutex(False)
        End Sub
#End Region

#Region "Public"
        ''' <summary>
        ''' Frames EOT STX, the record number as two ASCII digits, ESC-separated parameters, then
        ''' ETX. For example SendRequest(3, "001234", "0125") sends EOT STX "03" ESC "001234" ESC
        ''' "0125" ETX, and SendRequest(8) sends EOT STX "08" ETX.
        ''' </summary>
        Public Function SendRequest(ByVal bytRecordNum As Byte, ParamArray astrParameters As String()) As Packet
            If m_mMutex.WaitOne Then
                'E.g. EOT<STX>NN<ESC>p1<ESC>p2<ETX>
                Dim abytPacket, abytField As Byte()
                Try
                    'Assemble the packet
                    Using msPacket As New MemoryStream
                        'EOT
                        msPacket.WriteByte(EOT)
                        'STX
                        msPacket.WriteByte(STX)
                        'record num
                        abytField = Text.Encoding.ASCII.GetBytes(bytRecordNum.ToString("00"))
                        msPacket.Write(abytField, 0, abytField.Length)
                        'params
                        If Not astrParameters Is Nothing AndAlso astrParameters.Length > 0 Then
                            msPacket.WriteByte(ESC)
                            For i As Integer = 0 To astrParameters.Length - 1
                                abytField = Text.Encoding.ASCII.GetBytes(astrParameters(i))
                                msPacket.Write(abytField, 0, abytField.Length)
                                If i < astrParameters.Length - 1 Then
                                    'Add parameter separators between args
                                    msPacket.WriteByte(ESC)
                                End If
                            Next
                        End If
                        'ETX
                        msPacket.WriteByte(ETX)

                        abytPacket = msPacket.ToArray
                    End Using

                    WriteLog("Send: ", abytPacket)
                    m_npcPipe.Write(abytPacket, 0, abytPacket.Length, WRITE_TIMEOUT_MS)

                    ' The reply is read while the mutex is still held, so the write and its answer
                    ' form one exchange.
                    Return ReadPacket()
                Finally
                    m_mMutex.ReleaseMutex()
                End Try
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Sends the two-byte enquiry EOT ENQ, which the scale answers with either a NAK or a data
        ''' record, as ReadScale expects.
        ''' </summary>
        Public Function SendEnquire() As Packet
            If m_mMutex.WaitOne Then
                Dim abytPacket As Byte()
                Try
                    abytPacket = {EOT, ENQ}
                    WriteLog("Send: ", abytPacket)
                    m_npcPipe.Write(abytPacket, 0, abytPacket.Length, WRITE_TIMEOUT_MS)
                    Return ReadPacket()
                Finally
                    m_mMutex.ReleaseMutex()
                End Try
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Blocks on the first byte: ACK or NAK is a complete reply, STX starts a framed record,
        ''' and anything else is Invalid. Inside a frame ESC ends a field and ETX ends both the
        ''' field and the frame. For example STX "02" ESC "3" ESC "1250" ESC "00899" ESC "01124" ETX
        ''' gives record 2 with four fields.
        ''' </summary>
        Private Function ReadPacket() As Packet
            Dim bytByte As Byte
            Dim strbFieldText As Text.StringBuilder
            Dim astrReply As List(Of String)
            Dim alstRead As List(Of Byte)
            alstRead = New List(Of Byte)
            ' Every byte read is kept in alstRead only so the full reply can be written to the
            ' log.
            bytByte = m_npcPipe.ReadByte(READ_TIMEOUT_MS)
            'Add to full reply for debug
            alstRead.Add(bytByte)
            If bytByte = ACK Then
                WriteLog("Receive: ", alstRead.ToArray)
                Return New Packet(PacketTypeEnum.Ack, Nothing, Nothing)
            ElseIf bytByte = NAK Then
                WriteLog("Receive: ", alstRead.ToArray)
                Return New Packet(PacketTypeEnum.Nak, Nothing, Nothing)
            ElseIf bytByte = STX Then
                strbFieldText = New Text.StringBuilder
                astrReply = New List(Of String)
                Do
                    bytByte = m_npcPipe.ReadByte(READ_TIMEOUT_MS)
                    'Add to full reply for debug
                    alstRead.Add(bytByte)
                    If bytByte = ESC Then
                        '<ESC> character terminates the field
                        astrReply.Add(strbFieldText.ToString)
                        strbFieldText.Clear()
                    ElseIf bytByte = ETX Then
                        '<ETX> character terminates the packet
                        astrReply.Add(strbFieldText.ToString)
                        strbFieldText.Clear()
                        Exit Do
                    Else
                        'Add the character to the field text
                        strbFieldText.Append(Chr(bytByte))
                    End If
                Loop
                WriteLog("Receive: ", alstRead.ToArray)
                'Valid packet received
                'Parse out fields
                If astrReply.Count > 0 AndAlso Byte.TryParse(astrReply(0), bytByte) Then
                    'The first field is a number and represents the record number in the packet
                    astrReply.RemoveAt(0)
                    ' The first field must parse as a Byte; it becomes RecordNum and is removed,
                    ' so Fields holds only the remaining values.
                    Return New Packet(PacketTypeEnum.Data, bytByte, astrReply.ToArray)
                Else
                    'No valid record num
                    Return New Packet(PacketTypeEnum.Invalid, Nothing, Nothing)
                End If
            Else
                ' Unframed bytes other than ACK and NAK are logged and reported as Invalid without
                ' reading further.
                WriteLog("Receive: ", alstRead.ToArray)
                Return New Packet(PacketTypeEnum.Invalid, Nothing, Nothing)
            End If
        End Function
#End Region

#Region "Private"
        ''' <summary>
        ''' Renders a frame as comma-separated tokens, naming the control bytes and writing others
        ''' as two-digit hex, for example "Send: EOT,STX,30,38,ETX" for the record 8 request.
        ''' </summary>
        Private Sub WriteLog(ByVal strHeader As String, ByVal abytData As Byte())
            Dim alstStrings As New List(Of String)
            'Convert each byte into readable form
            If Not abytData Is Nothing Then
                For Each bytByte As Byte In abytData
                    Select Case bytByte
                        Case EOT
                            alstStrings.Add("EOT")
                        Case ENQ
                            alstStrings.Add("ENQ")
                        Case STX
                            alstStrings.Add("STX")
                        Case ETX
                            alstStrings.Add("ETX")
                        Case ACK
                            alstStrings.Add("ACK")
                        Case ESC
                            alstStrings.Add("ESC")
                        Case NAK
                            alstStrings.Add("NAK")
                        Case Else
                            alstStrings.Add(bytByte.ToString("X2"))
                    End Select
                Next
            End If
            ' The null-conditional call makes logging a no-op whenever no writer is open.
            m_swLogWriter?.WriteLine($"{Date.Now.ToString("yyyy/MM/dd HH:mm:ss.fff")} {strHeader}{String.Join(",", alstStrings)}")
        End Sub
#End Region

#Region "IDisposable"
        ''' <summary>
        ''' Releases the mutex and any log streams but not the pipe, which belongs to the driver
        ''' that created this packetizer.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not m_blnDisposed Then
                If disposing Then
                    m_mMutex?.Dispose()
                    m_mMutex = Nothing

                    m_swLogWriter?.Close()
                    m_swLogWriter?.Dispose()
                    m_swLogWriter = Nothing
                    m_fsLogFile?.Close()
                    m_fsLogFile?.Dispose()
                    m_fsLogFile = Nothing
                End If
                m_blnDisposed = True
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' Immutable reply record; ACK, NAK and Invalid packets carry RecordNum 0 and Fields Nothing.
    ''' </summary>
    Private Class Packet

#Region "Properties"
        Public ReadOnly Property PacketType As PacketTypeEnum

        Public ReadOnly Property RecordNum As Byte

        Public ReadOnly Property Fields As String()
#End Region

#Region "Constructors"
        Public Sub New(ByVal ptePacketType As PacketTypeEnum, ByVal bytRecordNum As Byte, ByVal astrFields As String())
            PacketType = ptePacketType
            RecordNum = bytRecordNum
            Fields = astrFields
        End Sub
#End Region

    End Class
#End Region

#Region "Members"
    ''' <summary>
    ''' Replaced by every call to Connect and cleared again whenever Connect fails.
    ''' </summary>
    Private m_rsdScaleDriver As RM5800ScaleDriver
    ''' <summary>
    ''' Recreated on each successful Connect; its callback runs on thread-pool threads.
    ''' </summary>
    Private WithEvents m_tEnquireTimer As Threading.Timer
    ''' <summary>
    ''' Lets a timer tick skip its poll when the previous one has not finished, rather than queueing
    ''' behind it.
    ''' </summary>
    Private m_mEnquireMutex As Threading.Mutex
    ''' <summary>
    ''' Guards the tare and price fields shared by SetParams and the timer callback.
    ''' </summary>
    Private ReadOnly m_objParamsSyncRoot As Object
    Private m_decTareKg As Decimal
    Private m_decPricePerUnitIncTax As Decimal
    Private m_blnDisposed As Boolean
#End Region

#Region "Properties"
    Public Overrides ReadOnly Property SupportsZeroCommand As Boolean
        Get
            Return True
        End Get
    End Property
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Connects at construction, so a failure to reach ScaleModule propagates out of New.
    ''' </summary>
    Public Sub New()
        MyBase.New
        'Initialise objects
        m_objParamsSyncRoot = New Object
        Connect()
    End Sub
#End Region

#Region "Public"
    ''' <summary>
    ''' Rebuilds the whole connection when there is no driver or its pipe reports disconnected.
    ''' </summary>
    Public Overrides Sub OnWatchdog()
        If Not (m_rsdScaleDriver?.Connected).GetValueOrDefault(False) Then
            Connect()
        End If
    End Sub

    ''' <summary>
    ''' Stores the values and pushes them to the scale under the same lock, so the timer never
    ''' reports a tare that differs from the one last stored. Scale errors from SetValues propagate
    ''' to the caller after the fields have already been updated.
    ''' </summary>
    Public Overrides Sub SetParams(decTareKg As Decimal, decPricePerUnitIncTax As Decimal)
        SyncLock m_objParamsSyncRoot
            m_decTareKg = decTareKg
            m_decPricePerUnitIncTax = decPricePerUnitIncTax
            m_rsdScaleDriver.SetValues(m_decPricePerUnitIncTax, m_decTareKg)
        End SyncLock
    End Sub
#End Region

#Region "Private"
    Private Sub Connect()
        Log.LogDebug(LOG_TAG, "RM5800 Overlay scale starting")
        Try
            'Start communication with scale
            Dim aprcGauges As Process() = Process.GetProcessesByName("ScaleModule")
            ' ScaleModule must be running; the first matching process supplies the folder of the
            ' ini file and the start time used below.
            If aprcGauges.Length > 0 Then
                'Is running, try to open the named pipe
                If Not m_rsdScaleDriver Is Nothing Then
                    ' Any previous driver is disposed before its replacement is created, so only
                    ' one pipe connection is open at a time.
                    m_rsdScaleDriver.Dispose()
                    m_rsdScaleDriver = Nothing
                End If
                'Check the ini file to see if the COM port is in continuous data mode
                If GetIniValue(Path.Combine(Path.GetDirectoryName(aprcGauges(0).MainModule.FileName), "ScaleModule.ini"), "continuous_data", "scale") <> "1" Then
                    ' GetIniValue returns an empty string when the key is missing, so an absent
                    ' setting fails this check just as a value other than "1" does.
                    Throw New ApplicationException("ScaleModule is not configured for continuous output")
                End If
                m_rsdScaleDriver = New RM5800ScaleDriver(PIPE_NAME)
                'Check whether the pipe exists
                If m_rsdScaleDriver.DoesPipeExist Then
                    'Delay connecting if we've just started up
                    If (DateTime.Now - aprcGauges(0).StartTime).TotalSeconds < 5 Then
                        ' While ScaleModule has been running for under five seconds, this waits in
                        ' READ_TIMER_MS steps until that mark passes before opening the pipe.
                        Log.LogDebug(LOG_TAG, "RM5800 Overlay scale delaying connect to allow ScaleModule time to initialize")
                        Do Until (DateTime.Now - aprcGauges(0).StartTime).TotalSeconds >= 5
                            Threading.Thread.Sleep(READ_TIMER_MS)
                        Loop
                    End If
                    'Safe to connect now
                    m_rsdScaleDriver.Connect()
                    'Reset tare and unit price
                    m_rsdScaleDriver.SetValues(0, 0)
                    ' Reached after the pipe opened and SetValues(0, 0) was acknowledged, so the
                    ' scale starts with no price or tare.
                    Log.LogDebug(LOG_TAG, "RM5800 Overlay scale started")
                Else
                    'Pipe is not there
                    Throw New ApplicationException("ScaleModule is not listening for connections")
                End If
            Else
                Throw New ApplicationException("ScaleModule is not started")
            End If
        Catch ex As Exception
            ' Any failure along the way tears down the partly built driver and rethrows, leaving
            ' no driver and the old timer and mutex untouched.
            If Not m_rsdScaleDriver Is Nothing Then
                m_rsdScaleDriver.Disconnect()
                m_rsdScaleDriver.Dispose()
                m_rsdScaleDriver = Nothing
            End If
            Log.LogDebug(LOG_TAG, "RM5800 Overlay scale failed to start")
            Throw
        End Try
        ' Only after a successful start are the timer and mutex replaced. The old timer is
        ' disposed first so that its ticks stop before a new mutex is made.
        m_tEnquireTimer?.Dispose()
        m_mEnquireMutex?.Dispose()
        m_mEnquireMutex = New Threading.Mutex(False)
        ' The first tick comes after 100 ms and ticks repeat every 100 ms.
        m_tEnquireTimer = New Threading.Timer(New Threading.TimerCallback(AddressOf OnEnquireTimer), Nothing, READ_TIMER_MS, READ_TIMER_MS)
    End Sub

    ''' <summary>
    ''' One poll per tick: takes the current tare, reads the scale and always reports a status with
    ''' weight and total, using zeros whenever the reading is not OK.
    ''' </summary>
    Private Sub OnEnquireTimer(ByVal state As Object)
        Dim decTare, decWeight, decTotalPrice As Decimal
        Dim ssntStatus As ScaleStatusEnum
        Dim rdRM5800ScaleData As RM5800ScaleData
        ' A local copy keeps the wait and the release on the same mutex even if Connect swaps the
        ' field between them.
        Dim mtxEnquire As Threading.Mutex = m_mEnquireMutex
        ' WaitOne(0) returns at once, so an overlapping tick does nothing and reports nothing.
        If Not mtxEnquire Is Nothing AndAlso mtxEnquire.WaitOne(0) Then
            Try
                ' Tare is copied under the lock because SetParams may change it from another
                ' thread.
                SyncLock m_objParamsSyncRoot
                    decTare = m_decTareKg
                End SyncLock
                ' The driver reports most failures as GeneralFailure, but pipe errors, a missing
                ' driver or a record 11 reply throw; the Catch turns all of these into Offline.
                rdRM5800ScaleData = m_rsdScaleDriver.ReadScale

                ' Every RM5800StatusEnum member has a branch, so ssntStatus is always assigned
                ' before it is reported.
                Select Case rdRM5800ScaleData.Status
                    Case RM5800StatusEnum.GeneralFailure
                        decWeight = 0
                        decTotalPrice = 0
                        ssntStatus = ScaleStatusEnum.Offline
                    Case RM5800StatusEnum.Negative
                        decWeight = 0
                        decTotalPrice = 0
                        ssntStatus = ScaleStatusEnum.Underflow
                    Case RM5800StatusEnum.OK
                        decWeight = rdRM5800ScaleData.Weight
                        decTotalPrice = rdRM5800ScaleData.TotalPrice
                        ssntStatus = ScaleStatusEnum.Valid
                    Case RM5800StatusEnum.Overload
                        decWeight = 0
                        decTotalPrice = 0
                        ssntStatus = ScaleStatusEnum.Overflow
                    ' Unstable readings carry no weight or price, so they are not reported as
                    ' Valid while the load settles.
                    Case RM5800StatusEnum.Unstable
                        decWeight = 0
                        decTotalPrice = 0
                        ssntStatus = ScaleStatusEnum.Offline
                End Select
            Catch
                decWeight = 0
                decTotalPrice = 0
                ssntStatus = ScaleStatusEnum.Offline
            Finally
                Try
                    ' ReleaseMutex throws if this thread does not own the mutex; that is ignored
                    ' so the weight is still reported.
                    mtxEnquire.ReleaseMutex()
                Catch

                End Try
            End Try
            ' Reported outside the Try, so a result is emitted even after a failed read.
            OnWeightObtained(ssntStatus, decTare, decWeight, decTotalPrice)
        End If
    End Sub

    ''' <summary>
    ''' Reads a value from an ini file through the Windows profile API.
    ''' </summary>
    Private Declare Unicode Function GetPrivateProfileString Lib "kernel32" (ByVal section As String, ByVal key As String, ByVal deflt As String, ByVal retVal As Text.StringBuilder, ByVal size As Integer, ByVal filePath As String) As Integer
    Private Function GetIniValue(ByVal strPath As String, ByVal strKey As String, Optional ByVal strSection As String = Nothing) As String
        Dim stbReturn As New Text.StringBuilder(255)
        Dim intResult As Integer
        ' The empty default means a missing key or file yields "", and the 255-character buffer
        ' bounds how much of a value is read.
        intResult = GetPrivateProfileString(strSection, strKey, String.Empty, stbReturn, 255, strPath)
        Return stbReturn.ToString
    End Function
#End Region

#Region "IDisposable"
    ''' <summary>
    ''' The timer is disposed first so no new poll starts, then the driver closes the pipe, and the
    ''' poll mutex goes last.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not m_blnDisposed Then
            If disposing Then
                Log.LogDebug(LOG_TAG, "RM5800 Overlay shutting down")
                If Not m_tEnquireTimer Is Nothing Then
                    m_tEnquireTimer.Dispose()
                    m_tEnquireTimer = Nothing
                End If

                If Not m_rsdScaleDriver Is Nothing Then
                    m_rsdScaleDriver.Dispose()
                    m_rsdScaleDriver = Nothing
                End If

                If Not m_mEnquireMutex Is Nothing Then
                    m_mEnquireMutex.Dispose()
                    m_mEnquireMutex = Nothing
                End If

                Log.LogDebug(LOG_TAG, "RM5800 Overlay shut down")
            End If
        End If
        ' Set even when the Dispose body was skipped, so later calls have no effect.
        m_blnDisposed = True

    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class

Imports Valtatia.Logging

''' <summary>
''' The scale of an Evvazo RM-5800 on its own COM port, spoken to directly in the checkout dialog
''' protocol that ScaleEvvazoRM5800Overlay sends through ScaleModule's pipe: record 03 sets unit
''' price and tare, ENQ asks for record 02 (status, weight, unit price, total), and a NAK is
''' explained by the status record that record 08 asks for. One background thread owns the port
''' and polls every 200 ms, as ScaleEvvazoIclActual does; each result, or an Offline status, is
''' raised through OnWeightObtained.
''' </summary>
Public Class ScaleEvvazoRM5800
    Inherits ScaleBase
    Implements IDisposable

    Private Const LOG_TAG As String = "ScaleRM5800"

    'Checkout dialog line settings: 9600 baud, 7 data bits, odd parity, 1 stop bit
    Private Const BAUD_RATE As Integer = 9600
    Private Const DATA_BITS As Integer = 7
    Private Const READ_TIMEOUT_MS As Integer = 1000

    Private Const EOT As Byte = &H4
    Private Const ENQ As Byte = &H5
    Private Const STX As Byte = &H2
    Private Const ETX As Byte = &H3
    Private Const ACK As Byte = &H6
    Private Const ESC As Byte = &H1B
    Private Const NAK As Byte = &H15

    Private m_strComPort As String
    ''' <summary>
    ''' Set when the scale runs without the checksum exchange. A scale that asks for a checksum
    ''' (record 11) gets none either way; the request is only logged as an error when the
    ''' checksum was expected.
    ''' </summary>
    Private m_blnDisableChecksum As Boolean
    Private m_spPort As IO.Ports.SerialPort
    Private m_blnDisposed As Boolean

    Private m_tEnquiryTimer As Threading.Timer
    Private m_tScaleThread As Threading.Thread
    Private m_areEnquire As Threading.AutoResetEvent
    Private m_mreRequestQuit As Threading.ManualResetEvent
    Private m_mreQuitComplete As Threading.ManualResetEvent

    ''' <summary>
    ''' Guards tare, price and the pending flag, which SetParams writes from caller threads and the
    ''' scale thread reads.
    ''' </summary>
    Private ReadOnly m_objParamsSyncRoot As New Object
    Private m_decTareKg As Decimal
    Private m_decPricePerUnitIncTax As Decimal
    Private m_blnParamsPending As Boolean = True

    Public Sub New(strComPort As String, blnDisableChecksum As Boolean)
        m_strComPort = strComPort
        m_blnDisableChecksum = blnDisableChecksum

        m_areEnquire = New Threading.AutoResetEvent(False)
        m_mreRequestQuit = New Threading.ManualResetEvent(False)
        m_mreQuitComplete = New Threading.ManualResetEvent(False)

        m_tScaleThread = New Threading.Thread(AddressOf ScaleThread)
        m_tScaleThread.Name = "Evvazo RM5800 Scale Thread"
        m_tScaleThread.IsBackground = True
        m_tScaleThread.Start()

        m_tEnquiryTimer = New Threading.Timer(AddressOf EnquireCallback, Nothing, TimeSpan.FromMilliseconds(200), TimeSpan.FromMilliseconds(200))
    End Sub

    ''' <summary>
    ''' Kept and sent to the scale (record 03) by the scale thread before its next reading.
    ''' </summary>
    Public Overrides Sub SetParams(decTareKg As Decimal, decPricePerUnitIncTax As Decimal)
        SyncLock m_objParamsSyncRoot
            m_decTareKg = decTareKg
            m_decPricePerUnitIncTax = decPricePerUnitIncTax
            m_blnParamsPending = True
        End SyncLock
        Try
            m_areEnquire?.Set()
        Catch
        End Try
    End Sub

    Private Sub EnquireCallback(state As Object)
        Try
            m_areEnquire.Set()
        Catch
        End Try
    End Sub

    Private Sub ScaleThread()
        Dim blnExit As Boolean

        If Not String.IsNullOrEmpty(m_strComPort) Then
            ' After any port error, this waits 100 ms and reopens the port, repeating until a quit
            ' is requested. The scale gets its price and tare again on each new connection.
            Do
                Try
                    m_spPort = New IO.Ports.SerialPort(m_strComPort, BAUD_RATE, IO.Ports.Parity.Odd, DATA_BITS, IO.Ports.StopBits.One)
                    m_spPort.Handshake = IO.Ports.Handshake.None
                    m_spPort.Open()
                    m_spPort.BaseStream.ReadTimeout = READ_TIMEOUT_MS
                    SyncLock m_objParamsSyncRoot
                        m_blnParamsPending = True
                    End SyncLock

                    Do
                        If Threading.WaitHandle.WaitAny({m_areEnquire, m_mreRequestQuit}) = 1 Then
                            blnExit = True
                            Exit Do
                        End If
                        SendParamsIfPending()
                        ReadWeight()
                    Loop

                Catch ex As Exception
                    Log.LogDebug(LOG_TAG, $"RM5800 scale comms error: {ex.Message}")
                    OnWeightObtained(ScaleStatusEnum.Offline, m_decTareKg, 0, 0)
                    Threading.Thread.Sleep(100)
                Finally
                    Try
                        If m_spPort IsNot Nothing Then
                            m_spPort.Close()
                            m_spPort.Dispose()
                            m_spPort = Nothing
                        End If
                    Catch
                    End Try
                End Try
            Loop While Not blnExit
        Else
            Log.LogWarning("Evvazo RM5800 scale did not start because COM port name is not configured.")
        End If

        m_mreQuitComplete.Set()
    End Sub

    Private Sub SendParamsIfPending()
        Dim decTareKg, decPricePerUnitIncTax As Decimal

        SyncLock m_objParamsSyncRoot
            If Not m_blnParamsPending Then Return
            decTareKg = m_decTareKg
            decPricePerUnitIncTax = m_decPricePerUnitIncTax
        End SyncLock

        ' The unit price goes as whole cents and the tare as whole grams, e.g. 12.50 gives "001250"
        ' and 0.125 kg gives "0125".
        Dim pktResponse As Packet = SendRequest(3, (decPricePerUnitIncTax * 100).ToString("000000"), (decTareKg * 1000).ToString("0000"))
        If pktResponse.PacketType = PacketTypeEnum.Ack Then
            SyncLock m_objParamsSyncRoot
                ' Cleared only when what was sent is still current.
                If decTareKg = m_decTareKg AndAlso decPricePerUnitIncTax = m_decPricePerUnitIncTax Then m_blnParamsPending = False
            End SyncLock
        ElseIf pktResponse.PacketType = PacketTypeEnum.Nak Then
            ' Left pending, so it is sent again before the next reading (e.g. a tare the scale
            ' rejects while unstable).
            Log.LogDebug(LOG_TAG, $"Scale refused tare and price: status {ReadStatus()}")
        End If
    End Sub

    Private Sub ReadWeight()
        Dim decTareKg As Decimal
        Dim decNetWeightKg As Decimal
        Dim decTotalPrice As Decimal
        Dim ssStatus As ScaleStatusEnum = ScaleStatusEnum.Offline

        SyncLock m_objParamsSyncRoot
            decTareKg = m_decTareKg
        End SyncLock

        Dim pktResponse As Packet = SendEnquire()
        Select Case pktResponse.PacketType
            Case PacketTypeEnum.Nak
                Select Case ReadStatus()
                    ' Unstable carries no weight, so it is not reported as Valid.
                    Case "20" : ssStatus = ScaleStatusEnum.Offline
                    Case "31" : ssStatus = ScaleStatusEnum.Underflow
                    Case "32" : ssStatus = ScaleStatusEnum.Overflow
                End Select
            Case PacketTypeEnum.Data
                ' Record 2: status "3", weight in grams, unit price and total in cents.
                Dim decWeight, decUnitPrice As Decimal
                If pktResponse.RecordNum = 2 AndAlso pktResponse.Fields.Length = 4 AndAlso pktResponse.Fields(0) = "3" _
                    AndAlso Decimal.TryParse(pktResponse.Fields(1), decWeight) _
                    AndAlso Decimal.TryParse(pktResponse.Fields(2), decUnitPrice) _
                    AndAlso Decimal.TryParse(pktResponse.Fields(3), decTotalPrice) Then
                    decNetWeightKg = decWeight / 1000
                    decTotalPrice /= 100
                    ssStatus = ScaleStatusEnum.Valid
                Else
                    Log.LogDebug(LOG_TAG, $"Unexpected record {pktResponse.RecordNum} from scale")
                    decTotalPrice = 0
                End If
        End Select

        OnWeightObtained(ssStatus, decTareKg, decNetWeightKg, decTotalPrice)
    End Sub

    ''' <summary>
    ''' Asks for the status record (08) after a NAK and returns its two-digit code, "99" when the
    ''' reply is no status.
    ''' </summary>
    Private Function ReadStatus() As String
        Dim pktResponse As Packet = SendRequest(8)
        If pktResponse.PacketType = PacketTypeEnum.Data AndAlso pktResponse.RecordNum = 11 Then
            If Not m_blnDisableChecksum Then Log.LogWarning(LOG_TAG, "Scale requested checksum value, not implemented")
            Return "99"
        End If
        If pktResponse.PacketType <> PacketTypeEnum.Data OrElse pktResponse.Fields.Length = 0 Then Return "99"
        Return pktResponse.Fields(0)
    End Function

#Region "Checkout dialog framing"
    Private Enum PacketTypeEnum
        Ack
        Nak
        Data
        Invalid
    End Enum

    Private Class Packet
        Public ReadOnly PacketType As PacketTypeEnum
        Public ReadOnly RecordNum As Byte
        Public ReadOnly Fields As String()

        Public Sub New(ptePacketType As PacketTypeEnum, bytRecordNum As Byte, astrFields As String())
            PacketType = ptePacketType
            RecordNum = bytRecordNum
            Fields = astrFields
        End Sub
    End Class

    ''' <summary>
    ''' EOT, STX, the record number as two ASCII digits, ESC before each parameter, ETX.
    ''' </summary>
    Private Function SendRequest(bytRecordNum As Byte, ParamArray astrParameters As String()) As Packet
        Dim lstPacket As New List(Of Byte) From {EOT, STX}
        lstPacket.AddRange(System.Text.Encoding.ASCII.GetBytes(bytRecordNum.ToString("00")))
        For Each strParameter As String In astrParameters
            lstPacket.Add(ESC)
            lstPacket.AddRange(System.Text.Encoding.ASCII.GetBytes(strParameter))
        Next
        lstPacket.Add(ETX)

        m_spPort.Write(lstPacket.ToArray(), 0, lstPacket.Count)
        Return ReadPacket()
    End Function

    Private Function SendEnquire() As Packet
        m_spPort.Write({EOT, ENQ}, 0, 2)
        Return ReadPacket()
    End Function

    ''' <summary>
    ''' The first byte decides the type: ACK, NAK, STX for data, anything else Invalid. A data
    ''' packet's fields end at ESC or ETX, and its first field is the record number.
    ''' </summary>
    Private Function ReadPacket() As Packet
        Dim bytByte As Byte = ReadByte()
        If bytByte = ACK Then Return New Packet(PacketTypeEnum.Ack, 0, Nothing)
        If bytByte = NAK Then Return New Packet(PacketTypeEnum.Nak, 0, Nothing)
        If bytByte <> STX Then Return New Packet(PacketTypeEnum.Invalid, 0, Nothing)

        Dim lstFields As New List(Of String)
        Dim sbField As New System.Text.StringBuilder
        Do
            bytByte = ReadByte()
            If bytByte = ESC OrElse bytByte = ETX Then
                lstFields.Add(sbField.ToString())
                sbField.Clear()
                If bytByte = ETX Then Exit Do
            Else
                sbField.Append(Chr(bytByte))
            End If
        Loop

        Dim bytRecordNum As Byte
        If Byte.TryParse(lstFields(0), bytRecordNum) Then
            lstFields.RemoveAt(0)
            Return New Packet(PacketTypeEnum.Data, bytRecordNum, lstFields.ToArray())
        End If
        Return New Packet(PacketTypeEnum.Invalid, 0, Nothing)
    End Function

    ''' <summary>
    ''' Throws TimeoutException when the scale is silent for READ_TIMEOUT_MS, and IOException when
    ''' the port closes.
    ''' </summary>
    Private Function ReadByte() As Byte
        Dim intByte As Integer = m_spPort.BaseStream.ReadByte()
        If intByte = -1 Then Throw New IO.IOException("Scale port closed")
        Return CByte(intByte)
    End Function
#End Region

#Region " IDisposable "
    Private Sub KillScale()
        If m_tEnquiryTimer IsNot Nothing Then
            m_tEnquiryTimer.Change(Threading.Timeout.Infinite, Threading.Timeout.Infinite)
            m_tEnquiryTimer.Dispose()
            m_tEnquiryTimer = Nothing
        End If

        If m_tScaleThread IsNot Nothing Then
            m_mreRequestQuit.Set()
            m_mreQuitComplete.WaitOne()

            m_areEnquire.Dispose()
            m_areEnquire = Nothing
            m_mreRequestQuit.Dispose()
            m_mreRequestQuit = Nothing
            m_mreQuitComplete.Dispose()
            m_mreQuitComplete = Nothing

            m_tScaleThread = Nothing
        End If
    End Sub

    Protected Overridable Overloads Sub Dispose(disposing As Boolean)
        If Not m_blnDisposed Then
            If disposing Then
                KillScale()
            End If
        End If
        m_blnDisposed = True
    End Sub

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class

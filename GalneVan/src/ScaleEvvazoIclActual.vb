' Polls a serial-port scale on a background thread and reports net weight and price through
' OnWeightObtained. The constructor stores the port settings and starts the thread, plus a timer
' that signals an AutoResetEvent every 200 ms. The thread opens the port and, on each signal, runs
' one enquiry exchange, parses the gross weight and combines it with the tare and unit price from
' SetParams under a shared lock. A port error reports Offline and, unless shutdown is requested
' within 100 ms, reopens the port. Dispose stops the timer, signals quit and waits for the thread
' before releasing the events.
Imports Valtatia.Logging

Public Class ScaleEvvazoIclActual
    Inherits ScaleBase
    Implements IDisposable

    '*****************************************************************
    'ASCII Control Characters
    Private Const ACK As Byte = 6 'Acknowledge
    Private Const NAK As Byte = 21 'Not Acknowledge
    Private Const ENQ As Byte = 5 'Enquire
    Private Const STX As Byte = 2 'Start Of Data
    Private Const ETX As Byte = 3 'End Of Data
    Private Const CR As Byte = 13 'Carriage Return
    Private Const DC1 As Byte = 17 'Transmit Data
    Private Const CAN As Byte = 24 'Cancel
    Private Const NUL As Byte = 0
    'End ASCII Control Characters
    '*****************************************************************

    Private m_spPort As IO.Ports.SerialPort
    Private m_blnDisposed As Boolean

    Private m_strComPort As String
    Private m_intBaudRate As Integer
    Private m_pParity As IO.Ports.Parity
    Private m_intDataBits As Integer
    Private m_sbStopBits As IO.Ports.StopBits
    Private m_blnXonXoff As Boolean
    Private m_blnRtsCts As Boolean
    Private m_blnDsrDtr As Boolean

    Private m_apeProtocol As IclProtocolEnum

    Private m_tEnquiryTimer As Threading.Timer
    Private m_tScaleThread As Threading.Thread
    ''' <summary>
    ''' Auto-reset, so ticks that arrive while a reading is still running collapse into one pending
    ''' signal instead of queueing.
    ''' </summary>
    Private m_areEnquire As Threading.AutoResetEvent
    ''' <summary>
    ''' Manual-reset, so once KillScale sets it every later wait sees it.
    ''' </summary>
    Private m_mreRequestQuit As Threading.ManualResetEvent
    ''' <summary>
    ''' Set by ScaleThread as its last step; KillScale blocks on it before disposing the events the
    ''' thread waits on.
    ''' </summary>
    Private m_mreQuitComplete As Threading.ManualResetEvent

    ''' <summary>
    ''' Guards tare and price, written by callers of SetParams and read on the scale thread.
    ''' </summary>
    Private ReadOnly m_objParamsSyncRoot As New Object

    Private m_decTareKg As Decimal
    Private m_decPricePerUnitIncTax As Decimal

    Public Overrides ReadOnly Property SupportsZeroCommand As Boolean = False

    Public Sub New(
      strComPort As String,
      intBaudRate As Integer,
      pParity As IO.Ports.Parity,
      intDataBits As Integer,
      sbStopBits As IO.Ports.StopBits,
      blnXonXoff As Boolean,
      blnRtsCts As Boolean,
      blnDsrDtr As Boolean,
      apeProtocol As IclProtocolEnum
    )
        m_strComPort = strComPort
        m_intBaudRate = intBaudRate
        m_pParity = pParity
        m_intDataBits = intDataBits
        m_sbStopBits = sbStopBits
        m_blnXonXoff = blnXonXoff
        m_blnRtsCts = blnRtsCts
        m_blnDsrDtr = blnDsrDtr
        m_apeProtocol = apeProtocol

        m_areEnquire = New Threading.AutoResetEvent(False)
        m_mreRequestQuit = New Threading.ManualResetEvent(False)
        m_mreQuitComplete = New Threading.ManualResetEvent(False)

        m_tScaleThread = New Threading.Thread(AddressOf ScaleThread)
        m_tScaleThread.Name = "Evvazo ICL Scale Thread"
        m_tScaleThread.IsBackground = True

        m_tScaleThread.Start()

        ' First tick after 200 ms, then every 200 ms.
        m_tEnquiryTimer = New Threading.Timer(
          AddressOf EnquireCallback,
          Nothing,
          TimeSpan.FromMilliseconds(200),
          TimeSpan.FromMilliseconds(200)
        )
    End Sub

    Public Overrides Sub SetParams(
      decTareKg As Decimal,
      decPricePerUnitIncTax As Decimal
    )
        SyncLock m_objParamsSyncRoot
            m_decTareKg = decTareKg
            m_decPricePerUnitIncTax = decPricePerUnitIncTax
        End SyncLock
    End Sub

    Private Sub KillScale()
        If m_tEnquiryTimer IsNot Nothing Then
            ' Stopping the timer first means no further tick can signal an event that is about to
            ' be disposed.
            m_tEnquiryTimer.Change(Threading.Timeout.Infinite, Threading.Timeout.Infinite)
            m_tEnquiryTimer.Dispose()
            m_tEnquiryTimer = Nothing
        End If

        If m_tScaleThread IsNot Nothing Then
            m_mreRequestQuit.Set()
            ' Waits with no limit until ScaleThread finishes, including any reading in progress.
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

    Private Sub EnquireCallback(state As Object)
        Try
            ' Swallows the error from a tick that races with KillScale after the event is disposed
            ' or set to Nothing.
            m_areEnquire.Set()
        Catch
        End Try
    End Sub

    Private Sub ScaleThread()
        Dim it As Integer
        Dim blnExit As Boolean

        ' With no port name the thread ends at once but still sets m_mreQuitComplete, so KillScale
        ' does not block forever.
        If Not String.IsNullOrEmpty(m_strComPort) Then
            Do
                Try
                    m_spPort = New IO.Ports.SerialPort(
                      m_strComPort, m_intBaudRate, m_pParity, m_intDataBits, m_sbStopBits
                    )

                    m_spPort.Encoding = System.Text.Encoding.ASCII

                    If m_blnXonXoff Then
                        m_spPort.Handshake = IO.Ports.Handshake.XOnXOff
                    Else
                        m_spPort.Handshake = IO.Ports.Handshake.None
                    End If

                    If m_blnRtsCts Then
                        ' Or-ing with XOnXOff gives RequestToSendXOnXOff when both options are on.
                        m_spPort.Handshake = m_spPort.Handshake Or IO.Ports.Handshake.RequestToSend
                        m_spPort.RtsEnable = True
                    End If

                    If m_blnDsrDtr Then
                        m_spPort.DtrEnable = True
                    End If

                    m_spPort.Open()

                    '
                    'If there were an ACK/NACK/CAN response to the enquire command,
                    'we would need to read it there. But here the reading happens in ReadWeight;
                    'that is why the timeout is so low.
                    m_spPort.BaseStream.ReadTimeout = 200


                    Do
                        ' WaitAny returns the signaled handle's index, 0 for a tick and 1 for
                        ' quit; when both are set the lower index wins, and the manual-reset quit
                        ' event is still seen on the next pass.
                        it = Threading.WaitHandle.WaitAny({m_areEnquire, m_mreRequestQuit})

                        If it = 1 Then
                            'Quit request. The port is closed in the finally block.
                            blnExit = True
                            Exit Do
                        End If

                        If it = 0 Then
                            'Enquire callback
                            ReadWeight()
                        End If
                    Loop

                Catch ex As Exception
                    'Deal with read/write errors
                    Log.LogDebug("Evvazo scale port error: " & ex.Message)
                    Dim decTareKg As Decimal
                    SyncLock m_objParamsSyncRoot
                        decTareKg = m_decTareKg
                    End SyncLock
                    ' Offline is reported with the current tare and zero weight and cost.
                    OnWeightObtained(ScaleStatusEnum.Offline, decTareKg, 0D, 0D)
                    ' Waits up to 100 ms for shutdown; otherwise the outer loop builds and opens a
                    ' new port, so a failing port is retried roughly every 100 ms.
                    If m_mreRequestQuit.WaitOne(100) Then blnExit = True
                Finally
                    ' Runs after both quit and error, so no pass leaves the port open; close
                    ' errors are ignored.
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
            Log.LogWarning("Evvazo scale did not start because COM port name is not configured.")
        End If

        m_mreQuitComplete.Set()
    End Sub

    ''' <summary>
    ''' Returns -1 when no byte arrives within the 200 ms read timeout.
    ''' </summary>
    Private Function ReadChar() As Integer
        Try
            Return m_spPort.BaseStream.ReadByte()
        Catch te As TimeoutException
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Example: gross 1.250 kg, tare 0.050 kg and price 12.00 give net 1.200 kg and a cost of
    ''' 14.400 before RoundMoneyToWholeCents; a tare above gross gives a negative net weight, passed
    ''' on as is.
    ''' </summary>
    Private Sub ReadWeight()
        Dim decGrossWeightKgNullable As Nullable(Of Decimal)
        Dim decTareKg As Decimal
        Dim decPricePerUnitIncTax As Decimal
        Dim decNetWeightKg As Decimal
        Dim decNetCost As Decimal
        Dim ssStatus As ScaleStatusEnum

        ' The port is read outside the lock so a slow exchange never holds up SetParams.
        decGrossWeightKgNullable = ReadGrossWeightKg()

        SyncLock m_objParamsSyncRoot
            decTareKg = m_decTareKg
            decPricePerUnitIncTax = m_decPricePerUnitIncTax
        End SyncLock

        ' Without a weight the status is Offline, net weight and cost are zero, and the tare is
        ' still reported.
        If decGrossWeightKgNullable.HasValue Then
            decNetWeightKg = decGrossWeightKgNullable.Value - decTareKg
            decNetCost = RoundMoneyToWholeCents(decNetWeightKg * decPricePerUnitIncTax)
            ssStatus = ScaleStatusEnum.Valid
        Else
            decNetWeightKg = 0
            decNetCost = 0
            ssStatus = ScaleStatusEnum.Offline
        End If

        OnWeightObtained(ssStatus, decTareKg, decNetWeightKg, decNetCost)
    End Sub

    Private Function ReadGrossWeightKg() As Nullable(Of Decimal)
        Dim decResult As Decimal
        Dim itResponse As Integer

        ' Each pass sends ENQ and reads one reply; a timeout or NUL ends the reading, ACK or CAN
        ' moves on, and any other byte sends ENQ again.
        Do
            m_spPort.Write({ENQ}, 0, 1)

            itResponse = ReadChar()
            If itResponse = -1 Then Return Nothing
            If itResponse = NUL Then Return Nothing

            'Do not read ETX char here (end of data);
            'when data is available, the scale starts with STX (start of data)
        Loop Until itResponse = ACK OrElse itResponse = CAN

        ' DC1 requests the data; bytes before STX are skipped, and NAK or a timeout ends the
        ' reading.
        m_spPort.Write({DC1}, 0, 1)

        Do
            itResponse = ReadChar()
            If itResponse = -1 Then Return Nothing
            If itResponse = NAK Then Return Nothing
        Loop Until itResponse = STX

        Dim arrData As Byte() = ReceiveData()
        If arrData Is Nothing Then Return Nothing
        'Data length is 7 bytes. The last byte is the checksum.
        'The first 6 bytes are data.

        m_spPort.Write({STX}, 0, 1)
        ' The received frame is written back wrapped in STX and ETX, and the one reply byte is
        ' read but not checked.
        m_spPort.Write(arrData, 0, arrData.Length)
        m_spPort.Write({ETX}, 0, 1)

        itResponse = ReadChar() 'Some LRC
        If arrData.Length <> 7 Then Return Nothing

        ' Bytes 1 to 5 are parsed as thousandths of a kilogram, e.g. "01250" gives 1.250; byte 0
        ' and the checksum byte are not parsed.
        If Decimal.TryParse(System.Text.Encoding.ASCII.GetString(arrData, 1, 5), decResult) Then
            decResult = decResult / 1000D
            Return decResult
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Collects bytes up to ETX, dropping any below a space, and accepts exactly seven. The seventh
    ''' must equal the XOR of the first six, XORed again with 127 under IclActual. Example: six
    ''' bytes that XOR to &amp;H30 need a checksum of &amp;H4F under IclActual and &amp;H30 under
    ''' IclActualOld.
    ''' </summary>
    Private Function ReceiveData() As Byte()
        Dim lstData As New List(Of Byte)
        Dim itChar As Integer
        Dim arrData As Byte()
        Dim bytCalculatedChecksum As Byte

        Do
            itChar = ReadChar()
            If itChar = -1 Then Return Nothing

            If itChar = ETX Then Exit Do
            If itChar >= Asc(" "c) Then lstData.Add(CByte(itChar))
        Loop

        If lstData.Count <> 7 Then Return Nothing

        'Note that the actual data is 6-bytes with a 7th byte as the checksum.
        arrData = lstData.ToArray

        If m_apeProtocol = IclProtocolEnum.IclActual Then
            bytCalculatedChecksum = CByte(arrData(0) Xor arrData(1) Xor arrData(2) Xor arrData(3) Xor arrData(4) Xor arrData(5) Xor 127)
        Else
            bytCalculatedChecksum = (arrData(0) Xor arrData(1) Xor arrData(2) Xor arrData(3) Xor arrData(4) Xor arrData(5))
        End If

        If arrData(6) <> bytCalculatedChecksum Then Return Nothing

        Return arrData
    End Function

#Region " IDisposable "

    ''' <summary>
    ''' Shutdown runs only when called from Dispose(); the flag is set either way, so later calls do
    ''' nothing.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(
      disposing As Boolean
    )
        If Not Me.m_blnDisposed Then
            If disposing Then
                KillScale()
            End If
        End If
        Me.m_blnDisposed = True
    End Sub

    Public Overloads Sub Dispose() Implements System.IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Chooses between the two checksum rules in ReceiveData.
    ''' </summary>
    Public Enum IclProtocolEnum
        IclActual = 0
        IclActualOld = 1
    End Enum

#End Region

End Class

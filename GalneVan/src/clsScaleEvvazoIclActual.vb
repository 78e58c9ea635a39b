Imports System.Threading
Imports System.IO.Ports
Imports Valtatia.Logging

''' <summary>
''' Polls a scale over a serial link. Each cycle sends ENQ, then DC1 once the scale answers ACK
''' or CAN, then reads an STX...ETX block and echoes it back as confirmation.
''' </summary>
Public Class clsScaleEvvazoIclActual
    Inherits clsScale
    Implements IDisposable

#Region "Constants"
    ' ASCII Special Characters
    Const ACK As Byte = 6  ' Used to respond to the scale with an acknowledgement
    Const NAK As Byte = 21 ' Used to respond to the scale with a negative acknowledgement
    Const ENQ As Byte = 5  ' Used to enquire the scale for data
    Const STX As Byte = 2  ' Start of message
    Const ETX As Byte = 3  ' End of message
    Const CR As Byte = 13  ' Carriage return
    Const DC1 As Byte = &H11 ' Data transmission request used to request the scale to send data
    Const CAN As Byte = &H18 ' Cancels data transmission
    Const NUL As Byte = 0 ' NULL used to identify end of data transmission but only used in some situations

    ''' <summary>
    ''' Both variants use the same framing and differ only in the checksum calculated in
    ''' ReceiveData.
    ''' </summary>
    Public Enum IclProtocolEnum
        IclActual
        IclActualOld
    End Enum

#End Region

#Region "Private variables"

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
    Private m_apeProtocol As IclProtocolEnum
    Private m_blnEnabled As Boolean
    Private m_tEnquiryTimer As Timer
    Private m_tScaleThread As Thread
    ''' <summary>
    ''' Auto-reset, so several timer ticks during one slow read collapse into a single pending
    ''' enquiry instead of queueing.
    ''' </summary>
    Private m_areEnquire As AutoResetEvent
    Private m_mreRequestQuit As ManualResetEvent
    ''' <summary>
    ''' The scale thread sets this on every exit path, because StopScale waits on it with no
    ''' timeout.
    ''' </summary>
    Private m_mreQuitComplete As ManualResetEvent

#End Region

#Region "Properties"

    ''' <summary>
    ''' This is only a stored flag. Polling and weight events do not check it.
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

#Region "Constructor"

    Public Sub New(strComPort As String, intBaudRate As Integer, pParity As Parity, intDataBits As Integer, sbStopBits As StopBits, blnXonXoff As Boolean, blnRtsCts As Boolean, blnDsrDtr As Boolean, apeProtocol As IclProtocolEnum)
        ' Build a new serial port connnection
        m_strComPort = strComPort
        m_intBaudRate = intBaudRate
        m_pParity = pParity
        m_intDataBits = intDataBits
        m_sbStopBits = sbStopBits
        m_blnXonXoff = blnXonXoff
        m_blnRtsCts = blnRtsCts
        m_blnDsrDtr = blnDsrDtr
        m_apeProtocol = apeProtocol
    End Sub

#End Region

#Region "Methods"

    Public Overrides Sub StartScale()
        ' Fresh handles are created on every start because StopScale disposes them. They must
        ' exist before the thread and the timer, which both use them.
        m_areEnquire = New AutoResetEvent(False)
        m_mreRequestQuit = New ManualResetEvent(False)
        m_mreQuitComplete = New ManualResetEvent(False)

        ' Start a new thread to read from the serial port
        m_tScaleThread = New Thread(AddressOf ScaleThread)
        m_tScaleThread.Name = "Evvazo ICL Scale Thread"
        m_tScaleThread.IsBackground = True
        m_tScaleThread.Start()

        ' Create a new timer to enquire the scale for the weight every 200 milliseconds
        m_tEnquiryTimer = New Timer(AddressOf EnquireCallback, Nothing, TimeSpan.FromMilliseconds(200), TimeSpan.FromMilliseconds(200))
    End Sub

    Public Overrides Sub StopScale()
        ' Stop the scale enquire timer
        If (m_tEnquiryTimer IsNot Nothing) Then
            ' The timer is stopped before the events below are disposed, so no later tick can
            ' set a disposed event. A tick already running is covered by the catch in
            ' EnquireCallback.
            m_tEnquiryTimer.Change(Timeout.Infinite, Timeout.Infinite)
            m_tEnquiryTimer.Dispose()
            m_tEnquiryTimer = Nothing
        End If

        If (m_tScaleThread IsNot Nothing) Then
            ' Request the scale thread to quit and wait for it to finish
            m_mreRequestQuit.[Set]()
            ' Blocks until ScaleThread exits. That can take one full read cycle of 200 ms
            ' timeouts, or the 100 ms error sleep.
            m_mreQuitComplete.WaitOne()

            ' Clean up
            m_areEnquire.Dispose()
            m_areEnquire = Nothing
            m_mreRequestQuit.Dispose()
            m_mreRequestQuit = Nothing
            m_mreQuitComplete.Dispose()
            m_mreQuitComplete = Nothing
            m_tScaleThread = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread. It only signals, so only the scale thread ever touches the
    ''' serial port.
    ''' </summary>
    Private Sub EnquireCallback(state As Object)
        Try
            ' Set the enquire event which will call the scale device to send data
            m_areEnquire.[Set]()
        Catch
            ''Ignore errors
        End Try
    End Sub

    ''' <summary>
    ''' Owns the port for its whole life. Any error closes the port, sleeps 100 ms and reopens
    ''' it, until a quit is requested.
    ''' </summary>
    Private Sub ScaleThread()
        If Not String.IsNullOrEmpty(m_strComPort) Then
            Dim blnQuit As Boolean
            Do
                Try
                    ' Create a new serial port connection
                    m_spPort = New SerialPort(m_strComPort, m_intBaudRate, m_pParity, m_intDataBits, m_sbStopBits)
                    m_spPort.Encoding = System.Text.Encoding.ASCII

                    ' Setup the ser
                    If m_blnXonXoff Then
                        m_spPort.Handshake = Handshake.XOnXOff
                    Else
                        m_spPort.Handshake = Handshake.None
                    End If

                    If m_blnRtsCts Then
                        m_spPort.Handshake = m_spPort.Handshake Or Handshake.RequestToSend
                        m_spPort.RtsEnable = True
                    End If

                    If m_blnDsrDtr Then
                        m_spPort.DtrEnable = True
                    End If

                    ' Open the connection
                    m_spPort.Open()

                    ' Set a read timeout of 200 milliseconds
                    m_spPort.BaseStream.ReadTimeout = 200

                    Do
                        ' Wait for an enquire event or a quit event
                        Dim intEvent As Integer = WaitHandle.WaitAny(New WaitHandle() {m_areEnquire, m_mreRequestQuit})
                        ' Index 0 is m_areEnquire and 1 is m_mreRequestQuit, matching the
                        ' array order. When both are set, WaitAny returns the lower index, so
                        ' a pending enquiry is served before the quit.
                        If intEvent = 1 Then
                            ' A quit was requested, close the thread
                            blnQuit = True
                            Exit Do
                        ElseIf intEvent = 0 Then
                            ' An enquire event is fired, read the weight
                            ReadWeight()
                        End If
                    Loop
                Catch ex As Exception
                    ' Sleep for 100 milliseconds if there was any error, and end if a quit is requested
                    If m_mreRequestQuit.WaitOne(100) Then
                        blnQuit = True
                    End If
                Finally
                    ' Runs after both a quit and an error, so every pass of the outer loop
                    ' builds a new SerialPort.
                    Try
                        ' Close the port and dispose the object if it was not closed by the code above
                        If m_spPort IsNot Nothing Then
                            m_spPort.Close()
                            m_spPort.Dispose()
                            m_spPort = Nothing
                        End If
                    Catch
                        'Ignore error
                    End Try
                End Try
            Loop Until blnQuit
        Else
            ' Falls through to set m_mreQuitComplete, so StopScale does not wait forever.
            Log.LogWarning("Evvazo scale did not start because COM port name is not configured.")
        End If

        m_mreQuitComplete.[Set]()
    End Sub

    ''' <summary>
    ''' Returns the byte as 0-255, or -1 on a read timeout or at end of stream. Each read waits
    ''' up to the 200 ms BaseStream timeout.
    ''' </summary>
    Private Function ReadChar() As Integer
        Dim intByte As Integer
        Try
            intByte = m_spPort.BaseStream.ReadByte()
        Catch e As TimeoutException
            intByte = -1
        End Try
        Return intByte
    End Function

    ''' <summary>
    ''' One enquiry cycle. A timeout, NUL or NAK ends the cycle without a weight, and the next
    ''' timer tick starts a new one.
    ''' </summary>
    Private Sub ReadWeight()
        Do
            ' Send an ENQ
            m_spPort.Write(New Byte() {ENQ}, 0, 1)

            ' Read a character
            Dim b As Integer = ReadChar()

            ' Check if it is the result we want
            If b = -1 Then
                Exit Do ' Timeout or transmission error when we are trying to read data, just wait for the next ENQ to try again
            ElseIf b = 0 Then
                Exit Do ' NUL character received, just wait for the next ENQ
            ElseIf b = ACK OrElse b = CAN Then
                ' If the scale sends an ACK or a CAN, request the scale to send weight
                m_spPort.Write(New Byte() {DC1}, 0, 1)

                ' Read the data subsequently while waiting for the long DC1 request
                Do
                    ' Bytes other than STX and NAK are skipped until one of those arrives or a
                    ' read times out.
                    b = ReadChar()
                    If b = -1 Then
                        ' Timeout or transmission error when we are trying to read data
                        Exit Do
                    ElseIf b = NAK Then
                        Exit Do ' NAK received, the scale either wanted us to re-send the data or could not send the data - either way, just wait for the next ENQ to try again
                    ElseIf b = STX Then
                        ' Retrieve the received data only if we receive the STX (start of message) character
                        Dim abytData As Byte() = ReceiveData()
                        ' Only a block that passed the length and checksum checks is echoed
                        ' back. A rejected block gets no reply.
                        If abytData IsNot Nothing Then
                            ' Send an STX to start the confirmation to the scale
                            m_spPort.Write(New Byte() {STX}, 0, 1)

                            ' Send the received data as confirmation back to the scale
                            m_spPort.Write(abytData, 0, abytData.Length)

                            ' Send and ETX to finish the transmission
                            m_spPort.Write(New Byte() {ETX}, 0, 1)

                            ' Read the next byte which should be an NUL and ignore it
                            b = ReadChar()

                            ' Convert the weight obtained in KG
                            Dim decWeight As Decimal
                            ' Byte 0 and the checksum byte 6 are skipped. Bytes 1-5 are the
                            ' weight in grams, so "01250" gives 1.25 kg.
                            If abytData.Length = 7 AndAlso Decimal.TryParse(System.Text.ASCIIEncoding.ASCII.GetString(abytData, 1, 5), decWeight) Then
                                decWeight = decWeight / 1000
                                OnWeightObtained(decWeight)
                            End If
                        End If

                        Exit Do
                    End If
                Loop
            Else
                ' This is the only branch that repeats the loop. Every other branch reaches
                ' the Exit Do below.
                Continue Do ' Any other character received, send the ENQ again
            End If

            Exit Do
        Loop
    End Sub

    ''' <summary>
    ''' Reads the block after an STX, up to ETX. Bytes below 32 are dropped, so the block must
    ''' hold exactly seven printable bytes: six data bytes and a checksum. Returns Nothing on a
    ''' timeout, a wrong length or a checksum mismatch.
    ''' </summary>
    Private Function ReceiveData() As Byte()
        Dim b As Integer
        Dim lst As New List(Of Byte)

        Do
            ' Each ICL block starts with the STX character
            b = ReadChar()

            If b = -1 Then
                ' End of transmission
                Return Nothing
            ElseIf b = ETX Then
                ' ETX means end of block, we can now check the integrity 
                Exit Do
            ElseIf b >= 32 Then
                ' Valid ASCII character rather then STX, ETX or control characters, store the characters to an array
                lst.Add(b)
            End If
        Loop

        ' Check for the validity of the format
        If lst.Count <> 7 Then
            ' The data received is corrupted
            Return Nothing
        End If

        ' Check the validity of the checksum
        Dim abytData As Byte() = lst.ToArray()
        Dim chk As Byte

        If m_apeProtocol = IclProtocolEnum.IclActual Then
            ' Example: if bytes 0-5 XOR to &H41, IclActual expects &H3E and IclActualOld
            ' expects &H41.
            chk = abytData(0) Xor abytData(1) Xor abytData(2) Xor abytData(3) Xor abytData(4) Xor abytData(5) Xor &H7F
        Else
            chk = abytData(0) Xor abytData(1) Xor abytData(2) Xor abytData(3) Xor abytData(4) Xor abytData(5)
        End If

        If abytData(6) = chk Then
            Return abytData
        Else
            Return Nothing
        End If

    End Function

#End Region

#Region "IDisposable Support"

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.m_blnDisposed Then
            If disposing Then
                ' Free other state (managed objects).
                Me.StopScale()
            End If

        End If
        ' Set on every call, so StopScale runs at most once through Dispose.
        Me.m_blnDisposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' Suppress the finalize
        GC.SuppressFinalize(Me)
    End Sub


#End Region

End Class

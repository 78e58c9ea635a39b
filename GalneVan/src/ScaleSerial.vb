' Reads frames from a serial scale and turns each into a gross weight, a tare-adjusted weight and
' a price. The constructor turns hex pattern strings into integer arrays, opens the port, starts
' an asynchronous read loop, sends an optional init command and, when an enquiry command is set,
' starts a timer that polls the scale. Each completed read appends to a rolling buffer, which is
' scanned for leading and trailing patterns. Each complete frame goes to ProcessScaleData, which
' reports through OnWeightObtained and the Sample event. Tare and price from SetParams reach the
' read thread under one lock, and writes from the timer and from callers are serialized under
' another.
Imports System.IO.Ports
Imports System.Text
Imports System.Threading

Public Class ScaleSerial

    Inherits ScaleBase
    Implements IDisposable

#Region " Events "

    ''' <summary>
    ''' Raised after every decoded frame, valid or not, with the split frame pieces and the gross
    ''' weight before tare is taken off.
    ''' </summary>
    Public Event Sample As EventHandler(Of ScaleSerialSampleEventArgs)

#End Region

#Region " Private Members "

    Private m_spPort As SerialPort

    Private m_blnDisposed As Boolean
    Private ReadOnly m_strComPort As String
    Private ReadOnly m_intBaudRate As Integer
    Private ReadOnly m_pParity As Parity
    Private ReadOnly m_intDataBits As Integer
    Private ReadOnly m_sbStopBits As StopBits
    Private ReadOnly m_blnXonXoff As Boolean
    Private ReadOnly m_blnRtsCts As Boolean
    Private ReadOnly m_blnDsrDtr As Boolean
    ''' <summary>
    ''' Leading and trailing patterns hold 0 to 255 for literal bytes and -1 (parsed from "??") as a
    ''' wildcard that matches any byte.
    ''' </summary>
    Private ReadOnly m_aintLeading() As Integer
    Private ReadOnly m_aintTrailing() As Integer
    ''' <summary>
    ''' Command arrays hold 0 to 255 for bytes to send and -1 (parsed from "ZZ") for a 100 ms pause
    ''' between writes.
    ''' </summary>
    Private ReadOnly m_aintInitCommand() As Integer
    Private ReadOnly m_aintEnquireCommand() As Integer
    Private ReadOnly m_aintTareCommand() As Integer

    ''' <summary>
    ''' Receive chunk for each BeginRead; the VB upper bound of 20 gives 21 bytes.
    ''' </summary>
    Private ReadOnly m_abytBuffer(20) As Byte
    ''' <summary>
    ''' Holds received bytes that are not yet consumed as frames, carried across read completions.
    ''' </summary>
    Private ReadOnly m_babBuffer As New ByteArrayBuilder

    Private m_tEnquiryTimer As Threading.Timer

    Private ReadOnly m_objParamsSyncRoot As New Object
    Private ReadOnly m_objWriteSyncRoot As New Object
    Private m_decTareKg As Decimal
    Private m_decPricePerUnitIncTax As Decimal

#End Region

    ''' <summary>
    ''' Hex strings may use "-", space or "," as separators. An odd-length or unparsable string
    ''' becomes an empty array, so an empty init, enquire or tare command simply turns that feature
    ''' off.
    ''' </summary>
    Public Sub New(ByVal strComPort As String, ByVal intBaudRate As Integer, ByVal pParity As Parity, ByVal intDataBits As Integer, ByVal sbStopBits As StopBits, ByVal blnXonXoff As Boolean, ByVal blnRtsCts As Boolean, ByVal blnDsrDtr As Boolean, ByVal strLeading As String, ByVal strTrailing As String, ByVal strInit As String, ByVal strEnquire As String, strTareCommand As String)

        m_strComPort = strComPort
        m_intBaudRate = intBaudRate
        m_pParity = pParity
        m_intDataBits = intDataBits
        m_sbStopBits = sbStopBits

        m_blnXonXoff = blnXonXoff
        m_blnRtsCts = blnRtsCts
        m_blnDsrDtr = blnDsrDtr

        m_aintLeading = HexToWildcardBytes(strLeading)
        m_aintTrailing = HexToWildcardBytes(strTrailing)
        m_aintInitCommand = HexToCommandBytes(strInit)
        m_aintEnquireCommand = HexToCommandBytes(strEnquire)
        m_aintTareCommand = HexToCommandBytes(strTareCommand)

        ' Frames are only recognised once a trailing pattern is found, so the trailing pattern is
        ' required while the leading one is optional.
        If (m_aintTrailing Is Nothing OrElse m_aintTrailing.Length = 0) Then
            Throw New ApplicationException("Scale trailing chars must be set.")
        End If


        m_spPort = New SerialPort(m_strComPort, m_intBaudRate, m_pParity, m_intDataBits, m_sbStopBits) With {.Encoding = Encoding.ASCII, .ReadTimeout = 50}

        If (m_blnXonXoff) Then
            m_spPort.Handshake = Handshake.XOnXOff
        Else
            m_spPort.Handshake = Handshake.None
        End If
        If (m_blnRtsCts) Then
            ' Or-ing the flag keeps XOnXOff when both flow-control options are chosen.
            m_spPort.Handshake = m_spPort.Handshake Or Handshake.RequestToSend
            m_spPort.RtsEnable = True
        End If
        If (m_blnDsrDtr) Then
            m_spPort.DtrEnable = True
        End If

        m_spPort.Open()
        ' The read loop is armed before the init command is sent, so a reply to init is not
        ' missed.
        m_spPort.BaseStream.BeginRead(m_abytBuffer, 0, m_abytBuffer.Length, AddressOf OnRead, Nothing)

        If (m_aintInitCommand.Length > 0) Then
            SendCommandBytes(m_aintInitCommand)
        End If

        If (m_aintEnquireCommand.Length > 0) Then
            ' Fires first after 250 ms and then every 250 ms on a thread-pool thread, so its
            ' writes can coincide with PerformZero; m_objWriteSyncRoot keeps them from
            ' interleaving.
            m_tEnquiryTimer = New Threading.Timer(AddressOf EnquireCallback, Nothing, TimeSpan.FromMilliseconds(250), TimeSpan.FromMilliseconds(250))
        End If

    End Sub

    ''' <summary>
    ''' The timer is stopped before the port goes, so no further enquiry is started against it;
    ''' SendCommandBytes also skips writing once m_spPort is Nothing.
    ''' </summary>
    Private Sub KillScale()

        If (m_tEnquiryTimer IsNot Nothing) Then
            m_tEnquiryTimer.Change(-1, -1)
            m_tEnquiryTimer.Dispose()
            m_tEnquiryTimer = Nothing
        End If

        If (m_spPort IsNot Nothing) Then
            If (m_spPort.IsOpen) Then
                m_spPort.Close()
            End If
            m_spPort.Dispose()
            m_spPort = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Does nothing when no tare command is configured, which matches SupportsZeroCommand returning
    ''' False.
    ''' </summary>
    Public Overrides Sub PerformZero()

        If (m_aintTareCommand.Length > 0) Then
            SendCommandBytes(m_aintTareCommand)
        End If

    End Sub

    Public Overrides Sub SetParams(ByVal decTareKg As Decimal, ByVal decPricePerUnitIncTax As Decimal)

        SyncLock m_objParamsSyncRoot
            m_decTareKg = decTareKg
            m_decPricePerUnitIncTax = decPricePerUnitIncTax
        End SyncLock

    End Sub

    Public Overrides ReadOnly Property SupportsZeroCommand As Boolean
        Get
            Return (m_aintTareCommand.Length > 0)
        End Get
    End Property

#Region " Commands "

    ''' <summary>
    ''' Bytes are batched, and each -1 flushes the batch and then sleeps 100 ms. For example, "1B ZZ
    ''' 50" writes 1B, waits, and then writes 50. The lock is held through the sleeps, so other
    ''' writers wait for the whole command. Nothing is sent while the port is closed or gone.
    ''' </summary>
    Private Sub SendCommandBytes(ByVal aintCommand() As Integer)

        Dim lstBuffer As New List(Of Byte)

        SyncLock m_objWriteSyncRoot
        If (m_spPort IsNot Nothing AndAlso m_spPort.IsOpen) Then
            For Each intByte As Integer In aintCommand
                If (intByte >= 0 AndAlso intByte <= 255) Then
                    lstBuffer.Add(CByte(intByte))
                ElseIf (intByte = -1) Then
                    If (lstBuffer.Count > 0) Then
                        m_spPort.Write(lstBuffer.ToArray, 0, lstBuffer.Count)
                        lstBuffer.Clear()
                    End If
                    Thread.Sleep(100)
                End If
            Next

            If (lstBuffer.Count > 0) Then
                m_spPort.Write(lstBuffer.ToArray, 0, lstBuffer.Count)
                lstBuffer.Clear()
            End If

        End If
        End SyncLock

    End Sub

    ''' <summary>
    ''' For example, "02 ?? 0D" gives {2, -1, 13}. A single bad pair clears the whole result, so the
    ''' pattern becomes empty rather than partial.
    ''' </summary>
    Private Function HexToWildcardBytes(ByVal strHex As String) As Integer()

        Dim lstBuffer As New List(Of Integer)
        Dim intPtr As Integer

        strHex = strHex.Replace("-", "").Replace(" ", "").Replace(",", "").ToUpper

        If (strHex.Length > 0 AndAlso (strHex.Length And 1) = 0) Then
            Try
                ' Division gives a Double here, but the length is known to be even, so the CInt
                ' conversion is exact.
                For intPtr = 0 To CInt((strHex.Length / 2) - 1)
                    If (strHex.Substring(intPtr * 2, 2) = "??") Then
                        lstBuffer.Add(-1)
                    Else
                        lstBuffer.Add(Int32.Parse(strHex.Substring(intPtr * 2, 2), Globalization.NumberStyles.HexNumber))
                    End If
                Next
            Catch ex As Exception
                lstBuffer.Clear()
            End Try
        End If

        Return lstBuffer.ToArray

    End Function

    ''' <summary>
    ''' Works like HexToWildcardBytes, except that "ZZ" marks a pause instead of "??" marking a
    ''' wildcard.
    ''' </summary>
    Private Function HexToCommandBytes(ByVal strHex As String) As Integer()

        Dim alstBuffer As New List(Of Integer)
        Dim intPtr As Integer

        strHex = strHex.Replace("-", "").Replace(" ", "").Replace(",", "").ToUpper

        If (strHex.Length > 0 AndAlso (strHex.Length And 1) = 0) Then
            Try
                For intPtr = 0 To CInt((strHex.Length / 2) - 1)
                    If (strHex.Substring(intPtr * 2, 2) = "ZZ") Then
                        alstBuffer.Add(-1)
                    Else
                        alstBuffer.Add(Int32.Parse(strHex.Substring(intPtr * 2, 2), Globalization.NumberStyles.HexNumber))
                    End If
                Next
            Catch ex As Exception
                alstBuffer.Clear()
            End Try
        End If

        Return alstBuffer.ToArray

    End Function

    ''' <summary>
    ''' Exceptions are swallowed so that a failed write on the timer thread cannot bring down the
    ''' process.
    ''' </summary>
    Private Sub EnquireCallback(ByVal state As Object)

        Try
            If (m_aintEnquireCommand.Length > 0) Then
                SendCommandBytes(m_aintEnquireCommand)
            End If
        Catch ex As Exception
        End Try

    End Sub

#End Region

#Region " Receive Data "

    ''' <summary>
    ''' Each completion appends the new bytes, extracts every complete frame now present and re-arms
    ''' BeginRead. If EndRead fails, the method returns without re-arming, which ends the loop for
    ''' good.
    ''' </summary>
    Private Sub OnRead(ByVal ar As IAsyncResult)

        Dim intRead As Integer

        Try
            intRead = m_spPort.BaseStream.EndRead(ar)
        Catch ex As Exception
            Exit Sub
        End Try

        If (intRead > 0) Then

            m_babBuffer.Append(m_abytBuffer, 0, intRead)

            ' The count removed is the excess over 512, which bounds the buffer when trailing
            ' bytes never arrive.
            If (m_babBuffer.Length > 512) Then
                m_babBuffer.Remove(m_babBuffer.Length - 512)
            End If

            Try

                While (True)

                    ' A fresh snapshot is taken on each pass because the buffer shrinks after each
                    ' frame; all offsets below index this snapshot.
                    Dim abytBuffer() As Byte = m_babBuffer.ToByteArray
                    Dim intLeadingOffset As Integer = 0
                    Dim intBodyOffset As Integer = 0
                    Dim intEndOffset As Integer

                    ' Match leading
                    If (m_aintLeading.Length > 0) Then
                        ' Without a match, the loop waits for more data. Bytes ahead of the
                        ' leading pattern stay and are later passed as the frame header.
                        If (abytBuffer.Length < m_aintLeading.Length) Then
                            Exit While
                        End If
                        intLeadingOffset = GetIndex(abytBuffer, m_aintLeading)
                        If (intLeadingOffset < 0) Then
                            Exit While
                        End If
                        intBodyOffset = intLeadingOffset + m_aintLeading.Length
                    End If

                    ' Match trailing
                    intEndOffset = -1
                    If (m_aintTrailing.Length > 0) Then
                        If (abytBuffer.Length - intBodyOffset < m_aintTrailing.Length) Then
                            Exit While
                        End If
                        ' Trailing is searched only from the body start, so a trailing pattern
                        ' inside the leading one is not matched.
                        intEndOffset = GetIndex(abytBuffer, m_aintTrailing, intBodyOffset)
                        If (intEndOffset < 0) Then
                            Exit While
                        End If
                    End If

                    ' Something just to prevent looping
                    If (intBodyOffset < 0 OrElse intEndOffset < 0) Then
                        Exit While
                    End If
                    ' An empty body is discarded without being processed. For example, with
                    ' leading 02 and trailing 0D, the buffer 02 0D gives body offset 1 and end
                    ' offset 1, so 2 bytes are dropped.
                    If (intEndOffset - intBodyOffset <= 0) Then
                        m_babBuffer.Remove(intEndOffset + m_aintTrailing.Length)
                        Continue While
                    End If

                    ' Strip from the buffer
                    m_babBuffer.Remove(intEndOffset + m_aintTrailing.Length)

                    ' Process
                    Try
                        ' A failure on one frame is swallowed so that the remaining frames in the
                        ' buffer are still handled.
                        ProcessScaleData(abytBuffer, intLeadingOffset, intBodyOffset, intEndOffset, intEndOffset + m_aintTrailing.Length)
                    Catch ex As Exception
                    End Try

                End While

            Catch ex As Exception
            End Try

        End If

        Try
            ' Re-armed even after a zero-byte read; once the port is gone, the exception is
            ' swallowed and the loop stops.
            m_spPort.BaseStream.BeginRead(m_abytBuffer, 0, m_abytBuffer.Length, AddressOf OnRead, Nothing)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Returns the first position at or after intStartPos where every non-wildcard entry matches,
    ''' or -1. For example, buffer 02 31 0D with pattern {2, -1} gives 0.
    ''' </summary>
    Private Function GetIndex(ByVal abytBuffer() As Byte, ByVal aintToMatch() As Integer, Optional ByVal intStartPos As Integer = 0) As Integer

        Dim intPtr As Integer
        Dim intPtr2 As Integer
        Dim blnMatch As Boolean

        For intPtr = intStartPos To abytBuffer.Length - aintToMatch.Length

            blnMatch = True
            For intPtr2 = 0 To aintToMatch.Length - 1
                If (aintToMatch(intPtr2) >= 0 AndAlso aintToMatch(intPtr2) <= 255) Then
                    If (abytBuffer(intPtr + intPtr2) <> aintToMatch(intPtr2)) Then
                        blnMatch = False
                        Exit For
                    End If
                End If
            Next

            If (blnMatch) Then
                Return intPtr
            End If

        Next

        Return -1

    End Function

    ''' <summary>
    ''' For example, body "1250" has no dot, so it is read as 1.250 kg. With tare 0.2 and price 10,
    ''' that gives 1.05 kg and a value of 10.50 after rounding. A body that does not parse is
    ''' reported as Offline with zero weight and value.
    ''' </summary>
    Private Sub ProcessScaleData(ByVal abytData() As Byte, ByVal intStartOffset As Integer, ByVal intBodyOffset As Integer, ByVal intEndOffset As Integer, ByVal intFinalOffset As Integer)

        Dim decTareKg As Decimal
        Dim decPricePerUnitIncTax As Decimal
        Dim abytHeader() As Byte
        Dim abytUnused() As Byte
        Dim abytBody() As Byte
        Dim abytTrailing() As Byte
        Dim strWeightCandidate As String
        Dim decWeight As Decimal
        Dim decWeightKg As Decimal
        Dim decValue As Decimal
        Dim ssStatus As ScaleStatusEnum

        ' Both values are copied under one lock so that a frame never pairs a new tare with an old
        ' price.
        SyncLock m_objParamsSyncRoot
            decTareKg = m_decTareKg
            decPricePerUnitIncTax = m_decPricePerUnitIncTax
        End SyncLock

        ' Split data
        abytHeader = abytData.Take(intStartOffset).ToArray
        abytUnused = abytData.Skip(intStartOffset).Take(intBodyOffset - intStartOffset).ToArray
        abytBody = abytData.Skip(intBodyOffset).Take(intEndOffset - intBodyOffset).ToArray
        abytTrailing = abytData.Skip(intEndOffset).Take(intFinalOffset - intEndOffset).ToArray

        strWeightCandidate = Encoding.ASCII.GetString(abytBody)

        If (Decimal.TryParse(strWeightCandidate, Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture, decWeight)) Then

            ' If the value string does not have a decimal point, assume the value is grams, and convert to kilograms.
            If (Not strWeightCandidate.Contains(".")) Then
                decWeight /= 1000
            End If

            ' Only the reported weight and price are net of tare; the Sample event receives the
            ' gross decWeight.
            decWeightKg = decWeight - decTareKg
            decValue = RoundMoneyToWholeCents(decWeightKg * decPricePerUnitIncTax)
            ssStatus = ScaleStatusEnum.Valid

        Else

            decWeight = 0
            decWeightKg = 0
            decValue = 0
            ssStatus = ScaleStatusEnum.Offline

        End If

        OnWeightObtained(ssStatus, decTareKg, decWeightKg, decValue)

        ' Raise sample event
        RaiseEvent Sample(Me, New ScaleSerialSampleEventArgs(abytHeader, abytUnused, abytBody, abytTrailing, decWeight))

    End Sub

#End Region

#Region " IDisposable "

    ''' <summary>
    ''' The port and timer are released only on an explicit Dispose; the flag is set in either case,
    ''' so repeated calls do nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not m_blnDisposed Then
            If disposing Then
                KillScale()
            End If
        End If
        m_blnDisposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class

' Reads barcodes from a serial port. The constructor stores the port settings, turns the hex
' terminator into characters, opens the port and starts an asynchronous read chain. OnRead appends
' incoming ASCII to m_sbBuffer, cuts it at each terminator, raises BarcodeScanned for each segment
' while enabled, and starts the next read. OnWatchdog reopens a missing or closed port and starts
' a new chain. A replaced or disposed port ends its old chain through the identity check in
' OnRead. The enabled flag is read and written under SyncLock Me.
Imports System.IO.Ports

Public Class ScannerSerial
    Inherits Scanner
    Implements IDisposable

#Region "Construction/Deconstruction"

    Public Sub New(ByVal strComPort As String, ByVal intBaudRate As Integer, _
                   ByVal pParity As Parity, ByVal intDataBits As Integer, ByVal sbStopBits As StopBits, _
                   ByVal blnXonXoff As Boolean, ByVal blnRtsCts As Boolean, ByVal blnDsrDtr As Boolean, ByVal strTerminator As String)

        m_strComPort = strComPort
        m_intBaudRate = intBaudRate
        m_pParity = pParity
        m_intDataBits = intDataBits
        m_sbStopBits = sbStopBits
        m_blnXonXoff = blnXonXoff
        m_blnRtsCts = blnRtsCts
        m_blnDsrDtr = blnDsrDtr
        ' An empty result, from empty, odd-length or non-hex input, makes the check below throw.
        m_strTerminator = HexToString(strTerminator)

        If String.IsNullOrEmpty(m_strTerminator) Then
            Throw New ApplicationException("Barcode scanner terminator must be set.")
        End If

        Me.OpenPort()

        ' Starts the read chain; each OnRead starts the next read, so the chain stops only when
        ' the port is Nothing or has been replaced, or BeginRead throws.
        m_spPort.BaseStream.BeginRead(m_abytBuffer, 0, m_abytBuffer.Length, AddressOf OnRead, m_spPort)

    End Sub

#End Region

#Region "Public Methods"

    Public Overrides Sub OnWatchdog(ByVal blnEnabled As Boolean)

        SyncLock Me
            m_blnEnabled = blnEnabled
        End SyncLock

        ' OpenPort assigns m_spPort before Open, so a failed Open leaves an unopened port that the
        ' next call sees as not open, disposes and retries.
        If m_spPort Is Nothing Then
            Me.OpenPort()
            m_spPort.BaseStream.BeginRead(m_abytBuffer, 0, m_abytBuffer.Length, AddressOf OnRead, m_spPort)
        ElseIf m_spPort.IsOpen = False Then
            m_spPort.Dispose()
            m_spPort = Nothing
            Me.OpenPort()
            m_spPort.BaseStream.BeginRead(m_abytBuffer, 0, m_abytBuffer.Length, AddressOf OnRead, m_spPort)
        End If

    End Sub

#End Region

#Region "Public Properties"

    Public Overrides Property DeviceEnabled() As Boolean
        Get
            SyncLock Me
                Return m_blnEnabled
            End SyncLock
        End Get
        Set(ByVal blnEnabled As Boolean)
            SyncLock Me
                m_blnEnabled = blnEnabled
            End SyncLock
        End Set
    End Property

#End Region

#Region "Private Variables"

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
    Private m_strTerminator As String

    Private m_blnEnabled As Boolean

    ''' <summary>
    ''' 1024 bytes per read. A barcode split across reads is joined in m_sbBuffer, and this one
    ''' buffer is reused by every read.
    ''' </summary>
    Private m_abytBuffer(1023) As Byte
    Private m_sbBuffer As New System.Text.StringBuilder

#End Region

#Region "Private Methods"

    Private Function HexToString(ByVal strHex As String) As String

        Dim intC As Integer
        Dim strString As String = String.Empty

        strHex = strHex.Replace("-", "").Replace(" ", "").ToUpper()

        ' Dashes and spaces are removed first, and each pair of hex digits becomes one character.
        ' For example, "0D-0A" becomes "0D0A", which yields Chr(13) and Chr(10). "0D0" has odd
        ' length and returns empty.
        If strHex.Length > 0 AndAlso (strHex.Length And &H1) = 0 Then
            Try
                For intC = 0 To strHex.Length / 2 - 1
                    strString = strString & Chr(Integer.Parse(strHex.Substring(intC * 2, 2), Globalization.NumberStyles.HexNumber))
                Next
            Catch eX As Exception
                strString = String.Empty
            End Try
        End If

        Return strString

    End Function

    Private Sub OpenPort()

        m_spPort = New SerialPort(m_strComPort, m_intBaudRate, m_pParity, m_intDataBits, m_sbStopBits)
        m_spPort.Encoding = System.Text.Encoding.ASCII

        If m_blnXonXoff Then
            m_spPort.Handshake = Handshake.XOnXOff
        Else
            m_spPort.Handshake = Handshake.None
        End If

        If m_blnRtsCts Then
            ' Combined with XOnXOff this gives value 3, RequestToSendXOnXOff; otherwise it is
            ' RequestToSend alone.
            m_spPort.Handshake = m_spPort.Handshake Or Handshake.RequestToSend
            m_spPort.RtsEnable = True
        End If

        If m_blnDsrDtr Then
            ' Only raises DTR; Handshake is left as set above.
            m_spPort.DtrEnable = True
        End If

        m_spPort.Open()

    End Sub

    Private Sub OnRead(ByVal ar As System.IAsyncResult)

        Dim intResult As Integer
        Dim spPort As SerialPort = TryCast(ar.AsyncState, SerialPort)

        ' A read started on a port that has since been replaced ends its chain here.
        If spPort Is Nothing OrElse spPort IsNot m_spPort Then
            Return
        End If

        Try
            ' If EndRead throws, intResult stays 0, so nothing is parsed and the chain just starts
            ' the next read.
            intResult = spPort.BaseStream.EndRead(ar)
        Catch
        End Try

        If intResult > 0 Then
            m_sbBuffer.Append(System.Text.Encoding.ASCII.GetString(m_abytBuffer, 0, intResult))

            Dim strResult As String
            Dim intTerminator As Integer

            ' Extracts every complete segment in the buffer. For example, with a CR LF terminator,
            ' "123\r\n45" raises "123", removes 5 characters and keeps "45" for the next read.
            Do
                strResult = m_sbBuffer.ToString()
                intTerminator = strResult.IndexOf(m_strTerminator)

                If intTerminator >= 0 Then
                    Dim strScanned As String = Nothing

                    ' While disabled, the segment is still removed below, so scans made then are
                    ' discarded rather than held.
                    SyncLock Me
                        If m_blnEnabled Then
                            strScanned = strResult.Substring(0, intTerminator)
                        End If
                    End SyncLock

                    If strScanned IsNot Nothing Then
                        Try
                            OnBarcodeScanned(strScanned)
                        Catch
                            'Consume this error.
                        End Try
                    End If

                    m_sbBuffer.Remove(0, intTerminator + m_strTerminator.Length)
                End If
            Loop Until intTerminator < 0
        End If

        Try
            If Not m_spPort Is Nothing Then
                spPort.BaseStream.BeginRead(m_abytBuffer, 0, m_abytBuffer.Length, AddressOf OnRead, spPort)
            End If
        Catch
        End Try

    End Sub

#End Region

#Region "IDisposable Support"

    Protected Overridable Sub Dispose(disposing As Boolean)

        If Not m_blnDisposed Then
            If disposing Then
                ' Clearing m_spPort makes any pending OnRead return at its identity check.
                If Not m_spPort Is Nothing Then
                    If m_spPort.IsOpen Then
                        m_spPort.Close()
                    End If
                    m_spPort.Dispose()
                    m_spPort = Nothing
                End If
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

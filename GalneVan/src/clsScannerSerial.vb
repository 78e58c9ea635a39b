' Reads a serial barcode scanner asynchronously and splits its ASCII input on a configured
' terminator. The constructor stores the port settings, converts the hex terminator to characters,
' opens the port and starts a BeginRead chain. In that chain each OnRead completion parses the
' buffer and then starts the next read. OnWatchdog reopens the port when it is missing or closed.
' DeviceEnabled is a flag under SyncLock Me that OnRead checks, and while it is false, complete
' barcodes are still removed from the buffer but dropped.
Imports System.IO.Ports
Imports System.Text

Public Class clsScannerSerial
    Inherits clsScanner
    Implements IDisposable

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
    ''' Raw buffer reused by every BeginRead; m_sbBuffer carries text across reads until a
    ''' terminator arrives.
    ''' </summary>
    Private m_abytBuffer As Byte() = New Byte(1023) {}
    Private m_sbBuffer As New StringBuilder

    Public Sub New(ByVal strComPort As String, ByVal intBaudRate As Integer, ByVal pParity As Parity, ByVal intDataBits As Integer, ByVal sbStopBits As StopBits, ByVal blnXonXoff As Boolean, ByVal blnRtsCts As Boolean, ByVal blnDsrDtr As Boolean, ByVal strTerminator As String)
        m_strComPort = strComPort
        m_intBaudRate = intBaudRate
        m_pParity = pParity
        m_intDataBits = intDataBits
        m_sbStopBits = sbStopBits
        m_blnXonXoff = blnXonXoff
        m_blnRtsCts = blnRtsCts
        m_blnDsrDtr = blnDsrDtr
        ' The terminator comes in as hex, and an empty or unparsable value converts to an empty
        ' string, which stops construction.
        m_strTerminator = HexToString(strTerminator)
        If String.IsNullOrEmpty(m_strTerminator) Then Throw New ApplicationException("Barcode scanner terminator must be set.")
        OpenPort()
        m_spPort.BaseStream.BeginRead(m_abytBuffer, 0, m_abytBuffer.Length, AddressOf OnRead, Nothing)
    End Sub

    Public Overrides Sub OnWatchdog(ByVal blnEnabled As Boolean)
        SyncLock Me
            m_blnEnabled = blnEnabled
        End SyncLock
        ' Reopening creates a new SerialPort, so a new BeginRead is started on its stream.
        If m_spPort Is Nothing Then
            OpenPort()
            m_spPort.BaseStream.BeginRead(m_abytBuffer, 0, m_abytBuffer.Length, AddressOf OnRead, Nothing)
        ElseIf Not m_spPort.IsOpen Then
            m_spPort.Dispose()
            m_spPort = Nothing
            OpenPort()
            m_spPort.BaseStream.BeginRead(m_abytBuffer, 0, m_abytBuffer.Length, AddressOf OnRead, Nothing)
        End If
    End Sub

    Public Overrides Property DeviceEnabled As Boolean
        Get
            SyncLock Me : Return m_blnEnabled : End SyncLock
        End Get
        Set(ByVal value As Boolean)
            SyncLock Me : m_blnEnabled = value : End SyncLock
        End Set
    End Property

    Private Function HexToString(ByVal strHex As String) As String
        Dim intCounter As Integer
        Dim strResult As String = String.Empty
        'Remove all placeholders
        strHex = strHex.Replace("-", "").Replace(" ", "").ToUpper
        ' Dashes and spaces are removed first, and an empty or odd-length string yields an empty
        ' result. For example, "0d 0a" becomes "0D0A" and then the characters 13 and 10, a CR LF
        ' pair. Any pair that is not valid hex makes the whole result empty.
        If strHex.Length > 0 AndAlso (strHex.Length And 1) = 0 Then
            Try
                For intCounter = 0 To (strHex.Length / 2) - 1
                    strResult &= Chr(Integer.Parse(strHex.Substring(intCounter * 2, 2), Globalization.NumberStyles.HexNumber))
                Next
            Catch ex As Exception
                strResult = String.Empty
            End Try
        End If
        Return strResult
    End Function

    Private Sub OpenPort()
        m_spPort = New SerialPort(m_strComPort, m_intBaudRate, m_pParity, m_intDataBits, m_sbStopBits)
        m_spPort.Encoding = ASCIIEncoding.ASCII
        If m_blnXonXoff Then m_spPort.Handshake = Handshake.XOnXOff Else m_spPort.Handshake = Handshake.None
        If m_blnRtsCts Then
            ' When XOnXOff is already set, the Or combines the two into RequestToSendXOnXOff.
            m_spPort.Handshake = m_spPort.Handshake Or Handshake.RequestToSend
            m_spPort.RtsEnable = True
        End If
        If m_blnDsrDtr Then
            m_spPort.DtrEnable = True
        End If
        m_spPort.Open()
    End Sub

    ''' <summary>
    ''' A failed EndRead leaves intRead at zero, so nothing is parsed, but the next read is still
    ''' started below.
    ''' </summary>
    Private Sub OnRead(ar As IAsyncResult)
        Dim intRead As Integer
        Try
            If m_spPort IsNot Nothing Then intRead = m_spPort.BaseStream.EndRead(ar)
        Catch
        End Try
        If intRead > 0 Then
            m_sbBuffer.Append(ASCIIEncoding.ASCII.GetString(m_abytBuffer, 0, intRead))
            Dim strData As String
            Dim intIndex As Integer
            ' Each pass takes out one barcode. With a CR LF terminator, the buffer "123" CR LF
            ' "45" yields "123" and removes five characters. "45" stays behind to be completed by
            ' a later read.
            Do
                strData = m_sbBuffer.ToString
                intIndex = strData.IndexOf(m_strTerminator)
                If intIndex >= 0 Then
                    Dim strBarcode As String = Nothing
                    SyncLock Me
                        If m_blnEnabled Then strBarcode = strData.Substring(0, intIndex)
                    End SyncLock
                    If strBarcode IsNot Nothing Then
                        ' Exceptions from event handlers are swallowed so they cannot end the read
                        ' chain.
                        Try : OnBarcodeScanned(strBarcode) : Catch : End Try
                    End If
                    m_sbBuffer.Remove(0, intIndex + m_strTerminator.Length)
                End If
            Loop Until intIndex < 0
        End If
        Try
            If m_spPort IsNot Nothing Then m_spPort.BaseStream.BeginRead(m_abytBuffer, 0, m_abytBuffer.Length, AddressOf OnRead, Nothing)
        Catch
        End Try
    End Sub

#Region " IDisposable Support "

    ''' <summary>
    ''' If a pending read completes after disposal, OnRead finds m_spPort Nothing, skips EndRead and
    ''' starts no new read, which ends the chain.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not m_blnDisposed Then
            If disposing Then
                If m_spPort IsNot Nothing Then
                    If m_spPort.IsOpen Then m_spPort.Close()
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

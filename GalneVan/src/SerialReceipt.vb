' Sends receipt text lines to an external receiver over either a TCP connection or a serial port,
' with all connection details taken from Settings. The base class fixes the Open, SendReceipt,
' Close sequence and offers an empty watchdog hook. The TCP variant strips formatting tags and
' wraps each line in configurable byte tags given as hex strings. The serial variant joins the raw
' lines with CRLF and writes them as ASCII. Both variants lock on the instance around sending and
' disposing, and silently send nothing while not open.
Option Strict On
Option Explicit On

Imports System.Text.RegularExpressions
Imports System.IO.Ports
Imports System.Net.Sockets

Public MustInherit Class SerialReceipt
    Public MustOverride Sub Open()
    Public MustOverride Sub SendReceipt(lstLines As List(Of String))
    Public MustOverride Sub Close()

    ''' <summary>
    ''' The default does nothing, and neither subclass overrides it.
    ''' </summary>
    Public Overridable Sub OnWatchdog()
    End Sub
End Class

Public Class SerialReceiptTcp
    Inherits SerialReceipt
    Implements IDisposable

    Private m_blnDisposed As Boolean
    Private m_tcClient As TcpClient
    Private m_nsStream As NetworkStream

    ''' <summary>
    ''' The message is built outside the lock; only the stream write is serialized. If Open was
    ''' never called or Close has run, the receipt is dropped without an error.
    ''' </summary>
    Public Overrides Sub SendReceipt(lstLines As List(Of String))
        Dim abytMessage As Byte() = CompileMessage(lstLines)
        SyncLock Me
            If m_nsStream IsNot Nothing Then
                m_nsStream.Write(abytMessage, 0, abytMessage.Length)
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Connect blocks until the host accepts the connection or throws, so the stream is set only
    ''' after a successful connect.
    ''' </summary>
    Public Overrides Sub Open()
        m_tcClient = New TcpClient
        m_tcClient.Connect(Settings.SerialReceiptTcpHost, Settings.SerialReceiptTcpPort)
        m_nsStream = m_tcClient.GetStream
    End Sub

    ''' <summary>
    ''' Fields are set to Nothing after closing, so a second Close or a later Dispose does nothing.
    ''' </summary>
    Public Overrides Sub Close()
        If m_tcClient IsNot Nothing Then
            If m_nsStream IsNot Nothing Then
                m_nsStream.Close()
                m_nsStream.Dispose()
                m_nsStream = Nothing
            End If
            m_tcClient.Close()
            m_tcClient.Dispose()
            m_tcClient = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Each line becomes start tag, tag-stripped ASCII text, line break (every line except the
    ''' last), then end tag. With lines "A" and "B", start 02, break 0D0A and end 03, the result is
    ''' 02 41 0D 0A 03 02 42 03.
    ''' </summary>
    Private Function CompileMessage(lstLines As List(Of String)) As Byte()
        Dim hldBytes As New ByteArrayBuilder
        Dim abytLineStart As Byte() = CompileHex(Settings.SerialReceiptTcpLineStartTag)
        Dim abytLineBreak As Byte() = CompileHex(Settings.SerialReceiptTcpLineBreakTag)
        Dim abytLineEnd As Byte() = CompileHex(Settings.SerialReceiptTcpLineEndTag)
        For i As Integer = 0 To lstLines.Count - 1
            If abytLineStart.Length > 0 Then
                hldBytes.Append(abytLineStart)
            End If
            hldBytes.Append(Text.Encoding.ASCII.GetBytes(RemoveTags(lstLines(i))))
            If i < lstLines.Count - 1 Then
                hldBytes.Append(abytLineBreak)
            End If
            If abytLineEnd.Length > 0 Then
                hldBytes.Append(abytLineEnd)
            End If
        Next
        Return hldBytes.ToByteArray
    End Function

    ''' <summary>
    ''' Dashes and spaces are removed and the text is uppercased, so "0d-0a" becomes "0D0A" and then
    ''' bytes 0D and 0A. Blank, odd-length or non-hex input yields an empty array, which just leaves
    ''' that tag out. The setting must not be Nothing, since Replace is called on it first.
    ''' </summary>
    Private Function CompileHex(strHex As String) As Byte()
        strHex = strHex.Replace("-", "").Replace(" ", "").ToUpper
        If String.IsNullOrWhiteSpace(strHex) OrElse (strHex.Length And 1) <> 0 Then
            Return New Byte() {}
        End If
        Dim abytValues As Byte()
        Try
            ReDim abytValues(CInt(strHex.Length / 2 - 1))
            For i As Integer = 0 To CInt(strHex.Length / 2 - 1)
                abytValues(i) = CByte(Integer.Parse(strHex.Substring(i * 2, 2), Globalization.NumberStyles.HexNumber))
            Next
        Catch ex As Exception
            Return New Byte() {}
        End Try
        Return abytValues
    End Function

    ''' <summary>
    ''' Removes {BOLD}, {UNDERLINE}, {WIDE}, {NORMAL}, {LOGO} and whole {BARCODE:...} tags, barcode
    ''' content included, and keeps the text between them. For "{BOLD}Total{NORMAL} 5" the first
    ''' match at 0 adds nothing, the second adds "Total", and the tail adds " 5".
    ''' </summary>
    Private Function RemoveTags(strLine As String) As String
        Dim intStartPos As Integer = 0
        Dim sbRemoved As New Text.StringBuilder
        Dim mtMatches As MatchCollection = Regex.Matches(strLine, "\{BARCODE:([^}]+)\}|\{BOLD\}|\{UNDERLINE\}|\{WIDE\}|\{NORMAL\}|\{LOGO\}")
        For i As Integer = 0 To mtMatches.Count - 1
            Dim mt As Match = mtMatches(i)
            If mt.Index > 0 Then
                sbRemoved.Append(strLine.Substring(intStartPos, mt.Index - intStartPos))
            End If
            intStartPos = mt.Index + mt.Length
        Next
        If intStartPos < strLine.Length Then
            sbRemoved.Append(strLine.Substring(intStartPos))
        End If
        Return sbRemoved.ToString
    End Function

    ''' <summary>
    ''' Close runs under the same lock as SendReceipt, so disposal cannot tear down the stream in
    ''' the middle of a write.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not m_blnDisposed Then
            If disposing Then
                ' dispose managed state (managed objects).
                SyncLock Me
                    Close()
                End SyncLock
            End If
        End If
        m_blnDisposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Dispose(True) is called to dispose managed resources.
        Dispose(True)
        ' GC.SuppressFinalize(Me) stops the Finalize() method being called.
        GC.SuppressFinalize(Me)
    End Sub
End Class

Public Class SerialReceiptSerial
    Inherits SerialReceipt
    Implements IDisposable

    Private m_blnDisposed As Boolean
    Private WithEvents m_spPort As SerialPort

    ''' <summary>
    ''' Lines are joined with CRLF and no trailing newline; tags are not stripped here. The port's
    ''' ASCII encoding turns non-ASCII characters into '?'.
    ''' </summary>
    Public Overrides Sub SendReceipt(lstLines As List(Of String))
        SyncLock Me
            If m_spPort IsNot Nothing Then
                m_spPort.Write(String.Join(ControlChars.NewLine, lstLines.ToArray))
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Port settings are read fresh on every Open, so changed settings apply at the next Open.
    ''' </summary>
    Public Overrides Sub Open()
        m_spPort = New SerialPort(Settings.SerialReceiptComPort, Settings.SerialReceiptBaudRate, Settings.SerialReceiptParity,
                            Settings.SerialReceiptDataBits, Settings.SerialReceiptStopBits)
        m_spPort.Encoding = Text.Encoding.ASCII
        If Settings.SerialReceiptXonXoff Then
            m_spPort.Handshake = IO.Ports.Handshake.XOnXOff
        Else
            m_spPort.Handshake = IO.Ports.Handshake.None
        End If
        If Settings.SerialReceiptRtsCts Then
            ' Or-ing with XOnXOff gives RequestToSendXOnXOff, so both kinds of flow control can be
            ' active at once.
            m_spPort.Handshake = m_spPort.Handshake Or IO.Ports.Handshake.RequestToSend
            m_spPort.RtsEnable = True
        End If
        ' This only raises the DTR line; the handshake mode is left unchanged.
        If Settings.SerialReceiptDsrDtr Then
            m_spPort.DtrEnable = True
        End If
        m_spPort.Open()
    End Sub

    Public Overrides Sub Close()
        If m_spPort IsNot Nothing Then
            If m_spPort.IsOpen Then
                m_spPort.Close()
            End If
            m_spPort.Dispose()
            m_spPort = Nothing
        End If
    End Sub

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not m_blnDisposed Then
            If disposing Then
                ' dispose managed state (managed objects).
                SyncLock Me
                    Close()
                End SyncLock
            End If
        End If
        m_blnDisposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Dispose(True) is called to dispose managed resources.
        Dispose(True)
        ' GC.SuppressFinalize(Me) stops the Finalize() method being called.
        GC.SuppressFinalize(Me)
    End Sub
End Class

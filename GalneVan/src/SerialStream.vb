Imports System.IO
Imports System.IO.Ports

''' <summary>
''' A write stream to a serial device, opened on construction and closed on Dispose. Normal hands
''' the bytes to the port's own buffer; Sync waits until the port has sent each write.
''' </summary>
Public Class SerialStreamNormal
    Inherits Stream

    Protected ReadOnly m_spPort As SerialPort

    Public Sub New(strComPort As String, intBaud As Integer, pParity As Parity, intDataBits As Integer, sbStopBits As StopBits,
                   blnXonXoff As Boolean, blnRtsCts As Boolean, blnDsrDtr As Boolean)
        ' The 5000 ms WriteTimeout bounds each port write, and SerialStreamSync reuses it as the
        ' limit for waiting until the data is sent.
        m_spPort = New SerialPort(strComPort, intBaud, pParity, intDataBits, sbStopBits) With {.WriteTimeout = 5000}
        m_spPort.Handshake = If(blnXonXoff, Handshake.XOnXOff, Handshake.None)
        If blnRtsCts Then
            ' Or-ing the flags gives RequestToSendXOnXOff when both software and hardware flow
            ' control are requested.
            m_spPort.Handshake = m_spPort.Handshake Or Handshake.RequestToSend
            m_spPort.RtsEnable = True
        End If
        ' Only the DTR line is raised here; no DSR-based handshake is added to Handshake.
        m_spPort.DtrEnable = blnDsrDtr
        ' The port is opened in the constructor, so the stream can be written to as soon as it
        ' exists.
        m_spPort.Open()
    End Sub

    Public Overrides Sub Write(abytBuffer() As Byte, intOffset As Integer, intCount As Integer)
        m_spPort.Write(abytBuffer, intOffset, intCount)
    End Sub

    Public Overrides Sub Flush()
        m_spPort.BaseStream.Flush()
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then
            ' Flush runs only while the port is open, because flushing the base stream of a closed
            ' port would throw.
            If m_spPort.IsOpen Then
                Flush()
                m_spPort.Close()
            End If
            m_spPort.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' The stream is write-only, so reads, seeks, Length and Position all throw
    ''' NotSupportedException to match these flags.
    ''' </summary>
    Public Overrides ReadOnly Property CanRead As Boolean = False
    Public Overrides ReadOnly Property CanSeek As Boolean = False
    Public Overrides ReadOnly Property CanWrite As Boolean = True

    Public Overrides ReadOnly Property Length As Long
        Get
            Throw New NotSupportedException()
        End Get
    End Property

    Public Overrides Property Position As Long
        Get
            Throw New NotSupportedException()
        End Get
        Set(value As Long)
            Throw New NotSupportedException()
        End Set
    End Property

    Public Overrides Function Read(abytBuffer() As Byte, intOffset As Integer, intCount As Integer) As Integer
        Throw New NotSupportedException()
    End Function

    Public Overrides Function Seek(lngOffset As Long, soOrigin As SeekOrigin) As Long
        Throw New NotSupportedException()
    End Function

    Public Overrides Sub SetLength(lngValue As Long)
        Throw New NotSupportedException()
    End Sub
End Class

Public Class SerialStreamSync
    Inherits SerialStreamNormal

    Public Sub New(strComPort As String, intBaud As Integer, pParity As Parity, intDataBits As Integer, sbStopBits As StopBits,
                   blnXonXoff As Boolean, blnRtsCts As Boolean, blnDsrDtr As Boolean)
        MyBase.New(strComPort, intBaud, pParity, intDataBits, sbStopBits, blnXonXoff, blnRtsCts, blnDsrDtr)
    End Sub

    Public Overrides Sub Write(abytBuffer() As Byte, intOffset As Integer, intCount As Integer)
        ' The base write can itself take up to WriteTimeout before returning.
        MyBase.Write(abytBuffer, intOffset, intCount)
        ' The deadline starts only after the base write returns, so a Sync write can take up to
        ' about 10 seconds in total.
        Dim dtEnd As DateTime = DateTime.Now.AddMilliseconds(m_spPort.WriteTimeout)
        ' BytesToWrite counts bytes still in the driver's output buffer, and the loop checks it
        ' every 10 ms until it reaches zero or the deadline passes.
        While m_spPort.BytesToWrite > 0
            If DateTime.Now > dtEnd Then Throw New TimeoutException("The serial device did not take the data.")
            Threading.Thread.Sleep(10)
        End While
    End Sub
End Class

' Sends receipt text to a serial port that is opened once from Settings at construction. Writes
' and disposal lock on the same instance, so a write cannot overlap the port being closed; after
' disposal the port is Nothing and sends do nothing.
Imports System.IO.Ports
Imports System.Text

Public Class clsSerialReceipt : Implements IDisposable
	Private m_blnDisposed As Boolean
	
    Private WithEvents m_spPort As SerialPort
	
	Public Sub New()
		OpenComPort()
	End Sub
	
	Public Sub SendReceipt(strReceiptData As String)

		SyncLock Me
			If m_spPort IsNot Nothing Then
				m_spPort.Write(strReceiptData)
			End If
		End SyncLock
	End Sub
	
	Private Sub OpenComPort()
        ' If Open below fails, it throws, so the constructor fails.
        m_spPort = New SerialPort(Settings.SerialReceiptComPort, Settings.SerialReceiptBaudRate, Settings.SerialReceiptParity, Settings.SerialReceiptDataBits, Settings.SerialReceiptStopBits)
		m_spPort.Encoding = Encoding.ASCII
		If Settings.SerialReceiptXonXoff Then
			m_spPort.Handshake = Handshake.XOnXOff
		Else
			m_spPort.Handshake = Handshake.None
		End If
		If Settings.SerialReceiptRtsCts Then
			' RTS/CTS is OR-ed onto the XOn/XOff choice above: 1 Or 2 gives RequestToSendXOnXOff
			' when both settings are on.
			m_spPort.Handshake = m_spPort.Handshake Or Handshake.RequestToSend
			m_spPort.RtsEnable = True
		End If
		If Settings.SerialReceiptDsrDtr Then
			m_spPort.DtrEnable = True
		End If
		
		m_spPort.Open()
	End Sub
	
	Private Sub CloseComPort()
		If m_spPort IsNot Nothing Then
			If m_spPort.IsOpen Then
				m_spPort.Close()
			End If
			m_spPort.Dispose()
			m_spPort = Nothing
		End If
	End Sub
	
	Protected Overridable Overloads Sub Dispose(disposing As Boolean)
		If Not m_blnDisposed Then
			If disposing Then
				SyncLock Me
					CloseComPort()
				End SyncLock
			End If
		End If
		m_blnDisposed = True
	End Sub
	
	Public Overloads Sub Dispose() Implements IDisposable.Dispose
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub
End Class

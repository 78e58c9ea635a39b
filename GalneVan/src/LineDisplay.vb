Imports System.IO.Ports
Imports Microsoft.PointOfService

''' <summary>
''' Base for customer line displays: a grid of Columns by Rows characters that SetDisplay fills
''' from a compositing buffer of that size.
''' </summary>
Public MustInherit Class LineDisplay
    Public MustOverride ReadOnly Property Columns As Integer
    Public MustOverride ReadOnly Property Rows As Integer
    Friend MustOverride Sub SetDisplay(cbBuffer As CompositingBuffer)

    Public Sub ClearDisplay()
        SetDisplay(New CompositingBuffer(Columns, Rows))
    End Sub
End Class

''' <summary>
''' The line display on the hardware simulator form.
''' </summary>
Public Class LineDisplaySimulator
    Inherits LineDisplay
    Implements IDisposable

    Private ReadOnly m_objSimulator As frmSimulator

    Public Sub New()
        m_objSimulator = SimulatorManager.Simulator
        m_objSimulator.LineDisplayOpen = True
    End Sub

    Public Overrides ReadOnly Property Columns As Integer
        Get
            Return m_objSimulator.LineDisplayWidth
        End Get
    End Property

    Public Overrides ReadOnly Property Rows As Integer
        Get
            Return m_objSimulator.LineDisplayHeight
        End Get
    End Property

    Friend Overrides Sub SetDisplay(cbBuffer As CompositingBuffer)
        m_objSimulator.LineDisplayClear()
        ' Each row is exactly the display's width, and the simulator wraps to the next row at the width.
        m_objSimulator.LineDisplaySetText(cbBuffer.GetLines())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_objSimulator.LineDisplayOpen = False
    End Sub
End Class

''' <summary>
''' A serial (VFD) line display set up by the LineDisplay* settings: the Init bytes once, then
''' for each update PreUpdate, the rows' text and PostUpdate. The byte settings are hex.
''' </summary>
Public Class LineDisplaySerial
    Inherits LineDisplay
    Implements IDisposable

    Private ReadOnly m_spPort As SerialPort

    Public Sub New()
        m_spPort = New SerialPort(Settings.LineDisplayComPort, Settings.LineDisplayBaudRate, Settings.LineDisplayParity, Settings.LineDisplayDataBits, Settings.LineDisplayStopBits) With {.WriteTimeout = 1000}
        m_spPort.Handshake = If(Settings.LineDisplayXonXoff, Handshake.XOnXOff, Handshake.None)
        If Settings.LineDisplayRtsCts Then
            m_spPort.Handshake = m_spPort.Handshake Or Handshake.RequestToSend
            m_spPort.RtsEnable = True
        End If
        m_spPort.DtrEnable = Settings.LineDisplayDsrDtr
        m_spPort.Open()
        WriteHex(Settings.LineDisplayInit)
    End Sub

    Public Overrides ReadOnly Property Columns As Integer
        Get
            Return Settings.LineDisplayWidth
        End Get
    End Property

    Public Overrides ReadOnly Property Rows As Integer
        Get
            Return Settings.LineDisplayHeight
        End Get
    End Property

    Friend Overrides Sub SetDisplay(cbBuffer As CompositingBuffer)
        WriteHex(Settings.LineDisplayPreUpdate)
        Dim abytText As Byte() = System.Text.Encoding.ASCII.GetBytes(String.Concat(cbBuffer.GetLines()))
        m_spPort.Write(abytText, 0, abytText.Length)
        WriteHex(Settings.LineDisplayPostUpdate)
    End Sub

    Private Sub WriteHex(strHex As String)
        Dim strDigits As String = If(strHex, "").Replace(" ", "").Replace("-", "").Replace(",", "")
        Dim abytData(strDigits.Length \ 2 - 1) As Byte
        For intIndex As Integer = 0 To abytData.Length - 1
            abytData(intIndex) = Convert.ToByte(strDigits.Substring(intIndex * 2, 2), 16)
        Next
        If abytData.Length > 0 Then m_spPort.Write(abytData, 0, abytData.Length)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If m_spPort.IsOpen Then m_spPort.Close()
        m_spPort.Dispose()
    End Sub
End Class

''' <summary>
''' A line display through a POS for .NET service object, the one named in
''' Settings.DeviceLineDisplay.
''' </summary>
Public Class LineDisplayOpos
    Inherits LineDisplay
    Implements IDisposable

    Private m_ldDisplay As Microsoft.PointOfService.LineDisplay

    Public Sub New(peExplorer As PosExplorer)
        For Each diDevice As DeviceInfo In peExplorer.GetDevices(DeviceType.LineDisplay)
            If diDevice.ServiceObjectName = Settings.DeviceLineDisplay OrElse diDevice.LogicalNames.Contains(Settings.DeviceLineDisplay) Then
                m_ldDisplay = peExplorer.CreateInstance(diDevice)
                m_ldDisplay.Open()
                m_ldDisplay.Claim(1000)
                m_ldDisplay.DeviceEnabled = True
                Exit For
            End If
        Next
        If m_ldDisplay Is Nothing Then Throw New ApplicationException("Unable to open line display device.")
    End Sub

    Public Overrides ReadOnly Property Columns As Integer
        Get
            Return m_ldDisplay.Columns
        End Get
    End Property

    Public Overrides ReadOnly Property Rows As Integer
        Get
            Return m_ldDisplay.Rows
        End Get
    End Property

    Friend Overrides Sub SetDisplay(cbBuffer As CompositingBuffer)
        Dim lstLines As List(Of String) = cbBuffer.GetLines()
        m_ldDisplay.ClearText()
        For intRow As Integer = 0 To lstLines.Count - 1
            m_ldDisplay.DisplayTextAt(intRow, 0, lstLines(intRow))
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            If m_ldDisplay.Claimed Then m_ldDisplay.Release()
            m_ldDisplay.Close()
        Catch ex As Exception
        End Try
    End Sub
End Class

Imports System.IO.Ports
Imports Microsoft.PointOfService

''' <summary>
''' Cash drawer on the hardware simulator form.
''' </summary>
Public Class CashDrawerSimulator
    Inherits CashDrawer
    Implements IDisposable

    ''' <summary>
    ''' Three CashDrawer variants share one Open, Close and Pop contract: one sets a flag on the
    ''' simulator form, one writes an ESC/P drawer-kick sequence to a serial port, and one drives a
    ''' POS for .NET service object. The simulator is read from SimulatorManager once, when the
    ''' instance is created.
    ''' </summary>
    Private ReadOnly m_objSimulator As frmSimulator = SimulatorManager.Simulator

    Public Overrides Sub Open()
        m_objSimulator.CashDrawerOpen = True
    End Sub

    Public Overrides Sub Close()
        m_objSimulator.CashDrawerOpen = False
    End Sub

    Public Overrides Function Pop() As Boolean
        ' Success is whatever the simulator form reports, not a fixed True.
        Return m_objSimulator.OpenCashDrawer()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Dispose goes through Close, so the simulator shows the drawer as closed afterwards.
        Close()
    End Sub
End Class

''' <summary>
''' Cash drawer on the kick-out port of a serial receipt printer: the ESC/P kick sequence is sent
''' on a connection opened for each pop.
''' </summary>
Public Class CashDrawerSerial
    Inherits CashDrawer

    Private ReadOnly m_strComPort As String
    Private ReadOnly m_intBaud As Integer
    Private ReadOnly m_pParity As Parity
    Private ReadOnly m_intDataBits As Integer
    Private ReadOnly m_sbStopBits As StopBits
    Private ReadOnly m_blnRtsCts As Boolean
    Private ReadOnly m_blnDsrDtr As Boolean
    Private ReadOnly m_blnXonXoff As Boolean
    Private ReadOnly m_intPinIndex As Integer
    Private ReadOnly m_intOnTime As Integer
    Private ReadOnly m_intOffTime As Integer
    Private ReadOnly m_scmCommsMethod As SerialCommsMethod
    Private ReadOnly m_pcsControl As PrinterControlSequences = New PrinterControlSequencesEscP

    Public Sub New(strComPort As String, intBaud As Integer, pParity As Parity, intDataBits As Integer, sbStopBits As StopBits,
                   blnRtsCts As Boolean, blnDsrDtr As Boolean, blnXonXoff As Boolean,
                   intPinIndex As Integer, intOnTime As Integer, intOffTime As Integer, scmCommsMethod As SerialCommsMethod)
        m_strComPort = strComPort
        m_intBaud = intBaud
        m_pParity = pParity
        m_intDataBits = intDataBits
        m_sbStopBits = sbStopBits
        m_blnRtsCts = blnRtsCts
        m_blnDsrDtr = blnDsrDtr
        m_blnXonXoff = blnXonXoff
        m_intPinIndex = intPinIndex
        m_intOnTime = intOnTime
        m_intOffTime = intOffTime
        m_scmCommsMethod = scmCommsMethod
    End Sub

    ''' <summary>
    ''' Open and Close do nothing because Pop opens and closes its own port for each kick.
    ''' </summary>
    Public Overrides Sub Open()
    End Sub

    Public Overrides Sub Close()
    End Sub

    ''' <summary>
    ''' The times are halved with integer division and capped at 255 to fit a byte: 100 ms gives 50,
    ''' and 601 ms gives 300, which is capped to 255. A pin index outside 0 to 255 makes CByte
    ''' throw.
    ''' </summary>
    Public Overrides Function Pop() As Boolean
        ' The kick times are in 2 ms units.
        Dim abytKick As Byte() = m_pcsControl.KickDrawer(CByte(m_intPinIndex), CByte(Math.Min(255, m_intOnTime \ 2)), CByte(Math.Min(255, m_intOffTime \ 2)))
        ' Sync selects SerialStreamSync, and any other method selects SerialStreamNormal. Using
        ' closes the port right after the write.
        Using sPort As IO.Stream = If(m_scmCommsMethod = SerialCommsMethod.Sync,
                New SerialStreamSync(m_strComPort, m_intBaud, m_pParity, m_intDataBits, m_sbStopBits, m_blnXonXoff, m_blnRtsCts, m_blnDsrDtr),
                New SerialStreamNormal(m_strComPort, m_intBaud, m_pParity, m_intDataBits, m_sbStopBits, m_blnXonXoff, m_blnRtsCts, m_blnDsrDtr))
            sPort.Write(abytKick, 0, abytKick.Length)
        End Using
        ' Failures surface as exceptions from opening or writing, so reaching here means the bytes
        ' were written.
        Return True
    End Function
End Class

''' <summary>
''' Cash drawer through a POS for .NET service object: the first one that PosExplorer finds under
''' the name in Settings.DeviceCashDrawer.
''' </summary>
Public Class CashDrawerOpos
    Inherits CashDrawer
    Implements IDisposable

    Private m_cdDrawer As Microsoft.PointOfService.CashDrawer

    Public Sub New(peExplorer As PosExplorer)
        For Each diDevice As DeviceInfo In peExplorer.GetDevices(DeviceType.CashDrawer)
            ' A device matches on either its service object name or one of its logical names, and
            ' Exit For keeps the first match.
            If diDevice.ServiceObjectName = Settings.DeviceCashDrawer OrElse diDevice.LogicalNames.Contains(Settings.DeviceCashDrawer) Then
                m_cdDrawer = peExplorer.CreateInstance(diDevice)
                Exit For
            End If
        Next
        If m_cdDrawer Is Nothing Then Throw New ApplicationException("Unable to find cash drawer device.")
    End Sub

    Public Overrides Sub Open()
        m_cdDrawer.Open()
        ' Claim waits up to 1000 ms. The device must be opened and claimed before DeviceEnabled
        ' can be set.
        m_cdDrawer.Claim(1000)
        m_cdDrawer.DeviceEnabled = True
    End Sub

    Public Overrides Sub Close()
        ' Disable and release happen only while claimed, so Close still closes a device whose
        ' claim failed.
        If m_cdDrawer.Claimed Then
            m_cdDrawer.DeviceEnabled = False
            m_cdDrawer.Release()
        End If
        m_cdDrawer.Close()
    End Sub

    Public Overrides Sub OnWatchdog()
        ' The drawer is reopened and reclaimed whenever the claim has been lost.
        If Not m_cdDrawer.Claimed Then Open()
    End Sub

    Public Overrides Function Pop() As Boolean
        m_cdDrawer.OpenDrawer()
        Return True
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Exceptions from Close are discarded so that Dispose never throws.
        Try
            Close()
        Catch ex As Exception
        End Try
    End Sub
End Class

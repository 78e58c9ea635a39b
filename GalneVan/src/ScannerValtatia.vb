' Wraps a hardware-interface scanner looked up by device name behind the Scanner base class. The
' constructor connects the shared [Interface] if it is not open, fetches the scanner and enables
' it, so DeviceEnabled starts as True. Later changes to DeviceEnabled are passed to the device as
' Enable or Disable, but only when the value actually changes. OnWatchdog reconnects the interface
' if the connection has dropped, and Dispose releases the scanner once.
Imports Valtatia.HardwareInterface.Client

Public Class ScannerValtatia
    Inherits Scanner
    Implements IDisposable

#Region "Private Members"

    Private WithEvents m_bScanner As Valtatia.HardwareInterface.Client.Scanner
    Private m_blnDisposed As Boolean
    Private m_blnEnabled As Boolean = False

#End Region

#Region "Properties"

    Public Overrides Property DeviceEnabled() As Boolean
        Get
            SyncLock Me
                Return m_blnEnabled
            End SyncLock
        End Get
        Set(ByVal value As Boolean)
            SyncLock Me
                ' Setting the same value again is ignored, so repeated sets do not send Enable or
                ' Disable to the device again.
                If m_blnEnabled <> value Then
                    m_blnEnabled = value

                    If m_blnEnabled Then
                        ' The null-conditional call allows for a scanner already released by
                        ' Dispose; the flag still changes in that case.
                        m_bScanner?.Enable()
                    Else
                        m_bScanner?.Disable()
                    End If
                End If
            End SyncLock
        End Set
    End Property

#End Region

#Region "Constructor"

    Public Sub New(ByVal strDeviceName As String)
        If Not [Interface].IsOpen Then
            [Interface].Connect()
        End If

        m_bScanner = [Interface].GetScanner(strDeviceName)
        m_bScanner.Enable()
        ' The flag is set only after Enable succeeds, so it matches the device state that the
        ' setter compares against.
        m_blnEnabled = True
    End Sub

#End Region

#Region "Methods"

    Public Overrides Sub OnWatchdog(ByVal blnEnabled As Boolean)
        If Not [Interface].IsOpen Then
            [Interface].Connect()
        End If
    End Sub

#End Region

#Region "Dispose"

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If m_blnDisposed = False Then
            If disposing Then
                m_bScanner?.Dispose()
                m_bScanner = Nothing
            End If
        End If
        m_blnDisposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class

''' <summary>
''' Stands in for a hardware scanner by using the shared frmSimulator from SimulatorManager. It
''' marks the simulator's scanner as open on creation and as closed on Dispose. Scans from its
''' OnScan event are forwarded as BarcodeScanned only while DeviceEnabled is true. Setting
''' DeviceEnabled also sets the simulator's ScannerActive, and OnWatchdog does nothing. Dispose
''' removes the OnScan handler, so the disposed object stops receiving simulated scans.
''' </summary>
Public Class clsScannerSimulator
    Inherits clsScanner
    Implements IDisposable

    Private WithEvents m_ssSimulator As frmSimulator
    Private m_blnEnabled As Boolean
    Private m_blnDisposed As Boolean

    Public Sub New()
        m_ssSimulator = SimulatorManager.Simulator
        m_ssSimulator.ScannerOpen = True
    End Sub

    Public Overrides Sub OnWatchdog(ByVal blnEnabled As Boolean)
    End Sub

    Private Sub m_ssSimulator_OnScan(strBarcode As String) Handles m_ssSimulator.OnScan
        If m_blnEnabled Then OnBarcodeScanned(strBarcode)
    End Sub

    Public Overrides Property DeviceEnabled As Boolean
        Get
            SyncLock Me : Return m_blnEnabled : End SyncLock
        End Get
        Set(ByVal value As Boolean)
            SyncLock Me
                m_blnEnabled = value
                m_ssSimulator.ScannerActive = value
            End SyncLock
        End Set
    End Property

#Region " IDisposable Support "

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not m_blnDisposed Then
            If disposing Then
                m_ssSimulator.ScannerOpen = False
                RemoveHandler m_ssSimulator.OnScan, AddressOf m_ssSimulator_OnScan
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

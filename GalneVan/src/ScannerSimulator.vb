''' <summary>
''' Uses the shared simulator form from SimulatorManager.Simulator as a scanner. Construction marks
''' the form's scanner open. DeviceEnabled stores the flag under SyncLock Me and mirrors it to the
''' form's ScannerActive. Each OnScan from the form raises BarcodeScanned only while the flag is
''' set, and scans arriving while it is clear are dropped. OnWatchdog does nothing. Dispose runs its
''' cleanup once, and later calls only reset the disposed flag.
''' </summary>
Public Class ScannerSimulator
    Inherits Scanner
    Implements IDisposable

#Region "Construction/Deconstruction"

    Public Sub New()

        m_ssSimulator = SimulatorManager.Simulator
        m_ssSimulator.ScannerOpen = True

    End Sub

#End Region

#Region "Public Methods"

    Public Overrides Sub OnWatchdog(ByVal blnEnabled As Boolean)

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
                m_ssSimulator.ScannerActive = blnEnabled
            End SyncLock
        End Set
    End Property

#End Region

#Region "Private Methods"

    Private Sub m_ssSimulator_OnScan(ByVal strBarcode As String) Handles m_ssSimulator.OnScan

        If m_blnEnabled = True Then
            OnBarcodeScanned(strBarcode)
        End If

    End Sub

#End Region

#Region "Private Variables"

    Private WithEvents m_ssSimulator As frmSimulator
    Private m_blnEnabled As Boolean
    Private m_blnDisposed As Boolean

#End Region

#Region "IDisposable Support"

    Protected Overridable Sub Dispose(disposing As Boolean)

        If Not m_blnDisposed Then
            If disposing Then
                ' Marks the form closed and detaches from it; the shared form and its thread stay
                ' for later instances.
                m_ssSimulator.ScannerOpen = False
                m_ssSimulator = Nothing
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

' Wraps a POS for .NET scanner device and re-raises its scans as BarcodeScanned. The constructor
' opens and claims the first matching device but leaves it disabled until DeviceEnabled or
' OnWatchdog turns it on. Each DataEvent decodes the scan to ASCII, queues it and signals an
' AutoResetEvent registered with a ThreadedEventLoop. The loop's Triggered handler drains the
' queue and raises the event, so listeners are not called from inside the device's DataEvent
' handler. Both handlers share the queue under SyncLock.
Imports System.Text
Imports Microsoft.PointOfService

Public Class clsScannerOpos
    Inherits clsScanner
    Implements IDisposable

    Private WithEvents m_sScanner As Scanner
    Private m_blnDisposed As Boolean
    Private m_qScanData As New Queue(Of String)
    Private m_areScanDataAvailable As Threading.AutoResetEvent
    Private WithEvents m_telEvents As New ThreadedEventLoop

    Public Sub New(ByVal peExplorer As PosExplorer, _
                   ByVal strDeviceName As String)
        ' A device matches by its service object name or any of its logical names. A failure on
        ' one candidate closes it and moves on to the next, and the exception below is thrown only
        ' if no candidate opened.
        For Each diDeviceInfo As DeviceInfo In peExplorer.GetDevices(DeviceType.Scanner)
            If diDeviceInfo.ServiceObjectName = strDeviceName Or diDeviceInfo.LogicalNames.Contains(strDeviceName) Then
                Try
                    m_sScanner = CType(peExplorer.CreateInstance(diDeviceInfo), Scanner)
                    m_sScanner.Open()
                    m_sScanner.DataEventEnabled = True
                    ' With AutoDisable off, the device stays enabled after each read, so scanning
                    ' continues without being re-enabled.
                    m_sScanner.AutoDisable = False
                    m_sScanner.DecodeData = True
                    m_sScanner.Claim(1000)
                    m_sScanner.DeviceEnabled = False
                    Exit For
                Catch ex As Exception
                    'Ignore
                    If m_sScanner IsNot Nothing Then
                        Try
                            m_sScanner.Close()
                        Catch
                        End Try
                        m_sScanner = Nothing
                    End If
                End Try
            End If
        Next
        If m_sScanner Is Nothing Then Throw New ApplicationException("Unable to open scanner device.")
        m_areScanDataAvailable = m_telEvents.AddEvent()
    End Sub

    Public Overrides Sub OnWatchdog(ByVal blnEnabled As Boolean)
        ' Re-claims the device and re-arms data events only when they are off, and writes
        ' DeviceEnabled only when it differs from the requested state.
        If Not m_sScanner.Claimed Then m_sScanner.Claim(1000)
        If Not m_sScanner.DataEventEnabled Then m_sScanner.DataEventEnabled = True
        If m_sScanner.DeviceEnabled <> blnEnabled Then m_sScanner.DeviceEnabled = blnEnabled
    End Sub

    Private Sub m_sScanner_DataEvent(ByVal sender As Object, ByVal e As Microsoft.PointOfService.DataEventArgs) Handles m_sScanner.DataEvent
        Dim strBarcode As String
        ' When DecodeData is on, ScanDataLabel holds the decoded label; otherwise the raw ScanData
        ' is used.
        If m_sScanner.DecodeData Then strBarcode = ASCIIEncoding.ASCII.GetString(m_sScanner.ScanDataLabel) Else strBarcode = ASCIIEncoding.ASCII.GetString(m_sScanner.ScanData)
        SyncLock m_qScanData
            m_qScanData.Enqueue(strBarcode)
        End SyncLock
        m_areScanDataAvailable.Set()
        ' The device turns DataEventEnabled off when it delivers a DataEvent, so it is switched
        ' back on here to receive the next scan.
        m_sScanner.DataEventEnabled = True
    End Sub

    Private Sub m_telEvents_Triggered(sender As Object, e As ThreadedEventLoop.TriggeredEventArgs) Handles m_telEvents.Triggered
        If e.Trigger Is m_areScanDataAvailable Then
            Dim strBarcode As String
            ' Several Set calls made before the loop reacts collapse into one trigger, so the
            ' queue is drained until empty rather than taking one item per trigger. The lock is
            ' released before each event is raised.
            Do
                strBarcode = Nothing
                SyncLock m_qScanData
                    If m_qScanData.Count > 0 Then strBarcode = m_qScanData.Dequeue
                End SyncLock
                If strBarcode IsNot Nothing Then
                    OnBarcodeScanned(strBarcode)
                End If
            Loop Until strBarcode Is Nothing
        End If
    End Sub

    Public Overrides Property DeviceEnabled As Boolean
        Get
            Return m_sScanner.DeviceEnabled
        End Get
        Set(ByVal value As Boolean)
            ' A failure to change the device state is ignored, and disabling still discards any
            ' barcodes that were queued but not yet delivered.
            Try
                m_sScanner.DeviceEnabled = value
            Catch
            End Try
            If Not value Then
                SyncLock m_qScanData : m_qScanData.Clear() : End SyncLock
            End If
        End Set
    End Property

#Region " IDisposable Support "

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not m_blnDisposed Then
            ' The event loop is disposed before the device is disabled, released and closed. Each
            ' stage ignores its own exceptions so that the other still runs.
            If disposing Then
                Try
                    m_telEvents.Dispose()
                    m_telEvents = Nothing
                Catch ex As Exception
                    'Ignore
                End Try
                Try
                    If m_sScanner IsNot Nothing Then
                        If m_sScanner.Claimed Then
                            m_sScanner.DeviceEnabled = False
                            m_sScanner.Release()
                        End If
                        m_sScanner.Close()
                        m_sScanner = Nothing
                    End If
                Catch ex As Exception
                    'Ignore
                End Try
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

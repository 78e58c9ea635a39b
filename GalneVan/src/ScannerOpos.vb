' Drives a POS for .NET scanner. The constructor opens, configures and claims the first matching
' device that succeeds, and leaves it disabled. The device's DataEvent queues each label under a
' lock and signals an AutoResetEvent registered with the ThreadedEventLoop; the loop's Triggered
' handler drains the queue into BarcodeScanned. Disabling clears queued labels. OnWatchdog
' restores the claim, event delivery and wanted enabled state, and Dispose stops the loop before
' releasing the device.
Imports Microsoft.PointOfService
Public Class ScannerOpos
    Inherits Scanner
    Implements IDisposable

#Region "Construction/Deconstruction"

    Public Sub New(ByVal peExplorer As PosExplorer, ByVal strDeviceName As String)

        For Each pdiDevice As DeviceInfo In peExplorer.GetDevices(DeviceType.Scanner)
            ' A device matches on its exact service object name or any of its logical names; Exit
            ' For keeps the first one that opens.
            If pdiDevice.ServiceObjectName = strDeviceName Or pdiDevice.LogicalNames.Contains(strDeviceName) Then
                Try
                    m_sScanner = peExplorer.CreateInstance(pdiDevice)
                    m_sScanner.Open()
                    ' The device clears DataEventEnabled after each DataEvent, so the handler
                    ' turns it back on. AutoDisable False keeps the device enabled between reads,
                    ' and DecodeData fills ScanDataLabel.
                    m_sScanner.DataEventEnabled = True
                    m_sScanner.AutoDisable = False
                    m_sScanner.DecodeData = True
                    m_sScanner.Claim(1000)
                    ' Stays off until DeviceEnabled or OnWatchdog turns it on.
                    m_sScanner.DeviceEnabled = False
                    Exit For
                Catch ex As Exception
                    ' A partly set up device is let go so the next match, or the check below, sees none.
                    If Not m_sScanner Is Nothing Then
                        Try
                            If m_sScanner.Claimed = True Then m_sScanner.Release()
                        Catch
                        End Try
                        Try
                            m_sScanner.Close()
                        Catch
                        End Try
                        m_sScanner = Nothing
                    End If
                End Try
            End If
        Next

        If m_sScanner Is Nothing Then
            Throw New ApplicationException("Unable to open scanner device.")
        Else
            ' The trigger is only registered once a device is open.
            m_areScanDataAvailable = m_telEvents.AddEvent()
        End If

    End Sub

#End Region

#Region "Public Methods"

    Public Overrides Sub OnWatchdog(ByVal blnEnabled As Boolean)

        ' Claim failures here are not caught and reach the caller.
        If m_sScanner.Claimed = False Then
            m_sScanner.Claim(1000)
        End If

        If m_sScanner.DataEventEnabled = False Then
            m_sScanner.DataEventEnabled = True
        End If

        If m_sScanner.DeviceEnabled <> blnEnabled Then
            m_sScanner.DeviceEnabled = blnEnabled
        End If

    End Sub

#End Region

#Region "Public Properties"

    Public Overrides Property DeviceEnabled() As Boolean
        Get
            Return m_sScanner.DeviceEnabled
        End Get
        Set(ByVal blnEnabled As Boolean)

            Try
                m_sScanner.DeviceEnabled = blnEnabled
            Catch ex As Exception

            End Try

            ' Labels read but not yet delivered are dropped, so a scan made just before disabling
            ' is never raised afterward.
            If Not blnEnabled Then
                SyncLock m_qScanData
                    m_qScanData.Clear()
                End SyncLock
            End If

        End Set
    End Property

#End Region

#Region "Private Variables"

    Private WithEvents m_sScanner As Microsoft.PointOfService.Scanner

    Private m_blnDisposed As Boolean
    Private m_qScanData As New Queue(Of String)
    Private m_areScanDataAvailable As Threading.AutoResetEvent
    Private WithEvents m_telEvents As New ThreadedEventLoop

#End Region

#Region "Private Methods"

    Private Sub m_sScanner_DataEvent(sender As Object, e As DataEventArgs) Handles m_sScanner.DataEvent

        Dim strScanData As String

        ' ASCII decoding turns any byte above 127 into a question mark.
        If m_sScanner.DecodeData = True Then
            strScanData = System.Text.Encoding.ASCII.GetString(m_sScanner.ScanDataLabel)
        Else
            strScanData = System.Text.Encoding.ASCII.GetString(m_sScanner.ScanData)
        End If

        SyncLock m_qScanData
            m_qScanData.Enqueue(strScanData)
        End SyncLock

        m_areScanDataAvailable.Set()

        m_sScanner.DataEventEnabled = True

    End Sub

    Private Sub m_telEvents_Triggered(sender As Object, e As ThreadedEventLoop.TriggeredEventArgs) Handles m_telEvents.Triggered

        ' Each label is dequeued under the lock, but BarcodeScanned is raised outside it, so
        ' handlers never block DataEvent. Several Set calls can collapse into one wake, so the
        ' loop drains everything: two labels queued before one trigger still raise two events.
        If e.Trigger Is m_areScanDataAvailable Then
            Dim strScanData As String

            Do
                strScanData = Nothing
                SyncLock m_qScanData
                    If m_qScanData.Count > 0 Then
                        strScanData = m_qScanData.Dequeue()
                    End If
                End SyncLock

                If Not strScanData Is Nothing Then
                    OnBarcodeScanned(strScanData)
                End If
            Loop Until strScanData Is Nothing
        End If

    End Sub

#End Region

#Region "IDisposable Support"

    Protected Overridable Sub Dispose(disposing As Boolean)

        If Not m_blnDisposed Then
            If disposing Then

                ' Stopping the loop first ends deliveries before the device is released.
                Try
                    m_telEvents.Dispose()
                    m_telEvents = Nothing
                Catch ex As Exception

                End Try

                Try
                    If Not m_sScanner Is Nothing Then
                        If m_sScanner.Claimed = True Then
                            m_sScanner.DeviceEnabled = False
                            m_sScanner.Release()
                        End If
                        m_sScanner.Close()
                        m_sScanner = Nothing
                    End If
                Catch ex As Exception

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

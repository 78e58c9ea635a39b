' Owns the till's point-of-sale peripherals as shared state: two barcode scanners, a scale, a cash
' drawer, a line display, two receipt printers and a serial or TCP receipt sender. Load builds the
' PosExplorer and then creates each device from its Settings string. An empty string means none;
' "Simulator", "Internal Serial Driver" and "Windows Printer Raw" pick built-in drivers; any other
' value is treated as an OPOS device. Load then starts a background thread that every two seconds
' recreates a missing scanner or scale and passes the remembered enabled flag to live scanners.
' Unload stops that thread before disposing the devices in the order they were opened. The
' WatchdogCheck methods share one lock so two threads do not rebuild a device at once, and scanner
' and scale events are forwarded to ScanReceiver and to the WeightObtained event.
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Threading
Imports System.Windows.Forms
Imports GalneVan.modTextCompositing
Imports Microsoft.PointOfService
Imports Valtatia.Logging
Imports System.Runtime.InteropServices
Imports Valtatia.LoyaltyAppApi.Model

Public Class clsPosHardware

    'Opos POS Devices
    Private Shared m_peExplorer As PosExplorer
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below follow whichever scanner object is
    ''' currently assigned. When the watchdog replaces a lost scanner with a new instance, the new
    ''' object's BarcodeScanned event is wired without any extra code.
    ''' </summary>
    Private Shared WithEvents m_sScanner1 As clsScanner
    ''' <summary>
    ''' Optional second scanner. Its events go through the same ScanReceiver path as scanner #1, so
    ''' both scanners feed one scan stream.
    ''' </summary>
    Private Shared WithEvents m_sScanner2 As clsScanner
    ''' <summary>
    ''' Also WithEvents, so a scale rebuilt by the watchdog is automatically reconnected to
    ''' m_sScale_WeightObtained and weights keep reaching the WeightObtained event.
    ''' </summary>
    Private Shared WithEvents m_sScale As clsScale
    Private Shared WithEvents m_cdCashDrawer As clsCashDrawer

    'Printing Devices
    Private Shared m_pPrinter1 As clsPrinter
    ''' <summary>
    ''' Optional second receipt printer. ReceiptPrinter2Available reports whether it exists, and its
    ''' width properties fall back to 42 when it does not.
    ''' </summary>
    Private Shared m_pPrinter2 As clsPrinter
    ''' <summary>
    ''' Created only when SerialReceiptEnabled is set, and replaced on every OpenSerialReceiptDevice
    ''' call.
    ''' </summary>
    Private Shared m_crCameraReceipt As CameraReceipt

    'Line Display
    Private Shared m_ldLineDisplay As clsLineDisplay

    'PosHardware Events
    Friend Shared Event WeightObtained(ByVal e As modPosEventArgs.ScaleEventArgs)


    ''' <summary>
    ''' The desired scanner state, kept apart from the device objects. A scanner created later by
    ''' the watchdog therefore still receives it through OnWatchdog, even if no scanner existed when
    ''' ScannerEnabled was set.
    ''' </summary>
    Private Shared m_blnScannerEnabled As Boolean
    Private Shared m_blnLastScaleTimeoutValue As Boolean = True
    ''' <summary>
    ''' Compared against 10 in ScaleReady; while it stays below 10 the scale is reported ready
    ''' whenever a scale object exists.
    ''' </summary>
    Private Shared m_intScaleTimeoutCount As Integer = 0


    ''' <summary>
    ''' The background thread running DeviceMonitorThread. StartWatchdog creates it only when there
    ''' is none or the previous one has ended.
    ''' </summary>
    Private Shared m_tWatchdogThread As System.Threading.Thread
    Private Shared ms_mreWatchdogExit As ManualResetEvent 'Used to signal watchdog that it needs to exit and process is terminating
    Private Shared ms_mreWatchdogExited As ManualResetEvent 'Set by the watchdog once it has exited

    'POS Hardware Settings
    Private Shared m_intPrinterWidthChars1 As Integer
    ''' <summary>
    ''' Captured while the printer is open during creation, so the width properties can answer even
    ''' after auto-close has shut the device again.
    ''' </summary>
    Private Shared m_intPrinterWidthPixels1 As Integer
    Private Shared m_intPrinterWidthChars2 As Integer
    Private Shared m_intPrinterWidthPixels2 As Integer

    'Class Settings
    Private Shared m_objSyncObject As New Object()


#Region "Public Properties"
    ''' <summary>
    ''' Falls back to 42 columns when printer #1 was never created or was discarded after an error.
    ''' Once the printer exists, the value cached at open time is returned, even if the device is
    ''' currently closed by auto-close.
    ''' </summary>
    Public Shared ReadOnly Property PrinterWidthChars1 As Integer
        Get
            If m_pPrinter1 IsNot Nothing Then
                Return m_intPrinterWidthChars1
            Else
                Return 42
            End If
        End Get
    End Property


    ''' <summary>
    ''' Uses the same 42 fallback as the character width whenever printer #1 is absent.
    ''' </summary>
    Public Shared ReadOnly Property PrinterWidthPixels1 As Integer
        Get
            If m_pPrinter1 IsNot Nothing Then
                Return m_intPrinterWidthPixels1
            Else
                Return 42
            End If
        End Get
    End Property
    ''' <summary>
    ''' Same rule as printer #1: 42 columns when printer #2 is absent, otherwise the width cached
    ''' when printer #2 was opened.
    ''' </summary>
    Public Shared ReadOnly Property PrinterWidthChars2 As Integer
        Get
            If m_pPrinter2 IsNot Nothing Then
                Return m_intPrinterWidthChars2
            Else
                Return 42
            End If
        End Get
    End Property

    ''' <summary>
    ''' Same 42 fallback as the other width properties, applied to printer #2.
    ''' </summary>
    Public Shared ReadOnly Property PrinterWidthPixels2 As Integer
        Get
            If m_pPrinter2 IsNot Nothing Then
                Return m_intPrinterWidthPixels2
            Else
                Return 42
            End If
        End Get
    End Property

    ''' <summary>
    ''' Setting this pushes the flag to whichever scanners currently exist. The watchdog keeps
    ''' applying the stored flag later through OnWatchdog, so a scanner that was missing or failed
    ''' here still ends up in the requested state.
    ''' </summary>
    Public Shared Property ScannerEnabled As Boolean
        Get
            Return m_blnScannerEnabled
        End Get
        Set(ByVal value As Boolean)
            Using cPerformance As New modPerformance.TraceObject

                Try
                    ' Stored before either device is touched, so the requested state survives a
                    ' scanner that throws or does not exist. Exceptions from the devices are
                    ' discarded by the catch below.
                    m_blnScannerEnabled = value
                    If m_sScanner1 IsNot Nothing Then
                        m_sScanner1.DeviceEnabled = value
                    End If
                    If m_sScanner2 IsNot Nothing Then
                        m_sScanner2.DeviceEnabled = value
                    End If
                Catch ex As Exception
                    'ignore
                End Try
            End Using
        End Set
    End Property

    ''' <summary>
    ''' True only when a scale object exists and the timeout counter is below 10. For example, a
    ''' count of 9 with a scale present reports ready, while a count of 10 reports not ready.
    ''' </summary>
    Public Shared ReadOnly Property ScaleReady As Boolean
        Get
            Return m_sScale IsNot Nothing AndAlso m_intScaleTimeoutCount < 10
        End Get
    End Property

    ''' <summary>
    ''' Lets callers decide whether to send a copy to the second printer without touching the
    ''' private field.
    ''' </summary>
    Public Shared ReadOnly Property ReceiptPrinter2Available As Boolean
        Get
            Return m_pPrinter2 IsNot Nothing
        End Get
    End Property
#End Region

#Region "Public Functions"

    ''' <summary>
    ''' Startup sequence. The explorer must exist before any OPOS-backed device is opened, and the
    ''' watchdog is started last so it does not race the initial open of each device.
    ''' </summary>
    Public Shared Sub Load()
        Using cPerformance As New modPerformance.TraceObject
            ' Must run first, because every OPOS branch in the Open methods needs m_peExplorer.
            ' When Initialize leaves it as Nothing, those settings simply produce no device.
            Initialize()

            'Devices
            OpenScanner1Device()
            OpenScanner2Device()
            OpenScaleDevice()
            OpenCashDrawerDevice()
            OpenLineDisplayDevice()
            OpenReceiptPrinterDevice1()
            OpenReceiptPrinterDevice2()
            ' The receipt sender is opened last. Its errors are swallowed silently, unlike the
            ' other devices, which are logged.
            OpenSerialReceiptDevice()

            'Start Watchdog Checks
            StartWatchdog()
        End Using
    End Sub
    ''' <summary>
    ''' Stops the watchdog first so it cannot recreate a scanner or scale between that device being
    ''' closed and the method returning. It then closes the devices in load order and drops the
    ''' explorer last, since the OPOS-backed objects were built from it.
    ''' </summary>
    Public Shared Sub Unload()
        Using cPerformance As New modPerformance.TraceObject
            StopWatchdog()

            'Devices
            CloseScanner1Device()
            CloseScanner2Device()
            CloseScaleDevice()
            CloseCashDrawerDevice()
            CloseLineDisplayDevice()
            CloseReceiptPrinterDevice1()
            CloseReceiptPrinterDevice2()
            CloseSerialReceiptDevice()
            Uninitialize()
        End Using
    End Sub
    ''' <summary>
    ''' Safe to call again while the watchdog is running: a live thread is left alone and no second
    ''' monitor is started.
    ''' </summary>
    Public Shared Sub StartWatchdog()
        If m_tWatchdogThread Is Nothing OrElse Not m_tWatchdogThread.IsAlive Then
            ' A fresh pair of events is created on each start, because StopWatchdog disposes the
            ' previous pair and clears the fields.
            ms_mreWatchdogExit = New ManualResetEvent(False)
            ms_mreWatchdogExited = New ManualResetEvent(False)
            m_tWatchdogThread = New System.Threading.Thread(AddressOf DeviceMonitorThread)
            m_tWatchdogThread.Start()
        End If
    End Sub
    ''' <summary>
    ''' Signals the monitor thread to leave its wait loop, waits for it to confirm, then aborts and
    ''' releases the events. If no live thread exists, nothing happens and the events are left as
    ''' they are.
    ''' </summary>
    Public Shared Sub StopWatchdog()
        If m_tWatchdogThread IsNot Nothing AndAlso m_tWatchdogThread.IsAlive Then
            ms_mreWatchdogExit.Set()
            ' Waits at most 10 seconds for the thread's Finally block to set this event. That
            ' normally takes up to one 2-second poll plus the duration of any check in progress.
            ms_mreWatchdogExited.WaitOne(10000)
            ' Abort follows whether or not the wait above succeeded, so a thread stuck inside a
            ' device call is still interrupted.
            m_tWatchdogThread.Abort()
            m_tWatchdogThread = Nothing
            ms_mreWatchdogExit.Dispose()
            ms_mreWatchdogExit = Nothing
            ms_mreWatchdogExited.Dispose()
            ms_mreWatchdogExited = Nothing
        End If
    End Sub
    ''' <summary>
    ''' PosExplorer enumerates the installed POS for .NET and OPOS devices, and Refresh reloads that
    ''' list. Any failure leaves m_peExplorer as Nothing, which the Open and watchdog methods treat
    ''' as "no OPOS devices" rather than as an error.
    ''' </summary>
    Public Shared Sub Initialize()
        Using cPerformance As New modPerformance.TraceObject
            Try
                m_peExplorer = New PosExplorer
                m_peExplorer.Refresh()
            Catch
                m_peExplorer = Nothing
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Only clears the reference. Devices built from the explorer must already have been closed,
    ''' which Unload ensures by calling this last.
    ''' </summary>
    Public Shared Sub Uninitialize()
        Using cPerformance As New modPerformance.TraceObject
            If m_peExplorer IsNot Nothing Then
                m_peExplorer = Nothing
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Maps the scanner #1 setting to a driver: empty means none, "Internal Serial Driver" builds a
    ''' serial scanner from the Scanner1 port settings, "Simulator" builds a simulator, and any
    ''' other text is used as an OPOS device name.
    ''' </summary>
    Public Shared Sub OpenScanner1Device()
        Using cPerformance As New modPerformance.TraceObject
            Try


                ' An empty setting means no scanner is configured, and the field is left exactly
                ' as it was.
                If String.IsNullOrEmpty(Settings.DeviceScanner1) Then
                    'Do Nothing
                ElseIf Settings.DeviceScanner1 = "Internal Serial Driver" Then
                    m_sScanner1 = New clsScannerSerial(Settings.Scanner1ComPort, Settings.Scanner1BaudRate, Settings.Scanner1Parity, Settings.Scanner1DataBits, Settings.Scanner1StopBits, Settings.Scanner1XonXoff, Settings.Scanner1RtsCts, Settings.Scanner1DsrDtr, Settings.Scanner1Terminator)
                ElseIf Settings.DeviceScanner1 = "Simulator" Then
                    m_sScanner1 = New clsScannerSimulator()
                Else
                    If m_peExplorer IsNot Nothing Then
                        ' Any setting that is not one of the built-in names is passed as the OPOS
                        ' device name. Without an explorer, no scanner is created.
                        m_sScanner1 = New clsScannerOpos(m_peExplorer, Settings.DeviceScanner1)
                    Else
                        m_sScanner1 = Nothing
                    End If
                End If
            Catch ex As Exception
                ' The error is recorded on the trace object and in the log, and the field is
                ' cleared. The watchdog then tries to rebuild the scanner from the same settings
                ' on its next pass.
                cPerformance.Exception(ex)

                m_sScanner1 = Nothing
                Log.LogError("Error opening scanner #1 device.", ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Releases scanner #1 during Unload. Errors are recorded on the trace object and never
    ''' rethrown, so Unload continues with the next device.
    ''' </summary>
    Private Shared Sub CloseScanner1Device()
        Using cPerformance As New modPerformance.TraceObject
            Try
                If m_sScanner1 IsNot Nothing Then

                    ' Disposal is conditional because a scanner implementation need not be
                    ' disposable. If Dispose throws, the next line is skipped and the field keeps
                    ' its reference.
                    If TypeOf (m_sScanner1) Is IDisposable Then DirectCast(m_sScanner1, IDisposable).Dispose()
                    m_sScanner1 = Nothing
                End If
            Catch ex As Exception
                cPerformance.Exception(ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Same selection rules as scanner #1, applied to the Scanner2 settings and the m_sScanner2
    ''' field.
    ''' </summary>
    Public Shared Sub OpenScanner2Device()
        Using cPerformance As New modPerformance.TraceObject
            Try


                ' An empty DeviceScanner2 leaves the second scanner unconfigured, which is the
                ' common single-scanner setup.
                If String.IsNullOrEmpty(Settings.DeviceScanner2) Then
                    'Do Nothing
                ElseIf Settings.DeviceScanner2 = "Internal Serial Driver" Then
                    m_sScanner2 = New clsScannerSerial(Settings.Scanner2ComPort, Settings.Scanner2BaudRate, Settings.Scanner2Parity, Settings.Scanner2DataBits, Settings.Scanner2StopBits, Settings.Scanner2XonXoff, Settings.Scanner2RtsCts, Settings.Scanner2DsrDtr, Settings.Scanner2Terminator)
                ElseIf Settings.DeviceScanner2 = "Simulator" Then
                    m_sScanner2 = New clsScannerSimulator()
                Else
                    If m_peExplorer IsNot Nothing Then
                        m_sScanner2 = New clsScannerOpos(m_peExplorer, Settings.DeviceScanner2)
                    Else
                        m_sScanner2 = Nothing
                    End If
                End If
            Catch ex As Exception
                cPerformance.Exception(ex)

                m_sScanner2 = Nothing
                Log.LogError("Error opening scanner #2 device.", ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Releases scanner #2 with the same conditional dispose and error handling as scanner #1.
    ''' </summary>
    Private Shared Sub CloseScanner2Device()
        Using cPerformance As New modPerformance.TraceObject
            Try
                If m_sScanner2 IsNot Nothing Then

                    If TypeOf (m_sScanner2) Is IDisposable Then DirectCast(m_sScanner2, IDisposable).Dispose()
                    m_sScanner2 = Nothing
                End If
            Catch ex As Exception
                cPerformance.Exception(ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Chooses the scale driver from DeviceScale: "Simulator", "Internal Serial Driver" with its
    ''' leading, trailing and enquire settings, a protocol-specific serial driver with its own port
    ''' settings, or otherwise an OPOS scale named by the setting.
    ''' </summary>
    Public Shared Sub OpenScaleDevice()
        Using cPerformance As New modPerformance.TraceObject
            Try
                If String.IsNullOrEmpty(Settings.DeviceScale) Then
                    'Do Nothing
                ElseIf Settings.DeviceScale = "Simulator" Then
                    m_sScale = New clsScaleSimulator()
                ElseIf Settings.DeviceScale = "Internal Serial Driver" Then
                    m_sScale = New clsScaleSerial(Settings.ScaleComPort, Settings.ScaleBaudRate, Settings.ScaleParity, Settings.ScaleDataBits, Settings.ScaleStopBits, Settings.ScaleXonXoff, Settings.ScaleRtsCts, Settings.ScaleDsrDtr, Settings.ScaleLeading, Settings.ScaleTrailing, Settings.ScaleEnquire)
                ElseIf Settings.DeviceScale = "Evvazo ICL" Then
                    m_sScale = New clsScaleEvvazoIclActual(Settings.ScaleEvvazoIclActualComPort, Settings.ScaleEvvazoIclActualBaudRate, Settings.ScaleEvvazoIclActualParity, Settings.ScaleEvvazoIclActualDataBits, Settings.ScaleEvvazoIclActualStopBits, Settings.ScaleEvvazoIclActualXonXoff, Settings.ScaleEvvazoIclActualRtsCts, Settings.ScaleEvvazoIclActualDsrDtr, Settings.ScaleEvvazoIclActualProtocol)
                Else
                    If m_peExplorer IsNot Nothing Then
                        ' Any other DeviceScale value is treated as an OPOS logical device name,
                        ' and nothing is created when no explorer is available.
                        m_sScale = New clsScaleOpos(m_peExplorer, Settings.DeviceScale)
                    Else
                        m_sScale = Nothing
                    End If
                End If
            Catch ex As Exception
                cPerformance.Exception(ex)

                ' A failed scale is cleared and logged, so ScaleReady reports False until the
                ' watchdog manages to recreate it.
                m_sScale = Nothing
                Log.LogError("Error opening scale device.", ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Disposes the scale if it supports IDisposable and clears the field. Errors only go to the
    ''' trace object.
    ''' </summary>
    Private Shared Sub CloseScaleDevice()
        Using cPerformance As New modPerformance.TraceObject
            Try
                If m_sScale IsNot Nothing Then

                    If TypeOf (m_sScale) Is IDisposable Then DirectCast(m_sScale, IDisposable).Dispose()
                    m_sScale = Nothing
                End If
            Catch ex As Exception
                cPerformance.Exception(ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Selects the cash drawer driver. The serial driver takes a pin and on/off pulse times, the
    ''' raw Windows printer driver sends its kick through a named printer, and the OPOS drawer is
    ''' built from the explorer alone, without a device name from the settings.
    ''' </summary>
    Public Shared Sub OpenCashDrawerDevice()
        Using cPerformance As New modPerformance.TraceObject
            Try
                If String.IsNullOrEmpty(Settings.DeviceCashDrawer) Then
                    'Do Nothing
                ElseIf Settings.DeviceCashDrawer = "Simulator" Then
                    m_cdCashDrawer = New clsCashDrawerSimulator()
                ElseIf Settings.DeviceCashDrawer = "Internal Serial Driver" Then
                    m_cdCashDrawer = New clsCashDrawerSerial(Settings.SerialCashDrawerComPort, Settings.SerialCashDrawerBaudRate, Settings.SerialCashDrawerParity, Settings.SerialCashDrawerDataBits, Settings.SerialCashDrawerStopBits, Settings.SerialCashDrawerRtsCts, Settings.SerialCashDrawerDsrDtr, Settings.SerialCashDrawerXonXoff, _
                                                             Settings.SerialCashDrawerPin, Settings.SerialCashDrawerOnTime, Settings.SerialCashDrawerOffTime)
                ElseIf Settings.DeviceCashDrawer = "Windows Printer Raw" Then
                    m_cdCashDrawer = New clsCashDrawerWindowsRaw(Settings.WindowsCashDrawRawName, Settings.WindowsCashDrawerRawPin, Settings.WindowsCashDrawerRawOnTime, Settings.WindowsCashDrawerRawOffTime)
                Else
                    If m_peExplorer IsNot Nothing Then
                        m_cdCashDrawer = New clsCashDrawerOpos(m_peExplorer)
                    Else
                        m_cdCashDrawer = Nothing
                    End If
                End If
                ' With auto-close off, the drawer connection stays open for the whole session, and
                ' KickCashDrawer only pops it.
                If m_cdCashDrawer IsNot Nothing AndAlso Not Settings.DeviceCashDrawerAutoClose Then 'Initial open for auto closing is handled in Pop functions
                    m_cdCashDrawer.Open()
                End If

            Catch ex As Exception
                cPerformance.Exception(ex)

                ' Any failure, including in Open, discards the drawer. KickCashDrawer then returns
                ' False, because DeviceCashDrawer is still non-empty.
                m_cdCashDrawer = Nothing
                Log.LogError("Error opening cash drawer device.", ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Disposes the cash drawer if it is disposable and clears the field. Exceptions are recorded
    ''' on the trace object only.
    ''' </summary>
    Private Shared Sub CloseCashDrawerDevice()
        Using cPerformance As New modPerformance.TraceObject
            Try
                If m_cdCashDrawer IsNot Nothing Then

                    If TypeOf (m_cdCashDrawer) Is IDisposable Then DirectCast(m_cdCashDrawer, IDisposable).Dispose()
                    m_cdCashDrawer = Nothing
                End If
            Catch ex As Exception
                cPerformance.Exception(ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' The built-in names are checked before emptiness, so an empty setting falls to the Else
    ''' branch, where the IsNullOrEmpty test yields no display. The serial and OPOS displays are
    ''' built without any settings passed in here.
    ''' </summary>
    Public Shared Sub OpenLineDisplayDevice()
        Using cPerformance As New modPerformance.TraceObject
            Try

                If Settings.DeviceLineDisplay = "Internal Serial Driver" Then
                    m_ldLineDisplay = New clsLineDisplaySerial()
                ElseIf Settings.DeviceLineDisplay = "Simulator" Then
                    m_ldLineDisplay = New clsLineDisplaySimulator()
                Else
                    If Not String.IsNullOrEmpty(Settings.DeviceLineDisplay) AndAlso m_peExplorer IsNot Nothing Then
                        m_ldLineDisplay = New clsLineDisplayOpos(m_peExplorer)
                    Else
                        m_ldLineDisplay = Nothing
                    End If
                End If

            Catch ex As Exception
                cPerformance.Exception(ex)

                m_ldLineDisplay = Nothing
                ' The display is cleared after a failure. Each Display method then retries
                ' creating it through WatchdogCheckLineDisplay before drawing.
                Log.LogError("Error opening line display device.", ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Disposes the line display if it is disposable and clears the field. The next Display call
    ''' would try to recreate it.
    ''' </summary>
    Private Shared Sub CloseLineDisplayDevice()
        Using cPerformance As New modPerformance.TraceObject
            Try
                If m_ldLineDisplay IsNot Nothing Then

                    If TypeOf (m_ldLineDisplay) Is IDisposable Then DirectCast(m_ldLineDisplay, IDisposable).Dispose()
                    m_ldLineDisplay = Nothing
                End If
            Catch ex As Exception
                cPerformance.Exception(ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Creates printer #1 from DevicePrinter. "Internal Serial Driver" and "Windows Printer Raw"
    ''' take widths, cut dots and language from the settings, two simulator variants are available,
    ''' and any other value names an OPOS printer.
    ''' </summary>
    Public Shared Sub OpenReceiptPrinterDevice1()
        Using cPerformance As New modPerformance.TraceObject
            Try


                If String.IsNullOrEmpty(Settings.DevicePrinter) Then
                    'Do Nothing
                ElseIf Settings.DevicePrinter = "Internal Serial Driver" Then
                    m_pPrinter1 = New clsPrinterSerial(Settings.SerialPrinter1ComPort, Settings.SerialPrinter1BaudRate, Settings.SerialPrinter1Parity, Settings.SerialPrinter1DataBits, Settings.SerialPrinter1StopBits, Settings.SerialPrinter1XonXoff, Settings.SerialPrinter1RtsCts, Settings.SerialPrinter1DsrDtr, Settings.SerialPrinter1CommsMethod, Settings.SerialPrinter1Width, Settings.SerialPrinter1WidthPixels, Settings.SerialPrinter1CutDots, Settings.SerialPrinter1Language)
                ElseIf Settings.DevicePrinter = "Windows Printer Raw" Then
                    m_pPrinter1 = New clsPrinterWindowsRaw(Settings.WindowsPrinterRaw1Name, Settings.WindowsPrinterRaw1Width, Settings.WindowsPrinterRaw1CutDots, Settings.WindowsPrinterRaw1Language)
                ElseIf Settings.DevicePrinter = "Simulator 1" Then
                    m_pPrinter1 = New clsPrinterSimulator1()
                ElseIf Settings.DevicePrinter = "Simulator 2" Then
                    m_pPrinter1 = New clsPrinterSimulator2()
                Else
                    If m_peExplorer IsNot Nothing Then
                        m_pPrinter1 = New clsPrinterOpos(m_peExplorer, Settings.DevicePrinter)
                    Else
                        m_pPrinter1 = Nothing
                    End If


                End If

                If m_pPrinter1 IsNot Nothing Then
                    ' The printer is opened here even when auto-close is on, because WidthChars
                    ' and WidthPixels are read from the open device and cached for the width
                    ' properties.
                    m_pPrinter1.Open()
                    m_intPrinterWidthChars1 = m_pPrinter1.WidthChars
                    m_intPrinterWidthPixels1 = m_pPrinter1.WidthPixels
                    ' With auto-close, the printer is closed straight away, and each print method
                    ' reopens it around the job.
                    If Settings.DevicePrinterAutoClose Then m_pPrinter1.Close()
                End If
            Catch ex As Exception
                cPerformance.Exception(ex)

                ' Any failure, including in Open, discards the printer, and the width properties
                ' then fall back to 42.
                m_pPrinter1 = Nothing
                Log.LogError("Error opening line printer #1 device.", ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Printer #2 follows the same creation, open and width-caching steps as printer #1, driven by
    ''' DevicePrinter2 and the Printer2 settings.
    ''' </summary>
    Public Shared Sub OpenReceiptPrinterDevice2()
        Using cPerformance As New modPerformance.TraceObject
            Try


                If String.IsNullOrEmpty(Settings.DevicePrinter2) Then
                    'Do Nothing
                ElseIf Settings.DevicePrinter2 = "Internal Serial Driver" Then
                    m_pPrinter2 = New clsPrinterSerial(Settings.SerialPrinter2ComPort, Settings.SerialPrinter2BaudRate, Settings.SerialPrinter2Parity, Settings.SerialPrinter2DataBits, Settings.SerialPrinter2StopBits, Settings.SerialPrinter2XonXoff, Settings.SerialPrinter2RtsCts, Settings.SerialPrinter2DsrDtr, Settings.SerialPrinter2CommsMethod, Settings.SerialPrinter2Width, Settings.SerialPrinter2WidthPixels, Settings.SerialPrinter2CutDots, Settings.SerialPrinter2Language)
                ElseIf Settings.DevicePrinter2 = "Windows Printer Raw" Then
                    m_pPrinter2 = New clsPrinterWindowsRaw(Settings.WindowsPrinterRaw2Name, Settings.WindowsPrinterRaw2Width, Settings.WindowsPrinterRaw2CutDots, Settings.WindowsPrinterRaw2Language)
                ElseIf Settings.DevicePrinter2 = "Simulator 1" Then
                    m_pPrinter2 = New clsPrinterSimulator1()
                ElseIf Settings.DevicePrinter2 = "Simulator 2" Then
                    m_pPrinter2 = New clsPrinterSimulator2()
                Else
                    If m_peExplorer IsNot Nothing Then
                        m_pPrinter2 = New clsPrinterOpos(m_peExplorer, Settings.DevicePrinter2)
                    Else
                        m_pPrinter2 = Nothing
                    End If


                End If

                If m_pPrinter2 IsNot Nothing Then
                    m_pPrinter2.Open()
                    m_intPrinterWidthChars2 = m_pPrinter2.WidthChars
                    m_intPrinterWidthPixels2 = m_pPrinter2.WidthPixels
                    ' Uses the same DevicePrinterAutoClose flag as printer #1; the second printer
                    ' has no separate setting.
                    If Settings.DevicePrinterAutoClose Then m_pPrinter2.Close()
                End If
            Catch ex As Exception
                cPerformance.Exception(ex)

                m_pPrinter2 = Nothing
                Log.LogError("Error opening line printer #2 device.", ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Disposes printer #1 if it is disposable and clears the field, which makes PrinterWidthChars1
    ''' fall back to 42.
    ''' </summary>
    Private Shared Sub CloseReceiptPrinterDevice1()
        Using cPerformance As New modPerformance.TraceObject
            Try
                If m_pPrinter1 IsNot Nothing Then
                    If TypeOf (m_pPrinter1) Is IDisposable Then DirectCast(m_pPrinter1, IDisposable).Dispose()
                    m_pPrinter1 = Nothing
                End If
            Catch ex As Exception
                cPerformance.Exception(ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Disposes printer #2 and clears it, so ReceiptPrinter2Available becomes False.
    ''' </summary>
    Private Shared Sub CloseReceiptPrinterDevice2()
        Using cPerformance As New modPerformance.TraceObject
            Try
                If m_pPrinter2 IsNot Nothing Then
                    If TypeOf (m_pPrinter2) Is IDisposable Then DirectCast(m_pPrinter2, IDisposable).Dispose()
                    m_pPrinter2 = Nothing
                End If
            Catch ex As Exception
                cPerformance.Exception(ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Acts as a reopen: any existing sender is closed first, and a new one is created only when
    ''' enabled. Serial and TCP are the only methods handled here, so other values leave no sender.
    ''' Every exception is discarded without logging, and a sender whose Open threw stays assigned.
    ''' </summary>
    Public Shared Sub OpenSerialReceiptDevice()
        CloseSerialReceiptDevice()
        Try
            ' If CloseSerialReceiptDevice could not clear the field because Close threw, this
            ' check skips creation, and the old sender stays in place.
            If m_crCameraReceipt Is Nothing AndAlso Settings.SerialReceiptEnabled Then
                Select Case Settings.SerialReceiptMethod
                    Case clsSettings.SerailReceiptMethodEnum.Serial
                        m_crCameraReceipt = New CameraReceiptSerial
                    Case clsSettings.SerailReceiptMethodEnum.TCP
                        m_crCameraReceipt = New CameraReceiptTcp
                End Select

                'After construct Open
                If m_crCameraReceipt IsNot Nothing Then
                    m_crCameraReceipt.Open()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Closes and forgets the sender. If Close throws, the field keeps its reference, and that
    ''' blocks OpenSerialReceiptDevice from creating a new one.
    ''' </summary>
    Public Shared Sub CloseSerialReceiptDevice()
        Try
            If m_crCameraReceipt IsNot Nothing Then
                m_crCameraReceipt.Close()
                m_crCameraReceipt = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Sends the receipt lines only when a sender exists. Errors are discarded, so the caller never
    ''' learns whether the send failed.
    ''' </summary>
    Public Shared Sub SerialReceiptPrint(lstReceipt As List(Of String))
        Try
            If m_crCameraReceipt IsNot Nothing Then
                m_crCameraReceipt.SendReceipt(lstReceipt)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Watchdog step for scanner #1, run under the shared lock. A missing scanner is rebuilt from
    ''' the current settings; a live scanner gets OnWatchdog with the remembered enabled flag. A
    ''' scanner rebuilt on one pass first receives that flag on the following pass, about 2 seconds
    ''' later on the monitor thread.
    ''' </summary>
    Private Shared Sub WatchdogCheckScanner1()
        ' The shared lock serialises this check with the other WatchdogCheck methods, which may
        ' run on the monitor thread and on caller threads.
        SyncLock m_objSyncObject
            Try
                ' An empty setting disables the check, so a scanner that was never configured is
                ' not created here.
                If Not String.IsNullOrEmpty(Settings.DeviceScanner1) Then
                    If m_sScanner1 Is Nothing Then
                        Try


                            If Settings.DeviceScanner1 = "Internal Serial Driver" Then
                                m_sScanner1 = New clsScannerSerial(Settings.Scanner1ComPort, Settings.Scanner1BaudRate, Settings.Scanner1Parity, Settings.Scanner1DataBits, Settings.Scanner1StopBits, Settings.Scanner1XonXoff, Settings.Scanner1RtsCts, Settings.Scanner1DsrDtr, Settings.Scanner1Terminator)
                            ElseIf Settings.DeviceScanner1 = "Simulator" Then
                                m_sScanner1 = New clsScannerSimulator()
                            Else
                                If m_peExplorer IsNot Nothing Then
                                    m_sScanner1 = New clsScannerOpos(m_peExplorer, Settings.DeviceScanner1)
                                Else
                                    m_sScanner1 = Nothing
                                End If
                            End If
                        Catch ex As Exception
                            ' A construction failure only clears the field, and nothing is logged.
                            ' A device that keeps failing is therefore retried silently on every
                            ' pass.
                            m_sScanner1 = Nothing
                        End Try
                    Else
                        m_sScanner1.OnWatchdog(m_blnScannerEnabled)
                    End If
                End If
            Catch yEx As ThreadAbortException
                Throw
            Catch ex As Exception
                ' ignore
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' Same rebuild-or-OnWatchdog step as scanner #1, using the Scanner2 settings.
    ''' </summary>
    Private Shared Sub WatchdogCheckScanner2()
        SyncLock m_objSyncObject
            Try
                If Not String.IsNullOrEmpty(Settings.DeviceScanner2) Then
                    If m_sScanner2 Is Nothing Then
                        Try


                            If Settings.DeviceScanner2 = "Internal Serial Driver" Then
                                m_sScanner2 = New clsScannerSerial(Settings.Scanner2ComPort, Settings.Scanner2BaudRate, Settings.Scanner2Parity, Settings.Scanner2DataBits, Settings.Scanner2StopBits, Settings.Scanner2XonXoff, Settings.Scanner2RtsCts, Settings.Scanner2DsrDtr, Settings.Scanner2Terminator)
                            ElseIf Settings.DeviceScanner2 = "Simulator" Then
                                m_sScanner2 = New clsScannerSimulator()
                            Else
                                If m_peExplorer IsNot Nothing Then
                                    m_sScanner2 = New clsScannerOpos(m_peExplorer, Settings.DeviceScanner2)
                                Else
                                    m_sScanner2 = Nothing
                                End If
                            End If
                        Catch ex As Exception
                            ' A failed rebuild of scanner #2 leaves it Nothing, and the next pass
                            ' tries again without logging anything.
                            m_sScanner2 = Nothing
                        End Try
                    Else
                        m_sScanner2.OnWatchdog(m_blnScannerEnabled)
                    End If
                End If
            Catch yEx As ThreadAbortException
                Throw
            Catch ex As Exception
                ' ignore
            End Try
        End SyncLock
    End Sub
    ''' <summary>
    ''' Only recreates a missing scale. Unlike the scanner checks, it does nothing to a scale that
    ''' already exists.
    ''' </summary>
    Private Shared Sub WatchdogCheckScale()
        SyncLock m_objSyncObject
            Try
                If Not String.IsNullOrEmpty(Settings.DeviceScale) Then
                    If m_sScale Is Nothing Then
                        Try


                            If String.IsNullOrEmpty(Settings.DeviceScale) Then
                                'Do Nothing
                            ElseIf Settings.DeviceScale = "Simulator" Then
                                m_sScale = New clsScaleSimulator()
                            ElseIf Settings.DeviceScale = "Internal Serial Driver" Then
                                m_sScale = New clsScaleSerial(Settings.ScaleComPort, Settings.ScaleBaudRate, Settings.ScaleParity, Settings.ScaleDataBits, Settings.ScaleStopBits, Settings.ScaleXonXoff, Settings.ScaleRtsCts, Settings.ScaleDsrDtr, Settings.ScaleLeading, Settings.ScaleTrailing, Settings.ScaleEnquire)
                            ElseIf Settings.DeviceScale = "Evvazo ICL" Then
                                m_sScale = New clsScaleEvvazoIclActual(Settings.ScaleEvvazoIclActualComPort, Settings.ScaleEvvazoIclActualBaudRate, Settings.ScaleEvvazoIclActualParity, Settings.ScaleEvvazoIclActualDataBits, Settings.ScaleEvvazoIclActualStopBits, Settings.ScaleEvvazoIclActualXonXoff, Settings.ScaleEvvazoIclActualRtsCts, Settings.ScaleEvvazoIclActualDsrDtr, Settings.ScaleEvvazoIclActualProtocol)
                            Else
                                If m_peExplorer IsNot Nothing Then
                                    m_sScale = New clsScaleOpos(m_peExplorer, Settings.DeviceScale)
                                Else
                                    m_sScale = Nothing
                                End If
                            End If
                        Catch ex As Exception
                            ' A scale that fails to construct stays absent, so ScaleReady remains
                            ' False until a later pass succeeds.
                            m_sScale = Nothing
                        End Try
                    End If
                End If
            Catch yEx As ThreadAbortException
                Throw
            Catch ex As Exception
                ' ignore
            End Try
        End SyncLock
    End Sub

    Private Shared Sub WatchdogCheckCashDrawer()
        SyncLock m_objSyncObject
            Try
                If Not String.IsNullOrEmpty(Settings.DeviceScale) Then
                    If m_cdCashDrawer Is Nothing Then

                        Try


                            If String.IsNullOrEmpty(Settings.DeviceScale) Then
                                'Do Nothing
                            ElseIf Settings.DeviceScale = "Simulator" Then
                                m_cdCashDrawer = New clsCashDrawerSimulator()
                            ElseIf Settings.DeviceCashDrawer = "Internal Serial Driver" Then
                                m_cdCashDrawer = New clsCashDrawerSerial(Settings.SerialCashDrawerComPort, Settings.SerialCashDrawerBaudRate, Settings.SerialCashDrawerParity, Settings.SerialCashDrawerDataBits, Settings.SerialCashDrawerStopBits, Settings.SerialCashDrawerRtsCts, Settings.SerialCashDrawerDsrDtr, Settings.SerialCashDrawerXonXoff, _
                                                                     Settings.SerialCashDrawerPin, Settings.SerialCashDrawerOnTime, Settings.SerialCashDrawerOffTime)
                            ElseIf Settings.DeviceCashDrawer = "Windows Printer Raw" Then
                                m_cdCashDrawer = New clsCashDrawerWindowsRaw(Settings.WindowsCashDrawRawName, Settings.WindowsCashDrawerRawPin, Settings.WindowsCashDrawerRawOnTime, Settings.WindowsCashDrawerRawOffTime)
                            Else
                                If m_peExplorer IsNot Nothing Then
                                    m_cdCashDrawer = New clsCashDrawerOpos(m_peExplorer)
                                Else
                                    m_cdCashDrawer = Nothing
                                End If
                            End If
                            If m_cdCashDrawer IsNot Nothing AndAlso Not Settings.DeviceCashDrawerAutoClose Then 'Initial open for auto closing is handled in Pop functions
                                m_cdCashDrawer.Open()
                            End If
                        Catch ex As Exception
                            m_cdCashDrawer = Nothing
                        End Try
                    End If
                End If
            Catch yEx As ThreadAbortException
                Throw
            Catch ex As Exception
                ' ignore
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' Called by every Display method before it draws, so a missing display is rebuilt on demand on
    ''' the caller's thread. Because it takes the shared lock, a caller may wait while the monitor
    ''' thread is inside another check. An existing display is not checked any further.
    ''' </summary>
    Private Shared Sub WatchdogCheckLineDisplay()
        SyncLock m_objSyncObject

            Using cPerformance As New modPerformance.TraceObject
                Try
                    If Not String.IsNullOrEmpty(Settings.DeviceLineDisplay) Then
                        If m_ldLineDisplay Is Nothing Then

                            Try
                                If Settings.DeviceLineDisplay = "Internal Serial Driver" Then
                                    m_ldLineDisplay = New clsLineDisplaySerial()
                                ElseIf Settings.DeviceLineDisplay = "Simulator" Then
                                    m_ldLineDisplay = New clsLineDisplaySimulator()
                                Else
                                    If m_peExplorer IsNot Nothing Then
                                        m_ldLineDisplay = New clsLineDisplayOpos(m_peExplorer)
                                    Else
                                        m_ldLineDisplay = Nothing
                                    End If
                                End If
                            Catch ex As Exception
                                ' On failure the display stays Nothing, and the calling Display
                                ' method then skips drawing.
                                m_ldLineDisplay = Nothing
                            End Try
                        End If
                    End If
                Catch yEx As ThreadAbortException
                    ' Lets an abort pass through here like the other checks, rather than being
                    ' swallowed as a display error.
                    Throw
                Catch ex As Exception
                    ' ignore
                End Try
            End Using
        End SyncLock
    End Sub
    ''' <summary>
    ''' Rebuilds a missing printer #1, then reopens it and recaches its widths exactly as
    ''' OpenReceiptPrinterDevice1 does. An existing printer is given its own Watchdog call instead.
    ''' </summary>
    Private Shared Sub WatchdogCheckPrinter1()
        SyncLock m_objSyncObject
            Try
                If Not String.IsNullOrEmpty(Settings.DevicePrinter) Then
                    If m_pPrinter1 Is Nothing Then
                        Try


                            If String.IsNullOrEmpty(Settings.DevicePrinter) Then
                                'Do Nothing
                            ElseIf Settings.DevicePrinter = "Internal Serial Driver" Then
                                m_pPrinter1 = New clsPrinterSerial(Settings.SerialPrinter1ComPort, Settings.SerialPrinter1BaudRate, Settings.SerialPrinter1Parity, Settings.SerialPrinter1DataBits, Settings.SerialPrinter1StopBits, Settings.SerialPrinter1XonXoff, Settings.SerialPrinter1RtsCts, Settings.SerialPrinter1DsrDtr, Settings.SerialPrinter1CommsMethod, Settings.SerialPrinter1Width, Settings.SerialPrinter1WidthPixels, Settings.SerialPrinter1CutDots, Settings.SerialPrinter1Language)
                            ElseIf Settings.DevicePrinter = "Windows Printer Raw" Then
                                m_pPrinter1 = New clsPrinterWindowsRaw(Settings.WindowsPrinterRaw1Name, Settings.WindowsPrinterRaw1Width, Settings.WindowsPrinterRaw1CutDots, Settings.WindowsPrinterRaw1Language)
                            ElseIf Settings.DevicePrinter = "Simulator 1" Then
                                m_pPrinter1 = New clsPrinterSimulator1()
                            ElseIf Settings.DevicePrinter = "Simulator 2" Then
                                m_pPrinter1 = New clsPrinterSimulator2()
                            Else
                                If m_peExplorer IsNot Nothing Then
                                    m_pPrinter1 = New clsPrinterOpos(m_peExplorer, Settings.DevicePrinter)
                                Else
                                    m_pPrinter1 = Nothing
                                End If
                            End If

                            If m_pPrinter1 IsNot Nothing Then
                                m_pPrinter1.Open()
                                m_intPrinterWidthChars1 = m_pPrinter1.WidthChars
                                m_intPrinterWidthPixels1 = m_pPrinter1.WidthPixels
                                If Settings.DevicePrinterAutoClose Then m_pPrinter1.Close()
                            End If

                        Catch ex As Exception
                            ' If Open or the width reads throw, the printer is dropped, and the
                            ' width properties return 42 because the field is Nothing.
                            m_pPrinter1 = Nothing
                        End Try
                    Else
                        ' A live printer handles its own health check through Watchdog. Any
                        ' exception from it is absorbed by the catch-all below.
                        m_pPrinter1.Watchdog()
                    End If
                End If
            Catch yEx As ThreadAbortException
                Throw
            Catch
                ' ignore
            End Try
        End SyncLock
    End Sub
    Private Shared Sub WatchdogCheckPrinter2()
        SyncLock m_objSyncObject
            Try
                If Not String.IsNullOrEmpty(Settings.DevicePrinter) Then
                    If m_pPrinter2 Is Nothing Then
                        Try


                            If String.IsNullOrEmpty(Settings.DevicePrinter2) Then
                                'Do Nothing
                            ElseIf Settings.DevicePrinter2 = "Internal Serial Driver" Then
                                m_pPrinter2 = New clsPrinterSerial(Settings.SerialPrinter2ComPort, Settings.SerialPrinter2BaudRate, Settings.SerialPrinter2Parity, Settings.SerialPrinter2DataBits, Settings.SerialPrinter2StopBits, Settings.SerialPrinter2XonXoff, Settings.SerialPrinter2RtsCts, Settings.SerialPrinter2DsrDtr, Settings.SerialPrinter2CommsMethod, Settings.SerialPrinter2Width, Settings.SerialPrinter2WidthPixels, Settings.SerialPrinter2CutDots, Settings.SerialPrinter2Language)
                            ElseIf Settings.DevicePrinter2 = "Windows Printer Raw" Then
                                m_pPrinter2 = New clsPrinterWindowsRaw(Settings.WindowsPrinterRaw2Name, Settings.WindowsPrinterRaw2Width, Settings.WindowsPrinterRaw2CutDots, Settings.WindowsPrinterRaw2Language)
                            ElseIf Settings.DevicePrinter = "Simulator 1" Then
                                m_pPrinter2 = New clsPrinterSimulator1()
                            ElseIf Settings.DevicePrinter = "Simulator 2" Then
                                m_pPrinter2 = New clsPrinterSimulator2()
                            Else
                                If m_peExplorer IsNot Nothing Then
                                    m_pPrinter2 = New clsPrinterOpos(m_peExplorer, Settings.DevicePrinter2)
                                Else
                                    m_pPrinter2 = Nothing
                                End If
                            End If

                        Catch ex As Exception
                            m_pPrinter2 = Nothing
                        End Try
                        If m_pPrinter2 IsNot Nothing Then
                            m_pPrinter2.Open()
                            m_intPrinterWidthChars2 = m_pPrinter2.WidthChars
                            m_intPrinterWidthPixels2 = m_pPrinter2.WidthPixels
                            If Settings.DevicePrinterAutoClose Then m_pPrinter2.Close()
                        End If
                    Else
                        m_pPrinter2.Watchdog()
                    End If
                End If
            Catch yEx As ThreadAbortException
                Throw
            Catch
                ' ignore
            End Try
        End SyncLock
    End Sub
    ''' <summary>
    ''' Body of the watchdog thread. Each 2-second timeout of the exit event runs the scanner #1,
    ''' scanner #2 and scale checks. When StopWatchdog sets the event, the wait returns True, the
    ''' While loop ends, and the Do condition confirms the exit. An exception escaping a check only
    ''' restarts the inner loop instead of ending the thread.
    ''' </summary>
    Private Shared Sub DeviceMonitorThread()
        Try
            Do
                Try
                    ' WaitOne(2000) returns False after 2 seconds with no signal, so the checks
                    ' run roughly every 2 seconds plus the time they take.
                    While Not ms_mreWatchdogExit.WaitOne(2000)
                        WatchdogCheckScanner1()
                        WatchdogCheckScanner2()
                        WatchdogCheckScale()
                    End While
                Catch yEx As ThreadAbortException
                    ' On abort, the Finally below still runs and signals ms_mreWatchdogExited.
                    Return
                Catch ex As Exception
                    ' ignore
                End Try
            Loop Until ms_mreWatchdogExit.WaitOne(0)
        Catch
            ' ignore
        Finally
            ' The field may already have been cleared by StopWatchdog, which does not wait for the
            ' thread again after calling Abort.
            If ms_mreWatchdogExited IsNot Nothing Then
                ms_mreWatchdogExited.Set()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Pops the drawer and reports success. It returns Pop's result when a drawer exists, True when
    ''' no drawer is configured at all, and False when one is configured but missing, or when any
    ''' step throws.
    ''' </summary>
    Public Shared Function KickCashDrawer() As Boolean
        Using cPerformance As New modPerformance.TraceObject
            Try

                If m_cdCashDrawer IsNot Nothing Then
                    ' With auto-close, the drawer is opened only for this pop. The Finally closes
                    ' it even if Pop throws, and it runs before Pop's result leaves the method.
                    If Settings.DeviceCashDrawerAutoClose Then m_cdCashDrawer.Open()
                    Try
                        Return m_cdCashDrawer.Pop()
                    Finally
                        If Settings.DeviceCashDrawerAutoClose Then m_cdCashDrawer.Close()
                    End Try
                Else
                    ' An empty DeviceCashDrawer counts as success. A configured drawer that failed
                    ' to open returns False, so the two cases can be told apart.
                    If String.IsNullOrEmpty(Settings.DeviceCashDrawer) Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            Catch ex As Exception
                cPerformance.Exception(ex)
                ' Exceptions, including one thrown by Close inside the Finally after a successful
                ' Pop, are recorded on the trace object and turned into False.
                Return False
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Does nothing when printer #1 is absent. With auto-close, the printer is opened just for this
    ''' bitmap and closed afterwards.
    ''' </summary>
    Public Shared Sub ReceiptPrint1Bitmap(ByVal bBitmap As Bitmap)
        If m_pPrinter1 IsNot Nothing Then
            If Settings.DevicePrinterAutoClose Then m_pPrinter1.Open()
            m_pPrinter1.PrintBitmap(bBitmap)
            If Settings.DevicePrinterAutoClose Then m_pPrinter1.Close()
        End If
    End Sub
    ''' <summary>
    ''' Same bitmap path for printer #2, using the shared auto-close flag.
    ''' </summary>
    Public Shared Sub ReceiptPrint2Bitmap(ByVal bBitmap As Bitmap)
        If m_pPrinter2 IsNot Nothing Then
            If Settings.DevicePrinterAutoClose Then m_pPrinter2.Open()
            m_pPrinter2.PrintBitmap(bBitmap)
            If Settings.DevicePrinterAutoClose Then m_pPrinter2.Close()
        End If
    End Sub


    ''' <summary>
    ''' Prints the receipt lines and the optional loyalty voucher on printer #1. The Try/Finally
    ''' closes an auto-closed printer even when Print throws, and the exception still propagates to
    ''' the caller.
    ''' </summary>
    Public Shared Sub ReceiptPrint1(lstReceipt As List(Of String), lavVoucher As LoyaltyAppVoucher)
        If m_pPrinter1 IsNot Nothing Then
            If Settings.DevicePrinterAutoClose Then m_pPrinter1.Open()
            Try
                m_pPrinter1.Print(lstReceipt, lavVoucher)
            Finally
                If Settings.DevicePrinterAutoClose Then m_pPrinter1.Close()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Prints the lines and voucher on printer #2, opening and closing it around the job when
    ''' auto-close is set. Nothing happens when the second printer is absent.
    ''' </summary>
    Public Shared Sub ReceiptPrint2(lstReceipt As List(Of String), lavVoucher As LoyaltyAppVoucher)
        If m_pPrinter2 IsNot Nothing Then
            If Settings.DevicePrinterAutoClose Then m_pPrinter2.Open()
            m_pPrinter2.Print(lstReceipt, lavVoucher)
            If Settings.DevicePrinterAutoClose Then m_pPrinter2.Close()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the display if it is missing, then clears it. Errors from ClearDisplay are ignored,
    ''' so this call never fails because of the display.
    ''' </summary>
    Public Shared Sub DisplayClear()
        Using cPerformance As New modPerformance.TraceObject
            WatchdogCheckLineDisplay()
            If m_ldLineDisplay IsNot Nothing Then
                Try
                    m_ldLineDisplay.ClearDisplay()
                Catch
                End Try

            End If
        End Using
    End Sub

    ''' <summary>
    ''' The buffer is sized to the display's own columns and rows, and the greeting is laid out from
    ''' the top centre. The display therefore receives a full screen composed for its size.
    ''' </summary>
    Public Shared Sub DisplayShowGreetingText(ByVal strText As String)
        Using cPerformance As New modPerformance.TraceObject
            WatchdogCheckLineDisplay()
            If m_ldLineDisplay IsNot Nothing Then
                Dim cbBuffer As New CompositingBuffer(m_ldLineDisplay.Columns, m_ldLineDisplay.Rows)
                cbBuffer.Composit(strText, CompositingTextAlign.TopCenter)
                m_ldLineDisplay.SetDisplay(cbBuffer)
            End If
        End Using
    End Sub


    ''' <summary>
    ''' Shows one sale line. The description is composed first with default alignment, then the
    ''' quantity, unit price and total pieces are placed bottom-right with DontTrim. The totals are
    ''' built before the display check, so they are computed even when no display exists.
    ''' </summary>
    Public Shared Sub DisplayShowProduct(decQuantity As Decimal, decWeight As Decimal, strDescription As String, decPricePerUnitIncTax As Decimal, blnWeightBased As Boolean, blnManualWeight As Boolean, blnManualPrice As Boolean, blnIsWeightCalculated As Boolean)
        Dim TotalsList = clsPosHardware.CompileProductTotals(decQuantity, decWeight, decPricePerUnitIncTax, blnWeightBased, blnManualWeight, blnManualPrice, blnIsWeightCalculated)
        ' Puts a one-space entry ahead of the four pieces returned by CompileProductTotals.
        TotalsList.Insert(0, " ")

        WatchdogCheckLineDisplay()
        If m_ldLineDisplay IsNot Nothing Then
            Dim cbBuffer As New CompositingBuffer(m_ldLineDisplay.Columns, m_ldLineDisplay.Rows)
            cbBuffer.Composit(strDescription)
            cbBuffer.Composit(TotalsList, CompositingTextAlign.BottomRight, CompositingFlags.DontTrim)
            m_ldLineDisplay.SetDisplay(cbBuffer)
        End If
    End Sub

    ''' <summary>
    ''' Shows a caption and an amount on the customer display, after recreating the display if it is
    ''' missing.
    ''' </summary>
    Public Shared Sub DisplayShowTotal(strText As String, decPrice As Decimal)
        Using cPerformance As New modPerformance.TraceObject
            WatchdogCheckLineDisplay()
            If m_ldLineDisplay IsNot Nothing Then
                Dim cbBuffer As New CompositingBuffer(m_ldLineDisplay.Columns, m_ldLineDisplay.Rows)
                cbBuffer.Composit(strText)
                ' DontTrim keeps the two leading spaces. For example, 12.5 becomes "  $12.50" in a
                ' dollar-currency culture and is placed bottom-right below the caption.
                cbBuffer.Composit("  " & decPrice.ToString("C2"), CompositingTextAlign.BottomRight, CompositingFlags.DontTrim)
                m_ldLineDisplay.SetDisplay(cbBuffer)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Always returns exactly four strings: the quantity or weight piece, an operator ("@" or "x"),
    ''' the unit price, and the line total. The branch chosen decides whether real values or dash
    ''' placeholders are shown.
    ''' </summary>
    Private Shared Function CompileProductTotals(decQuantity As Decimal, decWeight As Decimal, decPricePerUnitIncTax As Decimal, blnWeightBased As Boolean, blnManualWeight As Boolean, blnManualPrice As Boolean, blnIsWeightCalculated As Boolean) As List(Of String)
        'For Row1 we only should be passing Product Description
        Dim TotalsList As New List(Of String)
        Dim TotalPrice As Decimal
        ' Weight-based lines multiply the price by both weight and quantity, for example 10.00 ×
        ' 0.5 kg × 1 = 5.00. Unit lines ignore weight, for example 2.50 × 3 = 7.50.
        If blnWeightBased Then TotalPrice = decPricePerUnitIncTax * decWeight * decQuantity Else TotalPrice = decPricePerUnitIncTax * decQuantity

        ' Checked first, so a weight-based line that has both a manual price and a manual weight
        ' shows placeholders rather than the starred weight.
        If blnWeightBased AndAlso (blnManualPrice OrElse blnIsWeightCalculated) Then
            ' The dash placeholder matches the configured number of decimals. With
            ' WeightDecimalPlaces 3 it reads "-.---kg N", and with 0 it reads "-kg N".
            TotalsList.Add("-" & IIf(Config.WeightDecimalPlaces > 0, "." & New String("-"c, Config.WeightDecimalPlaces), "") & "kg N")
            TotalsList.Add("@")
            TotalsList.Add("$-.--/kg")
        ElseIf blnWeightBased AndAlso blnManualWeight Then
            ' The "*" after kg marks a manually entered weight. For example, 1.25 with 3 decimal
            ' places reads "1.250kg* N".
            TotalsList.Add(decWeight.ToString("N" & Config.WeightDecimalPlaces) & "kg* N")
            TotalsList.Add("@")
            TotalsList.Add(decPricePerUnitIncTax.ToString("C2") & "/kg")
        ElseIf blnWeightBased Then
            ' A scale weight with no manual flags. For example, 0.5 at 3 places reads "0.500kg N",
            ' followed by "@" and "$10.00/kg" under a dollar-currency culture.
            TotalsList.Add(decWeight.ToString("N" & Config.WeightDecimalPlaces) & "kg N")
            TotalsList.Add("@")
            TotalsList.Add(decPricePerUnitIncTax.ToString("C2") & "/kg")
        ElseIf Not blnWeightBased AndAlso (blnManualPrice OrElse blnIsWeightCalculated) Then
            ' The Decimal is converted to text on insertion, for example 3 becomes "3". The unit
            ' price is shown as a placeholder because it was entered manually or derived.
            TotalsList.Add(decQuantity)
            TotalsList.Add("x")
            TotalsList.Add("$-.--/ea")
        Else
            ' The ordinary unit-priced case. For example, 3 at 2.50 gives "3", "x", "$2.50/ea".
            TotalsList.Add(decQuantity)
            TotalsList.Add("x")
            TotalsList.Add(decPricePerUnitIncTax.ToString("C2") & "/ea")
        End If

        ' The total is always appended last, whichever branch ran, even when the unit price above
        ' was masked with dashes.
        TotalsList.Add(TotalPrice.ToString("C2"))

        Return TotalsList
    End Function


    ''' <summary>
    ''' Pass-through to the scale driver; it does nothing when no scale is present.
    ''' </summary>
    Public Shared Sub StartScale()
        If m_sScale IsNot Nothing Then
            m_sScale.StartScale()
        End If
    End Sub

    ''' <summary>
    ''' Pass-through that stops the scale driver; it does nothing when no scale is present.
    ''' </summary>
    Public Shared Sub StopScale()
        If m_sScale IsNot Nothing Then
            m_sScale.StopScale()
        End If
    End Sub
#End Region

#Region "Private Event Handlers"

    ''' <summary>
    ''' The scanner event supplies only the barcode text, so the symbology is passed as Unknown.
    ''' Both scanners feed the same ScanReceiver entry point.
    ''' </summary>
    Private Shared Sub m_sScanner1_BarcodeScanned(ByVal strBarcode As String) Handles m_sScanner1.BarcodeScanned
        ScanReceiver.SubmitScan(strBarcode, BarCodeSymbology.Unknown)
    End Sub
    ''' <summary>
    ''' Same routing as scanner #1, so downstream code does not know which scanner produced the
    ''' scan.
    ''' </summary>
    Private Shared Sub m_sScanner2_BarcodeScanned(ByVal strBarcode As String) Handles m_sScanner2.BarcodeScanned
        ScanReceiver.SubmitScan(strBarcode, BarCodeSymbology.Unknown)
    End Sub
    ''' <summary>
    ''' Wraps the raw weight in ScaleEventArgs and re-raises it as this class's shared event.
    ''' Listeners therefore do not need to follow scale objects that the watchdog replaces.
    ''' </summary>
    Private Shared Sub m_sScale_WeightObtained(ByVal decWeight As Decimal) Handles m_sScale.WeightObtained
        RaiseEvent WeightObtained(New modPosEventArgs.ScaleEventArgs(decWeight))

    End Sub

#End Region


End Class

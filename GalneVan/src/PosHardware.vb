' Keeps one shared instance of each point-of-sale peripheral: two barcode scanners, a scale, a
' cash drawer, two receipt printers, a serial or TCP receipt output and a customer line display.
' It also exposes static methods to open, use, supervise and close them. Load creates the POS for
' .NET explorer, opens every device from its configured name, then starts a background thread;
' Unload stops that thread before closing devices and releasing the explorer. Each device field
' has its own Mutex, and every open, close, watchdog check and use of that device runs while
' holding it. Fixed setting names such as "Simulator" or "Internal Serial Driver" pick built-in
' drivers, and any other non-empty name is handed to the OPOS explorer. The background thread runs
' every two seconds. It recreates a missing scanner or scale, or calls OnWatchdog on an existing
' one. On an error it disposes the device and sets the field to Nothing, so the next pass rebuilds
' it.
Imports System.Threading
Imports Valtatia.Logging
Imports Microsoft.PointOfService

Public Class PosHardware

    ''' <summary>
    ''' Used both as the log category and as the caption of the failure dialogs raised while opening
    ''' the cash drawer and printers.
    ''' </summary>
    Private Const LOG_TAG As String = "Hardware"

    Private Const WATHDOG_ENABLE_SCANNER1 As Boolean = True
    Private Const WATHDOG_ENABLE_SCANNER2 As Boolean = True
    Private Const WATHDOG_ENABLE_SCALE As Boolean = True
    Private Const WATHDOG_ENABLE_CASH_DRAWER As Boolean = False
    Private Const WATHDOG_ENABLE_PRINTER1 As Boolean = False
    Private Const WATHDOG_ENABLE_PRINTER2 As Boolean = False
    Private Const WATHDOG_ENABLE_SERIAL_RECEIPT As Boolean = False
    Private Const WATHDOG_ENABLE_LINE_DISPLAY As Boolean = False

    ''' <summary>
    ''' Set by Initialize and left Nothing if creating or refreshing the explorer throws. Every open
    ''' path checks it before building an OPOS-backed device, so a machine without POS for .NET ends
    ''' up with Nothing for those devices rather than an exception.
    ''' </summary>
    Private Shared ms_peExplorer As PosExplorer

    ''' <summary>
    ''' The scanner enabled state the application asked for, kept apart from the devices. A scanner
    ''' created later by the watchdog picks it up, because WatchdogCheckScanner1 and
    ''' WatchdogCheckScanner2 pass this flag to OnWatchdog on every pass.
    ''' </summary>
    Private Shared ms_blnScannerEnabled As Boolean = False
    ''' <summary>
    ''' Declared WithEvents, so assigning a new scanner object rewires the BarcodeScanned handler
    ''' below automatically, and assigning Nothing detaches it.
    ''' </summary>
    Private Shared WithEvents ms_sScanner1 As Scanner = Nothing
    ''' <summary>
    ''' A System.Threading.Mutex can be re-entered by the thread that owns it and must be released
    ''' by that same thread. This is why every method below pairs WaitOne with ReleaseMutex inside
    ''' one Try/Finally on one thread.
    ''' </summary>
    Private Shared ReadOnly ms_mScanner1Mutex As New Mutex
    Private Shared WithEvents ms_sScanner2 As Scanner = Nothing
    Private Shared ReadOnly ms_mScanner2Mutex As New Mutex
    Private Shared WithEvents ms_sScale As ScaleBase = Nothing
    Private Shared ReadOnly ms_mScaleMutex As New Mutex
    ''' <summary>
    ''' Timer for stale scale readings, built with a 500 ms span. WeightObtained feeds it, and its
    ''' WatchdogExpired event marks the scale as timed out.
    ''' </summary>
    Private Shared WithEvents ms_wScaleTimeout As New Watchdog(TimeSpan.FromMilliseconds(500))
    ''' <summary>
    ''' Set by the expiry handler and cleared by the weight handler. It is read by ScaleReady, and
    ''' no lock covers these reads and writes.
    ''' </summary>
    Private Shared ms_blnScaleTimedOut As Boolean
    Private Shared WithEvents ms_cdCashDrawer As CashDrawer = Nothing
    Private Shared ReadOnly ms_mCashDrawerMutex As New Mutex
    Private Shared ms_pPrinter1 As ReceiptPrinter = Nothing
    Private Shared ReadOnly ms_mPrinter1Mutex As New Mutex
    Private Shared ms_pPrinter2 As ReceiptPrinter = Nothing
    Private Shared ReadOnly ms_mPrinter2Mutex As New Mutex
    Private Shared ms_crSerialReceipt As SerialReceipt = Nothing
    Private Shared ReadOnly ms_mSerialReceiptMutex As New Mutex
    Private Shared ms_ldLineDisplay As LineDisplay = Nothing
    Private Shared ReadOnly ms_mLineDisplayMutex As New Mutex

    ''' <summary>
    ''' Background monitor thread. It is created by StartWatchdog and set to Nothing by
    ''' StopWatchdog, so a Nothing or dead thread means no monitor is running.
    ''' </summary>
    Private Shared ms_tWatchdogThread As Thread = Nothing
    ''' <summary>
    ''' Signalled by StopWatchdog to ask the monitor thread to leave its loops.
    ''' </summary>
    Private Shared ms_mreWatchdogExit As ManualResetEvent = Nothing
    ''' <summary>
    ''' Signalled by the monitor thread in its Finally block, so StopWatchdog can wait for the exit
    ''' to finish.
    ''' </summary>
    Private Shared ms_mreWatchdogExited As ManualResetEvent = Nothing

    ''' <summary>
    ''' Falls back to a fixed width when no printer #1 object exists, so receipt layout code can run
    ''' without a printer loaded.
    ''' </summary>
    Public Shared ReadOnly Property PrinterWidthChars1 As Integer
        Get
            If (ms_pPrinter1 IsNot Nothing) Then
                Return ms_pPrinter1.WidthChars
            End If
            Return 42
        End Get
    End Property

    ''' <summary>
    ''' Pixel width of printer #1, with a fixed fallback used when the printer field is Nothing.
    ''' </summary>
    Public Shared ReadOnly Property PrinterWidthPixels1 As Integer
        Get
            If (ms_pPrinter1 IsNot Nothing) Then
                Return ms_pPrinter1.WidthPixels
            End If
            Return 336
        End Get
    End Property

    ''' <summary>
    ''' Same fallback rule as PrinterWidthChars1, applied to the second printer field.
    ''' </summary>
    Public Shared ReadOnly Property PrinterWidthChars2 As Integer
        Get
            If (ms_pPrinter2 IsNot Nothing) Then
                Return ms_pPrinter2.WidthChars
            End If
            Return 42
        End Get
    End Property

    ''' <summary>
    ''' Same fallback rule as PrinterWidthPixels1, applied to the second printer field.
    ''' </summary>
    Public Shared ReadOnly Property PrinterWidthPixels2 As Integer
        Get
            If (ms_pPrinter2 IsNot Nothing) Then
                Return ms_pPrinter2.WidthPixels
            End If
            Return 336
        End Get
    End Property

    ''' <summary>
    ''' The getter returns the stored request, not the devices' actual state. The setter stores the
    ''' flag before touching either scanner, so if setting DeviceEnabled throws, the exception is
    ''' swallowed and the watchdog still applies the new value on its next pass.
    ''' </summary>
    Public Shared Property ScannerEnabled As Boolean
        Get
            Return ms_blnScannerEnabled
        End Get
        Set(value As Boolean)
            Using toTrace As New TraceObject
                Try
                    ms_blnScannerEnabled = value
                    If (ms_sScanner1 IsNot Nothing) Then
                        ms_sScanner1.DeviceEnabled = value
                    End If
                    If (ms_sScanner2 IsNot Nothing) Then
                        ms_sScanner2.DeviceEnabled = value
                    End If
                Catch ex As Exception

                End Try
            End Using
        End Set
    End Property

    ''' <summary>
    ''' True only while a scale object exists and no timeout has been reported since the last weight
    ''' reading. Closing the scale makes it False even though the timed-out flag is left as it was.
    ''' </summary>
    Public Shared ReadOnly Property ScaleReady As Boolean
        Get
            Return ((ms_sScale IsNot Nothing) AndAlso (Not ms_blnScaleTimedOut))
        End Get
    End Property

    ''' <summary>
    ''' Returns the scale's SupportsZeroCommand value, or False when no scale is loaded.
    ''' </summary>
    Public Shared ReadOnly Property ScaleSupportsTareCommand As Boolean
        Get
            If ((ms_sScale IsNot Nothing)) Then
                Return ms_sScale.SupportsZeroCommand
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Reports only that an object exists. OpenReceiptPrinterDevice2 keeps the object even when its
    ''' Initialize call returns False, so this can be True for a printer that failed to initialize.
    ''' </summary>
    Public Shared ReadOnly Property ReceiptPrinter2Available As Boolean
        Get
            Return (ms_pPrinter2 IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Initialize must run first because every OPOS branch in the open methods needs the explorer.
    ''' fOwner is used only by the cash drawer and printers, as the owner of their failure dialogs.
    ''' The watchdog starts last, so its first pass sees the devices that were just opened.
    ''' </summary>
    Public Shared Sub Load(Optional fOwner As Windows.Forms.IWin32Window = Nothing)
        Using toTrace As New TraceObject
            Initialize()

            OpenScanner1Device()
            OpenScanner2Device()
            OpenScaleDevice()
            OpenCashDrawerDevice(fOwner)
            OpenReceiptPrinterDevice1(fOwner)
            OpenReceiptPrinterDevice2(fOwner)
            OpenSerialReceiptDevice()
            OpenLineDisplayDevice()

            StartWatchdog()
        End Using
    End Sub

    ''' <summary>
    ''' The watchdog is stopped first. Otherwise the monitor thread could find a scanner or scale
    ''' field set to Nothing by a close call and immediately build a new one. Uninitialize runs
    ''' last, after every device that might use the explorer is gone.
    ''' </summary>
    Public Shared Sub Unload()
        Using toTrace As New TraceObject
            StopWatchdog()

            CloseScanner1Device()
            CloseScanner2Device()
            CloseScaleDevice()
            CloseCashDrawerDevice()
            CloseReceiptPrinterDevice1()
            CloseReceiptPrinterDevice2()
            CloseSerialReceiptDevice()
            CloseLineDisplayDevice()

            Uninitialize()
        End Using
    End Sub

    ''' <summary>
    ''' Any exception from creating or refreshing PosExplorer is swallowed and leaves the explorer
    ''' Nothing. Devices that need OPOS are then skipped instead of failing.
    ''' </summary>
    Public Shared Sub Initialize()
        Using toTrace As New TraceObject
            Try
                'Initialize POS for .NET
                ms_peExplorer = New PosExplorer
                ms_peExplorer.Refresh()
            Catch
                ms_peExplorer = Nothing
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Only drops the explorer reference, and there is nothing to dispose here.
    ''' </summary>
    Public Shared Sub Uninitialize()
        Using toTrace As New TraceObject
            'Uninitialize POS for .NET
            If (ms_peExplorer IsNot Nothing) Then
                ms_peExplorer = Nothing
            End If
        End Using
    End Sub

#Region "Watchdog"
    ''' <summary>
    ''' Does nothing while a monitor thread is alive, so repeated calls start only one thread. New
    ''' events are created on each start because StopWatchdog disposes the old ones.
    ''' </summary>
    Public Shared Sub StartWatchdog()
        If ((ms_tWatchdogThread Is Nothing) OrElse (Not ms_tWatchdogThread.IsAlive)) Then
            ms_mreWatchdogExit = New ManualResetEvent(False)
            ms_mreWatchdogExited = New ManualResetEvent(False)

            ms_tWatchdogThread = New Thread(AddressOf DeviceMonitorThread)
            ms_tWatchdogThread.Start()
        End If
    End Sub

    ''' <summary>
    ''' Signals the exit event, then waits up to 10 seconds for the thread's exited signal and up to
    ''' a further 100 ms in Join. After that it drops the thread reference and disposes and clears
    ''' both events. A later StartWatchdog therefore begins from a clean state.
    ''' </summary>
    Public Shared Sub StopWatchdog()
        If ((ms_tWatchdogThread IsNot Nothing) AndAlso (ms_tWatchdogThread.IsAlive)) Then
            ms_mreWatchdogExit.Set()
            ms_mreWatchdogExited.WaitOne(10000)
            ms_tWatchdogThread.Join(100)
            ms_tWatchdogThread = Nothing
            ms_mreWatchdogExit.Dispose()
            ms_mreWatchdogExit = Nothing
            ms_mreWatchdogExited.Dispose()
            ms_mreWatchdogExited = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Runs on the monitor thread. It loops until the exit event is set and, on each pass, checks
    ''' only the two scanners and the scale. An ordinary exception escaping the inner loop is
    ''' swallowed, and the outer Loop While restarts the inner loop unless exit has been requested.
    ''' A ThreadAbortException leaves the thread at once, and the Finally block still logs and
    ''' signals completion.
    ''' </summary>
    Private Shared Sub DeviceMonitorThread()
        Try
            Do
                'Wait loop
                Try
                    ' Each pass first waits up to 2000 ms on the exit event. For example, with no
                    ' stop request WaitOne times out and returns False, the three checks run, and
                    ' the next wait begins. The checks therefore repeat about every two seconds
                    ' plus the time they take.
                    Do
                        If (ms_mreWatchdogExit.WaitOne(2000)) Then Exit Do

                        WatchdogCheckScanner1()
                        WatchdogCheckScanner2()
                        WatchdogCheckScale()

                    Loop
                Catch ex As ThreadAbortException
                    ' Returning here still runs the outer Finally, so StopWatchdog is still
                    ' signalled after an abort.
                    Return
                Catch ex As Exception

                End Try

            Loop While (Not ms_mreWatchdogExit.WaitOne(0))

        Catch ex As Exception

        Finally
            Log.LogInfo(LOG_TAG, "Hardware watchdog thread exited")

            ' The null-conditional call keeps the Finally block from throwing if the event
            ' reference is already Nothing.
            Call ms_mreWatchdogExited?.Set()
        End Try
    End Sub

    ''' <summary>
    ''' Disposes a device that implements IDisposable. Errors are ignored so the caller goes on.
    ''' </summary>
    Private Shared Sub DisposeDevice(objDevice As Object)
        Try
            ' TypeOf on Nothing yields False in VB, so passing a Nothing device does nothing.
            If (TypeOf objDevice Is IDisposable) Then
                DirectCast(objDevice, IDisposable).Dispose()
            End If
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "Scanner"
    ''' <summary>
    ''' Blocks until it holds the scanner #1 mutex, then builds the scanner chosen by
    ''' Settings.DeviceScanner1. Any existing object in the field is simply replaced, and with an
    ''' empty setting the field is left as it was.
    ''' </summary>
    Public Shared Sub OpenScanner1Device()
        Using toTrace As New TraceObject
            If (ms_mScanner1Mutex.WaitOne) Then
                Try
                    ' Exit Sub inside the Try still runs the Finally block, so the mutex is
                    ' released on this early exit.
                    If (String.IsNullOrEmpty(Settings.DeviceScanner1)) Then Exit Sub

                    ' The first three branches match fixed configured names. The serial driver
                    ' takes its whole port setup and terminator from the scanner #1 settings.
                    If (Settings.DeviceScanner1 = "Internal Serial Driver") Then
                        ms_sScanner1 = New ScannerSerial(
                                Settings.Scanner1ComPort,
                                Settings.Scanner1BaudRate,
                                Settings.Scanner1Parity,
                                Settings.Scanner1DataBits,
                                Settings.Scanner1StopBits,
                                Settings.Scanner1XonXoff,
                                Settings.Scanner1RtsCts,
                                Settings.Scanner1DsrDtr,
                                Settings.Scanner1Terminator)
                    ElseIf (Settings.DeviceScanner1 = "Valtatia Hardware Interface") Then
                        ms_sScanner1 = New ScannerValtatia(Settings.Scanner1DeviceName)
                    ElseIf (Settings.DeviceScanner1 = "Simulator") Then
                        ms_sScanner1 = New ScannerSimulator
                    ElseIf (ms_peExplorer IsNot Nothing) Then
                        ms_sScanner1 = New ScannerOpos(ms_peExplorer, Settings.DeviceScanner1)
                    Else
                        ms_sScanner1 = Nothing
                    End If
                Catch ex As Exception
                    ' On failure the field is set to Nothing. Because the setting is still
                    ' non-empty, WatchdogCheckScanner1 will try to build the scanner again on its
                    ' next pass.
                    toTrace.Exception(ex)

                    ms_sScanner1 = Nothing
                    Log.LogError(LOG_TAG, "Error opening scanner #1 device.", ex)
                Finally
                    ms_mScanner1Mutex.ReleaseMutex()
                End Try
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Disposes the scanner when it implements IDisposable and then clears the field. Through
    ''' WithEvents, clearing the field also detaches the barcode handler. Exceptions are traced and
    ''' swallowed.
    ''' </summary>
    Private Shared Sub CloseScanner1Device()
        Using toTrace As New TraceObject
            If (ms_mScanner1Mutex.WaitOne) Then
                Try
                    If (ms_sScanner1 IsNot Nothing) Then
                        If (TypeOf ms_sScanner1 Is IDisposable) Then
                            DirectCast(ms_sScanner1, IDisposable).Dispose()
                        End If
                        ms_sScanner1 = Nothing
                    End If
                Catch ex As Exception
                    toTrace.Exception(ex)

                Finally
                    ms_mScanner1Mutex.ReleaseMutex()
                End Try
            End If
        End Using
    End Sub

    ''' <summary>
    ''' WaitOne(0) tries the mutex without waiting. If another thread is opening, closing or using
    ''' scanner #1, this pass is skipped rather than stalling the monitor thread. AndAlso evaluates
    ''' left to right, so with no scanner configured the mutex is never taken. The method either
    ''' builds a missing scanner or lets the existing one run its own check with the current enabled
    ''' flag.
    ''' </summary>
    Private Shared Sub WatchdogCheckScanner1()
        If ((Not String.IsNullOrEmpty(Settings.DeviceScanner1)) AndAlso (ms_mScanner1Mutex.WaitOne(0))) Then
            Try
                If (ms_sScanner1 Is Nothing) Then
                    ' The setting is read again after the mutex is held, and the Finally block
                    ' below still releases it on this exit.
                    If (String.IsNullOrEmpty(Settings.DeviceScanner1)) Then Exit Sub

                    If (Settings.DeviceScanner1 = "Internal Serial Driver") Then
                        ms_sScanner1 = New ScannerSerial(
                                Settings.Scanner1ComPort,
                                Settings.Scanner1BaudRate,
                                Settings.Scanner1Parity,
                                Settings.Scanner1DataBits,
                                Settings.Scanner1StopBits,
                                Settings.Scanner1XonXoff,
                                Settings.Scanner1RtsCts,
                                Settings.Scanner1DsrDtr,
                                Settings.Scanner1Terminator)
                    ElseIf (Settings.DeviceScanner1 = "Valtatia Hardware Interface") Then
                        ms_sScanner1 = New ScannerValtatia(Settings.Scanner1DeviceName)
                    ElseIf (Settings.DeviceScanner1 = "Simulator") Then
                        ms_sScanner1 = New ScannerSimulator
                    ElseIf (ms_peExplorer IsNot Nothing) Then
                        ms_sScanner1 = New ScannerOpos(ms_peExplorer, Settings.DeviceScanner1)
                    Else
                        ms_sScanner1 = Nothing
                    End If
                Else
                    ' Passing the stored flag lets a scanner that was rebuilt or reset pick up the
                    ' enabled state that ScannerEnabled last requested.
                    ms_sScanner1.OnWatchdog(ms_blnScannerEnabled)
                End If
            Catch ex As ThreadAbortException
                ' Rethrown so the abort reaches DeviceMonitorThread, which returns, instead of
                ' being treated as a device error.
                Throw
            Catch ex As Exception
                ' Any other failure discards the scanner entirely. The field becomes Nothing, so
                ' the next pass constructs a new one from Settings.
                DisposeDevice(ms_sScanner1)
                ms_sScanner1 = Nothing
                Log.LogWarning(LOG_TAG, String.Format("Error in scanner #1 watchdog: {0} - {1}", ex.GetType().Name, ex.Message))
            Finally
                ms_mScanner1Mutex.ReleaseMutex()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Both scanners forward to the same receiver. The event supplies only the barcode text, so the
    ''' symbology is passed as Unknown.
    ''' </summary>
    Private Shared Sub ms_sScanner1_BarcodeScanned(strBarcode As String) Handles ms_sScanner1.BarcodeScanned
        ScanReceiver.SubmitScan(strBarcode, BarCodeSymbology.Unknown)
    End Sub

    ''' <summary>
    ''' Same selection and error rules as OpenScanner1Device, driven by the DeviceScanner2 and
    ''' Scanner2 settings.
    ''' </summary>
    Public Shared Sub OpenScanner2Device()
        Using toTrace As New TraceObject
            If (ms_mScanner2Mutex.WaitOne) Then
                Try
                    If (String.IsNullOrEmpty(Settings.DeviceScanner2)) Then Exit Sub

                    If (Settings.DeviceScanner2 = "Internal Serial Driver") Then
                        ms_sScanner2 = New ScannerSerial(
                                Settings.Scanner2ComPort,
                                Settings.Scanner2BaudRate,
                                Settings.Scanner2Parity,
                                Settings.Scanner2DataBits,
                                Settings.Scanner2StopBits,
                                Settings.Scanner2XonXoff,
                                Settings.Scanner2RtsCts,
                                Settings.Scanner2DsrDtr,
                                Settings.Scanner2Terminator)
                    ElseIf (Settings.DeviceScanner2 = "Valtatia Hardware Interface") Then
                        ms_sScanner2 = New ScannerValtatia(Settings.Scanner2DeviceName)
                    ElseIf (Settings.DeviceScanner2 = "Simulator") Then
                        ms_sScanner2 = New ScannerSimulator
                    ElseIf (ms_peExplorer IsNot Nothing) Then
                        ms_sScanner2 = New ScannerOpos(ms_peExplorer, Settings.DeviceScanner2)
                    Else
                        ms_sScanner2 = Nothing
                    End If
                Catch ex As Exception
                    toTrace.Exception(ex)

                    ms_sScanner2 = Nothing
                    Log.LogError(LOG_TAG, "Error opening scanner #2 device.", ex)
                Finally
                    ms_mScanner2Mutex.ReleaseMutex()
                End Try
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Same disposal rules as CloseScanner1Device, for the second scanner field and its mutex.
    ''' </summary>
    Private Shared Sub CloseScanner2Device()
        Using toTrace As New TraceObject
            If (ms_mScanner2Mutex.WaitOne) Then
                Try
                    If (ms_sScanner2 IsNot Nothing) Then
                        If (TypeOf ms_sScanner2 Is IDisposable) Then
                            DirectCast(ms_sScanner2, IDisposable).Dispose()
                        End If
                        ms_sScanner2 = Nothing
                    End If
                Catch ex As Exception
                    toTrace.Exception(ex)

                Finally
                    ms_mScanner2Mutex.ReleaseMutex()
                End Try
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Same non-blocking check as WatchdogCheckScanner1, using the second scanner's settings, field
    ''' and mutex.
    ''' </summary>
    Private Shared Sub WatchdogCheckScanner2()
        If ((Not String.IsNullOrEmpty(Settings.DeviceScanner2)) AndAlso (ms_mScanner2Mutex.WaitOne(0))) Then
            Try
                If (ms_sScanner2 Is Nothing) Then
                    If (String.IsNullOrEmpty(Settings.DeviceScanner2)) Then Exit Sub

                    If (Settings.DeviceScanner2 = "Internal Serial Driver") Then
                        ms_sScanner2 = New ScannerSerial(
                                Settings.Scanner2ComPort,
                                Settings.Scanner2BaudRate,
                                Settings.Scanner2Parity,
                                Settings.Scanner2DataBits,
                                Settings.Scanner2StopBits,
                                Settings.Scanner2XonXoff,
                                Settings.Scanner2RtsCts,
                                Settings.Scanner2DsrDtr,
                                Settings.Scanner2Terminator)
                    ElseIf (Settings.DeviceScanner2 = "Valtatia Hardware Interface") Then
                        ms_sScanner2 = New ScannerValtatia(Settings.Scanner2DeviceName)
                    ElseIf (Settings.DeviceScanner2 = "Simulator") Then
                        ms_sScanner2 = New ScannerSimulator
                    ElseIf (ms_peExplorer IsNot Nothing) Then
                        ms_sScanner2 = New ScannerOpos(ms_peExplorer, Settings.DeviceScanner2)
                    Else
                        ms_sScanner2 = Nothing
                    End If
                Else
                    ms_sScanner2.OnWatchdog(ms_blnScannerEnabled)
                End If
            Catch ex As ThreadAbortException
                Throw
            Catch ex As Exception
                DisposeDevice(ms_sScanner2)
                ms_sScanner2 = Nothing
                Log.LogWarning(LOG_TAG, String.Format("Error in scanner #2 watchdog: {0} - {1}", ex.GetType().Name, ex.Message))
            Finally
                ms_mScanner2Mutex.ReleaseMutex()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Scans from either scanner reach ScanReceiver the same way.
    ''' </summary>
    Private Shared Sub ms_sScanner2_BarcodeScanned(strBarcode As String) Handles ms_sScanner2.BarcodeScanned
        ScanReceiver.SubmitScan(strBarcode, BarCodeSymbology.Unknown)
    End Sub
#End Region

#Region "Scale"
    ''' <summary>
    ''' Blocks on the scale mutex and builds the scale named by Settings.DeviceScale. Most named
    ''' drivers receive their full serial-port configuration. The serial driver also gets leading,
    ''' trailing, init, enquire and tare command settings. One named variant takes only a COM port
    ''' and a checksum flag, and the overlay variant takes no arguments. Any other name goes to OPOS
    ''' when the explorer exists.
    ''' </summary>
    Public Shared Sub OpenScaleDevice()
        Using toTrace As New TraceObject
            If (ms_mScaleMutex.WaitOne) Then
                Try
                    ' An empty setting leaves the scale field unchanged, and the Finally block
                    ' still releases the mutex.
                    If (String.IsNullOrEmpty(Settings.DeviceScale)) Then Exit Sub

                    If (Settings.DeviceScale = "Simulator") Then
                        ms_sScale = New ScaleSimulator
                    ElseIf (Settings.DeviceScale = "Internal Serial Driver") Then
                        ms_sScale = New ScaleSerial(
                                Settings.ScaleComPort,
                                Settings.ScaleBaudRate,
                                Settings.ScaleParity,
                                Settings.ScaleDataBits,
                                Settings.ScaleStopBits,
                                Settings.ScaleXonXoff,
                                Settings.ScaleRtsCts,
                                Settings.ScaleDsrDtr,
                                Settings.ScaleLeading,
                                Settings.ScaleTrailing,
                                Settings.ScaleInit,
                                Settings.ScaleEnquire,
                                Settings.ScaleTareCommand
                                )
                    ElseIf (Settings.DeviceScale = "Evvazo ICL") Then
                        ms_sScale = New ScaleEvvazoIclActual(
                                Settings.ScaleEvvazoIclActualComPort,
                                Settings.ScaleEvvazoIclActualBaudRate,
                                Settings.ScaleEvvazoIclActualParity,
                                Settings.ScaleEvvazoIclActualDataBits,
                                Settings.ScaleEvvazoIclActualStopBits,
                                Settings.ScaleEvvazoIclActualXonXoff,
                                Settings.ScaleEvvazoIclActualRtsCts,
                                Settings.ScaleEvvazoIclActualDsrDtr,
                                Settings.ScaleEvvazoIclActualProtocol)
                    ElseIf (Settings.DeviceScale = "Evvazo RM5800") Then
                        ms_sScale = New ScaleEvvazoRM5800(
                            Settings.ScaleRM5800ComPort,
                            Settings.ScaleRM5800DisableChecksum)
                    ElseIf (Settings.DeviceScale = "Evvazo RM5800 Overlay") Then
                        ms_sScale = New ScaleEvvazoRM5800Overlay
                    ElseIf (Settings.DeviceScale = "Valtatia Hardware Interface") Then
                        ms_sScale = New ScaleValtatia(Settings.ScaleValtatiaDeviceName)
                    ElseIf (ms_peExplorer IsNot Nothing) Then
                        ms_sScale = New ScaleOpos(ms_peExplorer, Settings.DeviceScale)
                    Else
                        ms_sScale = Nothing
                    End If
                Catch ex As Exception
                    ' The failure is logged and traced, and the field is cleared so the watchdog
                    ' retries on its next pass.
                    Log.LogError(LOG_TAG, "Error opening scale device.", ex)
                    toTrace.Exception(ex)
                    ms_sScale = Nothing
                Finally
                    ms_mScaleMutex.ReleaseMutex()
                End Try
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Disposes and clears the scale. The timed-out flag is left alone, and ScaleReady reads False
    ''' anyway because the object is gone.
    ''' </summary>
    Private Shared Sub CloseScaleDevice()
        Using toTrace As New TraceObject
            If (ms_mScaleMutex.WaitOne) Then
                Try
                    If (ms_sScale IsNot Nothing) Then
                        If (TypeOf ms_sScale Is IDisposable) Then
                            DirectCast(ms_sScale, IDisposable).Dispose()
                        End If
                        ms_sScale = Nothing
                    End If
                Catch ex As Exception
                    toTrace.Exception(ex)

                Finally
                    ms_mScaleMutex.ReleaseMutex()
                End Try
            End If
        End Using
    End Sub

    ''' <summary>
    ''' The same skip-if-busy pattern as the scanner checks. An existing scale gets OnWatchdog with
    ''' no arguments, and an error disposes it so the next pass rebuilds it.
    ''' </summary>
    Private Shared Sub WatchdogCheckScale()
        If ((Not String.IsNullOrEmpty(Settings.DeviceScale)) AndAlso (ms_mScaleMutex.WaitOne(0))) Then
            Try
                If (ms_sScale Is Nothing) Then
                    If (String.IsNullOrEmpty(Settings.DeviceScale)) Then Exit Sub

                    If (Settings.DeviceScale = "Simulator") Then
                        ms_sScale = New ScaleSimulator
                    ElseIf (Settings.DeviceScale = "Internal Serial Driver") Then
                        ms_sScale = New ScaleSerial(
                                Settings.ScaleComPort,
                                Settings.ScaleBaudRate,
                                Settings.ScaleParity,
                                Settings.ScaleDataBits,
                                Settings.ScaleStopBits,
                                Settings.ScaleXonXoff,
                                Settings.ScaleRtsCts,
                                Settings.ScaleDsrDtr,
                                Settings.ScaleLeading,
                                Settings.ScaleTrailing,
                                Settings.ScaleInit,
                                Settings.ScaleEnquire,
                                Settings.ScaleTareCommand
                                )
                    ElseIf (Settings.DeviceScale = "Evvazo ICL") Then
                        ms_sScale = New ScaleEvvazoIclActual(
                                Settings.ScaleEvvazoIclActualComPort,
                                Settings.ScaleEvvazoIclActualBaudRate,
                                Settings.ScaleEvvazoIclActualParity,
                                Settings.ScaleEvvazoIclActualDataBits,
                                Settings.ScaleEvvazoIclActualStopBits,
                                Settings.ScaleEvvazoIclActualXonXoff,
                                Settings.ScaleEvvazoIclActualRtsCts,
                                Settings.ScaleEvvazoIclActualDsrDtr,
                                Settings.ScaleEvvazoIclActualProtocol)
                    ElseIf (Settings.DeviceScale = "Evvazo RM5800") Then
                        ms_sScale = New ScaleEvvazoRM5800(
                            Settings.ScaleRM5800ComPort,
                            Settings.ScaleRM5800DisableChecksum)
                    ElseIf (Settings.DeviceScale = "Evvazo RM5800 Overlay") Then
                        ms_sScale = New ScaleEvvazoRM5800Overlay
                    ElseIf (Settings.DeviceScale = "Valtatia Hardware Interface") Then
                        ms_sScale = New ScaleValtatia(Settings.ScaleValtatiaDeviceName)
                    ElseIf (ms_peExplorer IsNot Nothing) Then
                        ms_sScale = New ScaleOpos(ms_peExplorer, Settings.DeviceScale)
                    Else
                        ms_sScale = Nothing
                    End If
                Else
                    ms_sScale.OnWatchdog()
                End If
            Catch ex As ThreadAbortException
                Throw
            Catch ex As Exception
                DisposeDevice(ms_sScale)
                ms_sScale = Nothing
                Log.LogWarning(LOG_TAG, String.Format("Error in scale watchdog: {0} - {1}", ex.GetType().Name, ex.Message))
            Finally
                ms_mScaleMutex.ReleaseMutex()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Sends a tare and a price per unit, both including tax, to the scale. It does nothing when
    ''' there is no scale. It takes the scale mutex.
    ''' </summary>
    Public Shared Sub ScaleSetParams(decTareKg As Decimal, decPricePerUnitIncTax As Decimal)
        ' This WaitOne blocks, so a caller can wait here while the monitor thread holds the scale
        ' mutex during a rebuild. An exception from SetParams reaches the caller, and the Finally
        ' block still releases the mutex.
        If (ms_mScaleMutex.WaitOne) Then
            Try
                If (ms_sScale Is Nothing) Then Exit Sub

                ms_sScale.SetParams(decTareKg, decPricePerUnitIncTax)
            Finally
                ms_mScaleMutex.ReleaseMutex()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Clears the scale's tare and unit price by sending zero for both through the same SetParams
    ''' path and locking as ScaleSetParams. A call with no scale loaded does nothing.
    ''' </summary>
    Public Shared Sub ScaleResetParams()
        If (ms_mScaleMutex.WaitOne) Then
            Try
                If (ms_sScale Is Nothing) Then Exit Sub

                ms_sScale.SetParams(0, 0)
            Finally
                ms_mScaleMutex.ReleaseMutex()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Asks the loaded scale to zero itself while holding the scale mutex. An exception from
    ''' PerformZero propagates to the caller after the mutex is released.
    ''' </summary>
    Public Shared Sub ScalePerformZero()
        If (ms_mScaleMutex.WaitOne) Then
            Try
                If (ms_sScale Is Nothing) Then Exit Sub

                ms_sScale.PerformZero()
            Finally
                ms_mScaleMutex.ReleaseMutex()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Runs on whichever thread the scale raises the event on, without the scale mutex. Feeding the
    ''' timer and clearing the flag before forwarding means listeners see ScaleReady as True when
    ''' the reading arrives.
    ''' </summary>
    Private Shared Sub ms_sScale_WeightObtained(e As ScaleEventArgs) Handles ms_sScale.WeightObtained
        ms_wScaleTimeout.Feed()
        ms_blnScaleTimedOut = False

        ApplicationMessager.OnScaleGotWeight(e)
    End Sub

    ''' <summary>
    ''' When the timer reports expiry, the flag is set and a synthetic Offline event is pushed
    ''' through the same OnScaleGotWeight path as real readings. Screens showing a weight therefore
    ''' learn that the scale went silent.
    ''' </summary>
    Private Shared Sub ms_wScaleTimeout_WatchdogExpired(sender As Object, e As EventArgs) Handles ms_wScaleTimeout.WatchdogExpired
        Log.LogInfo(LOG_TAG, "Scale timed out")
        ms_blnScaleTimedOut = True

        ApplicationMessager.OnScaleGotWeight(New ScaleEventArgs(ScaleStatusEnum.Offline, 0, 0, 0))
    End Sub
#End Region

#Region "Cash drawer"
    ''' <summary>
    ''' Builds the configured drawer, then calls Initialize. If that returns False, a warning dialog
    ''' owned by fOwner is shown and the object is still kept. If it succeeds and auto-close is off,
    ''' the drawer is opened now and stays open. In auto-close mode, KickCashDrawer opens and closes
    ''' it around each kick instead.
    ''' </summary>
    Public Shared Sub OpenCashDrawerDevice(Optional fOwner As Windows.Forms.IWin32Window = Nothing)
        Using toTrace As New TraceObject
            If (ms_mCashDrawerMutex.WaitOne) Then
                Try
                    If (String.IsNullOrEmpty(Settings.DeviceCashDrawer)) Then Exit Sub

                    If (Settings.DeviceCashDrawer = "Simulator") Then
                        ms_cdCashDrawer = New CashDrawerSimulator
                    ElseIf (Settings.DeviceCashDrawer = "Internal Serial Driver") Then
                        ms_cdCashDrawer = New CashDrawerSerial(
                            Settings.SerialCashDrawerComPort,
                            Settings.SerialCashDrawerBaudRate,
                            Settings.SerialCashDrawerParity,
                            Settings.SerialCashDrawerDataBits,
                            Settings.SerialCashDrawerStopBits,
                            Settings.SerialCashDrawerRtsCts,
                            Settings.SerialCashDrawerDsrDtr,
                            Settings.SerialCashDrawerXonXoff,
                            Settings.SerialCashDrawerPin,
                            Settings.SerialCashDrawerOnTime,
                            Settings.SerialCashDrawerOffTime,
                            Settings.SerialCashDrawerCommsMethod)
                    ElseIf (Settings.DeviceCashDrawer = "Windows Printer Raw") Then
                        ms_cdCashDrawer = New CashDrawerWindowsRaw(
                            Settings.WindowsCashDrawRawName,
                            Settings.WindowsCashDrawerRawPin,
                            Settings.WindowsCashDrawerRawOnTime,
                            Settings.WindowsCashDrawerRawOffTime)
                    ElseIf (Settings.DeviceCashDrawer = "Evvazo RM5800") Then
                        ms_cdCashDrawer = New CashDrawerRM5800(
                            Settings.CashDrawerRM5800ComPort,
                            Settings.CashDrawerRM5800Pin,
                            Settings.CashDrawerRM5800OnTime,
                            Settings.CashDrawerRM5800OffTime)
                    ElseIf (ms_peExplorer IsNot Nothing) Then
                        ' Unlike the scanners and scale, the OPOS drawer is built from the
                        ' explorer alone, without the configured name.
                        ms_cdCashDrawer = New CashDrawerOpos(ms_peExplorer)
                    Else
                        ms_cdCashDrawer = Nothing
                    End If
                    If (ms_cdCashDrawer IsNot Nothing) Then
                        If (Not ms_cdCashDrawer.Initialize) Then
                            MessageBox.Show(fOwner,
                                            "Cash drawer failed to initialize. Cash drawer may be unavailable.",
                                            LOG_TAG,
                                            MessageBoxButtons.OK,
                                            MessageBoxIcon.Exclamation)
                        ElseIf (Not Settings.DeviceCashDrawerAutoClose) Then
                            ms_cdCashDrawer.Open()
                        End If
                    End If
                Catch ex As Exception
                    toTrace.Exception(ex)

                    ms_cdCashDrawer = Nothing
                    Log.LogError(LOG_TAG, "Error opening cash drawer device.", ex)
                Finally
                    ms_mCashDrawerMutex.ReleaseMutex()
                End Try
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Disposes and clears the drawer under its mutex, tracing and swallowing any exception.
    ''' </summary>
    Private Shared Sub CloseCashDrawerDevice()
        Using toTrace As New TraceObject
            If (ms_mCashDrawerMutex.WaitOne) Then
                Try
                    If (ms_cdCashDrawer IsNot Nothing) Then
                        If (TypeOf ms_cdCashDrawer Is IDisposable) Then
                            DirectCast(ms_cdCashDrawer, IDisposable).Dispose()
                        End If
                        ms_cdCashDrawer = Nothing
                    End If
                Catch ex As Exception
                    toTrace.Exception(ex)

                Finally
                    ms_mCashDrawerMutex.ReleaseMutex()
                End Try
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Unlike the scanner checks, this takes the mutex before testing the setting. When rebuilding,
    ''' it ignores the result of Initialize and shows no dialog, since it is meant to run without
    ''' user interaction. It still opens the drawer when auto-close is off.
    ''' </summary>
    Private Shared Sub WatchdogCheckCashDrawer()
        If (ms_mCashDrawerMutex.WaitOne(0)) Then
            Try
                If (Not String.IsNullOrEmpty(Settings.DeviceCashDrawer)) Then
                    If (ms_cdCashDrawer Is Nothing) Then
                        If (String.IsNullOrEmpty(Settings.DeviceCashDrawer)) Then Exit Sub

                        If (Settings.DeviceCashDrawer = "Simulator") Then
                            ms_cdCashDrawer = New CashDrawerSimulator
                        ElseIf (Settings.DeviceCashDrawer = "Internal Serial Driver") Then
                            ms_cdCashDrawer = New CashDrawerSerial(
                                    Settings.SerialCashDrawerComPort,
                                    Settings.SerialCashDrawerBaudRate,
                                    Settings.SerialCashDrawerParity,
                                    Settings.SerialCashDrawerDataBits,
                                    Settings.SerialCashDrawerStopBits,
                                    Settings.SerialCashDrawerRtsCts,
                                    Settings.SerialCashDrawerDsrDtr,
                                    Settings.SerialCashDrawerXonXoff,
                                    Settings.SerialCashDrawerPin,
                                    Settings.SerialCashDrawerOnTime,
                                    Settings.SerialCashDrawerOffTime,
                                    Settings.SerialCashDrawerCommsMethod)
                        ElseIf (Settings.DeviceCashDrawer = "Windows Printer Raw") Then
                            ms_cdCashDrawer = New CashDrawerWindowsRaw(
                                Settings.WindowsCashDrawRawName,
                                    Settings.WindowsCashDrawerRawPin,
                                    Settings.WindowsCashDrawerRawOnTime,
                                    Settings.WindowsCashDrawerRawOffTime)
                        ElseIf (Settings.DeviceCashDrawer = "Evvazo RM5800") Then
                            ms_cdCashDrawer = New CashDrawerRM5800(
                                Settings.CashDrawerRM5800ComPort,
                                Settings.CashDrawerRM5800Pin,
                                Settings.CashDrawerRM5800OnTime,
                                Settings.CashDrawerRM5800OffTime)
                        ElseIf (ms_peExplorer IsNot Nothing) Then
                            ms_cdCashDrawer = New CashDrawerOpos(ms_peExplorer)
                        Else
                            ms_cdCashDrawer = Nothing
                        End If
                        If (ms_cdCashDrawer IsNot Nothing) Then
                            ms_cdCashDrawer.Initialize()
                            If (Not Settings.DeviceCashDrawerAutoClose) Then
                                ms_cdCashDrawer.Open()
                            End If
                        End If
                    Else
                        ms_cdCashDrawer.OnWatchdog()
                    End If
                End If
            Catch ex As ThreadAbortException
                Throw
            Catch ex As Exception
                DisposeDevice(ms_cdCashDrawer)
                ms_cdCashDrawer = Nothing
                Log.LogWarning(LOG_TAG, String.Format("Error in cash drawer watchdog: {0} - {1}", ex.GetType().Name, ex.Message))
            Finally
                ms_mCashDrawerMutex.ReleaseMutex()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns the Pop result when a drawer exists. With no drawer object it returns True only when
    ''' no drawer is configured, so an unconfigured drawer counts as success, and it returns False
    ''' when one is configured but missing. For example, with an empty DeviceCashDrawer the result
    ''' is True, and with a configured drawer whose open failed it is False. Any exception is traced
    ''' and gives False.
    ''' </summary>
    Public Shared Function KickCashDrawer() As Boolean
        Using toTrace As New TraceObject
            Try
                If (ms_cdCashDrawer IsNot Nothing) Then
                    ' In auto-close mode the drawer is opened only for this kick. The Finally
                    ' block below closes it again even if Pop throws.
                    If (Settings.DeviceCashDrawerAutoClose) Then
                        ms_cdCashDrawer.Open()
                    End If
                    Dim blnResult As Boolean
                    Try
                        blnResult = ms_cdCashDrawer.Pop()
                    Finally
                        If (Settings.DeviceCashDrawerAutoClose) Then
                            ms_cdCashDrawer.Close()
                        End If
                    End Try
                    Return blnResult
                Else
                    If (String.IsNullOrEmpty(Settings.DeviceCashDrawer)) Then
                        Return True
                    End If
                End If
                Return False
            Catch ex As Exception
                toTrace.Exception(ex)

                Return False
            End Try
        End Using
    End Function
#End Region

#Region "Printer"
    ''' <summary>
    ''' Builds printer #1 from Settings.DevicePrinter and calls Initialize. If that returns False, a
    ''' warning dialog owned by fOwner appears and the object is kept anyway. If it succeeds, the
    ''' printer is opened once and, in auto-close mode, closed again at once, because ReceiptPrint
    ''' reopens it for each job.
    ''' </summary>
    Public Shared Sub OpenReceiptPrinterDevice1(Optional fOwner As Windows.Forms.IWin32Window = Nothing)
        Using toTrace As New TraceObject
            If (ms_mPrinter1Mutex.WaitOne) Then
                Try
                    If (String.IsNullOrEmpty(Settings.DevicePrinter)) Then Exit Sub

                    ' Two simulator names are recognised and map to two separate simulator
                    ' classes.
                    If (Settings.DevicePrinter = "Simulator 1") Then
                        ms_pPrinter1 = New ReceiptPrinterSimulator1
                    ElseIf (Settings.DevicePrinter = "Simulator 2") Then
                        ms_pPrinter1 = New ReceiptPrinterSimulator2
                    ElseIf (Settings.DevicePrinter = "Internal Serial Driver") Then
                        ms_pPrinter1 = New ReceiptPrinterSerial(Settings.SerialPrinter1ComPort,
                                                                              Settings.SerialPrinter1BaudRate,
                                                                              Settings.SerialPrinter1Parity,
                                                                              Settings.SerialPrinter1DataBits,
                                                                              Settings.SerialPrinter1StopBits,
                                                                              Settings.SerialPrinter1XonXoff,
                                                                              Settings.SerialPrinter1RtsCts,
                                                                              Settings.SerialPrinter1DsrDtr,
                                                                              Settings.SerialPrinter1CommsMethod,
                                                                              Settings.SerialPrinter1Width,
                                                                              Settings.SerialPrinter1WidthPixels,
                                                                              Settings.SerialPrinter1CutDots,
                                                                              Settings.SerialPrinter1Language)
                    ElseIf (Settings.DevicePrinter = "Windows Printer Raw") Then
                        ms_pPrinter1 = New ReceiptPrinterWindowsRaw(
                            Settings.WindowsPrinterRaw1Name,
                            Settings.WindowsPrinterRaw1Width,
                            Settings.WindowsPrinterRaw1CutDots,
                            Settings.WindowsPrinterRaw1PrintAsBitmap,
                            Settings.WindowsPrinterRaw1Language)
                    ElseIf (Settings.DevicePrinter = "Evvazo RM5800") Then
                        ms_pPrinter1 = New ReceiptPrinterRM5800(
                            Settings.PrinterRM5800Printer1ComPort,
                            Settings.PrinterRM5800Printer1CutDots,
                            Settings.PrinterRM5800Printer1WidthPixels,
                            Settings.PrinterRM5800Printer1LeftMarginPixels,
                            Settings.PrinterRM5800Printer1RightMarginPixels,
                            Settings.PrinterRM5800Printer1FontSize,
                            Settings.PrinterRM5800Printer1IgnorePaperType,
                            Settings.PrinterRM5800Printer1EnableCutter)
                    ElseIf (ms_peExplorer IsNot Nothing) Then
                        ' Any other non-empty name becomes an OPOS receipt printer when the
                        ' explorer exists.
                        ms_pPrinter1 = New ReceiptPrinterOpos(ms_peExplorer, Settings.DevicePrinter)
                    Else
                        ms_pPrinter1 = Nothing
                    End If

                    If (ms_pPrinter1 IsNot Nothing) Then
                        If (Not ms_pPrinter1.Initialize) Then
                            MessageBox.Show(fOwner,
                                            "Receipt printer #1 failed to initialize. Receipt printer #1 may be unavailable.",
                                            LOG_TAG,
                                            MessageBoxButtons.OK,
                                            MessageBoxIcon.Exclamation)
                        Else
                            ms_pPrinter1.Open()

                            If (Settings.DevicePrinterAutoClose) Then
                                ms_pPrinter1.Close()
                            End If
                        End If
                    End If
                Catch ex As Exception
                    toTrace.Exception(ex)

                    ' The field is cleared so the printer counts as unavailable, and the error is
                    ' logged.
                    ms_pPrinter1 = Nothing
                    Log.LogError(LOG_TAG, "Error opening line printer #1 device.", ex)
                Finally
                    ms_mPrinter1Mutex.ReleaseMutex()
                End Try
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Disposes and clears printer #1 under its mutex, tracing and swallowing errors.
    ''' </summary>
    Private Shared Sub CloseReceiptPrinterDevice1()
        Using toTrace As New TraceObject
            If (ms_mPrinter1Mutex.WaitOne) Then
                Try
                    If (ms_pPrinter1 IsNot Nothing) Then
                        If (TypeOf ms_pPrinter1 Is IDisposable) Then
                            DirectCast(ms_pPrinter1, IDisposable).Dispose()
                        End If
                        ms_pPrinter1 = Nothing
                    End If
                Catch ex As Exception
                    toTrace.Exception(ex)

                Finally
                    ms_mPrinter1Mutex.ReleaseMutex()
                End Try
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Rebuilds a missing printer #1 without any dialog and ignores what Initialize returns. An
    ''' exception from Open or OnWatchdog discards the object so that a later pass can rebuild it.
    ''' </summary>
    Private Shared Sub WatchdogCheckPrinter1()
        If (ms_mPrinter1Mutex.WaitOne(0)) Then
            Try
                If (Not String.IsNullOrEmpty(Settings.DevicePrinter)) Then
                    If (ms_pPrinter1 Is Nothing) Then
                        If (String.IsNullOrEmpty(Settings.DevicePrinter)) Then Exit Sub

                        If (Settings.DevicePrinter = "Simulator 1") Then
                            ms_pPrinter1 = New ReceiptPrinterSimulator1
                        ElseIf (Settings.DevicePrinter = "Simulator 2") Then
                            ms_pPrinter1 = New ReceiptPrinterSimulator2
                        ElseIf (Settings.DevicePrinter = "Internal Serial Driver") Then
                            ms_pPrinter1 = New ReceiptPrinterSerial(
                                Settings.SerialPrinter1ComPort,
                                Settings.SerialPrinter1BaudRate,
                                Settings.SerialPrinter1Parity,
                                Settings.SerialPrinter1DataBits,
                                Settings.SerialPrinter1StopBits,
                                Settings.SerialPrinter1XonXoff,
                                Settings.SerialPrinter1RtsCts,
                                Settings.SerialPrinter1DsrDtr,
                                Settings.SerialPrinter1CommsMethod,
                                Settings.SerialPrinter1Width,
                                Settings.SerialPrinter1WidthPixels,
                                Settings.SerialPrinter1CutDots,
                                Settings.SerialPrinter1Language)
                        ElseIf (Settings.DevicePrinter = "Windows Printer Raw") Then
                            ms_pPrinter1 = New ReceiptPrinterWindowsRaw(
                            Settings.WindowsPrinterRaw1Name,
                            Settings.WindowsPrinterRaw1Width,
                            Settings.WindowsPrinterRaw1CutDots,
                            Settings.WindowsPrinterRaw1PrintAsBitmap,
                            Settings.WindowsPrinterRaw1Language)
                        ElseIf (Settings.DevicePrinter = "Evvazo RM5800") Then
                            ms_pPrinter1 = New ReceiptPrinterRM5800(
                                Settings.PrinterRM5800Printer1ComPort,
                                Settings.PrinterRM5800Printer1CutDots,
                                Settings.PrinterRM5800Printer1WidthPixels,
                                Settings.PrinterRM5800Printer1LeftMarginPixels,
                                Settings.PrinterRM5800Printer1RightMarginPixels,
                                Settings.PrinterRM5800Printer1FontSize,
                                Settings.PrinterRM5800Printer1IgnorePaperType,
                                Settings.PrinterRM5800Printer1EnableCutter)
                        ElseIf (ms_peExplorer IsNot Nothing) Then
                            ms_pPrinter1 = New ReceiptPrinterOpos(ms_peExplorer, Settings.DevicePrinter)
                        Else
                            ms_pPrinter1 = Nothing
                        End If

                        If (ms_pPrinter1 IsNot Nothing) Then
                            ms_pPrinter1.Initialize()
                            ms_pPrinter1.Open()

                            If (Settings.DevicePrinterAutoClose) Then
                                ms_pPrinter1.Close()
                            End If
                        End If
                    Else
                        ms_pPrinter1.OnWatchdog()
                    End If
                End If
            Catch ex As ThreadAbortException
                Throw
            Catch ex As Exception
                DisposeDevice(ms_pPrinter1)
                ms_pPrinter1 = Nothing
                Log.LogWarning(LOG_TAG, String.Format("Error in printer #1 watchdog: {0} - {1}", ex.GetType().Name, ex.Message))
            Finally
                ms_mPrinter1Mutex.ReleaseMutex()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Passes printer #1's mutex and its current object to the shared print routine. wwWindow is
    ''' handed through to the printer's own Print call.
    ''' </summary>
    Public Shared Sub ReceiptPrint1(lstReceipt As List(Of String), lavVoucher As LoyaltyAppVoucher, Optional wwWindow As Windows.Forms.IWin32Window = Nothing)
        ReceiptPrint(ms_mPrinter1Mutex, ms_pPrinter1, lstReceipt, lavVoucher, wwWindow)
    End Sub

    ''' <summary>
    ''' Bitmap counterpart of ReceiptPrint1, using the same mutex and printer object.
    ''' </summary>
    Public Shared Sub ReceiptPrint1Bitmap(bBitmap As Bitmap, wwWindow As Windows.Forms.IWin32Window)
        ReceiptPrintBitmap(ms_mPrinter1Mutex, ms_pPrinter1, bBitmap, wwWindow)
    End Sub

    ''' <summary>
    ''' Same creation, Initialize and auto-close rules as OpenReceiptPrinterDevice1, using the
    ''' DevicePrinter2 and Printer2 settings.
    ''' </summary>
    Public Shared Sub OpenReceiptPrinterDevice2(Optional fOwner As Windows.Forms.IWin32Window = Nothing)
        Using toTrace As New TraceObject
            If (ms_mPrinter2Mutex.WaitOne) Then
                Try
                    If (String.IsNullOrEmpty(Settings.DevicePrinter2)) Then Exit Sub

                    If (Settings.DevicePrinter2 = "Simulator 1") Then
                        ms_pPrinter2 = New ReceiptPrinterSimulator1
                    ElseIf (Settings.DevicePrinter2 = "Simulator 2") Then
                        ms_pPrinter2 = New ReceiptPrinterSimulator2
                    ElseIf (Settings.DevicePrinter2 = "Internal Serial Driver") Then
                        ms_pPrinter2 = New ReceiptPrinterSerial(
                            Settings.SerialPrinter2ComPort,
                            Settings.SerialPrinter2BaudRate,
                            Settings.SerialPrinter2Parity,
                            Settings.SerialPrinter2DataBits,
                            Settings.SerialPrinter2StopBits,
                            Settings.SerialPrinter2XonXoff,
                            Settings.SerialPrinter2RtsCts,
                            Settings.SerialPrinter2DsrDtr,
                            Settings.SerialPrinter2CommsMethod,
                            Settings.SerialPrinter2Width,
                            Settings.SerialPrinter2WidthPixels,
                            Settings.SerialPrinter2CutDots,
                            Settings.SerialPrinter2Language)
                    ElseIf (Settings.DevicePrinter2 = "Windows Printer Raw") Then
                        ms_pPrinter2 = New ReceiptPrinterWindowsRaw(
                            Settings.WindowsPrinterRaw2Name,
                            Settings.WindowsPrinterRaw2Width,
                            Settings.WindowsPrinterRaw2CutDots,
                            Settings.WindowsPrinterRaw2PrintAsBitmap,
                            Settings.WindowsPrinterRaw2Language)
                    ElseIf (Settings.DevicePrinter2 = "Evvazo RM5800") Then
                        ms_pPrinter2 = New ReceiptPrinterRM5800(
                            Settings.PrinterRM5800Printer2ComPort,
                            Settings.PrinterRM5800Printer2CutDots,
                            Settings.PrinterRM5800Printer2WidthPixels,
                            Settings.PrinterRM5800Printer2LeftMarginPixels,
                            Settings.PrinterRM5800Printer2RightMarginPixels,
                            Settings.PrinterRM5800Printer2FontSize,
                            Settings.PrinterRM5800Printer2IgnorePaperType,
                            Settings.PrinterRM5800Printer2EnableCutter)
                    ElseIf (ms_peExplorer IsNot Nothing) Then
                        ms_pPrinter2 = New ReceiptPrinterOpos(ms_peExplorer, Settings.DevicePrinter2)
                    Else
                        ms_pPrinter2 = Nothing
                    End If

                    If (ms_pPrinter2 IsNot Nothing) Then
                        If (Not ms_pPrinter2.Initialize) Then
                            MessageBox.Show(fOwner,
                                            "Receipt printer #2 failed to initialize. Receipt printer #2 may be unavailable.",
                                            LOG_TAG,
                                            MessageBoxButtons.OK,
                                            MessageBoxIcon.Exclamation)
                        Else
                            ms_pPrinter2.Open()

                            If (Settings.DevicePrinterAutoClose) Then
                                ms_pPrinter2.Close()
                            End If
                        End If
                    End If
                Catch ex As Exception
                    toTrace.Exception(ex)

                    ms_pPrinter2 = Nothing
                    Log.LogError(LOG_TAG, "Error opening line printer #2 device.", ex)
                Finally
                    ms_mPrinter2Mutex.ReleaseMutex()
                End Try
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Disposes and clears printer #2 under its own mutex.
    ''' </summary>
    Private Shared Sub CloseReceiptPrinterDevice2()
        Using toTrace As New TraceObject
            If (ms_mPrinter2Mutex.WaitOne) Then
                Try
                    If (ms_pPrinter2 IsNot Nothing) Then
                        If (TypeOf ms_pPrinter2 Is IDisposable) Then
                            DirectCast(ms_pPrinter2, IDisposable).Dispose()
                        End If
                        ms_pPrinter2 = Nothing
                    End If
                Catch ex As Exception
                    toTrace.Exception(ex)

                Finally
                    ms_mPrinter2Mutex.ReleaseMutex()
                End Try
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Same rebuild-or-check logic as WatchdogCheckPrinter1, for the second printer.
    ''' </summary>
    Private Shared Sub WatchdogCheckPrinter2()
        If (ms_mPrinter2Mutex.WaitOne(0)) Then
            Try
                If (Not String.IsNullOrEmpty(Settings.DevicePrinter2)) Then
                    If (ms_pPrinter2 Is Nothing) Then
                        If (String.IsNullOrEmpty(Settings.DevicePrinter2)) Then Exit Sub

                        If (Settings.DevicePrinter2 = "Simulator 1") Then
                            ms_pPrinter2 = New ReceiptPrinterSimulator1
                        ElseIf (Settings.DevicePrinter2 = "Simulator 2") Then
                            ms_pPrinter2 = New ReceiptPrinterSimulator2
                        ElseIf (Settings.DevicePrinter2 = "Internal Serial Driver") Then
                            ms_pPrinter2 = New ReceiptPrinterSerial(
                                Settings.SerialPrinter2ComPort,
                                Settings.SerialPrinter2BaudRate,
                                Settings.SerialPrinter2Parity,
                                Settings.SerialPrinter2DataBits,
                                Settings.SerialPrinter2StopBits,
                                Settings.SerialPrinter2XonXoff,
                                Settings.SerialPrinter2RtsCts,
                                Settings.SerialPrinter2DsrDtr,
                                Settings.SerialPrinter2CommsMethod,
                                Settings.SerialPrinter2Width,
                                Settings.SerialPrinter2WidthPixels,
                                Settings.SerialPrinter2CutDots,
                                Settings.SerialPrinter2Language)
                        ElseIf (Settings.DevicePrinter2 = "Windows Printer Raw") Then
                            ms_pPrinter2 = New ReceiptPrinterWindowsRaw(
                                Settings.WindowsPrinterRaw2Name,
                                Settings.WindowsPrinterRaw2Width,
                                Settings.WindowsPrinterRaw2CutDots,
                                Settings.WindowsPrinterRaw2PrintAsBitmap,
                                Settings.WindowsPrinterRaw2Language)
                        ElseIf (Settings.DevicePrinter2 = "Evvazo RM5800") Then
                            ms_pPrinter2 = New ReceiptPrinterRM5800(
                                Settings.PrinterRM5800Printer2ComPort,
                                Settings.PrinterRM5800Printer2CutDots,
                                Settings.PrinterRM5800Printer2WidthPixels,
                                Settings.PrinterRM5800Printer2LeftMarginPixels,
                                Settings.PrinterRM5800Printer2RightMarginPixels,
                                Settings.PrinterRM5800Printer2FontSize,
                                Settings.PrinterRM5800Printer2IgnorePaperType,
                                Settings.PrinterRM5800Printer2EnableCutter)
                        ElseIf (ms_peExplorer IsNot Nothing) Then
                            ms_pPrinter2 = New ReceiptPrinterOpos(ms_peExplorer, Settings.DevicePrinter2)
                        Else
                            ms_pPrinter2 = Nothing
                        End If

                        If (ms_pPrinter2 IsNot Nothing) Then
                            ms_pPrinter2.Initialize()
                            ms_pPrinter2.Open()

                            If (Settings.DevicePrinterAutoClose) Then
                                ms_pPrinter2.Close()
                            End If
                        End If
                    Else
                        ms_pPrinter2.OnWatchdog()
                    End If
                End If
            Catch ex As ThreadAbortException
                Throw
            Catch ex As Exception
                DisposeDevice(ms_pPrinter2)
                ms_pPrinter2 = Nothing
                Log.LogWarning(LOG_TAG, String.Format("Error in printer #2 watchdog: {0} - {1}", ex.GetType().Name, ex.Message))
            Finally
                ms_mPrinter2Mutex.ReleaseMutex()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Routes a text receipt to printer #2 through the shared retry routine.
    ''' </summary>
    Public Shared Sub ReceiptPrint2(lstReceipt As List(Of String), lavVoucher As LoyaltyAppVoucher, Optional wwWindow As Windows.Forms.IWin32Window = Nothing)
        ReceiptPrint(ms_mPrinter2Mutex, ms_pPrinter2, lstReceipt, lavVoucher, wwWindow)
    End Sub

    ''' <summary>
    ''' Routes a bitmap to printer #2 through the shared bitmap routine.
    ''' </summary>
    Public Shared Sub ReceiptPrint2Bitmap(bBitmap As Bitmap, wwWindow As Windows.Forms.IWin32Window)
        ReceiptPrintBitmap(ms_mPrinter2Mutex, ms_pPrinter2, bBitmap, wwWindow)
    End Sub

    ''' <summary>
    ''' Prints one receipt while holding the printer's mutex and retries on a PrinterErrorException
    ''' while the user keeps choosing OK. The inner Finally releases the mutex before the outer
    ''' Catch runs, so the error dialog never holds the printer lock. Each retry prints the whole
    ''' job again from the start. Cancel ends the loop, and any other exception type passes to the
    ''' caller.
    ''' </summary>
    Private Shared Sub ReceiptPrint(mPrinterMutex As Mutex, pPrinter As ReceiptPrinter, lstReceipt As List(Of String), lavVoucher As LoyaltyAppVoucher, wwWindow As Windows.Forms.IWin32Window)
        Do
            Try
                If (mPrinterMutex.WaitOne) Then
                    Try
                        ' With no printer object nothing is printed, and the loop ends through the
                        ' Exit Do below without any error.
                        If (pPrinter IsNot Nothing) Then
                            If (Settings.DevicePrinterAutoClose) Then
                                pPrinter.Open()
                            End If

                            ' The Finally block closes an auto-close printer even when Print
                            ' throws. Each retry therefore starts from a closed device and opens
                            ' it again.
                            Try
                                pPrinter.Print(lstReceipt, lavVoucher, wwWindow)
                            Finally
                                If (Settings.DevicePrinterAutoClose) Then
                                    pPrinter.Close()
                                End If
                            End Try
                        End If
                    Finally
                        mPrinterMutex.ReleaseMutex()
                    End Try
                End If
                Exit Do
            Catch ex As PrinterErrorException
                Log.LogWarning(LOG_TAG, String.Format("Receipt print returned an error: {0}", ex.Message))

                ' The dialog is owned by the primary form, not by wwWindow. The format puts two
                ' line breaks before and after the printer's message, for example "errors:" +
                ' blank line + message + blank line + the OK/Cancel instruction.
                If (MessageBox.Show(g_objDisplayManager.PrimaryForm,
                                    String.Format("Receipt printer encountered the following error(s):{0}{1}{2}{3}{4}Fix these errors and press OK to print again, or Cancel to abort.", ControlChars.NewLine, ControlChars.NewLine, ex.Message, ControlChars.NewLine, ControlChars.NewLine),
                                    "Printer Error",
                                    MessageBoxButtons.OKCancel,
                                    MessageBoxIcon.Exclamation,
                                    MessageBoxDefaultButton.Button1) <> Windows.Forms.DialogResult.OK) Then
                    Exit Do
                End If
            End Try
        Loop
    End Sub

    ''' <summary>
    ''' Bitmap counterpart of ReceiptPrint, with the same mutex handling, auto-close handling and
    ''' OK-to-retry loop around PrintBitmap.
    ''' </summary>
    Public Shared Sub ReceiptPrintBitmap(mPrinterMutex As Mutex, pPrinter As ReceiptPrinter, bBitmap As Bitmap, wwWindow As Windows.Forms.IWin32Window)
        Do
            Try
                If (mPrinterMutex.WaitOne) Then
                    Try
                        If (pPrinter IsNot Nothing) Then
                            If (Settings.DevicePrinterAutoClose) Then
                                pPrinter.Open()
                            End If

                            Try
                                pPrinter.PrintBitmap(bBitmap, wwWindow)
                            Finally
                                If (Settings.DevicePrinterAutoClose) Then
                                    pPrinter.Close()
                                End If
                            End Try
                        End If
                    Finally
                        mPrinterMutex.ReleaseMutex()
                    End Try
                End If
                Exit Do
            Catch ex As PrinterErrorException
                Log.LogWarning(LOG_TAG, String.Format("Receipt print returned an error: {0}", ex.Message))

                If (MessageBox.Show(g_objDisplayManager.PrimaryForm,
                                    String.Format("Receipt printer encountered the following error(s):{0}{1}{2}{3}{4}Fix these errors and press OK to print again, or Cancel to abort.", ControlChars.NewLine, ControlChars.NewLine, ex.Message, ControlChars.NewLine, ControlChars.NewLine),
                                    "Printer Error",
                                    MessageBoxButtons.OKCancel,
                                    MessageBoxIcon.Exclamation,
                                    MessageBoxDefaultButton.Button1) <> Windows.Forms.DialogResult.OK) Then
                    Exit Do
                End If
            End Try
        Loop
    End Sub
#End Region

#Region "Serial Receipt"
    ''' <summary>
    ''' Unlike the other devices, this is chosen by an enabled flag and a method enum rather than a
    ''' device name. When the output is disabled the field is left as it was. If the enum matches
    ''' neither case, no object is created. An exception from Open clears the field and is logged.
    ''' </summary>
    Public Shared Sub OpenSerialReceiptDevice()
        If (ms_mSerialReceiptMutex.WaitOne) Then
            Try
                If (Not Settings.SerialReceiptEnabled) Then Exit Sub

                Select Case Settings.SerialReceiptMethod
                    Case clsSettings.SerailReceiptMethodEnum.Serial
                        ms_crSerialReceipt = New SerialReceiptSerial
                    Case clsSettings.SerailReceiptMethodEnum.TCP
                        ms_crSerialReceipt = New SerialReceiptTcp
                End Select
                If (ms_crSerialReceipt IsNot Nothing) Then
                    ms_crSerialReceipt.Open()
                End If
            Catch ex As Exception
                ms_crSerialReceipt = Nothing
                Log.LogError(LOG_TAG, "Error opening serial receipt device.", ex)
            Finally
                ms_mSerialReceiptMutex.ReleaseMutex()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Calls Close before Dispose. If either throws, the exception is swallowed and the field keeps
    ''' its reference.
    ''' </summary>
    Public Shared Sub CloseSerialReceiptDevice()
        If (ms_mSerialReceiptMutex.WaitOne) Then
            Try
                If (ms_crSerialReceipt IsNot Nothing) Then
                    ms_crSerialReceipt.Close()
                    If (TypeOf ms_crSerialReceipt Is IDisposable) Then
                        DirectCast(ms_crSerialReceipt, IDisposable).Dispose()
                    End If
                    ms_crSerialReceipt = Nothing
                End If
            Catch ex As Exception

            Finally
                ms_mSerialReceiptMutex.ReleaseMutex()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' When enabled, a missing output is created and opened. OnWatchdog then runs in the same pass,
    ''' even on an object just created. Any exception disposes and clears the object for the next
    ''' attempt.
    ''' </summary>
    Private Shared Sub WatchdogCheckSerialReceipt()
        If (ms_mSerialReceiptMutex.WaitOne(0)) Then
            Try
                If (Settings.SerialReceiptEnabled) Then
                    If (ms_crSerialReceipt Is Nothing) Then
                        Select Case Settings.SerialReceiptMethod
                            Case clsSettings.SerailReceiptMethodEnum.Serial
                                ms_crSerialReceipt = New SerialReceiptSerial
                            Case clsSettings.SerailReceiptMethodEnum.TCP
                                ms_crSerialReceipt = New SerialReceiptTcp
                        End Select

                        If (ms_crSerialReceipt IsNot Nothing) Then
                            ms_crSerialReceipt.Open()
                        End If
                    End If
                    If (ms_crSerialReceipt IsNot Nothing) Then
                        ms_crSerialReceipt.OnWatchdog()
                    End If
                End If
            Catch ex As Exception
                DisposeDevice(ms_crSerialReceipt)
                ms_crSerialReceipt = Nothing
                Log.LogWarning(LOG_TAG, String.Format("Error in serial receipt watchdog: {0} - {1}", ex.GetType().Name, ex.Message))
            Finally
                ms_mSerialReceiptMutex.ReleaseMutex()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Blocks on the serial receipt mutex and sends the lines if an output exists. Errors are
    ''' logged, not thrown, so a failed send does not interrupt the caller the way a printer error
    ''' does.
    ''' </summary>
    Public Shared Sub SerialReceiptPrint(lstReceipt As List(Of String))
        If (ms_mSerialReceiptMutex.WaitOne) Then
            Try
                If (ms_crSerialReceipt IsNot Nothing) Then
                    ms_crSerialReceipt.SendReceipt(lstReceipt)
                End If
            Catch ex As Exception
                Log.LogError(LOG_TAG, "Error in serial receipt", ex)
            Finally
                ms_mSerialReceiptMutex.ReleaseMutex()
            End Try
        End If
    End Sub
#End Region

#Region "Line Display"
    ''' <summary>
    ''' There is no early exit for an empty setting. An empty name fails every named test and sets
    ''' the field to Nothing. The OPOS display is built from the explorer alone, and no Initialize
    ''' or Open call is made here.
    ''' </summary>
    Public Shared Sub OpenLineDisplayDevice()
        Using toTrace As New TraceObject
            If (ms_mLineDisplayMutex.WaitOne) Then
                Try
                    If (Settings.DeviceLineDisplay = "Internal Serial Driver") Then
                        ms_ldLineDisplay = New LineDisplaySerial
                    ElseIf (Settings.DeviceLineDisplay = "Simulator") Then
                        ms_ldLineDisplay = New LineDisplaySimulator
                    ElseIf ((Not String.IsNullOrEmpty(Settings.DeviceLineDisplay)) AndAlso (ms_peExplorer IsNot Nothing)) Then
                        ms_ldLineDisplay = New LineDisplayOpos(ms_peExplorer)
                    Else
                        ms_ldLineDisplay = Nothing
                    End If
                Catch ex As Exception
                    toTrace.Exception(ex)

                    ms_ldLineDisplay = Nothing
                    Log.LogError(LOG_TAG, "Error opening line display device.", ex)
                Finally
                    ms_mLineDisplayMutex.ReleaseMutex()
                End Try
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Disposes and clears the line display under its mutex, tracing and swallowing errors.
    ''' </summary>
    Private Shared Sub CloseLineDisplayDevice()
        Using toTrace As New TraceObject
            If (ms_mLineDisplayMutex.WaitOne) Then
                Try
                    If (ms_ldLineDisplay IsNot Nothing) Then
                        If (TypeOf ms_ldLineDisplay Is IDisposable) Then
                            DirectCast(ms_ldLineDisplay, IDisposable).Dispose()
                        End If
                        ms_ldLineDisplay = Nothing
                    End If
                Catch ex As Exception
                    toTrace.Exception(ex)

                Finally
                    ms_mLineDisplayMutex.ReleaseMutex()
                End Try
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Not run by the monitor thread. Each Display method calls it on the caller's thread before
    ''' updating the screen, so a missing display is retried just before it is needed. WaitOne(0)
    ''' skips the retry when another thread holds the display mutex. Construction errors are caught
    ''' by the inner Try and only leave the field Nothing.
    ''' </summary>
    Private Shared Sub WatchdogCheckLineDisplay()
        Using toTrace As New TraceObject
            If (ms_mLineDisplayMutex.WaitOne(0)) Then
                Try
                    ' Only a missing display is built here, and an existing one is never checked.
                    If ((Not String.IsNullOrEmpty(Settings.DeviceLineDisplay)) AndAlso (ms_ldLineDisplay Is Nothing)) Then
                        Try
                            If (Settings.DeviceLineDisplay = "Internal Serial Driver") Then
                                ms_ldLineDisplay = New LineDisplaySerial
                            ElseIf (Settings.DeviceLineDisplay = "Simulator") Then
                                ms_ldLineDisplay = New LineDisplaySimulator
                            ElseIf (ms_peExplorer IsNot Nothing) Then
                                ms_ldLineDisplay = New LineDisplayOpos(ms_peExplorer)
                            Else
                                ms_ldLineDisplay = Nothing
                            End If
                        Catch ex As Exception
                            ms_ldLineDisplay = Nothing
                        End Try
                    End If
                Catch ex As ThreadAbortException
                    Throw
                Catch ex As Exception
                    ' Reached only if something outside the inner construction Try throws. The
                    ' display is then discarded and a warning is logged.
                    DisposeDevice(ms_ldLineDisplay)
                    ms_ldLineDisplay = Nothing
                    Log.LogWarning(LOG_TAG, String.Format("Error in line display watchdog: {0} - {1}", ex.GetType().Name, ex.Message))
                Finally
                    ms_mLineDisplayMutex.ReleaseMutex()
                End Try
            End If
        End Using
    End Sub

    Public Shared Sub DisplayClear()
        Using toTrace As New TraceObject
            ' The lazy check runs first and releases its mutex, then the blocking wait below takes
            ' the mutex again for the actual update.
            WatchdogCheckLineDisplay()

            If (ms_mLineDisplayMutex.WaitOne) Then
                Try
                    ms_ldLineDisplay?.ClearDisplay()
                Finally
                    ms_mLineDisplayMutex.ReleaseMutex()
                End Try
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Lays the text out in a buffer sized to the display's columns and rows, centred at the top,
    ''' then sends the whole buffer in one SetDisplay call.
    ''' </summary>
    Public Shared Sub DisplayShowGreetingText(strText As String)
        Using toTrace As New TraceObject
            WatchdogCheckLineDisplay()

            If (ms_mLineDisplayMutex.WaitOne) Then
                Try
                    If (ms_ldLineDisplay IsNot Nothing) Then
                        Dim cbBuffer As New CompositingBuffer(ms_ldLineDisplay.Columns, ms_ldLineDisplay.Rows)
                        cbBuffer.Composit(strText, CompositingTextAlign.TopCenter)
                        ms_ldLineDisplay.SetDisplay(cbBuffer)
                    End If
                Finally
                    ms_mLineDisplayMutex.ReleaseMutex()
                End Try
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Compiles the totals lines before taking the display mutex, so formatting work never holds
    ''' the lock. The description and the right-aligned totals block are laid into one buffer sized
    ''' to the display.
    ''' </summary>
    Public Shared Sub DisplayShowProduct(decQuantity As Decimal,
                                         decWeight As Decimal,
                                         strDescription As String,
                                         decPricePerUnitIncTax As Decimal,
                                         blnWeightBased As Boolean,
                                         blnManualWeight As Boolean,
                                         blnManualPrice As Boolean,
                                         blnIsWeightCalculated As Boolean)
        Dim lstLines As List(Of String) = CompileProductTotals(decQuantity,
                                                               decWeight,
                                                               decPricePerUnitIncTax,
                                                               blnWeightBased,
                                                               blnManualWeight,
                                                               blnManualPrice,
                                                               blnIsWeightCalculated)

        ' A single-space entry is inserted above the compiled lines. For example, a 0.350 kg item
        ' becomes " ", "0.350kg N", "@", "$12.00/kg", "$4.20" before compositing, bottom-right
        ' aligned.
        lstLines.Insert(0, " ")

        WatchdogCheckLineDisplay()

        If (ms_mLineDisplayMutex.WaitOne) Then
            Try
                If (ms_ldLineDisplay IsNot Nothing) Then
                    Dim cbBuffer As New CompositingBuffer(ms_ldLineDisplay.Columns, ms_ldLineDisplay.Rows)
                    cbBuffer.Composit(strDescription)
                    cbBuffer.Composit(lstLines, CompositingTextAlign.BottomRight, CompositingFlags.DontTrim)
                    ms_ldLineDisplay?.SetDisplay(cbBuffer)
                End If
            Finally
                ms_mLineDisplayMutex.ReleaseMutex()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Writes the caption, then the price in the current culture's currency format with two
    ''' decimals, prefixed by two spaces and passed with DontTrim, bottom-right. For example, with a
    ''' $ currency, 7.5 is shown as "  $7.50".
    ''' </summary>
    Public Shared Sub DisplayShowTotal(strText As String, decPrice As Decimal)
        Using toTrace As New TraceObject
            WatchdogCheckLineDisplay()

            If (ms_mLineDisplayMutex.WaitOne) Then
                Try
                    If (ms_ldLineDisplay IsNot Nothing) Then
                        Dim cbBuffer As New CompositingBuffer(ms_ldLineDisplay.Columns, ms_ldLineDisplay.Rows)
                        cbBuffer.Composit(strText)
                        cbBuffer.Composit("  " + decPrice.ToString("C2"), CompositingTextAlign.BottomRight, CompositingFlags.DontTrim)
                        ms_ldLineDisplay.SetDisplay(cbBuffer)
                    End If
                Finally
                    ms_mLineDisplayMutex.ReleaseMutex()
                End Try
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Builds the right-hand totals lines for the display: a quantity or weight entry, a joining
    ''' symbol, a unit price, and finally the extended price. The four branches cover every flag
    ''' combination: weight-based items split on manual price or calculated weight, then on manual
    ''' weight, and all other items take the last branch.
    ''' </summary>
    Private Shared Function CompileProductTotals(decQuantity As Decimal,
                                                 decWeight As Decimal,
                                                 decPricePerUnitIncTax As Decimal,
                                                 blnWeightBased As Boolean,
                                                 blnManualWeight As Boolean,
                                                 blnManualPrice As Boolean,
                                                 blnIsWeightCalculated As Boolean) As List(Of String)
        Dim lstResult As New List(Of String),
            decPrice As Decimal

        ' For example, a weight-based item at 12.00 per kg, 0.350 kg and quantity 1 gives 12.00 ×
        ' 0.350 × 1 = 4.20. A counted item at 2.50 with quantity 3 gives 7.50.
        If (blnWeightBased) Then
            decPrice = decPricePerUnitIncTax * decWeight * decQuantity
        Else
            decPrice = decPricePerUnitIncTax * decQuantity
        End If
        ' Manual-price or calculated-weight items show placeholders instead of a weight and unit
        ' price, but the computed total is still added last. For example, with WeightDecimalPlaces
        ' 3 the first line is "-.---kg N", and with 0 it is "-kg N".
        If ((blnWeightBased) AndAlso (blnManualPrice OrElse blnIsWeightCalculated)) Then
            lstResult.Add("-" & IIf(Config.WeightDecimalPlaces > 0, "." & New String("-"c, Config.WeightDecimalPlaces), "") & "kg N")
            lstResult.Add("@")
            lstResult.Add("$-.--/kg")
        ElseIf ((blnWeightBased) AndAlso (blnManualWeight)) Then
            lstResult.Add(decWeight.ToString("N" & Config.WeightDecimalPlaces) & "kg* N")
            lstResult.Add("@")
            lstResult.Add(decPricePerUnitIncTax.ToString("C2") & "/kg")
        ElseIf ((blnWeightBased) AndAlso (Not blnManualWeight)) Then
            lstResult.Add(decWeight.ToString("N" & Config.WeightDecimalPlaces) & "kg N")
            lstResult.Add("@")
            lstResult.Add(decPricePerUnitIncTax.ToString("C2") & "/kg")
        ElseIf (Not blnWeightBased) Then
            If (blnManualPrice OrElse blnIsWeightCalculated) Then
                ' The Decimal is converted to a String by implicit VB conversion, so a quantity of
                ' 3 appears as "3", in the current culture's format.
                lstResult.Add(decQuantity)
                lstResult.Add("x")
                lstResult.Add("$-.--/ea")
            Else
                lstResult.Add(decQuantity)
                lstResult.Add("x")
                lstResult.Add(decPricePerUnitIncTax.ToString("C2") & "/ea")
            End If
        End If

        ' The extended price is always the last line, formatted with two decimals in the current
        ' culture's currency. Callers rely on this order when compositing the block.
        lstResult.Add(decPrice.ToString("C2"))

        Return lstResult
    End Function
#End Region

End Class

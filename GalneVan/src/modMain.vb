' Starts the point-of-sale application and keeps it to a single running instance. Main shows a
' splash screen, sets up logging, then repeats a loop that loads settings, tests the database,
' upgrades it and loads configuration; a failure offers the configuration form and, on OK, starts
' the loop again, while any refusal ends startup. StartupFrontEnd then opens the hardware, picks
' the EFTPOS and label printer drivers, and runs the message loop until the front end exits, after
' which it tears everything down in reverse. While the loop runs, EventHandlerAppConfigChanged
' reapplies configuration to the same module fields and globals (Settings, g_strConnectionString,
' g_objEFTPOS, g_lpLabelPrinter) without a restart.
Imports System.Threading
Imports Valtatia.Logging
Imports System.Configuration
Imports System.IO.File
Imports System.Data.SqlClient

Module modMain

    ''' <summary>
    ''' Created after the line display device is opened in StartupFrontEnd and disposed when the
    ''' front end shuts down.
    ''' </summary>
    Private m_objLineDisplay As clsLineDisplayDriver			'Line display for currently selected devices

    ''' <summary>
    ''' Named and not owned at creation; Main takes it with a zero wait, so a second process that
    ''' uses the same name finds it held and quits.
    ''' </summary>
    Private m_mMutex As New Mutex(False, "PCS-POS")             'Mutex used to make sure only 1 instance of main loop runs

    Private m_objSplash As frmSplash

    Private m_fllFileLog As FileLogListener
    Private m_dllDatabaseLog As DatabaseLogListener

    Private m_apCurrAppProfile As AppProfile

    Private m_claArgs As CommandLineArgs

    ''' <summary>
    ''' Tags whose log level is raised to Debug on both the file and database listeners when
    ''' Config.DebugLogEFTCalls is set.
    ''' </summary>
    Private ReadOnly m_astrEftLogTags() As String = {"SaleManager", "Tender", "LinklyTCPProvider", "EftposProviderLinklyTCP"}

    Public ReadOnly Property CurrAppProfile As AppProfile
        Get
            Return m_apCurrAppProfile
        End Get
    End Property

    <STAThread>
    Public Sub Main()

        Using toTrace As New TraceObject
            Try
                Application.EnableVisualStyles()

                ' Both handlers log the error as fatal and pass it to HandleFatalError.
                AddHandler Application.ThreadException, AddressOf ThreadExceptionHandler
                AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf UnhandledExceptionHandler

                '=== COMMAND LINE ARGS ===
                m_claArgs = New CommandLineArgs()
                ' Kept in a field so that other code can read it through CurrAppProfile.
                m_apCurrAppProfile = m_claArgs.AppProfile

                '=== STYLE ===
                Style.LoadStyles()

                m_objSplash = New frmSplash()
                m_objSplash.Show()
                ' No message loop is running yet, so Refresh forces the splash to paint before the
                ' slow steps below.
                m_objSplash.Refresh()

                m_objSplash.SetLoadingState("Initializing...", 0)

                '=== CHECK FOR ALREADY RUNNING INSTANCE ===
                If Not m_mMutex.WaitOne(TimeSpan.Zero, True) Then
                    ' Reached when another process already holds the mutex; no log listener has
                    ' been added yet, so this exit is not logged.
                    MsgBox("The POS system is already running. Please exit the existing instance before starting a new one.", MsgBoxStyle.Exclamation, "Error")

                    m_objSplash.Close()
                    m_objSplash.Dispose()
                    m_objSplash = Nothing

                    Exit Sub
                End If

                ' The console listener uses the command-line level and is never changed
                ' afterwards.
                Log.AddListener(New Valtatia.Logging.ConsoleLogListener(m_claArgs.ConsoleLogLevel))

                '=== FILE LOG ===
                m_fllFileLog = New Valtatia.Logging.FileLogListener(m_claArgs.LogLevel, clsSettings.LogPath, "Log")

                ' Tag levels are set before the listener is added, so EFT debug messages are
                ' caught from the first entry.
                If Config.DebugLogEFTCalls Then
                    SetTagLogLevels(m_fllFileLog, Valtatia.Logging.LogLevel.Debug, m_astrEftLogTags)
                End If

                Log.AddListener(m_fllFileLog)

                Log.LogInfo("POS startup. Version=" & POSVersion.ToString)

                '=== MAIN LOOP ===
                Do
                    ' OK when the database answered, otherwise whatever frmConnecting returned;
                    ' the If chain below branches on this value.
                    Dim dlrResult As DialogResult

                    m_objSplash.SetLoadingState("Loading Config...", 0)

                    '=== LOAD SETTINGS ===
                    Try
                        ' Each pass of the loop reads settings again, so a change saved from
                        ' frmConfig takes effect on the next pass.
                        Settings = clsSettings.LoadSettings()
                    Catch ex As Exception
                        Log.LogError("Error loading settings", ex)
                        toTrace.Exception(ex)

                        If MsgBox("Settings failed to load." & vbCrLf & vbCrLf &
                                "Do you want to reconfigure application?", MsgBoxStyle.Critical Or MsgBoxStyle.YesNo, "Configuration Error") = MsgBoxResult.Yes Then

                            ' The failed settings are replaced with a new object before the form
                            ' opens; OK restarts the loop, and any other result ends startup.
                            Settings = New clsSettings

                            Using frmCfg As New frmConfig
                                If frmCfg.ShowDialog(m_objSplash) = DialogResult.OK Then
                                    Continue Do
                                Else
                                    m_objSplash.Close()
                                    m_objSplash.Dispose()
                                    m_objSplash = Nothing

                                    Exit Sub
                                End If
                            End Using
                        Else
                            m_objSplash.Close()
                            m_objSplash.Dispose()
                            m_objSplash = Nothing

                            Exit Sub
                        End If
                    End Try

                    ' A level given on the command line wins over the stored one; until this line
                    ' the file log used the level passed to its constructor.
                    m_fllFileLog.MinLogLevel = If(m_claArgs.LogLevel_Specified, m_claArgs.LogLevel, Settings.LogLevel)

                    m_objSplash.SetLoadingState("Contacting Database...", 0)

                    '=== TEST DB CONNECTION ===
                    dlrResult = DialogResult.OK
                    ' Waits up to five seconds. On failure, frmConnecting decides the outcome: OK
                    ' goes on, Yes opens configuration, and anything else exits.
                    If Not TestDatabaseConnection(5) Then
                        Using frmCnct As New frmConnecting()
                            frmCnct.ConnectionString = Settings.ConnectionString
                            dlrResult = frmCnct.ShowDialog(m_objSplash)
                        End Using
                    End If

                    If dlrResult = DialogResult.OK Then

                        ' When CheckAndUpgradeDatabase returns False, startup ends with no further
                        ' prompt.
                        m_objSplash.SetLoadingState("Checking database version...", 0)

                        '=== CHECK FOR DATABASE UPGRADE ===
                        If Not CheckAndUpgradeDatabase(Settings.ConnectionString) Then
                            m_objSplash.Close()
                            m_objSplash.Dispose()
                            m_objSplash = Nothing

                            Exit Sub
                        End If

                        m_objSplash.SetLoadingState("Retrieving Settings...", 5)

                        ' Must be set before Config.LoadConfig and InitializeTransactionState,
                        ' which read configuration and transaction states through this connection
                        ' string.
                        g_strConnectionString = Settings.ConnectionString
                        Config.LoadConfig(g_strConnectionString)
                        g_strSmsConnectionString = Config.SQLConnectionSMS()

                        '=== DATABASE LOG ===
                        If Config.EnableDatabaseLog OrElse m_claArgs.DatabaseLogLevel_Specified = True Then
                            ' Created only when configuration enables it or the command line names
                            ' a level; the command-line level takes precedence over the configured
                            ' one.
                            m_dllDatabaseLog = New DatabaseLogListener

                            m_dllDatabaseLog.MinLogLevel = If(m_claArgs.DatabaseLogLevel_Specified,
                                m_claArgs.DatabaseLogLevel, Config.DatabaseLogLevel)

                            If Config.DebugLogEFTCalls Then
                                SetTagLogLevels(m_dllDatabaseLog, LogLevel.Debug, m_astrEftLogTags)
                            End If

                            Log.AddListener(m_dllDatabaseLog)
                        End If

                        '=== POSSYNC ===
                        PosSync.Connect()

                        '=== TRANSACTION STATES ===
                        InitializeTransactionState()

                        '=== WAIT FOR APPLICATION CONFIG EVENT ===
                        AddHandler ApplicationMessager.AppConfigChanged, AddressOf EventHandlerAppConfigChanged

                        ' Cancelling this form undoes the handler and the PosSync connection made
                        ' above. OK raises the config-changed notification, for which the handler
                        ' was added just before.
                        If String.IsNullOrEmpty(Settings.ConnectionString) OrElse String.IsNullOrEmpty(Settings.TerminalName) Then
                            Using objForm As New frmConfig()
                                If Not objForm.ShowDialog() = DialogResult.OK Then
                                    RemoveHandler ApplicationMessager.AppConfigChanged, AddressOf EventHandlerAppConfigChanged

                                    PosSync.Close()

                                    m_objSplash.Close()
                                    m_objSplash.Dispose()
                                    m_objSplash = Nothing

                                    Exit Sub
                                End If

                                ApplicationMessager.OnAppConfigChanged()
                            End Using
                        End If

                        '=== FRONT END ===
                        StartupFrontEnd()

                        '=== END ===
                        RemoveHandler ApplicationMessager.AppConfigChanged, AddressOf EventHandlerAppConfigChanged

                        ' Shutdown runs only after StartupFrontEnd returns, which happens once the
                        ' message loop has ended.
                        PosSync.Close()

                        ' Released on the same thread that acquired it. This is the only path that
                        ' releases it; every other exit leaves it held until the process ends.
                        m_mMutex.ReleaseMutex()
                        m_mMutex.Dispose()
                        m_mMutex = Nothing

                        Exit Do

                    ElseIf dlrResult = DialogResult.Yes Then
                        ' Yes from frmConnecting means the user asked to change the configuration;
                        ' OK on the form retries the whole loop.
                        Using frmCfg As New frmConfig
                            If frmCfg.ShowDialog(m_objSplash) = DialogResult.OK Then
                                Continue Do
                            Else
                                m_objSplash.Close()
                                m_objSplash.Dispose()
                                m_objSplash = Nothing

                                Exit Sub
                            End If
                        End Using
                    Else
                        m_objSplash.Close()
                        m_objSplash.Dispose()
                        m_objSplash = Nothing

                        Exit Sub
                    End If
                Loop

            Catch ex As Exception
                ' Any exception that escapes startup or the front end ends up here; the
                ' application then stops without another prompt.
                Log.LogError("Error in main routine", ex)
                toTrace.Exception(ex)
            Finally
                ' Listeners are detached before disposal so that later log calls do not reach a
                ' disposed listener. After the Using block, the End statement terminates the
                ' process even if other threads are still running.
                If m_fllFileLog IsNot Nothing Then
                    Log.RemoveListener(m_fllFileLog)

                    If TypeOf m_fllFileLog Is IDisposable Then
                        DirectCast(m_fllFileLog, IDisposable).Dispose()
                    End If

                    m_fllFileLog = Nothing
                End If

                If m_dllDatabaseLog IsNot Nothing Then
                    Log.RemoveListener(m_dllDatabaseLog)

                    If TypeOf m_dllDatabaseLog Is IDisposable Then DirectCast(m_dllDatabaseLog, IDisposable).Dispose()

                    m_dllDatabaseLog = Nothing
                End If
            End Try
        End Using

        End
    End Sub

    Private Sub ThreadExceptionHandler(sender As Object, e As ThreadExceptionEventArgs)
        Log.LogFatal("Fatal error in thread", e.Exception)
        HandleFatalError(e.Exception)
    End Sub

    Private Sub UnhandledExceptionHandler(sender As Object, e As UnhandledExceptionEventArgs)
        ' The exception object may not be an Exception, and then nothing is logged or handled.
        If TypeOf e.ExceptionObject Is Exception Then
            Log.LogFatal("Unhandled exception in application", e.ExceptionObject)
            HandleFatalError(e.ExceptionObject)
        End If
    End Sub

    ''' <summary>
    '''Start up POS front end
    ''' </summary>
    Private Sub StartupFrontEnd()
        Using toTrace As New TraceObject
            ' The second argument is the splash progress value, rising from 10 to 100 as each
            ' device group is opened.
            m_objSplash.SetLoadingState("Initializing Driver System...", 10)

            '=== SOUND ===
            AppSound.EnableSound()

            '=== WATCHDOG AND DEVICE INIT ===
            PosHardware.Initialize()

            '=== SCANNER 1 ===
            m_objSplash.SetLoadingState("Loading Scanner 1...", 20)
            PosHardware.OpenScanner1Device()

            '=== SCANNER 2 ===
            m_objSplash.SetLoadingState("Loading Scanner 2...", 30)
            PosHardware.OpenScanner2Device()

            '=== SCALE ===
            m_objSplash.SetLoadingState("Loading Scale...", 40)
            PosHardware.OpenScaleDevice()

            '=== LINE DISPLAY ===
            m_objSplash.SetLoadingState("Loading Line Display...", 60)
            PosHardware.OpenLineDisplayDevice()

            ' Built only after OpenLineDisplayDevice, as the driver comes after its device.
            m_objLineDisplay = New clsLineDisplayDriver

            '=== RECEIPT PRINTER ===
            m_objSplash.SetLoadingState("Loading Receipt Printer...", 70)
            PosHardware.OpenReceiptPrinterDevice1(m_objSplash)
            PosHardware.OpenReceiptPrinterDevice2(m_objSplash)
            PosHardware.OpenSerialReceiptDevice()

            '=== CASH DRAWER ===
            m_objSplash.SetLoadingState("Loading Cash Drawer...", 75)
            PosHardware.OpenCashDrawerDevice(m_objSplash)

            '=== WATCHDOG ===
            m_objSplash.SetLoadingState("Starting Device Monitor...", 80)
            ' Started after every device above has been opened.
            PosHardware.StartWatchdog()

            '=== EFT ===
            m_objSplash.SetLoadingState("Loading EFTPOS...", 90)
            Try
                ' A mode that matches no case leaves g_objEFTPOS as it was, so it stays Nothing on
                ' first start. The field is WithEvents, and assigning it connects PrintReceipt in
                ' modGlobals to the new provider. A constructor failure is reported, and startup
                ' goes on without EFTPOS.
                Select Case Settings.EFTPOSMode
                    Case "Manual"
                        g_objEFTPOS = New clsEftposProviderManual
                    Case "PC EFTPOS"
                        g_objEFTPOS = New clsEftposProviderPCEFTPOS
                    Case "TYRO"
                        g_objEFTPOS = New clsEftposProviderTyro
                    Case "Linkly TCP"
                        g_objEFTPOS = New EftposProviderLinklyTCP
                End Select
            Catch ex As Exception
                toTrace.Exception(ex)
                Log.LogError("Error loading EFTPOS module.", ex)
                MsgBox($"Failed to load EFTPOS module: {ex.GetType.Name} - {ex.Message}", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "EFTPOS Error")
            End Try

            ' The Is Nothing check keeps an existing printer in place; the config-changed handler
            ' may already have created one.
            If Settings.LabelPrintingEnable AndAlso g_lpLabelPrinter Is Nothing Then
                m_objSplash.SetLoadingState("Loading label printing...", 95)
                OpenLabelPrinter()
            End If

            '=== DISPLAY MANAGER ===
            m_objSplash.SetLoadingState("Starting Display System...", 100)
            ' Order: startup notification, display manager setup, secondary display, then the
            ' primary form that the operator uses.
            ApplicationMessager.OnApplicationStartup()
            g_objDisplayManager.Initialize()
            g_objDisplayManager.ShowSecondaryForm(New frmSecondaryIdle)

            '=== LOAD FIRST FORM / DO APP LOGIN ====
            g_objDisplayManager.ShowPrimaryForm(New frmSaleTerminalIdle())

            '=== REMOVE SPLASH SCREEN AND START MESSAGE PUMP ===
            m_objSplash.Close()
            m_objSplash.Dispose()
            m_objSplash = Nothing

            'This pumps a few messages to make sure the primary and secondary displays redraw.
            'If smoke testing image recogntion the static receipt TextBoxes would not update
            Application.DoEvents()

            'This blocks until the front end application context sends an exit thread message
            Using PCSContext As New FrontEndApplicationContext()
                Try
                    Application.Run(PCSContext)
                Catch ex As Exception
                    toTrace.Exception(ex)
                    Log.LogFatal("Fatal error in application.", ex)
                    ApplicationMessager.OnApplicationError(ex)

                    MsgBox("Application encountered an unhandled error and will now close." & vbCrLf & vbCrLf &
                    ex.GetType.ToString & vbCrLf & ex.Message & vbCrLf & vbCrLf &
                    "Check the application error log for more information.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "Application Error")

                    PCSContext.Unload()
                End Try
            End Using

            '=== CLOSE DISPLAY MANAGER ====
            If g_objDisplayManager IsNot Nothing Then
                ' Teardown runs after the message loop ends: displays, shutdown notification,
                ' sound, label printer, then line display.
                g_objDisplayManager.Dispose()
            End If

            ApplicationMessager.OnApplicationShutdown()

            '=== SOUND ===
            AppSound.DisableSound()

            '=== CLOSE LABEL PRINTER ===
            CloseLabelPrinter()

            '=== CLOSE LINE DISPLAY ===
            If m_objLineDisplay IsNot Nothing Then
                m_objLineDisplay.Dispose()
                m_objLineDisplay = Nothing
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Checks the enable flag again, so it is safe to call from the handler. Software that no case
    ''' matches leaves g_lpLabelPrinter unchanged, which is Nothing on every current call path.
    ''' </summary>
    Private Sub OpenLabelPrinter()
        If Settings.LabelPrintingEnable Then
            Select Case Settings.LabelPrintingSoftware
                Case clsSettings.LabelPrintingSoftwareEnum.BarTender
                    g_lpLabelPrinter = New LabelPrinterBartender
                Case clsSettings.LabelPrintingSoftwareEnum.ExLabel
                    g_lpLabelPrinter = New LabelPrinterExLabel
                Case clsSettings.LabelPrintingSoftwareEnum.ExLabelSDK
                    g_lpLabelPrinter = New LabelPrinterExLabelSDK
                Case clsSettings.LabelPrintingSoftwareEnum.ExLabelSDKRM5800
                    g_lpLabelPrinter = New LabelPrinterExLabelSDKRM5800
                Case Else
                    Return
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Clearing the global after disposal lets OpenLabelPrinter and the is-Nothing checks create a
    ''' new printer later.
    ''' </summary>
    Private Sub CloseLabelPrinter()
        If g_lpLabelPrinter IsNot Nothing Then
            If TypeOf g_lpLabelPrinter Is IDisposable Then
                DirectCast(g_lpLabelPrinter, IDisposable).Dispose()
            End If

            g_lpLabelPrinter = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Runs while the front end is live. It reloads configuration, rebuilds the database listener
    ''' from scratch, and brings the label printer in line with the settings. Example: printing
    ''' stays enabled but the software changes from BarTender to ExLabel; the current
    ''' LabelPrinterBartender fails the ExLabel type test, so it is closed and a LabelPrinterExLabel
    ''' is opened.
    ''' </summary>
    Private Sub EventHandlerAppConfigChanged()
        Using toTrace As New TraceObject
            '=== LOAD CONFIG ===
            g_strConnectionString = Settings.ConnectionString
            Config.LoadConfig(g_strConnectionString)
            g_strSmsConnectionString = Config.SQLConnectionSMS

            '=== DATABASE LOG ===
            If m_dllDatabaseLog IsNot Nothing Then
                ' The old listener is always removed and disposed, even when logging stays
                ' enabled, so a changed level or tag setting is applied to a fresh listener.
                Log.RemoveListener(m_dllDatabaseLog)

                If TypeOf m_dllDatabaseLog Is IDisposable Then
                    DirectCast(m_dllDatabaseLog, IDisposable).Dispose()
                End If

                m_dllDatabaseLog = Nothing
            End If

            If Config.EnableDatabaseLog OrElse m_claArgs.DatabaseLogLevel_Specified = True Then
                m_dllDatabaseLog = New DatabaseLogListener

                m_dllDatabaseLog.MinLogLevel = If(m_claArgs.DatabaseLogLevel_Specified,
                    m_claArgs.DatabaseLogLevel, Config.DatabaseLogLevel)

                If Config.DebugLogEFTCalls Then
                    SetTagLogLevels(m_dllDatabaseLog, LogLevel.Debug, m_astrEftLogTags)
                End If

                Log.AddListener(m_dllDatabaseLog)
            End If

            '=== POSSYNC ===
            PosSync.UpdateConnection()

            '=== LABEL PRINTER ==
            If Not Settings.LabelPrintingEnable AndAlso g_lpLabelPrinter IsNot Nothing Then
                ' Four states: disabled with a printer closes it; enabled without one opens one;
                ' enabled with one replaces it only when its type differs from the selected
                ' software; disabled without one does nothing.
                CloseLabelPrinter()
            ElseIf Settings.LabelPrintingEnable AndAlso g_lpLabelPrinter Is Nothing Then
                OpenLabelPrinter()
            ElseIf Settings.LabelPrintingEnable AndAlso g_lpLabelPrinter IsNot Nothing Then
                Select Case Settings.LabelPrintingSoftware
                    Case clsSettings.LabelPrintingSoftwareEnum.BarTender
                        If Not TypeOf g_lpLabelPrinter Is LabelPrinterBartender Then
                            CloseLabelPrinter()
                            OpenLabelPrinter()
                        End If
                    Case clsSettings.LabelPrintingSoftwareEnum.ExLabel
                        If Not TypeOf g_lpLabelPrinter Is LabelPrinterExLabel Then
                            CloseLabelPrinter()
                            OpenLabelPrinter()
                        End If
                    Case clsSettings.LabelPrintingSoftwareEnum.ExLabelSDK
                        If Not TypeOf g_lpLabelPrinter Is LabelPrinterExLabelSDK Then
                            CloseLabelPrinter()
                            OpenLabelPrinter()
                        End If
                    Case clsSettings.LabelPrintingSoftwareEnum.ExLabelSDKRM5800
                        If Not TypeOf g_lpLabelPrinter Is LabelPrinterExLabelSDKRM5800 Then
                            CloseLabelPrinter()
                            OpenLabelPrinter()
                        End If
                    Case Else
                        'No known label printer - invalid setting
                End Select
            End If

            '=== EFT ===
            Try
                ' Unlike the label printer, a provider is created again every time the mode
                ' matches a case, even when the mode is unchanged.
                Select Case Settings.EFTPOSMode
                    Case "Manual"
                        g_objEFTPOS = New clsEftposProviderManual
                    Case "PC EFTPOS"
                        g_objEFTPOS = New clsEftposProviderPCEFTPOS
                    Case "TYRO"
                        g_objEFTPOS = New clsEftposProviderTyro
                    Case "Linkly TCP"
                        g_objEFTPOS = New EftposProviderLinklyTCP
                End Select
            Catch ex As Exception
                toTrace.Exception(ex)
                Log.LogError("Error loading EFTPOS module.", ex)
                MsgBox($"Failed to load EFTPOS module: {ex.GetType.Name} - {ex.Message}", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "EFTPOS Error")
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Returns True only when a connection opens and SELECT 1 returns 1 within the timeout. Every
    ''' exception, including the one thrown for an unexpected result, becomes False.
    ''' </summary>
    Private Function TestDatabaseConnection(intTimeoutSec As Integer) As Boolean

        Using toTrace As New TraceObject
            Try
                Dim b As New SqlConnectionStringBuilder
                Dim strConStr As String

                ' With intTimeoutSec = 5 the builder writes Connect Timeout=5 into the string. If
                ' the stored string cannot be parsed, the raw string is used with its own timeout.
                Try
                    b.ConnectionString = Settings.ConnectionString
                    b.ConnectTimeout = intTimeoutSec
                    strConStr = b.ConnectionString
                Catch
                    strConStr = Settings.ConnectionString
                End Try

                Using cn As New SqlConnection(strConStr)

                    cn.Open()

                    'Check connection by executing SELECT 1 query
                    Using cmd As New SqlCommand("SELECT 1", cn)

                        ' The command has its own timeout; the connection's timeout covers only
                        ' Open.
                        cmd.CommandTimeout = intTimeoutSec

                        Dim objResult = cmd.ExecuteScalar

                        ' Nothing, DBNull or any value other than 1 is treated as a failed
                        ' connection.
                        If (objResult Is Nothing) OrElse (TypeOf objResult Is DBNull) OrElse (CInt(objResult) <> 1) Then

                            'Something has gone very wrong
                            Throw New ApplicationException
                        End If
                    End Using

                    cn.Close()
                End Using

                Return True

            Catch
                Return False
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Sets the listener's level for each named tag; a tag given twice just gets the same level
    ''' again.
    ''' </summary>
    Private Sub SetTagLogLevels(listener As ILogListener, level As LogLevel, ParamArray tags() As String)
        For Each tag In tags
            listener.LogLevelForTag(tag) = level
        Next
    End Sub

    ''' <summary>
    ''' Has no main form, so the message loop runs until something calls ExitThread on this context.
    ''' </summary>
    Private Class FrontEndApplicationContext
        Inherits ApplicationContext

        Public Sub New()

        End Sub

        Public Sub Unload()
            Using toTrace As New TraceObject
                PosHardware.Unload()
            End Using
        End Sub

        ''' <summary>
        ''' Hardware is unloaded before the base call ends the message loop, so devices are released
        ''' while the thread is still pumping.
        ''' </summary>
        Protected Overrides Sub ExitThreadCore()

            Using toTrace As New TraceObject
                Unload()

                MyBase.ExitThreadCore()
            End Using
        End Sub
    End Class
End Module

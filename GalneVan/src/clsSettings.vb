' Holds one terminal's configuration as public fields with built-in defaults and stores it as XML
' through XmlSerializer. SaveSettings writes the whole object to the file chosen by the current
' app profile and then copies it to a matching backup file. The shared LoadSettings tries four
' files in turn: the current file, its backup, the settings file in the executable's folder, and
' that folder's backup. Whichever file loads first is copied into the current location. The
' private LoadSettings overload reads one path and throws when the file is missing or unreadable,
' which moves the public overload on to the next file. The Proxy_ members map legacy or
' differently typed XML elements onto the current fields while a file is read.
Imports System.ComponentModel
Imports System.IO
Imports System.IO.Ports
Imports System.Text.Encoding
Imports System.Xml.Serialization
Imports Valtatia.EberApi
Imports Valtatia.Logging
Imports Valtatia.POS.ReceiptRendering

<Serializable>
Public Class clsSettings
    ''' <summary>
    ''' Relative folder placed under the common application data folder for both settings and logs.
    ''' Changing it moves where SettingsPath and LogPath point, so files already written under the
    ''' old name would no longer be found.
    ''' </summary>
    Public Const APPDATA_FOLDER_NAME As String = "Valtatia\Plant Control System"
    ''' <summary>
    ''' XmlSerializer writes enum values by member name. Renaming or removing a member of any enum
    ''' declared or used here makes a settings file holding that name fail to deserialize, which
    ''' pushes LoadSettings onto its backup files.
    ''' </summary>
    Public Enum LabelPrintingSoftwareEnum
        BarTender
        ExLabel
        ExLabelSDK
        ExLabelSDKRM5800
    End Enum
    Public Enum ScreenEnableMode
        Automatic
        Enabled
        Disabled
    End Enum
    Public Enum ScaleModeEnum
        StableMode
        StreamModeManual
        StreamModeAuto
    End Enum
    Public Enum SerailReceiptMethodEnum
        Serial
        TCP
    End Enum

    Public BetaInstall As Boolean = False

    Public FullScreen As Boolean = True

    ''' <summary>
    ''' Window placement for the primary display in pixels. The defaults describe a 1024 by 768 area
    ''' at the origin; the secondary display fields below use the same layout.
    ''' </summary>
    Public DisplayPrimaryOffsetX As Integer = 0
    Public DisplayPrimaryOffsetY As Integer = 0
    Public DisplayPrimaryResX As Integer = 1024
    Public DisplayPrimaryResY As Integer = 768

    Public DisplaySecondaryOffsetX As Integer = 0
    Public DisplaySecondaryOffsetY As Integer = 0
    Public DisplaySecondaryResX As Integer = 1024
    Public DisplaySecondaryResY As Integer = 768
    Public DisplaySecondaryMode As ScreenEnableMode = ScreenEnableMode.Automatic

    Public ConnectionString As String = String.Empty
    ''' <summary>
    ''' The initializer runs whenever an instance is constructed, so a brand-new settings object
    ''' takes the machine name. XmlSerializer constructs the object first and then assigns the
    ''' elements it finds, so a value stored in the file replaces this default.
    ''' </summary>
    Public TerminalName As String = My.Computer.Name

    Public EFTPOSMode As String = "Manual"

    Public EnableSafeDrop As Boolean = True
    Public SafeDropThreshold As Decimal = 250
    Public EnableDefaultFloat As Boolean = False
    Public DefaultFloat As Decimal = 250
    Public ShowScaleOnMainScreen As Boolean = False
    Public EnableSecondaryScreenAdverts As Boolean = True
    Public SecondaryScreenMode As SecondaryScreenModeEnum = SecondaryScreenModeEnum.WelcomeText

    Public SecondaryScreenImagePath As String = String.Empty
    Public SecondaryScreenImageSizing As SecondaryScreenImageSizingEnum = SecondaryScreenImageSizingEnum.ScaleToFitOutside

    ' Cash Drawer
    Public DeviceCashDrawer As String = String.Empty
    Public DeviceCashDrawerAutoClose As Boolean = False

    ' Scanner
    Public DeviceScanner1 As String = String.Empty
    Public DeviceScanner2 As String = String.Empty

    ' Scale
    Public DeviceScale As String = String.Empty

    ' Printer
    Public DevicePrinter As String = String.Empty
    Public DevicePrinter2 As String = String.Empty
    Public DevicePrinterAutoClose As Boolean = False

    ' Line Display
    Public DeviceLineDisplay As String = String.Empty

    Public ConfigMagicPassword As String = "<CONFIG_PASSWORD>"
    Public SupervisorPassword As String = "SUPERVISOR_PASSWORD"
    Public DisablePosCloseButton As Boolean = True

    Public ExtraLinesBeforeReceiptCut As Integer = 3

    Public ScaleResolution As Decimal = 0.005D
    Public ScaleMode As ScaleModeEnum = ScaleModeEnum.StableMode
    Public ScaleAutoAcceptSamples As Integer = 6
    Public ScaleAutoAcceptVariance As Decimal = 0.015

    ''' <summary>
    ''' These payment-in-progress values are ordinary public fields, so every SaveSettings writes
    ''' them to the settings file and a later load restores them along with the rest of the
    ''' configuration.
    ''' </summary>
    Public InEftpos As Boolean = False
    Public InEftposPaymentType As String = String.Empty
    Public InEftposAmount As Decimal = 0
    Public InEftposCash As Decimal = 0
    Public InEftposLastTransactionRef As String = String.Empty
    Public InEftposSaleID As Long = -1

    ''' <summary>
    ''' Both image base paths default to the folder of the running executable, computed when the
    ''' object is constructed. A stored path in the file overrides it.
    ''' </summary>
    Public AdvertBasePath As String = New FileInfo(Application.ExecutablePath).DirectoryName
    Public ReceiptImageBasePath As String = New FileInfo(Application.ExecutablePath).DirectoryName
    Public AutoUpdatePath As String = "http://updates.example/SoftwareUpdates/PCS_POS/AutoUpdate"
    Public LabelPrintingEnable As Boolean = False
    Public LabelPrintingSoftware As LabelPrintingSoftwareEnum = LabelPrintingSoftwareEnum.BarTender
    Public LabelPrintingBarTenderTimeout As Integer = 5000
    Public LabelPrintingBarTenderPath As String = String.Empty
    Public LabelPrintingPrinter As String = "(default)"
    ''' <summary>
    ''' The four label lists are read-only references that start empty for each new instance.
    ''' Loading fills them through the Proxy_LabelPrinting setters further down, which append one
    ''' entry per element they receive.
    ''' </summary>
    Public ReadOnly LabelPrintingQuantityLabelList As New List(Of String)
    Public ReadOnly LabelPrintingWeightLabelList As New List(Of String)
    Public ReadOnly LabelPrintingQuantityLabelNIList As New List(Of String)
    Public ReadOnly LabelPrintingWeightLabelNIList As New List(Of String)

    ''' <summary>
    ''' SerialReceiptMethod chooses between the COM-port fields and the TCP host and port fields
    ''' below. Both groups are kept in the file whichever one is selected.
    ''' </summary>
    Public SerialReceiptEnabled As Boolean = False
    Public SerialReceiptMethod As SerailReceiptMethodEnum = SerailReceiptMethodEnum.Serial
    Public SerialReceiptWidth As Integer = 42
    Public SerialReceiptComPort As String = String.Empty
    Public SerialReceiptBaudRate As Integer = 9600
    Public SerialReceiptParity As Parity = Parity.None
    Public SerialReceiptDataBits As Integer = 8
    Public SerialReceiptStopBits As StopBits = StopBits.One
    Public SerialReceiptRtsCts As Boolean = False
    Public SerialReceiptDsrDtr As Boolean = False
    Public SerialReceiptXonXoff As Boolean = False
    Public SerialReceiptTcpHost As String = String.Empty
    Public SerialReceiptTcpPort As Integer = 1000
    Public SerialReceiptTcpLineStartTag As String = String.Empty
    ''' <summary>
    ''' The tag strings hold hex byte pairs separated by spaces. This is the same text form used by
    ''' the line display, scanner terminator and scale command strings further down.
    ''' </summary>
    Public SerialReceiptTcpLineBreakTag As String = "0D 0A"
    Public SerialReceiptTcpLineEndTag As String = String.Empty

    Public LineDisplayComPort As String = String.Empty
    Public LineDisplayBaudRate As Integer = 9600
    Public LineDisplayParity As Parity = Parity.None
    Public LineDisplayDataBits As Integer = 8
    Public LineDisplayStopBits As StopBits = StopBits.One
    Public LineDisplayRtsCts As Boolean = False
    Public LineDisplayDsrDtr As Boolean = False
    Public LineDisplayXonXoff As Boolean = False
    ''' <summary>
    ''' The line display command sequences are held as hex byte text rather than raw bytes, so they
    ''' survive XML serialization as plain strings. An empty string is a valid stored value.
    ''' </summary>
    Public LineDisplayInit As String = "1B 40 1B 11 1B 5F 00"
    Public LineDisplayPreUpdate As String = "1B 6C 01 01"
    Public LineDisplayPostUpdate As String = String.Empty
    Public LineDisplayClear As String = "0C "
    Public LineDisplayWidth As Integer = 20
    Public LineDisplayHeight As Integer = 2

    Public Scanner1DeviceName As String = String.Empty
    Public Scanner1ComPort As String = String.Empty
    Public Scanner1BaudRate As Integer = 9600
    Public Scanner1Parity As Parity = Parity.None
    Public Scanner1DataBits As Integer = 8
    Public Scanner1StopBits As StopBits = StopBits.One
    Public Scanner1RtsCts As Boolean = False
    Public Scanner1DsrDtr As Boolean = False
    Public Scanner1XonXoff As Boolean = False
    ''' <summary>
    ''' Each scanner has its own complete set of serial parameters and terminator, so the two
    ''' devices can be configured independently.
    ''' </summary>
    Public Scanner1Terminator As String = "0D"
    Public Scanner2DeviceName As String = String.Empty
    Public Scanner2ComPort As String = String.Empty
    Public Scanner2BaudRate As Integer = 9600
    Public Scanner2Parity As Parity = Parity.None
    Public Scanner2DataBits As Integer = 8
    Public Scanner2StopBits As StopBits = StopBits.One
    Public Scanner2RtsCts As Boolean = False
    Public Scanner2DsrDtr As Boolean = False
    Public Scanner2XonXoff As Boolean = False
    Public Scanner2Terminator As String = "0D"

    Public ScaleComPort As String = String.Empty
    Public ScaleBaudRate As Integer = 9600
    Public ScaleParity As Parity = Parity.None
    Public ScaleDataBits As Integer = 8
    Public ScaleStopBits As StopBits = StopBits.One
    Public ScaleRtsCts As Boolean = False
    Public ScaleDsrDtr As Boolean = False
    Public ScaleXonXoff As Boolean = False
    Public ScaleInit As String = String.Empty
    Public ScaleEnquire As String = String.Empty
    Public ScaleTareCommand As String = String.Empty
    Public ScaleLeading As String = "40 ?? 0D"
    Public ScaleTrailing As String = "0D 34"

    ''' <summary>
    ''' This scale's serial defaults differ from every other port in the class: 2400 baud, even
    ''' parity and 7 data bits, against 9600, no parity and 8 data bits elsewhere.
    ''' </summary>
    Public ScaleEvvazoIclActualComPort As String = String.Empty
    Public ScaleEvvazoIclActualBaudRate As Integer = 2400
    Public ScaleEvvazoIclActualParity As Parity = Parity.Even
    Public ScaleEvvazoIclActualDataBits As Integer = 7
    Public ScaleEvvazoIclActualStopBits As StopBits = StopBits.One
    Public ScaleEvvazoIclActualRtsCts As Boolean = False
    Public ScaleEvvazoIclActualDsrDtr As Boolean = False
    Public ScaleEvvazoIclActualXonXoff As Boolean = False
    Public ScaleEvvazoIclActualProtocol As ScaleEvvazoIclActual.IclProtocolEnum = ScaleEvvazoIclActual.IclProtocolEnum.IclActual

    Public ScaleValtatiaDeviceName As String = String.Empty

    Public ScaleRM5800ComPort As String = String.Empty
    Public ScaleRM5800DisableChecksum As Boolean = False

    Public SerialPrinter1ComPort As String = String.Empty
    Public SerialPrinter1BaudRate As Integer = 9600
    Public SerialPrinter1Parity As Parity = Parity.None
    Public SerialPrinter1DataBits As Integer = 8
    Public SerialPrinter1StopBits As StopBits = StopBits.One
    Public SerialPrinter1RtsCts As Boolean = False
    Public SerialPrinter1DsrDtr As Boolean = False
    Public SerialPrinter1CommsMethod As SerialCommsMethod = SerialCommsMethod.Normal
    Public SerialPrinter1XonXoff As Boolean = False
    Public SerialPrinter1Width As Integer = 42
    Public SerialPrinter1WidthPixels As Integer = 576
    Public SerialPrinter1CutDots As Integer = 30
    ''' <summary>
    ''' This field is excluded from XML directly; Proxy_SerialPrinter1Language carries it as text
    ''' under the same element name.
    ''' </summary>
    <XmlIgnore()>
    Public SerialPrinter1Language As PrinterLanguageEnum = PrinterLanguageEnum.EscP
    Public WindowsPrinterRaw1Name As String = String.Empty
    Public WindowsPrinterRaw1Width As Integer = 42
    Public WindowsPrinterRaw1CutDots As Integer = 30
    ''' <summary>
    ''' The Windows raw and OPOS printer language fields are serialized directly as enum names.
    ''' Unlike the serial printer languages they have no text proxy, so an unknown name in the file
    ''' fails the load.
    ''' </summary>
    Public WindowsPrinterRaw1Language As PrinterLanguageEnum = PrinterLanguageEnum.EscP
    Public WindowsPrinterRaw1PrintAsBitmap As Boolean = False
    Public OposPrinter1Language As PrinterLanguageEnum = PrinterLanguageEnum.EscP

    ''' <summary>
    ''' The RM5800 printer 1, printer 2 and cash drawer port fields all default to COM4. Each is
    ''' saved separately, so changing one leaves the others as they are.
    ''' </summary>
    Public PrinterRM5800Printer1ComPort As String = "COM4"
    Public PrinterRM5800Printer1CutDots As Integer = 30
    Public PrinterRM5800Printer1WidthPixels As Integer = 864
    Public PrinterRM5800Printer1LeftMarginPixels As Integer = 0
    Public PrinterRM5800Printer1RightMarginPixels As Integer = 0
    Public PrinterRM5800Printer1FontSize As FontSize = FontSize.Medium
    Public PrinterRM5800Printer1IgnorePaperType As Boolean = False
    Public PrinterRM5800Printer1EnableCutter As Boolean = False

    Public SerialPrinter2ComPort As String = String.Empty
    Public SerialPrinter2BaudRate As Integer = 9600
    Public SerialPrinter2Parity As Parity = Parity.None
    Public SerialPrinter2DataBits As Integer = 8
    Public SerialPrinter2StopBits As StopBits = StopBits.One
    Public SerialPrinter2RtsCts As Boolean = False
    Public SerialPrinter2DsrDtr As Boolean = False
    Public SerialPrinter2CommsMethod As SerialCommsMethod = SerialCommsMethod.Normal
    Public SerialPrinter2XonXoff As Boolean = False
    Public SerialPrinter2Width As Integer = 42
    Public SerialPrinter2WidthPixels As Integer = 576
    Public SerialPrinter2CutDots As Integer = 30
    ''' <summary>
    ''' This field is handled the same way as printer 1: it is excluded here and carried by
    ''' Proxy_SerialPrinter2Language.
    ''' </summary>
    <XmlIgnore()>
    Public SerialPrinter2Language As PrinterLanguageEnum = PrinterLanguageEnum.EscP
    Public WindowsPrinterRaw2Name As String = String.Empty
    Public WindowsPrinterRaw2Width As Integer = 42
    Public WindowsPrinterRaw2CutDots As Integer = 30
    Public WindowsPrinterRaw2Language As PrinterLanguageEnum = PrinterLanguageEnum.EscP
    Public WindowsPrinterRaw2PrintAsBitmap As Boolean = False
    Public OposPrinter2Language As PrinterLanguageEnum = PrinterLanguageEnum.EscP

    Public PrinterRM5800Printer2ComPort As String = "COM4"
    Public PrinterRM5800Printer2CutDots As Integer = 30
    Public PrinterRM5800Printer2WidthPixels As Integer = 864
    Public PrinterRM5800Printer2LeftMarginPixels As Integer = 0
    Public PrinterRM5800Printer2RightMarginPixels As Integer = 0
    Public PrinterRM5800Printer2FontSize As FontSize = FontSize.Medium
    Public PrinterRM5800Printer2IgnorePaperType As Boolean = False
    Public PrinterRM5800Printer2EnableCutter As Boolean = False

    Public SerialCashDrawerComPort As String = String.Empty
    Public SerialCashDrawerBaudRate As Integer = 9600
    Public SerialCashDrawerParity As Parity = Parity.None
    Public SerialCashDrawerDataBits As Integer = 8
    Public SerialCashDrawerStopBits As StopBits = StopBits.One
    Public SerialCashDrawerRtsCts As Boolean = False
    Public SerialCashDrawerDsrDtr As Boolean = False
    Public SerialCashDrawerXonXoff As Boolean = False
    Public SerialCashDrawerPin As Integer = 0
    Public SerialCashDrawerOnTime As Integer = 500
    Public SerialCashDrawerOffTime As Integer = 200
    Public SerialCashDrawerCommsMethod As SerialCommsMethod = SerialCommsMethod.Normal
    Public WindowsCashDrawRawName As String = String.Empty
    Public WindowsCashDrawerRawPin As Integer = 0
    Public WindowsCashDrawerRawOnTime As Integer = 500
    Public WindowsCashDrawerRawOffTime As Integer = 200

    Public CashDrawerRM5800ComPort As String = "COM4"
    Public CashDrawerRM5800Pin As Integer = 0
    Public CashDrawerRM5800OnTime As Integer = 500
    Public CashDrawerRM5800OffTime As Integer = 200

    ''' <summary>
    ''' Each newly constructed instance gets a fresh GUID. A loaded file replaces it with the stored
    ''' value, so the identifier stays stable once it has been saved, and a terminal without a
    ''' stored value gets a new one on every load until the next save.
    ''' </summary>
    Public LoyaltyAppDeviceGuid As Guid = Guid.NewGuid
    Public SupportExe As String = String.Empty

    ''' <summary>
    ''' This serializes as a DisabledTenderTypes element containing one TenderType element per
    ''' string. The empty default array produces an empty container.
    ''' </summary>
    <XmlArray("DisabledTenderTypes"), XmlArrayItem("TenderType")>
    Public DisabledTenderTypes As String() = {}

    Public EnableCashFlow As Boolean = True

    ''' <summary>
    ''' Nullable, so a file that carries no value leaves it as Nothing rather than zero.
    ''' </summary>
    Public RegisterLocationID As Integer? = Nothing

    ''' <summary>
    ''' Inside this class the name LogLevel refers to this field, so the initializer must qualify
    ''' the enum type with its full namespace.
    ''' </summary>
    Public LogLevel As LogLevel = Valtatia.Logging.LogLevel.Info
    Public EnableDebug As Boolean = False

    Public Shared ReadOnly Property SettingsPath() As String
        Get
            ' Shared by every profile; only the file names chosen in SettingsFile and
            ' SettingsBackupFile differ between profiles.
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), APPDATA_FOLDER_NAME)
        End Get
    End Property
    Private Shared ReadOnly Property OldSettingsPath As String
        Get
            ' The folder of the executing assembly. LoadSettings uses it only as a migration
            ' source when neither current file can be read.
            Return New FileInfo(Reflection.Assembly.GetExecutingAssembly.Location).DirectoryName
        End Get
    End Property
    Public Shared ReadOnly Property LogPath As String
        Get
            Dim BasePath As String
            ' Picks a log folder per profile; for example, Train gives Logs_Train under the
            ' settings folder. Case Else repeats the Live choice, so an unlisted profile writes
            ' into the live Logs folder.
            Select Case CurrAppProfile
                Case AppProfile.Live
                    BasePath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData, Environment.SpecialFolderOption.None), APPDATA_FOLDER_NAME, "Logs")
                Case AppProfile.Train
                    BasePath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData, Environment.SpecialFolderOption.None), APPDATA_FOLDER_NAME, "Logs_Train")
                Case AppProfile.Staging
                    BasePath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData, Environment.SpecialFolderOption.None), APPDATA_FOLDER_NAME, "Logs_Staging")
                Case Else
                    BasePath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData, Environment.SpecialFolderOption.None), APPDATA_FOLDER_NAME, "Logs")
            End Select
            Return BasePath
        End Get
    End Property
    Public Shared ReadOnly Property SettingsFile() As String
        Get
            Dim BasePath As String
            ' For example, Staging resolves to settings_staging.xml under SettingsPath. Case Else
            ' falls back to the live file name.
            Select Case CurrAppProfile
                Case AppProfile.Live
                    BasePath = Path.Combine(SettingsPath, "settings.xml")
                Case AppProfile.Train
                    BasePath = Path.Combine(SettingsPath, "settings_train.xml")
                Case AppProfile.Staging
                    BasePath = Path.Combine(SettingsPath, "settings_staging.xml")
                Case Else
                    BasePath = Path.Combine(SettingsPath, "settings.xml")
            End Select
            Return BasePath
        End Get
    End Property
    Public Shared ReadOnly Property SettingsBackupFile() As String
        Get
            Dim BasePath As String
            ' Each profile's backup name mirrors its main file with _backup added, so profiles
            ' never overwrite each other's backups.
            Select Case CurrAppProfile
                Case AppProfile.Live
                    BasePath = Path.Combine(SettingsPath, "settings_backup.xml")
                Case AppProfile.Train
                    BasePath = Path.Combine(SettingsPath, "settings_train_backup.xml")
                Case AppProfile.Staging
                    BasePath = Path.Combine(SettingsPath, "settings_staging_backup.xml")
                Case Else
                    BasePath = Path.Combine(SettingsPath, "settings_backup.xml")
            End Select
            Return BasePath
        End Get
    End Property
    Public Shared ReadOnly Property OldSettingsFile() As String
        Get
            ' The old file names ignore the profile, so every profile migrates from the same pair
            ' of files in the executable's folder.
            Return Path.Combine(OldSettingsPath, "settings.xml")
        End Get
    End Property
    Public Shared ReadOnly Property OldSettingsBackupFile() As String
        Get
            Return Path.Combine(OldSettingsPath, "settings_backup.xml")
        End Get
    End Property

    Public Sub SaveSettings()
        ' Any exception caught below is handed to t.Exception instead of being rethrown, so the
        ' caller gets no signal that the save failed.
        Using t As New modPerformance.TraceObject
            Dim fileInfo As New FileInfo(SettingsFile)
            ' Directory creation sits outside the Try, so a failure to create the folder
            ' propagates to the caller rather than being logged.
            If Not fileInfo.Directory.Exists Then
                fileInfo.Directory.Create()
            End If

            Try
                ' FileMode.Create truncates an existing file before writing. If serialization
                ' fails partway, the main file is left partial, but the backup still holds the
                ' previous good copy because the copy below is skipped.
                Using fs As New FileStream(fileInfo.FullName, FileMode.Create)
                    Dim x As New XmlSerializer(GetType(clsSettings))
                    x.Serialize(fs, Me)
                    fs.Flush()
                    fs.Close()
                End Using

                ' The copy runs only after the Using block has closed the stream, so the backup
                ' receives the complete written file.
                File.Copy(SettingsFile, SettingsBackupFile, True)
            Catch ex As Exception
                t.Exception(ex)
            End Try
        End Using
    End Sub
    Public Shared Function LoadSettings() As clsSettings
        Using t As New modPerformance.TraceObject
            Try
                ' Creating the folder up front lets a later SaveSettings succeed even when every
                ' load below fails.
                If Not Directory.Exists(SettingsPath) Then
                    Directory.CreateDirectory(SettingsPath)
                End If
            Catch
                'just ignore this error and move on with the startup
                'earlier versions forced admin rights during install and we can't create directories in this location
            End Try

            Try
                ' First choice is the current profile's file. Any exception from it, including a
                ' missing file or malformed XML, moves on to the backup.
                Return LoadSettings(SettingsFile)
            Catch
                Try
                    ' The backup loaded, so it is copied over the current file to repair it. That
                    ' copy is best effort, and the loaded result is returned even if the copy
                    ' fails.
                    Dim result As clsSettings = LoadSettings(SettingsBackupFile)
                    Try
                        File.Copy(SettingsBackupFile, SettingsFile, True)
                    Catch
                    End Try
                    Return result
                Catch
                    Try
                        ' Migration from the executable's folder: the old file is copied to both
                        ' current locations and both old files are deleted. If any copy or delete
                        ' fails, the remaining steps are skipped, but the loaded settings are
                        ' still returned.
                        Dim result As clsSettings = LoadSettings(OldSettingsFile)
                        Try
                            File.Copy(OldSettingsFile, SettingsFile, True)
                            File.Copy(OldSettingsFile, SettingsBackupFile, True)
                            If File.Exists(OldSettingsFile) Then
                                File.Delete(OldSettingsFile)
                            End If
                            If File.Exists(OldSettingsBackupFile) Then
                                File.Delete(OldSettingsBackupFile)
                            End If
                        Catch
                        End Try
                        Return result
                    Catch
                        Try
                            ' Last resort is the old backup file, migrated the same way as the old
                            ' main file.
                            Dim result As clsSettings = LoadSettings(OldSettingsBackupFile)
                            Try
                                File.Copy(OldSettingsBackupFile, SettingsFile, True)
                                File.Copy(OldSettingsBackupFile, SettingsBackupFile, True)
                                If File.Exists(OldSettingsFile) Then
                                    File.Delete(OldSettingsFile)
                                End If
                                If File.Exists(OldSettingsBackupFile) Then
                                    File.Delete(OldSettingsBackupFile)
                                End If
                            Catch
                            End Try
                            Return result
                        Catch
                        End Try
                    End Try
                End Try
                ' All four candidates failed. The bare Throw rethrows the exception from the first
                ' attempt on SettingsFile, so the caller sees why the current file could not be
                ' used.
                Throw
            End Try
        End Using
    End Function
    Private Shared Function LoadSettings(strPath As String) As clsSettings
        Using t As New modPerformance.TraceObject
            Dim fileInfo As New FileInfo(strPath)
            ' The folder is created even though this method only reads. For the old paths it is
            ' the executable's folder, which already exists.
            If Not fileInfo.Directory.Exists Then
                fileInfo.Directory.Create()
            End If

            If fileInfo.Exists Then
                ' The stream uses the constructor's default read-write access, so a file that can
                ' be read but not opened for writing throws here and the caller moves to the next
                ' candidate.
                Using fs As New FileStream(fileInfo.FullName, FileMode.Open)
                    Dim x As New XmlSerializer(GetType(clsSettings))
                    ' Deserialize returns Object and the result is converted on assignment. XML
                    ' that does not match this class throws, which the public overload treats like
                    ' a missing file.
                    Dim result As clsSettings = x.Deserialize(fs)
                    fs.Close()
                    Return result
                End Using
            Else
                ' The path is attached to the exception so the caller's rethrow still identifies
                ' which file was missing.
                Throw New FileNotFoundException("Settings file not found.", strPath)
            End If
        End Using
    End Function

    ''' <summary>
    ''' Reads and writes SerialPrinter1Language under the
    ''' element name SerialPrinter1Language. The result of TryParse is ignored, so a string it
    ''' rejects sets the field to the enum's zero value with no error.
    ''' </summary>
    <XmlElement("SerialPrinter1Language"), Browsable(False)>
    Public Property Proxy_SerialPrinter1Language As String
        Get
            Return SerialPrinter1Language.ToString
        End Get
        Set(value As String)
            [Enum].TryParse(value, SerialPrinter1Language)
        End Set
    End Property
    ''' <summary>
    ''' Same mapping as printer 1, onto SerialPrinter2Language.
    ''' </summary>
    <XmlElement("SerialPrinter2Language"), Browsable(False)>
    Public Property Proxy_SerialPrinter2Language As String
        Get
            Return SerialPrinter2Language.ToString
        End Get
        Set(value As String)
            [Enum].TryParse(value, SerialPrinter2Language)
        End Set
    End Property
    ''' <summary>
    ''' This element is read but never written. Each non-empty value the setter receives is appended
    ''' to LabelPrintingQuantityLabelList; null or empty text is dropped, so a blank element adds no
    ''' entry.
    ''' </summary>
    <XmlElement("LabelPrintingQuantityLabel"), Browsable(False)>
    Public Property Proxy_LabelPrintingQuantityLabel As String
        Get
            ' The getter always returns Nothing, because
            ' ShouldSerializeProxy_LabelPrintingQuantityLabel stops the serializer from ever
            ' asking for a value to save.
            Return Nothing
        End Get
        Set(value As String)
            If Not String.IsNullOrEmpty(value) Then
                LabelPrintingQuantityLabelList.Add(value)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same read-only append as above, into LabelPrintingWeightLabelList.
    ''' </summary>
    <XmlElement("LabelPrintingWeightLabel"), Browsable(False)>
    Public Property Proxy_LabelPrintingWeightLabel As String
        Get
            Return Nothing
        End Get
        Set(value As String)
            If Not String.IsNullOrEmpty(value) Then
                LabelPrintingWeightLabelList.Add(value)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same read-only append, into LabelPrintingQuantityLabelNIList.
    ''' </summary>
    <XmlElement("LabelPrintingQuantityLabelNI"), Browsable(False)>
    Public Property Proxy_LabelPrintingQuantityLabelNI As String
        Get
            Return Nothing
        End Get
        Set(value As String)
            If Not String.IsNullOrEmpty(value) Then
                LabelPrintingQuantityLabelNIList.Add(value)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same read-only append, into LabelPrintingWeightLabelNIList.
    ''' </summary>
    <XmlElement("LabelPrintingWeightLabelNI"), Browsable(False)>
    Public Property Proxy_LabelPrintingWeightLabelNI As String
        Get
            Return Nothing
        End Get
        Set(value As String)
            If Not String.IsNullOrEmpty(value) Then
                LabelPrintingWeightLabelNIList.Add(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' XmlSerializer calls a method named ShouldSerialize followed by the member name before
    ''' writing that member. Returning False keeps all four label proxy elements out of every saved
    ''' file, so they only act during loading.
    ''' </summary>
    Public Function ShouldSerializeProxy_LabelPrintingQuantityLabel() As Boolean
        Return False
    End Function
    Public Function ShouldSerializeProxy_LabelPrintingWeightLabel() As Boolean
        Return False
    End Function
    Public Function ShouldSerializeProxy_LabelPrintingQuantityLabelNI() As Boolean
        Return False
    End Function
    Public Function ShouldSerializeProxy_LabelPrintingWeightLabelNI() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' The name follows XmlSerializer's Specified pattern for Proxy_SerialPrinter1UseSync. Nothing
    ''' in the class sets the backing field, so it stays False and the SerialPrinter1UseSync element
    ''' is left out when saving.
    ''' </summary>
    Private _Proxy_SerialPrinter1UseSyncSpecified As Boolean = False
    <Browsable(False)>
    Public ReadOnly Property Proxy_SerialPrinter1UseSyncSpecified As Boolean
        Get
            Return _Proxy_SerialPrinter1UseSyncSpecified
        End Get
    End Property
    <XmlElement("SerialPrinter1UseSync"), Browsable(False)>
    Public Property Proxy_SerialPrinter1UseSync As Boolean
        Get
            ' The getter returns a constant, since the element exists only to be read from files
            ' that contain it.
            Return False
        End Get
        Set(value As Boolean)
            ' True maps to the SerialCommsMethod member with numeric value 1 and False to the
            ' member with value 0. For example, an element reading true sets
            ' SerialPrinter1CommsMethod to whichever member is numbered 1.
            SerialPrinter1CommsMethod = CType(If(value, 1, 0), SerialCommsMethod)
        End Set
    End Property

    ''' <summary>
    ''' Same Specified pattern for printer 2: the backing field is never set, so
    ''' SerialPrinter2UseSync is not written on save.
    ''' </summary>
    Private _Proxy_SerialPrinter2UseSyncSpecified As Boolean = False
    <Browsable(False)>
    Public ReadOnly Property Proxy_SerialPrinter2UseSyncSpecified As Boolean
        Get
            Return _Proxy_SerialPrinter2UseSyncSpecified
        End Get
    End Property
    <XmlElement("SerialPrinter2UseSync"), Browsable(False)>
    Public Property Proxy_SerialPrinter2UseSync As Boolean
        Get
            Return False
        End Get
        Set(value As Boolean)
            ' Same mapping as printer 1: True gives the member numbered 1 and False the member
            ' numbered 0, stored in SerialPrinter2CommsMethod.
            SerialPrinter2CommsMethod = CType(If(value, 1, 0), SerialCommsMethod)
        End Set
    End Property

End Class

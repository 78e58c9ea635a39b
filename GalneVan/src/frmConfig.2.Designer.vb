Partial Class frmConfig
    Inherits System.Windows.Forms.Form

    'NOTE: Do not hand-edit this `InitializeComponent()` method.  Use the Visual Studio .NET form designer.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfig))
        Me.butOK = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.chkDefaultFloatEnable = New System.Windows.Forms.CheckBox()
        Me.txtDefaultFloat = New System.Windows.Forms.TextBox()
        Me.lblDefaultFloatLabel = New System.Windows.Forms.Label()
        Me.cmbSecondaryMode = New System.Windows.Forms.ComboBox()
        Me.lblSecondaryModeLabel = New System.Windows.Forms.Label()
        Me.txtUpdatePath = New System.Windows.Forms.TextBox()
        Me.lblUpdatePathLabel = New System.Windows.Forms.Label()
        Me.chkSafeDropEnable = New System.Windows.Forms.CheckBox()
        Me.txtSafeDropLevel = New System.Windows.Forms.TextBox()
        Me.lblSafeDropLabel = New System.Windows.Forms.Label()
        Me.cmbPosScreenMode = New System.Windows.Forms.ComboBox()
        Me.lblPosFullscreenLabel = New System.Windows.Forms.Label()
        Me.cmbCloseButton = New System.Windows.Forms.ComboBox()
        Me.lblCloseButtonLabel = New System.Windows.Forms.Label()
        Me.cmbEftposProvider = New System.Windows.Forms.ComboBox()
        Me.lblEftposProviderLabel = New System.Windows.Forms.Label()
        Me.txtConnectionString = New System.Windows.Forms.TextBox()
        Me.lblConnectionStringLabel = New System.Windows.Forms.Label()
        Me.butConnectionString = New System.Windows.Forms.Button()
        Me.txtTerminalName = New System.Windows.Forms.TextBox()
        Me.lblTerminalNameLabel = New System.Windows.Forms.Label()
        Me.butHardwareCashDrawerConfig = New System.Windows.Forms.Button()
        Me.butHardwarePrinter2Config = New System.Windows.Forms.Button()
        Me.cmbHardwarePrinter2 = New System.Windows.Forms.ComboBox()
        Me.lblHardwarePrinter2Label = New System.Windows.Forms.Label()
        Me.butHardwarePrinter1Config = New System.Windows.Forms.Button()
        Me.butHardwareScaleConfig = New System.Windows.Forms.Button()
        Me.butHardwareScanner2Config = New System.Windows.Forms.Button()
        Me.butHardwareScanner1Config = New System.Windows.Forms.Button()
        Me.butHardwareLineDisplayConfig = New System.Windows.Forms.Button()
        Me.lblScaleModeLabel = New System.Windows.Forms.Label()
        Me.cmbScaleMode = New System.Windows.Forms.ComboBox()
        Me.nudScaleRes = New System.Windows.Forms.NumericUpDown()
        Me.lblScaleResLabel = New System.Windows.Forms.Label()
        Me.cmbHardwareScanner2 = New System.Windows.Forms.ComboBox()
        Me.lblHardwareScanner2Label = New System.Windows.Forms.Label()
        Me.lblHardwareScaleLabel = New System.Windows.Forms.Label()
        Me.cmbHardwareScale = New System.Windows.Forms.ComboBox()
        Me.cmbHardwareLineDisplay = New System.Windows.Forms.ComboBox()
        Me.cmbHardwareCashDrawer = New System.Windows.Forms.ComboBox()
        Me.cmbHardwarePrinter1 = New System.Windows.Forms.ComboBox()
        Me.lblHardwareLineDisplayLabel = New System.Windows.Forms.Label()
        Me.lblHardwareCashDrawerLabel = New System.Windows.Forms.Label()
        Me.lblHardwarePrinter1Label = New System.Windows.Forms.Label()
        Me.cmbHardwareScanner1 = New System.Windows.Forms.ComboBox()
        Me.lblHardwareScanner1Label = New System.Windows.Forms.Label()
        Me.chkEnableSecondaryScreenAdverts = New System.Windows.Forms.CheckBox()
        Me.chkLocationID = New System.Windows.Forms.CheckBox()
        Me.nudLocationID = New System.Windows.Forms.NumericUpDown()
        Me.nudCutExtra = New System.Windows.Forms.NumericUpDown()
        Me.lblCutExtraLabel = New System.Windows.Forms.Label()
        Me.nudScaleAutoSamples = New System.Windows.Forms.NumericUpDown()
        Me.lblScaleAutoSamplesLabel = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.lblScaleAutoVarianceLabel = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.nudScaleAutoVariance = New System.Windows.Forms.NumericUpDown()
        Me.cbEnableCashFlow = New System.Windows.Forms.CheckBox()
        Me.chkShowScaleOnMainScreen = New System.Windows.Forms.CheckBox()
        Me.cbCloseCashDrawer = New System.Windows.Forms.CheckBox()
        Me.cbClosePrinter = New System.Windows.Forms.CheckBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.lblQuantityLabelNICount = New System.Windows.Forms.Label()
        Me.lblWeightLabelNICount = New System.Windows.Forms.Label()
        Me.lblQuantityLabelCount = New System.Windows.Forms.Label()
        Me.lblWeightLabelCount = New System.Windows.Forms.Label()
        Me.butQuantityLabelNIEdit = New System.Windows.Forms.Button()
        Me.butWeightLabelNIEdit = New System.Windows.Forms.Button()
        Me.butQuantityLabelEdit = New System.Windows.Forms.Button()
        Me.butWeightLabelEdit = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmbLabelPrintingSoftware = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtBarTenderPath = New System.Windows.Forms.TextBox()
        Me.cmbBarTenderPrinter = New System.Windows.Forms.ComboBox()
        Me.lblBarTenderPrinterLabel = New System.Windows.Forms.Label()
        Me.butBarTenderPath = New System.Windows.Forms.Button()
        Me.lblBarTenderPathLabel = New System.Windows.Forms.Label()
        Me.nudBarTenderTimeout = New System.Windows.Forms.NumericUpDown()
        Me.lblBarTenderTimeoutLabel = New System.Windows.Forms.Label()
        Me.chkLablePrintingEnable = New System.Windows.Forms.CheckBox()
        Me.cmbCameraReceiptMethod = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.chkSerialReceiptEnable = New System.Windows.Forms.CheckBox()
        Me.pnlCameraReceiptSerial = New System.Windows.Forms.Panel()
        Me.cmbSerialReceiptComPort = New System.Windows.Forms.ComboBox()
        Me.lblSerialReceiptComPortLabel = New System.Windows.Forms.Label()
        Me.cmbSerialReceiptBaud = New System.Windows.Forms.ComboBox()
        Me.lblSerialReceiptBaudLabel = New System.Windows.Forms.Label()
        Me.chkSerialReceiptXonXoff = New System.Windows.Forms.CheckBox()
        Me.cmbSerialReceiptParity = New System.Windows.Forms.ComboBox()
        Me.chkSerialReceiptDsrDtr = New System.Windows.Forms.CheckBox()
        Me.lblSerialReceiptParityLabel = New System.Windows.Forms.Label()
        Me.chkSerialReceiptRtsCts = New System.Windows.Forms.CheckBox()
        Me.cmbSerialReceiptDataBits = New System.Windows.Forms.ComboBox()
        Me.lblSerialReceiptStopBitsLabel = New System.Windows.Forms.Label()
        Me.lblSerialReceiptDataBitsLabel = New System.Windows.Forms.Label()
        Me.cmbSerialReceiptStopBits = New System.Windows.Forms.ComboBox()
        Me.pnlCameraReceiptTcp = New System.Windows.Forms.Panel()
        Me.txtSerialReceiptTcpLineEndTag = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtSerialReceiptTcpLineBreakTag = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtSerialReceiptTcpLineStartTag = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.nudSerialReceiptTcpPort = New System.Windows.Forms.NumericUpDown()
        Me.txtSerialReceiptTcpHost = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtReceiptImagePath = New System.Windows.Forms.TextBox()
        Me.txtSupportExe = New System.Windows.Forms.TextBox()
        Me.butSupportExe = New System.Windows.Forms.Button()
        Me.butReceiptImagePath = New System.Windows.Forms.Button()
        Me.lblSupportExeLabel = New System.Windows.Forms.Label()
        Me.butAdvertPath = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtAdvertPath = New System.Windows.Forms.TextBox()
        Me.lblAdvertPathLabel = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.butDisabledTenderTypesDelete = New System.Windows.Forms.Button()
        Me.butDisabledTenderTypesAdd = New System.Windows.Forms.Button()
        Me.lbDisabledTenderTypes = New System.Windows.Forms.ListBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.nudDisplaySecondaryResY = New System.Windows.Forms.NumericUpDown()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.nudDisplaySecondaryResX = New System.Windows.Forms.NumericUpDown()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.nudDisplaySecondaryOffsetY = New System.Windows.Forms.NumericUpDown()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.nudDisplaySecondaryOffsetX = New System.Windows.Forms.NumericUpDown()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.nudDisplayPrimaryResY = New System.Windows.Forms.NumericUpDown()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.nudDisplayPrimaryResX = New System.Windows.Forms.NumericUpDown()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.nudDisplayPrimaryOffsetY = New System.Windows.Forms.NumericUpDown()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.nudDisplayPrimaryOffsetX = New System.Windows.Forms.NumericUpDown()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.mpcContainer = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPaneControl()
        Me.mppApplication = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage()
        Me.mppDevices = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage()
        Me.mppOptions = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage()
        Me.mppLabelPrinting = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage()
        Me.mppCamera = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage()
        Me.mppPaths = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage()
        Me.mppTender = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage()
        Me.mppScreens = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage()
        Me.mppSecondary = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage()
        Me.cmbSecondaryScreenImageSizing = New System.Windows.Forms.ComboBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.butSecondaryScreenImagePath = New System.Windows.Forms.Button()
        Me.txtSecondaryScreenImagePath = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.cmbSecondaryScreenMode = New System.Windows.Forms.ComboBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.MultiPaneControlTitle1 = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPaneControlTitle()
        Me.MultiPaneControlSwitcher1 = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPaneControlSwitcher()
        CType(Me.nudScaleRes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudLocationID, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudCutExtra, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudScaleAutoSamples, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudScaleAutoVariance, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudBarTenderTimeout, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCameraReceiptSerial.SuspendLayout()
        Me.pnlCameraReceiptTcp.SuspendLayout()
        CType(Me.nudSerialReceiptTcpPort, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.nudDisplaySecondaryResY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudDisplaySecondaryResX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudDisplaySecondaryOffsetY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudDisplaySecondaryOffsetX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudDisplayPrimaryResY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudDisplayPrimaryResX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudDisplayPrimaryOffsetY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudDisplayPrimaryOffsetX, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mpcContainer.SuspendLayout()
        Me.mppApplication.SuspendLayout()
        Me.mppDevices.SuspendLayout()
        Me.mppOptions.SuspendLayout()
        Me.mppLabelPrinting.SuspendLayout()
        Me.mppCamera.SuspendLayout()
        Me.mppPaths.SuspendLayout()
        Me.mppTender.SuspendLayout()
        Me.mppScreens.SuspendLayout()
        Me.mppSecondary.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'butOK
        '
        Me.butOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butOK.Location = New System.Drawing.Point(566, 393)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(131, 43)
        Me.butOK.TabIndex = 1
        Me.butOK.Text = "&OK"
        Me.butOK.UseVisualStyleBackColor = True
        '
        'butCancel
        '
        Me.butCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Location = New System.Drawing.Point(703, 393)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(131, 43)
        Me.butCancel.TabIndex = 2
        Me.butCancel.Text = "&Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'chkDefaultFloatEnable
        '
        Me.chkDefaultFloatEnable.AutoSize = True
        Me.chkDefaultFloatEnable.Location = New System.Drawing.Point(207, 301)
        Me.chkDefaultFloatEnable.Name = "chkDefaultFloatEnable"
        Me.chkDefaultFloatEnable.Size = New System.Drawing.Size(15, 14)
        Me.chkDefaultFloatEnable.TabIndex = 19
        Me.chkDefaultFloatEnable.UseVisualStyleBackColor = True
        '
        'txtDefaultFloat
        '
        Me.txtDefaultFloat.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDefaultFloat.Location = New System.Drawing.Point(228, 292)
        Me.txtDefaultFloat.Name = "txtDefaultFloat"
        Me.txtDefaultFloat.Size = New System.Drawing.Size(403, 29)
        Me.txtDefaultFloat.TabIndex = 20
        '
        'lblDefaultFloatLabel
        '
        Me.lblDefaultFloatLabel.AutoSize = True
        Me.lblDefaultFloatLabel.Location = New System.Drawing.Point(0, 295)
        Me.lblDefaultFloatLabel.Name = "lblDefaultFloatLabel"
        Me.lblDefaultFloatLabel.Size = New System.Drawing.Size(118, 24)
        Me.lblDefaultFloatLabel.TabIndex = 18
        Me.lblDefaultFloatLabel.Text = "Default Float:"
        '
        'cmbSecondaryMode
        '
        Me.cmbSecondaryMode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbSecondaryMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSecondaryMode.FormattingEnabled = True
        Me.cmbSecondaryMode.Items.AddRange(New Object() {"Automatic", "Enabled", "Disabled"})
        Me.cmbSecondaryMode.Location = New System.Drawing.Point(207, 184)
        Me.cmbSecondaryMode.Name = "cmbSecondaryMode"
        Me.cmbSecondaryMode.Size = New System.Drawing.Size(424, 32)
        Me.cmbSecondaryMode.TabIndex = 12
        '
        'lblSecondaryModeLabel
        '
        Me.lblSecondaryModeLabel.AutoSize = True
        Me.lblSecondaryModeLabel.Location = New System.Drawing.Point(0, 187)
        Me.lblSecondaryModeLabel.Name = "lblSecondaryModeLabel"
        Me.lblSecondaryModeLabel.Size = New System.Drawing.Size(162, 24)
        Me.lblSecondaryModeLabel.TabIndex = 11
        Me.lblSecondaryModeLabel.Text = "Customer Screen:"
        '
        'txtUpdatePath
        '
        Me.txtUpdatePath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUpdatePath.Location = New System.Drawing.Point(207, 257)
        Me.txtUpdatePath.Name = "txtUpdatePath"
        Me.txtUpdatePath.Size = New System.Drawing.Size(424, 29)
        Me.txtUpdatePath.TabIndex = 17
        '
        'lblUpdatePathLabel
        '
        Me.lblUpdatePathLabel.AutoSize = True
        Me.lblUpdatePathLabel.Location = New System.Drawing.Point(0, 260)
        Me.lblUpdatePathLabel.Name = "lblUpdatePathLabel"
        Me.lblUpdatePathLabel.Size = New System.Drawing.Size(110, 24)
        Me.lblUpdatePathLabel.TabIndex = 16
        Me.lblUpdatePathLabel.Text = "Update URI:"
        '
        'chkSafeDropEnable
        '
        Me.chkSafeDropEnable.AutoSize = True
        Me.chkSafeDropEnable.Location = New System.Drawing.Point(207, 231)
        Me.chkSafeDropEnable.Name = "chkSafeDropEnable"
        Me.chkSafeDropEnable.Size = New System.Drawing.Size(15, 14)
        Me.chkSafeDropEnable.TabIndex = 14
        Me.chkSafeDropEnable.UseVisualStyleBackColor = True
        '
        'txtSafeDropLevel
        '
        Me.txtSafeDropLevel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSafeDropLevel.Enabled = False
        Me.txtSafeDropLevel.Location = New System.Drawing.Point(228, 222)
        Me.txtSafeDropLevel.Name = "txtSafeDropLevel"
        Me.txtSafeDropLevel.ReadOnly = True
        Me.txtSafeDropLevel.Size = New System.Drawing.Size(403, 29)
        Me.txtSafeDropLevel.TabIndex = 15
        '
        'lblSafeDropLabel
        '
        Me.lblSafeDropLabel.AutoSize = True
        Me.lblSafeDropLabel.Location = New System.Drawing.Point(0, 225)
        Me.lblSafeDropLabel.Name = "lblSafeDropLabel"
        Me.lblSafeDropLabel.Size = New System.Drawing.Size(98, 24)
        Me.lblSafeDropLabel.TabIndex = 13
        Me.lblSafeDropLabel.Text = "Safe Drop:"
        '
        'cmbPosScreenMode
        '
        Me.cmbPosScreenMode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbPosScreenMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPosScreenMode.FormattingEnabled = True
        Me.cmbPosScreenMode.Items.AddRange(New Object() {"Windowed", "Full Screen"})
        Me.cmbPosScreenMode.Location = New System.Drawing.Point(207, 146)
        Me.cmbPosScreenMode.Name = "cmbPosScreenMode"
        Me.cmbPosScreenMode.Size = New System.Drawing.Size(424, 32)
        Me.cmbPosScreenMode.TabIndex = 10
        '
        'lblPosFullscreenLabel
        '
        Me.lblPosFullscreenLabel.AutoSize = True
        Me.lblPosFullscreenLabel.Location = New System.Drawing.Point(0, 149)
        Me.lblPosFullscreenLabel.Name = "lblPosFullscreenLabel"
        Me.lblPosFullscreenLabel.Size = New System.Drawing.Size(174, 24)
        Me.lblPosFullscreenLabel.TabIndex = 9
        Me.lblPosFullscreenLabel.Text = "POS Screen Mode:"
        '
        'cmbCloseButton
        '
        Me.cmbCloseButton.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbCloseButton.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCloseButton.FormattingEnabled = True
        Me.cmbCloseButton.Items.AddRange(New Object() {"Disabled", "Enabled"})
        Me.cmbCloseButton.Location = New System.Drawing.Point(207, 108)
        Me.cmbCloseButton.Name = "cmbCloseButton"
        Me.cmbCloseButton.Size = New System.Drawing.Size(424, 32)
        Me.cmbCloseButton.TabIndex = 8
        '
        'lblCloseButtonLabel
        '
        Me.lblCloseButtonLabel.AutoSize = True
        Me.lblCloseButtonLabel.Location = New System.Drawing.Point(0, 111)
        Me.lblCloseButtonLabel.Name = "lblCloseButtonLabel"
        Me.lblCloseButtonLabel.Size = New System.Drawing.Size(165, 24)
        Me.lblCloseButtonLabel.TabIndex = 7
        Me.lblCloseButtonLabel.Text = "POS Close Button:"
        '
        'cmbEftposProvider
        '
        Me.cmbEftposProvider.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbEftposProvider.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbEftposProvider.FormattingEnabled = True
        Me.cmbEftposProvider.Items.AddRange(New Object() {"Manual", "PC EFTPOS", "TYRO", "Linkly TCP"})
        Me.cmbEftposProvider.Location = New System.Drawing.Point(207, 70)
        Me.cmbEftposProvider.Name = "cmbEftposProvider"
        Me.cmbEftposProvider.Size = New System.Drawing.Size(424, 32)
        Me.cmbEftposProvider.TabIndex = 6
        '
        'lblEftposProviderLabel
        '
        Me.lblEftposProviderLabel.AutoSize = True
        Me.lblEftposProviderLabel.Location = New System.Drawing.Point(0, 73)
        Me.lblEftposProviderLabel.Name = "lblEftposProviderLabel"
        Me.lblEftposProviderLabel.Size = New System.Drawing.Size(166, 24)
        Me.lblEftposProviderLabel.TabIndex = 5
        Me.lblEftposProviderLabel.Text = "EFTPOS Provider:"
        '
        'txtConnectionString
        '
        Me.txtConnectionString.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtConnectionString.Location = New System.Drawing.Point(207, 0)
        Me.txtConnectionString.Name = "txtConnectionString"
        Me.txtConnectionString.ReadOnly = True
        Me.txtConnectionString.Size = New System.Drawing.Size(378, 29)
        Me.txtConnectionString.TabIndex = 1
        '
        'lblConnectionStringLabel
        '
        Me.lblConnectionStringLabel.AutoSize = True
        Me.lblConnectionStringLabel.Location = New System.Drawing.Point(0, 3)
        Me.lblConnectionStringLabel.Name = "lblConnectionStringLabel"
        Me.lblConnectionStringLabel.Size = New System.Drawing.Size(165, 24)
        Me.lblConnectionStringLabel.TabIndex = 0
        Me.lblConnectionStringLabel.Text = "Connection String:"
        '
        'butConnectionString
        '
        Me.butConnectionString.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butConnectionString.Location = New System.Drawing.Point(593, 1)
        Me.butConnectionString.Name = "butConnectionString"
        Me.butConnectionString.Size = New System.Drawing.Size(38, 29)
        Me.butConnectionString.TabIndex = 2
        Me.butConnectionString.Text = "..."
        Me.butConnectionString.UseVisualStyleBackColor = True
        '
        'txtTerminalName
        '
        Me.txtTerminalName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTerminalName.Location = New System.Drawing.Point(207, 35)
        Me.txtTerminalName.Name = "txtTerminalName"
        Me.txtTerminalName.Size = New System.Drawing.Size(424, 29)
        Me.txtTerminalName.TabIndex = 4
        '
        'lblTerminalNameLabel
        '
        Me.lblTerminalNameLabel.AutoSize = True
        Me.lblTerminalNameLabel.Location = New System.Drawing.Point(0, 38)
        Me.lblTerminalNameLabel.Name = "lblTerminalNameLabel"
        Me.lblTerminalNameLabel.Size = New System.Drawing.Size(145, 24)
        Me.lblTerminalNameLabel.TabIndex = 3
        Me.lblTerminalNameLabel.Text = "Terminal Name:"
        '
        'butHardwareCashDrawerConfig
        '
        Me.butHardwareCashDrawerConfig.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butHardwareCashDrawerConfig.Enabled = False
        Me.butHardwareCashDrawerConfig.Location = New System.Drawing.Point(593, 153)
        Me.butHardwareCashDrawerConfig.Name = "butHardwareCashDrawerConfig"
        Me.butHardwareCashDrawerConfig.Size = New System.Drawing.Size(38, 30)
        Me.butHardwareCashDrawerConfig.TabIndex = 14
        Me.butHardwareCashDrawerConfig.Text = "..."
        Me.butHardwareCashDrawerConfig.UseVisualStyleBackColor = True
        '
        'butHardwarePrinter2Config
        '
        Me.butHardwarePrinter2Config.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butHardwarePrinter2Config.Enabled = False
        Me.butHardwarePrinter2Config.Location = New System.Drawing.Point(593, 115)
        Me.butHardwarePrinter2Config.Name = "butHardwarePrinter2Config"
        Me.butHardwarePrinter2Config.Size = New System.Drawing.Size(38, 30)
        Me.butHardwarePrinter2Config.TabIndex = 11
        Me.butHardwarePrinter2Config.Text = "..."
        Me.butHardwarePrinter2Config.UseVisualStyleBackColor = True
        '
        'cmbHardwarePrinter2
        '
        Me.cmbHardwarePrinter2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbHardwarePrinter2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbHardwarePrinter2.FormattingEnabled = True
        Me.cmbHardwarePrinter2.Location = New System.Drawing.Point(207, 115)
        Me.cmbHardwarePrinter2.Name = "cmbHardwarePrinter2"
        Me.cmbHardwarePrinter2.Size = New System.Drawing.Size(380, 32)
        Me.cmbHardwarePrinter2.TabIndex = 10
        '
        'lblHardwarePrinter2Label
        '
        Me.lblHardwarePrinter2Label.AutoSize = True
        Me.lblHardwarePrinter2Label.Location = New System.Drawing.Point(0, 118)
        Me.lblHardwarePrinter2Label.Name = "lblHardwarePrinter2Label"
        Me.lblHardwarePrinter2Label.Size = New System.Drawing.Size(84, 24)
        Me.lblHardwarePrinter2Label.TabIndex = 9
        Me.lblHardwarePrinter2Label.Text = "Printer 2:"
        '
        'butHardwarePrinter1Config
        '
        Me.butHardwarePrinter1Config.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butHardwarePrinter1Config.Enabled = False
        Me.butHardwarePrinter1Config.Location = New System.Drawing.Point(593, 77)
        Me.butHardwarePrinter1Config.Name = "butHardwarePrinter1Config"
        Me.butHardwarePrinter1Config.Size = New System.Drawing.Size(38, 30)
        Me.butHardwarePrinter1Config.TabIndex = 8
        Me.butHardwarePrinter1Config.Text = "..."
        Me.butHardwarePrinter1Config.UseVisualStyleBackColor = True
        '
        'butHardwareScaleConfig
        '
        Me.butHardwareScaleConfig.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butHardwareScaleConfig.Enabled = False
        Me.butHardwareScaleConfig.Location = New System.Drawing.Point(593, 229)
        Me.butHardwareScaleConfig.Name = "butHardwareScaleConfig"
        Me.butHardwareScaleConfig.Size = New System.Drawing.Size(38, 30)
        Me.butHardwareScaleConfig.TabIndex = 20
        Me.butHardwareScaleConfig.Text = "..."
        Me.butHardwareScaleConfig.UseVisualStyleBackColor = True
        '
        'butHardwareScanner2Config
        '
        Me.butHardwareScanner2Config.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butHardwareScanner2Config.Enabled = False
        Me.butHardwareScanner2Config.Location = New System.Drawing.Point(593, 39)
        Me.butHardwareScanner2Config.Name = "butHardwareScanner2Config"
        Me.butHardwareScanner2Config.Size = New System.Drawing.Size(38, 30)
        Me.butHardwareScanner2Config.TabIndex = 5
        Me.butHardwareScanner2Config.Text = "..."
        Me.butHardwareScanner2Config.UseVisualStyleBackColor = True
        '
        'butHardwareScanner1Config
        '
        Me.butHardwareScanner1Config.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butHardwareScanner1Config.Enabled = False
        Me.butHardwareScanner1Config.Location = New System.Drawing.Point(593, 1)
        Me.butHardwareScanner1Config.Name = "butHardwareScanner1Config"
        Me.butHardwareScanner1Config.Size = New System.Drawing.Size(38, 32)
        Me.butHardwareScanner1Config.TabIndex = 2
        Me.butHardwareScanner1Config.Text = "..."
        Me.butHardwareScanner1Config.UseVisualStyleBackColor = True
        '
        'butHardwareLineDisplayConfig
        '
        Me.butHardwareLineDisplayConfig.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butHardwareLineDisplayConfig.Enabled = False
        Me.butHardwareLineDisplayConfig.Location = New System.Drawing.Point(593, 191)
        Me.butHardwareLineDisplayConfig.Name = "butHardwareLineDisplayConfig"
        Me.butHardwareLineDisplayConfig.Size = New System.Drawing.Size(38, 30)
        Me.butHardwareLineDisplayConfig.TabIndex = 17
        Me.butHardwareLineDisplayConfig.Text = "..."
        Me.butHardwareLineDisplayConfig.UseVisualStyleBackColor = True
        '
        'lblScaleModeLabel
        '
        Me.lblScaleModeLabel.AutoSize = True
        Me.lblScaleModeLabel.Location = New System.Drawing.Point(0, 270)
        Me.lblScaleModeLabel.Name = "lblScaleModeLabel"
        Me.lblScaleModeLabel.Size = New System.Drawing.Size(116, 24)
        Me.lblScaleModeLabel.TabIndex = 21
        Me.lblScaleModeLabel.Text = "Scale Mode:"
        '
        'cmbScaleMode
        '
        Me.cmbScaleMode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbScaleMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbScaleMode.FormattingEnabled = True
        Me.cmbScaleMode.Location = New System.Drawing.Point(207, 267)
        Me.cmbScaleMode.Name = "cmbScaleMode"
        Me.cmbScaleMode.Size = New System.Drawing.Size(424, 32)
        Me.cmbScaleMode.TabIndex = 22
        '
        'nudScaleRes
        '
        Me.nudScaleRes.DecimalPlaces = 3
        Me.nudScaleRes.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.nudScaleRes.Location = New System.Drawing.Point(207, 305)
        Me.nudScaleRes.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudScaleRes.Minimum = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.nudScaleRes.Name = "nudScaleRes"
        Me.nudScaleRes.Size = New System.Drawing.Size(120, 29)
        Me.nudScaleRes.TabIndex = 24
        Me.nudScaleRes.Value = New Decimal(New Integer() {5, 0, 0, 196608})
        '
        'lblScaleResLabel
        '
        Me.lblScaleResLabel.AutoSize = True
        Me.lblScaleResLabel.Location = New System.Drawing.Point(0, 310)
        Me.lblScaleResLabel.Name = "lblScaleResLabel"
        Me.lblScaleResLabel.Size = New System.Drawing.Size(156, 24)
        Me.lblScaleResLabel.TabIndex = 23
        Me.lblScaleResLabel.Text = "Scale Resolution:"
        '
        'cmbHardwareScanner2
        '
        Me.cmbHardwareScanner2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbHardwareScanner2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbHardwareScanner2.FormattingEnabled = True
        Me.cmbHardwareScanner2.Location = New System.Drawing.Point(207, 39)
        Me.cmbHardwareScanner2.Name = "cmbHardwareScanner2"
        Me.cmbHardwareScanner2.Size = New System.Drawing.Size(380, 32)
        Me.cmbHardwareScanner2.TabIndex = 4
        '
        'lblHardwareScanner2Label
        '
        Me.lblHardwareScanner2Label.AutoSize = True
        Me.lblHardwareScanner2Label.Location = New System.Drawing.Point(0, 42)
        Me.lblHardwareScanner2Label.Name = "lblHardwareScanner2Label"
        Me.lblHardwareScanner2Label.Size = New System.Drawing.Size(101, 24)
        Me.lblHardwareScanner2Label.TabIndex = 3
        Me.lblHardwareScanner2Label.Text = "Scanner 2:"
        '
        'lblHardwareScaleLabel
        '
        Me.lblHardwareScaleLabel.AutoSize = True
        Me.lblHardwareScaleLabel.Location = New System.Drawing.Point(0, 231)
        Me.lblHardwareScaleLabel.Name = "lblHardwareScaleLabel"
        Me.lblHardwareScaleLabel.Size = New System.Drawing.Size(62, 24)
        Me.lblHardwareScaleLabel.TabIndex = 18
        Me.lblHardwareScaleLabel.Text = "Scale:"
        '
        'cmbHardwareScale
        '
        Me.cmbHardwareScale.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbHardwareScale.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbHardwareScale.FormattingEnabled = True
        Me.cmbHardwareScale.Location = New System.Drawing.Point(207, 229)
        Me.cmbHardwareScale.Name = "cmbHardwareScale"
        Me.cmbHardwareScale.Size = New System.Drawing.Size(380, 32)
        Me.cmbHardwareScale.TabIndex = 19
        '
        'cmbHardwareLineDisplay
        '
        Me.cmbHardwareLineDisplay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbHardwareLineDisplay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbHardwareLineDisplay.FormattingEnabled = True
        Me.cmbHardwareLineDisplay.Location = New System.Drawing.Point(207, 191)
        Me.cmbHardwareLineDisplay.Name = "cmbHardwareLineDisplay"
        Me.cmbHardwareLineDisplay.Size = New System.Drawing.Size(380, 32)
        Me.cmbHardwareLineDisplay.TabIndex = 16
        '
        'cmbHardwareCashDrawer
        '
        Me.cmbHardwareCashDrawer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbHardwareCashDrawer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbHardwareCashDrawer.FormattingEnabled = True
        Me.cmbHardwareCashDrawer.Location = New System.Drawing.Point(207, 153)
        Me.cmbHardwareCashDrawer.Name = "cmbHardwareCashDrawer"
        Me.cmbHardwareCashDrawer.Size = New System.Drawing.Size(380, 32)
        Me.cmbHardwareCashDrawer.TabIndex = 13
        '
        'cmbHardwarePrinter1
        '
        Me.cmbHardwarePrinter1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbHardwarePrinter1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbHardwarePrinter1.FormattingEnabled = True
        Me.cmbHardwarePrinter1.Location = New System.Drawing.Point(207, 77)
        Me.cmbHardwarePrinter1.Name = "cmbHardwarePrinter1"
        Me.cmbHardwarePrinter1.Size = New System.Drawing.Size(380, 32)
        Me.cmbHardwarePrinter1.TabIndex = 7
        '
        'lblHardwareLineDisplayLabel
        '
        Me.lblHardwareLineDisplayLabel.AutoSize = True
        Me.lblHardwareLineDisplayLabel.Location = New System.Drawing.Point(0, 194)
        Me.lblHardwareLineDisplayLabel.Name = "lblHardwareLineDisplayLabel"
        Me.lblHardwareLineDisplayLabel.Size = New System.Drawing.Size(116, 24)
        Me.lblHardwareLineDisplayLabel.TabIndex = 15
        Me.lblHardwareLineDisplayLabel.Text = "Line Display:"
        '
        'lblHardwareCashDrawerLabel
        '
        Me.lblHardwareCashDrawerLabel.AutoSize = True
        Me.lblHardwareCashDrawerLabel.Location = New System.Drawing.Point(0, 156)
        Me.lblHardwareCashDrawerLabel.Name = "lblHardwareCashDrawerLabel"
        Me.lblHardwareCashDrawerLabel.Size = New System.Drawing.Size(123, 24)
        Me.lblHardwareCashDrawerLabel.TabIndex = 12
        Me.lblHardwareCashDrawerLabel.Text = "Cash Drawer:"
        '
        'lblHardwarePrinter1Label
        '
        Me.lblHardwarePrinter1Label.AutoSize = True
        Me.lblHardwarePrinter1Label.Location = New System.Drawing.Point(0, 80)
        Me.lblHardwarePrinter1Label.Name = "lblHardwarePrinter1Label"
        Me.lblHardwarePrinter1Label.Size = New System.Drawing.Size(84, 24)
        Me.lblHardwarePrinter1Label.TabIndex = 6
        Me.lblHardwarePrinter1Label.Text = "Printer 1:"
        '
        'cmbHardwareScanner1
        '
        Me.cmbHardwareScanner1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbHardwareScanner1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbHardwareScanner1.FormattingEnabled = True
        Me.cmbHardwareScanner1.Location = New System.Drawing.Point(207, 1)
        Me.cmbHardwareScanner1.Name = "cmbHardwareScanner1"
        Me.cmbHardwareScanner1.Size = New System.Drawing.Size(380, 32)
        Me.cmbHardwareScanner1.TabIndex = 1
        '
        'lblHardwareScanner1Label
        '
        Me.lblHardwareScanner1Label.AutoSize = True
        Me.lblHardwareScanner1Label.Location = New System.Drawing.Point(0, 4)
        Me.lblHardwareScanner1Label.Name = "lblHardwareScanner1Label"
        Me.lblHardwareScanner1Label.Size = New System.Drawing.Size(101, 24)
        Me.lblHardwareScanner1Label.TabIndex = 0
        Me.lblHardwareScanner1Label.Text = "Scanner 1:"
        '
        'chkEnableSecondaryScreenAdverts
        '
        Me.chkEnableSecondaryScreenAdverts.AutoSize = True
        Me.chkEnableSecondaryScreenAdverts.Location = New System.Drawing.Point(207, 178)
        Me.chkEnableSecondaryScreenAdverts.Name = "chkEnableSecondaryScreenAdverts"
        Me.chkEnableSecondaryScreenAdverts.Size = New System.Drawing.Size(15, 14)
        Me.chkEnableSecondaryScreenAdverts.TabIndex = 9
        Me.chkEnableSecondaryScreenAdverts.UseVisualStyleBackColor = True
        '
        'chkLocationID
        '
        Me.chkLocationID.AutoSize = True
        Me.chkLocationID.Location = New System.Drawing.Point(207, 111)
        Me.chkLocationID.Name = "chkLocationID"
        Me.chkLocationID.Size = New System.Drawing.Size(15, 14)
        Me.chkLocationID.TabIndex = 4
        Me.chkLocationID.UseVisualStyleBackColor = True
        '
        'nudLocationID
        '
        Me.nudLocationID.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudLocationID.Enabled = False
        Me.nudLocationID.Location = New System.Drawing.Point(228, 103)
        Me.nudLocationID.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.nudLocationID.Name = "nudLocationID"
        Me.nudLocationID.ReadOnly = True
        Me.nudLocationID.Size = New System.Drawing.Size(403, 29)
        Me.nudLocationID.TabIndex = 5
        '
        'nudCutExtra
        '
        Me.nudCutExtra.Location = New System.Drawing.Point(207, 268)
        Me.nudCutExtra.Name = "nudCutExtra"
        Me.nudCutExtra.Size = New System.Drawing.Size(120, 29)
        Me.nudCutExtra.TabIndex = 15
        '
        'lblCutExtraLabel
        '
        Me.lblCutExtraLabel.AutoSize = True
        Me.lblCutExtraLabel.Location = New System.Drawing.Point(0, 273)
        Me.lblCutExtraLabel.Name = "lblCutExtraLabel"
        Me.lblCutExtraLabel.Size = New System.Drawing.Size(126, 24)
        Me.lblCutExtraLabel.TabIndex = 14
        Me.lblCutExtraLabel.Text = "Cut Lines Adj:"
        '
        'nudScaleAutoSamples
        '
        Me.nudScaleAutoSamples.Location = New System.Drawing.Point(207, 198)
        Me.nudScaleAutoSamples.Name = "nudScaleAutoSamples"
        Me.nudScaleAutoSamples.Size = New System.Drawing.Size(120, 29)
        Me.nudScaleAutoSamples.TabIndex = 11
        '
        'lblScaleAutoSamplesLabel
        '
        Me.lblScaleAutoSamplesLabel.AutoSize = True
        Me.lblScaleAutoSamplesLabel.Location = New System.Drawing.Point(0, 203)
        Me.lblScaleAutoSamplesLabel.Name = "lblScaleAutoSamplesLabel"
        Me.lblScaleAutoSamplesLabel.Size = New System.Drawing.Size(184, 24)
        Me.lblScaleAutoSamplesLabel.TabIndex = 10
        Me.lblScaleAutoSamplesLabel.Text = "Scale Auto Samples:"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(0, 172)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(131, 24)
        Me.Label14.TabIndex = 8
        Me.Label14.Text = "Show Adverts:"
        '
        'lblScaleAutoVarianceLabel
        '
        Me.lblScaleAutoVarianceLabel.AutoSize = True
        Me.lblScaleAutoVarianceLabel.Location = New System.Drawing.Point(0, 238)
        Me.lblScaleAutoVarianceLabel.Name = "lblScaleAutoVarianceLabel"
        Me.lblScaleAutoVarianceLabel.Size = New System.Drawing.Size(186, 24)
        Me.lblScaleAutoVarianceLabel.TabIndex = 12
        Me.lblScaleAutoVarianceLabel.Text = "Scale Auto Variance:"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(0, 105)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(152, 24)
        Me.Label15.TabIndex = 3
        Me.Label15.Text = "POS Location ID:"
        '
        'nudScaleAutoVariance
        '
        Me.nudScaleAutoVariance.DecimalPlaces = 3
        Me.nudScaleAutoVariance.Increment = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.nudScaleAutoVariance.Location = New System.Drawing.Point(207, 233)
        Me.nudScaleAutoVariance.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudScaleAutoVariance.Name = "nudScaleAutoVariance"
        Me.nudScaleAutoVariance.Size = New System.Drawing.Size(120, 29)
        Me.nudScaleAutoVariance.TabIndex = 13
        Me.nudScaleAutoVariance.Value = New Decimal(New Integer() {5, 0, 0, 196608})
        '
        'cbEnableCashFlow
        '
        Me.cbEnableCashFlow.AutoSize = True
        Me.cbEnableCashFlow.Checked = True
        Me.cbEnableCashFlow.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbEnableCashFlow.Location = New System.Drawing.Point(0, 68)
        Me.cbEnableCashFlow.Name = "cbEnableCashFlow"
        Me.cbEnableCashFlow.Size = New System.Drawing.Size(227, 28)
        Me.cbEnableCashFlow.TabIndex = 2
        Me.cbEnableCashFlow.Text = "Enable cash operations"
        Me.cbEnableCashFlow.UseVisualStyleBackColor = True
        '
        'chkShowScaleOnMainScreen
        '
        Me.chkShowScaleOnMainScreen.AutoSize = True
        Me.chkShowScaleOnMainScreen.Location = New System.Drawing.Point(207, 146)
        Me.chkShowScaleOnMainScreen.Name = "chkShowScaleOnMainScreen"
        Me.chkShowScaleOnMainScreen.Size = New System.Drawing.Size(15, 14)
        Me.chkShowScaleOnMainScreen.TabIndex = 7
        Me.chkShowScaleOnMainScreen.UseVisualStyleBackColor = True
        '
        'cbCloseCashDrawer
        '
        Me.cbCloseCashDrawer.AutoSize = True
        Me.cbCloseCashDrawer.Location = New System.Drawing.Point(0, 34)
        Me.cbCloseCashDrawer.Name = "cbCloseCashDrawer"
        Me.cbCloseCashDrawer.Size = New System.Drawing.Size(397, 28)
        Me.cbCloseCashDrawer.TabIndex = 1
        Me.cbCloseCashDrawer.Text = "Release cash drawer driver when not in use"
        Me.cbCloseCashDrawer.UseVisualStyleBackColor = True
        '
        'cbClosePrinter
        '
        Me.cbClosePrinter.AutoSize = True
        Me.cbClosePrinter.Location = New System.Drawing.Point(0, 0)
        Me.cbClosePrinter.Name = "cbClosePrinter"
        Me.cbClosePrinter.Size = New System.Drawing.Size(409, 28)
        Me.cbClosePrinter.TabIndex = 0
        Me.cbClosePrinter.Text = "Release receipt printer driver when not in use"
        Me.cbClosePrinter.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(0, 140)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(115, 24)
        Me.Label13.TabIndex = 6
        Me.Label13.Text = "Show Scale:"
        '
        'lblQuantityLabelNICount
        '
        Me.lblQuantityLabelNICount.AutoSize = True
        Me.lblQuantityLabelNICount.Location = New System.Drawing.Point(203, 288)
        Me.lblQuantityLabelNICount.Name = "lblQuantityLabelNICount"
        Me.lblQuantityLabelNICount.Size = New System.Drawing.Size(80, 24)
        Me.lblQuantityLabelNICount.TabIndex = 20
        Me.lblQuantityLabelNICount.Text = "0 Labels"
        '
        'lblWeightLabelNICount
        '
        Me.lblWeightLabelNICount.AutoSize = True
        Me.lblWeightLabelNICount.Location = New System.Drawing.Point(203, 253)
        Me.lblWeightLabelNICount.Name = "lblWeightLabelNICount"
        Me.lblWeightLabelNICount.Size = New System.Drawing.Size(80, 24)
        Me.lblWeightLabelNICount.TabIndex = 17
        Me.lblWeightLabelNICount.Text = "0 Labels"
        '
        'lblQuantityLabelCount
        '
        Me.lblQuantityLabelCount.AutoSize = True
        Me.lblQuantityLabelCount.Location = New System.Drawing.Point(203, 218)
        Me.lblQuantityLabelCount.Name = "lblQuantityLabelCount"
        Me.lblQuantityLabelCount.Size = New System.Drawing.Size(80, 24)
        Me.lblQuantityLabelCount.TabIndex = 14
        Me.lblQuantityLabelCount.Text = "0 Labels"
        '
        'lblWeightLabelCount
        '
        Me.lblWeightLabelCount.AutoSize = True
        Me.lblWeightLabelCount.Location = New System.Drawing.Point(203, 183)
        Me.lblWeightLabelCount.Name = "lblWeightLabelCount"
        Me.lblWeightLabelCount.Size = New System.Drawing.Size(80, 24)
        Me.lblWeightLabelCount.TabIndex = 11
        Me.lblWeightLabelCount.Text = "0 Labels"
        '
        'butQuantityLabelNIEdit
        '
        Me.butQuantityLabelNIEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butQuantityLabelNIEdit.Location = New System.Drawing.Point(547, 286)
        Me.butQuantityLabelNIEdit.Name = "butQuantityLabelNIEdit"
        Me.butQuantityLabelNIEdit.Size = New System.Drawing.Size(84, 29)
        Me.butQuantityLabelNIEdit.TabIndex = 21
        Me.butQuantityLabelNIEdit.Text = "Edit..."
        Me.butQuantityLabelNIEdit.UseVisualStyleBackColor = True
        '
        'butWeightLabelNIEdit
        '
        Me.butWeightLabelNIEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butWeightLabelNIEdit.Location = New System.Drawing.Point(547, 251)
        Me.butWeightLabelNIEdit.Name = "butWeightLabelNIEdit"
        Me.butWeightLabelNIEdit.Size = New System.Drawing.Size(84, 29)
        Me.butWeightLabelNIEdit.TabIndex = 18
        Me.butWeightLabelNIEdit.Text = "Edit..."
        Me.butWeightLabelNIEdit.UseVisualStyleBackColor = True
        '
        'butQuantityLabelEdit
        '
        Me.butQuantityLabelEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butQuantityLabelEdit.Location = New System.Drawing.Point(547, 216)
        Me.butQuantityLabelEdit.Name = "butQuantityLabelEdit"
        Me.butQuantityLabelEdit.Size = New System.Drawing.Size(84, 29)
        Me.butQuantityLabelEdit.TabIndex = 15
        Me.butQuantityLabelEdit.Text = "Edit..."
        Me.butQuantityLabelEdit.UseVisualStyleBackColor = True
        '
        'butWeightLabelEdit
        '
        Me.butWeightLabelEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butWeightLabelEdit.Location = New System.Drawing.Point(547, 181)
        Me.butWeightLabelEdit.Name = "butWeightLabelEdit"
        Me.butWeightLabelEdit.Size = New System.Drawing.Size(84, 29)
        Me.butWeightLabelEdit.TabIndex = 12
        Me.butWeightLabelEdit.Text = "Edit..."
        Me.butWeightLabelEdit.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(22, 288)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(173, 24)
        Me.Label4.TabIndex = 19
        Me.Label4.Text = "Quantity Label + NI:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(22, 253)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(164, 24)
        Me.Label5.TabIndex = 16
        Me.Label5.Text = "Weight Label + NI:"
        '
        'cmbLabelPrintingSoftware
        '
        Me.cmbLabelPrintingSoftware.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbLabelPrintingSoftware.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLabelPrintingSoftware.FormattingEnabled = True
        Me.cmbLabelPrintingSoftware.Items.AddRange(New Object() {"BarTender", "ExLabel", "ExLabelSDK", "ExLabelSDKRM5800"})
        Me.cmbLabelPrintingSoftware.Location = New System.Drawing.Point(207, 34)
        Me.cmbLabelPrintingSoftware.Name = "cmbLabelPrintingSoftware"
        Me.cmbLabelPrintingSoftware.Size = New System.Drawing.Size(424, 32)
        Me.cmbLabelPrintingSoftware.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(22, 42)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(87, 24)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Software:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(22, 218)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(134, 24)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Quantity Label:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(22, 183)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(125, 24)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Weight Label:"
        '
        'txtBarTenderPath
        '
        Me.txtBarTenderPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBarTenderPath.Location = New System.Drawing.Point(207, 107)
        Me.txtBarTenderPath.Name = "txtBarTenderPath"
        Me.txtBarTenderPath.Size = New System.Drawing.Size(314, 29)
        Me.txtBarTenderPath.TabIndex = 6
        '
        'cmbBarTenderPrinter
        '
        Me.cmbBarTenderPrinter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbBarTenderPrinter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBarTenderPrinter.FormattingEnabled = True
        Me.cmbBarTenderPrinter.Location = New System.Drawing.Point(207, 142)
        Me.cmbBarTenderPrinter.Name = "cmbBarTenderPrinter"
        Me.cmbBarTenderPrinter.Size = New System.Drawing.Size(424, 32)
        Me.cmbBarTenderPrinter.TabIndex = 9
        '
        'lblBarTenderPrinterLabel
        '
        Me.lblBarTenderPrinterLabel.AutoSize = True
        Me.lblBarTenderPrinterLabel.Location = New System.Drawing.Point(22, 150)
        Me.lblBarTenderPrinterLabel.Name = "lblBarTenderPrinterLabel"
        Me.lblBarTenderPrinterLabel.Size = New System.Drawing.Size(69, 24)
        Me.lblBarTenderPrinterLabel.TabIndex = 8
        Me.lblBarTenderPrinterLabel.Text = "Printer:"
        '
        'butBarTenderPath
        '
        Me.butBarTenderPath.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butBarTenderPath.Location = New System.Drawing.Point(527, 107)
        Me.butBarTenderPath.Name = "butBarTenderPath"
        Me.butBarTenderPath.Size = New System.Drawing.Size(104, 29)
        Me.butBarTenderPath.TabIndex = 7
        Me.butBarTenderPath.Text = "Browse..."
        Me.butBarTenderPath.UseVisualStyleBackColor = True
        '
        'lblBarTenderPathLabel
        '
        Me.lblBarTenderPathLabel.AutoSize = True
        Me.lblBarTenderPathLabel.Location = New System.Drawing.Point(22, 110)
        Me.lblBarTenderPathLabel.Name = "lblBarTenderPathLabel"
        Me.lblBarTenderPathLabel.Size = New System.Drawing.Size(152, 24)
        Me.lblBarTenderPathLabel.TabIndex = 5
        Me.lblBarTenderPathLabel.Text = "Executable Path:"
        '
        'nudBarTenderTimeout
        '
        Me.nudBarTenderTimeout.Location = New System.Drawing.Point(207, 72)
        Me.nudBarTenderTimeout.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.nudBarTenderTimeout.Name = "nudBarTenderTimeout"
        Me.nudBarTenderTimeout.Size = New System.Drawing.Size(120, 29)
        Me.nudBarTenderTimeout.TabIndex = 4
        '
        'lblBarTenderTimeoutLabel
        '
        Me.lblBarTenderTimeoutLabel.AutoSize = True
        Me.lblBarTenderTimeoutLabel.Location = New System.Drawing.Point(22, 74)
        Me.lblBarTenderTimeoutLabel.Name = "lblBarTenderTimeoutLabel"
        Me.lblBarTenderTimeoutLabel.Size = New System.Drawing.Size(84, 24)
        Me.lblBarTenderTimeoutLabel.TabIndex = 3
        Me.lblBarTenderTimeoutLabel.Text = "Timeout:"
        '
        'chkLablePrintingEnable
        '
        Me.chkLablePrintingEnable.AutoSize = True
        Me.chkLablePrintingEnable.Location = New System.Drawing.Point(0, 0)
        Me.chkLablePrintingEnable.Name = "chkLablePrintingEnable"
        Me.chkLablePrintingEnable.Size = New System.Drawing.Size(208, 28)
        Me.chkLablePrintingEnable.TabIndex = 0
        Me.chkLablePrintingEnable.Text = "Enable Label Printing"
        Me.chkLablePrintingEnable.UseVisualStyleBackColor = True
        '
        'cmbCameraReceiptMethod
        '
        Me.cmbCameraReceiptMethod.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbCameraReceiptMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCameraReceiptMethod.Enabled = False
        Me.cmbCameraReceiptMethod.FormattingEnabled = True
        Me.cmbCameraReceiptMethod.Items.AddRange(New Object() {"Serial", "TCP/IP"})
        Me.cmbCameraReceiptMethod.Location = New System.Drawing.Point(140, 34)
        Me.cmbCameraReceiptMethod.Name = "cmbCameraReceiptMethod"
        Me.cmbCameraReceiptMethod.Size = New System.Drawing.Size(491, 32)
        Me.cmbCameraReceiptMethod.TabIndex = 2
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(25, 37)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(79, 24)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Method:"
        '
        'chkSerialReceiptEnable
        '
        Me.chkSerialReceiptEnable.AutoSize = True
        Me.chkSerialReceiptEnable.Location = New System.Drawing.Point(0, 0)
        Me.chkSerialReceiptEnable.Name = "chkSerialReceiptEnable"
        Me.chkSerialReceiptEnable.Size = New System.Drawing.Size(271, 28)
        Me.chkSerialReceiptEnable.TabIndex = 0
        Me.chkSerialReceiptEnable.Text = "Enable Serial Receipt Output"
        Me.chkSerialReceiptEnable.UseVisualStyleBackColor = True
        '
        'pnlCameraReceiptSerial
        '
        Me.pnlCameraReceiptSerial.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlCameraReceiptSerial.Controls.Add(Me.cmbSerialReceiptComPort)
        Me.pnlCameraReceiptSerial.Controls.Add(Me.lblSerialReceiptComPortLabel)
        Me.pnlCameraReceiptSerial.Controls.Add(Me.cmbSerialReceiptBaud)
        Me.pnlCameraReceiptSerial.Controls.Add(Me.lblSerialReceiptBaudLabel)
        Me.pnlCameraReceiptSerial.Controls.Add(Me.chkSerialReceiptXonXoff)
        Me.pnlCameraReceiptSerial.Controls.Add(Me.cmbSerialReceiptParity)
        Me.pnlCameraReceiptSerial.Controls.Add(Me.chkSerialReceiptDsrDtr)
        Me.pnlCameraReceiptSerial.Controls.Add(Me.lblSerialReceiptParityLabel)
        Me.pnlCameraReceiptSerial.Controls.Add(Me.chkSerialReceiptRtsCts)
        Me.pnlCameraReceiptSerial.Controls.Add(Me.cmbSerialReceiptDataBits)
        Me.pnlCameraReceiptSerial.Controls.Add(Me.lblSerialReceiptStopBitsLabel)
        Me.pnlCameraReceiptSerial.Controls.Add(Me.lblSerialReceiptDataBitsLabel)
        Me.pnlCameraReceiptSerial.Controls.Add(Me.cmbSerialReceiptStopBits)
        Me.pnlCameraReceiptSerial.Enabled = False
        Me.pnlCameraReceiptSerial.Location = New System.Drawing.Point(0, 72)
        Me.pnlCameraReceiptSerial.Name = "pnlCameraReceiptSerial"
        Me.pnlCameraReceiptSerial.Size = New System.Drawing.Size(631, 265)
        Me.pnlCameraReceiptSerial.TabIndex = 3
        '
        'cmbSerialReceiptComPort
        '
        Me.cmbSerialReceiptComPort.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbSerialReceiptComPort.FormattingEnabled = True
        Me.cmbSerialReceiptComPort.Location = New System.Drawing.Point(140, 0)
        Me.cmbSerialReceiptComPort.Name = "cmbSerialReceiptComPort"
        Me.cmbSerialReceiptComPort.Size = New System.Drawing.Size(491, 32)
        Me.cmbSerialReceiptComPort.TabIndex = 1
        '
        'lblSerialReceiptComPortLabel
        '
        Me.lblSerialReceiptComPortLabel.AutoSize = True
        Me.lblSerialReceiptComPortLabel.Location = New System.Drawing.Point(25, 3)
        Me.lblSerialReceiptComPortLabel.Name = "lblSerialReceiptComPortLabel"
        Me.lblSerialReceiptComPortLabel.Size = New System.Drawing.Size(100, 24)
        Me.lblSerialReceiptComPortLabel.TabIndex = 0
        Me.lblSerialReceiptComPortLabel.Text = "Serial Port:"
        '
        'cmbSerialReceiptBaud
        '
        Me.cmbSerialReceiptBaud.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbSerialReceiptBaud.FormattingEnabled = True
        Me.cmbSerialReceiptBaud.Items.AddRange(New Object() {"110", "300", "600", "1200", "2400", "4800", "9600", "14400", "19200", "28800", "38400", "56000", "57600", "115200"})
        Me.cmbSerialReceiptBaud.Location = New System.Drawing.Point(140, 38)
        Me.cmbSerialReceiptBaud.Name = "cmbSerialReceiptBaud"
        Me.cmbSerialReceiptBaud.Size = New System.Drawing.Size(491, 32)
        Me.cmbSerialReceiptBaud.TabIndex = 3
        '
        'lblSerialReceiptBaudLabel
        '
        Me.lblSerialReceiptBaudLabel.AutoSize = True
        Me.lblSerialReceiptBaudLabel.Location = New System.Drawing.Point(25, 41)
        Me.lblSerialReceiptBaudLabel.Name = "lblSerialReceiptBaudLabel"
        Me.lblSerialReceiptBaudLabel.Size = New System.Drawing.Size(109, 24)
        Me.lblSerialReceiptBaudLabel.TabIndex = 2
        Me.lblSerialReceiptBaudLabel.Text = "BAUD Rate:"
        '
        'chkSerialReceiptXonXoff
        '
        Me.chkSerialReceiptXonXoff.AutoSize = True
        Me.chkSerialReceiptXonXoff.Location = New System.Drawing.Point(370, 190)
        Me.chkSerialReceiptXonXoff.Name = "chkSerialReceiptXonXoff"
        Me.chkSerialReceiptXonXoff.Size = New System.Drawing.Size(103, 28)
        Me.chkSerialReceiptXonXoff.TabIndex = 12
        Me.chkSerialReceiptXonXoff.Text = "Xon/Xoff"
        Me.chkSerialReceiptXonXoff.UseVisualStyleBackColor = True
        '
        'cmbSerialReceiptParity
        '
        Me.cmbSerialReceiptParity.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbSerialReceiptParity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSerialReceiptParity.FormattingEnabled = True
        Me.cmbSerialReceiptParity.Items.AddRange(New Object() {"None", "Odd", "Even", "Mark", "Space"})
        Me.cmbSerialReceiptParity.Location = New System.Drawing.Point(140, 76)
        Me.cmbSerialReceiptParity.Name = "cmbSerialReceiptParity"
        Me.cmbSerialReceiptParity.Size = New System.Drawing.Size(491, 32)
        Me.cmbSerialReceiptParity.TabIndex = 5
        '
        'chkSerialReceiptDsrDtr
        '
        Me.chkSerialReceiptDsrDtr.AutoSize = True
        Me.chkSerialReceiptDsrDtr.Location = New System.Drawing.Point(254, 190)
        Me.chkSerialReceiptDsrDtr.Name = "chkSerialReceiptDsrDtr"
        Me.chkSerialReceiptDsrDtr.Size = New System.Drawing.Size(110, 28)
        Me.chkSerialReceiptDsrDtr.TabIndex = 11
        Me.chkSerialReceiptDsrDtr.Text = "DSR/DTR"
        Me.chkSerialReceiptDsrDtr.UseVisualStyleBackColor = True
        '
        'lblSerialReceiptParityLabel
        '
        Me.lblSerialReceiptParityLabel.AutoSize = True
        Me.lblSerialReceiptParityLabel.Location = New System.Drawing.Point(25, 79)
        Me.lblSerialReceiptParityLabel.Name = "lblSerialReceiptParityLabel"
        Me.lblSerialReceiptParityLabel.Size = New System.Drawing.Size(60, 24)
        Me.lblSerialReceiptParityLabel.TabIndex = 4
        Me.lblSerialReceiptParityLabel.Text = "Parity:"
        '
        'chkSerialReceiptRtsCts
        '
        Me.chkSerialReceiptRtsCts.AutoSize = True
        Me.chkSerialReceiptRtsCts.Location = New System.Drawing.Point(140, 190)
        Me.chkSerialReceiptRtsCts.Name = "chkSerialReceiptRtsCts"
        Me.chkSerialReceiptRtsCts.Size = New System.Drawing.Size(108, 28)
        Me.chkSerialReceiptRtsCts.TabIndex = 10
        Me.chkSerialReceiptRtsCts.Text = "RTS/CTS"
        Me.chkSerialReceiptRtsCts.UseVisualStyleBackColor = True
        '
        'cmbSerialReceiptDataBits
        '
        Me.cmbSerialReceiptDataBits.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbSerialReceiptDataBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSerialReceiptDataBits.FormattingEnabled = True
        Me.cmbSerialReceiptDataBits.Items.AddRange(New Object() {"5", "6", "7", "8"})
        Me.cmbSerialReceiptDataBits.Location = New System.Drawing.Point(140, 114)
        Me.cmbSerialReceiptDataBits.Name = "cmbSerialReceiptDataBits"
        Me.cmbSerialReceiptDataBits.Size = New System.Drawing.Size(491, 32)
        Me.cmbSerialReceiptDataBits.TabIndex = 7
        '
        'lblSerialReceiptStopBitsLabel
        '
        Me.lblSerialReceiptStopBitsLabel.AutoSize = True
        Me.lblSerialReceiptStopBitsLabel.Location = New System.Drawing.Point(25, 155)
        Me.lblSerialReceiptStopBitsLabel.Name = "lblSerialReceiptStopBitsLabel"
        Me.lblSerialReceiptStopBitsLabel.Size = New System.Drawing.Size(87, 24)
        Me.lblSerialReceiptStopBitsLabel.TabIndex = 8
        Me.lblSerialReceiptStopBitsLabel.Text = "Stop Bits:"
        '
        'lblSerialReceiptDataBitsLabel
        '
        Me.lblSerialReceiptDataBitsLabel.AutoSize = True
        Me.lblSerialReceiptDataBitsLabel.Location = New System.Drawing.Point(25, 117)
        Me.lblSerialReceiptDataBitsLabel.Name = "lblSerialReceiptDataBitsLabel"
        Me.lblSerialReceiptDataBitsLabel.Size = New System.Drawing.Size(86, 24)
        Me.lblSerialReceiptDataBitsLabel.TabIndex = 6
        Me.lblSerialReceiptDataBitsLabel.Text = "Data Bits:"
        '
        'cmbSerialReceiptStopBits
        '
        Me.cmbSerialReceiptStopBits.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbSerialReceiptStopBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSerialReceiptStopBits.FormattingEnabled = True
        Me.cmbSerialReceiptStopBits.Items.AddRange(New Object() {"None", "One", "OnePointFive", "Two"})
        Me.cmbSerialReceiptStopBits.Location = New System.Drawing.Point(140, 152)
        Me.cmbSerialReceiptStopBits.Name = "cmbSerialReceiptStopBits"
        Me.cmbSerialReceiptStopBits.Size = New System.Drawing.Size(491, 32)
        Me.cmbSerialReceiptStopBits.TabIndex = 9
        '
        'pnlCameraReceiptTcp
        '
        Me.pnlCameraReceiptTcp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlCameraReceiptTcp.Controls.Add(Me.txtSerialReceiptTcpLineEndTag)
        Me.pnlCameraReceiptTcp.Controls.Add(Me.Label11)
        Me.pnlCameraReceiptTcp.Controls.Add(Me.txtSerialReceiptTcpLineBreakTag)
        Me.pnlCameraReceiptTcp.Controls.Add(Me.Label10)
        Me.pnlCameraReceiptTcp.Controls.Add(Me.txtSerialReceiptTcpLineStartTag)
        Me.pnlCameraReceiptTcp.Controls.Add(Me.Label9)
        Me.pnlCameraReceiptTcp.Controls.Add(Me.Label8)
        Me.pnlCameraReceiptTcp.Controls.Add(Me.nudSerialReceiptTcpPort)
        Me.pnlCameraReceiptTcp.Controls.Add(Me.txtSerialReceiptTcpHost)
        Me.pnlCameraReceiptTcp.Controls.Add(Me.Label7)
        Me.pnlCameraReceiptTcp.Enabled = False
        Me.pnlCameraReceiptTcp.Location = New System.Drawing.Point(0, 72)
        Me.pnlCameraReceiptTcp.Name = "pnlCameraReceiptTcp"
        Me.pnlCameraReceiptTcp.Size = New System.Drawing.Size(631, 265)
        Me.pnlCameraReceiptTcp.TabIndex = 3
        '
        'txtSerialReceiptTcpLineEndTag
        '
        Me.txtSerialReceiptTcpLineEndTag.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSerialReceiptTcpLineEndTag.Location = New System.Drawing.Point(140, 140)
        Me.txtSerialReceiptTcpLineEndTag.Name = "txtSerialReceiptTcpLineEndTag"
        Me.txtSerialReceiptTcpLineEndTag.Size = New System.Drawing.Size(491, 29)
        Me.txtSerialReceiptTcpLineEndTag.TabIndex = 9
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(25, 143)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(91, 24)
        Me.Label11.TabIndex = 8
        Me.Label11.Text = "Line End:"
        '
        'txtSerialReceiptTcpLineBreakTag
        '
        Me.txtSerialReceiptTcpLineBreakTag.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSerialReceiptTcpLineBreakTag.Location = New System.Drawing.Point(140, 105)
        Me.txtSerialReceiptTcpLineBreakTag.Name = "txtSerialReceiptTcpLineBreakTag"
        Me.txtSerialReceiptTcpLineBreakTag.Size = New System.Drawing.Size(491, 29)
        Me.txtSerialReceiptTcpLineBreakTag.TabIndex = 7
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(25, 108)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(104, 24)
        Me.Label10.TabIndex = 6
        Me.Label10.Text = "Line Break:"
        '
        'txtSerialReceiptTcpLineStartTag
        '
        Me.txtSerialReceiptTcpLineStartTag.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSerialReceiptTcpLineStartTag.Location = New System.Drawing.Point(140, 70)
        Me.txtSerialReceiptTcpLineStartTag.Name = "txtSerialReceiptTcpLineStartTag"
        Me.txtSerialReceiptTcpLineStartTag.Size = New System.Drawing.Size(491, 29)
        Me.txtSerialReceiptTcpLineStartTag.TabIndex = 5
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(25, 73)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(92, 24)
        Me.Label9.TabIndex = 4
        Me.Label9.Text = "Line Start:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(25, 37)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(90, 24)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "TCP Port:"
        '
        'nudSerialReceiptTcpPort
        '
        Me.nudSerialReceiptTcpPort.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudSerialReceiptTcpPort.Location = New System.Drawing.Point(140, 35)
        Me.nudSerialReceiptTcpPort.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.nudSerialReceiptTcpPort.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudSerialReceiptTcpPort.Name = "nudSerialReceiptTcpPort"
        Me.nudSerialReceiptTcpPort.Size = New System.Drawing.Size(491, 29)
        Me.nudSerialReceiptTcpPort.TabIndex = 3
        Me.nudSerialReceiptTcpPort.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'txtSerialReceiptTcpHost
        '
        Me.txtSerialReceiptTcpHost.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSerialReceiptTcpHost.Location = New System.Drawing.Point(140, 0)
        Me.txtSerialReceiptTcpHost.Name = "txtSerialReceiptTcpHost"
        Me.txtSerialReceiptTcpHost.Size = New System.Drawing.Size(491, 29)
        Me.txtSerialReceiptTcpHost.TabIndex = 1
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(25, 3)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(95, 24)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "TCP Host:"
        '
        'txtReceiptImagePath
        '
        Me.txtReceiptImagePath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtReceiptImagePath.Location = New System.Drawing.Point(207, 70)
        Me.txtReceiptImagePath.Name = "txtReceiptImagePath"
        Me.txtReceiptImagePath.Size = New System.Drawing.Size(380, 29)
        Me.txtReceiptImagePath.TabIndex = 7
        '
        'txtSupportExe
        '
        Me.txtSupportExe.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSupportExe.Location = New System.Drawing.Point(207, 1)
        Me.txtSupportExe.Name = "txtSupportExe"
        Me.txtSupportExe.Size = New System.Drawing.Size(380, 29)
        Me.txtSupportExe.TabIndex = 1
        '
        'butSupportExe
        '
        Me.butSupportExe.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butSupportExe.Location = New System.Drawing.Point(593, 1)
        Me.butSupportExe.Name = "butSupportExe"
        Me.butSupportExe.Size = New System.Drawing.Size(38, 29)
        Me.butSupportExe.TabIndex = 2
        Me.butSupportExe.Text = "..."
        Me.butSupportExe.UseVisualStyleBackColor = True
        '
        'butReceiptImagePath
        '
        Me.butReceiptImagePath.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butReceiptImagePath.Location = New System.Drawing.Point(593, 71)
        Me.butReceiptImagePath.Name = "butReceiptImagePath"
        Me.butReceiptImagePath.Size = New System.Drawing.Size(38, 29)
        Me.butReceiptImagePath.TabIndex = 8
        Me.butReceiptImagePath.Text = "..."
        Me.butReceiptImagePath.UseVisualStyleBackColor = True
        '
        'lblSupportExeLabel
        '
        Me.lblSupportExeLabel.AutoSize = True
        Me.lblSupportExeLabel.Location = New System.Drawing.Point(0, 3)
        Me.lblSupportExeLabel.Name = "lblSupportExeLabel"
        Me.lblSupportExeLabel.Size = New System.Drawing.Size(126, 24)
        Me.lblSupportExeLabel.TabIndex = 0
        Me.lblSupportExeLabel.Text = "Support EXE:"
        '
        'butAdvertPath
        '
        Me.butAdvertPath.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butAdvertPath.Location = New System.Drawing.Point(593, 36)
        Me.butAdvertPath.Name = "butAdvertPath"
        Me.butAdvertPath.Size = New System.Drawing.Size(38, 29)
        Me.butAdvertPath.TabIndex = 5
        Me.butAdvertPath.Text = "..."
        Me.butAdvertPath.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(0, 72)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(152, 24)
        Me.Label12.TabIndex = 6
        Me.Label12.Text = "Rcpt Image Path:"
        '
        'txtAdvertPath
        '
        Me.txtAdvertPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAdvertPath.Location = New System.Drawing.Point(207, 35)
        Me.txtAdvertPath.Name = "txtAdvertPath"
        Me.txtAdvertPath.Size = New System.Drawing.Size(380, 29)
        Me.txtAdvertPath.TabIndex = 4
        '
        'lblAdvertPathLabel
        '
        Me.lblAdvertPathLabel.AutoSize = True
        Me.lblAdvertPathLabel.Location = New System.Drawing.Point(0, 36)
        Me.lblAdvertPathLabel.Name = "lblAdvertPathLabel"
        Me.lblAdvertPathLabel.Size = New System.Drawing.Size(111, 24)
        Me.lblAdvertPathLabel.TabIndex = 3
        Me.lblAdvertPathLabel.Text = "Advert Path:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.butDisabledTenderTypesDelete)
        Me.GroupBox1.Controls.Add(Me.butDisabledTenderTypesAdd)
        Me.GroupBox1.Controls.Add(Me.lbDisabledTenderTypes)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(631, 337)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Disabled Tender Types"
        '
        'butDisabledTenderTypesDelete
        '
        Me.butDisabledTenderTypesDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.butDisabledTenderTypesDelete.Enabled = False
        Me.butDisabledTenderTypesDelete.Image = My.Resources.Resources.Delete32
        Me.butDisabledTenderTypesDelete.Location = New System.Drawing.Point(52, 291)
        Me.butDisabledTenderTypesDelete.Name = "butDisabledTenderTypesDelete"
        Me.butDisabledTenderTypesDelete.Size = New System.Drawing.Size(40, 40)
        Me.butDisabledTenderTypesDelete.TabIndex = 2
        Me.butDisabledTenderTypesDelete.UseVisualStyleBackColor = True
        '
        'butDisabledTenderTypesAdd
        '
        Me.butDisabledTenderTypesAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.butDisabledTenderTypesAdd.Image = My.Resources.Resources.Add32
        Me.butDisabledTenderTypesAdd.Location = New System.Drawing.Point(6, 291)
        Me.butDisabledTenderTypesAdd.Name = "butDisabledTenderTypesAdd"
        Me.butDisabledTenderTypesAdd.Size = New System.Drawing.Size(40, 40)
        Me.butDisabledTenderTypesAdd.TabIndex = 1
        Me.butDisabledTenderTypesAdd.UseVisualStyleBackColor = True
        '
        'lbDisabledTenderTypes
        '
        Me.lbDisabledTenderTypes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbDisabledTenderTypes.FormattingEnabled = True
        Me.lbDisabledTenderTypes.IntegralHeight = False
        Me.lbDisabledTenderTypes.ItemHeight = 24
        Me.lbDisabledTenderTypes.Location = New System.Drawing.Point(6, 28)
        Me.lbDisabledTenderTypes.Name = "lbDisabledTenderTypes"
        Me.lbDisabledTenderTypes.Size = New System.Drawing.Size(619, 257)
        Me.lbDisabledTenderTypes.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.TableLayoutPanel1)
        Me.GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(631, 192)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Screen Sizes"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.nudDisplaySecondaryResY, 3, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.Label20, 2, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.nudDisplaySecondaryResX, 3, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.Label16, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.nudDisplaySecondaryOffsetY, 3, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Label21, 2, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.nudDisplaySecondaryOffsetX, 3, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label17, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Label22, 2, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.nudDisplayPrimaryResY, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.Label18, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.nudDisplayPrimaryResX, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.Label23, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.nudDisplayPrimaryOffsetY, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Label19, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.nudDisplayPrimaryOffsetX, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label24, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label25, 2, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 25)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 5
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(625, 164)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'nudDisplaySecondaryResY
        '
        Me.nudDisplaySecondaryResY.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nudDisplaySecondaryResY.Location = New System.Drawing.Point(402, 132)
        Me.nudDisplaySecondaryResY.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.nudDisplaySecondaryResY.Name = "nudDisplaySecondaryResY"
        Me.nudDisplaySecondaryResY.Size = New System.Drawing.Size(220, 29)
        Me.nudDisplaySecondaryResY.TabIndex = 17
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(315, 135)
        Me.Label20.Margin = New System.Windows.Forms.Padding(3, 6, 3, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(70, 24)
        Me.Label20.TabIndex = 16
        Me.Label20.Text = "Height:"
        '
        'nudDisplaySecondaryResX
        '
        Me.nudDisplaySecondaryResX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nudDisplaySecondaryResX.Location = New System.Drawing.Point(402, 97)
        Me.nudDisplaySecondaryResX.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.nudDisplaySecondaryResX.Name = "nudDisplaySecondaryResX"
        Me.nudDisplaySecondaryResX.Size = New System.Drawing.Size(220, 29)
        Me.nudDisplaySecondaryResX.TabIndex = 15
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(3, 30)
        Me.Label16.Margin = New System.Windows.Forms.Padding(3, 6, 3, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(81, 24)
        Me.Label16.TabIndex = 1
        Me.Label16.Text = "Offset X:"
        '
        'nudDisplaySecondaryOffsetY
        '
        Me.nudDisplaySecondaryOffsetY.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nudDisplaySecondaryOffsetY.Location = New System.Drawing.Point(402, 62)
        Me.nudDisplaySecondaryOffsetY.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.nudDisplaySecondaryOffsetY.Name = "nudDisplaySecondaryOffsetY"
        Me.nudDisplaySecondaryOffsetY.Size = New System.Drawing.Size(220, 29)
        Me.nudDisplaySecondaryOffsetY.TabIndex = 13
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(315, 100)
        Me.Label21.Margin = New System.Windows.Forms.Padding(3, 6, 3, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(63, 24)
        Me.Label21.TabIndex = 14
        Me.Label21.Text = "Width:"
        '
        'nudDisplaySecondaryOffsetX
        '
        Me.nudDisplaySecondaryOffsetX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nudDisplaySecondaryOffsetX.Location = New System.Drawing.Point(402, 27)
        Me.nudDisplaySecondaryOffsetX.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.nudDisplaySecondaryOffsetX.Name = "nudDisplaySecondaryOffsetX"
        Me.nudDisplaySecondaryOffsetX.Size = New System.Drawing.Size(220, 29)
        Me.nudDisplaySecondaryOffsetX.TabIndex = 11
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(3, 65)
        Me.Label17.Margin = New System.Windows.Forms.Padding(3, 6, 3, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(79, 24)
        Me.Label17.TabIndex = 3
        Me.Label17.Text = "Offset Y:"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(315, 65)
        Me.Label22.Margin = New System.Windows.Forms.Padding(3, 6, 3, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(79, 24)
        Me.Label22.TabIndex = 12
        Me.Label22.Text = "Offset Y:"
        '
        'nudDisplayPrimaryResY
        '
        Me.nudDisplayPrimaryResY.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nudDisplayPrimaryResY.Location = New System.Drawing.Point(90, 132)
        Me.nudDisplayPrimaryResY.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.nudDisplayPrimaryResY.Name = "nudDisplayPrimaryResY"
        Me.nudDisplayPrimaryResY.Size = New System.Drawing.Size(219, 29)
        Me.nudDisplayPrimaryResY.TabIndex = 8
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(3, 100)
        Me.Label18.Margin = New System.Windows.Forms.Padding(3, 6, 3, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(63, 24)
        Me.Label18.TabIndex = 5
        Me.Label18.Text = "Width:"
        '
        'nudDisplayPrimaryResX
        '
        Me.nudDisplayPrimaryResX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nudDisplayPrimaryResX.Location = New System.Drawing.Point(90, 97)
        Me.nudDisplayPrimaryResX.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.nudDisplayPrimaryResX.Name = "nudDisplayPrimaryResX"
        Me.nudDisplayPrimaryResX.Size = New System.Drawing.Size(219, 29)
        Me.nudDisplayPrimaryResX.TabIndex = 6
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(315, 30)
        Me.Label23.Margin = New System.Windows.Forms.Padding(3, 6, 3, 0)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(81, 24)
        Me.Label23.TabIndex = 10
        Me.Label23.Text = "Offset X:"
        '
        'nudDisplayPrimaryOffsetY
        '
        Me.nudDisplayPrimaryOffsetY.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nudDisplayPrimaryOffsetY.Location = New System.Drawing.Point(90, 62)
        Me.nudDisplayPrimaryOffsetY.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.nudDisplayPrimaryOffsetY.Name = "nudDisplayPrimaryOffsetY"
        Me.nudDisplayPrimaryOffsetY.Size = New System.Drawing.Size(219, 29)
        Me.nudDisplayPrimaryOffsetY.TabIndex = 4
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(3, 135)
        Me.Label19.Margin = New System.Windows.Forms.Padding(3, 6, 3, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(70, 24)
        Me.Label19.TabIndex = 7
        Me.Label19.Text = "Height:"
        '
        'nudDisplayPrimaryOffsetX
        '
        Me.nudDisplayPrimaryOffsetX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nudDisplayPrimaryOffsetX.Location = New System.Drawing.Point(90, 27)
        Me.nudDisplayPrimaryOffsetX.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.nudDisplayPrimaryOffsetX.Name = "nudDisplayPrimaryOffsetX"
        Me.nudDisplayPrimaryOffsetX.Size = New System.Drawing.Size(219, 29)
        Me.nudDisplayPrimaryOffsetX.TabIndex = 2
        '
        'Label24
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.Label24, 2)
        Me.Label24.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label24.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(3, 0)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(306, 24)
        Me.Label24.TabIndex = 0
        Me.Label24.Text = "Primary"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label25
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.Label25, 2)
        Me.Label25.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label25.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.Location = New System.Drawing.Point(315, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(307, 24)
        Me.Label25.TabIndex = 9
        Me.Label25.Text = "Customer Facing"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'mpcContainer
        '
        Me.mpcContainer.BackColor = System.Drawing.Color.Transparent
        Me.mpcContainer.Controls.Add(Me.mppApplication)
        Me.mpcContainer.Controls.Add(Me.mppDevices)
        Me.mpcContainer.Controls.Add(Me.mppOptions)
        Me.mpcContainer.Controls.Add(Me.mppLabelPrinting)
        Me.mpcContainer.Controls.Add(Me.mppCamera)
        Me.mpcContainer.Controls.Add(Me.mppPaths)
        Me.mpcContainer.Controls.Add(Me.mppTender)
        Me.mpcContainer.Controls.Add(Me.mppScreens)
        Me.mpcContainer.Controls.Add(Me.mppSecondary)
        Me.mpcContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mpcContainer.Location = New System.Drawing.Point(0, 36)
        Me.mpcContainer.Name = "mpcContainer"
        Me.mpcContainer.SelectedPage = Me.mppApplication
        Me.mpcContainer.Size = New System.Drawing.Size(631, 337)
        Me.mpcContainer.TabIndex = 3
        Me.mpcContainer.Text = "MultiPaneControl1"
        '
        'mppApplication
        '
        Me.mppApplication.Controls.Add(Me.chkDefaultFloatEnable)
        Me.mppApplication.Controls.Add(Me.butConnectionString)
        Me.mppApplication.Controls.Add(Me.txtDefaultFloat)
        Me.mppApplication.Controls.Add(Me.lblTerminalNameLabel)
        Me.mppApplication.Controls.Add(Me.lblDefaultFloatLabel)
        Me.mppApplication.Controls.Add(Me.txtTerminalName)
        Me.mppApplication.Controls.Add(Me.cmbSecondaryMode)
        Me.mppApplication.Controls.Add(Me.lblConnectionStringLabel)
        Me.mppApplication.Controls.Add(Me.lblSecondaryModeLabel)
        Me.mppApplication.Controls.Add(Me.txtConnectionString)
        Me.mppApplication.Controls.Add(Me.txtUpdatePath)
        Me.mppApplication.Controls.Add(Me.lblEftposProviderLabel)
        Me.mppApplication.Controls.Add(Me.lblUpdatePathLabel)
        Me.mppApplication.Controls.Add(Me.cmbEftposProvider)
        Me.mppApplication.Controls.Add(Me.chkSafeDropEnable)
        Me.mppApplication.Controls.Add(Me.lblCloseButtonLabel)
        Me.mppApplication.Controls.Add(Me.txtSafeDropLevel)
        Me.mppApplication.Controls.Add(Me.cmbCloseButton)
        Me.mppApplication.Controls.Add(Me.lblSafeDropLabel)
        Me.mppApplication.Controls.Add(Me.lblPosFullscreenLabel)
        Me.mppApplication.Controls.Add(Me.cmbPosScreenMode)
        Me.mppApplication.Name = "mppApplication"
        Me.mppApplication.Size = New System.Drawing.Size(631, 337)
        Me.mppApplication.TabIndex = 0
        Me.mppApplication.Text = "Application"
        '
        'mppDevices
        '
        Me.mppDevices.Controls.Add(Me.butHardwareCashDrawerConfig)
        Me.mppDevices.Controls.Add(Me.butHardwareScanner1Config)
        Me.mppDevices.Controls.Add(Me.butHardwarePrinter2Config)
        Me.mppDevices.Controls.Add(Me.lblHardwareScanner1Label)
        Me.mppDevices.Controls.Add(Me.cmbHardwarePrinter2)
        Me.mppDevices.Controls.Add(Me.cmbHardwareScanner1)
        Me.mppDevices.Controls.Add(Me.lblHardwarePrinter2Label)
        Me.mppDevices.Controls.Add(Me.lblHardwarePrinter1Label)
        Me.mppDevices.Controls.Add(Me.butHardwarePrinter1Config)
        Me.mppDevices.Controls.Add(Me.lblHardwareCashDrawerLabel)
        Me.mppDevices.Controls.Add(Me.butHardwareScaleConfig)
        Me.mppDevices.Controls.Add(Me.lblHardwareLineDisplayLabel)
        Me.mppDevices.Controls.Add(Me.butHardwareScanner2Config)
        Me.mppDevices.Controls.Add(Me.cmbHardwarePrinter1)
        Me.mppDevices.Controls.Add(Me.cmbHardwareCashDrawer)
        Me.mppDevices.Controls.Add(Me.butHardwareLineDisplayConfig)
        Me.mppDevices.Controls.Add(Me.cmbHardwareLineDisplay)
        Me.mppDevices.Controls.Add(Me.lblScaleModeLabel)
        Me.mppDevices.Controls.Add(Me.cmbHardwareScale)
        Me.mppDevices.Controls.Add(Me.cmbScaleMode)
        Me.mppDevices.Controls.Add(Me.lblHardwareScaleLabel)
        Me.mppDevices.Controls.Add(Me.nudScaleRes)
        Me.mppDevices.Controls.Add(Me.lblHardwareScanner2Label)
        Me.mppDevices.Controls.Add(Me.lblScaleResLabel)
        Me.mppDevices.Controls.Add(Me.cmbHardwareScanner2)
        Me.mppDevices.Name = "mppDevices"
        Me.mppDevices.Size = New System.Drawing.Size(631, 337)
        Me.mppDevices.TabIndex = 1
        Me.mppDevices.Text = "Devices"
        '
        'mppOptions
        '
        Me.mppOptions.Controls.Add(Me.chkEnableSecondaryScreenAdverts)
        Me.mppOptions.Controls.Add(Me.cbClosePrinter)
        Me.mppOptions.Controls.Add(Me.chkLocationID)
        Me.mppOptions.Controls.Add(Me.Label13)
        Me.mppOptions.Controls.Add(Me.nudLocationID)
        Me.mppOptions.Controls.Add(Me.cbCloseCashDrawer)
        Me.mppOptions.Controls.Add(Me.nudCutExtra)
        Me.mppOptions.Controls.Add(Me.chkShowScaleOnMainScreen)
        Me.mppOptions.Controls.Add(Me.lblCutExtraLabel)
        Me.mppOptions.Controls.Add(Me.cbEnableCashFlow)
        Me.mppOptions.Controls.Add(Me.nudScaleAutoSamples)
        Me.mppOptions.Controls.Add(Me.nudScaleAutoVariance)
        Me.mppOptions.Controls.Add(Me.lblScaleAutoSamplesLabel)
        Me.mppOptions.Controls.Add(Me.Label15)
        Me.mppOptions.Controls.Add(Me.Label14)
        Me.mppOptions.Controls.Add(Me.lblScaleAutoVarianceLabel)
        Me.mppOptions.Name = "mppOptions"
        Me.mppOptions.Size = New System.Drawing.Size(631, 337)
        Me.mppOptions.TabIndex = 2
        Me.mppOptions.Text = "Options"
        '
        'mppLabelPrinting
        '
        Me.mppLabelPrinting.Controls.Add(Me.lblQuantityLabelNICount)
        Me.mppLabelPrinting.Controls.Add(Me.chkLablePrintingEnable)
        Me.mppLabelPrinting.Controls.Add(Me.lblWeightLabelNICount)
        Me.mppLabelPrinting.Controls.Add(Me.lblBarTenderTimeoutLabel)
        Me.mppLabelPrinting.Controls.Add(Me.lblQuantityLabelCount)
        Me.mppLabelPrinting.Controls.Add(Me.nudBarTenderTimeout)
        Me.mppLabelPrinting.Controls.Add(Me.lblWeightLabelCount)
        Me.mppLabelPrinting.Controls.Add(Me.lblBarTenderPathLabel)
        Me.mppLabelPrinting.Controls.Add(Me.butQuantityLabelNIEdit)
        Me.mppLabelPrinting.Controls.Add(Me.butBarTenderPath)
        Me.mppLabelPrinting.Controls.Add(Me.butWeightLabelNIEdit)
        Me.mppLabelPrinting.Controls.Add(Me.lblBarTenderPrinterLabel)
        Me.mppLabelPrinting.Controls.Add(Me.butQuantityLabelEdit)
        Me.mppLabelPrinting.Controls.Add(Me.cmbBarTenderPrinter)
        Me.mppLabelPrinting.Controls.Add(Me.butWeightLabelEdit)
        Me.mppLabelPrinting.Controls.Add(Me.txtBarTenderPath)
        Me.mppLabelPrinting.Controls.Add(Me.Label4)
        Me.mppLabelPrinting.Controls.Add(Me.Label1)
        Me.mppLabelPrinting.Controls.Add(Me.Label5)
        Me.mppLabelPrinting.Controls.Add(Me.Label2)
        Me.mppLabelPrinting.Controls.Add(Me.cmbLabelPrintingSoftware)
        Me.mppLabelPrinting.Controls.Add(Me.Label3)
        Me.mppLabelPrinting.Name = "mppLabelPrinting"
        Me.mppLabelPrinting.Size = New System.Drawing.Size(631, 337)
        Me.mppLabelPrinting.TabIndex = 3
        Me.mppLabelPrinting.Text = "Label Printing"
        '
        'mppCamera
        '
        Me.mppCamera.Controls.Add(Me.cmbCameraReceiptMethod)
        Me.mppCamera.Controls.Add(Me.chkSerialReceiptEnable)
        Me.mppCamera.Controls.Add(Me.Label6)
        Me.mppCamera.Controls.Add(Me.pnlCameraReceiptSerial)
        Me.mppCamera.Controls.Add(Me.pnlCameraReceiptTcp)
        Me.mppCamera.Name = "mppCamera"
        Me.mppCamera.Size = New System.Drawing.Size(631, 337)
        Me.mppCamera.TabIndex = 4
        Me.mppCamera.Text = "Camera"
        '
        'mppPaths
        '
        Me.mppPaths.Controls.Add(Me.txtReceiptImagePath)
        Me.mppPaths.Controls.Add(Me.butSupportExe)
        Me.mppPaths.Controls.Add(Me.txtSupportExe)
        Me.mppPaths.Controls.Add(Me.lblAdvertPathLabel)
        Me.mppPaths.Controls.Add(Me.txtAdvertPath)
        Me.mppPaths.Controls.Add(Me.butReceiptImagePath)
        Me.mppPaths.Controls.Add(Me.Label12)
        Me.mppPaths.Controls.Add(Me.lblSupportExeLabel)
        Me.mppPaths.Controls.Add(Me.butAdvertPath)
        Me.mppPaths.Name = "mppPaths"
        Me.mppPaths.Size = New System.Drawing.Size(631, 337)
        Me.mppPaths.TabIndex = 5
        Me.mppPaths.Text = "Paths"
        '
        'mppTender
        '
        Me.mppTender.Controls.Add(Me.GroupBox1)
        Me.mppTender.Name = "mppTender"
        Me.mppTender.Size = New System.Drawing.Size(631, 337)
        Me.mppTender.TabIndex = 6
        Me.mppTender.Text = "Tender"
        '
        'mppScreens
        '
        Me.mppScreens.Controls.Add(Me.GroupBox2)
        Me.mppScreens.Name = "mppScreens"
        Me.mppScreens.Size = New System.Drawing.Size(631, 337)
        Me.mppScreens.TabIndex = 7
        Me.mppScreens.Text = "Screens"
        '
        'mppSecondary
        '
        Me.mppSecondary.Controls.Add(Me.cmbSecondaryScreenImageSizing)
        Me.mppSecondary.Controls.Add(Me.Label28)
        Me.mppSecondary.Controls.Add(Me.butSecondaryScreenImagePath)
        Me.mppSecondary.Controls.Add(Me.txtSecondaryScreenImagePath)
        Me.mppSecondary.Controls.Add(Me.Label27)
        Me.mppSecondary.Controls.Add(Me.cmbSecondaryScreenMode)
        Me.mppSecondary.Controls.Add(Me.Label26)
        Me.mppSecondary.Name = "mppSecondary"
        Me.mppSecondary.Size = New System.Drawing.Size(631, 337)
        Me.mppSecondary.TabIndex = 8
        Me.mppSecondary.Text = "Secondary Screen"
        '
        'cmbSecondaryScreenImageSizing
        '
        Me.cmbSecondaryScreenImageSizing.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbSecondaryScreenImageSizing.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSecondaryScreenImageSizing.FormattingEnabled = True
        Me.cmbSecondaryScreenImageSizing.Items.AddRange(New Object() {"Center and Clip", "Scale to Fit Inside", "Scale to Fit Outside", "Scale to Fit Inside (No Background)"})
        Me.cmbSecondaryScreenImageSizing.Location = New System.Drawing.Point(198, 73)
        Me.cmbSecondaryScreenImageSizing.Name = "cmbSecondaryScreenImageSizing"
        Me.cmbSecondaryScreenImageSizing.Size = New System.Drawing.Size(434, 32)
        Me.cmbSecondaryScreenImageSizing.TabIndex = 6
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(3, 76)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(123, 24)
        Me.Label28.TabIndex = 5
        Me.Label28.Text = "Image Sizing:"
        '
        'butSecondaryScreenImagePath
        '
        Me.butSecondaryScreenImagePath.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butSecondaryScreenImagePath.Location = New System.Drawing.Point(593, 38)
        Me.butSecondaryScreenImagePath.Name = "butSecondaryScreenImagePath"
        Me.butSecondaryScreenImagePath.Size = New System.Drawing.Size(38, 29)
        Me.butSecondaryScreenImagePath.TabIndex = 4
        Me.butSecondaryScreenImagePath.Text = "..."
        Me.butSecondaryScreenImagePath.UseVisualStyleBackColor = True
        '
        'txtSecondaryScreenImagePath
        '
        Me.txtSecondaryScreenImagePath.Location = New System.Drawing.Point(197, 38)
        Me.txtSecondaryScreenImagePath.Name = "txtSecondaryScreenImagePath"
        Me.txtSecondaryScreenImagePath.Size = New System.Drawing.Size(390, 29)
        Me.txtSecondaryScreenImagePath.TabIndex = 3
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(3, 41)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(109, 24)
        Me.Label27.TabIndex = 2
        Me.Label27.Text = "Image Path:"
        '
        'cmbSecondaryScreenMode
        '
        Me.cmbSecondaryScreenMode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbSecondaryScreenMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSecondaryScreenMode.FormattingEnabled = True
        Me.cmbSecondaryScreenMode.Items.AddRange(New Object() {"Welcome Text", "Static Image"})
        Me.cmbSecondaryScreenMode.Location = New System.Drawing.Point(197, 0)
        Me.cmbSecondaryScreenMode.Name = "cmbSecondaryScreenMode"
        Me.cmbSecondaryScreenMode.Size = New System.Drawing.Size(434, 32)
        Me.cmbSecondaryScreenMode.TabIndex = 1
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(2, 3)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(64, 24)
        Me.Label26.TabIndex = 0
        Me.Label26.Text = "Mode:"
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.mpcContainer)
        Me.Panel1.Controls.Add(Me.MultiPaneControlTitle1)
        Me.Panel1.Location = New System.Drawing.Point(201, 12)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(633, 375)
        Me.Panel1.TabIndex = 5
        '
        'MultiPaneControlTitle1
        '
        Me.MultiPaneControlTitle1.Border = False
        Me.MultiPaneControlTitle1.Dock = System.Windows.Forms.DockStyle.Top
        Me.MultiPaneControlTitle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MultiPaneControlTitle1.Location = New System.Drawing.Point(0, 0)
        Me.MultiPaneControlTitle1.MultiPaneControl = Me.mpcContainer
        Me.MultiPaneControlTitle1.Name = "MultiPaneControlTitle1"
        Me.MultiPaneControlTitle1.Size = New System.Drawing.Size(631, 36)
        Me.MultiPaneControlTitle1.TabIndex = 0
        Me.MultiPaneControlTitle1.Text = "MultiPaneControlTitle1"
        Me.MultiPaneControlTitle1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'MultiPaneControlSwitcher1
        '
        Me.MultiPaneControlSwitcher1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.MultiPaneControlSwitcher1.ControlGap = 0
        Me.MultiPaneControlSwitcher1.ControlHeight = 40
        Me.MultiPaneControlSwitcher1.Location = New System.Drawing.Point(12, 13)
        Me.MultiPaneControlSwitcher1.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.MultiPaneControlSwitcher1.MultiPaneControl = Me.mpcContainer
        Me.MultiPaneControlSwitcher1.Name = "MultiPaneControlSwitcher1"
        Me.MultiPaneControlSwitcher1.Size = New System.Drawing.Size(189, 374)
        Me.MultiPaneControlSwitcher1.TabIndex = 6
        '
        'frmConfig
        '
        Me.AcceptButton = Me.butOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.butCancel
        Me.ClientSize = New System.Drawing.Size(846, 448)
        Me.Controls.Add(Me.MultiPaneControlSwitcher1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butOK)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfig"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Configuration"
        CType(Me.nudScaleRes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudLocationID, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudCutExtra, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudScaleAutoSamples, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudScaleAutoVariance, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudBarTenderTimeout, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCameraReceiptSerial.ResumeLayout(False)
        Me.pnlCameraReceiptSerial.PerformLayout()
        Me.pnlCameraReceiptTcp.ResumeLayout(False)
        Me.pnlCameraReceiptTcp.PerformLayout()
        CType(Me.nudSerialReceiptTcpPort, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.nudDisplaySecondaryResY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudDisplaySecondaryResX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudDisplaySecondaryOffsetY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudDisplaySecondaryOffsetX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudDisplayPrimaryResY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudDisplayPrimaryResX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudDisplayPrimaryOffsetY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudDisplayPrimaryOffsetX, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mpcContainer.ResumeLayout(False)
        Me.mppApplication.ResumeLayout(False)
        Me.mppApplication.PerformLayout()
        Me.mppDevices.ResumeLayout(False)
        Me.mppDevices.PerformLayout()
        Me.mppOptions.ResumeLayout(False)
        Me.mppOptions.PerformLayout()
        Me.mppLabelPrinting.ResumeLayout(False)
        Me.mppLabelPrinting.PerformLayout()
        Me.mppCamera.ResumeLayout(False)
        Me.mppCamera.PerformLayout()
        Me.mppPaths.ResumeLayout(False)
        Me.mppPaths.PerformLayout()
        Me.mppTender.ResumeLayout(False)
        Me.mppScreens.ResumeLayout(False)
        Me.mppSecondary.ResumeLayout(False)
        Me.mppSecondary.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class

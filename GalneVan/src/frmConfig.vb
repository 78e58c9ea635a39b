' On load, the configuration form fills its selection lists (hardware, Windows printers, scale
' modes, COM ports) and then copies each stored setting into its matching control. It finishes
' with LoadHardware, LoadPrinters and LoadSerialReceipt, after every other control already holds
' its value. All of this runs inside one TraceObject scope.
Partial Public Class frmConfig
    Inherits System.Windows.Forms.Form

Private Sub frmConfig_Load(sender As Object, e As EventArgs) Handles Me.Load
  ' The TraceObject is disposed at End Using, so its lifetime covers every step of the load.
  Using New TraceObject
    ' The null-conditional call skips the bounds check when g_objDisplayManager is Nothing.
    g_objDisplayManager?.CheckFormBounds(Me)

    ' The lists are filled before any values are set, because a combo box can only select an entry
    ' that already exists, as cmbScaleMode.SelectedValue does later.
    PopulateHardware()
    PopulatePrintersWindows()
    PopulateScaleModes()

    PopulateComPorts()

    txtConnectionString.Text = Settings.ConnectionString
    txtTerminalName.Text = Settings.TerminalName
    cmbEftposProvider.Text = Settings.EFTPOSMode
    ' The two mappings run in opposite directions: a True close-button setting selects index 0,
    ' while a True full-screen setting selects index 1.
    cmbCloseButton.SelectedIndex = IIf(Settings.DisablePosCloseButton, 0, 1)
    cmbPosScreenMode.SelectedIndex = IIf(Settings.FullScreen, 1, 0)
    cmbSecondaryMode.Text = Settings.DisplaySecondaryMode.ToString

    chkSafeDropEnable.Checked = Settings.EnableSafeDrop
    txtSafeDropLevel.Text = Settings.SafeDropThreshold
    txtAdvertPath.Text = Settings.AdvertBasePath
    txtReceiptImagePath.Text = Settings.ReceiptImageBasePath
    txtUpdatePath.Text = Settings.AutoUpdatePath

    chkDefaultFloatEnable.Checked = Convert.ToBoolean(settings.DefaultFloat)
    txtDefaultFloat.Text = Settings.DefaultFloat

    chkShowScaleOnMainScreen.Checked = Settings.ShowScaleOnMainScreen
    chkEnableSecondaryScreenAdverts.Checked = Settings.EnableSecondaryScreenAdverts

    cmbScaleMode.SelectedValue = Settings.ScaleMode

    ' A NumericUpDown throws ArgumentOutOfRangeException when a stored value falls outside its
    ' Minimum–Maximum range.
    nudScaleAutoSamples.Value = Settings.ScaleAutoAcceptSamples
    nudScaleAutoVariance.Value = Settings.ScaleAutoAcceptVariance
    nudCutExtra.Value = Settings.ExtraLinesBeforeReceiptCut
    nudScaleRes.Value = Settings.ScaleResolution

    cbClosePrinter.Checked = Settings.DevicePrinterAutoClose
    cbCloseCashDrawer.Checked = Settings.DeviceCashDrawerAutoClose

    cbEnableCashFlow.Checked = Settings.EnableCashFlow

    ' When there is no location ID, the check box is cleared and nudLocationID keeps its designer
    ' value.
    chkLocationID.Checked = Settings.RegisterLocationID.HasValue
    If Settings.RegisterLocationID.HasValue Then
      nudLocationID.Value = Settings.RegisterLocationID.Value
    End If

    chkLablePrintingEnable.Checked = Settings.LabelPrintingEnable
    cmbLabelPrintingSoftware.Text = Settings.LabelPrintingSoftware.ToString
    nudBarTenderTimeout.Value = Settings.LabelPrintingBarTenderTimeout
    txtBarTenderPath.Text = Settings.LabelPrintingBarTenderPath

    ' The wording follows the count: 1 gives "1 Label", while 0 or 3 give "0 Labels" or "3
    ' Labels".
    lblWeightLabelCount.Text = If(Settings.LabelPrintingWeightLabelList.Count = 1, "1 Label", $"{Settings.LabelPrintingWeightLabelList.Count} Labels")
    lblQuantityLabelCount.Text = If(Settings.LabelPrintingQuantityLabelList.Count = 1, "1 Label", $"{Settings.LabelPrintingQuantityLabelList.Count} Labels")
    lblWeightLabelNICount.Text = If(Settings.LabelPrintingWeightLabelNIList.Count = 1, "1 Label", $"{Settings.LabelPrintingWeightLabelNIList.Count} Labels")
    lblQuantityLabelNICount.Text = If(Settings.LabelPrintingQuantityLabelNIList.Count = 1, "1 Label", $"{Settings.LabelPrintingQuantityLabelNIList.Count} Labels")

    txtSupportExe.Text = Settings.SupportExe

    LoadDisabledTenderTypes(Settings.DisabledTenderTypes)

    nudDisplayPrimaryOffsetX.Value = Settings.DisplayPrimaryOffsetX
    nudDisplayPrimaryOffsetY.Value = Settings.DisplayPrimaryOffsetY
    nudDisplayPrimaryResX.Value = Settings.DisplayPrimaryResX
    nudDisplayPrimaryResY.Value = Settings.DisplayPrimaryResY
    nudDisplaySecondaryOffsetX.Value = Settings.DisplaySecondaryOffsetX
    nudDisplaySecondaryOffsetY.Value = Settings.DisplaySecondaryOffsetY
    nudDisplaySecondaryResX.Value = Settings.DisplaySecondaryResX
    nudDisplaySecondaryResY.Value = Settings.DisplaySecondaryResY

    ' These stored integers are used directly as indexes, so a value beyond the item list throws.
    cmbSecondaryScreenMode.SelectedIndex = Settings.SecondaryScreenMode
    txtSecondaryScreenImagePath.Text = Settings.SecondaryScreenImagePath
    cmbSecondaryScreenImageSizing.SelectedIndex = Settings.SecondaryScreenImageSizing

    LoadHardware()
    LoadPrinters()
    LoadSerialReceipt()
  End Using
End Sub

End Class

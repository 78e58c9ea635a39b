' Handles the events of the configuration dialog. It checks and copies the controls into the
' shared Settings object when OK is pressed, and it opens the sub-dialogs for the connection
' string, the label lists and the configuration of each hardware device. PopulateHardware fills
' each hardware combo with PosExplorer devices and then appends fixed selection objects. Each
' combo's SelectedIndexChanged handler enables its Config button from the selected item's type,
' and the matching Click handler opens the form for that type. Text fields such as the connection
' string, the paths and the tender type list reach Settings only inside butOK_Click.
' LoadDisabledTenderTypes and SaveDisabledTenderTypes move the disabled tender types between a
' string array and the list box.
Imports Valtatia.Logging

Partial Public Class frmConfig
    Inherits Form

#Region "Button Events"
    ''' <summary>
    ''' Saves the serial receipt and hardware first, then copies each control into Settings, and
    ''' writes everything out only at SaveSettings. The enabled safe drop threshold and default
    ''' float are checked before anything is changed. An exception at any later step leaves the
    ''' fields already assigned changed on Settings in memory, skips SaveSettings and keeps the
    ''' dialog open.
    ''' </summary>
    Private Sub butOK_Click(sender As Object, e As EventArgs) Handles butOK.Click
        ' The Using block disposes the TraceObject on every way out of the handler, including the
        ' three early Exit Sub returns used by the checks below.
        Using New TraceObject()
            ' decCheck is only a scratch target for the checks. The parsed values are thrown away,
            ' and the same text is parsed again with Decimal.Parse further down.
            Dim decCheck As Decimal
            ' AndAlso skips the parse while the box is unchecked, so a blank or invalid threshold
            ' is accepted as long as safe drop stays off. TryParse fails on empty text, so an
            ' empty threshold with the box checked is stopped here.
            If chkSafeDropEnable.Checked AndAlso Not Decimal.TryParse(txtSafeDropLevel.Text, decCheck) Then
                MessageBox.Show(Me, "Enter a valid safe drop threshold.", Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' Focus is moved to the bad field so the user can correct it straight away.
                ' Nothing on Settings has been touched yet at this point.
                txtSafeDropLevel.Focus()
                Exit Sub
            End If
            ' The same check as the threshold, for the float: with the box checked, "abc" or ""
            ' stops the save here, while "12.50" passes.
            If chkDefaultFloatEnable.Checked AndAlso Not Decimal.TryParse(txtDefaultFloat.Text, decCheck) Then
                MessageBox.Show(Me, "Enter a valid default float.", Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtDefaultFloat.Focus()
                Exit Sub
            End If
            ' The baud check runs whether or not serial receipts are enabled, so an unconvertible
            ' baud text blocks OK even when that feature is off.
            Try
                ' CInt on a string throws InvalidCastException for text such as "" or "fast", and
                ' OverflowException for a number beyond the Int32 range such as "99999999999". The
                ' converted value is discarded, because this step only tests that the conversion
                ' works.
                decCheck = CInt(cmbSerialReceiptBaud.Text)
            Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
                ' The When filter catches only the two conversion exceptions. Any other exception
                ' type passes out of the handler before any setting has been assigned.
                MessageBox.Show(Me, "Enter a valid baud rate.", Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                cmbSerialReceiptBaud.Focus()
                Exit Sub
            End Try

            ' Serial Receipt
            SaveSerialReceipt()

            ' Save the hardware
            SaveHardware()

            ' Connection string
            Settings.ConnectionString = txtConnectionString.Text

            ' Terminal name
            Settings.TerminalName = txtTerminalName.Text

            ' EFTPOS provider and mode
            Settings.EFTPOSMode = cmbEftposProvider.Text

            ' Close button
            Settings.DisablePosCloseButton = cmbCloseButton.SelectedIndex = 0

            ' POS screen mode
            Settings.FullScreen = cmbPosScreenMode.SelectedIndex = 1

            ' Secondary display mode
            Settings.DisplaySecondaryMode = CType([Enum].Parse(GetType(clsSettings.ScreenEnableMode),
                                                               cmbSecondaryMode.Text), clsSettings.ScreenEnableMode)

            ' Enable safe drop
            Settings.EnableSafeDrop = chkSafeDropEnable.Checked

            ' Safe drop threshold
            If chkSafeDropEnable.Checked Then
                ' This is parsed only while safe drop is enabled, so a disabled checkbox keeps the
                ' previous threshold. Decimal.Parse uses the current culture, and empty or
                ' non-numeric text is rejected at the start of this handler.
                Settings.SafeDropThreshold = Decimal.Parse(txtSafeDropLevel.Text)
            End If

            ' Advert base path
            Settings.AdvertBasePath = txtAdvertPath.Text

            ' Receipt image base path
            Settings.ReceiptImageBasePath = txtReceiptImagePath.Text

            ' Default location (Manual Auto-update)
            Settings.AutoUpdatePath = txtUpdatePath.Text

            ' Enable default float
            Settings.EnableDefaultFloat = chkDefaultFloatEnable.Checked

            ' Default float
            If chkDefaultFloatEnable.Checked Then
                ' As with the safe drop threshold, the float is parsed only when enabled, and
                ' empty or non-numeric text is rejected at the start of this handler.
                Settings.DefaultFloat = Decimal.Parse(txtDefaultFloat.Text)
            End If

            ' Show scale on the main screen
            Settings.ShowScaleOnMainScreen = chkShowScaleOnMainScreen.Checked

            ' Enable secondary screen adverts?
            Settings.EnableSecondaryScreenAdverts = chkEnableSecondaryScreenAdverts.Checked

            ' Scale mode
            Settings.ScaleMode = CType(cmbScaleMode.SelectedValue, clsSettings.ScaleModeEnum)

            ' Scale auto accept samples
            Settings.ScaleAutoAcceptSamples = Convert.ToInt32(nudScaleAutoSamples.Value)

            ' Scale auto accept variance
            Settings.ScaleAutoAcceptVariance = nudScaleAutoVariance.Value

            ' Receipt cut extra
            Settings.ExtraLinesBeforeReceiptCut = Convert.ToInt32(nudCutExtra.Value)

            ' Scale resolution
            Settings.ScaleResolution = nudScaleRes.Value

            'Printer and Cash Drawer Close
            Settings.DevicePrinterAutoClose = cbClosePrinter.Checked
            ' Both auto-close flags are copied straight from their checkboxes, whatever printer or
            ' cash drawer is chosen in the hardware combos.
            Settings.DeviceCashDrawerAutoClose = cbCloseCashDrawer.Checked

            'End of day cash flow
            Settings.EnableCashFlow = cbEnableCashFlow.Checked

            ' Register location ID
            Settings.RegisterLocationID = If(chkLocationID.Checked,
                                             New Integer?(Convert.ToInt32(nudLocationID.Value)),
                                             New Integer?())

            '--- New 2020.02.27 (Label Printing Config)---
            ' Label Printing Enable
            Settings.LabelPrintingEnable = chkLablePrintingEnable.Checked

            ' Label Printing Software - either bartender or exlabel
            Settings.LabelPrintingSoftware = CType([Enum].Parse(GetType(clsSettings.LabelPrintingSoftwareEnum),
                                                               cmbLabelPrintingSoftware.Text), clsSettings.LabelPrintingSoftwareEnum)

            ' Label Printing BarTender Timeout
            Settings.LabelPrintingBarTenderTimeout = Convert.ToInt32(nudBarTenderTimeout.Value)

            ' Label Printing BarTender Path
            Settings.LabelPrintingBarTenderPath = txtBarTenderPath.Text

            ' Label Printing BarTender Printer
            Settings.LabelPrintingPrinter = cmbBarTenderPrinter.Text

            ' Support executable path
            Settings.SupportExe = txtSupportExe.Text

            ' Disabled tender types
            Settings.DisabledTenderTypes = SaveDisabledTenderTypes()

            ' Primary display resolution overrides
            Settings.DisplayPrimaryOffsetX = Convert.ToInt32(nudDisplayPrimaryOffsetX.Value)
            ' Convert.ToInt32 rounds a fractional NumericUpDown value to the nearest integer with
            ' ties to even, so 10.5 becomes 10 and 11.5 becomes 12. A value outside the Int32
            ' range would throw OverflowException at this point.
            Settings.DisplayPrimaryOffsetY = Convert.ToInt32(nudDisplayPrimaryOffsetY.Value)
            ' The resolution fields go through the same rounding conversion as the offsets, one
            ' field per line, with no check between width and height.
            Settings.DisplayPrimaryResX = Convert.ToInt32(nudDisplayPrimaryResX.Value)
            Settings.DisplayPrimaryResY = Convert.ToInt32(nudDisplayPrimaryResY.Value)

            ' Secondary display resolution overrides
            Settings.DisplaySecondaryOffsetX = Convert.ToInt32(nudDisplaySecondaryOffsetX.Value)
            ' The secondary display overrides mirror the four primary ones and follow the same
            ' rounding and range rules.
            Settings.DisplaySecondaryOffsetY = Convert.ToInt32(nudDisplaySecondaryOffsetY.Value)
            Settings.DisplaySecondaryResX = Convert.ToInt32(nudDisplaySecondaryResX.Value)
            Settings.DisplaySecondaryResY = Convert.ToInt32(nudDisplaySecondaryResY.Value)

            ' Secondary screen image mode options
            Settings.SecondaryScreenMode = CType(cmbSecondaryScreenMode.SelectedIndex, SecondaryScreenModeEnum)
            ' The image path is stored as typed or picked. Nothing here checks that the file
            ' exists.
            Settings.SecondaryScreenImagePath = txtSecondaryScreenImagePath.Text
            ' Like the mode on the line above, this cast maps the combo's list position straight
            ' to the enum's underlying value, so the combo items must stay in enum order. A
            ' SelectedIndex of -1 becomes the enum value -1 without any check.
            Settings.SecondaryScreenImageSizing = CType(cmbSecondaryScreenImageSizing.SelectedIndex, SecondaryScreenImageSizingEnum)

            ' Save settings
            Settings.SaveSettings()

            ' DialogResult is set only after SaveSettings returns, so a caller that sees OK knows
            ' the settings were written. An exception in SaveSettings leaves the result unset.
            DialogResult = DialogResult.OK
            ' Close runs after the result is set, so the result the caller reads from ShowDialog
            ' is OK.
            Close()
        End Using
    End Sub

    ''' <summary>
    ''' The database dialog edits only the text box. Settings.ConnectionString changes only when the
    ''' main OK is later pressed.
    ''' </summary>
    Private Sub butConnectionString_Click(sender As Object, e As EventArgs) Handles butConnectionString.Click
        Using New TraceObject()
            Using frm As New frmConfigDatabase
                ' The current text box value is passed in first, so the sub-dialog starts from
                ' what the user already entered rather than the saved setting.
                frm.ConnectionString = txtConnectionString.Text
                ' On Cancel or any other result the text box keeps its earlier value.
                If frm.ShowDialog(Me) = DialogResult.OK Then
                    txtConnectionString.Text = frm.ConnectionString
                End If
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The threshold box is both disabled and made read-only while unchecked. Its text is kept, and
    ''' butOK_Click then leaves Settings.SafeDropThreshold unchanged.
    ''' </summary>
    Private Sub chkSafeDropEnable_CheckedChanged(sender As Object, e As EventArgs) Handles chkSafeDropEnable.CheckedChanged
        Using New TraceObject()
            txtSafeDropLevel.Enabled = chkSafeDropEnable.Checked
            txtSafeDropLevel.ReadOnly = Not chkSafeDropEnable.Checked
        End Using
    End Sub

    ''' <summary>
    ''' ShowDialog is called without an owner here. On Cancel the advert path text stays as it was.
    ''' </summary>
    Private Sub butAdvertPath_Click(sender As Object, e As EventArgs) Handles butAdvertPath.Click
        Using dlg As New FolderBrowserDialog
            dlg.Description = "Select the path where advertising material is stored."
            If dlg.ShowDialog = DialogResult.OK Then
                txtAdvertPath.Text = dlg.SelectedPath
            End If
        End Using
    End Sub

    ''' <summary>
    ''' The same folder-picking pattern as the advert path, writing into the receipt image path box
    ''' instead.
    ''' </summary>
    Private Sub butReceiptImagePath_Click(sender As Object, e As EventArgs) Handles butReceiptImagePath.Click
        Using dlg As New FolderBrowserDialog
            dlg.Description = "Select the path where images shown on the receipt are stored."
            If dlg.ShowDialog = DialogResult.OK Then
                txtReceiptImagePath.Text = dlg.SelectedPath
            End If
        End Using
    End Sub

    ''' <summary>
    ''' The same enable and read-only toggle as safe drop. When unchecked, butOK_Click stores an
    ''' empty Integer? as the register location ID instead of the spinner value.
    ''' </summary>
    Private Sub chkLocationID_CheckedChanged(sender As Object, e As EventArgs) Handles chkLocationID.CheckedChanged
        nudLocationID.Enabled = chkLocationID.Checked
        nudLocationID.ReadOnly = Not chkLocationID.Checked
    End Sub

    ''' <summary>
    ''' The dialog picks the executable for whichever label software is selected, and the result
    ''' goes into txtBarTenderPath for both BarTender and ExLabel.
    ''' </summary>
    Private Sub butBarTenderPath_Click(sender As Object, e As EventArgs) Handles butBarTenderPath.Click
        Using dlg As New OpenFileDialog
            dlg.Title = "Select BarTender executable"
            Try
                ' FileInfo throws on empty or malformed text. For example, an empty box raises
                ' ArgumentException, and the Catch below then falls back to the x86 Program Files
                ' folder.
                Dim inf As New IO.FileInfo(txtBarTenderPath.Text)
                ' Exists is False for a folder path or a missing file, so those cases also fall
                ' back to the Program Files (x86) folder rather than using the typed directory.
                If inf.Exists Then
                    dlg.InitialDirectory = inf.DirectoryName
                Else
                    dlg.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86)
                End If
            Catch
                dlg.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86)
            End Try
            ' Only "bartender", in any letter case, gets the BarTender filter. Every other value,
            ' including ExLabelSDKRM5800 or an empty combo, gets the ExLabel executable filter.
            If cmbLabelPrintingSoftware.Text.Equals("bartender", StringComparison.InvariantCultureIgnoreCase) Then
                dlg.FileName = "bartend.exe"
                dlg.Filter = "Bartender EXE|bartend.exe|All Executables|*.exe|All Files (*.*)|*.*"
            Else
                dlg.FileName = "valtatia.exlabel.exe"
                dlg.Filter = "ExLabel EXE|valtatia.exlabel.exe|All Executables|*.exe|All Files (*.*)|*.*"
            End If

            ' On Cancel the previous executable path is kept.
            If dlg.ShowDialog = DialogResult.OK Then
                txtBarTenderPath.Text = dlg.FileName
            End If
        End Using
    End Sub

    ''' <summary>
    ''' The printer list is rebuilt each time the software choice changes. The ExLabelSDKRM5800
    ''' value is matched without regard to case, and every other value, including bartender, gets
    ''' the Windows printer list.
    ''' </summary>
    Private Sub cmbLabelPrintingSoftware_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLabelPrintingSoftware.SelectedIndexChanged
        'Reinitialise Printers when you change Software
        If cmbLabelPrintingSoftware.Text.Equals("ExLabelSDKRM5800", StringComparison.InvariantCultureIgnoreCase) Then
            ' It has to be a serial printer
            PopulatePrintersSerial()
        Else
            PopulatePrintersWindows()
        End If
    End Sub

    ''' <summary>
    ''' The editor is given Settings.LabelPrintingWeightLabelList itself, and butOK_Click never sets
    ''' this list. The file filter follows the combo's current text rather than the saved software
    ''' setting.
    ''' </summary>
    Private Sub butWeightLabelEdit_Click(sender As Object, e As EventArgs) Handles butWeightLabelEdit.Click
        Using dlg As New frmConfigLabelListEditor
            dlg.ListName = "Edit Weight Labels"
            dlg.FileList = Settings.LabelPrintingWeightLabelList
            If cmbLabelPrintingSoftware.Text.Equals("bartender", StringComparison.InvariantCultureIgnoreCase) Then
                dlg.FileFilter = "Label Files|*.btw|All Files (*.*)|*.*"
            Else
                dlg.FileFilter = "Label Files|*.etl|All Files (*.*)|*.*"
            End If
            ' The count label is rebuilt from the Settings list only after OK. For example, 1
            ' gives "1 Label" and 0 or 3 give "0 Labels" or "3 Labels", while Cancel leaves the
            ' label text unchanged.
            If dlg.ShowDialog(Me) = DialogResult.OK Then
                lblWeightLabelCount.Text = If(Settings.LabelPrintingWeightLabelList.Count = 1, "1 Label",
                                              Settings.LabelPrintingWeightLabelList.Count & " Labels")
            End If
        End Using
    End Sub
    ''' <summary>
    ''' The same flow as the weight label editor, applied to Settings.LabelPrintingQuantityLabelList
    ''' and its count label.
    ''' </summary>
    Private Sub butQuantityLabelEdit_Click(sender As Object, e As EventArgs) Handles butQuantityLabelEdit.Click
        Using dlg As New frmConfigLabelListEditor
            dlg.ListName = "Edit Quantity Labels"
            dlg.FileList = Settings.LabelPrintingQuantityLabelList
            If cmbLabelPrintingSoftware.Text.Equals("bartender", StringComparison.InvariantCultureIgnoreCase) Then
                dlg.FileFilter = "Label Files|*.btw|All Files (*.*)|*.*"
            Else
                dlg.FileFilter = "Label Files|*.etl|All Files (*.*)|*.*"
            End If
            If dlg.ShowDialog(Me) = DialogResult.OK Then
                lblQuantityLabelCount.Text = If(Settings.LabelPrintingQuantityLabelList.Count = 1, "1 Label",
                                                Settings.LabelPrintingQuantityLabelList.Count & " Labels")
            End If
        End Using
    End Sub

    ''' <summary>
    ''' The same flow again, for the weight labels with NI, using
    ''' Settings.LabelPrintingWeightLabelNIList.
    ''' </summary>
    Private Sub butWeightLabelNIEdit_Click(sender As Object, e As EventArgs) Handles butWeightLabelNIEdit.Click
        Using dlg As New frmConfigLabelListEditor
            dlg.ListName = "Edit Weight + NI Labels"
            dlg.FileList = Settings.LabelPrintingWeightLabelNIList
            If cmbLabelPrintingSoftware.Text.Equals("bartender", StringComparison.InvariantCultureIgnoreCase) Then
                dlg.FileFilter = "Label Files|*.btw|All Files (*.*)|*.*"
            Else
                dlg.FileFilter = "Label Files|*.etl|All Files (*.*)|*.*"
            End If
            If dlg.ShowDialog(Me) = DialogResult.OK Then
                lblWeightLabelNICount.Text = If(Settings.LabelPrintingWeightLabelNIList.Count = 1, "1 Label",
                                                Settings.LabelPrintingWeightLabelNIList.Count & " Labels")
            End If
        End Using
    End Sub

    ''' <summary>
    ''' The same flow again, for the quantity labels with NI, using
    ''' Settings.LabelPrintingQuantityLabelNIList.
    ''' </summary>
    Private Sub butQuantityLabelNIEdit_Click(sender As Object, e As EventArgs) Handles butQuantityLabelNIEdit.Click
        Using dlg As New frmConfigLabelListEditor
            dlg.ListName = "Edit Quantity + NI Labels"
            dlg.FileList = Settings.LabelPrintingQuantityLabelNIList
            If cmbLabelPrintingSoftware.Text.Equals("bartender", StringComparison.InvariantCultureIgnoreCase) Then
                dlg.FileFilter = "Label Files|*.btw|All Files (*.*)|*.*"
            Else
                dlg.FileFilter = "Label Files|*.etl|All Files (*.*)|*.*"
            End If
            If dlg.ShowDialog(Me) = DialogResult.OK Then
                lblQuantityLabelNICount.Text = If(Settings.LabelPrintingQuantityLabelNIList.Count = 1, "1 Label",
                                                  Settings.LabelPrintingQuantityLabelNIList.Count & " Labels")
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Only the internal and hardware-interface choices have a config form. TypeOf Nothing Is ...
    ''' is False, so the button is also disabled when nothing is selected.
    ''' </summary>
    Private Sub cmbHardwareScanner1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbHardwareScanner1.SelectedIndexChanged
        butHardwareScanner1Config.Enabled = TypeOf cmbHardwareScanner1.SelectedItem Is InternalHardwareSelection OrElse
                TypeOf cmbHardwareScanner1.SelectedItem Is ValtatiaHardwareInterfaceHardwareSelection
    End Sub

    ''' <summary>
    ''' This handler matches the exact runtime type, whereas the enabling handler uses TypeOf. A
    ''' selection type derived from either class would therefore enable the button but open no form.
    ''' </summary>
    Private Sub butHardwareScanner1Config_Click(sender As Object, e As EventArgs) Handles butHardwareScanner1Config.Click
        Dim typSelected = cmbHardwareScanner1.SelectedItem.GetType()
        If typSelected = GetType(InternalHardwareSelection) Then
            Using frm As New frmConfigScanner1
                frm.ShowDialog(Me)
            End Using
        ElseIf typSelected = GetType(ValtatiaHardwareInterfaceHardwareSelection) Then
            Using frm As New frmConfigScannerValtatia1
                frm.ShowDialog(Me)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' The second scanner follows the same enabling rule as the first.
    ''' </summary>
    Private Sub cmbHardwareScanner2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbHardwareScanner2.SelectedIndexChanged
        butHardwareScanner2Config.Enabled = TypeOf cmbHardwareScanner2.SelectedItem Is InternalHardwareSelection OrElse
                TypeOf cmbHardwareScanner2.SelectedItem Is ValtatiaHardwareInterfaceHardwareSelection
    End Sub

    ''' <summary>
    ''' The second scanner uses its own pair of forms, frmConfigScanner2 and
    ''' frmConfigScannerValtatia2, instead of reusing the first scanner's forms with an index.
    ''' </summary>
    Private Sub butHardwareScanner2Config_Click(sender As Object, e As EventArgs) Handles butHardwareScanner2Config.Click
        Dim typSelected = cmbHardwareScanner2.SelectedItem.GetType()
        If typSelected = GetType(InternalHardwareSelection) Then
            Using frm As New frmConfigScanner2
                frm.ShowDialog(Me)
            End Using
        ElseIf typSelected = GetType(ValtatiaHardwareInterfaceHardwareSelection) Then
            Using frm As New frmConfigScannerValtatia2
                frm.ShowDialog(Me)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Three printer choices have a config form. Simulator entries and PosExplorer devices leave
    ''' the button disabled.
    ''' </summary>
    Private Sub cmbHardwarePrinter1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbHardwarePrinter1.SelectedIndexChanged
        butHardwarePrinter1Config.Enabled = TypeOf cmbHardwarePrinter1.SelectedItem Is InternalHardwareSelection OrElse
                    TypeOf cmbHardwarePrinter1.SelectedItem Is WindowsRawHardwareSelection OrElse
                    TypeOf cmbHardwarePrinter1.SelectedItem Is EvvazoRM5800HardwareSelection
    End Sub
    ''' <summary>
    ''' The printer forms are shared by both printer combos. PrinterIndex 0 selects the first
    ''' printer and is set before ShowDialog, so the form has it when it opens.
    ''' </summary>
    Private Sub butHardwarePrinter1Config_Click(sender As Object, e As EventArgs) Handles butHardwarePrinter1Config.Click
        Dim typSelected = cmbHardwarePrinter1.SelectedItem.GetType()
        If typSelected = GetType(InternalHardwareSelection) Then
            Using frm As New frmConfigPrinterSerial
                frm.PrinterIndex = 0
                frm.ShowDialog(Me)
            End Using
        ElseIf typSelected = GetType(WindowsRawHardwareSelection) Then
            Using frm As New frmConfigPrinterWindowsRaw
                frm.PrinterIndex = 0
                frm.ShowDialog(Me)
            End Using
        ElseIf typSelected = GetType(EvvazoRM5800HardwareSelection) Then
            Using frm As New frmConfigPrinterEvvazoRM5800
                frm.PrinterIndex = 0
                frm.ShowDialog(Me)
            End Using
        End If
    End Sub

    Private Sub cmbHardwarePrinter2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbHardwarePrinter2.SelectedIndexChanged
        butHardwarePrinter2Config.Enabled = TypeOf cmbHardwarePrinter2.SelectedItem Is InternalHardwareSelection OrElse
                    TypeOf cmbHardwarePrinter2.SelectedItem Is WindowsRawHardwareSelection OrElse
                    TypeOf cmbHardwarePrinter2.SelectedItem Is EvvazoRM5800HardwareSelection
    End Sub

    ''' <summary>
    ''' Same three forms as the first printer, opened with PrinterIndex 1 so they act on the second
    ''' printer.
    ''' </summary>
    Private Sub butHardwarePrinter2Config_Click(sender As Object, e As EventArgs) Handles butHardwarePrinter2Config.Click
        Dim typSelected = cmbHardwarePrinter2.SelectedItem.GetType()
        If typSelected = GetType(InternalHardwareSelection) Then
            Using frm As New frmConfigPrinterSerial
                frm.PrinterIndex = 1
                frm.ShowDialog(Me)
            End Using
        ElseIf typSelected = GetType(WindowsRawHardwareSelection) Then
            Using frm As New frmConfigPrinterWindowsRaw
                frm.PrinterIndex = 1
                frm.ShowDialog(Me)
            End Using
        ElseIf typSelected = GetType(EvvazoRM5800HardwareSelection) Then
            Using frm As New frmConfigPrinterEvvazoRM5800
                frm.PrinterIndex = 1
                frm.ShowDialog(Me)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' The cash drawer enables its button for the same three selection types as the printers.
    ''' </summary>
    Private Sub cmbHardwareCashDrawer_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbHardwareCashDrawer.SelectedIndexChanged
        butHardwareCashDrawerConfig.Enabled = TypeOf cmbHardwareCashDrawer.SelectedItem Is InternalHardwareSelection OrElse
                    TypeOf cmbHardwareCashDrawer.SelectedItem Is WindowsRawHardwareSelection OrElse
                    TypeOf cmbHardwareCashDrawer.SelectedItem Is EvvazoRM5800HardwareSelection
    End Sub

    ''' <summary>
    ''' The cash drawer forms take no index, because there is only one drawer. The checks are in a
    ''' different order from the printers, but each matches an exact type, so at most one branch
    ''' runs.
    ''' </summary>
    Private Sub butHardwareCashDrawerConfig_Click(sender As Object, e As EventArgs) Handles butHardwareCashDrawerConfig.Click
        Dim typSelected = cmbHardwareCashDrawer.SelectedItem.GetType()
        If typSelected = GetType(WindowsRawHardwareSelection) Then
            Using frm As New frmConfigCashDrawWindowsRaw
                frm.ShowDialog(Me)
            End Using
        ElseIf typSelected = GetType(InternalHardwareSelection) Then
            Using frm As New frmConfigCashDrawerSerial
                frm.ShowDialog(Me)
            End Using
        ElseIf typSelected = GetType(EvvazoRM5800HardwareSelection) Then
            Using frm As New frmConfigCashDrawerEvvazoRM5800
                frm.ShowDialog(Me)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Only the internal line display has a config form.
    ''' </summary>
    Private Sub cmbHardwareLineDisplay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbHardwareLineDisplay.SelectedIndexChanged
        butHardwareLineDisplayConfig.Enabled = TypeOf cmbHardwareLineDisplay.SelectedItem Is InternalHardwareSelection
    End Sub

    ''' <summary>
    ''' The form opens without checking the selected type. This relies on the button being enabled
    ''' only for InternalHardwareSelection.
    ''' </summary>
    Private Sub butHardwareLineDisplayConfig_Click(sender As Object, e As EventArgs) Handles butHardwareLineDisplayConfig.Click
        Using frm As New frmConfigLineDisplay
            frm.ShowDialog(Me)
        End Using
    End Sub

    Private Sub cmbHardwareScale_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbHardwareScale.SelectedIndexChanged
        ' EvvazoRM5800OverlayHardwareSelection is absent from this list, so that choice has no
        ' config button.
        butHardwareScaleConfig.Enabled = TypeOf cmbHardwareScale.SelectedItem Is InternalHardwareSelection OrElse
                                         TypeOf cmbHardwareScale.SelectedItem Is EvvazoIclHardwareSelection OrElse
                                         TypeOf cmbHardwareScale.SelectedItem Is EvvazoRM5800HardwareSelection OrElse
                                         TypeOf cmbHardwareScale.SelectedItem Is ValtatiaHardwareInterfaceHardwareSelection
    End Sub

    ''' <summary>
    ''' Unlike the other device handlers, this one uses TypeOf, so a subclass of any listed
    ''' selection also opens that selection's form.
    ''' </summary>
    Private Sub butHardwareScaleConfig_Click(sender As Object, e As EventArgs) Handles butHardwareScaleConfig.Click
        If TypeOf cmbHardwareScale.SelectedItem Is InternalHardwareSelection Then
            ' Internal scale - serial port
            Using frm As New frmConfigScaleSerial
                frm.ShowDialog(Me)
            End Using
        ElseIf TypeOf cmbHardwareScale.SelectedItem Is EvvazoIclHardwareSelection Then
            ' Standard Evvazo ICL scale set-up
            Using frm As New frmConfigScaleEvvazoIclActual
                frm.ShowDialog(Me)
            End Using
        ElseIf TypeOf cmbHardwareScale.SelectedItem Is EvvazoRM5800HardwareSelection Then
            Using frm As New frmConfigScaleEvvazoRM5800
                frm.ShowDialog(Me)
            End Using
        ElseIf TypeOf cmbHardwareScale.SelectedItem Is ValtatiaHardwareInterfaceHardwareSelection Then
            ' Hardware interface scale
            Using frm As New frmConfigScaleValtatia
                frm.ShowDialog(Me)
            End Using
        End If
    End Sub

#End Region

#Region "Serial Receipt"
    ''' <summary>
    ''' The checkbox enables both connection panels together. Which panel is visible is decided
    ''' separately by cmbCameraReceiptMethod.
    ''' </summary>
    Private Sub chkSerialReceiptEnable_CheckedChanged(sender As Object, e As EventArgs) Handles chkSerialReceiptEnable.CheckedChanged
        cmbCameraReceiptMethod.Enabled = chkSerialReceiptEnable.Checked
        pnlCameraReceiptSerial.Enabled = chkSerialReceiptEnable.Checked
        pnlCameraReceiptTcp.Enabled = chkSerialReceiptEnable.Checked
    End Sub

    ''' <summary>
    ''' Index 0 shows the serial panel and index 1 shows the TCP panel. Any other index, including
    ''' -1 when nothing is selected, leaves visibility as it was.
    ''' </summary>
    Private Sub cmbCameraReceiptMethod_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbCameraReceiptMethod.SelectedIndexChanged
        Select Case cmbCameraReceiptMethod.SelectedIndex
            Case 0
                pnlCameraReceiptSerial.Visible = True
                pnlCameraReceiptTcp.Visible = False
            Case 1
                pnlCameraReceiptSerial.Visible = False
                pnlCameraReceiptTcp.Visible = True
        End Select
    End Sub
#End Region

    ''' <summary>
    ''' The chosen path is only placed in the text box. It reaches Settings.SupportExe when OK is
    ''' pressed.
    ''' </summary>
    Private Sub butSupportExe_Click(sender As Object, e As EventArgs) Handles butSupportExe.Click
        Using dlg As New OpenFileDialog
            dlg.Title = "Select support EXE"
            dlg.Filter = "EXE Files|*.exe|All Files (*.*)|*.*"
            If dlg.ShowDialog = DialogResult.OK Then
                txtSupportExe.Text = dlg.FileName
            End If
        End Using
    End Sub

    ''' <summary>
    ''' The filter offers common image types first, but "All Files" lets any file be chosen. Nothing
    ''' here checks that it is an image.
    ''' </summary>
    Private Sub butSecondaryScreenImagePath_Click(sender As Object, e As EventArgs) Handles butSecondaryScreenImagePath.Click
        Using dlg As New OpenFileDialog
            dlg.Title = "Select secondary screen image"
            dlg.Filter = "Image Files|*.png;*.jpg;*.jpeg;*.bmp;*.gif|All Files (*.*)|*.*"
            If dlg.ShowDialog = DialogResult.OK Then
                txtSecondaryScreenImagePath.Text = dlg.FileName
            End If
        End Using
    End Sub

#Region "Disabled Tender Types"
    ''' <summary>
    ''' The range test leaves the delete button disabled when SelectedIndex is -1, which is the
    ''' no-selection case.
    ''' </summary>
    Private Sub lbDisabledTenderTypes_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lbDisabledTenderTypes.SelectedIndexChanged
        butDisabledTenderTypesDelete.Enabled = lbDisabledTenderTypes.SelectedIndex >= 0 AndAlso
                                               lbDisabledTenderTypes.SelectedIndex < lbDisabledTenderTypes.Items.Count
    End Sub

    Private Sub butDisabledTenderTypesAdd_Click(sender As Object, e As EventArgs) Handles butDisabledTenderTypesAdd.Click
        ' InputBox returns an empty string on Cancel, so the empty-string test below also covers a
        ' cancelled prompt.
        Dim strNewEntry = InputBox("Enter tender type name to disable. This is case sensitive.", , )
        ' Items.Contains compares the strings with case, matching the prompt. "Cash" and "cash"
        ' can both be added, but a second "Cash" is ignored. Text made only of spaces is accepted.
        If Not String.IsNullOrEmpty(strNewEntry) AndAlso
                Not lbDisabledTenderTypes.Items.Contains(strNewEntry) Then
            ' Items.Add returns the new item's index. Selecting it fires SelectedIndexChanged,
            ' which enables the delete button for the new entry.
            lbDisabledTenderTypes.SelectedIndex = lbDisabledTenderTypes.Items.Add(strNewEntry)
        End If
    End Sub

    Private Sub butDisabledTenderTypesDelete_Click(sender As Object, e As EventArgs) Handles butDisabledTenderTypesDelete.Click
        If lbDisabledTenderTypes.SelectedIndex >= 0 AndAlso
                lbDisabledTenderTypes.SelectedIndex < lbDisabledTenderTypes.Items.Count Then
            ' The button is disabled before the removal and is enabled again only when
            ' SelectedIndexChanged later sees a valid index.
            butDisabledTenderTypesDelete.Enabled = False
            lbDisabledTenderTypes.Items.RemoveAt(lbDisabledTenderTypes.SelectedIndex)
        End If
    End Sub

    ''' <summary>
    ''' The list box is cleared first, so calling this again replaces the entries instead of adding
    ''' to them. Duplicates in the array are kept, unlike with the Add button.
    ''' </summary>
    Private Sub LoadDisabledTenderTypes(astrDisabledTenderTypes As String())
        ' Disabled tender types
        lbDisabledTenderTypes.Items.Clear()
        ' Each string is added as it stands, in array order. Passing Nothing for the array would
        ' throw at this loop.
        For Each strDisabledTenderType In astrDisabledTenderTypes
            lbDisabledTenderTypes.Items.Add(strDisabledTenderType)
        Next
    End Sub

    ''' <summary>
    ''' The list box order is kept in the returned array. An empty list gives an empty array rather
    ''' than Nothing.
    ''' </summary>
    Private Function SaveDisabledTenderTypes() As String()
        Dim lstDisabledTenderTypes As New List(Of String)
        ' Typing the loop variable As String casts each item. This holds because both the Add
        ' button and LoadDisabledTenderTypes only add strings.
        For Each strDisabledTenderType As String In lbDisabledTenderTypes.Items
            lstDisabledTenderTypes.Add(strDisabledTenderType)
        Next
        Return lstDisabledTenderTypes.ToArray()
    End Function
#End Region

    ''' <summary>
    ''' The first Try lets the dialog open even when the point-of-service explorer fails. The second
    ''' Try disables all seven hardware combos if filling any of them throws.
    ''' </summary>
    Private Sub PopulateHardware()
        Using tmr As New TraceObject
            Dim expHardware As Microsoft.PointOfService.PosExplorer
            Try
                ' References the Microsoft.PointOfService.dll reference and populates the config window with installed hardware
                expHardware = New Microsoft.PointOfService.PosExplorer()
                ' Refresh is inside the same Try as the constructor, so a failure in either one
                ' leaves expHardware as Nothing.
                expHardware.Refresh()

            Catch
                ' With expHardware set to Nothing, every expHardware?.GetDevices(...) below yields
                ' Nothing instead of throwing, and the fixed choices are still appended.
                expHardware = Nothing
            End Try

            Try
                ' Notes: DeviceInfo includes ProductName, ProductVersion, Description, URL etc which can be used for selection

                ' Populate scanner combo box
                PopulateHardwareCombo(cmbHardwareScanner1, expHardware?.GetDevices("Scanner"))
                ' The fixed choices are appended after the explorer devices, so they always follow
                ' any installed devices in the list.
                cmbHardwareScanner1.Items.Add(New InternalHardwareSelection)
                cmbHardwareScanner1.Items.Add(New ValtatiaHardwareInterfaceHardwareSelection)
                cmbHardwareScanner1.Items.Add(New SimulatorSelection)

                ' Each combo gets its own GetDevices call and new selection objects, so the two
                ' scanner lists share no item instances.
                PopulateHardwareCombo(cmbHardwareScanner2, expHardware?.GetDevices("Scanner"))
                cmbHardwareScanner2.Items.Add(New InternalHardwareSelection)
                cmbHardwareScanner2.Items.Add(New ValtatiaHardwareInterfaceHardwareSelection)
                cmbHardwareScanner2.Items.Add(New SimulatorSelection)

                ' Populate printer combo box
                PopulateHardwareCombo(cmbHardwarePrinter1, expHardware?.GetDevices("PosPrinter"))
                cmbHardwarePrinter1.Items.Add(New InternalHardwareSelection)
                cmbHardwarePrinter1.Items.Add(New WindowsRawHardwareSelection)
                cmbHardwarePrinter1.Items.Add(New EvvazoRM5800HardwareSelection)
                ' The printer combos receive two simulator entries, told apart by the names passed
                ' to their constructors.
                cmbHardwarePrinter1.Items.Add(New SimulatorSelection("Simulator 1"))
                cmbHardwarePrinter1.Items.Add(New SimulatorSelection("Simulator 2"))

                PopulateHardwareCombo(cmbHardwarePrinter2, expHardware?.GetDevices("PosPrinter"))
                cmbHardwarePrinter2.Items.Add(New InternalHardwareSelection)
                cmbHardwarePrinter2.Items.Add(New WindowsRawHardwareSelection)
                cmbHardwarePrinter2.Items.Add(New EvvazoRM5800HardwareSelection)
                cmbHardwarePrinter2.Items.Add(New SimulatorSelection("Simulator 1"))
                cmbHardwarePrinter2.Items.Add(New SimulatorSelection("Simulator 2"))

                PopulateHardwareCombo(cmbHardwareCashDrawer, expHardware?.GetDevices("CashDrawer"))
                cmbHardwareCashDrawer.Items.Add(New InternalHardwareSelection)
                cmbHardwareCashDrawer.Items.Add(New WindowsRawHardwareSelection)
                cmbHardwareCashDrawer.Items.Add(New EvvazoRM5800HardwareSelection)
                cmbHardwareCashDrawer.Items.Add(New SimulatorSelection)

                PopulateHardwareCombo(cmbHardwareLineDisplay, expHardware?.GetDevices("LineDisplay"))
                cmbHardwareLineDisplay.Items.Add(New InternalHardwareSelection)
                cmbHardwareLineDisplay.Items.Add(New SimulatorSelection)

                ' Populate scale combo box
                PopulateHardwareCombo(cmbHardwareScale, expHardware?.GetDevices("Scale"))
                cmbHardwareScale.Items.Add(New InternalHardwareSelection)
                cmbHardwareScale.Items.Add(New EvvazoIclHardwareSelection)
                cmbHardwareScale.Items.Add(New EvvazoRM5800HardwareSelection)
                ' The overlay choice is listed here although cmbHardwareScale_SelectedIndexChanged
                ' gives it no config button.
                cmbHardwareScale.Items.Add(New EvvazoRM5800OverlayHardwareSelection)
                cmbHardwareScale.Items.Add(New ValtatiaHardwareInterfaceHardwareSelection)
                cmbHardwareScale.Items.Add(New SimulatorSelection)
            Catch ex As Exception
                ' Combos filled before the failure keep their items but are disabled below along
                ' with the rest.
                Log.LogError("Error retrieving hardware in config form.", ex)
                ' The exception is reported both to the log and to the trace object scoping this
                ' method.
                tmr.Exception(ex)
                ' All seven combos are disabled, including ones that filled without error, so none
                ' can be changed after a partial load.
                cmbHardwareScanner1.Enabled = False
                cmbHardwareScanner2.Enabled = False
                cmbHardwarePrinter1.Enabled = False
                cmbHardwarePrinter2.Enabled = False
                cmbHardwareCashDrawer.Enabled = False
                cmbHardwareLineDisplay.Enabled = False
                cmbHardwareScale.Enabled = False
            End Try
        End Using
    End Sub

End Class

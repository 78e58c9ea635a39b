' Edits one of two raw Windows printer slots, chosen by PrinterIndex before the form is shown. On
' load it fills the printer-name and language lists, then copies that slot's stored settings into
' the controls. OK writes the controls back to the same slot and closes with OK. An index other
' than 0 or 1 closes the dialog with Cancel.
Imports GalneVan.ReceiptPrinter

Public Class frmConfigPrinterWindowsRaw
    ''' <summary>
    ''' Slot selector: 0 maps to the WindowsPrinterRaw1 settings and 1 to WindowsPrinterRaw2. It
    ''' must be set before Load runs.
    ''' </summary>
    Property PrinterIndex As Integer

    Private Sub frmConfigPrinterSerial_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        g_objDisplayManager.CheckFormBounds(Me)

        ' Both lists are filled before LoadPrinter so the stored language value can be matched
        ' against already-bound items.
        PopulatePrinters()
        PopulatePrinterLanguages()

        LoadPrinter()
    End Sub

    Private Sub butOK_Click(sender As Object, e As EventArgs) Handles butOK.Click
        SavePrinter()

        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub PopulatePrinters()
        cmbPrinterName.Items.Clear()

        ' The name list is rebuilt on each load from the printers currently installed on the
        ' machine.
        For Each Printer As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            cmbPrinterName.Items.Add(Printer)
        Next

    End Sub

    Private Sub PopulatePrinterLanguages()
        ' Populates an enumeration of printer languages to a combo box
        cmbLanguage.ValueMember = "Value"
        cmbLanguage.DisplayMember = "Text"
        cmbLanguage.DataSource = GetPrinterLanguageDisplayList()
    End Sub

    Private Sub LoadPrinter()
        ' For example, PrinterIndex = 1 reads every WindowsPrinterRaw2 setting into the controls.
        Select Case PrinterIndex
            Case 0
                cmbPrinterName.Text = Settings.WindowsPrinterRaw1Name
                ' NumericUpDown throws if the stored value lies outside its Minimum and Maximum.
                nudPrinterWidth.Value = Settings.WindowsPrinterRaw1Width
                nudPrinterCutDots.Value = Settings.WindowsPrinterRaw1CutDots
                cmbLanguage.SelectedValue = Settings.WindowsPrinterRaw1Language
                chkPrintAsBitmap.Checked = Settings.WindowsPrinterRaw1PrintAsBitmap
            Case 1
                cmbPrinterName.Text = Settings.WindowsPrinterRaw2Name
                nudPrinterWidth.Value = Settings.WindowsPrinterRaw2Width
                nudPrinterCutDots.Value = Settings.WindowsPrinterRaw2CutDots
                cmbLanguage.SelectedValue = Settings.WindowsPrinterRaw2Language
                chkPrintAsBitmap.Checked = Settings.WindowsPrinterRaw2PrintAsBitmap
            Case Else
                Me.DialogResult = DialogResult.Cancel
                Me.Close()
        End Select
    End Sub

    Private Sub SavePrinter()
        Select Case PrinterIndex
            Case 0
                Settings.WindowsPrinterRaw1Name = cmbPrinterName.Text
                ' CInt rounds the Decimal to the nearest integer, with ties going to even, so 2.5
                ' becomes 2.
                Settings.WindowsPrinterRaw1Width = CInt(nudPrinterWidth.Value)
                Settings.WindowsPrinterRaw1CutDots = CInt(nudPrinterCutDots.Value)
                ' The selected value is converted back to the enum for storage.
                Settings.WindowsPrinterRaw1Language = CType(cmbLanguage.SelectedValue, PrinterLanguageEnum)
                Settings.WindowsPrinterRaw1PrintAsBitmap = chkPrintAsBitmap.Checked
            Case 1
                Settings.WindowsPrinterRaw2Name = cmbPrinterName.Text
                Settings.WindowsPrinterRaw2Width = CInt(nudPrinterWidth.Value)
                Settings.WindowsPrinterRaw2CutDots = CInt(nudPrinterCutDots.Value)
                Settings.WindowsPrinterRaw2Language = CType(cmbLanguage.SelectedValue, PrinterLanguageEnum)
                Settings.WindowsPrinterRaw2PrintAsBitmap = chkPrintAsBitmap.Checked
            Case Else
                Me.DialogResult = DialogResult.Cancel
                Me.Close()
        End Select
    End Sub
End Class

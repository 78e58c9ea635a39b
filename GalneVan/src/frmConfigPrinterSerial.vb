' Edits the serial settings for one of two receipt printers, chosen by PrinterIndex (0 or 1). On
' load, the form fills the port, comms-method and language lists, then copies that printer's
' stored settings into the controls. OK checks the baud text, writes the controls back to the same
' settings set and closes with an OK result. The lists must be filled before LoadPrinter runs, or
' the SelectedValue assignments have no bound items to match.
Imports System.IO.Ports

Public Class frmConfigPrinterSerial

    ''' <summary>
    ''' Chooses which Settings group is read and written: 0 uses the SerialPrinter1 values and 1
    ''' uses SerialPrinter2. Any other value makes the form cancel and close.
    ''' </summary>
    Public Property PrinterIndex As Integer

    Private Sub frmConfigPrinterSerial_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        g_objDisplayManager.CheckFormBounds(Me)
        ' The order matters here: the three Populate calls bind the lists before LoadPrinter
        ' selects values in them.
        Call PopulateComPorts()
        Call PopulateCommMethods()
        Call PopulatePrinterLanguages()
        Call LoadPrinter()
    End Sub

    Private Sub butOK_Click(sender As Object, e As EventArgs) Handles butOK.Click
        Try
            ' Only the baud text is checked here, and the parsed value is thrown away. For
            ' example, "9600" passes, "abc" raises InvalidCastException and "99999999999" raises
            ' OverflowException.
            Dim intBaudRate As Integer = CInt(cmbPrinterBaud.Text)
        Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
            MessageBox.Show("The baud rate must be a whole number.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            cmbPrinterBaud.Focus()
            Exit Sub
        End Try

        Call SavePrinter()
        ' Setting DialogResult ends a modal dialog, which reports OK to the caller after the
        ' settings are saved.
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

#Region "Device Config"

    Private Sub PopulateComPorts()
        ' Clearing first stops a second call from listing the same ports twice.
        cmbPrinterComPort.Items.Clear()
        ' GetPortNames returns only the serial ports found on this machine when the form opens.
        Dim arrCommPorts As String() = SerialPort.GetPortNames
        Dim strCommPort As String
        For Each strCommPort In arrCommPorts
            cmbPrinterComPort.Items.Add(strCommPort)
        Next
    End Sub

    Private Sub PopulateCommMethods()
        ' ValueMember and DisplayMember are set before DataSource, so binding uses each item's
        ' Value and Text from the start.
        cmbCommMethod.ValueMember = "Value"
        cmbCommMethod.DisplayMember = "Text"
        cmbCommMethod.DataSource = ReceiptPrinter.GetSerialCommsMethodDisplayList
    End Sub

    Private Sub PopulatePrinterLanguages()
        cmbLanguage.ValueMember = "Value"
        cmbLanguage.DisplayMember = "Text"
        cmbLanguage.DataSource = ReceiptPrinter.GetPrinterLanguageDisplayList
    End Sub

    Private Sub LoadPrinter()

        ' An index other than 0 or 1 closes the form during Load, before it is shown.
        Select Case PrinterIndex
            Case 0

                cmbPrinterComPort.Text = Settings.SerialPrinter1ComPort
                cmbPrinterBaud.Text = Settings.SerialPrinter1BaudRate
                ' Parity and StopBits are shown by their enum names, such as "None", which
                ' SavePrinter turns back into the enum with Enum.Parse.
                cmbPrinterParity.Text = Settings.SerialPrinter1Parity.ToString
                cmbPrinterDataBits.Text = Settings.SerialPrinter1DataBits
                cmbPrinterStopBits.Text = Settings.SerialPrinter1StopBits.ToString
                chkPrinterRtsCts.Checked = Settings.SerialPrinter1RtsCts
                chkPrinterDsrDtr.Checked = Settings.SerialPrinter1DsrDtr
                chkPrinterXonXoff.Checked = Settings.SerialPrinter1XonXoff
                ' SelectedValue matches an item only if the stored value equals one of the bound
                ' list's Value entries.
                cmbCommMethod.SelectedValue = Settings.SerialPrinter1CommsMethod
                nudPrinterWidth.Value = Settings.SerialPrinter1Width
                nudWidthPixels.Value = Settings.SerialPrinter1WidthPixels
                nudPrinterCutDots.Value = Settings.SerialPrinter1CutDots
                cmbLanguage.SelectedValue = Settings.SerialPrinter1Language

            Case 1

                cmbPrinterComPort.Text = Settings.SerialPrinter2ComPort
                cmbPrinterBaud.Text = Settings.SerialPrinter2BaudRate
                cmbPrinterParity.Text = Settings.SerialPrinter2Parity.ToString
                cmbPrinterDataBits.Text = Settings.SerialPrinter2DataBits
                cmbPrinterStopBits.Text = Settings.SerialPrinter2StopBits.ToString
                chkPrinterRtsCts.Checked = Settings.SerialPrinter2RtsCts
                chkPrinterDsrDtr.Checked = Settings.SerialPrinter2DsrDtr
                chkPrinterXonXoff.Checked = Settings.SerialPrinter2XonXoff
                cmbCommMethod.SelectedValue = Settings.SerialPrinter2CommsMethod
                nudPrinterWidth.Value = Settings.SerialPrinter2Width
                nudWidthPixels.Value = Settings.SerialPrinter2WidthPixels
                nudPrinterCutDots.Value = Settings.SerialPrinter2CutDots
                cmbLanguage.SelectedValue = Settings.SerialPrinter2Language

            Case Else
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
                Me.Close()
        End Select

    End Sub

    Private Sub SavePrinter()

        Select Case PrinterIndex
            Case 0

                Settings.SerialPrinter1ComPort = cmbPrinterComPort.Text
                ' OK has already checked that CInt reads the typed baud text.
                Settings.SerialPrinter1BaudRate = CInt(cmbPrinterBaud.Text)
                Settings.SerialPrinter1Parity = CType([Enum].Parse(GetType(Parity), cmbPrinterParity.Text), Parity)
                Settings.SerialPrinter1DataBits = CInt(cmbPrinterDataBits.Text)
                Settings.SerialPrinter1StopBits = CType([Enum].Parse(GetType(StopBits), cmbPrinterStopBits.Text), StopBits)
                Settings.SerialPrinter1RtsCts = chkPrinterRtsCts.Checked
                Settings.SerialPrinter1DsrDtr = chkPrinterDsrDtr.Checked
                Settings.SerialPrinter1XonXoff = chkPrinterXonXoff.Checked
                ' SelectedValue holds the bound item's Value, which is cast back to the enum type
                ' kept in Settings.
                Settings.SerialPrinter1CommsMethod = CType(cmbCommMethod.SelectedValue, SerialCommsMethod)
                ' NumericUpDown.Value is a Decimal and is converted to the type of the setting
                ' when assigned.
                Settings.SerialPrinter1Width = nudPrinterWidth.Value
                Settings.SerialPrinter1WidthPixels = nudWidthPixels.Value
                Settings.SerialPrinter1CutDots = nudPrinterCutDots.Value
                Settings.SerialPrinter1Language = CType(cmbLanguage.SelectedValue, PrinterLanguageEnum)

            Case 1

                Settings.SerialPrinter2ComPort = cmbPrinterComPort.Text
                Settings.SerialPrinter2BaudRate = CInt(cmbPrinterBaud.Text)
                Settings.SerialPrinter2Parity = CType([Enum].Parse(GetType(Parity), cmbPrinterParity.Text), Parity)
                Settings.SerialPrinter2DataBits = CInt(cmbPrinterDataBits.Text)
                Settings.SerialPrinter2StopBits = CType([Enum].Parse(GetType(StopBits), cmbPrinterStopBits.Text), StopBits)
                Settings.SerialPrinter2RtsCts = chkPrinterRtsCts.Checked
                Settings.SerialPrinter2DsrDtr = chkPrinterDsrDtr.Checked
                Settings.SerialPrinter2XonXoff = chkPrinterXonXoff.Checked
                Settings.SerialPrinter2CommsMethod = CType(cmbCommMethod.SelectedValue, SerialCommsMethod)
                Settings.SerialPrinter2Width = nudPrinterWidth.Value
                Settings.SerialPrinter2WidthPixels = nudWidthPixels.Value
                Settings.SerialPrinter2CutDots = nudPrinterCutDots.Value
                Settings.SerialPrinter2Language = CType(cmbLanguage.SelectedValue, PrinterLanguageEnum)

            ' This branch mirrors LoadPrinter, so an out-of-range index saves nothing.
            Case Else
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
                Me.Close()
        End Select

    End Sub

#End Region


End Class

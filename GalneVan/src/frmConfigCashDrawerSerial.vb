' Edits the serial cash drawer settings in a dialog. On load, the port and comms-method lists are
' filled first, then every control is set from the stored Settings values. On OK, the baud rate is
' checked before SaveCashDrawer writes each control back to Settings, and the dialog closes with
' an OK result.
Imports System.IO.Ports
Imports System.Windows.Forms
Imports Valtatia.POS.ReceiptRendering

Public Class frmConfigCashDrawerSerial
    Private Sub frmConfigCashDrawerSerial_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        g_objDisplayManager.CheckFormBounds(Me)

        'Populate lists
        PopulateComPorts()
        ' The comms-method list must be bound before LoadCashDrawer runs, because SelectedValue
        ' can only match an item once the DataSource is set.
        PopulateCommMethods()

        LoadCashDrawer()
    End Sub

    Private Sub butOK_Click(sender As Object, e As EventArgs) Handles butOK.Click
        Try
            ' The converted value is not kept; the conversion only checks the text before saving.
            ' "9600" passes, "96k" raises InvalidCastException, and "99999999999" raises
            ' OverflowException.
            Dim intBaudRate As Integer = CInt(cmbCashDrawerBaud.Text)
        Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
            MessageBox.Show("The baud rate must be a whole number.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            cmbCashDrawerBaud.Focus()
            ' DialogResult is left unset here, so the dialog stays open and the user can correct
            ' the value.
            Exit Sub
        End Try

        SaveCashDrawer()
        ' Setting DialogResult on a modal form closes it and returns OK to the caller.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub PopulateComPorts()
        cmbCashDrawerComPort.Items.Clear()

        ' Only ports present on the machine right now are listed.
        Dim arrComPorts() As String = IO.Ports.SerialPort.GetPortNames()

        For Each sPort In arrComPorts
            cmbCashDrawerComPort.Items.Add(sPort)
        Next
    End Sub

    Private Sub PopulateCommMethods()
        cmbCommMethod.ValueMember = "Value"
        cmbCommMethod.DisplayMember = "Text"
        cmbCommMethod.DataSource = ReceiptPrinter.GetSerialCommsMethodDisplayList()
    End Sub

    Private Sub LoadCashDrawer()
        cmbCashDrawerComPort.Text = Settings.SerialCashDrawerComPort
        cmbCashDrawerBaud.Text = Settings.SerialCashDrawerBaudRate
        cmbCashDrawerParity.Text = Settings.SerialCashDrawerParity.ToString()
        cmbCashDrawerDataBits.Text = Settings.SerialCashDrawerDataBits
        cmbCashDrawerStopBits.Text = Settings.SerialCashDrawerStopBits.ToString()
        chkCashDrawerRtsCts.Checked = Settings.SerialCashDrawerRtsCts
        chkCashDrawerDsrDtr.Checked = Settings.SerialCashDrawerDsrDtr
        chkCashDrawerXonXoff.Checked = Settings.SerialCashDrawerXonXoff

        cmbCommMethod.SelectedValue = Settings.SerialCashDrawerCommsMethod

        ' NumericUpDown.Value throws if the stored time lies outside the control's Minimum and
        ' Maximum.
        nudCashDrawerOnTime.Value = Settings.SerialCashDrawerOnTime
        nudCashDrawerOffTime.Value = Settings.SerialCashDrawerOffTime
        ' The stored pin is used as a list position, so the item order in cmbCashDrawerPin must
        ' match the stored numbers.
        cmbCashDrawerPin.SelectedIndex = Settings.SerialCashDrawerPin
    End Sub

    Private Sub SaveCashDrawer()
        Settings.SerialCashDrawerComPort = cmbCashDrawerComPort.Text
        Settings.SerialCashDrawerBaudRate = CInt(cmbCashDrawerBaud.Text)
        ' Enum.Parse needs a Parity member name (the form written by ToString in LoadCashDrawer)
        ' or a number; any other text throws.
        Settings.SerialCashDrawerParity = CType([Enum].Parse(GetType(Parity), cmbCashDrawerParity.Text), Parity)
        Settings.SerialCashDrawerDataBits = CInt(cmbCashDrawerDataBits.Text)
        Settings.SerialCashDrawerStopBits = CType([Enum].Parse(GetType(StopBits), cmbCashDrawerStopBits.Text), StopBits)
        Settings.SerialCashDrawerRtsCts = chkCashDrawerRtsCts.Checked
        Settings.SerialCashDrawerDsrDtr = chkCashDrawerDsrDtr.Checked
        Settings.SerialCashDrawerXonXoff = chkCashDrawerXonXoff.Checked

        Settings.SerialCashDrawerCommsMethod = CType(cmbCommMethod.SelectedValue, SerialCommsMethod)
        Settings.SerialCashDrawerOnTime = nudCashDrawerOnTime.Value
        Settings.SerialCashDrawerOffTime = nudCashDrawerOffTime.Value
        Settings.SerialCashDrawerPin = cmbCashDrawerPin.SelectedIndex

    End Sub
End Class

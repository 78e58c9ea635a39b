' Lets the user view and edit the serial settings for a line display. On load the form bounds are
' checked first, the port list is filled from the ports the system reports, and the stored
' settings are copied into the controls. On OK, the baud text is checked for a whole number before
' the controls are written back to Settings and the dialog returns OK.
Imports System.IO.Ports
Public Class frmConfigLineDisplay

    Private Sub frmConfigLineDisplay_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        g_objDisplayManager.CheckFormBounds(Me)

        PopulateComPorts()
        LoadLineDisplay()
    End Sub

    Private Sub butOK_Click(sender As Object, e As EventArgs) Handles butOK.Click
        Try
            ' The converted value is discarded, so this only validates: "9600" passes, "abc"
            ' throws InvalidCastException, and "99999999999" throws OverflowException.
            Dim intBaudRate As Integer = CInt(cmbLineDisplayBaud.Text)
        Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
            MessageBox.Show("The baud rate must be a whole number.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            cmbLineDisplayBaud.Focus()
            Exit Sub
        End Try

        ' Setting DialogResult closes a modal dialog.
        SaveLineDisplay()
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub PopulateComPorts()
        cmbLineDisplayComPort.Items.Clear()
        ' Only ports present now are listed; a stored port that is missing still appears as text
        ' through LoadLineDisplay.
        For Each comPort As String In SerialPort.GetPortNames
            cmbLineDisplayComPort.Items.Add(comPort)
        Next
    End Sub

    Private Sub LoadLineDisplay()
        cmbLineDisplayComPort.Text = Settings.LineDisplayComPort
        cmbLineDisplayBaud.Text = Settings.LineDisplayBaudRate
        ' Enums are shown by member name so SaveLineDisplay can parse them back.
        cmbLineDisplayParity.Text = Settings.LineDisplayParity.ToString
        cmbLineDisplayDataBits.Text = Settings.LineDisplayDataBits
        cmbLineDisplayStopBits.Text = Settings.LineDisplayStopBits.ToString
        chkLineDisplayRtsCts.Checked = Settings.LineDisplayRtsCts
        chkLineDisplayDsrDtr.Checked = Settings.LineDisplayDsrDtr
        chkLineDisplayXonXoff.Checked = Settings.LineDisplayXonXoff
        txtLineDisplayInit.Text = Settings.LineDisplayInit
        txtLineDisplayPreUpdate.Text = Settings.LineDisplayPreUpdate
        txtLineDisplayPostUpdate.Text = Settings.LineDisplayPostUpdate
        txtLineDisplayClear.Text = Settings.LineDisplayClear
        ' NumericUpDown throws if a stored value lies outside its Minimum and Maximum.
        nudLineDisplayWidth.Value = Settings.LineDisplayWidth
        nudLineDisplayHeight.Value = Settings.LineDisplayHeight
    End Sub

    Private Sub SaveLineDisplay()
        Settings.LineDisplayComPort = cmbLineDisplayComPort.Text
        Settings.LineDisplayBaudRate = cmbLineDisplayBaud.Text
        ' The text must name a Parity member, such as None or Odd, or Enum.Parse throws.
        Settings.LineDisplayParity = [Enum].Parse(GetType(Parity), cmbLineDisplayParity.Text)
        Settings.LineDisplayDataBits = cmbLineDisplayDataBits.Text
        Settings.LineDisplayStopBits = [Enum].Parse(GetType(StopBits), cmbLineDisplayStopBits.Text)
        Settings.LineDisplayRtsCts = chkLineDisplayRtsCts.Checked
        Settings.LineDisplayDsrDtr = chkLineDisplayDsrDtr.Checked
        Settings.LineDisplayXonXoff = chkLineDisplayXonXoff.Checked
        Settings.LineDisplayInit = txtLineDisplayInit.Text
        Settings.LineDisplayPreUpdate = txtLineDisplayPreUpdate.Text
        Settings.LineDisplayPostUpdate = txtLineDisplayPostUpdate.Text
        Settings.LineDisplayClear = txtLineDisplayClear.Text
        Settings.LineDisplayWidth = nudLineDisplayWidth.Value
        Settings.LineDisplayHeight = nudLineDisplayHeight.Value
    End Sub

End Class

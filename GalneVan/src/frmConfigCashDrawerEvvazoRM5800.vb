' Lists the machine's serial ports, then shows the stored cash drawer port, pin and timings. OK
' writes the controls back to Settings and closes the dialog with an OK result.
Imports System.IO.Ports

Public Class frmConfigCashDrawerEvvazoRM5800

    Private Sub frmConfigCashDrawerEvvazoRM5800_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        g_objDisplayManager.CheckFormBounds(Me)
        ' The port list is filled before the saved values are applied, so the stored port name can
        ' match an entry.
        PopulateComPorts()
        LoadCashDrawer()
    End Sub

    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click
        SaveCashDrawer()
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
    Private Sub PopulateComPorts()
        cmbCashDrawerComPort.Items.Clear()

        For Each ComPort As String In SerialPort.GetPortNames()
            cmbCashDrawerComPort.Items.Add(ComPort)
        Next
    End Sub

    Private Sub LoadCashDrawer()
        cmbCashDrawerComPort.Text = Settings.CashDrawerRM5800ComPort
        ' The stored pin is the list position, not the item text. A stored value outside the
        ' list's range makes this assignment throw.
        cmbCashDrawerPin.SelectedIndex = Settings.CashDrawerRM5800Pin
        nudCashDrawerOnTime.Value = Settings.CashDrawerRM5800OnTime
        nudCashDrawerOffTime.Value = Settings.CashDrawerRM5800OffTime
    End Sub

    Private Sub SaveCashDrawer()
        Settings.CashDrawerRM5800ComPort = cmbCashDrawerComPort.Text
        Settings.CashDrawerRM5800Pin = cmbCashDrawerPin.SelectedIndex
        Settings.CashDrawerRM5800OnTime = CInt(nudCashDrawerOnTime.Value)
        Settings.CashDrawerRM5800OffTime = CInt(nudCashDrawerOffTime.Value)
    End Sub
End Class

''' <summary>
''' Edits the scale's serial port and checksum-disable setting: on load it passes the form to
''' CheckFormBounds, lists the system's port names, then shows the stored Settings values; OK writes
''' both values back and returns an OK result.
''' </summary>
Public Class frmConfigScaleEvvazoRM5800
    Private Sub frmConfigScaleEvvazoRM5800_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        g_objDisplayManager.CheckFormBounds(Me)
        PopulateComPorts()
        LoadScale()
    End Sub

    Private Sub butOK_Click(sender As Object, e As EventArgs) Handles butOK.Click
        SaveScale()

        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub PopulateComPorts()
        cmbComPort.Items.Clear()

        For Each strPort As String In System.IO.Ports.SerialPort.GetPortNames()
            cmbComPort.Items.Add(strPort)
        Next strPort
    End Sub

    Private Sub LoadScale()
        cmbComPort.Text = Settings.ScaleRM5800ComPort
        chkDisableChecksum.Checked = Settings.ScaleRM5800DisableChecksum
    End Sub


    Private Sub SaveScale()
        ' The port is stored as typed, with no check that it exists, so an empty box saves an
        ' empty port name.
        Settings.ScaleRM5800ComPort = cmbComPort.Text
        Settings.ScaleRM5800DisableChecksum = chkDisableChecksum.Checked
    End Sub

End Class

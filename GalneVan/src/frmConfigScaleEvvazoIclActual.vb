' Shows the serial-port settings for a scale in a dialog and saves them back. On load, the COM
' port list is filled with the ports the system reports, and then each control is set from its
' stored value. OK checks that the baud text is a whole number, writes every control back to
' Settings and closes the dialog with an OK result.
Imports GalneVan.ScaleEvvazoIclActual

Public Class frmConfigScaleEvvazoIclActual

    Private Sub frmConfigScaleEvvazoIclActual_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        g_objDisplayManager.CheckFormBounds(Me)

        PopulateComPorts()
        LoadScale()
    End Sub

    Private Sub butOK_Click(sender As Object, e As EventArgs) Handles butOK.Click
        Try
            ' The value is only parsed to validate it. Non-numeric or empty text raises
            ' InvalidCastException, and a number outside the Integer range raises
            ' OverflowException.
            Dim intBaudRate As Integer = CInt(cmbBaud.Text)
        Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
            MessageBox.Show("The baud rate must be a whole number.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            cmbBaud.Focus()
            ' DialogResult stays unset, so the dialog stays open for correction.
            Exit Sub
        End Try

        SaveScale()
        ' When the form is shown with ShowDialog, setting DialogResult closes it.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub PopulateComPorts()
        ' Clear the ComboBox before adding the new list of COM ports
        cmbComPort.Items.Clear()

        ' Get all available COM ports using the SerialPort class
        Dim comPorts() As String = System.IO.Ports.SerialPort.GetPortNames()

        ' Add each COM port to the ComboBox
        For Each comPort As String In comPorts
            cmbComPort.Items.Add(comPort)
        Next comPort
    End Sub

    Private Sub LoadScale()
        cmbComPort.Text = Settings.ScaleEvvazoIclActualComPort
        cmbBaud.Text = Settings.ScaleEvvazoIclActualBaudRate
        ' The enum's ToString gives its member name, such as "Even", which SaveScale parses back.
        cmbParity.Text = Settings.ScaleEvvazoIclActualParity.ToString()
        cmbDataBits.Text = Settings.ScaleEvvazoIclActualDataBits
        cmbStopBits.Text = Settings.ScaleEvvazoIclActualStopBits.ToString()
        chkRtsCts.Checked = Settings.ScaleEvvazoIclActualRtsCts
        chkDsrDtr.Checked = Settings.ScaleEvvazoIclActualDsrDtr
        chkXonXoff.Checked = Settings.ScaleEvvazoIclActualXonXoff
        ' The protocol is stored as a list position, so reordering the cmbProtocol items changes
        ' which protocol a saved value selects.
        cmbProtocol.SelectedIndex = Settings.ScaleEvvazoIclActualProtocol
    End Sub

    Private Sub SaveScale()
        Settings.ScaleEvvazoIclActualComPort = cmbComPort.Text
        Settings.ScaleEvvazoIclActualBaudRate = cmbBaud.Text
        ' Enum.Parse accepts a member name or numeric text, for example "Even" gives Parity.Even.
        ' Any other text throws ArgumentException.
        Settings.ScaleEvvazoIclActualParity = [Enum].Parse(GetType(System.IO.Ports.Parity), cmbParity.Text)
        Settings.ScaleEvvazoIclActualDataBits = cmbDataBits.Text
        Settings.ScaleEvvazoIclActualStopBits = [Enum].Parse(GetType(System.IO.Ports.StopBits), cmbStopBits.Text)
        Settings.ScaleEvvazoIclActualRtsCts = chkRtsCts.Checked
        Settings.ScaleEvvazoIclActualDsrDtr = chkDsrDtr.Checked
        Settings.ScaleEvvazoIclActualXonXoff = chkXonXoff.Checked
        ' This is -1 when no protocol is selected.
        Settings.ScaleEvvazoIclActualProtocol = cmbProtocol.SelectedIndex
    End Sub

End Class

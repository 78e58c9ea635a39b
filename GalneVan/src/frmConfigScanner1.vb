' Dialog that edits the serial link settings for scanner 1. On load it fills the port list with
' the ports present now, then copies the stored Settings into the controls. OK first checks only
' the baud text, then writes every control back to Settings and closes with an OK result.
Imports System.IO.Ports

Public Class frmConfigScanner1

    Private Sub frmConfigScanner1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        g_objDisplayManager.CheckFormBounds(Me)
        Call PopulateComPorts()
        Call LoadScanner1()
    End Sub

    Private Sub butOK_Click(sender As Object, e As EventArgs) Handles butOK.Click
        Try
            ' The converted value is discarded; this only validates. For example, "9600" passes,
            ' "96a" raises InvalidCastException and "3000000000" raises OverflowException.
            Dim intBaudRate As Integer = CInt(cmbScanner1Baud.Text)
        Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
            MessageBox.Show("The baud rate must be a whole number.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            cmbScanner1Baud.Focus()
            Exit Sub
        End Try

        Call SaveScanner1()
        ' When validation fails, the early exit leaves DialogResult unset, so the form stays open.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub PopulateComPorts()

        Me.cmbScanner1ComPort.Items.Clear()

        For Each s In SerialPort.GetPortNames()
            Me.cmbScanner1ComPort.Items.Add(s)
        Next

    End Sub

    Private Sub LoadScanner1()
        ' Setting Text shows the stored port even if it is absent from the list just filled.
        Me.cmbScanner1ComPort.Text = Settings.Scanner1ComPort
        Me.cmbScanner1Baud.Text = Settings.Scanner1BaudRate
        Me.cmbScanner1Parity.Text = Settings.Scanner1Parity.ToString()
        Me.cmbScanner1DataBits.Text = Settings.Scanner1DataBits
        Me.cmbScanner1StopBits.Text = Settings.Scanner1StopBits.ToString()
        Me.chkScanner1RtsCts.Checked = Settings.Scanner1RtsCts
        Me.chkScanner1DsrDtr.Checked = Settings.Scanner1DsrDtr
        Me.chkScanner1XonXoff.Checked = Settings.Scanner1XonXoff
        Me.txtScanner1Terminator.Text = Settings.Scanner1Terminator
    End Sub

    Private Sub SaveScanner1()

        Settings.Scanner1ComPort = Me.cmbScanner1ComPort.Text
        Settings.Scanner1BaudRate = Me.cmbScanner1Baud.Text
        ' Enum.Parse throws if the text is not a member name. LoadScanner1 writes names with
        ' ToString, so an unchanged value parses back.
        Settings.Scanner1Parity = [Enum].Parse(GetType(Parity), Me.cmbScanner1Parity.Text)
        Settings.Scanner1DataBits = Me.cmbScanner1DataBits.Text
        Settings.Scanner1StopBits = [Enum].Parse(GetType(StopBits), Me.cmbScanner1StopBits.Text)
        Settings.Scanner1RtsCts = Me.chkScanner1RtsCts.Checked
        Settings.Scanner1DsrDtr = Me.chkScanner1DsrDtr.Checked
        Settings.Scanner1XonXoff = Me.chkScanner1XonXoff.Checked
        Settings.Scanner1Terminator = Me.txtScanner1Terminator.Text

    End Sub
End Class

''' <summary>
''' Dialog form for editing the serial-port settings of the second scanner. On load it lists the
''' ports present on the machine, then copies the stored Settings values into the controls. OK
''' checks that the baud rate converts to an integer, writes every control back to Settings and
''' closes with an OK result. LoadScanner2 and SaveScanner2 handle the same nine Settings members,
''' so a new setting needs a line in each.
''' </summary>
Public Class frmConfigScanner2

    ' --------------------------------------------------------------------------------
    Private Sub frmConfigScanner2_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Make sure Form's coordinates correct
        g_objDisplayManager.CheckFormBounds(Me)

        PopulateComPorts()

        ' Runs after the port list is filled, so the saved port name is set on a list that already
        ' holds the current ports.
        LoadScanner2()

    End Sub

    ' --------------------------------------------------------------------------------
    Private Sub butOK_Click(sender As Object, e As EventArgs) Handles butOK.Click

        Try
            ' The converted value is used only as a check and then discarded; SaveScanner2
            ' converts the text again. Text such as "abc" raises InvalidCastException, and
            ' "99999999999" raises OverflowException.
            Dim intBaudRate As Integer = CInt(cmbScanner2Baud.Text)
        Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
            MessageBox.Show("The baud rate must be a whole number.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            cmbScanner2Baud.Focus()
            ' Leaves the dialog open with nothing saved.
            Exit Sub
        End Try

        SaveScanner2()

        ' When the form is shown modally, setting DialogResult closes it and hands OK back to the
        ' caller.
        DialogResult = Windows.Forms.DialogResult.OK

    End Sub

    ' --------------------------------------------------------------------------------
    Private Sub PopulateComPorts()

        Dim strCOMPort As String

        ' Clearing first keeps a second call from adding the ports twice.
        cmbScanner2ComPort.Items.Clear()

        For Each strCOMPort In System.IO.Ports.SerialPort.GetPortNames
            cmbScanner2ComPort.Items.Add(strCOMPort)
        Next

    End Sub

    ' --------------------------------------------------------------------------------
    Private Sub LoadScanner2()

        With Settings

            cmbScanner2ComPort.Text = .Scanner2ComPort
            cmbScanner2Baud.Text = .Scanner2BaudRate
            ' Parity and stop bits are stored as integers but shown by enum name, which
            ' SaveScanner2 parses back.
            cmbScanner2Parity.Text = .Scanner2Parity.ToString
            cmbScanner2DataBits.Text = .Scanner2DataBits
            cmbScanner2StopBits.Text = .Scanner2StopBits.ToString
            chkScanner2RtsCts.Checked = .Scanner2RtsCts
            chkScanner2DsrDtr.Checked = .Scanner2DsrDtr
            chkScanner2XonXoff.Checked = .Scanner2XonXoff
            txtScanner2Terminator.Text = .Scanner2Terminator

        End With

    End Sub

    ' --------------------------------------------------------------------------------
    Private Sub SaveScanner2()

        With Settings

            .Scanner2ComPort = cmbScanner2ComPort.Text
            .Scanner2BaudRate = CInt(cmbScanner2Baud.Text)
            ' Enum.Parse turns the displayed name, for example "Even", back into the enum, which
            ' is then stored as its integer value.
            .Scanner2Parity = CInt([Enum].Parse(GetType(System.IO.Ports.Parity), cmbScanner2Parity.Text))
            .Scanner2DataBits = CInt(cmbScanner2DataBits.Text)
            .Scanner2StopBits = CInt([Enum].Parse(GetType(System.IO.Ports.StopBits), cmbScanner2StopBits.Text))
            .Scanner2RtsCts = chkScanner2RtsCts.Checked()
            .Scanner2DsrDtr = chkScanner2DsrDtr.Checked()
            .Scanner2XonXoff = chkScanner2XonXoff.Checked()
            .Scanner2Terminator = txtScanner2Terminator.Text

        End With

    End Sub

End Class

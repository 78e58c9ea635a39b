<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigScanner1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfigScanner1))
        Me.butOK = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.chkScanner1XonXoff = New System.Windows.Forms.CheckBox()
        Me.chkScanner1DsrDtr = New System.Windows.Forms.CheckBox()
        Me.chkScanner1RtsCts = New System.Windows.Forms.CheckBox()
        Me.lblScanner1StopBitsLabel = New System.Windows.Forms.Label()
        Me.cmbScanner1StopBits = New System.Windows.Forms.ComboBox()
        Me.lblScanner1DataBitsLabel = New System.Windows.Forms.Label()
        Me.cmbScanner1DataBits = New System.Windows.Forms.ComboBox()
        Me.lblScanner1ParityLabel = New System.Windows.Forms.Label()
        Me.cmbScanner1Parity = New System.Windows.Forms.ComboBox()
        Me.lblScanner1BaudLabel = New System.Windows.Forms.Label()
        Me.cmbScanner1Baud = New System.Windows.Forms.ComboBox()
        Me.lblScanner1ComPortLabel = New System.Windows.Forms.Label()
        Me.cmbScanner1ComPort = New System.Windows.Forms.ComboBox()
        Me.lblScanner1TerminatorLabel = New System.Windows.Forms.Label()
        Me.txtScanner1Terminator = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'butOK
        '
        Me.butOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butOK.Location = New System.Drawing.Point(383, 339)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(138, 40)
        Me.butOK.TabIndex = 17
        Me.butOK.Text = "&OK"
        Me.butOK.UseVisualStyleBackColor = True
        '
        'butCancel
        '
        Me.butCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Location = New System.Drawing.Point(527, 339)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(138, 40)
        Me.butCancel.TabIndex = 18
        Me.butCancel.Text = "&Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'chkScanner1XonXoff
        '
        Me.chkScanner1XonXoff.AutoSize = True
        Me.chkScanner1XonXoff.Location = New System.Drawing.Point(170, 270)
        Me.chkScanner1XonXoff.Name = "chkScanner1XonXoff"
        Me.chkScanner1XonXoff.Size = New System.Drawing.Size(268, 28)
        Me.chkScanner1XonXoff.TabIndex = 38
        Me.chkScanner1XonXoff.Text = "Enable Xon/Xoff flow control"
        Me.chkScanner1XonXoff.UseVisualStyleBackColor = True
        '
        'chkScanner1DsrDtr
        '
        Me.chkScanner1DsrDtr.AutoSize = True
        Me.chkScanner1DsrDtr.Location = New System.Drawing.Point(170, 236)
        Me.chkScanner1DsrDtr.Name = "chkScanner1DsrDtr"
        Me.chkScanner1DsrDtr.Size = New System.Drawing.Size(291, 28)
        Me.chkScanner1DsrDtr.TabIndex = 37
        Me.chkScanner1DsrDtr.Text = "Enable DSR/DTR Handshaking"
        Me.chkScanner1DsrDtr.UseVisualStyleBackColor = True
        '
        'chkScanner1RtsCts
        '
        Me.chkScanner1RtsCts.AutoSize = True
        Me.chkScanner1RtsCts.Location = New System.Drawing.Point(170, 202)
        Me.chkScanner1RtsCts.Name = "chkScanner1RtsCts"
        Me.chkScanner1RtsCts.Size = New System.Drawing.Size(289, 28)
        Me.chkScanner1RtsCts.TabIndex = 36
        Me.chkScanner1RtsCts.Text = "Enable RTS/CTS Handshaking"
        Me.chkScanner1RtsCts.UseVisualStyleBackColor = True
        '
        'lblScanner1StopBitsLabel
        '
        Me.lblScanner1StopBitsLabel.AutoSize = True
        Me.lblScanner1StopBitsLabel.Location = New System.Drawing.Point(12, 167)
        Me.lblScanner1StopBitsLabel.Name = "lblScanner1StopBitsLabel"
        Me.lblScanner1StopBitsLabel.Size = New System.Drawing.Size(87, 24)
        Me.lblScanner1StopBitsLabel.TabIndex = 34
        Me.lblScanner1StopBitsLabel.Text = "Stop Bits:"
        '
        'cmbScanner1StopBits
        '
        Me.cmbScanner1StopBits.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbScanner1StopBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbScanner1StopBits.FormattingEnabled = True
        Me.cmbScanner1StopBits.Items.AddRange(New Object() {"None", "One", "OnePointFive", "Two"})
        Me.cmbScanner1StopBits.Location = New System.Drawing.Point(170, 164)
        Me.cmbScanner1StopBits.Name = "cmbScanner1StopBits"
        Me.cmbScanner1StopBits.Size = New System.Drawing.Size(495, 32)
        Me.cmbScanner1StopBits.TabIndex = 35
        '
        'lblScanner1DataBitsLabel
        '
        Me.lblScanner1DataBitsLabel.AutoSize = True
        Me.lblScanner1DataBitsLabel.Location = New System.Drawing.Point(12, 129)
        Me.lblScanner1DataBitsLabel.Name = "lblScanner1DataBitsLabel"
        Me.lblScanner1DataBitsLabel.Size = New System.Drawing.Size(86, 24)
        Me.lblScanner1DataBitsLabel.TabIndex = 32
        Me.lblScanner1DataBitsLabel.Text = "Data Bits:"
        '
        'cmbScanner1DataBits
        '
        Me.cmbScanner1DataBits.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbScanner1DataBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbScanner1DataBits.FormattingEnabled = True
        Me.cmbScanner1DataBits.Items.AddRange(New Object() {"5", "6", "7", "8"})
        Me.cmbScanner1DataBits.Location = New System.Drawing.Point(170, 126)
        Me.cmbScanner1DataBits.Name = "cmbScanner1DataBits"
        Me.cmbScanner1DataBits.Size = New System.Drawing.Size(495, 32)
        Me.cmbScanner1DataBits.TabIndex = 33
        '
        'lblScanner1ParityLabel
        '
        Me.lblScanner1ParityLabel.AutoSize = True
        Me.lblScanner1ParityLabel.Location = New System.Drawing.Point(12, 91)
        Me.lblScanner1ParityLabel.Name = "lblScanner1ParityLabel"
        Me.lblScanner1ParityLabel.Size = New System.Drawing.Size(60, 24)
        Me.lblScanner1ParityLabel.TabIndex = 30
        Me.lblScanner1ParityLabel.Text = "Parity:"
        '
        'cmbScanner1Parity
        '
        Me.cmbScanner1Parity.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbScanner1Parity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbScanner1Parity.FormattingEnabled = True
        Me.cmbScanner1Parity.Items.AddRange(New Object() {"None", "Odd", "Even", "Mark", "Space"})
        Me.cmbScanner1Parity.Location = New System.Drawing.Point(170, 88)
        Me.cmbScanner1Parity.Name = "cmbScanner1Parity"
        Me.cmbScanner1Parity.Size = New System.Drawing.Size(495, 32)
        Me.cmbScanner1Parity.TabIndex = 31
        '
        'lblScanner1BaudLabel
        '
        Me.lblScanner1BaudLabel.AutoSize = True
        Me.lblScanner1BaudLabel.Location = New System.Drawing.Point(12, 53)
        Me.lblScanner1BaudLabel.Name = "lblScanner1BaudLabel"
        Me.lblScanner1BaudLabel.Size = New System.Drawing.Size(109, 24)
        Me.lblScanner1BaudLabel.TabIndex = 28
        Me.lblScanner1BaudLabel.Text = "BAUD Rate:"
        '
        'cmbScanner1Baud
        '
        Me.cmbScanner1Baud.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbScanner1Baud.FormattingEnabled = True
        Me.cmbScanner1Baud.Items.AddRange(New Object() {"110", "300", "600", "1200", "2400", "4800", "9600", "14400", "19200", "28800", "38400", "56000", "57600", "115200"})
        Me.cmbScanner1Baud.Location = New System.Drawing.Point(170, 50)
        Me.cmbScanner1Baud.Name = "cmbScanner1Baud"
        Me.cmbScanner1Baud.Size = New System.Drawing.Size(495, 32)
        Me.cmbScanner1Baud.TabIndex = 29
        '
        'lblScanner1ComPortLabel
        '
        Me.lblScanner1ComPortLabel.AutoSize = True
        Me.lblScanner1ComPortLabel.Location = New System.Drawing.Point(12, 15)
        Me.lblScanner1ComPortLabel.Name = "lblScanner1ComPortLabel"
        Me.lblScanner1ComPortLabel.Size = New System.Drawing.Size(100, 24)
        Me.lblScanner1ComPortLabel.TabIndex = 26
        Me.lblScanner1ComPortLabel.Text = "Serial Port:"
        '
        'cmbScanner1ComPort
        '
        Me.cmbScanner1ComPort.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbScanner1ComPort.FormattingEnabled = True
        Me.cmbScanner1ComPort.Location = New System.Drawing.Point(170, 12)
        Me.cmbScanner1ComPort.Name = "cmbScanner1ComPort"
        Me.cmbScanner1ComPort.Size = New System.Drawing.Size(495, 32)
        Me.cmbScanner1ComPort.TabIndex = 27
        '
        'lblScanner1TerminatorLabel
        '
        Me.lblScanner1TerminatorLabel.AutoSize = True
        Me.lblScanner1TerminatorLabel.Location = New System.Drawing.Point(12, 307)
        Me.lblScanner1TerminatorLabel.Name = "lblScanner1TerminatorLabel"
        Me.lblScanner1TerminatorLabel.Size = New System.Drawing.Size(106, 24)
        Me.lblScanner1TerminatorLabel.TabIndex = 39
        Me.lblScanner1TerminatorLabel.Text = "Terminator:"
        '
        'txtScanner1Terminator
        '
        Me.txtScanner1Terminator.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtScanner1Terminator.Location = New System.Drawing.Point(170, 304)
        Me.txtScanner1Terminator.Name = "txtScanner1Terminator"
        Me.txtScanner1Terminator.Size = New System.Drawing.Size(495, 29)
        Me.txtScanner1Terminator.TabIndex = 43
        '
        'frmConfigScanner1
        '
        Me.AcceptButton = Me.butOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.butCancel
        Me.ClientSize = New System.Drawing.Size(677, 391)
        Me.Controls.Add(Me.txtScanner1Terminator)
        Me.Controls.Add(Me.lblScanner1TerminatorLabel)
        Me.Controls.Add(Me.chkScanner1XonXoff)
        Me.Controls.Add(Me.chkScanner1DsrDtr)
        Me.Controls.Add(Me.chkScanner1RtsCts)
        Me.Controls.Add(Me.lblScanner1StopBitsLabel)
        Me.Controls.Add(Me.cmbScanner1StopBits)
        Me.Controls.Add(Me.lblScanner1DataBitsLabel)
        Me.Controls.Add(Me.cmbScanner1DataBits)
        Me.Controls.Add(Me.lblScanner1ParityLabel)
        Me.Controls.Add(Me.cmbScanner1Parity)
        Me.Controls.Add(Me.lblScanner1BaudLabel)
        Me.Controls.Add(Me.cmbScanner1Baud)
        Me.Controls.Add(Me.lblScanner1ComPortLabel)
        Me.Controls.Add(Me.cmbScanner1ComPort)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butOK)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfigScanner1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Scanner 1 Configuration"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents butOK As Button
    Friend WithEvents butCancel As Button
    Friend WithEvents chkScanner1XonXoff As CheckBox
    Friend WithEvents chkScanner1DsrDtr As CheckBox
    Friend WithEvents chkScanner1RtsCts As CheckBox
    Friend WithEvents lblScanner1StopBitsLabel As Label
    Friend WithEvents cmbScanner1StopBits As ComboBox
    Friend WithEvents lblScanner1DataBitsLabel As Label
    Friend WithEvents cmbScanner1DataBits As ComboBox
    Friend WithEvents lblScanner1ParityLabel As Label
    Friend WithEvents cmbScanner1Parity As ComboBox
    Friend WithEvents lblScanner1BaudLabel As Label
    Friend WithEvents cmbScanner1Baud As ComboBox
    Friend WithEvents lblScanner1ComPortLabel As Label
    Friend WithEvents cmbScanner1ComPort As ComboBox
    Friend WithEvents lblScanner1TerminatorLabel As Label
    Friend WithEvents txtScanner1Terminator As TextBox
End Class

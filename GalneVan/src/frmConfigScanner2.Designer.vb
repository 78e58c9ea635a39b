<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmConfigScanner2
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfigScanner2))
        Me.butOK = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.chkScanner2XonXoff = New System.Windows.Forms.CheckBox()
        Me.chkScanner2DsrDtr = New System.Windows.Forms.CheckBox()
        Me.chkScanner2RtsCts = New System.Windows.Forms.CheckBox()
        Me.lblScanner2StopBitsLabel = New System.Windows.Forms.Label()
        Me.cmbScanner2StopBits = New System.Windows.Forms.ComboBox()
        Me.lblScanner2DataBitsLabel = New System.Windows.Forms.Label()
        Me.cmbScanner2DataBits = New System.Windows.Forms.ComboBox()
        Me.lblScanner2ParityLabel = New System.Windows.Forms.Label()
        Me.cmbScanner2Parity = New System.Windows.Forms.ComboBox()
        Me.lblScanner2BaudLabel = New System.Windows.Forms.Label()
        Me.cmbScanner2Baud = New System.Windows.Forms.ComboBox()
        Me.lblScanner2ComPortLabel = New System.Windows.Forms.Label()
        Me.cmbScanner2ComPort = New System.Windows.Forms.ComboBox()
        Me.lblScanner2Terminator = New System.Windows.Forms.Label()
        Me.txtScanner2Terminator = New System.Windows.Forms.TextBox()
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
        'chkScanner2XonXoff
        '
        Me.chkScanner2XonXoff.AutoSize = True
        Me.chkScanner2XonXoff.Location = New System.Drawing.Point(170, 270)
        Me.chkScanner2XonXoff.Name = "chkScanner2XonXoff"
        Me.chkScanner2XonXoff.Size = New System.Drawing.Size(268, 28)
        Me.chkScanner2XonXoff.TabIndex = 38
        Me.chkScanner2XonXoff.Text = "Enable Xon/Xoff flow control"
        Me.chkScanner2XonXoff.UseVisualStyleBackColor = True
        '
        'chkScanner2DsrDtr
        '
        Me.chkScanner2DsrDtr.AutoSize = True
        Me.chkScanner2DsrDtr.Location = New System.Drawing.Point(170, 236)
        Me.chkScanner2DsrDtr.Name = "chkScanner2DsrDtr"
        Me.chkScanner2DsrDtr.Size = New System.Drawing.Size(291, 28)
        Me.chkScanner2DsrDtr.TabIndex = 37
        Me.chkScanner2DsrDtr.Text = "Enable DSR/DTR Handshaking"
        Me.chkScanner2DsrDtr.UseVisualStyleBackColor = True
        '
        'chkScanner2RtsCts
        '
        Me.chkScanner2RtsCts.AutoSize = True
        Me.chkScanner2RtsCts.Location = New System.Drawing.Point(170, 202)
        Me.chkScanner2RtsCts.Name = "chkScanner2RtsCts"
        Me.chkScanner2RtsCts.Size = New System.Drawing.Size(289, 28)
        Me.chkScanner2RtsCts.TabIndex = 36
        Me.chkScanner2RtsCts.Text = "Enable RTS/CTS Handshaking"
        Me.chkScanner2RtsCts.UseVisualStyleBackColor = True
        '
        'lblScanner2StopBitsLabel
        '
        Me.lblScanner2StopBitsLabel.AutoSize = True
        Me.lblScanner2StopBitsLabel.Location = New System.Drawing.Point(12, 167)
        Me.lblScanner2StopBitsLabel.Name = "lblScanner2StopBitsLabel"
        Me.lblScanner2StopBitsLabel.Size = New System.Drawing.Size(87, 24)
        Me.lblScanner2StopBitsLabel.TabIndex = 34
        Me.lblScanner2StopBitsLabel.Text = "Stop Bits:"
        '
        'cmbScanner2StopBits
        '
        Me.cmbScanner2StopBits.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbScanner2StopBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbScanner2StopBits.FormattingEnabled = True
        Me.cmbScanner2StopBits.Items.AddRange(New Object() {"None", "One", "OnePointFive", "Two"})
        Me.cmbScanner2StopBits.Location = New System.Drawing.Point(170, 164)
        Me.cmbScanner2StopBits.Name = "cmbScanner2StopBits"
        Me.cmbScanner2StopBits.Size = New System.Drawing.Size(495, 32)
        Me.cmbScanner2StopBits.TabIndex = 35
        '
        'lblScanner2DataBitsLabel
        '
        Me.lblScanner2DataBitsLabel.AutoSize = True
        Me.lblScanner2DataBitsLabel.Location = New System.Drawing.Point(12, 129)
        Me.lblScanner2DataBitsLabel.Name = "lblScanner2DataBitsLabel"
        Me.lblScanner2DataBitsLabel.Size = New System.Drawing.Size(86, 24)
        Me.lblScanner2DataBitsLabel.TabIndex = 32
        Me.lblScanner2DataBitsLabel.Text = "Data Bits:"
        '
        'cmbScanner2DataBits
        '
        Me.cmbScanner2DataBits.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbScanner2DataBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbScanner2DataBits.FormattingEnabled = True
        Me.cmbScanner2DataBits.Items.AddRange(New Object() {"5", "6", "7", "8"})
        Me.cmbScanner2DataBits.Location = New System.Drawing.Point(170, 126)
        Me.cmbScanner2DataBits.Name = "cmbScanner2DataBits"
        Me.cmbScanner2DataBits.Size = New System.Drawing.Size(495, 32)
        Me.cmbScanner2DataBits.TabIndex = 33
        '
        'lblScanner2ParityLabel
        '
        Me.lblScanner2ParityLabel.AutoSize = True
        Me.lblScanner2ParityLabel.Location = New System.Drawing.Point(12, 91)
        Me.lblScanner2ParityLabel.Name = "lblScanner2ParityLabel"
        Me.lblScanner2ParityLabel.Size = New System.Drawing.Size(60, 24)
        Me.lblScanner2ParityLabel.TabIndex = 30
        Me.lblScanner2ParityLabel.Text = "Parity:"
        '
        'cmbScanner2Parity
        '
        Me.cmbScanner2Parity.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbScanner2Parity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbScanner2Parity.FormattingEnabled = True
        Me.cmbScanner2Parity.Items.AddRange(New Object() {"None", "Odd", "Even", "Mark", "Space"})
        Me.cmbScanner2Parity.Location = New System.Drawing.Point(170, 88)
        Me.cmbScanner2Parity.Name = "cmbScanner2Parity"
        Me.cmbScanner2Parity.Size = New System.Drawing.Size(495, 32)
        Me.cmbScanner2Parity.TabIndex = 31
        '
        'lblScanner2BaudLabel
        '
        Me.lblScanner2BaudLabel.AutoSize = True
        Me.lblScanner2BaudLabel.Location = New System.Drawing.Point(12, 53)
        Me.lblScanner2BaudLabel.Name = "lblScanner2BaudLabel"
        Me.lblScanner2BaudLabel.Size = New System.Drawing.Size(109, 24)
        Me.lblScanner2BaudLabel.TabIndex = 28
        Me.lblScanner2BaudLabel.Text = "BAUD Rate:"
        '
        'cmbScanner2Baud
        '
        Me.cmbScanner2Baud.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbScanner2Baud.FormattingEnabled = True
        Me.cmbScanner2Baud.Items.AddRange(New Object() {"110", "300", "600", "1200", "2400", "4800", "9600", "14400", "19200", "28800", "38400", "56000", "57600", "115200"})
        Me.cmbScanner2Baud.Location = New System.Drawing.Point(170, 50)
        Me.cmbScanner2Baud.Name = "cmbScanner2Baud"
        Me.cmbScanner2Baud.Size = New System.Drawing.Size(495, 32)
        Me.cmbScanner2Baud.TabIndex = 29
        '
        'lblScanner2ComPortLabel
        '
        Me.lblScanner2ComPortLabel.AutoSize = True
        Me.lblScanner2ComPortLabel.Location = New System.Drawing.Point(12, 15)
        Me.lblScanner2ComPortLabel.Name = "lblScanner2ComPortLabel"
        Me.lblScanner2ComPortLabel.Size = New System.Drawing.Size(100, 24)
        Me.lblScanner2ComPortLabel.TabIndex = 26
        Me.lblScanner2ComPortLabel.Text = "Serial Port:"
        '
        'cmbScanner2ComPort
        '
        Me.cmbScanner2ComPort.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbScanner2ComPort.FormattingEnabled = True
        Me.cmbScanner2ComPort.Location = New System.Drawing.Point(170, 12)
        Me.cmbScanner2ComPort.Name = "cmbScanner2ComPort"
        Me.cmbScanner2ComPort.Size = New System.Drawing.Size(495, 32)
        Me.cmbScanner2ComPort.TabIndex = 27
        '
        'lblScanner2Terminator
        '
        Me.lblScanner2Terminator.AutoSize = True
        Me.lblScanner2Terminator.Location = New System.Drawing.Point(12, 307)
        Me.lblScanner2Terminator.Name = "lblScanner2Terminator"
        Me.lblScanner2Terminator.Size = New System.Drawing.Size(106, 24)
        Me.lblScanner2Terminator.TabIndex = 39
        Me.lblScanner2Terminator.Text = "Terminator:"
        '
        'txtScanner2Terminator
        '
        Me.txtScanner2Terminator.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtScanner2Terminator.Location = New System.Drawing.Point(170, 304)
        Me.txtScanner2Terminator.Name = "txtScanner2Terminator"
        Me.txtScanner2Terminator.Size = New System.Drawing.Size(495, 29)
        Me.txtScanner2Terminator.TabIndex = 43
        '
        'frmConfigScanner2
        '
        Me.AcceptButton = Me.butOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.butCancel
        Me.ClientSize = New System.Drawing.Size(677, 391)
        Me.Controls.Add(Me.txtScanner2Terminator)
        Me.Controls.Add(Me.lblScanner2Terminator)
        Me.Controls.Add(Me.chkScanner2XonXoff)
        Me.Controls.Add(Me.chkScanner2DsrDtr)
        Me.Controls.Add(Me.chkScanner2RtsCts)
        Me.Controls.Add(Me.lblScanner2StopBitsLabel)
        Me.Controls.Add(Me.cmbScanner2StopBits)
        Me.Controls.Add(Me.lblScanner2DataBitsLabel)
        Me.Controls.Add(Me.cmbScanner2DataBits)
        Me.Controls.Add(Me.lblScanner2ParityLabel)
        Me.Controls.Add(Me.cmbScanner2Parity)
        Me.Controls.Add(Me.lblScanner2BaudLabel)
        Me.Controls.Add(Me.cmbScanner2Baud)
        Me.Controls.Add(Me.lblScanner2ComPortLabel)
        Me.Controls.Add(Me.cmbScanner2ComPort)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butOK)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfigScanner2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Scanner 2 Configuration"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents butOK As Button
    Friend WithEvents butCancel As Button
    Friend WithEvents chkScanner2XonXoff As CheckBox
    Friend WithEvents chkScanner2DsrDtr As CheckBox
    Friend WithEvents chkScanner2RtsCts As CheckBox
    Friend WithEvents lblScanner2StopBitsLabel As Label
    Friend WithEvents cmbScanner2StopBits As ComboBox
    Friend WithEvents lblScanner2DataBitsLabel As Label
    Friend WithEvents cmbScanner2DataBits As ComboBox
    Friend WithEvents lblScanner2ParityLabel As Label
    Friend WithEvents cmbScanner2Parity As ComboBox
    Friend WithEvents lblScanner2BaudLabel As Label
    Friend WithEvents cmbScanner2Baud As ComboBox
    Friend WithEvents lblScanner2ComPortLabel As Label
    Friend WithEvents cmbScanner2ComPort As ComboBox
    Friend WithEvents lblScanner2Terminator As Label
    Friend WithEvents txtScanner2Terminator As TextBox
End Class

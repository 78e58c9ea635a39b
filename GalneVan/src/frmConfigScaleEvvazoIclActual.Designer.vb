<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigScaleEvvazoIclActual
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfigScaleEvvazoIclActual))
        Me.butOK = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.lblComPortLabel = New System.Windows.Forms.Label()
        Me.cmbComPort = New System.Windows.Forms.ComboBox()
        Me.chkXonXoff = New System.Windows.Forms.CheckBox()
        Me.chkDsrDtr = New System.Windows.Forms.CheckBox()
        Me.chkRtsCts = New System.Windows.Forms.CheckBox()
        Me.lblStopBitsLabel = New System.Windows.Forms.Label()
        Me.cmbStopBits = New System.Windows.Forms.ComboBox()
        Me.lblDataBitsLabel = New System.Windows.Forms.Label()
        Me.cmbDataBits = New System.Windows.Forms.ComboBox()
        Me.lblParityLabel = New System.Windows.Forms.Label()
        Me.cmbParity = New System.Windows.Forms.ComboBox()
        Me.lblBaudLabel = New System.Windows.Forms.Label()
        Me.cmbBaud = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbProtocol = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'butOK
        '
        Me.butOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butOK.Location = New System.Drawing.Point(383, 372)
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
        Me.butCancel.Location = New System.Drawing.Point(527, 372)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(138, 40)
        Me.butCancel.TabIndex = 18
        Me.butCancel.Text = "&Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'lblComPortLabel
        '
        Me.lblComPortLabel.AutoSize = True
        Me.lblComPortLabel.Location = New System.Drawing.Point(12, 15)
        Me.lblComPortLabel.Name = "lblComPortLabel"
        Me.lblComPortLabel.Size = New System.Drawing.Size(100, 24)
        Me.lblComPortLabel.TabIndex = 0
        Me.lblComPortLabel.Text = "Serial Port:"
        '
        'cmbComPort
        '
        Me.cmbComPort.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbComPort.FormattingEnabled = True
        Me.cmbComPort.Location = New System.Drawing.Point(170, 12)
        Me.cmbComPort.Name = "cmbComPort"
        Me.cmbComPort.Size = New System.Drawing.Size(495, 32)
        Me.cmbComPort.TabIndex = 1
        '
        'chkXonXoff
        '
        Me.chkXonXoff.AutoSize = True
        Me.chkXonXoff.Location = New System.Drawing.Point(170, 270)
        Me.chkXonXoff.Name = "chkXonXoff"
        Me.chkXonXoff.Size = New System.Drawing.Size(268, 28)
        Me.chkXonXoff.TabIndex = 29
        Me.chkXonXoff.Text = "Enable Xon/Xoff flow control"
        Me.chkXonXoff.UseVisualStyleBackColor = True
        '
        'chkDsrDtr
        '
        Me.chkDsrDtr.AutoSize = True
        Me.chkDsrDtr.Location = New System.Drawing.Point(170, 236)
        Me.chkDsrDtr.Name = "chkDsrDtr"
        Me.chkDsrDtr.Size = New System.Drawing.Size(291, 28)
        Me.chkDsrDtr.TabIndex = 28
        Me.chkDsrDtr.Text = "Enable DSR/DTR Handshaking"
        Me.chkDsrDtr.UseVisualStyleBackColor = True
        '
        'chkRtsCts
        '
        Me.chkRtsCts.AutoSize = True
        Me.chkRtsCts.Location = New System.Drawing.Point(170, 202)
        Me.chkRtsCts.Name = "chkRtsCts"
        Me.chkRtsCts.Size = New System.Drawing.Size(289, 28)
        Me.chkRtsCts.TabIndex = 27
        Me.chkRtsCts.Text = "Enable RTS/CTS Handshaking"
        Me.chkRtsCts.UseVisualStyleBackColor = True
        '
        'lblStopBitsLabel
        '
        Me.lblStopBitsLabel.AutoSize = True
        Me.lblStopBitsLabel.Location = New System.Drawing.Point(12, 167)
        Me.lblStopBitsLabel.Name = "lblStopBitsLabel"
        Me.lblStopBitsLabel.Size = New System.Drawing.Size(87, 24)
        Me.lblStopBitsLabel.TabIndex = 25
        Me.lblStopBitsLabel.Text = "Stop Bits:"
        '
        'cmbStopBits
        '
        Me.cmbStopBits.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbStopBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStopBits.FormattingEnabled = True
        Me.cmbStopBits.Items.AddRange(New Object() {"None", "One", "OnePointFive", "Two"})
        Me.cmbStopBits.Location = New System.Drawing.Point(170, 164)
        Me.cmbStopBits.Name = "cmbStopBits"
        Me.cmbStopBits.Size = New System.Drawing.Size(495, 32)
        Me.cmbStopBits.TabIndex = 26
        '
        'lblDataBitsLabel
        '
        Me.lblDataBitsLabel.AutoSize = True
        Me.lblDataBitsLabel.Location = New System.Drawing.Point(12, 129)
        Me.lblDataBitsLabel.Name = "lblDataBitsLabel"
        Me.lblDataBitsLabel.Size = New System.Drawing.Size(86, 24)
        Me.lblDataBitsLabel.TabIndex = 23
        Me.lblDataBitsLabel.Text = "Data Bits:"
        '
        'cmbDataBits
        '
        Me.cmbDataBits.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbDataBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDataBits.FormattingEnabled = True
        Me.cmbDataBits.Items.AddRange(New Object() {"5", "6", "7", "8"})
        Me.cmbDataBits.Location = New System.Drawing.Point(170, 126)
        Me.cmbDataBits.Name = "cmbDataBits"
        Me.cmbDataBits.Size = New System.Drawing.Size(495, 32)
        Me.cmbDataBits.TabIndex = 24
        '
        'lblParityLabel
        '
        Me.lblParityLabel.AutoSize = True
        Me.lblParityLabel.Location = New System.Drawing.Point(12, 91)
        Me.lblParityLabel.Name = "lblParityLabel"
        Me.lblParityLabel.Size = New System.Drawing.Size(60, 24)
        Me.lblParityLabel.TabIndex = 21
        Me.lblParityLabel.Text = "Parity:"
        '
        'cmbParity
        '
        Me.cmbParity.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbParity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbParity.FormattingEnabled = True
        Me.cmbParity.Items.AddRange(New Object() {"None", "Odd", "Even", "Mark", "Space"})
        Me.cmbParity.Location = New System.Drawing.Point(170, 88)
        Me.cmbParity.Name = "cmbParity"
        Me.cmbParity.Size = New System.Drawing.Size(495, 32)
        Me.cmbParity.TabIndex = 22
        '
        'lblBaudLabel
        '
        Me.lblBaudLabel.AutoSize = True
        Me.lblBaudLabel.Location = New System.Drawing.Point(12, 53)
        Me.lblBaudLabel.Name = "lblBaudLabel"
        Me.lblBaudLabel.Size = New System.Drawing.Size(109, 24)
        Me.lblBaudLabel.TabIndex = 19
        Me.lblBaudLabel.Text = "BAUD Rate:"
        '
        'cmbBaud
        '
        Me.cmbBaud.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbBaud.FormattingEnabled = True
        Me.cmbBaud.Items.AddRange(New Object() {"110", "300", "600", "1200", "2400", "4800", "9600", "14400", "19200", "28800", "38400", "56000", "57600", "115200"})
        Me.cmbBaud.Location = New System.Drawing.Point(170, 50)
        Me.cmbBaud.Name = "cmbBaud"
        Me.cmbBaud.Size = New System.Drawing.Size(495, 32)
        Me.cmbBaud.TabIndex = 20
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 307)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(84, 24)
        Me.Label1.TabIndex = 30
        Me.Label1.Text = "Protocol:"
        '
        'cmbProtocol
        '
        Me.cmbProtocol.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbProtocol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbProtocol.FormattingEnabled = True
        Me.cmbProtocol.Items.AddRange(New Object() {"ICL (Actual)", "ICL (Actual, Old Omron)"})
        Me.cmbProtocol.Location = New System.Drawing.Point(170, 304)
        Me.cmbProtocol.Name = "cmbProtocol"
        Me.cmbProtocol.Size = New System.Drawing.Size(495, 32)
        Me.cmbProtocol.TabIndex = 31
        '
        'frmConfigScaleEvvazoIclActual
        '
        Me.AcceptButton = Me.butOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.butCancel
        Me.ClientSize = New System.Drawing.Size(677, 424)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmbProtocol)
        Me.Controls.Add(Me.chkXonXoff)
        Me.Controls.Add(Me.chkDsrDtr)
        Me.Controls.Add(Me.chkRtsCts)
        Me.Controls.Add(Me.lblStopBitsLabel)
        Me.Controls.Add(Me.cmbStopBits)
        Me.Controls.Add(Me.lblDataBitsLabel)
        Me.Controls.Add(Me.cmbDataBits)
        Me.Controls.Add(Me.lblParityLabel)
        Me.Controls.Add(Me.cmbParity)
        Me.Controls.Add(Me.lblBaudLabel)
        Me.Controls.Add(Me.cmbBaud)
        Me.Controls.Add(Me.lblComPortLabel)
        Me.Controls.Add(Me.cmbComPort)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butOK)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfigScaleEvvazoIclActual"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Evvazo ICL (Actual) ECR Scale Configuration"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents lblComPortLabel As System.Windows.Forms.Label
    Friend WithEvents cmbComPort As System.Windows.Forms.ComboBox
    Friend WithEvents chkXonXoff As System.Windows.Forms.CheckBox
    Friend WithEvents chkDsrDtr As System.Windows.Forms.CheckBox
    Friend WithEvents chkRtsCts As System.Windows.Forms.CheckBox
    Friend WithEvents lblStopBitsLabel As System.Windows.Forms.Label
    Friend WithEvents cmbStopBits As System.Windows.Forms.ComboBox
    Friend WithEvents lblDataBitsLabel As System.Windows.Forms.Label
    Friend WithEvents cmbDataBits As System.Windows.Forms.ComboBox
    Friend WithEvents lblParityLabel As System.Windows.Forms.Label
    Friend WithEvents cmbParity As System.Windows.Forms.ComboBox
    Friend WithEvents lblBaudLabel As System.Windows.Forms.Label
    Friend WithEvents cmbBaud As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbProtocol As System.Windows.Forms.ComboBox
End Class

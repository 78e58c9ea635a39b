<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigLineDisplay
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfigLineDisplay))
        Me.butOK = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.chkLineDisplayXonXoff = New System.Windows.Forms.CheckBox()
        Me.chkLineDisplayDsrDtr = New System.Windows.Forms.CheckBox()
        Me.chkLineDisplayRtsCts = New System.Windows.Forms.CheckBox()
        Me.lblLineDisplayStopBitsLabel = New System.Windows.Forms.Label()
        Me.cmbLineDisplayStopBits = New System.Windows.Forms.ComboBox()
        Me.lblLineDisplayDataBitsLabel = New System.Windows.Forms.Label()
        Me.cmbLineDisplayDataBits = New System.Windows.Forms.ComboBox()
        Me.lblLineDisplayParityLabel = New System.Windows.Forms.Label()
        Me.cmbLineDisplayParity = New System.Windows.Forms.ComboBox()
        Me.lblLineDisplayBaudLabel = New System.Windows.Forms.Label()
        Me.cmbLineDisplayBaud = New System.Windows.Forms.ComboBox()
        Me.lblLineDisplayComPortLabel = New System.Windows.Forms.Label()
        Me.cmbLineDisplayComPort = New System.Windows.Forms.ComboBox()
        Me.lblLineDisplayInitLabel = New System.Windows.Forms.Label()
        Me.lblLineDisplayPreUpdateLabel = New System.Windows.Forms.Label()
        Me.lblLineDisplayPostUpdateLabel = New System.Windows.Forms.Label()
        Me.lblLineDisplayClear = New System.Windows.Forms.Label()
        Me.txtLineDisplayInit = New System.Windows.Forms.TextBox()
        Me.txtLineDisplayPreUpdate = New System.Windows.Forms.TextBox()
        Me.txtLineDisplayPostUpdate = New System.Windows.Forms.TextBox()
        Me.txtLineDisplayClear = New System.Windows.Forms.TextBox()
        Me.lblLineDisplayHeightLabel = New System.Windows.Forms.Label()
        Me.lblLineDisplayWidthLabel = New System.Windows.Forms.Label()
        Me.nudLineDisplayWidth = New System.Windows.Forms.NumericUpDown()
        Me.nudLineDisplayHeight = New System.Windows.Forms.NumericUpDown()
        CType(Me.nudLineDisplayWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudLineDisplayHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'butOK
        '
        Me.butOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butOK.Location = New System.Drawing.Point(383, 514)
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
        Me.butCancel.Location = New System.Drawing.Point(527, 514)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(138, 40)
        Me.butCancel.TabIndex = 18
        Me.butCancel.Text = "&Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'chkLineDisplayXonXoff
        '
        Me.chkLineDisplayXonXoff.AutoSize = True
        Me.chkLineDisplayXonXoff.Location = New System.Drawing.Point(170, 270)
        Me.chkLineDisplayXonXoff.Name = "chkLineDisplayXonXoff"
        Me.chkLineDisplayXonXoff.Size = New System.Drawing.Size(268, 28)
        Me.chkLineDisplayXonXoff.TabIndex = 38
        Me.chkLineDisplayXonXoff.Text = "Enable Xon/Xoff flow control"
        Me.chkLineDisplayXonXoff.UseVisualStyleBackColor = True
        '
        'chkLineDisplayDsrDtr
        '
        Me.chkLineDisplayDsrDtr.AutoSize = True
        Me.chkLineDisplayDsrDtr.Location = New System.Drawing.Point(170, 236)
        Me.chkLineDisplayDsrDtr.Name = "chkLineDisplayDsrDtr"
        Me.chkLineDisplayDsrDtr.Size = New System.Drawing.Size(291, 28)
        Me.chkLineDisplayDsrDtr.TabIndex = 37
        Me.chkLineDisplayDsrDtr.Text = "Enable DSR/DTR Handshaking"
        Me.chkLineDisplayDsrDtr.UseVisualStyleBackColor = True
        '
        'chkLineDisplayRtsCts
        '
        Me.chkLineDisplayRtsCts.AutoSize = True
        Me.chkLineDisplayRtsCts.Location = New System.Drawing.Point(170, 202)
        Me.chkLineDisplayRtsCts.Name = "chkLineDisplayRtsCts"
        Me.chkLineDisplayRtsCts.Size = New System.Drawing.Size(289, 28)
        Me.chkLineDisplayRtsCts.TabIndex = 36
        Me.chkLineDisplayRtsCts.Text = "Enable RTS/CTS Handshaking"
        Me.chkLineDisplayRtsCts.UseVisualStyleBackColor = True
        '
        'lblLineDisplayStopBitsLabel
        '
        Me.lblLineDisplayStopBitsLabel.AutoSize = True
        Me.lblLineDisplayStopBitsLabel.Location = New System.Drawing.Point(12, 167)
        Me.lblLineDisplayStopBitsLabel.Name = "lblLineDisplayStopBitsLabel"
        Me.lblLineDisplayStopBitsLabel.Size = New System.Drawing.Size(87, 24)
        Me.lblLineDisplayStopBitsLabel.TabIndex = 34
        Me.lblLineDisplayStopBitsLabel.Text = "Stop Bits:"
        '
        'cmbLineDisplayStopBits
        '
        Me.cmbLineDisplayStopBits.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbLineDisplayStopBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLineDisplayStopBits.FormattingEnabled = True
        Me.cmbLineDisplayStopBits.Items.AddRange(New Object() {"None", "One", "OnePointFive", "Two"})
        Me.cmbLineDisplayStopBits.Location = New System.Drawing.Point(170, 164)
        Me.cmbLineDisplayStopBits.Name = "cmbLineDisplayStopBits"
        Me.cmbLineDisplayStopBits.Size = New System.Drawing.Size(495, 32)
        Me.cmbLineDisplayStopBits.TabIndex = 35
        '
        'lblLineDisplayDataBitsLabel
        '
        Me.lblLineDisplayDataBitsLabel.AutoSize = True
        Me.lblLineDisplayDataBitsLabel.Location = New System.Drawing.Point(12, 129)
        Me.lblLineDisplayDataBitsLabel.Name = "lblLineDisplayDataBitsLabel"
        Me.lblLineDisplayDataBitsLabel.Size = New System.Drawing.Size(86, 24)
        Me.lblLineDisplayDataBitsLabel.TabIndex = 32
        Me.lblLineDisplayDataBitsLabel.Text = "Data Bits:"
        '
        'cmbLineDisplayDataBits
        '
        Me.cmbLineDisplayDataBits.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbLineDisplayDataBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLineDisplayDataBits.FormattingEnabled = True
        Me.cmbLineDisplayDataBits.Items.AddRange(New Object() {"5", "6", "7", "8"})
        Me.cmbLineDisplayDataBits.Location = New System.Drawing.Point(170, 126)
        Me.cmbLineDisplayDataBits.Name = "cmbLineDisplayDataBits"
        Me.cmbLineDisplayDataBits.Size = New System.Drawing.Size(495, 32)
        Me.cmbLineDisplayDataBits.TabIndex = 33
        '
        'lblLineDisplayParityLabel
        '
        Me.lblLineDisplayParityLabel.AutoSize = True
        Me.lblLineDisplayParityLabel.Location = New System.Drawing.Point(12, 91)
        Me.lblLineDisplayParityLabel.Name = "lblLineDisplayParityLabel"
        Me.lblLineDisplayParityLabel.Size = New System.Drawing.Size(60, 24)
        Me.lblLineDisplayParityLabel.TabIndex = 30
        Me.lblLineDisplayParityLabel.Text = "Parity:"
        '
        'cmbLineDisplayParity
        '
        Me.cmbLineDisplayParity.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbLineDisplayParity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLineDisplayParity.FormattingEnabled = True
        Me.cmbLineDisplayParity.Items.AddRange(New Object() {"None", "Odd", "Even", "Mark", "Space"})
        Me.cmbLineDisplayParity.Location = New System.Drawing.Point(170, 88)
        Me.cmbLineDisplayParity.Name = "cmbLineDisplayParity"
        Me.cmbLineDisplayParity.Size = New System.Drawing.Size(495, 32)
        Me.cmbLineDisplayParity.TabIndex = 31
        '
        'lblLineDisplayBaudLabel
        '
        Me.lblLineDisplayBaudLabel.AutoSize = True
        Me.lblLineDisplayBaudLabel.Location = New System.Drawing.Point(12, 53)
        Me.lblLineDisplayBaudLabel.Name = "lblLineDisplayBaudLabel"
        Me.lblLineDisplayBaudLabel.Size = New System.Drawing.Size(109, 24)
        Me.lblLineDisplayBaudLabel.TabIndex = 28
        Me.lblLineDisplayBaudLabel.Text = "BAUD Rate:"
        '
        'cmbLineDisplayBaud
        '
        Me.cmbLineDisplayBaud.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbLineDisplayBaud.FormattingEnabled = True
        Me.cmbLineDisplayBaud.Items.AddRange(New Object() {"110", "300", "600", "1200", "2400", "4800", "9600", "14400", "19200", "28800", "38400", "56000", "57600", "115200"})
        Me.cmbLineDisplayBaud.Location = New System.Drawing.Point(170, 50)
        Me.cmbLineDisplayBaud.Name = "cmbLineDisplayBaud"
        Me.cmbLineDisplayBaud.Size = New System.Drawing.Size(495, 32)
        Me.cmbLineDisplayBaud.TabIndex = 29
        '
        'lblLineDisplayComPortLabel
        '
        Me.lblLineDisplayComPortLabel.AutoSize = True
        Me.lblLineDisplayComPortLabel.Location = New System.Drawing.Point(12, 15)
        Me.lblLineDisplayComPortLabel.Name = "lblLineDisplayComPortLabel"
        Me.lblLineDisplayComPortLabel.Size = New System.Drawing.Size(100, 24)
        Me.lblLineDisplayComPortLabel.TabIndex = 26
        Me.lblLineDisplayComPortLabel.Text = "Serial Port:"
        '
        'cmbLineDisplayComPort
        '
        Me.cmbLineDisplayComPort.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbLineDisplayComPort.FormattingEnabled = True
        Me.cmbLineDisplayComPort.Location = New System.Drawing.Point(170, 12)
        Me.cmbLineDisplayComPort.Name = "cmbLineDisplayComPort"
        Me.cmbLineDisplayComPort.Size = New System.Drawing.Size(495, 32)
        Me.cmbLineDisplayComPort.TabIndex = 27
        '
        'lblLineDisplayInitLabel
        '
        Me.lblLineDisplayInitLabel.AutoSize = True
        Me.lblLineDisplayInitLabel.Location = New System.Drawing.Point(12, 307)
        Me.lblLineDisplayInitLabel.Name = "lblLineDisplayInitLabel"
        Me.lblLineDisplayInitLabel.Size = New System.Drawing.Size(131, 24)
        Me.lblLineDisplayInitLabel.TabIndex = 39
        Me.lblLineDisplayInitLabel.Text = "Init Command:"
        '
        'lblLineDisplayPreUpdateLabel
        '
        Me.lblLineDisplayPreUpdateLabel.AutoSize = True
        Me.lblLineDisplayPreUpdateLabel.Location = New System.Drawing.Point(12, 342)
        Me.lblLineDisplayPreUpdateLabel.Name = "lblLineDisplayPreUpdateLabel"
        Me.lblLineDisplayPreUpdateLabel.Size = New System.Drawing.Size(144, 24)
        Me.lblLineDisplayPreUpdateLabel.TabIndex = 40
        Me.lblLineDisplayPreUpdateLabel.Text = "Start Command:"
        '
        'lblLineDisplayPostUpdateLabel
        '
        Me.lblLineDisplayPostUpdateLabel.AutoSize = True
        Me.lblLineDisplayPostUpdateLabel.Location = New System.Drawing.Point(12, 377)
        Me.lblLineDisplayPostUpdateLabel.Name = "lblLineDisplayPostUpdateLabel"
        Me.lblLineDisplayPostUpdateLabel.Size = New System.Drawing.Size(143, 24)
        Me.lblLineDisplayPostUpdateLabel.TabIndex = 41
        Me.lblLineDisplayPostUpdateLabel.Text = "End Command:"
        '
        'lblLineDisplayClear
        '
        Me.lblLineDisplayClear.AutoSize = True
        Me.lblLineDisplayClear.Location = New System.Drawing.Point(12, 412)
        Me.lblLineDisplayClear.Name = "lblLineDisplayClear"
        Me.lblLineDisplayClear.Size = New System.Drawing.Size(152, 24)
        Me.lblLineDisplayClear.TabIndex = 42
        Me.lblLineDisplayClear.Text = "Clear Command:"
        '
        'txtLineDisplayInit
        '
        Me.txtLineDisplayInit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLineDisplayInit.Location = New System.Drawing.Point(170, 304)
        Me.txtLineDisplayInit.Name = "txtLineDisplayInit"
        Me.txtLineDisplayInit.Size = New System.Drawing.Size(495, 29)
        Me.txtLineDisplayInit.TabIndex = 43
        '
        'txtLineDisplayPreUpdate
        '
        Me.txtLineDisplayPreUpdate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLineDisplayPreUpdate.Location = New System.Drawing.Point(170, 339)
        Me.txtLineDisplayPreUpdate.Name = "txtLineDisplayPreUpdate"
        Me.txtLineDisplayPreUpdate.Size = New System.Drawing.Size(495, 29)
        Me.txtLineDisplayPreUpdate.TabIndex = 44
        '
        'txtLineDisplayPostUpdate
        '
        Me.txtLineDisplayPostUpdate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLineDisplayPostUpdate.Location = New System.Drawing.Point(170, 374)
        Me.txtLineDisplayPostUpdate.Name = "txtLineDisplayPostUpdate"
        Me.txtLineDisplayPostUpdate.Size = New System.Drawing.Size(495, 29)
        Me.txtLineDisplayPostUpdate.TabIndex = 45
        '
        'txtLineDisplayClear
        '
        Me.txtLineDisplayClear.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLineDisplayClear.Location = New System.Drawing.Point(170, 409)
        Me.txtLineDisplayClear.Name = "txtLineDisplayClear"
        Me.txtLineDisplayClear.Size = New System.Drawing.Size(495, 29)
        Me.txtLineDisplayClear.TabIndex = 46
        '
        'lblLineDisplayHeightLabel
        '
        Me.lblLineDisplayHeightLabel.AutoSize = True
        Me.lblLineDisplayHeightLabel.Location = New System.Drawing.Point(12, 481)
        Me.lblLineDisplayHeightLabel.Name = "lblLineDisplayHeightLabel"
        Me.lblLineDisplayHeightLabel.Size = New System.Drawing.Size(70, 24)
        Me.lblLineDisplayHeightLabel.TabIndex = 47
        Me.lblLineDisplayHeightLabel.Text = "Height:"
        '
        'lblLineDisplayWidthLabel
        '
        Me.lblLineDisplayWidthLabel.AutoSize = True
        Me.lblLineDisplayWidthLabel.Location = New System.Drawing.Point(12, 446)
        Me.lblLineDisplayWidthLabel.Name = "lblLineDisplayWidthLabel"
        Me.lblLineDisplayWidthLabel.Size = New System.Drawing.Size(63, 24)
        Me.lblLineDisplayWidthLabel.TabIndex = 48
        Me.lblLineDisplayWidthLabel.Text = "Width:"
        '
        'nudLineDisplayWidth
        '
        Me.nudLineDisplayWidth.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudLineDisplayWidth.Location = New System.Drawing.Point(170, 444)
        Me.nudLineDisplayWidth.Name = "nudLineDisplayWidth"
        Me.nudLineDisplayWidth.Size = New System.Drawing.Size(495, 29)
        Me.nudLineDisplayWidth.TabIndex = 49
        '
        'nudLineDisplayHeight
        '
        Me.nudLineDisplayHeight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudLineDisplayHeight.Location = New System.Drawing.Point(170, 479)
        Me.nudLineDisplayHeight.Name = "nudLineDisplayHeight"
        Me.nudLineDisplayHeight.Size = New System.Drawing.Size(495, 29)
        Me.nudLineDisplayHeight.TabIndex = 50
        '
        'frmConfigLineDisplay
        '
        Me.AcceptButton = Me.butOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.butCancel
        Me.ClientSize = New System.Drawing.Size(677, 566)
        Me.Controls.Add(Me.nudLineDisplayHeight)
        Me.Controls.Add(Me.nudLineDisplayWidth)
        Me.Controls.Add(Me.lblLineDisplayWidthLabel)
        Me.Controls.Add(Me.lblLineDisplayHeightLabel)
        Me.Controls.Add(Me.txtLineDisplayClear)
        Me.Controls.Add(Me.txtLineDisplayPostUpdate)
        Me.Controls.Add(Me.txtLineDisplayPreUpdate)
        Me.Controls.Add(Me.txtLineDisplayInit)
        Me.Controls.Add(Me.lblLineDisplayClear)
        Me.Controls.Add(Me.lblLineDisplayPostUpdateLabel)
        Me.Controls.Add(Me.lblLineDisplayPreUpdateLabel)
        Me.Controls.Add(Me.lblLineDisplayInitLabel)
        Me.Controls.Add(Me.chkLineDisplayXonXoff)
        Me.Controls.Add(Me.chkLineDisplayDsrDtr)
        Me.Controls.Add(Me.chkLineDisplayRtsCts)
        Me.Controls.Add(Me.lblLineDisplayStopBitsLabel)
        Me.Controls.Add(Me.cmbLineDisplayStopBits)
        Me.Controls.Add(Me.lblLineDisplayDataBitsLabel)
        Me.Controls.Add(Me.cmbLineDisplayDataBits)
        Me.Controls.Add(Me.lblLineDisplayParityLabel)
        Me.Controls.Add(Me.cmbLineDisplayParity)
        Me.Controls.Add(Me.lblLineDisplayBaudLabel)
        Me.Controls.Add(Me.cmbLineDisplayBaud)
        Me.Controls.Add(Me.lblLineDisplayComPortLabel)
        Me.Controls.Add(Me.cmbLineDisplayComPort)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butOK)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfigLineDisplay"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Line Display Configuration"
        CType(Me.nudLineDisplayWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudLineDisplayHeight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents chkLineDisplayXonXoff As System.Windows.Forms.CheckBox
    Friend WithEvents chkLineDisplayDsrDtr As System.Windows.Forms.CheckBox
    Friend WithEvents chkLineDisplayRtsCts As System.Windows.Forms.CheckBox
    Friend WithEvents lblLineDisplayStopBitsLabel As System.Windows.Forms.Label
    Friend WithEvents cmbLineDisplayStopBits As System.Windows.Forms.ComboBox
    Friend WithEvents lblLineDisplayDataBitsLabel As System.Windows.Forms.Label
    Friend WithEvents cmbLineDisplayDataBits As System.Windows.Forms.ComboBox
    Friend WithEvents lblLineDisplayParityLabel As System.Windows.Forms.Label
    Friend WithEvents cmbLineDisplayParity As System.Windows.Forms.ComboBox
    Friend WithEvents lblLineDisplayBaudLabel As System.Windows.Forms.Label
    Friend WithEvents cmbLineDisplayBaud As System.Windows.Forms.ComboBox
    Friend WithEvents lblLineDisplayComPortLabel As System.Windows.Forms.Label
    Friend WithEvents cmbLineDisplayComPort As System.Windows.Forms.ComboBox
    Friend WithEvents lblLineDisplayInitLabel As System.Windows.Forms.Label
    Friend WithEvents lblLineDisplayPreUpdateLabel As System.Windows.Forms.Label
    Friend WithEvents lblLineDisplayPostUpdateLabel As System.Windows.Forms.Label
    Friend WithEvents lblLineDisplayClear As System.Windows.Forms.Label
    Friend WithEvents txtLineDisplayInit As System.Windows.Forms.TextBox
    Friend WithEvents txtLineDisplayPreUpdate As System.Windows.Forms.TextBox
    Friend WithEvents txtLineDisplayPostUpdate As System.Windows.Forms.TextBox
    Friend WithEvents txtLineDisplayClear As System.Windows.Forms.TextBox
    Friend WithEvents lblLineDisplayHeightLabel As System.Windows.Forms.Label
    Friend WithEvents lblLineDisplayWidthLabel As System.Windows.Forms.Label
    Friend WithEvents nudLineDisplayWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudLineDisplayHeight As System.Windows.Forms.NumericUpDown
End Class

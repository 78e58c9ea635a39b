<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigCashDrawerSerial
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfigCashDrawerSerial))
        Me.butOK = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.chkCashDrawerXonXoff = New System.Windows.Forms.CheckBox()
        Me.chkCashDrawerDsrDtr = New System.Windows.Forms.CheckBox()
        Me.chkCashDrawerRtsCts = New System.Windows.Forms.CheckBox()
        Me.cmbCashDrawerStopBits = New System.Windows.Forms.ComboBox()
        Me.cmbCashDrawerDataBits = New System.Windows.Forms.ComboBox()
        Me.cmbCashDrawerParity = New System.Windows.Forms.ComboBox()
        Me.cmbCashDrawerBaud = New System.Windows.Forms.ComboBox()
        Me.cmbCashDrawerComPort = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.nudCashDrawerOnTime = New System.Windows.Forms.NumericUpDown()
        Me.nudCashDrawerOffTime = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbCashDrawerPin = New System.Windows.Forms.ComboBox()
        Me.cmbCommMethod = New System.Windows.Forms.ComboBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblPrinterComPortLabel = New System.Windows.Forms.Label()
        Me.lblPrinterStopBitsLabel = New System.Windows.Forms.Label()
        Me.lblPrinterDataBitsLabel = New System.Windows.Forms.Label()
        Me.lblPrinterParityLabel = New System.Windows.Forms.Label()
        Me.lblPrinterBaudLabel = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        CType(Me.nudCashDrawerOnTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudCashDrawerOffTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'butOK
        '
        Me.butOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butOK.Location = New System.Drawing.Point(383, 377)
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
        Me.butCancel.Location = New System.Drawing.Point(527, 377)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(138, 40)
        Me.butCancel.TabIndex = 18
        Me.butCancel.Text = "&Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'chkCashDrawerXonXoff
        '
        Me.chkCashDrawerXonXoff.AutoSize = True
        Me.chkCashDrawerXonXoff.Location = New System.Drawing.Point(486, 114)
        Me.chkCashDrawerXonXoff.Name = "chkCashDrawerXonXoff"
        Me.chkCashDrawerXonXoff.Size = New System.Drawing.Size(103, 28)
        Me.chkCashDrawerXonXoff.TabIndex = 12
        Me.chkCashDrawerXonXoff.Text = "Xon/Xoff"
        Me.chkCashDrawerXonXoff.UseVisualStyleBackColor = True
        '
        'chkCashDrawerDsrDtr
        '
        Me.chkCashDrawerDsrDtr.AutoSize = True
        Me.chkCashDrawerDsrDtr.Location = New System.Drawing.Point(325, 114)
        Me.chkCashDrawerDsrDtr.Name = "chkCashDrawerDsrDtr"
        Me.chkCashDrawerDsrDtr.Size = New System.Drawing.Size(110, 28)
        Me.chkCashDrawerDsrDtr.TabIndex = 11
        Me.chkCashDrawerDsrDtr.Text = "DSR/DTR"
        Me.chkCashDrawerDsrDtr.UseVisualStyleBackColor = True
        '
        'chkCashDrawerRtsCts
        '
        Me.chkCashDrawerRtsCts.AutoSize = True
        Me.chkCashDrawerRtsCts.Location = New System.Drawing.Point(164, 114)
        Me.chkCashDrawerRtsCts.Name = "chkCashDrawerRtsCts"
        Me.chkCashDrawerRtsCts.Size = New System.Drawing.Size(108, 28)
        Me.chkCashDrawerRtsCts.TabIndex = 10
        Me.chkCashDrawerRtsCts.Text = "RTS/CTS"
        Me.chkCashDrawerRtsCts.UseVisualStyleBackColor = True
        '
        'cmbCashDrawerStopBits
        '
        Me.cmbCashDrawerStopBits.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbCashDrawerStopBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCashDrawerStopBits.FormattingEnabled = True
        Me.cmbCashDrawerStopBits.Items.AddRange(New Object() {"None", "One", "OnePointFive", "Two"})
        Me.cmbCashDrawerStopBits.Location = New System.Drawing.Point(486, 77)
        Me.cmbCashDrawerStopBits.Name = "cmbCashDrawerStopBits"
        Me.cmbCashDrawerStopBits.Size = New System.Drawing.Size(158, 32)
        Me.cmbCashDrawerStopBits.TabIndex = 9
        '
        'cmbCashDrawerDataBits
        '
        Me.cmbCashDrawerDataBits.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbCashDrawerDataBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCashDrawerDataBits.FormattingEnabled = True
        Me.cmbCashDrawerDataBits.Items.AddRange(New Object() {"5", "6", "7", "8"})
        Me.cmbCashDrawerDataBits.Location = New System.Drawing.Point(164, 77)
        Me.cmbCashDrawerDataBits.Name = "cmbCashDrawerDataBits"
        Me.cmbCashDrawerDataBits.Size = New System.Drawing.Size(155, 32)
        Me.cmbCashDrawerDataBits.TabIndex = 7
        '
        'cmbCashDrawerParity
        '
        Me.cmbCashDrawerParity.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbCashDrawerParity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCashDrawerParity.FormattingEnabled = True
        Me.cmbCashDrawerParity.Items.AddRange(New Object() {"None", "Odd", "Even", "Mark", "Space"})
        Me.cmbCashDrawerParity.Location = New System.Drawing.Point(486, 40)
        Me.cmbCashDrawerParity.Name = "cmbCashDrawerParity"
        Me.cmbCashDrawerParity.Size = New System.Drawing.Size(158, 32)
        Me.cmbCashDrawerParity.TabIndex = 5
        '
        'cmbCashDrawerBaud
        '
        Me.cmbCashDrawerBaud.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbCashDrawerBaud.FormattingEnabled = True
        Me.cmbCashDrawerBaud.Items.AddRange(New Object() {"110", "300", "600", "1200", "2400", "4800", "9600", "14400", "19200", "28800", "38400", "56000", "57600", "115200"})
        Me.cmbCashDrawerBaud.Location = New System.Drawing.Point(164, 40)
        Me.cmbCashDrawerBaud.Name = "cmbCashDrawerBaud"
        Me.cmbCashDrawerBaud.Size = New System.Drawing.Size(155, 32)
        Me.cmbCashDrawerBaud.TabIndex = 3
        '
        'cmbCashDrawerComPort
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.cmbCashDrawerComPort, 3)
        Me.cmbCashDrawerComPort.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbCashDrawerComPort.FormattingEnabled = True
        Me.cmbCashDrawerComPort.Location = New System.Drawing.Point(164, 3)
        Me.cmbCashDrawerComPort.Name = "cmbCashDrawerComPort"
        Me.cmbCashDrawerComPort.Size = New System.Drawing.Size(480, 32)
        Me.cmbCashDrawerComPort.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 68)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(132, 24)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "On-Time (ms):"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 103)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(129, 24)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "Off-Time (ms):"
        '
        'nudCashDrawerOnTime
        '
        Me.nudCashDrawerOnTime.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudCashDrawerOnTime.Location = New System.Drawing.Point(159, 66)
        Me.nudCashDrawerOnTime.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.nudCashDrawerOnTime.Name = "nudCashDrawerOnTime"
        Me.nudCashDrawerOnTime.Size = New System.Drawing.Size(488, 29)
        Me.nudCashDrawerOnTime.TabIndex = 14
        Me.nudCashDrawerOnTime.Value = New Decimal(New Integer() {42, 0, 0, 0})
        '
        'nudCashDrawerOffTime
        '
        Me.nudCashDrawerOffTime.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudCashDrawerOffTime.Location = New System.Drawing.Point(159, 101)
        Me.nudCashDrawerOffTime.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.nudCashDrawerOffTime.Name = "nudCashDrawerOffTime"
        Me.nudCashDrawerOffTime.Size = New System.Drawing.Size(488, 29)
        Me.nudCashDrawerOffTime.TabIndex = 16
        Me.nudCashDrawerOffTime.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 138)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 24)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = "Pin:"
        '
        'cmbCashDrawerPin
        '
        Me.cmbCashDrawerPin.FormattingEnabled = True
        Me.cmbCashDrawerPin.Items.AddRange(New Object() {"Pin 2", "Pin 5"})
        Me.cmbCashDrawerPin.Location = New System.Drawing.Point(159, 136)
        Me.cmbCashDrawerPin.Name = "cmbCashDrawerPin"
        Me.cmbCashDrawerPin.Size = New System.Drawing.Size(488, 32)
        Me.cmbCashDrawerPin.TabIndex = 20
        '
        'cmbCommMethod
        '
        Me.cmbCommMethod.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbCommMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCommMethod.FormattingEnabled = True
        Me.cmbCommMethod.Location = New System.Drawing.Point(159, 28)
        Me.cmbCommMethod.Name = "cmbCommMethod"
        Me.cmbCommMethod.Size = New System.Drawing.Size(488, 32)
        Me.cmbCommMethod.TabIndex = 22
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.TableLayoutPanel1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(653, 178)
        Me.GroupBox1.TabIndex = 23
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Port Settings"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Label6, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.lblPrinterComPortLabel, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblPrinterStopBitsLabel, 2, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lblPrinterDataBitsLabel, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lblPrinterParityLabel, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblPrinterBaudLabel, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.cmbCashDrawerComPort, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.chkCashDrawerXonXoff, 3, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.chkCashDrawerDsrDtr, 2, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.chkCashDrawerRtsCts, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.cmbCashDrawerBaud, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.cmbCashDrawerParity, 3, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.cmbCashDrawerDataBits, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.cmbCashDrawerStopBits, 3, 2)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 25)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 4
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(647, 150)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Label6
        '
        Me.Label6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label6.Location = New System.Drawing.Point(3, 111)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(155, 39)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Handshaking:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblPrinterComPortLabel
        '
        Me.lblPrinterComPortLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPrinterComPortLabel.Location = New System.Drawing.Point(3, 0)
        Me.lblPrinterComPortLabel.Name = "lblPrinterComPortLabel"
        Me.lblPrinterComPortLabel.Size = New System.Drawing.Size(155, 37)
        Me.lblPrinterComPortLabel.TabIndex = 0
        Me.lblPrinterComPortLabel.Text = "Serial Port:"
        Me.lblPrinterComPortLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblPrinterStopBitsLabel
        '
        Me.lblPrinterStopBitsLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPrinterStopBitsLabel.Location = New System.Drawing.Point(325, 74)
        Me.lblPrinterStopBitsLabel.Name = "lblPrinterStopBitsLabel"
        Me.lblPrinterStopBitsLabel.Size = New System.Drawing.Size(155, 37)
        Me.lblPrinterStopBitsLabel.TabIndex = 8
        Me.lblPrinterStopBitsLabel.Text = "Stop Bits:"
        Me.lblPrinterStopBitsLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblPrinterDataBitsLabel
        '
        Me.lblPrinterDataBitsLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPrinterDataBitsLabel.Location = New System.Drawing.Point(3, 74)
        Me.lblPrinterDataBitsLabel.Name = "lblPrinterDataBitsLabel"
        Me.lblPrinterDataBitsLabel.Size = New System.Drawing.Size(155, 37)
        Me.lblPrinterDataBitsLabel.TabIndex = 6
        Me.lblPrinterDataBitsLabel.Text = "Data Bits:"
        Me.lblPrinterDataBitsLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblPrinterParityLabel
        '
        Me.lblPrinterParityLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPrinterParityLabel.Location = New System.Drawing.Point(325, 37)
        Me.lblPrinterParityLabel.Name = "lblPrinterParityLabel"
        Me.lblPrinterParityLabel.Size = New System.Drawing.Size(155, 37)
        Me.lblPrinterParityLabel.TabIndex = 4
        Me.lblPrinterParityLabel.Text = "Parity:"
        Me.lblPrinterParityLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblPrinterBaudLabel
        '
        Me.lblPrinterBaudLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPrinterBaudLabel.Location = New System.Drawing.Point(3, 37)
        Me.lblPrinterBaudLabel.Name = "lblPrinterBaudLabel"
        Me.lblPrinterBaudLabel.Size = New System.Drawing.Size(155, 37)
        Me.lblPrinterBaudLabel.TabIndex = 2
        Me.lblPrinterBaudLabel.Text = "BAUD Rate:"
        Me.lblPrinterBaudLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.cmbCommMethod)
        Me.GroupBox2.Controls.Add(Me.cmbCashDrawerPin)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.nudCashDrawerOffTime)
        Me.GroupBox2.Controls.Add(Me.nudCashDrawerOnTime)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 196)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(653, 175)
        Me.GroupBox2.TabIndex = 24
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Device Settings"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 31)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(140, 24)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Comm Method:"
        '
        'frmConfigCashDrawerSerial
        '
        Me.AcceptButton = Me.butOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.butCancel
        Me.ClientSize = New System.Drawing.Size(677, 429)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butOK)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfigCashDrawerSerial"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Cash Drawer Configuration"
        CType(Me.nudCashDrawerOnTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudCashDrawerOffTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents butOK As Button
    Friend WithEvents butCancel As Button
    Friend WithEvents chkCashDrawerXonXoff As CheckBox
    Friend WithEvents chkCashDrawerDsrDtr As CheckBox
    Friend WithEvents chkCashDrawerRtsCts As CheckBox
    Friend WithEvents cmbCashDrawerStopBits As ComboBox
    Friend WithEvents cmbCashDrawerDataBits As ComboBox
    Friend WithEvents cmbCashDrawerParity As ComboBox
    Friend WithEvents cmbCashDrawerBaud As ComboBox
    Friend WithEvents cmbCashDrawerComPort As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents nudCashDrawerOnTime As NumericUpDown
    Friend WithEvents nudCashDrawerOffTime As NumericUpDown
    Friend WithEvents Label3 As Label
    Friend WithEvents cmbCashDrawerPin As ComboBox
    Friend WithEvents cmbCommMethod As ComboBox
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents Label6 As Label
    Friend WithEvents lblPrinterComPortLabel As Label
    Friend WithEvents lblPrinterStopBitsLabel As Label
    Friend WithEvents lblPrinterDataBitsLabel As Label
    Friend WithEvents lblPrinterParityLabel As Label
    Friend WithEvents lblPrinterBaudLabel As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label7 As Label
End Class

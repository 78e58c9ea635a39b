<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigPrinterSerial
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfigPrinterSerial))
        Me.butOK = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.chkPrinterXonXoff = New System.Windows.Forms.CheckBox()
        Me.chkPrinterDsrDtr = New System.Windows.Forms.CheckBox()
        Me.chkPrinterRtsCts = New System.Windows.Forms.CheckBox()
        Me.lblPrinterStopBitsLabel = New System.Windows.Forms.Label()
        Me.cmbPrinterStopBits = New System.Windows.Forms.ComboBox()
        Me.lblPrinterDataBitsLabel = New System.Windows.Forms.Label()
        Me.cmbPrinterDataBits = New System.Windows.Forms.ComboBox()
        Me.lblPrinterParityLabel = New System.Windows.Forms.Label()
        Me.cmbPrinterParity = New System.Windows.Forms.ComboBox()
        Me.lblPrinterBaudLabel = New System.Windows.Forms.Label()
        Me.cmbPrinterBaud = New System.Windows.Forms.ComboBox()
        Me.lblPrinterComPortLabel = New System.Windows.Forms.Label()
        Me.cmbPrinterComPort = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.nudPrinterWidth = New System.Windows.Forms.NumericUpDown()
        Me.nudPrinterCutDots = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbLanguage = New System.Windows.Forms.ComboBox()
        Me.nudWidthPixels = New System.Windows.Forms.NumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmbCommMethod = New System.Windows.Forms.ComboBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        CType(Me.nudPrinterWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudPrinterCutDots, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudWidthPixels, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'butOK
        '
        Me.butOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butOK.Location = New System.Drawing.Point(383, 412)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(138, 40)
        Me.butOK.TabIndex = 2
        Me.butOK.Text = "&OK"
        Me.butOK.UseVisualStyleBackColor = True
        '
        'butCancel
        '
        Me.butCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Location = New System.Drawing.Point(527, 412)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(138, 40)
        Me.butCancel.TabIndex = 3
        Me.butCancel.Text = "&Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'chkPrinterXonXoff
        '
        Me.chkPrinterXonXoff.AutoSize = True
        Me.chkPrinterXonXoff.Location = New System.Drawing.Point(486, 114)
        Me.chkPrinterXonXoff.Name = "chkPrinterXonXoff"
        Me.chkPrinterXonXoff.Size = New System.Drawing.Size(103, 28)
        Me.chkPrinterXonXoff.TabIndex = 13
        Me.chkPrinterXonXoff.Text = "Xon/Xoff"
        Me.chkPrinterXonXoff.UseVisualStyleBackColor = True
        '
        'chkPrinterDsrDtr
        '
        Me.chkPrinterDsrDtr.AutoSize = True
        Me.chkPrinterDsrDtr.Location = New System.Drawing.Point(325, 114)
        Me.chkPrinterDsrDtr.Name = "chkPrinterDsrDtr"
        Me.chkPrinterDsrDtr.Size = New System.Drawing.Size(110, 28)
        Me.chkPrinterDsrDtr.TabIndex = 12
        Me.chkPrinterDsrDtr.Text = "DSR/DTR"
        Me.chkPrinterDsrDtr.UseVisualStyleBackColor = True
        '
        'chkPrinterRtsCts
        '
        Me.chkPrinterRtsCts.AutoSize = True
        Me.chkPrinterRtsCts.Location = New System.Drawing.Point(164, 114)
        Me.chkPrinterRtsCts.Name = "chkPrinterRtsCts"
        Me.chkPrinterRtsCts.Size = New System.Drawing.Size(108, 28)
        Me.chkPrinterRtsCts.TabIndex = 11
        Me.chkPrinterRtsCts.Text = "RTS/CTS"
        Me.chkPrinterRtsCts.UseVisualStyleBackColor = True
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
        'cmbPrinterStopBits
        '
        Me.cmbPrinterStopBits.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbPrinterStopBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPrinterStopBits.FormattingEnabled = True
        Me.cmbPrinterStopBits.Items.AddRange(New Object() {"None", "One", "OnePointFive", "Two"})
        Me.cmbPrinterStopBits.Location = New System.Drawing.Point(486, 77)
        Me.cmbPrinterStopBits.Name = "cmbPrinterStopBits"
        Me.cmbPrinterStopBits.Size = New System.Drawing.Size(158, 32)
        Me.cmbPrinterStopBits.TabIndex = 9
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
        'cmbPrinterDataBits
        '
        Me.cmbPrinterDataBits.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbPrinterDataBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPrinterDataBits.FormattingEnabled = True
        Me.cmbPrinterDataBits.Items.AddRange(New Object() {"5", "6", "7", "8"})
        Me.cmbPrinterDataBits.Location = New System.Drawing.Point(164, 77)
        Me.cmbPrinterDataBits.Name = "cmbPrinterDataBits"
        Me.cmbPrinterDataBits.Size = New System.Drawing.Size(155, 32)
        Me.cmbPrinterDataBits.TabIndex = 7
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
        'cmbPrinterParity
        '
        Me.cmbPrinterParity.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbPrinterParity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPrinterParity.FormattingEnabled = True
        Me.cmbPrinterParity.Items.AddRange(New Object() {"None", "Odd", "Even", "Mark", "Space"})
        Me.cmbPrinterParity.Location = New System.Drawing.Point(486, 40)
        Me.cmbPrinterParity.Name = "cmbPrinterParity"
        Me.cmbPrinterParity.Size = New System.Drawing.Size(158, 32)
        Me.cmbPrinterParity.TabIndex = 5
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
        'cmbPrinterBaud
        '
        Me.cmbPrinterBaud.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbPrinterBaud.FormattingEnabled = True
        Me.cmbPrinterBaud.Items.AddRange(New Object() {"110", "300", "600", "1200", "2400", "4800", "9600", "14400", "19200", "28800", "38400", "56000", "57600", "115200"})
        Me.cmbPrinterBaud.Location = New System.Drawing.Point(164, 40)
        Me.cmbPrinterBaud.Name = "cmbPrinterBaud"
        Me.cmbPrinterBaud.Size = New System.Drawing.Size(155, 32)
        Me.cmbPrinterBaud.TabIndex = 3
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
        'cmbPrinterComPort
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.cmbPrinterComPort, 3)
        Me.cmbPrinterComPort.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbPrinterComPort.FormattingEnabled = True
        Me.cmbPrinterComPort.Location = New System.Drawing.Point(164, 3)
        Me.cmbPrinterComPort.Name = "cmbPrinterComPort"
        Me.cmbPrinterComPort.Size = New System.Drawing.Size(480, 32)
        Me.cmbPrinterComPort.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 68)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(129, 24)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Width (Chars):"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 138)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(147, 24)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Cut Feed (Dots):"
        '
        'nudPrinterWidth
        '
        Me.nudPrinterWidth.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudPrinterWidth.Location = New System.Drawing.Point(159, 66)
        Me.nudPrinterWidth.Minimum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.nudPrinterWidth.Name = "nudPrinterWidth"
        Me.nudPrinterWidth.Size = New System.Drawing.Size(488, 29)
        Me.nudPrinterWidth.TabIndex = 3
        Me.nudPrinterWidth.Value = New Decimal(New Integer() {42, 0, 0, 0})
        '
        'nudPrinterCutDots
        '
        Me.nudPrinterCutDots.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudPrinterCutDots.Location = New System.Drawing.Point(159, 136)
        Me.nudPrinterCutDots.Maximum = New Decimal(New Integer() {300, 0, 0, 0})
        Me.nudPrinterCutDots.Name = "nudPrinterCutDots"
        Me.nudPrinterCutDots.Size = New System.Drawing.Size(488, 29)
        Me.nudPrinterCutDots.TabIndex = 7
        Me.nudPrinterCutDots.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 174)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(84, 24)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Protocol:"
        '
        'cmbLanguage
        '
        Me.cmbLanguage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLanguage.FormattingEnabled = True
        Me.cmbLanguage.Location = New System.Drawing.Point(159, 171)
        Me.cmbLanguage.Name = "cmbLanguage"
        Me.cmbLanguage.Size = New System.Drawing.Size(488, 32)
        Me.cmbLanguage.TabIndex = 9
        '
        'nudWidthPixels
        '
        Me.nudWidthPixels.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudWidthPixels.Location = New System.Drawing.Point(159, 101)
        Me.nudWidthPixels.Maximum = New Decimal(New Integer() {8000, 0, 0, 0})
        Me.nudWidthPixels.Minimum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.nudWidthPixels.Name = "nudWidthPixels"
        Me.nudWidthPixels.Size = New System.Drawing.Size(488, 29)
        Me.nudWidthPixels.TabIndex = 5
        Me.nudWidthPixels.Value = New Decimal(New Integer() {576, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 103)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(130, 24)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Width (Pixels):"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 31)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(140, 24)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Comm Method:"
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
        Me.cmbCommMethod.TabIndex = 1
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.TableLayoutPanel1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(653, 178)
        Me.GroupBox1.TabIndex = 0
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
        Me.TableLayoutPanel1.Controls.Add(Me.cmbPrinterStopBits, 3, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.cmbPrinterDataBits, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.cmbPrinterParity, 3, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblPrinterDataBitsLabel, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.cmbPrinterBaud, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblPrinterParityLabel, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.cmbPrinterComPort, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblPrinterBaudLabel, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.chkPrinterRtsCts, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.chkPrinterXonXoff, 3, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.chkPrinterDsrDtr, 2, 3)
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
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.cmbCommMethod)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.nudPrinterWidth)
        Me.GroupBox2.Controls.Add(Me.nudWidthPixels)
        Me.GroupBox2.Controls.Add(Me.nudPrinterCutDots)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.cmbLanguage)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 196)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(653, 210)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Device Settings"
        '
        'frmConfigPrinterSerial
        '
        Me.AcceptButton = Me.butOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.butCancel
        Me.ClientSize = New System.Drawing.Size(677, 464)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butOK)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfigPrinterSerial"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Printer Configuration"
        CType(Me.nudPrinterWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudPrinterCutDots, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudWidthPixels, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents chkPrinterXonXoff As System.Windows.Forms.CheckBox
    Friend WithEvents chkPrinterDsrDtr As System.Windows.Forms.CheckBox
    Friend WithEvents chkPrinterRtsCts As System.Windows.Forms.CheckBox
    Friend WithEvents lblPrinterStopBitsLabel As System.Windows.Forms.Label
    Friend WithEvents cmbPrinterStopBits As System.Windows.Forms.ComboBox
    Friend WithEvents lblPrinterDataBitsLabel As System.Windows.Forms.Label
    Friend WithEvents cmbPrinterDataBits As System.Windows.Forms.ComboBox
    Friend WithEvents lblPrinterParityLabel As System.Windows.Forms.Label
    Friend WithEvents cmbPrinterParity As System.Windows.Forms.ComboBox
    Friend WithEvents lblPrinterBaudLabel As System.Windows.Forms.Label
    Friend WithEvents cmbPrinterBaud As System.Windows.Forms.ComboBox
    Friend WithEvents lblPrinterComPortLabel As System.Windows.Forms.Label
    Friend WithEvents cmbPrinterComPort As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents nudPrinterWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudPrinterCutDots As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmbLanguage As System.Windows.Forms.ComboBox
    Friend WithEvents nudWidthPixels As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmbCommMethod As System.Windows.Forms.ComboBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
End Class

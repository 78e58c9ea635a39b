<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmScannerSimulator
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
		Me.GroupBox1 = New System.Windows.Forms.GroupBox()
		Me.butEan13VarScan = New System.Windows.Forms.Button()
		Me.txtEan13VarPrice = New System.Windows.Forms.TextBox()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.txtEan13VarCode = New System.Windows.Forms.TextBox()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.GroupBox2 = New System.Windows.Forms.GroupBox()
		Me.butRawScan = New System.Windows.Forms.Button()
		Me.txtRaw = New System.Windows.Forms.TextBox()
		Me.GroupBox3 = New System.Windows.Forms.GroupBox()
		Me.butEan128Scan = New System.Windows.Forms.Button()
		Me.cbEan128Serial = New System.Windows.Forms.CheckBox()
		Me.txtEan128Serial = New System.Windows.Forms.TextBox()
		Me.Label8 = New System.Windows.Forms.Label()
		Me.cbEan128Price = New System.Windows.Forms.CheckBox()
		Me.txtEan128Price = New System.Windows.Forms.TextBox()
		Me.Label7 = New System.Windows.Forms.Label()
		Me.cbEan128Weight = New System.Windows.Forms.CheckBox()
		Me.txtEan128Weight = New System.Windows.Forms.TextBox()
		Me.Label6 = New System.Windows.Forms.Label()
		Me.txtEan128Code = New System.Windows.Forms.TextBox()
		Me.Label5 = New System.Windows.Forms.Label()
    Me.GroupBox1.SuspendLayout()
    Me.GroupBox2.SuspendLayout()
    Me.GroupBox3.SuspendLayout()
    Me.SuspendLayout()
    '
    'GroupBox1
    '
    Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.GroupBox1.Controls.Add(Me.butEan13VarScan)
    Me.GroupBox1.Controls.Add(Me.txtEan13VarPrice)
    Me.GroupBox1.Controls.Add(Me.Label2)
    Me.GroupBox1.Controls.Add(Me.txtEan13VarCode)
    Me.GroupBox1.Controls.Add(Me.Label1)
    Me.GroupBox1.Location = New System.Drawing.Point(12, 63)
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.Size = New System.Drawing.Size(354, 58)
    Me.GroupBox1.TabIndex = 0
    Me.GroupBox1.TabStop = False
    Me.GroupBox1.Text = "EAN13 Variable"
    '
    'butEan13VarScan
    '
    Me.butEan13VarScan.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.butEan13VarScan.Location = New System.Drawing.Point(273, 29)
    Me.butEan13VarScan.Name = "butEan13VarScan"
    Me.butEan13VarScan.Size = New System.Drawing.Size(75, 23)
    Me.butEan13VarScan.TabIndex = 4
    Me.butEan13VarScan.Text = "Scan"
    Me.butEan13VarScan.UseVisualStyleBackColor = True
    '
    'txtEan13VarPrice
    '
    Me.txtEan13VarPrice.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtEan13VarPrice.Location = New System.Drawing.Point(167, 32)
    Me.txtEan13VarPrice.Name = "txtEan13VarPrice"
    Me.txtEan13VarPrice.Size = New System.Drawing.Size(100, 20)
    Me.txtEan13VarPrice.TabIndex = 3
    Me.txtEan13VarPrice.Text = "0.00"
    Me.txtEan13VarPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'Label2
    '
    Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Label2.AutoSize = True
    Me.Label2.Location = New System.Drawing.Point(164, 16)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(31, 13)
    Me.Label2.TabIndex = 2
    Me.Label2.Text = "Price"
    '
    'txtEan13VarCode
    '
    Me.txtEan13VarCode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtEan13VarCode.Location = New System.Drawing.Point(6, 32)
    Me.txtEan13VarCode.Name = "txtEan13VarCode"
    Me.txtEan13VarCode.Size = New System.Drawing.Size(155, 20)
    Me.txtEan13VarCode.TabIndex = 1
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Location = New System.Drawing.Point(3, 16)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(83, 13)
    Me.Label1.TabIndex = 0
    Me.Label1.Text = "Code (6-7 digits)"
    '
    'GroupBox2
    '
    Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.GroupBox2.Controls.Add(Me.butRawScan)
    Me.GroupBox2.Controls.Add(Me.txtRaw)
    Me.GroupBox2.Location = New System.Drawing.Point(12, 12)
    Me.GroupBox2.Name = "GroupBox2"
    Me.GroupBox2.Size = New System.Drawing.Size(354, 45)
    Me.GroupBox2.TabIndex = 1
    Me.GroupBox2.TabStop = False
    Me.GroupBox2.Text = "Raw"
    '
    'butRawScan
    '
    Me.butRawScan.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.butRawScan.Location = New System.Drawing.Point(273, 16)
    Me.butRawScan.Name = "butRawScan"
    Me.butRawScan.Size = New System.Drawing.Size(75, 23)
    Me.butRawScan.TabIndex = 4
    Me.butRawScan.Text = "Scan"
    Me.butRawScan.UseVisualStyleBackColor = True
    '
    'txtRaw
    '
    Me.txtRaw.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtRaw.Location = New System.Drawing.Point(6, 19)
    Me.txtRaw.Name = "txtRaw"
    Me.txtRaw.Size = New System.Drawing.Size(261, 20)
    Me.txtRaw.TabIndex = 1
    '
    'GroupBox3
    '
    Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.GroupBox3.Controls.Add(Me.butEan128Scan)
    Me.GroupBox3.Controls.Add(Me.cbEan128Serial)
    Me.GroupBox3.Controls.Add(Me.txtEan128Serial)
    Me.GroupBox3.Controls.Add(Me.Label8)
    Me.GroupBox3.Controls.Add(Me.cbEan128Price)
    Me.GroupBox3.Controls.Add(Me.txtEan128Price)
    Me.GroupBox3.Controls.Add(Me.Label7)
    Me.GroupBox3.Controls.Add(Me.cbEan128Weight)
    Me.GroupBox3.Controls.Add(Me.txtEan128Weight)
    Me.GroupBox3.Controls.Add(Me.Label6)
    Me.GroupBox3.Controls.Add(Me.txtEan128Code)
    Me.GroupBox3.Controls.Add(Me.Label5)
    Me.GroupBox3.Location = New System.Drawing.Point(12, 127)
    Me.GroupBox3.Name = "GroupBox3"
    Me.GroupBox3.Size = New System.Drawing.Size(354, 204)
    Me.GroupBox3.TabIndex = 2
    Me.GroupBox3.TabStop = False
    Me.GroupBox3.Text = "EAN128"
    '
    'butEan128Scan
    '
    Me.butEan128Scan.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.butEan128Scan.Location = New System.Drawing.Point(273, 175)
    Me.butEan128Scan.Name = "butEan128Scan"
    Me.butEan128Scan.Size = New System.Drawing.Size(75, 23)
    Me.butEan128Scan.TabIndex = 13
    Me.butEan128Scan.Text = "Scan"
    Me.butEan128Scan.UseVisualStyleBackColor = True
    '
    'cbEan128Serial
    '
    Me.cbEan128Serial.AutoSize = True
    Me.cbEan128Serial.Location = New System.Drawing.Point(9, 152)
    Me.cbEan128Serial.Name = "cbEan128Serial"
    Me.cbEan128Serial.Size = New System.Drawing.Size(15, 14)
    Me.cbEan128Serial.TabIndex = 12
    Me.cbEan128Serial.UseVisualStyleBackColor = True
    '
    'txtEan128Serial
    '
    Me.txtEan128Serial.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtEan128Serial.Location = New System.Drawing.Point(30, 149)
    Me.txtEan128Serial.Name = "txtEan128Serial"
    Me.txtEan128Serial.Size = New System.Drawing.Size(318, 20)
    Me.txtEan128Serial.TabIndex = 11
    '
    'Label8
    '
    Me.Label8.AutoSize = True
    Me.Label8.Location = New System.Drawing.Point(6, 133)
    Me.Label8.Name = "Label8"
    Me.Label8.Size = New System.Drawing.Size(33, 13)
    Me.Label8.TabIndex = 10
    Me.Label8.Text = "Serial"
    '
    'cbEan128Price
    '
    Me.cbEan128Price.AutoSize = True
    Me.cbEan128Price.Location = New System.Drawing.Point(9, 113)
    Me.cbEan128Price.Name = "cbEan128Price"
    Me.cbEan128Price.Size = New System.Drawing.Size(15, 14)
    Me.cbEan128Price.TabIndex = 9
    Me.cbEan128Price.UseVisualStyleBackColor = True
    '
    'txtEan128Price
    '
    Me.txtEan128Price.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtEan128Price.Location = New System.Drawing.Point(30, 110)
    Me.txtEan128Price.Name = "txtEan128Price"
    Me.txtEan128Price.Size = New System.Drawing.Size(318, 20)
    Me.txtEan128Price.TabIndex = 8
    '
    'Label7
    '
    Me.Label7.AutoSize = True
    Me.Label7.Location = New System.Drawing.Point(6, 94)
    Me.Label7.Name = "Label7"
    Me.Label7.Size = New System.Drawing.Size(31, 13)
    Me.Label7.TabIndex = 7
    Me.Label7.Text = "Price"
    '
    'cbEan128Weight
    '
    Me.cbEan128Weight.AutoSize = True
    Me.cbEan128Weight.Location = New System.Drawing.Point(9, 74)
    Me.cbEan128Weight.Name = "cbEan128Weight"
    Me.cbEan128Weight.Size = New System.Drawing.Size(15, 14)
    Me.cbEan128Weight.TabIndex = 6
    Me.cbEan128Weight.UseVisualStyleBackColor = True
    '
    'txtEan128Weight
    '
    Me.txtEan128Weight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtEan128Weight.Location = New System.Drawing.Point(30, 71)
    Me.txtEan128Weight.Name = "txtEan128Weight"
    Me.txtEan128Weight.Size = New System.Drawing.Size(318, 20)
    Me.txtEan128Weight.TabIndex = 5
    '
    'Label6
    '
    Me.Label6.AutoSize = True
    Me.Label6.Location = New System.Drawing.Point(6, 55)
    Me.Label6.Name = "Label6"
    Me.Label6.Size = New System.Drawing.Size(41, 13)
    Me.Label6.TabIndex = 4
    Me.Label6.Text = "Weight"
    '
    'txtEan128Code
    '
    Me.txtEan128Code.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtEan128Code.Location = New System.Drawing.Point(6, 32)
    Me.txtEan128Code.Name = "txtEan128Code"
    Me.txtEan128Code.Size = New System.Drawing.Size(342, 20)
    Me.txtEan128Code.TabIndex = 3
    '
    'Label5
    '
    Me.Label5.AutoSize = True
    Me.Label5.Location = New System.Drawing.Point(6, 16)
    Me.Label5.Name = "Label5"
    Me.Label5.Size = New System.Drawing.Size(95, 13)
    Me.Label5.TabIndex = 2
    Me.Label5.Text = "Code (12-14 digits)"
    '
    'frmScannerSimulator
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(378, 343)
    Me.Controls.Add(Me.GroupBox3)
    Me.Controls.Add(Me.GroupBox2)
    Me.Controls.Add(Me.GroupBox1)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmScannerSimulator"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
    Me.Text = "Scanner Simulator"
    Me.TopMost = True
    Me.GroupBox1.ResumeLayout(False)
    Me.GroupBox1.PerformLayout()
    Me.GroupBox2.ResumeLayout(False)
    Me.GroupBox2.PerformLayout()
    Me.GroupBox3.ResumeLayout(False)
    Me.GroupBox3.PerformLayout()
    Me.ResumeLayout(False)

  End Sub
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents butEan13VarScan As System.Windows.Forms.Button
	Friend WithEvents txtEan13VarPrice As System.Windows.Forms.TextBox
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents txtEan13VarCode As System.Windows.Forms.TextBox
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents butRawScan As System.Windows.Forms.Button
	Friend WithEvents txtRaw As System.Windows.Forms.TextBox
	Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
	Friend WithEvents txtEan128Code As System.Windows.Forms.TextBox
	Friend WithEvents Label5 As System.Windows.Forms.Label
  Friend WithEvents cbEan128Price As System.Windows.Forms.CheckBox
  Friend WithEvents txtEan128Price As System.Windows.Forms.TextBox
  Friend WithEvents Label7 As System.Windows.Forms.Label
  Friend WithEvents cbEan128Weight As System.Windows.Forms.CheckBox
  Friend WithEvents txtEan128Weight As System.Windows.Forms.TextBox
  Friend WithEvents Label6 As System.Windows.Forms.Label
  Friend WithEvents cbEan128Serial As System.Windows.Forms.CheckBox
  Friend WithEvents txtEan128Serial As System.Windows.Forms.TextBox
  Friend WithEvents Label8 As System.Windows.Forms.Label
  Friend WithEvents butEan128Scan As Button
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigPrinterEvvazoRM5800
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfigPrinterEvvazoRM5800))
        Me.butOK = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.lblComPortLabel = New System.Windows.Forms.Label()
        Me.cmbComPort = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.nudLeftMarginPixels = New System.Windows.Forms.NumericUpDown()
        Me.nudRightMarginPixels = New System.Windows.Forms.NumericUpDown()
        Me.nudCutDots = New System.Windows.Forms.NumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.chkIgnorePaperType = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkEnableCutter = New System.Windows.Forms.CheckBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmbFontSize = New System.Windows.Forms.ComboBox()
        Me.nudWidthPixels = New System.Windows.Forms.NumericUpDown()
        CType(Me.nudLeftMarginPixels, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudRightMarginPixels, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudCutDots, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudWidthPixels, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'butOK
        '
        Me.butOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butOK.Location = New System.Drawing.Point(383, 282)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(138, 40)
        Me.butOK.TabIndex = 16
        Me.butOK.Text = "&OK"
        Me.butOK.UseVisualStyleBackColor = True
        '
        'butCancel
        '
        Me.butCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Location = New System.Drawing.Point(527, 282)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(138, 40)
        Me.butCancel.TabIndex = 17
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
        Me.cmbComPort.Location = New System.Drawing.Point(193, 12)
        Me.cmbComPort.Name = "cmbComPort"
        Me.cmbComPort.Size = New System.Drawing.Size(472, 32)
        Me.cmbComPort.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 122)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(159, 24)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Left Margin (dots):"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 52)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(145, 24)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Cut Feed (dots):"
        '
        'nudLeftMarginPixels
        '
        Me.nudLeftMarginPixels.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudLeftMarginPixels.Location = New System.Drawing.Point(193, 120)
        Me.nudLeftMarginPixels.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nudLeftMarginPixels.Name = "nudLeftMarginPixels"
        Me.nudLeftMarginPixels.Size = New System.Drawing.Size(472, 29)
        Me.nudLeftMarginPixels.TabIndex = 7
        '
        'nudRightMarginPixels
        '
        Me.nudRightMarginPixels.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudRightMarginPixels.Location = New System.Drawing.Point(193, 155)
        Me.nudRightMarginPixels.Maximum = New Decimal(New Integer() {8000, 0, 0, 0})
        Me.nudRightMarginPixels.Name = "nudRightMarginPixels"
        Me.nudRightMarginPixels.Size = New System.Drawing.Size(472, 29)
        Me.nudRightMarginPixels.TabIndex = 9
        '
        'nudCutDots
        '
        Me.nudCutDots.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudCutDots.Location = New System.Drawing.Point(193, 50)
        Me.nudCutDots.Maximum = New Decimal(New Integer() {300, 0, 0, 0})
        Me.nudCutDots.Name = "nudCutDots"
        Me.nudCutDots.Size = New System.Drawing.Size(472, 29)
        Me.nudCutDots.TabIndex = 3
        Me.nudCutDots.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 157)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(173, 24)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Right Margin (dots):"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 221)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(172, 24)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Ignore Paper Type:"
        '
        'chkIgnorePaperType
        '
        Me.chkIgnorePaperType.AutoSize = True
        Me.chkIgnorePaperType.Location = New System.Drawing.Point(193, 227)
        Me.chkIgnorePaperType.Name = "chkIgnorePaperType"
        Me.chkIgnorePaperType.Size = New System.Drawing.Size(15, 14)
        Me.chkIgnorePaperType.TabIndex = 13
        Me.chkIgnorePaperType.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 192)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(94, 24)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Font Size:"
        '
        'chkEnableCutter
        '
        Me.chkEnableCutter.AutoSize = True
        Me.chkEnableCutter.Location = New System.Drawing.Point(193, 260)
        Me.chkEnableCutter.Name = "chkEnableCutter"
        Me.chkEnableCutter.Size = New System.Drawing.Size(15, 14)
        Me.chkEnableCutter.TabIndex = 15
        Me.chkEnableCutter.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(12, 254)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(129, 24)
        Me.Label10.TabIndex = 14
        Me.Label10.Text = "Enable Cutter:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 88)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(166, 24)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Head Width (dots):"
        '
        'cmbFontSize
        '
        Me.cmbFontSize.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbFontSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFontSize.FormattingEnabled = True
        Me.cmbFontSize.Location = New System.Drawing.Point(193, 189)
        Me.cmbFontSize.Name = "cmbFontSize"
        Me.cmbFontSize.Size = New System.Drawing.Size(472, 32)
        Me.cmbFontSize.TabIndex = 11
        '
        'nudWidthPixels
        '
        Me.nudWidthPixels.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudWidthPixels.Location = New System.Drawing.Point(193, 85)
        Me.nudWidthPixels.Maximum = New Decimal(New Integer() {8000, 0, 0, 0})
        Me.nudWidthPixels.Minimum = New Decimal(New Integer() {32, 0, 0, 0})
        Me.nudWidthPixels.Name = "nudWidthPixels"
        Me.nudWidthPixels.Size = New System.Drawing.Size(472, 29)
        Me.nudWidthPixels.TabIndex = 5
        Me.nudWidthPixels.Value = New Decimal(New Integer() {576, 0, 0, 0})
        '
        'frmConfigPrinterEvvazoRM5800
        '
        Me.AcceptButton = Me.butOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.butCancel
        Me.ClientSize = New System.Drawing.Size(677, 334)
        Me.Controls.Add(Me.nudWidthPixels)
        Me.Controls.Add(Me.cmbFontSize)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.chkEnableCutter)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.chkIgnorePaperType)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.nudLeftMarginPixels)
        Me.Controls.Add(Me.nudRightMarginPixels)
        Me.Controls.Add(Me.nudCutDots)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblComPortLabel)
        Me.Controls.Add(Me.cmbComPort)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butOK)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfigPrinterEvvazoRM5800"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Evvazo RM5800 Printer Configuration"
        CType(Me.nudLeftMarginPixels, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudRightMarginPixels, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudCutDots, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudWidthPixels, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents lblComPortLabel As System.Windows.Forms.Label
    Friend WithEvents cmbComPort As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents nudLeftMarginPixels As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudRightMarginPixels As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudCutDots As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents chkIgnorePaperType As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkEnableCutter As System.Windows.Forms.CheckBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmbFontSize As System.Windows.Forms.ComboBox
    Friend WithEvents nudWidthPixels As System.Windows.Forms.NumericUpDown
End Class

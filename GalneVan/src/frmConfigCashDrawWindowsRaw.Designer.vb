<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigCashDrawWindowsRaw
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfigCashDrawWindowsRaw))
        Me.butOK = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.lblPrinterComPortLabel = New System.Windows.Forms.Label()
        Me.cmbPrinterName = New System.Windows.Forms.ComboBox()
        Me.cmbCashDrawerPin = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.nudCashDrawerOffTime = New System.Windows.Forms.NumericUpDown()
        Me.nudCashDrawerOnTime = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        CType(Me.nudCashDrawerOffTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudCashDrawerOnTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'butOK
        '
        Me.butOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butOK.Location = New System.Drawing.Point(383, 163)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(138, 40)
        Me.butOK.TabIndex = 6
        Me.butOK.Text = "&OK"
        Me.butOK.UseVisualStyleBackColor = True
        '
        'butCancel
        '
        Me.butCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Location = New System.Drawing.Point(527, 163)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(138, 40)
        Me.butCancel.TabIndex = 7
        Me.butCancel.Text = "&Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'lblPrinterComPortLabel
        '
        Me.lblPrinterComPortLabel.AutoSize = True
        Me.lblPrinterComPortLabel.Location = New System.Drawing.Point(12, 15)
        Me.lblPrinterComPortLabel.Name = "lblPrinterComPortLabel"
        Me.lblPrinterComPortLabel.Size = New System.Drawing.Size(125, 24)
        Me.lblPrinterComPortLabel.TabIndex = 0
        Me.lblPrinterComPortLabel.Text = "Printer Name:"
        '
        'cmbPrinterName
        '
        Me.cmbPrinterName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbPrinterName.FormattingEnabled = True
        Me.cmbPrinterName.Location = New System.Drawing.Point(170, 12)
        Me.cmbPrinterName.Name = "cmbPrinterName"
        Me.cmbPrinterName.Size = New System.Drawing.Size(495, 32)
        Me.cmbPrinterName.TabIndex = 1
        '
        'cmbCashDrawerPin
        '
        Me.cmbCashDrawerPin.FormattingEnabled = True
        Me.cmbCashDrawerPin.Items.AddRange(New Object() {"Pin 2", "Pin 5"})
        Me.cmbCashDrawerPin.Location = New System.Drawing.Point(170, 50)
        Me.cmbCashDrawerPin.Name = "cmbCashDrawerPin"
        Me.cmbCashDrawerPin.Size = New System.Drawing.Size(495, 32)
        Me.cmbCashDrawerPin.TabIndex = 26
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 53)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 24)
        Me.Label3.TabIndex = 25
        Me.Label3.Text = "Pin:"
        '
        'nudCashDrawerOffTime
        '
        Me.nudCashDrawerOffTime.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudCashDrawerOffTime.Location = New System.Drawing.Point(170, 123)
        Me.nudCashDrawerOffTime.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.nudCashDrawerOffTime.Name = "nudCashDrawerOffTime"
        Me.nudCashDrawerOffTime.Size = New System.Drawing.Size(495, 29)
        Me.nudCashDrawerOffTime.TabIndex = 24
        Me.nudCashDrawerOffTime.Value = New Decimal(New Integer() {500, 0, 0, 0})
        '
        'nudCashDrawerOnTime
        '
        Me.nudCashDrawerOnTime.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudCashDrawerOnTime.Location = New System.Drawing.Point(170, 88)
        Me.nudCashDrawerOnTime.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.nudCashDrawerOnTime.Name = "nudCashDrawerOnTime"
        Me.nudCashDrawerOnTime.Size = New System.Drawing.Size(495, 29)
        Me.nudCashDrawerOnTime.TabIndex = 22
        Me.nudCashDrawerOnTime.Value = New Decimal(New Integer() {500, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 125)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(129, 24)
        Me.Label2.TabIndex = 23
        Me.Label2.Text = "Off-Time (ms):"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 90)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(132, 24)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "On-Time (ms):"
        '
        'frmConfigCashDrawWindowsRaw
        '
        Me.AcceptButton = Me.butOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.butCancel
        Me.ClientSize = New System.Drawing.Size(677, 215)
        Me.Controls.Add(Me.cmbCashDrawerPin)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.nudCashDrawerOffTime)
        Me.Controls.Add(Me.nudCashDrawerOnTime)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblPrinterComPortLabel)
        Me.Controls.Add(Me.cmbPrinterName)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butOK)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfigCashDrawWindowsRaw"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Cash Drawer Configuration"
        CType(Me.nudCashDrawerOffTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudCashDrawerOnTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents butOK As Button
    Friend WithEvents butCancel As Button
    Friend WithEvents lblPrinterComPortLabel As Label
    Friend WithEvents cmbPrinterName As ComboBox
    Friend WithEvents cmbCashDrawerPin As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents nudCashDrawerOffTime As NumericUpDown
    Friend WithEvents nudCashDrawerOnTime As NumericUpDown
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
End Class

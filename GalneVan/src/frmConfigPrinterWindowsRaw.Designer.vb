<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigPrinterWindowsRaw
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfigPrinterWindowsRaw))
        Me.butOK = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.lblPrinterComPortLabel = New System.Windows.Forms.Label()
        Me.cmbPrinterName = New System.Windows.Forms.ComboBox()
        Me.nudPrinterCutDots = New System.Windows.Forms.NumericUpDown()
        Me.nudPrinterWidth = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbLanguage = New System.Windows.Forms.ComboBox()
        Me.chkPrintAsBitmap = New System.Windows.Forms.CheckBox()
        Me.Label10 = New System.Windows.Forms.Label()
        CType(Me.nudPrinterCutDots, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudPrinterWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'butOK
        '
        Me.butOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butOK.Location = New System.Drawing.Point(383, 189)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(138, 40)
        Me.butOK.TabIndex = 8
        Me.butOK.Text = "&OK"
        Me.butOK.UseVisualStyleBackColor = True
        '
        'butCancel
        '
        Me.butCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Location = New System.Drawing.Point(527, 189)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(138, 40)
        Me.butCancel.TabIndex = 9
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
        'nudPrinterCutDots
        '
        Me.nudPrinterCutDots.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudPrinterCutDots.Location = New System.Drawing.Point(170, 85)
        Me.nudPrinterCutDots.Maximum = New Decimal(New Integer() {300, 0, 0, 0})
        Me.nudPrinterCutDots.Name = "nudPrinterCutDots"
        Me.nudPrinterCutDots.Size = New System.Drawing.Size(495, 29)
        Me.nudPrinterCutDots.TabIndex = 5
        Me.nudPrinterCutDots.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'nudPrinterWidth
        '
        Me.nudPrinterWidth.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudPrinterWidth.Location = New System.Drawing.Point(170, 50)
        Me.nudPrinterWidth.Minimum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.nudPrinterWidth.Name = "nudPrinterWidth"
        Me.nudPrinterWidth.Size = New System.Drawing.Size(495, 29)
        Me.nudPrinterWidth.TabIndex = 3
        Me.nudPrinterWidth.Value = New Decimal(New Integer() {42, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 87)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(147, 24)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Cut Feed (Dots):"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 52)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(129, 24)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Width (Chars):"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 123)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(84, 24)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Protocol:"
        '
        'cmbLanguage
        '
        Me.cmbLanguage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLanguage.FormattingEnabled = True
        Me.cmbLanguage.Location = New System.Drawing.Point(170, 120)
        Me.cmbLanguage.Name = "cmbLanguage"
        Me.cmbLanguage.Size = New System.Drawing.Size(495, 32)
        Me.cmbLanguage.TabIndex = 7
        '
        'chkPrintAsBitmap
        '
        Me.chkPrintAsBitmap.AutoSize = True
        Me.chkPrintAsBitmap.Location = New System.Drawing.Point(170, 165)
        Me.chkPrintAsBitmap.Name = "chkPrintAsBitmap"
        Me.chkPrintAsBitmap.Size = New System.Drawing.Size(15, 14)
        Me.chkPrintAsBitmap.TabIndex = 25
        Me.chkPrintAsBitmap.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(12, 159)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(126, 24)
        Me.Label10.TabIndex = 24
        Me.Label10.Text = "Bitmap Mode:"
        '
        'frmConfigPrinterWindowsRaw
        '
        Me.AcceptButton = Me.butOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.butCancel
        Me.ClientSize = New System.Drawing.Size(677, 241)
        Me.Controls.Add(Me.chkPrintAsBitmap)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmbLanguage)
        Me.Controls.Add(Me.nudPrinterCutDots)
        Me.Controls.Add(Me.nudPrinterWidth)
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
        Me.Name = "frmConfigPrinterWindowsRaw"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Printer Configuration"
        CType(Me.nudPrinterCutDots, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudPrinterWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents lblPrinterComPortLabel As System.Windows.Forms.Label
    Friend WithEvents cmbPrinterName As System.Windows.Forms.ComboBox
    Friend WithEvents nudPrinterCutDots As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudPrinterWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmbLanguage As System.Windows.Forms.ComboBox
    Friend WithEvents chkPrintAsBitmap As System.Windows.Forms.CheckBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
End Class

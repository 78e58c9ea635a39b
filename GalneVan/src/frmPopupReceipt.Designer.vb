<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPopupReceipt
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPopupReceipt))
        Me.lblAmount = New System.Windows.Forms.Label()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.butReceipt2Print1 = New System.Windows.Forms.Button()
        Me.butReceipt2Print2 = New System.Windows.Forms.Button()
        Me.butClose = New System.Windows.Forms.Button()
        Me.tlpReceipt2 = New System.Windows.Forms.TableLayoutPanel()
        Me.butReceipt2Print4 = New System.Windows.Forms.Button()
        Me.butReceipt2Print3 = New System.Windows.Forms.Button()
        Me.tlpReceipt1 = New System.Windows.Forms.TableLayoutPanel()
        Me.butReceipt1Print1 = New System.Windows.Forms.Button()
        Me.butReceipt1Print2 = New System.Windows.Forms.Button()
        Me.timTimeout = New System.Windows.Forms.Timer(Me.components)
        Me.butEmail = New System.Windows.Forms.Button()
        Me.tlpReceipt3 = New System.Windows.Forms.TableLayoutPanel()
        Me.tlpReceipt2.SuspendLayout()
        Me.tlpReceipt1.SuspendLayout()
        Me.tlpReceipt3.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblAmount
        '
        Me.lblAmount.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblAmount.BackColor = System.Drawing.Color.Transparent
        Me.lblAmount.Font = New System.Drawing.Font("Microsoft Sans Serif", 48.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAmount.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblAmount.Location = New System.Drawing.Point(12, 73)
        Me.lblAmount.Name = "lblAmount"
        Me.lblAmount.Size = New System.Drawing.Size(510, 78)
        Me.lblAmount.TabIndex = 3
        Me.lblAmount.Text = "$1,234.56"
        Me.lblAmount.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTitle
        '
        Me.lblTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 36.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(12, 9)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(510, 64)
        Me.lblTitle.TabIndex = 2
        Me.lblTitle.Text = "Cash Out"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'butReceipt2Print1
        '
        Me.butReceipt2Print1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butReceipt2Print1.Location = New System.Drawing.Point(0, 0)
        Me.butReceipt2Print1.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.butReceipt2Print1.Name = "butReceipt2Print1"
        Me.butReceipt2Print1.Size = New System.Drawing.Size(252, 65)
        Me.butReceipt2Print1.TabIndex = 4
        Me.butReceipt2Print1.Text = "Cust Receipt Printer 1"
        Me.butReceipt2Print1.UseVisualStyleBackColor = True
        '
        'butReceipt2Print2
        '
        Me.butReceipt2Print2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butReceipt2Print2.Location = New System.Drawing.Point(258, 0)
        Me.butReceipt2Print2.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.butReceipt2Print2.Name = "butReceipt2Print2"
        Me.butReceipt2Print2.Size = New System.Drawing.Size(252, 65)
        Me.butReceipt2Print2.TabIndex = 5
        Me.butReceipt2Print2.Text = "Cust Receipt Printer 2"
        Me.butReceipt2Print2.UseVisualStyleBackColor = True
        '
        'butClose
        '
        Me.butClose.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butClose.Location = New System.Drawing.Point(12, 434)
        Me.butClose.Name = "butClose"
        Me.butClose.Size = New System.Drawing.Size(510, 100)
        Me.butClose.TabIndex = 6
        Me.butClose.Text = "Close"
        Me.butClose.UseVisualStyleBackColor = True
        '
        'tlpReceipt2
        '
        Me.tlpReceipt2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpReceipt2.ColumnCount = 2
        Me.tlpReceipt2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpReceipt2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpReceipt2.Controls.Add(Me.butReceipt2Print1, 0, 0)
        Me.tlpReceipt2.Controls.Add(Me.butReceipt2Print2, 1, 0)
        Me.tlpReceipt2.Location = New System.Drawing.Point(12, 225)
        Me.tlpReceipt2.Name = "tlpReceipt2"
        Me.tlpReceipt2.RowCount = 1
        Me.tlpReceipt2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpReceipt2.Size = New System.Drawing.Size(510, 65)
        Me.tlpReceipt2.TabIndex = 7
        '
        'butReceipt2Print4
        '
        Me.butReceipt2Print4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butReceipt2Print4.Location = New System.Drawing.Point(258, 0)
        Me.butReceipt2Print4.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.butReceipt2Print4.Name = "butReceipt2Print4"
        Me.butReceipt2Print4.Size = New System.Drawing.Size(252, 65)
        Me.butReceipt2Print4.TabIndex = 7
        Me.butReceipt2Print4.Text = "Kitchen Docket Printer 2"
        Me.butReceipt2Print4.UseVisualStyleBackColor = True
        '
        'butReceipt2Print3
        '
        Me.butReceipt2Print3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butReceipt2Print3.Location = New System.Drawing.Point(0, 0)
        Me.butReceipt2Print3.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.butReceipt2Print3.Name = "butReceipt2Print3"
        Me.butReceipt2Print3.Size = New System.Drawing.Size(252, 65)
        Me.butReceipt2Print3.TabIndex = 6
        Me.butReceipt2Print3.Text = "Kitchen Docket Printer 1"
        Me.butReceipt2Print3.UseVisualStyleBackColor = True
        '
        'tlpReceipt1
        '
        Me.tlpReceipt1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpReceipt1.ColumnCount = 2
        Me.tlpReceipt1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpReceipt1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpReceipt1.Controls.Add(Me.butReceipt1Print1, 0, 0)
        Me.tlpReceipt1.Controls.Add(Me.butReceipt1Print2, 1, 0)
        Me.tlpReceipt1.Location = New System.Drawing.Point(12, 154)
        Me.tlpReceipt1.Name = "tlpReceipt1"
        Me.tlpReceipt1.RowCount = 1
        Me.tlpReceipt1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpReceipt1.Size = New System.Drawing.Size(510, 65)
        Me.tlpReceipt1.TabIndex = 8
        '
        'butReceipt1Print1
        '
        Me.butReceipt1Print1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butReceipt1Print1.Location = New System.Drawing.Point(0, 0)
        Me.butReceipt1Print1.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.butReceipt1Print1.Name = "butReceipt1Print1"
        Me.butReceipt1Print1.Size = New System.Drawing.Size(252, 65)
        Me.butReceipt1Print1.TabIndex = 4
        Me.butReceipt1Print1.Text = "Print Receipt 1"
        Me.butReceipt1Print1.UseVisualStyleBackColor = True
        '
        'butReceipt1Print2
        '
        Me.butReceipt1Print2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butReceipt1Print2.Location = New System.Drawing.Point(258, 0)
        Me.butReceipt1Print2.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.butReceipt1Print2.Name = "butReceipt1Print2"
        Me.butReceipt1Print2.Size = New System.Drawing.Size(252, 65)
        Me.butReceipt1Print2.TabIndex = 5
        Me.butReceipt1Print2.Text = "Print Receipt 2"
        Me.butReceipt1Print2.UseVisualStyleBackColor = True
        '
        'timTimeout
        '
        '
        'butEmail
        '
        Me.butEmail.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butEmail.Location = New System.Drawing.Point(12, 366)
        Me.butEmail.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.butEmail.Name = "butEmail"
        Me.butEmail.Size = New System.Drawing.Size(510, 65)
        Me.butEmail.TabIndex = 9
        Me.butEmail.Text = "E-Mail Receipt"
        Me.butEmail.UseVisualStyleBackColor = True
        '
        'tlpReceipt3
        '
        Me.tlpReceipt3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpReceipt3.ColumnCount = 2
        Me.tlpReceipt3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpReceipt3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpReceipt3.Controls.Add(Me.butReceipt2Print4, 1, 0)
        Me.tlpReceipt3.Controls.Add(Me.butReceipt2Print3, 0, 0)
        Me.tlpReceipt3.Location = New System.Drawing.Point(12, 296)
        Me.tlpReceipt3.Name = "tlpReceipt3"
        Me.tlpReceipt3.RowCount = 1
        Me.tlpReceipt3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpReceipt3.Size = New System.Drawing.Size(510, 65)
        Me.tlpReceipt3.TabIndex = 10
        '
        'frmPopupReceipt
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(534, 546)
        Me.ControlBox = False
        Me.Controls.Add(Me.tlpReceipt3)
        Me.Controls.Add(Me.butEmail)
        Me.Controls.Add(Me.tlpReceipt1)
        Me.Controls.Add(Me.tlpReceipt2)
        Me.Controls.Add(Me.butClose)
        Me.Controls.Add(Me.lblAmount)
        Me.Controls.Add(Me.lblTitle)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPopupReceipt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Receipt"
        Me.tlpReceipt2.ResumeLayout(False)
        Me.tlpReceipt1.ResumeLayout(False)
        Me.tlpReceipt3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblAmount As System.Windows.Forms.Label
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents butReceipt2Print1 As System.Windows.Forms.Button
    Friend WithEvents butReceipt2Print2 As System.Windows.Forms.Button
    Friend WithEvents butClose As System.Windows.Forms.Button
    Friend WithEvents tlpReceipt2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents butReceipt2Print4 As System.Windows.Forms.Button
    Friend WithEvents butReceipt2Print3 As System.Windows.Forms.Button
    Friend WithEvents tlpReceipt1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents butReceipt1Print1 As System.Windows.Forms.Button
    Friend WithEvents butReceipt1Print2 As System.Windows.Forms.Button
    Friend WithEvents timTimeout As System.Windows.Forms.Timer
    Friend WithEvents butEmail As System.Windows.Forms.Button
    Friend WithEvents tlpReceipt3 As System.Windows.Forms.TableLayoutPanel
End Class

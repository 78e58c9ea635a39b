<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPopupAskPerformEber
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPopupAskPerformEber))
        Me.butYes = New System.Windows.Forms.Button()
        Me.butNo = New System.Windows.Forms.Button()
        Me.lblPrompt = New System.Windows.Forms.Label()
        Me.lblAmount = New System.Windows.Forms.Label()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.pnlAmount = New System.Windows.Forms.Panel()
        Me.pnlAsk = New System.Windows.Forms.Panel()
        Me.pnlAmount.SuspendLayout()
        Me.pnlAsk.SuspendLayout()
        Me.SuspendLayout()
        '
        'butYes
        '
        Me.butYes.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.butYes.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.butYes.Location = New System.Drawing.Point(0, 37)
        Me.butYes.Margin = New System.Windows.Forms.Padding(0, 3, 3, 0)
        Me.butYes.Name = "butYes"
        Me.butYes.Size = New System.Drawing.Size(216, 63)
        Me.butYes.TabIndex = 0
        Me.butYes.Text = "Yes"
        Me.butYes.UseVisualStyleBackColor = True
        '
        'butNo
        '
        Me.butNo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.butNo.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butNo.Location = New System.Drawing.Point(222, 37)
        Me.butNo.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.butNo.Name = "butNo"
        Me.butNo.Size = New System.Drawing.Size(216, 63)
        Me.butNo.TabIndex = 1
        Me.butNo.Text = "No"
        Me.butNo.UseVisualStyleBackColor = True
        '
        'lblPrompt
        '
        Me.lblPrompt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPrompt.Location = New System.Drawing.Point(0, 0)
        Me.lblPrompt.Margin = New System.Windows.Forms.Padding(0)
        Me.lblPrompt.Name = "lblPrompt"
        Me.lblPrompt.Size = New System.Drawing.Size(438, 31)
        Me.lblPrompt.TabIndex = 2
        Me.lblPrompt.Text = "Do you want to issue Eber points?"
        Me.lblPrompt.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblAmount
        '
        Me.lblAmount.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblAmount.BackColor = System.Drawing.Color.Transparent
        Me.lblAmount.Font = New System.Drawing.Font("Microsoft Sans Serif", 48.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAmount.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblAmount.Location = New System.Drawing.Point(5, 62)
        Me.lblAmount.Margin = New System.Windows.Forms.Padding(5, 0, 5, 5)
        Me.lblAmount.Name = "lblAmount"
        Me.lblAmount.Size = New System.Drawing.Size(428, 79)
        Me.lblAmount.TabIndex = 4
        Me.lblAmount.Text = "$1,234.56"
        Me.lblAmount.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblTitle
        '
        Me.lblTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 36.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(5, 5)
        Me.lblTitle.Margin = New System.Windows.Forms.Padding(5, 5, 5, 0)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(428, 57)
        Me.lblTitle.TabIndex = 3
        Me.lblTitle.Text = "Cash Out"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'pnlAmount
        '
        Me.pnlAmount.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlAmount.Controls.Add(Me.lblTitle)
        Me.pnlAmount.Controls.Add(Me.lblAmount)
        Me.pnlAmount.Location = New System.Drawing.Point(12, 12)
        Me.pnlAmount.Name = "pnlAmount"
        Me.pnlAmount.Size = New System.Drawing.Size(438, 146)
        Me.pnlAmount.TabIndex = 5
        '
        'pnlAsk
        '
        Me.pnlAsk.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlAsk.Controls.Add(Me.lblPrompt)
        Me.pnlAsk.Controls.Add(Me.butYes)
        Me.pnlAsk.Controls.Add(Me.butNo)
        Me.pnlAsk.Location = New System.Drawing.Point(12, 164)
        Me.pnlAsk.Name = "pnlAsk"
        Me.pnlAsk.Size = New System.Drawing.Size(438, 100)
        Me.pnlAsk.TabIndex = 6
        '
        'frmPopupAskPerformEber
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(462, 277)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlAsk)
        Me.Controls.Add(Me.pnlAmount)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPopupAskPerformEber"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Eber Points"
        Me.pnlAmount.ResumeLayout(False)
        Me.pnlAsk.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents butYes As Button
    Friend WithEvents butNo As Button
    Friend WithEvents lblPrompt As Label
    Friend WithEvents lblAmount As Label
    Friend WithEvents lblTitle As Label
    Friend WithEvents pnlAmount As Panel
    Friend WithEvents pnlAsk As Panel
End Class

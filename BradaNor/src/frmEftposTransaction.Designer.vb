<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEftposTransaction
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

  Private Sub InitializeComponent()
    Me.lblPrompt = New System.Windows.Forms.Label()
    Me.lblAmount = New System.Windows.Forms.Label()
    Me.txtAmount = New System.Windows.Forms.TextBox()
    Me.lblCashOut = New System.Windows.Forms.Label()
    Me.txtCashOut = New System.Windows.Forms.TextBox()
    Me.lblStatus = New System.Windows.Forms.Label()
    Me.butStart = New System.Windows.Forms.Button()
    Me.butCancel = New System.Windows.Forms.Button()
    Me.SuspendLayout()
    '
    'lblPrompt
    '
    Me.lblPrompt.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Bold)
    Me.lblPrompt.Location = New System.Drawing.Point(12, 9)
    Me.lblPrompt.Name = "lblPrompt"
    Me.lblPrompt.Size = New System.Drawing.Size(406, 40)
    Me.lblPrompt.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'lblAmount / txtAmount
    '
    Me.lblAmount.Location = New System.Drawing.Point(12, 58)
    Me.lblAmount.Name = "lblAmount"
    Me.lblAmount.Size = New System.Drawing.Size(150, 30)
    Me.lblAmount.Text = "Amount:"
    Me.txtAmount.Location = New System.Drawing.Point(168, 55)
    Me.txtAmount.Name = "txtAmount"
    Me.txtAmount.Size = New System.Drawing.Size(250, 29)
    Me.txtAmount.TabIndex = 1
    Me.txtAmount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'lblCashOut / txtCashOut
    '
    Me.lblCashOut.Location = New System.Drawing.Point(12, 96)
    Me.lblCashOut.Name = "lblCashOut"
    Me.lblCashOut.Size = New System.Drawing.Size(150, 30)
    Me.lblCashOut.Text = "Cash out:"
    Me.txtCashOut.Location = New System.Drawing.Point(168, 93)
    Me.txtCashOut.Name = "txtCashOut"
    Me.txtCashOut.Size = New System.Drawing.Size(250, 29)
    Me.txtCashOut.TabIndex = 2
    Me.txtCashOut.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'lblStatus
    '
    Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Bold)
    Me.lblStatus.Location = New System.Drawing.Point(12, 130)
    Me.lblStatus.Name = "lblStatus"
    Me.lblStatus.Size = New System.Drawing.Size(406, 80)
    Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'butStart
    '
    Me.butStart.Location = New System.Drawing.Point(12, 216)
    Me.butStart.Name = "butStart"
    Me.butStart.Size = New System.Drawing.Size(200, 100)
    Me.butStart.TabIndex = 3
    Me.butStart.Text = "&Start"
    Me.butStart.UseVisualStyleBackColor = True
    '
    'butCancel
    '
    Me.butCancel.Location = New System.Drawing.Point(218, 216)
    Me.butCancel.Name = "butCancel"
    Me.butCancel.Size = New System.Drawing.Size(200, 100)
    Me.butCancel.TabIndex = 4
    Me.butCancel.Text = "&Cancel"
    Me.butCancel.UseVisualStyleBackColor = True
    '
    'frmEftposTransaction
    '
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
    Me.ClientSize = New System.Drawing.Size(430, 328)
    Me.ControlBox = False
    Me.Controls.Add(Me.lblPrompt)
    Me.Controls.Add(Me.lblAmount)
    Me.Controls.Add(Me.txtAmount)
    Me.Controls.Add(Me.lblCashOut)
    Me.Controls.Add(Me.txtCashOut)
    Me.Controls.Add(Me.lblStatus)
    Me.Controls.Add(Me.butStart)
    Me.Controls.Add(Me.butCancel)
    Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmEftposTransaction"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "EFTPOS"
    Me.TopMost = True
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Private WithEvents lblPrompt As System.Windows.Forms.Label
  Private WithEvents lblAmount As System.Windows.Forms.Label
  Private WithEvents txtAmount As System.Windows.Forms.TextBox
  Private WithEvents lblCashOut As System.Windows.Forms.Label
  Private WithEvents txtCashOut As System.Windows.Forms.TextBox
  Private WithEvents lblStatus As System.Windows.Forms.Label
  Private WithEvents butStart As System.Windows.Forms.Button
  Private WithEvents butCancel As System.Windows.Forms.Button
End Class

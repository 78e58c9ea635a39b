<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEftposSettle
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
  Private Sub InitializeComponent()
    Me.butStart = New System.Windows.Forms.Button()
    Me.butCancel = New System.Windows.Forms.Button()
    Me.lblStatus = New System.Windows.Forms.Label()
    Me.SuspendLayout()
    '
    'butStart
    '
    Me.butStart.Location = New System.Drawing.Point(12, 119)
    Me.butStart.Name = "butStart"
    Me.butStart.Size = New System.Drawing.Size(200, 100)
    Me.butStart.TabIndex = 14
    Me.butStart.Text = "&Settle"
    Me.butStart.UseVisualStyleBackColor = True
    '
    'butCancel
    '
    Me.butCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.butCancel.Location = New System.Drawing.Point(218, 119)
    Me.butCancel.Name = "butCancel"
    Me.butCancel.Size = New System.Drawing.Size(200, 100)
    Me.butCancel.TabIndex = 17
    Me.butCancel.Text = "&Cancel"
    Me.butCancel.UseVisualStyleBackColor = True
    '
    'lblStatus
    '
    Me.lblStatus.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblStatus.Location = New System.Drawing.Point(12, 9)
    Me.lblStatus.Name = "lblStatus"
    Me.lblStatus.Size = New System.Drawing.Size(406, 107)
    Me.lblStatus.TabIndex = 18
    Me.lblStatus.Text = "Ready to settle"
    Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'frmEftposSettle
    '
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
    Me.ClientSize = New System.Drawing.Size(430, 231)
    Me.ControlBox = False
    Me.Controls.Add(Me.lblStatus)
    Me.Controls.Add(Me.butCancel)
    Me.Controls.Add(Me.butStart)
    Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmEftposSettle"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "EFTPOS Settlement"
    Me.TopMost = True
    Me.ResumeLayout(False)

  End Sub
  Private WithEvents butStart As System.Windows.Forms.Button
  Private WithEvents butCancel As System.Windows.Forms.Button
  Private WithEvents lblStatus As Windows.Forms.Label
End Class

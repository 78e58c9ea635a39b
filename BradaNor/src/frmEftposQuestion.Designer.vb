<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEftposQuestion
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
    Me.lblQuestion = New System.Windows.Forms.Label()
    Me.butResponse1 = New System.Windows.Forms.Button()
    Me.butResponse2 = New System.Windows.Forms.Button()
    Me.butResponse3 = New System.Windows.Forms.Button()
    Me.butResponse4 = New System.Windows.Forms.Button()
    Me.SuspendLayout()
    '
    'lblQuestion
    '
    Me.lblQuestion.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblQuestion.Location = New System.Drawing.Point(12, 9)
    Me.lblQuestion.Name = "lblQuestion"
    Me.lblQuestion.Size = New System.Drawing.Size(418, 42)
    Me.lblQuestion.TabIndex = 6
    Me.lblQuestion.Text = "Ready."
    Me.lblQuestion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'butResponse1
    '
    Me.butResponse1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.butResponse1.Location = New System.Drawing.Point(12, 54)
    Me.butResponse1.Name = "butResponse1"
    Me.butResponse1.Size = New System.Drawing.Size(100, 100)
    Me.butResponse1.TabIndex = 14
    Me.butResponse1.Text = "ANS1"
    Me.butResponse1.UseVisualStyleBackColor = True
    '
    'butResponse2
    '
    Me.butResponse2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.butResponse2.Location = New System.Drawing.Point(118, 54)
    Me.butResponse2.Name = "butResponse2"
    Me.butResponse2.Size = New System.Drawing.Size(100, 100)
    Me.butResponse2.TabIndex = 15
    Me.butResponse2.Text = "ANS2"
    Me.butResponse2.UseVisualStyleBackColor = True
    '
    'butResponse3
    '
    Me.butResponse3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.butResponse3.Location = New System.Drawing.Point(224, 54)
    Me.butResponse3.Name = "butResponse3"
    Me.butResponse3.Size = New System.Drawing.Size(100, 100)
    Me.butResponse3.TabIndex = 16
    Me.butResponse3.Text = "ANS3"
    Me.butResponse3.UseVisualStyleBackColor = True
    '
    'butResponse4
    '
    Me.butResponse4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.butResponse4.Location = New System.Drawing.Point(330, 54)
    Me.butResponse4.Name = "butResponse4"
    Me.butResponse4.Size = New System.Drawing.Size(100, 100)
    Me.butResponse4.TabIndex = 17
    Me.butResponse4.Text = "ANS4"
    Me.butResponse4.UseVisualStyleBackColor = True
    '
    'frmEftposTYROQuestion
    '
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
    Me.ClientSize = New System.Drawing.Size(442, 166)
    Me.ControlBox = False
    Me.Controls.Add(Me.butResponse3)
    Me.Controls.Add(Me.butResponse4)
    Me.Controls.Add(Me.butResponse1)
    Me.Controls.Add(Me.butResponse2)
    Me.Controls.Add(Me.lblQuestion)
    Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmEftposTYROQuestion"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "EFTPOS Question"
    Me.TopMost = True
    Me.ResumeLayout(False)

  End Sub
  Private WithEvents lblQuestion As Windows.Forms.Label
  Private WithEvents butResponse1 As Windows.Forms.Button
  Private WithEvents butResponse2 As Windows.Forms.Button
  Private WithEvents butResponse3 As Windows.Forms.Button
  Private WithEvents butResponse4 As Windows.Forms.Button
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPopupPerformLoyaltyApp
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPopupPerformLoyaltyApp))
        Me.butYes = New System.Windows.Forms.Button()
        Me.butNo = New System.Windows.Forms.Button()
        Me.lblPrompt = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'butYes
        '
        Me.butYes.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.butYes.Location = New System.Drawing.Point(12, 47)
        Me.butYes.Name = "butYes"
        Me.butYes.Size = New System.Drawing.Size(216, 63)
        Me.butYes.TabIndex = 0
        Me.butYes.Text = "Yes"
        Me.butYes.UseVisualStyleBackColor = True
        '
        'butNo
        '
        Me.butNo.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butNo.Location = New System.Drawing.Point(234, 47)
        Me.butNo.Name = "butNo"
        Me.butNo.Size = New System.Drawing.Size(216, 63)
        Me.butNo.TabIndex = 1
        Me.butNo.Text = "No"
        Me.butNo.UseVisualStyleBackColor = True
        '
        'lblPrompt
        '
        Me.lblPrompt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPrompt.Location = New System.Drawing.Point(13, 13)
        Me.lblPrompt.Name = "lblPrompt"
        Me.lblPrompt.Size = New System.Drawing.Size(437, 31)
        Me.lblPrompt.TabIndex = 2
        Me.lblPrompt.Text = "Do you want to give Loyalty app points?"
        Me.lblPrompt.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frmPopupPerformLoyaltyApp
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(462, 122)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblPrompt)
        Me.Controls.Add(Me.butNo)
        Me.Controls.Add(Me.butYes)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPopupPerformLoyaltyApp"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Loyalty app Points"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents butYes As Button
    Friend WithEvents butNo As Button
    Friend WithEvents lblPrompt As Label
End Class

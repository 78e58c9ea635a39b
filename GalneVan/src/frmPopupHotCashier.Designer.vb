<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPopupHotCashier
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPopupHotCashier))
        Me.flpOperators = New System.Windows.Forms.FlowLayoutPanel()
        Me.SuspendLayout()
        '
        'flpOperators
        '
        Me.flpOperators.AutoScroll = True
        Me.flpOperators.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flpOperators.Location = New System.Drawing.Point(0, 0)
        Me.flpOperators.Name = "flpOperators"
        Me.flpOperators.Size = New System.Drawing.Size(846, 225)
        Me.flpOperators.TabIndex = 10
        '
        'frmPopupHotCashier
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(846, 225)
        Me.Controls.Add(Me.flpOperators)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPopupHotCashier"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Hot Cashier"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents flpOperators As System.Windows.Forms.FlowLayoutPanel
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDebugInfo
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
    Private WithEvents txtDebugInfo As System.Windows.Forms.TextBox
    Private WithEvents bitExit As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.bitExit = New System.Windows.Forms.Button()
        Me.txtDebugInfo = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'bitExit
        '
        Me.bitExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bitExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bitExit.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bitExit.Location = New System.Drawing.Point(427, 386)
        Me.bitExit.Name = "bitExit"
        Me.bitExit.Size = New System.Drawing.Size(130, 58)
        Me.bitExit.TabIndex = 2
        Me.bitExit.Text = "&Close"
        Me.bitExit.UseVisualStyleBackColor = True
        '
        'txtDebugInfo
        '
        Me.txtDebugInfo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDebugInfo.Location = New System.Drawing.Point(12, 12)
        Me.txtDebugInfo.Multiline = True
        Me.txtDebugInfo.Name = "txtDebugInfo"
        Me.txtDebugInfo.ReadOnly = True
        Me.txtDebugInfo.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtDebugInfo.Size = New System.Drawing.Size(545, 368)
        Me.txtDebugInfo.TabIndex = 3
        '
        'frmDebugInfo
        '
        Me.AcceptButton = Me.bitExit
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.bitExit
        Me.ClientSize = New System.Drawing.Size(569, 456)
        Me.Controls.Add(Me.txtDebugInfo)
        Me.Controls.Add(Me.bitExit)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDebugInfo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Debug Information"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class

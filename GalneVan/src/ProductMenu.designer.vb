<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProductMenu
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.flpContainer = New System.Windows.Forms.FlowLayoutPanel()
        Me.SuspendLayout()
        '
        'flpContainer
        '
        Me.flpContainer.AutoScroll = True
        Me.flpContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flpContainer.Location = New System.Drawing.Point(0, 0)
        Me.flpContainer.Name = "flpContainer"
        Me.flpContainer.Size = New System.Drawing.Size(476, 449)
        Me.flpContainer.TabIndex = 0
        '
        'ProductMenu
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.flpContainer)
        Me.Name = "ProductMenu"
        Me.Size = New System.Drawing.Size(476, 449)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents flpContainer As System.Windows.Forms.FlowLayoutPanel

End Class

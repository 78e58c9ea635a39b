<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class frmPCEFTPOS
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPCEFTPOS))
        Me.axCsdEft = New AxCSDEFTLib.AxCsdEft()
        CType(Me.axCsdEft, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'axCsdEft
        '
        Me.axCsdEft.Enabled = True
        Me.axCsdEft.Location = New System.Drawing.Point(0, 0)
        Me.axCsdEft.Name = "axCsdEft"
        Me.axCsdEft.OcxState = CType(resources.GetObject("axCsdEft.OcxState"), System.Windows.Forms.AxHost.State)
        Me.axCsdEft.Size = New System.Drawing.Size(32, 32)
        Me.axCsdEft.TabIndex = 13
        '
        'frmPCEFTPOS
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(32, 32)
        Me.ControlBox = False
        Me.Controls.Add(Me.axCsdEft)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPCEFTPOS"
        Me.Text = "PC-EFTPOS Container"
        CType(Me.axCsdEft, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents axCsdEft As AxCSDEFTLib.AxCsdEft

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigBranding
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfigBranding))
        Me.butOK = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.fbdAdvertPath = New System.Windows.Forms.FolderBrowserDialog()
        Me.ofdBarTenderPath = New System.Windows.Forms.OpenFileDialog()
        Me.cbBranding = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'butOK
        '
        Me.butOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butOK.Location = New System.Drawing.Point(131, 52)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(131, 43)
        Me.butOK.TabIndex = 1
        Me.butOK.Text = "&OK"
        Me.butOK.UseVisualStyleBackColor = True
        '
        'butCancel
        '
        Me.butCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Location = New System.Drawing.Point(268, 52)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(131, 43)
        Me.butCancel.TabIndex = 2
        Me.butCancel.Text = "&Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'fbdAdvertPath
        '
        Me.fbdAdvertPath.RootFolder = System.Environment.SpecialFolder.MyComputer
        '
        'ofdBarTenderPath
        '
        Me.ofdBarTenderPath.AddExtension = False
        Me.ofdBarTenderPath.DefaultExt = "exe"
        Me.ofdBarTenderPath.FileName = "bartend.exe"
        Me.ofdBarTenderPath.Filter = "Bartender EXE|bartend.exe|All Executables|*.exe|All Files (*.*)|*.*"
        '
        'cbBranding
        '
        Me.cbBranding.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbBranding.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbBranding.FormattingEnabled = True
        Me.cbBranding.Location = New System.Drawing.Point(12, 12)
        Me.cbBranding.Name = "cbBranding"
        Me.cbBranding.Size = New System.Drawing.Size(387, 32)
        Me.cbBranding.TabIndex = 3
        '
        'frmConfigBranding
        '
        Me.AcceptButton = Me.butOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.butCancel
        Me.ClientSize = New System.Drawing.Size(411, 107)
        Me.Controls.Add(Me.cbBranding)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butOK)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfigBranding"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Branding"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Private WithEvents fbdAdvertPath As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents ofdBarTenderPath As System.Windows.Forms.OpenFileDialog
    Friend WithEvents cbBranding As System.Windows.Forms.ComboBox

End Class

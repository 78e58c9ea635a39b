<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSaleTerminalIdle
    Inherits SaleFormBase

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
        Me.tlpCenter = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlLayout = New System.Windows.Forms.Panel()
        Me.lblInstructions = New System.Windows.Forms.Label()
        Me.butActivate = New System.Windows.Forms.Button()
        Me.tlpCenter.SuspendLayout()
        Me.pnlLayout.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlpCenter
        '
        Me.tlpCenter.ColumnCount = 3
        Me.tlpCenter.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpCenter.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpCenter.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpCenter.Controls.Add(Me.pnlLayout, 1, 1)
        Me.tlpCenter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpCenter.Location = New System.Drawing.Point(0, 0)
        Me.tlpCenter.Name = "tlpCenter"
        Me.tlpCenter.RowCount = 3
        Me.tlpCenter.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpCenter.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpCenter.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpCenter.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpCenter.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpCenter.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpCenter.Size = New System.Drawing.Size(1024, 637)
        Me.tlpCenter.TabIndex = 1
        '
        'pnlLayout
        '
        Me.pnlLayout.AutoSize = True
        Me.pnlLayout.Controls.Add(Me.lblInstructions)
        Me.pnlLayout.Controls.Add(Me.butActivate)
        Me.pnlLayout.Location = New System.Drawing.Point(309, 141)
        Me.pnlLayout.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlLayout.Name = "pnlLayout"
        Me.pnlLayout.Size = New System.Drawing.Size(406, 354)
        Me.pnlLayout.TabIndex = 0
        '
        'lblInstructions
        '
        Me.lblInstructions.Location = New System.Drawing.Point(3, 0)
        Me.lblInstructions.Margin = New System.Windows.Forms.Padding(0)
        Me.lblInstructions.Name = "lblInstructions"
        Me.lblInstructions.Size = New System.Drawing.Size(400, 48)
        Me.lblInstructions.TabIndex = 7
        Me.lblInstructions.Text = "Terminal is not in use." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "To begin, tap 'Activate' button below."
        Me.lblInstructions.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'butActivate
        '
        Me.butActivate.Location = New System.Drawing.Point(3, 51)
        Me.butActivate.Name = "butActivate"
        Me.butActivate.Size = New System.Drawing.Size(400, 300)
        Me.butActivate.TabIndex = 10
        Me.butActivate.Text = "Activate"
        Me.butActivate.UseVisualStyleBackColor = True
        '
        'frmSaleTerminalIdle
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CanScreenLock = False
        Me.ClientSize = New System.Drawing.Size(1024, 637)
        Me.ControlBox = False
        Me.Controls.Add(Me.tlpCenter)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSaleTerminalIdle"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.ShowOperatorMenu = False
        Me.ShowShiftMenu = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Terminal Idle"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.tlpCenter.ResumeLayout(False)
        Me.tlpCenter.PerformLayout()
        Me.pnlLayout.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tlpCenter As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnlLayout As System.Windows.Forms.Panel
    Friend WithEvents lblInstructions As System.Windows.Forms.Label
    Friend WithEvents butActivate As System.Windows.Forms.Button

End Class

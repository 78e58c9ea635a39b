<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSaleShiftStart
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
        Me.components = New System.ComponentModel.Container()
        Me.tlpCenter = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlLayout = New System.Windows.Forms.Panel()
        Me.lblLockInstruction = New System.Windows.Forms.Label()
        Me.kpInput = New GalneVan.Keypad()
        Me.lblFloatInLabel = New System.Windows.Forms.Label()
        Me.txtFloatIn = New System.Windows.Forms.TextBox()
        Me.atmManager = New GalneVan.ActiveTextboxManager(Me.components)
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
        Me.tlpCenter.Size = New System.Drawing.Size(1024, 637)
        Me.tlpCenter.TabIndex = 1
        '
        'pnlLayout
        '
        Me.pnlLayout.AutoSize = True
        Me.pnlLayout.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.pnlLayout.Controls.Add(Me.lblLockInstruction)
        Me.pnlLayout.Controls.Add(Me.kpInput)
        Me.pnlLayout.Controls.Add(Me.lblFloatInLabel)
        Me.pnlLayout.Controls.Add(Me.txtFloatIn)
        Me.pnlLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLayout.Location = New System.Drawing.Point(309, 74)
        Me.pnlLayout.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlLayout.Name = "pnlLayout"
        Me.pnlLayout.Size = New System.Drawing.Size(406, 488)
        Me.pnlLayout.TabIndex = 0
        '
        'lblLockInstruction
        '
        Me.lblLockInstruction.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLockInstruction.Location = New System.Drawing.Point(3, 3)
        Me.lblLockInstruction.Margin = New System.Windows.Forms.Padding(3)
        Me.lblLockInstruction.Name = "lblLockInstruction"
        Me.lblLockInstruction.Size = New System.Drawing.Size(400, 26)
        Me.lblLockInstruction.TabIndex = 8
        Me.lblLockInstruction.Text = "Enter starting float for this shift."
        Me.lblLockInstruction.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'kpInput
        '
        Me.kpInput.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.kpInput.Location = New System.Drawing.Point(3, 85)
        Me.kpInput.Name = "kpInput"
        Me.kpInput.Size = New System.Drawing.Size(400, 400)
        Me.kpInput.TabIndex = 5
        '
        'lblFloatInLabel
        '
        Me.lblFloatInLabel.AutoSize = True
        Me.lblFloatInLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFloatInLabel.Location = New System.Drawing.Point(3, 51)
        Me.lblFloatInLabel.Name = "lblFloatInLabel"
        Me.lblFloatInLabel.Size = New System.Drawing.Size(104, 20)
        Me.lblFloatInLabel.TabIndex = 3
        Me.lblFloatInLabel.Text = "Starting float:"
        '
        'txtFloatIn
        '
        Me.txtFloatIn.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFloatIn.Location = New System.Drawing.Point(113, 35)
        Me.txtFloatIn.Name = "txtFloatIn"
        Me.txtFloatIn.Size = New System.Drawing.Size(290, 44)
        Me.txtFloatIn.TabIndex = 1
        '
        'atmManager
        '
        Me.atmManager.KeyInputControl = Me.kpInput
        '
        'frmSaleShiftStart
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1024, 637)
        Me.ControlBox = False
        Me.Controls.Add(Me.tlpCenter)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSaleShiftStart"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.ShowShiftMenu = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Start Shift"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.tlpCenter.ResumeLayout(False)
        Me.tlpCenter.PerformLayout()
        Me.pnlLayout.ResumeLayout(False)
        Me.pnlLayout.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tlpCenter As TableLayoutPanel
    Friend WithEvents pnlLayout As Panel
    Friend WithEvents lblFloatInLabel As Label
    Friend WithEvents txtFloatIn As TextBox
    Friend WithEvents kpInput As Keypad
    Friend WithEvents lblLockInstruction As Label
    Friend WithEvents atmManager As ActiveTextboxManager
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSaleShiftEnd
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
        Me.butCancel = New System.Windows.Forms.Button()
        Me.lblInstruction = New System.Windows.Forms.Label()
        Me.kpInput = New GalneVan.Keypad()
        Me.lblFloatOutLabel = New System.Windows.Forms.Label()
        Me.txtFloatOut = New System.Windows.Forms.TextBox()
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
        Me.tlpCenter.TabIndex = 11
        '
        'pnlLayout
        '
        Me.pnlLayout.AutoSize = True
        Me.pnlLayout.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.pnlLayout.Controls.Add(Me.butCancel)
        Me.pnlLayout.Controls.Add(Me.lblInstruction)
        Me.pnlLayout.Controls.Add(Me.kpInput)
        Me.pnlLayout.Controls.Add(Me.lblFloatOutLabel)
        Me.pnlLayout.Controls.Add(Me.txtFloatOut)
        Me.pnlLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLayout.Location = New System.Drawing.Point(309, 21)
        Me.pnlLayout.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlLayout.Name = "pnlLayout"
        Me.pnlLayout.Size = New System.Drawing.Size(406, 594)
        Me.pnlLayout.TabIndex = 0
        '
        'butCancel
        '
        Me.butCancel.Location = New System.Drawing.Point(3, 491)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(400, 100)
        Me.butCancel.TabIndex = 9
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'lblInstruction
        '
        Me.lblInstruction.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstruction.Location = New System.Drawing.Point(3, 3)
        Me.lblInstruction.Margin = New System.Windows.Forms.Padding(3)
        Me.lblInstruction.Name = "lblInstruction"
        Me.lblInstruction.Size = New System.Drawing.Size(400, 26)
        Me.lblInstruction.TabIndex = 8
        Me.lblInstruction.Text = "Enter till count for this shift."
        Me.lblInstruction.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'kpInput
        '
        Me.kpInput.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.kpInput.Location = New System.Drawing.Point(3, 85)
        Me.kpInput.Name = "kpInput"
        Me.kpInput.Size = New System.Drawing.Size(400, 400)
        Me.kpInput.TabIndex = 5
        '
        'lblFloatOutLabel
        '
        Me.lblFloatOutLabel.AutoSize = True
        Me.lblFloatOutLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFloatOutLabel.Location = New System.Drawing.Point(3, 51)
        Me.lblFloatOutLabel.Name = "lblFloatOutLabel"
        Me.lblFloatOutLabel.Size = New System.Drawing.Size(98, 20)
        Me.lblFloatOutLabel.TabIndex = 3
        Me.lblFloatOutLabel.Text = "Ending float:"
        '
        'txtFloatOut
        '
        Me.txtFloatOut.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFloatOut.Location = New System.Drawing.Point(107, 35)
        Me.txtFloatOut.Name = "txtFloatOut"
        Me.txtFloatOut.Size = New System.Drawing.Size(296, 44)
        Me.txtFloatOut.TabIndex = 1
        '
        'atmManager
        '
        Me.atmManager.KeyInputControl = Me.kpInput
        '
        'frmSaleShiftEnd
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1024, 637)
        Me.ControlBox = False
        Me.Controls.Add(Me.tlpCenter)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSaleShiftEnd"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.ShowShiftMenu = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "End Shift"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.tlpCenter.ResumeLayout(False)
        Me.tlpCenter.PerformLayout()
        Me.pnlLayout.ResumeLayout(False)
        Me.pnlLayout.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tlpCenter As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnlLayout As System.Windows.Forms.Panel
    Friend WithEvents lblInstruction As System.Windows.Forms.Label
    Friend WithEvents kpInput As Keypad
    Friend WithEvents lblFloatOutLabel As System.Windows.Forms.Label
    Friend WithEvents txtFloatOut As System.Windows.Forms.TextBox
    Friend WithEvents atmManager As ActiveTextboxManager
    Friend WithEvents butCancel As System.Windows.Forms.Button
End Class

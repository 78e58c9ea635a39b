<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPopupRefund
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPopupRefund))
        Me.txtReason = New System.Windows.Forms.TextBox()
        Me.lblInstructionLabel = New System.Windows.Forms.Label()
        Me.butRefund = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.kbInput = New GalneVan.Keyboard()
        Me.atmManager = New GalneVan.ActiveTextboxManager(Me.components)
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtReason
        '
        Me.txtReason.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtReason.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtReason.Location = New System.Drawing.Point(12, 36)
        Me.txtReason.Name = "txtReason"
        Me.txtReason.Size = New System.Drawing.Size(910, 44)
        Me.txtReason.TabIndex = 1
        '
        'lblInstructionLabel
        '
        Me.lblInstructionLabel.AutoSize = True
        Me.lblInstructionLabel.Location = New System.Drawing.Point(12, 9)
        Me.lblInstructionLabel.Name = "lblInstructionLabel"
        Me.lblInstructionLabel.Size = New System.Drawing.Size(241, 24)
        Me.lblInstructionLabel.TabIndex = 2
        Me.lblInstructionLabel.Text = "Enter a refund reason here:"
        '
        'butRefund
        '
        Me.butRefund.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.butRefund.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butRefund.Location = New System.Drawing.Point(0, 0)
        Me.butRefund.Margin = New System.Windows.Forms.Padding(0, 0, 3, 3)
        Me.butRefund.Name = "butRefund"
        Me.butRefund.Size = New System.Drawing.Size(452, 63)
        Me.butRefund.TabIndex = 3
        Me.butRefund.Text = "Refund"
        Me.butRefund.UseVisualStyleBackColor = True
        '
        'butCancel
        '
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butCancel.Location = New System.Drawing.Point(458, 0)
        Me.butCancel.Margin = New System.Windows.Forms.Padding(3, 0, 0, 3)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(452, 63)
        Me.butCancel.TabIndex = 4
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.butRefund, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.butCancel, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.kbInput, 0, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(12, 86)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 83.33334!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(910, 397)
        Me.TableLayoutPanel1.TabIndex = 5
        '
        'kbInput
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.kbInput, 2)
        Me.kbInput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.kbInput.EnableClear = False
        Me.kbInput.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.kbInput.Location = New System.Drawing.Point(0, 69)
        Me.kbInput.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.kbInput.Name = "kbInput"
        Me.kbInput.Size = New System.Drawing.Size(910, 328)
        Me.kbInput.TabIndex = 0
        '
        'atmManager
        '
        Me.atmManager.ErrorTextboxColor = System.Drawing.Color.White
        Me.atmManager.KeyInputControl = Me.kbInput
        '
        'frmPopupRefund
        '
        Me.AcceptButton = Me.butRefund
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.butCancel
        Me.ClientSize = New System.Drawing.Size(934, 495)
        Me.ControlBox = False
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.lblInstructionLabel)
        Me.Controls.Add(Me.txtReason)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPopupRefund"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "REfund Reason"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents kbInput As Keyboard
    Friend WithEvents txtReason As System.Windows.Forms.TextBox
    Friend WithEvents lblInstructionLabel As System.Windows.Forms.Label
    Friend WithEvents butRefund As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents atmManager As ActiveTextboxManager
End Class

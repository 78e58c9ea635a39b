<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPopupWastageReason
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPopupWastageReason))
        Me.tlpButtons = New System.Windows.Forms.TableLayoutPanel()
        Me.butAccept = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.cmbWastageReason = New System.Windows.Forms.ComboBox()
        Me.lblDiscountReason = New System.Windows.Forms.Label()
        Me.tlpButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlpButtons
        '
        Me.tlpButtons.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpButtons.ColumnCount = 2
        Me.tlpButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpButtons.Controls.Add(Me.butAccept, 0, 0)
        Me.tlpButtons.Controls.Add(Me.butCancel, 1, 0)
        Me.tlpButtons.Location = New System.Drawing.Point(12, 50)
        Me.tlpButtons.Name = "tlpButtons"
        Me.tlpButtons.RowCount = 1
        Me.tlpButtons.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpButtons.Size = New System.Drawing.Size(713, 74)
        Me.tlpButtons.TabIndex = 30
        '
        'butAccept
        '
        Me.butAccept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butAccept.Location = New System.Drawing.Point(0, 0)
        Me.butAccept.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.butAccept.Name = "butAccept"
        Me.butAccept.Size = New System.Drawing.Size(353, 74)
        Me.butAccept.TabIndex = 0
        Me.butAccept.Text = "Accept"
        Me.butAccept.UseVisualStyleBackColor = True
        '
        'butCancel
        '
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butCancel.Location = New System.Drawing.Point(359, 0)
        Me.butCancel.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(354, 74)
        Me.butCancel.TabIndex = 1
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'cmbWastageReason
        '
        Me.cmbWastageReason.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbWastageReason.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbWastageReason.FormattingEnabled = True
        Me.cmbWastageReason.Location = New System.Drawing.Point(176, 12)
        Me.cmbWastageReason.Name = "cmbWastageReason"
        Me.cmbWastageReason.Size = New System.Drawing.Size(549, 32)
        Me.cmbWastageReason.TabIndex = 29
        '
        'lblDiscountReason
        '
        Me.lblDiscountReason.AutoSize = True
        Me.lblDiscountReason.Location = New System.Drawing.Point(12, 15)
        Me.lblDiscountReason.Name = "lblDiscountReason"
        Me.lblDiscountReason.Size = New System.Drawing.Size(158, 24)
        Me.lblDiscountReason.TabIndex = 28
        Me.lblDiscountReason.Text = "Wastage Reason:"
        '
        'frmPopupWastageReason
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(737, 136)
        Me.ControlBox = False
        Me.Controls.Add(Me.tlpButtons)
        Me.Controls.Add(Me.cmbWastageReason)
        Me.Controls.Add(Me.lblDiscountReason)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPopupWastageReason"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Wastage Reason"
        Me.tlpButtons.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents tlpButtons As TableLayoutPanel
    Friend WithEvents butAccept As Button
    Friend WithEvents butCancel As Button
    Friend WithEvents cmbWastageReason As ComboBox
    Friend WithEvents lblDiscountReason As Label
End Class

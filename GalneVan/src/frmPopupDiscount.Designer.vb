<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPopupDiscount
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPopupDiscount))
        Me.cmbDiscountReason = New System.Windows.Forms.ComboBox()
        Me.cmbDiscountType = New System.Windows.Forms.ComboBox()
        Me.lblDiscountReason = New System.Windows.Forms.Label()
        Me.lblDiscountType = New System.Windows.Forms.Label()
        Me.tlpButtons = New System.Windows.Forms.TableLayoutPanel()
        Me.butAccept = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.tlpButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmbDiscountReason
        '
        Me.cmbDiscountReason.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbDiscountReason.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDiscountReason.FormattingEnabled = True
        Me.cmbDiscountReason.Location = New System.Drawing.Point(176, 50)
        Me.cmbDiscountReason.Name = "cmbDiscountReason"
        Me.cmbDiscountReason.Size = New System.Drawing.Size(425, 32)
        Me.cmbDiscountReason.TabIndex = 26
        '
        'cmbDiscountType
        '
        Me.cmbDiscountType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbDiscountType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDiscountType.FormattingEnabled = True
        Me.cmbDiscountType.Location = New System.Drawing.Point(176, 12)
        Me.cmbDiscountType.Name = "cmbDiscountType"
        Me.cmbDiscountType.Size = New System.Drawing.Size(425, 32)
        Me.cmbDiscountType.TabIndex = 24
        '
        'lblDiscountReason
        '
        Me.lblDiscountReason.AutoSize = True
        Me.lblDiscountReason.Location = New System.Drawing.Point(12, 53)
        Me.lblDiscountReason.Name = "lblDiscountReason"
        Me.lblDiscountReason.Size = New System.Drawing.Size(158, 24)
        Me.lblDiscountReason.TabIndex = 25
        Me.lblDiscountReason.Text = "Discount Reason:"
        '
        'lblDiscountType
        '
        Me.lblDiscountType.AutoSize = True
        Me.lblDiscountType.Location = New System.Drawing.Point(34, 15)
        Me.lblDiscountType.Name = "lblDiscountType"
        Me.lblDiscountType.Size = New System.Drawing.Size(136, 24)
        Me.lblDiscountType.TabIndex = 23
        Me.lblDiscountType.Text = "Discount Type:"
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
        Me.tlpButtons.Location = New System.Drawing.Point(12, 88)
        Me.tlpButtons.Name = "tlpButtons"
        Me.tlpButtons.RowCount = 1
        Me.tlpButtons.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpButtons.Size = New System.Drawing.Size(589, 67)
        Me.tlpButtons.TabIndex = 27
        '
        'butAccept
        '
        Me.butAccept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butAccept.Location = New System.Drawing.Point(0, 0)
        Me.butAccept.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.butAccept.Name = "butAccept"
        Me.butAccept.Size = New System.Drawing.Size(291, 67)
        Me.butAccept.TabIndex = 0
        Me.butAccept.Text = "Accept"
        Me.butAccept.UseVisualStyleBackColor = True
        '
        'butCancel
        '
        Me.butCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butCancel.Location = New System.Drawing.Point(297, 0)
        Me.butCancel.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(292, 67)
        Me.butCancel.TabIndex = 1
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'frmPopupDiscount
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(613, 167)
        Me.ControlBox = False
        Me.Controls.Add(Me.tlpButtons)
        Me.Controls.Add(Me.cmbDiscountReason)
        Me.Controls.Add(Me.cmbDiscountType)
        Me.Controls.Add(Me.lblDiscountReason)
        Me.Controls.Add(Me.lblDiscountType)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPopupDiscount"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Discount"
        Me.tlpButtons.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmbDiscountReason As System.Windows.Forms.ComboBox
    Friend WithEvents cmbDiscountType As System.Windows.Forms.ComboBox
    Friend WithEvents lblDiscountReason As System.Windows.Forms.Label
    Friend WithEvents lblDiscountType As System.Windows.Forms.Label
    Friend WithEvents tlpButtons As TableLayoutPanel
    Friend WithEvents butAccept As Button
    Friend WithEvents butCancel As Button
End Class

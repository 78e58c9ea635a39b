<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPopupGetWeight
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPopupGetWeight))
        Me.lblProductNameLabel = New System.Windows.Forms.Label()
        Me.lblPricePerKiloLabel = New System.Windows.Forms.Label()
        Me.lblTareLabel = New System.Windows.Forms.Label()
        Me.txtProductName = New System.Windows.Forms.TextBox()
        Me.txtPricePerKilo = New System.Windows.Forms.TextBox()
        Me.txtTare = New System.Windows.Forms.TextBox()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.butAccept = New System.Windows.Forms.Button()
        Me.txtWeight = New System.Windows.Forms.TextBox()
        Me.lblWeightLabel = New System.Windows.Forms.Label()
        Me.butChangePrice = New System.Windows.Forms.Button()
        Me.butChangeTare = New System.Windows.Forms.Button()
        Me.pnlFastTare = New System.Windows.Forms.Panel()
        Me.tsTare = New GalneVan.TareSelector()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtTotalPrice = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tlpButtons = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlFastTare.SuspendLayout()
        Me.tlpButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblProductNameLabel
        '
        Me.lblProductNameLabel.AutoSize = True
        Me.lblProductNameLabel.Location = New System.Drawing.Point(12, 15)
        Me.lblProductNameLabel.Name = "lblProductNameLabel"
        Me.lblProductNameLabel.Size = New System.Drawing.Size(133, 24)
        Me.lblProductNameLabel.TabIndex = 0
        Me.lblProductNameLabel.Text = "Product name:"
        '
        'lblPricePerKiloLabel
        '
        Me.lblPricePerKiloLabel.AutoSize = True
        Me.lblPricePerKiloLabel.Location = New System.Drawing.Point(12, 50)
        Me.lblPricePerKiloLabel.Name = "lblPricePerKiloLabel"
        Me.lblPricePerKiloLabel.Size = New System.Drawing.Size(116, 24)
        Me.lblPricePerKiloLabel.TabIndex = 2
        Me.lblPricePerKiloLabel.Text = "Price per kg:"
        '
        'lblTareLabel
        '
        Me.lblTareLabel.AutoSize = True
        Me.lblTareLabel.Location = New System.Drawing.Point(12, 85)
        Me.lblTareLabel.Name = "lblTareLabel"
        Me.lblTareLabel.Size = New System.Drawing.Size(54, 24)
        Me.lblTareLabel.TabIndex = 5
        Me.lblTareLabel.Text = "Tare:"
        '
        'txtProductName
        '
        Me.txtProductName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtProductName.BackColor = System.Drawing.SystemColors.Window
        Me.txtProductName.Enabled = False
        Me.txtProductName.Location = New System.Drawing.Point(154, 12)
        Me.txtProductName.Name = "txtProductName"
        Me.txtProductName.ReadOnly = True
        Me.txtProductName.Size = New System.Drawing.Size(331, 29)
        Me.txtProductName.TabIndex = 1
        Me.txtProductName.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtPricePerKilo
        '
        Me.txtPricePerKilo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPricePerKilo.BackColor = System.Drawing.SystemColors.Window
        Me.txtPricePerKilo.Enabled = False
        Me.txtPricePerKilo.Location = New System.Drawing.Point(189, 47)
        Me.txtPricePerKilo.Name = "txtPricePerKilo"
        Me.txtPricePerKilo.ReadOnly = True
        Me.txtPricePerKilo.Size = New System.Drawing.Size(296, 29)
        Me.txtPricePerKilo.TabIndex = 4
        Me.txtPricePerKilo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtTare
        '
        Me.txtTare.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTare.BackColor = System.Drawing.SystemColors.Window
        Me.txtTare.Enabled = False
        Me.txtTare.Location = New System.Drawing.Point(189, 82)
        Me.txtTare.Name = "txtTare"
        Me.txtTare.ReadOnly = True
        Me.txtTare.Size = New System.Drawing.Size(296, 29)
        Me.txtTare.TabIndex = 7
        Me.txtTare.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'butCancel
        '
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 26.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butCancel.Location = New System.Drawing.Point(0, 227)
        Me.butCancel.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(473, 109)
        Me.butCancel.TabIndex = 2
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'butAccept
        '
        Me.butAccept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butAccept.Font = New System.Drawing.Font("Microsoft Sans Serif", 26.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butAccept.Location = New System.Drawing.Point(0, 115)
        Me.butAccept.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.butAccept.Name = "butAccept"
        Me.butAccept.Size = New System.Drawing.Size(473, 109)
        Me.butAccept.TabIndex = 1
        Me.butAccept.Text = "Accept"
        Me.butAccept.UseVisualStyleBackColor = True
        '
        'txtWeight
        '
        Me.txtWeight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtWeight.BackColor = System.Drawing.SystemColors.Window
        Me.txtWeight.Enabled = False
        Me.txtWeight.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWeight.Location = New System.Drawing.Point(154, 117)
        Me.txtWeight.Name = "txtWeight"
        Me.txtWeight.ReadOnly = True
        Me.txtWeight.Size = New System.Drawing.Size(331, 38)
        Me.txtWeight.TabIndex = 9
        Me.txtWeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblWeightLabel
        '
        Me.lblWeightLabel.AutoSize = True
        Me.lblWeightLabel.Location = New System.Drawing.Point(12, 127)
        Me.lblWeightLabel.Name = "lblWeightLabel"
        Me.lblWeightLabel.Size = New System.Drawing.Size(74, 24)
        Me.lblWeightLabel.TabIndex = 8
        Me.lblWeightLabel.Text = "Weight:"
        '
        'butChangePrice
        '
        Me.butChangePrice.Location = New System.Drawing.Point(154, 47)
        Me.butChangePrice.Name = "butChangePrice"
        Me.butChangePrice.Size = New System.Drawing.Size(29, 29)
        Me.butChangePrice.TabIndex = 3
        Me.butChangePrice.UseVisualStyleBackColor = True
        '
        'butChangeTare
        '
        Me.butChangeTare.Location = New System.Drawing.Point(154, 82)
        Me.butChangeTare.Name = "butChangeTare"
        Me.butChangeTare.Size = New System.Drawing.Size(29, 29)
        Me.butChangeTare.TabIndex = 6
        Me.butChangeTare.UseVisualStyleBackColor = True
        '
        'pnlFastTare
        '
        Me.pnlFastTare.Controls.Add(Me.tsTare)
        Me.pnlFastTare.Controls.Add(Me.Label1)
        Me.pnlFastTare.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlFastTare.Location = New System.Drawing.Point(0, 0)
        Me.pnlFastTare.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlFastTare.Name = "pnlFastTare"
        Me.pnlFastTare.Size = New System.Drawing.Size(473, 112)
        Me.pnlFastTare.TabIndex = 0
        '
        'tsTare
        '
        Me.tsTare.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tsTare.Location = New System.Drawing.Point(0, 24)
        Me.tsTare.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.tsTare.Name = "tsTare"
        Me.tsTare.Size = New System.Drawing.Size(473, 88)
        Me.tsTare.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(98, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Fast Tares"
        '
        'txtTotalPrice
        '
        Me.txtTotalPrice.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTotalPrice.BackColor = System.Drawing.SystemColors.Window
        Me.txtTotalPrice.Enabled = False
        Me.txtTotalPrice.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTotalPrice.Location = New System.Drawing.Point(154, 161)
        Me.txtTotalPrice.Name = "txtTotalPrice"
        Me.txtTotalPrice.ReadOnly = True
        Me.txtTotalPrice.Size = New System.Drawing.Size(331, 38)
        Me.txtTotalPrice.TabIndex = 11
        Me.txtTotalPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 171)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(71, 24)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Total $:"
        '
        'tlpButtons
        '
        Me.tlpButtons.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpButtons.ColumnCount = 1
        Me.tlpButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpButtons.Controls.Add(Me.butAccept, 0, 1)
        Me.tlpButtons.Controls.Add(Me.butCancel, 0, 2)
        Me.tlpButtons.Controls.Add(Me.pnlFastTare, 0, 0)
        Me.tlpButtons.Location = New System.Drawing.Point(12, 205)
        Me.tlpButtons.Name = "tlpButtons"
        Me.tlpButtons.RowCount = 3
        Me.tlpButtons.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tlpButtons.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tlpButtons.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tlpButtons.Size = New System.Drawing.Size(473, 336)
        Me.tlpButtons.TabIndex = 12
        '
        'frmPopupGetWeight
        '
        Me.AcceptButton = Me.butAccept
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.butCancel
        Me.ClientSize = New System.Drawing.Size(497, 553)
        Me.ControlBox = False
        Me.Controls.Add(Me.tlpButtons)
        Me.Controls.Add(Me.txtTotalPrice)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.butChangeTare)
        Me.Controls.Add(Me.butChangePrice)
        Me.Controls.Add(Me.txtWeight)
        Me.Controls.Add(Me.lblWeightLabel)
        Me.Controls.Add(Me.txtTare)
        Me.Controls.Add(Me.txtPricePerKilo)
        Me.Controls.Add(Me.txtProductName)
        Me.Controls.Add(Me.lblTareLabel)
        Me.Controls.Add(Me.lblPricePerKiloLabel)
        Me.Controls.Add(Me.lblProductNameLabel)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPopupGetWeight"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Get Weight"
        Me.pnlFastTare.ResumeLayout(False)
        Me.pnlFastTare.PerformLayout()
        Me.tlpButtons.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblProductNameLabel As System.Windows.Forms.Label
    Friend WithEvents lblPricePerKiloLabel As System.Windows.Forms.Label
    Friend WithEvents lblTareLabel As System.Windows.Forms.Label
    Friend WithEvents txtProductName As System.Windows.Forms.TextBox
    Friend WithEvents txtPricePerKilo As System.Windows.Forms.TextBox
    Friend WithEvents txtTare As System.Windows.Forms.TextBox
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents butAccept As System.Windows.Forms.Button
    Friend WithEvents txtWeight As System.Windows.Forms.TextBox
    Friend WithEvents lblWeightLabel As System.Windows.Forms.Label
    Friend WithEvents butChangePrice As System.Windows.Forms.Button
    Friend WithEvents butChangeTare As System.Windows.Forms.Button
    Friend WithEvents tsTare As GalneVan.TareSelector
    Friend WithEvents pnlFastTare As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtTotalPrice As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tlpButtons As System.Windows.Forms.TableLayoutPanel
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPopupPrintLabelWeight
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPopupPrintLabelWeight))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtProductPlu = New System.Windows.Forms.TextBox()
        Me.txtProduct = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.butChangeTare = New System.Windows.Forms.Button()
        Me.butChangePrice = New System.Windows.Forms.Button()
        Me.txtTare = New System.Windows.Forms.TextBox()
        Me.txtPricePerKilo = New System.Windows.Forms.TextBox()
        Me.lblTareLabel = New System.Windows.Forms.Label()
        Me.lblPricePerKiloLabel = New System.Windows.Forms.Label()
        Me.butPrint = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.cmbPackage = New System.Windows.Forms.ComboBox()
        Me.cbFresh = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtNetWeight = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.butChangeNetWeight = New System.Windows.Forms.Button()
        Me.dtpBestBefore = New System.Windows.Forms.DateTimePicker()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.butChangeBbdOffset = New System.Windows.Forms.Button()
        Me.txtBbdOffset = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.dtpPackedOn = New System.Windows.Forms.DateTimePicker()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.pnlFastTare = New System.Windows.Forms.Panel()
        Me.tsTare = New GalneVan.TareSelector()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.pnlFastTare.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(50, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "PLU:"
        '
        'txtProductPlu
        '
        Me.txtProductPlu.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtProductPlu.Enabled = False
        Me.txtProductPlu.Location = New System.Drawing.Point(125, 3)
        Me.txtProductPlu.Name = "txtProductPlu"
        Me.txtProductPlu.ReadOnly = True
        Me.txtProductPlu.Size = New System.Drawing.Size(310, 29)
        Me.txtProductPlu.TabIndex = 1
        '
        'txtProduct
        '
        Me.txtProduct.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtProduct.Enabled = False
        Me.txtProduct.Location = New System.Drawing.Point(125, 38)
        Me.txtProduct.Name = "txtProduct"
        Me.txtProduct.ReadOnly = True
        Me.txtProduct.Size = New System.Drawing.Size(310, 29)
        Me.txtProduct.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 24)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Product:"
        '
        'butChangeTare
        '
        Me.butChangeTare.Location = New System.Drawing.Point(125, 108)
        Me.butChangeTare.Name = "butChangeTare"
        Me.butChangeTare.Size = New System.Drawing.Size(29, 29)
        Me.butChangeTare.TabIndex = 8
        Me.butChangeTare.UseVisualStyleBackColor = True
        '
        'butChangePrice
        '
        Me.butChangePrice.Location = New System.Drawing.Point(125, 73)
        Me.butChangePrice.Name = "butChangePrice"
        Me.butChangePrice.Size = New System.Drawing.Size(29, 29)
        Me.butChangePrice.TabIndex = 5
        Me.butChangePrice.UseVisualStyleBackColor = True
        '
        'txtTare
        '
        Me.txtTare.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTare.BackColor = System.Drawing.SystemColors.Window
        Me.txtTare.Enabled = False
        Me.txtTare.Location = New System.Drawing.Point(160, 108)
        Me.txtTare.Name = "txtTare"
        Me.txtTare.ReadOnly = True
        Me.txtTare.Size = New System.Drawing.Size(275, 29)
        Me.txtTare.TabIndex = 9
        Me.txtTare.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtPricePerKilo
        '
        Me.txtPricePerKilo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPricePerKilo.BackColor = System.Drawing.SystemColors.Window
        Me.txtPricePerKilo.Enabled = False
        Me.txtPricePerKilo.Location = New System.Drawing.Point(160, 73)
        Me.txtPricePerKilo.Name = "txtPricePerKilo"
        Me.txtPricePerKilo.ReadOnly = True
        Me.txtPricePerKilo.Size = New System.Drawing.Size(275, 29)
        Me.txtPricePerKilo.TabIndex = 6
        Me.txtPricePerKilo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblTareLabel
        '
        Me.lblTareLabel.AutoSize = True
        Me.lblTareLabel.Location = New System.Drawing.Point(3, 111)
        Me.lblTareLabel.Name = "lblTareLabel"
        Me.lblTareLabel.Size = New System.Drawing.Size(54, 24)
        Me.lblTareLabel.TabIndex = 7
        Me.lblTareLabel.Text = "Tare:"
        '
        'lblPricePerKiloLabel
        '
        Me.lblPricePerKiloLabel.AutoSize = True
        Me.lblPricePerKiloLabel.Location = New System.Drawing.Point(3, 76)
        Me.lblPricePerKiloLabel.Name = "lblPricePerKiloLabel"
        Me.lblPricePerKiloLabel.Size = New System.Drawing.Size(116, 24)
        Me.lblPricePerKiloLabel.TabIndex = 4
        Me.lblPricePerKiloLabel.Text = "Price per kg:"
        '
        'butPrint
        '
        Me.butPrint.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butPrint.Font = New System.Drawing.Font("Microsoft Sans Serif", 26.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butPrint.Location = New System.Drawing.Point(0, 309)
        Me.butPrint.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.butPrint.Name = "butPrint"
        Me.butPrint.Size = New System.Drawing.Size(877, 122)
        Me.butPrint.TabIndex = 27
        Me.butPrint.Text = "Print"
        Me.butPrint.UseVisualStyleBackColor = True
        '
        'butCancel
        '
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 26.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butCancel.Location = New System.Drawing.Point(0, 437)
        Me.butCancel.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(877, 125)
        Me.butCancel.TabIndex = 28
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'cmbPackage
        '
        Me.cmbPackage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbPackage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPackage.FormattingEnabled = True
        Me.cmbPackage.Location = New System.Drawing.Point(125, 38)
        Me.cmbPackage.Name = "cmbPackage"
        Me.cmbPackage.Size = New System.Drawing.Size(311, 32)
        Me.cmbPackage.TabIndex = 19
        '
        'cbFresh
        '
        Me.cbFresh.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbFresh.Checked = True
        Me.cbFresh.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbFresh.Location = New System.Drawing.Point(125, 3)
        Me.cbFresh.Name = "cbFresh"
        Me.cbFresh.Size = New System.Drawing.Size(311, 29)
        Me.cbFresh.TabIndex = 17
        Me.cbFresh.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(3, 41)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(88, 24)
        Me.Label5.TabIndex = 18
        Me.Label5.Text = "Package:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 6)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 24)
        Me.Label4.TabIndex = 16
        Me.Label4.Text = "Fresh:"
        '
        'txtNetWeight
        '
        Me.txtNetWeight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNetWeight.BackColor = System.Drawing.SystemColors.Window
        Me.txtNetWeight.Enabled = False
        Me.txtNetWeight.Location = New System.Drawing.Point(160, 143)
        Me.txtNetWeight.Name = "txtNetWeight"
        Me.txtNetWeight.ReadOnly = True
        Me.txtNetWeight.Size = New System.Drawing.Size(275, 29)
        Me.txtNetWeight.TabIndex = 15
        Me.txtNetWeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 146)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(108, 24)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Net Weight:"
        '
        'butChangeNetWeight
        '
        Me.butChangeNetWeight.Location = New System.Drawing.Point(125, 143)
        Me.butChangeNetWeight.Name = "butChangeNetWeight"
        Me.butChangeNetWeight.Size = New System.Drawing.Size(29, 29)
        Me.butChangeNetWeight.TabIndex = 14
        Me.butChangeNetWeight.UseVisualStyleBackColor = True
        '
        'dtpBestBefore
        '
        Me.dtpBestBefore.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtpBestBefore.Location = New System.Drawing.Point(125, 146)
        Me.dtpBestBefore.Name = "dtpBestBefore"
        Me.dtpBestBefore.Size = New System.Drawing.Size(311, 29)
        Me.dtpBestBefore.TabIndex = 26
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(3, 149)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(111, 24)
        Me.Label8.TabIndex = 25
        Me.Label8.Text = "Best Before:"
        '
        'butChangeBbdOffset
        '
        Me.butChangeBbdOffset.Location = New System.Drawing.Point(125, 111)
        Me.butChangeBbdOffset.Name = "butChangeBbdOffset"
        Me.butChangeBbdOffset.Size = New System.Drawing.Size(29, 29)
        Me.butChangeBbdOffset.TabIndex = 23
        Me.butChangeBbdOffset.UseVisualStyleBackColor = True
        '
        'txtBbdOffset
        '
        Me.txtBbdOffset.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBbdOffset.BackColor = System.Drawing.SystemColors.Window
        Me.txtBbdOffset.Enabled = False
        Me.txtBbdOffset.Location = New System.Drawing.Point(160, 111)
        Me.txtBbdOffset.Name = "txtBbdOffset"
        Me.txtBbdOffset.ReadOnly = True
        Me.txtBbdOffset.Size = New System.Drawing.Size(276, 29)
        Me.txtBbdOffset.TabIndex = 24
        Me.txtBbdOffset.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(3, 114)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(104, 24)
        Me.Label7.TabIndex = 22
        Me.Label7.Text = "BBD Offset:"
        '
        'dtpPackedOn
        '
        Me.dtpPackedOn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtpPackedOn.Location = New System.Drawing.Point(125, 76)
        Me.dtpPackedOn.Name = "dtpPackedOn"
        Me.dtpPackedOn.Size = New System.Drawing.Size(311, 29)
        Me.dtpPackedOn.TabIndex = 21
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(3, 79)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(109, 24)
        Me.Label6.TabIndex = 20
        Me.Label6.Text = "Packed On:"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(877, 178)
        Me.TableLayoutPanel1.TabIndex = 29
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.txtProductPlu)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.txtProduct)
        Me.Panel1.Controls.Add(Me.lblPricePerKiloLabel)
        Me.Panel1.Controls.Add(Me.lblTareLabel)
        Me.Panel1.Controls.Add(Me.txtPricePerKilo)
        Me.Panel1.Controls.Add(Me.txtTare)
        Me.Panel1.Controls.Add(Me.butChangeNetWeight)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.txtNetWeight)
        Me.Panel1.Controls.Add(Me.butChangePrice)
        Me.Panel1.Controls.Add(Me.butChangeTare)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(438, 178)
        Me.Panel1.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.dtpBestBefore)
        Me.Panel2.Controls.Add(Me.Label5)
        Me.Panel2.Controls.Add(Me.Label8)
        Me.Panel2.Controls.Add(Me.cbFresh)
        Me.Panel2.Controls.Add(Me.butChangeBbdOffset)
        Me.Panel2.Controls.Add(Me.cmbPackage)
        Me.Panel2.Controls.Add(Me.txtBbdOffset)
        Me.Panel2.Controls.Add(Me.Label6)
        Me.Panel2.Controls.Add(Me.Label7)
        Me.Panel2.Controls.Add(Me.dtpPackedOn)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(438, 0)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(439, 178)
        Me.Panel2.TabIndex = 1
        '
        'pnlFastTare
        '
        Me.pnlFastTare.Controls.Add(Me.tsTare)
        Me.pnlFastTare.Controls.Add(Me.Label9)
        Me.pnlFastTare.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlFastTare.Location = New System.Drawing.Point(0, 178)
        Me.pnlFastTare.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlFastTare.Name = "pnlFastTare"
        Me.pnlFastTare.Size = New System.Drawing.Size(877, 128)
        Me.pnlFastTare.TabIndex = 30
        '
        'tsTare
        '
        Me.tsTare.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tsTare.Location = New System.Drawing.Point(0, 24)
        Me.tsTare.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.tsTare.Name = "tsTare"
        Me.tsTare.Size = New System.Drawing.Size(877, 104)
        Me.tsTare.TabIndex = 1
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label9.Location = New System.Drawing.Point(0, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(98, 24)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "Fast Tares"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.butCancel, 0, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel1, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.pnlFastTare, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.butPrint, 0, 2)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(12, 12)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 4
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(877, 562)
        Me.TableLayoutPanel2.TabIndex = 31
        '
        'frmPopupPrintLabelWeight
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(901, 586)
        Me.ControlBox = False
        Me.Controls.Add(Me.TableLayoutPanel2)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPopupPrintLabelWeight"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Print Label"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.pnlFastTare.ResumeLayout(False)
        Me.pnlFastTare.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtProductPlu As System.Windows.Forms.TextBox
    Friend WithEvents txtProduct As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents butChangeTare As System.Windows.Forms.Button
    Friend WithEvents butChangePrice As System.Windows.Forms.Button
    Friend WithEvents txtTare As System.Windows.Forms.TextBox
    Friend WithEvents txtPricePerKilo As System.Windows.Forms.TextBox
    Friend WithEvents lblTareLabel As System.Windows.Forms.Label
    Friend WithEvents lblPricePerKiloLabel As System.Windows.Forms.Label
    Friend WithEvents butPrint As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents cmbPackage As System.Windows.Forms.ComboBox
    Friend WithEvents cbFresh As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtNetWeight As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents butChangeNetWeight As System.Windows.Forms.Button
    Friend WithEvents dtpBestBefore As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents butChangeBbdOffset As System.Windows.Forms.Button
    Friend WithEvents txtBbdOffset As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents dtpPackedOn As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents pnlFastTare As System.Windows.Forms.Panel
    Friend WithEvents tsTare As TareSelector
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
End Class

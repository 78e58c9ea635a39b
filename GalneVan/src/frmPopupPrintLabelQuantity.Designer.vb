<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPopupPrintLabelQuantity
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPopupPrintLabelQuantity))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtProductPlu = New System.Windows.Forms.TextBox()
        Me.txtProduct = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.butCount = New System.Windows.Forms.Button()
        Me.txtCount = New System.Windows.Forms.TextBox()
        Me.lblPricePerKiloLabel = New System.Windows.Forms.Label()
        Me.butPrint = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.butChangePrice = New System.Windows.Forms.Button()
        Me.txtPrice = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cbFresh = New System.Windows.Forms.CheckBox()
        Me.cmbPackage = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.dtpPackedOn = New System.Windows.Forms.DateTimePicker()
        Me.butChangeBbdOffset = New System.Windows.Forms.Button()
        Me.txtBbdOffset = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.dtpBestBefore = New System.Windows.Forms.DateTimePicker()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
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
        Me.txtProductPlu.Location = New System.Drawing.Point(134, 12)
        Me.txtProductPlu.Name = "txtProductPlu"
        Me.txtProductPlu.ReadOnly = True
        Me.txtProductPlu.Size = New System.Drawing.Size(354, 29)
        Me.txtProductPlu.TabIndex = 1
        '
        'txtProduct
        '
        Me.txtProduct.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtProduct.Enabled = False
        Me.txtProduct.Location = New System.Drawing.Point(134, 47)
        Me.txtProduct.Name = "txtProduct"
        Me.txtProduct.ReadOnly = True
        Me.txtProduct.Size = New System.Drawing.Size(354, 29)
        Me.txtProduct.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 24)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Product:"
        '
        'butCount
        '
        Me.butCount.Location = New System.Drawing.Point(134, 117)
        Me.butCount.Name = "butCount"
        Me.butCount.Size = New System.Drawing.Size(29, 29)
        Me.butCount.TabIndex = 8
        Me.butCount.UseVisualStyleBackColor = True
        '
        'txtCount
        '
        Me.txtCount.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCount.BackColor = System.Drawing.SystemColors.Window
        Me.txtCount.Enabled = False
        Me.txtCount.Location = New System.Drawing.Point(169, 117)
        Me.txtCount.Name = "txtCount"
        Me.txtCount.ReadOnly = True
        Me.txtCount.Size = New System.Drawing.Size(319, 29)
        Me.txtCount.TabIndex = 9
        Me.txtCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblPricePerKiloLabel
        '
        Me.lblPricePerKiloLabel.AutoSize = True
        Me.lblPricePerKiloLabel.Location = New System.Drawing.Point(12, 120)
        Me.lblPricePerKiloLabel.Name = "lblPricePerKiloLabel"
        Me.lblPricePerKiloLabel.Size = New System.Drawing.Size(65, 24)
        Me.lblPricePerKiloLabel.TabIndex = 7
        Me.lblPricePerKiloLabel.Text = "Count:"
        '
        'butPrint
        '
        Me.butPrint.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butPrint.Font = New System.Drawing.Font("Microsoft Sans Serif", 26.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butPrint.Location = New System.Drawing.Point(0, 0)
        Me.butPrint.Margin = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.butPrint.Name = "butPrint"
        Me.butPrint.Size = New System.Drawing.Size(476, 111)
        Me.butPrint.TabIndex = 21
        Me.butPrint.Text = "Print"
        Me.butPrint.UseVisualStyleBackColor = True
        '
        'butCancel
        '
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 26.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butCancel.Location = New System.Drawing.Point(0, 117)
        Me.butCancel.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(476, 111)
        Me.butCancel.TabIndex = 22
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'butChangePrice
        '
        Me.butChangePrice.Location = New System.Drawing.Point(134, 82)
        Me.butChangePrice.Name = "butChangePrice"
        Me.butChangePrice.Size = New System.Drawing.Size(29, 29)
        Me.butChangePrice.TabIndex = 5
        Me.butChangePrice.UseVisualStyleBackColor = True
        '
        'txtPrice
        '
        Me.txtPrice.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPrice.BackColor = System.Drawing.SystemColors.Window
        Me.txtPrice.Enabled = False
        Me.txtPrice.Location = New System.Drawing.Point(169, 82)
        Me.txtPrice.Name = "txtPrice"
        Me.txtPrice.ReadOnly = True
        Me.txtPrice.Size = New System.Drawing.Size(319, 29)
        Me.txtPrice.TabIndex = 6
        Me.txtPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 85)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(105, 24)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Price each:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 155)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 24)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Fresh:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 190)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(88, 24)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "Package:"
        '
        'cbFresh
        '
        Me.cbFresh.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbFresh.Checked = True
        Me.cbFresh.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbFresh.Location = New System.Drawing.Point(134, 152)
        Me.cbFresh.Name = "cbFresh"
        Me.cbFresh.Size = New System.Drawing.Size(354, 29)
        Me.cbFresh.TabIndex = 11
        Me.cbFresh.UseVisualStyleBackColor = True
        '
        'cmbPackage
        '
        Me.cmbPackage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbPackage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPackage.FormattingEnabled = True
        Me.cmbPackage.Location = New System.Drawing.Point(134, 187)
        Me.cmbPackage.Name = "cmbPackage"
        Me.cmbPackage.Size = New System.Drawing.Size(354, 32)
        Me.cmbPackage.TabIndex = 13
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 247)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(109, 24)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "Packed On:"
        '
        'dtpPackedOn
        '
        Me.dtpPackedOn.Location = New System.Drawing.Point(134, 244)
        Me.dtpPackedOn.Name = "dtpPackedOn"
        Me.dtpPackedOn.Size = New System.Drawing.Size(354, 29)
        Me.dtpPackedOn.TabIndex = 15
        '
        'butChangeBbdOffset
        '
        Me.butChangeBbdOffset.Location = New System.Drawing.Point(134, 279)
        Me.butChangeBbdOffset.Name = "butChangeBbdOffset"
        Me.butChangeBbdOffset.Size = New System.Drawing.Size(29, 29)
        Me.butChangeBbdOffset.TabIndex = 17
        Me.butChangeBbdOffset.UseVisualStyleBackColor = True
        '
        'txtBbdOffset
        '
        Me.txtBbdOffset.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBbdOffset.BackColor = System.Drawing.SystemColors.Window
        Me.txtBbdOffset.Enabled = False
        Me.txtBbdOffset.Location = New System.Drawing.Point(169, 279)
        Me.txtBbdOffset.Name = "txtBbdOffset"
        Me.txtBbdOffset.ReadOnly = True
        Me.txtBbdOffset.Size = New System.Drawing.Size(319, 29)
        Me.txtBbdOffset.TabIndex = 18
        Me.txtBbdOffset.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 282)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(104, 24)
        Me.Label7.TabIndex = 16
        Me.Label7.Text = "BBD Offset:"
        '
        'dtpBestBefore
        '
        Me.dtpBestBefore.Location = New System.Drawing.Point(134, 314)
        Me.dtpBestBefore.Name = "dtpBestBefore"
        Me.dtpBestBefore.Size = New System.Drawing.Size(354, 29)
        Me.dtpBestBefore.TabIndex = 20
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(12, 317)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(111, 24)
        Me.Label8.TabIndex = 19
        Me.Label8.Text = "Best Before:"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.butPrint, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.butCancel, 0, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(12, 349)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(476, 228)
        Me.TableLayoutPanel1.TabIndex = 23
        '
        'frmPopupPrintLabelQuantity
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(500, 589)
        Me.ControlBox = False
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.dtpBestBefore)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.butChangeBbdOffset)
        Me.Controls.Add(Me.txtBbdOffset)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.dtpPackedOn)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cmbPackage)
        Me.Controls.Add(Me.cbFresh)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.butChangePrice)
        Me.Controls.Add(Me.txtPrice)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.butCount)
        Me.Controls.Add(Me.txtCount)
        Me.Controls.Add(Me.lblPricePerKiloLabel)
        Me.Controls.Add(Me.txtProduct)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtProductPlu)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPopupPrintLabelQuantity"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Print Label"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtProductPlu As System.Windows.Forms.TextBox
    Friend WithEvents txtProduct As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents butCount As System.Windows.Forms.Button
    Friend WithEvents txtCount As System.Windows.Forms.TextBox
    Friend WithEvents lblPricePerKiloLabel As System.Windows.Forms.Label
    Friend WithEvents butPrint As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents butChangePrice As System.Windows.Forms.Button
    Friend WithEvents txtPrice As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cbFresh As System.Windows.Forms.CheckBox
    Friend WithEvents cmbPackage As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents dtpPackedOn As System.Windows.Forms.DateTimePicker
    Friend WithEvents butChangeBbdOffset As System.Windows.Forms.Button
    Friend WithEvents txtBbdOffset As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents dtpBestBefore As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
End Class

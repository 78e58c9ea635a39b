<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSecondaryActive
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
        Me.tlpProducts = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.pnlTotal = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tlpCurrentProduct = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblSubTotal = New GalneVan.AutoSizeLabel()
        Me.lblItemName = New GalneVan.AutoSizeLabel()
        Me.lblItemMeasurePriceUnit = New GalneVan.AutoSizeLabel()
        Me.lblItemPrice = New GalneVan.AutoSizeLabel()
        Me.sdmSale = New GalneVan.SaleDisplayMultipart()
        Me.tlpProducts.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlTotal.SuspendLayout()
        Me.tlpCurrentProduct.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlpProducts
        '
        Me.tlpProducts.ColumnCount = 2
        Me.tlpProducts.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpProducts.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpProducts.Controls.Add(Me.tlpCurrentProduct, 0, 0)
        Me.tlpProducts.Controls.Add(Me.Panel1, 1, 0)
        Me.tlpProducts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpProducts.Location = New System.Drawing.Point(0, 0)
        Me.tlpProducts.Margin = New System.Windows.Forms.Padding(0)
        Me.tlpProducts.Name = "tlpProducts"
        Me.tlpProducts.RowCount = 1
        Me.tlpProducts.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpProducts.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpProducts.Size = New System.Drawing.Size(738, 338)
        Me.tlpProducts.TabIndex = 2
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.sdmSale)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(369, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(369, 338)
        Me.Panel1.TabIndex = 3
        '
        'pnlTotal
        '
        Me.pnlTotal.Controls.Add(Me.lblSubTotal)
        Me.pnlTotal.Controls.Add(Me.Label1)
        Me.pnlTotal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTotal.Location = New System.Drawing.Point(1, 203)
        Me.pnlTotal.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlTotal.Name = "pnlTotal"
        Me.pnlTotal.Size = New System.Drawing.Size(367, 134)
        Me.pnlTotal.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(92, 20)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Sub-Total:"
        '
        'tlpCurrentProduct
        '
        Me.tlpCurrentProduct.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.[Single]
        Me.tlpCurrentProduct.ColumnCount = 1
        Me.tlpCurrentProduct.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpCurrentProduct.Controls.Add(Me.pnlTotal, 0, 1)
        Me.tlpCurrentProduct.Controls.Add(Me.TableLayoutPanel2, 0, 0)
        Me.tlpCurrentProduct.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpCurrentProduct.Location = New System.Drawing.Point(0, 0)
        Me.tlpCurrentProduct.Margin = New System.Windows.Forms.Padding(0)
        Me.tlpCurrentProduct.Name = "tlpCurrentProduct"
        Me.tlpCurrentProduct.RowCount = 2
        Me.tlpCurrentProduct.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 60.0!))
        Me.tlpCurrentProduct.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.tlpCurrentProduct.Size = New System.Drawing.Size(369, 338)
        Me.tlpCurrentProduct.TabIndex = 1
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.lblItemName, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.lblItemMeasurePriceUnit, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.lblItemPrice, 0, 2)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(1, 1)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 3
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(367, 201)
        Me.TableLayoutPanel2.TabIndex = 1
        '
        'lblSubTotal
        '
        Me.lblSubTotal.BackColor = System.Drawing.Color.White
        Me.lblSubTotal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSubTotal.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSubTotal.FontSizeMax = New System.Nullable(Of Integer)(96)
        Me.lblSubTotal.ForeColor = System.Drawing.Color.Black
        Me.lblSubTotal.Location = New System.Drawing.Point(0, 20)
        Me.lblSubTotal.Margin = New System.Windows.Forms.Padding(0)
        Me.lblSubTotal.Name = "lblSubTotal"
        Me.lblSubTotal.Size = New System.Drawing.Size(367, 114)
        Me.lblSubTotal.TabIndex = 3
        Me.lblSubTotal.Text = "$1,234.00"
        '
        'lblItemName
        '
        Me.lblItemName.BackColor = System.Drawing.Color.White
        Me.lblItemName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblItemName.FontSizeMax = New System.Nullable(Of Integer)(36)
        Me.lblItemName.ForeColor = System.Drawing.Color.Black
        Me.lblItemName.Location = New System.Drawing.Point(0, 0)
        Me.lblItemName.Margin = New System.Windows.Forms.Padding(0)
        Me.lblItemName.Name = "lblItemName"
        Me.lblItemName.Size = New System.Drawing.Size(367, 66)
        Me.lblItemName.TabIndex = 0
        Me.lblItemName.Text = "Item Name & Blah"
        '
        'lblItemMeasurePriceUnit
        '
        Me.lblItemMeasurePriceUnit.BackColor = System.Drawing.Color.White
        Me.lblItemMeasurePriceUnit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblItemMeasurePriceUnit.FontSizeMax = New System.Nullable(Of Integer)(48)
        Me.lblItemMeasurePriceUnit.ForeColor = System.Drawing.Color.Black
        Me.lblItemMeasurePriceUnit.Location = New System.Drawing.Point(0, 66)
        Me.lblItemMeasurePriceUnit.Margin = New System.Windows.Forms.Padding(0)
        Me.lblItemMeasurePriceUnit.Name = "lblItemMeasurePriceUnit"
        Me.lblItemMeasurePriceUnit.Size = New System.Drawing.Size(367, 66)
        Me.lblItemMeasurePriceUnit.TabIndex = 4
        Me.lblItemMeasurePriceUnit.Text = "5.000 kg NET @ $15.00/kg"
        '
        'lblItemPrice
        '
        Me.lblItemPrice.BackColor = System.Drawing.Color.White
        Me.lblItemPrice.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblItemPrice.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblItemPrice.FontSizeMax = New System.Nullable(Of Integer)(56)
        Me.lblItemPrice.ForeColor = System.Drawing.Color.Black
        Me.lblItemPrice.Location = New System.Drawing.Point(0, 132)
        Me.lblItemPrice.Margin = New System.Windows.Forms.Padding(0)
        Me.lblItemPrice.Name = "lblItemPrice"
        Me.lblItemPrice.Size = New System.Drawing.Size(367, 69)
        Me.lblItemPrice.TabIndex = 2
        Me.lblItemPrice.Text = "$75.00"
        '
        'sdmSale
        '
        Me.sdmSale.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sdmSale.AutoScroll = True
        Me.sdmSale.AutoScrollMinSize = New System.Drawing.Size(0, 21)
        Me.sdmSale.ColumnSeparatorColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.sdmSale.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sdmSale.Location = New System.Drawing.Point(0, 0)
        Me.sdmSale.Margin = New System.Windows.Forms.Padding(0)
        Me.sdmSale.Name = "sdmSale"
        Me.sdmSale.PriceWidth = 70
        Me.sdmSale.QuantityWidth = 45
        Me.sdmSale.RowHeight = 20
        Me.sdmSale.RowSeparatorColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.sdmSale.SelectedItemBackColor = System.Drawing.SystemColors.Highlight
        Me.sdmSale.SelectedItemForeColor = System.Drawing.SystemColors.HighlightText
        Me.sdmSale.SelectedRelatedItemsBackColor = System.Drawing.SystemColors.Highlight
        Me.sdmSale.SelectedRelatedItemsForeColor = System.Drawing.SystemColors.HighlightText
        Me.sdmSale.ShowHeaders = True
        Me.sdmSale.Size = New System.Drawing.Size(369, 338)
        Me.sdmSale.TabIndex = 42
        Me.sdmSale.Text = "SaleDisplayMultipart1"
        '
        'frmSecondaryActive
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(738, 338)
        Me.ControlBox = False
        Me.Controls.Add(Me.tlpProducts)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSecondaryActive"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.tlpProducts.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.pnlTotal.ResumeLayout(False)
        Me.pnlTotal.PerformLayout()
        Me.tlpCurrentProduct.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tlpProducts As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblItemName As GalneVan.AutoSizeLabel
    Friend WithEvents lblItemPrice As GalneVan.AutoSizeLabel
    Friend WithEvents lblSubTotal As GalneVan.AutoSizeLabel
    Friend WithEvents lblItemMeasurePriceUnit As GalneVan.AutoSizeLabel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents sdmSale As GalneVan.SaleDisplayMultipart
    Friend WithEvents pnlTotal As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tlpCurrentProduct As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
End Class

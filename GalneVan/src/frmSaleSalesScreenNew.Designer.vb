<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSaleSalesScreenNew
    Inherits GalneVan.SaleFormBase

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
        Me.dsSale = New GalneVan.dsSaleEntry()
        Me.butProductMenu = New System.Windows.Forms.Button()
        Me.txtProductBarcode = New System.Windows.Forms.TextBox()
        Me.txtProductDescription = New System.Windows.Forms.TextBox()
        Me.txtProductWeight = New System.Windows.Forms.TextBox()
        Me.txtProductPrice = New System.Windows.Forms.TextBox()
        Me.txtProductQuantity = New System.Windows.Forms.TextBox()
        Me.pnlSaleList = New System.Windows.Forms.Panel()
        Me.sdoSaleLines = New GalneVan.SaleDisplayConfigurableNew()
        Me.sdcBarcode = New GalneVan.SaleDisplayColumn()
        Me.sdcDescription = New GalneVan.SaleDisplayColumn()
        Me.sdcQuantity = New GalneVan.SaleDisplayColumn()
        Me.sdcWeight = New GalneVan.SaleDisplayColumn()
        Me.sdcPricePerItem = New GalneVan.SaleDisplayColumn()
        Me.sdcTaxPerItem = New GalneVan.SaleDisplayColumn()
        Me.sdcLineTotal = New GalneVan.SaleDisplayColumn()
        Me.tlpEntry = New System.Windows.Forms.TableLayoutPanel()
        Me.txtProductTax = New System.Windows.Forms.TextBox()
        Me.txtPricePerItem = New System.Windows.Forms.TextBox()
        Me.kpEntry = New GalneVan.Keypad()
        Me.butCancelSale = New System.Windows.Forms.Button()
        Me.butDelete = New System.Windows.Forms.Button()
        Me.butSafeDrop = New System.Windows.Forms.Button()
        Me.butSuspendResume = New System.Windows.Forms.Button()
        Me.butTender = New System.Windows.Forms.Button()
        Me.lblCustomerLabel = New System.Windows.Forms.Label()
        Me.atmManager = New GalneVan.ActiveTextboxManager(Me.components)
        Me.butCancelEntry = New System.Windows.Forms.Button()
        Me.butReprintReceipt = New System.Windows.Forms.Button()
        Me.lblTotalLabel = New System.Windows.Forms.Label()
        Me.txtTotal = New System.Windows.Forms.TextBox()
        Me.lblMarkdownsLabel = New System.Windows.Forms.Label()
        Me.txtMarkdowns = New System.Windows.Forms.TextBox()
        Me.lblSubTotalLabel = New System.Windows.Forms.Label()
        Me.txtSubTotal = New System.Windows.Forms.TextBox()
        Me.lblDiscountsLabel = New System.Windows.Forms.Label()
        Me.txtDiscounts = New System.Windows.Forms.TextBox()
        Me.butCashDrawer = New System.Windows.Forms.Button()
        Me.butQuantity = New System.Windows.Forms.Button()
        Me.butRefund = New System.Windows.Forms.Button()
        Me.lblPostCode = New System.Windows.Forms.Label()
        Me.txtPostcode = New System.Windows.Forms.TextBox()
        Me.cmbCustomer = New System.Windows.Forms.ComboBox()
        Me.butPriceChange = New System.Windows.Forms.Button()
        Me.butProcessInvoice = New System.Windows.Forms.Button()
        Me.lblItemCountLabel = New System.Windows.Forms.Label()
        Me.txtItemCount = New System.Windows.Forms.TextBox()
        Me.butCashier = New System.Windows.Forms.Button()
        Me.timLoginTimer = New System.Windows.Forms.Timer(Me.components)
        Me.butProducts = New System.Windows.Forms.Button()
        Me.butSaleDiscount = New System.Windows.Forms.Button()
        Me.butSaleNotes = New System.Windows.Forms.Button()
        Me.butLineNotes = New System.Windows.Forms.Button()
        Me.butPrintLabel = New System.Windows.Forms.Button()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.StockToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSaleToWaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.DataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDataReload = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.dsSale, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSaleList.SuspendLayout()
        Me.tlpEntry.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'dsSale
        '
        Me.dsSale.DataSetName = "dsSaleEntry"
        Me.dsSale.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'butProductMenu
        '
        Me.butProductMenu.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.butProductMenu.Location = New System.Drawing.Point(12, 387)
        Me.butProductMenu.Name = "butProductMenu"
        Me.butProductMenu.Size = New System.Drawing.Size(96, 63)
        Me.butProductMenu.TabIndex = 11
        Me.butProductMenu.Text = "Prod. Menu"
        Me.butProductMenu.UseVisualStyleBackColor = True
        '
        'txtProductBarcode
        '
        Me.txtProductBarcode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtProductBarcode.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtProductBarcode.Location = New System.Drawing.Point(0, 0)
        Me.txtProductBarcode.Margin = New System.Windows.Forms.Padding(0)
        Me.txtProductBarcode.Name = "txtProductBarcode"
        Me.txtProductBarcode.Size = New System.Drawing.Size(140, 29)
        Me.txtProductBarcode.TabIndex = 1
        '
        'txtProductDescription
        '
        Me.txtProductDescription.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtProductDescription.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtProductDescription.Enabled = False
        Me.txtProductDescription.Location = New System.Drawing.Point(140, 0)
        Me.txtProductDescription.Margin = New System.Windows.Forms.Padding(0)
        Me.txtProductDescription.Name = "txtProductDescription"
        Me.txtProductDescription.ReadOnly = True
        Me.txtProductDescription.Size = New System.Drawing.Size(210, 29)
        Me.txtProductDescription.TabIndex = 2
        '
        'txtProductWeight
        '
        Me.txtProductWeight.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtProductWeight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtProductWeight.Location = New System.Drawing.Point(480, 0)
        Me.txtProductWeight.Margin = New System.Windows.Forms.Padding(0)
        Me.txtProductWeight.Name = "txtProductWeight"
        Me.txtProductWeight.Size = New System.Drawing.Size(130, 29)
        Me.txtProductWeight.TabIndex = 4
        Me.txtProductWeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtProductPrice
        '
        Me.txtProductPrice.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtProductPrice.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtProductPrice.Location = New System.Drawing.Point(870, 0)
        Me.txtProductPrice.Margin = New System.Windows.Forms.Padding(0)
        Me.txtProductPrice.Name = "txtProductPrice"
        Me.txtProductPrice.ReadOnly = True
        Me.txtProductPrice.Size = New System.Drawing.Size(130, 29)
        Me.txtProductPrice.TabIndex = 6
        Me.txtProductPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtProductQuantity
        '
        Me.txtProductQuantity.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtProductQuantity.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtProductQuantity.Location = New System.Drawing.Point(350, 0)
        Me.txtProductQuantity.Margin = New System.Windows.Forms.Padding(0)
        Me.txtProductQuantity.Name = "txtProductQuantity"
        Me.txtProductQuantity.Size = New System.Drawing.Size(130, 29)
        Me.txtProductQuantity.TabIndex = 3
        Me.txtProductQuantity.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'pnlSaleList
        '
        Me.pnlSaleList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlSaleList.Controls.Add(Me.sdoSaleLines)
        Me.pnlSaleList.Controls.Add(Me.tlpEntry)
        Me.pnlSaleList.Location = New System.Drawing.Point(12, 50)
        Me.pnlSaleList.Name = "pnlSaleList"
        Me.pnlSaleList.Size = New System.Drawing.Size(1000, 262)
        Me.pnlSaleList.TabIndex = 4
        '
        'sdoSaleLines
        '
        Me.sdoSaleLines.AutoScroll = True
        Me.sdoSaleLines.AutoScrollMinSize = New System.Drawing.Size(0, 33)
        Me.sdoSaleLines.Columns.Add(Me.sdcBarcode)
        Me.sdoSaleLines.Columns.Add(Me.sdcDescription)
        Me.sdoSaleLines.Columns.Add(Me.sdcQuantity)
        Me.sdoSaleLines.Columns.Add(Me.sdcWeight)
        Me.sdoSaleLines.Columns.Add(Me.sdcPricePerItem)
        Me.sdoSaleLines.Columns.Add(Me.sdcTaxPerItem)
        Me.sdoSaleLines.Columns.Add(Me.sdcLineTotal)
        Me.sdoSaleLines.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sdoSaleLines.HeaderFont = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sdoSaleLines.HeaderSeparatorColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.sdoSaleLines.Location = New System.Drawing.Point(0, 0)
        Me.sdoSaleLines.Margin = New System.Windows.Forms.Padding(0)
        Me.sdoSaleLines.Name = "sdoSaleLines"
        Me.sdoSaleLines.NotesIndent = 32
        Me.sdoSaleLines.RowBackColorAlternate = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.sdoSaleLines.SelectedItemBackColor = System.Drawing.SystemColors.Highlight
        Me.sdoSaleLines.SelectedItemForeColor = System.Drawing.SystemColors.HighlightText
        Me.sdoSaleLines.ShowHeaders = True
        Me.sdoSaleLines.Size = New System.Drawing.Size(1000, 233)
        Me.sdoSaleLines.TabIndex = 0
        Me.sdoSaleLines.Text = "SaleDisplayConfigurableNew1"
        '
        'sdcBarcode
        '
        Me.sdcBarcode.Caption = "Item Barcode"
        Me.sdcBarcode.DataMember = "Barcode"
        Me.sdcBarcode.Name = "sdcBarcode"
        Me.sdcBarcode.Width = 139
        '
        'sdcDescription
        '
        Me.sdcDescription.AutoSize = True
        Me.sdcDescription.Caption = "Description"
        Me.sdcDescription.DataMember = "Description"
        Me.sdcDescription.DisplayType = GalneVan.SaleDisplayColumnDisplayTypeEnum.Description
        Me.sdcDescription.Name = "sdcDescription"
        Me.sdcDescription.NotesColumn = True
        '
        'sdcQuantity
        '
        Me.sdcQuantity.Alignment = System.Drawing.StringAlignment.Far
        Me.sdcQuantity.Caption = "Quantity"
        Me.sdcQuantity.DataMember = "Quantity"
        Me.sdcQuantity.DisplayType = GalneVan.SaleDisplayColumnDisplayTypeEnum.Quantity
        Me.sdcQuantity.Name = "sdcQuantity"
        '
        'sdcWeight
        '
        Me.sdcWeight.Alignment = System.Drawing.StringAlignment.Far
        Me.sdcWeight.Caption = "Net Weight"
        Me.sdcWeight.DataMember = "Weight"
        Me.sdcWeight.DisplayType = GalneVan.SaleDisplayColumnDisplayTypeEnum.Weight
        Me.sdcWeight.Format = "{0} kg"
        Me.sdcWeight.Name = "sdcWeight"
        '
        'sdcPricePerItem
        '
        Me.sdcPricePerItem.Alignment = System.Drawing.StringAlignment.Far
        Me.sdcPricePerItem.Caption = "Price/Unit"
        Me.sdcPricePerItem.DataMember = "PricePerUnit"
        Me.sdcPricePerItem.DataMember2 = "PriceBreakPricePerUnitIncTax"
        Me.sdcPricePerItem.DisplayType = GalneVan.SaleDisplayColumnDisplayTypeEnum.PricePerItem
        Me.sdcPricePerItem.Format = "{0:C2}"
        Me.sdcPricePerItem.Name = "sdcPricePerItem"
        '
        'sdcTaxPerItem
        '
        Me.sdcTaxPerItem.Alignment = System.Drawing.StringAlignment.Far
        Me.sdcTaxPerItem.Caption = "Total Tax"
        Me.sdcTaxPerItem.DataMember = "TaxTotal"
        Me.sdcTaxPerItem.Format = "{0:C2}"
        Me.sdcTaxPerItem.Name = "sdcTaxPerItem"
        '
        'sdcLineTotal
        '
        Me.sdcLineTotal.Alignment = System.Drawing.StringAlignment.Far
        Me.sdcLineTotal.Caption = "Total Price"
        Me.sdcLineTotal.DataMember = "GrandTotal"
        Me.sdcLineTotal.Format = "{0:C2}"
        Me.sdcLineTotal.Name = "sdcLineTotal"
        '
        'tlpEntry
        '
        Me.tlpEntry.ColumnCount = 7
        Me.tlpEntry.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 140.0!))
        Me.tlpEntry.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpEntry.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 130.0!))
        Me.tlpEntry.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 130.0!))
        Me.tlpEntry.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 130.0!))
        Me.tlpEntry.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 130.0!))
        Me.tlpEntry.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 130.0!))
        Me.tlpEntry.Controls.Add(Me.txtProductBarcode, 0, 0)
        Me.tlpEntry.Controls.Add(Me.txtProductPrice, 6, 0)
        Me.tlpEntry.Controls.Add(Me.txtProductDescription, 1, 0)
        Me.tlpEntry.Controls.Add(Me.txtProductTax, 5, 0)
        Me.tlpEntry.Controls.Add(Me.txtProductQuantity, 2, 0)
        Me.tlpEntry.Controls.Add(Me.txtPricePerItem, 4, 0)
        Me.tlpEntry.Controls.Add(Me.txtProductWeight, 3, 0)
        Me.tlpEntry.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tlpEntry.Location = New System.Drawing.Point(0, 233)
        Me.tlpEntry.Margin = New System.Windows.Forms.Padding(0)
        Me.tlpEntry.Name = "tlpEntry"
        Me.tlpEntry.RowCount = 1
        Me.tlpEntry.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpEntry.Size = New System.Drawing.Size(1000, 29)
        Me.tlpEntry.TabIndex = 8
        '
        'txtProductTax
        '
        Me.txtProductTax.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtProductTax.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtProductTax.Enabled = False
        Me.txtProductTax.Location = New System.Drawing.Point(740, 0)
        Me.txtProductTax.Margin = New System.Windows.Forms.Padding(0)
        Me.txtProductTax.Name = "txtProductTax"
        Me.txtProductTax.ReadOnly = True
        Me.txtProductTax.Size = New System.Drawing.Size(130, 29)
        Me.txtProductTax.TabIndex = 5
        Me.txtProductTax.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtPricePerItem
        '
        Me.txtPricePerItem.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPricePerItem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPricePerItem.Enabled = False
        Me.txtPricePerItem.Location = New System.Drawing.Point(610, 0)
        Me.txtPricePerItem.Margin = New System.Windows.Forms.Padding(0)
        Me.txtPricePerItem.Name = "txtPricePerItem"
        Me.txtPricePerItem.ReadOnly = True
        Me.txtPricePerItem.Size = New System.Drawing.Size(130, 29)
        Me.txtPricePerItem.TabIndex = 8
        Me.txtPricePerItem.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'kpEntry
        '
        Me.kpEntry.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.kpEntry.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.kpEntry.Location = New System.Drawing.Point(742, 318)
        Me.kpEntry.Name = "kpEntry"
        Me.kpEntry.Size = New System.Drawing.Size(270, 270)
        Me.kpEntry.TabIndex = 33
        '
        'butCancelSale
        '
        Me.butCancelSale.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.butCancelSale.Location = New System.Drawing.Point(114, 387)
        Me.butCancelSale.Name = "butCancelSale"
        Me.butCancelSale.Size = New System.Drawing.Size(96, 63)
        Me.butCancelSale.TabIndex = 12
        Me.butCancelSale.Text = "Clear Sale"
        Me.butCancelSale.UseVisualStyleBackColor = True
        '
        'butDelete
        '
        Me.butDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.butDelete.Location = New System.Drawing.Point(114, 318)
        Me.butDelete.Name = "butDelete"
        Me.butDelete.Size = New System.Drawing.Size(96, 63)
        Me.butDelete.TabIndex = 6
        Me.butDelete.Text = "Delete Row"
        Me.butDelete.UseVisualStyleBackColor = True
        '
        'butSafeDrop
        '
        Me.butSafeDrop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.butSafeDrop.Location = New System.Drawing.Point(114, 525)
        Me.butSafeDrop.Name = "butSafeDrop"
        Me.butSafeDrop.Size = New System.Drawing.Size(96, 63)
        Me.butSafeDrop.TabIndex = 20
        Me.butSafeDrop.Text = "Safe Drop"
        Me.butSafeDrop.UseVisualStyleBackColor = True
        '
        'butSuspendResume
        '
        Me.butSuspendResume.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.butSuspendResume.Location = New System.Drawing.Point(114, 456)
        Me.butSuspendResume.Name = "butSuspendResume"
        Me.butSuspendResume.Size = New System.Drawing.Size(96, 63)
        Me.butSuspendResume.TabIndex = 16
        Me.butSuspendResume.Text = "Resume"
        Me.butSuspendResume.UseVisualStyleBackColor = True
        '
        'butTender
        '
        Me.butTender.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.butTender.Location = New System.Drawing.Point(12, 525)
        Me.butTender.Name = "butTender"
        Me.butTender.Size = New System.Drawing.Size(96, 63)
        Me.butTender.TabIndex = 19
        Me.butTender.Text = "Tender"
        Me.butTender.UseVisualStyleBackColor = True
        '
        'lblCustomerLabel
        '
        Me.lblCustomerLabel.AutoSize = True
        Me.lblCustomerLabel.Location = New System.Drawing.Point(12, 15)
        Me.lblCustomerLabel.Name = "lblCustomerLabel"
        Me.lblCustomerLabel.Size = New System.Drawing.Size(96, 24)
        Me.lblCustomerLabel.TabIndex = 0
        Me.lblCustomerLabel.Text = "Customer:"
        '
        'atmManager
        '
        Me.atmManager.EnterKeyBehaviour = False
        Me.atmManager.KeyInputControl = Me.kpEntry
        '
        'butCancelEntry
        '
        Me.butCancelEntry.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.butCancelEntry.Enabled = False
        Me.butCancelEntry.Location = New System.Drawing.Point(12, 318)
        Me.butCancelEntry.Name = "butCancelEntry"
        Me.butCancelEntry.Size = New System.Drawing.Size(96, 63)
        Me.butCancelEntry.TabIndex = 5
        Me.butCancelEntry.Text = "Cancel Entry"
        Me.butCancelEntry.UseVisualStyleBackColor = True
        '
        'butReprintReceipt
        '
        Me.butReprintReceipt.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.butReprintReceipt.Location = New System.Drawing.Point(12, 456)
        Me.butReprintReceipt.Name = "butReprintReceipt"
        Me.butReprintReceipt.Size = New System.Drawing.Size(96, 63)
        Me.butReprintReceipt.TabIndex = 15
        Me.butReprintReceipt.Text = "Reprint Recpt"
        Me.butReprintReceipt.UseVisualStyleBackColor = True
        '
        'lblTotalLabel
        '
        Me.lblTotalLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblTotalLabel.AutoSize = True
        Me.lblTotalLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotalLabel.Location = New System.Drawing.Point(420, 551)
        Me.lblTotalLabel.Name = "lblTotalLabel"
        Me.lblTotalLabel.Size = New System.Drawing.Size(88, 33)
        Me.lblTotalLabel.TabIndex = 31
        Me.lblTotalLabel.Text = "Total:"
        '
        'txtTotal
        '
        Me.txtTotal.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTotal.BackColor = System.Drawing.Color.White
        Me.txtTotal.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTotal.ForeColor = System.Drawing.Color.Black
        Me.txtTotal.Location = New System.Drawing.Point(540, 548)
        Me.txtTotal.Name = "txtTotal"
        Me.txtTotal.ReadOnly = True
        Me.txtTotal.Size = New System.Drawing.Size(196, 40)
        Me.txtTotal.TabIndex = 32
        Me.txtTotal.Text = "$1,000,000.00"
        Me.txtTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblMarkdownsLabel
        '
        Me.lblMarkdownsLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblMarkdownsLabel.AutoSize = True
        Me.lblMarkdownsLabel.Location = New System.Drawing.Point(422, 481)
        Me.lblMarkdownsLabel.Name = "lblMarkdownsLabel"
        Me.lblMarkdownsLabel.Size = New System.Drawing.Size(112, 24)
        Me.lblMarkdownsLabel.TabIndex = 27
        Me.lblMarkdownsLabel.Text = "Markdowns:"
        '
        'txtMarkdowns
        '
        Me.txtMarkdowns.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMarkdowns.BackColor = System.Drawing.Color.White
        Me.txtMarkdowns.ForeColor = System.Drawing.Color.Black
        Me.txtMarkdowns.Location = New System.Drawing.Point(540, 478)
        Me.txtMarkdowns.Name = "txtMarkdowns"
        Me.txtMarkdowns.ReadOnly = True
        Me.txtMarkdowns.Size = New System.Drawing.Size(196, 29)
        Me.txtMarkdowns.TabIndex = 28
        Me.txtMarkdowns.Text = "$1,000,000.00"
        Me.txtMarkdowns.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblSubTotalLabel
        '
        Me.lblSubTotalLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSubTotalLabel.AutoSize = True
        Me.lblSubTotalLabel.Location = New System.Drawing.Point(422, 446)
        Me.lblSubTotalLabel.Name = "lblSubTotalLabel"
        Me.lblSubTotalLabel.Size = New System.Drawing.Size(96, 24)
        Me.lblSubTotalLabel.TabIndex = 25
        Me.lblSubTotalLabel.Text = "Sub-Total:"
        '
        'txtSubTotal
        '
        Me.txtSubTotal.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSubTotal.BackColor = System.Drawing.Color.White
        Me.txtSubTotal.ForeColor = System.Drawing.Color.Black
        Me.txtSubTotal.Location = New System.Drawing.Point(540, 443)
        Me.txtSubTotal.Name = "txtSubTotal"
        Me.txtSubTotal.ReadOnly = True
        Me.txtSubTotal.Size = New System.Drawing.Size(196, 29)
        Me.txtSubTotal.TabIndex = 26
        Me.txtSubTotal.Text = "$1,000,000.00"
        Me.txtSubTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblDiscountsLabel
        '
        Me.lblDiscountsLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblDiscountsLabel.AutoSize = True
        Me.lblDiscountsLabel.Location = New System.Drawing.Point(422, 516)
        Me.lblDiscountsLabel.Name = "lblDiscountsLabel"
        Me.lblDiscountsLabel.Size = New System.Drawing.Size(97, 24)
        Me.lblDiscountsLabel.TabIndex = 29
        Me.lblDiscountsLabel.Text = "Discounts:"
        '
        'txtDiscounts
        '
        Me.txtDiscounts.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDiscounts.BackColor = System.Drawing.Color.White
        Me.txtDiscounts.ForeColor = System.Drawing.Color.Black
        Me.txtDiscounts.Location = New System.Drawing.Point(540, 513)
        Me.txtDiscounts.Name = "txtDiscounts"
        Me.txtDiscounts.ReadOnly = True
        Me.txtDiscounts.Size = New System.Drawing.Size(196, 29)
        Me.txtDiscounts.TabIndex = 30
        Me.txtDiscounts.Text = "$1,000,000.00"
        Me.txtDiscounts.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'butCashDrawer
        '
        Me.butCashDrawer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.butCashDrawer.Location = New System.Drawing.Point(216, 525)
        Me.butCashDrawer.Name = "butCashDrawer"
        Me.butCashDrawer.Size = New System.Drawing.Size(96, 63)
        Me.butCashDrawer.TabIndex = 21
        Me.butCashDrawer.Text = "..."
        Me.butCashDrawer.UseVisualStyleBackColor = True
        '
        'butQuantity
        '
        Me.butQuantity.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.butQuantity.Enabled = False
        Me.butQuantity.Location = New System.Drawing.Point(216, 318)
        Me.butQuantity.Name = "butQuantity"
        Me.butQuantity.Size = New System.Drawing.Size(96, 63)
        Me.butQuantity.TabIndex = 7
        Me.butQuantity.Text = "Change Wt/Qty"
        Me.butQuantity.UseVisualStyleBackColor = True
        '
        'butRefund
        '
        Me.butRefund.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.butRefund.Enabled = False
        Me.butRefund.Location = New System.Drawing.Point(216, 387)
        Me.butRefund.Name = "butRefund"
        Me.butRefund.Size = New System.Drawing.Size(96, 63)
        Me.butRefund.TabIndex = 13
        Me.butRefund.Text = "Refund Row"
        Me.butRefund.UseVisualStyleBackColor = True
        '
        'lblPostCode
        '
        Me.lblPostCode.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPostCode.AutoSize = True
        Me.lblPostCode.Location = New System.Drawing.Point(834, 15)
        Me.lblPostCode.Name = "lblPostCode"
        Me.lblPostCode.Size = New System.Drawing.Size(94, 24)
        Me.lblPostCode.TabIndex = 2
        Me.lblPostCode.Text = "Postcode:"
        '
        'txtPostcode
        '
        Me.txtPostcode.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPostcode.BackColor = System.Drawing.Color.White
        Me.txtPostcode.ForeColor = System.Drawing.Color.Black
        Me.txtPostcode.Location = New System.Drawing.Point(934, 12)
        Me.txtPostcode.Name = "txtPostcode"
        Me.txtPostcode.Size = New System.Drawing.Size(78, 29)
        Me.txtPostcode.TabIndex = 3
        '
        'cmbCustomer
        '
        Me.cmbCustomer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbCustomer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCustomer.FormattingEnabled = True
        Me.cmbCustomer.Location = New System.Drawing.Point(114, 12)
        Me.cmbCustomer.Name = "cmbCustomer"
        Me.cmbCustomer.Size = New System.Drawing.Size(714, 32)
        Me.cmbCustomer.TabIndex = 1
        '
        'butPriceChange
        '
        Me.butPriceChange.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.butPriceChange.Enabled = False
        Me.butPriceChange.Location = New System.Drawing.Point(216, 456)
        Me.butPriceChange.Name = "butPriceChange"
        Me.butPriceChange.Size = New System.Drawing.Size(96, 63)
        Me.butPriceChange.TabIndex = 17
        Me.butPriceChange.Text = "Mark Down"
        Me.butPriceChange.UseVisualStyleBackColor = True
        '
        'butProcessInvoice
        '
        Me.butProcessInvoice.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.butProcessInvoice.Enabled = False
        Me.butProcessInvoice.Location = New System.Drawing.Point(318, 525)
        Me.butProcessInvoice.Name = "butProcessInvoice"
        Me.butProcessInvoice.Size = New System.Drawing.Size(96, 63)
        Me.butProcessInvoice.TabIndex = 22
        Me.butProcessInvoice.Text = "Process Invoice"
        Me.butProcessInvoice.UseVisualStyleBackColor = True
        '
        'lblItemCountLabel
        '
        Me.lblItemCountLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblItemCountLabel.AutoSize = True
        Me.lblItemCountLabel.Location = New System.Drawing.Point(422, 411)
        Me.lblItemCountLabel.Name = "lblItemCountLabel"
        Me.lblItemCountLabel.Size = New System.Drawing.Size(105, 24)
        Me.lblItemCountLabel.TabIndex = 23
        Me.lblItemCountLabel.Text = "Item Count:"
        '
        'txtItemCount
        '
        Me.txtItemCount.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtItemCount.BackColor = System.Drawing.Color.White
        Me.txtItemCount.ForeColor = System.Drawing.Color.Black
        Me.txtItemCount.Location = New System.Drawing.Point(540, 408)
        Me.txtItemCount.Name = "txtItemCount"
        Me.txtItemCount.ReadOnly = True
        Me.txtItemCount.Size = New System.Drawing.Size(196, 29)
        Me.txtItemCount.TabIndex = 24
        Me.txtItemCount.Text = "1,000"
        Me.txtItemCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'butCashier
        '
        Me.butCashier.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.butCashier.Location = New System.Drawing.Point(318, 456)
        Me.butCashier.Name = "butCashier"
        Me.butCashier.Size = New System.Drawing.Size(96, 63)
        Me.butCashier.TabIndex = 18
        Me.butCashier.Text = "Cashier"
        Me.butCashier.UseVisualStyleBackColor = True
        '
        'timLoginTimer
        '
        Me.timLoginTimer.Enabled = True
        Me.timLoginTimer.Interval = 10000
        '
        'butProducts
        '
        Me.butProducts.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.butProducts.Location = New System.Drawing.Point(318, 387)
        Me.butProducts.Name = "butProducts"
        Me.butProducts.Size = New System.Drawing.Size(96, 63)
        Me.butProducts.TabIndex = 14
        Me.butProducts.Text = "Products"
        Me.butProducts.UseVisualStyleBackColor = True
        '
        'butSaleDiscount
        '
        Me.butSaleDiscount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.butSaleDiscount.Location = New System.Drawing.Point(318, 318)
        Me.butSaleDiscount.Name = "butSaleDiscount"
        Me.butSaleDiscount.Size = New System.Drawing.Size(96, 63)
        Me.butSaleDiscount.TabIndex = 8
        Me.butSaleDiscount.Text = "Sale Discount"
        Me.butSaleDiscount.UseVisualStyleBackColor = True
        '
        'butSaleNotes
        '
        Me.butSaleNotes.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.butSaleNotes.Location = New System.Drawing.Point(420, 318)
        Me.butSaleNotes.Name = "butSaleNotes"
        Me.butSaleNotes.Size = New System.Drawing.Size(96, 63)
        Me.butSaleNotes.TabIndex = 9
        Me.butSaleNotes.Text = "Sale Notes"
        Me.butSaleNotes.UseVisualStyleBackColor = True
        '
        'butLineNotes
        '
        Me.butLineNotes.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.butLineNotes.Location = New System.Drawing.Point(522, 318)
        Me.butLineNotes.Name = "butLineNotes"
        Me.butLineNotes.Size = New System.Drawing.Size(96, 63)
        Me.butLineNotes.TabIndex = 10
        Me.butLineNotes.Text = "Line Notes"
        Me.butLineNotes.UseVisualStyleBackColor = True
        '
        'butPrintLabel
        '
        Me.butPrintLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.butPrintLabel.Enabled = False
        Me.butPrintLabel.Location = New System.Drawing.Point(624, 318)
        Me.butPrintLabel.Name = "butPrintLabel"
        Me.butPrintLabel.Size = New System.Drawing.Size(96, 63)
        Me.butPrintLabel.TabIndex = 34
        Me.butPrintLabel.Text = "Print Label"
        Me.butPrintLabel.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StockToolStripMenuItem, Me.DataToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1024, 24)
        Me.MenuStrip1.TabIndex = 35
        Me.MenuStrip1.Text = "MenuStrip1"
        Me.MenuStrip1.Visible = False
        '
        'StockToolStripMenuItem
        '
        Me.StockToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSaleToWaste})
        Me.StockToolStripMenuItem.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.StockToolStripMenuItem.Name = "StockToolStripMenuItem"
        Me.StockToolStripMenuItem.Size = New System.Drawing.Size(48, 20)
        Me.StockToolStripMenuItem.Text = "Stock"
        '
        'mnuSaleToWaste
        '
        Me.mnuSaleToWaste.Enabled = False
        Me.mnuSaleToWaste.Name = "mnuSaleToWaste"
        Me.mnuSaleToWaste.Size = New System.Drawing.Size(186, 22)
        Me.mnuSaleToWaste.Text = "Send Sale to Wastage"
        '
        'DataToolStripMenuItem
        '
        Me.DataToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDataReload})
        Me.DataToolStripMenuItem.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.DataToolStripMenuItem.Name = "DataToolStripMenuItem"
        Me.DataToolStripMenuItem.Size = New System.Drawing.Size(54, 20)
        Me.DataToolStripMenuItem.Text = "Debug"
        '
        'mnuDataReload
        '
        Me.mnuDataReload.Name = "mnuDataReload"
        Me.mnuDataReload.Size = New System.Drawing.Size(180, 22)
        Me.mnuDataReload.Text = "Reload Data..."
        '
        'frmSaleSalesScreenNew
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1024, 600)
        Me.ControlBox = False
        Me.Controls.Add(Me.butPrintLabel)
        Me.Controls.Add(Me.butLineNotes)
        Me.Controls.Add(Me.butSaleNotes)
        Me.Controls.Add(Me.butSaleDiscount)
        Me.Controls.Add(Me.butProducts)
        Me.Controls.Add(Me.butCashier)
        Me.Controls.Add(Me.txtItemCount)
        Me.Controls.Add(Me.lblItemCountLabel)
        Me.Controls.Add(Me.butProcessInvoice)
        Me.Controls.Add(Me.butPriceChange)
        Me.Controls.Add(Me.cmbCustomer)
        Me.Controls.Add(Me.lblPostCode)
        Me.Controls.Add(Me.txtPostcode)
        Me.Controls.Add(Me.lblMarkdownsLabel)
        Me.Controls.Add(Me.txtMarkdowns)
        Me.Controls.Add(Me.lblSubTotalLabel)
        Me.Controls.Add(Me.txtSubTotal)
        Me.Controls.Add(Me.lblDiscountsLabel)
        Me.Controls.Add(Me.butRefund)
        Me.Controls.Add(Me.txtDiscounts)
        Me.Controls.Add(Me.butQuantity)
        Me.Controls.Add(Me.lblTotalLabel)
        Me.Controls.Add(Me.butCashDrawer)
        Me.Controls.Add(Me.txtTotal)
        Me.Controls.Add(Me.butReprintReceipt)
        Me.Controls.Add(Me.butCancelEntry)
        Me.Controls.Add(Me.lblCustomerLabel)
        Me.Controls.Add(Me.butTender)
        Me.Controls.Add(Me.butSuspendResume)
        Me.Controls.Add(Me.butSafeDrop)
        Me.Controls.Add(Me.butDelete)
        Me.Controls.Add(Me.butCancelSale)
        Me.Controls.Add(Me.kpEntry)
        Me.Controls.Add(Me.pnlSaleList)
        Me.Controls.Add(Me.butProductMenu)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSaleSalesScreenNew"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Sale Screen"
        Me.UsesScale = True
        Me.UsesScanner = True
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.dsSale, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSaleList.ResumeLayout(False)
        Me.tlpEntry.ResumeLayout(False)
        Me.tlpEntry.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents butProductMenu As System.Windows.Forms.Button
    Friend WithEvents txtProductBarcode As System.Windows.Forms.TextBox
    Friend WithEvents txtProductDescription As System.Windows.Forms.TextBox
    Friend WithEvents txtProductWeight As System.Windows.Forms.TextBox
    Friend WithEvents txtProductPrice As System.Windows.Forms.TextBox
    Friend WithEvents txtProductQuantity As System.Windows.Forms.TextBox
    Friend WithEvents pnlSaleList As System.Windows.Forms.Panel
    Friend WithEvents kpEntry As Keypad
    Friend WithEvents butCancelSale As System.Windows.Forms.Button
    Friend WithEvents butDelete As System.Windows.Forms.Button
    Friend WithEvents butSafeDrop As System.Windows.Forms.Button
    Friend WithEvents butSuspendResume As System.Windows.Forms.Button
    Friend WithEvents butTender As System.Windows.Forms.Button
    Friend WithEvents lblCustomerLabel As System.Windows.Forms.Label
    Friend WithEvents atmManager As GalneVan.ActiveTextboxManager
    Friend WithEvents butCancelEntry As System.Windows.Forms.Button
    Friend WithEvents butReprintReceipt As System.Windows.Forms.Button
    Friend WithEvents lblTotalLabel As System.Windows.Forms.Label
    Friend WithEvents txtTotal As System.Windows.Forms.TextBox
    Friend WithEvents lblSubTotalLabel As System.Windows.Forms.Label
    Friend WithEvents txtSubTotal As System.Windows.Forms.TextBox
    Friend WithEvents lblDiscountsLabel As System.Windows.Forms.Label
    Friend WithEvents txtDiscounts As System.Windows.Forms.TextBox
    Friend WithEvents lblMarkdownsLabel As System.Windows.Forms.Label
    Friend WithEvents txtMarkdowns As System.Windows.Forms.TextBox
    Friend WithEvents butCashDrawer As System.Windows.Forms.Button
    Friend WithEvents butQuantity As System.Windows.Forms.Button
    Friend WithEvents dsSale As GalneVan.dsSaleEntry
    Friend WithEvents butRefund As System.Windows.Forms.Button
    Friend WithEvents lblPostCode As System.Windows.Forms.Label
    Friend WithEvents txtPostcode As System.Windows.Forms.TextBox
    Friend WithEvents cmbCustomer As System.Windows.Forms.ComboBox
    Friend WithEvents butPriceChange As System.Windows.Forms.Button
    Friend WithEvents butProcessInvoice As System.Windows.Forms.Button
    Friend WithEvents txtProductTax As System.Windows.Forms.TextBox
    Friend WithEvents lblItemCountLabel As System.Windows.Forms.Label
    Friend WithEvents txtItemCount As System.Windows.Forms.TextBox
    Friend WithEvents butCashier As System.Windows.Forms.Button
    Private WithEvents timLoginTimer As System.Windows.Forms.Timer
    Friend WithEvents butProducts As System.Windows.Forms.Button
    Friend WithEvents butSaleDiscount As System.Windows.Forms.Button
    Friend WithEvents butSaleNotes As System.Windows.Forms.Button
    Friend WithEvents sdoSaleLines As GalneVan.SaleDisplayConfigurableNew
    Friend WithEvents sdcBarcode As GalneVan.SaleDisplayColumn
    Friend WithEvents sdcDescription As GalneVan.SaleDisplayColumn
    Friend WithEvents sdcQuantity As GalneVan.SaleDisplayColumn
    Friend WithEvents sdcWeight As GalneVan.SaleDisplayColumn
    Friend WithEvents sdcPricePerItem As GalneVan.SaleDisplayColumn
    Friend WithEvents sdcTaxPerItem As GalneVan.SaleDisplayColumn
    Friend WithEvents sdcLineTotal As GalneVan.SaleDisplayColumn
    Friend WithEvents butLineNotes As System.Windows.Forms.Button
    Friend WithEvents butPrintLabel As System.Windows.Forms.Button
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents StockToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSaleToWaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtPricePerItem As System.Windows.Forms.TextBox
    Friend WithEvents tlpEntry As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents DataToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents mnuDataReload As ToolStripMenuItem
End Class

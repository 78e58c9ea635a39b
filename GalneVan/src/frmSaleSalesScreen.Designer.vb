<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSaleSalesScreen
    Inherits GalneVan.SaleFormBase

    Private WithEvents m_smSaleManager As SaleManager

    Private m_pkpKitProcessor As New PosKitProcessor

    Private WithEvents m_psSync As PosSync

    Private m_blnHotCashierSelectActive As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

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
        Me.sdoSaleLines = New GalneVan.SaleDisplayConfigurableEntry()
        Me.sdcBarcode = New GalneVan.SaleDisplayColumn()
        Me.sdcDescription = New GalneVan.SaleDisplayColumn()
        Me.sdcQuantity = New GalneVan.SaleDisplayColumn()
        Me.sdcWeight = New GalneVan.SaleDisplayColumn()
        Me.sdcPricePerItem = New GalneVan.SaleDisplayColumn()
        Me.sdcTaxPerItem = New GalneVan.SaleDisplayColumn()
        Me.sdcLineTotal = New GalneVan.SaleDisplayColumn()
        Me.kpEntry = New GalneVan.Keypad()
        Me.lblCustomerLabel = New System.Windows.Forms.Label()
        Me.lblPostCode = New System.Windows.Forms.Label()
        Me.txtPostcode = New System.Windows.Forms.TextBox()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.StockToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSaleToWaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReceiptToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuReceiptPrintQuote = New System.Windows.Forms.ToolStripMenuItem()
        Me.DataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDebugShowSaleInternals = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDebugRecalcSale = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDebugCompareTotals = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDebugCrashRecoverable = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDebugLoadSaleID = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMenuShopifyOrderPick = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMenuCashAdjustment = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMenuRefundSale = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlSaleContainer = New System.Windows.Forms.Panel()
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.pbpButtons = New GalneVan.PosButtonsPanel()
        Me.lblCustomer = New System.Windows.Forms.Label()
        Me.butCustomer = New System.Windows.Forms.Button()
        Me.rtiTables = New GalneVan.RestaurantTableInterface()
        Me.timTableTimer = New System.Windows.Forms.Timer(Me.components)
        Me.tmTimeout = New GalneVan.TimeoutManager()
        Me.MenuStrip1.SuspendLayout()
        Me.pnlSaleContainer.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'sdoSaleLines
        '
        Me.sdoSaleLines.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sdoSaleLines.AutoScroll = True
        Me.sdoSaleLines.AutoScrollMinSize = New System.Drawing.Size(0, 33)
        Me.sdoSaleLines.Columns.Add(Me.sdcBarcode)
        Me.sdoSaleLines.Columns.Add(Me.sdcDescription)
        Me.sdoSaleLines.Columns.Add(Me.sdcQuantity)
        Me.sdoSaleLines.Columns.Add(Me.sdcWeight)
        Me.sdoSaleLines.Columns.Add(Me.sdcPricePerItem)
        Me.sdoSaleLines.Columns.Add(Me.sdcTaxPerItem)
        Me.sdoSaleLines.Columns.Add(Me.sdcLineTotal)
        Me.sdoSaleLines.HeaderFont = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sdoSaleLines.HeaderSeparatorColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.sdoSaleLines.KeyInputControl = Me.kpEntry
        Me.sdoSaleLines.Location = New System.Drawing.Point(0, 35)
        Me.sdoSaleLines.Margin = New System.Windows.Forms.Padding(0)
        Me.sdoSaleLines.Name = "sdoSaleLines"
        Me.sdoSaleLines.NotesIndent = 32
        Me.sdoSaleLines.RowBackColorAlternate = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.sdoSaleLines.SelectedItemBackColor = System.Drawing.SystemColors.Highlight
        Me.sdoSaleLines.SelectedItemForeColor = System.Drawing.SystemColors.HighlightText
        Me.sdoSaleLines.ShowHeaders = True
        Me.sdoSaleLines.Size = New System.Drawing.Size(902, 295)
        Me.sdoSaleLines.TabIndex = 0
        '
        'sdcBarcode
        '
        Me.sdcBarcode.ActualWidth = 148
        Me.sdcBarcode.Caption = "Item Barcode"
        Me.sdcBarcode.DataMember = "Barcode"
        Me.sdcBarcode.Editable = True
        Me.sdcBarcode.Name = "sdcBarcode"
        Me.sdcBarcode.StartPosition = 0
        Me.sdcBarcode.SuppressWhenChild = True
        Me.sdcBarcode.Width = 148
        '
        'sdcDescription
        '
        Me.sdcDescription.ActualWidth = 246
        Me.sdcDescription.AutoSize = True
        Me.sdcDescription.Caption = "Description"
        Me.sdcDescription.DataMember = "Description"
        Me.sdcDescription.DisplayType = SaleDisplayColumnDisplayTypeEnum.Description
        Me.sdcDescription.Editable = False
        Me.sdcDescription.Name = "sdcDescription"
        Me.sdcDescription.NotesColumn = True
        Me.sdcDescription.StartPosition = 149
        '
        'sdcQuantity
        '
        Me.sdcQuantity.ActualWidth = 60
        Me.sdcQuantity.Alignment = System.Drawing.StringAlignment.Far
        Me.sdcQuantity.Caption = "Qty"
        Me.sdcQuantity.DataMember = "Quantity"
        Me.sdcQuantity.DisplayType = SaleDisplayColumnDisplayTypeEnum.Quantity
        Me.sdcQuantity.Editable = True
        Me.sdcQuantity.Name = "sdcQuantity"
        Me.sdcQuantity.StartPosition = 396
        Me.sdcQuantity.SuppressWhenChildAndQuantityOne = True
        Me.sdcQuantity.Width = 60
        '
        'sdcWeight
        '
        Me.sdcWeight.ActualWidth = 110
        Me.sdcWeight.Alignment = System.Drawing.StringAlignment.Far
        Me.sdcWeight.Caption = "N. Weight"
        Me.sdcWeight.DataMember = "Weight"
        Me.sdcWeight.DisplayType = SaleDisplayColumnDisplayTypeEnum.Weight
        Me.sdcWeight.Editable = True
        Me.sdcWeight.Format = "{0} kg"
        Me.sdcWeight.Name = "sdcWeight"
        Me.sdcWeight.StartPosition = 457
        Me.sdcWeight.Width = 110
        '
        'sdcPricePerItem
        '
        Me.sdcPricePerItem.ActualWidth = 110
        Me.sdcPricePerItem.Alignment = System.Drawing.StringAlignment.Far
        Me.sdcPricePerItem.Caption = "Price/Unit"
        Me.sdcPricePerItem.DataMember = "PricePerUnitIncTax"
        Me.sdcPricePerItem.DataMember2 = "PriceBreakPricePerUnitIncTax"
        Me.sdcPricePerItem.DisplayType = SaleDisplayColumnDisplayTypeEnum.PricePerItem
        Me.sdcPricePerItem.Editable = False
        Me.sdcPricePerItem.Format = "{0:C2}"
        Me.sdcPricePerItem.Name = "sdcPricePerItem"
        Me.sdcPricePerItem.StartPosition = 568
        Me.sdcPricePerItem.SuppressWhenChildAndPriceZero = True
        Me.sdcPricePerItem.Width = 110
        '
        'sdcTaxPerItem
        '
        Me.sdcTaxPerItem.ActualWidth = 110
        Me.sdcTaxPerItem.Alignment = System.Drawing.StringAlignment.Far
        Me.sdcTaxPerItem.Caption = "Total Tax"
        Me.sdcTaxPerItem.DataMember = "TaxTotal"
        Me.sdcTaxPerItem.Editable = False
        Me.sdcTaxPerItem.Format = "{0:C2}"
        Me.sdcTaxPerItem.Name = "sdcTaxPerItem"
        Me.sdcTaxPerItem.StartPosition = 679
        Me.sdcTaxPerItem.SuppressWhenChildAndPriceZero = True
        Me.sdcTaxPerItem.Width = 110
        '
        'sdcLineTotal
        '
        Me.sdcLineTotal.ActualWidth = 110
        Me.sdcLineTotal.Alignment = System.Drawing.StringAlignment.Far
        Me.sdcLineTotal.Caption = "Total Price"
        Me.sdcLineTotal.DataMember = "GrandTotal"
        Me.sdcLineTotal.Editable = False
        Me.sdcLineTotal.Format = "{0:C2}"
        Me.sdcLineTotal.Name = "sdcLineTotal"
        Me.sdcLineTotal.StartPosition = 790
        Me.sdcLineTotal.SuppressWhenChildAndPriceZero = True
        Me.sdcLineTotal.Width = 110
        '
        'kpEntry
        '
        Me.kpEntry.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.kpEntry.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.kpEntry.Location = New System.Drawing.Point(632, 0)
        Me.kpEntry.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.kpEntry.Name = "kpEntry"
        Me.kpEntry.Size = New System.Drawing.Size(270, 270)
        Me.kpEntry.TabIndex = 33
        '
        'lblCustomerLabel
        '
        Me.lblCustomerLabel.AutoSize = True
        Me.lblCustomerLabel.Location = New System.Drawing.Point(0, 3)
        Me.lblCustomerLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.lblCustomerLabel.Name = "lblCustomerLabel"
        Me.lblCustomerLabel.Size = New System.Drawing.Size(96, 24)
        Me.lblCustomerLabel.TabIndex = 0
        Me.lblCustomerLabel.Text = "Customer:"
        '
        'lblPostCode
        '
        Me.lblPostCode.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPostCode.AutoSize = True
        Me.lblPostCode.Location = New System.Drawing.Point(724, 3)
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
        Me.txtPostcode.Location = New System.Drawing.Point(824, 0)
        Me.txtPostcode.Margin = New System.Windows.Forms.Padding(3, 0, 0, 3)
        Me.txtPostcode.Name = "txtPostcode"
        Me.txtPostcode.Size = New System.Drawing.Size(78, 29)
        Me.txtPostcode.TabIndex = 3
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StockToolStripMenuItem, Me.ReceiptToolStripMenuItem, Me.DataToolStripMenuItem, Me.mnuMenu})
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
        'ReceiptToolStripMenuItem
        '
        Me.ReceiptToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuReceiptPrintQuote})
        Me.ReceiptToolStripMenuItem.Name = "ReceiptToolStripMenuItem"
        Me.ReceiptToolStripMenuItem.Size = New System.Drawing.Size(58, 20)
        Me.ReceiptToolStripMenuItem.Text = "Receipt"
        '
        'mnuReceiptPrintQuote
        '
        Me.mnuReceiptPrintQuote.Name = "mnuReceiptPrintQuote"
        Me.mnuReceiptPrintQuote.Size = New System.Drawing.Size(135, 22)
        Me.mnuReceiptPrintQuote.Text = "Print Quote"
        '
        'DataToolStripMenuItem
        '
        Me.DataToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDebugShowSaleInternals, Me.mnuDebugRecalcSale, Me.mnuDebugCompareTotals, Me.mnuDebugCrashRecoverable, Me.mnuDebugLoadSaleID})
        Me.DataToolStripMenuItem.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.DataToolStripMenuItem.Name = "DataToolStripMenuItem"
        Me.DataToolStripMenuItem.Size = New System.Drawing.Size(54, 20)
        Me.DataToolStripMenuItem.Text = "Debug"
        '
        'mnuDebugShowSaleInternals
        '
        Me.mnuDebugShowSaleInternals.Name = "mnuDebugShowSaleInternals"
        Me.mnuDebugShowSaleInternals.Size = New System.Drawing.Size(207, 22)
        Me.mnuDebugShowSaleInternals.Text = "Show Sale Internals..."
        '
        'mnuDebugRecalcSale
        '
        Me.mnuDebugRecalcSale.Name = "mnuDebugRecalcSale"
        Me.mnuDebugRecalcSale.Size = New System.Drawing.Size(207, 22)
        Me.mnuDebugRecalcSale.Text = "Recalc Sale"
        '
        'mnuDebugCompareTotals
        '
        Me.mnuDebugCompareTotals.Name = "mnuDebugCompareTotals"
        Me.mnuDebugCompareTotals.Size = New System.Drawing.Size(207, 22)
        Me.mnuDebugCompareTotals.Text = "Compare Totals"
        '
        'mnuDebugCrashRecoverable
        '
        Me.mnuDebugCrashRecoverable.Name = "mnuDebugCrashRecoverable"
        Me.mnuDebugCrashRecoverable.Size = New System.Drawing.Size(207, 22)
        Me.mnuDebugCrashRecoverable.Text = "Crash Now (Recoverable)"
        '
        'mnuDebugLoadSaleID
        '
        Me.mnuDebugLoadSaleID.Name = "mnuDebugLoadSaleID"
        Me.mnuDebugLoadSaleID.Size = New System.Drawing.Size(207, 22)
        Me.mnuDebugLoadSaleID.Text = "Load SaleID..."
        '
        'mnuMenu
        '
        Me.mnuMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuMenuShopifyOrderPick, Me.mnuMenuCashAdjustment, Me.mnuMenuRefundSale})
        Me.mnuMenu.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.mnuMenu.Name = "mnuMenu"
        Me.mnuMenu.Size = New System.Drawing.Size(50, 20)
        Me.mnuMenu.Text = "Menu"
        '
        'mnuMenuShopifyOrderPick
        '
        Me.mnuMenuShopifyOrderPick.Name = "mnuMenuShopifyOrderPick"
        Me.mnuMenuShopifyOrderPick.Size = New System.Drawing.Size(181, 22)
        Me.mnuMenuShopifyOrderPick.Text = "Shopify Order Pick..."
        '
        'mnuMenuCashAdjustment
        '
        Me.mnuMenuCashAdjustment.Name = "mnuMenuCashAdjustment"
        Me.mnuMenuCashAdjustment.Size = New System.Drawing.Size(181, 22)
        Me.mnuMenuCashAdjustment.Text = "Cash Adjustment..."
        Me.mnuMenuCashAdjustment.Visible = False
        '
        'mnuMenuRefundSale
        '
        Me.mnuMenuRefundSale.Name = "mnuMenuRefundSale"
        Me.mnuMenuRefundSale.Size = New System.Drawing.Size(181, 22)
        Me.mnuMenuRefundSale.Text = "Refund Sale..."
        '
        'pnlSaleContainer
        '
        Me.pnlSaleContainer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlSaleContainer.Controls.Add(Me.pnlButtons)
        Me.pnlSaleContainer.Controls.Add(Me.sdoSaleLines)
        Me.pnlSaleContainer.Controls.Add(Me.lblCustomer)
        Me.pnlSaleContainer.Controls.Add(Me.butCustomer)
        Me.pnlSaleContainer.Controls.Add(Me.lblCustomerLabel)
        Me.pnlSaleContainer.Controls.Add(Me.lblPostCode)
        Me.pnlSaleContainer.Controls.Add(Me.txtPostcode)
        Me.pnlSaleContainer.Location = New System.Drawing.Point(122, 0)
        Me.pnlSaleContainer.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlSaleContainer.Name = "pnlSaleContainer"
        Me.pnlSaleContainer.Size = New System.Drawing.Size(902, 600)
        Me.pnlSaleContainer.TabIndex = 37
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.kpEntry)
        Me.pnlButtons.Controls.Add(Me.pbpButtons)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(0, 330)
        Me.pnlButtons.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(902, 270)
        Me.pnlButtons.TabIndex = 39
        '
        'pbpButtons
        '
        Me.pbpButtons.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbpButtons.Discounts = Nothing
        Me.pbpButtons.ItemCount = Nothing
        Me.pbpButtons.Location = New System.Drawing.Point(0, 0)
        Me.pbpButtons.Margin = New System.Windows.Forms.Padding(0, 4, 4, 0)
        Me.pbpButtons.Markdowns = Nothing
        Me.pbpButtons.Name = "pbpButtons"
        Me.pbpButtons.Size = New System.Drawing.Size(625, 270)
        Me.pbpButtons.SubTotal = Nothing
        Me.pbpButtons.TabIndex = 36
        Me.pbpButtons.Total = Nothing
        '
        'lblCustomer
        '
        Me.lblCustomer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCustomer.Location = New System.Drawing.Point(102, 3)
        Me.lblCustomer.Name = "lblCustomer"
        Me.lblCustomer.Size = New System.Drawing.Size(535, 32)
        Me.lblCustomer.TabIndex = 38
        Me.lblCustomer.Text = "Customer Name"
        '
        'butCustomer
        '
        Me.butCustomer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butCustomer.Location = New System.Drawing.Point(643, 0)
        Me.butCustomer.Name = "butCustomer"
        Me.butCustomer.Size = New System.Drawing.Size(75, 32)
        Me.butCustomer.TabIndex = 37
        Me.butCustomer.Text = "..."
        Me.butCustomer.UseVisualStyleBackColor = True
        '
        'rtiTables
        '
        Me.rtiTables.ActiveBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.rtiTables.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rtiTables.ButtonSize = 50
        Me.rtiTables.HasSaleBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.rtiTables.HideTablesWithoutSale = True
        Me.rtiTables.Location = New System.Drawing.Point(0, 0)
        Me.rtiTables.Margin = New System.Windows.Forms.Padding(0)
        Me.rtiTables.Name = "rtiTables"
        Me.rtiTables.NewCustBackColor = System.Drawing.SystemColors.Control
        Me.rtiTables.NewCustForeColor = System.Drawing.SystemColors.ControlText
        Me.rtiTables.SelectedTable = Nothing
        Me.rtiTables.Size = New System.Drawing.Size(122, 600)
        Me.rtiTables.TabIndex = 38
        '
        'timTableTimer
        '
        Me.timTableTimer.Interval = 10000
        '
        'tmTimeout
        '
        Me.tmTimeout.ExpiryLoginCheck = System.TimeSpan.Parse("00:01:00")
        '
        'frmSaleSalesScreen
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1024, 600)
        Me.ControlBox = False
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.rtiTables)
        Me.Controls.Add(Me.pnlSaleContainer)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSaleSalesScreen"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Sale Screen"
        Me.UsesScale = True
        Me.UsesScanner = True
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.pnlSaleContainer.ResumeLayout(False)
        Me.pnlSaleContainer.PerformLayout()
        Me.pnlButtons.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents kpEntry As GalneVan.Keypad
    Friend WithEvents lblCustomerLabel As System.Windows.Forms.Label
    Friend WithEvents lblPostCode As System.Windows.Forms.Label
    Friend WithEvents txtPostcode As System.Windows.Forms.TextBox
    Friend WithEvents sdoSaleLines As GalneVan.SaleDisplayConfigurableEntry
    Friend WithEvents sdcBarcode As GalneVan.SaleDisplayColumn
    Friend WithEvents sdcDescription As GalneVan.SaleDisplayColumn
    Friend WithEvents sdcQuantity As GalneVan.SaleDisplayColumn
    Friend WithEvents sdcWeight As GalneVan.SaleDisplayColumn
    Friend WithEvents sdcPricePerItem As GalneVan.SaleDisplayColumn
    Friend WithEvents sdcTaxPerItem As GalneVan.SaleDisplayColumn
    Friend WithEvents sdcLineTotal As GalneVan.SaleDisplayColumn
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents StockToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSaleToWaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlSaleContainer As System.Windows.Forms.Panel
    Friend WithEvents rtiTables As GalneVan.RestaurantTableInterface
    Friend WithEvents timTableTimer As System.Windows.Forms.Timer
    Friend WithEvents mnuDebugShowSaleInternals As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDebugRecalcSale As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDebugCompareTotals As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents butCustomer As System.Windows.Forms.Button
    Friend WithEvents lblCustomer As System.Windows.Forms.Label
    Private WithEvents tmTimeout As GalneVan.TimeoutManager
    Friend WithEvents ReceiptToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuReceiptPrintQuote As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMenuShopifyOrderPick As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMenuCashAdjustment As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pbpButtons As GalneVan.PosButtonsPanel
    Friend WithEvents mnuDebugCrashRecoverable As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDebugLoadSaleID As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents mnuMenuRefundSale As System.Windows.Forms.ToolStripMenuItem

End Class

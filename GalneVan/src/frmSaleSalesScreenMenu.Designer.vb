<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmSaleSalesScreenMenu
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
        Me.butTender = New System.Windows.Forms.Button()
        Me.lblTotalLabel = New System.Windows.Forms.Label()
        Me.txtTotal = New System.Windows.Forms.TextBox()
        Me.butCashDrawer = New System.Windows.Forms.Button()
        Me.timLoginTimer = New System.Windows.Forms.Timer(Me.components)
        Me.butQuantity = New System.Windows.Forms.Button()
        Me.butRefund = New System.Windows.Forms.Button()
        Me.butDelete = New System.Windows.Forms.Button()
        Me.butPriceChange = New System.Windows.Forms.Button()
        Me.butCancelSale = New System.Windows.Forms.Button()
        Me.clCategories = New GalneVan.CategoryList()
        Me.pmMenu = New GalneVan.ProductMenu()
        Me.sdmSale = New GalneVan.SaleDisplayMultipart()
        Me.butProductSearch = New System.Windows.Forms.Button()
        Me.mpcPager = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPaneControl()
        Me.mppProducts = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage()
        Me.mppKits = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage()
        Me.kmKits = New GalneVan.KitMenu()
        Me.mppKitOptions = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage()
        Me.kisKitEdit = New GalneVan.KitItemSelector()
        Me.mtcpTitle = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPaneControlTitle()
        Me.mpcsSwitcher = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPaneControlSwitcher()
        Me.butSaleDiscount = New System.Windows.Forms.Button()
        Me.butSuspendResume = New System.Windows.Forms.Button()
        Me.mpcPager.SuspendLayout()
        Me.mppProducts.SuspendLayout()
        Me.mppKits.SuspendLayout()
        Me.mppKitOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'butTender
        '
        Me.butTender.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butTender.Location = New System.Drawing.Point(929, 0)
        Me.butTender.Name = "butTender"
        Me.butTender.Size = New System.Drawing.Size(96, 63)
        Me.butTender.TabIndex = 15
        Me.butTender.Text = "Tender"
        Me.butTender.UseVisualStyleBackColor = True
        '
        'lblTotalLabel
        '
        Me.lblTotalLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblTotalLabel.AutoSize = True
        Me.lblTotalLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotalLabel.Location = New System.Drawing.Point(-6, 600)
        Me.lblTotalLabel.Name = "lblTotalLabel"
        Me.lblTotalLabel.Size = New System.Drawing.Size(88, 33)
        Me.lblTotalLabel.TabIndex = 31
        Me.lblTotalLabel.Text = "Total:"
        '
        'txtTotal
        '
        Me.txtTotal.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtTotal.BackColor = System.Drawing.Color.White
        Me.txtTotal.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTotal.ForeColor = System.Drawing.Color.Black
        Me.txtTotal.Location = New System.Drawing.Point(88, 597)
        Me.txtTotal.Name = "txtTotal"
        Me.txtTotal.ReadOnly = True
        Me.txtTotal.Size = New System.Drawing.Size(314, 40)
        Me.txtTotal.TabIndex = 32
        Me.txtTotal.Text = "$1,000,000.00"
        Me.txtTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'butCashDrawer
        '
        Me.butCashDrawer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butCashDrawer.Location = New System.Drawing.Point(725, 0)
        Me.butCashDrawer.Name = "butCashDrawer"
        Me.butCashDrawer.Size = New System.Drawing.Size(96, 63)
        Me.butCashDrawer.TabIndex = 17
        Me.butCashDrawer.Text = "..."
        Me.butCashDrawer.UseVisualStyleBackColor = True
        '
        'timLoginTimer
        '
        Me.timLoginTimer.Enabled = True
        Me.timLoginTimer.Interval = 15000
        '
        'butQuantity
        '
        Me.butQuantity.Enabled = False
        Me.butQuantity.Location = New System.Drawing.Point(204, 0)
        Me.butQuantity.Name = "butQuantity"
        Me.butQuantity.Size = New System.Drawing.Size(96, 63)
        Me.butQuantity.TabIndex = 7
        Me.butQuantity.Text = "Change Qty"
        Me.butQuantity.UseVisualStyleBackColor = True
        '
        'butRefund
        '
        Me.butRefund.Enabled = False
        Me.butRefund.Location = New System.Drawing.Point(0, 0)
        Me.butRefund.Name = "butRefund"
        Me.butRefund.Size = New System.Drawing.Size(96, 63)
        Me.butRefund.TabIndex = 10
        Me.butRefund.Text = "Refund Row"
        Me.butRefund.UseVisualStyleBackColor = True
        '
        'butDelete
        '
        Me.butDelete.Location = New System.Drawing.Point(306, 0)
        Me.butDelete.Name = "butDelete"
        Me.butDelete.Size = New System.Drawing.Size(96, 63)
        Me.butDelete.TabIndex = 6
        Me.butDelete.Text = "Delete Row"
        Me.butDelete.UseVisualStyleBackColor = True
        '
        'butPriceChange
        '
        Me.butPriceChange.Enabled = False
        Me.butPriceChange.Location = New System.Drawing.Point(102, 0)
        Me.butPriceChange.Name = "butPriceChange"
        Me.butPriceChange.Size = New System.Drawing.Size(96, 63)
        Me.butPriceChange.TabIndex = 13
        Me.butPriceChange.Text = "Price Change"
        Me.butPriceChange.UseVisualStyleBackColor = True
        '
        'butCancelSale
        '
        Me.butCancelSale.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butCancelSale.Location = New System.Drawing.Point(827, 0)
        Me.butCancelSale.Name = "butCancelSale"
        Me.butCancelSale.Size = New System.Drawing.Size(96, 63)
        Me.butCancelSale.TabIndex = 9
        Me.butCancelSale.Text = "Cancel"
        Me.butCancelSale.UseVisualStyleBackColor = True
        '
        'clCategories
        '
        Me.clCategories.AutoScroll = True
        Me.clCategories.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.clCategories.ControlHeight = 63
        Me.clCategories.Dock = System.Windows.Forms.DockStyle.Right
        Me.clCategories.Location = New System.Drawing.Point(425, 0)
        Me.clCategories.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.clCategories.Name = "clCategories"
        Me.clCategories.Size = New System.Drawing.Size(96, 545)
        Me.clCategories.TabIndex = 38
        '
        'pmMenu
        '
        Me.pmMenu.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pmMenu.ButtonHeight = 96
        Me.pmMenu.ButtonWidth = 96
        Me.pmMenu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pmMenu.Location = New System.Drawing.Point(0, 0)
        Me.pmMenu.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.pmMenu.Name = "pmMenu"
        Me.pmMenu.Size = New System.Drawing.Size(425, 545)
        Me.pmMenu.TabIndex = 39
        '
        'sdmSale
        '
        Me.sdmSale.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.sdmSale.AutoScroll = True
        Me.sdmSale.AutoScrollMinSize = New System.Drawing.Size(0, 33)
        Me.sdmSale.ColumnSeparatorColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.sdmSale.Location = New System.Drawing.Point(0, 69)
        Me.sdmSale.Name = "sdmSale"
        Me.sdmSale.RowSeparatorColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.sdmSale.SelectedItemBackColor = System.Drawing.SystemColors.Highlight
        Me.sdmSale.SelectedItemForeColor = System.Drawing.SystemColors.HighlightText
        Me.sdmSale.ShowHeaders = True
        Me.sdmSale.Size = New System.Drawing.Size(402, 522)
        Me.sdmSale.TabIndex = 41
        Me.sdmSale.Text = "SaleDisplayMultipart1"
        '
        'butProductSearch
        '
        Me.butProductSearch.Location = New System.Drawing.Point(408, 0)
        Me.butProductSearch.Name = "butProductSearch"
        Me.butProductSearch.Size = New System.Drawing.Size(96, 63)
        Me.butProductSearch.TabIndex = 42
        Me.butProductSearch.Text = "Product Search"
        Me.butProductSearch.UseVisualStyleBackColor = True
        '
        'mpcPager
        '
        Me.mpcPager.BackColor = System.Drawing.Color.Transparent
        Me.mpcPager.Controls.Add(Me.mppProducts)
        Me.mpcPager.Controls.Add(Me.mppKits)
        Me.mpcPager.Controls.Add(Me.mppKitOptions)
        Me.mpcPager.Location = New System.Drawing.Point(408, 92)
        Me.mpcPager.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.mpcPager.Name = "mpcPager"
        Me.mpcPager.SelectedPage = Me.mppProducts
        Me.mpcPager.Size = New System.Drawing.Size(521, 545)
        Me.mpcPager.TabIndex = 43
        Me.mpcPager.Text = "MultiPaneControl1"
        '
        'mppProducts
        '
        Me.mppProducts.Controls.Add(Me.pmMenu)
        Me.mppProducts.Controls.Add(Me.clCategories)
        Me.mppProducts.Name = "mppProducts"
        Me.mppProducts.Size = New System.Drawing.Size(521, 545)
        Me.mppProducts.TabIndex = 0
        Me.mppProducts.Text = "Products"
        '
        'mppKits
        '
        Me.mppKits.Controls.Add(Me.kmKits)
        Me.mppKits.Name = "mppKits"
        Me.mppKits.Size = New System.Drawing.Size(521, 545)
        Me.mppKits.TabIndex = 1
        Me.mppKits.Text = "Kits"
        '
        'kmKits
        '
        Me.kmKits.AutoScroll = True
        Me.kmKits.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.kmKits.ButtonHeight = 96
        Me.kmKits.ButtonWidth = 96
        Me.kmKits.Dock = System.Windows.Forms.DockStyle.Fill
        Me.kmKits.Location = New System.Drawing.Point(0, 0)
        Me.kmKits.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.kmKits.Name = "kmKits"
        Me.kmKits.Size = New System.Drawing.Size(521, 545)
        Me.kmKits.TabIndex = 40
        '
        'mppKitOptions
        '
        Me.mppKitOptions.AutoScroll = True
        Me.mppKitOptions.Controls.Add(Me.kisKitEdit)
        Me.mppKitOptions.Enabled = False
        Me.mppKitOptions.Name = "mppKitOptions"
        Me.mppKitOptions.Size = New System.Drawing.Size(521, 545)
        Me.mppKitOptions.TabIndex = 2
        Me.mppKitOptions.Text = "Kit Options"
        '
        'kisKitEdit
        '
        Me.kisKitEdit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.kisKitEdit.ButtonHeight = 63
        Me.kisKitEdit.ButtonWidth = 96
        Me.kisKitEdit.Location = New System.Drawing.Point(0, 0)
        Me.kisKitEdit.Name = "kisKitEdit"
        Me.kisKitEdit.Size = New System.Drawing.Size(521, 63)
        Me.kisKitEdit.TabIndex = 0
        '
        'mtcpTitle
        '
        Me.mtcpTitle.Location = New System.Drawing.Point(408, 69)
        Me.mtcpTitle.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.mtcpTitle.MultiPaneControl = Me.mpcPager
        Me.mtcpTitle.Name = "mtcpTitle"
        Me.mtcpTitle.Size = New System.Drawing.Size(521, 23)
        Me.mtcpTitle.TabIndex = 44
        Me.mtcpTitle.Text = "MultiPaneControlTitle1"
        '
        'mpcsSwitcher
        '
        Me.mpcsSwitcher.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mpcsSwitcher.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.mpcsSwitcher.ControlHeight = 63
        Me.mpcsSwitcher.Location = New System.Drawing.Point(929, 69)
        Me.mpcsSwitcher.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.mpcsSwitcher.MultiPaneControl = Me.mpcPager
        Me.mpcsSwitcher.Name = "mpcsSwitcher"
        Me.mpcsSwitcher.Size = New System.Drawing.Size(96, 568)
        Me.mpcsSwitcher.TabIndex = 45
        '
        'butSaleDiscount
        '
        Me.butSaleDiscount.Location = New System.Drawing.Point(612, 0)
        Me.butSaleDiscount.Name = "butSaleDiscount"
        Me.butSaleDiscount.Size = New System.Drawing.Size(96, 63)
        Me.butSaleDiscount.TabIndex = 46
        Me.butSaleDiscount.Text = "Sale Discount"
        Me.butSaleDiscount.UseVisualStyleBackColor = True
        '
        'butSuspendResume
        '
        Me.butSuspendResume.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.butSuspendResume.Location = New System.Drawing.Point(510, 0)
        Me.butSuspendResume.Name = "butSuspendResume"
        Me.butSuspendResume.Size = New System.Drawing.Size(96, 63)
        Me.butSuspendResume.TabIndex = 47
        Me.butSuspendResume.Text = "Suspend"
        Me.butSuspendResume.UseVisualStyleBackColor = True
        '
        'frmSaleSalesScreenMenu
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1024, 637)
        Me.ControlBox = False
        Me.Controls.Add(Me.butSuspendResume)
        Me.Controls.Add(Me.butSaleDiscount)
        Me.Controls.Add(Me.mpcsSwitcher)
        Me.Controls.Add(Me.mtcpTitle)
        Me.Controls.Add(Me.mpcPager)
        Me.Controls.Add(Me.butProductSearch)
        Me.Controls.Add(Me.sdmSale)
        Me.Controls.Add(Me.butQuantity)
        Me.Controls.Add(Me.txtTotal)
        Me.Controls.Add(Me.lblTotalLabel)
        Me.Controls.Add(Me.butRefund)
        Me.Controls.Add(Me.butDelete)
        Me.Controls.Add(Me.butPriceChange)
        Me.Controls.Add(Me.butCancelSale)
        Me.Controls.Add(Me.butCashDrawer)
        Me.Controls.Add(Me.butTender)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSaleSalesScreenMenu"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Sale Screen"
        Me.UsesScale = True
        Me.UsesScanner = True
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.mpcPager.ResumeLayout(False)
        Me.mppProducts.ResumeLayout(False)
        Me.mppKits.ResumeLayout(False)
        Me.mppKitOptions.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents butCancelSale As Button
    Friend WithEvents butDelete As Button
    Friend WithEvents butTender As Button
    Friend WithEvents lblTotalLabel As Label
    Friend WithEvents txtTotal As TextBox
    Friend WithEvents butCashDrawer As Button
    Friend WithEvents butQuantity As Button
    Friend WithEvents butRefund As Button
    Friend WithEvents butPriceChange As Button
    Private WithEvents timLoginTimer As Timer
    Friend WithEvents clCategories As CategoryList
    Friend WithEvents pmMenu As ProductMenu
    Friend WithEvents sdmSale As SaleDisplayMultipart

    Friend WithEvents butProductSearch As Button
    Friend WithEvents mpcPager As Valtatia.Controls.MultiPageContainer.MultiPage.MultiPaneControl
    Friend WithEvents mppProducts As Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage
    Friend WithEvents mtcpTitle As Valtatia.Controls.MultiPageContainer.MultiPage.MultiPaneControlTitle
    Friend WithEvents mpcsSwitcher As Valtatia.Controls.MultiPageContainer.MultiPage.MultiPaneControlSwitcher
    Friend WithEvents mppKits As Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage
    Friend WithEvents kmKits As KitMenu
    Friend WithEvents mppKitOptions As Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage
    Friend WithEvents kisKitEdit As KitItemSelector
    Friend WithEvents butSaleDiscount As Button
    Friend WithEvents butSuspendResume As Button
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPopupStockAdjust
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPopupStockAdjust))
        Me.butCancel = New System.Windows.Forms.Button()
        Me.butAccept = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.txtCount = New System.Windows.Forms.TextBox()
        Me.kKeypad = New GalneVan.Keypad()
        Me.dgvgSale = New GalneVan.DataGridViewGrouped()
        Me.Category = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Product = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Quantity = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.atmManager = New GalneVan.ActiveTextboxManager(Me.components)
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.dgvgSale, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'butCancel
        '
        Me.butCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butCancel.Location = New System.Drawing.Point(503, 0)
        Me.butCancel.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(498, 63)
        Me.butCancel.TabIndex = 0
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'butAccept
        '
        Me.butAccept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butAccept.Location = New System.Drawing.Point(0, 0)
        Me.butAccept.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.butAccept.Name = "butAccept"
        Me.butAccept.Size = New System.Drawing.Size(497, 63)
        Me.butAccept.TabIndex = 3
        Me.butAccept.Text = "Accept"
        Me.butAccept.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.butAccept, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.butCancel, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(12, 454)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1001, 63)
        Me.TableLayoutPanel1.TabIndex = 4
        '
        'txtCount
        '
        Me.txtCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCount.Location = New System.Drawing.Point(613, 12)
        Me.txtCount.Name = "txtCount"
        Me.txtCount.Size = New System.Drawing.Size(400, 29)
        Me.txtCount.TabIndex = 6
        '
        'kKeypad
        '
        Me.kKeypad.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.kKeypad.EnableDecimal = False
        Me.kKeypad.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.kKeypad.Location = New System.Drawing.Point(613, 47)
        Me.kKeypad.Name = "kKeypad"
        Me.kKeypad.Size = New System.Drawing.Size(400, 401)
        Me.kKeypad.TabIndex = 5
        '
        'dgvgSale
        '
        Me.dgvgSale.AllowUserToAddRows = False
        Me.dgvgSale.AllowUserToDeleteRows = False
        Me.dgvgSale.AllowUserToResizeColumns = False
        Me.dgvgSale.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        Me.dgvgSale.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvgSale.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvgSale.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        Me.dgvgSale.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvgSale.ColumnHeadersHeight = 32
        Me.dgvgSale.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvgSale.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Category, Me.Product, Me.Quantity})
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvgSale.DefaultCellStyle = DataGridViewCellStyle3
        Me.dgvgSale.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgvgSale.GroupedColumn = "Category"
        Me.dgvgSale.Location = New System.Drawing.Point(12, 12)
        Me.dgvgSale.MultiSelect = False
        Me.dgvgSale.Name = "dgvgSale"
        Me.dgvgSale.RowHeadersVisible = False
        Me.dgvgSale.RowTemplate.Height = 32
        Me.dgvgSale.RowTemplate.ReadOnly = True
        Me.dgvgSale.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.dgvgSale.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvgSale.ShowCellErrors = False
        Me.dgvgSale.ShowCellToolTips = False
        Me.dgvgSale.ShowEditingIcon = False
        Me.dgvgSale.ShowRowErrors = False
        Me.dgvgSale.Size = New System.Drawing.Size(595, 436)
        Me.dgvgSale.StandardTab = True
        Me.dgvgSale.TabIndex = 1
        '
        'Category
        '
        Me.Category.DataPropertyName = "Category"
        Me.Category.HeaderText = "Category"
        Me.Category.Name = "Category"
        Me.Category.Width = 160
        '
        'Product
        '
        Me.Product.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Product.DataPropertyName = "Description"
        Me.Product.HeaderText = "Product"
        Me.Product.Name = "Product"
        Me.Product.ReadOnly = True
        '
        'Quantity
        '
        Me.Quantity.DataPropertyName = "NewAmount"
        Me.Quantity.HeaderText = "Quantity"
        Me.Quantity.Name = "Quantity"
        '
        'atmManager
        '
        Me.atmManager.ErrorTextboxColor = System.Drawing.Color.White
        Me.atmManager.KeyInputControl = Me.kKeypad
        '
        'frmPopupStockAdjust
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1025, 529)
        Me.ControlBox = False
        Me.Controls.Add(Me.txtCount)
        Me.Controls.Add(Me.kKeypad)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.dgvgSale)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPopupStockAdjust"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Stocktake"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.dgvgSale, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents dgvgSale As GalneVan.DataGridViewGrouped
    Friend WithEvents butAccept As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents kKeypad As GalneVan.Keypad
    Friend WithEvents atmManager As GalneVan.ActiveTextboxManager
    Friend WithEvents txtCount As System.Windows.Forms.TextBox
    Friend WithEvents Category As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Product As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Quantity As System.Windows.Forms.DataGridViewTextBoxColumn
End Class

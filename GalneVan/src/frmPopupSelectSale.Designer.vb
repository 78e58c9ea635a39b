<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPopupSelectSale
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPopupSelectSale))
        Me.dgvItems = New System.Windows.Forms.DataGridView()
        Me.ItemIndex = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ItemCode = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ItemDescription = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Quantity = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ItemWeight = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ItemPrice = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.butOK = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.dgvSales = New System.Windows.Forms.DataGridView()
        Me.SaleNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SaleDateTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OperatorTill = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SaleOperator = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SaleCustomer = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SaleInvoiceNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SaleGrandTotal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dtpDate = New System.Windows.Forms.DateTimePicker()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.butPrev = New System.Windows.Forms.Button()
        Me.butNext = New System.Windows.Forms.Button()
        CType(Me.dgvItems, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvSales, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgvItems
        '
        Me.dgvItems.AllowUserToAddRows = False
        Me.dgvItems.AllowUserToDeleteRows = False
        Me.dgvItems.AllowUserToResizeColumns = False
        Me.dgvItems.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        Me.dgvItems.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvItems.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        Me.dgvItems.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvItems.ColumnHeadersHeight = 50
        Me.dgvItems.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvItems.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ItemIndex, Me.ItemCode, Me.ItemDescription, Me.Quantity, Me.ItemWeight, Me.ItemPrice})
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvItems.DefaultCellStyle = DataGridViewCellStyle4
        Me.dgvItems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvItems.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgvItems.Location = New System.Drawing.Point(0, 240)
        Me.dgvItems.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.dgvItems.MultiSelect = False
        Me.dgvItems.Name = "dgvItems"
        Me.dgvItems.ReadOnly = True
        Me.dgvItems.RowHeadersVisible = False
        Me.dgvItems.RowTemplate.Height = 32
        Me.dgvItems.RowTemplate.ReadOnly = True
        Me.dgvItems.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.dgvItems.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvItems.ShowCellErrors = False
        Me.dgvItems.ShowCellToolTips = False
        Me.dgvItems.ShowEditingIcon = False
        Me.dgvItems.ShowRowErrors = False
        Me.dgvItems.Size = New System.Drawing.Size(999, 234)
        Me.dgvItems.StandardTab = True
        Me.dgvItems.TabIndex = 1
        '
        'ItemIndex
        '
        Me.ItemIndex.HeaderText = "Index"
        Me.ItemIndex.Name = "ItemIndex"
        Me.ItemIndex.ReadOnly = True
        Me.ItemIndex.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ItemIndex.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.ItemIndex.Visible = False
        '
        'ItemCode
        '
        Me.ItemCode.HeaderText = "Item Code"
        Me.ItemCode.Name = "ItemCode"
        Me.ItemCode.ReadOnly = True
        Me.ItemCode.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ItemCode.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ItemCode.Width = 140
        '
        'ItemDescription
        '
        Me.ItemDescription.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ItemDescription.HeaderText = "Description"
        Me.ItemDescription.Name = "ItemDescription"
        Me.ItemDescription.ReadOnly = True
        Me.ItemDescription.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ItemDescription.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Quantity
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle3.Format = "#,##0"
        DataGridViewCellStyle3.NullValue = "(null)"
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Quantity.DefaultCellStyle = DataGridViewCellStyle3
        Me.Quantity.HeaderText = "Quantity"
        Me.Quantity.Name = "Quantity"
        Me.Quantity.ReadOnly = True
        Me.Quantity.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Quantity.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Quantity.Width = 130
        '
        'ItemWeight
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle6.Format = "#,##0.000 ""KG"""
        DataGridViewCellStyle6.NullValue = "(null)"
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ItemWeight.DefaultCellStyle = DataGridViewCellStyle6
        Me.ItemWeight.HeaderText = "Weight"
        Me.ItemWeight.Name = "ItemWeight"
        Me.ItemWeight.ReadOnly = True
        Me.ItemWeight.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ItemWeight.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ItemWeight.Width = 130
        '
        'ItemPrice
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle5.Format = "$#,##0.00"
        DataGridViewCellStyle5.NullValue = "(null)"
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ItemPrice.DefaultCellStyle = DataGridViewCellStyle5
        Me.ItemPrice.HeaderText = "Price"
        Me.ItemPrice.Name = "ItemPrice"
        Me.ItemPrice.ReadOnly = True
        Me.ItemPrice.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ItemPrice.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ItemPrice.Width = 130
        '
        'butOK
        '
        Me.butOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.butOK.Location = New System.Drawing.Point(725, 528)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(140, 63)
        Me.butOK.TabIndex = 26
        Me.butOK.Text = "OK"
        Me.butOK.UseVisualStyleBackColor = True
        '
        'butCancel
        '
        Me.butCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Location = New System.Drawing.Point(871, 528)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(140, 63)
        Me.butCancel.TabIndex = 27
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'dgvSales
        '
        Me.dgvSales.AllowUserToAddRows = False
        Me.dgvSales.AllowUserToDeleteRows = False
        Me.dgvSales.AllowUserToResizeColumns = False
        Me.dgvSales.AllowUserToResizeRows = False
        DataGridViewCellStyle7.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        DataGridViewCellStyle7.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        Me.dgvSales.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle7
        Me.dgvSales.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle9.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        DataGridViewCellStyle9.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        Me.dgvSales.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle9
        Me.dgvSales.ColumnHeadersHeight = 50
        Me.dgvSales.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvSales.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SaleNo, Me.SaleDateTime, Me.OperatorTill, Me.SaleOperator, Me.SaleCustomer, Me.SaleInvoiceNo, Me.SaleGrandTotal})
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle10.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle10.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        DataGridViewCellStyle10.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvSales.DefaultCellStyle = DataGridViewCellStyle10
        Me.dgvSales.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvSales.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgvSales.Location = New System.Drawing.Point(0, 0)
        Me.dgvSales.Margin = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.dgvSales.MultiSelect = False
        Me.dgvSales.Name = "dgvSales"
        Me.dgvSales.ReadOnly = True
        Me.dgvSales.RowHeadersVisible = False
        Me.dgvSales.RowTemplate.Height = 32
        Me.dgvSales.RowTemplate.ReadOnly = True
        Me.dgvSales.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.dgvSales.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvSales.ShowCellErrors = False
        Me.dgvSales.ShowCellToolTips = False
        Me.dgvSales.ShowEditingIcon = False
        Me.dgvSales.ShowRowErrors = False
        Me.dgvSales.Size = New System.Drawing.Size(999, 234)
        Me.dgvSales.StandardTab = True
        Me.dgvSales.TabIndex = 28
        '
        'SaleNo
        '
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.NullValue = "(null)"
        Me.SaleNo.DefaultCellStyle = DataGridViewCellStyle8
        Me.SaleNo.HeaderText = "Sale No"
        Me.SaleNo.Name = "SaleNo"
        Me.SaleNo.ReadOnly = True
        Me.SaleNo.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.SaleNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        '
        'SaleDateTime
        '
        Me.SaleDateTime.HeaderText = "Date/Time"
        Me.SaleDateTime.Name = "SaleDateTime"
        Me.SaleDateTime.ReadOnly = True
        Me.SaleDateTime.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.SaleDateTime.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SaleDateTime.Width = 200
        '
        'OperatorTill
        '
        Me.OperatorTill.HeaderText = "Till"
        Me.OperatorTill.Name = "OperatorTill"
        Me.OperatorTill.ReadOnly = True
        Me.OperatorTill.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.OperatorTill.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.OperatorTill.Width = 140
        '
        'SaleOperator
        '
        Me.SaleOperator.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.SaleOperator.HeaderText = "Oper"
        Me.SaleOperator.Name = "SaleOperator"
        Me.SaleOperator.ReadOnly = True
        Me.SaleOperator.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.SaleOperator.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'SaleCustomer
        '
        Me.SaleCustomer.HeaderText = "Cust"
        Me.SaleCustomer.Name = "SaleCustomer"
        Me.SaleCustomer.ReadOnly = True
        Me.SaleCustomer.Width = 143
        '
        'SaleInvoiceNo
        '
        Me.SaleInvoiceNo.HeaderText = "Invoice No."
        Me.SaleInvoiceNo.Name = "SaleInvoiceNo"
        Me.SaleInvoiceNo.ReadOnly = True
        Me.SaleInvoiceNo.Width = 140
        '
        'SaleGrandTotal
        '
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle11.Format = "$#,##0.00"
        DataGridViewCellStyle11.NullValue = "(null)"
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.SaleGrandTotal.DefaultCellStyle = DataGridViewCellStyle11
        Me.SaleGrandTotal.HeaderText = "Grand Total"
        Me.SaleGrandTotal.Name = "SaleGrandTotal"
        Me.SaleGrandTotal.ReadOnly = True
        Me.SaleGrandTotal.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.SaleGrandTotal.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SaleGrandTotal.Width = 130
        '
        'dtpDate
        '
        Me.dtpDate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtpDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpDate.Location = New System.Drawing.Point(93, 13)
        Me.dtpDate.Name = "dtpDate"
        Me.dtpDate.Size = New System.Drawing.Size(837, 29)
        Me.dtpDate.TabIndex = 31
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.dgvSales, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.dgvItems, 0, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(12, 48)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(999, 474)
        Me.TableLayoutPanel1.TabIndex = 32
        '
        'butPrev
        '
        Me.butPrev.Location = New System.Drawing.Point(12, 12)
        Me.butPrev.Name = "butPrev"
        Me.butPrev.Size = New System.Drawing.Size(75, 30)
        Me.butPrev.TabIndex = 33
        Me.butPrev.Text = "<<"
        Me.butPrev.UseVisualStyleBackColor = True
        '
        'butNext
        '
        Me.butNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butNext.Location = New System.Drawing.Point(936, 12)
        Me.butNext.Name = "butNext"
        Me.butNext.Size = New System.Drawing.Size(75, 30)
        Me.butNext.TabIndex = 34
        Me.butNext.Text = ">>"
        Me.butNext.UseVisualStyleBackColor = True
        '
        'frmPopupSelectSale
        '
        Me.AcceptButton = Me.butOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.butCancel
        Me.ClientSize = New System.Drawing.Size(1023, 603)
        Me.ControlBox = False
        Me.Controls.Add(Me.butNext)
        Me.Controls.Add(Me.butPrev)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.dtpDate)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butOK)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPopupSelectSale"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select Sale"
        CType(Me.dgvItems, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvSales, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents dgvItems As DataGridView
    Friend WithEvents ItemIndex As DataGridViewTextBoxColumn
    Friend WithEvents ItemCode As DataGridViewTextBoxColumn
    Friend WithEvents ItemDescription As DataGridViewTextBoxColumn
    Friend WithEvents Quantity As DataGridViewTextBoxColumn
    Friend WithEvents ItemWeight As DataGridViewTextBoxColumn
    Friend WithEvents ItemPrice As DataGridViewTextBoxColumn
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents dgvSales As DataGridView
    Friend WithEvents dtpDate As DateTimePicker
    Friend WithEvents SaleNo As DataGridViewTextBoxColumn
    Friend WithEvents SaleDateTime As DataGridViewTextBoxColumn
    Friend WithEvents OperatorTill As DataGridViewTextBoxColumn
    Friend WithEvents SaleOperator As DataGridViewTextBoxColumn
    Friend WithEvents SaleCustomer As DataGridViewTextBoxColumn
    Friend WithEvents SaleInvoiceNo As DataGridViewTextBoxColumn
    Friend WithEvents SaleGrandTotal As DataGridViewTextBoxColumn
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents butPrev As Button
    Friend WithEvents butNext As Button
End Class

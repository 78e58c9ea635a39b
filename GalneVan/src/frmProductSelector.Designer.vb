<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProductSelector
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProductSelector))
        Me.butOK = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.dgvSale = New System.Windows.Forms.DataGridView()
        Me.ItemBarcode = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ItemDescription = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblSearchLabel = New System.Windows.Forms.Label()
        Me.lblSearchBarcodeLabel = New System.Windows.Forms.Label()
        Me.txtSearchBarcode = New System.Windows.Forms.TextBox()
        Me.lblSearchDescLabel = New System.Windows.Forms.Label()
        Me.txtSearchDesc = New System.Windows.Forms.TextBox()
        Me.butSearch = New System.Windows.Forms.Button()
        CType(Me.dgvSale, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'butOK
        '
        Me.butOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.butOK.Location = New System.Drawing.Point(340, 356)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(75, 23)
        Me.butOK.TabIndex = 0
        Me.butOK.Text = "OK"
        Me.butOK.UseVisualStyleBackColor = True
        '
        'butCancel
        '
        Me.butCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Location = New System.Drawing.Point(421, 356)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(75, 23)
        Me.butCancel.TabIndex = 1
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'dgvSale
        '
        Me.dgvSale.AllowUserToAddRows = False
        Me.dgvSale.AllowUserToDeleteRows = False
        Me.dgvSale.AllowUserToResizeColumns = False
        Me.dgvSale.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        Me.dgvSale.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvSale.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvSale.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        Me.dgvSale.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvSale.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvSale.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ItemBarcode, Me.ItemDescription})
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvSale.DefaultCellStyle = DataGridViewCellStyle4
        Me.dgvSale.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgvSale.Location = New System.Drawing.Point(9, 77)
        Me.dgvSale.Margin = New System.Windows.Forms.Padding(0)
        Me.dgvSale.MultiSelect = False
        Me.dgvSale.Name = "dgvSale"
        Me.dgvSale.ReadOnly = True
        Me.dgvSale.RowHeadersVisible = False
        Me.dgvSale.RowTemplate.ReadOnly = True
        Me.dgvSale.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.dgvSale.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvSale.ShowCellErrors = False
        Me.dgvSale.ShowCellToolTips = False
        Me.dgvSale.ShowEditingIcon = False
        Me.dgvSale.ShowRowErrors = False
        Me.dgvSale.Size = New System.Drawing.Size(490, 276)
        Me.dgvSale.StandardTab = True
        Me.dgvSale.TabIndex = 2
        '
        'ItemBarcode
        '
        Me.ItemBarcode.HeaderText = "Item Barcode"
        Me.ItemBarcode.Name = "ItemBarcode"
        Me.ItemBarcode.ReadOnly = True
        Me.ItemBarcode.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ItemBarcode.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ItemBarcode.Width = 140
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
        'lblSearchLabel
        '
        Me.lblSearchLabel.AutoSize = True
        Me.lblSearchLabel.Location = New System.Drawing.Point(12, 9)
        Me.lblSearchLabel.Name = "lblSearchLabel"
        Me.lblSearchLabel.Size = New System.Drawing.Size(44, 13)
        Me.lblSearchLabel.TabIndex = 3
        Me.lblSearchLabel.Text = "Search:"
        '
        'lblSearchBarcodeLabel
        '
        Me.lblSearchBarcodeLabel.AutoSize = True
        Me.lblSearchBarcodeLabel.Location = New System.Drawing.Point(23, 31)
        Me.lblSearchBarcodeLabel.Name = "lblSearchBarcodeLabel"
        Me.lblSearchBarcodeLabel.Size = New System.Drawing.Size(50, 13)
        Me.lblSearchBarcodeLabel.TabIndex = 4
        Me.lblSearchBarcodeLabel.Text = "Barcode:"
        '
        'txtSearchBarcode
        '
        Me.txtSearchBarcode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSearchBarcode.Location = New System.Drawing.Point(79, 28)
        Me.txtSearchBarcode.Name = "txtSearchBarcode"
        Me.txtSearchBarcode.Size = New System.Drawing.Size(339, 20)
        Me.txtSearchBarcode.TabIndex = 5
        '
        'lblSearchDescLabel
        '
        Me.lblSearchDescLabel.AutoSize = True
        Me.lblSearchDescLabel.Location = New System.Drawing.Point(10, 57)
        Me.lblSearchDescLabel.Name = "lblSearchDescLabel"
        Me.lblSearchDescLabel.Size = New System.Drawing.Size(63, 13)
        Me.lblSearchDescLabel.TabIndex = 6
        Me.lblSearchDescLabel.Text = "Description:"
        '
        'txtSearchDesc
        '
        Me.txtSearchDesc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSearchDesc.Location = New System.Drawing.Point(79, 54)
        Me.txtSearchDesc.Name = "txtSearchDesc"
        Me.txtSearchDesc.Size = New System.Drawing.Size(339, 20)
        Me.txtSearchDesc.TabIndex = 7
        '
        'butSearch
        '
        Me.butSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butSearch.Location = New System.Drawing.Point(424, 28)
        Me.butSearch.Name = "butSearch"
        Me.butSearch.Size = New System.Drawing.Size(75, 46)
        Me.butSearch.TabIndex = 8
        Me.butSearch.Text = "&Search"
        Me.butSearch.UseVisualStyleBackColor = True
        '
        'frmProductSelector
        '
        Me.AcceptButton = Me.butOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.butCancel
        Me.ClientSize = New System.Drawing.Size(508, 391)
        Me.Controls.Add(Me.butSearch)
        Me.Controls.Add(Me.txtSearchDesc)
        Me.Controls.Add(Me.lblSearchDescLabel)
        Me.Controls.Add(Me.txtSearchBarcode)
        Me.Controls.Add(Me.lblSearchBarcodeLabel)
        Me.Controls.Add(Me.lblSearchLabel)
        Me.Controls.Add(Me.dgvSale)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmProductSelector"
        Me.Text = "Select Product"
        CType(Me.dgvSale, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents dgvSale As System.Windows.Forms.DataGridView
    Friend WithEvents ItemBarcode As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ItemDescription As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lblSearchLabel As System.Windows.Forms.Label
    Friend WithEvents lblSearchBarcodeLabel As System.Windows.Forms.Label
    Friend WithEvents txtSearchBarcode As System.Windows.Forms.TextBox
    Friend WithEvents lblSearchDescLabel As System.Windows.Forms.Label
    Friend WithEvents txtSearchDesc As System.Windows.Forms.TextBox
    Friend WithEvents butSearch As Button
End Class

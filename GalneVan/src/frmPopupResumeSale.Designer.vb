<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPopupResumeSale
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
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPopupResumeSale))
        Me.dgvSales = New System.Windows.Forms.DataGridView()
        Me.fldSaleID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldSaleHoldComment = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldSaleComputerName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldOperatorCode = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.fldSaleGrandTotalEx = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.butOK = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        CType(Me.dgvSales, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvSales
        '
        Me.dgvSales.AllowUserToAddRows = False
        Me.dgvSales.AllowUserToDeleteRows = False
        Me.dgvSales.AllowUserToResizeColumns = False
        Me.dgvSales.AllowUserToResizeRows = False
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        Me.dgvSales.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle4
        Me.dgvSales.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvSales.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        Me.dgvSales.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvSales.ColumnHeadersHeight = 50
        Me.dgvSales.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvSales.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.fldSaleID, Me.fldSaleHoldComment, Me.fldSaleComputerName, Me.fldOperatorCode, Me.fldSaleGrandTotalEx})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvSales.DefaultCellStyle = DataGridViewCellStyle2
        Me.dgvSales.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgvSales.Location = New System.Drawing.Point(12, 36)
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
        Me.dgvSales.Size = New System.Drawing.Size(970, 490)
        Me.dgvSales.StandardTab = True
        Me.dgvSales.TabIndex = 1
        '
        'fldSaleID
        '
        Me.fldSaleID.DataPropertyName = "SaleID"
        Me.fldSaleID.HeaderText = "Sale ID"
        Me.fldSaleID.Name = "fldSaleID"
        Me.fldSaleID.ReadOnly = True
        Me.fldSaleID.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.fldSaleID.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.fldSaleID.Visible = False
        '
        'fldSaleHoldComment
        '
        Me.fldSaleHoldComment.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.fldSaleHoldComment.DataPropertyName = "Comment"
        Me.fldSaleHoldComment.HeaderText = "Comment"
        Me.fldSaleHoldComment.Name = "fldSaleHoldComment"
        Me.fldSaleHoldComment.ReadOnly = True
        Me.fldSaleHoldComment.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.fldSaleHoldComment.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'fldSaleComputerName
        '
        Me.fldSaleComputerName.DataPropertyName = "TerminalName"
        Me.fldSaleComputerName.HeaderText = "Terminal"
        Me.fldSaleComputerName.Name = "fldSaleComputerName"
        Me.fldSaleComputerName.ReadOnly = True
        Me.fldSaleComputerName.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.fldSaleComputerName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.fldSaleComputerName.Width = 150
        '
        'fldOperatorCode
        '
        Me.fldOperatorCode.DataPropertyName = "OperatorCode"
        Me.fldOperatorCode.HeaderText = "Operator"
        Me.fldOperatorCode.Name = "fldOperatorCode"
        Me.fldOperatorCode.ReadOnly = True
        Me.fldOperatorCode.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.fldOperatorCode.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.fldOperatorCode.Width = 200
        '
        'fldSaleGrandTotalEx
        '
        Me.fldSaleGrandTotalEx.DataPropertyName = "SaleTotal"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle3.Format = "$#,##0.00"
        DataGridViewCellStyle3.NullValue = "(null)"
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.fldSaleGrandTotalEx.DefaultCellStyle = DataGridViewCellStyle3
        Me.fldSaleGrandTotalEx.HeaderText = "Total"
        Me.fldSaleGrandTotalEx.Name = "fldSaleGrandTotalEx"
        Me.fldSaleGrandTotalEx.ReadOnly = True
        Me.fldSaleGrandTotalEx.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.fldSaleGrandTotalEx.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.fldSaleGrandTotalEx.Width = 130
        '
        'butCancel
        '
        Me.butCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Location = New System.Drawing.Point(782, 532)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(200, 50)
        Me.butCancel.TabIndex = 15
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'butOK
        '
        Me.butOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butOK.Location = New System.Drawing.Point(576, 532)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(200, 50)
        Me.butOK.TabIndex = 16
        Me.butOK.Text = "OK"
        Me.butOK.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(519, 24)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "Select a held sale below and tap OK, or scan a sale barcode."
        '
        'frmPopupResumeSale
        '
        Me.AcceptButton = Me.butOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.butCancel
        Me.ClientSize = New System.Drawing.Size(994, 594)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.butOK)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.dgvSales)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPopupResumeSale"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Resume Sale"
        CType(Me.dgvSales, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgvSales As System.Windows.Forms.DataGridView
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents fldSaleID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldSaleHoldComment As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldSaleComputerName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldOperatorCode As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents fldSaleGrandTotalEx As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label1 As Windows.Forms.Label
End Class

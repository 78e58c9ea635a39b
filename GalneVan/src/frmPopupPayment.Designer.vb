<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPopupPayment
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
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPopupPayment))
        Me.lblTotalOwingLabel = New System.Windows.Forms.Label()
        Me.lblTotalPaidLabel = New System.Windows.Forms.Label()
        Me.txtOwing = New System.Windows.Forms.TextBox()
        Me.txtPaid = New System.Windows.Forms.TextBox()
        Me.dgvPayment = New System.Windows.Forms.DataGridView()
        Me.ItemCode = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PaymentName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Quantity = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Process = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.txtSaleTotal = New System.Windows.Forms.TextBox()
        Me.lblSaleTotalLabel = New System.Windows.Forms.Label()
        Me.butReverse = New System.Windows.Forms.Button()
        Me.timTenderTimer = New System.Windows.Forms.Timer(Me.components)
        CType(Me.dgvPayment, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblTotalOwingLabel
        '
        Me.lblTotalOwingLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblTotalOwingLabel.AutoSize = True
        Me.lblTotalOwingLabel.Location = New System.Drawing.Point(12, 537)
        Me.lblTotalOwingLabel.Name = "lblTotalOwingLabel"
        Me.lblTotalOwingLabel.Size = New System.Drawing.Size(167, 31)
        Me.lblTotalOwingLabel.TabIndex = 5
        Me.lblTotalOwingLabel.Text = "Total Owing:"
        '
        'lblTotalPaidLabel
        '
        Me.lblTotalPaidLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblTotalPaidLabel.AutoSize = True
        Me.lblTotalPaidLabel.Location = New System.Drawing.Point(12, 472)
        Me.lblTotalPaidLabel.Name = "lblTotalPaidLabel"
        Me.lblTotalPaidLabel.Size = New System.Drawing.Size(144, 31)
        Me.lblTotalPaidLabel.TabIndex = 3
        Me.lblTotalPaidLabel.Text = "Total Paid:"
        '
        'txtOwing
        '
        Me.txtOwing.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOwing.BackColor = System.Drawing.Color.White
        Me.txtOwing.Font = New System.Drawing.Font("Microsoft Sans Serif", 36.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOwing.ForeColor = System.Drawing.Color.Red
        Me.txtOwing.Location = New System.Drawing.Point(185, 516)
        Me.txtOwing.Name = "txtOwing"
        Me.txtOwing.ReadOnly = True
        Me.txtOwing.Size = New System.Drawing.Size(356, 62)
        Me.txtOwing.TabIndex = 6
        Me.txtOwing.Text = "$10,000.00"
        Me.txtOwing.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtPaid
        '
        Me.txtPaid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPaid.BackColor = System.Drawing.Color.White
        Me.txtPaid.Font = New System.Drawing.Font("Microsoft Sans Serif", 26.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPaid.Location = New System.Drawing.Point(185, 463)
        Me.txtPaid.Name = "txtPaid"
        Me.txtPaid.ReadOnly = True
        Me.txtPaid.Size = New System.Drawing.Size(356, 47)
        Me.txtPaid.TabIndex = 4
        Me.txtPaid.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'dgvPayment
        '
        Me.dgvPayment.AllowUserToAddRows = False
        Me.dgvPayment.AllowUserToDeleteRows = False
        Me.dgvPayment.AllowUserToResizeColumns = False
        Me.dgvPayment.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        Me.dgvPayment.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvPayment.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvPayment.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        Me.dgvPayment.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvPayment.ColumnHeadersHeight = 50
        Me.dgvPayment.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvPayment.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ItemCode, Me.PaymentName, Me.Quantity, Me.Process})
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvPayment.DefaultCellStyle = DataGridViewCellStyle3
        Me.dgvPayment.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgvPayment.Location = New System.Drawing.Point(9, 9)
        Me.dgvPayment.Margin = New System.Windows.Forms.Padding(0)
        Me.dgvPayment.MultiSelect = False
        Me.dgvPayment.Name = "dgvPayment"
        Me.dgvPayment.ReadOnly = True
        Me.dgvPayment.RowHeadersVisible = False
        Me.dgvPayment.RowHeadersWidth = 50
        Me.dgvPayment.RowTemplate.Height = 50
        Me.dgvPayment.RowTemplate.ReadOnly = True
        Me.dgvPayment.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.dgvPayment.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvPayment.ShowCellErrors = False
        Me.dgvPayment.ShowCellToolTips = False
        Me.dgvPayment.ShowEditingIcon = False
        Me.dgvPayment.ShowRowErrors = False
        Me.dgvPayment.Size = New System.Drawing.Size(535, 398)
        Me.dgvPayment.StandardTab = True
        Me.dgvPayment.TabIndex = 0
        '
        'ItemCode
        '
        Me.ItemCode.HeaderText = "PaymentID"
        Me.ItemCode.Name = "ItemCode"
        Me.ItemCode.ReadOnly = True
        Me.ItemCode.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ItemCode.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ItemCode.Visible = False
        Me.ItemCode.Width = 140
        '
        'PaymentName
        '
        Me.PaymentName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.PaymentName.HeaderText = "Name"
        Me.PaymentName.Name = "PaymentName"
        Me.PaymentName.ReadOnly = True
        Me.PaymentName.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PaymentName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Quantity
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle4.Format = "$#,##0.00"
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Quantity.DefaultCellStyle = DataGridViewCellStyle4
        Me.Quantity.HeaderText = "Amount"
        Me.Quantity.Name = "Quantity"
        Me.Quantity.ReadOnly = True
        Me.Quantity.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Quantity.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Quantity.Width = 220
        '
        'Process
        '
        Me.Process.HeaderText = "Process"
        Me.Process.Name = "Process"
        Me.Process.ReadOnly = True
        Me.Process.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Process.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Process.Visible = False
        '
        'butCancel
        '
        Me.butCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Location = New System.Drawing.Point(341, 584)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(200, 100)
        Me.butCancel.TabIndex = 8
        Me.butCancel.Text = "&Close"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'txtSaleTotal
        '
        Me.txtSaleTotal.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSaleTotal.BackColor = System.Drawing.Color.White
        Me.txtSaleTotal.Font = New System.Drawing.Font("Microsoft Sans Serif", 26.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSaleTotal.Location = New System.Drawing.Point(185, 410)
        Me.txtSaleTotal.Name = "txtSaleTotal"
        Me.txtSaleTotal.ReadOnly = True
        Me.txtSaleTotal.Size = New System.Drawing.Size(356, 47)
        Me.txtSaleTotal.TabIndex = 2
        Me.txtSaleTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblSaleTotalLabel
        '
        Me.lblSaleTotalLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSaleTotalLabel.AutoSize = True
        Me.lblSaleTotalLabel.Location = New System.Drawing.Point(12, 419)
        Me.lblSaleTotalLabel.Name = "lblSaleTotalLabel"
        Me.lblSaleTotalLabel.Size = New System.Drawing.Size(144, 31)
        Me.lblSaleTotalLabel.TabIndex = 1
        Me.lblSaleTotalLabel.Text = "Sale Total:"
        '
        'butReverse
        '
        Me.butReverse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.butReverse.Location = New System.Drawing.Point(12, 584)
        Me.butReverse.Name = "butReverse"
        Me.butReverse.Size = New System.Drawing.Size(200, 100)
        Me.butReverse.TabIndex = 7
        Me.butReverse.Text = "&Reverse EFTPOS"
        Me.butReverse.UseVisualStyleBackColor = True
        '
        'timTenderTimer
        '
        Me.timTenderTimer.Enabled = True
        Me.timTenderTimer.Interval = 10000
        '
        'frmPopupPayment
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(553, 696)
        Me.ControlBox = False
        Me.Controls.Add(Me.dgvPayment)
        Me.Controls.Add(Me.lblSaleTotalLabel)
        Me.Controls.Add(Me.txtSaleTotal)
        Me.Controls.Add(Me.lblTotalPaidLabel)
        Me.Controls.Add(Me.txtPaid)
        Me.Controls.Add(Me.lblTotalOwingLabel)
        Me.Controls.Add(Me.txtOwing)
        Me.Controls.Add(Me.butReverse)
        Me.Controls.Add(Me.butCancel)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPopupPayment"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Payment"
        CType(Me.dgvPayment, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtPaid As System.Windows.Forms.TextBox
    Friend WithEvents txtOwing As System.Windows.Forms.TextBox
    Friend WithEvents lblTotalOwingLabel As System.Windows.Forms.Label
    Friend WithEvents lblTotalPaidLabel As System.Windows.Forms.Label
    Friend WithEvents dgvPayment As System.Windows.Forms.DataGridView
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents txtSaleTotal As System.Windows.Forms.TextBox
    Friend WithEvents lblSaleTotalLabel As System.Windows.Forms.Label
    Friend WithEvents butReverse As System.Windows.Forms.Button
    Friend WithEvents ItemCode As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PaymentName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Quantity As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Process As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents timTenderTimer As System.Windows.Forms.Timer
End Class

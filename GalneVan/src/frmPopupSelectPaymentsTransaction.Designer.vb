<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPopupSelectPaymentsTransaction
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
        Dim dataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim dataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim dataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPopupSelectPaymentsTransaction))
        Me.butCancel = New System.Windows.Forms.Button()
        Me.butReverse = New System.Windows.Forms.Button()
        Me.dgvTransactions = New System.Windows.Forms.DataGridView()
        Me.TransactionGuid = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Timestamp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PaymentType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TransactionPaymentID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Amount = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Cash = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Reference = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgvTransactions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'butCancel
        '
        Me.butCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Location = New System.Drawing.Point(722, 448)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(140, 63)
        Me.butCancel.TabIndex = 29
        Me.butCancel.Text = "&Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'butReverse
        '
        Me.butReverse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butReverse.Enabled = False
        Me.butReverse.Location = New System.Drawing.Point(576, 448)
        Me.butReverse.Name = "butReverse"
        Me.butReverse.Size = New System.Drawing.Size(140, 63)
        Me.butReverse.TabIndex = 28
        Me.butReverse.Text = "&Reverse"
        Me.butReverse.UseVisualStyleBackColor = True
        '
        'dgvTransactions
        '
        Me.dgvTransactions.AllowUserToAddRows = False
        Me.dgvTransactions.AllowUserToDeleteRows = False
        Me.dgvTransactions.AllowUserToResizeColumns = False
        Me.dgvTransactions.AllowUserToResizeRows = False
        dataGridViewCellStyle13.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        dataGridViewCellStyle13.ForeColor = System.Drawing.Color.Black
        dataGridViewCellStyle13.SelectionBackColor = System.Drawing.SystemColors.Highlight
        dataGridViewCellStyle13.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        Me.dgvTransactions.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle13
        Me.dgvTransactions.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvTransactions.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        dataGridViewCellStyle14.BackColor = System.Drawing.Color.White
        dataGridViewCellStyle14.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        dataGridViewCellStyle14.ForeColor = System.Drawing.Color.Black
        dataGridViewCellStyle14.SelectionBackColor = System.Drawing.SystemColors.Highlight
        dataGridViewCellStyle14.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        Me.dgvTransactions.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle14
        Me.dgvTransactions.ColumnHeadersHeight = 50
        Me.dgvTransactions.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvTransactions.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.TransactionGuid, Me.Timestamp, Me.PaymentType, Me.TransactionPaymentID, Me.Amount, Me.Cash, Me.Reference})
        dataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        dataGridViewCellStyle15.BackColor = System.Drawing.Color.White
        dataGridViewCellStyle15.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        dataGridViewCellStyle15.ForeColor = System.Drawing.Color.Black
        dataGridViewCellStyle15.SelectionBackColor = System.Drawing.SystemColors.Highlight
        dataGridViewCellStyle15.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        dataGridViewCellStyle15.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvTransactions.DefaultCellStyle = dataGridViewCellStyle15
        Me.dgvTransactions.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgvTransactions.Location = New System.Drawing.Point(9, 9)
        Me.dgvTransactions.Margin = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.dgvTransactions.MultiSelect = False
        Me.dgvTransactions.Name = "dgvTransactions"
        Me.dgvTransactions.ReadOnly = True
        Me.dgvTransactions.RowHeadersVisible = False
        Me.dgvTransactions.RowTemplate.Height = 32
        Me.dgvTransactions.RowTemplate.ReadOnly = True
        Me.dgvTransactions.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.dgvTransactions.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvTransactions.ShowCellErrors = False
        Me.dgvTransactions.ShowCellToolTips = False
        Me.dgvTransactions.ShowEditingIcon = False
        Me.dgvTransactions.ShowRowErrors = False
        Me.dgvTransactions.Size = New System.Drawing.Size(856, 433)
        Me.dgvTransactions.StandardTab = True
        Me.dgvTransactions.TabIndex = 30
        '
        'TransactionGuid
        '
        Me.TransactionGuid.DataPropertyName = "TransactionGuid"
        Me.TransactionGuid.HeaderText = "TransactionGuid"
        Me.TransactionGuid.Name = "TransactionGuid"
        Me.TransactionGuid.ReadOnly = True
        Me.TransactionGuid.Visible = False
        '
        'Timestamp
        '
        Me.Timestamp.DataPropertyName = "TransactionTimestamp"
        Me.Timestamp.HeaderText = "Timestamp"
        Me.Timestamp.Name = "Timestamp"
        Me.Timestamp.ReadOnly = True
        Me.Timestamp.Width = 200
        '
        'PaymentType
        '
        Me.PaymentType.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.PaymentType.DataPropertyName = "PaymentType"
        Me.PaymentType.HeaderText = "Type"
        Me.PaymentType.Name = "PaymentType"
        Me.PaymentType.ReadOnly = True
        Me.PaymentType.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'TransactionPaymentID
        '
        Me.TransactionPaymentID.DataPropertyName = "TransactionPaymentID"
        Me.TransactionPaymentID.HeaderText = "PaymentTypeID"
        Me.TransactionPaymentID.Name = "TransactionPaymentID"
        Me.TransactionPaymentID.ReadOnly = True
        Me.TransactionPaymentID.Visible = False
        '
        'Amount
        '
        Me.Amount.DataPropertyName = "TransactionAmount"
        Me.Amount.HeaderText = "Amount"
        Me.Amount.Name = "Amount"
        Me.Amount.ReadOnly = True
        Me.Amount.Width = 150
        '
        'Cash
        '
        Me.Cash.DataPropertyName = "TransactionAmount2"
        Me.Cash.HeaderText = "Cash"
        Me.Cash.Name = "Cash"
        Me.Cash.ReadOnly = True
        Me.Cash.Width = 150
        '
        'Reference
        '
        Me.Reference.DataPropertyName = "TransactionRef"
        Me.Reference.HeaderText = "Reference"
        Me.Reference.Name = "Reference"
        Me.Reference.ReadOnly = True
        Me.Reference.Width = 200
        '
        'frmPopupSelectPaymentsTransaction
        '
        Me.AcceptButton = Me.butReverse
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.butCancel
        Me.ClientSize = New System.Drawing.Size(874, 523)
        Me.ControlBox = False
        Me.Controls.Add(Me.dgvTransactions)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butReverse)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPopupSelectPaymentsTransaction"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select Transaction For Reversal"
        CType(Me.dgvTransactions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents butReverse As System.Windows.Forms.Button
    Friend WithEvents dgvTransactions As System.Windows.Forms.DataGridView
    Friend WithEvents TransactionGuid As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Timestamp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PaymentType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TransactionPaymentID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Amount As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Cash As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Reference As System.Windows.Forms.DataGridViewTextBoxColumn
End Class

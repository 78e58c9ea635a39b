<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPopupSaleStatistics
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
        Me.dtpDate = New System.Windows.Forms.DateTimePicker()
        Me.dgvStatistics = New System.Windows.Forms.DataGridView()
        Me.colHour = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSales = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colTotal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAverage = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.butClose = New System.Windows.Forms.Button()
        CType(Me.dgvStatistics, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dtpDate
        '
        Me.dtpDate.Location = New System.Drawing.Point(12, 12)
        Me.dtpDate.Name = "dtpDate"
        Me.dtpDate.Size = New System.Drawing.Size(300, 29)
        Me.dtpDate.TabIndex = 0
        '
        'dgvStatistics
        '
        Me.dgvStatistics.AllowUserToAddRows = False
        Me.dgvStatistics.AllowUserToDeleteRows = False
        Me.dgvStatistics.AllowUserToResizeRows = False
        Me.dgvStatistics.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvStatistics.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colHour, Me.colSales, Me.colTotal, Me.colAverage})
        Me.dgvStatistics.Location = New System.Drawing.Point(12, 47)
        Me.dgvStatistics.Name = "dgvStatistics"
        Me.dgvStatistics.ReadOnly = True
        Me.dgvStatistics.RowHeadersVisible = False
        Me.dgvStatistics.Size = New System.Drawing.Size(560, 430)
        Me.dgvStatistics.TabIndex = 1
        '
        'colHour
        '
        Me.colHour.HeaderText = "Hour"
        Me.colHour.Name = "colHour"
        '
        'colSales
        '
        Me.colSales.HeaderText = "Sales"
        Me.colSales.Name = "colSales"
        '
        'colTotal
        '
        Me.colTotal.HeaderText = "Total"
        Me.colTotal.Name = "colTotal"
        '
        'colAverage
        '
        Me.colAverage.HeaderText = "Average"
        Me.colAverage.Name = "colAverage"
        '
        'butClose
        '
        Me.butClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butClose.Location = New System.Drawing.Point(431, 483)
        Me.butClose.Name = "butClose"
        Me.butClose.Size = New System.Drawing.Size(141, 63)
        Me.butClose.TabIndex = 2
        Me.butClose.Text = "Close"
        Me.butClose.UseVisualStyleBackColor = True
        '
        'frmPopupSaleStatistics
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.butClose
        Me.ClientSize = New System.Drawing.Size(584, 558)
        Me.ControlBox = False
        Me.Controls.Add(Me.butClose)
        Me.Controls.Add(Me.dgvStatistics)
        Me.Controls.Add(Me.dtpDate)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPopupSaleStatistics"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Sale Statistics"
        CType(Me.dgvStatistics, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents dtpDate As DateTimePicker
    Friend WithEvents dgvStatistics As DataGridView
    Friend WithEvents colHour As DataGridViewTextBoxColumn
    Friend WithEvents colSales As DataGridViewTextBoxColumn
    Friend WithEvents colTotal As DataGridViewTextBoxColumn
    Friend WithEvents colAverage As DataGridViewTextBoxColumn
    Friend WithEvents butClose As Button
End Class

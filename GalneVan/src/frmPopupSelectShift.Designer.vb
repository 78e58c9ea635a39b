<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPopupSelectShift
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
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPopupSelectShift))
        Me.butOK = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.dgvSales = New System.Windows.Forms.DataGridView()
        Me.dgcShiftID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgcOpen = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgcClose = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgcComputer = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dtpDate = New System.Windows.Forms.DateTimePicker()
        Me.butPrev = New System.Windows.Forms.Button()
        Me.butNext = New System.Windows.Forms.Button()
        CType(Me.dgvSales, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'butOK
        '
        Me.butOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.butOK.Location = New System.Drawing.Point(725, 587)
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
        Me.butCancel.Location = New System.Drawing.Point(871, 587)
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
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        Me.dgvSales.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvSales.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvSales.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Single
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        Me.dgvSales.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvSales.ColumnHeadersHeight = 50
        Me.dgvSales.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvSales.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dgcShiftID, Me.dgcOpen, Me.dgcClose, Me.dgcComputer})
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvSales.DefaultCellStyle = DataGridViewCellStyle3
        Me.dgvSales.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgvSales.Location = New System.Drawing.Point(12, 48)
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
        Me.dgvSales.Size = New System.Drawing.Size(999, 533)
        Me.dgvSales.StandardTab = True
        Me.dgvSales.TabIndex = 28
        '
        'dgcShiftID
        '
        Me.dgcShiftID.DataPropertyName = "fldSalesShiftID"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.NullValue = "(null)"
        Me.dgcShiftID.DefaultCellStyle = DataGridViewCellStyle4
        Me.dgcShiftID.HeaderText = "Shift ID"
        Me.dgcShiftID.Name = "dgcShiftID"
        Me.dgcShiftID.ReadOnly = True
        Me.dgcShiftID.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgcShiftID.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.dgcShiftID.Width = 120
        '
        'dgcOpen
        '
        Me.dgcOpen.DataPropertyName = "fldSalesShiftOpenDate"
        DataGridViewCellStyle6.Format = "g"
        DataGridViewCellStyle6.NullValue = Nothing
        Me.dgcOpen.DefaultCellStyle = DataGridViewCellStyle6
        Me.dgcOpen.HeaderText = "Open"
        Me.dgcOpen.Name = "dgcOpen"
        Me.dgcOpen.ReadOnly = True
        Me.dgcOpen.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgcOpen.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.dgcOpen.Width = 200
        '
        'dgcClose
        '
        Me.dgcClose.DataPropertyName = "fldSalesShiftCloseDate"
        DataGridViewCellStyle5.Format = "g"
        Me.dgcClose.DefaultCellStyle = DataGridViewCellStyle5
        Me.dgcClose.HeaderText = "Close"
        Me.dgcClose.Name = "dgcClose"
        Me.dgcClose.ReadOnly = True
        Me.dgcClose.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgcClose.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.dgcClose.Width = 200
        '
        'dgcComputer
        '
        Me.dgcComputer.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.dgcComputer.DataPropertyName = "fldSalesShiftcomputerName"
        Me.dgcComputer.HeaderText = "Register"
        Me.dgcComputer.Name = "dgcComputer"
        Me.dgcComputer.ReadOnly = True
        Me.dgcComputer.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgcComputer.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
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
        'butPrev
        '
        Me.butPrev.Location = New System.Drawing.Point(12, 12)
        Me.butPrev.Name = "butPrev"
        Me.butPrev.Size = New System.Drawing.Size(75, 30)
        Me.butPrev.TabIndex = 34
        Me.butPrev.Text = "<<"
        Me.butPrev.UseVisualStyleBackColor = True
        '
        'butNext
        '
        Me.butNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butNext.Location = New System.Drawing.Point(936, 12)
        Me.butNext.Name = "butNext"
        Me.butNext.Size = New System.Drawing.Size(75, 30)
        Me.butNext.TabIndex = 35
        Me.butNext.Text = ">>"
        Me.butNext.UseVisualStyleBackColor = True
        '
        'frmPopupSelectShift
        '
        Me.AcceptButton = Me.butOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.butCancel
        Me.ClientSize = New System.Drawing.Size(1023, 662)
        Me.ControlBox = False
        Me.Controls.Add(Me.butNext)
        Me.Controls.Add(Me.butPrev)
        Me.Controls.Add(Me.dgvSales)
        Me.Controls.Add(Me.dtpDate)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butOK)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPopupSelectShift"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select Shift"
        CType(Me.dgvSales, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents butOK As Button
    Private WithEvents butCancel As Button
    Private WithEvents dgvSales As DataGridView
    Private WithEvents dtpDate As DateTimePicker
    Private WithEvents dgcShiftID As DataGridViewTextBoxColumn
    Private WithEvents dgcOpen As DataGridViewTextBoxColumn
    Private WithEvents dgcClose As DataGridViewTextBoxColumn
    Private WithEvents dgcComputer As DataGridViewTextBoxColumn
    Friend WithEvents butPrev As Button
    Friend WithEvents butNext As Button
End Class

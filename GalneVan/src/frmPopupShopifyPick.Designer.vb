<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPopupShopifyPick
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPopupShopifyPick))
        Me.dgvOrders = New System.Windows.Forms.DataGridView()
        Me.dgvcOrderDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvcOrderNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvcFirstName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvcLastName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvcCompany = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvcPhone = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvcEmail = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvcTotal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.butSearch = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.butClose = New System.Windows.Forms.Button()
        Me.butComplete = New System.Windows.Forms.Button()
        Me.butPrint = New System.Windows.Forms.Button()
        CType(Me.dgvOrders, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgvOrders
        '
        Me.dgvOrders.AllowUserToAddRows = False
        Me.dgvOrders.AllowUserToDeleteRows = False
        Me.dgvOrders.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgvOrders.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvOrders.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dgvcOrderDate, Me.dgvcOrderNo, Me.dgvcFirstName, Me.dgvcLastName, Me.dgvcCompany, Me.dgvcPhone, Me.dgvcEmail, Me.dgvcTotal})
        Me.dgvOrders.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvOrders.Location = New System.Drawing.Point(12, 12)
        Me.dgvOrders.Name = "dgvOrders"
        Me.dgvOrders.ReadOnly = True
        Me.dgvOrders.RowHeadersVisible = False
        Me.dgvOrders.RowTemplate.Height = 40
        Me.dgvOrders.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvOrders.Size = New System.Drawing.Size(960, 413)
        Me.dgvOrders.TabIndex = 0
        '
        'dgvcOrderDate
        '
        Me.dgvcOrderDate.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.dgvcOrderDate.DataPropertyName = "OrderDate"
        DataGridViewCellStyle1.Format = "d"
        DataGridViewCellStyle1.NullValue = Nothing
        Me.dgvcOrderDate.DefaultCellStyle = DataGridViewCellStyle1
        Me.dgvcOrderDate.HeaderText = "Order Date"
        Me.dgvcOrderDate.Name = "dgvcOrderDate"
        Me.dgvcOrderDate.ReadOnly = True
        Me.dgvcOrderDate.Width = 127
        '
        'dgvcOrderNo
        '
        Me.dgvcOrderNo.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.dgvcOrderNo.DataPropertyName = "OrderNo"
        Me.dgvcOrderNo.HeaderText = "Order No"
        Me.dgvcOrderNo.Name = "dgvcOrderNo"
        Me.dgvcOrderNo.ReadOnly = True
        Me.dgvcOrderNo.Width = 114
        '
        'dgvcFirstName
        '
        Me.dgvcFirstName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.dgvcFirstName.DataPropertyName = "FirstName"
        Me.dgvcFirstName.HeaderText = "First"
        Me.dgvcFirstName.Name = "dgvcFirstName"
        Me.dgvcFirstName.ReadOnly = True
        '
        'dgvcLastName
        '
        Me.dgvcLastName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.dgvcLastName.DataPropertyName = "LastName"
        Me.dgvcLastName.HeaderText = "Last"
        Me.dgvcLastName.Name = "dgvcLastName"
        Me.dgvcLastName.ReadOnly = True
        '
        'dgvcCompany
        '
        Me.dgvcCompany.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.dgvcCompany.DataPropertyName = "Company"
        Me.dgvcCompany.HeaderText = "Company"
        Me.dgvcCompany.Name = "dgvcCompany"
        Me.dgvcCompany.ReadOnly = True
        '
        'dgvcPhone
        '
        Me.dgvcPhone.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.dgvcPhone.DataPropertyName = "Phone"
        Me.dgvcPhone.HeaderText = "Phone"
        Me.dgvcPhone.Name = "dgvcPhone"
        Me.dgvcPhone.ReadOnly = True
        '
        'dgvcEmail
        '
        Me.dgvcEmail.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.dgvcEmail.DataPropertyName = "Email"
        Me.dgvcEmail.HeaderText = "Email"
        Me.dgvcEmail.Name = "dgvcEmail"
        Me.dgvcEmail.ReadOnly = True
        '
        'dgvcTotal
        '
        Me.dgvcTotal.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.dgvcTotal.DataPropertyName = "Total"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle2.Format = "C2"
        Me.dgvcTotal.DefaultCellStyle = DataGridViewCellStyle2
        Me.dgvcTotal.HeaderText = "Total"
        Me.dgvcTotal.Name = "dgvcTotal"
        Me.dgvcTotal.ReadOnly = True
        Me.dgvcTotal.Width = 76
        '
        'butSearch
        '
        Me.butSearch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butSearch.Location = New System.Drawing.Point(0, 62)
        Me.butSearch.Margin = New System.Windows.Forms.Padding(0, 3, 3, 0)
        Me.butSearch.Name = "butSearch"
        Me.butSearch.Size = New System.Drawing.Size(477, 56)
        Me.butSearch.TabIndex = 2
        Me.butSearch.Text = "Search"
        Me.butSearch.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.butClose, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.butComplete, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.butSearch, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.butPrint, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(12, 431)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(960, 118)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'butClose
        '
        Me.butClose.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butClose.Location = New System.Drawing.Point(483, 62)
        Me.butClose.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.butClose.Name = "butClose"
        Me.butClose.Size = New System.Drawing.Size(477, 56)
        Me.butClose.TabIndex = 3
        Me.butClose.Text = "Close"
        Me.butClose.UseVisualStyleBackColor = True
        '
        'butComplete
        '
        Me.butComplete.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butComplete.Enabled = False
        Me.butComplete.Location = New System.Drawing.Point(0, 0)
        Me.butComplete.Margin = New System.Windows.Forms.Padding(0, 0, 3, 3)
        Me.butComplete.Name = "butComplete"
        Me.butComplete.Size = New System.Drawing.Size(477, 56)
        Me.butComplete.TabIndex = 0
        Me.butComplete.Text = "Tender"
        Me.butComplete.UseVisualStyleBackColor = True
        '
        'butPrint
        '
        Me.butPrint.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butPrint.Enabled = False
        Me.butPrint.Location = New System.Drawing.Point(483, 0)
        Me.butPrint.Margin = New System.Windows.Forms.Padding(3, 0, 0, 3)
        Me.butPrint.Name = "butPrint"
        Me.butPrint.Size = New System.Drawing.Size(477, 56)
        Me.butPrint.TabIndex = 1
        Me.butPrint.Text = "Print Pick Slip"
        Me.butPrint.UseVisualStyleBackColor = True
        '
        'frmPopupShopifyPick
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(984, 561)
        Me.ControlBox = False
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.dgvOrders)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPopupShopifyPick"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Pickable Orders"
        CType(Me.dgvOrders, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents dgvOrders As DataGridView
    Friend WithEvents butSearch As Button
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents butClose As Button
    Friend WithEvents butComplete As Button
    Friend WithEvents butPrint As Button
    Friend WithEvents dgvcOrderDate As DataGridViewTextBoxColumn
    Friend WithEvents dgvcOrderNo As DataGridViewTextBoxColumn
    Friend WithEvents dgvcFirstName As DataGridViewTextBoxColumn
    Friend WithEvents dgvcLastName As DataGridViewTextBoxColumn
    Friend WithEvents dgvcCompany As DataGridViewTextBoxColumn
    Friend WithEvents dgvcPhone As DataGridViewTextBoxColumn
    Friend WithEvents dgvcEmail As DataGridViewTextBoxColumn
    Friend WithEvents dgvcTotal As DataGridViewTextBoxColumn
End Class

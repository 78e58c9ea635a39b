<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSaleShiftEndCount
    Inherits GalneVan.SaleFormBase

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
        Me.butCancel = New System.Windows.Forms.Button()
        Me.kpInput = New GalneVan.Keypad()
        Me.txtValue = New System.Windows.Forms.TextBox()
        Me.lblInstruction = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblExpected = New System.Windows.Forms.Label()
        Me.lblTotal = New System.Windows.Forms.Label()
        Me.dgvDenominations = New System.Windows.Forms.DataGridView()
        Me.dgvcID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvcName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvcValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvcCoinWeight = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvcCount = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.atmManager = New GalneVan.ActiveTextboxManager(Me.components)
        Me.tlpContainer = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.butWeigh = New System.Windows.Forms.Button()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.dgvDenominations, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tlpContainer.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'butCancel
        '
        Me.butCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butCancel.Location = New System.Drawing.Point(175, 429)
        Me.butCancel.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(169, 95)
        Me.butCancel.TabIndex = 9
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'kpInput
        '
        Me.TableLayoutPanel3.SetColumnSpan(Me.kpInput, 2)
        Me.kpInput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.kpInput.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.kpInput.Location = New System.Drawing.Point(0, 50)
        Me.kpInput.Margin = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.kpInput.Name = "kpInput"
        Me.kpInput.Size = New System.Drawing.Size(344, 376)
        Me.kpInput.TabIndex = 5
        '
        'txtValue
        '
        Me.TableLayoutPanel3.SetColumnSpan(Me.txtValue, 2)
        Me.txtValue.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtValue.Location = New System.Drawing.Point(3, 3)
        Me.txtValue.Name = "txtValue"
        Me.txtValue.Size = New System.Drawing.Size(338, 44)
        Me.txtValue.TabIndex = 1
        '
        'lblInstruction
        '
        Me.lblInstruction.AutoSize = True
        Me.TableLayoutPanel2.SetColumnSpan(Me.lblInstruction, 2)
        Me.lblInstruction.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstruction.Location = New System.Drawing.Point(3, 3)
        Me.lblInstruction.Margin = New System.Windows.Forms.Padding(3)
        Me.lblInstruction.Name = "lblInstruction"
        Me.lblInstruction.Size = New System.Drawing.Size(229, 24)
        Me.lblInstruction.TabIndex = 8
        Me.lblInstruction.Text = "Enter till count for this shift."
        Me.lblInstruction.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.TableLayoutPanel1)
        Me.Panel1.Controls.Add(Me.dgvDenominations)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 30)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(350, 530)
        Me.Panel1.TabIndex = 10
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.lblExpected, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblTotal, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 504)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(344, 23)
        Me.TableLayoutPanel1.TabIndex = 11
        '
        'lblExpected
        '
        Me.lblExpected.AutoSize = True
        Me.lblExpected.Location = New System.Drawing.Point(3, 0)
        Me.lblExpected.Name = "lblExpected"
        Me.lblExpected.Size = New System.Drawing.Size(146, 23)
        Me.lblExpected.TabIndex = 11
        Me.lblExpected.Text = "Expected: $0.00"
        Me.lblExpected.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTotal
        '
        Me.lblTotal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTotal.Location = New System.Drawing.Point(155, 0)
        Me.lblTotal.Name = "lblTotal"
        Me.lblTotal.Size = New System.Drawing.Size(186, 23)
        Me.lblTotal.TabIndex = 10
        Me.lblTotal.Text = "Total: $0.00"
        Me.lblTotal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dgvDenominations
        '
        Me.dgvDenominations.AllowUserToAddRows = False
        Me.dgvDenominations.AllowUserToDeleteRows = False
        Me.dgvDenominations.AllowUserToResizeColumns = False
        Me.dgvDenominations.AllowUserToResizeRows = False
        Me.dgvDenominations.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvDenominations.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvDenominations.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dgvcID, Me.dgvcName, Me.dgvcValue, Me.dgvcCoinWeight, Me.dgvcCount})
        Me.dgvDenominations.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvDenominations.Location = New System.Drawing.Point(3, 3)
        Me.dgvDenominations.MultiSelect = False
        Me.dgvDenominations.Name = "dgvDenominations"
        Me.dgvDenominations.RowHeadersVisible = False
        Me.dgvDenominations.RowTemplate.Height = 35
        Me.dgvDenominations.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvDenominations.ShowCellErrors = False
        Me.dgvDenominations.ShowEditingIcon = False
        Me.dgvDenominations.ShowRowErrors = False
        Me.dgvDenominations.Size = New System.Drawing.Size(344, 495)
        Me.dgvDenominations.TabIndex = 9
        '
        'dgvcID
        '
        Me.dgvcID.DataPropertyName = "ID"
        Me.dgvcID.HeaderText = "ID"
        Me.dgvcID.Name = "dgvcID"
        Me.dgvcID.ReadOnly = True
        Me.dgvcID.Visible = False
        '
        'dgvcName
        '
        Me.dgvcName.DataPropertyName = "Name"
        Me.dgvcName.HeaderText = "Denomination"
        Me.dgvcName.Name = "dgvcName"
        Me.dgvcName.ReadOnly = True
        Me.dgvcName.Width = 200
        '
        'dgvcValue
        '
        Me.dgvcValue.DataPropertyName = "Value"
        Me.dgvcValue.HeaderText = "Value"
        Me.dgvcValue.Name = "dgvcValue"
        Me.dgvcValue.ReadOnly = True
        Me.dgvcValue.Visible = False
        Me.dgvcValue.Width = 291
        '
        'dgvcCoinWeight
        '
        Me.dgvcCoinWeight.DataPropertyName = "CoinWeight"
        Me.dgvcCoinWeight.HeaderText = "Coin Weight"
        Me.dgvcCoinWeight.Name = "dgvcCoinWeight"
        Me.dgvcCoinWeight.Visible = False
        '
        'dgvcCount
        '
        Me.dgvcCount.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.dgvcCount.DataPropertyName = "Count"
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.dgvcCount.DefaultCellStyle = DataGridViewCellStyle1
        Me.dgvcCount.HeaderText = "Count"
        Me.dgvcCount.Name = "dgvcCount"
        '
        'atmManager
        '
        Me.atmManager.ErrorTextboxColor = System.Drawing.Color.White
        Me.atmManager.KeyInputControl = Me.kpInput
        '
        'tlpContainer
        '
        Me.tlpContainer.ColumnCount = 3
        Me.tlpContainer.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpContainer.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 700.0!))
        Me.tlpContainer.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpContainer.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpContainer.Controls.Add(Me.TableLayoutPanel2, 1, 1)
        Me.tlpContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpContainer.Location = New System.Drawing.Point(0, 0)
        Me.tlpContainer.Name = "tlpContainer"
        Me.tlpContainer.RowCount = 3
        Me.tlpContainer.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpContainer.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 560.0!))
        Me.tlpContainer.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpContainer.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpContainer.Size = New System.Drawing.Size(800, 600)
        Me.tlpContainer.TabIndex = 12
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel3, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.Panel1, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.lblInstruction, 0, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(50, 20)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(700, 560)
        Me.TableLayoutPanel2.TabIndex = 13
        '
        'butWeigh
        '
        Me.butWeigh.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butWeigh.Enabled = False
        Me.butWeigh.Location = New System.Drawing.Point(0, 429)
        Me.butWeigh.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.butWeigh.Name = "butWeigh"
        Me.butWeigh.Size = New System.Drawing.Size(169, 95)
        Me.butWeigh.TabIndex = 14
        Me.butWeigh.Text = "Weigh"
        Me.butWeigh.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 2
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.kpInput, 0, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.txtValue, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.butWeigh, 0, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.butCancel, 1, 2)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(353, 33)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 3
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 80.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(344, 524)
        Me.TableLayoutPanel3.TabIndex = 10
        '
        'frmSaleShiftEndCount
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(800, 600)
        Me.ControlBox = False
        Me.Controls.Add(Me.tlpContainer)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSaleShiftEndCount"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.ShowShiftMenu = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "End Shift"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.Panel1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.dgvDenominations, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tlpContainer.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblInstruction As System.Windows.Forms.Label
    Friend WithEvents kpInput As GalneVan.Keypad
    Friend WithEvents txtValue As System.Windows.Forms.TextBox
    Friend WithEvents atmManager As ActiveTextboxManager
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents dgvDenominations As DataGridView
    Friend WithEvents Panel1 As Panel
    Friend WithEvents lblTotal As Label
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents lblExpected As Label
    Friend WithEvents tlpContainer As TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents butWeigh As Button
    Friend WithEvents dgvcID As DataGridViewTextBoxColumn
    Friend WithEvents dgvcName As DataGridViewTextBoxColumn
    Friend WithEvents dgvcValue As DataGridViewTextBoxColumn
    Friend WithEvents dgvcCoinWeight As DataGridViewTextBoxColumn
    Friend WithEvents dgvcCount As DataGridViewTextBoxColumn
    Friend WithEvents TableLayoutPanel3 As TableLayoutPanel
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPopupCustomerSelect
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPopupCustomerSelect))
        Me.txtSearch = New System.Windows.Forms.TextBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.butNew = New System.Windows.Forms.Button()
        Me.butAccept = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.timSearchTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ddcCustomers = New GalneVan.DataDisplayConfigurable()
        Me.DataDisplayColumn1 = New GalneVan.DataDisplayColumn()
        Me.DataDisplayColumn2 = New GalneVan.DataDisplayColumn()
        Me.DataDisplayColumn3 = New GalneVan.DataDisplayColumn()
        Me.DataDisplayColumn4 = New GalneVan.DataDisplayColumn()
        Me.DataDisplayColumn5 = New GalneVan.DataDisplayColumn()
        Me.DataDisplayColumn6 = New GalneVan.DataDisplayColumn()
        Me.DataDisplayColumn7 = New GalneVan.DataDisplayColumn()
        Me.DataDisplayColumn8 = New GalneVan.DataDisplayColumn()
        Me.kKeyboard = New GalneVan.Keyboard()
        Me.atmManager = New GalneVan.ActiveTextboxManager(Me.components)
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.butEdit = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtSearch
        '
        Me.txtSearch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtSearch.Location = New System.Drawing.Point(3, 267)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(978, 29)
        Me.txtSearch.TabIndex = 0
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.butEdit, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.butNew, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.butAccept, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.butCancel, 2, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 563)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(984, 53)
        Me.TableLayoutPanel1.TabIndex = 2
        '
        'butNew
        '
        Me.butNew.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butNew.Location = New System.Drawing.Point(0, 0)
        Me.butNew.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.butNew.Name = "butNew"
        Me.butNew.Size = New System.Drawing.Size(243, 53)
        Me.butNew.TabIndex = 0
        Me.butNew.Text = "&New..."
        Me.butNew.UseVisualStyleBackColor = True
        '
        'butAccept
        '
        Me.butAccept.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.butAccept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butAccept.Enabled = False
        Me.butAccept.Location = New System.Drawing.Point(741, 0)
        Me.butAccept.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.butAccept.Name = "butAccept"
        Me.butAccept.Size = New System.Drawing.Size(243, 53)
        Me.butAccept.TabIndex = 2
        Me.butAccept.Text = "Accept"
        Me.butAccept.UseVisualStyleBackColor = True
        '
        'butCancel
        '
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butCancel.Location = New System.Drawing.Point(495, 0)
        Me.butCancel.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(240, 53)
        Me.butCancel.TabIndex = 1
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'timSearchTimer
        '
        Me.timSearchTimer.Interval = 500
        '
        'ddcCustomers
        '
        Me.ddcCustomers.AutoScroll = True
        Me.ddcCustomers.AutoScrollMinSize = New System.Drawing.Size(0, 33)
        Me.ddcCustomers.Columns.Add(Me.DataDisplayColumn1)
        Me.ddcCustomers.Columns.Add(Me.DataDisplayColumn2)
        Me.ddcCustomers.Columns.Add(Me.DataDisplayColumn3)
        Me.ddcCustomers.Columns.Add(Me.DataDisplayColumn4)
        Me.ddcCustomers.Columns.Add(Me.DataDisplayColumn5)
        Me.ddcCustomers.Columns.Add(Me.DataDisplayColumn6)
        Me.ddcCustomers.Columns.Add(Me.DataDisplayColumn7)
        Me.ddcCustomers.Columns.Add(Me.DataDisplayColumn8)
        Me.ddcCustomers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ddcCustomers.HeaderFont = Nothing
        Me.ddcCustomers.HeaderSeparatorColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ddcCustomers.Location = New System.Drawing.Point(0, 0)
        Me.ddcCustomers.Margin = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.ddcCustomers.Name = "ddcCustomers"
        Me.ddcCustomers.RowBackColorAlternate = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ddcCustomers.SelectedItemBackColor = System.Drawing.SystemColors.Highlight
        Me.ddcCustomers.SelectedItemForeColor = System.Drawing.SystemColors.HighlightText
        Me.ddcCustomers.ShowHeaders = True
        Me.ddcCustomers.Size = New System.Drawing.Size(984, 261)
        Me.ddcCustomers.TabIndex = 3
        Me.ddcCustomers.Text = "DataDisplayConfigurable1"
        '
        'DataDisplayColumn1
        '
        Me.DataDisplayColumn1.Caption = "Code"
        Me.DataDisplayColumn1.DataMember = "fldCustomerCode"
        Me.DataDisplayColumn1.Name = "DataDisplayColumn1"
        Me.DataDisplayColumn1.Width = 60
        '
        'DataDisplayColumn2
        '
        Me.DataDisplayColumn2.Caption = "Name"
        Me.DataDisplayColumn2.DataMember = "fldCustomerName"
        Me.DataDisplayColumn2.Name = "DataDisplayColumn2"
        Me.DataDisplayColumn2.Width = 200
        '
        'DataDisplayColumn3
        '
        Me.DataDisplayColumn3.Caption = "Address"
        Me.DataDisplayColumn3.DataMember = "fldCustomerAddress"
        Me.DataDisplayColumn3.Name = "DataDisplayColumn3"
        Me.DataDisplayColumn3.Width = 200
        '
        'DataDisplayColumn4
        '
        Me.DataDisplayColumn4.Caption = "City"
        Me.DataDisplayColumn4.DataMember = "fldCustomerCity"
        Me.DataDisplayColumn4.Name = "DataDisplayColumn4"
        '
        'DataDisplayColumn5
        '
        Me.DataDisplayColumn5.Caption = "State"
        Me.DataDisplayColumn5.DataMember = "fldCustomerState"
        Me.DataDisplayColumn5.Name = "DataDisplayColumn5"
        '
        'DataDisplayColumn6
        '
        Me.DataDisplayColumn6.Caption = "P.Code"
        Me.DataDisplayColumn6.DataMember = "fldCustomerPostcode"
        Me.DataDisplayColumn6.Name = "DataDisplayColumn6"
        Me.DataDisplayColumn6.Width = 80
        '
        'DataDisplayColumn7
        '
        Me.DataDisplayColumn7.Caption = "Phone"
        Me.DataDisplayColumn7.DataMember = "fldCustomerTel"
        Me.DataDisplayColumn7.Name = "DataDisplayColumn7"
        '
        'DataDisplayColumn8
        '
        Me.DataDisplayColumn8.Name = "DataDisplayColumn8"
        '
        'kKeyboard
        '
        Me.kKeyboard.Dock = System.Windows.Forms.DockStyle.Fill
        Me.kKeyboard.EnableClear = False
        Me.kKeyboard.EnableEnter = False
        Me.kKeyboard.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.kKeyboard.Location = New System.Drawing.Point(0, 302)
        Me.kKeyboard.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.kKeyboard.Name = "kKeyboard"
        Me.kKeyboard.Size = New System.Drawing.Size(984, 258)
        Me.kKeyboard.TabIndex = 1
        '
        'atmManager
        '
        Me.atmManager.EnterKeyBehaviour = False
        Me.atmManager.ErrorTextboxColor = System.Drawing.Color.White
        Me.atmManager.KeyInputControl = Me.kKeyboard
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel1, 0, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.ddcCustomers, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.kKeyboard, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.txtSearch, 0, 1)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(12, 12)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 4
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 45.45454!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 45.45454!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 9.090909!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(984, 616)
        Me.TableLayoutPanel2.TabIndex = 4
        '
        'butEdit
        '
        Me.butEdit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butEdit.Enabled = False
        Me.butEdit.Location = New System.Drawing.Point(249, 0)
        Me.butEdit.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.butEdit.Name = "butEdit"
        Me.butEdit.Size = New System.Drawing.Size(240, 53)
        Me.butEdit.TabIndex = 3
        Me.butEdit.Text = "&Edit..."
        Me.butEdit.UseVisualStyleBackColor = True
        '
        'frmPopupCustomerSelect
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1008, 640)
        Me.ControlBox = False
        Me.Controls.Add(Me.TableLayoutPanel2)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPopupCustomerSelect"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select Customer"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DataDisplayColumn1 As GalneVan.DataDisplayColumn
    Friend WithEvents DataDisplayColumn2 As GalneVan.DataDisplayColumn
    Friend WithEvents DataDisplayColumn3 As GalneVan.DataDisplayColumn
    Friend WithEvents DataDisplayColumn4 As GalneVan.DataDisplayColumn
    Friend WithEvents DataDisplayColumn5 As GalneVan.DataDisplayColumn
    Friend WithEvents DataDisplayColumn6 As GalneVan.DataDisplayColumn
    Friend WithEvents DataDisplayColumn7 As GalneVan.DataDisplayColumn
    Friend WithEvents DataDisplayColumn8 As GalneVan.DataDisplayColumn
    Friend WithEvents atmManager As GalneVan.ActiveTextboxManager
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents butNew As System.Windows.Forms.Button
    Friend WithEvents butAccept As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Private WithEvents timSearchTimer As System.Windows.Forms.Timer
    Private WithEvents kKeyboard As Keyboard
    Private WithEvents txtSearch As System.Windows.Forms.TextBox
    Private WithEvents ddcCustomers As DataDisplayConfigurable
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents butEdit As System.Windows.Forms.Button
End Class

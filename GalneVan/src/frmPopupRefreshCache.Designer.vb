<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPopupRefreshCache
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPopupRefreshCache))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblProducts = New System.Windows.Forms.Label()
        Me.lblKits = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblPriceBreaks = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblCustomers = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.lblDiscounts = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lblSpecials = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblProductOptions = New System.Windows.Forms.Label()
        Me.butClose = New System.Windows.Forms.Button()
        Me.timUpdateTimer = New System.Windows.Forms.Timer(Me.components)
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblProductAddons = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(344, 34)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Please wait, refreshing local cache..."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Label2, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label3, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblProducts, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblKits, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label6, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lblPriceBreaks, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Label8, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.lblCustomers, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.Label10, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.lblDiscounts, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.Label12, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSpecials, 1, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.Label4, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.lblProductOptions, 1, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.Label5, 0, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.lblProductAddons, 1, 7)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(12, 46)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 9
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(344, 207)
        Me.TableLayoutPanel1.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(44, 24)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Kits:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(89, 24)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Products:"
        '
        'lblProducts
        '
        Me.lblProducts.AutoSize = True
        Me.lblProducts.ForeColor = System.Drawing.Color.Gray
        Me.lblProducts.Location = New System.Drawing.Point(135, 0)
        Me.lblProducts.Name = "lblProducts"
        Me.lblProducts.Size = New System.Drawing.Size(96, 24)
        Me.lblProducts.TabIndex = 2
        Me.lblProducts.Text = "Pending..."
        '
        'lblKits
        '
        Me.lblKits.AutoSize = True
        Me.lblKits.ForeColor = System.Drawing.Color.Gray
        Me.lblKits.Location = New System.Drawing.Point(135, 24)
        Me.lblKits.Name = "lblKits"
        Me.lblKits.Size = New System.Drawing.Size(96, 24)
        Me.lblKits.TabIndex = 3
        Me.lblKits.Text = "Pending..."
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(3, 48)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(120, 24)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "Price Breaks:"
        '
        'lblPriceBreaks
        '
        Me.lblPriceBreaks.AutoSize = True
        Me.lblPriceBreaks.ForeColor = System.Drawing.Color.Gray
        Me.lblPriceBreaks.Location = New System.Drawing.Point(135, 48)
        Me.lblPriceBreaks.Name = "lblPriceBreaks"
        Me.lblPriceBreaks.Size = New System.Drawing.Size(96, 24)
        Me.lblPriceBreaks.TabIndex = 5
        Me.lblPriceBreaks.Text = "Pending..."
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(3, 72)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(105, 24)
        Me.Label8.TabIndex = 6
        Me.Label8.Text = "Customers:"
        '
        'lblCustomers
        '
        Me.lblCustomers.AutoSize = True
        Me.lblCustomers.ForeColor = System.Drawing.Color.Gray
        Me.lblCustomers.Location = New System.Drawing.Point(135, 72)
        Me.lblCustomers.Name = "lblCustomers"
        Me.lblCustomers.Size = New System.Drawing.Size(96, 24)
        Me.lblCustomers.TabIndex = 7
        Me.lblCustomers.Text = "Pending..."
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(3, 96)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(97, 24)
        Me.Label10.TabIndex = 8
        Me.Label10.Text = "Discounts:"
        '
        'lblDiscounts
        '
        Me.lblDiscounts.AutoSize = True
        Me.lblDiscounts.ForeColor = System.Drawing.Color.Gray
        Me.lblDiscounts.Location = New System.Drawing.Point(135, 96)
        Me.lblDiscounts.Name = "lblDiscounts"
        Me.lblDiscounts.Size = New System.Drawing.Size(96, 24)
        Me.lblDiscounts.TabIndex = 9
        Me.lblDiscounts.Text = "Pending..."
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(3, 120)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(86, 24)
        Me.Label12.TabIndex = 10
        Me.Label12.Text = "Specials:"
        '
        'lblSpecials
        '
        Me.lblSpecials.AutoSize = True
        Me.lblSpecials.ForeColor = System.Drawing.Color.Gray
        Me.lblSpecials.Location = New System.Drawing.Point(135, 120)
        Me.lblSpecials.Name = "lblSpecials"
        Me.lblSpecials.Size = New System.Drawing.Size(96, 24)
        Me.lblSpecials.TabIndex = 11
        Me.lblSpecials.Text = "Pending..."
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 144)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(125, 24)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Prod Options:"
        '
        'lblProductOptions
        '
        Me.lblProductOptions.AutoSize = True
        Me.lblProductOptions.ForeColor = System.Drawing.Color.Gray
        Me.lblProductOptions.Location = New System.Drawing.Point(135, 144)
        Me.lblProductOptions.Name = "lblProductOptions"
        Me.lblProductOptions.Size = New System.Drawing.Size(96, 24)
        Me.lblProductOptions.TabIndex = 13
        Me.lblProductOptions.Text = "Pending..."
        '
        'butClose
        '
        Me.butClose.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butClose.Enabled = False
        Me.butClose.Location = New System.Drawing.Point(12, 259)
        Me.butClose.Name = "butClose"
        Me.butClose.Size = New System.Drawing.Size(344, 54)
        Me.butClose.TabIndex = 3
        Me.butClose.Text = "Close"
        Me.butClose.UseVisualStyleBackColor = True
        '
        'timUpdateTimer
        '
        Me.timUpdateTimer.Enabled = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(3, 168)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(126, 24)
        Me.Label5.TabIndex = 14
        Me.Label5.Text = "Prod Addons:"
        '
        'lblProductAddons
        '
        Me.lblProductAddons.AutoSize = True
        Me.lblProductAddons.ForeColor = System.Drawing.Color.Gray
        Me.lblProductAddons.Location = New System.Drawing.Point(135, 168)
        Me.lblProductAddons.Name = "lblProductAddons"
        Me.lblProductAddons.Size = New System.Drawing.Size(96, 24)
        Me.lblProductAddons.TabIndex = 15
        Me.lblProductAddons.Text = "Pending..."
        '
        'frmPopupRefreshCache
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.butClose
        Me.ClientSize = New System.Drawing.Size(368, 325)
        Me.ControlBox = False
        Me.Controls.Add(Me.butClose)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPopupRefreshCache"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Refresh Cache"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents Label1 As Label
    Private WithEvents TableLayoutPanel1 As TableLayoutPanel
    Private WithEvents timUpdateTimer As Timer
    Private WithEvents Label2 As Label
    Private WithEvents Label3 As Label
    Private WithEvents lblProducts As Label
    Private WithEvents lblKits As Label
    Private WithEvents Label6 As Label
    Private WithEvents lblPriceBreaks As Label
    Private WithEvents Label8 As Label
    Private WithEvents lblCustomers As Label
    Private WithEvents Label10 As Label
    Private WithEvents lblDiscounts As Label
    Private WithEvents Label12 As Label
    Private WithEvents lblSpecials As Label
    Private WithEvents butClose As Button
    Private WithEvents Label4 As Label
    Private WithEvents lblProductOptions As Label
    Private WithEvents Label5 As Label
    Private WithEvents lblProductAddons As Label
End Class

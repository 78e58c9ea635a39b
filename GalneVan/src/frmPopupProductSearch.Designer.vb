<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPopupProductSearch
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPopupProductSearch))
        Me.tlpButtons = New System.Windows.Forms.TableLayoutPanel()
        Me.butPrint = New System.Windows.Forms.Button()
        Me.butEdit = New System.Windows.Forms.Button()
        Me.kKeyboard = New GalneVan.Keyboard()
        Me.butClearEntry = New System.Windows.Forms.Button()
        Me.butSearch = New System.Windows.Forms.Button()
        Me.butQuery = New System.Windows.Forms.Button()
        Me.butAccept = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.butReloadCache = New System.Windows.Forms.Button()
        Me.pdceProducts = New GalneVan.ProductDisplayConfigurableEntry()
        Me.atmManager = New GalneVan.ActiveTextboxManager(Me.components)
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.tlpButtons.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlpButtons
        '
        Me.tlpButtons.ColumnCount = 4
        Me.tlpButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpButtons.Controls.Add(Me.butPrint, 2, 2)
        Me.tlpButtons.Controls.Add(Me.butEdit, 1, 2)
        Me.tlpButtons.Controls.Add(Me.kKeyboard, 0, 0)
        Me.tlpButtons.Controls.Add(Me.butClearEntry, 2, 1)
        Me.tlpButtons.Controls.Add(Me.butSearch, 0, 1)
        Me.tlpButtons.Controls.Add(Me.butQuery, 1, 1)
        Me.tlpButtons.Controls.Add(Me.butAccept, 3, 2)
        Me.tlpButtons.Controls.Add(Me.butCancel, 0, 2)
        Me.tlpButtons.Controls.Add(Me.butReloadCache, 3, 1)
        Me.tlpButtons.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpButtons.Location = New System.Drawing.Point(0, 338)
        Me.tlpButtons.Margin = New System.Windows.Forms.Padding(0)
        Me.tlpButtons.Name = "tlpButtons"
        Me.tlpButtons.RowCount = 3
        Me.tlpButtons.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 71.42857!))
        Me.tlpButtons.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 14.28571!))
        Me.tlpButtons.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 14.28571!))
        Me.tlpButtons.Size = New System.Drawing.Size(1000, 339)
        Me.tlpButtons.TabIndex = 2
        '
        'butPrint
        '
        Me.butPrint.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butPrint.Enabled = False
        Me.butPrint.Location = New System.Drawing.Point(503, 293)
        Me.butPrint.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.butPrint.Name = "butPrint"
        Me.butPrint.Size = New System.Drawing.Size(244, 46)
        Me.butPrint.TabIndex = 6
        Me.butPrint.Text = "Print Label"
        Me.butPrint.UseVisualStyleBackColor = True
        '
        'butEdit
        '
        Me.butEdit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butEdit.Enabled = False
        Me.butEdit.Location = New System.Drawing.Point(253, 293)
        Me.butEdit.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.butEdit.Name = "butEdit"
        Me.butEdit.Size = New System.Drawing.Size(244, 46)
        Me.butEdit.TabIndex = 5
        Me.butEdit.Text = "Edit Product"
        Me.butEdit.UseVisualStyleBackColor = True
        '
        'kKeyboard
        '
        Me.tlpButtons.SetColumnSpan(Me.kKeyboard, 4)
        Me.kKeyboard.Dock = System.Windows.Forms.DockStyle.Fill
        Me.kKeyboard.EnableClear = False
        Me.kKeyboard.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.kKeyboard.Location = New System.Drawing.Point(0, 3)
        Me.kKeyboard.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.kKeyboard.Name = "kKeyboard"
        Me.kKeyboard.Size = New System.Drawing.Size(1000, 236)
        Me.kKeyboard.TabIndex = 1
        '
        'butClearEntry
        '
        Me.butClearEntry.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butClearEntry.Location = New System.Drawing.Point(503, 242)
        Me.butClearEntry.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.butClearEntry.Name = "butClearEntry"
        Me.butClearEntry.Size = New System.Drawing.Size(244, 45)
        Me.butClearEntry.TabIndex = 2
        Me.butClearEntry.Text = "Clear Entry"
        Me.butClearEntry.UseVisualStyleBackColor = True
        '
        'butSearch
        '
        Me.butSearch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butSearch.Location = New System.Drawing.Point(0, 242)
        Me.butSearch.Margin = New System.Windows.Forms.Padding(0, 0, 3, 3)
        Me.butSearch.Name = "butSearch"
        Me.butSearch.Size = New System.Drawing.Size(247, 45)
        Me.butSearch.TabIndex = 0
        Me.butSearch.Text = "Search"
        Me.butSearch.UseVisualStyleBackColor = True
        '
        'butQuery
        '
        Me.butQuery.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butQuery.Enabled = False
        Me.butQuery.Location = New System.Drawing.Point(253, 242)
        Me.butQuery.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.butQuery.Name = "butQuery"
        Me.butQuery.Size = New System.Drawing.Size(244, 45)
        Me.butQuery.TabIndex = 1
        Me.butQuery.Text = "Store Query"
        Me.butQuery.UseVisualStyleBackColor = True
        '
        'butAccept
        '
        Me.butAccept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butAccept.Enabled = False
        Me.butAccept.Location = New System.Drawing.Point(753, 293)
        Me.butAccept.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.butAccept.Name = "butAccept"
        Me.butAccept.Size = New System.Drawing.Size(247, 46)
        Me.butAccept.TabIndex = 7
        Me.butAccept.Text = "Accept"
        Me.butAccept.UseVisualStyleBackColor = True
        '
        'butCancel
        '
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butCancel.Location = New System.Drawing.Point(0, 293)
        Me.butCancel.Margin = New System.Windows.Forms.Padding(0, 3, 3, 0)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(247, 46)
        Me.butCancel.TabIndex = 4
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'butReloadCache
        '
        Me.butReloadCache.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butReloadCache.Location = New System.Drawing.Point(753, 242)
        Me.butReloadCache.Margin = New System.Windows.Forms.Padding(3, 0, 0, 3)
        Me.butReloadCache.Name = "butReloadCache"
        Me.butReloadCache.Size = New System.Drawing.Size(247, 45)
        Me.butReloadCache.TabIndex = 3
        Me.butReloadCache.Text = "Refresh Cache"
        Me.butReloadCache.UseVisualStyleBackColor = True
        '
        'pdceProducts
        '
        Me.pdceProducts.ActiveTextboxManager = Me.atmManager
        Me.pdceProducts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pdceProducts.HeaderFont = Nothing
        Me.pdceProducts.HeaderSeparatorColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.pdceProducts.Location = New System.Drawing.Point(0, 0)
        Me.pdceProducts.Margin = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.pdceProducts.Name = "pdceProducts"
        Me.pdceProducts.RowBackColorAlternate = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.pdceProducts.SelectedItemBackColor = System.Drawing.SystemColors.Highlight
        Me.pdceProducts.SelectedItemForeColor = System.Drawing.SystemColors.HighlightText
        Me.pdceProducts.ShowHeaders = True
        Me.pdceProducts.Size = New System.Drawing.Size(1000, 335)
        Me.pdceProducts.TabIndex = 0
        '
        'atmManager
        '
        Me.atmManager.EnterKeyBehaviour = False
        Me.atmManager.ErrorTextboxColor = System.Drawing.Color.White
        Me.atmManager.KeyInputControl = Me.kKeyboard
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.pdceProducts, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.tlpButtons, 0, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(12, 12)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1000, 677)
        Me.TableLayoutPanel1.TabIndex = 3
        '
        'frmPopupProductSearch
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1024, 701)
        Me.ControlBox = False
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPopupProductSearch"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Product Search"
        Me.tlpButtons.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents kKeyboard As Keyboard
    Friend WithEvents atmManager As ActiveTextboxManager
    Friend WithEvents tlpButtons As TableLayoutPanel
    Friend WithEvents butCancel As Button
    Friend WithEvents butAccept As Button
    Friend WithEvents butSearch As Button
    Friend WithEvents butQuery As Button
    Friend WithEvents pdceProducts As ProductDisplayConfigurableEntry
    Friend WithEvents butClearEntry As Button
    Friend WithEvents butPrint As Button
    Friend WithEvents butEdit As Button
    Friend WithEvents butReloadCache As Button
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPopupProductOptions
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPopupProductOptions))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.butRemove = New System.Windows.Forms.Button()
        Me.butSave = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.sdcLines = New GalneVan.SaleDisplayConfigurable()
        Me.sdcDescription = New GalneVan.SaleDisplayColumn()
        Me.sdcLineTotal = New GalneVan.SaleDisplayColumn()
        Me.slpOptions = New GalneVan.StackLayoutPanel()
        Me.flpAddons = New System.Windows.Forms.FlowLayoutPanel()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel1.Controls.Add(Me.butRemove, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.butSave, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.butCancel, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(12, 575)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1027, 58)
        Me.TableLayoutPanel1.TabIndex = 12
        '
        'butRemove
        '
        Me.butRemove.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butRemove.Enabled = False
        Me.butRemove.Location = New System.Drawing.Point(0, 0)
        Me.butRemove.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.butRemove.Name = "butRemove"
        Me.butRemove.Size = New System.Drawing.Size(339, 58)
        Me.butRemove.TabIndex = 16
        Me.butRemove.Text = "Remove Item"
        Me.butRemove.UseVisualStyleBackColor = True
        '
        'butSave
        '
        Me.butSave.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butSave.Location = New System.Drawing.Point(687, 0)
        Me.butSave.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.butSave.Name = "butSave"
        Me.butSave.Size = New System.Drawing.Size(340, 58)
        Me.butSave.TabIndex = 0
        Me.butSave.Text = "Save"
        Me.butSave.UseVisualStyleBackColor = True
        '
        'butCancel
        '
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butCancel.Location = New System.Drawing.Point(345, 0)
        Me.butCancel.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(336, 58)
        Me.butCancel.TabIndex = 1
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 24)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Options"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label2.Location = New System.Drawing.Point(0, 531)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(62, 24)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "Extras"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(12, 12)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.sdcLines)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.slpOptions)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.flpAddons)
        Me.SplitContainer1.Size = New System.Drawing.Size(1027, 557)
        Me.SplitContainer1.SplitterDistance = 392
        Me.SplitContainer1.TabIndex = 16
        '
        'sdcLines
        '
        Me.sdcLines.AutoScroll = True
        Me.sdcLines.AutoScrollMinSize = New System.Drawing.Size(0, 33)
        Me.sdcLines.Columns.Add(Me.sdcDescription)
        Me.sdcLines.Columns.Add(Me.sdcLineTotal)
        Me.sdcLines.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sdcLines.GroupSelection = False
        Me.sdcLines.HeaderFont = Nothing
        Me.sdcLines.HeaderSeparatorColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.sdcLines.Location = New System.Drawing.Point(0, 0)
        Me.sdcLines.Name = "sdcLines"
        Me.sdcLines.RowBackColorAlternate = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.sdcLines.SelectedItemBackColor = System.Drawing.SystemColors.Highlight
        Me.sdcLines.SelectedItemForeColor = System.Drawing.SystemColors.HighlightText
        Me.sdcLines.ShowHeaders = True
        Me.sdcLines.Size = New System.Drawing.Size(392, 557)
        Me.sdcLines.TabIndex = 13
        Me.sdcLines.Text = "SaleDisplayConfigurable1"
        '
        'sdcDescription
        '
        Me.sdcDescription.ActualWidth = 279
        Me.sdcDescription.AutoSize = True
        Me.sdcDescription.Caption = "Description"
        Me.sdcDescription.DataMember = "Description"
        Me.sdcDescription.DisplayType = GalneVan.SaleDisplayColumnDisplayTypeEnum.Description
        Me.sdcDescription.Editable = False
        Me.sdcDescription.Name = "sdcDescription"
        Me.sdcDescription.NotesColumn = True
        Me.sdcDescription.StartPosition = 0
        '
        'sdcLineTotal
        '
        Me.sdcLineTotal.ActualWidth = 110
        Me.sdcLineTotal.Alignment = System.Drawing.StringAlignment.Far
        Me.sdcLineTotal.Caption = "Total Price"
        Me.sdcLineTotal.DataMember = "GrandTotal"
        Me.sdcLineTotal.DisplayType = GalneVan.SaleDisplayColumnDisplayTypeEnum.Linetotal
        Me.sdcLineTotal.Editable = False
        Me.sdcLineTotal.Format = "{0:C2}"
        Me.sdcLineTotal.Name = "sdcLineTotal"
        Me.sdcLineTotal.StartPosition = 280
        Me.sdcLineTotal.SuppressWhenChildAndPriceZero = True
        Me.sdcLineTotal.Width = 110
        '
        'slpOptions
        '
        Me.slpOptions.AutoScroll = True
        Me.slpOptions.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.slpOptions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.slpOptions.Location = New System.Drawing.Point(0, 24)
        Me.slpOptions.Name = "slpOptions"
        Me.slpOptions.Size = New System.Drawing.Size(631, 507)
        Me.slpOptions.TabIndex = 0
        '
        'flpAddons
        '
        Me.flpAddons.AutoSize = True
        Me.flpAddons.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.flpAddons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.flpAddons.Location = New System.Drawing.Point(0, 555)
        Me.flpAddons.Name = "flpAddons"
        Me.flpAddons.Size = New System.Drawing.Size(631, 2)
        Me.flpAddons.TabIndex = 16
        '
        'frmPopupProductOptions
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1051, 645)
        Me.ControlBox = False
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPopupProductOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Product Options"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents slpOptions As StackLayoutPanel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents butSave As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents sdcLines As SaleDisplayConfigurable
    Friend WithEvents sdcDescription As SaleDisplayColumn
    Friend WithEvents sdcLineTotal As SaleDisplayColumn
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents butRemove As Button
    Friend WithEvents flpAddons As FlowLayoutPanel
End Class

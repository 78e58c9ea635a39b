<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProductDisplayConfigurableEntry
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.pnlEditors = New System.Windows.Forms.Panel()
        Me.pdcDisplay = New GalneVan.ProductDisplayConfigurable()
        Me.SuspendLayout()
        '
        'pnlEditors
        '
        Me.pnlEditors.AutoSize = True
        Me.pnlEditors.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlEditors.Location = New System.Drawing.Point(0, 616)
        Me.pnlEditors.Name = "pnlEditors"
        Me.pnlEditors.Size = New System.Drawing.Size(1152, 0)
        Me.pnlEditors.TabIndex = 1
        '
        'pdcDisplay
        '
        Me.pdcDisplay.AutoScroll = True
        Me.pdcDisplay.AutoScrollMinSize = New System.Drawing.Size(0, 33)
        Me.pdcDisplay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pdcDisplay.HeaderFont = Nothing
        Me.pdcDisplay.HeaderSeparatorColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.pdcDisplay.Location = New System.Drawing.Point(0, 0)
        Me.pdcDisplay.Name = "sdcDisplay"
        Me.pdcDisplay.RowBackColorAlternate = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.pdcDisplay.SelectedItemBackColor = System.Drawing.SystemColors.Highlight
        Me.pdcDisplay.SelectedItemForeColor = System.Drawing.SystemColors.HighlightText
        Me.pdcDisplay.ShowHeaders = True
        Me.pdcDisplay.Size = New System.Drawing.Size(1152, 616)
        Me.pdcDisplay.TabIndex = 0
        Me.pdcDisplay.Text = "ProductDisplayConfigurable1"
        '
        'ProductDisplayConfigurableEntry
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.pdcDisplay)
        Me.Controls.Add(Me.pnlEditors)
        Me.Name = "ProductDisplayConfigurableEntry"
        Me.Size = New System.Drawing.Size(1152, 616)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents pdcDisplay As GalneVan.ProductDisplayConfigurable
    Friend WithEvents pnlEditors As System.Windows.Forms.Panel
End Class

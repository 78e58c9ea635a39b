<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SaleDisplayConfigurableEntry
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
        Me.components = New System.ComponentModel.Container()
        Me.sdcDisplay = New GalneVan.SaleDisplayConfigurable()
        Me.txtSizing = New System.Windows.Forms.TextBox()
        Me.pnlEditors = New System.Windows.Forms.Panel()
        Me.atmManager = New GalneVan.ActiveTextboxManager(Me.components)
        Me.sdcDisplay.SuspendLayout()
        Me.SuspendLayout()
        '
        'sdcDisplay
        '
        Me.sdcDisplay.AutoScroll = True
        Me.sdcDisplay.AutoScrollMinSize = New System.Drawing.Size(0, 33)
        Me.sdcDisplay.Controls.Add(Me.txtSizing)
        Me.sdcDisplay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sdcDisplay.HeaderFont = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sdcDisplay.HeaderSeparatorColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.sdcDisplay.Location = New System.Drawing.Point(0, 0)
        Me.sdcDisplay.Margin = New System.Windows.Forms.Padding(0)
        Me.sdcDisplay.Name = "sdcDisplay"
        Me.sdcDisplay.NotesIndent = 32
        Me.sdcDisplay.RowBackColorAlternate = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.sdcDisplay.SelectedItemBackColor = System.Drawing.SystemColors.Highlight
        Me.sdcDisplay.SelectedItemForeColor = System.Drawing.SystemColors.HighlightText
        Me.sdcDisplay.ShowHeaders = True
        Me.sdcDisplay.Size = New System.Drawing.Size(1152, 580)
        Me.sdcDisplay.TabIndex = 1
        Me.sdcDisplay.Text = "SaleDisplayConfigurable1"
        '
        'txtSizing
        '
        Me.txtSizing.Location = New System.Drawing.Point(3, 38)
        Me.txtSizing.Name = "txtSizing"
        Me.txtSizing.Size = New System.Drawing.Size(100, 20)
        Me.txtSizing.TabIndex = 0
        Me.txtSizing.Visible = False
        '
        'pnlEditors
        '
        Me.pnlEditors.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlEditors.Location = New System.Drawing.Point(0, 580)
        Me.pnlEditors.Name = "pnlEditors"
        Me.pnlEditors.Size = New System.Drawing.Size(1152, 36)
        Me.pnlEditors.TabIndex = 2
        '
        'atmManager
        '
        Me.atmManager.EnterKeyBehaviour = False
        Me.atmManager.ErrorTextboxColor = System.Drawing.Color.White
        '
        'SaleDisplayConfigurableEntry
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.sdcDisplay)
        Me.Controls.Add(Me.pnlEditors)
        Me.Name = "SaleDisplayConfigurableEntry"
        Me.Size = New System.Drawing.Size(1152, 616)
        Me.sdcDisplay.ResumeLayout(False)
        Me.sdcDisplay.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents sdcDisplay As SaleDisplayConfigurable
    Private WithEvents pnlEditors As System.Windows.Forms.Panel
    Private WithEvents atmManager As ActiveTextboxManager
    Private WithEvents txtSizing As System.Windows.Forms.TextBox
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RestaurantTableInterface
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
        Me.rtsSwitcher = New RestaurantTableSwitcher()
        Me.sbSetTable = New SimpleButton()
        Me.sbNewSale = New SimpleButton()
        Me.SuspendLayout()
        '
        'rtsSwitcher
        '
        Me.rtsSwitcher.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.rtsSwitcher.AutoScroll = True
        Me.rtsSwitcher.AutoScrollMinSize = New System.Drawing.Size(75, 0)
        Me.rtsSwitcher.ForeColor = System.Drawing.SystemColors.WindowText
        Me.rtsSwitcher.HideTablesWithoutSale = True
        Me.rtsSwitcher.Location = New System.Drawing.Point(0, 100)
        Me.rtsSwitcher.Margin = New System.Windows.Forms.Padding(0)
        Me.rtsSwitcher.Name = "rtsSwitcher"
        Me.rtsSwitcher.SelectedTable = Nothing
        Me.rtsSwitcher.Size = New System.Drawing.Size(75, 422)
        Me.rtsSwitcher.TabIndex = 1
        Me.rtsSwitcher.Text = "RestaurantTableSwitcher1"
        '
        'sbSetTable
        '
        Me.sbSetTable.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.sbSetTable.Enabled = False
        Me.sbSetTable.Location = New System.Drawing.Point(0, 50)
        Me.sbSetTable.Margin = New System.Windows.Forms.Padding(0)
        Me.sbSetTable.Name = "sbSetTable"
        Me.sbSetTable.Size = New System.Drawing.Size(75, 50)
        Me.sbSetTable.TabIndex = 0
        Me.sbSetTable.Text = "Set Table"
        '
        'sbNewSale
        '
        Me.sbNewSale.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.sbNewSale.Enabled = False
        Me.sbNewSale.Location = New System.Drawing.Point(0, 0)
        Me.sbNewSale.Margin = New System.Windows.Forms.Padding(0)
        Me.sbNewSale.Name = "sbNewSale"
        Me.sbNewSale.Size = New System.Drawing.Size(75, 50)
        Me.sbNewSale.TabIndex = 2
        Me.sbNewSale.Text = "New Sale"
        '
        'RestaurantTableInterface
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.sbNewSale)
        Me.Controls.Add(Me.rtsSwitcher)
        Me.Controls.Add(Me.sbSetTable)
        Me.Name = "RestaurantTableInterface"
        Me.Size = New System.Drawing.Size(75, 522)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents sbSetTable As SimpleButton
    Private WithEvents rtsSwitcher As RestaurantTableSwitcher
    Private WithEvents sbNewSale As SimpleButton

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSecondaryScale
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
        Me.tlpScale = New System.Windows.Forms.TableLayoutPanel()
        Me.lblProduct = New System.Windows.Forms.Label()
        Me.lblWeightLabel = New System.Windows.Forms.Label()
        Me.lblWeight = New System.Windows.Forms.Label()
        Me.lblTareLabel = New System.Windows.Forms.Label()
        Me.lblTare = New System.Windows.Forms.Label()
        Me.lblPriceUnitLabel = New System.Windows.Forms.Label()
        Me.lblPriceUnit = New System.Windows.Forms.Label()
        Me.lblPriceTotalLabel = New System.Windows.Forms.Label()
        Me.lblPriceTotal = New System.Windows.Forms.Label()
        Me.tlpScale.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlpScale
        '
        Me.tlpScale.ColumnCount = 2
        Me.tlpScale.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpScale.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpScale.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpScale.Name = "tlpScale"
        Me.tlpScale.RowCount = 5
        Me.tlpScale.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlpScale.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlpScale.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlpScale.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlpScale.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlpScale.Size = New System.Drawing.Size(984, 528)
        Me.tlpScale.TabIndex = 0
        '
        'lblProduct
        '
        Me.lblProduct.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblProduct.Font = New System.Drawing.Font("Microsoft Sans Serif", 36.0!)
        Me.lblProduct.Name = "lblProduct"
        Me.lblProduct.Text = ""
        Me.lblProduct.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.tlpScale.Controls.Add(Me.lblProduct, 0, 0)
        Me.tlpScale.SetColumnSpan(Me.lblProduct, 2)
        '
        'lblWeightLabel
        '
        Me.lblWeightLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblWeightLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 36.0!)
        Me.lblWeightLabel.Name = "lblWeightLabel"
        Me.lblWeightLabel.Text = "Weight"
        Me.lblWeightLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.tlpScale.Controls.Add(Me.lblWeightLabel, 0, 1)
        '
        'lblWeight
        '
        Me.lblWeight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblWeight.Font = New System.Drawing.Font("Microsoft Sans Serif", 48.0!)
        Me.lblWeight.Name = "lblWeight"
        Me.lblWeight.Text = ""
        Me.lblWeight.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.tlpScale.Controls.Add(Me.lblWeight, 1, 1)
        '
        'lblTareLabel
        '
        Me.lblTareLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTareLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 27.75!)
        Me.lblTareLabel.Name = "lblTareLabel"
        Me.lblTareLabel.Text = "Tare"
        Me.lblTareLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.tlpScale.Controls.Add(Me.lblTareLabel, 0, 2)
        '
        'lblTare
        '
        Me.lblTare.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTare.Font = New System.Drawing.Font("Microsoft Sans Serif", 27.75!)
        Me.lblTare.Name = "lblTare"
        Me.lblTare.Text = ""
        Me.lblTare.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.tlpScale.Controls.Add(Me.lblTare, 1, 2)
        '
        'lblPriceUnitLabel
        '
        Me.lblPriceUnitLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPriceUnitLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 27.75!)
        Me.lblPriceUnitLabel.Name = "lblPriceUnitLabel"
        Me.lblPriceUnitLabel.Text = "Price/kg"
        Me.lblPriceUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.tlpScale.Controls.Add(Me.lblPriceUnitLabel, 0, 3)
        '
        'lblPriceUnit
        '
        Me.lblPriceUnit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPriceUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 27.75!)
        Me.lblPriceUnit.Name = "lblPriceUnit"
        Me.lblPriceUnit.Text = ""
        Me.lblPriceUnit.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.tlpScale.Controls.Add(Me.lblPriceUnit, 1, 3)
        '
        'lblPriceTotalLabel
        '
        Me.lblPriceTotalLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPriceTotalLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 36.0!)
        Me.lblPriceTotalLabel.Name = "lblPriceTotalLabel"
        Me.lblPriceTotalLabel.Text = "Price"
        Me.lblPriceTotalLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.tlpScale.Controls.Add(Me.lblPriceTotalLabel, 0, 4)
        '
        'lblPriceTotal
        '
        Me.lblPriceTotal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblPriceTotal.Font = New System.Drawing.Font("Microsoft Sans Serif", 48.0!)
        Me.lblPriceTotal.Name = "lblPriceTotal"
        Me.lblPriceTotal.Text = ""
        Me.lblPriceTotal.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.tlpScale.Controls.Add(Me.lblPriceTotal, 1, 4)
        '
        'frmSecondaryScale
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(984, 528)
        Me.Controls.Add(Me.tlpScale)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmSecondaryScale"
        Me.Text = "Scale"
        Me.tlpScale.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tlpScale As TableLayoutPanel
    Friend WithEvents lblProduct As Label
    Friend WithEvents lblWeightLabel As Label
    Friend WithEvents lblWeight As Label
    Friend WithEvents lblTareLabel As Label
    Friend WithEvents lblTare As Label
    Friend WithEvents lblPriceUnitLabel As Label
    Friend WithEvents lblPriceUnit As Label
    Friend WithEvents lblPriceTotalLabel As Label
    Friend WithEvents lblPriceTotal As Label
End Class

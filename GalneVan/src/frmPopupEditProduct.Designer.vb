<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPopupEditProduct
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPopupEditProduct))
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtPlu = New System.Windows.Forms.TextBox
        Me.txtDescription = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtPrice = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.butPrice = New System.Windows.Forms.Button
        Me.butDescription = New System.Windows.Forms.Button
        Me.butSave = New System.Windows.Forms.Button
        Me.butCancel = New System.Windows.Forms.Button
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.butBarcode = New System.Windows.Forms.Button
        Me.txtBarcode = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.cbWeightBased = New System.Windows.Forms.CheckBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.cbIgnoreVariableMeasure = New System.Windows.Forms.CheckBox
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(50, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "PLU:"
        '
        'txtPlu
        '
        Me.txtPlu.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPlu.Enabled = False
        Me.txtPlu.Location = New System.Drawing.Point(161, 12)
        Me.txtPlu.Name = "txtPlu"
        Me.txtPlu.ReadOnly = True
        Me.txtPlu.Size = New System.Drawing.Size(433, 29)
        Me.txtPlu.TabIndex = 1
        '
        'txtDescription
        '
        Me.txtDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDescription.Enabled = False
        Me.txtDescription.Location = New System.Drawing.Point(196, 82)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(398, 29)
        Me.txtDescription.TabIndex = 7
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 85)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(58, 24)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Desc:"
        '
        'txtPrice
        '
        Me.txtPrice.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPrice.Enabled = False
        Me.txtPrice.Location = New System.Drawing.Point(196, 117)
        Me.txtPrice.Name = "txtPrice"
        Me.txtPrice.Size = New System.Drawing.Size(398, 29)
        Me.txtPrice.TabIndex = 10
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 120)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(58, 24)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Price:"
        '
        'butPrice
        '
        Me.butPrice.Location = New System.Drawing.Point(161, 117)
        Me.butPrice.Name = "butPrice"
        Me.butPrice.Size = New System.Drawing.Size(29, 29)
        Me.butPrice.TabIndex = 9
        Me.butPrice.UseVisualStyleBackColor = True
        '
        'butDescription
        '
        Me.butDescription.Location = New System.Drawing.Point(161, 82)
        Me.butDescription.Name = "butDescription"
        Me.butDescription.Size = New System.Drawing.Size(29, 29)
        Me.butDescription.TabIndex = 6
        Me.butDescription.UseVisualStyleBackColor = True
        '
        'butSave
        '
        Me.butSave.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butSave.Location = New System.Drawing.Point(0, 0)
        Me.butSave.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.butSave.Name = "butSave"
        Me.butSave.Size = New System.Drawing.Size(288, 58)
        Me.butSave.TabIndex = 0
        Me.butSave.Text = "Save"
        Me.butSave.UseVisualStyleBackColor = True
        '
        'butCancel
        '
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butCancel.Location = New System.Drawing.Point(294, 0)
        Me.butCancel.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(288, 58)
        Me.butCancel.TabIndex = 1
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.butSave, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.butCancel, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(12, 232)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(582, 58)
        Me.TableLayoutPanel1.TabIndex = 11
        '
        'butBarcode
        '
        Me.butBarcode.Location = New System.Drawing.Point(161, 47)
        Me.butBarcode.Name = "butBarcode"
        Me.butBarcode.Size = New System.Drawing.Size(29, 29)
        Me.butBarcode.TabIndex = 3
        Me.butBarcode.UseVisualStyleBackColor = True
        '
        'txtBarcode
        '
        Me.txtBarcode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBarcode.Enabled = False
        Me.txtBarcode.Location = New System.Drawing.Point(196, 47)
        Me.txtBarcode.Name = "txtBarcode"
        Me.txtBarcode.Size = New System.Drawing.Size(398, 29)
        Me.txtBarcode.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 50)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(86, 24)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Barcode:"
        '
        'cbWeightBased
        '
        Me.cbWeightBased.Location = New System.Drawing.Point(196, 152)
        Me.cbWeightBased.Name = "cbWeightBased"
        Me.cbWeightBased.Size = New System.Drawing.Size(398, 28)
        Me.cbWeightBased.TabIndex = 12
        Me.cbWeightBased.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 153)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(132, 24)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "Weight Based:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 187)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(143, 24)
        Me.Label6.TabIndex = 15
        Me.Label6.Text = "Ignore Variable:"
        '
        'cbIgnoreVariableMeasure
        '
        Me.cbIgnoreVariableMeasure.Location = New System.Drawing.Point(196, 186)
        Me.cbIgnoreVariableMeasure.Name = "cbIgnoreVariableMeasure"
        Me.cbIgnoreVariableMeasure.Size = New System.Drawing.Size(398, 28)
        Me.cbIgnoreVariableMeasure.TabIndex = 14
        Me.cbIgnoreVariableMeasure.UseVisualStyleBackColor = True
        '
        'frmPopupEditProduct
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(606, 302)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cbIgnoreVariableMeasure)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.cbWeightBased)
        Me.Controls.Add(Me.butBarcode)
        Me.Controls.Add(Me.txtBarcode)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.butDescription)
        Me.Controls.Add(Me.butPrice)
        Me.Controls.Add(Me.txtPrice)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtDescription)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtPlu)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPopupEditProduct"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Product Editor"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtPlu As System.Windows.Forms.TextBox
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtPrice As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents butPrice As System.Windows.Forms.Button
    Friend WithEvents butDescription As System.Windows.Forms.Button
    Friend WithEvents butSave As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents butBarcode As System.Windows.Forms.Button
    Friend WithEvents txtBarcode As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cbWeightBased As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cbIgnoreVariableMeasure As System.Windows.Forms.CheckBox
End Class

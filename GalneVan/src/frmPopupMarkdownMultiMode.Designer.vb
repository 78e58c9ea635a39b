<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPopupMarkdownMultiMode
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPopupMarkdownMultiMode))
        Me.lblPrompt = New System.Windows.Forms.Label()
        Me.txtAmount = New System.Windows.Forms.TextBox()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.butAccept = New System.Windows.Forms.Button()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.rbLinePrice = New System.Windows.Forms.RadioButton()
        Me.rbPercentage = New System.Windows.Forms.RadioButton()
        Me.rbItemPrice = New System.Windows.Forms.RadioButton()
        Me.kpKeypad = New GalneVan.Keypad()
        Me.atmManager = New GalneVan.ActiveTextboxManager(Me.components)
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblPrompt
        '
        Me.lblPrompt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPrompt.Location = New System.Drawing.Point(12, 9)
        Me.lblPrompt.Name = "lblPrompt"
        Me.lblPrompt.Size = New System.Drawing.Size(400, 24)
        Me.lblPrompt.TabIndex = 0
        Me.lblPrompt.Text = "Select discount type and enter new value."
        Me.lblPrompt.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txtAmount
        '
        Me.txtAmount.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAmount.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAmount.Location = New System.Drawing.Point(12, 83)
        Me.txtAmount.Name = "txtAmount"
        Me.txtAmount.Size = New System.Drawing.Size(400, 44)
        Me.txtAmount.TabIndex = 1
        '
        'butCancel
        '
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butCancel.Location = New System.Drawing.Point(203, 371)
        Me.butCancel.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(197, 93)
        Me.butCancel.TabIndex = 1
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.kpKeypad, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.butAccept, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.butCancel, 1, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(12, 133)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 80.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(400, 464)
        Me.TableLayoutPanel1.TabIndex = 4
        '
        'butAccept
        '
        Me.butAccept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butAccept.Location = New System.Drawing.Point(0, 371)
        Me.butAccept.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.butAccept.Name = "butAccept"
        Me.butAccept.Size = New System.Drawing.Size(197, 93)
        Me.butAccept.TabIndex = 0
        Me.butAccept.Text = "Accept"
        Me.butAccept.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.ColumnCount = 3
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel2.Controls.Add(Me.rbLinePrice, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.rbPercentage, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.rbItemPrice, 1, 0)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(12, 36)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(400, 41)
        Me.TableLayoutPanel2.TabIndex = 8
        '
        'rbLinePrice
        '
        Me.rbLinePrice.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbLinePrice.Checked = True
        Me.rbLinePrice.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rbLinePrice.Location = New System.Drawing.Point(0, 0)
        Me.rbLinePrice.Margin = New System.Windows.Forms.Padding(0)
        Me.rbLinePrice.Name = "rbLinePrice"
        Me.rbLinePrice.Size = New System.Drawing.Size(133, 41)
        Me.rbLinePrice.TabIndex = 5
        Me.rbLinePrice.TabStop = True
        Me.rbLinePrice.Text = "Line Price"
        Me.rbLinePrice.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rbLinePrice.UseVisualStyleBackColor = True
        '
        'rbPercentage
        '
        Me.rbPercentage.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbPercentage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rbPercentage.Location = New System.Drawing.Point(266, 0)
        Me.rbPercentage.Margin = New System.Windows.Forms.Padding(0)
        Me.rbPercentage.Name = "rbPercentage"
        Me.rbPercentage.Size = New System.Drawing.Size(134, 41)
        Me.rbPercentage.TabIndex = 6
        Me.rbPercentage.Text = "Percentage"
        Me.rbPercentage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rbPercentage.UseVisualStyleBackColor = True
        '
        'rbItemPrice
        '
        Me.rbItemPrice.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbItemPrice.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rbItemPrice.Location = New System.Drawing.Point(133, 0)
        Me.rbItemPrice.Margin = New System.Windows.Forms.Padding(0)
        Me.rbItemPrice.Name = "rbItemPrice"
        Me.rbItemPrice.Size = New System.Drawing.Size(133, 41)
        Me.rbItemPrice.TabIndex = 7
        Me.rbItemPrice.Text = "Price Each"
        Me.rbItemPrice.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rbItemPrice.UseVisualStyleBackColor = True
        '
        'kpKeypad
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.kpKeypad, 2)
        Me.kpKeypad.Dock = System.Windows.Forms.DockStyle.Fill
        Me.kpKeypad.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.kpKeypad.Location = New System.Drawing.Point(3, 3)
        Me.kpKeypad.Name = "kpKeypad"
        Me.kpKeypad.Size = New System.Drawing.Size(394, 365)
        Me.kpKeypad.TabIndex = 3
        '
        'atmManager
        '
        Me.atmManager.ErrorTextboxColor = System.Drawing.Color.White
        Me.atmManager.KeyInputControl = Me.kpKeypad
        '
        'frmPopupMarkdownMultiMode
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.butCancel
        Me.ClientSize = New System.Drawing.Size(424, 609)
        Me.ControlBox = False
        Me.Controls.Add(Me.TableLayoutPanel2)
        Me.Controls.Add(Me.txtAmount)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.lblPrompt)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPopupMarkdownMultiMode"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Apply Markdown"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents kpKeypad As Keypad
    Friend WithEvents lblPrompt As Label
    Friend WithEvents txtAmount As TextBox
    Friend WithEvents butCancel As Button
    Friend WithEvents atmManager As ActiveTextboxManager
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents butAccept As Button
    Friend WithEvents rbLinePrice As RadioButton
    Friend WithEvents rbPercentage As RadioButton
    Friend WithEvents rbItemPrice As RadioButton
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
End Class

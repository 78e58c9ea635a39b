<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPopupSaleNotes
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPopupSaleNotes))
        Me.txtNotes = New System.Windows.Forms.TextBox()
        Me.butSave = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.kbInput = New Keyboard()
        Me.atmManager = New GalneVan.ActiveTextboxManager(Me.components)
        Me.lbNotes = New System.Windows.Forms.ListBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtNotes
        '
        Me.TableLayoutPanel2.SetColumnSpan(Me.txtNotes, 2)
        Me.txtNotes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtNotes.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNotes.Location = New System.Drawing.Point(0, 227)
        Me.txtNotes.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.txtNotes.Name = "txtNotes"
        Me.txtNotes.Size = New System.Drawing.Size(910, 44)
        Me.txtNotes.TabIndex = 0
        '
        'butSave
        '
        Me.butSave.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.butSave.Location = New System.Drawing.Point(0, 277)
        Me.butSave.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.butSave.Name = "butSave"
        Me.butSave.Size = New System.Drawing.Size(452, 47)
        Me.butSave.TabIndex = 0
        Me.butSave.Text = "Save"
        Me.butSave.UseVisualStyleBackColor = True
        '
        'butCancel
        '
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Location = New System.Drawing.Point(458, 277)
        Me.butCancel.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(452, 47)
        Me.butCancel.TabIndex = 1
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'kbInput
        '
        Me.TableLayoutPanel2.SetColumnSpan(Me.kbInput, 2)
        Me.kbInput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.kbInput.EnableClear = False
        Me.kbInput.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.kbInput.Location = New System.Drawing.Point(0, 330)
        Me.kbInput.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.kbInput.Name = "kbInput"
        Me.kbInput.Size = New System.Drawing.Size(910, 221)
        Me.kbInput.TabIndex = 2
        '
        'atmManager
        '
        Me.atmManager.ErrorTextboxColor = System.Drawing.Color.White
        Me.atmManager.KeyInputControl = Me.kbInput
        '
        'lbNotes
        '
        Me.TableLayoutPanel2.SetColumnSpan(Me.lbNotes, 2)
        Me.lbNotes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbNotes.FormattingEnabled = True
        Me.lbNotes.IntegralHeight = False
        Me.lbNotes.ItemHeight = 24
        Me.lbNotes.Location = New System.Drawing.Point(0, 0)
        Me.lbNotes.Margin = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.lbNotes.Name = "lbNotes"
        Me.lbNotes.Size = New System.Drawing.Size(910, 221)
        Me.lbNotes.TabIndex = 3
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.butCancel, 1, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.kbInput, 0, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.lbNotes, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.butSave, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.txtNotes, 0, 1)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(12, 12)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 4
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(910, 551)
        Me.TableLayoutPanel2.TabIndex = 4
        '
        'frmPopupSaleNotes
        '
        Me.AcceptButton = Me.butSave
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.butCancel
        Me.ClientSize = New System.Drawing.Size(934, 575)
        Me.ControlBox = False
        Me.Controls.Add(Me.TableLayoutPanel2)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPopupSaleNotes"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Sale Notes"
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents kbInput As Keyboard
    Friend WithEvents txtNotes As System.Windows.Forms.TextBox
    Friend WithEvents butSave As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents atmManager As GalneVan.ActiveTextboxManager
    Friend WithEvents lbNotes As System.Windows.Forms.ListBox
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
End Class

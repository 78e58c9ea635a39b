<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPopupTextEditor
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPopupTextEditor))
        Me.txtText = New System.Windows.Forms.TextBox()
        Me.butAccept = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.kbInput = New GalneVan.Keyboard()
        Me.atmManager = New GalneVan.ActiveTextboxManager(Me.components)
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtText
        '
        Me.txtText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtText.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtText.Location = New System.Drawing.Point(12, 12)
        Me.txtText.Name = "txtText"
        Me.txtText.Size = New System.Drawing.Size(910, 44)
        Me.txtText.TabIndex = 1
        '
        'butAccept
        '
        Me.butAccept.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.butAccept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butAccept.Location = New System.Drawing.Point(0, 301)
        Me.butAccept.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.butAccept.Name = "butAccept"
        Me.butAccept.Size = New System.Drawing.Size(452, 61)
        Me.butAccept.TabIndex = 3
        Me.butAccept.Text = "Accept"
        Me.butAccept.UseVisualStyleBackColor = True
        '
        'butCancel
        '
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butCancel.Location = New System.Drawing.Point(458, 301)
        Me.butCancel.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(452, 61)
        Me.butCancel.TabIndex = 4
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
        Me.TableLayoutPanel1.Controls.Add(Me.butAccept, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.butCancel, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.kbInput, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(12, 62)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 83.33334!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(910, 362)
        Me.TableLayoutPanel1.TabIndex = 5
        '
        'kbInput
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.kbInput, 2)
        Me.kbInput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.kbInput.EnableClear = False
        Me.kbInput.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.kbInput.Location = New System.Drawing.Point(0, 0)
        Me.kbInput.Margin = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.kbInput.Name = "kbInput"
        Me.kbInput.Size = New System.Drawing.Size(910, 298)
        Me.kbInput.TabIndex = 0
        '
        'atmManager
        '
        Me.atmManager.ErrorTextboxColor = System.Drawing.Color.White
        Me.atmManager.KeyInputControl = Me.kbInput
        '
        'frmPopupTextEditor
        '
        Me.AcceptButton = Me.butAccept
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.butCancel
        Me.ClientSize = New System.Drawing.Size(934, 436)
        Me.ControlBox = False
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.txtText)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPopupTextEditor"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Text Editor"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents kbInput As GalneVan.Keyboard
    Friend WithEvents txtText As System.Windows.Forms.TextBox
    Friend WithEvents butAccept As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents atmManager As GalneVan.ActiveTextboxManager
End Class

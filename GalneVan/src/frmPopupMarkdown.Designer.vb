<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPopupMarkdown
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPopupMarkdown))
        Me.lblPrompt = New System.Windows.Forms.Label()
        Me.txtAmount = New System.Windows.Forms.TextBox()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.dgvMarkdowns = New System.Windows.Forms.DataGridView()
        Me.kpKeypad = New GalneVan.Keypad()
        Me.atmManager = New GalneVan.ActiveTextboxManager(Me.components)
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.butAccept = New System.Windows.Forms.Button()
        CType(Me.dgvMarkdowns, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblPrompt
        '
        Me.lblPrompt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPrompt.Location = New System.Drawing.Point(12, 9)
        Me.lblPrompt.Name = "lblPrompt"
        Me.lblPrompt.Size = New System.Drawing.Size(806, 24)
        Me.lblPrompt.TabIndex = 0
        Me.lblPrompt.Text = "Enter new price, or select a markdown."
        '
        'txtAmount
        '
        Me.txtAmount.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAmount.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAmount.Location = New System.Drawing.Point(12, 36)
        Me.txtAmount.Name = "txtAmount"
        Me.txtAmount.Size = New System.Drawing.Size(806, 44)
        Me.txtAmount.TabIndex = 1
        '
        'butCancel
        '
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butCancel.Location = New System.Drawing.Point(406, 404)
        Me.butCancel.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(400, 102)
        Me.butCancel.TabIndex = 1
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'dgvMarkdowns
        '
        Me.dgvMarkdowns.AllowUserToAddRows = False
        Me.dgvMarkdowns.AllowUserToDeleteRows = False
        Me.dgvMarkdowns.AllowUserToResizeColumns = False
        Me.dgvMarkdowns.AllowUserToResizeRows = False
        Me.dgvMarkdowns.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvMarkdowns.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvMarkdowns.ColumnHeadersVisible = False
        Me.dgvMarkdowns.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvMarkdowns.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvMarkdowns.EnableHeadersVisualStyles = False
        Me.dgvMarkdowns.Location = New System.Drawing.Point(0, 3)
        Me.dgvMarkdowns.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.dgvMarkdowns.Name = "dgvMarkdowns"
        Me.dgvMarkdowns.ReadOnly = True
        Me.dgvMarkdowns.RowHeadersVisible = False
        Me.dgvMarkdowns.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgvMarkdowns.RowTemplate.Height = 36
        Me.dgvMarkdowns.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvMarkdowns.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvMarkdowns.ShowCellErrors = False
        Me.dgvMarkdowns.ShowCellToolTips = False
        Me.dgvMarkdowns.ShowEditingIcon = False
        Me.dgvMarkdowns.ShowRowErrors = False
        Me.dgvMarkdowns.Size = New System.Drawing.Size(400, 398)
        Me.dgvMarkdowns.TabIndex = 2
        '
        'kpKeypad
        '
        Me.kpKeypad.Dock = System.Windows.Forms.DockStyle.Fill
        Me.kpKeypad.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.kpKeypad.Location = New System.Drawing.Point(406, 3)
        Me.kpKeypad.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.kpKeypad.Name = "kpKeypad"
        Me.kpKeypad.Size = New System.Drawing.Size(400, 398)
        Me.kpKeypad.TabIndex = 3
        '
        'atmManager
        '
        Me.atmManager.ErrorTextboxColor = System.Drawing.Color.White
        Me.atmManager.KeyInputControl = Me.kpKeypad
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
        Me.TableLayoutPanel1.Controls.Add(Me.kpKeypad, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.dgvMarkdowns, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.butCancel, 1, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(12, 86)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 80.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(806, 506)
        Me.TableLayoutPanel1.TabIndex = 4
        '
        'butAccept
        '
        Me.butAccept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butAccept.Location = New System.Drawing.Point(0, 404)
        Me.butAccept.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.butAccept.Name = "butAccept"
        Me.butAccept.Size = New System.Drawing.Size(400, 102)
        Me.butAccept.TabIndex = 0
        Me.butAccept.Text = "Accept"
        Me.butAccept.UseVisualStyleBackColor = True
        '
        'frmPopupMarkdown
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.butCancel
        Me.ClientSize = New System.Drawing.Size(830, 604)
        Me.ControlBox = False
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.lblPrompt)
        Me.Controls.Add(Me.txtAmount)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPopupMarkdown"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Apply Markdown"
        CType(Me.dgvMarkdowns, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents kpKeypad As GalneVan.Keypad
    Friend WithEvents lblPrompt As Label
    Friend WithEvents txtAmount As TextBox
    Friend WithEvents butCancel As Button
    Friend WithEvents atmManager As GalneVan.ActiveTextboxManager
    Friend WithEvents dgvMarkdowns As DataGridView
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents butAccept As Button
End Class

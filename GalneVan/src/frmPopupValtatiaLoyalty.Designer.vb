<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmPopupValtatiaLoyalty
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Dim DataGridViewCellStyle4 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As DataGridViewCellStyle = New DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPopupValtatiaLoyalty))
        Me.butCancel = New System.Windows.Forms.Button()
        Me.txtEntry = New System.Windows.Forms.TextBox()
        Me.lblPrompt = New System.Windows.Forms.Label()
        Me.mpcContainer = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPaneControl()
        Me.mppScan = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.kpKeypad = New GalneVan.Keypad()
        Me.mppMain = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblCurrentBalance = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblCardNumber = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblRegisteredTo = New System.Windows.Forms.Label()
        Me.dgvHistory = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.butUnselectCard = New System.Windows.Forms.Button()
        Me.butChangeCard = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.mppError = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage()
        Me.lblErrorText = New System.Windows.Forms.Label()
        Me.butErrorBack = New System.Windows.Forms.Button()
        Me.atmManager = New GalneVan.ActiveTextboxManager(Me.components)
        Me.mpcContainer.SuspendLayout()
        Me.mppScan.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.mppMain.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        CType(Me.dgvHistory, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mppError.SuspendLayout()
        Me.SuspendLayout()
        '
        'butCancel
        '
        Me.butCancel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Location = New System.Drawing.Point(12, 494)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(400, 66)
        Me.butCancel.TabIndex = 1
        Me.butCancel.Text = "&Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'txtEntry
        '
        Me.txtEntry.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEntry.Location = New System.Drawing.Point(0, 27)
        Me.txtEntry.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.txtEntry.Name = "txtEntry"
        Me.txtEntry.Size = New System.Drawing.Size(400, 44)
        Me.txtEntry.TabIndex = 1
        '
        'lblPrompt
        '
        Me.lblPrompt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPrompt.Location = New System.Drawing.Point(3, 0)
        Me.lblPrompt.Margin = New System.Windows.Forms.Padding(0)
        Me.lblPrompt.Name = "lblPrompt"
        Me.lblPrompt.Size = New System.Drawing.Size(397, 24)
        Me.lblPrompt.TabIndex = 0
        Me.lblPrompt.Text = "Enter number or scan loyalty card"
        '
        'mpcContainer
        '
        Me.mpcContainer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mpcContainer.BackColor = System.Drawing.Color.Transparent
        Me.mpcContainer.Controls.Add(Me.mppScan)
        Me.mpcContainer.Controls.Add(Me.mppMain)
        Me.mpcContainer.Controls.Add(Me.mppError)
        Me.mpcContainer.Location = New System.Drawing.Point(12, 12)
        Me.mpcContainer.Name = "mpcContainer"
        Me.mpcContainer.SelectedPage = Me.mppMain
        Me.mpcContainer.Size = New System.Drawing.Size(400, 477)
        Me.mpcContainer.TabIndex = 0
        Me.mpcContainer.Text = "MultiPaneControl1"
        '
        'mppScan
        '
        Me.mppScan.Controls.Add(Me.TableLayoutPanel1)
        Me.mppScan.Controls.Add(Me.lblPrompt)
        Me.mppScan.Controls.Add(Me.txtEntry)
        Me.mppScan.Name = "mppScan"
        Me.mppScan.Size = New System.Drawing.Size(400, 477)
        Me.mppScan.TabIndex = 0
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 77)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 80.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(400, 400)
        Me.TableLayoutPanel1.TabIndex = 5
        '
        'kpKeypad
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.kpKeypad, 2)
        Me.kpKeypad.Dock = System.Windows.Forms.DockStyle.Fill
        Me.kpKeypad.EnableDecimal = False
        Me.kpKeypad.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.kpKeypad.Location = New System.Drawing.Point(0, 0)
        Me.kpKeypad.Margin = New System.Windows.Forms.Padding(0)
        Me.kpKeypad.Name = "kpKeypad"
        Me.kpKeypad.Size = New System.Drawing.Size(400, 400)
        Me.kpKeypad.TabIndex = 2
        '
        'mppMain
        '
        Me.mppMain.Controls.Add(Me.TableLayoutPanel2)
        Me.mppMain.Controls.Add(Me.butUnselectCard)
        Me.mppMain.Controls.Add(Me.butChangeCard)
        Me.mppMain.Controls.Add(Me.Label1)
        Me.mppMain.Name = "mppMain"
        Me.mppMain.Size = New System.Drawing.Size(400, 477)
        Me.mppMain.TabIndex = 3
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.Label3, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.lblCurrentBalance, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.Label2, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.lblCardNumber, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Label4, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.lblRegisteredTo, 1, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.dgvHistory, 0, 3)
        Me.TableLayoutPanel2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 36)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 4
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(400, 296)
        Me.TableLayoutPanel2.TabIndex = 8
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(3, 60)
        Me.Label3.Margin = New System.Windows.Forms.Padding(3, 0, 3, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(134, 24)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Registered To:"
        '
        'lblCurrentBalance
        '
        Me.lblCurrentBalance.AutoSize = True
        Me.lblCurrentBalance.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrentBalance.Location = New System.Drawing.Point(159, 30)
        Me.lblCurrentBalance.Name = "lblCurrentBalance"
        Me.lblCurrentBalance.Size = New System.Drawing.Size(40, 24)
        Me.lblCurrentBalance.TabIndex = 9
        Me.lblCurrentBalance.Text = "-----"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(3, 30)
        Me.Label2.Margin = New System.Windows.Forms.Padding(3, 0, 3, 6)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(150, 24)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Current Balance:"
        '
        'lblCardNumber
        '
        Me.lblCardNumber.AutoSize = True
        Me.lblCardNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCardNumber.Location = New System.Drawing.Point(159, 0)
        Me.lblCardNumber.Name = "lblCardNumber"
        Me.lblCardNumber.Size = New System.Drawing.Size(40, 24)
        Me.lblCardNumber.TabIndex = 7
        Me.lblCardNumber.Text = "-----"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(3, 0)
        Me.Label4.Margin = New System.Windows.Forms.Padding(3, 0, 3, 6)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(129, 24)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Card Number:"
        '
        'lblRegisteredTo
        '
        Me.lblRegisteredTo.AutoSize = True
        Me.lblRegisteredTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRegisteredTo.Location = New System.Drawing.Point(159, 60)
        Me.lblRegisteredTo.Name = "lblRegisteredTo"
        Me.lblRegisteredTo.Size = New System.Drawing.Size(40, 24)
        Me.lblRegisteredTo.TabIndex = 11
        Me.lblRegisteredTo.Text = "-----"
        '
        'dgvHistory
        '
        Me.dgvHistory.AllowUserToAddRows = False
        Me.dgvHistory.AllowUserToDeleteRows = False
        Me.dgvHistory.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvHistory.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3})
        Me.TableLayoutPanel2.SetColumnSpan(Me.dgvHistory, 2)
        Me.dgvHistory.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvHistory.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvHistory.Location = New System.Drawing.Point(0, 93)
        Me.dgvHistory.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.dgvHistory.Name = "dgvHistory"
        Me.dgvHistory.ReadOnly = True
        Me.dgvHistory.RowHeadersVisible = False
        Me.dgvHistory.Size = New System.Drawing.Size(400, 200)
        Me.dgvHistory.TabIndex = 12
        '
        'Column1
        '
        Me.Column1.DataPropertyName = "CardLogTimestamp"
        DataGridViewCellStyle4.Format = "f"
        DataGridViewCellStyle4.NullValue = Nothing
        Me.Column1.DefaultCellStyle = DataGridViewCellStyle4
        Me.Column1.HeaderText = "Timestamp"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Width = 220
        '
        'Column2
        '
        Me.Column2.DataPropertyName = "CardLogPointsEarned"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle5.NullValue = "-"
        Me.Column2.DefaultCellStyle = DataGridViewCellStyle5
        Me.Column2.HeaderText = "Earn"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 60
        '
        'Column3
        '
        Me.Column3.DataPropertyName = "CardLogPointsRedeemed"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle6.NullValue = "-"
        Me.Column3.DefaultCellStyle = DataGridViewCellStyle6
        Me.Column3.HeaderText = "Spend"
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.Width = 60
        '
        'butUnselectCard
        '
        Me.butUnselectCard.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butUnselectCard.Location = New System.Drawing.Point(0, 410)
        Me.butUnselectCard.Name = "butUnselectCard"
        Me.butUnselectCard.Size = New System.Drawing.Size(400, 66)
        Me.butUnselectCard.TabIndex = 3
        Me.butUnselectCard.Text = "Unselect Current Card"
        Me.butUnselectCard.UseVisualStyleBackColor = True
        '
        'butChangeCard
        '
        Me.butChangeCard.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butChangeCard.Location = New System.Drawing.Point(0, 338)
        Me.butChangeCard.Name = "butChangeCard"
        Me.butChangeCard.Size = New System.Drawing.Size(400, 66)
        Me.butChangeCard.TabIndex = 2
        Me.butChangeCard.Text = "Change Current Card"
        Me.butChangeCard.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(400, 33)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Current loyalty card:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'mppError
        '
        Me.mppError.Controls.Add(Me.lblErrorText)
        Me.mppError.Controls.Add(Me.butErrorBack)
        Me.mppError.Name = "mppError"
        Me.mppError.Size = New System.Drawing.Size(400, 477)
        Me.mppError.TabIndex = 4
        '
        'lblErrorText
        '
        Me.lblErrorText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblErrorText.Location = New System.Drawing.Point(0, 0)
        Me.lblErrorText.Name = "lblErrorText"
        Me.lblErrorText.Size = New System.Drawing.Size(400, 411)
        Me.lblErrorText.TabIndex = 3
        Me.lblErrorText.Text = "Loyalty card was not found"
        Me.lblErrorText.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'butErrorBack
        '
        Me.butErrorBack.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.butErrorBack.Location = New System.Drawing.Point(0, 411)
        Me.butErrorBack.Name = "butErrorBack"
        Me.butErrorBack.Size = New System.Drawing.Size(400, 66)
        Me.butErrorBack.TabIndex = 4
        Me.butErrorBack.Text = "&Back"
        Me.butErrorBack.UseVisualStyleBackColor = True
        '
        'atmManager
        '
        Me.atmManager.ErrorTextboxColor = System.Drawing.Color.White
        Me.atmManager.KeyInputControl = Me.kpKeypad
        '
        'frmPopupValtatiaLoyalty
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(424, 572)
        Me.ControlBox = False
        Me.Controls.Add(Me.mpcContainer)
        Me.Controls.Add(Me.butCancel)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPopupValtatiaLoyalty"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Loyalty Card"
        Me.mpcContainer.ResumeLayout(False)
        Me.mppScan.ResumeLayout(False)
        Me.mppScan.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.mppMain.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        CType(Me.dgvHistory, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mppError.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents butCancel As Button
    Friend WithEvents atmManager As ActiveTextboxManager
    Friend WithEvents txtEntry As TextBox
    Friend WithEvents kpKeypad As Keypad
    Friend WithEvents lblPrompt As Label
    Friend WithEvents mpcContainer As Valtatia.Controls.MultiPageContainer.MultiPage.MultiPaneControl
    Friend WithEvents mppScan As Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage
    Friend WithEvents mppMain As Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents Label1 As Label
    Friend WithEvents butUnselectCard As Button
    Friend WithEvents butChangeCard As Button
    Friend WithEvents mppError As Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage
    Friend WithEvents lblErrorText As Label
    Friend WithEvents butErrorBack As Button
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents Label3 As Label
    Friend WithEvents lblCurrentBalance As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents lblCardNumber As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents lblRegisteredTo As Label
    Friend WithEvents dgvHistory As DataGridView
    Friend WithEvents Column1 As DataGridViewTextBoxColumn
    Friend WithEvents Column2 As DataGridViewTextBoxColumn
    Friend WithEvents Column3 As DataGridViewTextBoxColumn
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPopupValtatiaLoyaltyCheck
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPopupValtatiaLoyaltyCheck))
        Me.butCancel = New System.Windows.Forms.Button()
        Me.txtEntry = New System.Windows.Forms.TextBox()
        Me.lblPrompt = New System.Windows.Forms.Label()
        Me.mpcContainer = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPaneControl()
        Me.mppScan = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.kpKeypad = New GalneVan.Keypad()
        Me.mppError = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage()
        Me.lblErrorText = New System.Windows.Forms.Label()
        Me.butErrorBack = New System.Windows.Forms.Button()
        Me.mppResult = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblCurrentBalance = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblCardNumber = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblRegisteredTo = New System.Windows.Forms.Label()
        Me.dgvHistory = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.butResultBack = New System.Windows.Forms.Button()
        Me.atmManager = New GalneVan.ActiveTextboxManager(Me.components)
        Me.mpcContainer.SuspendLayout
        Me.mppScan.SuspendLayout
        Me.TableLayoutPanel1.SuspendLayout
        Me.mppError.SuspendLayout
        Me.mppResult.SuspendLayout
        Me.TableLayoutPanel2.SuspendLayout
        CType(Me.dgvHistory,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SuspendLayout
        '
        'butCancel
        '
        Me.butCancel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Location = New System.Drawing.Point(12, 494)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(400, 66)
        Me.butCancel.TabIndex = 1
        Me.butCancel.Text = "&Cancel"
        Me.butCancel.UseVisualStyleBackColor = true
        '
        'txtEntry
        '
        Me.txtEntry.Font = New System.Drawing.Font("Microsoft Sans Serif", 24!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.txtEntry.Location = New System.Drawing.Point(0, 27)
        Me.txtEntry.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.txtEntry.Name = "txtEntry"
        Me.txtEntry.Size = New System.Drawing.Size(400, 44)
        Me.txtEntry.TabIndex = 1
        '
        'lblPrompt
        '
        Me.lblPrompt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.lblPrompt.Location = New System.Drawing.Point(3, 0)
        Me.lblPrompt.Margin = New System.Windows.Forms.Padding(0)
        Me.lblPrompt.Name = "lblPrompt"
        Me.lblPrompt.Size = New System.Drawing.Size(397, 24)
        Me.lblPrompt.TabIndex = 0
        Me.lblPrompt.Text = "Enter number or scan loyalty card"
        '
        'mpcContainer
        '
        Me.mpcContainer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  _
            Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.mpcContainer.BackColor = System.Drawing.Color.Transparent
        Me.mpcContainer.Controls.Add(Me.mppScan)
        Me.mpcContainer.Controls.Add(Me.mppError)
        Me.mpcContainer.Controls.Add(Me.mppResult)
        Me.mpcContainer.Location = New System.Drawing.Point(12, 12)
        Me.mpcContainer.Name = "mpcContainer"
        Me.mpcContainer.SelectedPage = Me.mppScan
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
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  _
            Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50!))
        Me.TableLayoutPanel1.Controls.Add(Me.kpKeypad, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 77)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 80!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(400, 400)
        Me.TableLayoutPanel1.TabIndex = 5
        '
        'kpKeypad
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.kpKeypad, 2)
        Me.kpKeypad.Dock = System.Windows.Forms.DockStyle.Fill
        Me.kpKeypad.EnableDecimal = false
        Me.kpKeypad.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.kpKeypad.Location = New System.Drawing.Point(0, 0)
        Me.kpKeypad.Margin = New System.Windows.Forms.Padding(0)
        Me.kpKeypad.Name = "kpKeypad"
        Me.kpKeypad.Size = New System.Drawing.Size(400, 400)
        Me.kpKeypad.TabIndex = 2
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
        Me.butErrorBack.UseVisualStyleBackColor = true
        '
        'mppResult
        '
        Me.mppResult.Controls.Add(Me.TableLayoutPanel2)
        Me.mppResult.Controls.Add(Me.butResultBack)
        Me.mppResult.Name = "mppResult"
        Me.mppResult.Size = New System.Drawing.Size(400, 477)
        Me.mppResult.TabIndex = 5
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.TableLayoutPanel2.Controls.Add(Me.Label3, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.lblCurrentBalance, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.Label2, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.lblCardNumber, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.lblRegisteredTo, 1, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.dgvHistory, 0, 3)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 4
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(400, 411)
        Me.TableLayoutPanel2.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.AutoSize = true
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label3.Location = New System.Drawing.Point(3, 60)
        Me.Label3.Margin = New System.Windows.Forms.Padding(3, 0, 3, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(134, 24)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Registered To:"
        '
        'lblCurrentBalance
        '
        Me.lblCurrentBalance.AutoSize = true
        Me.lblCurrentBalance.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblCurrentBalance.Location = New System.Drawing.Point(159, 30)
        Me.lblCurrentBalance.Name = "lblCurrentBalance"
        Me.lblCurrentBalance.Size = New System.Drawing.Size(40, 24)
        Me.lblCurrentBalance.TabIndex = 9
        Me.lblCurrentBalance.Text = "-----"
        '
        'Label2
        '
        Me.Label2.AutoSize = true
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label2.Location = New System.Drawing.Point(3, 30)
        Me.Label2.Margin = New System.Windows.Forms.Padding(3, 0, 3, 6)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(150, 24)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Current Balance:"
        '
        'lblCardNumber
        '
        Me.lblCardNumber.AutoSize = true
        Me.lblCardNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblCardNumber.Location = New System.Drawing.Point(159, 0)
        Me.lblCardNumber.Name = "lblCardNumber"
        Me.lblCardNumber.Size = New System.Drawing.Size(40, 24)
        Me.lblCardNumber.TabIndex = 7
        Me.lblCardNumber.Text = "-----"
        '
        'Label1
        '
        Me.Label1.AutoSize = true
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label1.Location = New System.Drawing.Point(3, 0)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3, 0, 3, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(129, 24)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Card Number:"
        '
        'lblRegisteredTo
        '
        Me.lblRegisteredTo.AutoSize = true
        Me.lblRegisteredTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblRegisteredTo.Location = New System.Drawing.Point(159, 60)
        Me.lblRegisteredTo.Name = "lblRegisteredTo"
        Me.lblRegisteredTo.Size = New System.Drawing.Size(40, 24)
        Me.lblRegisteredTo.TabIndex = 11
        Me.lblRegisteredTo.Text = "-----"
        '
        'dgvHistory
        '
        Me.dgvHistory.AllowUserToAddRows = false
        Me.dgvHistory.AllowUserToDeleteRows = false
        Me.dgvHistory.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvHistory.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3})
        Me.TableLayoutPanel2.SetColumnSpan(Me.dgvHistory, 2)
        Me.dgvHistory.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvHistory.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvHistory.Location = New System.Drawing.Point(0, 93)
        Me.dgvHistory.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.dgvHistory.Name = "dgvHistory"
        Me.dgvHistory.ReadOnly = true
        Me.dgvHistory.RowHeadersVisible = false
        Me.dgvHistory.Size = New System.Drawing.Size(400, 315)
        Me.dgvHistory.TabIndex = 12
        '
        'Column1
        '
        Me.Column1.DataPropertyName = "CardLogTimestamp"
        DataGridViewCellStyle1.Format = "f"
        DataGridViewCellStyle1.NullValue = Nothing
        Me.Column1.DefaultCellStyle = DataGridViewCellStyle1
        Me.Column1.HeaderText = "Timestamp"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = true
        Me.Column1.Width = 220
        '
        'Column2
        '
        Me.Column2.DataPropertyName = "CardLogPointsEarned"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle2.NullValue = "-"
        Me.Column2.DefaultCellStyle = DataGridViewCellStyle2
        Me.Column2.HeaderText = "Earn"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = true
        Me.Column2.Width = 60
        '
        'Column3
        '
        Me.Column3.DataPropertyName = "CardLogPointsRedeemed"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle3.NullValue = "-"
        Me.Column3.DefaultCellStyle = DataGridViewCellStyle3
        Me.Column3.HeaderText = "Spend"
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = true
        Me.Column3.Width = 60
        '
        'butResultBack
        '
        Me.butResultBack.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.butResultBack.Location = New System.Drawing.Point(0, 411)
        Me.butResultBack.Name = "butResultBack"
        Me.butResultBack.Size = New System.Drawing.Size(400, 66)
        Me.butResultBack.TabIndex = 5
        Me.butResultBack.Text = "&Back"
        Me.butResultBack.UseVisualStyleBackColor = true
        '
        'atmManager
        '
        Me.atmManager.ErrorTextboxColor = System.Drawing.Color.White
        Me.atmManager.KeyInputControl = Me.kpKeypad
        '
        'frmPopupValtatiaLoyaltyCheck
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(424, 572)
        Me.ControlBox = false
        Me.Controls.Add(Me.mpcContainer)
        Me.Controls.Add(Me.butCancel)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.Name = "frmPopupValtatiaLoyaltyCheck"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Check Loyalty Card"
        Me.mpcContainer.ResumeLayout(false)
        Me.mppScan.ResumeLayout(false)
        Me.mppScan.PerformLayout
        Me.TableLayoutPanel1.ResumeLayout(false)
        Me.mppError.ResumeLayout(false)
        Me.mppResult.ResumeLayout(false)
        Me.TableLayoutPanel2.ResumeLayout(false)
        Me.TableLayoutPanel2.PerformLayout
        CType(Me.dgvHistory,System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(false)

End Sub

    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents atmManager As GalneVan.ActiveTextboxManager
    Friend WithEvents txtEntry As System.Windows.Forms.TextBox
    Friend WithEvents kpKeypad As GalneVan.Keypad
    Friend WithEvents lblPrompt As System.Windows.Forms.Label
    Friend WithEvents mpcContainer As Valtatia.Controls.MultiPageContainer.MultiPage.MultiPaneControl
    Friend WithEvents mppScan As Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents mppError As Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage
    Friend WithEvents lblErrorText As System.Windows.Forms.Label
    Friend WithEvents butErrorBack As System.Windows.Forms.Button
    Friend WithEvents mppResult As Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage
    Friend WithEvents butResultBack As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblCurrentBalance As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblCardNumber As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblRegisteredTo As System.Windows.Forms.Label
    Friend WithEvents dgvHistory As System.Windows.Forms.DataGridView
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class

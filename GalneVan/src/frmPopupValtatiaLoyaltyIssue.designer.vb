<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPopupValtatiaLoyaltyIssue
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPopupValtatiaLoyaltyIssue))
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
        Me.mppSuccess = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.mppSelectCustomer = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage()
        Me.lstCustomers = New System.Windows.Forms.ListBox()
        Me.butActivate = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.atmManager = New GalneVan.ActiveTextboxManager(Me.components)
        Me.mpcContainer.SuspendLayout()
        Me.mppScan.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.mppError.SuspendLayout()
        Me.mppSuccess.SuspendLayout()
        Me.mppSelectCustomer.SuspendLayout()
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
        Me.mpcContainer.BackColor = System.Drawing.Color.Transparent
        Me.mpcContainer.Controls.Add(Me.mppScan)
        Me.mpcContainer.Controls.Add(Me.mppError)
        Me.mpcContainer.Controls.Add(Me.mppSuccess)
        Me.mpcContainer.Controls.Add(Me.mppSelectCustomer)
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
        Me.kpKeypad.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.SetColumnSpan(Me.kpKeypad, 2)
        Me.kpKeypad.EnableDecimal = False
        Me.kpKeypad.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.butErrorBack.UseVisualStyleBackColor = True
        '
        'mppSuccess
        '
        Me.mppSuccess.Controls.Add(Me.Label1)
        Me.mppSuccess.Name = "mppSuccess"
        Me.mppSuccess.Size = New System.Drawing.Size(400, 477)
        Me.mppSuccess.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(400, 477)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Card created successfully."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'mppSelectCustomer
        '
        Me.mppSelectCustomer.Controls.Add(Me.lstCustomers)
        Me.mppSelectCustomer.Controls.Add(Me.butActivate)
        Me.mppSelectCustomer.Controls.Add(Me.Label4)
        Me.mppSelectCustomer.Name = "mppSelectCustomer"
        Me.mppSelectCustomer.Size = New System.Drawing.Size(400, 477)
        Me.mppSelectCustomer.TabIndex = 6
        '
        'lstCustomers
        '
        Me.lstCustomers.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstCustomers.DisplayMember = "Name"
        Me.lstCustomers.FormattingEnabled = True
        Me.lstCustomers.IntegralHeight = False
        Me.lstCustomers.ItemHeight = 24
        Me.lstCustomers.Location = New System.Drawing.Point(0, 27)
        Me.lstCustomers.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lstCustomers.Name = "lstCustomers"
        Me.lstCustomers.Size = New System.Drawing.Size(400, 378)
        Me.lstCustomers.TabIndex = 3
        Me.lstCustomers.ValueMember = "ID"
        '
        'butActivate
        '
        Me.butActivate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butActivate.Enabled = False
        Me.butActivate.Location = New System.Drawing.Point(0, 411)
        Me.butActivate.Name = "butActivate"
        Me.butActivate.Size = New System.Drawing.Size(400, 66)
        Me.butActivate.TabIndex = 2
        Me.butActivate.Text = "&Activate"
        Me.butActivate.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(297, 24)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Select the customer, and tap Next."
        '
        'atmManager
        '
        Me.atmManager.ErrorTextboxColor = System.Drawing.Color.White
        Me.atmManager.KeyInputControl = Me.kpKeypad
        '
        'frmPopupValtatiaLoyaltyIssue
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
        Me.Name = "frmPopupValtatiaLoyaltyIssue"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Issue Loyalty Card"
        Me.mpcContainer.ResumeLayout(False)
        Me.mppScan.ResumeLayout(False)
        Me.mppScan.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.mppError.ResumeLayout(False)
        Me.mppSuccess.ResumeLayout(False)
        Me.mppSelectCustomer.ResumeLayout(False)
        Me.mppSelectCustomer.PerformLayout()
        Me.ResumeLayout(False)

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
    Friend WithEvents mppSuccess As Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage
    Friend WithEvents mppSelectCustomer As Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage
    Friend WithEvents butActivate As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lstCustomers As System.Windows.Forms.ListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class

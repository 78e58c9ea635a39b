<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmPopupValtatiaLoyaltyPayment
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPopupValtatiaLoyaltyPayment))
        Me.butCancel = New System.Windows.Forms.Button()
        Me.txtEntry = New System.Windows.Forms.TextBox()
        Me.lblPrompt = New System.Windows.Forms.Label()
        Me.mpcContainer = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPaneControl()
        Me.mppScan = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.kpKeypad = New GalneVan.Keypad()
        Me.mppAmount = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage()
        Me.lblAmountPrompt = New System.Windows.Forms.Label()
        Me.txtAmount = New System.Windows.Forms.TextBox()
        Me.kpAmount = New GalneVan.Keypad()
        Me.mppError = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage()
        Me.lblErrorText = New System.Windows.Forms.Label()
        Me.butErrorBack = New System.Windows.Forms.Button()
        Me.atmManager = New GalneVan.ActiveTextboxManager(Me.components)
        Me.mpcContainer.SuspendLayout()
        Me.mppScan.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.mppAmount.SuspendLayout()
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
        Me.mpcContainer.BackColor = System.Drawing.Color.Transparent
        Me.mpcContainer.Controls.Add(Me.mppScan)
        Me.mpcContainer.Controls.Add(Me.mppAmount)
        Me.mpcContainer.Controls.Add(Me.mppError)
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
        'mppAmount
        '
        Me.mppAmount.Controls.Add(Me.lblAmountPrompt)
        Me.mppAmount.Controls.Add(Me.txtAmount)
        Me.mppAmount.Controls.Add(Me.kpAmount)
        Me.mppAmount.Name = "mppAmount"
        Me.mppAmount.Size = New System.Drawing.Size(400, 477)
        Me.mppAmount.TabIndex = 3
        '
        'lblAmountPrompt
        '
        Me.lblAmountPrompt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblAmountPrompt.Location = New System.Drawing.Point(3, 0)
        Me.lblAmountPrompt.Margin = New System.Windows.Forms.Padding(0)
        Me.lblAmountPrompt.Name = "lblAmountPrompt"
        Me.lblAmountPrompt.Size = New System.Drawing.Size(397, 24)
        Me.lblAmountPrompt.TabIndex = 5
        Me.lblAmountPrompt.Text = "Prompt"
        '
        'txtAmount
        '
        Me.txtAmount.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAmount.Location = New System.Drawing.Point(0, 27)
        Me.txtAmount.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.txtAmount.Name = "txtAmount"
        Me.txtAmount.Size = New System.Drawing.Size(400, 44)
        Me.txtAmount.TabIndex = 3
        '
        'kpAmount
        '
        Me.kpAmount.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.kpAmount.Location = New System.Drawing.Point(0, 77)
        Me.kpAmount.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.kpAmount.Name = "kpAmount"
        Me.kpAmount.Size = New System.Drawing.Size(400, 400)
        Me.kpAmount.TabIndex = 4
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
        Me.lblErrorText.TabIndex = 1
        Me.lblErrorText.Text = "Loyalty card was not found"
        Me.lblErrorText.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'butErrorBack
        '
        Me.butErrorBack.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.butErrorBack.Location = New System.Drawing.Point(0, 411)
        Me.butErrorBack.Name = "butErrorBack"
        Me.butErrorBack.Size = New System.Drawing.Size(400, 66)
        Me.butErrorBack.TabIndex = 2
        Me.butErrorBack.Text = "&Back"
        Me.butErrorBack.UseVisualStyleBackColor = True
        '
        'atmManager
        '
        Me.atmManager.ErrorTextboxColor = System.Drawing.Color.White
        Me.atmManager.KeyInputControl = Me.kpKeypad
        '
        'frmPopupValtatiaLoyaltyPayment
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
        Me.Name = "frmPopupValtatiaLoyaltyPayment"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Loyalty Card"
        Me.mpcContainer.ResumeLayout(False)
        Me.mppScan.ResumeLayout(False)
        Me.mppScan.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.mppAmount.ResumeLayout(False)
        Me.mppAmount.PerformLayout()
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
    Friend WithEvents mppAmount As Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage
    Friend WithEvents mppError As Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage
    Friend WithEvents lblErrorText As Label
    Friend WithEvents butErrorBack As Button
    Friend WithEvents txtAmount As TextBox
    Friend WithEvents kpAmount As Keypad
    Friend WithEvents lblAmountPrompt As Label
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
End Class

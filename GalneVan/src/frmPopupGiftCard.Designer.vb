<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPopupGiftCard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPopupGiftCard))
        Me.butCancel = New System.Windows.Forms.Button()
        Me.lblResult = New System.Windows.Forms.Label()
        Me.txtEntry = New System.Windows.Forms.TextBox()
        Me.lblPrompt = New System.Windows.Forms.Label()
        Me.mpcContainer = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPaneControl()
        Me.mppScan = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.butMacro1 = New System.Windows.Forms.Button()
        Me.butMacro2 = New System.Windows.Forms.Button()
        Me.mppQuery = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage()
        Me.lblQueryTitle = New System.Windows.Forms.Label()
        Me.mppResult = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage()
        Me.butCreate = New System.Windows.Forms.Button()
        Me.mppAmount = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage()
        Me.lblAmountPrompt = New System.Windows.Forms.Label()
        Me.txtAmount = New System.Windows.Forms.TextBox()
        Me.mppError = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage()
        Me.lblErrorText = New System.Windows.Forms.Label()
        Me.butErrorBack = New System.Windows.Forms.Button()
        Me.lblErrorTitle = New System.Windows.Forms.Label()
        Me.mppGiftCardStatus = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage()
        Me.kpKeypad = New GalneVan.Keypad()
        Me.kpAmount = New GalneVan.Keypad()
        Me.gcdCardDisplay = New GalneVan.GiftCardDisplay()
        Me.atmManager = New GalneVan.ActiveTextboxManager(Me.components)
        Me.mpcContainer.SuspendLayout()
        Me.mppScan.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.mppQuery.SuspendLayout()
        Me.mppResult.SuspendLayout()
        Me.mppAmount.SuspendLayout()
        Me.mppError.SuspendLayout()
        Me.mppGiftCardStatus.SuspendLayout()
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
        'lblResult
        '
        Me.lblResult.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblResult.Location = New System.Drawing.Point(0, 0)
        Me.lblResult.Margin = New System.Windows.Forms.Padding(0)
        Me.lblResult.Name = "lblResult"
        Me.lblResult.Size = New System.Drawing.Size(400, 411)
        Me.lblResult.TabIndex = 10
        Me.lblResult.Text = "Result appears here"
        Me.lblResult.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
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
        Me.lblPrompt.Text = "Enter number or scan gift card"
        '
        'mpcContainer
        '
        Me.mpcContainer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mpcContainer.BackColor = System.Drawing.Color.Transparent
        Me.mpcContainer.Controls.Add(Me.mppScan)
        Me.mpcContainer.Controls.Add(Me.mppQuery)
        Me.mpcContainer.Controls.Add(Me.mppResult)
        Me.mpcContainer.Controls.Add(Me.mppAmount)
        Me.mpcContainer.Controls.Add(Me.mppError)
        Me.mpcContainer.Controls.Add(Me.mppGiftCardStatus)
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
        Me.TableLayoutPanel1.Controls.Add(Me.butMacro1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.butMacro2, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.kpKeypad, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 77)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 80.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(400, 400)
        Me.TableLayoutPanel1.TabIndex = 5
        '
        'butMacro1
        '
        Me.butMacro1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butMacro1.Location = New System.Drawing.Point(0, 320)
        Me.butMacro1.Margin = New System.Windows.Forms.Padding(0)
        Me.butMacro1.Name = "butMacro1"
        Me.butMacro1.Size = New System.Drawing.Size(200, 80)
        Me.butMacro1.TabIndex = 3
        Me.butMacro1.Text = "Macro1"
        Me.butMacro1.UseMnemonic = False
        Me.butMacro1.UseVisualStyleBackColor = True
        '
        'butMacro2
        '
        Me.butMacro2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butMacro2.Location = New System.Drawing.Point(200, 320)
        Me.butMacro2.Margin = New System.Windows.Forms.Padding(0)
        Me.butMacro2.Name = "butMacro2"
        Me.butMacro2.Size = New System.Drawing.Size(200, 80)
        Me.butMacro2.TabIndex = 4
        Me.butMacro2.Text = "Macro2"
        Me.butMacro2.UseMnemonic = False
        Me.butMacro2.UseVisualStyleBackColor = True
        '
        'mppQuery
        '
        Me.mppQuery.Controls.Add(Me.lblQueryTitle)
        Me.mppQuery.Name = "mppQuery"
        Me.mppQuery.Size = New System.Drawing.Size(400, 477)
        Me.mppQuery.TabIndex = 1
        '
        'lblQueryTitle
        '
        Me.lblQueryTitle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblQueryTitle.Location = New System.Drawing.Point(0, 0)
        Me.lblQueryTitle.Name = "lblQueryTitle"
        Me.lblQueryTitle.Size = New System.Drawing.Size(400, 477)
        Me.lblQueryTitle.TabIndex = 0
        Me.lblQueryTitle.Text = "Please wait, querying gift card..."
        Me.lblQueryTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'mppResult
        '
        Me.mppResult.Controls.Add(Me.lblResult)
        Me.mppResult.Controls.Add(Me.butCreate)
        Me.mppResult.Name = "mppResult"
        Me.mppResult.Size = New System.Drawing.Size(400, 477)
        Me.mppResult.TabIndex = 2
        '
        'butCreate
        '
        Me.butCreate.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.butCreate.Location = New System.Drawing.Point(0, 411)
        Me.butCreate.Name = "butCreate"
        Me.butCreate.Size = New System.Drawing.Size(400, 66)
        Me.butCreate.TabIndex = 11
        Me.butCreate.Text = "C&reate"
        Me.butCreate.UseVisualStyleBackColor = True
        Me.butCreate.Visible = False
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
        'mppError
        '
        Me.mppError.Controls.Add(Me.lblErrorText)
        Me.mppError.Controls.Add(Me.butErrorBack)
        Me.mppError.Controls.Add(Me.lblErrorTitle)
        Me.mppError.Name = "mppError"
        Me.mppError.Size = New System.Drawing.Size(400, 477)
        Me.mppError.TabIndex = 4
        '
        'lblErrorText
        '
        Me.lblErrorText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblErrorText.Location = New System.Drawing.Point(0, 52)
        Me.lblErrorText.Name = "lblErrorText"
        Me.lblErrorText.Size = New System.Drawing.Size(400, 359)
        Me.lblErrorText.TabIndex = 1
        Me.lblErrorText.Text = "Gift card was not found"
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
        'lblErrorTitle
        '
        Me.lblErrorTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblErrorTitle.Location = New System.Drawing.Point(0, 0)
        Me.lblErrorTitle.Name = "lblErrorTitle"
        Me.lblErrorTitle.Size = New System.Drawing.Size(400, 52)
        Me.lblErrorTitle.TabIndex = 0
        Me.lblErrorTitle.Text = "There was an error querying the gift card"
        Me.lblErrorTitle.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'mppGiftCardStatus
        '
        Me.mppGiftCardStatus.Controls.Add(Me.gcdCardDisplay)
        Me.mppGiftCardStatus.Name = "mppGiftCardStatus"
        Me.mppGiftCardStatus.Size = New System.Drawing.Size(400, 477)
        Me.mppGiftCardStatus.TabIndex = 5
        '
        'kpKeypad
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.kpKeypad, 2)
        Me.kpKeypad.Dock = System.Windows.Forms.DockStyle.Fill
        Me.kpKeypad.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.kpKeypad.Location = New System.Drawing.Point(0, 0)
        Me.kpKeypad.Margin = New System.Windows.Forms.Padding(0)
        Me.kpKeypad.Name = "kpKeypad"
        Me.kpKeypad.Size = New System.Drawing.Size(400, 320)
        Me.kpKeypad.TabIndex = 2
        '
        'kpAmount
        '
        Me.kpAmount.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.kpAmount.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.kpAmount.Location = New System.Drawing.Point(0, 77)
        Me.kpAmount.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.kpAmount.Name = "kpAmount"
        Me.kpAmount.Size = New System.Drawing.Size(400, 400)
        Me.kpAmount.TabIndex = 4
        '
        'gcdCardDisplay
        '
        Me.gcdCardDisplay.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gcdCardDisplay.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.gcdCardDisplay.GiftCard = Nothing
        Me.gcdCardDisplay.Location = New System.Drawing.Point(0, 0)
        Me.gcdCardDisplay.Margin = New System.Windows.Forms.Padding(6)
        Me.gcdCardDisplay.Name = "gcdCardDisplay"
        Me.gcdCardDisplay.Size = New System.Drawing.Size(400, 477)
        Me.gcdCardDisplay.TabIndex = 1
        '
        'atmManager
        '
        Me.atmManager.ErrorTextboxColor = System.Drawing.Color.White
        Me.atmManager.KeyInputControl = Me.kpKeypad
        '
        'frmPopupGiftCard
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
        Me.Name = "frmPopupGiftCard"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Gift Card"
        Me.mpcContainer.ResumeLayout(False)
        Me.mppScan.ResumeLayout(False)
        Me.mppScan.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.mppQuery.ResumeLayout(False)
        Me.mppResult.ResumeLayout(False)
        Me.mppAmount.ResumeLayout(False)
        Me.mppAmount.PerformLayout()
        Me.mppError.ResumeLayout(False)
        Me.mppGiftCardStatus.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents lblResult As System.Windows.Forms.Label
    Friend WithEvents atmManager As ActiveTextboxManager
    Friend WithEvents txtEntry As System.Windows.Forms.TextBox
    Friend WithEvents kpKeypad As Keypad
    Friend WithEvents lblPrompt As System.Windows.Forms.Label
    Friend WithEvents mpcContainer As Valtatia.Controls.MultiPageContainer.MultiPage.MultiPaneControl
    Friend WithEvents mppScan As Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage
    Friend WithEvents mppQuery As Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage
    Friend WithEvents mppResult As Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage
    Friend WithEvents mppAmount As Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage
    Friend WithEvents mppError As Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage
    Friend WithEvents lblErrorText As System.Windows.Forms.Label
    Friend WithEvents lblErrorTitle As System.Windows.Forms.Label
    Friend WithEvents butErrorBack As System.Windows.Forms.Button
    Friend WithEvents lblQueryTitle As System.Windows.Forms.Label
    Friend WithEvents txtAmount As System.Windows.Forms.TextBox
    Friend WithEvents kpAmount As Keypad
    Friend WithEvents lblAmountPrompt As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents butMacro1 As System.Windows.Forms.Button
    Friend WithEvents butMacro2 As System.Windows.Forms.Button
    Friend WithEvents butCreate As System.Windows.Forms.Button
    Friend WithEvents mppGiftCardStatus As Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage
    Friend WithEvents gcdCardDisplay As GiftCardDisplay
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPopupPaymentLoyaltyApp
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPopupPaymentLoyaltyApp))
        Me.butAmountCancel = New System.Windows.Forms.Button()
        Me.txtAmount = New System.Windows.Forms.TextBox()
        Me.lblPrompt = New System.Windows.Forms.Label()
        Me.kpKeypad = New GalneVan.Keypad()
        Me.qcdCode = New GalneVan.QrCodeDisplay()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.LoadingAnimation1 = New GalneVan.LoadingAnimation()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.cbShowCustomer = New System.Windows.Forms.CheckBox()
        Me.butPrint = New System.Windows.Forms.Button()
        Me.butQrCheckCompleted = New System.Windows.Forms.Button()
        Me.butQrCancel = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.atmManager = New GalneVan.ActiveTextboxManager(Me.components)
        Me.lblErrorMessage = New System.Windows.Forms.Label()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.butErrorCancel = New System.Windows.Forms.Button()
        Me.butErrorRetry = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.mpcContainer = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPaneControl()
        Me.mppQr = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage()
        Me.mppAmount = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage()
        Me.mppComms = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage()
        Me.mppError = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.mpcContainer.SuspendLayout()
        Me.mppQr.SuspendLayout()
        Me.mppAmount.SuspendLayout()
        Me.mppComms.SuspendLayout()
        Me.mppError.SuspendLayout()
        Me.SuspendLayout()
        '
        'butAmountCancel
        '
        Me.butAmountCancel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.butAmountCancel.Location = New System.Drawing.Point(0, 495)
        Me.butAmountCancel.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.butAmountCancel.Name = "butAmountCancel"
        Me.butAmountCancel.Size = New System.Drawing.Size(401, 100)
        Me.butAmountCancel.TabIndex = 3
        Me.butAmountCancel.Text = "Cancel"
        Me.butAmountCancel.UseVisualStyleBackColor = True
        '
        'txtAmount
        '
        Me.txtAmount.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtAmount.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAmount.Location = New System.Drawing.Point(0, 36)
        Me.txtAmount.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.txtAmount.Name = "txtAmount"
        Me.txtAmount.Size = New System.Drawing.Size(401, 44)
        Me.txtAmount.TabIndex = 1
        '
        'lblPrompt
        '
        Me.lblPrompt.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblPrompt.Location = New System.Drawing.Point(0, 0)
        Me.lblPrompt.Margin = New System.Windows.Forms.Padding(0)
        Me.lblPrompt.Name = "lblPrompt"
        Me.lblPrompt.Size = New System.Drawing.Size(401, 36)
        Me.lblPrompt.TabIndex = 0
        Me.lblPrompt.Text = "Enter amount for Loyalty app"
        '
        'kpKeypad
        '
        Me.kpKeypad.Dock = System.Windows.Forms.DockStyle.Fill
        Me.kpKeypad.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.kpKeypad.Location = New System.Drawing.Point(0, 80)
        Me.kpKeypad.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.kpKeypad.Name = "kpKeypad"
        Me.kpKeypad.Size = New System.Drawing.Size(401, 415)
        Me.kpKeypad.TabIndex = 2
        '
        'qcdCode
        '
        Me.qcdCode.Dock = System.Windows.Forms.DockStyle.Fill
        Me.qcdCode.Location = New System.Drawing.Point(0, 70)
        Me.qcdCode.Margin = New System.Windows.Forms.Padding(0)
        Me.qcdCode.Name = "qcdCode"
        Me.qcdCode.QrCodeData = ""
        Me.qcdCode.Size = New System.Drawing.Size(401, 387)
        Me.qcdCode.TabIndex = 1
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 3
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.LoadingAnimation1, 1, 1)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(0, 70)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 3
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(401, 525)
        Me.TableLayoutPanel3.TabIndex = 3
        '
        'LoadingAnimation1
        '
        Me.LoadingAnimation1.BackColor = System.Drawing.Color.Transparent
        Me.LoadingAnimation1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LoadingAnimation1.Location = New System.Drawing.Point(72, 134)
        Me.LoadingAnimation1.Margin = New System.Windows.Forms.Padding(0)
        Me.LoadingAnimation1.Name = "LoadingAnimation1"
        Me.LoadingAnimation1.Size = New System.Drawing.Size(256, 256)
        Me.LoadingAnimation1.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Margin = New System.Windows.Forms.Padding(0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(401, 70)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Please wait" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Talking to Loyalty app"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.cbShowCustomer, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.butPrint, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.butQrCheckCompleted, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.butQrCancel, 1, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 495)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(401, 100)
        Me.TableLayoutPanel1.TabIndex = 12
        '
        'cbShowCustomer
        '
        Me.cbShowCustomer.Appearance = System.Windows.Forms.Appearance.Button
        Me.cbShowCustomer.AutoSize = True
        Me.cbShowCustomer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbShowCustomer.Location = New System.Drawing.Point(0, 53)
        Me.cbShowCustomer.Margin = New System.Windows.Forms.Padding(0, 3, 3, 0)
        Me.cbShowCustomer.Name = "cbShowCustomer"
        Me.cbShowCustomer.Size = New System.Drawing.Size(197, 47)
        Me.cbShowCustomer.TabIndex = 6
        Me.cbShowCustomer.Text = "Show Cust"
        Me.cbShowCustomer.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cbShowCustomer.UseVisualStyleBackColor = True
        '
        'butPrint
        '
        Me.butPrint.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butPrint.Location = New System.Drawing.Point(203, 0)
        Me.butPrint.Margin = New System.Windows.Forms.Padding(3, 0, 0, 3)
        Me.butPrint.Name = "butPrint"
        Me.butPrint.Size = New System.Drawing.Size(198, 47)
        Me.butPrint.TabIndex = 5
        Me.butPrint.Text = "Print"
        Me.butPrint.UseVisualStyleBackColor = True
        '
        'butQrCheckCompleted
        '
        Me.butQrCheckCompleted.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butQrCheckCompleted.Location = New System.Drawing.Point(0, 0)
        Me.butQrCheckCompleted.Margin = New System.Windows.Forms.Padding(0, 0, 3, 3)
        Me.butQrCheckCompleted.Name = "butQrCheckCompleted"
        Me.butQrCheckCompleted.Size = New System.Drawing.Size(197, 47)
        Me.butQrCheckCompleted.TabIndex = 0
        Me.butQrCheckCompleted.Text = "Check Now"
        Me.butQrCheckCompleted.UseVisualStyleBackColor = True
        '
        'butQrCancel
        '
        Me.butQrCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butQrCancel.Location = New System.Drawing.Point(203, 53)
        Me.butQrCancel.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.butQrCancel.Name = "butQrCancel"
        Me.butQrCancel.Size = New System.Drawing.Size(198, 47)
        Me.butQrCancel.TabIndex = 1
        Me.butQrCancel.Text = "Cancel"
        Me.butQrCancel.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label3.Location = New System.Drawing.Point(0, 457)
        Me.Label3.Margin = New System.Windows.Forms.Padding(0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(401, 38)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Waiting for payment complete..."
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label2
        '
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Margin = New System.Windows.Forms.Padding(0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(401, 70)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Please use the customer's phone to scan this code"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'atmManager
        '
        Me.atmManager.ErrorTextboxColor = System.Drawing.Color.White
        Me.atmManager.KeyInputControl = Me.kpKeypad
        '
        'lblErrorMessage
        '
        Me.lblErrorMessage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblErrorMessage.Location = New System.Drawing.Point(0, 38)
        Me.lblErrorMessage.Margin = New System.Windows.Forms.Padding(0)
        Me.lblErrorMessage.Name = "lblErrorMessage"
        Me.lblErrorMessage.Size = New System.Drawing.Size(401, 457)
        Me.lblErrorMessage.TabIndex = 14
        Me.lblErrorMessage.Text = "Error creating ticket"
        Me.lblErrorMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.butErrorCancel, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.butErrorRetry, 0, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 495)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(401, 100)
        Me.TableLayoutPanel2.TabIndex = 13
        '
        'butErrorCancel
        '
        Me.butErrorCancel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butErrorCancel.Location = New System.Drawing.Point(203, 0)
        Me.butErrorCancel.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.butErrorCancel.Name = "butErrorCancel"
        Me.butErrorCancel.Size = New System.Drawing.Size(198, 100)
        Me.butErrorCancel.TabIndex = 1
        Me.butErrorCancel.Text = "Cancel"
        Me.butErrorCancel.UseVisualStyleBackColor = True
        '
        'butErrorRetry
        '
        Me.butErrorRetry.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butErrorRetry.Location = New System.Drawing.Point(0, 0)
        Me.butErrorRetry.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.butErrorRetry.Name = "butErrorRetry"
        Me.butErrorRetry.Size = New System.Drawing.Size(197, 100)
        Me.butErrorRetry.TabIndex = 0
        Me.butErrorRetry.Text = "Retry"
        Me.butErrorRetry.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label4.Location = New System.Drawing.Point(0, 0)
        Me.Label4.Margin = New System.Windows.Forms.Padding(0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(401, 38)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Error creating ticket"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'mpcContainer
        '
        Me.mpcContainer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mpcContainer.BackColor = System.Drawing.Color.Transparent
        Me.mpcContainer.Controls.Add(Me.mppQr)
        Me.mpcContainer.Controls.Add(Me.mppAmount)
        Me.mpcContainer.Controls.Add(Me.mppComms)
        Me.mpcContainer.Controls.Add(Me.mppError)
        Me.mpcContainer.Location = New System.Drawing.Point(12, 12)
        Me.mpcContainer.Name = "mpcContainer"
        Me.mpcContainer.SelectedPage = Me.mppAmount
        Me.mpcContainer.Size = New System.Drawing.Size(401, 595)
        Me.mpcContainer.TabIndex = 5
        Me.mpcContainer.Text = "MultiPaneControl1"
        '
        'mppQr
        '
        Me.mppQr.Controls.Add(Me.qcdCode)
        Me.mppQr.Controls.Add(Me.Label3)
        Me.mppQr.Controls.Add(Me.TableLayoutPanel1)
        Me.mppQr.Controls.Add(Me.Label2)
        Me.mppQr.Name = "mppQr"
        Me.mppQr.Size = New System.Drawing.Size(401, 595)
        Me.mppQr.TabIndex = 1
        '
        'mppAmount
        '
        Me.mppAmount.Controls.Add(Me.kpKeypad)
        Me.mppAmount.Controls.Add(Me.txtAmount)
        Me.mppAmount.Controls.Add(Me.lblPrompt)
        Me.mppAmount.Controls.Add(Me.butAmountCancel)
        Me.mppAmount.Name = "mppAmount"
        Me.mppAmount.Size = New System.Drawing.Size(401, 595)
        Me.mppAmount.TabIndex = 0
        '
        'mppComms
        '
        Me.mppComms.Controls.Add(Me.TableLayoutPanel3)
        Me.mppComms.Controls.Add(Me.Label1)
        Me.mppComms.Name = "mppComms"
        Me.mppComms.Size = New System.Drawing.Size(401, 595)
        Me.mppComms.TabIndex = 2
        '
        'mppError
        '
        Me.mppError.Controls.Add(Me.lblErrorMessage)
        Me.mppError.Controls.Add(Me.Label4)
        Me.mppError.Controls.Add(Me.TableLayoutPanel2)
        Me.mppError.Name = "mppError"
        Me.mppError.Size = New System.Drawing.Size(401, 595)
        Me.mppError.TabIndex = 3
        '
        'frmPopupPaymentLoyaltyApp
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(425, 619)
        Me.ControlBox = False
        Me.Controls.Add(Me.mpcContainer)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPopupPaymentLoyaltyApp"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Payment"
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.mpcContainer.ResumeLayout(False)
        Me.mppQr.ResumeLayout(False)
        Me.mppAmount.ResumeLayout(False)
        Me.mppAmount.PerformLayout()
        Me.mppComms.ResumeLayout(False)
        Me.mppError.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents butAmountCancel As System.Windows.Forms.Button
    Friend WithEvents txtAmount As System.Windows.Forms.TextBox
    Friend WithEvents lblPrompt As System.Windows.Forms.Label
    Friend WithEvents kpKeypad As GalneVan.Keypad
    Friend WithEvents qcdCode As GalneVan.QrCodeDisplay
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents atmManager As GalneVan.ActiveTextboxManager
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents butQrCancel As System.Windows.Forms.Button
    Friend WithEvents butQrCheckCompleted As System.Windows.Forms.Button
    Friend WithEvents lblErrorMessage As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents butErrorCancel As System.Windows.Forms.Button
    Friend WithEvents butErrorRetry As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents LoadingAnimation1 As GalneVan.LoadingAnimation
    Friend WithEvents butPrint As System.Windows.Forms.Button
    Friend WithEvents cbShowCustomer As System.Windows.Forms.CheckBox
    Friend WithEvents mpcContainer As Valtatia.Controls.MultiPageContainer.MultiPage.MultiPaneControl
    Friend WithEvents mppAmount As Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage
    Friend WithEvents mppQr As Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage
    Friend WithEvents mppComms As Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage
    Friend WithEvents mppError As Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage
End Class

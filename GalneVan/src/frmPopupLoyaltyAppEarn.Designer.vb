<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPopupLoyaltyAppEarn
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPopupLoyaltyAppEarn))
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.LoadingAnimation1 = New LoadingAnimation()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.butClose = New System.Windows.Forms.Button()
        Me.cbShowCustomer = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.qcdCode = New QrCodeDisplay()
        Me.lblErrorMessage = New System.Windows.Forms.Label()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.butErrorCancel = New System.Windows.Forms.Button()
        Me.butErrorRetry = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.mpcContainer = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPaneControl()
        Me.mppQr = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage()
        Me.mppComms = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage()
        Me.mppError = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.mpcContainer.SuspendLayout()
        Me.mppQr.SuspendLayout()
        Me.mppComms.SuspendLayout()
        Me.mppError.SuspendLayout()
        Me.SuspendLayout()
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
        Me.TableLayoutPanel3.TabIndex = 2
        '
        'LoadingAnimation1
        '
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
        Me.TableLayoutPanel1.Controls.Add(Me.butClose, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.cbShowCustomer, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 495)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(401, 100)
        Me.TableLayoutPanel1.TabIndex = 12
        '
        'butClose
        '
        Me.butClose.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butClose.Location = New System.Drawing.Point(203, 3)
        Me.butClose.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.butClose.Name = "butClose"
        Me.butClose.Size = New System.Drawing.Size(198, 97)
        Me.butClose.TabIndex = 1
        Me.butClose.Text = "Close"
        Me.butClose.UseVisualStyleBackColor = True
        '
        'cbShowCustomer
        '
        Me.cbShowCustomer.Appearance = System.Windows.Forms.Appearance.Button
        Me.cbShowCustomer.AutoSize = True
        Me.cbShowCustomer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbShowCustomer.Location = New System.Drawing.Point(0, 3)
        Me.cbShowCustomer.Margin = New System.Windows.Forms.Padding(0, 3, 3, 0)
        Me.cbShowCustomer.Name = "cbShowCustomer"
        Me.cbShowCustomer.Size = New System.Drawing.Size(197, 97)
        Me.cbShowCustomer.TabIndex = 3
        Me.cbShowCustomer.Text = "Show Cust"
        Me.cbShowCustomer.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cbShowCustomer.UseVisualStyleBackColor = True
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
        'qcdCode
        '
        Me.qcdCode.Dock = System.Windows.Forms.DockStyle.Fill
        Me.qcdCode.Location = New System.Drawing.Point(0, 0)
        Me.qcdCode.Margin = New System.Windows.Forms.Padding(0)
        Me.qcdCode.Name = "qcdCode"
        Me.qcdCode.QrCodeData = ""
        Me.qcdCode.Size = New System.Drawing.Size(401, 595)
        Me.qcdCode.TabIndex = 1
        '
        'lblErrorMessage
        '
        Me.lblErrorMessage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblErrorMessage.Location = New System.Drawing.Point(0, 38)
        Me.lblErrorMessage.Margin = New System.Windows.Forms.Padding(0)
        Me.lblErrorMessage.Name = "lblErrorMessage"
        Me.lblErrorMessage.Size = New System.Drawing.Size(401, 557)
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
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 495)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(400, 100)
        Me.TableLayoutPanel2.TabIndex = 13
        '
        'butErrorCancel
        '
        Me.butErrorCancel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butErrorCancel.Location = New System.Drawing.Point(203, 0)
        Me.butErrorCancel.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.butErrorCancel.Name = "butErrorCancel"
        Me.butErrorCancel.Size = New System.Drawing.Size(197, 100)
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
        Me.mpcContainer.Controls.Add(Me.mppComms)
        Me.mpcContainer.Controls.Add(Me.mppError)
        Me.mpcContainer.Location = New System.Drawing.Point(12, 12)
        Me.mpcContainer.Name = "mpcContainer"
        Me.mpcContainer.SelectedPage = Me.mppQr
        Me.mpcContainer.Size = New System.Drawing.Size(401, 595)
        Me.mpcContainer.TabIndex = 4
        Me.mpcContainer.Text = "MultiPaneControl1"
        '
        'mppQr
        '
        Me.mppQr.Controls.Add(Me.TableLayoutPanel1)
        Me.mppQr.Controls.Add(Me.Label2)
        Me.mppQr.Controls.Add(Me.qcdCode)
        Me.mppQr.Name = "mppQr"
        Me.mppQr.Size = New System.Drawing.Size(401, 595)
        Me.mppQr.TabIndex = 0
        '
        'mppComms
        '
        Me.mppComms.Controls.Add(Me.TableLayoutPanel3)
        Me.mppComms.Controls.Add(Me.Label1)
        Me.mppComms.Name = "mppComms"
        Me.mppComms.Size = New System.Drawing.Size(401, 595)
        Me.mppComms.TabIndex = 1
        '
        'mppError
        '
        Me.mppError.Controls.Add(Me.TableLayoutPanel2)
        Me.mppError.Controls.Add(Me.lblErrorMessage)
        Me.mppError.Controls.Add(Me.Label4)
        Me.mppError.Name = "mppError"
        Me.mppError.Size = New System.Drawing.Size(401, 595)
        Me.mppError.TabIndex = 2
        '
        'frmPopupLoyaltyAppEarn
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
        Me.Name = "frmPopupLoyaltyAppEarn"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Earn points"
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.mpcContainer.ResumeLayout(False)
        Me.mppQr.ResumeLayout(False)
        Me.mppComms.ResumeLayout(False)
        Me.mppError.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LoadingAnimation1 As LoadingAnimation
    Friend WithEvents qcdCode As QrCodeDisplay
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents butClose As Button
    Friend WithEvents Label4 As Label
    Friend WithEvents lblErrorMessage As Label
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents butErrorCancel As Button
    Friend WithEvents butErrorRetry As Button
    Friend WithEvents TableLayoutPanel3 As TableLayoutPanel
    Friend WithEvents cbShowCustomer As CheckBox
    Friend WithEvents mpcContainer As Valtatia.Controls.MultiPageContainer.MultiPage.MultiPaneControl
    Friend WithEvents mppQr As Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage
    Friend WithEvents mppComms As Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage
    Friend WithEvents mppError As Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmPopupEberRedeem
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
        Me.mpcContainer = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPaneControl()
        Me.mppRewards = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage()
        Me.lblRewardsMember = New System.Windows.Forms.Label()
        Me.lstRewards = New System.Windows.Forms.ListBox()
        Me.tlpRewardsButtons = New System.Windows.Forms.TableLayoutPanel()
        Me.butRewardsRedeem = New System.Windows.Forms.Button()
        Me.butRewardsCancel = New System.Windows.Forms.Button()
        Me.mppComms = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage()
        Me.tlpCommsTicker = New System.Windows.Forms.TableLayoutPanel()
        Me.laCommsTicker = New GalneVan.LoadingAnimation()
        Me.lblCommsStatus = New System.Windows.Forms.Label()
        Me.mppError = New Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.butErrorRetry = New System.Windows.Forms.Button()
        Me.butErrorClose = New System.Windows.Forms.Button()
        Me.tlpError = New System.Windows.Forms.TableLayoutPanel()
        Me.pbError = New System.Windows.Forms.PictureBox()
        Me.lblErrorText = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.mpcContainer.SuspendLayout()
        Me.mppRewards.SuspendLayout()
        Me.tlpRewardsButtons.SuspendLayout()
        Me.mppComms.SuspendLayout()
        Me.tlpCommsTicker.SuspendLayout()
        Me.mppError.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.tlpError.SuspendLayout()
        CType(Me.pbError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'mpcContainer
        '
        Me.mpcContainer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.mpcContainer.BackColor = System.Drawing.Color.Transparent
        Me.mpcContainer.Controls.Add(Me.mppRewards)
        Me.mpcContainer.Controls.Add(Me.mppComms)
        Me.mpcContainer.Controls.Add(Me.mppError)
        Me.mpcContainer.Location = New System.Drawing.Point(12, 56)
        Me.mpcContainer.Name = "mpcContainer"
        Me.mpcContainer.SelectedPage = Me.mppComms
        Me.mpcContainer.Size = New System.Drawing.Size(400, 511)
        Me.mpcContainer.TabIndex = 1
        Me.mpcContainer.Text = "MultiPaneControl1"
        '
        'mppComms
        '
        Me.mppComms.Controls.Add(Me.tlpCommsTicker)
        Me.mppComms.Controls.Add(Me.lblCommsStatus)
        Me.mppComms.Name = "mppComms"
        Me.mppComms.Size = New System.Drawing.Size(400, 511)
        Me.mppComms.TabIndex = 1
        '
        'tlpCommsTicker
        '
        Me.tlpCommsTicker.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpCommsTicker.ColumnCount = 3
        Me.tlpCommsTicker.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpCommsTicker.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 256.0!))
        Me.tlpCommsTicker.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpCommsTicker.Controls.Add(Me.laCommsTicker, 1, 1)
        Me.tlpCommsTicker.Location = New System.Drawing.Point(0, 124)
        Me.tlpCommsTicker.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.tlpCommsTicker.Name = "tlpCommsTicker"
        Me.tlpCommsTicker.RowCount = 3
        Me.tlpCommsTicker.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpCommsTicker.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 256.0!))
        Me.tlpCommsTicker.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpCommsTicker.Size = New System.Drawing.Size(400, 387)
        Me.tlpCommsTicker.TabIndex = 2
        '
        'laCommsTicker
        '
        Me.laCommsTicker.Dock = System.Windows.Forms.DockStyle.Fill
        Me.laCommsTicker.Location = New System.Drawing.Point(75, 68)
        Me.laCommsTicker.Name = "laCommsTicker"
        Me.laCommsTicker.Size = New System.Drawing.Size(250, 250)
        Me.laCommsTicker.TabIndex = 0
        Me.laCommsTicker.Text = "LoadingAnimation1"
        '
        'lblCommsStatus
        '
        Me.lblCommsStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCommsStatus.Location = New System.Drawing.Point(0, 0)
        Me.lblCommsStatus.Margin = New System.Windows.Forms.Padding(0)
        Me.lblCommsStatus.Name = "lblCommsStatus"
        Me.lblCommsStatus.Size = New System.Drawing.Size(400, 121)
        Me.lblCommsStatus.TabIndex = 1
        Me.lblCommsStatus.Text = "Please wait..."
        Me.lblCommsStatus.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'mppError
        '
        Me.mppError.Controls.Add(Me.TableLayoutPanel1)
        Me.mppError.Controls.Add(Me.tlpError)
        Me.mppError.Controls.Add(Me.lblErrorText)
        Me.mppError.Name = "mppError"
        Me.mppError.Size = New System.Drawing.Size(400, 511)
        Me.mppError.TabIndex = 2
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.butErrorRetry, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.butErrorClose, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 445)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(400, 66)
        Me.TableLayoutPanel1.TabIndex = 7
        '
        'butErrorRetry
        '
        Me.butErrorRetry.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butErrorRetry.Location = New System.Drawing.Point(0, 0)
        Me.butErrorRetry.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.butErrorRetry.Name = "butErrorRetry"
        Me.butErrorRetry.Size = New System.Drawing.Size(197, 66)
        Me.butErrorRetry.TabIndex = 7
        Me.butErrorRetry.Text = "<< Retry"
        Me.butErrorRetry.UseVisualStyleBackColor = True
        '
        'butErrorClose
        '
        Me.butErrorClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butErrorClose.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butErrorClose.Location = New System.Drawing.Point(203, 0)
        Me.butErrorClose.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.butErrorClose.Name = "butErrorClose"
        Me.butErrorClose.Size = New System.Drawing.Size(197, 66)
        Me.butErrorClose.TabIndex = 6
        Me.butErrorClose.Text = "Close"
        Me.butErrorClose.UseVisualStyleBackColor = True
        '
        'tlpError
        '
        Me.tlpError.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpError.ColumnCount = 3
        Me.tlpError.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpError.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 128.0!))
        Me.tlpError.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpError.Controls.Add(Me.pbError, 1, 1)
        Me.tlpError.Location = New System.Drawing.Point(0, 121)
        Me.tlpError.Margin = New System.Windows.Forms.Padding(0)
        Me.tlpError.Name = "tlpError"
        Me.tlpError.RowCount = 3
        Me.tlpError.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpError.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 128.0!))
        Me.tlpError.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpError.Size = New System.Drawing.Size(400, 275)
        Me.tlpError.TabIndex = 4
        '
        'pbError
        '
        Me.pbError.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pbError.Image = My.Resources.Resources.TransactionFailed
        Me.pbError.Location = New System.Drawing.Point(136, 73)
        Me.pbError.Margin = New System.Windows.Forms.Padding(0)
        Me.pbError.Name = "pbError"
        Me.pbError.Size = New System.Drawing.Size(128, 128)
        Me.pbError.TabIndex = 3
        Me.pbError.TabStop = False
        '
        'lblErrorText
        '
        Me.lblErrorText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblErrorText.Location = New System.Drawing.Point(2, 0)
        Me.lblErrorText.Margin = New System.Windows.Forms.Padding(0)
        Me.lblErrorText.Name = "lblErrorText"
        Me.lblErrorText.Size = New System.Drawing.Size(398, 121)
        Me.lblErrorText.TabIndex = 2
        Me.lblErrorText.Text = "Something bad bappened..."
        Me.lblErrorText.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'mppRewards
        '
        Me.mppRewards.Controls.Add(Me.tlpRewardsButtons)
        Me.mppRewards.Controls.Add(Me.lstRewards)
        Me.mppRewards.Controls.Add(Me.lblRewardsMember)
        Me.mppRewards.Name = "mppRewards"
        Me.mppRewards.Size = New System.Drawing.Size(400, 511)
        Me.mppRewards.TabIndex = 0
        '
        'lblRewardsMember
        '
        Me.lblRewardsMember.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblRewardsMember.Location = New System.Drawing.Point(0, 0)
        Me.lblRewardsMember.Margin = New System.Windows.Forms.Padding(0)
        Me.lblRewardsMember.Name = "lblRewardsMember"
        Me.lblRewardsMember.Size = New System.Drawing.Size(400, 57)
        Me.lblRewardsMember.TabIndex = 0
        Me.lblRewardsMember.Text = "Choose a reward to redeem."
        Me.lblRewardsMember.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lstRewards
        '
        Me.lstRewards.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstRewards.FormattingEnabled = True
        Me.lstRewards.IntegralHeight = False
        Me.lstRewards.ItemHeight = 24
        Me.lstRewards.Location = New System.Drawing.Point(0, 60)
        Me.lstRewards.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.lstRewards.Name = "lstRewards"
        Me.lstRewards.Size = New System.Drawing.Size(400, 379)
        Me.lstRewards.TabIndex = 1
        '
        'tlpRewardsButtons
        '
        Me.tlpRewardsButtons.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpRewardsButtons.ColumnCount = 2
        Me.tlpRewardsButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpRewardsButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpRewardsButtons.Controls.Add(Me.butRewardsRedeem, 0, 0)
        Me.tlpRewardsButtons.Controls.Add(Me.butRewardsCancel, 1, 0)
        Me.tlpRewardsButtons.Location = New System.Drawing.Point(0, 445)
        Me.tlpRewardsButtons.Margin = New System.Windows.Forms.Padding(0)
        Me.tlpRewardsButtons.Name = "tlpRewardsButtons"
        Me.tlpRewardsButtons.RowCount = 1
        Me.tlpRewardsButtons.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpRewardsButtons.Size = New System.Drawing.Size(400, 66)
        Me.tlpRewardsButtons.TabIndex = 2
        '
        'butRewardsRedeem
        '
        Me.butRewardsRedeem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butRewardsRedeem.Location = New System.Drawing.Point(0, 0)
        Me.butRewardsRedeem.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.butRewardsRedeem.Name = "butRewardsRedeem"
        Me.butRewardsRedeem.Size = New System.Drawing.Size(197, 66)
        Me.butRewardsRedeem.TabIndex = 0
        Me.butRewardsRedeem.Text = "Redeem"
        Me.butRewardsRedeem.UseVisualStyleBackColor = True
        '
        'butRewardsCancel
        '
        Me.butRewardsCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butRewardsCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butRewardsCancel.Location = New System.Drawing.Point(203, 0)
        Me.butRewardsCancel.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.butRewardsCancel.Name = "butRewardsCancel"
        Me.butRewardsCancel.Size = New System.Drawing.Size(197, 66)
        Me.butRewardsCancel.TabIndex = 1
        Me.butRewardsCancel.Text = "Cancel"
        Me.butRewardsCancel.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(400, 47)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Eber Redeem Reward"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frmPopupEberRedeem
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(424, 583)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.mpcContainer)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPopupEberRedeem"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Eber Redeem Reward"
        Me.mpcContainer.ResumeLayout(False)
        Me.mppRewards.ResumeLayout(False)
        Me.tlpRewardsButtons.ResumeLayout(False)
        Me.mppComms.ResumeLayout(False)
        Me.tlpCommsTicker.ResumeLayout(False)
        Me.mppError.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.tlpError.ResumeLayout(False)
        CType(Me.pbError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents mppRewards As Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage
    Friend WithEvents lblRewardsMember As Label
    Friend WithEvents lstRewards As ListBox
    Friend WithEvents tlpRewardsButtons As TableLayoutPanel
    Friend WithEvents butRewardsRedeem As Button
    Friend WithEvents butRewardsCancel As Button
    Friend WithEvents mpcContainer As Valtatia.Controls.MultiPageContainer.MultiPage.MultiPaneControl
    Friend WithEvents Label2 As Label
    Friend WithEvents mppComms As Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage
    Friend WithEvents laCommsTicker As GalneVan.LoadingAnimation
    Friend WithEvents tlpCommsTicker As TableLayoutPanel
    Friend WithEvents lblCommsStatus As Label
    Friend WithEvents mppError As Valtatia.Controls.MultiPageContainer.MultiPage.MultiPanePage
    Friend WithEvents lblErrorText As Label
    Friend WithEvents pbError As PictureBox
    Friend WithEvents tlpError As TableLayoutPanel
    Friend WithEvents butErrorClose As Button
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents butErrorRetry As Button
End Class

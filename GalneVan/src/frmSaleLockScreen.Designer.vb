<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSaleLockScreen
    Inherits SaleFormBase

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
        Me.tlpCenter = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlLayout = New System.Windows.Forms.Panel()
        Me.lblLockInstruction = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.lblPasswordLabel = New System.Windows.Forms.Label()
        Me.butLogin = New System.Windows.Forms.Button()
        Me.txtUsername = New System.Windows.Forms.TextBox()
        Me.lblUsernameLabel = New System.Windows.Forms.Label()
        Me.kbInput = New GalneVan.Keyboard()
        Me.atmManager = New GalneVan.ActiveTextboxManager(Me.components)
        Me.tlpCenter.SuspendLayout()
        Me.pnlLayout.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlpCenter
        '
        Me.tlpCenter.ColumnCount = 3
        Me.tlpCenter.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpCenter.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpCenter.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpCenter.Controls.Add(Me.pnlLayout, 1, 1)
        Me.tlpCenter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpCenter.Location = New System.Drawing.Point(0, 0)
        Me.tlpCenter.Name = "tlpCenter"
        Me.tlpCenter.RowCount = 3
        Me.tlpCenter.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpCenter.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpCenter.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpCenter.Size = New System.Drawing.Size(1024, 272)
        Me.tlpCenter.TabIndex = 0
        '
        'pnlLayout
        '
        Me.pnlLayout.AutoSize = True
        Me.pnlLayout.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.pnlLayout.Controls.Add(Me.lblLockInstruction)
        Me.pnlLayout.Controls.Add(Me.lblStatus)
        Me.pnlLayout.Controls.Add(Me.txtPassword)
        Me.pnlLayout.Controls.Add(Me.lblPasswordLabel)
        Me.pnlLayout.Controls.Add(Me.butLogin)
        Me.pnlLayout.Controls.Add(Me.txtUsername)
        Me.pnlLayout.Controls.Add(Me.lblUsernameLabel)
        Me.pnlLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLayout.Location = New System.Drawing.Point(189, 72)
        Me.pnlLayout.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlLayout.Name = "pnlLayout"
        Me.pnlLayout.Size = New System.Drawing.Size(646, 128)
        Me.pnlLayout.TabIndex = 0
        '
        'lblLockInstruction
        '
        Me.lblLockInstruction.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLockInstruction.Location = New System.Drawing.Point(3, 3)
        Me.lblLockInstruction.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.lblLockInstruction.Name = "lblLockInstruction"
        Me.lblLockInstruction.Size = New System.Drawing.Size(640, 26)
        Me.lblLockInstruction.TabIndex = 2
        Me.lblLockInstruction.Text = "Log in to unlock this screen."
        Me.lblLockInstruction.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblStatus
        '
        Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.ForeColor = System.Drawing.Color.Red
        Me.lblStatus.Location = New System.Drawing.Point(3, 102)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(640, 26)
        Me.lblStatus.TabIndex = 8
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(180, 67)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(294, 29)
        Me.txtPassword.TabIndex = 6
        Me.txtPassword.UseSystemPasswordChar = True
        '
        'lblPasswordLabel
        '
        Me.lblPasswordLabel.AutoSize = True
        Me.lblPasswordLabel.Location = New System.Drawing.Point(70, 70)
        Me.lblPasswordLabel.Name = "lblPasswordLabel"
        Me.lblPasswordLabel.Size = New System.Drawing.Size(97, 24)
        Me.lblPasswordLabel.TabIndex = 5
        Me.lblPasswordLabel.Text = "Password:"
        '
        'butLogin
        '
        Me.butLogin.Location = New System.Drawing.Point(478, 32)
        Me.butLogin.Name = "butLogin"
        Me.butLogin.Size = New System.Drawing.Size(98, 62)
        Me.butLogin.TabIndex = 7
        Me.butLogin.Text = "Login"
        Me.butLogin.UseVisualStyleBackColor = True
        '
        'txtUsername
        '
        Me.txtUsername.Location = New System.Drawing.Point(180, 32)
        Me.txtUsername.Name = "txtUsername"
        Me.txtUsername.Size = New System.Drawing.Size(294, 29)
        Me.txtUsername.TabIndex = 4
        '
        'lblUsernameLabel
        '
        Me.lblUsernameLabel.AutoSize = True
        Me.lblUsernameLabel.Location = New System.Drawing.Point(70, 35)
        Me.lblUsernameLabel.Name = "lblUsernameLabel"
        Me.lblUsernameLabel.Size = New System.Drawing.Size(102, 24)
        Me.lblUsernameLabel.TabIndex = 3
        Me.lblUsernameLabel.Text = "Username:"
        '
        'kbInput
        '
        Me.kbInput.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.kbInput.EnableClear = False
        Me.kbInput.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.kbInput.Location = New System.Drawing.Point(0, 272)
        Me.kbInput.Margin = New System.Windows.Forms.Padding(0)
        Me.kbInput.Name = "kbInput"
        Me.kbInput.Size = New System.Drawing.Size(1024, 365)
        Me.kbInput.TabIndex = 9
        '
        'atmManager
        '
        Me.atmManager.KeyInputControl = Me.kbInput
        '
        'frmSaleLockScreen
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CanScreenLock = False
        Me.ClientSize = New System.Drawing.Size(1024, 637)
        Me.ControlBox = False
        Me.Controls.Add(Me.tlpCenter)
        Me.Controls.Add(Me.kbInput)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSaleLockScreen"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.ShowOperatorMenu = False
        Me.ShowShiftMenu = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Screen Locked"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.tlpCenter.ResumeLayout(False)
        Me.tlpCenter.PerformLayout()
        Me.pnlLayout.ResumeLayout(False)
        Me.pnlLayout.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tlpCenter As TableLayoutPanel
    Friend WithEvents pnlLayout As Panel
    Friend WithEvents lblStatus As Label
    Friend WithEvents kbInput As Keyboard
    Friend WithEvents txtPassword As TextBox
    Friend WithEvents lblPasswordLabel As Label
    Friend WithEvents butLogin As Button
    Friend WithEvents txtUsername As TextBox
    Friend WithEvents lblUsernameLabel As Label
    Friend WithEvents lblLockInstruction As Label
    Friend WithEvents atmManager As ActiveTextboxManager
End Class

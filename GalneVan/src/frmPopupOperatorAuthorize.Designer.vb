<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPopupOperatorAuthorize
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPopupOperatorAuthorize))
        Me.lblInstructions = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.butAccept = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.tlpContainer = New System.Windows.Forms.TableLayoutPanel()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.txtUsername = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.kbInput = New GalneVan.Keyboard()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.atmManager = New GalneVan.ActiveTextboxManager(Me.components)
        Me.tlpButtonContainer = New System.Windows.Forms.TableLayoutPanel()
        Me.tlpContainer.SuspendLayout()
        Me.tlpButtonContainer.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblInstructions
        '
        Me.lblInstructions.AutoSize = True
        Me.tlpContainer.SetColumnSpan(Me.lblInstructions, 2)
        Me.lblInstructions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblInstructions.Location = New System.Drawing.Point(3, 0)
        Me.lblInstructions.Name = "lblInstructions"
        Me.lblInstructions.Size = New System.Drawing.Size(984, 24)
        Me.lblInstructions.TabIndex = 0
        Me.lblInstructions.Text = "An operator with the ""{0}"" permission is required."
        '
        'txtPassword
        '
        Me.txtPassword.BackColor = System.Drawing.Color.White
        Me.txtPassword.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPassword.Location = New System.Drawing.Point(111, 62)
        Me.txtPassword.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(879, 29)
        Me.txtPassword.TabIndex = 4
        Me.txtPassword.UseSystemPasswordChar = True
        '
        'butAccept
        '
        Me.butAccept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butAccept.Location = New System.Drawing.Point(0, 0)
        Me.butAccept.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.butAccept.Name = "butAccept"
        Me.butAccept.Size = New System.Drawing.Size(492, 68)
        Me.butAccept.TabIndex = 1
        Me.butAccept.Text = "Accept"
        Me.butAccept.UseVisualStyleBackColor = True
        '
        'butCancel
        '
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butCancel.Location = New System.Drawing.Point(498, 0)
        Me.butCancel.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(492, 68)
        Me.butCancel.TabIndex = 2
        Me.butCancel.Text = "Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'tlpContainer
        '
        Me.tlpContainer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpContainer.ColumnCount = 2
        Me.tlpContainer.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpContainer.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpContainer.Controls.Add(Me.lblStatus, 0, 3)
        Me.tlpContainer.Controls.Add(Me.txtUsername, 1, 1)
        Me.tlpContainer.Controls.Add(Me.Label2, 0, 2)
        Me.tlpContainer.Controls.Add(Me.kbInput, 0, 4)
        Me.tlpContainer.Controls.Add(Me.Label1, 0, 1)
        Me.tlpContainer.Controls.Add(Me.lblInstructions, 0, 0)
        Me.tlpContainer.Controls.Add(Me.txtPassword, 1, 2)
        Me.tlpContainer.Controls.Add(Me.tlpButtonContainer, 0, 5)
        Me.tlpContainer.Location = New System.Drawing.Point(9, 9)
        Me.tlpContainer.Margin = New System.Windows.Forms.Padding(0)
        Me.tlpContainer.Name = "tlpContainer"
        Me.tlpContainer.RowCount = 6
        Me.tlpContainer.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpContainer.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpContainer.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpContainer.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpContainer.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 83.33334!))
        Me.tlpContainer.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.tlpContainer.Size = New System.Drawing.Size(990, 532)
        Me.tlpContainer.TabIndex = 0
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.tlpContainer.SetColumnSpan(Me.lblStatus, 2)
        Me.lblStatus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.ForeColor = System.Drawing.Color.Red
        Me.lblStatus.Location = New System.Drawing.Point(3, 97)
        Me.lblStatus.Margin = New System.Windows.Forms.Padding(3)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(984, 25)
        Me.lblStatus.TabIndex = 5
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txtUsername
        '
        Me.txtUsername.BackColor = System.Drawing.Color.White
        Me.txtUsername.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtUsername.Location = New System.Drawing.Point(111, 27)
        Me.txtUsername.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.txtUsername.Name = "txtUsername"
        Me.txtUsername.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtUsername.Size = New System.Drawing.Size(879, 29)
        Me.txtUsername.TabIndex = 2
        Me.txtUsername.UseSystemPasswordChar = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 65)
        Me.Label2.Margin = New System.Windows.Forms.Padding(3, 6, 3, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(97, 24)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Password:"
        '
        'kbInput
        '
        Me.tlpContainer.SetColumnSpan(Me.kbInput, 2)
        Me.kbInput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.kbInput.EnableClear = False
        Me.kbInput.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.kbInput.Location = New System.Drawing.Point(0, 128)
        Me.kbInput.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.kbInput.Name = "kbInput"
        Me.kbInput.Size = New System.Drawing.Size(990, 333)
        Me.kbInput.TabIndex = 6
        Me.kbInput.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 30)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3, 6, 3, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(102, 24)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Username:"
        '
        'atmManager
        '
        Me.atmManager.ErrorTextboxColor = System.Drawing.Color.White
        Me.atmManager.KeyInputControl = Me.kbInput
        '
        'tlpButtonContainer
        '
        Me.tlpButtonContainer.ColumnCount = 2
        Me.tlpContainer.SetColumnSpan(Me.tlpButtonContainer, 2)
        Me.tlpButtonContainer.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpButtonContainer.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpButtonContainer.Controls.Add(Me.butCancel, 1, 0)
        Me.tlpButtonContainer.Controls.Add(Me.butAccept, 0, 0)
        Me.tlpButtonContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpButtonContainer.Location = New System.Drawing.Point(0, 464)
        Me.tlpButtonContainer.Margin = New System.Windows.Forms.Padding(0)
        Me.tlpButtonContainer.Name = "tlpButtonContainer"
        Me.tlpButtonContainer.RowCount = 1
        Me.tlpButtonContainer.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpButtonContainer.Size = New System.Drawing.Size(990, 68)
        Me.tlpButtonContainer.TabIndex = 7
        '
        'frmPopupOperatorAuthorize
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1008, 550)
        Me.ControlBox = False
        Me.Controls.Add(Me.tlpContainer)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPopupOperatorAuthorize"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Authorization Required"
        Me.tlpContainer.ResumeLayout(False)
        Me.tlpContainer.PerformLayout()
        Me.tlpButtonContainer.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents lblInstructions As System.Windows.Forms.Label
    Private WithEvents txtPassword As System.Windows.Forms.TextBox
    Private WithEvents kbInput As GalneVan.Keyboard
    Private WithEvents butAccept As System.Windows.Forms.Button
    Private WithEvents butCancel As System.Windows.Forms.Button
    Private WithEvents atmManager As GalneVan.ActiveTextboxManager
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Private WithEvents txtUsername As System.Windows.Forms.TextBox
    Private WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tlpContainer As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tlpButtonContainer As System.Windows.Forms.TableLayoutPanel
End Class

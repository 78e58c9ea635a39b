<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DatabaseConnectionEditor
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.lblServer = New System.Windows.Forms.Label()
        Me.cmbServer = New System.Windows.Forms.ComboBox()
        Me.rbAuthWindows = New System.Windows.Forms.RadioButton()
        Me.rbAuthSqlServer = New System.Windows.Forms.RadioButton()
        Me.lblUsername = New System.Windows.Forms.Label()
        Me.txtUsername = New System.Windows.Forms.TextBox()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.lblDatabase = New System.Windows.Forms.Label()
        Me.cmbDatabase = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'lblServer
        '
        Me.lblServer.AutoSize = True
        Me.lblServer.Location = New System.Drawing.Point(0, 6)
        Me.lblServer.Name = "lblServer"
        Me.lblServer.Text = "Server:"
        '
        'cmbServer
        '
        Me.cmbServer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbServer.Location = New System.Drawing.Point(90, 3)
        Me.cmbServer.Name = "cmbServer"
        Me.cmbServer.Size = New System.Drawing.Size(278, 21)
        Me.cmbServer.TabIndex = 0
        '
        'rbAuthWindows
        '
        Me.rbAuthWindows.AutoSize = True
        Me.rbAuthWindows.Checked = True
        Me.rbAuthWindows.Location = New System.Drawing.Point(0, 31)
        Me.rbAuthWindows.Name = "rbAuthWindows"
        Me.rbAuthWindows.TabIndex = 1
        Me.rbAuthWindows.TabStop = True
        Me.rbAuthWindows.Text = "Windows Authentication"
        '
        'rbAuthSqlServer
        '
        Me.rbAuthSqlServer.AutoSize = True
        Me.rbAuthSqlServer.Location = New System.Drawing.Point(184, 31)
        Me.rbAuthSqlServer.Name = "rbAuthSqlServer"
        Me.rbAuthSqlServer.TabIndex = 2
        Me.rbAuthSqlServer.Text = "SQL Server Authentication"
        '
        'lblUsername
        '
        Me.lblUsername.AutoSize = True
        Me.lblUsername.Location = New System.Drawing.Point(0, 60)
        Me.lblUsername.Name = "lblUsername"
        Me.lblUsername.Text = "Username:"
        '
        'txtUsername
        '
        Me.txtUsername.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUsername.Enabled = False
        Me.txtUsername.Location = New System.Drawing.Point(90, 57)
        Me.txtUsername.Name = "txtUsername"
        Me.txtUsername.Size = New System.Drawing.Size(278, 20)
        Me.txtUsername.TabIndex = 3
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Location = New System.Drawing.Point(0, 87)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Text = "Password:"
        '
        'txtPassword
        '
        Me.txtPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPassword.Enabled = False
        Me.txtPassword.Location = New System.Drawing.Point(90, 84)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Size = New System.Drawing.Size(278, 20)
        Me.txtPassword.TabIndex = 4
        Me.txtPassword.UseSystemPasswordChar = True
        '
        'lblDatabase
        '
        Me.lblDatabase.AutoSize = True
        Me.lblDatabase.Location = New System.Drawing.Point(0, 114)
        Me.lblDatabase.Name = "lblDatabase"
        Me.lblDatabase.Text = "Database:"
        '
        'cmbDatabase
        '
        Me.cmbDatabase.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbDatabase.Location = New System.Drawing.Point(90, 111)
        Me.cmbDatabase.Name = "cmbDatabase"
        Me.cmbDatabase.Size = New System.Drawing.Size(278, 21)
        Me.cmbDatabase.TabIndex = 5
        '
        'DatabaseConnectionEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblServer)
        Me.Controls.Add(Me.cmbServer)
        Me.Controls.Add(Me.rbAuthWindows)
        Me.Controls.Add(Me.rbAuthSqlServer)
        Me.Controls.Add(Me.lblUsername)
        Me.Controls.Add(Me.txtUsername)
        Me.Controls.Add(Me.lblPassword)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.lblDatabase)
        Me.Controls.Add(Me.cmbDatabase)
        Me.Name = "DatabaseConnectionEditor"
        Me.Size = New System.Drawing.Size(368, 148)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents lblServer As System.Windows.Forms.Label
    Private WithEvents cmbServer As System.Windows.Forms.ComboBox
    Private WithEvents rbAuthWindows As System.Windows.Forms.RadioButton
    Private WithEvents rbAuthSqlServer As System.Windows.Forms.RadioButton
    Private WithEvents lblUsername As System.Windows.Forms.Label
    Private WithEvents txtUsername As System.Windows.Forms.TextBox
    Private WithEvents lblPassword As System.Windows.Forms.Label
    Private WithEvents txtPassword As System.Windows.Forms.TextBox
    Private WithEvents lblDatabase As System.Windows.Forms.Label
    Private WithEvents cmbDatabase As System.Windows.Forms.ComboBox
End Class

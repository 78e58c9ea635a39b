<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfigDatabase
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfigDatabase))
        Me.butDatabaseTest = New System.Windows.Forms.Button()
        Me.lblDatabaseServerLabel = New System.Windows.Forms.Label()
        Me.txtDatabasePassword = New System.Windows.Forms.TextBox()
        Me.txtDatabaseUsername = New System.Windows.Forms.TextBox()
        Me.lblDatabaseDatastoreLabel = New System.Windows.Forms.Label()
        Me.cmbDatabaseDatastore = New System.Windows.Forms.ComboBox()
        Me.lblDatabaseUsernameLabel = New System.Windows.Forms.Label()
        Me.lblDatabasePasswordLabel = New System.Windows.Forms.Label()
        Me.butOK = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.txtDatabaseServer = New System.Windows.Forms.TextBox()
        Me.rbAuthWindows = New System.Windows.Forms.RadioButton()
        Me.rbAuthSqlServer = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        'butDatabaseTest
        '
        Me.butDatabaseTest.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.butDatabaseTest.Location = New System.Drawing.Point(12, 239)
        Me.butDatabaseTest.Name = "butDatabaseTest"
        Me.butDatabaseTest.Size = New System.Drawing.Size(138, 40)
        Me.butDatabaseTest.TabIndex = 10
        Me.butDatabaseTest.Text = "&Test"
        Me.butDatabaseTest.UseVisualStyleBackColor = True
        '
        'lblDatabaseServerLabel
        '
        Me.lblDatabaseServerLabel.AutoSize = True
        Me.lblDatabaseServerLabel.Location = New System.Drawing.Point(12, 15)
        Me.lblDatabaseServerLabel.Name = "lblDatabaseServerLabel"
        Me.lblDatabaseServerLabel.Size = New System.Drawing.Size(70, 24)
        Me.lblDatabaseServerLabel.TabIndex = 0
        Me.lblDatabaseServerLabel.Text = "Server:"
        '
        'txtDatabasePassword
        '
        Me.txtDatabasePassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDatabasePassword.Location = New System.Drawing.Point(151, 150)
        Me.txtDatabasePassword.Name = "txtDatabasePassword"
        Me.txtDatabasePassword.Size = New System.Drawing.Size(349, 29)
        Me.txtDatabasePassword.TabIndex = 7
        Me.txtDatabasePassword.UseSystemPasswordChar = True
        '
        'txtDatabaseUsername
        '
        Me.txtDatabaseUsername.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDatabaseUsername.Location = New System.Drawing.Point(151, 115)
        Me.txtDatabaseUsername.Name = "txtDatabaseUsername"
        Me.txtDatabaseUsername.Size = New System.Drawing.Size(349, 29)
        Me.txtDatabaseUsername.TabIndex = 5
        '
        'lblDatabaseDatastoreLabel
        '
        Me.lblDatabaseDatastoreLabel.AutoSize = True
        Me.lblDatabaseDatastoreLabel.Location = New System.Drawing.Point(12, 200)
        Me.lblDatabaseDatastoreLabel.Name = "lblDatabaseDatastoreLabel"
        Me.lblDatabaseDatastoreLabel.Size = New System.Drawing.Size(93, 24)
        Me.lblDatabaseDatastoreLabel.TabIndex = 8
        Me.lblDatabaseDatastoreLabel.Text = "Datastore:"
        '
        'cmbDatabaseDatastore
        '
        Me.cmbDatabaseDatastore.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbDatabaseDatastore.FormattingEnabled = True
        Me.cmbDatabaseDatastore.Location = New System.Drawing.Point(120, 197)
        Me.cmbDatabaseDatastore.Name = "cmbDatabaseDatastore"
        Me.cmbDatabaseDatastore.Size = New System.Drawing.Size(380, 32)
        Me.cmbDatabaseDatastore.TabIndex = 9
        '
        'lblDatabaseUsernameLabel
        '
        Me.lblDatabaseUsernameLabel.AutoSize = True
        Me.lblDatabaseUsernameLabel.Location = New System.Drawing.Point(43, 118)
        Me.lblDatabaseUsernameLabel.Name = "lblDatabaseUsernameLabel"
        Me.lblDatabaseUsernameLabel.Size = New System.Drawing.Size(102, 24)
        Me.lblDatabaseUsernameLabel.TabIndex = 4
        Me.lblDatabaseUsernameLabel.Text = "Username:"
        '
        'lblDatabasePasswordLabel
        '
        Me.lblDatabasePasswordLabel.AutoSize = True
        Me.lblDatabasePasswordLabel.Location = New System.Drawing.Point(43, 153)
        Me.lblDatabasePasswordLabel.Name = "lblDatabasePasswordLabel"
        Me.lblDatabasePasswordLabel.Size = New System.Drawing.Size(97, 24)
        Me.lblDatabasePasswordLabel.TabIndex = 6
        Me.lblDatabasePasswordLabel.Text = "Password:"
        '
        'butOK
        '
        Me.butOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butOK.Location = New System.Drawing.Point(218, 239)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(138, 40)
        Me.butOK.TabIndex = 11
        Me.butOK.Text = "&OK"
        Me.butOK.UseVisualStyleBackColor = True
        '
        'butCancel
        '
        Me.butCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Location = New System.Drawing.Point(362, 239)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(138, 40)
        Me.butCancel.TabIndex = 12
        Me.butCancel.Text = "&Cancel"
        Me.butCancel.UseVisualStyleBackColor = True
        '
        'txtDatabaseServer
        '
        Me.txtDatabaseServer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDatabaseServer.Location = New System.Drawing.Point(120, 12)
        Me.txtDatabaseServer.Name = "txtDatabaseServer"
        Me.txtDatabaseServer.Size = New System.Drawing.Size(380, 29)
        Me.txtDatabaseServer.TabIndex = 1
        '
        'rbAuthWindows
        '
        Me.rbAuthWindows.AutoSize = True
        Me.rbAuthWindows.Location = New System.Drawing.Point(12, 47)
        Me.rbAuthWindows.Name = "rbAuthWindows"
        Me.rbAuthWindows.Size = New System.Drawing.Size(268, 28)
        Me.rbAuthWindows.TabIndex = 2
        Me.rbAuthWindows.TabStop = True
        Me.rbAuthWindows.Text = "Use Windows Authentication"
        Me.rbAuthWindows.UseVisualStyleBackColor = True
        '
        'rbAuthSqlServer
        '
        Me.rbAuthSqlServer.AutoSize = True
        Me.rbAuthSqlServer.Location = New System.Drawing.Point(12, 81)
        Me.rbAuthSqlServer.Name = "rbAuthSqlServer"
        Me.rbAuthSqlServer.Size = New System.Drawing.Size(287, 28)
        Me.rbAuthSqlServer.TabIndex = 3
        Me.rbAuthSqlServer.TabStop = True
        Me.rbAuthSqlServer.Text = "Use SQL Server Authentication"
        Me.rbAuthSqlServer.UseVisualStyleBackColor = True
        '
        'frmConfigDatabase
        '
        Me.AcceptButton = Me.butOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.butCancel
        Me.ClientSize = New System.Drawing.Size(512, 291)
        Me.Controls.Add(Me.rbAuthSqlServer)
        Me.Controls.Add(Me.rbAuthWindows)
        Me.Controls.Add(Me.txtDatabaseServer)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butOK)
        Me.Controls.Add(Me.lblDatabaseServerLabel)
        Me.Controls.Add(Me.lblDatabasePasswordLabel)
        Me.Controls.Add(Me.lblDatabaseUsernameLabel)
        Me.Controls.Add(Me.butDatabaseTest)
        Me.Controls.Add(Me.cmbDatabaseDatastore)
        Me.Controls.Add(Me.lblDatabaseDatastoreLabel)
        Me.Controls.Add(Me.txtDatabasePassword)
        Me.Controls.Add(Me.txtDatabaseUsername)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfigDatabase"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Database Configuration"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents butDatabaseTest As System.Windows.Forms.Button
    Friend WithEvents lblDatabaseServerLabel As System.Windows.Forms.Label
    Friend WithEvents txtDatabasePassword As System.Windows.Forms.TextBox
    Friend WithEvents txtDatabaseUsername As System.Windows.Forms.TextBox
    Friend WithEvents lblDatabaseDatastoreLabel As System.Windows.Forms.Label
    Friend WithEvents cmbDatabaseDatastore As System.Windows.Forms.ComboBox
    Friend WithEvents lblDatabaseUsernameLabel As System.Windows.Forms.Label
    Friend WithEvents lblDatabasePasswordLabel As System.Windows.Forms.Label
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents txtDatabaseServer As System.Windows.Forms.TextBox
    Friend WithEvents rbAuthWindows As System.Windows.Forms.RadioButton
    Friend WithEvents rbAuthSqlServer As System.Windows.Forms.RadioButton
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmEftposPowerFail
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
	Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        lblStatus = New Label()
        timTimer = New Timer(components)
        butCancel = New Button()
        TableLayoutPanel1 = New TableLayoutPanel()
        Label1 = New Label()
        butStart = New Button()
        TableLayoutPanel1.SuspendLayout()
        SuspendLayout()
        ' 
        ' lblStatus
        ' 
        TableLayoutPanel1.SetColumnSpan(lblStatus, 3)
        lblStatus.Dock = DockStyle.Fill
        lblStatus.Location = New Point(3, 50)
        lblStatus.Name = "lblStatus"
        lblStatus.Size = New Size(501, 78)
        lblStatus.TabIndex = 6
        lblStatus.Text = "Press ""Start"" to begin."
        lblStatus.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' timTimer
        ' 
        timTimer.Enabled = True
        timTimer.Interval = 1
        ' 
        ' butCancel
        ' 
        butCancel.Location = New Point(311, 128)
        butCancel.Margin = New Padding(0)
        butCancel.Name = "butCancel"
        butCancel.Size = New Size(196, 100)
        butCancel.TabIndex = 15
        butCancel.Text = "&Cancel"
        butCancel.UseVisualStyleBackColor = True
        ' 
        ' TableLayoutPanel1
        ' 
        TableLayoutPanel1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        TableLayoutPanel1.ColumnCount = 3
        TableLayoutPanel1.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 196F))
        TableLayoutPanel1.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100F))
        TableLayoutPanel1.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 196F))
        TableLayoutPanel1.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 20F))
        TableLayoutPanel1.Controls.Add(Label1, 0, 0)
        TableLayoutPanel1.Controls.Add(lblStatus, 0, 1)
        TableLayoutPanel1.Controls.Add(butCancel, 2, 2)
        TableLayoutPanel1.Controls.Add(butStart, 0, 2)
        TableLayoutPanel1.Location = New Point(12, 12)
        TableLayoutPanel1.Name = "TableLayoutPanel1"
        TableLayoutPanel1.RowCount = 3
        TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Absolute, 50F))
        TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Percent, 100F))
        TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Absolute, 100F))
        TableLayoutPanel1.Size = New Size(507, 228)
        TableLayoutPanel1.TabIndex = 16
        ' 
        ' Label1
        ' 
        TableLayoutPanel1.SetColumnSpan(Label1, 3)
        Label1.Dock = DockStyle.Fill
        Label1.Location = New Point(3, 0)
        Label1.Name = "Label1"
        Label1.Size = New Size(501, 50)
        Label1.TabIndex = 16
        Label1.Text = "POS system unexpecedly shut down during an EFTPOS transaction. Last transaction must be checked."
        Label1.TextAlign = ContentAlignment.TopCenter
        ' 
        ' butStart
        ' 
        butStart.Dock = DockStyle.Fill
        butStart.Location = New Point(0, 128)
        butStart.Margin = New Padding(0)
        butStart.Name = "butStart"
        butStart.Size = New Size(196, 100)
        butStart.TabIndex = 17
        butStart.Text = "&Start"
        butStart.UseVisualStyleBackColor = True
        ' 
        ' frmEftposPowerFail
        ' 
        AutoScaleMode = AutoScaleMode.None
        ClientSize = New Size(531, 252)
        ControlBox = False
        Controls.Add(TableLayoutPanel1)
        Font = New Font("Microsoft Sans Serif", 14.25F)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        Name = "frmEftposPowerFail"
        StartPosition = FormStartPosition.CenterParent
        Text = "EFTPOS"
        TopMost = True
        TableLayoutPanel1.ResumeLayout(False)
        ResumeLayout(False)
    End Sub
	Private WithEvents lblStatus As System.Windows.Forms.Label
	Friend WithEvents timTimer As System.Windows.Forms.Timer
	Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
	Private WithEvents butCancel As System.Windows.Forms.Button
	Private WithEvents Label1 As System.Windows.Forms.Label
	Private WithEvents butStart As System.Windows.Forms.Button
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmPrintExercise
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
		Me.butStartStop = New System.Windows.Forms.Button()
		Me.lstLog = New System.Windows.Forms.ListBox()
		Me.bwTest = New System.ComponentModel.BackgroundWorker()
		Me.SuspendLayout()
		'
		'butStartStop
		'
		Me.butStartStop.Location = New System.Drawing.Point(12, 12)
		Me.butStartStop.Name = "butStartStop"
		Me.butStartStop.Size = New System.Drawing.Size(75, 23)
		Me.butStartStop.TabIndex = 0
		Me.butStartStop.Text = "&Start"
		Me.butStartStop.UseVisualStyleBackColor = True
		'
		'lstLog
		'
		Me.lstLog.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.lstLog.FormattingEnabled = True
		Me.lstLog.IntegralHeight = False
		Me.lstLog.Location = New System.Drawing.Point(12, 41)
		Me.lstLog.Name = "lstLog"
		Me.lstLog.Size = New System.Drawing.Size(776, 397)
		Me.lstLog.TabIndex = 1
		'
		'bwTest
		'
		Me.bwTest.WorkerReportsProgress = True
		Me.bwTest.WorkerSupportsCancellation = True
		'
		'frmPrintExercise
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(800, 450)
		Me.Controls.Add(Me.lstLog)
		Me.Controls.Add(Me.butStartStop)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmPrintExercise"
		Me.Text = "Print Exercise"
		Me.ResumeLayout(False)

	End Sub
    Friend WithEvents butStartStop As System.Windows.Forms.Button
    Friend WithEvents lstLog As System.Windows.Forms.ListBox
    Private WithEvents bwTest As System.ComponentModel.BackgroundWorker
End Class

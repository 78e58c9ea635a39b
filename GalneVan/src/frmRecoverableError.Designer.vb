<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRecoverableError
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
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lblCaption = New System.Windows.Forms.Label()
        Me.butContinue = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblErrorTypeLabel = New System.Windows.Forms.Label()
        Me.lblErrorType = New System.Windows.Forms.Label()
        Me.lblErrorMessageLabel = New System.Windows.Forms.Label()
        Me.lblErrorMessage = New System.Windows.Forms.Label()
        Me.butDebugInfo = New System.Windows.Forms.Button()
        Me.lblErrorLogged = New System.Windows.Forms.Label()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.WarningIcon
        Me.PictureBox1.Location = New System.Drawing.Point(12, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'lblCaption
        '
        Me.lblCaption.AutoSize = True
        Me.lblCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCaption.Location = New System.Drawing.Point(50, 12)
        Me.lblCaption.Name = "lblCaption"
        Me.lblCaption.Size = New System.Drawing.Size(502, 24)
        Me.lblCaption.TabIndex = 1
        Me.lblCaption.Text = "Oops! The Point of Sale application has run into a problem."
        '
        'butContinue
        '
        Me.butContinue.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butContinue.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butContinue.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butContinue.Location = New System.Drawing.Point(427, 159)
        Me.butContinue.Name = "butContinue"
        Me.butContinue.Size = New System.Drawing.Size(130, 58)
        Me.butContinue.TabIndex = 2
        Me.butContinue.Text = "&Continue"
        Me.butContinue.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 47)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(487, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "We're sorry, but there was an error in the Point of Sale application, but we were" & _
    " able to recover from it."
        '
        'lblErrorTypeLabel
        '
        Me.lblErrorTypeLabel.AutoSize = True
        Me.lblErrorTypeLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblErrorTypeLabel.Location = New System.Drawing.Point(12, 71)
        Me.lblErrorTypeLabel.Margin = New System.Windows.Forms.Padding(3, 11, 3, 0)
        Me.lblErrorTypeLabel.Name = "lblErrorTypeLabel"
        Me.lblErrorTypeLabel.Size = New System.Drawing.Size(66, 13)
        Me.lblErrorTypeLabel.TabIndex = 4
        Me.lblErrorTypeLabel.Text = "Error type:"
        '
        'lblErrorType
        '
        Me.lblErrorType.AutoSize = True
        Me.lblErrorType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblErrorType.Location = New System.Drawing.Point(109, 71)
        Me.lblErrorType.Margin = New System.Windows.Forms.Padding(3, 11, 3, 0)
        Me.lblErrorType.Name = "lblErrorType"
        Me.lblErrorType.Size = New System.Drawing.Size(101, 13)
        Me.lblErrorType.TabIndex = 5
        Me.lblErrorType.Text = "<ERROR TYPE>"
        '
        'lblErrorMessageLabel
        '
        Me.lblErrorMessageLabel.AutoSize = True
        Me.lblErrorMessageLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblErrorMessageLabel.Location = New System.Drawing.Point(12, 87)
        Me.lblErrorMessageLabel.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.lblErrorMessageLabel.Name = "lblErrorMessageLabel"
        Me.lblErrorMessageLabel.Size = New System.Drawing.Size(91, 13)
        Me.lblErrorMessageLabel.TabIndex = 6
        Me.lblErrorMessageLabel.Text = "Error message:"
        '
        'lblErrorMessage
        '
        Me.lblErrorMessage.AutoSize = True
        Me.lblErrorMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblErrorMessage.Location = New System.Drawing.Point(109, 87)
        Me.lblErrorMessage.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.lblErrorMessage.Name = "lblErrorMessage"
        Me.lblErrorMessage.Size = New System.Drawing.Size(128, 13)
        Me.lblErrorMessage.TabIndex = 7
        Me.lblErrorMessage.Text = "<ERROR MESSAGE>"
        '
        'butDebugInfo
        '
        Me.butDebugInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.butDebugInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butDebugInfo.Location = New System.Drawing.Point(12, 159)
        Me.butDebugInfo.Name = "butDebugInfo"
        Me.butDebugInfo.Size = New System.Drawing.Size(130, 58)
        Me.butDebugInfo.TabIndex = 8
        Me.butDebugInfo.Text = "&Debug Info"
        Me.butDebugInfo.UseVisualStyleBackColor = True
        '
        'lblErrorLogged
        '
        Me.lblErrorLogged.AutoSize = True
        Me.lblErrorLogged.Location = New System.Drawing.Point(12, 111)
        Me.lblErrorLogged.Margin = New System.Windows.Forms.Padding(3, 11, 3, 0)
        Me.lblErrorLogged.Name = "lblErrorLogged"
        Me.lblErrorLogged.Size = New System.Drawing.Size(293, 39)
        Me.lblErrorLogged.TabIndex = 9
        Me.lblErrorLogged.Text = "This problem has been recorded in the application's error log." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Plea" & _
    "se tap ""Continue"", to resume."
        '
        'frmRecoverableError
        '
        Me.AcceptButton = Me.butContinue
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.butContinue
        Me.ClientSize = New System.Drawing.Size(569, 229)
        Me.Controls.Add(Me.lblErrorLogged)
        Me.Controls.Add(Me.butDebugInfo)
        Me.Controls.Add(Me.lblErrorMessage)
        Me.Controls.Add(Me.lblErrorMessageLabel)
        Me.Controls.Add(Me.lblErrorType)
        Me.Controls.Add(Me.lblErrorTypeLabel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.butContinue)
        Me.Controls.Add(Me.lblCaption)
        Me.Controls.Add(Me.PictureBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRecoverableError"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Error"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Private WithEvents lblCaption As System.Windows.Forms.Label
    Private WithEvents butContinue As System.Windows.Forms.Button
    Private WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents lblErrorTypeLabel As System.Windows.Forms.Label
    Private WithEvents lblErrorType As System.Windows.Forms.Label
    Private WithEvents lblErrorMessageLabel As System.Windows.Forms.Label
    Private WithEvents lblErrorMessage As System.Windows.Forms.Label
    Private WithEvents butDebugInfo As System.Windows.Forms.Button
    Private WithEvents lblErrorLogged As System.Windows.Forms.Label
End Class

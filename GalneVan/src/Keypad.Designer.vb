<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Keypad
    Inherits KeyInputBase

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
        Me.tlpLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.butPickAmount00 = New System.Windows.Forms.Button()
        Me.butPickAmount0 = New System.Windows.Forms.Button()
        Me.butPickAmountEnter = New System.Windows.Forms.Button()
        Me.butPickAmountBack = New System.Windows.Forms.Button()
        Me.butPickAmountClear = New System.Windows.Forms.Button()
        Me.butPickAmount1 = New System.Windows.Forms.Button()
        Me.butPickAmount2 = New System.Windows.Forms.Button()
        Me.butPickAmount9 = New System.Windows.Forms.Button()
        Me.butPickAmount3 = New System.Windows.Forms.Button()
        Me.butPickAmount8 = New System.Windows.Forms.Button()
        Me.butPickAmount4 = New System.Windows.Forms.Button()
        Me.butPickAmount7 = New System.Windows.Forms.Button()
        Me.butPickAmount5 = New System.Windows.Forms.Button()
        Me.butPickAmount6 = New System.Windows.Forms.Button()
        Me.butPickAmountDecimal = New System.Windows.Forms.Button()
        Me.tlpLayout.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlpLayout
        '
        Me.tlpLayout.ColumnCount = 4
        Me.tlpLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpLayout.Controls.Add(Me.butPickAmount00, 1, 5)
        Me.tlpLayout.Controls.Add(Me.butPickAmount0, 0, 5)
        Me.tlpLayout.Controls.Add(Me.butPickAmountEnter, 3, 4)
        Me.tlpLayout.Controls.Add(Me.butPickAmountBack, 3, 2)
        Me.tlpLayout.Controls.Add(Me.butPickAmountClear, 3, 3)
        Me.tlpLayout.Controls.Add(Me.butPickAmount1, 0, 2)
        Me.tlpLayout.Controls.Add(Me.butPickAmount2, 1, 2)
        Me.tlpLayout.Controls.Add(Me.butPickAmount9, 2, 4)
        Me.tlpLayout.Controls.Add(Me.butPickAmount3, 2, 2)
        Me.tlpLayout.Controls.Add(Me.butPickAmount8, 1, 4)
        Me.tlpLayout.Controls.Add(Me.butPickAmount4, 0, 3)
        Me.tlpLayout.Controls.Add(Me.butPickAmount7, 0, 4)
        Me.tlpLayout.Controls.Add(Me.butPickAmount5, 1, 3)
        Me.tlpLayout.Controls.Add(Me.butPickAmount6, 2, 3)
        Me.tlpLayout.Controls.Add(Me.butPickAmountDecimal, 2, 5)
        Me.tlpLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpLayout.Location = New System.Drawing.Point(0, 0)
        Me.tlpLayout.Name = "tlpLayout"
        Me.tlpLayout.RowCount = 6
        Me.tlpLayout.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpLayout.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpLayout.Size = New System.Drawing.Size(400, 400)
        Me.tlpLayout.TabIndex = 18
        '
        'butPickAmount00
        '
        Me.butPickAmount00.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butPickAmount00.Location = New System.Drawing.Point(100, 300)
        Me.butPickAmount00.Margin = New System.Windows.Forms.Padding(0)
        Me.butPickAmount00.Name = "butPickAmount00"
        Me.butPickAmount00.Size = New System.Drawing.Size(100, 100)
        Me.butPickAmount00.TabIndex = 12
        Me.butPickAmount00.Text = "00"
        Me.butPickAmount00.UseVisualStyleBackColor = True
        '
        'butPickAmount0
        '
        Me.butPickAmount0.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butPickAmount0.Location = New System.Drawing.Point(0, 300)
        Me.butPickAmount0.Margin = New System.Windows.Forms.Padding(0)
        Me.butPickAmount0.Name = "butPickAmount0"
        Me.butPickAmount0.Size = New System.Drawing.Size(100, 100)
        Me.butPickAmount0.TabIndex = 11
        Me.butPickAmount0.Text = "0"
        Me.butPickAmount0.UseVisualStyleBackColor = True
        '
        'butPickAmountEnter
        '
        Me.butPickAmountEnter.BackColor = System.Drawing.SystemColors.Control
        Me.butPickAmountEnter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butPickAmountEnter.Location = New System.Drawing.Point(300, 200)
        Me.butPickAmountEnter.Margin = New System.Windows.Forms.Padding(0)
        Me.butPickAmountEnter.Name = "butPickAmountEnter"
        Me.tlpLayout.SetRowSpan(Me.butPickAmountEnter, 2)
        Me.butPickAmountEnter.Size = New System.Drawing.Size(100, 200)
        Me.butPickAmountEnter.TabIndex = 16
        Me.butPickAmountEnter.Text = "Enter"
        Me.butPickAmountEnter.UseVisualStyleBackColor = True
        '
        'butPickAmountBack
        '
        Me.butPickAmountBack.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butPickAmountBack.Location = New System.Drawing.Point(300, 0)
        Me.butPickAmountBack.Margin = New System.Windows.Forms.Padding(0)
        Me.butPickAmountBack.Name = "butPickAmountBack"
        Me.butPickAmountBack.Size = New System.Drawing.Size(100, 100)
        Me.butPickAmountBack.TabIndex = 14
        Me.butPickAmountBack.Text = "BS"
        Me.butPickAmountBack.UseVisualStyleBackColor = True
        '
        'butPickAmountClear
        '
        Me.butPickAmountClear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butPickAmountClear.Location = New System.Drawing.Point(300, 100)
        Me.butPickAmountClear.Margin = New System.Windows.Forms.Padding(0)
        Me.butPickAmountClear.Name = "butPickAmountClear"
        Me.butPickAmountClear.Size = New System.Drawing.Size(100, 100)
        Me.butPickAmountClear.TabIndex = 15
        Me.butPickAmountClear.Text = "Clear"
        Me.butPickAmountClear.UseVisualStyleBackColor = True
        '
        'butPickAmount1
        '
        Me.butPickAmount1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butPickAmount1.Location = New System.Drawing.Point(0, 0)
        Me.butPickAmount1.Margin = New System.Windows.Forms.Padding(0)
        Me.butPickAmount1.Name = "butPickAmount1"
        Me.butPickAmount1.Size = New System.Drawing.Size(100, 100)
        Me.butPickAmount1.TabIndex = 2
        Me.butPickAmount1.Text = "1"
        Me.butPickAmount1.UseVisualStyleBackColor = True
        '
        'butPickAmount2
        '
        Me.butPickAmount2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butPickAmount2.Location = New System.Drawing.Point(100, 0)
        Me.butPickAmount2.Margin = New System.Windows.Forms.Padding(0)
        Me.butPickAmount2.Name = "butPickAmount2"
        Me.butPickAmount2.Size = New System.Drawing.Size(100, 100)
        Me.butPickAmount2.TabIndex = 3
        Me.butPickAmount2.Text = "2"
        Me.butPickAmount2.UseVisualStyleBackColor = True
        '
        'butPickAmount9
        '
        Me.butPickAmount9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butPickAmount9.Location = New System.Drawing.Point(200, 200)
        Me.butPickAmount9.Margin = New System.Windows.Forms.Padding(0)
        Me.butPickAmount9.Name = "butPickAmount9"
        Me.butPickAmount9.Size = New System.Drawing.Size(100, 100)
        Me.butPickAmount9.TabIndex = 10
        Me.butPickAmount9.Text = "9"
        Me.butPickAmount9.UseVisualStyleBackColor = True
        '
        'butPickAmount3
        '
        Me.butPickAmount3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butPickAmount3.Location = New System.Drawing.Point(200, 0)
        Me.butPickAmount3.Margin = New System.Windows.Forms.Padding(0)
        Me.butPickAmount3.Name = "butPickAmount3"
        Me.butPickAmount3.Size = New System.Drawing.Size(100, 100)
        Me.butPickAmount3.TabIndex = 4
        Me.butPickAmount3.Text = "3"
        Me.butPickAmount3.UseVisualStyleBackColor = True
        '
        'butPickAmount8
        '
        Me.butPickAmount8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butPickAmount8.Location = New System.Drawing.Point(100, 200)
        Me.butPickAmount8.Margin = New System.Windows.Forms.Padding(0)
        Me.butPickAmount8.Name = "butPickAmount8"
        Me.butPickAmount8.Size = New System.Drawing.Size(100, 100)
        Me.butPickAmount8.TabIndex = 9
        Me.butPickAmount8.Text = "8"
        Me.butPickAmount8.UseVisualStyleBackColor = True
        '
        'butPickAmount4
        '
        Me.butPickAmount4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butPickAmount4.Location = New System.Drawing.Point(0, 100)
        Me.butPickAmount4.Margin = New System.Windows.Forms.Padding(0)
        Me.butPickAmount4.Name = "butPickAmount4"
        Me.butPickAmount4.Size = New System.Drawing.Size(100, 100)
        Me.butPickAmount4.TabIndex = 5
        Me.butPickAmount4.Text = "4"
        Me.butPickAmount4.UseVisualStyleBackColor = True
        '
        'butPickAmount7
        '
        Me.butPickAmount7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butPickAmount7.Location = New System.Drawing.Point(0, 200)
        Me.butPickAmount7.Margin = New System.Windows.Forms.Padding(0)
        Me.butPickAmount7.Name = "butPickAmount7"
        Me.butPickAmount7.Size = New System.Drawing.Size(100, 100)
        Me.butPickAmount7.TabIndex = 8
        Me.butPickAmount7.Text = "7"
        Me.butPickAmount7.UseVisualStyleBackColor = True
        '
        'butPickAmount5
        '
        Me.butPickAmount5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butPickAmount5.Location = New System.Drawing.Point(100, 100)
        Me.butPickAmount5.Margin = New System.Windows.Forms.Padding(0)
        Me.butPickAmount5.Name = "butPickAmount5"
        Me.butPickAmount5.Size = New System.Drawing.Size(100, 100)
        Me.butPickAmount5.TabIndex = 6
        Me.butPickAmount5.Text = "5"
        Me.butPickAmount5.UseVisualStyleBackColor = True
        '
        'butPickAmount6
        '
        Me.butPickAmount6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butPickAmount6.Location = New System.Drawing.Point(200, 100)
        Me.butPickAmount6.Margin = New System.Windows.Forms.Padding(0)
        Me.butPickAmount6.Name = "butPickAmount6"
        Me.butPickAmount6.Size = New System.Drawing.Size(100, 100)
        Me.butPickAmount6.TabIndex = 7
        Me.butPickAmount6.Text = "6"
        Me.butPickAmount6.UseVisualStyleBackColor = True
        '
        'butPickAmountDecimal
        '
        Me.butPickAmountDecimal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butPickAmountDecimal.Location = New System.Drawing.Point(200, 300)
        Me.butPickAmountDecimal.Margin = New System.Windows.Forms.Padding(0)
        Me.butPickAmountDecimal.Name = "butPickAmountDecimal"
        Me.butPickAmountDecimal.Size = New System.Drawing.Size(100, 100)
        Me.butPickAmountDecimal.TabIndex = 13
        Me.butPickAmountDecimal.Text = "."
        Me.butPickAmountDecimal.UseVisualStyleBackColor = True
        '
        'Keypad
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.tlpLayout)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "Keypad"
        Me.Size = New System.Drawing.Size(400, 400)
        Me.tlpLayout.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tlpLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents butPickAmount00 As System.Windows.Forms.Button
    Friend WithEvents butPickAmount0 As System.Windows.Forms.Button
    Friend WithEvents butPickAmountEnter As System.Windows.Forms.Button
    Friend WithEvents butPickAmountBack As System.Windows.Forms.Button
    Friend WithEvents butPickAmountClear As System.Windows.Forms.Button
    Friend WithEvents butPickAmount1 As System.Windows.Forms.Button
    Friend WithEvents butPickAmount2 As System.Windows.Forms.Button
    Friend WithEvents butPickAmount9 As System.Windows.Forms.Button
    Friend WithEvents butPickAmount3 As System.Windows.Forms.Button
    Friend WithEvents butPickAmount8 As System.Windows.Forms.Button
    Friend WithEvents butPickAmount4 As System.Windows.Forms.Button
    Friend WithEvents butPickAmount7 As System.Windows.Forms.Button
    Friend WithEvents butPickAmount5 As System.Windows.Forms.Button
    Friend WithEvents butPickAmount6 As System.Windows.Forms.Button
    Friend WithEvents butPickAmountDecimal As System.Windows.Forms.Button

End Class

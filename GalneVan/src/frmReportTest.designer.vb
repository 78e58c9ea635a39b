<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReportTest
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
        Me.dgvData = New System.Windows.Forms.DataGridView()
        Me.nudShiftID = New System.Windows.Forms.NumericUpDown()
        Me.butGenerate = New System.Windows.Forms.Button()
        Me.dgvFooter = New System.Windows.Forms.DataGridView()
        Me.butReport = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.crvViewer = New CrystalDecisions.Windows.Forms.CrystalReportViewer()
        CType(Me.dgvData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudShiftID, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvFooter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgvData
        '
        Me.dgvData.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgvData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvData.Location = New System.Drawing.Point(6, 35)
        Me.dgvData.Name = "dgvData"
        Me.dgvData.Size = New System.Drawing.Size(878, 325)
        Me.dgvData.TabIndex = 0
        '
        'nudShiftID
        '
        Me.nudShiftID.Location = New System.Drawing.Point(12, 12)
        Me.nudShiftID.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.nudShiftID.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudShiftID.Name = "nudShiftID"
        Me.nudShiftID.Size = New System.Drawing.Size(120, 20)
        Me.nudShiftID.TabIndex = 1
        Me.nudShiftID.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'butGenerate
        '
        Me.butGenerate.Location = New System.Drawing.Point(6, 6)
        Me.butGenerate.Name = "butGenerate"
        Me.butGenerate.Size = New System.Drawing.Size(75, 23)
        Me.butGenerate.TabIndex = 2
        Me.butGenerate.Text = "Generate"
        Me.butGenerate.UseVisualStyleBackColor = True
        '
        'dgvFooter
        '
        Me.dgvFooter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvFooter.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvFooter.Location = New System.Drawing.Point(6, 366)
        Me.dgvFooter.Name = "dgvFooter"
        Me.dgvFooter.Size = New System.Drawing.Size(878, 128)
        Me.dgvFooter.TabIndex = 3
        '
        'butReport
        '
        Me.butReport.Location = New System.Drawing.Point(6, 6)
        Me.butReport.Name = "butReport"
        Me.butReport.Size = New System.Drawing.Size(75, 23)
        Me.butReport.TabIndex = 4
        Me.butReport.Text = "Report"
        Me.butReport.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(12, 41)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(898, 557)
        Me.TabControl1.TabIndex = 5
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.dgvData)
        Me.TabPage1.Controls.Add(Me.dgvFooter)
        Me.TabPage1.Controls.Add(Me.butGenerate)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(890, 500)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.crvViewer)
        Me.TabPage2.Controls.Add(Me.butReport)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(890, 531)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'crvViewer
        '
        Me.crvViewer.ActiveViewIndex = -1
        Me.crvViewer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.crvViewer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.crvViewer.Cursor = System.Windows.Forms.Cursors.Default
        Me.crvViewer.Location = New System.Drawing.Point(6, 35)
        Me.crvViewer.Name = "crvViewer"
        Me.crvViewer.Size = New System.Drawing.Size(878, 490)
        Me.crvViewer.TabIndex = 5
        '
        'frmReportTest
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(922, 610)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.nudShiftID)
        Me.Name = "frmReportTest"
        Me.Text = "frmReportTest"
        CType(Me.dgvData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudShiftID, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvFooter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgvData As System.Windows.Forms.DataGridView
    Friend WithEvents nudShiftID As System.Windows.Forms.NumericUpDown
    Friend WithEvents butGenerate As System.Windows.Forms.Button
    Friend WithEvents dgvFooter As System.Windows.Forms.DataGridView
    Friend WithEvents butReport As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents crvViewer As CrystalDecisions.Windows.Forms.CrystalReportViewer
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmSaleSalesScreenMenuBegin
    Inherits GalneVan.SaleFormBase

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
        Me.butReprintReceipt = New System.Windows.Forms.Button()
        Me.butCashDrawer = New System.Windows.Forms.Button()
        Me.timLoginTimer = New System.Windows.Forms.Timer(Me.components)
        Me.butSuspendResume = New System.Windows.Forms.Button()
        Me.butSafeDrop = New System.Windows.Forms.Button()
        Me.tlpCenter = New System.Windows.Forms.TableLayoutPanel()
        Me.butBegin = New System.Windows.Forms.Button()
        Me.butPostcode = New System.Windows.Forms.Button()
        Me.tlpAge = New System.Windows.Forms.TableLayoutPanel()
        Me.rbAge40 = New System.Windows.Forms.RadioButton()
        Me.rbAgeNone = New System.Windows.Forms.RadioButton()
        Me.rbAge25 = New System.Windows.Forms.RadioButton()
        Me.rbAge0 = New System.Windows.Forms.RadioButton()
        Me.rbAge16 = New System.Windows.Forms.RadioButton()
        Me.tlpGender = New System.Windows.Forms.TableLayoutPanel()
        Me.rbGenderOther = New System.Windows.Forms.RadioButton()
        Me.rbGenderNone = New System.Windows.Forms.RadioButton()
        Me.rbGenderFemale = New System.Windows.Forms.RadioButton()
        Me.rbGenderMale = New System.Windows.Forms.RadioButton()
        Me.tlpGroup = New System.Windows.Forms.TableLayoutPanel()
        Me.rbGroupMultiple = New System.Windows.Forms.RadioButton()
        Me.rbGroupSingle = New System.Windows.Forms.RadioButton()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.tlpCenter.SuspendLayout()
        Me.tlpAge.SuspendLayout()
        Me.tlpGender.SuspendLayout()
        Me.tlpGroup.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'butReprintReceipt
        '
        Me.butReprintReceipt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butReprintReceipt.Location = New System.Drawing.Point(311, 3)
        Me.butReprintReceipt.Name = "butReprintReceipt"
        Me.butReprintReceipt.Size = New System.Drawing.Size(96, 63)
        Me.butReprintReceipt.TabIndex = 11
        Me.butReprintReceipt.Text = "Reprint Recpt"
        Me.butReprintReceipt.UseVisualStyleBackColor = True
        '
        'butCashDrawer
        '
        Me.butCashDrawer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butCashDrawer.Location = New System.Drawing.Point(617, 3)
        Me.butCashDrawer.Name = "butCashDrawer"
        Me.butCashDrawer.Size = New System.Drawing.Size(96, 63)
        Me.butCashDrawer.TabIndex = 17
        Me.butCashDrawer.Text = "..."
        Me.butCashDrawer.UseVisualStyleBackColor = True
        '
        'timLoginTimer
        '
        Me.timLoginTimer.Enabled = True
        Me.timLoginTimer.Interval = 15000
        '
        'butSuspendResume
        '
        Me.butSuspendResume.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butSuspendResume.Location = New System.Drawing.Point(413, 3)
        Me.butSuspendResume.Name = "butSuspendResume"
        Me.butSuspendResume.Size = New System.Drawing.Size(96, 63)
        Me.butSuspendResume.TabIndex = 12
        Me.butSuspendResume.Text = "Resume"
        Me.butSuspendResume.UseVisualStyleBackColor = True
        '
        'butSafeDrop
        '
        Me.butSafeDrop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butSafeDrop.Location = New System.Drawing.Point(515, 3)
        Me.butSafeDrop.Name = "butSafeDrop"
        Me.butSafeDrop.Size = New System.Drawing.Size(96, 63)
        Me.butSafeDrop.TabIndex = 16
        Me.butSafeDrop.Text = "Safe Drop"
        Me.butSafeDrop.UseVisualStyleBackColor = True
        '
        'tlpCenter
        '
        Me.tlpCenter.ColumnCount = 3
        Me.tlpCenter.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpCenter.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 480.0!))
        Me.tlpCenter.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpCenter.Controls.Add(Me.butBegin, 1, 6)
        Me.tlpCenter.Controls.Add(Me.butPostcode, 1, 4)
        Me.tlpCenter.Controls.Add(Me.tlpAge, 1, 3)
        Me.tlpCenter.Controls.Add(Me.tlpGender, 1, 2)
        Me.tlpCenter.Controls.Add(Me.tlpGroup, 1, 1)
        Me.tlpCenter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpCenter.Location = New System.Drawing.Point(0, 0)
        Me.tlpCenter.Name = "tlpCenter"
        Me.tlpCenter.RowCount = 8
        Me.tlpCenter.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpCenter.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 63.0!))
        Me.tlpCenter.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 63.0!))
        Me.tlpCenter.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 63.0!))
        Me.tlpCenter.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 63.0!))
        Me.tlpCenter.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18.0!))
        Me.tlpCenter.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 63.0!))
        Me.tlpCenter.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpCenter.Size = New System.Drawing.Size(1024, 568)
        Me.tlpCenter.TabIndex = 18
        '
        'butBegin
        '
        Me.butBegin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butBegin.Location = New System.Drawing.Point(272, 387)
        Me.butBegin.Margin = New System.Windows.Forms.Padding(0)
        Me.butBegin.Name = "butBegin"
        Me.butBegin.Size = New System.Drawing.Size(480, 63)
        Me.butBegin.TabIndex = 19
        Me.butBegin.Text = "BEGIN SALE"
        Me.butBegin.UseVisualStyleBackColor = True
        '
        'butPostcode
        '
        Me.butPostcode.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butPostcode.Location = New System.Drawing.Point(272, 306)
        Me.butPostcode.Margin = New System.Windows.Forms.Padding(0)
        Me.butPostcode.Name = "butPostcode"
        Me.butPostcode.Size = New System.Drawing.Size(480, 63)
        Me.butPostcode.TabIndex = 0
        Me.butPostcode.Text = "POSTCODE"
        Me.butPostcode.UseVisualStyleBackColor = True
        '
        'tlpAge
        '
        Me.tlpAge.ColumnCount = 5
        Me.tlpAge.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlpAge.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlpAge.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlpAge.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlpAge.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlpAge.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpAge.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpAge.Controls.Add(Me.rbAge40, 4, 0)
        Me.tlpAge.Controls.Add(Me.rbAgeNone, 0, 0)
        Me.tlpAge.Controls.Add(Me.rbAge25, 3, 0)
        Me.tlpAge.Controls.Add(Me.rbAge0, 1, 0)
        Me.tlpAge.Controls.Add(Me.rbAge16, 2, 0)
        Me.tlpAge.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpAge.Location = New System.Drawing.Point(272, 243)
        Me.tlpAge.Margin = New System.Windows.Forms.Padding(0)
        Me.tlpAge.Name = "tlpAge"
        Me.tlpAge.RowCount = 1
        Me.tlpAge.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpAge.Size = New System.Drawing.Size(480, 63)
        Me.tlpAge.TabIndex = 19
        '
        'rbAge40
        '
        Me.rbAge40.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbAge40.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rbAge40.Location = New System.Drawing.Point(384, 0)
        Me.rbAge40.Margin = New System.Windows.Forms.Padding(0)
        Me.rbAge40.Name = "rbAge40"
        Me.rbAge40.Size = New System.Drawing.Size(96, 63)
        Me.rbAge40.TabIndex = 4
        Me.rbAge40.Text = "40+"
        Me.rbAge40.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rbAge40.UseVisualStyleBackColor = True
        '
        'rbAgeNone
        '
        Me.rbAgeNone.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbAgeNone.Checked = True
        Me.rbAgeNone.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rbAgeNone.Location = New System.Drawing.Point(0, 0)
        Me.rbAgeNone.Margin = New System.Windows.Forms.Padding(0)
        Me.rbAgeNone.Name = "rbAgeNone"
        Me.rbAgeNone.Size = New System.Drawing.Size(96, 63)
        Me.rbAgeNone.TabIndex = 0
        Me.rbAgeNone.TabStop = True
        Me.rbAgeNone.Text = "N/A"
        Me.rbAgeNone.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rbAgeNone.UseVisualStyleBackColor = True
        '
        'rbAge25
        '
        Me.rbAge25.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbAge25.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rbAge25.Location = New System.Drawing.Point(288, 0)
        Me.rbAge25.Margin = New System.Windows.Forms.Padding(0)
        Me.rbAge25.Name = "rbAge25"
        Me.rbAge25.Size = New System.Drawing.Size(96, 63)
        Me.rbAge25.TabIndex = 3
        Me.rbAge25.Text = "25 - 39"
        Me.rbAge25.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rbAge25.UseVisualStyleBackColor = True
        '
        'rbAge0
        '
        Me.rbAge0.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbAge0.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rbAge0.Location = New System.Drawing.Point(96, 0)
        Me.rbAge0.Margin = New System.Windows.Forms.Padding(0)
        Me.rbAge0.Name = "rbAge0"
        Me.rbAge0.Size = New System.Drawing.Size(96, 63)
        Me.rbAge0.TabIndex = 1
        Me.rbAge0.Text = "0 - 15"
        Me.rbAge0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rbAge0.UseVisualStyleBackColor = True
        '
        'rbAge16
        '
        Me.rbAge16.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbAge16.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rbAge16.Location = New System.Drawing.Point(192, 0)
        Me.rbAge16.Margin = New System.Windows.Forms.Padding(0)
        Me.rbAge16.Name = "rbAge16"
        Me.rbAge16.Size = New System.Drawing.Size(96, 63)
        Me.rbAge16.TabIndex = 2
        Me.rbAge16.Text = "16 - 24"
        Me.rbAge16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rbAge16.UseVisualStyleBackColor = True
        '
        'tlpGender
        '
        Me.tlpGender.ColumnCount = 4
        Me.tlpGender.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpGender.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpGender.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpGender.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpGender.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpGender.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpGender.Controls.Add(Me.rbGenderOther, 3, 0)
        Me.tlpGender.Controls.Add(Me.rbGenderNone, 0, 0)
        Me.tlpGender.Controls.Add(Me.rbGenderFemale, 2, 0)
        Me.tlpGender.Controls.Add(Me.rbGenderMale, 1, 0)
        Me.tlpGender.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpGender.Location = New System.Drawing.Point(272, 180)
        Me.tlpGender.Margin = New System.Windows.Forms.Padding(0)
        Me.tlpGender.Name = "tlpGender"
        Me.tlpGender.RowCount = 1
        Me.tlpGender.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpGender.Size = New System.Drawing.Size(480, 63)
        Me.tlpGender.TabIndex = 19
        '
        'rbGenderOther
        '
        Me.rbGenderOther.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbGenderOther.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rbGenderOther.Location = New System.Drawing.Point(360, 0)
        Me.rbGenderOther.Margin = New System.Windows.Forms.Padding(0)
        Me.rbGenderOther.Name = "rbGenderOther"
        Me.rbGenderOther.Size = New System.Drawing.Size(120, 63)
        Me.rbGenderOther.TabIndex = 3
        Me.rbGenderOther.Text = "OTHER"
        Me.rbGenderOther.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rbGenderOther.UseVisualStyleBackColor = True
        '
        'rbGenderNone
        '
        Me.rbGenderNone.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbGenderNone.Checked = True
        Me.rbGenderNone.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rbGenderNone.Location = New System.Drawing.Point(0, 0)
        Me.rbGenderNone.Margin = New System.Windows.Forms.Padding(0)
        Me.rbGenderNone.Name = "rbGenderNone"
        Me.rbGenderNone.Size = New System.Drawing.Size(120, 63)
        Me.rbGenderNone.TabIndex = 0
        Me.rbGenderNone.TabStop = True
        Me.rbGenderNone.Text = "N/A"
        Me.rbGenderNone.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rbGenderNone.UseVisualStyleBackColor = True
        '
        'rbGenderFemale
        '
        Me.rbGenderFemale.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbGenderFemale.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rbGenderFemale.Location = New System.Drawing.Point(240, 0)
        Me.rbGenderFemale.Margin = New System.Windows.Forms.Padding(0)
        Me.rbGenderFemale.Name = "rbGenderFemale"
        Me.rbGenderFemale.Size = New System.Drawing.Size(120, 63)
        Me.rbGenderFemale.TabIndex = 2
        Me.rbGenderFemale.Text = "FEMALE"
        Me.rbGenderFemale.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rbGenderFemale.UseVisualStyleBackColor = True
        '
        'rbGenderMale
        '
        Me.rbGenderMale.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbGenderMale.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rbGenderMale.Location = New System.Drawing.Point(120, 0)
        Me.rbGenderMale.Margin = New System.Windows.Forms.Padding(0)
        Me.rbGenderMale.Name = "rbGenderMale"
        Me.rbGenderMale.Size = New System.Drawing.Size(120, 63)
        Me.rbGenderMale.TabIndex = 1
        Me.rbGenderMale.Text = "MALE"
        Me.rbGenderMale.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rbGenderMale.UseVisualStyleBackColor = True
        '
        'tlpGroup
        '
        Me.tlpGroup.ColumnCount = 2
        Me.tlpGroup.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpGroup.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpGroup.Controls.Add(Me.rbGroupMultiple, 1, 0)
        Me.tlpGroup.Controls.Add(Me.rbGroupSingle, 0, 0)
        Me.tlpGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpGroup.Location = New System.Drawing.Point(272, 117)
        Me.tlpGroup.Margin = New System.Windows.Forms.Padding(0)
        Me.tlpGroup.Name = "tlpGroup"
        Me.tlpGroup.RowCount = 1
        Me.tlpGroup.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpGroup.Size = New System.Drawing.Size(480, 63)
        Me.tlpGroup.TabIndex = 0
        '
        'rbGroupMultiple
        '
        Me.rbGroupMultiple.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbGroupMultiple.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rbGroupMultiple.Location = New System.Drawing.Point(240, 0)
        Me.rbGroupMultiple.Margin = New System.Windows.Forms.Padding(0)
        Me.rbGroupMultiple.Name = "rbGroupMultiple"
        Me.rbGroupMultiple.Size = New System.Drawing.Size(240, 63)
        Me.rbGroupMultiple.TabIndex = 1
        Me.rbGroupMultiple.Text = "GROUP"
        Me.rbGroupMultiple.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rbGroupMultiple.UseVisualStyleBackColor = True
        '
        'rbGroupSingle
        '
        Me.rbGroupSingle.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbGroupSingle.Checked = True
        Me.rbGroupSingle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rbGroupSingle.Location = New System.Drawing.Point(0, 0)
        Me.rbGroupSingle.Margin = New System.Windows.Forms.Padding(0)
        Me.rbGroupSingle.Name = "rbGroupSingle"
        Me.rbGroupSingle.Size = New System.Drawing.Size(240, 63)
        Me.rbGroupSingle.TabIndex = 0
        Me.rbGroupSingle.TabStop = True
        Me.rbGroupSingle.Text = "SINGLE"
        Me.rbGroupSingle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rbGroupSingle.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 6
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 102.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 102.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 102.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 102.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.butReprintReceipt, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.butSuspendResume, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.butCashDrawer, 4, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.butSafeDrop, 3, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 568)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1024, 69)
        Me.TableLayoutPanel1.TabIndex = 19
        '
        'frmSaleSalesScreenMenuBegin
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1024, 637)
        Me.ControlBox = False
        Me.Controls.Add(Me.tlpCenter)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSaleSalesScreenMenuBegin"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Begin Sale"
        Me.UsesScale = True
        Me.UsesScanner = True
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.tlpCenter.ResumeLayout(False)
        Me.tlpAge.ResumeLayout(False)
        Me.tlpGender.ResumeLayout(False)
        Me.tlpGroup.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents butSafeDrop As Button
    Friend WithEvents butSuspendResume As Button
    Friend WithEvents butReprintReceipt As Button
    Friend WithEvents butCashDrawer As Button
    Private WithEvents timLoginTimer As Timer
    Friend WithEvents tlpCenter As TableLayoutPanel
    Friend WithEvents rbGroupSingle As RadioButton
    Friend WithEvents rbAge40 As RadioButton
    Friend WithEvents rbAge25 As RadioButton
    Friend WithEvents rbAge16 As RadioButton
    Friend WithEvents rbAge0 As RadioButton
    Friend WithEvents rbAgeNone As RadioButton
    Friend WithEvents rbGenderOther As RadioButton
    Friend WithEvents rbGenderFemale As RadioButton
    Friend WithEvents rbGenderMale As RadioButton
    Friend WithEvents rbGenderNone As RadioButton
    Friend WithEvents rbGroupMultiple As RadioButton
    Friend WithEvents tlpAge As TableLayoutPanel
    Friend WithEvents tlpGender As TableLayoutPanel
    Friend WithEvents tlpGroup As TableLayoutPanel
    Friend WithEvents butPostcode As Button
    Friend WithEvents butBegin As Button
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSaleProductMenu
    Inherits GalneVan.SaleFormBase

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSaleProductMenu))
        Me.abButton1 = New GalneVan.AnimateButton()
        Me.abButton2 = New GalneVan.AnimateButton()
        Me.abButton3 = New GalneVan.AnimateButton()
        Me.abButton4 = New GalneVan.AnimateButton()
        Me.abButton5 = New GalneVan.AnimateButton()
        Me.abButton6 = New GalneVan.AnimateButton()
        Me.abButton7 = New GalneVan.AnimateButton()
        Me.abButton8 = New GalneVan.AnimateButton()
        Me.abButton9 = New GalneVan.AnimateButton()
        Me.abButton10 = New GalneVan.AnimateButton()
        Me.abButton11 = New GalneVan.AnimateButton()
        Me.abButton12 = New GalneVan.AnimateButton()
        Me.abButton13 = New GalneVan.AnimateButton()
        Me.abButton14 = New GalneVan.AnimateButton()
        Me.abButton15 = New GalneVan.AnimateButton()
        Me.abButton16 = New GalneVan.AnimateButton()
        Me.abButton17 = New GalneVan.AnimateButton()
        Me.abButton18 = New GalneVan.AnimateButton()
        Me.abButton19 = New GalneVan.AnimateButton()
        Me.abButton20 = New GalneVan.AnimateButton()
        Me.abButton21 = New GalneVan.AnimateButton()
        Me.abButton22 = New GalneVan.AnimateButton()
        Me.abButton23 = New GalneVan.AnimateButton()
        Me.abButton24 = New GalneVan.AnimateButton()
        Me.abButton25 = New GalneVan.AnimateButton()
        Me.abButton26 = New GalneVan.AnimateButton()
        Me.abButton27 = New GalneVan.AnimateButton()
        Me.abButton28 = New GalneVan.AnimateButton()
        Me.abButton29 = New GalneVan.AnimateButton()
        Me.abButton30 = New GalneVan.AnimateButton()
        Me.abPrev = New GalneVan.AnimateButton()
        Me.abNext = New GalneVan.AnimateButton()
        Me.abBack = New GalneVan.AnimateButton()
        Me.abBeginning = New GalneVan.AnimateButton()
        Me.abHome = New GalneVan.AnimateButton()
        Me.abEnd = New GalneVan.AnimateButton()
        Me.abCancel = New GalneVan.AnimateButton()
        Me.SuspendLayout()
        '
        'abButton1
        '
        Me.abButton1.BorderWidth = 2.0!
        Me.abButton1.ForeColorOutline = System.Drawing.Color.White
        Me.abButton1.Location = New System.Drawing.Point(128, 0)
        Me.abButton1.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton1.Name = "abButton1"
        Me.abButton1.Size = New System.Drawing.Size(128, 128)
        Me.abButton1.TabIndex = 2
        Me.abButton1.Visible = False
        '
        'abButton2
        '
        Me.abButton2.BorderWidth = 2.0!
        Me.abButton2.ForeColorOutline = System.Drawing.Color.White
        Me.abButton2.Location = New System.Drawing.Point(256, 0)
        Me.abButton2.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton2.Name = "abButton2"
        Me.abButton2.Size = New System.Drawing.Size(128, 128)
        Me.abButton2.TabIndex = 3
        Me.abButton2.Visible = False
        '
        'abButton3
        '
        Me.abButton3.BorderWidth = 2.0!
        Me.abButton3.ForeColorOutline = System.Drawing.Color.White
        Me.abButton3.Location = New System.Drawing.Point(384, 0)
        Me.abButton3.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton3.Name = "abButton3"
        Me.abButton3.Size = New System.Drawing.Size(128, 128)
        Me.abButton3.TabIndex = 4
        Me.abButton3.Visible = False
        '
        'abButton4
        '
        Me.abButton4.BorderWidth = 2.0!
        Me.abButton4.ForeColorOutline = System.Drawing.Color.White
        Me.abButton4.Location = New System.Drawing.Point(512, 0)
        Me.abButton4.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton4.Name = "abButton4"
        Me.abButton4.Size = New System.Drawing.Size(128, 128)
        Me.abButton4.TabIndex = 5
        Me.abButton4.Visible = False
        '
        'abButton5
        '
        Me.abButton5.BorderWidth = 2.0!
        Me.abButton5.ForeColorOutline = System.Drawing.Color.White
        Me.abButton5.Location = New System.Drawing.Point(640, 0)
        Me.abButton5.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton5.Name = "abButton5"
        Me.abButton5.Size = New System.Drawing.Size(128, 128)
        Me.abButton5.TabIndex = 6
        Me.abButton5.Visible = False
        '
        'abButton6
        '
        Me.abButton6.BorderWidth = 2.0!
        Me.abButton6.ForeColorOutline = System.Drawing.Color.White
        Me.abButton6.Location = New System.Drawing.Point(768, 0)
        Me.abButton6.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton6.Name = "abButton6"
        Me.abButton6.Size = New System.Drawing.Size(128, 128)
        Me.abButton6.TabIndex = 7
        Me.abButton6.Visible = False
        '
        'abButton7
        '
        Me.abButton7.BorderWidth = 2.0!
        Me.abButton7.ForeColorOutline = System.Drawing.Color.White
        Me.abButton7.Location = New System.Drawing.Point(128, 128)
        Me.abButton7.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton7.Name = "abButton7"
        Me.abButton7.Size = New System.Drawing.Size(128, 128)
        Me.abButton7.TabIndex = 8
        Me.abButton7.Visible = False
        '
        'abButton8
        '
        Me.abButton8.BorderWidth = 2.0!
        Me.abButton8.ForeColorOutline = System.Drawing.Color.White
        Me.abButton8.Location = New System.Drawing.Point(256, 128)
        Me.abButton8.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton8.Name = "abButton8"
        Me.abButton8.Size = New System.Drawing.Size(128, 128)
        Me.abButton8.TabIndex = 15
        Me.abButton8.Visible = False
        '
        'abButton9
        '
        Me.abButton9.BorderWidth = 2.0!
        Me.abButton9.ForeColorOutline = System.Drawing.Color.White
        Me.abButton9.Location = New System.Drawing.Point(384, 128)
        Me.abButton9.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton9.Name = "abButton9"
        Me.abButton9.Size = New System.Drawing.Size(128, 128)
        Me.abButton9.TabIndex = 14
        Me.abButton9.Visible = False
        '
        'abButton10
        '
        Me.abButton10.BorderWidth = 2.0!
        Me.abButton10.ForeColorOutline = System.Drawing.Color.White
        Me.abButton10.Location = New System.Drawing.Point(512, 128)
        Me.abButton10.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton10.Name = "abButton10"
        Me.abButton10.Size = New System.Drawing.Size(128, 128)
        Me.abButton10.TabIndex = 13
        Me.abButton10.Visible = False
        '
        'abButton11
        '
        Me.abButton11.BorderWidth = 2.0!
        Me.abButton11.ForeColorOutline = System.Drawing.Color.White
        Me.abButton11.Location = New System.Drawing.Point(640, 128)
        Me.abButton11.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton11.Name = "abButton11"
        Me.abButton11.Size = New System.Drawing.Size(128, 128)
        Me.abButton11.TabIndex = 12
        Me.abButton11.Visible = False
        '
        'abButton12
        '
        Me.abButton12.BorderWidth = 2.0!
        Me.abButton12.ForeColorOutline = System.Drawing.Color.White
        Me.abButton12.Location = New System.Drawing.Point(768, 128)
        Me.abButton12.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton12.Name = "abButton12"
        Me.abButton12.Size = New System.Drawing.Size(128, 128)
        Me.abButton12.TabIndex = 11
        Me.abButton12.Visible = False
        '
        'abButton13
        '
        Me.abButton13.BorderWidth = 2.0!
        Me.abButton13.ForeColorOutline = System.Drawing.Color.White
        Me.abButton13.Location = New System.Drawing.Point(128, 256)
        Me.abButton13.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton13.Name = "abButton13"
        Me.abButton13.Size = New System.Drawing.Size(128, 128)
        Me.abButton13.TabIndex = 10
        Me.abButton13.Visible = False
        '
        'abButton14
        '
        Me.abButton14.BorderWidth = 2.0!
        Me.abButton14.ForeColorOutline = System.Drawing.Color.White
        Me.abButton14.Location = New System.Drawing.Point(256, 256)
        Me.abButton14.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton14.Name = "abButton14"
        Me.abButton14.Size = New System.Drawing.Size(128, 128)
        Me.abButton14.TabIndex = 9
        Me.abButton14.Visible = False
        '
        'abButton15
        '
        Me.abButton15.BorderWidth = 2.0!
        Me.abButton15.ForeColorOutline = System.Drawing.Color.White
        Me.abButton15.Location = New System.Drawing.Point(384, 256)
        Me.abButton15.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton15.Name = "abButton15"
        Me.abButton15.Size = New System.Drawing.Size(128, 128)
        Me.abButton15.TabIndex = 22
        Me.abButton15.Visible = False
        '
        'abButton16
        '
        Me.abButton16.BorderWidth = 2.0!
        Me.abButton16.ForeColorOutline = System.Drawing.Color.White
        Me.abButton16.Location = New System.Drawing.Point(512, 256)
        Me.abButton16.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton16.Name = "abButton16"
        Me.abButton16.Size = New System.Drawing.Size(128, 128)
        Me.abButton16.TabIndex = 21
        Me.abButton16.Visible = False
        '
        'abButton17
        '
        Me.abButton17.BorderWidth = 2.0!
        Me.abButton17.ForeColorOutline = System.Drawing.Color.White
        Me.abButton17.Location = New System.Drawing.Point(640, 256)
        Me.abButton17.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton17.Name = "abButton17"
        Me.abButton17.Size = New System.Drawing.Size(128, 128)
        Me.abButton17.TabIndex = 20
        Me.abButton17.Visible = False
        '
        'abButton18
        '
        Me.abButton18.BorderWidth = 2.0!
        Me.abButton18.ForeColorOutline = System.Drawing.Color.White
        Me.abButton18.Location = New System.Drawing.Point(768, 256)
        Me.abButton18.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton18.Name = "abButton18"
        Me.abButton18.Size = New System.Drawing.Size(128, 128)
        Me.abButton18.TabIndex = 19
        Me.abButton18.Visible = False
        '
        'abButton19
        '
        Me.abButton19.BorderWidth = 2.0!
        Me.abButton19.ForeColorOutline = System.Drawing.Color.White
        Me.abButton19.Location = New System.Drawing.Point(128, 384)
        Me.abButton19.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton19.Name = "abButton19"
        Me.abButton19.Size = New System.Drawing.Size(128, 128)
        Me.abButton19.TabIndex = 18
        Me.abButton19.Visible = False
        '
        'abButton20
        '
        Me.abButton20.BorderWidth = 2.0!
        Me.abButton20.ForeColorOutline = System.Drawing.Color.White
        Me.abButton20.Location = New System.Drawing.Point(256, 384)
        Me.abButton20.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton20.Name = "abButton20"
        Me.abButton20.Size = New System.Drawing.Size(128, 128)
        Me.abButton20.TabIndex = 17
        Me.abButton20.Visible = False
        '
        'abButton21
        '
        Me.abButton21.BorderWidth = 2.0!
        Me.abButton21.ForeColorOutline = System.Drawing.Color.White
        Me.abButton21.Location = New System.Drawing.Point(384, 384)
        Me.abButton21.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton21.Name = "abButton21"
        Me.abButton21.Size = New System.Drawing.Size(128, 128)
        Me.abButton21.TabIndex = 16
        Me.abButton21.Visible = False
        '
        'abButton22
        '
        Me.abButton22.BorderWidth = 2.0!
        Me.abButton22.ForeColorOutline = System.Drawing.Color.White
        Me.abButton22.Location = New System.Drawing.Point(512, 384)
        Me.abButton22.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton22.Name = "abButton22"
        Me.abButton22.Size = New System.Drawing.Size(128, 128)
        Me.abButton22.TabIndex = 29
        Me.abButton22.Visible = False
        '
        'abButton23
        '
        Me.abButton23.BorderWidth = 2.0!
        Me.abButton23.ForeColorOutline = System.Drawing.Color.White
        Me.abButton23.Location = New System.Drawing.Point(640, 384)
        Me.abButton23.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton23.Name = "abButton23"
        Me.abButton23.Size = New System.Drawing.Size(128, 128)
        Me.abButton23.TabIndex = 28
        Me.abButton23.Visible = False
        '
        'abButton24
        '
        Me.abButton24.BorderWidth = 2.0!
        Me.abButton24.ForeColorOutline = System.Drawing.Color.White
        Me.abButton24.Location = New System.Drawing.Point(768, 384)
        Me.abButton24.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton24.Name = "abButton24"
        Me.abButton24.Size = New System.Drawing.Size(128, 128)
        Me.abButton24.TabIndex = 27
        Me.abButton24.Visible = False
        '
        'abButton25
        '
        Me.abButton25.BorderWidth = 2.0!
        Me.abButton25.ForeColorOutline = System.Drawing.Color.White
        Me.abButton25.Location = New System.Drawing.Point(128, 512)
        Me.abButton25.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton25.Name = "abButton25"
        Me.abButton25.Size = New System.Drawing.Size(128, 128)
        Me.abButton25.TabIndex = 26
        Me.abButton25.Visible = False
        '
        'abButton26
        '
        Me.abButton26.BorderWidth = 2.0!
        Me.abButton26.ForeColorOutline = System.Drawing.Color.White
        Me.abButton26.Location = New System.Drawing.Point(256, 512)
        Me.abButton26.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton26.Name = "abButton26"
        Me.abButton26.Size = New System.Drawing.Size(128, 128)
        Me.abButton26.TabIndex = 25
        Me.abButton26.Visible = False
        '
        'abButton27
        '
        Me.abButton27.BorderWidth = 2.0!
        Me.abButton27.ForeColorOutline = System.Drawing.Color.White
        Me.abButton27.Location = New System.Drawing.Point(384, 512)
        Me.abButton27.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton27.Name = "abButton27"
        Me.abButton27.Size = New System.Drawing.Size(128, 128)
        Me.abButton27.TabIndex = 24
        Me.abButton27.Visible = False
        '
        'abButton28
        '
        Me.abButton28.BorderWidth = 2.0!
        Me.abButton28.ForeColorOutline = System.Drawing.Color.White
        Me.abButton28.Location = New System.Drawing.Point(512, 512)
        Me.abButton28.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton28.Name = "abButton28"
        Me.abButton28.Size = New System.Drawing.Size(128, 128)
        Me.abButton28.TabIndex = 23
        Me.abButton28.Visible = False
        '
        'abButton29
        '
        Me.abButton29.BorderWidth = 2.0!
        Me.abButton29.ForeColorOutline = System.Drawing.Color.White
        Me.abButton29.Location = New System.Drawing.Point(640, 512)
        Me.abButton29.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton29.Name = "abButton29"
        Me.abButton29.Size = New System.Drawing.Size(128, 128)
        Me.abButton29.TabIndex = 30
        Me.abButton29.Visible = False
        '
        'abButton30
        '
        Me.abButton30.BorderWidth = 2.0!
        Me.abButton30.ForeColorOutline = System.Drawing.Color.White
        Me.abButton30.Location = New System.Drawing.Point(768, 512)
        Me.abButton30.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton30.Name = "abButton30"
        Me.abButton30.Size = New System.Drawing.Size(128, 128)
        Me.abButton30.TabIndex = 31
        Me.abButton30.Visible = False
        '
        'abPrev
        '
        Me.abPrev.BorderWidth = 0.0!
        Me.abPrev.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.abPrev.ForeColorOutline = System.Drawing.Color.White
        Me.abPrev.Image = CType(resources.GetObject("abPrev.Image"), System.Drawing.Image)
        Me.abPrev.Location = New System.Drawing.Point(0, 512)
        Me.abPrev.Margin = New System.Windows.Forms.Padding(0)
        Me.abPrev.Name = "abPrev"
        Me.abPrev.Size = New System.Drawing.Size(128, 128)
        Me.abPrev.TabIndex = 32
        Me.abPrev.Text = "PREV PAGE"
        '
        'abNext
        '
        Me.abNext.BorderWidth = 0.0!
        Me.abNext.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.abNext.ForeColorOutline = System.Drawing.Color.White
        Me.abNext.Image = CType(resources.GetObject("abNext.Image"), System.Drawing.Image)
        Me.abNext.Location = New System.Drawing.Point(896, 512)
        Me.abNext.Margin = New System.Windows.Forms.Padding(0)
        Me.abNext.Name = "abNext"
        Me.abNext.Size = New System.Drawing.Size(128, 128)
        Me.abNext.TabIndex = 33
        Me.abNext.Text = "NEXT PAGE"
        '
        'abBack
        '
        Me.abBack.BorderWidth = 0.0!
        Me.abBack.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.abBack.ForeColorOutline = System.Drawing.Color.White
        Me.abBack.Image = CType(resources.GetObject("abBack.Image"), System.Drawing.Image)
        Me.abBack.Location = New System.Drawing.Point(896, 0)
        Me.abBack.Margin = New System.Windows.Forms.Padding(0)
        Me.abBack.Name = "abBack"
        Me.abBack.Size = New System.Drawing.Size(128, 128)
        Me.abBack.TabIndex = 34
        Me.abBack.Text = "UP"
        '
        'abBeginning
        '
        Me.abBeginning.BorderWidth = 0.0!
        Me.abBeginning.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.abBeginning.ForeColorOutline = System.Drawing.Color.White
        Me.abBeginning.Image = CType(resources.GetObject("abBeginning.Image"), System.Drawing.Image)
        Me.abBeginning.Location = New System.Drawing.Point(0, 0)
        Me.abBeginning.Margin = New System.Windows.Forms.Padding(0)
        Me.abBeginning.Name = "abBeginning"
        Me.abBeginning.Size = New System.Drawing.Size(128, 128)
        Me.abBeginning.TabIndex = 35
        Me.abBeginning.Text = "HOME"
        '
        'abHome
        '
        Me.abHome.BorderWidth = 0.0!
        Me.abHome.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.abHome.ForeColorOutline = System.Drawing.Color.White
        Me.abHome.Image = CType(resources.GetObject("abHome.Image"), System.Drawing.Image)
        Me.abHome.Location = New System.Drawing.Point(0, 384)
        Me.abHome.Margin = New System.Windows.Forms.Padding(0)
        Me.abHome.Name = "abHome"
        Me.abHome.Size = New System.Drawing.Size(128, 128)
        Me.abHome.TabIndex = 36
        Me.abHome.Text = "HOME"
        '
        'abEnd
        '
        Me.abEnd.BorderWidth = 0.0!
        Me.abEnd.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.abEnd.ForeColorOutline = System.Drawing.Color.White
        Me.abEnd.Image = CType(resources.GetObject("abEnd.Image"), System.Drawing.Image)
        Me.abEnd.Location = New System.Drawing.Point(896, 384)
        Me.abEnd.Margin = New System.Windows.Forms.Padding(0)
        Me.abEnd.Name = "abEnd"
        Me.abEnd.Size = New System.Drawing.Size(128, 128)
        Me.abEnd.TabIndex = 37
        Me.abEnd.Text = "END"
        '
        'abCancel
        '
        Me.abCancel.BorderWidth = 0.0!
        Me.abCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.abCancel.ForeColorOutline = System.Drawing.Color.White
        Me.abCancel.Image = CType(resources.GetObject("abCancel.Image"), System.Drawing.Image)
        Me.abCancel.Location = New System.Drawing.Point(0, 128)
        Me.abCancel.Margin = New System.Windows.Forms.Padding(0)
        Me.abCancel.Name = "abCancel"
        Me.abCancel.Size = New System.Drawing.Size(128, 128)
        Me.abCancel.TabIndex = 38
        Me.abCancel.Text = "CANCEL"
        '
        'frmSaleProductMenu
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1024, 637)
        Me.ControlBox = False
        Me.Controls.Add(Me.abCancel)
        Me.Controls.Add(Me.abEnd)
        Me.Controls.Add(Me.abHome)
        Me.Controls.Add(Me.abBeginning)
        Me.Controls.Add(Me.abBack)
        Me.Controls.Add(Me.abNext)
        Me.Controls.Add(Me.abPrev)
        Me.Controls.Add(Me.abButton30)
        Me.Controls.Add(Me.abButton29)
        Me.Controls.Add(Me.abButton22)
        Me.Controls.Add(Me.abButton23)
        Me.Controls.Add(Me.abButton24)
        Me.Controls.Add(Me.abButton25)
        Me.Controls.Add(Me.abButton26)
        Me.Controls.Add(Me.abButton27)
        Me.Controls.Add(Me.abButton28)
        Me.Controls.Add(Me.abButton15)
        Me.Controls.Add(Me.abButton16)
        Me.Controls.Add(Me.abButton17)
        Me.Controls.Add(Me.abButton18)
        Me.Controls.Add(Me.abButton19)
        Me.Controls.Add(Me.abButton20)
        Me.Controls.Add(Me.abButton21)
        Me.Controls.Add(Me.abButton8)
        Me.Controls.Add(Me.abButton9)
        Me.Controls.Add(Me.abButton10)
        Me.Controls.Add(Me.abButton11)
        Me.Controls.Add(Me.abButton12)
        Me.Controls.Add(Me.abButton13)
        Me.Controls.Add(Me.abButton14)
        Me.Controls.Add(Me.abButton7)
        Me.Controls.Add(Me.abButton6)
        Me.Controls.Add(Me.abButton5)
        Me.Controls.Add(Me.abButton4)
        Me.Controls.Add(Me.abButton3)
        Me.Controls.Add(Me.abButton2)
        Me.Controls.Add(Me.abButton1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSaleProductMenu"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Template"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents abButton1 As GalneVan.AnimateButton
    Friend WithEvents abButton2 As GalneVan.AnimateButton
    Friend WithEvents abButton3 As GalneVan.AnimateButton
    Friend WithEvents abButton4 As GalneVan.AnimateButton
    Friend WithEvents abButton5 As GalneVan.AnimateButton
    Friend WithEvents abButton6 As GalneVan.AnimateButton
    Friend WithEvents abButton7 As GalneVan.AnimateButton
    Friend WithEvents abButton8 As GalneVan.AnimateButton
    Friend WithEvents abButton9 As GalneVan.AnimateButton
    Friend WithEvents abButton10 As GalneVan.AnimateButton
    Friend WithEvents abButton11 As GalneVan.AnimateButton
    Friend WithEvents abButton12 As GalneVan.AnimateButton
    Friend WithEvents abButton13 As GalneVan.AnimateButton
    Friend WithEvents abButton14 As GalneVan.AnimateButton
    Friend WithEvents abButton15 As GalneVan.AnimateButton
    Friend WithEvents abButton16 As GalneVan.AnimateButton
    Friend WithEvents abButton17 As GalneVan.AnimateButton
    Friend WithEvents abButton18 As GalneVan.AnimateButton
    Friend WithEvents abButton19 As GalneVan.AnimateButton
    Friend WithEvents abButton20 As GalneVan.AnimateButton
    Friend WithEvents abButton21 As GalneVan.AnimateButton
    Friend WithEvents abButton22 As GalneVan.AnimateButton
    Friend WithEvents abButton23 As GalneVan.AnimateButton
    Friend WithEvents abButton24 As GalneVan.AnimateButton
    Friend WithEvents abButton25 As GalneVan.AnimateButton
    Friend WithEvents abButton26 As GalneVan.AnimateButton
    Friend WithEvents abButton27 As GalneVan.AnimateButton
    Friend WithEvents abButton28 As GalneVan.AnimateButton
    Friend WithEvents abButton29 As GalneVan.AnimateButton
    Friend WithEvents abButton30 As GalneVan.AnimateButton
    Friend WithEvents abPrev As GalneVan.AnimateButton
    Friend WithEvents abNext As GalneVan.AnimateButton
    Friend WithEvents abBack As GalneVan.AnimateButton
    Friend WithEvents abBeginning As GalneVan.AnimateButton
    Friend WithEvents abHome As GalneVan.AnimateButton
    Friend WithEvents abEnd As GalneVan.AnimateButton
    Friend WithEvents abCancel As GalneVan.AnimateButton
End Class

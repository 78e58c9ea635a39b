<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPopupProductMenu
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPopupProductMenu))
        Me.timSuccessTimer = New System.Windows.Forms.Timer(Me.components)
        Me.pnlLeft = New System.Windows.Forms.Panel()
        Me.abBeginning = New GalneVan.ProductMenuButton()
        Me.abBack = New GalneVan.ProductMenuButton()
        Me.abPrevPage = New GalneVan.ProductMenuButton()
        Me.abFirstPage = New GalneVan.ProductMenuButton()
        Me.pnlRight = New System.Windows.Forms.Panel()
        Me.abCancel = New GalneVan.ProductMenuButton()
        Me.abLastPage = New GalneVan.ProductMenuButton()
        Me.abNextPage = New GalneVan.ProductMenuButton()
        Me.tlpButtons = New System.Windows.Forms.TableLayoutPanel()
        Me.abButton1 = New GalneVan.ProductMenuButton()
        Me.abButton2 = New GalneVan.ProductMenuButton()
        Me.abButton3 = New GalneVan.ProductMenuButton()
        Me.abButton30 = New GalneVan.ProductMenuButton()
        Me.abButton4 = New GalneVan.ProductMenuButton()
        Me.abButton29 = New GalneVan.ProductMenuButton()
        Me.abButton5 = New GalneVan.ProductMenuButton()
        Me.abButton28 = New GalneVan.ProductMenuButton()
        Me.abButton27 = New GalneVan.ProductMenuButton()
        Me.abButton26 = New GalneVan.ProductMenuButton()
        Me.abButton25 = New GalneVan.ProductMenuButton()
        Me.abButton24 = New GalneVan.ProductMenuButton()
        Me.abButton23 = New GalneVan.ProductMenuButton()
        Me.abButton22 = New GalneVan.ProductMenuButton()
        Me.abButton6 = New GalneVan.ProductMenuButton()
        Me.abButton7 = New GalneVan.ProductMenuButton()
        Me.abButton8 = New GalneVan.ProductMenuButton()
        Me.abButton9 = New GalneVan.ProductMenuButton()
        Me.abButton10 = New GalneVan.ProductMenuButton()
        Me.abButton11 = New GalneVan.ProductMenuButton()
        Me.abButton12 = New GalneVan.ProductMenuButton()
        Me.abButton21 = New GalneVan.ProductMenuButton()
        Me.abButton20 = New GalneVan.ProductMenuButton()
        Me.abButton19 = New GalneVan.ProductMenuButton()
        Me.abButton18 = New GalneVan.ProductMenuButton()
        Me.abButton17 = New GalneVan.ProductMenuButton()
        Me.abButton16 = New GalneVan.ProductMenuButton()
        Me.abButton15 = New GalneVan.ProductMenuButton()
        Me.abButton13 = New GalneVan.ProductMenuButton()
        Me.abButton14 = New GalneVan.ProductMenuButton()
        Me.pnlLeft.SuspendLayout()
        Me.pnlRight.SuspendLayout()
        Me.tlpButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'timSuccessTimer
        '
        Me.timSuccessTimer.Interval = 250
        '
        'pnlLeft
        '
        Me.pnlLeft.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnlLeft.Controls.Add(Me.abBeginning)
        Me.pnlLeft.Controls.Add(Me.abBack)
        Me.pnlLeft.Controls.Add(Me.abPrevPage)
        Me.pnlLeft.Controls.Add(Me.abFirstPage)
        Me.pnlLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlLeft.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(128, 640)
        Me.pnlLeft.TabIndex = 37
        '
        'abBeginning
        '
        Me.abBeginning.BorderWidth = 0!
        Me.abBeginning.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.abBeginning.ForeColorOutline = System.Drawing.Color.White
        Me.abBeginning.Image = CType(resources.GetObject("abBeginning.Image"), System.Drawing.Image)
        Me.abBeginning.Location = New System.Drawing.Point(0, 0)
        Me.abBeginning.Margin = New System.Windows.Forms.Padding(0)
        Me.abBeginning.Name = "abBeginning"
        Me.abBeginning.Size = New System.Drawing.Size(128, 128)
        Me.abBeginning.TabIndex = 30
        Me.abBeginning.Text = "HOME"
        '
        'abBack
        '
        Me.abBack.BorderWidth = 0!
        Me.abBack.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.abBack.ForeColorOutline = System.Drawing.Color.White
        Me.abBack.Image = CType(resources.GetObject("abBack.Image"), System.Drawing.Image)
        Me.abBack.Location = New System.Drawing.Point(0, 128)
        Me.abBack.Margin = New System.Windows.Forms.Padding(0)
        Me.abBack.Name = "abBack"
        Me.abBack.Size = New System.Drawing.Size(128, 128)
        Me.abBack.TabIndex = 32
        Me.abBack.Text = "UP"
        '
        'abPrevPage
        '
        Me.abPrevPage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.abPrevPage.BorderWidth = 0!
        Me.abPrevPage.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.abPrevPage.ForeColorOutline = System.Drawing.Color.White
        Me.abPrevPage.Image = CType(resources.GetObject("abPrevPage.Image"), System.Drawing.Image)
        Me.abPrevPage.Location = New System.Drawing.Point(0, 512)
        Me.abPrevPage.Margin = New System.Windows.Forms.Padding(0)
        Me.abPrevPage.Name = "abPrevPage"
        Me.abPrevPage.Size = New System.Drawing.Size(128, 128)
        Me.abPrevPage.TabIndex = 35
        Me.abPrevPage.Text = "PREV PAGE"
        '
        'abFirstPage
        '
        Me.abFirstPage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.abFirstPage.BorderWidth = 0!
        Me.abFirstPage.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.abFirstPage.ForeColorOutline = System.Drawing.Color.White
        Me.abFirstPage.Image = CType(resources.GetObject("abFirstPage.Image"), System.Drawing.Image)
        Me.abFirstPage.Location = New System.Drawing.Point(0, 384)
        Me.abFirstPage.Margin = New System.Windows.Forms.Padding(0)
        Me.abFirstPage.Name = "abFirstPage"
        Me.abFirstPage.Size = New System.Drawing.Size(128, 128)
        Me.abFirstPage.TabIndex = 33
        Me.abFirstPage.Text = "HOME"
        '
        'pnlRight
        '
        Me.pnlRight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlRight.Controls.Add(Me.abCancel)
        Me.pnlRight.Controls.Add(Me.abLastPage)
        Me.pnlRight.Controls.Add(Me.abNextPage)
        Me.pnlRight.Location = New System.Drawing.Point(896, 0)
        Me.pnlRight.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlRight.Name = "pnlRight"
        Me.pnlRight.Size = New System.Drawing.Size(128, 640)
        Me.pnlRight.TabIndex = 38
        '
        'abCancel
        '
        Me.abCancel.BorderWidth = 0!
        Me.abCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.abCancel.ForeColorOutline = System.Drawing.Color.White
        Me.abCancel.Image = CType(resources.GetObject("abCancel.Image"), System.Drawing.Image)
        Me.abCancel.Location = New System.Drawing.Point(0, 0)
        Me.abCancel.Margin = New System.Windows.Forms.Padding(0)
        Me.abCancel.Name = "abCancel"
        Me.abCancel.Size = New System.Drawing.Size(128, 128)
        Me.abCancel.TabIndex = 31
        Me.abCancel.Text = "CANCEL"
        '
        'abLastPage
        '
        Me.abLastPage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.abLastPage.BorderWidth = 0!
        Me.abLastPage.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.abLastPage.ForeColorOutline = System.Drawing.Color.White
        Me.abLastPage.Image = CType(resources.GetObject("abLastPage.Image"), System.Drawing.Image)
        Me.abLastPage.Location = New System.Drawing.Point(0, 384)
        Me.abLastPage.Margin = New System.Windows.Forms.Padding(0)
        Me.abLastPage.Name = "abLastPage"
        Me.abLastPage.Size = New System.Drawing.Size(128, 128)
        Me.abLastPage.TabIndex = 34
        Me.abLastPage.Text = "END"
        '
        'abNextPage
        '
        Me.abNextPage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.abNextPage.BorderWidth = 0!
        Me.abNextPage.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.abNextPage.ForeColorOutline = System.Drawing.Color.White
        Me.abNextPage.Image = CType(resources.GetObject("abNextPage.Image"), System.Drawing.Image)
        Me.abNextPage.Location = New System.Drawing.Point(0, 512)
        Me.abNextPage.Margin = New System.Windows.Forms.Padding(0)
        Me.abNextPage.Name = "abNextPage"
        Me.abNextPage.Size = New System.Drawing.Size(128, 128)
        Me.abNextPage.TabIndex = 36
        Me.abNextPage.Text = "NEXT PAGE"
        '
        'tlpButtons
        '
        Me.tlpButtons.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpButtons.ColumnCount = 6
        Me.tlpButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.tlpButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.tlpButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.tlpButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.tlpButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.tlpButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.tlpButtons.Controls.Add(Me.abButton1, 0, 0)
        Me.tlpButtons.Controls.Add(Me.abButton2, 1, 0)
        Me.tlpButtons.Controls.Add(Me.abButton3, 2, 0)
        Me.tlpButtons.Controls.Add(Me.abButton30, 5, 4)
        Me.tlpButtons.Controls.Add(Me.abButton4, 3, 0)
        Me.tlpButtons.Controls.Add(Me.abButton29, 4, 4)
        Me.tlpButtons.Controls.Add(Me.abButton5, 4, 0)
        Me.tlpButtons.Controls.Add(Me.abButton28, 3, 4)
        Me.tlpButtons.Controls.Add(Me.abButton27, 2, 4)
        Me.tlpButtons.Controls.Add(Me.abButton26, 1, 4)
        Me.tlpButtons.Controls.Add(Me.abButton25, 0, 4)
        Me.tlpButtons.Controls.Add(Me.abButton24, 5, 3)
        Me.tlpButtons.Controls.Add(Me.abButton23, 4, 3)
        Me.tlpButtons.Controls.Add(Me.abButton22, 3, 3)
        Me.tlpButtons.Controls.Add(Me.abButton6, 5, 0)
        Me.tlpButtons.Controls.Add(Me.abButton7, 0, 1)
        Me.tlpButtons.Controls.Add(Me.abButton8, 1, 1)
        Me.tlpButtons.Controls.Add(Me.abButton9, 2, 1)
        Me.tlpButtons.Controls.Add(Me.abButton10, 3, 1)
        Me.tlpButtons.Controls.Add(Me.abButton11, 4, 1)
        Me.tlpButtons.Controls.Add(Me.abButton12, 5, 1)
        Me.tlpButtons.Controls.Add(Me.abButton21, 2, 3)
        Me.tlpButtons.Controls.Add(Me.abButton20, 1, 3)
        Me.tlpButtons.Controls.Add(Me.abButton19, 0, 3)
        Me.tlpButtons.Controls.Add(Me.abButton18, 5, 2)
        Me.tlpButtons.Controls.Add(Me.abButton17, 4, 2)
        Me.tlpButtons.Controls.Add(Me.abButton16, 3, 2)
        Me.tlpButtons.Controls.Add(Me.abButton15, 2, 2)
        Me.tlpButtons.Controls.Add(Me.abButton13, 0, 2)
        Me.tlpButtons.Controls.Add(Me.abButton14, 1, 2)
        Me.tlpButtons.Location = New System.Drawing.Point(128, 0)
        Me.tlpButtons.Margin = New System.Windows.Forms.Padding(0)
        Me.tlpButtons.Name = "tlpButtons"
        Me.tlpButtons.RowCount = 5
        Me.tlpButtons.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlpButtons.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlpButtons.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlpButtons.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlpButtons.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlpButtons.Size = New System.Drawing.Size(768, 640)
        Me.tlpButtons.TabIndex = 39
        '
        'abButton1
        '
        Me.abButton1.BorderWidth = 2.0!
        Me.abButton1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.abButton1.ForeColorOutline = System.Drawing.Color.White
        Me.abButton1.Location = New System.Drawing.Point(0, 0)
        Me.abButton1.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton1.Name = "abButton1"
        Me.abButton1.Size = New System.Drawing.Size(127, 128)
        Me.abButton1.TabIndex = 0
        Me.abButton1.Visible = False
        '
        'abButton2
        '
        Me.abButton2.BorderWidth = 2.0!
        Me.abButton2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.abButton2.ForeColorOutline = System.Drawing.Color.White
        Me.abButton2.Location = New System.Drawing.Point(127, 0)
        Me.abButton2.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton2.Name = "abButton2"
        Me.abButton2.Size = New System.Drawing.Size(127, 128)
        Me.abButton2.TabIndex = 1
        Me.abButton2.Visible = False
        '
        'abButton3
        '
        Me.abButton3.BorderWidth = 2.0!
        Me.abButton3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.abButton3.ForeColorOutline = System.Drawing.Color.White
        Me.abButton3.Location = New System.Drawing.Point(254, 0)
        Me.abButton3.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton3.Name = "abButton3"
        Me.abButton3.Size = New System.Drawing.Size(127, 128)
        Me.abButton3.TabIndex = 2
        Me.abButton3.Visible = False
        '
        'abButton30
        '
        Me.abButton30.BorderWidth = 2.0!
        Me.abButton30.Dock = System.Windows.Forms.DockStyle.Fill
        Me.abButton30.ForeColorOutline = System.Drawing.Color.White
        Me.abButton30.Location = New System.Drawing.Point(635, 512)
        Me.abButton30.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton30.Name = "abButton30"
        Me.abButton30.Size = New System.Drawing.Size(133, 128)
        Me.abButton30.TabIndex = 29
        Me.abButton30.Visible = False
        '
        'abButton4
        '
        Me.abButton4.BorderWidth = 2.0!
        Me.abButton4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.abButton4.ForeColorOutline = System.Drawing.Color.White
        Me.abButton4.Location = New System.Drawing.Point(381, 0)
        Me.abButton4.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton4.Name = "abButton4"
        Me.abButton4.Size = New System.Drawing.Size(127, 128)
        Me.abButton4.TabIndex = 3
        Me.abButton4.Visible = False
        '
        'abButton29
        '
        Me.abButton29.BorderWidth = 2.0!
        Me.abButton29.Dock = System.Windows.Forms.DockStyle.Fill
        Me.abButton29.ForeColorOutline = System.Drawing.Color.White
        Me.abButton29.Location = New System.Drawing.Point(508, 512)
        Me.abButton29.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton29.Name = "abButton29"
        Me.abButton29.Size = New System.Drawing.Size(127, 128)
        Me.abButton29.TabIndex = 28
        Me.abButton29.Visible = False
        '
        'abButton5
        '
        Me.abButton5.BorderWidth = 2.0!
        Me.abButton5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.abButton5.ForeColorOutline = System.Drawing.Color.White
        Me.abButton5.Location = New System.Drawing.Point(508, 0)
        Me.abButton5.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton5.Name = "abButton5"
        Me.abButton5.Size = New System.Drawing.Size(127, 128)
        Me.abButton5.TabIndex = 4
        Me.abButton5.Visible = False
        '
        'abButton28
        '
        Me.abButton28.BorderWidth = 2.0!
        Me.abButton28.Dock = System.Windows.Forms.DockStyle.Fill
        Me.abButton28.ForeColorOutline = System.Drawing.Color.White
        Me.abButton28.Location = New System.Drawing.Point(381, 512)
        Me.abButton28.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton28.Name = "abButton28"
        Me.abButton28.Size = New System.Drawing.Size(127, 128)
        Me.abButton28.TabIndex = 27
        Me.abButton28.Visible = False
        '
        'abButton27
        '
        Me.abButton27.BorderWidth = 2.0!
        Me.abButton27.Dock = System.Windows.Forms.DockStyle.Fill
        Me.abButton27.ForeColorOutline = System.Drawing.Color.White
        Me.abButton27.Location = New System.Drawing.Point(254, 512)
        Me.abButton27.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton27.Name = "abButton27"
        Me.abButton27.Size = New System.Drawing.Size(127, 128)
        Me.abButton27.TabIndex = 26
        Me.abButton27.Visible = False
        '
        'abButton26
        '
        Me.abButton26.BorderWidth = 2.0!
        Me.abButton26.Dock = System.Windows.Forms.DockStyle.Fill
        Me.abButton26.ForeColorOutline = System.Drawing.Color.White
        Me.abButton26.Location = New System.Drawing.Point(127, 512)
        Me.abButton26.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton26.Name = "abButton26"
        Me.abButton26.Size = New System.Drawing.Size(127, 128)
        Me.abButton26.TabIndex = 25
        Me.abButton26.Visible = False
        '
        'abButton25
        '
        Me.abButton25.BorderWidth = 2.0!
        Me.abButton25.Dock = System.Windows.Forms.DockStyle.Fill
        Me.abButton25.ForeColorOutline = System.Drawing.Color.White
        Me.abButton25.Location = New System.Drawing.Point(0, 512)
        Me.abButton25.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton25.Name = "abButton25"
        Me.abButton25.Size = New System.Drawing.Size(127, 128)
        Me.abButton25.TabIndex = 24
        Me.abButton25.Visible = False
        '
        'abButton24
        '
        Me.abButton24.BorderWidth = 2.0!
        Me.abButton24.Dock = System.Windows.Forms.DockStyle.Fill
        Me.abButton24.ForeColorOutline = System.Drawing.Color.White
        Me.abButton24.Location = New System.Drawing.Point(635, 384)
        Me.abButton24.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton24.Name = "abButton24"
        Me.abButton24.Size = New System.Drawing.Size(133, 128)
        Me.abButton24.TabIndex = 23
        Me.abButton24.Visible = False
        '
        'abButton23
        '
        Me.abButton23.BorderWidth = 2.0!
        Me.abButton23.Dock = System.Windows.Forms.DockStyle.Fill
        Me.abButton23.ForeColorOutline = System.Drawing.Color.White
        Me.abButton23.Location = New System.Drawing.Point(508, 384)
        Me.abButton23.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton23.Name = "abButton23"
        Me.abButton23.Size = New System.Drawing.Size(127, 128)
        Me.abButton23.TabIndex = 22
        Me.abButton23.Visible = False
        '
        'abButton22
        '
        Me.abButton22.BorderWidth = 2.0!
        Me.abButton22.Dock = System.Windows.Forms.DockStyle.Fill
        Me.abButton22.ForeColorOutline = System.Drawing.Color.White
        Me.abButton22.Location = New System.Drawing.Point(381, 384)
        Me.abButton22.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton22.Name = "abButton22"
        Me.abButton22.Size = New System.Drawing.Size(127, 128)
        Me.abButton22.TabIndex = 21
        Me.abButton22.Visible = False
        '
        'abButton6
        '
        Me.abButton6.BorderWidth = 2.0!
        Me.abButton6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.abButton6.ForeColorOutline = System.Drawing.Color.White
        Me.abButton6.Location = New System.Drawing.Point(635, 0)
        Me.abButton6.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton6.Name = "abButton6"
        Me.abButton6.Size = New System.Drawing.Size(133, 128)
        Me.abButton6.TabIndex = 5
        Me.abButton6.Visible = False
        '
        'abButton7
        '
        Me.abButton7.BorderWidth = 2.0!
        Me.abButton7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.abButton7.ForeColorOutline = System.Drawing.Color.White
        Me.abButton7.Location = New System.Drawing.Point(0, 128)
        Me.abButton7.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton7.Name = "abButton7"
        Me.abButton7.Size = New System.Drawing.Size(127, 128)
        Me.abButton7.TabIndex = 6
        Me.abButton7.Visible = False
        '
        'abButton8
        '
        Me.abButton8.BorderWidth = 2.0!
        Me.abButton8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.abButton8.ForeColorOutline = System.Drawing.Color.White
        Me.abButton8.Location = New System.Drawing.Point(127, 128)
        Me.abButton8.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton8.Name = "abButton8"
        Me.abButton8.Size = New System.Drawing.Size(127, 128)
        Me.abButton8.TabIndex = 7
        Me.abButton8.Visible = False
        '
        'abButton9
        '
        Me.abButton9.BorderWidth = 2.0!
        Me.abButton9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.abButton9.ForeColorOutline = System.Drawing.Color.White
        Me.abButton9.Location = New System.Drawing.Point(254, 128)
        Me.abButton9.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton9.Name = "abButton9"
        Me.abButton9.Size = New System.Drawing.Size(127, 128)
        Me.abButton9.TabIndex = 8
        Me.abButton9.Visible = False
        '
        'abButton10
        '
        Me.abButton10.BorderWidth = 2.0!
        Me.abButton10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.abButton10.ForeColorOutline = System.Drawing.Color.White
        Me.abButton10.Location = New System.Drawing.Point(381, 128)
        Me.abButton10.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton10.Name = "abButton10"
        Me.abButton10.Size = New System.Drawing.Size(127, 128)
        Me.abButton10.TabIndex = 9
        Me.abButton10.Visible = False
        '
        'abButton11
        '
        Me.abButton11.BorderWidth = 2.0!
        Me.abButton11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.abButton11.ForeColorOutline = System.Drawing.Color.White
        Me.abButton11.Location = New System.Drawing.Point(508, 128)
        Me.abButton11.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton11.Name = "abButton11"
        Me.abButton11.Size = New System.Drawing.Size(127, 128)
        Me.abButton11.TabIndex = 10
        Me.abButton11.Visible = False
        '
        'abButton12
        '
        Me.abButton12.BorderWidth = 2.0!
        Me.abButton12.Dock = System.Windows.Forms.DockStyle.Fill
        Me.abButton12.ForeColorOutline = System.Drawing.Color.White
        Me.abButton12.Location = New System.Drawing.Point(635, 128)
        Me.abButton12.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton12.Name = "abButton12"
        Me.abButton12.Size = New System.Drawing.Size(133, 128)
        Me.abButton12.TabIndex = 11
        Me.abButton12.Visible = False
        '
        'abButton21
        '
        Me.abButton21.BorderWidth = 2.0!
        Me.abButton21.Dock = System.Windows.Forms.DockStyle.Fill
        Me.abButton21.ForeColorOutline = System.Drawing.Color.White
        Me.abButton21.Location = New System.Drawing.Point(254, 384)
        Me.abButton21.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton21.Name = "abButton21"
        Me.abButton21.Size = New System.Drawing.Size(127, 128)
        Me.abButton21.TabIndex = 20
        Me.abButton21.Visible = False
        '
        'abButton20
        '
        Me.abButton20.BorderWidth = 2.0!
        Me.abButton20.Dock = System.Windows.Forms.DockStyle.Fill
        Me.abButton20.ForeColorOutline = System.Drawing.Color.White
        Me.abButton20.Location = New System.Drawing.Point(127, 384)
        Me.abButton20.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton20.Name = "abButton20"
        Me.abButton20.Size = New System.Drawing.Size(127, 128)
        Me.abButton20.TabIndex = 19
        Me.abButton20.Visible = False
        '
        'abButton19
        '
        Me.abButton19.BorderWidth = 2.0!
        Me.abButton19.Dock = System.Windows.Forms.DockStyle.Fill
        Me.abButton19.ForeColorOutline = System.Drawing.Color.White
        Me.abButton19.Location = New System.Drawing.Point(0, 384)
        Me.abButton19.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton19.Name = "abButton19"
        Me.abButton19.Size = New System.Drawing.Size(127, 128)
        Me.abButton19.TabIndex = 18
        Me.abButton19.Visible = False
        '
        'abButton18
        '
        Me.abButton18.BorderWidth = 2.0!
        Me.abButton18.Dock = System.Windows.Forms.DockStyle.Fill
        Me.abButton18.ForeColorOutline = System.Drawing.Color.White
        Me.abButton18.Location = New System.Drawing.Point(635, 256)
        Me.abButton18.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton18.Name = "abButton18"
        Me.abButton18.Size = New System.Drawing.Size(133, 128)
        Me.abButton18.TabIndex = 17
        Me.abButton18.Visible = False
        '
        'abButton17
        '
        Me.abButton17.BorderWidth = 2.0!
        Me.abButton17.Dock = System.Windows.Forms.DockStyle.Fill
        Me.abButton17.ForeColorOutline = System.Drawing.Color.White
        Me.abButton17.Location = New System.Drawing.Point(508, 256)
        Me.abButton17.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton17.Name = "abButton17"
        Me.abButton17.Size = New System.Drawing.Size(127, 128)
        Me.abButton17.TabIndex = 16
        Me.abButton17.Visible = False
        '
        'abButton16
        '
        Me.abButton16.BorderWidth = 2.0!
        Me.abButton16.Dock = System.Windows.Forms.DockStyle.Fill
        Me.abButton16.ForeColorOutline = System.Drawing.Color.White
        Me.abButton16.Location = New System.Drawing.Point(381, 256)
        Me.abButton16.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton16.Name = "abButton16"
        Me.abButton16.Size = New System.Drawing.Size(127, 128)
        Me.abButton16.TabIndex = 15
        Me.abButton16.Visible = False
        '
        'abButton15
        '
        Me.abButton15.BorderWidth = 2.0!
        Me.abButton15.Dock = System.Windows.Forms.DockStyle.Fill
        Me.abButton15.ForeColorOutline = System.Drawing.Color.White
        Me.abButton15.Location = New System.Drawing.Point(254, 256)
        Me.abButton15.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton15.Name = "abButton15"
        Me.abButton15.Size = New System.Drawing.Size(127, 128)
        Me.abButton15.TabIndex = 14
        Me.abButton15.Visible = False
        '
        'abButton13
        '
        Me.abButton13.BorderWidth = 2.0!
        Me.abButton13.Dock = System.Windows.Forms.DockStyle.Fill
        Me.abButton13.ForeColorOutline = System.Drawing.Color.White
        Me.abButton13.Location = New System.Drawing.Point(0, 256)
        Me.abButton13.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton13.Name = "abButton13"
        Me.abButton13.Size = New System.Drawing.Size(127, 128)
        Me.abButton13.TabIndex = 12
        Me.abButton13.Visible = False
        '
        'abButton14
        '
        Me.abButton14.BorderWidth = 2.0!
        Me.abButton14.Dock = System.Windows.Forms.DockStyle.Fill
        Me.abButton14.ForeColorOutline = System.Drawing.Color.White
        Me.abButton14.Location = New System.Drawing.Point(127, 256)
        Me.abButton14.Margin = New System.Windows.Forms.Padding(0)
        Me.abButton14.Name = "abButton14"
        Me.abButton14.Size = New System.Drawing.Size(127, 128)
        Me.abButton14.TabIndex = 13
        Me.abButton14.Visible = False
        '
        'frmPopupProductMenu
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1024, 640)
        Me.Controls.Add(Me.tlpButtons)
        Me.Controls.Add(Me.pnlRight)
        Me.Controls.Add(Me.pnlLeft)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPopupProductMenu"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Product Menu"
        Me.pnlLeft.ResumeLayout(False)
        Me.pnlRight.ResumeLayout(False)
        Me.tlpButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents abCancel As ProductMenuButton
    Friend WithEvents abLastPage As ProductMenuButton
    Friend WithEvents abFirstPage As ProductMenuButton
    Friend WithEvents abBeginning As ProductMenuButton
    Friend WithEvents abBack As ProductMenuButton
    Friend WithEvents abNextPage As ProductMenuButton
    Friend WithEvents abPrevPage As ProductMenuButton
    Friend WithEvents abButton30 As ProductMenuButton
    Friend WithEvents abButton29 As ProductMenuButton
    Friend WithEvents abButton22 As ProductMenuButton
    Friend WithEvents abButton23 As ProductMenuButton
    Friend WithEvents abButton24 As ProductMenuButton
    Friend WithEvents abButton25 As ProductMenuButton
    Friend WithEvents abButton26 As ProductMenuButton
    Friend WithEvents abButton27 As ProductMenuButton
    Friend WithEvents abButton28 As ProductMenuButton
    Friend WithEvents abButton15 As ProductMenuButton
    Friend WithEvents abButton16 As ProductMenuButton
    Friend WithEvents abButton17 As ProductMenuButton
    Friend WithEvents abButton18 As ProductMenuButton
    Friend WithEvents abButton19 As ProductMenuButton
    Friend WithEvents abButton20 As ProductMenuButton
    Friend WithEvents abButton21 As ProductMenuButton
    Friend WithEvents abButton8 As ProductMenuButton
    Friend WithEvents abButton9 As ProductMenuButton
    Friend WithEvents abButton10 As ProductMenuButton
    Friend WithEvents abButton11 As ProductMenuButton
    Friend WithEvents abButton12 As ProductMenuButton
    Friend WithEvents abButton13 As ProductMenuButton
    Friend WithEvents abButton14 As ProductMenuButton
    Friend WithEvents abButton7 As ProductMenuButton
    Friend WithEvents abButton6 As ProductMenuButton
    Friend WithEvents abButton5 As ProductMenuButton
    Friend WithEvents abButton4 As ProductMenuButton
    Friend WithEvents abButton3 As ProductMenuButton
    Friend WithEvents abButton2 As ProductMenuButton
    Friend WithEvents abButton1 As ProductMenuButton
    Private WithEvents timSuccessTimer As System.Windows.Forms.Timer
    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
    Friend WithEvents pnlRight As System.Windows.Forms.Panel
    Friend WithEvents tlpButtons As System.Windows.Forms.TableLayoutPanel
End Class

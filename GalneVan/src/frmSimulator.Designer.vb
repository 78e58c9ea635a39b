<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSimulator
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSimulator))
        Me.txtScaleNewWeight = New System.Windows.Forms.TextBox
        Me.butScaleSet = New System.Windows.Forms.Button
        Me.gbScale = New System.Windows.Forms.GroupBox
        Me.lblScaleCurrentWeight = New System.Windows.Forms.Label
        Me.lblScaleActive = New System.Windows.Forms.Label
        Me.lblScaleOpen = New System.Windows.Forms.Label
        Me.timScaleTimer = New System.Windows.Forms.Timer(Me.components)
        Me.gbScannerEan128 = New System.Windows.Forms.GroupBox
        Me.txtScannerEan128Quantity = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.txtScannerEan128PricePerUnit = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.butScannerEan128Scan = New System.Windows.Forms.Button
        Me.txtScannerEan128Serial = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtScannerEan128Price = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtScannerEan128Weight = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtScannerEan128Code = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.gbScannerRaw = New System.Windows.Forms.GroupBox
        Me.butScannerRawScan = New System.Windows.Forms.Button
        Me.txtScannerRaw = New System.Windows.Forms.TextBox
        Me.gbScannerEan13 = New System.Windows.Forms.GroupBox
        Me.butScannerEan13VarScan = New System.Windows.Forms.Button
        Me.txtScannerEan13VarPrice = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtScannerEan13VarCode = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblScannerActive = New System.Windows.Forms.Label
        Me.lblScannerOpen = New System.Windows.Forms.Label
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblLineDisplayOpen = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.lblCashDrawerOpen = New System.Windows.Forms.Label
        Me.lblPrinter1Open = New System.Windows.Forms.Label
        Me.lblPrinter2Open = New System.Windows.Forms.Label
        Me.gbLineDisplay = New System.Windows.Forms.GroupBox
        Me.ldcLineDisplay = New GalneVan.LineDisplayControl
        Me.gbCashDrawer = New System.Windows.Forms.GroupBox
        Me.lblCashDrawerClosedState = New System.Windows.Forms.Label
        Me.lblCashDrawerPopState = New System.Windows.Forms.Label
        Me.cbCashDrawerStuck = New System.Windows.Forms.CheckBox
        Me.butCashDrawerClose = New System.Windows.Forms.Button
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.timCashDrawerTimer = New System.Windows.Forms.Timer(Me.components)
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tpScanner = New System.Windows.Forms.TabPage
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
        Me.lbPrinter1Receipts = New System.Windows.Forms.ListBox
        Me.rpPrinter1 = New GalneVan.ReceiptPreview
        Me.butPrinter1Save = New System.Windows.Forms.Button
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel
        Me.butPrinter2Save = New System.Windows.Forms.Button
        Me.rpPrinter2 = New GalneVan.ReceiptPreview
        Me.lbPrinter2Receipts = New System.Windows.Forms.ListBox
        Me.gbScale.SuspendLayout()
        Me.gbScannerEan128.SuspendLayout()
        Me.gbScannerRaw.SuspendLayout()
        Me.gbScannerEan13.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.gbLineDisplay.SuspendLayout()
        Me.gbCashDrawer.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.tpScanner.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtScaleNewWeight
        '
        Me.txtScaleNewWeight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtScaleNewWeight.Location = New System.Drawing.Point(6, 37)
        Me.txtScaleNewWeight.Name = "txtScaleNewWeight"
        Me.txtScaleNewWeight.Size = New System.Drawing.Size(274, 20)
        Me.txtScaleNewWeight.TabIndex = 0
        Me.txtScaleNewWeight.Text = "0"
        '
        'butScaleSet
        '
        Me.butScaleSet.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butScaleSet.Location = New System.Drawing.Point(286, 35)
        Me.butScaleSet.Name = "butScaleSet"
        Me.butScaleSet.Size = New System.Drawing.Size(75, 23)
        Me.butScaleSet.TabIndex = 1
        Me.butScaleSet.Text = "Set"
        Me.butScaleSet.UseVisualStyleBackColor = True
        '
        'gbScale
        '
        Me.gbScale.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbScale.Controls.Add(Me.lblScaleCurrentWeight)
        Me.gbScale.Controls.Add(Me.butScaleSet)
        Me.gbScale.Controls.Add(Me.txtScaleNewWeight)
        Me.gbScale.Location = New System.Drawing.Point(6, 6)
        Me.gbScale.Name = "gbScale"
        Me.gbScale.Size = New System.Drawing.Size(367, 64)
        Me.gbScale.TabIndex = 2
        Me.gbScale.TabStop = False
        Me.gbScale.Text = "Scale"
        '
        'lblScaleCurrentWeight
        '
        Me.lblScaleCurrentWeight.AutoSize = True
        Me.lblScaleCurrentWeight.Location = New System.Drawing.Point(6, 16)
        Me.lblScaleCurrentWeight.Name = "lblScaleCurrentWeight"
        Me.lblScaleCurrentWeight.Size = New System.Drawing.Size(105, 13)
        Me.lblScaleCurrentWeight.TabIndex = 2
        Me.lblScaleCurrentWeight.Text = "Current Weight: 0 kg"
        '
        'lblScaleActive
        '
        Me.lblScaleActive.AutoSize = True
        Me.lblScaleActive.ForeColor = System.Drawing.Color.Red
        Me.lblScaleActive.Location = New System.Drawing.Point(136, 0)
        Me.lblScaleActive.Name = "lblScaleActive"
        Me.lblScaleActive.Size = New System.Drawing.Size(45, 13)
        Me.lblScaleActive.TabIndex = 2
        Me.lblScaleActive.Text = "Inactive"
        '
        'lblScaleOpen
        '
        Me.lblScaleOpen.AutoSize = True
        Me.lblScaleOpen.ForeColor = System.Drawing.Color.Red
        Me.lblScaleOpen.Location = New System.Drawing.Point(76, 0)
        Me.lblScaleOpen.Name = "lblScaleOpen"
        Me.lblScaleOpen.Size = New System.Drawing.Size(39, 13)
        Me.lblScaleOpen.TabIndex = 1
        Me.lblScaleOpen.Text = "Closed"
        '
        'timScaleTimer
        '
        Me.timScaleTimer.Enabled = True
        '
        'gbScannerEan128
        '
        Me.gbScannerEan128.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbScannerEan128.Controls.Add(Me.txtScannerEan128Quantity)
        Me.gbScannerEan128.Controls.Add(Me.Label16)
        Me.gbScannerEan128.Controls.Add(Me.txtScannerEan128PricePerUnit)
        Me.gbScannerEan128.Controls.Add(Me.Label15)
        Me.gbScannerEan128.Controls.Add(Me.butScannerEan128Scan)
        Me.gbScannerEan128.Controls.Add(Me.txtScannerEan128Serial)
        Me.gbScannerEan128.Controls.Add(Me.Label8)
        Me.gbScannerEan128.Controls.Add(Me.txtScannerEan128Price)
        Me.gbScannerEan128.Controls.Add(Me.Label7)
        Me.gbScannerEan128.Controls.Add(Me.txtScannerEan128Weight)
        Me.gbScannerEan128.Controls.Add(Me.Label6)
        Me.gbScannerEan128.Controls.Add(Me.txtScannerEan128Code)
        Me.gbScannerEan128.Controls.Add(Me.Label5)
        Me.gbScannerEan128.Location = New System.Drawing.Point(367, 6)
        Me.gbScannerEan128.Name = "gbScannerEan128"
        Me.gbScannerEan128.Size = New System.Drawing.Size(367, 280)
        Me.gbScannerEan128.TabIndex = 2
        Me.gbScannerEan128.TabStop = False
        Me.gbScannerEan128.Text = "EAN128"
        '
        'txtScannerEan128Quantity
        '
        Me.txtScannerEan128Quantity.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtScannerEan128Quantity.Location = New System.Drawing.Point(110, 143)
        Me.txtScannerEan128Quantity.Name = "txtScannerEan128Quantity"
        Me.txtScannerEan128Quantity.Size = New System.Drawing.Size(251, 20)
        Me.txtScannerEan128Quantity.TabIndex = 11
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(6, 146)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(49, 13)
        Me.Label16.TabIndex = 10
        Me.Label16.Text = "Quantity:"
        '
        'txtScannerEan128PricePerUnit
        '
        Me.txtScannerEan128PricePerUnit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtScannerEan128PricePerUnit.Location = New System.Drawing.Point(110, 117)
        Me.txtScannerEan128PricePerUnit.Name = "txtScannerEan128PricePerUnit"
        Me.txtScannerEan128PricePerUnit.Size = New System.Drawing.Size(251, 20)
        Me.txtScannerEan128PricePerUnit.TabIndex = 9
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(6, 120)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(38, 13)
        Me.Label15.TabIndex = 8
        Me.Label15.Text = "$/unit:"
        '
        'butScannerEan128Scan
        '
        Me.butScannerEan128Scan.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butScannerEan128Scan.Enabled = False
        Me.butScannerEan128Scan.Location = New System.Drawing.Point(6, 247)
        Me.butScannerEan128Scan.Name = "butScannerEan128Scan"
        Me.butScannerEan128Scan.Size = New System.Drawing.Size(355, 27)
        Me.butScannerEan128Scan.TabIndex = 12
        Me.butScannerEan128Scan.Text = "Scan"
        Me.butScannerEan128Scan.UseVisualStyleBackColor = True
        '
        'txtScannerEan128Serial
        '
        Me.txtScannerEan128Serial.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtScannerEan128Serial.Location = New System.Drawing.Point(110, 91)
        Me.txtScannerEan128Serial.Name = "txtScannerEan128Serial"
        Me.txtScannerEan128Serial.Size = New System.Drawing.Size(251, 20)
        Me.txtScannerEan128Serial.TabIndex = 7
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 94)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(36, 13)
        Me.Label8.TabIndex = 6
        Me.Label8.Text = "Serial:"
        '
        'txtScannerEan128Price
        '
        Me.txtScannerEan128Price.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtScannerEan128Price.Location = New System.Drawing.Point(110, 65)
        Me.txtScannerEan128Price.Name = "txtScannerEan128Price"
        Me.txtScannerEan128Price.Size = New System.Drawing.Size(251, 20)
        Me.txtScannerEan128Price.TabIndex = 5
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 68)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(34, 13)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "Price:"
        '
        'txtScannerEan128Weight
        '
        Me.txtScannerEan128Weight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtScannerEan128Weight.Location = New System.Drawing.Point(110, 39)
        Me.txtScannerEan128Weight.Name = "txtScannerEan128Weight"
        Me.txtScannerEan128Weight.Size = New System.Drawing.Size(251, 20)
        Me.txtScannerEan128Weight.TabIndex = 3
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 42)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(44, 13)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "Weight:"
        '
        'txtScannerEan128Code
        '
        Me.txtScannerEan128Code.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtScannerEan128Code.Location = New System.Drawing.Point(110, 13)
        Me.txtScannerEan128Code.Name = "txtScannerEan128Code"
        Me.txtScannerEan128Code.Size = New System.Drawing.Size(251, 20)
        Me.txtScannerEan128Code.TabIndex = 1
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(98, 13)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Code (12-14 digits):"
        '
        'gbScannerRaw
        '
        Me.gbScannerRaw.Controls.Add(Me.butScannerRawScan)
        Me.gbScannerRaw.Controls.Add(Me.txtScannerRaw)
        Me.gbScannerRaw.Location = New System.Drawing.Point(6, 6)
        Me.gbScannerRaw.Name = "gbScannerRaw"
        Me.gbScannerRaw.Size = New System.Drawing.Size(355, 45)
        Me.gbScannerRaw.TabIndex = 0
        Me.gbScannerRaw.TabStop = False
        Me.gbScannerRaw.Text = "Raw"
        '
        'butScannerRawScan
        '
        Me.butScannerRawScan.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butScannerRawScan.Location = New System.Drawing.Point(274, 16)
        Me.butScannerRawScan.Name = "butScannerRawScan"
        Me.butScannerRawScan.Size = New System.Drawing.Size(75, 23)
        Me.butScannerRawScan.TabIndex = 1
        Me.butScannerRawScan.Text = "Scan"
        Me.butScannerRawScan.UseVisualStyleBackColor = True
        '
        'txtScannerRaw
        '
        Me.txtScannerRaw.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtScannerRaw.Location = New System.Drawing.Point(6, 19)
        Me.txtScannerRaw.Name = "txtScannerRaw"
        Me.txtScannerRaw.Size = New System.Drawing.Size(262, 20)
        Me.txtScannerRaw.TabIndex = 0
        '
        'gbScannerEan13
        '
        Me.gbScannerEan13.Controls.Add(Me.butScannerEan13VarScan)
        Me.gbScannerEan13.Controls.Add(Me.txtScannerEan13VarPrice)
        Me.gbScannerEan13.Controls.Add(Me.Label2)
        Me.gbScannerEan13.Controls.Add(Me.txtScannerEan13VarCode)
        Me.gbScannerEan13.Controls.Add(Me.Label1)
        Me.gbScannerEan13.Location = New System.Drawing.Point(6, 65)
        Me.gbScannerEan13.Name = "gbScannerEan13"
        Me.gbScannerEan13.Size = New System.Drawing.Size(355, 58)
        Me.gbScannerEan13.TabIndex = 1
        Me.gbScannerEan13.TabStop = False
        Me.gbScannerEan13.Text = "EAN13 Variable"
        '
        'butScannerEan13VarScan
        '
        Me.butScannerEan13VarScan.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butScannerEan13VarScan.Location = New System.Drawing.Point(274, 29)
        Me.butScannerEan13VarScan.Name = "butScannerEan13VarScan"
        Me.butScannerEan13VarScan.Size = New System.Drawing.Size(75, 23)
        Me.butScannerEan13VarScan.TabIndex = 4
        Me.butScannerEan13VarScan.Text = "Scan"
        Me.butScannerEan13VarScan.UseVisualStyleBackColor = True
        '
        'txtScannerEan13VarPrice
        '
        Me.txtScannerEan13VarPrice.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtScannerEan13VarPrice.Location = New System.Drawing.Point(168, 32)
        Me.txtScannerEan13VarPrice.Name = "txtScannerEan13VarPrice"
        Me.txtScannerEan13VarPrice.Size = New System.Drawing.Size(100, 20)
        Me.txtScannerEan13VarPrice.TabIndex = 3
        Me.txtScannerEan13VarPrice.Text = "0.00"
        Me.txtScannerEan13VarPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(165, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(31, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Price"
        '
        'txtScannerEan13VarCode
        '
        Me.txtScannerEan13VarCode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtScannerEan13VarCode.Location = New System.Drawing.Point(6, 32)
        Me.txtScannerEan13VarCode.Name = "txtScannerEan13VarCode"
        Me.txtScannerEan13VarCode.Size = New System.Drawing.Size(156, 20)
        Me.txtScannerEan13VarCode.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(83, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Code (6-7 digits)"
        '
        'lblScannerActive
        '
        Me.lblScannerActive.AutoSize = True
        Me.lblScannerActive.ForeColor = System.Drawing.Color.Red
        Me.lblScannerActive.Location = New System.Drawing.Point(136, 17)
        Me.lblScannerActive.Name = "lblScannerActive"
        Me.lblScannerActive.Size = New System.Drawing.Size(45, 13)
        Me.lblScannerActive.TabIndex = 5
        Me.lblScannerActive.Text = "Inactive"
        '
        'lblScannerOpen
        '
        Me.lblScannerOpen.AutoSize = True
        Me.lblScannerOpen.ForeColor = System.Drawing.Color.Red
        Me.lblScannerOpen.Location = New System.Drawing.Point(76, 17)
        Me.lblScannerOpen.Name = "lblScannerOpen"
        Me.lblScannerOpen.Size = New System.Drawing.Size(39, 13)
        Me.lblScannerOpen.TabIndex = 4
        Me.lblScannerOpen.Text = "Closed"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 5
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Label9, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lblScannerActive, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblScaleOpen, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblScannerOpen, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblScaleActive, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label3, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label4, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblLineDisplayOpen, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Label12, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label13, 3, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label14, 3, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lblCashDrawerOpen, 4, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblPrinter1Open, 4, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblPrinter2Open, 4, 2)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33332!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(748, 53)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(3, 34)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(67, 13)
        Me.Label9.TabIndex = 6
        Me.Label9.Text = "Line Display:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(37, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Scale:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 17)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(50, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Scanner:"
        '
        'lblLineDisplayOpen
        '
        Me.lblLineDisplayOpen.AutoSize = True
        Me.lblLineDisplayOpen.ForeColor = System.Drawing.Color.Red
        Me.lblLineDisplayOpen.Location = New System.Drawing.Point(76, 34)
        Me.lblLineDisplayOpen.Name = "lblLineDisplayOpen"
        Me.lblLineDisplayOpen.Size = New System.Drawing.Size(39, 13)
        Me.lblLineDisplayOpen.TabIndex = 7
        Me.lblLineDisplayOpen.Text = "Closed"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(405, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(71, 13)
        Me.Label12.TabIndex = 8
        Me.Label12.Text = "Cash Drawer:"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(405, 17)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(49, 13)
        Me.Label13.TabIndex = 10
        Me.Label13.Text = "Printer 1:"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(405, 34)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(49, 13)
        Me.Label14.TabIndex = 12
        Me.Label14.Text = "Printer 2:"
        '
        'lblCashDrawerOpen
        '
        Me.lblCashDrawerOpen.AutoSize = True
        Me.lblCashDrawerOpen.ForeColor = System.Drawing.Color.Red
        Me.lblCashDrawerOpen.Location = New System.Drawing.Point(482, 0)
        Me.lblCashDrawerOpen.Name = "lblCashDrawerOpen"
        Me.lblCashDrawerOpen.Size = New System.Drawing.Size(39, 13)
        Me.lblCashDrawerOpen.TabIndex = 9
        Me.lblCashDrawerOpen.Text = "Closed"
        '
        'lblPrinter1Open
        '
        Me.lblPrinter1Open.AutoSize = True
        Me.lblPrinter1Open.ForeColor = System.Drawing.Color.Red
        Me.lblPrinter1Open.Location = New System.Drawing.Point(482, 17)
        Me.lblPrinter1Open.Name = "lblPrinter1Open"
        Me.lblPrinter1Open.Size = New System.Drawing.Size(39, 13)
        Me.lblPrinter1Open.TabIndex = 11
        Me.lblPrinter1Open.Text = "Closed"
        '
        'lblPrinter2Open
        '
        Me.lblPrinter2Open.AutoSize = True
        Me.lblPrinter2Open.ForeColor = System.Drawing.Color.Red
        Me.lblPrinter2Open.Location = New System.Drawing.Point(482, 34)
        Me.lblPrinter2Open.Name = "lblPrinter2Open"
        Me.lblPrinter2Open.Size = New System.Drawing.Size(39, 13)
        Me.lblPrinter2Open.TabIndex = 13
        Me.lblPrinter2Open.Text = "Closed"
        '
        'gbLineDisplay
        '
        Me.gbLineDisplay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbLineDisplay.Controls.Add(Me.ldcLineDisplay)
        Me.gbLineDisplay.Location = New System.Drawing.Point(6, 225)
        Me.gbLineDisplay.Name = "gbLineDisplay"
        Me.gbLineDisplay.Size = New System.Drawing.Size(728, 62)
        Me.gbLineDisplay.TabIndex = 5
        Me.gbLineDisplay.TabStop = False
        Me.gbLineDisplay.Text = "Line Display"
        '
        'ldcLineDisplay
        '
        Me.ldcLineDisplay.BackColor = System.Drawing.Color.Black
        Me.ldcLineDisplay.Font = New System.Drawing.Font("Courier New", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ldcLineDisplay.ForeColor = System.Drawing.Color.Lime
        Me.ldcLineDisplay.Location = New System.Drawing.Point(2, 14)
        Me.ldcLineDisplay.Name = "ldcLineDisplay"
        Me.ldcLineDisplay.Size = New System.Drawing.Size(722, 38)
        Me.ldcLineDisplay.TabIndex = 0
        Me.ldcLineDisplay.Text = "LineDisplayControl1"
        '
        'gbCashDrawer
        '
        Me.gbCashDrawer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbCashDrawer.Controls.Add(Me.lblCashDrawerClosedState)
        Me.gbCashDrawer.Controls.Add(Me.lblCashDrawerPopState)
        Me.gbCashDrawer.Controls.Add(Me.cbCashDrawerStuck)
        Me.gbCashDrawer.Controls.Add(Me.butCashDrawerClose)
        Me.gbCashDrawer.Controls.Add(Me.Label11)
        Me.gbCashDrawer.Controls.Add(Me.Label10)
        Me.gbCashDrawer.Enabled = False
        Me.gbCashDrawer.Location = New System.Drawing.Point(379, 6)
        Me.gbCashDrawer.Name = "gbCashDrawer"
        Me.gbCashDrawer.Size = New System.Drawing.Size(355, 66)
        Me.gbCashDrawer.TabIndex = 6
        Me.gbCashDrawer.TabStop = False
        Me.gbCashDrawer.Text = "Cash Drawer"
        '
        'lblCashDrawerClosedState
        '
        Me.lblCashDrawerClosedState.AutoSize = True
        Me.lblCashDrawerClosedState.ForeColor = System.Drawing.Color.Red
        Me.lblCashDrawerClosedState.Location = New System.Drawing.Point(76, 38)
        Me.lblCashDrawerClosedState.Name = "lblCashDrawerClosedState"
        Me.lblCashDrawerClosedState.Size = New System.Drawing.Size(39, 13)
        Me.lblCashDrawerClosedState.TabIndex = 6
        Me.lblCashDrawerClosedState.Text = "Closed"
        '
        'lblCashDrawerPopState
        '
        Me.lblCashDrawerPopState.AutoSize = True
        Me.lblCashDrawerPopState.ForeColor = System.Drawing.Color.Red
        Me.lblCashDrawerPopState.Location = New System.Drawing.Point(76, 16)
        Me.lblCashDrawerPopState.Name = "lblCashDrawerPopState"
        Me.lblCashDrawerPopState.Size = New System.Drawing.Size(24, 13)
        Me.lblCashDrawerPopState.TabIndex = 5
        Me.lblCashDrawerPopState.Text = "Idle"
        '
        'cbCashDrawerStuck
        '
        Me.cbCashDrawerStuck.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbCashDrawerStuck.AutoSize = True
        Me.cbCashDrawerStuck.Location = New System.Drawing.Point(193, 14)
        Me.cbCashDrawerStuck.Name = "cbCashDrawerStuck"
        Me.cbCashDrawerStuck.Size = New System.Drawing.Size(134, 17)
        Me.cbCashDrawerStuck.TabIndex = 4
        Me.cbCashDrawerStuck.Text = "Simulate Stuck Drawer"
        Me.cbCashDrawerStuck.UseVisualStyleBackColor = True
        '
        'butCashDrawerClose
        '
        Me.butCashDrawerClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butCashDrawerClose.Enabled = False
        Me.butCashDrawerClose.Location = New System.Drawing.Point(274, 37)
        Me.butCashDrawerClose.Name = "butCashDrawerClose"
        Me.butCashDrawerClose.Size = New System.Drawing.Size(75, 23)
        Me.butCashDrawerClose.TabIndex = 3
        Me.butCashDrawerClose.Text = "Close"
        Me.butCashDrawerClose.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(6, 38)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(64, 13)
        Me.Label11.TabIndex = 1
        Me.Label11.Text = "Open State:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(6, 16)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(57, 13)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Pop State:"
        '
        'timCashDrawerTimer
        '
        Me.timCashDrawerTimer.Interval = 1000
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tpScanner)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 53)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(748, 318)
        Me.TabControl1.TabIndex = 1
        '
        'tpScanner
        '
        Me.tpScanner.Controls.Add(Me.gbScannerEan128)
        Me.tpScanner.Controls.Add(Me.gbScannerRaw)
        Me.tpScanner.Controls.Add(Me.gbScannerEan13)
        Me.tpScanner.Location = New System.Drawing.Point(4, 22)
        Me.tpScanner.Name = "tpScanner"
        Me.tpScanner.Padding = New System.Windows.Forms.Padding(3)
        Me.tpScanner.Size = New System.Drawing.Size(740, 292)
        Me.tpScanner.TabIndex = 3
        Me.tpScanner.Text = "Scanner"
        Me.tpScanner.UseVisualStyleBackColor = True
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.gbScale)
        Me.TabPage1.Controls.Add(Me.gbCashDrawer)
        Me.TabPage1.Controls.Add(Me.gbLineDisplay)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(740, 292)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "General"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.TableLayoutPanel2)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(740, 292)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Printer 1"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.Controls.Add(Me.lbPrinter1Receipts, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.rpPrinter1, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.butPrinter1Save, 0, 1)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(734, 286)
        Me.TableLayoutPanel2.TabIndex = 3
        '
        'lbPrinter1Receipts
        '
        Me.lbPrinter1Receipts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbPrinter1Receipts.FormattingEnabled = True
        Me.lbPrinter1Receipts.IntegralHeight = False
        Me.lbPrinter1Receipts.Location = New System.Drawing.Point(3, 3)
        Me.lbPrinter1Receipts.Name = "lbPrinter1Receipts"
        Me.lbPrinter1Receipts.Size = New System.Drawing.Size(411, 251)
        Me.lbPrinter1Receipts.TabIndex = 0
        '
        'rpPrinter1
        '
        Me.rpPrinter1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rpPrinter1.Location = New System.Drawing.Point(420, 3)
        Me.rpPrinter1.Name = "rpPrinter1"
        Me.TableLayoutPanel2.SetRowSpan(Me.rpPrinter1, 2)
        Me.rpPrinter1.Size = New System.Drawing.Size(311, 280)
        Me.rpPrinter1.TabIndex = 1
        '
        'butPrinter1Save
        '
        Me.butPrinter1Save.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butPrinter1Save.Enabled = False
        Me.butPrinter1Save.Location = New System.Drawing.Point(3, 260)
        Me.butPrinter1Save.Name = "butPrinter1Save"
        Me.butPrinter1Save.Size = New System.Drawing.Size(411, 23)
        Me.butPrinter1Save.TabIndex = 2
        Me.butPrinter1Save.Text = "Save..."
        Me.butPrinter1Save.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.TableLayoutPanel3)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(740, 292)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Printer 2"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 2
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel3.Controls.Add(Me.butPrinter2Save, 0, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.rpPrinter2, 1, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.lbPrinter2Receipts, 0, 0)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 2
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(734, 286)
        Me.TableLayoutPanel3.TabIndex = 5
        '
        'butPrinter2Save
        '
        Me.butPrinter2Save.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butPrinter2Save.Enabled = False
        Me.butPrinter2Save.Location = New System.Drawing.Point(3, 260)
        Me.butPrinter2Save.Name = "butPrinter2Save"
        Me.butPrinter2Save.Size = New System.Drawing.Size(411, 23)
        Me.butPrinter2Save.TabIndex = 4
        Me.butPrinter2Save.Text = "Save..."
        Me.butPrinter2Save.UseVisualStyleBackColor = True
        '
        'rpPrinter2
        '
        Me.rpPrinter2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rpPrinter2.Location = New System.Drawing.Point(420, 3)
        Me.rpPrinter2.Name = "rpPrinter2"
        Me.TableLayoutPanel3.SetRowSpan(Me.rpPrinter2, 2)
        Me.rpPrinter2.Size = New System.Drawing.Size(311, 280)
        Me.rpPrinter2.TabIndex = 3
        '
        'lbPrinter2Receipts
        '
        Me.lbPrinter2Receipts.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbPrinter2Receipts.FormattingEnabled = True
        Me.lbPrinter2Receipts.IntegralHeight = False
        Me.lbPrinter2Receipts.Location = New System.Drawing.Point(3, 3)
        Me.lbPrinter2Receipts.Name = "lbPrinter2Receipts"
        Me.lbPrinter2Receipts.Size = New System.Drawing.Size(411, 251)
        Me.lbPrinter2Receipts.TabIndex = 2
        '
        'frmSimulator
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(748, 371)
        Me.ControlBox = False
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSimulator"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "POS Simulator"
        Me.TopMost = True
        Me.gbScale.ResumeLayout(False)
        Me.gbScale.PerformLayout()
        Me.gbScannerEan128.ResumeLayout(False)
        Me.gbScannerEan128.PerformLayout()
        Me.gbScannerRaw.ResumeLayout(False)
        Me.gbScannerRaw.PerformLayout()
        Me.gbScannerEan13.ResumeLayout(False)
        Me.gbScannerEan13.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.gbLineDisplay.ResumeLayout(False)
        Me.gbCashDrawer.ResumeLayout(False)
        Me.gbCashDrawer.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.tpScanner.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtScaleNewWeight As System.Windows.Forms.TextBox
    Friend WithEvents butScaleSet As System.Windows.Forms.Button
    Friend WithEvents gbScale As System.Windows.Forms.GroupBox
    Friend WithEvents lblScaleActive As System.Windows.Forms.Label
    Friend WithEvents lblScaleOpen As System.Windows.Forms.Label
    Friend WithEvents lblScaleCurrentWeight As System.Windows.Forms.Label
    Friend WithEvents timScaleTimer As System.Windows.Forms.Timer
    Friend WithEvents lblScannerActive As System.Windows.Forms.Label
    Friend WithEvents lblScannerOpen As System.Windows.Forms.Label
    Friend WithEvents gbScannerEan128 As System.Windows.Forms.GroupBox
    Friend WithEvents butScannerEan128Scan As System.Windows.Forms.Button
    Friend WithEvents txtScannerEan128Serial As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtScannerEan128Price As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtScannerEan128Weight As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtScannerEan128Code As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents gbScannerRaw As System.Windows.Forms.GroupBox
    Friend WithEvents butScannerRawScan As System.Windows.Forms.Button
    Friend WithEvents txtScannerRaw As System.Windows.Forms.TextBox
    Friend WithEvents gbScannerEan13 As System.Windows.Forms.GroupBox
    Friend WithEvents butScannerEan13VarScan As System.Windows.Forms.Button
    Friend WithEvents txtScannerEan13VarPrice As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtScannerEan13VarCode As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lblLineDisplayOpen As System.Windows.Forms.Label
    Friend WithEvents gbLineDisplay As System.Windows.Forms.GroupBox
    Friend WithEvents ldcLineDisplay As GalneVan.LineDisplayControl
    Friend WithEvents gbCashDrawer As System.Windows.Forms.GroupBox
    Friend WithEvents lblCashDrawerClosedState As System.Windows.Forms.Label
    Friend WithEvents lblCashDrawerPopState As System.Windows.Forms.Label
    Friend WithEvents cbCashDrawerStuck As System.Windows.Forms.CheckBox
    Friend WithEvents butCashDrawerClose As System.Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents lblCashDrawerOpen As System.Windows.Forms.Label
    Friend WithEvents timCashDrawerTimer As System.Windows.Forms.Timer
    Friend WithEvents lblPrinter2Open As System.Windows.Forms.Label
    Friend WithEvents lblPrinter1Open As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents lbPrinter1Receipts As System.Windows.Forms.ListBox
    Friend WithEvents rpPrinter1 As GalneVan.ReceiptPreview
    Friend WithEvents rpPrinter2 As GalneVan.ReceiptPreview
    Friend WithEvents lbPrinter2Receipts As System.Windows.Forms.ListBox
    Friend WithEvents tpScanner As System.Windows.Forms.TabPage
    Friend WithEvents txtScannerEan128PricePerUnit As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents butPrinter1Save As System.Windows.Forms.Button
    Friend WithEvents butPrinter2Save As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents txtScannerEan128Quantity As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
End Class

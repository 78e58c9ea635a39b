<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrimary
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso Not components Is Nothing Then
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrimary))
        Me.butCloseMe = New System.Windows.Forms.Button()
        Me.tlpLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.msMenu = New System.Windows.Forms.MenuStrip()
        Me.mnuOperator = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOperatorLogout = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOperatorLock = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuStock = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuStockAdjust = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuStocktake = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWastage = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuShift = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEndShift = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditStartShift = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEftpos = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEftposSettle = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEFTPOSControlPanel = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMenuCheckGiftCard = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMenuRefreshCache = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMenuLoyalty = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMenuLoyaltyIssue = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMenuLoyaltyCheck = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMenuReprintShiftDocket = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMenuSaleStatistics = New System.Windows.Forms.ToolStripMenuItem()
        Me.WindowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWindowGoPCS = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWindowGoRAM = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDebug = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDebugPrintShiftDocket = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDebugConfigEditor = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDebugRecalcShift = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDebugRecalcSale = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDebugPrintReceipt = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDebugShowLog = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDebugPrintLongReceipt = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDebugExerciseReceiptPrinting = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpTicket = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.tlpHeader = New System.Windows.Forms.TableLayoutPanel()
        Me.butLock = New System.Windows.Forms.Button()
        Me.lblWindowTitle = New System.Windows.Forms.Label()
        Me.lblApplicationTitle = New System.Windows.Forms.Label()
        Me.lblScaleDisplay = New System.Windows.Forms.Label()
        Me.butScaleZero = New System.Windows.Forms.Button()
        Me.ssStatus = New System.Windows.Forms.StatusStrip()
        Me.tsslUpdate = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsslTerminalName = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsslOperatorName = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsslSuspendedSales = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsslScaleTimeout = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsslTimeDate = New System.Windows.Forms.ToolStripStatusLabel()
        Me.pnlFormContainer = New System.Windows.Forms.Panel()
        Me.timTimer = New System.Windows.Forms.Timer(Me.components)
        Me.tlpLayout.SuspendLayout()
        Me.msMenu.SuspendLayout()
        Me.tlpHeader.SuspendLayout()
        Me.ssStatus.SuspendLayout()
        Me.SuspendLayout()
        '
        'butCloseMe
        '
        Me.butCloseMe.BackColor = System.Drawing.Color.Transparent
        Me.butCloseMe.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butCloseMe.Location = New System.Drawing.Point(0, 0)
        Me.butCloseMe.Margin = New System.Windows.Forms.Padding(0)
        Me.butCloseMe.Name = "butCloseMe"
        Me.tlpHeader.SetRowSpan(Me.butCloseMe, 2)
        Me.butCloseMe.Size = New System.Drawing.Size(64, 64)
        Me.butCloseMe.TabIndex = 0
        Me.butCloseMe.Text = "X"
        Me.butCloseMe.UseVisualStyleBackColor = False
        '
        'tlpLayout
        '
        Me.tlpLayout.ColumnCount = 1
        Me.tlpLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpLayout.Controls.Add(Me.msMenu, 0, 1)
        Me.tlpLayout.Controls.Add(Me.tlpHeader, 0, 0)
        Me.tlpLayout.Controls.Add(Me.ssStatus, 0, 3)
        Me.tlpLayout.Controls.Add(Me.pnlFormContainer, 0, 2)
        Me.tlpLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpLayout.Location = New System.Drawing.Point(0, 0)
        Me.tlpLayout.Margin = New System.Windows.Forms.Padding(0)
        Me.tlpLayout.Name = "tlpLayout"
        Me.tlpLayout.RowCount = 4
        Me.tlpLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 64.0!))
        Me.tlpLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 33.0!))
        Me.tlpLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.tlpLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpLayout.Size = New System.Drawing.Size(1024, 768)
        Me.tlpLayout.TabIndex = 2
        '
        'msMenu
        '
        Me.msMenu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.msMenu.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.msMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOperator, Me.mnuStock, Me.mnuShift, Me.mnuEftpos, Me.mnuMenu, Me.WindowToolStripMenuItem, Me.mnuDebug, Me.mnuHelp})
        Me.msMenu.Location = New System.Drawing.Point(0, 64)
        Me.msMenu.Name = "msMenu"
        Me.msMenu.Size = New System.Drawing.Size(1024, 33)
        Me.msMenu.TabIndex = 10
        Me.msMenu.Text = "MenuStrip1"
        '
        'mnuOperator
        '
        Me.mnuOperator.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOperatorLogout, Me.mnuOperatorLock})
        Me.mnuOperator.Name = "mnuOperator"
        Me.mnuOperator.Size = New System.Drawing.Size(105, 29)
        Me.mnuOperator.Text = "Operator"
        '
        'mnuOperatorLogout
        '
        Me.mnuOperatorLogout.Name = "mnuOperatorLogout"
        Me.mnuOperatorLogout.Size = New System.Drawing.Size(191, 30)
        Me.mnuOperatorLogout.Text = "Logout"
        '
        'mnuOperatorLock
        '
        Me.mnuOperatorLock.Name = "mnuOperatorLock"
        Me.mnuOperatorLock.Size = New System.Drawing.Size(191, 30)
        Me.mnuOperatorLock.Text = "Lock Screen"
        '
        'mnuStock
        '
        Me.mnuStock.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuStockAdjust, Me.mnuStocktake, Me.mnuWastage})
        Me.mnuStock.Name = "mnuStock"
        Me.mnuStock.Size = New System.Drawing.Size(74, 29)
        Me.mnuStock.Text = "Stock"
        '
        'mnuStockAdjust
        '
        Me.mnuStockAdjust.Name = "mnuStockAdjust"
        Me.mnuStockAdjust.Size = New System.Drawing.Size(196, 30)
        Me.mnuStockAdjust.Text = "Stock Adjust"
        '
        'mnuStocktake
        '
        Me.mnuStocktake.Name = "mnuStocktake"
        Me.mnuStocktake.Size = New System.Drawing.Size(196, 30)
        Me.mnuStocktake.Text = "Stocktake"
        '
        'mnuWastage
        '
        Me.mnuWastage.Name = "mnuWastage"
        Me.mnuWastage.Size = New System.Drawing.Size(196, 30)
        Me.mnuWastage.Text = "Wastage"
        Me.mnuWastage.Visible = False
        '
        'mnuShift
        '
        Me.mnuShift.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEndShift, Me.mnuEditStartShift})
        Me.mnuShift.Name = "mnuShift"
        Me.mnuShift.Size = New System.Drawing.Size(65, 29)
        Me.mnuShift.Text = "Shift"
        '
        'mnuEndShift
        '
        Me.mnuEndShift.Name = "mnuEndShift"
        Me.mnuEndShift.Size = New System.Drawing.Size(236, 30)
        Me.mnuEndShift.Text = "End Shift"
        '
        'mnuEditStartShift
        '
        Me.mnuEditStartShift.Name = "mnuEditStartShift"
        Me.mnuEditStartShift.Size = New System.Drawing.Size(236, 30)
        Me.mnuEditStartShift.Text = "Adjust Start Shift"
        '
        'mnuEftpos
        '
        Me.mnuEftpos.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEftposSettle, Me.mnuEFTPOSControlPanel})
        Me.mnuEftpos.Name = "mnuEftpos"
        Me.mnuEftpos.Size = New System.Drawing.Size(92, 29)
        Me.mnuEftpos.Text = "EFTPOS"
        '
        'mnuEftposSettle
        '
        Me.mnuEftposSettle.Name = "mnuEftposSettle"
        Me.mnuEftposSettle.Size = New System.Drawing.Size(221, 30)
        Me.mnuEftposSettle.Text = "Settlement..."
        '
        'mnuEFTPOSControlPanel
        '
        Me.mnuEFTPOSControlPanel.Name = "mnuEFTPOSControlPanel"
        Me.mnuEFTPOSControlPanel.Size = New System.Drawing.Size(221, 30)
        Me.mnuEFTPOSControlPanel.Text = "Control Panel..."
        '
        'mnuMenu
        '
        Me.mnuMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuMenuCheckGiftCard, Me.mnuMenuRefreshCache, Me.mnuMenuLoyalty, Me.mnuMenuReprintShiftDocket, Me.mnuMenuSaleStatistics})
        Me.mnuMenu.Name = "mnuMenu"
        Me.mnuMenu.Size = New System.Drawing.Size(76, 29)
        Me.mnuMenu.Text = "Menu"
        '
        'mnuMenuCheckGiftCard
        '
        Me.mnuMenuCheckGiftCard.Name = "mnuMenuCheckGiftCard"
        Me.mnuMenuCheckGiftCard.Size = New System.Drawing.Size(279, 30)
        Me.mnuMenuCheckGiftCard.Text = "Check Gift Card..."
        '
        'mnuMenuRefreshCache
        '
        Me.mnuMenuRefreshCache.Name = "mnuMenuRefreshCache"
        Me.mnuMenuRefreshCache.Size = New System.Drawing.Size(279, 30)
        Me.mnuMenuRefreshCache.Text = "Refresh Cache..."
        '
        'mnuMenuLoyalty
        '
        Me.mnuMenuLoyalty.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuMenuLoyaltyIssue, Me.mnuMenuLoyaltyCheck})
        Me.mnuMenuLoyalty.Name = "mnuMenuLoyalty"
        Me.mnuMenuLoyalty.Size = New System.Drawing.Size(279, 30)
        Me.mnuMenuLoyalty.Text = "&Loyalty"
        '
        'mnuMenuLoyaltyIssue
        '
        Me.mnuMenuLoyaltyIssue.Name = "mnuMenuLoyaltyIssue"
        Me.mnuMenuLoyaltyIssue.Size = New System.Drawing.Size(268, 30)
        Me.mnuMenuLoyaltyIssue.Text = "Issue Loyalty Card..."
        '
        'mnuMenuLoyaltyCheck
        '
        Me.mnuMenuLoyaltyCheck.Name = "mnuMenuLoyaltyCheck"
        Me.mnuMenuLoyaltyCheck.Size = New System.Drawing.Size(268, 30)
        Me.mnuMenuLoyaltyCheck.Text = "Check Loyalty Card..."
        '
        'mnuMenuReprintShiftDocket
        '
        Me.mnuMenuReprintShiftDocket.Name = "mnuMenuReprintShiftDocket"
        Me.mnuMenuReprintShiftDocket.Size = New System.Drawing.Size(279, 30)
        Me.mnuMenuReprintShiftDocket.Text = "Reprint Shift Docket..."
        '
        'mnuMenuSaleStatistics
        '
        Me.mnuMenuSaleStatistics.Name = "mnuMenuSaleStatistics"
        Me.mnuMenuSaleStatistics.Size = New System.Drawing.Size(279, 30)
        Me.mnuMenuSaleStatistics.Text = "&Sale Statistics..."
        '
        'WindowToolStripMenuItem
        '
        Me.WindowToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuWindowGoPCS, Me.mnuWindowGoRAM})
        Me.WindowToolStripMenuItem.Name = "WindowToolStripMenuItem"
        Me.WindowToolStripMenuItem.Size = New System.Drawing.Size(99, 29)
        Me.WindowToolStripMenuItem.Text = "Window"
        '
        'mnuWindowGoPCS
        '
        Me.mnuWindowGoPCS.Name = "mnuWindowGoPCS"
        Me.mnuWindowGoPCS.Size = New System.Drawing.Size(158, 30)
        Me.mnuWindowGoPCS.Text = "Go PCS"
        '
        'mnuWindowGoRAM
        '
        Me.mnuWindowGoRAM.Name = "mnuWindowGoRAM"
        Me.mnuWindowGoRAM.Size = New System.Drawing.Size(158, 30)
        Me.mnuWindowGoRAM.Text = "Go RAM"
        '
        'mnuDebug
        '
        Me.mnuDebug.Checked = True
        Me.mnuDebug.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuDebug.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDebugPrintShiftDocket, Me.mnuDebugConfigEditor, Me.mnuDebugRecalcShift, Me.mnuDebugRecalcSale, Me.mnuDebugPrintReceipt, Me.mnuDebugShowLog, Me.mnuDebugPrintLongReceipt, Me.mnuDebugExerciseReceiptPrinting})
        Me.mnuDebug.Name = "mnuDebug"
        Me.mnuDebug.Size = New System.Drawing.Size(84, 29)
        Me.mnuDebug.Text = "Debug"
        '
        'mnuDebugPrintShiftDocket
        '
        Me.mnuDebugPrintShiftDocket.Name = "mnuDebugPrintShiftDocket"
        Me.mnuDebugPrintShiftDocket.Size = New System.Drawing.Size(303, 30)
        Me.mnuDebugPrintShiftDocket.Text = "Print Shift Docket..."
        '
        'mnuDebugConfigEditor
        '
        Me.mnuDebugConfigEditor.Name = "mnuDebugConfigEditor"
        Me.mnuDebugConfigEditor.Size = New System.Drawing.Size(303, 30)
        Me.mnuDebugConfigEditor.Text = "Config Editor..."
        '
        'mnuDebugRecalcShift
        '
        Me.mnuDebugRecalcShift.Name = "mnuDebugRecalcShift"
        Me.mnuDebugRecalcShift.Size = New System.Drawing.Size(303, 30)
        Me.mnuDebugRecalcShift.Text = "Recalc Shift..."
        '
        'mnuDebugRecalcSale
        '
        Me.mnuDebugRecalcSale.Name = "mnuDebugRecalcSale"
        Me.mnuDebugRecalcSale.Size = New System.Drawing.Size(303, 30)
        Me.mnuDebugRecalcSale.Text = "Recalc Sale..."
        '
        'mnuDebugPrintReceipt
        '
        Me.mnuDebugPrintReceipt.Name = "mnuDebugPrintReceipt"
        Me.mnuDebugPrintReceipt.Size = New System.Drawing.Size(303, 30)
        Me.mnuDebugPrintReceipt.Text = "Print Receipt..."
        '
        'mnuDebugShowLog
        '
        Me.mnuDebugShowLog.Name = "mnuDebugShowLog"
        Me.mnuDebugShowLog.Size = New System.Drawing.Size(303, 30)
        Me.mnuDebugShowLog.Text = "Show Log"
        '
        'mnuDebugPrintLongReceipt
        '
        Me.mnuDebugPrintLongReceipt.Name = "mnuDebugPrintLongReceipt"
        Me.mnuDebugPrintLongReceipt.Size = New System.Drawing.Size(303, 30)
        Me.mnuDebugPrintLongReceipt.Text = "Print Long Receipt"
        '
        'mnuDebugExerciseReceiptPrinting
        '
        Me.mnuDebugExerciseReceiptPrinting.Name = "mnuDebugExerciseReceiptPrinting"
        Me.mnuDebugExerciseReceiptPrinting.Size = New System.Drawing.Size(303, 30)
        Me.mnuDebugExerciseReceiptPrinting.Text = "Exercise Receipt Printing"
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelpTicket, Me.mnuHelpAbout})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(66, 29)
        Me.mnuHelp.Text = "Help"
        '
        'mnuHelpTicket
        '
        Me.mnuHelpTicket.Name = "mnuHelpTicket"
        Me.mnuHelpTicket.Size = New System.Drawing.Size(293, 30)
        Me.mnuHelpTicket.Text = "Lodge Support Ticket..."
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Name = "mnuHelpAbout"
        Me.mnuHelpAbout.Size = New System.Drawing.Size(293, 30)
        Me.mnuHelpAbout.Text = "About..."
        '
        'tlpHeader
        '
        Me.tlpHeader.BackColor = System.Drawing.Color.Maroon
        Me.tlpHeader.ColumnCount = 4
        Me.tlpHeader.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 64.0!))
        Me.tlpHeader.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpHeader.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 160.0!))
        Me.tlpHeader.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 64.0!))
        Me.tlpHeader.Controls.Add(Me.butLock, 3, 0)
        Me.tlpHeader.Controls.Add(Me.lblWindowTitle, 1, 1)
        Me.tlpHeader.Controls.Add(Me.butCloseMe, 0, 0)
        Me.tlpHeader.Controls.Add(Me.lblApplicationTitle, 1, 0)
        Me.tlpHeader.Controls.Add(Me.lblScaleDisplay, 2, 0)
        Me.tlpHeader.Controls.Add(Me.butScaleZero, 2, 1)
        Me.tlpHeader.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpHeader.Location = New System.Drawing.Point(0, 0)
        Me.tlpHeader.Margin = New System.Windows.Forms.Padding(0)
        Me.tlpHeader.Name = "tlpHeader"
        Me.tlpHeader.RowCount = 2
        Me.tlpHeader.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.tlpHeader.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.tlpHeader.Size = New System.Drawing.Size(1024, 64)
        Me.tlpHeader.TabIndex = 0
        '
        'butLock
        '
        Me.butLock.BackColor = System.Drawing.Color.Transparent
        Me.butLock.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butLock.Image = CType(resources.GetObject("butLock.Image"), System.Drawing.Image)
        Me.butLock.Location = New System.Drawing.Point(960, 0)
        Me.butLock.Margin = New System.Windows.Forms.Padding(0)
        Me.butLock.Name = "butLock"
        Me.tlpHeader.SetRowSpan(Me.butLock, 2)
        Me.butLock.Size = New System.Drawing.Size(64, 64)
        Me.butLock.TabIndex = 2
        Me.butLock.UseVisualStyleBackColor = False
        Me.butLock.Visible = False
        '
        'lblWindowTitle
        '
        Me.lblWindowTitle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblWindowTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWindowTitle.ForeColor = System.Drawing.Color.White
        Me.lblWindowTitle.Location = New System.Drawing.Point(64, 32)
        Me.lblWindowTitle.Margin = New System.Windows.Forms.Padding(0)
        Me.lblWindowTitle.Name = "lblWindowTitle"
        Me.lblWindowTitle.Size = New System.Drawing.Size(736, 32)
        Me.lblWindowTitle.TabIndex = 5
        Me.lblWindowTitle.Text = "Screen Title"
        Me.lblWindowTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblApplicationTitle
        '
        Me.lblApplicationTitle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblApplicationTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblApplicationTitle.ForeColor = System.Drawing.Color.White
        Me.lblApplicationTitle.Location = New System.Drawing.Point(64, 0)
        Me.lblApplicationTitle.Margin = New System.Windows.Forms.Padding(0)
        Me.lblApplicationTitle.Name = "lblApplicationTitle"
        Me.lblApplicationTitle.Size = New System.Drawing.Size(736, 32)
        Me.lblApplicationTitle.TabIndex = 4
        Me.lblApplicationTitle.Text = "Plant Control System Point of Sale"
        Me.lblApplicationTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblScaleDisplay
        '
        Me.lblScaleDisplay.BackColor = System.Drawing.Color.Navy
        Me.lblScaleDisplay.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblScaleDisplay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblScaleDisplay.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblScaleDisplay.ForeColor = System.Drawing.Color.White
        Me.lblScaleDisplay.Location = New System.Drawing.Point(800, 0)
        Me.lblScaleDisplay.Margin = New System.Windows.Forms.Padding(0)
        Me.lblScaleDisplay.Name = "lblScaleDisplay"
        Me.lblScaleDisplay.Size = New System.Drawing.Size(WEIGHT_DISPLAY_WIDTH, 32)
        Me.lblScaleDisplay.TabIndex = 6
        Me.lblScaleDisplay.Text = "-.--- kg NET"
        Me.lblScaleDisplay.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'butScaleZero
        '
        Me.butScaleZero.Dock = System.Windows.Forms.DockStyle.Fill
        Me.butScaleZero.Location = New System.Drawing.Point(800, 32)
        Me.butScaleZero.Margin = New System.Windows.Forms.Padding(0)
        Me.butScaleZero.Name = "butScaleZero"
        Me.butScaleZero.Size = New System.Drawing.Size(WEIGHT_DISPLAY_WIDTH, 32)
        Me.butScaleZero.TabIndex = 7
        Me.butScaleZero.Text = "Zero Scale"
        Me.butScaleZero.UseVisualStyleBackColor = True
        '
        'ssStatus
        '
        Me.ssStatus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ssStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold)
        Me.ssStatus.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsslUpdate, Me.tsslTerminalName, Me.tsslOperatorName, Me.tsslSuspendedSales, Me.tsslScaleTimeout, Me.tsslTimeDate})
        Me.ssStatus.Location = New System.Drawing.Point(0, 734)
        Me.ssStatus.Name = "ssStatus"
        Me.ssStatus.Size = New System.Drawing.Size(1024, 34)
        Me.ssStatus.SizingGrip = False
        Me.ssStatus.TabIndex = 6
        Me.ssStatus.Text = "StatusStrip1"
        '
        'tsslUpdate
        '
        Me.tsslUpdate.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.tsslUpdate.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.tsslUpdate.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsslUpdate.IsLink = True
        Me.tsslUpdate.Name = "tsslUpdate"
        Me.tsslUpdate.Size = New System.Drawing.Size(177, 29)
        Me.tsslUpdate.Text = "Update Available!"
        Me.tsslUpdate.Visible = False
        '
        'tsslTerminalName
        '
        Me.tsslTerminalName.AutoSize = False
        Me.tsslTerminalName.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.tsslTerminalName.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.tsslTerminalName.Name = "tsslTerminalName"
        Me.tsslTerminalName.Size = New System.Drawing.Size(809, 29)
        Me.tsslTerminalName.Spring = True
        Me.tsslTerminalName.Text = "Terminal Name"
        Me.tsslTerminalName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tsslOperatorName
        '
        Me.tsslOperatorName.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.tsslOperatorName.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.tsslOperatorName.Name = "tsslOperatorName"
        Me.tsslOperatorName.Size = New System.Drawing.Size(121, 29)
        Me.tsslOperatorName.Text = "Operator ID"
        Me.tsslOperatorName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tsslOperatorName.Visible = False
        '
        'tsslSuspendedSales
        '
        Me.tsslSuspendedSales.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.tsslSuspendedSales.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.tsslSuspendedSales.Name = "tsslSuspendedSales"
        Me.tsslSuspendedSales.Size = New System.Drawing.Size(203, 29)
        Me.tsslSuspendedSales.Text = "x suspended sale(s)"
        Me.tsslSuspendedSales.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tsslSuspendedSales.Visible = False
        '
        'tsslScaleTimeout
        '
        Me.tsslScaleTimeout.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.tsslScaleTimeout.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.tsslScaleTimeout.ForeColor = System.Drawing.Color.Red
        Me.tsslScaleTimeout.Name = "tsslScaleTimeout"
        Me.tsslScaleTimeout.Size = New System.Drawing.Size(148, 29)
        Me.tsslScaleTimeout.Text = "Scale Timeout"
        Me.tsslScaleTimeout.Visible = False
        '
        'tsslTimeDate
        '
        Me.tsslTimeDate.AutoSize = False
        Me.tsslTimeDate.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.tsslTimeDate.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.tsslTimeDate.Name = "tsslTimeDate"
        Me.tsslTimeDate.Size = New System.Drawing.Size(200, 29)
        Me.tsslTimeDate.Text = "15:50:00 88/88/8888"
        Me.tsslTimeDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlFormContainer
        '
        Me.pnlFormContainer.BackColor = System.Drawing.SystemColors.Control
        Me.pnlFormContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlFormContainer.Location = New System.Drawing.Point(0, 97)
        Me.pnlFormContainer.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlFormContainer.Name = "pnlFormContainer"
        Me.pnlFormContainer.Size = New System.Drawing.Size(1024, 637)
        Me.pnlFormContainer.TabIndex = 1
        '
        'timTimer
        '
        Me.timTimer.Enabled = True
        Me.timTimer.Interval = 200
        '
        'frmPrimary
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1024, 768)
        Me.Controls.Add(Me.tlpLayout)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = False
        Me.MainMenuStrip = Me.msMenu
        Me.MaximizeBox = False
        Me.Name = "frmPrimary"
        Me.Text = "Primary"
        Me.tlpLayout.ResumeLayout(False)
        Me.tlpLayout.PerformLayout()
        Me.msMenu.ResumeLayout(False)
        Me.msMenu.PerformLayout()
        Me.tlpHeader.ResumeLayout(False)
        Me.ssStatus.ResumeLayout(False)
        Me.ssStatus.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents butCloseMe As System.Windows.Forms.Button
    Friend WithEvents tlpLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnlFormContainer As System.Windows.Forms.Panel
    Friend WithEvents lblApplicationTitle As System.Windows.Forms.Label
    Friend WithEvents butLock As System.Windows.Forms.Button
    Friend WithEvents lblWindowTitle As System.Windows.Forms.Label
    Friend WithEvents ssStatus As System.Windows.Forms.StatusStrip
    Friend WithEvents tlpHeader As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tsslTerminalName As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tsslOperatorName As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents msMenu As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuOperator As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOperatorLogout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOperatorLock As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuShift As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEndShift As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsslTimeDate As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents timTimer As System.Windows.Forms.Timer
    Friend WithEvents tsslSuspendedSales As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tsslScaleTimeout As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents mnuEftpos As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEftposSettle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsslUpdate As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents mnuEFTPOSControlPanel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WindowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWindowGoPCS As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWindowGoRAM As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuStock As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuStocktake As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWastage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMenuCheckGiftCard As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDebug As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDebugPrintShiftDocket As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDebugConfigEditor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpTicket As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDebugRecalcShift As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDebugRecalcSale As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDebugPrintReceipt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMenuRefreshCache As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMenuLoyalty As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMenuLoyaltyIssue As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMenuLoyaltyCheck As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMenuReprintShiftDocket As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDebugShowLog As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMenuSaleStatistics As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuStockAdjust As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblScaleDisplay As System.Windows.Forms.Label
    Friend WithEvents butScaleZero As System.Windows.Forms.Button
    Friend WithEvents mnuEditStartShift As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDebugPrintLongReceipt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDebugExerciseReceiptPrinting As System.Windows.Forms.ToolStripMenuItem
End Class

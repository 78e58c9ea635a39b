Imports System.Data.SqlClient
Imports Valtatia.EberApi
Imports Valtatia.ExLabel.SDK
Imports Valtatia.HardwareInterface.Client
Imports Valtatia.Logging
Imports ExceptionLogger
Imports System.Drawing.Imaging
Imports System.Threading
Imports Valtatia.LoyaltyAppApi
Imports Valtatia.POS.ReceiptEntities
Imports Valtatia.POS.ReceiptRendering

''' <summary>
''' This is the top-level MDI window. It hosts one sale screen at a time in pnlFormContainer,
''' optionally covered by a lock screen, and keeps the header, menus and status strip in step with
''' them.
''' </summary>
Public Class frmPrimary

    ''' <summary>
    ''' Shared by the designer sizes of lblScaleDisplay and butScaleZero and by
    ''' ReconfigureScaleDisplay, so the header column and its two controls stay the same width.
    ''' </summary>
    Private Const WEIGHT_DISPLAY_WIDTH As Int32 = 160

#Region "Class members"

    ''' <summary>
    ''' This holds the interim values per shift payment used by the shift recalculation debug tool.
    ''' </summary>
    Private Class ShiftCalc
        Public Property PaymentID As Int64
        Public Property PaymentTotal As Decimal
        Public Property CountedAmount As Decimal
        Public Property TargetCount As Decimal
        Public Property Difference As Decimal

        Public Sub New(ByVal lngPaymentID As Int64)
            PaymentID = lngPaymentID
        End Sub
    End Class

    ''' <summary>
    ''' Message object
    ''' </summary>
    ''' <remarks></remarks>
    Private WithEvents m_amMessenger As ApplicationMessager

    ''' <summary>
    ''' This variable stores the currently displayed form
    ''' </summary>
    ''' <remarks></remarks>
    Private WithEvents m_frmDisplayedForm As SaleFormBase

    ''' <summary>
    ''' This variable stores the currently displayed lock form form
    ''' </summary>
    ''' <remarks></remarks>
    Private WithEvents m_frmLockForm As frmSaleLockScreen

    ''' <summary>
    ''' Focus trigger object to allow remote bring to front
    ''' </summary>
    ''' <remarks></remarks>
    Private WithEvents m_ftFocus As New FocusTrigger("POSBringToFront")

    ''' <summary>
    ''' Popup log window
    ''' </summary>
    ''' <remarks></remarks>
    Private WithEvents m_fllListener As New FormLogListener

    ''' <summary>
    ''' Thread for displaying number of suspended sales
    ''' </summary>
    ''' <remarks></remarks>
    Private m_tSuspendedSalesThread As Thread

    ''' <summary>
    ''' Event telling the suspended sales thread to exit
    ''' </summary>
    ''' <remarks></remarks>
    Private m_mreSuspendedSalesThreadExit As ManualResetEvent

    ''' <summary>
    ''' Event telling that the thread has exited
    ''' </summary>
    ''' <remarks></remarks>
    Private m_mreSuspendedSalesThreadExited As ManualResetEvent

    ''' <summary>
    ''' Timer to check for updates
    ''' </summary>
    ''' <remarks></remarks>
    Private m_tUpdateTimer As Timer

    ''' <summary>
    ''' Flashing state for some messages
    ''' </summary>
    ''' <remarks></remarks>
    Private m_blnFlashState As Boolean

    ''' <summary>
    ''' Full screen object
    ''' </summary>
    ''' <remarks></remarks>
    Private m_sFullScreen As Screen

#End Region

#Region "Class properties"

    ''' <summary>
    ''' Full screen object
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FullScreen As Screen
        Get
            Return m_sFullScreen
        End Get
        Set(ByVal value As Screen)

            'Save the value
            m_sFullScreen = value

            'Reposition the screen
            ReconfigureScreen()
            RepositionScreen()

        End Set
    End Property

#End Region

#Region "Constructors/destructors"

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#End Region

#Region "Form window handlers"

    Private Sub frmPrimary_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        Using New TraceObject

            'Add logging listener
            Log.AddListener(m_fllListener)

            'Style the window
            tlpHeader.BackColor = Style.BackgroundColor
            lblApplicationTitle.BackColor = Style.BackgroundColor
            lblWindowTitle.BackColor = Style.BackgroundColor
            lblWindowTitle.ForeColor = Style.AppTitleTextColor

            lblApplicationTitle.Text = Style.AppTitle
            lblApplicationTitle.ForeColor = Style.AppTitleTextColor

            'Configure XPOS close button
            butCloseMe.Visible = Not Settings.DisablePosCloseButton

            ' Available is used rather than Visible so UpdateStatusDisplay can read these values
            ' back.
            mnuStockAdjust.Available = Config.AllowStockAdjust
            mnuStocktake.Available = Config.AllowStocktake
            ' Wastage is forced unavailable in every path that sets menu availability, so its menu
            ' item is never shown.
            mnuWastage.Available = False
            mnuMenuSaleStatistics.Available = Config.AllowSaleStatistics

            'Create events for the suspended sales thread
            m_mreSuspendedSalesThreadExit = New ManualResetEvent(False)
            m_mreSuspendedSalesThreadExited = New ManualResetEvent(False)

            'Start the thread
            m_tSuspendedSalesThread = New Thread(AddressOf SuspendedSalesThreadProc)
            m_tSuspendedSalesThread.Start()

            'Initialise the update link
            tsslUpdate.Text = "Checking for updates..."
            tsslUpdate.IsLink = False
            tsslUpdate.Visible = True

            'Kick off the update timer
            m_tUpdateTimer = New Timer(AddressOf CheckForUpdateTimerExpire, Nothing, TimeSpan.Zero, TimeSpan.FromHours(12))

            'Catch POS messages
            m_amMessenger = New ApplicationMessager

            'Configure menu bar access
            mnuWindowGoPCS.Visible = Config.WindowEnableGoPCS
            mnuWindowGoRAM.Visible = Config.WindowEnableGoRAM

            'Are we enabling the debug menus
            mnuDebug.Visible = Settings.EnableDebug
            ' The Loyalty submenu is hidden when the branding is Loyaltyapp.
            mnuMenuLoyalty.Visible = (Style.Branding <> Style.BrandingEnum.Loyaltyapp)

            'Configure the screen based on the settings
            ReconfigureScreen()
            RepositionScreen()

            'Configure scale display visibility and size
            ReconfigureScaleDisplay()

            'Bring focus to this window
            Activate()

        End Using


    End Sub

    Private Sub frmPrimary_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize

        'Check if we're scaling
        If m_sFullScreen IsNot Nothing Then RepositionScreen()

        'Size the child window
        ResizeChild()

    End Sub

    Private Sub frmPrimary_SizeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.SizeChanged

        'Size the child window
        ResizeChild()

    End Sub

    Private Sub frmPrimary_LocationChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.LocationChanged

        'Check if we're scaling
        If m_sFullScreen IsNot Nothing Then RepositionScreen()

    End Sub

    Private Sub frmPrimary_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Using objPerformance As New TraceObject

            'No longer interested in messages
            m_amMessenger = Nothing

            Log.LogDebug("Screens", "Main POS window closing")

            'Kill the update thread
            m_tUpdateTimer.Dispose()
            m_tUpdateTimer = Nothing

            'Trigger the threads to exit
            m_mreSuspendedSalesThreadExit.Set()

            'Wait for the threads to exit
            m_mreSuspendedSalesThreadExited.WaitOne(1000)

            'Pause and clean up the suspended sales thread
            m_tSuspendedSalesThread.Join(100)
            m_tSuspendedSalesThread = Nothing

            'Clean up events
            m_mreSuspendedSalesThreadExit.Dispose()
            m_mreSuspendedSalesThreadExit = Nothing
            m_mreSuspendedSalesThreadExited.Dispose()
            m_mreSuspendedSalesThreadExited = Nothing

            'Close and dispose of the lock form
            Try
                ' The lock form and the displayed form are closed in separate Try blocks, so a
                ' failure closing one still lets the other close. Each Finally clears its
                ' reference either way.
                If m_frmLockForm IsNot Nothing Then

                    Log.LogDebug("Screens", "Closing lock form")

                    m_frmLockForm.Close()
                End If
            Catch ex As Exception

                objPerformance.Exception(ex)

            Finally

                m_frmLockForm = Nothing

            End Try

            'Close and dispose of the current displayed form
            Try
                If m_frmDisplayedForm IsNot Nothing Then

                    Log.LogDebug("Screens", "Closing displayed form: " & m_frmDisplayedForm.Name)

                    m_frmDisplayedForm.Close()
                End If
            Catch ex As Exception

                'Log exceptions
                objPerformance.Exception(ex)

            Finally

                'Clear the form
                m_frmDisplayedForm = Nothing

            End Try

            'Dispose of the focus trigger
            If m_ftFocus IsNot Nothing Then

                m_ftFocus.Dispose()
                m_ftFocus = Nothing

            End If

        End Using

        Log.LogDebug("Screens", "Main POS window closing complete")


    End Sub

#End Region

#Region "Screen management"

    Private Sub ReconfigureScreen()

        'Do we have a handle?
        If Not IsHandleCreated Then Return

        ' Check whether there is an override
        If m_sFullScreen Is Nothing Then

            ShowIcon = True
            MaximizeBox = False
            MinimizeBox = True
            ControlBox = True
            FormBorderStyle = FormBorderStyle.FixedSingle
            StartPosition = FormStartPosition.Manual
            ShowInTaskbar = True
            TopMost = False

        Else

            ShowIcon = False
            MaximizeBox = False
            MinimizeBox = False
            ControlBox = False
            FormBorderStyle = FormBorderStyle.None
            StartPosition = FormStartPosition.Manual
            ShowInTaskbar = False
            TopMost = False

        End If

    End Sub

    Private Sub RepositionScreen()

        'Do we have a handle?
        If Not IsHandleCreated Then Exit Sub

        ' Check whether there is an override
        If m_sFullScreen Is Nothing Then

            Dim pOffset As Point = GetWindowLocationOffset(Me)
            ' In windowed mode the offset is corrected by the border offset, and ClientSize is
            ' used so the configured resolution is the client area, excluding the border and
            ' caption.
            Location = New Point(Settings.DisplayPrimaryOffsetX, Settings.DisplayPrimaryOffsetY) + pOffset
            ClientSize = New Size(Settings.DisplayPrimaryResX, Settings.DisplayPrimaryResY)

        Else

            ' In full-screen mode the window starts at the screen origin plus the configured
            ' offset and shrinks by the same offset so it stays inside the screen. For example, a
            ' 1920x1080 screen at (1920, 0) with offset (0, 40) gives location (1920, 40) and size
            ' 1920x1040.
            Location = New Point(Settings.DisplayPrimaryOffsetX, Settings.DisplayPrimaryOffsetY) + m_sFullScreen.Bounds.Location
            Size = m_sFullScreen.Bounds.Size - New Size(Settings.DisplayPrimaryOffsetX, Settings.DisplayPrimaryOffsetY)

        End If

    End Sub

    Private Sub ResizeChild()

        'View any MDI child we might have
        If m_frmDisplayedForm IsNot Nothing Then
            ' The child is dropped to Normal and undocked so the new panel size takes effect. It
            ' is then docked and maximised again so it fills the panel.
            m_frmDisplayedForm.WindowState = FormWindowState.Normal
            m_frmDisplayedForm.Dock = DockStyle.None
            m_frmDisplayedForm.Size = pnlFormContainer.Size
            m_frmDisplayedForm.Dock = DockStyle.Fill
            m_frmDisplayedForm.WindowState = FormWindowState.Maximized
        End If

        'Resize the lock form
        If m_frmLockForm IsNot Nothing Then
            ' The lock form is only resized to the panel while it is maximised. In any other state
            ' it keeps its own size.
            If m_frmLockForm.WindowState = FormWindowState.Maximized Then
                m_frmLockForm.Location = New Point(0, 0)
                m_frmLockForm.Size = pnlFormContainer.Size
            End If
        End If

    End Sub

    Private Function GetWindowLocationOffset(ByVal fForm As Form) As Point

        'Get the client and window rects
        Dim rWindowRect As Rectangle = Win32.GetWindowRect(fForm.Handle)

        'Return the offset
        Return New Point(fForm.Left - rWindowRect.X, _
                         fForm.Top - rWindowRect.Y)

    End Function

    Private Sub ReconfigureScaleDisplay()

        'Should we show the nice display?
        If Settings.ShowScaleOnMainScreen Then

            'Show scale in panel
            tlpHeader.ColumnStyles(2).Width = WEIGHT_DISPLAY_WIDTH
            lblScaleDisplay.Visible = True

            'Show zero button is supported
            butScaleZero.Visible = PosHardware.ScaleSupportsTareCommand
            Log.LogDebug("ReconfigureScaleDisplay", String.Format("Scale supports tare {0}", PosHardware.ScaleSupportsTareCommand))

        Else

            'Hide scale in panel
            tlpHeader.ColumnStyles(2).Width = 0
            lblScaleDisplay.Visible = False
            butScaleZero.Visible = False

        End If

    End Sub

#End Region

#Region "Message handlers"

    Private Sub EventHandlerAppConfigChanged() Handles m_amMessenger.AppConfigChanged

        'Configure XPOS close button
        butCloseMe.Visible = Not Settings.DisablePosCloseButton

        'Configure Stock Menu
        mnuStockAdjust.Available = Config.AllowStockAdjust
        mnuStocktake.Available = Config.AllowStocktake
        mnuWastage.Available = False
        mnuMenuSaleStatistics.Available = Config.AllowSaleStatistics

        'Reconfigure scale display
        ReconfigureScaleDisplay()

        'Refresh the status display
        UpdateStatusDisplay()

    End Sub

    Private Sub m_amMessenger_OperatorLogon() Handles m_amMessenger.OperatorLogon

        'Configure Stock Menu
        mnuStockAdjust.Available = Config.AllowStockAdjust OrElse PermissionSet.CanGetPermission(PermissionEnum.AllowStockAdjust, g_psOperatorPermissions)
        mnuStocktake.Available = Config.AllowStocktake OrElse PermissionSet.CanGetPermission(PermissionEnum.AllowStocktake, g_psOperatorPermissions)
        mnuWastage.Available = False
        mnuMenuSaleStatistics.Available = Config.AllowSaleStatistics OrElse PermissionSet.CanGetPermission(PermissionEnum.AllowSaleStatistics, g_psOperatorPermissions)

        ' When no form is displayed, the If operator yields False and the shift menus are hidden.
        ' Adjust Start Shift additionally needs the operator's permission.
        mnuEditStartShift.Visible = If(m_frmDisplayedForm?.ShowShiftMenu, False) AndAlso PermissionSet.CanGetPermission(PermissionEnum.AllowAdjustStartShift, g_psOperatorPermissions)
        mnuShift.Visible = If(m_frmDisplayedForm?.ShowShiftMenu, False)
    End Sub

    Private Sub m_amMessenger_OperatorLogoff() Handles m_amMessenger.OperatorLogoff

        'Configure Stock Menu
        mnuStockAdjust.Available = Config.AllowStockAdjust
        mnuStocktake.Available = Config.AllowStocktake
        mnuWastage.Available = False
        mnuMenuSaleStatistics.Available = Config.AllowSaleStatistics

        mnuEditStartShift.Visible = If(m_frmDisplayedForm?.ShowShiftMenu, False) AndAlso PermissionSet.CanGetPermission(PermissionEnum.AllowAdjustStartShift, g_psOperatorPermissions)
        mnuShift.Visible = If(m_frmDisplayedForm?.ShowShiftMenu, False)
    End Sub

    Private Sub EventHandlerScaleWeightObtained(e As ScaleEventArgs) Handles m_amMessenger.ScaleGotWeight

        If InvokeRequired Then

            ' ScaleGotWeight can be raised off the UI thread. BeginInvoke moves the label update
            ' onto the UI thread without blocking the caller.
            BeginInvoke(Sub() HandleScaleEvent(e))

        Else

            HandleScaleEvent(e)

        End If

    End Sub

#End Region

#Region "Control event handlers"

    Private Sub timTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles timTimer.Tick

        'Flash the timeout message
        m_blnFlashState = Not m_blnFlashState

        'Update the clock
        tsslTimeDate.Text = Now.ToString("dd/MM/yyyy HH:mm:ss")

        'Are we flashing?
        If m_blnFlashState Then

            'Set foreground colour to RED
            tsslScaleTimeout.ForeColor = Color.Red

        Else

            'Set foreground colour to default
            tsslScaleTimeout.ForeColor = SystemColors.ControlText

        End If

    End Sub

    Private Sub butLock_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butLock.Click, mnuOperatorLock.Click

        Using New TraceObject

            'Notify that the sale is canceled
            ApplicationMessager.OnSaleIdle()

            'Lock the screen
            g_objDisplayManager.LockScreen()

        End Using

    End Sub

    Private Sub butCloseMe_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butCloseMe.Click

        Using New TraceObject

            'Logout the user
            BusinessLogic.OperatorLogout()
            PosSync.OnLogOffOperator()

            'Close this form
            Close()

        End Using

    End Sub

    Private Sub mnuEndShift_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEndShift.Click

        Using objPerformance As New TraceObject

            Log.LogInfo("Shift", "Operator has selected to end shift")

            ' The value stays False when cash flow is disabled or no CASH payment is returned. In
            ' that case the confirm-and-end path below is used.
            Dim blnCashShiftEndViaFlow As Boolean
            If Settings.EnableCashFlow Then

                Using connection As New SqlConnection(g_strConnectionString)
                    connection.Open()

                    Dim pmCash As DbPcsPayment = DbPcsPayment.LoadByNameCIActive("CASH", connection, Nothing)
                    blnCashShiftEndViaFlow = pmCash IsNot Nothing

                    connection.Close()
                End Using

            End If


            'ending cash shift with flow
            If blnCashShiftEndViaFlow Then

                ' Config.PosEndShiftEnterDenominations chooses the denomination count screen over
                ' the plain shift-end screen.
                If Config.PosEndShiftEnterDenominations Then

                    ApplicationMessager.OnSaleIdle()
                    Dim frmScreen As New frmSaleShiftEndCount

                    g_objDisplayManager.ShowPrimaryForm(frmScreen)

                Else
                    ApplicationMessager.OnSaleIdle()
                    Dim frmScreen As New frmSaleShiftEnd


                    g_objDisplayManager.ShowPrimaryForm(frmScreen)

                End If

                'ending shift without flow
            Else

                'Ask the operator to confirm
                If MessageBox.Show(Me, "Are you sure you want to end this shift?", "End Shift", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                    'Get rid of any active screens
                    ApplicationMessager.OnSaleIdle()

                    'End the shift and calculate final difference
                    Using connection As New SqlConnection(g_strConnectionString)
                        connection.Open()

                        BusinessLogic.EndShift(g_lngShiftID, 0D, connection, Me)

                        connection.Close()
                    End Using

                    'Change message to shift end
                    ApplicationMessager.OnShiftEnd(g_lngShiftID)
                    g_lngShiftID = -1

                    'Show the next screen
                    g_objDisplayManager.ShowPrimaryForm(New frmSaleTerminalIdle)

                End If

            End If

        End Using

    End Sub

    Private Sub mnuEditStartShift_Click(sender As Object, e As EventArgs) Handles mnuEditStartShift.Click

        'check permission
        If PermissionSet.GetPermission(g_objDisplayManager.PrimaryForm, PermissionEnum.AllowAdjustStartShift, g_psOperatorPermissions) Then

            Using frm As New frmPopupEditStartShift

                frm.ShiftID = g_lngShiftID
                frm.ShowDialog(g_objDisplayManager.PrimaryForm)

            End Using

        End If

    End Sub

    Private Sub mnuStockAdjust_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuStockAdjust.Click

        Try

            'Check if user has permission
            If Not PermissionSet.GetPermission(Me, PermissionEnum.AllowStockAdjust, g_psOperatorPermissions) Then Exit Sub

            'We are allowing this operation
            Using frmAdjust As New frmPopupStockAdjust

                'Show the form
                frmAdjust.ShowDialog(Me)

            End Using

        Catch ex As Exception

            HandleRecoverableError(ex)

        End Try

    End Sub

    Private Sub mnuStocktake_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuStocktake.Click

        Try

            'Check if user has permission
            If Not PermissionSet.GetPermission(Me, PermissionEnum.AllowStocktake, g_psOperatorPermissions) Then Exit Sub

            'We are allowing this operation
            Using frmAdjust As New frmPopupFullStocktake

                'Show the form
                frmAdjust.ShowDialog(Me)

            End Using

        Catch ex As Exception

            HandleRecoverableError(ex)

        End Try

    End Sub

    Private Sub mnuWastage_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuWastage.Click

        Try

            'Check if user has permission
            If Not PermissionSet.GetPermission(Me, PermissionEnum.AllowWastage, g_psOperatorPermissions) Then Exit Sub

            'We are allowing this operation
            Using frmAdjust As New frmPopupWastage

                'Show the form
                frmAdjust.ShowDialog(Me)

            End Using

        Catch ex As Exception

            HandleRecoverableError(ex)

        End Try

    End Sub

    Private Sub mnuOperatorLogout_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuOperatorLogout.Click

        Using New TraceObject

            'Logout the user
            ApplicationMessager.OnSaleIdle()
            BusinessLogic.OperatorLogout()
            PosSync.OnLogOffOperator()

            g_objDisplayManager.ShowPrimaryForm(New frmSaleLogin)

        End Using

    End Sub

    Private Sub HandleScaleEvent(ByVal e As ScaleEventArgs)

        Select Case e.Status

            ' An offline scale and any unrecognised status show the same placeholder as the
            ' designer text.
            Case ScaleStatusEnum.Offline
                lblScaleDisplay.Text = "-.--- kg NET"
            Case ScaleStatusEnum.Underflow
                lblScaleDisplay.Text = "UNDER"
            Case ScaleStatusEnum.Overflow
                lblScaleDisplay.Text = "OVER"
            Case ScaleStatusEnum.Valid
                ' The weight is shown with three decimals, so 0.5 appears as "0.500 kg NET".
                lblScaleDisplay.Text = e.NetWeightKg.ToString("F3") & " kg NET"
            Case Else
                lblScaleDisplay.Text = "-.--- kg NET"
        End Select

    End Sub

#End Region

#Region "Form switching"

    ''' <summary>
    ''' Return the active form
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property CurrentForm As SaleFormBase
        Get
            Return m_frmDisplayedForm
        End Get
    End Property

    ''' <summary>
    ''' This sub sets the form that will be displayed next
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetDispalyedForm(frmForm As SaleFormBase)


        ' Form switches are serialised on this instance, so two callers cannot interleave the
        ' close of the old form with the show of the new one.
        SyncLock Me

            Using New TraceObject

                ' frmForm must not be Nothing, because its Name is read here before anything else.
                Log.LogDebug("Screens", "Main POS window displayed form changing to: " & frmForm.Name)

                'Is there a currently displayed form?
                If m_frmDisplayedForm IsNot Nothing Then

                    ' The previous form's merged menu items are removed from msMenu before that
                    ' form is closed. Without this, they would stay in the menu bar alongside the
                    ' items merged in for the new form below.
                    ' Only a form with a menu strip was merged (Mono throws when nothing was).
                    If m_frmDisplayedForm.MainMenuStrip IsNot Nothing Then ToolStripManager.RevertMerge(msMenu, m_frmDisplayedForm.MainMenuStrip)

                    Log.LogDebug("Screens", "Getting rid of current main form: " & m_frmDisplayedForm.Name)

                    'Get rid of it the current form
                    m_frmDisplayedForm.Parent = Nothing
                    m_frmDisplayedForm.MdiParent = Nothing
                    m_frmDisplayedForm.Close()
                    m_frmDisplayedForm.Dispose()
                    m_frmDisplayedForm = Nothing

                    Log.LogDebug("Screens", "Current main form is closed")

                End If

                Log.LogDebug("Screens", "Showing new form")

                'We now have a new form
                m_frmDisplayedForm = frmForm
                ' The form is made a child window (not top-level) and placed in pnlFormContainer.
                ' This keeps it inside the panel row, between the menu strip and the status strip.
                ' (No MDI: Mono refuses to reparent an MDI child out of its MDI client, whose grey area covers the window.)
                m_frmDisplayedForm.TopLevel = False
                m_frmDisplayedForm.Parent = pnlFormContainer
                m_frmDisplayedForm.Dock = DockStyle.Fill
                m_frmDisplayedForm.Show()

                Log.LogDebug("Screens", "New form Show() called")

                If m_frmDisplayedForm.MainMenuStrip IsNot Nothing Then
                    ToolStripManager.Merge(m_frmDisplayedForm.MainMenuStrip, msMenu)
                End If

                'Configure the utility menu strip
                mnuOperator.Visible = m_frmDisplayedForm.ShowOperatorMenu

                mnuEndShift.Visible = m_frmDisplayedForm.ShowShiftMenu
                mnuEditStartShift.Visible = m_frmDisplayedForm.ShowShiftMenu AndAlso PermissionSet.CanGetPermission(PermissionEnum.AllowAdjustStartShift, g_psOperatorPermissions)
                mnuShift.Visible = m_frmDisplayedForm.ShowShiftMenu

                'Set visibility of screen lock
                butLock.Visible = m_frmDisplayedForm.CanScreenLock
                ' Column 3 of tlpHeader holds butLock and is 64 wide to match the button. A width
                ' of 0 collapses it so the percent-sized title column takes the space.
                tlpHeader.ColumnStyles(3).Width = If(m_frmDisplayedForm.CanScreenLock, 64, 0)

                'Set the window title
                lblWindowTitle.Text = m_frmDisplayedForm.Text

                'Display the operator name
                UpdateStatusDisplay()

                Log.LogDebug("Screens", "Main POS window form switch complete")

                Log.LogDebug("Screens", "Current form stack: " & String.Join(", ", (From fForm As Form In Application.OpenForms Select fForm.Name)))

            End Using

        End SyncLock

    End Sub

    Public Sub UpdateStatusDisplay()

        'Show logged in username
        tsslTerminalName.Text = Settings.TerminalName
        tsslOperatorName.Text = g_strOperatorUserName
        ' The operator label is hidden when the user name is Nothing or empty.
        tsslOperatorName.Visible = g_strOperatorUserName IsNot Nothing AndAlso g_strOperatorUserName.Length > 0

        'Show the stock menu only if any of its items is available
        Dim blnIsEnabled As Boolean = False
        ' Available is read instead of Visible because Visible reports False for drop-down items
        ' whenever the Stock drop-down is closed, while Available keeps the value each item was
        ' given.
        For Each miItem As ToolStripItem In mnuStock.DropDownItems
            If miItem.Available Then

                blnIsEnabled = True
                Exit For

            End If
        Next
        ' The Stock menu is shown only when at least one of its items is available.
        mnuStock.Visible = blnIsEnabled

    End Sub

    Public Sub LockForm()

        Using New TraceObject

            Log.LogDebug("Screens", "Main POS window locking")

            'Hide the primary form
            If m_frmDisplayedForm IsNot Nothing Then
                Log.LogDebug("Screens", "Hiding currently shown screen")
                ' The displayed form is hidden, not closed, so UnlockForm can show the same
                ' instance again.
                m_frmDisplayedForm.Visible = False
            End If

            Log.LogDebug("Screens", "Creating and showing lock screen")

            'Create the lock form
            m_frmLockForm = New frmSaleLockScreen
            m_frmLockForm.TopLevel = False
            m_frmLockForm.Parent = pnlFormContainer
            m_frmLockForm.Dock = DockStyle.Fill
            m_frmLockForm.Show()

            'Configure the utility menu strip
            mnuOperator.Visible = m_frmLockForm.ShowOperatorMenu

            mnuEndShift.Visible = m_frmLockForm.ShowShiftMenu
            mnuEditStartShift.Visible = m_frmLockForm.ShowShiftMenu AndAlso PermissionSet.CanGetPermission(PermissionEnum.AllowAdjustStartShift, g_psOperatorPermissions)
            mnuShift.Visible = m_frmLockForm.ShowShiftMenu
            butLock.Visible = m_frmLockForm.CanScreenLock

            tlpHeader.ColumnStyles(3).Width = If(m_frmLockForm.CanScreenLock, 64, 0)

            'Update the window title
            lblWindowTitle.Text = m_frmLockForm.Text

            'Display the operator name
            UpdateStatusDisplay()

            Log.LogDebug("Screens", "Main POS window locking complete")

        End Using


    End Sub

    Public Sub UnlockForm()

        Using New TraceObject

            'Unlock the form
            Log.LogDebug("Screens", "Main POS window unlocking")

            'Is there a currently open form?
            If m_frmLockForm IsNot Nothing Then

                Log.LogDebug("Screens", "Dismissing lock screen")

                'Get rid of the lock form
                m_frmLockForm.Dispose()
                m_frmLockForm = Nothing

            End If

            Log.LogDebug("Screens", "Showing original screen: " & m_frmDisplayedForm.Name)

            'Show the original form
            m_frmDisplayedForm.Show()

            'Configure the utility menu strip
            mnuOperator.Visible = m_frmDisplayedForm.ShowOperatorMenu
            mnuEndShift.Visible = m_frmDisplayedForm.ShowShiftMenu
            mnuEditStartShift.Visible = m_frmDisplayedForm.ShowShiftMenu AndAlso PermissionSet.CanGetPermission(PermissionEnum.AllowAdjustStartShift, g_psOperatorPermissions)
            mnuShift.Visible = m_frmDisplayedForm.ShowShiftMenu
            butLock.Visible = m_frmDisplayedForm.CanScreenLock

            tlpHeader.ColumnStyles(3).Width = If(m_frmDisplayedForm.CanScreenLock, 64, 0)

            'Update the window title
            lblWindowTitle.Text = m_frmDisplayedForm.Text

            'Display the operator name
            UpdateStatusDisplay()

            Log.LogDebug("Screens", "Main POS window unlocking complete")

        End Using

    End Sub

#End Region

#Region "Background thread"

    Private Sub SuspendedSalesThreadProc()

        Try

            'Run until we are told to exit
            Do

                Try

                    'Loop around and check for suspended sales
                    Do

                        'Wait for 10 seconds for the exit signal
                        If m_mreSuspendedSalesThreadExit.WaitOne(10000) Then Exit Do

                        'Check the suspended sales
                        Try

                            'Count the held sales
                            Dim lngSuspendedSalesCount As Integer
                            Using cnnConnection As New SqlConnection(g_strConnectionString)

                                cnnConnection.Open()

                                lngSuspendedSalesCount = DbPcsSale.LoadAllHeldSales(cnnConnection, Nothing).Count

                                cnnConnection.Close()

                            End Using

                            'Update the suspended sales display
                            BeginInvoke(Sub()
                                            If lngSuspendedSalesCount = 0 Then
                                                tsslSuspendedSales.Visible = False
                                            Else
                                                If lngSuspendedSalesCount > 1 Then
                                                    tsslSuspendedSales.Text = CStr(lngSuspendedSalesCount) & " suspended sales"
                                                Else
                                                    tsslSuspendedSales.Text = CStr(lngSuspendedSalesCount) & " suspended sale"
                                                End If
                                                tsslSuspendedSales.Visible = True
                                            End If
                                        End Sub)

                        Catch

                            ' On any failure the label is hidden rather than left showing an old
                            ' count.
                            BeginInvoke(Sub()
                                            tsslSuspendedSales.Visible = False
                                        End Sub)

                        End Try

                    Loop

                Catch ex As ThreadAbortException

                    Exit Do

                Catch
                    'we will not terminate the suspended sales thread on an error
                End Try

            Loop While m_mreSuspendedSalesThreadExit.WaitOne(0) = False

        Catch
        Finally

            ' Setting the exited event releases the wait in frmPrimary_FormClosing.
            If m_mreSuspendedSalesThreadExited IsNot Nothing Then
                m_mreSuspendedSalesThreadExited.Set()
            End If

        End Try

    End Sub

#End Region

#Region "EFTPOS management"

    Private Sub mnuEftposSettle_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEftposSettle.Click

        Using New TraceObject

            'perform settlement
            g_objEFTPOS.PerformSettlement(Me)

        End Using

    End Sub

    Private Sub mnuEFTPOSControlPanel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEFTPOSControlPanel.Click

        Using New TraceObject

            'show terminal control panel
            g_objEFTPOS.ShowControlPanel(Me)

        End Using

    End Sub

#End Region

#Region "Update management"

    ''' <summary>
    ''' This runs on a thread-pool thread, so every change to tsslUpdate is marshalled to the UI
    ''' thread with BeginInvoke.
    ''' </summary>
    Private Sub CheckForUpdateTimerExpire(ByVal state As Object)

        'Update info
        BeginInvoke(Sub()
                        Me.tsslUpdate.Text = "Checking for updates..."
                        Me.tsslUpdate.IsLink = False
                        Me.tsslUpdate.Visible = True
                    End Sub)

        'Check if there is an update available
        If AdvancedInstallerUpdate.GetLatestUpdateVersion() > My.Application.Info.Version Then

            'We have an update available
            BeginInvoke(Sub()
                            Me.tsslUpdate.Text = "Update available"
                            Me.tsslUpdate.IsLink = True
                            Me.tsslUpdate.Visible = True
                        End Sub)

        Else

            'No update available
            BeginInvoke(Sub()
                            Me.tsslUpdate.Text = String.Empty
                            Me.tsslUpdate.IsLink = False
                            Me.tsslUpdate.Visible = False
                        End Sub)

        End If

    End Sub

    Private Sub tsslUpdate_Click(sender As Object, e As EventArgs) Handles tsslUpdate.Click

        Using New TraceObject

            'We are only interested in doing something if we are usable and there is an update available
            If tsslUpdate.IsLink Then
                ' SystemModal keeps the prompt above other windows.
                If MsgBox("Install update?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.SystemModal, "Install Update") = MsgBoxResult.Yes Then

                    'Do the upgrade
                    AdvancedInstallerUpdate.PerformUpdate()

                    'Exit this instance
                    Close()

                End If

            End If

        End Using

    End Sub

#End Region

#Region "Gift card retrieval"


    Private Sub mnuMenuCheckGiftCard_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuMenuCheckGiftCard.Click

        Using frmSearch As New frmPopupGiftCard

            'select balance check mode
            frmSearch.Mode = frmPopupGiftCard.GiftCardMode.CheckingBalance

            'Show form
            frmSearch.ShowDialog(Me)

        End Using

    End Sub

#End Region

#Region "Loyalty retrieval"

    Private Sub mnuMenuLoyaltyCheck_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuMenuLoyaltyCheck.Click

        Using frmSearch As New frmPopupValtatiaLoyaltyCheck

            'Show search results if any
            frmSearch.ShowDialog(Me)

        End Using

    End Sub

    Private Sub mnuMenuLoyaltyIssue_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuMenuLoyaltyIssue.Click

        Using frmSearch As New frmPopupValtatiaLoyaltyIssue

            'Issue Loyalty Screen
            frmSearch.ShowDialog(Me)

        End Using

    End Sub

#End Region

#Region "Refresh cache"

    Private Sub mnuMenuRefreshCache_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuMenuRefreshCache.Click

        Using frmSearch As New frmPopupRefreshCache

            'Show the refresh form
            frmSearch.ShowDialog(Me)

        End Using

    End Sub

#End Region

#Region "Shift print"

    Private Sub mnuMenuReprintShiftDocket_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuMenuReprintShiftDocket.Click

        Try

            Dim lngShiftID As Long
            'Show the form
            Using frmSearch As New frmPopupSelectShift

                'Show search results if any
                If frmSearch.ShowDialog(Me) = DialogResult.OK Then
                    lngShiftID = frmSearch.ShiftID
                Else
                    Exit Sub
                End If

            End Using

            'Update the cache to make sure we have the latest prices
            Cache.BackgroundRefresh()

            ' Printing repeats until it succeeds or the operator answers No. Only
            ' PrinterErrorException is retried, and other errors go to HandleRecoverableError.
            Do

                Try

                    'print to printer
                    BusinessLogic.PrintEndShiftDocket(lngShiftID, Me)
                    Exit Do

                Catch ex As PrinterErrorException

                    'Ask the operator if we should retry or not
                    If MessageBox.Show(Me, String.Format("Recept printer returned the following error(s):{0}{1}{2}{3}{4}Do you want to try printing again?", vbCrLf, vbCrLf, ex.Message, vbCrLf, vbCrLf), "Error", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Yes Then
                        Continue Do
                    End If

                    Exit Do

                End Try

            Loop

        Catch ex As Exception

            'Display the error
            HandleRecoverableError(ex)

        End Try

    End Sub

#End Region

#Region "Sale statistics"

    Private Sub mnuMenuSaleStatistics_Click(sender As Object, e As EventArgs) Handles mnuMenuSaleStatistics.Click

        Try

            'Check if user has permission
            If Not PermissionSet.GetPermission(Me, PermissionEnum.AllowSaleStatistics, g_psOperatorPermissions) Then Exit Sub

            'We are allowing this operation
            Using frmSearch As New frmPopupSaleStatistics

                'Show the form
                frmSearch.ShowDialog(Me)

            End Using

        Catch ex As Exception

            HandleRecoverableError(ex)

        End Try

    End Sub


#End Region

#Region "Remote screen control"

    Private Sub mnuWindowGoPCS_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuWindowGoPCS.Click

        'Now shrink the POS
        WindowState = FormWindowState.Minimized

        'Trigger the remote window to bring to front
        Try
            m_ftFocus.Trigger("PCSBringToFront")
        Catch ex As Exception

            'This is not a critical error
        End Try

    End Sub
    Private Sub mnuWindowGoRAM_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuWindowGoRAM.Click

        'Now shrink the POS
        WindowState = FormWindowState.Minimized

        'Trigger the remote window to bring to front
        Try
            m_ftFocus.Trigger("RAMBringToFront")
        Catch ex As Exception

            'This is not a critical error
        End Try

    End Sub

    Private Sub m_ftFocus_Triggered(ByVal sender As Object, ByVal e As EventArgs) Handles m_ftFocus.Triggered

        ' Triggered can be raised off the UI thread, so the restore is marshalled with
        ' BeginInvoke.
        BeginInvoke(New RequestBringToFrontDelegate(AddressOf RequestBringToFront))

    End Sub


#End Region

#Region "Debug menu"

    Private Sub RequestBringToFront()

        'Show in desktop taskbar
        WindowState = FormWindowState.Normal
        ' Pending messages are processed so the restore from minimised takes effect before the
        ' window is brought to the foreground.
        Application.DoEvents()

        SetForegroundWindow(CInt(Handle))

    End Sub

    Private Delegate Sub RequestBringToFrontDelegate()
    <Runtime.InteropServices.DllImport("User32.dll")> _
    Private Shared Function SetForegroundWindow(ByVal hWnd As Integer) As Integer
    End Function

    Private Sub mnuDebugPrintShiftDocket_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuDebugPrintShiftDocket.Click

        'Make sure the cache is up to date
        Cache.BackgroundRefresh()

        'Read the ID from the user
        Dim strIDText As String = InputBox("Enter shift ID")
        Dim lngID As Long
        ' A cancelled or blank prompt returns an empty string, and non-numeric text fails
        ' TryParse. In both cases nothing is loaded.
        If Not String.IsNullOrEmpty(strIDText) AndAlso Long.TryParse(strIDText, lngID) Then

            Dim saleReceiptLines As List(Of String)
            'Load the shift
            Using cnnConnection As New SqlClient.SqlConnection(g_strConnectionString)

                'Open the connection
                cnnConnection.Open()

                Try

                    'Render the shift end receipt
                    saleReceiptLines = ReceiptProcessor.Process(New ShiftEndReceiptData(cnnConnection, lngID, g_intOperatorCode, "Shift Receipt"), cnnConnection, "Shift Receipt", PosHardware.PrinterWidthChars1, Config.WeightDecimalPlaces, False)

                    'Ask to print
                    ' Cancel falls through the Select without printing or saving.
                    Select Case MsgBox("Print to printer (yes) or bitmap (no)?", MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, "Shift Print")

                        Case MsgBoxResult.Yes

                            'Print to printer
                            PosHardware.ReceiptPrint1(saleReceiptLines, Nothing, Me)

                        Case MsgBoxResult.No

                            'Render and save the bitmap
                            Using bBitmap As Bitmap = ReceiptPrinter.RenderToBitmap(saleReceiptLines, PosHardware.PrinterWidthPixels1, PosHardware.PrinterWidthChars1)
                                Using sfdSave As New SaveFileDialog
                                    sfdSave.Title = "Save Shift Receipt Bitmap"
                                    sfdSave.Filter = "PNG Files|*.png|All Files (*.*)|*.*"
                                    If sfdSave.ShowDialog(Me) = DialogResult.OK Then
                                        ' The image is always saved as PNG, whatever extension the
                                        ' chosen file name has.
                                        bBitmap.Save(sfdSave.FileName, ImageFormat.Png)
                                    End If
                                End Using
                            End Using

                    End Select

                Catch ex As Exception
                    MsgBox(ex.GetType.Name & ": " & ex.Message, MsgBoxStyle.Critical, "Error")
                End Try

                'Close the connection
                cnnConnection.Close()

            End Using
        End If

    End Sub

    Private Sub mnuDebugRecalcShift_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuDebugRecalcShift.Click
        'Make sure the cache is up to date
        Cache.BackgroundRefresh()

        'Read the ID from the user
        Dim strIDText As String = InputBox("Enter shift ID")
        Dim lngID As Long
        If Not String.IsNullOrEmpty(strIDText) AndAlso Long.TryParse(strIDText, lngID) Then

            'Load the shift
            Using cnnConnection As New SqlClient.SqlConnection(g_strConnectionString)

                'Open the connection
                cnnConnection.Open()

                Try

                    'Load the shift
                    Sale.LoadShift(lngID, cnnConnection, Nothing)

                    'Get the payment names
                    Dim dicPaymentNames As Dictionary(Of Long, String) = DbPcsPayment.GetPaymentsDictionary(True, cnnConnection, Nothing)

                    'Get the payment totals
                    Dim dicPaymentTotals As Dictionary(Of Integer, Decimal) = DbPcsPosPaymentsTransaction.GetPaymentTotalsDictionary(lngID, cnnConnection, Nothing)

                    'Get the payments
                    Dim lstPayments As List(Of DbPcsSalesShiftPayment) = DbPcsSalesShiftPayment.LoadBySalesShiftID(lngID, cnnConnection, Nothing)

                    'Enumerate the payments
                    For Each pstPayment As DbPcsSalesShiftPayment In lstPayments

                        'Create a data structure to hold interim data
                        Dim csItem As New ShiftCalc(pstPayment.fldPaymentID)

                        'Set the payment total
                        If dicPaymentTotals.ContainsKey(CInt(pstPayment.fldPaymentID)) Then
                            csItem.PaymentTotal = dicPaymentTotals(CInt(pstPayment.fldPaymentID))
                        Else
                            ' A payment with no transactions in this shift counts as a total of 0.
                            csItem.PaymentTotal = 0
                        End If

                        'Initialise the counted amount
                        csItem.CountedAmount = pstPayment.fldSalesShiftCountedAmount.Value

                        'Initialise the difference
                        csItem.Difference = pstPayment.fldSalesShiftPaymentDiffrence

                        'Is this the cash payment?
                        If dicPaymentNames.ContainsKey(pstPayment.fldPaymentID) AndAlso dicPaymentNames(pstPayment.fldPaymentID).ToUpper = "CASH" Then

                            'Get the EFTPOS total
                            Dim decEFTPOSTotal As Decimal = DbPcsPosPaymentsTransaction.GetShiftTotal2(lngID, cnnConnection, Nothing)

                            'Calculate the safe drop total
                            Dim decSafeDropTotal As Decimal = DbPcsPosSafeDrop.GetShiftSafeDropTotal(lngID, cnnConnection, Nothing)

                            'Calculate the target count
                            csItem.TargetCount = pstPayment.fldSalesShiftPaymentAmount + csItem.PaymentTotal - decEFTPOSTotal - decSafeDropTotal

                        Else

                            'This is NOT cash so work out the target differently
                            csItem.TargetCount = pstPayment.fldSalesShiftPaymentAmount + csItem.PaymentTotal
                            ' For other payments the difference equals
                            ' −fldSalesShiftPaymentAmount, since the target already includes
                            ' PaymentTotal. For example, amount 10 and total 120 give target 130
                            ' and difference −10.
                            csItem.Difference = csItem.PaymentTotal - csItem.TargetCount

                            'Flag that the operator is correct
                            csItem.CountedAmount = csItem.PaymentTotal

                        End If

                        'Set the new values
                        pstPayment.fldSalesShiftCountedAmount = csItem.CountedAmount
                        pstPayment.fldSalesShiftPaymentDiffrence = csItem.Difference
                        pstPayment.fldSalesShiftPaymentCollected = csItem.PaymentTotal
                    Next

                    'Update
                    DbPcsSalesShiftPayment.Save(lstPayments, cnnConnection, Nothing)

                Catch ex As Exception
                    MsgBox(ex.GetType.Name & ": " & ex.Message, MsgBoxStyle.Critical, "Error")
                End Try

                'Close the connection
                cnnConnection.Close()

            End Using
        End If
    End Sub

    Private Sub mnuDebugRecalcSale_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuDebugRecalcSale.Click

        'Make sure the cache is up to date
        Cache.BackgroundRefresh()

        'Read the ID from the user
        Dim strIDText As String = InputBox("Enter sale ID")
        Dim lngID As Long
        If Not String.IsNullOrEmpty(strIDText) AndAlso Long.TryParse(strIDText, lngID) Then

            'Load the sale
            Using cnnConnection As New SqlClient.SqlConnection(g_strConnectionString)

                'Open the connection
                cnnConnection.Open()

                Try

                    'Load the sale
                    Dim sSale As Sale = Sale.Load(lngID, cnnConnection, Nothing)

                    'Reload raw data
                    Dim pstSale As DbPcsSale = DbPcsSale.LoadByID(lngID, cnnConnection, Nothing)

                    ' This shows the stored grand total rounded to whole cents next to the
                    ' recalculated total including tax.
                    MsgBox(sSale.SaleID & ": " & RoundMoneyToWholeCents(pstSale.fldSaleGrandTotalEx.Value).ToString("C2") & " -> " & sSale.GrandTotalIncTax.ToString("C2"))

                Catch ex As Exception
                    MsgBox(ex.GetType.Name & ": " & ex.Message, MsgBoxStyle.Critical, "Error")
                End Try

                'Close the connection
                cnnConnection.Close()

            End Using
        End If
    End Sub

    Private Sub mnuDebugPrintReceipt_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuDebugPrintReceipt.Click

        'Make sure the cache is up to date
        Cache.BackgroundRefresh()

        'Read the ID from the user
        Dim strIDText As String = InputBox("Enter sale ID")
        Dim lngID As Long
        If Not String.IsNullOrEmpty(strIDText) AndAlso Long.TryParse(strIDText, lngID) Then

            'Load the sale
            Using cnnConnection As New SqlClient.SqlConnection(g_strConnectionString)

                'Open the connection
                cnnConnection.Open()

                'Load the sale
                Dim sSale As Sale = Sale.Load(strIDText, cnnConnection, Nothing)

                PosHardware.ReceiptPrint1(ReceiptProcessor.Process(New SaleReceiptData(cnnConnection, sSale, Config.ReceiptLayoutCustomer, False, 0D), cnnConnection, Config.ReceiptLayoutCustomer, PosHardware.PrinterWidthChars1, Config.WeightDecimalPlaces, True), Nothing, Me)

                'Close the connection
                cnnConnection.Close()

            End Using
        End If

    End Sub

    Private Sub mnuDebugConfigEditor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuDebugConfigEditor.Click

        'Edit config
        Using frmEditor As New frmConfigTableEditor()

            'Show
            frmEditor.ShowDialog(Me)

        End Using

    End Sub

    Private Sub mnuDebugShowLog_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuDebugShowLog.Click

        'Toggle visibility
        If m_fllListener.IsVisible Then

            'Hide the listener
            m_fllListener.Hide()

        Else

            'Flag that we are shown
            mnuDebugShowLog.Checked = True

            'Show the listener
            m_fllListener.Show()

        End If

    End Sub

    Private Sub mnuDebugPrintLongReceipt_Click(sender As Object, e As EventArgs) Handles mnuDebugPrintLongReceipt.Click

        Dim slReceiptLines As New List(Of String)

        'Generate a really long string
        For intI As Integer = 0 To 300

            slReceiptLines.Add("Really long receipt...")

        Next

        ' Printing repeats until it succeeds or the operator answers No. Only
        ' PrinterErrorException is retried.
        Do

            Try
                PosHardware.ReceiptPrint1(slReceiptLines, Nothing, Me)
                Exit Do
            Catch ex As PrinterErrorException

                'Ask the operator if we should retry or not
                If MessageBox.Show(Me, String.Format("Recept printer returned the following error(s):{0}{1}{2}{3}{4}Do you want to try printing again?", vbCrLf, vbCrLf, ex.Message, vbCrLf, vbCrLf), "Error", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Yes Then
                    Continue Do
                End If

                Exit Do

            End Try

        Loop

    End Sub

    Private Sub mnuDebugExerciseReceiptPrinting_Click(sender As Object, e As EventArgs) Handles mnuDebugExerciseReceiptPrinting.Click

        Try

            Using frmAdjust As New frmPrintExercise

                'Show the form
                frmAdjust.ShowDialog(Me)

            End Using

        Catch ex As Exception

            MessageBox.Show(Me, String.Format("There was an (expected) error performing this operation.{0}{1}{2}: {3}", vbCrLf, vbCrLf, ex.GetType.Name, ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

#End Region

#Region "Support ticket"

    Private Sub mnuHelpTicket_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelpTicket.Click

        'Try open support forms
        ValtatiaSupport.GoSupportTicket()
    End Sub

#End Region

#Region "Help About menu"

    Private Sub mnuHelpAbout_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelpAbout.Click

        Using frmHelpAbout As New frmAbout

            frmHelpAbout.ShowDialog(Me)

        End Using

    End Sub

#End Region

#Region "Logging"


    Private Sub m_fllListener_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles m_fllListener.Closed

        'Flag that we hid the listener
        BeginInvoke(Sub()
                        mnuDebugShowLog.Checked = False
                    End Sub)

    End Sub

#End Region

#Region "Scale"

    Private Sub butScaleZero_Click(sender As Object, e As EventArgs) Handles butScaleZero.Click

        Try

            'Tell the scale to zero
            Log.LogInfo("Zeroing scale")
            PosHardware.ScalePerformZero()

        Catch ex As Exception

            'Display the error
            MessageBox.Show(Me, String.Format("There was an error zeroing the scale.{0}{1}{2}", vbCrLf, vbCrLf, ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

#End Region


End Class

' Start-of-sale screen for a point-of-sale terminal. On load it counts visits, forces demographic
' capture on a set interval, and jumps straight into any incomplete sale for the shift. Otherwise
' it waits for the operator to choose group, gender, age and an optional postcode before creating
' a sale and handing off to frmSaleSalesScreenMenu. Side buttons reprint receipts, resume
' suspended sales, record safe drops and open the cash drawer. A timer logs the operator out on a
' lost single logon or on idle expiry, and each dialog handler pauses that expiry while it is open
' and restarts the idle clock in a Finally.
Imports System.Data.SqlClient
Imports Valtatia.Logging

Public Class frmSaleSalesScreenMenuBegin
    ''' <summary>
    ''' UTC time of the last operator activity; timLoginTimer_Tick adds g_tsOperatorExpiry to it to
    ''' decide on idle logout.
    ''' </summary>
    Private m_dtLastActivityUTC As Date

    ''' <summary>
    ''' While True the timer skips idle logout. It starts True so a tick before Load completes
    ''' cannot log out, and it is set True around every modal dialog.
    ''' </summary>
    Private m_blnTimeoutDisabled As Boolean = True

    ''' <summary>
    ''' Postcode from the popup, kept for the life of this form instance; an empty string goes to
    ''' CreateSale if none was entered.
    ''' </summary>
    Private m_strPostcode As String = String.Empty

#Region " Properties "

    ''' <summary>
    ''' Gets or sets a value indicating whether to ignore any previously open sales.
    ''' </summary>
    ''' <value>
    '''   <c>true</c> if ignore incomplete sales; otherwise, <c>false</c>.
    ''' </value>
    Public Property IgnoreIncompleteSales As Boolean

#End Region

#Region " Code "

    ''' <summary>
    ''' Shared, so it counts loads across every instance of this form in the process, not just this
    ''' one.
    ''' </summary>
    Private Shared ms_intSaleCount As Integer

    Private Sub frmSaleSalesScreen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim lngSaleID As Long
        m_dtLastActivityUTC = Date.UtcNow
        m_blnTimeoutDisabled = True
        UsesScanner = False     ' Don't let scanner input be sent to the scan handler routine in to shift

        ms_intSaleCount += 1

        ' With an interval of 3, loads 1 to 3 pass, and load 4 gives 4 > 3, so the count resets to
        ' 0 and capture is forced. That makes every fourth load forced; an interval of 0 forces
        ' every load and a negative one never does. Disabling and clearing the None options makes
        ' the operator pick a real gender and age, and Begin stays off until
        ' Demographic_CheckedChanged re-enables it.
        If Config.SaleDemographicForceCaptureInterval >= 0 AndAlso ms_intSaleCount > Config.SaleDemographicForceCaptureInterval Then
            ms_intSaleCount = 0
            rbGenderNone.Enabled = False
            rbGenderNone.Checked = False
            rbAgeNone.Enabled = False
            rbAgeNone.Checked = False
            butBegin.Enabled = False
        End If

        ' The button only reflects whether the permission can be obtained; butCashDrawer_Click
        ' asks for it again before opening the drawer.
        butCashDrawer.Enabled = PermissionSet.CanGetPermission(PermissionEnum.AllowCashDrawer, g_psOperatorPermissions)

        UpdateSafeDropStatus()
        ApplicationMessager.OnSaleIdle()

        UpdateFormState()

        If Not IgnoreIncompleteSales Then
            ' Check for a sale which was partially completed, and start the sale straight away
            lngSaleID = BusinessLogic.GetShiftIncompleteSale(g_lngShiftID)
            ' Any ID of zero or more counts as an open sale. BeginInvoke defers showing the sales
            ' form until Load has returned.
            If lngSaleID >= 0 Then
                Me.BeginInvoke(New MethodInvoker(Sub()
                                                     Dim frmSales As New frmSaleSalesScreenMenu()
                                                     frmSales.SaleID = lngSaleID
                                                     g_objDisplayManager.ShowPrimaryForm(frmSales)
                                                 End Sub))
            End If
        End If

        ' Restarts the idle clock after the database calls above, then allows timeouts again.
        m_dtLastActivityUTC = Date.UtcNow
        m_blnTimeoutDisabled = False
    End Sub

    ''' <summary>
    ''' Begin is enabled only when each of the three groups has a checked option; group size has no
    ''' None choice, so it always needs an explicit pick.
    ''' </summary>
    Private Sub Demographic_CheckedChanged(sender As Object, e As EventArgs) Handles _
                                                                rbGroupSingle.CheckedChanged,
                                                                rbGroupMultiple.CheckedChanged,
                                                                rbGenderNone.CheckedChanged,
                                                                rbGenderMale.CheckedChanged,
                                                                rbGenderFemale.CheckedChanged,
                                                                rbGenderOther.CheckedChanged,
                                                                rbAgeNone.CheckedChanged,
                                                                rbAge0.CheckedChanged,
                                                                rbAge16.CheckedChanged,
                                                                rbAge25.CheckedChanged,
                                                                rbAge40.CheckedChanged
        ' You can escape demographics AFAIC.
        butBegin.Enabled = (
            (rbGroupSingle.Checked OrElse rbGroupMultiple.Checked) AndAlso
            (rbGenderNone.Checked OrElse rbGenderMale.Checked OrElse rbGenderFemale.Checked OrElse rbGenderOther.Checked) AndAlso
            (rbAgeNone.Checked OrElse rbAge0.Checked OrElse rbAge16.Checked OrElse rbAge25.Checked OrElse rbAge40.Checked))
    End Sub

    Private Sub butBegin_Click(sender As Object, e As EventArgs) Handles butBegin.Click
        Dim lngSaleID As Long
        Dim blnGroup As Boolean
        Dim strGender As String
        Dim strAge As String

        ' Multiple means True and single means False; Begin is only enabled once one of them is
        ' checked.
        blnGroup = rbGroupMultiple.Checked
        If rbGenderNone.Checked Then
            strGender = "N/A"
        ElseIf rbGenderMale.Checked Then
            strGender = "Male"
        ElseIf rbGenderFemale.Checked Then
            strGender = "Female"
        Else
            ' Reached only for rbGenderOther, because Begin cannot be clicked unless one gender
            ' option is checked.
            strGender = "Other"
        End If
        If rbAgeNone.Checked Then
            strAge = "N/A"
        ElseIf rbAge0.Checked Then
            strAge = "0-15"
        ElseIf rbAge16.Checked Then
            strAge = "16-24"
        ElseIf rbAge25.Checked Then
            strAge = "25-39"
        Else
            ' Likewise reached only for rbAge40.
            strAge = "40+"
        End If

        ' Update product cache
        Cache.BackgroundRefresh()

        ' The new ID is used for the idle-state notification and handed to the sales form below.
        lngSaleID = BusinessLogic.CreateSale(g_lngShiftID, blnGroup, strGender, strAge, m_strPostcode)
        ApplicationMessager.OnSaleBegin(lngSaleID)

        UpdateFormState()

        ' Display sales screen
        Dim frmSales As New frmSaleSalesScreenMenu()
        frmSales.SaleID = lngSaleID
        g_objDisplayManager.ShowPrimaryForm(frmSales)

        ' Intentionally leave m_blnTimeoutDisabled = True because user will be gone to pay before a timeout updates
    End Sub

    Private Sub butPostcode_Click(sender As Object, e As EventArgs) Handles butPostcode.Click
        ' popup a numpad
        m_dtLastActivityUTC = Date.UtcNow
        m_blnTimeoutDisabled = True
        Try
            Using frmPostcode As New frmPopupPostcode()
                ' The stored postcode and button caption change only on OK, so cancelling keeps
                ' any earlier entry.
                If frmPostcode.ShowDialog(Me) = DialogResult.OK Then
                    m_strPostcode = frmPostcode.Postcode
                    butPostcode.Text = "POSTCODE: " + m_strPostcode
                End If
            End Using
        Finally
            ' There is no Catch, so an exception from the popup still propagates, but the timeout
            ' is re-armed first.
            m_dtLastActivityUTC = Date.UtcNow
            m_blnTimeoutDisabled = False
        End Try
    End Sub

    Private Sub butReprintReceipt_Click(sender As Object, e As EventArgs) Handles butReprintReceipt.Click
        Using objTrace As New modPerformance.TraceObject()
            Try
                m_dtLastActivityUTC = Date.UtcNow
                m_blnTimeoutDisabled = True
                Using frmPopupSelectSale As New frmPopupSelectSale()
                    ' Both dialogs are owned by the display manager's primary form rather than by
                    ' Me.
                    If frmPopupSelectSale.ShowDialog(g_objDisplayManager.PrimaryForm()) = DialogResult.OK Then
                        Using frmPopupReceipt As New frmPopupReceipt()
                            frmPopupReceipt.SaleID = frmPopupSelectSale.SaleID
                            frmPopupReceipt.Reprint = True
                            frmPopupReceipt.ShowDialog(g_objDisplayManager.PrimaryForm())
                        End Using
                    End If
                End Using
            Catch ex As Exception
                objTrace.Exception(ex)
                HandleError(ex)
            Finally
                m_dtLastActivityUTC = Date.UtcNow
                m_blnTimeoutDisabled = False
            End Try
        End Using
    End Sub

    Private Sub butSuspendResume_Click(sender As Object, e As EventArgs) Handles butSuspendResume.Click
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim lngSaleID As Long

                m_dtLastActivityUTC = Date.UtcNow
                m_blnTimeoutDisabled = True
                Using frmSuspendResume As New frmPopupResumeSale()
                    If frmSuspendResume.ShowDialog(g_objDisplayManager.PrimaryForm()) = DialogResult.OK Then
                        ' Stays 0 when the dialog is cancelled, which makes the check below skip
                        ' the resume.
                        lngSaleID = frmSuspendResume.SaleID
                    End If
                End Using
                If lngSaleID > 0 Then
                    ' Resume sale
                    BusinessLogic.ResumeSale(g_lngShiftID, lngSaleID)
                    ApplicationMessager.OnSaleResume(lngSaleID)
                    ' The sale is resumed in the business layer and announced before the sales
                    ' form is shown.
                    g_objDisplayManager.ShowPrimaryForm(New frmSaleSalesScreenMenu() With {.SaleID = lngSaleID})
                    UpdateSafeDropStatus()
                    UpdateFormState()
                End If
            Catch ex As Exception
                HandleError(ex)
            Finally
                m_dtLastActivityUTC = Date.UtcNow
                m_blnTimeoutDisabled = False
            End Try
        End Using
    End Sub

    Private Sub butSafeDrop_Click(sender As Object, e As EventArgs) Handles butSafeDrop.Click
        Using objTrace As New modPerformance.TraceObject()
            Try
                m_dtLastActivityUTC = Date.UtcNow
                m_blnTimeoutDisabled = True
                Dim blnSuccess As Boolean
                Using frmSafeDrop As New GalneVan.frmPopupSafeDrop()
                    ' Pre-fills the amount with the configured threshold.
                    frmSafeDrop.Value = Settings.SafeDropThreshold
                    ' The drawer is kicked before the dialog appears. The operator can retry until
                    ' it opens or answer No, and the dialog is shown either way.
                    blnSuccess = PosHardware.KickCashDrawer()
                    Do Until blnSuccess
                        If MsgBox("Cash drawer failed to open. Try again?", MsgBoxStyle.YesNo, "Cash Drawer") <> MsgBoxResult.Yes Then Exit Do
                        blnSuccess = PosHardware.KickCashDrawer()
                    Loop
                    If frmSafeDrop.ShowDialog(g_objDisplayManager.PrimaryForm()) = DialogResult.OK Then
                        ' The drop is recorded only on OK, and the button colour is then
                        ' re-evaluated against the new till level.
                        BusinessLogic.SafeDrop(g_lngShiftID, frmSafeDrop.Value, Me)
                        ApplicationMessager.OnSafeDrop(g_lngShiftID, frmSafeDrop.Value)
                        UpdateSafeDropStatus()
                    End If
                End Using
            Catch ex As Exception
                objTrace.Exception(ex)
                HandleError(ex)
            Finally
                m_dtLastActivityUTC = Date.UtcNow
                m_blnTimeoutDisabled = False
            End Try
        End Using
    End Sub

    Private Sub butCashDrawer_Click(sender As Object, e As EventArgs) Handles butCashDrawer.Click
        Using New modPerformance.TraceObject()
            Dim blnSuccess As Boolean

            m_dtLastActivityUTC = Date.UtcNow
            ' Only the activity time is refreshed here; the timeout flag is left as is. The drawer
            ' is kicked only when GetPermission returns True, then retried until it opens or the
            ' operator answers No.
            If PermissionSet.GetPermission(g_objDisplayManager.PrimaryForm, PermissionEnum.AllowCashDrawer, g_psOperatorPermissions) Then
                blnSuccess = PosHardware.KickCashDrawer()
                Do Until blnSuccess
                    If MessageBox.Show(g_objDisplayManager.PrimaryForm(), "Cash drawer failed to open. Try again?", "Cash Drawer", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Do
                    blnSuccess = PosHardware.KickCashDrawer()
                Loop
            End If
        End Using
    End Sub

#End Region

#Region " Misc subroutines "

    ''' <summary>
    ''' Runs two independent checks on each tick: single-logon ownership and idle expiry.
    ''' </summary>
    Private Sub timLoginTimer_Tick(sender As Object, e As EventArgs) Handles timLoginTimer.Tick
        ' Check if the operator is logged in
        If Config.OperatorSingleLogon Then
            Dim blnLoggedIn As Boolean

            ' A fresh connection per tick, opened and closed around the single update call.
            Using sqlConnection As New SqlConnection(g_strConnectionString)
                sqlConnection.Open()
                blnLoggedIn = DbPcsOperatorLoggedIn.UpdateOperatorLoggedIn(g_intOperatorCode, Settings.TerminalName, sqlConnection)
                sqlConnection.Close()
            End Using
            ' A False result means this operator's logon is now held elsewhere, so this terminal
            ' logs out.
            If Not blnLoggedIn Then
                ' We've logged in somehwere else, so let's log out.
                BusinessLogic.OperatorLogout()
                g_objDisplayManager.ShowPrimaryForm(New frmSaleLogin())
            End If
        End If

        ' Check if the login expiry time has been exceeded
        If g_blnOperatorExpiryEnabled Then
            ' With a 5-minute expiry and last activity at time T, the first tick after T plus 5
            ' minutes with the flag False triggers logout.
            If Not m_blnTimeoutDisabled AndAlso (m_dtLastActivityUTC + g_tsOperatorExpiry < Date.UtcNow) Then
                ' Automatic logout
                BusinessLogic.OperatorLogout()

                g_objDisplayManager.ShowPrimaryForm(New frmSaleLogin())
            End If
        End If
    End Sub

    Private Sub UpdateFormState()
        ' A fixed state: no sale is open on this screen, so the button always offers Resume.
        butReprintReceipt.Enabled = True
        butSuspendResume.Text = "Resume Sale"
        butSuspendResume.Enabled = True
        butSafeDrop.Enabled = Settings.EnableSafeDrop
    End Sub

    Private Sub UpdateSafeDropStatus()
        Using objTrace As New modPerformance.TraceObject()
            Try
                If Settings.EnableSafeDrop Then
                    ' The test is strict: with a threshold of 200, a level of 250 turns the
                    ' caption red and a level of exactly 200 does not.
                    If BusinessLogic.GetCurrentTillLevel(g_lngShiftID, False) > Settings.SafeDropThreshold Then
                        butSafeDrop.ForeColor = Color.Red
                    Else
                        butSafeDrop.ForeColor = SystemColors.WindowText
                    End If
                Else
                    butSafeDrop.ForeColor = SystemColors.WindowText
                End If
            Catch ex As Exception
                ' Any failure reading the till level falls back to the normal colour after
                ' tracing, so a status refresh never raises.
                objTrace.Exception(ex)
                butSafeDrop.ForeColor = SystemColors.WindowText
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' First refreshes safe-drop status and idle state. If that throws, the original exception is
    ''' logged as fatal and passed to HandleFatalError. If that returns, the recoverable logging and
    ''' handling below still run.
    ''' </summary>
    Private Sub HandleError(ex As Exception)
        Try
            UpdateSafeDropStatus()
            ApplicationMessager.OnSaleIdle()
        Catch innerEx As Exception
            Log.LogFatal("Fatal error in sale begin screen", ex)
            HandleFatalError(ex)
        End Try

        Log.LogError("Recoverable error in sale begin screen", ex)
        HandleRecoverableError(ex)
    End Sub

#End Region

End Class

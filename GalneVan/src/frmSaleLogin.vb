Imports System.Data.SqlClient

Public Class frmSaleLogin

    ''' <summary>
    ''' Scanner login is turned on only when the config flag allows operator barcodes. Both boxes
    ''' are enrolled so atmManager can move entry between them, and entry starts on the username
    ''' box.
    ''' </summary>
    Private Sub frmSaleLogin_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        Using logger As New TraceObject

            If Config.AllowLoginWithOperatorBarcode Then
                UsesScanner = True
            End If
            atmManager.EnrolledTextboxes.AddRange(New TextBox() {txtUsername, txtPassword})
            atmManager.ActiveTextbox = txtUsername
        End Using
    End Sub


    ''' <summary>
    ''' Clears any earlier failure message as soon as either field is edited, so an old status does
    ''' not stay on screen while the user retypes.
    ''' </summary>
    Private Sub Textbox_TextChanged(sender As Object, e As EventArgs) Handles txtUsername.TextChanged, txtPassword.TextChanged
        Using logger As New TraceObject
            lblStatus.Text = ""
        End Using
    End Sub

    ''' <summary>
    ''' The scanned value alone is passed to OperatorLogin. A True result goes through the same
    ''' logon notification and LoginSuccess path as the button login.
    ''' </summary>
    Private Sub frmSaleLogin_ScannerData(sender As Object, e As ScannerEventArgs) Handles Me.ScannerData

        Try
            If BusinessLogic.OperatorLogin(e.ScannerData) Then
                'Unlock successful-> login
                ApplicationMessager.OnOperatorLogon()
                LoginSuccess()
            Else
                lblStatus.Text = "Login failed: Operator barcode not found," & vbNewLine _
                & " or login already in use."
            End If
        Catch ex As Exception
            ' Only the exception's type name is shown in the status label.
            lblStatus.Text = "Unlock failed: " & ex.GetType.ToString
        End Try
    End Sub


    ''' <summary>
    ''' When the enter chain over the enrolled boxes ends, the login button is clicked in code, so
    ''' pressing enter on the last field runs the same checks as tapping the button.
    ''' </summary>
    Private Sub atmManager_EnterChainEndReached(sender As Object, e As EventArgs) Handles atmManager.EnterChainEndReached
        Using logger As New TraceObject
            butLogin.PerformClick()
        End Using
    End Sub

    Private Sub butLogin_Click(sender As System.Object, e As System.EventArgs) Handles butLogin.Click

        Using logger As New TraceObject
            ' A password equal to Settings.ConfigMagicPassword, in any letter case, opens the
            ' configuration dialog instead of logging in. It is checked before the other special
            ' entries, so this match wins over them.
            If txtPassword.Text.Equals(Settings.ConfigMagicPassword, StringComparison.OrdinalIgnoreCase) Then
                Using frmConfigEntry As New frmConfig
                    ' Hardware is unloaded and reloaded, and listeners are notified, only when the
                    ' dialog returns OK. Cancelling the dialog leaves the hardware as it was.
                    If frmConfigEntry.ShowDialog(Me) = DialogResult.OK Then
                        'Reload hardware
                        PosHardware.Unload()
                        PosHardware.Load(Me)

                        ApplicationMessager.OnAppConfigChanged()
                    End If
                End Using

                ' Each special-entry branch clears the fields, resets focus and exits, so none of
                ' them falls through to the operator login below.
                atmManager.ActiveTextbox = txtUsername
                txtUsername.Focus()
                txtUsername.Text = ""
                txtPassword.Text = ""
                Exit Sub
            End If

            'Branding config
            If txtPassword.Text.ToLower() = "!brand" AndAlso txtUsername.Text.Equals(Settings.ConfigMagicPassword, StringComparison.OrdinalIgnoreCase) Then
                Using frmConfiguration As New frmConfigBranding
                    frmConfiguration.ShowDialog(Me)
                End Using
                atmManager.ActiveTextbox = txtUsername
                txtUsername.Focus()
                txtUsername.Text = ""
                txtPassword.Text = ""
                Exit Sub
            End If

            'General config
            If txtPassword.Text.ToLower() = "!config" AndAlso txtUsername.Text.Equals(Settings.ConfigMagicPassword, StringComparison.OrdinalIgnoreCase) Then
                Using frmConfiguration As New frmConfigTableEditor
                    frmConfiguration.ShowDialog(Me)
                End Using
                atmManager.ActiveTextbox = txtUsername
                txtUsername.Focus()
                txtUsername.Text = ""
                txtPassword.Text = ""
                Exit Sub
            End If


            'Log-in procedure
            Try
                ' A False result covers both wrong credentials and a login already in use, as the
                ' message says. Exceptions are logged and only their type is shown.
                If BusinessLogic.OperatorLogin(txtUsername.Text, txtPassword.Text) Then
                    'Login successful-> login
                    ApplicationMessager.OnOperatorLogon()
                    LoginSuccess()
                Else
                    lblStatus.Text = "Login failed: Invalid username/password," & vbNewLine _
                    & " or login already in use."
                End If
            Catch ex As Exception
                logger.Exception(ex)
                lblStatus.Text = "Unlock failed: " & ex.GetType.ToString
            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Chooses where to go after a successful login: resume the terminal's open shift, hand off to
    ''' the shift-start form, or ask before starting a shift directly.
    ''' </summary>
    Private Sub LoginSuccess()
        Using logger As New TraceObject
            'Sync open shift with LMS
            Dim lngShiftID As Long? = BusinessLogic.GetOpenShiftForTerminal()

            ' The cash-flow setting is only kept when DbPcsPayment.LoadByNameCIActive finds an
            ' active record for "CASH". With no match, blnUseFlow becomes False and the flow is
            ' skipped.
            Dim blnUseFlow As Boolean = Settings.EnableCashFlow
            If blnUseFlow Then
                Using cnDb As New SqlClient.SqlConnection(g_strConnectionString)
                    cnDb.Open()
                    blnUseFlow = DbPcsPayment.LoadByNameCIActive("CASH", cnDb, Nothing) IsNot Nothing
                    cnDb.Close()
                End Using

            End If

            ' An open shift for the terminal is reopened, stored in g_lngShiftID and announced
            ' before the sale screen opens. Boutique mode starts at the menu-begin screen; every
            ' other mode starts at the standard sales screen.
            If lngShiftID IsNot Nothing Then
                'A shift is already in progress with LMS. 
                BusinessLogic.OpenShift(lngShiftID.Value)
                g_lngShiftID = lngShiftID.Value
                ApplicationMessager.OnShiftOpen(lngShiftID.Value)

                'Proceed to sale
                Select Case Config.SaleMode
                    Case SaleModeEnum.Boutique
                        g_objDisplayManager.ShowPrimaryForm(New frmSaleSalesScreenMenuBegin)
                    Case Else
                        g_objDisplayManager.ShowPrimaryForm(New frmSaleSalesScreen)
                End Select
            Else
                If blnUseFlow Then
                    ' When cash flow is in use, starting the shift is left to frmSaleShiftStart
                    ' instead of being done here.
                    g_objDisplayManager.ShowPrimaryForm(New frmSaleShiftStart)
                Else
                    If MessageBox.Show(g_objDisplayManager.PrimaryForm, "Logging in will start a new shift. Proceed?", "Start Shift", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        'Start shift and proceed to sale
                        Using sqlConnection1 As New SqlClient.SqlConnection(g_strConnectionString)
                            sqlConnection1.Open()
                            ' StartShift is called with 0 and no transaction. The ID it returns
                            ' becomes the global shift ID that OnShiftOpen then announces.
                            g_lngShiftID = BusinessLogic.StartShift(0, sqlConnection1, Nothing)
                            sqlConnection1.Close()
                        End Using
                        ApplicationMessager.OnShiftOpen(g_lngShiftID)
                        'Proceed to sale
                        Select Case Config.SaleMode
                            Case SaleModeEnum.Boutique
                                g_objDisplayManager.ShowPrimaryForm(New frmSaleSalesScreenMenuBegin)
                            Case Else
                                g_objDisplayManager.ShowPrimaryForm(New frmSaleSalesScreen)
                        End Select
                    Else
                        ' Declining the prompt keeps the user on this form with cleared fields,
                        ' ready for another login.
                        atmManager.ActiveTextbox = txtUsername
                        txtUsername.Focus()
                        txtUsername.Text = ""
                        txtPassword.Text = ""
                    End If
                End If
            End If
        End Using
    End Sub

End Class

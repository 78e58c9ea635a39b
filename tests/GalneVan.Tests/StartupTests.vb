Imports System.Data.SqlClient
Imports GalneVan

''' <summary>
''' Start-up to an operator logged in: the log-in that frmSaleLogin runs (BusinessLogic.OperatorLogin),
''' log-out and the shift start, on a till database with an operator row as the README's step adds it.
''' </summary>
Public Class StartupTests
    ''' <summary>
    ''' Connection string of the database built for this test. xUnit creates a new instance of the
    ''' class for each test, so every test gets its own database and operators.
    ''' </summary>
    Private ReadOnly m_strConnection As String

    ''' <summary>
    ''' Operator 1 is an active master with password 1234 and barcode OP0001. Operator 2 has the
    ''' same password but is inactive, so only operator 1 can log in. One active payment type is
    ''' saved as well.
    ''' </summary>
    Public Sub New()
        m_strConnection = TillDatabase.Create()
        modGlobals.Settings = New clsSettings With {.TerminalName = "TILL1"}
        Using scConnection As New SqlConnection(m_strConnection)
            scConnection.Open()
            Dim operManager As New DbPcsOperator With {.fldOperatorCode = 1, .fldOperatorName = "Manager", .fldOperatorPassword = "1234", .fldOperatorMaster = True, .fldOperatorActive = True, .OperatorBarcode = "OP0001", .OperatorTimeout = TimeSpan.Zero}
            operManager.Save(scConnection)
            Dim operGone As New DbPcsOperator With {.fldOperatorCode = 2, .fldOperatorName = "Left", .fldOperatorPassword = "1234", .fldOperatorActive = False, .OperatorBarcode = "OP0002", .OperatorTimeout = TimeSpan.Zero}
            operGone.Save(scConnection)
            Dim ptCash As New DbPcsPayment With {.fldPaymentDescription = "Cash", .fldPaymentActive = True, .fldPaymentIncludeInTakings = True}
            ptCash.Save(scConnection)
        End Using
    End Sub

    ''' <summary>
    ''' Lists the terminals where the operator has a log-in row, read on a separate connection so it
    ''' sees what the log-in wrote.
    ''' </summary>
    Private Function LoggedInRegisters(intOperatorCode As Integer) As List(Of String)
        Using scConnection As New SqlConnection(m_strConnection)
            scConnection.Open()
            Return DbPcsOperatorLoggedIn.GetOperatorLoggedInTerminals(intOperatorCode, scConnection)
        End Using
    End Function

    <Fact>
    Public Sub OperatorLogsInByCodeAndPasswordThenOut()
        ' Logging in by code and password sets the operator globals and adds a log-in row for
        ' TILL1.
        Assert.True(BusinessLogic.OperatorLogin("1", "1234"))
        Assert.Equal(1, g_intOperatorCode)
        Assert.Equal("Manager", g_strOperatorUserName)
        Assert.NotNull(g_psOperatorPermissions)
        Assert.Equal(New String() {"TILL1"}, LoggedInRegisters(1))

        ' Log-out resets the operator code to 0 and removes the terminal's row.
        BusinessLogic.OperatorLogout()
        Assert.Equal(0, g_intOperatorCode)
        Assert.Empty(LoggedInRegisters(1))
    End Sub

    <Fact>
    Public Sub TheLockScreenLogsTheLoggedInOperatorInAgain()
        ' frmSaleLockScreen unlocks through OperatorLogin while the operator's log-in row still stands.
        Assert.True(BusinessLogic.OperatorLogin("1", "1234"))
        ' A second log-in while the first row still stands succeeds, and a single log-out still
        ' leaves no rows.
        Assert.True(BusinessLogic.OperatorLogin("1", "1234"))
        Assert.Equal(1, g_intOperatorCode)
        BusinessLogic.OperatorLogout()
        Assert.Empty(LoggedInRegisters(1))
    End Sub

    <Fact>
    Public Sub TheLockScreenTakesTheSupervisorPasswordThatTheSettingsHold()
        ' The supervisor password is read from the settings. Once it is overridden, the default
        ' from a fresh clsSettings is refused.
        modGlobals.Settings.SupervisorPassword = "Site-Own"
        Assert.True(BusinessLogic.ValidateSupervisorPassword("Site-Own"))
        Assert.False(BusinessLogic.ValidateSupervisorPassword(New clsSettings().SupervisorPassword))
    End Sub

    <Fact>
    Public Sub OperatorLogsInByBarcode()
        ' The barcode alone identifies and logs in operator 1.
        Assert.True(BusinessLogic.OperatorLogin("OP0001"))
        Assert.Equal(1, g_intOperatorCode)
        Assert.Equal(New String() {"TILL1"}, LoggedInRegisters(1))
    End Sub

    <Fact>
    Public Sub LogInIsRefusedForAWrongPasswordAnUnknownOrInactiveOperatorOrBarcode()
        ' Reset to 0 so the check at the end shows that no refused attempt set an operator.
        g_intOperatorCode = 0
        ' Each refusal has its own cause: a wrong password, an empty password, unknown code 9, a
        ' name given in place of a code, inactive operator 2, that operator's barcode, and an
        ' unknown barcode.
        Assert.False(BusinessLogic.OperatorLogin("1", "4321"))
        Assert.False(BusinessLogic.OperatorLogin("1", ""))
        Assert.False(BusinessLogic.OperatorLogin("9", "1234"))
        Assert.False(BusinessLogic.OperatorLogin("Manager", "1234"))
        Assert.False(BusinessLogic.OperatorLogin("2", "1234"))
        Assert.False(BusinessLogic.OperatorLogin("OP0002"))
        Assert.False(BusinessLogic.OperatorLogin("OP9999"))
        Assert.Equal(0, g_intOperatorCode)
        Assert.Empty(LoggedInRegisters(1))
        Assert.Empty(LoggedInRegisters(2))
    End Sub

    <Fact>
    Public Sub AShiftStartsWithItsFloatAndIsTheTerminalsOpenShift()
        Assert.True(BusinessLogic.OperatorLogin("1", "1234"))
        ' No shift is open for the terminal until StartShift runs.
        Assert.Null(BusinessLogic.GetOpenShiftForTerminal())
        Dim lngShiftID As Long
        Using scConnection As New SqlConnection(m_strConnection)
            scConnection.Open()
            ' StartShift returns the new shift's ID, which GetOpenShiftForTerminal must then
            ' return.
            lngShiftID = BusinessLogic.StartShift(250D, scConnection, Nothing)
        End Using
        Assert.Equal(lngShiftID, BusinessLogic.GetOpenShiftForTerminal())
        Using scConnection As New SqlConnection(m_strConnection)
            scConnection.Open()
            ' The float is stored as the shift's payment amount and is read back here with plain
            ' SQL.
            Using scCommand As New SqlCommand("SELECT [fldSalesShiftPaymentAmount] FROM [SalesShiftPayments] WHERE [fldSalesShiftID] = @ShiftID", scConnection)
                scCommand.Parameters.AddWithValue("@ShiftID", lngShiftID)
                Assert.Equal(250D, CDec(scCommand.ExecuteScalar()))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AConfigKeyLeftEmptyReadsAsNoValue()
        ' ConfigManager adds SQLConnectionSMS empty; the start-up's upgrade check must not take it for an SMS database.
        Using scConnection As New SqlConnection(m_strConnection)
            scConnection.Open()
            ' The key is stored with an empty value, and reading it must give Nothing rather than
            ' an empty string.
            DbPcsConfig.SetConfig("SQLConnectionSMS", "", "SMS database", scConnection)
            Assert.Null(DbPcsConfig.GetConfig("SQLConnectionSMS", scConnection))
        End Using
    End Sub

    <Fact>
    Public Sub BrandingWordAtTheLogInOpensBrandingOnlyUnderTheConfigurationPassword()
        ' The log-in screen: "!brand" as the password alone is a failed log-in; with the settings'
        ' configuration password as the user (as a first set-up, with no operator yet, types it) branding opens.
        Dim hsOpened As New HashSet(Of Windows.Forms.Form)
        ' The timer closes any branding form that opens, which would otherwise hold up the click.
        ' The hash set records each form once, so its count is the number of forms opened.
        Using frmLogin As New frmSaleLogin, tmClose As New Windows.Forms.Timer With {.Interval = 50}
            AddHandler tmClose.Tick, Sub() Windows.Forms.Application.OpenForms.OfType(Of frmConfigBranding)().ToList().ForEach(Sub(f) If hsOpened.Add(f) Then f.Close())
            tmClose.Start()
            ' The password alone, with no user, is a failed log-in, so no branding form may open.
            frmLogin.txtPassword.Text = "!brand"
            TillDatabase.Click(frmLogin.butLogin)
            Assert.Empty(hsOpened)
            ' With the configuration password as the user, the same password opens exactly one
            ' branding form.
            frmLogin.txtUsername.Text = modGlobals.Settings.ConfigMagicPassword
            frmLogin.txtPassword.Text = "!brand"
            TillDatabase.Click(frmLogin.butLogin)
            Assert.Single(hsOpened)
        End Using
    End Sub
End Class

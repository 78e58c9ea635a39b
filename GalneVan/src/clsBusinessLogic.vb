' Runs the till-side business rules for one terminal: operator sign-in and switching, opening and
' closing sales shifts, creating, paying, suspending, resuming, completing and cancelling sales,
' taking sold items out of stock, printing and emailing receipts, finding product specials and
' printing product labels. Every method is Shared. Many open their own SqlConnection from
' g_strConnectionString, while overloads that accept a connection or transaction let a caller
' combine steps. The sign-in methods write g_intOperatorCode, g_strOperatorUserName,
' g_psOperatorPermissions and the expiry pair, which SafeDrop, the CreateSale overloads,
' ResumeSale and the shift receipts later read, so an operator must be signed in first. Sales are
' addressed by the ID CreateSale returns and shifts by the ID StartShift returns.
Imports System.Data.SqlClient
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Net.Mail
Imports System.Text
Imports Valtatia.EmailTemplate
Imports Valtatia.LoyaltyAppApi
Imports Valtatia.Logging
Imports Valtatia.PosSync

Public Class clsBusinessLogic

    ''' <summary>
    ''' Compares the given text with Settings.SupervisorPassword using VB string equality. Nothing
    ''' is read from the database and no operator global changes, so a True result signs nobody in.
    ''' </summary>
    Public Shared Function ValidateSupervisorPassword(ByVal strPassword As String) As Boolean
        Using New TraceObject()
            Return (strPassword = Settings.SupervisorPassword)
        End Using
    End Function

    ''' <summary>
    ''' Checks a code and password pair against active operators without logging anyone in or
    ''' touching the operator globals. OperatorLogin(strUsername, strPassword) runs the same query
    ''' and then signs the operator in.
    ''' </summary>
    Public Shared Function ValidateOperatorCredentials(ByVal strUsername As String, ByVal strPassword As String) As Boolean
        Using New TraceObject()
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                ' The username is matched against fldOperatorCode, not the operator name. Only
                ' active rows are requested, so an inactive operator with the right password
                ' yields no rows.
                Using dtOperator As DataTable = clsDbOperator.GetDataTable(scConnection,
                                                                New SqlParameter() {
                                                                    New SqlParameter("@fldOperatorCode", strUsername),
                                                                    New SqlParameter("@fldOperatorPassword", strPassword),
                                                                    New SqlParameter("@fldOperatorActive", True)
                                                                })

                    ' Any matching row counts as success; an empty table, for example after a
                    ' wrong password, returns False.
                    If (dtOperator.Rows.Count > 0) Then
                        Return True
                    Else
                        Return False
                    End If

                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Signs in the active operator whose barcode matches and fills the operator globals from the
    ''' loaded record. When no active operator has that barcode it returns False and leaves the
    ''' current globals untouched, so a failed scan does not sign out whoever is signed in.
    ''' </summary>
    Public Shared Function OperatorLogin(ByVal strBarcode As String) As Boolean
        Using oTrace As New TraceObject()
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                ' Nothing here means no active operator owns the barcode; that is the only False
                ' path short of an exception.
                Dim dboOperator = DbPcsOperator.LoadByBarcodeActive(strBarcode, scConnection, Nothing)

                If dboOperator IsNot Nothing Then
                    ' The login is recorded against this terminal name before any global changes,
                    ' with the code narrowed by CInt for that call.
                    clsDbOperatorLoggedIn.LogInOperator(CInt(dboOperator.fldOperatorCode), Settings.TerminalName)
                    g_intOperatorCode = dboOperator.fldOperatorCode
                    g_strOperatorUserName = dboOperator.fldOperatorName

                    ' Permissions fall back to an empty PermissionSet both when the operator has
                    ' no privilege ID and when loading that ID returns Nothing. After a successful
                    ' login g_psOperatorPermissions is therefore never Nothing.
                    If dboOperator.OperatorPreviledge.HasValue Then
                        g_psOperatorPermissions = PermissionSet.LoadByPrivilegeID(scConnection, dboOperator.OperatorPreviledge.Value)

                        If g_psOperatorPermissions Is Nothing Then
                            g_psOperatorPermissions = New PermissionSet
                        End If

                    Else
                        g_psOperatorPermissions = New PermissionSet
                    End If

                    ' A stored timeout turns expiry on: 15 stored minutes make g_tsOperatorExpiry
                    ' 00:15:00. With no timeout only the flag is cleared, and g_tsOperatorExpiry
                    ' keeps whatever an earlier login left there.
                    If dboOperator.fldOperatorTimeoutMinutes.HasValue Then
                        g_blnOperatorExpiryEnabled = True
                        g_tsOperatorExpiry = TimeSpan.FromMinutes(dboOperator.fldOperatorTimeoutMinutes.Value)
                    Else
                        g_blnOperatorExpiryEnabled = False
                    End If

                    ' Assigning to the function name sets the return value while still letting the
                    ' enclosing Using blocks finish and dispose.
                    OperatorLogin = True
                Else
                    OperatorLogin = False
                End If

                scConnection.Close()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Password sign-in that mirrors the barcode overload but reads an untyped DataTable row, so
    ''' each column is converted by name. The username is matched against fldOperatorCode. A miss
    ''' returns False and keeps the previous operator's globals.
    ''' </summary>
    Public Shared Function OperatorLogin(ByVal strUsername As String, ByVal strPassword As String) As Boolean
        Using New TraceObject()
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using dtOperator As DataTable = clsDbOperator.GetDataTable(scConnection,
                                                                New SqlParameter() {
                                                                    New SqlParameter("@fldOperatorCode", strUsername),
                                                                    New SqlParameter("@fldOperatorPassword", strPassword),
                                                                    New SqlParameter("@fldOperatorActive", True)
                                                                })

                    If (dtOperator.Rows.Count > 0) Then
                        ' Only the first row is used if more than one operator matches the
                        ' parameters.
                        clsDbOperatorLoggedIn.LogInOperator(CInt(dtOperator.Rows(0)("fldOperatorCode")), Settings.TerminalName)
                        g_intOperatorCode = CInt(dtOperator.Rows(0)("fldOperatorCode"))
                        g_strOperatorUserName = CStr(dtOperator.Rows(0)("fldOperatorName"))

                        ' The IsNull tests come first because converting a DBNull column would
                        ' throw.
                        If Not dtOperator.Rows(0).IsNull("OperatorPreviledge") Then
                            g_psOperatorPermissions = PermissionSet.LoadByPrivilegeID(scConnection, dtOperator.Rows(0)("OperatorPreviledge"))

                            If g_psOperatorPermissions Is Nothing Then
                                g_psOperatorPermissions = New PermissionSet
                            End If

                        Else
                            g_psOperatorPermissions = New PermissionSet
                        End If

                        ' Same expiry rule as the barcode path: DBNull disables expiry and keeps
                        ' the old timespan, while a stored 30 gives a 30-minute expiry.
                        If dtOperator.Rows(0).IsNull("fldOperatorTimeoutMinutes") Then
                            g_blnOperatorExpiryEnabled = False
                        Else
                            g_blnOperatorExpiryEnabled = True
                            g_tsOperatorExpiry = TimeSpan.FromMinutes(CInt(dtOperator.Rows(0)("fldOperatorTimeoutMinutes")))
                        End If

                        OperatorLogin = True
                    Else
                        OperatorLogin = False
                    End If

                End Using

                scConnection.Close()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Switches the terminal to another active operator by code. The current operator is logged off
    ''' first, then the globals are replaced and the new operator is logged in. When no active row
    ''' matches, nobody is logged off and the method returns False.
    ''' </summary>
    Public Shared Function SetOperator(ByVal intOperatorCode As Integer) As Boolean
        Using New TraceObject()
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()
                ' The code is narrowed with CShort to build the parameter, so a value outside
                ' -32768 to 32767 throws OverflowException before any query runs.
                Using dtOperator = clsDbOperator.GetDataTable(
                                        scConnection,
                                        clsDbOperator.ParamfldOperatorCode(CShort(intOperatorCode)),
                                        clsDbOperator.ParamfldOperatorActive(True))

                    If (dtOperator.Rows.Count > 0) Then
                        ' LogOffUser takes the outgoing operator's code, so it must run before
                        ' g_intOperatorCode is overwritten. Moved below the assignment, it would
                        ' log off the incoming operator instead.
                        clsDbOperatorLoggedIn.LogOffUser(g_intOperatorCode, Settings.TerminalName)
                        ' The typed row gives named access to code and name. The privilege and
                        ' timeout columns are still read through the untyped row so they can be
                        ' tested for DBNull.
                        Dim drOperator As clsDbOperator.clsDrOperator = dtOperator.Rows(0)
                        g_intOperatorCode = drOperator.fldOperatorCode
                        g_strOperatorUserName = drOperator.fldOperatorName

                        If Not dtOperator.Rows(0).IsNull("OperatorPreviledge") Then
                            g_psOperatorPermissions = PermissionSet.LoadByPrivilegeID(scConnection, dtOperator.Rows(0)("OperatorPreviledge"))

                            If g_psOperatorPermissions Is Nothing Then
                                g_psOperatorPermissions = New PermissionSet
                            End If

                        Else
                            g_psOperatorPermissions = New PermissionSet
                        End If

                        If dtOperator.Rows(0).IsNull("fldOperatorTimeoutMinutes") Then
                            g_blnOperatorExpiryEnabled = False
                        Else
                            g_blnOperatorExpiryEnabled = True
                            g_tsOperatorExpiry = TimeSpan.FromMinutes(CInt(dtOperator.Rows(0)("fldOperatorTimeoutMinutes")))
                        End If

                        ' The login record is written last, after every global reflects the new
                        ' operator.
                        clsDbOperatorLoggedIn.LogInOperator(g_intOperatorCode, Settings.TerminalName)

                        SetOperator = True
                    Else
                        SetOperator = False
                    End If
                End Using

                scConnection.Close()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Ends the current operator's session on this terminal. The log-off call reads
    ''' g_intOperatorCode, so it must come before the reset below.
    ''' </summary>
    Public Shared Sub OperatorLogout()
        Using New TraceObject()
            clsDbOperatorLoggedIn.LogOffUser(g_intOperatorCode, Settings.TerminalName)
            ' Assigning Nothing resets the code to its type's default value; the name becomes
            ' Nothing.
            g_intOperatorCode = Nothing
            g_strOperatorUserName = Nothing
            ' An empty set rather than Nothing lets later permission checks run without meeting a
            ' missing object.
            g_psOperatorPermissions = New PermissionSet
        End Using
    End Sub

    ''' <summary>
    ''' Creates an open shift for this terminal plus one opening payment row per active payment
    ''' method and returns the new shift ID. All writes use the caller's connection and optional
    ''' transaction, so the caller decides whether they commit.
    ''' </summary>
    Public Shared Function StartShift(decCashFloat As Decimal, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Long
        Using New TraceObject()
            Dim dboShift As New DbPcsSalesShift
            dboShift.fldSalesShiftOpenDate = Now
            ' The close date starts equal to the open date so the column holds a value; EndShift
            ' later overwrites it with the real close time.
            dboShift.fldSalesShiftCloseDate = dboShift.fldSalesShiftOpenDate
            dboShift.fldSalesShiftClosed = False
            dboShift.fldSalesShiftComputerName = Settings.TerminalName
            dboShift.fldSalesShiftNote = String.Empty
            dboShift.fldSalesShiftExported = False
            ' The shift is saved before the loop because each payment row copies fldSalesShiftID
            ' from it after the save.
            dboShift.Save(scConnection, stTransaction)

            ' Only active payment methods get a row. A method activated later has no opening row
            ' for this shift, and EndShift, which walks these rows, never settles it.
            For Each dboPayment As DbPcsPayment In DbPcsPayment.LoadAllActive(scConnection, stTransaction)
                Dim dboShiftPayment As New DbPcsSalesShiftPayment
                dboShiftPayment.fldSalesShiftID = dboShift.fldSalesShiftID
                dboShiftPayment.fldPaymentID = dboPayment.fldPaymentID

                ' The match ignores case but must be the whole word CASH, so "Cash" receives the
                ' float while "Cash Out" does not. Every other method keeps the row's default
                ' amount.
                If dboPayment.fldPaymentDescription.ToUpper = "CASH" Then
                    dboShiftPayment.fldSalesShiftPaymentAmount = decCashFloat
                End If

                dboShiftPayment.Save(scConnection, stTransaction)
            Next

            ' GetOpenShiftForTerminal, GetExpectedTillCashCount and EndShift later take this ID.
            Return dboShift.fldSalesShiftID
        End Using
    End Function

    ''' <summary>
    ''' Returns the ID of this terminal's open shift, choosing the latest open date when several are
    ''' open, or an empty Long? when none is.
    ''' </summary>
    Public Shared Function GetOpenShiftForTerminal() As Long?
        Using New TraceObject()
            ' Assigning Nothing to a DateTime gives DateTime.MinValue, so the first row always
            ' passes the comparison below.
            Dim dtmShiftStartTime As DateTime = Nothing
            Dim dtShiftIDs = clsDbSalesShift.GetDataTable(New SqlParameter() {
                                                                clsDbSalesShift.ParamfldSalesShiftComputerName(Settings.TerminalName),
                                                                clsDbSalesShift.ParamfldSalesShiftClosed(False)
                                                                  })

            If dtShiftIDs.Rows.Count > 0 Then
                ' Seeding with the first row's ID means a result exists before any date is
                ' compared.
                Dim lngShiftID = CType(dtShiftIDs.Rows(0), clsDbSalesShift.clsDrSalesShift).fldSalesShiftID

                ' Because the test is >=, of two shifts opened at the same instant the one later
                ' in the table wins. Example: open shift 5 at 08:00 and shift 7 at 09:30 return 7.
                For Each drShift As clsDbSalesShift.clsDrSalesShift In dtShiftIDs.Rows
                    If drShift.fldSalesShiftOpenDate >= dtmShiftStartTime Then
                        dtmShiftStartTime = drShift.fldSalesShiftOpenDate
                        lngShiftID = drShift.fldSalesShiftID
                    End If
                Next

                Return lngShiftID
            Else
                ' New Long?() is the empty nullable; callers must check HasValue rather than
                ' compare with zero.
                Return New Long?()
            End If
        End Using
    End Function

    Public Shared Sub OpenShift(ByVal lngShiftID As Long)
        Using New TraceObject()

        End Using
    End Sub

    ''' <summary>
    ''' Computes the cash the till should hold for a shift: the cash row's opening amount plus the
    ''' cash payment total, less the shift total from GetShiftTotal2 and the safe drops. All reads
    ''' share one transaction, which is committed although nothing is written.
    ''' </summary>
    Public Shared Function GetExpectedTillCashCount(lngShiftID As Long) As Decimal
        Dim dtmNow = Now
        Dim dExpected As Decimal 'Expected Count

        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()
            Using stTransaction = scConnection.BeginTransaction

                ' Payment names are keyed by Long while totals are keyed by Integer, so each
                ' lookup below narrows fldPaymentID with CInt. An ID beyond the Integer range
                ' would throw there.
                Dim dictPayment As Dictionary(Of Long, String) = clsDbPayments.GetPaymentsDictionary(scConnection, stTransaction, True)
                Dim dictPaymentsTotal As Dictionary(Of Integer, Decimal) = clsDbPosPaymentsTransaction.GetPaymentTotalsDictionary(scConnection, stTransaction, lngShiftID)
                Dim lstShiftPayments As List(Of DbPcsSalesShiftPayment) = DbPcsSalesShiftPayment.LoadBySalesShiftID(lngShiftID, scConnection, stTransaction)
                Dim dPaymentTotal As Decimal 'Amount taken for type of tender
                Dim dShiftTotal As Decimal 'Total from all sales
                Dim dSafeDropTotal As Decimal 'Total of all safe drops

                ' Only a row whose payment name is CASH sets dExpected. With no such row the
                ' result stays 0; with two, the later one wins.
                For Each dboPayment As DbPcsSalesShiftPayment In lstShiftPayments

                    ' A payment method with no transactions in the shift contributes 0 instead of
                    ' failing the lookup.
                    If dictPaymentsTotal.ContainsKey(CInt(dboPayment.fldPaymentID)) Then
                        dPaymentTotal = dictPaymentsTotal(CInt(dboPayment.fldPaymentID))
                    Else
                        dPaymentTotal = 0
                    End If

                    If dictPayment.ContainsKey(dboPayment.fldPaymentID) _
                        AndAlso dictPayment(dboPayment.fldPaymentID).ToUpper = "CASH" Then
                        dShiftTotal = clsDbPosPaymentsTransaction.GetShiftTotal2(scConnection, stTransaction, lngShiftID)
                        dSafeDropTotal = DbPcsPosSafeDrop.GetShiftSafeDropTotal(lngShiftID, scConnection, stTransaction)

                        ' Example: opening cash 200, cash taken 550, shift total 30 and safe drops
                        ' 300 give 200 + 550 - 30 - 300 = 420.
                        dExpected = dboPayment.fldSalesShiftPaymentAmount + dPaymentTotal - dShiftTotal - dSafeDropTotal
                    End If
                Next
                stTransaction.Commit()
            End Using
            scConnection.Close()
        End Using
        Return dExpected
    End Function

    ''' <summary>
    ''' Closes a shift and settles each of its opening payment rows in a transaction started on the
    ''' caller's open connection, then prints the shift receipt and, if configured, a cash deposit
    ''' slip. decCashFloat is stored as the counted amount on the CASH row.
    ''' </summary>
    Public Shared Sub EndShift(ByVal lngShiftID As Long, ByVal decCashFloat As Decimal, ByVal scConnection As SqlConnection)
        Using New TraceObject()
            Dim dtmCloseDate = Now

            ' If an exception leaves this block before Commit, disposing the SqlTransaction rolls
            ' back the shift close and all payment updates together, so no Catch is needed to undo
            ' them.
            Using stTransaction = scConnection.BeginTransaction

                Dim dictPayment As Dictionary(Of Long, String) = clsDbPayments.GetPaymentsDictionary(scConnection, stTransaction, True)
                Dim dictPaymentsTotal As Dictionary(Of Integer, Decimal) = clsDbPosPaymentsTransaction.GetPaymentTotalsDictionary(scConnection, stTransaction, lngShiftID)

                ' If LoadByID returns Nothing for an unknown shift, the next line throws and the
                ' transaction rolls back.
                Dim dboShift As DbPcsSalesShift = DbPcsSalesShift.LoadByID(lngShiftID, scConnection, stTransaction)
                dboShift.fldSalesShiftCloseDate = dtmCloseDate
                dboShift.fldSalesShiftClosed = True
                dboShift.Save(scConnection, stTransaction)

                ' These are the rows StartShift created, one per payment method that was active at
                ' that time.
                Dim lstShiftPayments As List(Of DbPcsSalesShiftPayment) = DbPcsSalesShiftPayment.LoadBySalesShiftID(lngShiftID, scConnection, stTransaction)

                Dim decPaymentTransaction As Decimal
                Dim decShiftTotal As Decimal
                Dim decSafeDropTotal As Decimal
                Dim decCashAdjTotal As Decimal
                Dim decReceiptTotal As Decimal
                Dim decExpected As Decimal
                Dim decOpenFloat As Decimal

                ' The accumulators live outside the loop, but each branch assigns every value it
                ' later stores, so nothing carries over from one row to the next.
                For Each dboPayment As DbPcsSalesShiftPayment In lstShiftPayments

                    If dictPaymentsTotal.ContainsKey(CInt(dboPayment.fldPaymentID)) Then
                        decPaymentTransaction = dictPaymentsTotal(CInt(dboPayment.fldPaymentID))
                    Else
                        decPaymentTransaction = 0
                    End If

                    ' Whole-name, case-insensitive match on CASH, as in StartShift; every other
                    ' tender takes the Else branch.
                    If dictPayment.ContainsKey(dboPayment.fldPaymentID) _
                        AndAlso dictPayment(dboPayment.fldPaymentID).ToUpper = "CASH" Then
                        decShiftTotal = clsDbPosPaymentsTransaction.GetShiftTotal2(scConnection, stTransaction, lngShiftID)
                        decSafeDropTotal = DbPcsPosSafeDrop.GetShiftSafeDropTotal(lngShiftID, scConnection, stTransaction)
                        decCashAdjTotal = DbPcsPosCashAdjustment.GetShiftCashAdjustmentTotal(lngShiftID, scConnection, stTransaction)

                        decOpenFloat = decCashFloat
                        ' The receipt total is the cash the records say should remain: opening
                        ' amount plus cash collected, less shift total, safe drops and cash
                        ' adjustments.
                        decReceiptTotal = dboPayment.fldSalesShiftPaymentAmount + decPaymentTransaction - decShiftTotal - decSafeDropTotal - decCashAdjTotal
                        ' The difference is counted minus expected, so a surplus is positive.
                        ' Example: opening 200, collected 550, shift total 30, safe drops 300 and
                        ' adjustments 20 give a receipt total of 400; counting 410 stores +10.
                        decExpected = decOpenFloat - decReceiptTotal
                    Else
                        ' Non-cash tenders are not counted, so the counted amount is set to what
                        ' was collected and the difference is fixed at 0.
                        decOpenFloat = decPaymentTransaction
                        decExpected = 0
                    End If

                    ' All three fields are written on every row, cash or not, before that row is
                    ' saved inside the transaction.
                    dboPayment.fldSalesShiftCountedAmount = decOpenFloat
                    dboPayment.fldSalesShiftPaymentDiffrence = decExpected
                    dboPayment.fldSalesShiftPaymentCollected = decPaymentTransaction

                    dboPayment.Save(scConnection, stTransaction)

                Next
                ' Commit comes before printing, so the receipts read the closed shift and a
                ' printer failure cannot undo the close.
                stTransaction.Commit()

            End Using

            ' The print runs after the Using block has ended the transaction. SqlClient requires
            ' commands on a connection with a pending local transaction to carry it, and these
            ' calls pass none.
            PosHardware.ReceiptPrint1(ReceiptProcessor.Process(New ShiftEndReceiptData(scConnection, lngShiftID, g_intOperatorCode, "Shift Receipt"), scConnection, "Shift Receipt", PosHardware.PrinterWidthChars1, Config.WeightDecimalPlaces, False), Nothing)

            ' The deposit slip is an extra receipt printed only when this config flag is set.
            If Config.PrintCashDepositSlipOnShiftEnd Then
                PosHardware.ReceiptPrint1(ReceiptProcessor.Process(New CashDepositReceiptData(scConnection, lngShiftID, g_intOperatorCode, "Cash Deposit"), scConnection, "Cash Deposit", PosHardware.PrinterWidthChars1, Config.WeightDecimalPlaces, False), Nothing)

            End If

        End Using
    End Sub

    ''' <summary>
    ''' Records cash taken out of the till for a shift, stamped with the current operator name and
    ''' this terminal, prints a safe-drop receipt and returns the record's GUID.
    ''' </summary>
    Public Shared Function SafeDrop(ByVal lngShiftID As Long, ByVal decAmount As Decimal) As Guid
        Using New TraceObject()
            Dim dboSafeDrop As New DbPcsPosSafeDrop
            dboSafeDrop.SafeDropDate = Now
            dboSafeDrop.SafeDropShiftID = lngShiftID
            dboSafeDrop.SafeDropUser = g_strOperatorUserName
            dboSafeDrop.SafeDropTerminal = Settings.TerminalName
            dboSafeDrop.SafeDropAmount = decAmount

            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                ' Saved without a transaction, so the record stays even if the receipt print that
                ' follows throws.
                dboSafeDrop.Save(scConnection, Nothing)

                ' The receipt data is looked up by SafeDropGuid, so it has to be built after the
                ' save.
                PosHardware.ReceiptPrint1(ReceiptProcessor.Process(New SafeDropReceiptData(scConnection, dboSafeDrop.SafeDropGuid, g_intOperatorCode, "Safe Drop"), scConnection, "Safe Drop", PosHardware.PrinterWidthChars1, Config.WeightDecimalPlaces, False), Nothing)

                scConnection.Close()
            End Using

            ' The same GUID that drove the receipt is returned; GetShiftSafeDropTotal sums these
            ' records per shift.
            Return dboSafeDrop.SafeDropGuid
        End Using
    End Function

    ''' <summary>
    ''' Inserts an empty sale for the current operator, this terminal and the given shift, with the
    ''' given customer, discount type, discount reason and postcode, and returns the new sale ID.
    ''' Money fields start at zero, and hold and complete start False.
    ''' </summary>
    Public Shared Function CreateSale(ByVal lngShiftID As Long, ByVal lngCustomerID As Long, ByVal lngDiscountTypeID As Long, ByVal lngDiscountReasonID As Long, ByVal strPostcode As String) As Long
        Using New TraceObject()
            ' Insert takes its values by position. They line up one for one, in the same order,
            ' with the fields CreateSaleObject sets by name, which shows what each literal stands
            ' for.
            Dim lngSaleID As Long = clsDbSales.Insert(
                                    Now,
                                    g_intOperatorCode,
                                    lngCustomerID,
                                    0,
                                    lngDiscountReasonID,
                                    lngDiscountTypeID,
                                    0,
                                    "",
                                    0,
                                    Settings.TerminalName,
                                    lngShiftID,
                                    0,
                                    "",
                                    False,
                                    strPostcode,
                                    False,
                                    Nothing,
                                    0,
                                    Nothing,
                                    String.Empty,
                                    Nothing,
                                    Nothing,
                                    Nothing,
                                    Nothing,
                                    Nothing)


            Return lngSaleID
        End Using
    End Function

    ''' <summary>
    ''' Creates a sale for the configured default customer with no discount, then saves a
    ''' demographic record holding the group flag, gender and age. The insert and the demographic
    ''' save run separately, so an exception in the second leaves the sale row in place.
    ''' </summary>
    Public Shared Function CreateSale(lngShiftID As Long, blnIsGroup As Boolean, strGender As String, strAge As String, strPostcode As String) As Long
        Dim lngSaleID As Long = clsDbSales.Insert(
            Now,
            g_intOperatorCode,
            Config.PosDefaultSaleCustomerID,
            0,
            0,
            0,
            0,
            "",
            0,
            Settings.TerminalName,
            lngShiftID,
            0,
            "",
            False,
            strPostcode,
            False,
            Nothing,
            0,
            Nothing,
            String.Empty,
            Nothing,
            Nothing,
            Nothing,
            Nothing,
            Nothing)

        ' The demographic row is tied to the sale only through SaleID, so it must be built after
        ' the insert returns that ID.
        Dim sdSaleDemographic As New DbPcsSaleDemographic
        With sdSaleDemographic
            .SaleID = lngSaleID
            .IsGroup = blnIsGroup
            .Gender = strGender
            .Age = strAge

            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()
                .Save(scConnection, Nothing)
                scConnection.Close()
            End Using

        End With
        Return lngSaleID
    End Function

    ''' <summary>
    ''' Builds the same sale as the first CreateSale in memory, without touching the database;
    ''' nothing is stored until the caller saves the returned object.
    ''' </summary>
    Public Shared Function CreateSaleObject(ByVal lngShiftID As Long, ByVal lngCustomerID As Long, ByVal lngDiscountTypeID As Long, ByVal lngDiscountReasonID As Long, ByVal strPostcode As String) As DbPcsSale
        Dim dboSale As New DbPcsSale
        dboSale.fldSaleDateTime = Now
        dboSale.fldOperatorCode = g_intOperatorCode
        dboSale.fldCustomerID = lngCustomerID
        dboSale.fldSaleMoneyReceived = 0
        dboSale.fldDiscountResonID = lngDiscountReasonID
        dboSale.fldDiscountTypeID = lngDiscountTypeID
        dboSale.fldSaleDiscount = 0
        dboSale.fldSaleInvoiceNumber = String.Empty
        dboSale.fldSaleMarkDown = 0
        dboSale.fldSaleComputerName = Settings.TerminalName
        dboSale.fldSalesShiftID = lngShiftID
        dboSale.fldSaleGrandTotalEx = 0
        dboSale.fldSaleHoldComment = String.Empty
        dboSale.fldSaledHold = False
        dboSale.fldSalePostcode = strPostcode
        dboSale.fldSaleComplete = False
        dboSale.fldSaleInTender = Nothing
        dboSale.fldSaleTaxTotal = 0
        dboSale.fldSaleExported = Nothing
        dboSale.SaleNotes = String.Empty
        dboSale.SaleInTenderTimestampUtc = Nothing
        dboSale.TableID = Nothing
        dboSale.LoyaltyCardID = Nothing
        dboSale.LastExportError = Nothing
        dboSale.SmsOrderID = Nothing

        Return dboSale
    End Function

    ''' <summary>
    ''' Builds an unsaved sale line whose price and tax are line totals derived from per-unit
    ''' values. For a weight-based product the multiplier is quantity times weight; otherwise it is
    ''' the quantity alone.
    ''' </summary>
    Public Shared Function CreateSaleProductObject(ByVal lngSaleID As Long,
                                                   ByVal intIndex As Integer,
                                                   ByVal strBarcode As String,
                                                   ByVal strProductCode As String,
                                                   ByVal blnWeightBased As Boolean,
                                                   ByVal intQuantity As Integer,
                                                   ByVal decWeight As Decimal,
                                                   ByVal strDescription As String,
                                                   ByVal decPricePerUnit As Decimal,
                                                   ByVal decTaxPerUnit As Decimal,
                                                   ByVal blnTaxable As Boolean) As DbPcsSaleProduct
        Dim decMultiplier As Decimal
        Dim dboSaleProduct As DbPcsSaleProduct

        ' Example: 2 packs of 1.5 kg at 10.00 per kg with 1.00 tax per kg give a multiplier of 3,
        ' price 30.00 and tax 3.00. A non-weighed item with quantity 2 gives a multiplier of 2
        ' whatever the weight.
        If blnWeightBased Then
            decMultiplier = intQuantity * decWeight
        Else
            decMultiplier = intQuantity
        End If

        dboSaleProduct = New DbPcsSaleProduct
        dboSaleProduct.fldSaleID = lngSaleID
        dboSaleProduct.fldSaleProductID = intIndex
        ' The barcode goes into fldSaleProductCode and the product code into ProductPLU; LoadSale
        ' prefers ProductPLU when mapping a line back to a product.
        dboSaleProduct.fldSaleProductCode = strBarcode
        dboSaleProduct.fldSaleProductWeight = decWeight
        ' Math.Abs keeps the stored price and tax positive even when the quantity is negative,
        ' while fldSaleProductQuantity keeps its sign.
        dboSaleProduct.fldSaleProductPrice = Math.Abs(decPricePerUnit * decMultiplier)
        dboSaleProduct.fldSaleProductQuantity = intQuantity
        dboSaleProduct.fldSaleProductDescription = strDescription
        dboSaleProduct.fldSaleProductTax = Math.Abs(decTaxPerUnit * decMultiplier)
        dboSaleProduct.fldSaleProductPriceOrg = Math.Abs(decPricePerUnit * decMultiplier)
        dboSaleProduct.fldSaleProductPricePerUnit = decPricePerUnit
        dboSaleProduct.fldSaleProductManualWeight = False
        dboSaleProduct.fldSaleProductManualPrice = False
        dboSaleProduct.fldSaleProductWeightBased = blnWeightBased
        dboSaleProduct.IsWeightCalculated = False
        dboSaleProduct.Notes = String.Empty
        dboSaleProduct.IsSpecial = False
        ' The price-break unit price is seeded as unit price plus unit tax. With non-negative tax
        ' it is never lower than fldSaleProductPricePerUnit, so LoadSale applies no break to a
        ' fresh line.
        dboSaleProduct.PriceBreakPricePerUnitIncTax = decPricePerUnit + decTaxPerUnit
        dboSaleProduct.PriceBreakTaxPerItem = 0
        dboSaleProduct.Taxable = blnTaxable
        dboSaleProduct.ProductPLU = strProductCode
        dboSaleProduct.Printed = False
        dboSaleProduct.IsPriceBreak = False
        Return dboSaleProduct
    End Function

    ''' <summary>
    ''' Returns the last ID from clsDbSales.GetIncompleteSalesForShift, or -1 when the shift has no
    ''' incomplete sale. Which sale counts as last depends on the order that list comes back in.
    ''' </summary>
    Public Shared Function GetShiftIncompleteSale(ByVal lngShiftID As Long) As Long
        Using New TraceObject()
            Dim lstIncompleteSales As List(Of Long) = clsDbSales.GetIncompleteSalesForShift(lngShiftID)

            If lstIncompleteSales.Count > 0 Then
                Return lstIncompleteSales.Item(lstIncompleteSales.Count - 1)
            Else
                Return -1
            End If
        End Using
    End Function

    ''' <summary>
    ''' Same as GetShiftIncompleteSale but for an operator. The code is a Short, so callers holding
    ''' an Integer code must narrow it; -1 means none.
    ''' </summary>
    Public Shared Function GetOperatorIncompleteSale(ByVal shtOperatorCode As Short) As Long
        Using New TraceObject()
            Dim lstIncompleteSales As List(Of Long) = clsDbSales.GetIncompleteSalesForOperator(shtOperatorCode)

            If lstIncompleteSales.Count > 0 Then
                Return lstIncompleteSales.Item(lstIncompleteSales.Count - 1)
            Else
                Return -1
            End If
        End Using
    End Function

    ''' <summary>
    ''' Records one tender against a sale and returns the saved transaction's GUID. Both amounts are
    ''' stored as passed; the rounded amount goes through RoundMoneyToFiveCents only for cash, and
    ''' other tenders keep the exact amount.
    ''' </summary>
    Public Shared Function ReceivePayment(ByVal lngSaleID As Long, lngPaymentMethodID As Long, blnIsCash As Boolean, decAmount As Decimal, decAmount2 As Decimal, Optional strReceipt As String = Nothing, Optional strReference As String = Nothing, Optional strAuthCode As String = Nothing, Optional decSurcharge As Decimal? = Nothing) As Guid


        ' New transactions start as neither reversed nor a reversal, and the timestamp is local
        ' time from Now.
        Dim dboTransaction As New DbPcsPosPaymentsTransaction With {
            .TransactionSaleID = lngSaleID,
            .TransactionPaymentID = lngPaymentMethodID,
            .TransactionAmount = decAmount,
            .TransactionAmount2 = decAmount2,
            .TransactonReceipt = strReceipt,
            .TransactionRef = strReference,
            .TransactionAuthNo = strAuthCode,
            .TransactionTimestamp = Now,
            .TransactionReversed = False,
            .TransactionReversal = False,
            .TransactionAmountRounded = If(blnIsCash, RoundMoneyToFiveCents(decAmount), decAmount),
            .TransactionSurcharge = decSurcharge
        }

        ' Saved on its own connection with no transaction, so the payment is stored before the
        ' caller completes the sale.
        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()

            dboTransaction.Save(scConnection, Nothing)

            scConnection.Close()
        End Using

        Return dboTransaction.TransactionGuid
    End Function

    ''' <summary>
    ''' Opens its own connection and transaction. The four-argument overload commits on success; on
    ''' failure the Catch here rolls back and rethrows.
    ''' </summary>
    Public Shared Sub SavePaymentInfo(ByVal lngSaleID As Long, ByVal dicPayments As Dictionary(Of Long, Decimal))
        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()

            Using stTransaction As SqlTransaction = scConnection.BeginTransaction
                Try
                    SavePaymentInfo(lngSaleID, dicPayments, scConnection, stTransaction)

                Catch
                    ' Rollback is reached only when the inner call threw; on success the
                    ' transaction was already committed inside the four-argument overload.
                    stTransaction.Rollback()
                    Throw
                End Try
            End Using

            scConnection.Close()
        End Using


    End Sub

    ''' <summary>
    ''' Runs the save in a fresh transaction on a connection the caller has opened; the connection
    ''' is not closed here.
    ''' </summary>
    Public Shared Sub SavePaymentInfo(ByVal lngSaleID As Long, ByVal dicPayments As Dictionary(Of Long, Decimal), scConnection As SqlConnection)

        Using stTransaction As SqlTransaction = scConnection.BeginTransaction
            Try
                SavePaymentInfo(lngSaleID, dicPayments, scConnection, stTransaction)

            Catch
                stTransaction.Rollback()
                Throw
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Upserts one sale payment row per active payment method, stores the sum of all given amounts
    ''' as the sale's money received, then commits stTransaction. Because the commit happens here, a
    ''' caller passing its own transaction must not commit it again. Exceptions are traced and
    ''' rethrown for the caller to roll back.
    ''' </summary>
    Public Shared Sub SavePaymentInfo(ByVal lngSaleID As Long, ByVal dicPayments As Dictionary(Of Long, Decimal), scConnection As SqlConnection, stTransaction As SqlTransaction)

        Using tTrace As New TraceObject

            Try
                Dim lstPayments As List(Of DbPcsPayment) = DbPcsPayment.LoadAllActive(scConnection, stTransaction)
                Dim lkpPayments As Lookup(Of Long, DbPcsPayment) = lstPayments.ToLookup(Function(pt) pt.fldPaymentID)

                Dim lstSalePayments As List(Of DbPcsSalePayment) = DbPcsSalePayment.LoadAllBySaleID(lngSaleID, scConnection, stTransaction)
                ' Indexing a Lookup with a key it lacks yields an empty sequence, so
                ' FirstOrDefault below returns Nothing for a method with no saved row instead of
                ' throwing.
                Dim dictSalePayments As Lookup(Of Long, DbPcsSalePayment) = lstSalePayments.ToLookup(Function(sp) sp.fldPaymentID)
                Dim spSalePayment As DbPcsSalePayment
                Dim decSaleMoneyReceived As Decimal

                ' Methods missing from dicPayments are written as 0, so a later call with fewer
                ' entries clears amounts that an earlier call stored.
                For Each dboPayment As DbPcsPayment In lstPayments
                    ' If a sale has two rows for one method, only the first is updated.
                    spSalePayment = dictSalePayments(dboPayment.fldPaymentID).FirstOrDefault

                    If spSalePayment IsNot Nothing Then
                        spSalePayment.fldPaymentAmount = If(dicPayments.ContainsKey(dboPayment.fldPaymentID), dicPayments(dboPayment.fldPaymentID), 0)
                    Else
                        ' New rows join lstSalePayments so that the single Save call below writes
                        ' inserts and updates together.
                        spSalePayment = New DbPcsSalePayment
                        spSalePayment.fldSaleID = lngSaleID
                        spSalePayment.fldPaymentID = dboPayment.fldPaymentID
                        spSalePayment.fldPaymentAmount = If(dicPayments.ContainsKey(dboPayment.fldPaymentID), dicPayments(dboPayment.fldPaymentID), 0)

                        lstSalePayments.Add(spSalePayment)
                    End If

                Next

                ' Rows for methods that are no longer active stay in the list unchanged and are
                ' saved as loaded.
                DbPcsSalePayment.Save(lstSalePayments, scConnection, stTransaction)

                ' The total sums the dictionary itself, so an amount keyed to an inactive or
                ' unknown method counts here even though no row was written for it. Example: cash
                ' 50 and card 20 store 70.
                decSaleMoneyReceived = dicPayments.Sum(Function(kvp) kvp.Value)
                clsDbSales.Update(scConnection, stTransaction, lngSaleID,
                                               New SqlParameter("@fldSaleMoneyReceived", decSaleMoneyReceived))

                ' Commit is the last step, after both the payment rows and the sale total have
                ' been written.
                stTransaction.Commit()

            Catch Ex As Exception
                ' The trace records the exception before it propagates; the transaction is not
                ' rolled back here.
                tTrace.Exception(Ex)
                Throw
            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Marks a sale complete and not on hold, and moves its timestamp to the moment of completion,
    ''' replacing the creation time.
    ''' </summary>
    Public Shared Sub CompleteSale(ByVal lngSaleID As Long)
        clsDbSales.Update(lngSaleID,
                                               New SqlParameter("@fldSaleDateTime", Now),
                                               New SqlParameter("@fldSaledHold", False),
                                               New SqlParameter("@fldSaleComplete", True))
    End Sub

    ''' <summary>
    ''' Same update through the caller's connection, with no transaction.
    ''' </summary>
    Public Shared Sub CompleteSale(ByVal lngSaleID As Long, scConnection As SqlConnection)
        clsDbSales.Update(scConnection, lngSaleID,
                          New SqlParameter("@fldSaleDateTime", Now),
                          New SqlParameter("@fldSaledHold", False),
                          New SqlParameter("@fldSaleComplete", True))
    End Sub

    ''' <summary>
    ''' Opens a connection for the stock removal; errors inside are logged there, not thrown.
    ''' </summary>
    Public Shared Sub RemoveItemsFromStock(ByVal lngSaleID As Long)
        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()
            RemoveItemsFromStock(lngSaleID, scConnection)
            scConnection.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Takes a sale's lines out of stock using one of two strategies chosen by
    ''' Config.PartialTransactionItemSaleEnabled. Any exception is logged and swallowed, so callers
    ''' cannot tell a failed removal from a success. With no transaction, lines already processed
    ''' stay removed.
    ''' </summary>
    Public Shared Sub RemoveItemsFromStock(ByVal lngSaleID As Long, scConnection As SqlConnection)

        Dim sdSaleDemographic As List(Of DbPcsSaleProduct)
        Dim sdSaleProduct As DbPcsSaleProduct
        Dim dtProduct As clsDbProduct.clsDtProduct
        Dim drProduct As clsDbProduct.clsDrProduct
        Dim intActualQuantity As Integer
        Dim lstRemove As New List(Of clsDbProduct.ItemStockRemovalEntry)
        Dim dictBarcodeToProduct As Dictionary(Of String, String)

        Try
            ' Partial mode removes each line at once and ignores parent-child structure; the other
            ' mode walks line trees and applies one batch at the end.
            If Config.PartialTransactionItemSaleEnabled Then

                sdSaleDemographic = DbPcsSaleProduct.LoadBySaleID(lngSaleID, scConnection, Nothing)

                dtProduct = clsDbProduct.GetDataTable(scConnection)

                dictBarcodeToProduct = clsDbProduct.GetBarcodeToProductCodeDictionary(scConnection)

                For Each sdSaleProduct In sdSaleDemographic
                    ' CLng on the line code means a non-numeric barcode throws here, lands in the
                    ' outer Catch and ends processing for the remaining lines.
                    drProduct = clsDbProduct.LookupDataRowFromTable(dtProduct, New SqlParameter() {clsDbProduct.ParamfldProductEANBarcode(CLng(sdSaleProduct.fldSaleProductCode))})

                    ' Only barcodes ending in 03 or 13 on products flagged weight-based take the
                    ' partial path; Or evaluates both EndsWith calls.
                    If drProduct IsNot Nothing AndAlso (sdSaleProduct.fldSaleProductCode.EndsWith("03") Or sdSaleProduct.fldSaleProductCode.EndsWith("13")) AndAlso drProduct.fldProductWeightBase Then
                        ' The returned count is how many stock transactions were fully used up,
                        ' not the sale quantity. Example: a 1.2 kg line that empties one record
                        ' and draws part of another removes a quantity of 1.
                        intActualQuantity = RemovePartialItemTransaction(scConnection, drProduct.fldProductCode, sdSaleProduct.fldSaleProductWeight)

                        If dictBarcodeToProduct.ContainsKey(sdSaleProduct.fldSaleProductCode) Then
                            ' The weight removed is the line weight times that count, so 1.2 kg
                            ' times 1 in the example above.
                            clsDbProduct.RemoveItemFromStockByProductCode(scConnection, dictBarcodeToProduct(sdSaleProduct.fldSaleProductCode), intActualQuantity, sdSaleProduct.fldSaleProductWeight * intActualQuantity)
                        End If
                    Else
                        If dictBarcodeToProduct.ContainsKey(sdSaleProduct.fldSaleProductCode) Then
                            ' Other lines remove their recorded quantity, and weight times
                            ' quantity, when the barcode maps to a product code; unmapped barcodes
                            ' are skipped without notice.
                            clsDbProduct.RemoveItemFromStockByProductCode(scConnection, dictBarcodeToProduct(sdSaleProduct.fldSaleProductCode), sdSaleProduct.fldSaleProductQuantity, sdSaleProduct.fldSaleProductWeight * sdSaleProduct.fldSaleProductQuantity)
                        End If
                    End If
                Next
            Else
                sdSaleDemographic = DbPcsSaleProduct.LoadBySaleID(lngSaleID, scConnection, Nothing)

                dtProduct = clsDbProduct.GetDataTable(scConnection)

                dictBarcodeToProduct = clsDbProduct.GetBarcodeToProductCodeDictionary(scConnection)

                For Each sdSaleProduct In sdSaleDemographic
                    ' Only root lines, those with no parent, start a walk; child lines are reached
                    ' through their parents, so none is removed twice.
                    If Not sdSaleProduct.ParentSaleProductID.HasValue Then
                        RemoveSaleRowFromStockRecurse(sdSaleProduct, sdSaleDemographic, lstRemove, dictBarcodeToProduct, 1)
                    End If
                Next

                ' Every entry collected from every tree is applied in one call.
                clsDbProduct.RemoveItemsFromStock(scConnection, lstRemove)
            End If

        Catch Ex As Exception
            ' The error is only logged, and the method returns normally.
            Log.LogError("Error removing products from stock", Ex)
        End Try

    End Sub

    ''' <summary>
    ''' Adds a stock removal entry for one line and then for each of its descendants, multiplying
    ''' quantities down the tree. Example: a parent of quantity 2 whose child has quantity 3 removes
    ''' 2 parents and 6 children; a grandchild of quantity 1 under that child removes 6 more.
    ''' </summary>
    Private Shared Sub RemoveSaleRowFromStockRecurse(spSaleItem As DbPcsSaleProduct, lstSaleItems As List(Of DbPcsSaleProduct), lstRemove As List(Of clsDbProduct.ItemStockRemovalEntry), dicBarcodeToProduct As Dictionary(Of String, String), intQuantityMultiplier As Integer)
        ' A line whose barcode has no product mapping adds no entry, but its children are still
        ' visited.
        If dicBarcodeToProduct.ContainsKey(spSaleItem.fldSaleProductCode) Then
            ' The weight removed is the line weight times its quantity times the multiplier
            ' inherited from its ancestors.
            lstRemove.Add(New clsDbProduct.ItemStockRemovalEntry(dicBarcodeToProduct(spSaleItem.fldSaleProductCode), spSaleItem.fldSaleProductQuantity * intQuantityMultiplier, spSaleItem.fldSaleProductWeight * spSaleItem.fldSaleProductQuantity * intQuantityMultiplier))
        End If

        ' Each call scans the whole list for children, so the work grows with the square of the
        ' line count.
        For Each saleRow In lstSaleItems
            If saleRow.ParentSaleProductID.HasValue Then
                ' Children are matched by ParentSaleProductID against the parent's
                ' fldSaleProductID, the line index within the sale.
                If saleRow.ParentSaleProductID = spSaleItem.fldSaleProductID Then
                    RemoveSaleRowFromStockRecurse(saleRow, lstSaleItems, lstRemove, dicBarcodeToProduct, intQuantityMultiplier * spSaleItem.fldSaleProductQuantity)
                End If
            End If
        Next
    End Sub

    Private Class TempSaleLine

        Public Property fldSaleProductCode As String
        Public Property fldSaleProductQuantity As Integer
        Public Property fldSaleProductWeight As Decimal

    End Class

    ''' <summary>
    ''' Draws a weight down from a product's stock transactions one record at a time, reducing each
    ''' record's net weight in the database, and returns how many records were emptied.
    ''' </summary>
    Private Shared Function RemovePartialItemTransaction(scConnection As SqlConnection, strProductCode As String, decWeight As Decimal) As Integer
        Dim drTransaction As clsDbTransaction.clsDrTransaction
        Dim decStockTransactionWeight As Decimal
        Dim intPartialQuanity As Integer

        ' The loop stops once less than 0.0005 of weight remains, which absorbs rounding left by
        ' the subtractions; the comparisons are made as Double.
        While Convert.ToDouble(decWeight) > 0.0005
            drTransaction = clsDbTransaction.GetStockTransaction(scConnection, strProductCode)

            ' Running out of stock records ends the loop with weight still owed; that remainder is
            ' not drawn from anywhere.
            If drTransaction Is Nothing Then Exit While

            ' Takes the smaller of what is still needed and what the record holds, never below
            ' zero.
            decStockTransactionWeight = Math.Max(Math.Min(decWeight, drTransaction.fldTransactionNetWeight), 0)

            ' Example: needing 1.2 from a record holding 1.0 takes 1.0 and leaves 0; a next record
            ' holding 5.0 gives 0.2 and keeps 4.8. That makes two updates and one emptied record,
            ' so the result is 1.
            drTransaction.fldTransactionNetWeight -= decStockTransactionWeight

            clsDbTransaction.Update(scConnection, drTransaction)

            decWeight -= decStockTransactionWeight

            ' A record counts as used up when less than 0.001 remains, not only at exactly zero.
            If Convert.ToDouble(drTransaction.fldTransactionNetWeight) < 0.001 Then
                intPartialQuanity += 1
            End If
        End While

        Return intPartialQuanity
    End Function

    ''' <summary>
    ''' Deletes a sale and everything stored under it in one transaction. If any delete throws, the
    ''' transaction is disposed uncommitted and rolled back.
    ''' </summary>
    Public Shared Sub CancelSale(ByVal lngSaleID As Long)
        Using New TraceObject
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using stTransaction As SqlTransaction = scConnection.BeginTransaction
                    CancelSale(lngSaleID, scConnection, stTransaction)
                    stTransaction.Commit()
                End Using


                scConnection.Close()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Deletes a sale's lines, payments and demographic rows, then the sale row itself, on the
    ''' caller's connection and optional transaction.
    ''' </summary>
    Public Shared Sub CancelSale(ByVal lngSaleID As Long, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing)
        ' Rows that refer to the sale by its ID are removed before the sale row.
        DbPcsSaleProduct.Delete(DbPcsSaleProduct.LoadBySaleID(lngSaleID, scConnection, stTransaction), scConnection, stTransaction)
        DbPcsSalePayment.Delete(DbPcsSalePayment.LoadAllBySaleID(lngSaleID, scConnection, stTransaction), scConnection, stTransaction)
        DbPcsSaleDemographic.Delete(DbPcsSaleDemographic.LoadAllBySaleID(lngSaleID, scConnection, stTransaction), scConnection, stTransaction)
        ' If LoadByID returns Nothing for an unknown sale, Delete throws a NullReferenceException
        ' after the child rows are gone; inside a transaction that work is rolled back.
        DbPcsSale.LoadByID(lngSaleID, scConnection, stTransaction).Delete(scConnection, stTransaction)
    End Sub

    ''' <summary>
    ''' Puts a sale on hold with a comment; its shift, terminal and operator stay as they were until
    ''' ResumeSale.
    ''' </summary>
    Public Shared Sub SuspendSale(ByVal lngSaleID As Long, ByVal strComment As String)
        Using New TraceObject()
            clsDbSales.Update(lngSaleID, New SqlParameter("@fldSaledHold", True),
                              New SqlParameter("@fldSaleHoldComment", strComment))
        End Using
    End Sub

    ''' <summary>
    ''' Takes a held sale off hold and reassigns it to the given shift, this terminal and the
    ''' current operator, so a sale parked elsewhere passes to whoever resumes it.
    ''' </summary>
    Public Shared Sub ResumeSale(ByVal lngShiftID As Long, ByVal lngSaleID As Long)
        Using New TraceObject()
            clsDbSales.Update(lngSaleID, New SqlParameter("@fldSaledHold", False),
                              New SqlParameter("@fldSalesShiftID", lngShiftID),
                              New SqlParameter("@fldSaleComputerName", Settings.TerminalName),
                              New SqlParameter("@fldOperatorCode", g_intOperatorCode))
        End Using
    End Sub

    ''' <summary>
    ''' Prints a sale receipt on the first printer, then optionally on a serial printer and on a
    ''' second printer. The remaining gift card value is passed as a has-value flag plus the value,
    ''' or 0. Any exception is traced and swallowed, so a failure on one printer skips the printers
    ''' after it.
    ''' </summary>
    Public Shared Sub PrintReceipt(ByVal lngSaleID As Long, Optional blnReprint As Boolean = False, Optional lavVoucher As LoyaltyAppVoucher = Nothing, Optional ByVal decGiftCardValueRemaining As Decimal? = Nothing)
        Using tTrace As New TraceObject()
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                Try
                    Dim dboSale As Sale = Sale.Load(lngSaleID, scConnection, Nothing)
                    ' This data source is built once and reused for the second printer below, each
                    ' time laid out at that printer's own width.
                    Dim rdReceiptData As IReceiptDataSource = New SaleReceiptData(scConnection, dboSale, "Sale Receipt", decGiftCardValueRemaining.HasValue, decGiftCardValueRemaining.GetValueOrDefault())
                    ' The voucher, when given, goes to the first and second printers only, not to
                    ' the serial output.
                    PosHardware.ReceiptPrint1(ReceiptProcessor.Process(rdReceiptData, scConnection, "Sale Receipt", PosHardware.PrinterWidthChars1, Config.WeightDecimalPlaces, blnReprint), lavVoucher)

                    ' The serial copy uses its own layout name and configured width, with a
                    ' separate data source built for that layout.
                    If Settings.SerialReceiptEnabled Then
                        Dim rdSerialReceiptData As IReceiptDataSource = New SaleReceiptData(scConnection, dboSale, "Serial Receipt", decGiftCardValueRemaining.HasValue, decGiftCardValueRemaining.GetValueOrDefault())
                        PosHardware.SerialReceiptPrint(ReceiptProcessor.Process(rdSerialReceiptData, scConnection, "Serial Receipt", Settings.SerialReceiptWidth, Config.WeightDecimalPlaces, blnReprint))
                    End If

                    ' The second printer is used only if the hardware reports it available, and
                    ' then according to Config.SecondReceiptPrintMode.
                    If PosHardware.ReceiptPrinter2Available Then
                        Dim blnPrintReceipt2 As Boolean = False

                        Select Case Config.SecondReceiptPrintMode
                            Case SecondReceiptPrintModeEnum.Always
                                blnPrintReceipt2 = True

                            ' Ask shows a modal Yes/No dialog over the primary form, so this path
                            ' waits until the operator answers; Yes is the default button.
                            Case SecondReceiptPrintModeEnum.Ask
                                If MessageBox.Show(g_objDisplayManager.PrimaryForm, "Print receipt on second printer?", "Print Receipt", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                                    blnPrintReceipt2 = True
                                End If

                            ' Never leaves the flag False.
                            Case SecondReceiptPrintModeEnum.Never

                        End Select

                        If blnPrintReceipt2 Then
                            ' The second printer gets the sale receipt, as the first does.
                            PosHardware.ReceiptPrint2(ReceiptProcessor.Process(rdReceiptData, scConnection, "Sale Receipt", PosHardware.PrinterWidthChars2, Config.WeightDecimalPlaces, blnReprint), lavVoucher)
                        End If
                    End If


                Catch Ex As Exception
                    tTrace.Exception(Ex)

                Finally
                    scConnection.Close()

                End Try
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Emails a sale receipt through the configured XSLT template, attaching the receipt as plain
    ''' text and an optional voucher image, and queues the message. Nothing happens when no template
    ''' name is configured. The method returns quietly when the template, its processor or the
    ''' layout cannot be loaded. Errors are traced and swallowed.
    ''' </summary>
    Public Shared Sub EmailReceipt(ByVal lngSaleID As Long, ByVal strEmail As String, Optional blnReprint As Boolean = False, Optional lavVoucher As LoyaltyAppVoucher = Nothing, Optional decGiftCardValueRemaining As Decimal? = Nothing)
        Dim dbEmailTemplate As DbPcsEmailTemplate
        Dim tpProcessor As TemplateProcessor
        Dim dbReceiptFormat As DbPcsPosReceipt
        Dim lstLayoutOptions As List(Of DbPcsPosReceiptOption)
        Dim dboSale As Sale
        Dim dboCustomer As DbPcsCustomer
        Dim dicConfig As ReceiptDataDictionary
        Dim lstReceiptText As List(Of String)
        Dim strReceiptText As String
        Dim bReceiptImageAttachment As Byte() = Nothing

        If Not String.IsNullOrWhiteSpace(Config.EmailReceiptTemplateName) Then

            Using tTrace As New TraceObject()
                Try
                    Using scConnection As New SqlConnection(g_strConnectionString)
                        scConnection.Open()

                        ' This inner Try lets its Finally close the connection on each Exit Sub
                        ' below as well as on errors.
                        Try
                            dbEmailTemplate = DbPcsEmailTemplate.LoadByName(Config.EmailReceiptTemplateName, scConnection, Nothing)
                            If dbEmailTemplate Is Nothing Then
                                Exit Sub
                            End If

                            tpProcessor = TemplateProcessor.FromString(dbEmailTemplate.EmailTemplateXslt)
                            If tpProcessor Is Nothing Then
                                Exit Sub
                            End If

                            ' The layout name is fixed to Sale Receipt here, and the same name
                            ' selects the layout options on the next line.
                            dbReceiptFormat = DbPcsPosReceipt.LoadByID("Sale Receipt", scConnection, Nothing)
                            If dbReceiptFormat Is Nothing Then Exit Sub

                            lstLayoutOptions = DbPcsPosReceiptOption.LoadByReceiptName("Sale Receipt", scConnection, Nothing)

                            dboSale = Sale.Load(lngSaleID, scConnection, Nothing)
                            dboCustomer = DbPcsCustomer.LoadByID(dboSale.CustomerID, scConnection, Nothing)

                            dicConfig = ReceiptProcessor.GetConfigDictionary(scConnection)

                            ' The receipt is laid out at the first printer's width, so the text
                            ' attachment wraps as the printed receipt does.
                            lstReceiptText = ReceiptProcessor.Process(New SaleReceiptData(scConnection, dboSale, lstLayoutOptions, dicConfig, decGiftCardValueRemaining.HasValue, decGiftCardValueRemaining.GetValueOrDefault()), dbReceiptFormat, PosHardware.PrinterWidthChars1, Config.WeightDecimalPlaces, blnReprint)
                            ' Joining with vbNewLine gives CRLF line ends in the attachment.
                            strReceiptText = String.Join(vbNewLine, lstReceiptText)
                            ' Stripping runs after the join, so layout tags are removed from the
                            ' whole text in one pass.
                            strReceiptText = ReceiptProcessor.StripReceiptTags(strReceiptText)

                            If lavVoucher IsNot Nothing Then
                                ' The voucher is rendered with an argument of 512 and encoded as
                                ' PNG bytes, so it can be attached after the connection has
                                ' closed.
                                Using bmp As Bitmap = lavVoucher.RenderReceptBitmap(512)
                                    Using ms As New MemoryStream()
                                        bmp.Save(ms, ImageFormat.Png)
                                        bReceiptImageAttachment = ms.ToArray()
                                    End Using
                                End Using
                            End If

                        Finally
                            ' Everything the email needs has been loaded before this point, so the
                            ' XML and attachments below run without a database connection.
                            scConnection.Close()

                        End Try
                    End Using

                    ' The template sees one Email root with Customer, Sale and Config children, so
                    ' the XSLT must use these element names.
                    Dim xdEmail As XDocument = New XDocument(
                        New XDeclaration("1.0", "UTF-8", "yes"),
                        New XElement("Email",
                                     ToXElement(dboCustomer, "Customer"),
                                     dboSale.SerializeToXml("Sale"),
                                     ToXElement(dicConfig, "Config")
                                     )
                    )
                    tpProcessor.Process(xdEmail)

                    ' A message is queued only when receipt text exists; an empty rendered receipt
                    ' sends nothing.
                    If Not String.IsNullOrEmpty(strReceiptText) Then
                        Dim mmMessage As MailMessage = tpProcessor.AsMailMessage(Config.EmailReceiptFrom, strEmail, Nothing, Nothing)


                        If Not String.IsNullOrEmpty(strReceiptText) Then
                            ' The text attachment is encoded as UTF-8 bytes, labelled with that
                            ' charset and named after the sale ID.
                            mmMessage.Attachments.Add(New Attachment(New MemoryStream(Encoding.UTF8.GetBytes(strReceiptText)),
                                                                     "Receipt " & lngSaleID & ".txt", "text/plain; charset=utf-8"))
                        End If

                        If bReceiptImageAttachment IsNot Nothing Then
                            mmMessage.Attachments.Add(New Attachment(New MemoryStream(bReceiptImageAttachment),
                                                                     "Loyaltyapp Voucher " & lngSaleID & ".png",
                                                                     "image/png"))
                        End If

                        ' The message is handed to EmailManager's queue; this method does not send
                        ' it.
                        EmailManager.QueueEmailForSend(mmMessage)
                    End If

                Catch Ex As Exception
                    tTrace.Exception(Ex)

                End Try
            End Using

        End If
    End Sub

    ''' <summary>
    ''' Prints a sale on the first printer using the quote layout, falling back to the Sale Receipt
    ''' layout when none is configured. It never marks the output as a reprint and carries no gift
    ''' card value or voucher.
    ''' </summary>
    Public Shared Sub PrintQuote(ByVal lngSaleID As Long)
        Dim strReceiptName As String = Config.QuoteReceiptFormatName
        ' IsNullOrEmpty means a name made of spaces counts as configured.
        If String.IsNullOrEmpty(strReceiptName) Then
            strReceiptName = "Sale Receipt"
        End If

        Using tTrace As New TraceObject()
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                Try
                    Dim dboSale As Sale = Sale.Load(lngSaleID, scConnection, Nothing)

                    PosHardware.ReceiptPrint1(ReceiptProcessor.Process(New SaleReceiptData(scConnection, dboSale, strReceiptName, False, 0), scConnection, strReceiptName, PosHardware.PrinterWidthChars1, Config.WeightDecimalPlaces, False), Nothing)

                Catch Ex As Exception
                    ' Print errors are traced and not rethrown.
                    tTrace.Exception(Ex)

                Finally
                    scConnection.Close()

                End Try
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Prints a picking slip for an order pick on the first printer, using the caller's open
    ''' connection, which is left open. The layout falls back to Pick Slip when
    ''' Config.ReceiptLayoutPickSlip is empty, and errors are traced and swallowed.
    ''' </summary>
    Public Shared Sub PrintPickingSlip(scConnection As SqlConnection, psopPick As DbPcsPosShopifyOrderPick, lstItems As List(Of DbPcsPosShopifyOrderPickItem))
        Dim strReceiptName As String = Config.ReceiptLayoutPickSlip
        If String.IsNullOrEmpty(strReceiptName) Then
            strReceiptName = "Pick Slip"
        End If

        Using tTrace As New TraceObject()
            Try
                PosHardware.ReceiptPrint1(ReceiptProcessor.Process(New PickSlipReceiptData(scConnection, psopPick, lstItems), scConnection, strReceiptName, PosHardware.PrinterWidthChars1, Config.WeightDecimalPlaces, False), Nothing)

            Catch Ex As Exception
                tTrace.Exception(Ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Computes the cash now in the till for a shift: cash taken, less shift total, safe drops and
    ''' cash adjustments, plus the opening float when asked. Returns 0 for a shift ID of zero or
    ''' less, or when the CASH lookup gives no positive ID.
    ''' </summary>
    Public Shared Function GetCurrentTillLevel(ByVal lngShiftID As Long, blnIncludeFloat As Boolean) As Decimal
        Using New TraceObject()
            Dim decPaymentFloat As Decimal
            Dim decSafeDrops As Decimal
            Dim decCashAdjustments As Decimal
            Dim lngCashPaymentMethodId As Long
            Dim decCashTotal As Decimal
            Dim decShiftTotal As Decimal
            Dim decCurrentTill As Decimal

            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                ' The cash method ID is looked up by name; a result of zero or below is treated as
                ' no cash method.
                lngCashPaymentMethodId = clsDbPayments.GetPaymentID("CASH", scConnection)

                If lngShiftID > 0 AndAlso lngCashPaymentMethodId > 0 Then
                    decPaymentFloat = DbPcsSalesShiftPayment.GetShiftPaymentFloatOpen(lngShiftID, lngCashPaymentMethodId, scConnection, Nothing)
                    decSafeDrops = DbPcsPosSafeDrop.GetShiftSafeDropTotal(lngShiftID, scConnection, Nothing)
                    decCashAdjustments = DbPcsPosCashAdjustment.GetShiftCashAdjustmentTotal(lngShiftID, scConnection, Nothing)

                    decCashTotal = clsDbPosPaymentsTransaction.GetShiftTotalByType(lngShiftID, lngCashPaymentMethodId, scConnection, Nothing)
                    decShiftTotal = clsDbPosPaymentsTransaction.GetShiftTotal2(lngShiftID, scConnection, Nothing)

                    If blnIncludeFloat Then
                        ' Example: float 200, cash taken 550, shift total 30, safe drops 300 and
                        ' adjustments 20 give 400 with the float and 200 without.
                        decCurrentTill = decPaymentFloat + decCashTotal - decShiftTotal - decSafeDrops - decCashAdjustments
                    Else
                        decCurrentTill = decCashTotal - decShiftTotal - decSafeDrops - decCashAdjustments
                    End If
                Else
                    decCurrentTill = 0
                End If

                scConnection.Close()
            End Using

            GetCurrentTillLevel = decCurrentTill
        End Using
    End Function

    ''' <summary>
    ''' Opens a connection and returns the sale's lines as a sale-entry table.
    ''' </summary>
    Public Shared Function LoadSale(ByVal lngSaleID As Long) As dsSaleEntry.dtSaleLinesDataTable
        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()

            LoadSale = LoadSale(lngSaleID, scConnection)

            scConnection.Close()
        End Using
    End Function

    ''' <summary>
    ''' Rebuilds the sale-entry line table from stored sale items, recomputing per-item and per-line
    ''' figures through a Pricing object built with Config.TaxRate. Lines whose product cannot be
    ''' resolved are left out of the table.
    ''' </summary>
    Public Shared Function LoadSale(ByVal lngSaleID As Long, scConnection As SqlConnection) As dsSaleEntry.dtSaleLinesDataTable
        Dim dtSaleLines As New dsSaleEntry.dtSaleLinesDataTable

        Dim drSaleLine As dsSaleEntry.dtSaleLinesRow
        Dim blnTaxable As Boolean
        Dim decCostPrice As Decimal
        ' One Pricing instance is shared by all lines. Each line calls UpdateProductDetails before
        ' any price is set, so the values read afterwards belong to that line.
        Dim boLine As New Pricing(Config.TaxRate)
        For Each sdSaleProduct In DbCustSaleItem.LoadBySaleID(lngSaleID, scConnection)
            ' If on a nullable takes the line's own Taxable flag when it has one and otherwise
            ' falls back to the product's tax flag.
            blnTaxable = If(sdSaleProduct.Taxable, sdSaleProduct.fldProductTax)

            Dim strInternalCode As String
            'Break points products already has internal 'Pos Product Barcoded.
            If String.IsNullOrEmpty(sdSaleProduct.ProductPLU) Then
                ' A line with no PLU whose barcode is missing from Cache.BarcodeToProductCode is
                ' skipped and does not appear in the table.
                If Not Cache.BarcodeToProductCode.ContainsKey(sdSaleProduct.fldSaleProductCode) Then Continue For

                strInternalCode = Cache.BarcodeToProductCode(sdSaleProduct.fldSaleProductCode)
            Else
                strInternalCode = sdSaleProduct.ProductPLU
            End If
            ' Value on these nullable columns throws InvalidOperationException when the stored
            ' value is null, so cost price, weight basis, original price and unit price must be
            ' present on every line.
            decCostPrice = sdSaleProduct.fldSaleProductCostPrice.Value
            ' The quantity is passed as an absolute value, so a line with negative quantity is
            ' priced from its size while the Quantity column keeps the sign.
            boLine.UpdateProductDetails(Math.Abs(sdSaleProduct.fldSaleProductQuantity), sdSaleProduct.fldSaleProductWeight, sdSaleProduct.fldSaleProductWeightBased.Value, blnTaxable)
            ' The Orig columns below are read while the original ex-tax item price is the one set.
            boLine.PricePerItemExTax = sdSaleProduct.fldSaleProductPriceOrg.Value
            drSaleLine = dtSaleLines.NewdtSaleLinesRow
            drSaleLine.SaleID = sdSaleProduct.fldSaleID
            drSaleLine.Index = sdSaleProduct.fldSaleProductID
            drSaleLine.Barcode = sdSaleProduct.fldSaleProductCode
            drSaleLine.Description = sdSaleProduct.fldSaleProductDescription
            drSaleLine.Quantity = sdSaleProduct.fldSaleProductQuantity
            drSaleLine.Weight = boLine.Weight
            drSaleLine.CostPrice = decCostPrice
            drSaleLine.OrigPricePerItem = boLine.PricePerItemExTax
            drSaleLine.OrigTaxPerItem = boLine.TaxPerItem
            drSaleLine.WeightBased = boLine.WeightBased
            drSaleLine.Taxable = boLine.Taxable
            drSaleLine.ProductCode = strInternalCode
            ' The Orig columns were read before this assignment and the current per-item values
            ' are read after it, so moving these lines changes which price each column shows.
            boLine.PricePerUnitIncTax = sdSaleProduct.fldSaleProductPricePerUnit.Value
            drSaleLine.PricePerItem = boLine.PricePerItemExTax
            drSaleLine.TaxPerItem = boLine.TaxPerItem
            drSaleLine.PricePerUnit = boLine.PricePerUnitIncTax

            ' A price break is used only when it is strictly lower than the recorded unit price.
            ' Example: recorded 10.00 and break 8.50 give line totals priced at 8.50, while the
            ' PricePerUnit column set above still shows 10.00.
            If sdSaleProduct.PriceBreakPricePerUnitIncTax.HasValue AndAlso sdSaleProduct.PriceBreakPricePerUnitIncTax.Value < sdSaleProduct.fldSaleProductPricePerUnit.Value Then
                boLine.PricePerUnitIncTax = sdSaleProduct.PriceBreakPricePerUnitIncTax.Value
            Else
                boLine.PricePerUnitIncTax = sdSaleProduct.fldSaleProductPricePerUnit.Value
            End If

            ' Totals are read after the price-break choice, so they reflect whichever unit price
            ' won.
            drSaleLine.PriceTotal = boLine.PricePerLineExTax
            drSaleLine.TaxTotal = boLine.TaxPerLine
            drSaleLine.GrandTotal = boLine.PricePerLineIncTax
            drSaleLine.ManualWeight = sdSaleProduct.fldSaleProductManualWeight.GetValueOrDefault()
            drSaleLine.ManualPrice = sdSaleProduct.fldSaleProductManualPrice
            If Not String.IsNullOrEmpty(sdSaleProduct.ScannedBarcode) Then
                drSaleLine.ScannedBarcode = sdSaleProduct.ScannedBarcode
            End If
            drSaleLine.IsWeightCalculated = sdSaleProduct.IsWeightCalculated.GetValueOrDefault()
            If sdSaleProduct.GiftCardID.HasValue Then
                drSaleLine.MetaGiftCardID = sdSaleProduct.GiftCardID.Value
            End If
            If Not String.IsNullOrEmpty(sdSaleProduct.GiftCardCode) Then
                drSaleLine.MetaGiftCardCode = sdSaleProduct.GiftCardCode
            End If

            drSaleLine.IsWeightCalculated = sdSaleProduct.IsWeightCalculated.GetValueOrDefault()
            If sdSaleProduct.ParentSaleProductID.HasValue Then
                drSaleLine.ParentIndex = sdSaleProduct.ParentSaleProductID.Value
            End If

            If sdSaleProduct.PosKitItemID.HasValue Then
                drSaleLine.PosKitItemID = sdSaleProduct.PosKitItemID.Value
            End If

            If sdSaleProduct.PosKitID.HasValue Then
                drSaleLine.PosKitID = sdSaleProduct.PosKitID.Value
            End If

            If Not String.IsNullOrEmpty(sdSaleProduct.Notes) Then
                drSaleLine.Notes = sdSaleProduct.Notes
            End If

            If sdSaleProduct.IsSpecial.HasValue Then
                drSaleLine.IsSpecial = sdSaleProduct.IsSpecial.Value
            End If
            ' When the line has no price-break values, these columns fall back to the unit price
            ' and tax now set on the Pricing object.
            drSaleLine.PriceBreakPricePerUnitIncTax = If(sdSaleProduct.PriceBreakPricePerUnitIncTax, boLine.PricePerUnitIncTax)
            drSaleLine.PriceBreakTaxPerItem = If(sdSaleProduct.PriceBreakTaxPerItem, boLine.TaxPerItem)
            drSaleLine.Printed = sdSaleProduct.Printed.GetValueOrDefault()
            drSaleLine.IsPriceBreak = sdSaleProduct.IsPriceBreak.GetValueOrDefault()

            If sdSaleProduct.PosProductOptionID.HasValue Then
                drSaleLine.ProductOptionID = sdSaleProduct.PosProductOptionID.Value
            End If
            drSaleLine.IsSurchargeRow = sdSaleProduct.IsSurchargeRow.GetValueOrDefault()
            drSaleLine.IsDiscountable = sdSaleProduct.IsDiscountable.GetValueOrDefault()

            dtSaleLines.AdddtSaleLinesRow(drSaleLine)

        Next

        Return dtSaleLines

    End Function

    ''' <summary>
    ''' Finds the cheapest enabled, non-deleted special for a product whose date range covers the
    ''' given timestamp, or Nothing when none applies.
    ''' </summary>
    Public Shared Function GetSpecial(ByVal dtTimestamp As DateTime, ByVal drProduct As clsDbProduct.clsDrProduct) As clsDbPosOnSpecial.clsDrPosOnSpecial
        Dim drFoundRow As clsDbPosOnSpecial.clsDrPosOnSpecial = Nothing

        Using dtSpecials As clsDbPosOnSpecial.clsDtPosOnSpecial = clsDbPosOnSpecial.GetDataTable(
            New SqlParameter() {clsDbPosOnSpecial.ParamIsDeleted(False), clsDbPosOnSpecial.ParamEnabled(True), clsDbPosOnSpecial.ParamProductCode(drProduct.fldProductCode)})

            ' Dates are compared without time, so the range is inclusive at both ends: a special
            ' starting on the timestamp's day applies at any hour of it.
            For Each drSpecial As clsDbPosOnSpecial.clsDrPosOnSpecial In dtSpecials.Rows
                'For PosOnSpecial items, date start & end are optional. All specials will be found even if dates are set as null.
                If (Not drSpecial.IsDateStartNull AndAlso dtTimestamp.Date < drSpecial.DateStart.Date) OrElse (Not drSpecial.IsDateEndNull AndAlso dtTimestamp.Date > drSpecial.DateEnd.Date) Then
                    Continue For
                End If


                ' The lowest PriceIncTax wins; on a tie the row met first is kept because the test
                ' is strict.
                If drFoundRow Is Nothing OrElse drSpecial.PriceIncTax < drFoundRow.PriceIncTax Then
                    drFoundRow = drSpecial
                End If
            Next
        End Using

        GetSpecial = drFoundRow
    End Function

    ''' <summary>
    ''' Same lookup as the overload above, keyed by a Product's code instead of a product row.
    ''' </summary>
    Public Shared Function GetSpecial(ByVal dtTimestamp As DateTime, ByVal pProduct As Product) As clsDbPosOnSpecial.clsDrPosOnSpecial
        Dim drFoundRow As clsDbPosOnSpecial.clsDrPosOnSpecial = Nothing

        Using dtSpecials As clsDbPosOnSpecial.clsDtPosOnSpecial = clsDbPosOnSpecial.GetDataTable(
            New SqlParameter() {clsDbPosOnSpecial.ParamIsDeleted(False), clsDbPosOnSpecial.ParamEnabled(True), clsDbPosOnSpecial.ParamProductCode(pProduct.ProductCode)})

            For Each drSpecial As clsDbPosOnSpecial.clsDrPosOnSpecial In dtSpecials.Rows
                'For PosOnSpecial items, date start & end are optional. All specials will be found even if dates are set as null.
                If (Not drSpecial.IsDateStartNull AndAlso dtTimestamp.Date < drSpecial.DateStart.Date) OrElse (Not drSpecial.IsDateEndNull AndAlso dtTimestamp.Date > drSpecial.DateEnd.Date) Then
                    Continue For
                End If


                If drFoundRow Is Nothing OrElse drSpecial.PriceIncTax < drFoundRow.PriceIncTax Then
                    drFoundRow = drSpecial
                End If
            Next
        End Using

        Return drFoundRow
    End Function

    ''' <summary>
    ''' Reports whether today's local date is a stored public holiday, loading the whole holiday
    ''' list on each call.
    ''' </summary>
    Public Shared Function IsPublicHoliday() As Boolean
        Dim lstDates As List(Of DbPcsCalendar)
        Dim dtmCheckDate As Date = Now.Date

        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()

            lstDates = DbPcsCalendar.LoadAllPublicHolidays(scConnection, Nothing)

            scConnection.Close()
        End Using

        For Each dtmPublicHoliday In lstDates
            ' Only the date part is compared, so any time stored with a holiday is ignored.
            If dtmPublicHoliday.CalendarDate.Date = dtmCheckDate Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Prints labels for a product sold by quantity, carrying expiry, prices, nutrition and
    ''' country-of-origin data. Nothing prints unless GetBestBeforeOffset returns more than zero,
    ''' which takes a fresh expiry record for the product.
    ''' </summary>
    Public Shared Sub PrintLabelQuantity(pProduct As Product, decPriceUnitEx As Decimal, decPriceUnitInc As Decimal)
        Dim intBestBeforeDays As Integer

        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()

            intBestBeforeDays = GetBestBeforeOffset(scConnection, pProduct)

            scConnection.Close()
        End Using

        ' The -1 returned when no expiry record matches, and a stored offset of 0, both skip
        ' printing.
        If intBestBeforeDays > 0 Then

            ' The table holds one row, and the label layouts read its columns by these names.
            Using dtLabel As New DataTable("label")
                dtLabel.Columns.Add("Product", GetType(String))
                dtLabel.Columns.Add("EAN", GetType(String))
                dtLabel.Columns.Add("PLU", GetType(String))
                dtLabel.Columns.Add("CustCode", GetType(String))
                dtLabel.Columns.Add("Expiry", GetType(String))
                dtLabel.Columns.Add("PriceExGST", GetType(String))
                dtLabel.Columns.Add("PriceTotal", GetType(String))
                dtLabel.Columns.Add("NutritionServesPerPack", GetType(String))
                dtLabel.Columns.Add("NutritionServingSizeGrams", GetType(String))
                dtLabel.Columns.Add("NutritionEnergyKJ", GetType(String))
                dtLabel.Columns.Add("NutritionProteinGrams", GetType(String))
                dtLabel.Columns.Add("NutritionFatTotalGrams", GetType(String))
                dtLabel.Columns.Add("NutritionFatSaturatedGrams", GetType(String))
                dtLabel.Columns.Add("NutritionCarbsTotalGrams", GetType(String))
                dtLabel.Columns.Add("NutritionCarbsSugarGrams", GetType(String))
                dtLabel.Columns.Add("NutritionSodiumGrams", GetType(String))
                dtLabel.Columns.Add("NutritionPotassium", GetType(String))
                dtLabel.Columns.Add("NutritionEnergyKJPer100Grams", GetType(String))
                dtLabel.Columns.Add("NutritionProteinGramsPer100Grams", GetType(String))
                dtLabel.Columns.Add("NutritionFatTotalGramsPer100Grams", GetType(String))
                dtLabel.Columns.Add("NutritionFatSaturatedGramsPer100Grams", GetType(String))
                dtLabel.Columns.Add("NutritionCarbsTotalGramsPer100Grams", GetType(String))
                dtLabel.Columns.Add("NutritionCarbsSugarGramsPer100Grams", GetType(String))
                dtLabel.Columns.Add("NutritionSodiumGramsPer100Grams", GetType(String))
                dtLabel.Columns.Add("NutritionPotassiumPer100Grams", GetType(String))
                dtLabel.Columns.Add("NutritionIngredients", GetType(String))
                dtLabel.Columns.Add("NutritionAllergens", GetType(String))
                dtLabel.Columns.Add("CoOLLogoRequired", GetType(Boolean))
                dtLabel.Columns.Add("CoOLPercentage", GetType(String))
                dtLabel.Columns.Add("CoOLDescription", GetType(String))
                dtLabel.Columns.Add("CoOLImageBase64", GetType(String))
                dtLabel.Columns.Add("PackedOn", GetType(String))

                Dim dataRowCollection As DataRowCollection = dtLabel.Rows
                ' objects(31) has 32 slots, indices 0 to 31, one per column in the order added;
                ' adding or moving a column means shifting these indices to match.
                Dim objects(31) As Object
                objects(0) = pProduct.Description
                ' The barcode is left-padded with zeros to 12 characters; a longer barcode is left
                ' as it is.
                objects(1) = pProduct.Barcode.PadLeft(12, "0"c)
                objects(2) = pProduct.ProductCode
                objects(3) = pProduct.CustCode
                ' Expiry is today plus the offset; the / in a .NET custom date format prints the
                ' culture's date separator.
                objects(4) = Now.Date.AddDays(intBestBeforeDays).ToString("yyyy/MM/dd")
                ' 0.## keeps at most two decimals and drops trailing zeros, so 12.50 prints as
                ' 12.5 and 3 as 3.
                objects(5) = decPriceUnitEx.ToString("0.##")
                objects(6) = decPriceUnitInc.ToString("0.##")
                objects(7) = pProduct.NutritionServesPerPack.ToString("0.##")
                objects(8) = pProduct.NutritionServingSizeGrams.ToString("0.##")
                objects(9) = pProduct.NutritionEnergyKJ.ToString("0.##")
                objects(10) = pProduct.NutritionProteinGrams.ToString("0.##")
                objects(11) = pProduct.NutritionFatTotalGrams.ToString("0.##")
                objects(12) = pProduct.NutritionFatSaturatedGrams.ToString("0.##")
                objects(13) = pProduct.NutritionCarbsTotalGrams.ToString("0.##")
                objects(14) = pProduct.NutritionCarbsSugarGrams.ToString("0.##")
                objects(15) = pProduct.NutritionSodiumGrams.ToString("0.##")
                objects(16) = pProduct.NutritionPotassium.ToString("0.##")
                ' Per-100-gram values divide by the serving size in hundreds of grams. Example:
                ' 1000 kJ in a 250 g serving is 1000 / 2.5 = 400 kJ per 100 g. A serving size of 0
                ' gives 0 instead of dividing by zero.
                objects(17) = If(pProduct.NutritionServingSizeGrams > 0, (pProduct.NutritionEnergyKJ / (pProduct.NutritionServingSizeGrams / 100D)), 0D).ToString("0.##")
                objects(18) = If(pProduct.NutritionServingSizeGrams > 0, (pProduct.NutritionProteinGrams / (pProduct.NutritionServingSizeGrams / 100D)), 0D).ToString("0.##")
                objects(19) = If(pProduct.NutritionServingSizeGrams > 0, (pProduct.NutritionFatTotalGrams / (pProduct.NutritionServingSizeGrams / 100D)), 0D).ToString("0.##")
                objects(20) = If(pProduct.NutritionServingSizeGrams > 0, (pProduct.NutritionFatSaturatedGrams / (pProduct.NutritionServingSizeGrams / 100D)), 0D).ToString("0.##")
                objects(21) = If(pProduct.NutritionServingSizeGrams > 0, (pProduct.NutritionCarbsTotalGrams / (pProduct.NutritionServingSizeGrams / 100D)), 0D).ToString("0.##")
                objects(22) = If(pProduct.NutritionServingSizeGrams > 0, (pProduct.NutritionCarbsSugarGrams / (pProduct.NutritionServingSizeGrams / 100D)), 0D).ToString("0.##")
                objects(23) = If(pProduct.NutritionServingSizeGrams > 0, (pProduct.NutritionSodiumGrams / (pProduct.NutritionServingSizeGrams / 100D)), 0D).ToString("0.##")
                objects(24) = If(pProduct.NutritionServingSizeGrams > 0, (pProduct.NutritionPotassium / (pProduct.NutritionServingSizeGrams / 100D)), 0D).ToString("0.##")
                objects(25) = pProduct.NutritionIngredients
                objects(26) = pProduct.NutritionAllergens
                objects(27) = pProduct.CoOLRequired
                objects(28) = pProduct.CoOLPercentage.ToString("0.##")
                objects(29) = pProduct.CoOLDescription
                ' The percentage becomes a fraction for the logo generator, so 75 turns into 0.75.
                objects(30) = CoolLogoGenerator.GenerateCoolLogoBase64(CSng(pProduct.CoOLPercentage / 100D))
                objects(31) = Now.Date.ToString("yyyy/MM/dd")
                dataRowCollection.Add(objects)

                ' Products without ingredient text use the plain label set and those with it use
                ' the NI set. Each set prints every configured label file, or the named built-in
                ' label when its list is empty.
                If String.IsNullOrEmpty(pProduct.NutritionIngredients) Then
                    If Settings.LabelPrintingQuantityLabelList.Count > 0 Then
                        For Each strLabel As String In Settings.LabelPrintingQuantityLabelList
                            g_lpLabelPrinter.PrintLabelFile(strLabel,
                                                            dtLabel,
                                                            Settings.LabelPrintingPrinter,
                                                            -1)
                        Next
                    Else
                        g_lpLabelPrinter.PrintLabelName(
                            "ProductLabelQuantity",
                            dtLabel,
                            Settings.LabelPrintingPrinter,
                            -1)
                    End If
                Else
                    If Settings.LabelPrintingQuantityLabelNIList.Count > 0 Then
                        For Each strLabel As String In Settings.LabelPrintingQuantityLabelNIList
                            g_lpLabelPrinter.PrintLabelFile(strLabel,
                                                            dtLabel,
                                                            Settings.LabelPrintingPrinter,
                                                            -1)
                        Next
                    Else
                        g_lpLabelPrinter.PrintLabelName(
                            "ProductLabelQuantityNI",
                            dtLabel,
                            Settings.LabelPrintingPrinter,
                            -1)
                    End If
                End If
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Weight-label counterpart of PrintLabelQuantity. It adds weight and per-unit price columns
    ''' and pads the barcode to 13 characters, with the same expiry gate and label-set choice.
    ''' </summary>
    Public Shared Sub PrintLabelWeight(pProduct As Product, decWeight As Decimal, decPriceUnitEx As Decimal, decPriceUnitInc As Decimal)
        Dim intBestBeforeDays As Integer

        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()

            intBestBeforeDays = GetBestBeforeOffset(scConnection, pProduct)

            scConnection.Close()
        End Using

        If intBestBeforeDays > 0 Then

            Using dtLabel As New DataTable("label")
                dtLabel.Columns.Add("Product", GetType(String))
                dtLabel.Columns.Add("GTIN", GetType(String))
                dtLabel.Columns.Add("PLU", GetType(String))
                dtLabel.Columns.Add("CustCode", GetType(String))
                dtLabel.Columns.Add("Expiry", GetType(String))
                dtLabel.Columns.Add("Weight", GetType(String))
                dtLabel.Columns.Add("PricePerUnit", GetType(String))
                dtLabel.Columns.Add("PriceExGST", GetType(String))
                dtLabel.Columns.Add("PriceTotal", GetType(String))
                dtLabel.Columns.Add("NutritionServesPerPack", GetType(String))
                dtLabel.Columns.Add("NutritionServingSizeGrams", GetType(String))
                dtLabel.Columns.Add("NutritionEnergyKJ", GetType(String))
                dtLabel.Columns.Add("NutritionProteinGrams", GetType(String))
                dtLabel.Columns.Add("NutritionFatTotalGrams", GetType(String))
                dtLabel.Columns.Add("NutritionFatSaturatedGrams", GetType(String))
                dtLabel.Columns.Add("NutritionCarbsTotalGrams", GetType(String))
                dtLabel.Columns.Add("NutritionCarbsSugarGrams", GetType(String))
                dtLabel.Columns.Add("NutritionSodiumGrams", GetType(String))
                dtLabel.Columns.Add("NutritionPotassium", GetType(String))
                dtLabel.Columns.Add("NutritionEnergyKJPer100Grams", GetType(String))
                dtLabel.Columns.Add("NutritionProteinGramsPer100Grams", GetType(String))
                dtLabel.Columns.Add("NutritionFatTotalGramsPer100Grams", GetType(String))
                dtLabel.Columns.Add("NutritionFatSaturatedGramsPer100Grams", GetType(String))
                dtLabel.Columns.Add("NutritionCarbsTotalGramsPer100Grams", GetType(String))
                dtLabel.Columns.Add("NutritionCarbsSugarGramsPer100Grams", GetType(String))
                dtLabel.Columns.Add("NutritionSodiumGramsPer100Grams", GetType(String))
                dtLabel.Columns.Add("NutritionPotassiumPer100Grams", GetType(String))
                dtLabel.Columns.Add("NutritionIngredients", GetType(String))
                dtLabel.Columns.Add("NutritionAllergens", GetType(String))
                dtLabel.Columns.Add("CoOLLogoRequired", GetType(Boolean))
                dtLabel.Columns.Add("CoOLPercentage", GetType(String))
                dtLabel.Columns.Add("CoOLDescription", GetType(String))
                dtLabel.Columns.Add("CoOLImageBase64", GetType(String))
                dtLabel.Columns.Add("PackedOn", GetType(String))

                Dim dataRowCollection As DataRowCollection = dtLabel.Rows
                ' 34 slots, indices 0 to 33, matching the 34 columns above in order.
                Dim objects(33) As Object
                objects(0) = pProduct.Description
                objects(1) = pProduct.Barcode.PadLeft(13, "0"c)
                objects(2) = pProduct.ProductCode
                objects(3) = pProduct.CustCode
                objects(4) = Now.Date.AddDays(intBestBeforeDays).ToString("yyyy/MM/dd")
                ' Weight keeps up to three decimals, so 0.500 prints as 0.5.
                objects(5) = decWeight.ToString("0.###")
                ' PricePerUnit carries the tax-inclusive unit price and PriceExGST the ex-tax unit
                ' price, following the column order above.
                objects(6) = decPriceUnitInc.ToString("0.##")
                objects(7) = decPriceUnitEx.ToString("0.##")
                ' The total is the inclusive unit price times the weight. Example: 24.99 per kg at
                ' 0.512 kg is 12.79488, printed as 12.79.
                objects(8) = (decPriceUnitInc * decWeight).ToString("0.##")
                objects(9) = pProduct.NutritionServesPerPack.ToString("0.##")
                objects(10) = pProduct.NutritionServingSizeGrams.ToString("0.##")
                objects(11) = pProduct.NutritionEnergyKJ.ToString("0.##")
                objects(12) = pProduct.NutritionProteinGrams.ToString("0.##")
                objects(13) = pProduct.NutritionFatTotalGrams.ToString("0.##")
                objects(14) = pProduct.NutritionFatSaturatedGrams.ToString("0.##")
                objects(15) = pProduct.NutritionCarbsTotalGrams.ToString("0.##")
                objects(16) = pProduct.NutritionCarbsSugarGrams.ToString("0.##")
                objects(17) = pProduct.NutritionSodiumGrams.ToString("0.##")
                objects(18) = pProduct.NutritionPotassium.ToString("0.##")
                objects(19) = If(pProduct.NutritionServingSizeGrams > 0, (pProduct.NutritionEnergyKJ / (pProduct.NutritionServingSizeGrams / 100D)), 0D).ToString("0.##")
                objects(20) = If(pProduct.NutritionServingSizeGrams > 0, (pProduct.NutritionProteinGrams / (pProduct.NutritionServingSizeGrams / 100D)), 0D).ToString("0.##")
                objects(21) = If(pProduct.NutritionServingSizeGrams > 0, (pProduct.NutritionFatTotalGrams / (pProduct.NutritionServingSizeGrams / 100D)), 0D).ToString("0.##")
                objects(22) = If(pProduct.NutritionServingSizeGrams > 0, (pProduct.NutritionFatSaturatedGrams / (pProduct.NutritionServingSizeGrams / 100D)), 0D).ToString("0.##")
                objects(23) = If(pProduct.NutritionServingSizeGrams > 0, (pProduct.NutritionCarbsTotalGrams / (pProduct.NutritionServingSizeGrams / 100D)), 0D).ToString("0.##")
                objects(24) = If(pProduct.NutritionServingSizeGrams > 0, (pProduct.NutritionCarbsSugarGrams / (pProduct.NutritionServingSizeGrams / 100D)), 0D).ToString("0.##")
                objects(25) = If(pProduct.NutritionServingSizeGrams > 0, (pProduct.NutritionSodiumGrams / (pProduct.NutritionServingSizeGrams / 100D)), 0D).ToString("0.##")
                objects(26) = If(pProduct.NutritionServingSizeGrams > 0, (pProduct.NutritionPotassium / (pProduct.NutritionServingSizeGrams / 100D)), 0D).ToString("0.##")
                objects(27) = pProduct.NutritionIngredients
                objects(28) = pProduct.NutritionAllergens
                objects(29) = pProduct.CoOLRequired
                objects(30) = pProduct.CoOLPercentage.ToString("0.##")
                objects(31) = pProduct.CoOLDescription
                objects(32) = CoolLogoGenerator.GenerateCoolLogoBase64(CSng(pProduct.CoOLPercentage / 100D))
                objects(33) = Now.Date.ToString("yyyy/MM/dd")
                dataRowCollection.Add(objects)


                ' Same selection as the quantity label, using the weight label lists and the
                ' ProductLabelWeight names.
                If String.IsNullOrEmpty(pProduct.NutritionIngredients) Then
                    If Settings.LabelPrintingWeightLabelList.Count > 0 Then
                        For Each strLabelPath In Settings.LabelPrintingWeightLabelList
                            g_lpLabelPrinter.PrintLabelFile(strLabelPath, dtLabel, Settings.LabelPrintingPrinter, -1)
                        Next
                    Else
                        g_lpLabelPrinter.PrintLabelName("ProductLabelWeight", dtLabel, Settings.LabelPrintingPrinter, -1)
                    End If
                Else
                    If Settings.LabelPrintingWeightLabelNIList.Count > 0 Then
                        For Each strLabelPath In Settings.LabelPrintingWeightLabelNIList
                            g_lpLabelPrinter.PrintLabelFile(strLabelPath, dtLabel, Settings.LabelPrintingPrinter, -1)
                        Next
                    Else
                        g_lpLabelPrinter.PrintLabelName("ProductLabelWeightNI", dtLabel, Settings.LabelPrintingPrinter, -1)
                    End If
                End If
            End Using

        End If

    End Sub

    ''' <summary>
    ''' Returns the best-before days from a product's fresh expiry records. The offset for the
    ''' product's own package comes first, then the offset on an IW record, and -1 when neither
    ''' exists.
    ''' </summary>
    Private Shared Function GetBestBeforeOffset(ByVal scConnection As SqlConnection, ByVal pProduct As Product) As Integer
        Dim intIWOffset As Integer = -1
        ' The LEFT JOIN to Package neither filters rows nor supplies a selected column; only the
        ' two ProductExpiry columns are read.
        Dim strSQL As String = "SELECT pe.[fldPackageCode], pe.[fldProductBestBeforeOffset]" & vbNewLine &
                               "FROM [ProductExpiry] pe" & vbNewLine &
                               "LEFT JOIN [Package] p ON p.[fldPackageCode] = pe.[fldPackageCode]" & vbNewLine &
                               "WHERE pe.[fldProductCode] = @ProductCode" & vbNewLine &
                               "AND pe.[fldProductFresh] = 1"

        Using scCommand As New SqlCommand(strSQL, scConnection)
            ' The product code is passed as a parameter, not joined into the SQL text.
            scCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = pProduct.ProductCode

            Using drReader As SqlDataReader = scCommand.ExecuteReader
                Try
                    While drReader.Read
                        ' A package match returns at once, and Return inside the Try still runs
                        ' the Finally that closes the reader. Example: rows BOX 5 and IW 3 return
                        ' 5 for a BOX product and 3 for a TRAY product.
                        If drReader(0) = pProduct.Package Then
                            Return CInt(drReader(1))
                        ElseIf drReader(0) = "IW" Then
                            ' If several IW rows exist, the last one read wins, because the loop
                            ' keeps going after each.
                            intIWOffset = CInt(drReader(1))
                        End If
                    End While

                Finally
                    drReader.Close()
                End Try
            End Using
        End Using

        Return intIWOffset
    End Function

End Class

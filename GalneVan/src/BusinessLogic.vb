Imports System.Data.SqlClient
Imports Valtatia.Logging

''' <summary>
''' Runs the terminal's point-of-sale work as shared methods: operator login and switching, opening
''' and closing shifts with till reconciliation, creating sales and recording their payments,
''' reducing stock, cancelling, holding and resuming sales, and producing receipts, emails and
''' product labels. Most methods open their own SqlConnection from g_strConnectionString, while
''' overloads that take a connection and optional SqlTransaction let a caller group several steps.
''' The login methods fill the session globals g_intOperatorCode, g_strOperatorUserName,
''' g_psOperatorPermissions and the expiry fields, and later calls read these to stamp sales, safe
''' drops and receipts. The shift ID from StartShift or GetOpenShiftForTerminal keys the sales,
''' payments, safe drops and till figures that EndShift reconciles when it closes the shift.
''' </summary>
Public Class BusinessLogic
    ''' <summary>
    ''' Returns True only when the argument equals Settings.SupervisorPassword exactly; no database
    ''' access takes place and no operator state changes, so callers can use it as a gate before
    ''' supervisor-only actions.
    ''' </summary>
    Public Shared Function ValidateSupervisorPassword(ByVal strPassword As String) As Boolean
        Using objTrace As New modPerformance.TraceObject
            Return strPassword = Settings.SupervisorPassword
        End Using
    End Function

    ''' <summary>
    ''' Barcode login: looks up an operator by the scanned barcode and, on a match, writes a
    ''' logged-in record for this terminal and then fills the session globals with that operator's
    ''' code, name, permissions and expiry. When no operator matches it returns False and leaves
    ''' every global as it was.
    ''' </summary>
    Public Shared Function OperatorLogin(ByVal strBarcode As String) As Boolean
        Using objTrace As New modPerformance.TraceObject
            'check if user is allowed to login

            'validate username password
            Using scConnection As New SqlConnection(g_strConnectionString)
                ' The same open connection serves the operator lookup, the logged-in record and
                ' the permission load, so the login needs only one round of connection setup.
                scConnection.Open()
                Dim operCurrent As DbPcsOperator = DbPcsOperator.LoadByBarcodeActive(strBarcode, scConnection)

                If operCurrent IsNot Nothing Then
                    ' The logged-in record is written before any global is assigned, so if
                    ' LogInOperator throws, the previous session globals stay as they were.
                    DbPcsOperatorLoggedIn.LogInOperator(operCurrent.fldOperatorCode, Settings.TerminalName, scConnection)
                    g_intOperatorCode = operCurrent.fldOperatorCode
                    g_strOperatorUserName = operCurrent.fldOperatorName

                    'Load Previlege set by id
                    If operCurrent.OperatorPreviledge.HasValue Then 'Use privilege ID from database
                        g_psOperatorPermissions = PermissionSet.LoadByPrivilegeID(scConnection, operCurrent.OperatorPreviledge.Value)
                        ' If the privilege ID names no stored set, an empty PermissionSet is used,
                        ' so after a successful login g_psOperatorPermissions is never Nothing and
                        ' later permission checks see no privileges instead of a null reference.
                        If g_psOperatorPermissions Is Nothing Then g_psOperatorPermissions = New PermissionSet
                    Else
                        g_psOperatorPermissions = New PermissionSet
                    End If

                    ' This path reads the timeout as whole minutes and converts it, so a stored 15
                    ' becomes a 15-minute TimeSpan; the username overload reads OperatorTimeout,
                    ' which is already a TimeSpan.
                    If operCurrent.fldOperatorTimeoutMinutes.HasValue Then
                        g_blnOperatorExpiryEnabled = True
                        g_tsOperatorExpiry = TimeSpan.FromMinutes(operCurrent.fldOperatorTimeoutMinutes.Value)
                    Else
                        ' Only the flag is cleared here; g_tsOperatorExpiry keeps whatever value
                        ' an earlier login left in it, so code that reads the expiry must check
                        ' the flag first.
                        g_blnOperatorExpiryEnabled = False
                    End If

                    ' Assigning to the function name sets the return value; the Using blocks still
                    ' run, and the connection is disposed before the method returns.
                    OperatorLogin = True
                Else
                    OperatorLogin = False
                End If

                ' The explicit Close is matched by disposal at End Using, which also closes the
                ' connection when an exception leaves the block early.
                scConnection.Close()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Username/password login: the username must parse as a Short operator code, so "0042" becomes
    ''' 42, while "abc" or "40000" (above 32767) fail TryParse and the function returns its default
    ''' False without opening a connection. On success it follows the same steps as the barcode
    ''' overload.
    ''' </summary>
    Public Shared Function OperatorLogin(ByVal strUsername As String, ByVal strPassword As String) As Boolean
        Using objTrace As New modPerformance.TraceObject
            'check if user is allowed to login
            Dim shtUsername As Short
            If Short.TryParse(strUsername, shtUsername) Then
                'validate username password
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    ' The Short widens to the lookup's parameter type, and the operator is found
                    ' by its numeric code, not by name.
                    Dim operCurrent As DbPcsOperator = DbPcsOperator.LoadByIDActive(shtUsername, scConnection)

                    ' AndAlso short-circuits, so the stored password is read only when an operator
                    ' was found; the password check is a plain string equality on
                    ' fldOperatorPassword.
                    If operCurrent IsNot Nothing AndAlso operCurrent.fldOperatorPassword = strPassword Then
                        DbPcsOperatorLoggedIn.LogInOperator(operCurrent.fldOperatorCode, Settings.TerminalName, scConnection)
                        g_intOperatorCode = operCurrent.fldOperatorCode
                        g_strOperatorUserName = operCurrent.fldOperatorName

                        'Load Previlege set by id
                        If operCurrent.OperatorPreviledge.HasValue Then 'Use privilege ID from database
                            g_psOperatorPermissions = PermissionSet.LoadByPrivilegeID(scConnection, operCurrent.OperatorPreviledge.Value)
                            If g_psOperatorPermissions Is Nothing Then g_psOperatorPermissions = New PermissionSet
                        Else
                            g_psOperatorPermissions = New PermissionSet
                        End If

                        ' Unlike the barcode path, OperatorTimeout is used directly as a TimeSpan
                        ' with no minutes conversion.
                        If operCurrent.OperatorTimeout.HasValue Then
                            g_blnOperatorExpiryEnabled = True
                            g_tsOperatorExpiry = operCurrent.OperatorTimeout
                        Else
                            g_blnOperatorExpiryEnabled = False
                        End If

                        OperatorLogin = True
                    Else
                        OperatorLogin = False
                    End If

                    scConnection.Close()
                End Using
            End If
        End Using
    End Function

    ''' <summary>
    ''' Switches the terminal's operator by code with no password check: the outgoing operator is
    ''' logged off, the new operator's name, permissions and expiry are loaded into the globals, and
    ''' then the new operator is logged in. When the code matches no operator, it returns False and
    ''' the current operator stays logged in with unchanged globals.
    ''' </summary>
    Public Shared Function SetOperator(ByVal intOperatorCode As Integer) As Boolean
        Using objTrace As New modPerformance.TraceObject
            'validate username password
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()
                Dim operCurrent As DbPcsOperator = DbPcsOperator.LoadByIDActive(intOperatorCode, scConnection)

                If operCurrent IsNot Nothing Then
                    ' LogOffUser must run before g_intOperatorCode is overwritten, because it
                    ' reads the outgoing operator's code from that global.
                    DbPcsOperatorLoggedIn.LogOffUser(g_intOperatorCode, Settings.TerminalName, scConnection)

                    g_intOperatorCode = operCurrent.fldOperatorCode
                    g_strOperatorUserName = operCurrent.fldOperatorName

                    'Load Previlege set by id
                    If operCurrent.OperatorPreviledge.HasValue Then 'Use privilege ID from database
                        g_psOperatorPermissions = PermissionSet.LoadByPrivilegeID(scConnection, operCurrent.OperatorPreviledge.Value)
                        If g_psOperatorPermissions Is Nothing Then g_psOperatorPermissions = New PermissionSet
                    Else
                        g_psOperatorPermissions = New PermissionSet
                    End If

                    If operCurrent.OperatorTimeout.HasValue Then
                        g_blnOperatorExpiryEnabled = True
                        g_tsOperatorExpiry = operCurrent.OperatorTimeout
                    Else
                        g_blnOperatorExpiryEnabled = False
                    End If

                    ' The login record is written last, after the globals already hold the new
                    ' operator, so it logs in the new code; if this call throws, the globals
                    ' already describe the new operator even though the database still has no
                    ' logged-in record for them.
                    DbPcsOperatorLoggedIn.LogInOperator(g_intOperatorCode, Settings.TerminalName, scConnection)

                    SetOperator = True
                Else
                    SetOperator = False
                End If

                scConnection.Close()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Logs off the operator held in g_intOperatorCode for this terminal, then resets the code to
    ''' 0, the name to Nothing and the permissions to an empty set; the database call comes first
    ''' because it needs the code before it is zeroed.
    ''' </summary>
    Public Shared Sub OperatorLogout()
        Using objTrace As New modPerformance.TraceObject
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()
                DbPcsOperatorLoggedIn.LogOffUser(g_intOperatorCode, Settings.TerminalName, scConnection)
                scConnection.Close()
            End Using

            g_intOperatorCode = 0
            g_strOperatorUserName = Nothing
            g_psOperatorPermissions = New PermissionSet
        End Using
    End Sub

    ''' <summary>
    ''' Creates an open shift for this terminal and one opening-balance row per active payment type
    ''' on the caller's connection and optional transaction, and returns the new shift ID; the
    ''' caller owns commit or rollback, so nothing is final until the caller commits.
    ''' </summary>
    Public Shared Function StartShift(ByVal decCashFloat As Decimal, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Long
        Using objTrace As New modPerformance.TraceObject
            'create new shift
            Dim sosShiftStart As New DbPcsSalesShift
            sosShiftStart.fldSalesShiftOpenDate = Date.Now
            sosShiftStart.fldSalesShiftClosed = False
            sosShiftStart.fldSalesShiftComputerName = Settings.TerminalName
            sosShiftStart.fldSalesShiftNote = String.Empty
            sosShiftStart.fldSalesShiftExported = False

            ' The close date starts equal to the open date only to hold a value while
            ' fldSalesShiftClosed is False; EndShift overwrites it with the real closing time.
            sosShiftStart.fldSalesShiftCloseDate = sosShiftStart.fldSalesShiftOpenDate

            'save shift record now so we have an ID
            sosShiftStart.Save(scConnection, stTransaction)

            'save initial till balance
            Dim sspPayment As DbPcsSalesShiftPayment
            ' Every active payment type gets a row, so EndShift and GetExpectedTillCashCount later
            ' find one row per type to reconcile; the rows use the shift ID that the earlier Save
            ' assigned.
            For Each ptCurrent As DbPcsPayment In DbPcsPayment.LoadAllActive(scConnection, stTransaction)
                sspPayment = New DbPcsSalesShiftPayment
                sspPayment.fldSalesShiftID = sosShiftStart.fldSalesShiftID
                sspPayment.fldPaymentID = ptCurrent.fldPaymentID

                'record cash float amount
                If ptCurrent.fldPaymentDescription.ToUpper = "CASH" Then
                    ' The description is compared after upper-casing, so "Cash" or "cash" also
                    ' receive the float; other types keep the amount a new DbPcsSalesShiftPayment
                    ' starts with, and if several types are named cash, each gets the full float.
                    sspPayment.fldSalesShiftPaymentAmount = decCashFloat
                End If

                sspPayment.Save(scConnection, stTransaction)
            Next

            'return id
            Return sosShiftStart.fldSalesShiftID
        End Using
    End Function

    ''' <summary>
    ''' Returns the ID of the shift LoadByTerminalAndOpen finds for this terminal; the ?. operator
    ''' turns a missing shift into an empty Long? instead of throwing, so callers must check
    ''' HasValue.
    ''' </summary>
    Public Shared Function GetOpenShiftForTerminal() As Long?
        Using objTrace As New modPerformance.TraceObject
            Dim sosCurrentShift As DbPcsSalesShift
            'get shift id for terminal
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()
                sosCurrentShift = DbPcsSalesShift.LoadByTerminalAndOpen(Settings.TerminalName, scConnection)
                scConnection.Close()
            End Using

            Return sosCurrentShift?.fldSalesShiftID
        End Using
    End Function


    Public Shared Sub OpenShift(ByVal lngShiftID As Long)

    End Sub
    ''' <summary>
    ''' Computes the cash the till should hold without closing the shift, using the same formula
    ''' EndShift uses: opening float plus cash collected, minus the GetShiftTotal2 figure, safe-drop
    ''' total and cash-adjustment total. It returns 0 when no shift payment row has a description
    ''' that upper-cases to "CASH".
    ''' </summary>
    Public Shared Function GetExpectedTillCashCount(ByVal lngShiftID As Long) As Decimal
        Dim dteShiftEnd As Date = Now

        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()

            ' Nothing is written inside this transaction; it only groups the reads on one
            ' connection and is committed after the loop so that disposal does not roll it back.
            Using stTransaction As SqlTransaction = scConnection.BeginTransaction
                Dim decExpectedAmount As Decimal
                Dim decPaymentTotal As Decimal

                'get all payment options
                Dim dicPayments As Dictionary(Of Long, String) = DbPcsPayment.GetPaymentsDictionary(True, scConnection, stTransaction)
                Dim dicPosPayments As Dictionary(Of Integer, Decimal)

                'Get current till total by getting sum of all payments collected this shift (cash in, from-to, etc)
                dicPosPayments = DbPcsPosPaymentsTransaction.GetPaymentTotalsDictionary(lngShiftID, scConnection, stTransaction)

                'get change
                Dim lstShiftPayments As List(Of DbPcsSalesShiftPayment) = DbPcsSalesShiftPayment.LoadBySalesShiftID(lngShiftID, scConnection, stTransaction)
                Dim decShiftCashTotal As Decimal
                Dim decDropTotal As Decimal

                For Each sspCurrent In lstShiftPayments
                    'get opening value
                    If dicPosPayments.ContainsKey(sspCurrent.fldPaymentID) = True Then
                        ' A payment type with no transactions this shift counts as 0 collected
                        ' instead of raising a KeyNotFoundException.
                        decPaymentTotal = dicPosPayments(sspCurrent.fldPaymentID)
                    Else
                        decPaymentTotal = 0
                    End If

                    'get cash float if cash
                    If dicPayments.ContainsKey(sspCurrent.fldPaymentID) AndAlso dicPayments(sspCurrent.fldPaymentID).ToUpper = "CASH" Then
                        'get shift total at shift end
                        decShiftCashTotal = DbPcsPosPaymentsTransaction.GetShiftTotal2(lngShiftID, scConnection, stTransaction)
                        ' Worked example: a float of 200, 500 cash collected, a GetShiftTotal2
                        ' figure of 80, safe drops of 300 and adjustments of 20 give 200 + 500 −
                        ' 80 − 300 − 20 = 300 expected in the till; if several rows match cash,
                        ' the last one decides the result.
                        decDropTotal = DbPcsPosSafeDrop.GetShiftSafeDropTotal(lngShiftID, scConnection, stTransaction)

                        'calculate expected till total => openpayment + currentpaymenttotal - change - closingpayment
                        decExpectedAmount = sspCurrent.fldSalesShiftPaymentAmount + decPaymentTotal - decShiftCashTotal - decDropTotal - DbPcsPosCashAdjustment.GetShiftCashAdjustmentTotal(lngShiftID, scConnection, stTransaction)
                    End If
                Next

                ' Committing an unchanged transaction releases it cleanly; the result is returned
                ' only after the commit succeeds.
                stTransaction.Commit()

                GetExpectedTillCashCount = decExpectedAmount
            End Using

            scConnection.Close()
        End Using
    End Function

    ''' <summary>
    ''' Closes the shift and records the end-of-shift counts in one transaction on the caller's open
    ''' connection, then prints the end docket; decCashFloat carries the cash the operator counted.
    ''' Each shift payment row gets a counted amount, a difference and a collected total.
    ''' </summary>
    Public Shared Sub EndShift(ByVal lngShiftID As Long, ByVal decCashFloat As Decimal, ByVal scConnection As SqlConnection, ByVal wwWindow As System.Windows.Forms.IWin32Window)
        Using objTrace As New modPerformance.TraceObject
            Dim dteShiftEnd As Date = Now

            ' If anything throws before Commit, disposing the SqlTransaction rolls it back, so the
            ' shift stays open and no counts are saved.
            Using stTransaction As SqlTransaction = scConnection.BeginTransaction
                Dim decExpectedAmount As Decimal
                Dim decPaymentTotal As Decimal

                'get all payment options
                Dim dicPayments As Dictionary(Of Long, String) = DbPcsPayment.GetPaymentsDictionary(True, scConnection, stTransaction)
                Dim dicPosPayments As Dictionary(Of Integer, Decimal)

                'Get current till total by getting sum of all payments collected this shift (cash in, from-to, etc)
                dicPosPayments = DbPcsPosPaymentsTransaction.GetPaymentTotalsDictionary(lngShiftID, scConnection, stTransaction)

                'close shift
                Dim dtiShift As DbPcsSalesShift = DbPcsSalesShift.LoadByID(lngShiftID, scConnection, stTransaction)
                ' The close time was captured once on entry, so the shift row uses one timestamp
                ' however long the reconciliation takes.
                dtiShift.fldSalesShiftCloseDate = dteShiftEnd
                dtiShift.fldSalesShiftClosed = True
                dtiShift.Save(scConnection, stTransaction)

                'record end of shift cash values
                Dim lstShiftPayments As List(Of DbPcsSalesShiftPayment) = DbPcsSalesShiftPayment.LoadBySalesShiftID(lngShiftID, scConnection, stTransaction)
                Dim decCashDifference As Decimal
                Dim decTillCashTotal As Decimal
                Dim decShiftCashTotal As Decimal
                Dim decDropTotal As Decimal
                Dim decChangeTotal As Decimal
                ' For cash, the counted amount is decCashFloat, the till figure is float +
                ' collected − GetShiftTotal2 − drops − adjustments, and the difference is counted
                ' minus till: a till figure of 300 with 295 counted saves −5, and 310 counted
                ' saves +10. Every branch assigns both the counted amount and the difference, so
                ' no value carries over from one row to the next.
                For Each sspCurrent In lstShiftPayments
                    'get opening value
                    If dicPosPayments.ContainsKey(sspCurrent.fldPaymentID) = True Then
                        decPaymentTotal = dicPosPayments(sspCurrent.fldPaymentID)
                    Else
                        decPaymentTotal = 0
                    End If

                    'get cash float if cash
                    If dicPayments.ContainsKey(sspCurrent.fldPaymentID) AndAlso dicPayments(sspCurrent.fldPaymentID).ToUpper = "CASH" Then
                        'get shift total at shift end
                        decShiftCashTotal = DbPcsPosPaymentsTransaction.GetShiftTotal2(lngShiftID, scConnection, stTransaction)
                        decDropTotal = DbPcsPosSafeDrop.GetShiftSafeDropTotal(lngShiftID, scConnection, stTransaction)
                        decChangeTotal = DbPcsPosCashAdjustment.GetShiftCashAdjustmentTotal(lngShiftID, scConnection, stTransaction)

                        'set counted amount
                        decExpectedAmount = decCashFloat

                        'calculate expected till total => openpayment + currentpaymenttotal - change - closingpayment
                        decTillCashTotal = sspCurrent.fldSalesShiftPaymentAmount + decPaymentTotal - decShiftCashTotal - decDropTotal - decChangeTotal

                        'get different
                        decCashDifference = decExpectedAmount - decTillCashTotal
                    Else
                        ' Non-cash types are treated as counted exactly as collected, so a card
                        ' total of 450 saves 450 counted and a difference of 0; only the cash row
                        ' can show a discrepancy.
                        decExpectedAmount = decPaymentTotal
                        decCashDifference = 0
                    End If

                    sspCurrent.fldSalesShiftCountedAmount = decExpectedAmount
                    sspCurrent.fldSalesShiftPaymentDiffrence = decCashDifference
                    sspCurrent.fldSalesShiftPaymentCollected = decPaymentTotal
                    sspCurrent.Save(scConnection, stTransaction)
                Next
                ' The commit comes before printing, so a printer failure cannot undo the shift
                ' close or the saved counts.
                stTransaction.Commit()
            End Using

            ' Printing reuses the caller's connection after the transaction has ended, and the
            ' docket reads the committed close data.
            PrintEndShiftDocket(lngShiftID, scConnection, wwWindow)
        End Using
    End Sub

    ''' <summary>
    ''' Opens its own connection for callers that have none, for example to reprint a docket after
    ''' the shift has closed.
    ''' </summary>
    Public Shared Sub PrintEndShiftDocket(ByVal lngShiftID As Long, ByVal wwWindow As System.Windows.Forms.IWin32Window)
        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()

            PrintEndShiftDocket(lngShiftID, scConnection, wwWindow)

            scConnection.Close()
        End Using
    End Sub
    ''' <summary>
    ''' Prints the shift receipt and, when Config.PrintCashDepositSlipOnShiftEnd is set, a cash
    ''' deposit slip. On any error it logs and asks whether to retry: Yes jumps back to Retry and
    ''' runs both prints again, so the shift receipt prints a second time even if only the deposit
    ''' slip failed, while No ends the method without rethrowing.
    ''' </summary>
    Public Shared Sub PrintEndShiftDocket(ByVal lngShiftID As Long, ByVal scConnection As SqlConnection, ByVal wwWindow As System.Windows.Forms.IWin32Window)
Retry:
        Try
            'Print All Receipts
            PosHardware.ReceiptPrint1(ReceiptProcessor.Process(New ShiftEndReceiptData(scConnection, lngShiftID, g_intOperatorCode, "Shift Receipt"), scConnection, "Shift Receipt", PosHardware.PrinterWidthChars1, Config.WeightDecimalPlaces), Nothing, wwWindow)
            If Config.PrintCashDepositSlipOnShiftEnd Then
                PosHardware.ReceiptPrint1(ReceiptProcessor.Process(New CashDepositReceiptData(scConnection, lngShiftID, g_intOperatorCode, "Cash Deposit"), scConnection, "Cash Deposit", PosHardware.PrinterWidthChars1, Config.WeightDecimalPlaces), Nothing, wwWindow)
            End If

        Catch ex As Exception
            Log.LogError("Error printing shift end docket", ex)
            ' The message box is owned by the primary form from g_objDisplayManager, not by the
            ' wwWindow argument, which is only passed through to the printer calls.
            If MessageBox.Show(g_objDisplayManager.PrimaryForm, $"There was an error trying to print the shift end docket.{vbCrLf}{vbCrLf}{ex.Message}{vbCrLf}{vbCrLf}Do you want to try to print again?", "Error", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = System.Windows.Forms.DialogResult.Yes Then
                GoTo Retry
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Records cash removed from the till for a shift, stamped with the current operator name and
    ''' terminal, prints a note and returns the drop's GUID. These records make up the safe-drop
    ''' total that the till calculations subtract.
    ''' </summary>
    Public Shared Function SafeDrop(ByVal lngShiftID As Long, ByVal decAmount As Decimal, ByVal wwWindow As System.Windows.Forms.IWin32Window) As Guid
        Using _tmTrace As New modPerformance.TraceObject
            'create new safe drop
            Dim sdDrop As New DbPcsPosSafeDrop
            sdDrop.SafeDropDate = DateTime.Now
            sdDrop.SafeDropShiftID = lngShiftID
            sdDrop.SafeDropUser = g_strOperatorUserName
            sdDrop.SafeDropTerminal = Settings.TerminalName
            sdDrop.SafeDropAmount = decAmount

            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                ' The drop is saved before printing because the receipt data loads it by
                ' SafeDropGuid; a printing exception then propagates, and the saved drop stays
                ' recorded.
                sdDrop.Save(scConnection)

                'we have saved safedrop so print note for safe drop
                PosHardware.ReceiptPrint1(ReceiptProcessor.Process(New SafeDropReceiptData(scConnection, sdDrop.SafeDropGuid, g_intOperatorCode, "Safe Drop"), scConnection, "Safe Drop", PosHardware.PrinterWidthChars1, Config.WeightDecimalPlaces), Nothing, wwWindow)

                scConnection.Close()
            End Using

            Return sdDrop.SafeDropGuid
        End Using
    End Function

    ''' <summary>
    ''' Creates and saves an empty, incomplete, not-held sale for the shift with the given customer
    ''' and discount IDs, stamped with the current operator and terminal. It is saved at once so the
    ''' database assigns fldSaleID, which is returned for the lines and payments that follow.
    ''' </summary>
    Public Shared Function CreateSale(ByVal lngShiftID As Long, ByVal lngCustomerID As Long, ByVal lngDiscountTypeID As Long, ByVal lngDiscountReasonID As Long, ByVal strPostcode As String) As Long
        Using objTrace As New modPerformance.TraceObject
            Dim slSale As New DbPcsSale
            slSale.fldSaleDateTime = Date.Now
            slSale.fldOperatorCode = g_intOperatorCode
            slSale.fldCustomerID = lngCustomerID
            slSale.fldSaleMoneyReceived = 0
            slSale.fldDiscountResonID = lngDiscountReasonID
            slSale.fldDiscountTypeID = lngDiscountTypeID
            slSale.fldSaleDiscount = 0
            slSale.fldSaleInvoiceNumber = String.Empty
            slSale.fldSaleMarkDown = 0
            slSale.fldSaleComputerName = Settings.TerminalName
            slSale.fldSalesShiftID = lngShiftID
            slSale.fldSaleGrandTotalEx = 0
            slSale.fldSaleHoldComment = String.Empty
            slSale.fldSaledHold = False
            slSale.fldSalePostcode = strPostcode
            slSale.fldSaleComplete = False
            slSale.fldSaleTaxTotal = 0
            slSale.SaleNotes = String.Empty

            'save it so we get an id
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()
                slSale.Save(scConnection)
                scConnection.Close()
            End Using

            'return id
            Return slSale.fldSaleID
        End Using
    End Function

    ''' <summary>
    ''' Same as the other CreateSale, but it uses Config.PosDefaultSaleCustomerID with zero discount
    ''' IDs and also saves a demographic row linked to the new sale. The two saves use separate
    ''' connections with no shared transaction, so if the second save throws, the sale row already
    ''' exists.
    ''' </summary>
    Public Shared Function CreateSale(ByVal lngShiftID As Long, ByVal blnIsGroup As Boolean, ByVal strGender As String, ByVal strAge As String, ByVal strPostcode As String) As Long
        Dim slSale As New DbPcsSale
        slSale.fldSaleDateTime = DateAndTime.Now
        slSale.fldOperatorCode = g_intOperatorCode
        slSale.fldCustomerID = Config.PosDefaultSaleCustomerID
        slSale.fldSaleMoneyReceived = 0
        slSale.fldDiscountResonID = 0
        slSale.fldDiscountTypeID = 0
        slSale.fldSaleDiscount = 0
        slSale.fldSaleInvoiceNumber = String.Empty
        slSale.fldSaleMarkDown = 0
        slSale.fldSaleComputerName = Settings.TerminalName
        slSale.fldSalesShiftID = lngShiftID
        slSale.fldSaleGrandTotalEx = 0
        slSale.fldSaleHoldComment = String.Empty
        slSale.fldSaledHold = False
        slSale.fldSalePostcode = strPostcode
        slSale.fldSaleComplete = False
        slSale.fldSaleTaxTotal = 0
        slSale.SaleNotes = String.Empty

        'save it so we get an id
        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()
            slSale.Save(scConnection)
            scConnection.Close()
        End Using

        ' The ID is read after the first save because the demographic row must carry it.
        Dim lngSaleID As Long = slSale.fldSaleID

        Dim sdSaleDemograhpic As New DbPcsSaleDemographic
        sdSaleDemograhpic.SaleID = lngSaleID
        sdSaleDemograhpic.IsGroup = blnIsGroup
        sdSaleDemograhpic.Gender = strGender
        sdSaleDemograhpic.Age = strAge

        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()
            sdSaleDemograhpic.Save(scConnection)
            scConnection.Close()
        End Using

        'return id
        Return lngSaleID
    End Function

    ''' <summary>
    ''' Builds the same kind of sale in memory without saving it, so fldSaleID keeps its default
    ''' until the caller saves; the nullable fields are set to Nothing explicitly.
    ''' </summary>
    Public Shared Function CreateSaleObject(ByVal lngShiftID As Long, ByVal lngCustomerID As Long, ByVal lngDiscountTypeID As Long, ByVal lngDiscountReasonID As Long, ByVal strPostcode As String) As DbPcsSale
        Return New DbPcsSale With {
                .fldSaleDateTime = DateAndTime.Now,
                .fldOperatorCode = g_intOperatorCode,
                .fldCustomerID = lngCustomerID,
                .fldSaleMoneyReceived = 0,
                .fldDiscountResonID = lngDiscountReasonID,
                .fldDiscountTypeID = lngDiscountTypeID,
                .fldSaleDiscount = 0,
                .fldSaleInvoiceNumber = String.Empty,
                .fldSaleMarkDown = 0,
                .fldSaleComputerName = Settings.TerminalName,
                .fldSalesShiftID = lngShiftID,
                .fldSaleGrandTotalEx = 0,
                .fldSaleHoldComment = String.Empty,
                .fldSaledHold = False,
                .fldSalePostcode = strPostcode,
                .fldSaleComplete = False,
                .fldSaleInTender = Nothing,
                .fldSaleTaxTotal = 0,
                .fldSaleExported = Nothing,
                .SaleNotes = String.Empty,
                .SaleInTenderTimestampUtc = Nothing,
                .TableID = Nothing,
                .LoyaltyCardID = Nothing,
                .LastExportError = Nothing,
                .SmsOrderID = Nothing
            }
    End Function

    ''' <summary>
    ''' Builds an unsaved sale line whose totals are the per-unit price times an effective quantity:
    ''' quantity × weight when weight-based, otherwise the quantity. Example: 2 packs of 1.5 kg at
    ''' 10.00 a unit with 1.00 tax give an effective 3, price 30.00, tax 3.00 and
    ''' PriceBreakPricePerUnitIncTax 11.00.
    ''' </summary>
    Public Shared Function CreateSaleProductObject(ByVal lngSaleID As Long, ByVal intIndex As Integer, ByVal strBarcode As String, ByVal strProductCode As String, ByVal blnWeightBased As Boolean, ByVal intQuantity As Integer, ByVal decWeight As Decimal, ByVal strDescription As String, ByVal decPricePerUnit As Decimal, ByVal decTaxPerUnit As Decimal, ByVal blnTaxable As Boolean) As DbPcsSaleProduct
        'Update stock transaction
        Dim decItemQty As Decimal
        If blnWeightBased Then
            ' The product is Decimal, so a weight-based line can have a fractional effective
            ' quantity.
            decItemQty = intQuantity * decWeight
        Else
            decItemQty = intQuantity
        End If

        ' Math.Abs keeps the price and tax totals non-negative even when the quantity is negative,
        ' while fldSaleProductQuantity keeps its sign. The barcode goes to fldSaleProductCode and
        ' the product code to ProductPLU, the two keys later used to find the product.
        Return New DbPcsSaleProduct With {
            .fldSaleID = lngSaleID,
            .fldSaleProductID = intIndex,
            .fldSaleProductCode = strBarcode,
            .fldSaleProductWeight = decWeight,
            .fldSaleProductPrice = Math.Abs(decPricePerUnit * decItemQty),
            .fldSaleProductQuantity = intQuantity,
            .fldSaleProductDescription = strDescription,
            .fldSaleProductTax = Math.Abs(decTaxPerUnit * decItemQty),
            .fldSaleProductPriceOrg = Math.Abs(decPricePerUnit * decItemQty),
            .fldSaleProductPricePerUnit = decPricePerUnit,
            .fldSaleProductManualWeight = False,
            .fldSaleProductManualPrice = False,
            .fldSaleProductWeightBased = blnWeightBased,
            .IsWeightCalculated = False,
            .Notes = String.Empty,
            .IsSpecial = False,
            .PriceBreakPricePerUnitIncTax = decPricePerUnit + decTaxPerUnit,
            .PriceBreakTaxPerItem = 0,
            .Taxable = blnTaxable,
            .ProductPLU = strProductCode,
            .Printed = False,
            .IsPriceBreak = False
        }
    End Function

    ''' <summary>
    ''' Returns the last ID in the list from GetIncompleteSalesForShift, so which sale counts as
    ''' last depends on the order that method returns. It returns -1 when there are none, and
    ''' callers must test for -1.
    ''' </summary>
    Public Shared Function GetShiftIncompleteSale(ByVal lngShiftID As Long) As Long
        Using objTrace As New modPerformance.TraceObject
            Dim lstSales As List(Of Long)

            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()
                lstSales = DbPcsSale.GetIncompleteSalesForShift(lngShiftID, scConnection)
                scConnection.Close()
            End Using

            'return last one
            If lstSales.Count > 0 Then
                Return lstSales(lstSales.Count - 1)
            Else
                Return -1
            End If
        End Using
    End Function

    ''' <summary>
    ''' Same as GetShiftIncompleteSale but filtered by operator code, with -1 meaning no incomplete
    ''' sale.
    ''' </summary>
    Public Shared Function GetOperatorIncompleteSale(ByVal shtOperatorCode As Short) As Long
        Using objTrace As New modPerformance.TraceObject
            Dim lstSales As List(Of Long)

            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()
                lstSales = DbPcsSale.GetIncompleteSalesForOperator(shtOperatorCode, scConnection)
                scConnection.Close()
            End Using

            'return last one
            If lstSales.Count > 0 Then
                Return lstSales(lstSales.Count - 1)
            Else
                Return -1
            End If
        End Using
    End Function

    ''' <summary>
    ''' Saves one payment transaction row for a sale and returns its GUID. Both the raw and the
    ''' rounded amounts are stored; the row is saved on its own connection and is separate from the
    ''' per-type totals that SavePaymentInfo writes.
    ''' </summary>
    Public Shared Function ReceivePayment(ByVal lngSaleID As Long, ByVal lngPaymentMethodID As Long, ByVal blnIsCash As Boolean, ByVal decAmount As Decimal, ByVal decAmount2 As Decimal, Optional ByVal strReceipt As String = Nothing, Optional ByVal strReference As String = Nothing, Optional ByVal strAuthCode As String = Nothing, Optional ByVal decSurcharge As Decimal? = Nothing, Optional ByVal strGiftCardCode As String = Nothing) As Guid
        'creat new transsaction record
        Dim ptTransaction As New DbPcsPosPaymentsTransaction
        ptTransaction.TransactionSaleID = lngSaleID
        ptTransaction.TransactionPaymentID = lngPaymentMethodID
        ptTransaction.TransactionAmount = decAmount
        ptTransaction.TransactionAmount2 = decAmount2
        ptTransaction.TransactonReceipt = strReceipt
        ptTransaction.TransactionRef = strReference
        ptTransaction.TransactionAuthNo = strAuthCode
        ptTransaction.TransactionTimestamp = Now
        ptTransaction.TransactionReversed = False
        ptTransaction.TransactionReversal = False
        ' Only cash goes through RoundMoneyToFiveCents; card and other tenders keep the exact
        ' amount in the rounded field too.
        ptTransaction.TransactionAmountRounded = If(blnIsCash, RoundMoneyToFiveCents(decAmount), decAmount)
        ptTransaction.TransactionSurcharge = decSurcharge
        ptTransaction.TransactionGiftCardCode = strGiftCardCode

        'save transaction
        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()
            ptTransaction.Save(scConnection)
            scConnection.Close()
        End Using

        Return ptTransaction.TransactionGuid
    End Function

    ''' <summary>
    ''' Opens a connection and transaction for the core overload, which commits on success; on
    ''' failure the transaction is rolled back here and the exception is rethrown unchanged.
    ''' </summary>
    Public Shared Sub SavePaymentInfo(ByVal lngSaleID As Long, ByVal dicPayments As Dictionary(Of Long, Decimal))
        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()

            'create transaction
            Using stTransaction As SqlTransaction = scConnection.BeginTransaction()
                Try 'recordpayment
                    SavePaymentInfo(lngSaleID, dicPayments, scConnection, stTransaction)
                Catch
                    stTransaction.Rollback()

                    Throw
                End Try
            End Using

            'close connection
            scConnection.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Starts the transaction on the caller's connection, so the caller must not have another
    ''' transaction pending on it, because SqlConnection does not allow parallel transactions.
    ''' </summary>
    Public Shared Sub SavePaymentInfo(ByVal lngSaleID As Long, ByVal dicPayments As Dictionary(Of Long, Decimal), ByVal scConnection As SqlConnection)
        'create transaction
        Using stTransaction As SqlTransaction = scConnection.BeginTransaction()
            Try 'recordpayment
                SavePaymentInfo(lngSaleID, dicPayments, scConnection, stTransaction)
            Catch
                stTransaction.Rollback()

                Throw
            End Try
        End Using
    End Sub

    Private Class TempSaleLine
        Public Property fldSaleProductCode As String
        Public Property fldSaleProductQuantity As Integer
        Public Property fldSaleProductWeight As Decimal
    End Class

    ''' <summary>
    ''' Upserts one sale payment row per active payment type, taking the amount from dicPayments or
    ''' zero, saves them together, sets the sale's fldSaleMoneyReceived to the sum of dicPayments,
    ''' and commits. Example: {cash: 20, card: 30} saves 20 and 30, zero for every other active
    ''' type, and 50 received. Because it commits itself, callers must not commit this transaction
    ''' again.
    ''' </summary>
    Public Shared Sub SavePaymentInfo(ByVal lngSaleID As Long, ByVal dicPayments As Dictionary(Of Long, Decimal), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        Using objTrace As New modPerformance.TraceObject
            Try
                'Get total of all payment options
                Dim lstPayments As List(Of DbPcsPayment) = DbPcsPayment.LoadAllActive(scConnection, stTransaction)

                'get any previous records for the sale
                Dim dicPayment As Lookup(Of Long, DbPcsPayment) = lstPayments.ToLookup(Function(pt) pt.fldPaymentID)
                Dim lstSalePayment As List(Of DbPcsSalePayment) = DbPcsSalePayment.LoadAllBySaleID(lngSaleID, scConnection, stTransaction)
                ' ToLookup returns an empty sequence for a missing key, so FirstOrDefault below
                ' yields Nothing instead of throwing; if a type has duplicate rows, only the first
                ' is updated.
                Dim dicSalePayment As Lookup(Of Long, DbPcsSalePayment) = lstSalePayment.ToLookup(Function(sp) sp.fldPaymentID)
                Dim spSalePayment As DbPcsSalePayment
                Dim dcAmountTotal As Decimal

                'loop for each payment type
                For Each ptPayment In lstPayments
                    'get existing record
                    spSalePayment = dicSalePayment(ptPayment.fldPaymentID).FirstOrDefault

                    If spSalePayment Is Nothing Then 'create new one
                        spSalePayment = New DbPcsSalePayment
                        spSalePayment.fldSaleID = lngSaleID
                        spSalePayment.fldPaymentID = ptPayment.fldPaymentID
                        ' New rows are appended to lstSalePayment, so the single Save call covers
                        ' both new and existing rows.
                        spSalePayment.fldPaymentAmount = If(dicPayments.ContainsKey(ptPayment.fldPaymentID), dicPayments(ptPayment.fldPaymentID), Decimal.Zero)
                        lstSalePayment.Add(spSalePayment)
                    Else 'update existing record
                        spSalePayment.fldPaymentAmount = If(dicPayments.ContainsKey(ptPayment.fldPaymentID), dicPayments(ptPayment.fldPaymentID), Decimal.Zero)
                    End If
                Next

                'save new totals
                DbPcsSalePayment.Save(lstSalePayment, scConnection, stTransaction)

                'calculate total of all payments
                dcAmountTotal = dicPayments.Sum(Function(kvp) kvp.Value)

                'update actual amount received on sale
                Dim slSale As DbPcsSale = DbPcsSale.LoadByID(lngSaleID, scConnection, stTransaction)
                ' The total sums the dictionary, not the saved rows, so an amount keyed to an
                ' inactive payment type counts towards money received even though no row stores
                ' it.
                slSale.fldSaleMoneyReceived = dcAmountTotal
                slSale.Save(scConnection, stTransaction)

                'commit transaction
                stTransaction.Commit()
            Catch ex As Exception
                ' The failure is traced and rethrown without a rollback; the wrapping overloads
                ' roll back the still-uncommitted transaction.
                objTrace.Exception(ex)
                Throw
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Marks a sale finished: the sale time is overwritten with the completion time, the hold is
    ''' cleared and the complete flag is set. It does no payment or stock work.
    ''' </summary>
    Public Shared Sub CompleteSale(ByVal lngSaleID As Long)
        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()
            Dim slSale As DbPcsSale = DbPcsSale.LoadByID(lngSaleID, scConnection)

            'update sale data
            slSale.fldSaleDateTime = DateAndTime.Now
            slSale.fldSaledHold = False
            slSale.fldSaleComplete = True
            slSale.Save(scConnection)

            scConnection.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Same update on the caller's connection; it takes no transaction, so it cannot join one the
    ''' caller has open.
    ''' </summary>
    Public Shared Sub CompleteSale(ByVal lngSaleID As Long, ByVal scConnection As SqlConnection)
        Dim slSale As DbPcsSale = DbPcsSale.LoadByID(lngSaleID, scConnection)

        'update sale data
        slSale.fldSaleDateTime = DateAndTime.Now
        slSale.fldSaledHold = False
        slSale.fldSaleComplete = True
        slSale.Save(scConnection)
    End Sub

    ''' <summary>
    ''' Adds a stock removal for a sale line and, through recursion, for every line below it,
    ''' multiplying quantities down the tree. Example: a parent with quantity 2 and a child with
    ''' quantity 3 and weight 0.5 remove 6 units and 0.5 × 3 × 2 = 3.0 weight; a grandchild with
    ''' quantity 4 under that child gets a multiplier of 6, giving 24. Parent links must form a
    ''' tree, because a cycle would recurse without end.
    ''' </summary>
    Private Shared Sub RemoveSaleRowFromStockRecurse(
        spSaleItem As DbPcsSaleProduct, lstSaleItems As List(Of DbPcsSaleProduct), lstRemove As List(Of DbPcsProduct.ItemStockRemovalEntry), dicBarcodeToProduct As Dictionary(Of String, String), intQuantityMultiplier As Integer
    )
        'Add current item to remove list
        If dicBarcodeToProduct.ContainsKey(spSaleItem.fldSaleProductCode) Then
            ' A line whose barcode is not in the dictionary adds no removal, but its children are
            ' still visited below.
            lstRemove.Add(New DbPcsProduct.ItemStockRemovalEntry(dicBarcodeToProduct(spSaleItem.fldSaleProductCode), spSaleItem.fldSaleProductQuantity * intQuantityMultiplier, (spSaleItem.fldSaleProductWeight * spSaleItem.fldSaleProductQuantity) * intQuantityMultiplier))
        End If

        'iterate through all items identifying any that have EXACTLY the current item as their parent
        For Each spChildItem In lstSaleItems
            ' Children are matched on fldSaleProductID, the line's index within this sale, and the
            ' whole list is scanned for each line visited.
            If spChildItem.ParentSaleProductID.HasValue AndAlso spChildItem.ParentSaleProductID = spSaleItem.fldSaleProductID Then 'If so, recursively repeat procedure for that child's children
                RemoveSaleRowFromStockRecurse(spSaleItem:=spChildItem, lstSaleItems:=lstSaleItems, lstRemove:=lstRemove, dicBarcodeToProduct:=dicBarcodeToProduct, intQuantityMultiplier:=intQuantityMultiplier * spSaleItem.fldSaleProductQuantity)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reduces stock for a completed sale in one of two modes chosen by
    ''' Config.PartialTransactionItemSaleEnabled. Any exception is logged and swallowed, so the
    ''' caller cannot tell whether stock changed, and in partial mode the updates already made are
    ''' not undone because no transaction wraps them.
    ''' </summary>
    Public Shared Sub RemoveItemsFromStock(ByVal lngSaleID As Long, ByVal scConnection As SqlConnection)
        Try
            If Config.PartialTransactionItemSaleEnabled Then
                ' In this mode the barcode to product code map comes from the database rather than
                ' from the cache.
                Dim lstSaleProducts As List(Of DbPcsSaleProduct) = DbPcsSaleProduct.LoadBySaleID(lngSaleID, scConnection)
                Dim lstProducts As List(Of Product) = Cache.Products
                Dim repository As Dictionary(Of String, String) = DbPcsProduct.GetBarcodeToProductCodeDictionary(scConnection)

                For Each spCurrent In lstSaleProducts
                    'get product
                    Dim pcProduct As Product = lstProducts.Where(Function(p) p.ProductCode = spCurrent.ProductPLU).FirstOrDefault
                    If pcProduct Is Nothing Then
                        pcProduct = lstProducts.Where(Function(p) p.Barcode = spCurrent.fldSaleProductCode).FirstOrDefault
                    End If

                    ' The partial path applies only to weight-based products whose line barcode
                    ' ends in "03" or "13"; Or evaluates both EndsWith calls, so
                    ' fldSaleProductCode must not be Nothing. Every other line, child lines
                    ' included, takes the quantity path without parent multipliers.
                    If pcProduct IsNot Nothing AndAlso (spCurrent.fldSaleProductCode.EndsWith("03") Or spCurrent.fldSaleProductCode.EndsWith("13")) AndAlso pcProduct.WeightBased Then 'full weight partial transaction sale
                        ' The line's weight is drawn from stock transactions, and the count of
                        ' transactions it empties becomes the item count: emptying 2 removes 2
                        ' items and 2 × the line weight.
                        Dim intExpidedItems As Integer = RemovePartialItemTransaction(scConnection, pcProduct.ProductCode, spCurrent.fldSaleProductWeight)
                        If repository.ContainsKey(spCurrent.fldSaleProductCode) Then
                            DbPcsProduct.RemoveItemFromStockByProductCode(repository(spCurrent.fldSaleProductCode), intExpidedItems, spCurrent.fldSaleProductWeight * intExpidedItems, scConnection)
                        End If


                    ElseIf repository.ContainsKey(spCurrent.fldSaleProductCode) Then 'normal quantity based remove from stock
                        DbPcsProduct.RemoveItemFromStockByProductCode(repository(spCurrent.fldSaleProductCode), spCurrent.fldSaleProductQuantity, spCurrent.fldSaleProductWeight * spCurrent.fldSaleProductQuantity, scConnection)
                    End If
                Next

            Else
                Dim lstSaleProducts As List(Of DbPcsSaleProduct) = DbPcsSaleProduct.LoadBySaleID(lngSaleID, scConnection)
                Dim repository As New Dictionary(Of String, String)

                'Populate product lookup by BARCODE (e.g. scanned barcode => product ID)
                For Each pcCurrent As Product In Cache.Products
                    ' When several cached products share a barcode, the first wins; the check also
                    ' stops Add from throwing on a duplicate key.
                    If Not repository.ContainsKey(pcCurrent.Barcode) Then
                        repository.Add(pcCurrent.Barcode, pcCurrent.ProductCode)
                    End If
                Next

                'Assemble complete list of items being 'sold'
                Dim lstRemove As New List(Of DbPcsProduct.ItemStockRemovalEntry)

                'Recursively reduce stock by each sold item
                For Each spCurrent In lstSaleProducts
                    ' Only lines without a parent start a recursion, and children are reached
                    ' through their parents, so each line is counted once with its full
                    ' multiplier.
                    If Not spCurrent.ParentSaleProductID.HasValue Then
                        RemoveSaleRowFromStockRecurse(spCurrent, lstSaleProducts, lstRemove, repository, 1)
                    End If
                Next

                'Reduce stock all together in one single operation (stops silly balance corrections at the end of the day => also faster due to less database operations)
                DbPcsProduct.RemoveItemsFromStock(lstRemove, scConnection)
            End If
        Catch ex As Exception
            Log.LogError("Error removing products from stock", ex)

        End Try
    End Sub

    ''' <summary>
    ''' Draws a weight from the product's stock transactions one at a time, deducts up to the
    ''' remaining weight from each and saves it, and counts the transactions left below 0.001.
    ''' Example: 2.5 taken from transactions of 1.0 each empties two and leaves the third at 0.5,
    ''' returning 2. Each save is separate, with no transaction.
    ''' </summary>
    Private Shared Function RemovePartialItemTransaction(ByVal scConnection As SqlConnection, ByVal strProductCode As String, ByVal decWeight As Decimal) As Integer
        Dim ptStockTransaction As DbPcsTransaction
        Dim decWeightToDeduct As Decimal

        Dim intExpiredItemCount As Integer

        ' The 0.0005 tolerance ends the loop once the remaining weight is effectively zero despite
        ' decimal leftovers; the loop also stops when no transaction is returned.
        Do Until decWeight <= 0.0005
            'find any transactions
            ptStockTransaction = DbPcsTransaction.GetStockTransaction(strProductCode, scConnection)

            'if no item escape
            If ptStockTransaction Is Nothing Then Exit Do

            'decrease transaction weight (either whole or part weight of transaction)
            decWeightToDeduct = Math.Max(Math.Min(decWeight, ptStockTransaction.fldTransactionNetWeight), 0)

            ' Math.Max with 0 stops a negative transaction weight from making the deduction
            ' negative and so raising the weight still to remove.
            ptStockTransaction.fldTransactionNetWeight -= decWeightToDeduct
            ptStockTransaction.Save(scConnection)

            'deduct weight removed from overal remove list
            decWeight -= decWeightToDeduct

            ' A transaction that is only partly consumed stays in stock and is not counted.
            If ptStockTransaction.fldTransactionNetWeight < 0.001 Then 'if empty then remove
                intExpiredItemCount += 1
            End If
        Loop

        'return amounts removed
        Return intExpiredItemCount
    End Function

    ''' <summary>
    ''' Opens a connection for the other overload and closes it afterwards.
    ''' </summary>
    Public Shared Sub MarkItemsAsSoldAndReduceStock(ByVal lngSaleID As Long)
        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()
            MarkItemsAsSoldAndReduceStock(lngSaleID, scConnection)
            scConnection.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Builds one SaleRequest per sale line, from its PLU, scanned barcode, quantity and weight,
    ''' and passes all of them to TransactionLogic.SellItemsAndReduceStock in a single call. The
    ''' lines are loaded without stTransaction, while the sell call receives it.
    ''' </summary>
    Public Shared Sub MarkItemsAsSoldAndReduceStock(ByVal lngSaleID As Long, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
        Dim lstRequests As New List(Of TransactionLogic.SaleRequest)
        ' The shift comes from the global g_lngShiftID, not from a parameter; sale 1201 on shift
        ' 45 at terminal TILL1 gives "POS:1201,45,TILL1".
        Dim strReference As String = "POS:" & lngSaleID & "," & g_lngShiftID & "," & Settings.TerminalName

        For Each spProduct In DbPcsSaleProduct.LoadBySaleID(lngSaleID, scConnection)
            lstRequests.Add(TransactionLogic.SaleRequest.FromBarcode(spProduct.ProductPLU, spProduct.ScannedBarcode, spProduct.fldSaleProductQuantity, spProduct.fldSaleProductWeight, g_intOperatorCode, strReference))
        Next

        TransactionLogic.SellItemsAndReduceStock(lstRequests, scConnection, stTransaction)
    End Sub

    ''' <summary>
    ''' Runs the cancellation in one transaction that commits only after every delete succeeds; an
    ''' exception skips Commit, and disposal rolls back.
    ''' </summary>
    Public Shared Sub CancelSale(ByVal lngSaleID As Long)
        Using objTrace As New modPerformance.TraceObject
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
    ''' Deletes the sale's lines, payment totals and demographics before the sale row, so no row
    ''' that refers to the sale is left when it is removed. Payment transactions written by
    ''' ReceivePayment are not deleted here.
    ''' </summary>
    Public Shared Sub CancelSale(ByVal lngSaleID As Long, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
        'cancel sale
        DbPcsSaleProduct.Delete(DbPcsSaleProduct.LoadBySaleID(lngSaleID, scConnection, stTransaction), scConnection, stTransaction)
        DbPcsSalePayment.Delete(DbPcsSalePayment.LoadAllBySaleID(lngSaleID, scConnection, stTransaction), scConnection, stTransaction)
        DbPcsSaleDemographic.Delete(DbPcsSaleDemographic.LoadAllBySaleID(lngSaleID, scConnection, stTransaction), scConnection, stTransaction)
        DbPcsSale.LoadByID(lngSaleID, scConnection, stTransaction).Delete(scConnection, stTransaction)
    End Sub

    ''' <summary>
    ''' Holds a sale by setting the hold flag and comment; shift, terminal, operator and lines are
    ''' left unchanged.
    ''' </summary>
    Public Shared Sub SuspendSale(ByVal lngSaleID As Long, ByVal strComment As String)
        Using objTrace As New modPerformance.TraceObject

            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                'load existing data
                Dim slSale As DbPcsSale = DbPcsSale.LoadByID(lngSaleID, scConnection)

                'update sale data
                slSale.fldSaledHold = True
                slSale.fldSaleHoldComment = strComment
                slSale.Save(scConnection)

                scConnection.Close()
            End Using
        End Using
    End Sub


    ''' <summary>
    ''' Clears the hold and moves the sale to the given shift, this terminal and the current
    ''' operator, so a sale held on another terminal or shift continues here; the hold comment is
    ''' kept.
    ''' </summary>
    Public Shared Sub ResumeSale(ByVal lngShiftID As Long, ByVal lngSaleID As Long)
        Using objTrace As New modPerformance.TraceObject
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                'load existing data
                Dim slSale As DbPcsSale = DbPcsSale.LoadByID(lngSaleID, scConnection)

                'update sale data
                slSale.fldSaledHold = False

                'update shift id and computer for current terminal
                slSale.fldSalesShiftID = lngShiftID
                slSale.fldSaleComputerName = Settings.TerminalName
                slSale.fldOperatorCode = g_intOperatorCode
                slSale.Save(scConnection)

                scConnection.Close()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Prints a sale receipt on the first printer, a serial receipt when
    ''' Settings.SerialReceiptEnabled is set, and a second copy according to
    ''' Config.SecondReceiptPrintMode. Errors are traced and not rethrown, so a printer fault does
    ''' not stop the sale flow, but outputs after the failing one are skipped.
    ''' </summary>
    Public Shared Sub PrintReceipt(ByVal lngSaleID As Long, ByVal wwWindow As System.Windows.Forms.IWin32Window, Optional ByVal blnReprint As Boolean = False, Optional lavVoucher As LoyaltyAppVoucher = Nothing, Optional decGiftCardValueRemaining As Decimal? = Nothing)
        Using objTrace As New modPerformance.TraceObject
            'print receipt
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                Try
                    Dim slSale As Sale = Sale.Load(lngSaleID, scConnection, Nothing)
                    ' The gift card balance travels as a flag plus a value, and GetValueOrDefault
                    ' gives 0 when no balance was passed.
                    Dim srdReceiptData As New SaleReceiptData(scConnection, slSale, "Sale Receipt", decGiftCardValueRemaining.HasValue, decGiftCardValueRemaining.GetValueOrDefault)
                    PosHardware.ReceiptPrint1(ReceiptProcessor.Process(srdReceiptData, scConnection, "Sale Receipt", PosHardware.PrinterWidthChars1, Config.WeightDecimalPlaces, blnReprint), lavVoucher, wwWindow)
                    If Settings.SerialReceiptEnabled Then
                        Dim srdSerialReceiptData As New SaleReceiptData(scConnection, slSale, "Serial Receipt", decGiftCardValueRemaining.HasValue, decGiftCardValueRemaining.GetValueOrDefault)
                        PosHardware.SerialReceiptPrint(ReceiptProcessor.Process(srdSerialReceiptData, scConnection, "Serial Receipt", Settings.SerialReceiptWidth, Config.WeightDecimalPlaces, blnReprint))
                    End If
                    If PosHardware.ReceiptPrinter2Available Then
                        Dim blnPrintReceipt As Boolean = False
                        ' Always prints, Ask shows a Yes/No prompt with Yes as the default button,
                        ' and Never leaves the flag False.
                        Select Case Config.SecondReceiptPrintMode
                            Case SecondReceiptPrintModeEnum.Always
                                blnPrintReceipt = True
                            Case SecondReceiptPrintModeEnum.Ask
                                If MessageBox.Show(g_objDisplayManager.PrimaryForm, "Print receipt on second printer?", "Print Receipt", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.Yes Then
                                    blnPrintReceipt = True
                                End If
                            Case SecondReceiptPrintModeEnum.Never
                        End Select
                        ' The first receipt's data is reused but rendered again at the second
                        ' printer's width.
                        If blnPrintReceipt Then PosHardware.ReceiptPrint2(ReceiptProcessor.Process(srdReceiptData, scConnection, "Sale Receipt", PosHardware.PrinterWidthChars2, Config.WeightDecimalPlaces, blnReprint), lavVoucher, wwWindow)
                    End If
                Catch ex As Exception
                    objTrace.Exception(ex)
                Finally
                    scConnection.Close()
                End Try
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Renders the "Sale Receipt" layout as text, builds an XML document with customer, sale and
    ''' config elements, runs the configured email template on it, and queues a message to strEmail
    ''' with the receipt text and any voucher image attached. It returns quietly when the template
    ''' name is blank or the template, template processor or layout cannot be loaded, and errors are
    ''' traced, not rethrown.
    ''' </summary>
    Public Shared Sub EmailReceipt(ByVal lngSaleID As Long, ByVal strEmail As String, Optional ByVal blnReprint As Boolean = False, Optional lavVoucher As LoyaltyAppVoucher = Nothing, Optional decGiftCardValueRemaining As Decimal? = Nothing)
        Dim dpeTemplate As DbPcsEmailTemplate
        Dim tplProcessor As Valtatia.EmailTemplate.TemplateProcessor
        Dim dpeOrigReceipt As DbPcsPosReceipt
        Dim dpeOrigOptions As List(Of DbPcsPosReceiptOption)
        Dim slSale As Sale
        Dim dpeCustomer As DbPcsCustomer
        Dim dicConfig As ReceiptDataDictionary
        Dim lstMessageBody As List(Of String)
        Dim strMessageBody As String
        Dim ndReceiptMessage As Byte() = Nothing
        If String.IsNullOrWhiteSpace(Config.EmailReceiptTemplateName) Then
            Return
        End If
        Using tmTrace As New modPerformance.TraceObject
            Try
                Using conn As New SqlConnection(g_strConnectionString)
                    conn.Open()
                    Try
                        dpeTemplate = DbPcsEmailTemplate.LoadByName(Config.EmailReceiptTemplateName, conn)
                        ' These early Returns leave through the Finally and the Using blocks, so
                        ' the connection and trace are still closed.
                        If dpeTemplate Is Nothing Then Return
                        tplProcessor = Valtatia.EmailTemplate.TemplateProcessor.FromString(dpeTemplate.EmailTemplateXslt)
                        If tplProcessor Is Nothing Then Return
                        dpeOrigReceipt = DbPcsPosReceipt.LoadByID("Sale Receipt", conn)
                        If dpeOrigReceipt Is Nothing Then Return
                        dpeOrigOptions = DbPcsPosReceiptOption.LoadByReceiptName("Sale Receipt", conn)
                        slSale = Sale.Load(lngSaleID, conn)
                        dpeCustomer = DbPcsCustomer.LoadByID(slSale.CustomerID, conn)
                        dicConfig = ReceiptProcessor.GetConfigDictionary(conn)
                        Dim rddSaleData =
                            New SaleReceiptData(conn, slSale, dpeOrigOptions, dicConfig, decGiftCardValueRemaining.HasValue, decGiftCardValueRemaining.GetValueOrDefault)
                        ' Rendering at the first printer's width gives the emailed text the same
                        ' line layout as the printed receipt.
                        lstMessageBody = ReceiptProcessor.Process(rddSaleData, dpeOrigReceipt, PosHardware.PrinterWidthChars1, Config.WeightDecimalPlaces, blnReprint)

                        strMessageBody = String.Join(vbCrLf, lstMessageBody)
                        ' The joined lines go through StripReceiptTags before they become the text
                        ' attachment.
                        strMessageBody = ReceiptProcessor.StripReceiptTags(strMessageBody)

                        If lavVoucher IsNot Nothing Then
                            ' The voucher is rendered with 512 as its argument and saved as PNG
                            ' into a memory stream; the bitmap and stream are disposed at once,
                            ' and only the byte array is kept.
                            Using bmpVoucher = lavVoucher.RenderReceptBitmap(512)
                                Using vchImageMemoryStream As New IO.MemoryStream()
                                    bmpVoucher.Save(vchImageMemoryStream, Imaging.ImageFormat.Png)
                                    ndReceiptMessage = vchImageMemoryStream.ToArray()
                                End Using

                            End Using
                        End If
                    Finally
                        conn.Close()
                    End Try
                End Using

                ' The XML is built after the connection closes, from objects already loaded, so no
                ' database access happens during templating.
                Dim xmlEmail As New Xml.Linq.XDocument(
                    New Xml.Linq.XDeclaration("1.0", "UTF-8", "yes"),
                    New Xml.Linq.XElement("Email",
                                          ToXElement(dpeCustomer, "Customer"),
                                          slSale.SerializeToXml("Sale"),
                                          ToXElement(dicConfig, "Config")
                    )
                )

                tplProcessor.Process(xmlEmail)
                ' Mail is queued only when the receipt text is non-empty, so the inner test below
                ' always passes.
                If Not String.IsNullOrEmpty(strMessageBody) Then
                    Dim mmEmail = tplProcessor.AsMailMessage(Config.EmailReceiptFrom, strEmail, Nothing, Nothing)
                    If Not String.IsNullOrEmpty(strMessageBody) Then
                        ' The receipt is attached as UTF-8 plain text named after the sale, for
                        ' example "Receipt 1201.txt".
                        mmEmail.Attachments.Add(New Net.Mail.Attachment(New IO.MemoryStream(Text.Encoding.UTF8.GetBytes(strMessageBody)), New Net.Mime.ContentType("text/plain; charset=utf-8") With {.Name = $"Receipt {lngSaleID}.txt"}))
                    End If
                    If ndReceiptMessage IsNot Nothing Then
                        mmEmail.Attachments.Add(New Net.Mail.Attachment(New IO.MemoryStream(ndReceiptMessage), $"Loyaltyapp Voucher {lngSaleID}.png", "image/png"))
                    End If
                    ' The message is queued, not sent here, so delivery failures surface in
                    ' EmailManager and not in this method.
                    EmailManager.QueueEmailForSend(mmEmail)
                End If
            Catch ex As Exception
                tmTrace.Exception(ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Prints a sale as a quote using Config.QuoteReceiptFormatName, or "Sale Receipt" when that
    ''' setting is empty; no gift card balance is shown, and errors are traced, not rethrown.
    ''' </summary>
    Public Shared Sub PrintQuote(ByVal lngSaleID As Long, ByVal wwWindow As System.Windows.Forms.IWin32Window)
        'get the quote format name
        Dim strQuoteFormatName As String = Config.QuoteReceiptFormatName
        If String.IsNullOrEmpty(strQuoteFormatName) Then strQuoteFormatName = "Sale Receipt"

        Using objTrace As New modPerformance.TraceObject
            'print receipt
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                Try
                    Dim slSale As Sale = Sale.Load(lngSaleID, scConnection, Nothing)
                    Dim srdReceiptData As New SaleReceiptData(scConnection, slSale, strQuoteFormatName, False, 0)
                    PosHardware.ReceiptPrint1(ReceiptProcessor.Process(srdReceiptData, scConnection, strQuoteFormatName, PosHardware.PrinterWidthChars1, Config.WeightDecimalPlaces), Nothing, wwWindow)

                Catch ex As Exception
                    objTrace.Exception(ex)
                Finally
                    scConnection.Close()
                End Try
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Prints a transfer docket in Config.TransferDocketFormatName, with no fallback name and no
    ''' Try block, so errors propagate to the caller.
    ''' </summary>
    Public Shared Sub PrintSaleTransfer(ByVal lngSaleID As Long, ByVal wwWindow As System.Windows.Forms.IWin32Window)
        Using objTrace As New modPerformance.TraceObject
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                Dim slSale As Sale = Sale.Load(lngSaleID, scConnection, Nothing)
                Dim srdReceiptData As New SaleReceiptData(scConnection, slSale, Config.TransferDocketFormatName, False, 0)
                PosHardware.ReceiptPrint1(ReceiptProcessor.Process(srdReceiptData, scConnection, Config.TransferDocketFormatName, PosHardware.PrinterWidthChars1, Config.WeightDecimalPlaces), Nothing, wwWindow)

                scConnection.Close()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Prints a pick slip on the caller's connection with Config.ReceiptLayoutPickSlip, or "Pick
    ''' Slip" when that setting is empty; errors are traced and not rethrown.
    ''' </summary>
    Public Shared Sub PrintPickingSlip(ByVal scConnection As SqlConnection, ByVal psopPick As DbPcsPosShopifyOrderPick, ByVal lstItems As List(Of DbPcsPosShopifyOrderPickItem), ByVal wwWindow As System.Windows.Forms.IWin32Window)
        Dim strPickSlipReceiptName As String = Config.ReceiptLayoutPickSlip
        If String.IsNullOrEmpty(strPickSlipReceiptName) Then strPickSlipReceiptName = "Pick Slip"
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim rdData As New PickSlipReceiptData(scConnection, psopPick, lstItems)
                PosHardware.ReceiptPrint1(ReceiptProcessor.Process(rdData, scConnection, strPickSlipReceiptName, PosHardware.PrinterWidthChars1, Config.WeightDecimalPlaces), Nothing, wwWindow)
            Catch ex As Exception
                objTrace.Exception(ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Returns the cash the till should hold now for a shift, optionally including the opening
    ''' float, and returns 0 when the shift ID is 0 or less or when no payment ID is found for
    ''' "CASH".
    ''' </summary>
    Public Shared Function GetCurrentTillLevel(ByVal lngShiftID As Long, ByVal blnIncludeFloat As Boolean) As Decimal
        Using objTrace As New modPerformance.TraceObject
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()

                'Get cash id
                Dim decOpenFloat As Decimal
                Dim decSafeDrops As Decimal
                Dim decChangeGiven As Decimal
                Dim decCashPayments As Decimal
                Dim decTenderedChange As Decimal
                Dim decTillLevel As Decimal
                ' The cash payment type is found by its name; a result of 0 or less skips every
                ' total.
                Dim lngCashPaymentID As Long = DbPcsPayment.GetPaymentID("CASH", scConnection)
                If lngShiftID > 0 AndAlso lngCashPaymentID > 0 Then
                    decOpenFloat = DbPcsSalesShiftPayment.GetShiftPaymentFloatOpen(lngShiftID, lngCashPaymentID, scConnection)
                    decSafeDrops = DbPcsPosSafeDrop.GetShiftSafeDropTotal(lngShiftID, scConnection)
                    decChangeGiven = DbPcsPosCashAdjustment.GetShiftCashAdjustmentTotal(lngShiftID, scConnection)
                    decCashPayments = DbPcsPosPaymentsTransaction.GetShiftTotalByType(lngShiftID, lngCashPaymentID, scConnection)
                    decTenderedChange = DbPcsPosPaymentsTransaction.GetShiftTotal2(lngShiftID, scConnection)

                    If blnIncludeFloat Then
                        ' Example: a float of 200, 500 cash payments, a GetShiftTotal2 figure of
                        ' 80, 300 in safe drops and 20 in adjustments give 300, or 100 when the
                        ' float is left out.
                        decTillLevel = decOpenFloat + decCashPayments - decTenderedChange - decSafeDrops - decChangeGiven
                    Else
                        decTillLevel = decCashPayments - decTenderedChange - decSafeDrops - decChangeGiven
                    End If
                Else
                    decTillLevel = 0
                End If

                scConnection.Close()

                Return decTillLevel
            End Using
        End Using
    End Function

    ''' <summary>
    ''' loads a sale and returns the datatable for the sale.
    ''' </summary>
    Public Shared Function LoadSale(lngSaleID As Long) As dsSaleEntry.dtSaleLinesDataTable
        ' Opens a connection for the other overload and returns its table unchanged.
        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()

            LoadSale = LoadSale(lngSaleID, scConnection)

            scConnection.Close()
        End Using
    End Function

    ''' <summary>
    ''' Turns a sale's stored items into dtSaleLines rows, re-deriving per-item and per-line prices
    ''' through a Pricing object set with Config.TaxRate. Items with no PLU and a barcode unknown to
    ''' the cache are skipped. fldSaleProductCostPrice, fldSaleProductWeightBased,
    ''' fldSaleProductPriceOrg and fldSaleProductPricePerUnit must have values, because .Value on an
    ''' empty Nullable throws InvalidOperationException.
    ''' </summary>
    Public Shared Function LoadSale(lngSaleID As Long, scConnection As SqlConnection) As dsSaleEntry.dtSaleLinesDataTable
        Dim dtSaleLines As New dsSaleEntry.dtSaleLinesDataTable

        Dim drwSaleLine As dsSaleEntry.dtSaleLinesRow

        'prepare pricing
        Dim blnTax As Boolean
        Dim decCostPrice As Decimal

        Dim pPricing As New Pricing(Config.TaxRate)
        Dim productCode As String

        'Load pos item sale details
        Dim lstPosSaleItems As List(Of DbCustSaleItem) = DbCustSaleItem.LoadBySaleID(lngSaleID, scConnection)
        For Each itmCurrent In lstPosSaleItems
            'check if we have been manually toggle the tax on/off
            If itmCurrent.Taxable.HasValue Then
                blnTax = itmCurrent.Taxable.Value
            Else
                ' Without a stored flag, the item counts as taxable when its stored tax is
                ' non-zero, so a tax of 0.00 makes it untaxed.
                blnTax = (itmCurrent.fldProductTax <> 0)
            End If
            ' The product code comes from the PLU when present, otherwise from the cached barcode
            ' map.
            If String.IsNullOrEmpty(itmCurrent.ProductPLU) Then
                If Not Cache.BarcodeToProductCode.ContainsKey(itmCurrent.fldSaleProductCode) Then
                    Continue For
                Else
                    productCode = Cache.BarcodeToProductCode(itmCurrent.fldSaleProductCode)
                End If
            Else
                productCode = itmCurrent.ProductPLU
            End If
            'update pricing for current item
            decCostPrice = itmCurrent.fldSaleProductCostPrice.Value
            ' Pricing receives the magnitude of the quantity, so a negative return line is priced
            ' like a sale while the row's Quantity keeps its sign.
            pPricing.UpdateProductDetails(Math.Abs(itmCurrent.fldSaleProductQuantity), itmCurrent.fldSaleProductWeight, itmCurrent.fldSaleProductWeightBased.Value, blnTax)
            ' The Orig columns below are read while Pricing still holds the original price, and
            ' the current per-unit price is applied only afterwards, so the row keeps both.
            pPricing.PricePerItemExTax = itmCurrent.fldSaleProductPriceOrg.Value

            'create new sale line
            drwSaleLine = dtSaleLines.NewdtSaleLinesRow

            drwSaleLine.SaleID = itmCurrent.fldSaleID
            drwSaleLine.Index = itmCurrent.fldSaleProductID
            drwSaleLine.Barcode = itmCurrent.fldSaleProductCode
            drwSaleLine.Description = itmCurrent.fldSaleProductDescription
            drwSaleLine.Quantity = itmCurrent.fldSaleProductQuantity
            drwSaleLine.Weight = pPricing.Weight
            drwSaleLine.CostPrice = decCostPrice
            drwSaleLine.OrigPricePerItem = pPricing.PricePerItemExTax
            drwSaleLine.OrigTaxPerItem = pPricing.TaxPerItem
            drwSaleLine.WeightBased = pPricing.WeightBased
            drwSaleLine.Taxable = pPricing.Taxable
            drwSaleLine.ProductCode = productCode
            ' From here on, the current per-unit price including tax drives the PricePerItem and
            ' TaxPerItem columns.
            pPricing.PricePerUnitIncTax = itmCurrent.fldSaleProductPricePerUnit.Value
            drwSaleLine.PricePerItem = pPricing.PricePerItemExTax
            drwSaleLine.TaxPerItem = pPricing.TaxPerItem

            drwSaleLine.PricePerUnitIncTax = pPricing.PricePerUnitIncTax
            ' Line totals use the lower of the price-break and normal per-unit prices: with a
            ' normal 10.00 and a break of 8.00 they use 8.00, and with a break of 12.00 they use
            ' 10.00; PricePerUnitIncTax was already stored from the normal price.
            If itmCurrent.PriceBreakPricePerUnitIncTax.HasValue AndAlso itmCurrent.PriceBreakPricePerUnitIncTax.Value < itmCurrent.fldSaleProductPricePerUnit.Value Then
                pPricing.PricePerUnitIncTax = itmCurrent.PriceBreakPricePerUnitIncTax.Value
            Else
                pPricing.PricePerUnitIncTax = itmCurrent.fldSaleProductPricePerUnit.Value
            End If


            drwSaleLine.PriceTotal = pPricing.PricePerLineExTax
            drwSaleLine.TaxTotal = pPricing.TaxPerLine
            drwSaleLine.GrandTotal = pPricing.PricePerLineIncTax

            drwSaleLine.ManualWeight = itmCurrent.fldSaleProductManualWeight.GetValueOrDefault
            drwSaleLine.ManualPrice = itmCurrent.fldSaleProductManualPrice
            If Not String.IsNullOrEmpty(itmCurrent.ScannedBarcode) Then
                drwSaleLine.ScannedBarcode = itmCurrent.ScannedBarcode
            End If
            drwSaleLine.IsWeightCalculated = itmCurrent.IsWeightCalculated.GetValueOrDefault

            If itmCurrent.GiftCardID.HasValue Then
                drwSaleLine.MetaGiftCardID = itmCurrent.GiftCardID.Value
            End If
            If Not String.IsNullOrEmpty(itmCurrent.GiftCardCode) Then
                drwSaleLine.MetaGiftCardCode = itmCurrent.GiftCardCode
            End If

            drwSaleLine.IsWeightCalculated = itmCurrent.IsWeightCalculated.GetValueOrDefault

            If itmCurrent.ParentSaleProductID.HasValue Then
                drwSaleLine.ParentIndex = itmCurrent.ParentSaleProductID.Value
            End If
            If itmCurrent.PosKitItemID.HasValue Then
                drwSaleLine.PosKitItemID = itmCurrent.PosKitItemID.Value
            End If
            If itmCurrent.PosKitID.HasValue Then
                drwSaleLine.PosKitID = itmCurrent.PosKitID.Value
            End If

            If Not String.IsNullOrEmpty(itmCurrent.Notes) Then
                drwSaleLine.Notes = itmCurrent.Notes
            End If

            If itmCurrent.IsSpecial.HasValue Then
                drwSaleLine.IsSpecial = itmCurrent.IsSpecial.Value
            End If
            ' When no price-break value is stored, the columns fall back to the Pricing values
            ' that the previous step set.
            drwSaleLine.PriceBreakPricePerUnitIncTax = If(itmCurrent.PriceBreakPricePerUnitIncTax, pPricing.PricePerUnitIncTax)
            drwSaleLine.PriceBreakTaxPerItem = If(itmCurrent.PriceBreakTaxPerItem, pPricing.TaxPerItem)
            drwSaleLine.Printed = itmCurrent.Printed.GetValueOrDefault
            drwSaleLine.IsPriceBreak = itmCurrent.IsPriceBreak.GetValueOrDefault
            If itmCurrent.PosProductOptionID.HasValue Then drwSaleLine.ProductOptionID = itmCurrent.PosProductOptionID.Value
            drwSaleLine.IsSurchargeRow = itmCurrent.IsSurchargeRow.GetValueOrDefault
            drwSaleLine.IsDiscountable = itmCurrent.IsDiscountable.GetValueOrDefault

            dtSaleLines.AdddtSaleLinesRow(drwSaleLine)
        Next

        Return dtSaleLines
    End Function

    ''' <summary>
    ''' Loads every public holiday on each call and compares only the date part with today's local
    ''' date, so any time of day on a holiday returns True.
    ''' </summary>
    Public Shared Function IsPublicHoliday() As Boolean
        Dim dteTodayDate As Date = Now.Date

        'get today
        Dim lstCalendar As List(Of DbPcsCalendar)
        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()

            lstCalendar = DbPcsCalendar.LoadAllPublicHolidays(scConnection)

            scConnection.Close()
        End Using

        For Each calCurrent In lstCalendar
            If calCurrent.CalendarDate.Date = dteTodayDate Then Return True
        Next

        Return False
    End Function

    ''' <summary>
    ''' Prints quantity labels: when ingredients text is present, the nutrition label set is used,
    ''' and each configured label file is printed intLabelCount times; with no files configured, the
    ''' built-in named template is used. VB's = treats Nothing as "", so a missing ingredients text
    ''' picks the plain set.
    ''' </summary>
    Public Shared Sub PrintLabelQuantity(ByVal pProduct As Product, ByVal decPriceUnitEx As Decimal, ByVal decPriceUnitInc As Decimal, ByVal dPackedOn As Date, ByVal dExpiry As Date, ByVal intLabelCount As Integer)
        Dim lpModel As New LabelDataQuantity(pProduct, decPriceUnitEx, decPriceUnitInc, dPackedOn, dExpiry)
        If pProduct.NutritionIngredients = "" Then
            If Settings.LabelPrintingQuantityLabelList.Count > 0 Then
                For Each strLabelPath As String In Settings.LabelPrintingQuantityLabelList
                    g_lpLabelPrinter.PrintLabelFileModel(strLabelPath, lpModel, Settings.LabelPrintingPrinter, intLabelCount)
                Next
            Else
                g_lpLabelPrinter.PrintLabelNameModel("ProductLabelQuantity", lpModel, Settings.LabelPrintingPrinter, intLabelCount)
            End If
        Else
            If Settings.LabelPrintingQuantityLabelNIList.Count > 0 Then
                For Each strLabelPath As String In Settings.LabelPrintingQuantityLabelNIList
                    g_lpLabelPrinter.PrintLabelFileModel(strLabelPath, lpModel, Settings.LabelPrintingPrinter, intLabelCount)
                Next
            Else
                g_lpLabelPrinter.PrintLabelNameModel("ProductLabelQuantityNI", lpModel, Settings.LabelPrintingPrinter, intLabelCount)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same selection as PrintLabelQuantity, but with weight, unit and total prices in the model
    ''' and no copy count passed to the printer.
    ''' </summary>
    Public Shared Sub PrintLabelWeight(ByVal pProduct As Product, ByVal decWeight As Decimal, ByVal decPriceUnitEx As Decimal, ByVal decPriceUnitInc As Decimal, ByVal decPriceTotalIncTax As Decimal, ByVal dPackedOn As Date, ByVal dExpiry As Date)
        Dim lpModel As New LabelDataWeight(pProduct, decWeight, decPriceUnitEx, decPriceUnitInc, decPriceTotalIncTax, dPackedOn, dExpiry)
        If pProduct.NutritionIngredients = "" Then
            If Settings.LabelPrintingWeightLabelList.Count > 0 Then
                For Each strLabelPath As String In Settings.LabelPrintingWeightLabelList
                    g_lpLabelPrinter.PrintLabelFileModel(strLabelPath, lpModel, Settings.LabelPrintingPrinter)
                Next
            Else
                g_lpLabelPrinter.PrintLabelNameModel("ProductLabelWeight", lpModel, Settings.LabelPrintingPrinter)
            End If
        Else
            If Settings.LabelPrintingWeightLabelNIList.Count > 0 Then
                For Each strLabelPath As String In Settings.LabelPrintingWeightLabelNIList
                    g_lpLabelPrinter.PrintLabelFileModel(strLabelPath, lpModel, Settings.LabelPrintingPrinter)
                Next
            Else
                g_lpLabelPrinter.PrintLabelNameModel("ProductLabelWeightNI", lpModel, Settings.LabelPrintingPrinter)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Read-only label model whose properties are filled through their backing fields in the
    ''' constructor, with every number already formatted as text for the label templates. Per-100 g
    ''' values divide by the serving size over 100: a 40 g serving with 600 kJ gives 1500, and a
    ''' zero serving size gives "0" instead of dividing by zero.
    ''' </summary>
    Private Class LabelDataQuantity
        Public ReadOnly Property Product As String
        Public ReadOnly Property EAN As String
        Public ReadOnly Property PLU As String
        Public ReadOnly Property CustCode As String
        Public ReadOnly Property Expiry As String
        Public ReadOnly Property PriceExGST As String
        Public ReadOnly Property PriceTotal As String
        Public ReadOnly Property NutritionServesPerPack As String
        Public ReadOnly Property NutritionServingSizeGrams As String
        Public ReadOnly Property NutritionEnergyKJ As String
        Public ReadOnly Property NutritionProteinGrams As String
        Public ReadOnly Property NutritionFatTotalGrams As String
        Public ReadOnly Property NutritionFatSaturatedGrams As String
        Public ReadOnly Property NutritionCarbsTotalGrams As String
        Public ReadOnly Property NutritionCarbsSugarGrams As String
        Public ReadOnly Property NutritionSodiumGrams As String
        Public ReadOnly Property NutritionPotassium As String
        Public ReadOnly Property NutritionEnergyKJPer100Grams As String
        Public ReadOnly Property NutritionProteinGramsPer100Grams As String
        Public ReadOnly Property NutritionFatTotalGramsPer100Grams As String
        Public ReadOnly Property NutritionFatSaturatedGramsPer100Grams As String
        Public ReadOnly Property NutritionCarbsTotalGramsPer100Grams As String
        Public ReadOnly Property NutritionCarbsSugarGramsPer100Grams As String
        Public ReadOnly Property NutritionSodiumGramsPer100Grams As String
        Public ReadOnly Property NutritionPotassiumPer100Grams As String
        Public ReadOnly Property NutritionIngredients As String
        Public ReadOnly Property NutritionAllergens As String
        Public ReadOnly Property CoOLLogoRequired As Boolean
        Public ReadOnly Property CoOLPercentage As String
        Public ReadOnly Property CoOLDescription As String
        Public ReadOnly Property CoOLImageBase64 As String
        Public ReadOnly Property PackedOn As String
        Public ReadOnly Property ProductFixWeight As String
        Public ReadOnly Property UseExpiry As String
        Public Sub New(ByVal pProduct As Product, ByVal decPriceUnitEx As Decimal, ByVal decPriceUnitInc As Decimal, ByVal dPackedOn As Date, ByVal dExpiry As Date)
            _Product = pProduct.Description
            ' The barcode is left-padded with zeros to 12 characters, so "12345" becomes
            ' "000000012345"; longer barcodes are not truncated.
            _EAN = pProduct.Barcode.PadLeft(12, CChar("0"))
            _PLU = pProduct.ProductCode
            _CustCode = pProduct.CustCode
            ' "/" in a custom date format is replaced by the current culture's date separator, so
            ' the text may use another separator on some cultures.
            _Expiry = dExpiry.ToString("yyyy/MM/dd")
            ' "0.##" shows at most two decimals and drops trailing zeros, so 4.50 becomes "4.5"
            ' and 3.00 becomes "3".
            _PriceExGST = decPriceUnitEx.ToString("0.##")
            _PriceTotal = decPriceUnitInc.ToString("0.##")
            _NutritionServesPerPack = pProduct.NutritionServesPerPack.ToString("0.##")
            _NutritionServingSizeGrams = pProduct.NutritionServingSizeGrams.ToString("0.##")
            _NutritionEnergyKJ = pProduct.NutritionEnergyKJ.ToString("0.##")
            _NutritionProteinGrams = pProduct.NutritionProteinGrams.ToString("0.##")
            _NutritionFatTotalGrams = pProduct.NutritionFatTotalGrams.ToString("0.##")
            _NutritionFatSaturatedGrams = pProduct.NutritionFatSaturatedGrams.ToString("0.##")
            _NutritionCarbsTotalGrams = pProduct.NutritionCarbsTotalGrams.ToString("0.##")
            _NutritionCarbsSugarGrams = pProduct.NutritionCarbsSugarGrams.ToString("0.##")
            _NutritionSodiumGrams = pProduct.NutritionSodiumGrams.ToString("0.##")
            _NutritionPotassium = pProduct.NutritionPotassium.ToString("0.##")
            _NutritionEnergyKJPer100Grams = If(pProduct.NutritionServingSizeGrams > 0, pProduct.NutritionEnergyKJ / (pProduct.NutritionServingSizeGrams / 100D), 0).ToString("0.##")
            _NutritionProteinGramsPer100Grams = If(pProduct.NutritionServingSizeGrams > 0, pProduct.NutritionProteinGrams / (pProduct.NutritionServingSizeGrams / 100D), 0).ToString("0.##")
            _NutritionFatTotalGramsPer100Grams = If(pProduct.NutritionServingSizeGrams > 0, pProduct.NutritionFatTotalGrams / (pProduct.NutritionServingSizeGrams / 100D), 0).ToString("0.##")
            _NutritionFatSaturatedGramsPer100Grams = If(pProduct.NutritionServingSizeGrams > 0, pProduct.NutritionFatSaturatedGrams / (pProduct.NutritionServingSizeGrams / 100D), 0).ToString("0.##")
            _NutritionCarbsTotalGramsPer100Grams = If(pProduct.NutritionServingSizeGrams > 0, pProduct.NutritionCarbsTotalGrams / (pProduct.NutritionServingSizeGrams / 100D), 0).ToString("0.##")
            _NutritionCarbsSugarGramsPer100Grams = If(pProduct.NutritionServingSizeGrams > 0, pProduct.NutritionCarbsSugarGrams / (pProduct.NutritionServingSizeGrams / 100D), 0).ToString("0.##")
            _NutritionSodiumGramsPer100Grams = If(pProduct.NutritionServingSizeGrams > 0, pProduct.NutritionSodiumGrams / (pProduct.NutritionServingSizeGrams / 100D), 0).ToString("0.##")
            _NutritionPotassiumPer100Grams = If(pProduct.NutritionServingSizeGrams > 0, pProduct.NutritionPotassium / (pProduct.NutritionServingSizeGrams / 100D), 0).ToString("0.##")
            _NutritionIngredients = pProduct.NutritionIngredients
            _NutritionAllergens = pProduct.NutritionAllergens
            _CoOLLogoRequired = pProduct.CoOLRequired
            _CoOLPercentage = pProduct.CoOLPercentage.ToString("0.##")
            _CoOLDescription = pProduct.CoOLDescription
            ' The logo generator receives a fraction, so a percentage of 85 is passed as 0.85.
            _CoOLImageBase64 = CoolLogoGenerator.GenerateCoolLogoBase64(pProduct.CoOLPercentage / 100)
            _PackedOn = dPackedOn.ToString("yyyy/MM/dd")
            _ProductFixWeight = pProduct.FixWeight
            _UseExpiry = pProduct.UseExpiry
        End Sub
    End Class

    ''' <summary>
    ''' Same model as LabelDataQuantity plus weight, per-unit price and total, with the barcode
    ''' exposed as GTIN.
    ''' </summary>
    Private Class LabelDataWeight
        Public ReadOnly Property Product As String
        Public ReadOnly Property GTIN As String
        Public ReadOnly Property PLU As String
        Public ReadOnly Property CustCode As String
        Public ReadOnly Property Expiry As String
        Public ReadOnly Property Weight As String
        Public ReadOnly Property PricePerUnit As String
        Public ReadOnly Property PriceExGST As String
        Public ReadOnly Property PriceTotal As String
        Public ReadOnly Property NutritionServesPerPack As String
        Public ReadOnly Property NutritionServingSizeGrams As String
        Public ReadOnly Property NutritionEnergyKJ As String
        Public ReadOnly Property NutritionProteinGrams As String
        Public ReadOnly Property NutritionFatTotalGrams As String
        Public ReadOnly Property NutritionFatSaturatedGrams As String
        Public ReadOnly Property NutritionCarbsTotalGrams As String
        Public ReadOnly Property NutritionCarbsSugarGrams As String
        Public ReadOnly Property NutritionSodiumGrams As String
        Public ReadOnly Property NutritionPotassium As String
        Public ReadOnly Property NutritionEnergyKJPer100Grams As String
        Public ReadOnly Property NutritionProteinGramsPer100Grams As String
        Public ReadOnly Property NutritionFatTotalGramsPer100Grams As String
        Public ReadOnly Property NutritionFatSaturatedGramsPer100Grams As String
        Public ReadOnly Property NutritionCarbsTotalGramsPer100Grams As String
        Public ReadOnly Property NutritionCarbsSugarGramsPer100Grams As String
        Public ReadOnly Property NutritionSodiumGramsPer100Grams As String
        Public ReadOnly Property NutritionPotassiumPer100Grams As String
        Public ReadOnly Property NutritionIngredients As String
        Public ReadOnly Property NutritionAllergens As String
        Public ReadOnly Property CoOLLogoRequired As Boolean
        Public ReadOnly Property CoOLPercentage As String
        Public ReadOnly Property CoOLDescription As String
        Public ReadOnly Property CoOLImageBase64 As String
        Public ReadOnly Property PackedOn As String
        Public ReadOnly Property ProductFixWeight As String
        Public ReadOnly Property UseExpiry As String
        Public Sub New(ByVal pProduct As Product, ByVal decWeight As Decimal, ByVal decPriceUnitEx As Decimal, ByVal decPriceUnitInc As Decimal, ByVal decPriceTotalIncTax As Decimal, ByVal dPackedOn As Date, ByVal dExpiry As Date)
            _Product = pProduct.Description
            ' Padded to 13 characters, so "12345" becomes "0000000012345".
            _GTIN = pProduct.Barcode.PadLeft(13, CChar("0"))
            _PLU = pProduct.ProductCode
            _CustCode = pProduct.CustCode
            _Expiry = dExpiry.ToString("yyyy/MM/dd")
            ' "0.###" keeps up to three decimals, so 1.2500 becomes "1.25".
            _Weight = decWeight.ToString("0.###")
            ' PricePerUnit takes the price including tax and PriceExGST the price excluding it,
            ' both with at most two decimals.
            _PricePerUnit = decPriceUnitInc.ToString("0.##")
            _PriceExGST = decPriceUnitEx.ToString("0.##")
            _PriceTotal = decPriceTotalIncTax.ToString("0.##")
            _NutritionServesPerPack = pProduct.NutritionServesPerPack.ToString("0.##")
            _NutritionServingSizeGrams = pProduct.NutritionServingSizeGrams.ToString("0.##")
            _NutritionEnergyKJ = pProduct.NutritionEnergyKJ.ToString("0.##")
            _NutritionProteinGrams = pProduct.NutritionProteinGrams.ToString("0.##")
            _NutritionFatTotalGrams = pProduct.NutritionFatTotalGrams.ToString("0.##")
            _NutritionFatSaturatedGrams = pProduct.NutritionFatSaturatedGrams.ToString("0.##")
            _NutritionCarbsTotalGrams = pProduct.NutritionCarbsTotalGrams.ToString("0.##")
            _NutritionCarbsSugarGrams = pProduct.NutritionCarbsSugarGrams.ToString("0.##")
            _NutritionSodiumGrams = pProduct.NutritionSodiumGrams.ToString("0.##")
            _NutritionPotassium = pProduct.NutritionPotassium.ToString("0.##")
            _NutritionEnergyKJPer100Grams = If(pProduct.NutritionServingSizeGrams > 0, pProduct.NutritionEnergyKJ / (pProduct.NutritionServingSizeGrams / 100D), 0).ToString("0.##")
            _NutritionProteinGramsPer100Grams = If(pProduct.NutritionServingSizeGrams > 0, pProduct.NutritionProteinGrams / (pProduct.NutritionServingSizeGrams / 100D), 0).ToString("0.##")
            _NutritionFatTotalGramsPer100Grams = If(pProduct.NutritionServingSizeGrams > 0, pProduct.NutritionFatTotalGrams / (pProduct.NutritionServingSizeGrams / 100D), 0).ToString("0.##")
            _NutritionFatSaturatedGramsPer100Grams = If(pProduct.NutritionServingSizeGrams > 0, pProduct.NutritionFatSaturatedGrams / (pProduct.NutritionServingSizeGrams / 100D), 0).ToString("0.##")
            _NutritionCarbsTotalGramsPer100Grams = If(pProduct.NutritionServingSizeGrams > 0, pProduct.NutritionCarbsTotalGrams / (pProduct.NutritionServingSizeGrams / 100D), 0).ToString("0.##")
            _NutritionCarbsSugarGramsPer100Grams = If(pProduct.NutritionServingSizeGrams > 0, pProduct.NutritionCarbsSugarGrams / (pProduct.NutritionServingSizeGrams / 100D), 0).ToString("0.##")
            _NutritionSodiumGramsPer100Grams = If(pProduct.NutritionServingSizeGrams > 0, pProduct.NutritionSodiumGrams / (pProduct.NutritionServingSizeGrams / 100D), 0).ToString("0.##")
            _NutritionPotassiumPer100Grams = If(pProduct.NutritionServingSizeGrams > 0, pProduct.NutritionPotassium / (pProduct.NutritionServingSizeGrams / 100D), 0).ToString("0.##")
            _NutritionIngredients = pProduct.NutritionIngredients
            _NutritionAllergens = pProduct.NutritionAllergens
            _CoOLLogoRequired = pProduct.CoOLRequired
            _CoOLPercentage = pProduct.CoOLPercentage.ToString("0.##")
            _CoOLDescription = pProduct.CoOLDescription
            _CoOLImageBase64 = CoolLogoGenerator.GenerateCoolLogoBase64(pProduct.CoOLPercentage / 100)
            _PackedOn = dPackedOn.ToString("yyyy/MM/dd")
            _ProductFixWeight = pProduct.FixWeight
            _UseExpiry = pProduct.UseExpiry
        End Sub
    End Class
End Class

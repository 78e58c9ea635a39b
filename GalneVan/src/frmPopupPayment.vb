' Runs the tender step of one sale as a modal dialog. A grid holds one row per active payment
' type: column 0 is the payment ID, 1 its description, 2 the amount tendered and 3 the process
' type that decides how a click on the row is handled. On load the grid is rebuilt from the
' payments already recorded for the sale, and an EFTPOS transaction cut off by a power failure is
' recovered from flags kept in the global settings. Each click runs a per-type handler that
' changes column 2 and then recalculates the totals that decide whether the sale is fully paid.
' Terminal, gift card and loyalty payments are recorded as soon as they succeed; the other rows
' are recorded only once the sale is complete, after which the drawer is kicked and the dialog
' closes with OK.
Option Explicit On

Imports Valtatia.Logging

Public Class frmPopupPayment
    Dim m_decTotalSale As Decimal
    ''' <summary>
    ''' Sale total minus total paid. Positive means money is still owed; negative means change or a
    ''' refund is due. Every handler that changes a grid amount relies on UpdateTotals to refresh
    ''' it.
    ''' </summary>
    Dim m_decTotalOwing As Decimal
    Dim m_decTotalPaid As Decimal
    ''' <summary>
    ''' Sum of the row amounts whose process type is neither LOYALTY APP nor VALTATIA LOYALTY,
    ''' rebuilt on every UpdateTotals call. Those two types add to m_decTotalLoyaltyApp instead.
    ''' </summary>
    Dim m_decTotalNonLoyalty As Decimal
    Dim m_decTotalCashOut As Decimal
    ''' <summary>
    ''' Last amount entered through PerformCash or PerformUnknown, negative for refunds. Each entry
    ''' replaces the previous value rather than adding to it, and a blank or zero entry resets it to
    ''' 0.
    ''' </summary>
    Dim m_decTotalCashIn As Decimal
    Dim m_decTotalLoyaltyApp As Decimal
    Dim m_decTotalGiftCard As Decimal
    ''' <summary>
    ''' Balance left on the last gift card used. It stays Nothing until a gift card dialog is
    ''' confirmed.
    ''' </summary>
    Dim m_decGiftCardAmountRemaining As Decimal?
    ''' <summary>
    ''' Set by UpdateTotals. dgvPayment_CellClick reads it after each handler to decide whether to
    ''' record the remaining tenders and close the dialog.
    ''' </summary>
    Dim m_blnPaymentComplete As Boolean
    ''' <summary>
    ''' True when any row with a nonzero amount has process type CASH. It switches the completion
    ''' test and the Change and TotalNonLoyalty properties to use the owing as rounded by
    ''' RoundMoneyToFiveCents.
    ''' </summary>
    Dim m_blnHasCash As Boolean
    Dim m_blnShouldRemindGiftCard As Boolean
    ''' <summary>
    ''' Declared WithEvents, so the Handles clauses below attach to whichever provider Load assigns
    ''' and detach when the field is set to Nothing.
    ''' </summary>
    Private WithEvents m_objEFTPOS As BradaNor.IEftposProvider
    ''' <summary>
    ''' Customer copy of the last receipt the terminal printed. It is cleared before and after each
    ''' terminal transaction so a receipt from an earlier transaction is not passed to
    ''' ReceivePayment.
    ''' </summary>
    Dim m_strCustomerEftposReceipt As String
    Dim m_lstLoyaltyCardDeductions As New List(Of LoyaltyCardDeduction)
    Dim m_lstSurcharges As New List(Of Surcharge)
    ''' <summary>
    ''' Active payment types keyed by fldPaymentID, built in PopulatePaymentTypes. It is used only
    ''' to look up the description for surcharge entries.
    ''' </summary>
    Dim m_lPaymentsTypes As Lookup(Of Long, DbPcsPayment)
    ''' <summary>
    ''' False when the grid could not be loaded from the database. Load then skips power fail
    ''' recovery and keeps the flags for a later attempt.
    ''' </summary>
    Dim m_blnPaymentTypesLoaded As Boolean

    ''' <summary>
    ''' The sale total and the owing both start at the total rounded to whole cents. The grid stays
    ''' empty until Load runs, so nothing counts as paid before then.
    ''' </summary>
    Public Sub New(decTotal As Decimal, lngSaleID As Long)
        MyBase.New()
        Using New modPerformance.TraceObject()
            Me.InitializeComponent()

            Me.m_decTotalSale = modHelpers.RoundMoneyToWholeCents(decTotal)
            Me.m_decTotalOwing = modHelpers.RoundMoneyToWholeCents(decTotal)
            Me.m_decTotalPaid = New Decimal
            Me.m_decTotalCashOut = New Decimal
            Me.SaleID = lngSaleID
        End Using
    End Sub

    Public Property SaleID As Long
    ''' <summary>
    ''' Checked only for ACCOUNT tenders, and only when RequireCustomerForAccountTender is on.
    ''' </summary>
    Public Property IsCustomerSelected As Boolean

    ''' <summary>
    ''' Setting the total rounds it to whole cents and recalculates owing and completion at once, so
    ''' a caller may change the total while the dialog is open.
    ''' </summary>
    Public Property Total As Decimal
        Get
            Return Me.m_decTotalSale
        End Get
        Set(value As Decimal)
            Using New modPerformance.TraceObject()
                Me.m_decTotalSale = modHelpers.RoundMoneyToWholeCents(value)
                UpdateTotals()
            End Using
        End Set
    End Property

    Public ReadOnly Property Paid As Decimal
        Get
            Return Me.m_decTotalPaid
        End Get
    End Property

    ''' <summary>
    ''' Non-loyalty amount tendered, less any overpayment. With cash, the overpayment is the change
    ''' as rounded by RoundMoneyToFiveCents. Without cash the owing is added, which takes off an
    ''' overpayment or adds an amount still owed. Example without cash: sale 30.00 and a card row of
    ''' 35.00 give owing -5.00, so the result is 35.00 + (-5.00) = 30.00.
    ''' </summary>
    Public ReadOnly Property TotalNonLoyalty As Decimal
        Get
            Dim decReturn As Decimal = m_decTotalNonLoyalty

            If m_blnHasCash Then
                decReturn = decReturn - modHelpers.RoundMoneyToFiveCents(m_decTotalOwing * -1)
            Else
                decReturn = decReturn + m_decTotalOwing
            End If

            Return decReturn
        End Get
    End Property

    Public ReadOnly Property TotalLoyaltyApp As Decimal
        Get
            Return m_decTotalLoyaltyApp
        End Get
    End Property

    Public ReadOnly Property TotalGiftCard As Decimal
        Get
            Return m_decTotalGiftCard
        End Get
    End Property

    ''' <summary>
    ''' Owing negated, so it is positive when more was tendered than the sale total. When cash is
    ''' among the tenders it is rounded by RoundMoneyToFiveCents.
    ''' </summary>
    Public ReadOnly Property Change As Decimal
        Get
            If m_blnHasCash Then
                Return modHelpers.RoundMoneyToFiveCents(m_decTotalOwing * -1)
            Else
                Return m_decTotalOwing * -1
            End If
        End Get
    End Property

    Public ReadOnly Property CashOut As Decimal
        Get
            Return m_decTotalCashOut
        End Get
    End Property

    Public ReadOnly Property CashIn As Decimal
        Get
            Return m_decTotalCashIn
        End Get
    End Property

    Public ReadOnly Property GiftCardAmountRemaining As Decimal?
        Get
            Return m_decGiftCardAmountRemaining
        End Get
    End Property

    Public ReadOnly Property ShouldRemindGiftCard As Boolean
        Get
            Return m_blnShouldRemindGiftCard
        End Get
    End Property

    ''' <summary>
    ''' ToArray returns a new array on each call, so callers cannot add to or remove from the
    ''' internal list.
    ''' </summary>
    Public Function GetLoyaltyCardDeductions() As LoyaltyCardDeduction()
        Return Me.m_lstLoyaltyCardDeductions.ToArray()
    End Function

    Public Function GetSurcharges() As Surcharge()
        Return Me.m_lstSurcharges.ToArray()
    End Function

    ''' <summary>
    ''' Built from the grid, not from the recorded transactions. There is one entry per row with a
    ''' nonzero amount, keyed by the payment ID in column 0, and Nothing and DBNull cells are
    ''' skipped. A cash row gives the amount tendered, not the amount after change.
    ''' </summary>
    Public Function GetPaymentList() As Dictionary(Of Long, Decimal)
        Dim dctReturn As Dictionary(Of Long, Decimal)

        Using New modPerformance.TraceObject()
            ' Generate payment transaction dictionary.
            dctReturn = New Dictionary(Of Long, Decimal)
            For Each dgvrRow As DataGridViewRow In Me.dgvPayment.Rows
                If dgvrRow.Cells(2).Value IsNot Nothing AndAlso
                        Not TypeOf dgvrRow.Cells(2).Value Is DBNull AndAlso
                        CDec(dgvrRow.Cells(2).Value) <> 0D Then
                    dctReturn.Add(CLng(dgvrRow.Cells(0).Value), CDec(dgvrRow.Cells(2).Value))
                End If
            Next
        End Using

        Return dctReturn
    End Function

    Private Sub frmPopupPayment_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Using New modPerformance.TraceObject()

            ' Check form bounds.
            modGlobals.g_objDisplayManager.CheckFormBounds(Me)

            ' The terminal is attached first so its events reach this form during recovery. The
            ' grid must be filled and totals calculated before PerformPowerFailCheck, which finds
            ' rows by description and adds to their amounts.
            Me.m_objEFTPOS = modGlobals.g_objEFTPOS

            PopulatePaymentTypes()

            UpdateTotals()

            ' Keep the power fail flags when the grid could not be loaded, so a later load can
            ' still recover the transaction.
            If Not m_blnPaymentTypesLoaded Then Return

            ' Perform power fail check if we were in EFT beforehand.
            If modGlobals.Settings.InEftpos AndAlso modGlobals.Settings.InEftposSaleID = Me.SaleID Then
                ' Runs only when the flags name this sale. Flags left by any other sale reach the
                ' clearing below without recovery, and that clearing also runs whether or not
                ' recovery succeeded.
                PerformPowerFailCheck()
            End If

            ' Remove power fail flags.
            modGlobals.Settings.InEftpos = False
            modGlobals.Settings.InEftposSaleID = 0
            modGlobals.Settings.InEftposLastTransactionRef = String.Empty
            modGlobals.Settings.InEftposPaymentType = String.Empty
            modGlobals.Settings.InEftposAmount = 0
            modGlobals.Settings.InEftposCash = 0
            modGlobals.Settings.SaveSettings()
        End Using
    End Sub

    Private Sub frmPopupPayment_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        ' Unhook the terminal events so the shared terminal does not keep this form alive.
        Me.m_objEFTPOS = Nothing
    End Sub

    ''' <summary>
    ''' Line endings are normalised to CRLF by splitting on LF and dropping stray CRs, so every
    ''' stored receipt has the same line breaks. Only the customer copy is kept; other receipt types
    ''' are ignored.
    ''' </summary>
    Private Sub m_objEFTPOS_PrintReceipt(sender As Object, e As BradaNor.PrintReceiptEventArgs) Handles m_objEFTPOS.PrintReceipt
        Dim lstLines As New List(Of String)

        For Each strLine As String In e.Receipt.Split(vbLf)
            lstLines.Add(strLine.Replace(vbCr, ""))
        Next

        If e.Type = BradaNor.ReceiptType.Customer Then
            m_strCustomerEftposReceipt = String.Join(vbCrLf, lstLines)
        End If
    End Sub

    ''' <summary>
    ''' The amount and cash out are saved the moment the terminal starts, so a restart sees InEftpos
    ''' and can recover. The sale ID and payment type are set by PerformEft just before the
    ''' transaction and are saved here along with them.
    ''' </summary>
    Private Sub m_objEFTPOS_TransactionBegin(sender As Object, e As BradaNor.TransactionBeginEventArgs) Handles m_objEFTPOS.TransactionBegin
        modGlobals.Settings.InEftpos = True
        modGlobals.Settings.InEftposLastTransactionRef = String.Empty
        modGlobals.Settings.InEftposAmount = e.Amount
        modGlobals.Settings.InEftposCash = e.CashOut
        modGlobals.Settings.SaveSettings()

        ApplicationMessager.OnEftposBegin(e.Amount, e.CashOut)
    End Sub

    ''' <summary>
    ''' Only success, decline and cancel are forwarded; any other status raises no message here.
    ''' This handler records nothing; PerformEft records the payment after PerformSale or
    ''' PerformRefund returns.
    ''' </summary>
    Private Sub m_objEFTPOS_TransactionComplete(sender As Object, e As BradaNor.TransactionCompleteEventArgs) Handles m_objEFTPOS.TransactionComplete
        Select Case e.Result
            Case BradaNor.TransactionStatus.Success
                ApplicationMessager.OnEftposSuccess(e.Amount, e.CashOut)
            Case BradaNor.TransactionStatus.Declined
                ApplicationMessager.OnEftposFailed(e.Amount, e.CashOut, "Declined")
            Case BradaNor.TransactionStatus.Cancelled
                ApplicationMessager.OnEftposFailed(e.Amount, e.CashOut, "Cancelled")
        End Select
    End Sub

    Private Sub m_objEFTPOS_TransactionDisplay(sender As Object, e As BradaNor.TransactionDisplayEventArgs) Handles m_objEFTPOS.TransactionDisplay
        ApplicationMessager.OnEftposPromptUpdated(e.Message)
    End Sub

    Private Sub m_objEFTPOS_TransactionError(sender As Object, e As BradaNor.TransactionErrorEventArgs) Handles m_objEFTPOS.TransactionError
        ApplicationMessager.OnEftposFailed(e.Amount, e.CashOut, e.ErrorText)
    End Sub

    ''' <summary>
    ''' Asks the terminal for the outcome of the cut-off transaction, using the stored reference. On
    ''' success the amount is added to (sale) or taken from (refund) the row whose description
    ''' matches the stored payment type, recorded through ReceivePayment, and the flags are cleared.
    ''' Any other result returns early with the flags untouched, and Load clears them straight
    ''' afterwards.
    ''' </summary>
    Private Sub PerformPowerFailCheck()
        Dim dgvrMatchedPaymentType As DataGridViewRow = Nothing

        ' Reset stored receipt.
        m_strCustomerEftposReceipt = Nothing

        ' Perform power fail check.
        Dim powerfail = Me.m_objEFTPOS.PerformPowerFail(Me, modGlobals.Settings.InEftposLastTransactionRef)
        If powerfail.Result <> BradaNor.TransactionStatus.Success Then
            Return
        End If

        ' Find payment type and receive payment.
        For Each dgvr As DataGridViewRow In Me.dgvPayment.Rows
            ' InEftposPaymentType holds the upper-cased description written by PerformEft. The
            ' match is therefore on column 1, the description, not the process type, and is
            ' case-insensitive on both sides.
            If CStr(dgvr.Cells(1).Value).ToUpper = modGlobals.Settings.InEftposPaymentType.ToUpper Then
                dgvrMatchedPaymentType = dgvr
                Exit For
            End If
        Next

        ' Check that we actually managed to find a payment type.
        If dgvrMatchedPaymentType Is Nothing Then
            ' Remove power fail flags.
            modGlobals.Settings.InEftpos = False
            modGlobals.Settings.InEftposSaleID = 0
            modGlobals.Settings.InEftposLastTransactionRef = String.Empty
            modGlobals.Settings.InEftposPaymentType = String.Empty
            modGlobals.Settings.InEftposAmount = 0
            modGlobals.Settings.InEftposCash = 0
            modGlobals.Settings.SaveSettings()
            Return
        End If

        ' Receive payment.
        If Me.m_objEFTPOS.LastTransactionType = BradaNor.TransactionType.Sale Then
            ' CDec of an empty cell gives 0, so an untouched row just takes the recovered amount.
            ' Unlike PerformEft, this path adds no surcharge to the sale and passes none to
            ' ReceivePayment. The cash flag comes from the description rather than the process
            ' type.
            dgvrMatchedPaymentType.Cells(2).Value = CDec(dgvrMatchedPaymentType.Cells(2).Value) + Me.m_objEFTPOS.Amount

            clsBusinessLogic.ReceivePayment(SaleID, CLng(dgvrMatchedPaymentType.Cells(0).Value),
                                            CStr(dgvrMatchedPaymentType.Cells(1).Value).ToUpper = "CASH",
                                            Me.m_objEFTPOS.Amount, Me.m_objEFTPOS.CashOut,
                                            m_strCustomerEftposReceipt,
                                            Me.m_objEFTPOS.TransactionReference,
                                            Me.m_objEFTPOS.TransactionAuth,
                                            Nothing)
        ElseIf Me.m_objEFTPOS.LastTransactionType = BradaNor.TransactionType.Refund Then
            ' Refunds are recorded as negative amounts with no cash out.
            dgvrMatchedPaymentType.Cells(2).Value = CDec(dgvrMatchedPaymentType.Cells(2).Value) - Me.m_objEFTPOS.Amount

            clsBusinessLogic.ReceivePayment(SaleID, CLng(dgvrMatchedPaymentType.Cells(0).Value),
                                            CStr(dgvrMatchedPaymentType.Cells(1).Value).ToUpper = "CASH",
                                            Me.m_objEFTPOS.Amount * -1, 0D,
                                            m_strCustomerEftposReceipt,
                                            Me.m_objEFTPOS.TransactionReference,
                                            Me.m_objEFTPOS.TransactionAuth,
                                            Nothing)
        End If

        ' Reset stored receipt.
        m_strCustomerEftposReceipt = Nothing

        ' Remove power fail flags.
        modGlobals.Settings.InEftpos = False
        modGlobals.Settings.InEftposSaleID = 0
        modGlobals.Settings.InEftposLastTransactionRef = String.Empty
        modGlobals.Settings.InEftposPaymentType = String.Empty
        modGlobals.Settings.InEftposAmount = 0
        modGlobals.Settings.InEftposCash = 0
        modGlobals.Settings.SaveSettings()

        ' Update totals display.
        UpdateTotals()

        ' Kick cash drawer if necessary.
        If m_objEFTPOS.CashOut > 0D OrElse Not modGlobals.Config.EFTNoKick Then
            ' Here the drawer opens for cash out or whenever EFTNoKick is off, while PerformEft
            ' opens it only for cash out. The loop retries until the drawer reports open or the
            ' operator answers anything but Yes.
            Dim blnCashDrawerOpen As Boolean = PosHardware.KickCashDrawer()

            While Not blnCashDrawerOpen
                Select Case MsgBox("Cash drawer failed to open. Try again?", MsgBoxStyle.YesNo, "Cash Drawer")
                    Case MsgBoxResult.Yes
                        blnCashDrawerOpen = PosHardware.KickCashDrawer()
                    Case Else
                        Exit While
                End Select
            End While
        End If

        ' Display cash-out to customer.
        If m_objEFTPOS.CashOut > 0D Then
            Using frmDisplayInfo As New frmPopupCashDisplay("Cash Out", m_objEFTPOS.CashOut)
                frmDisplayInfo.ShowDialog(g_objDisplayManager.PrimaryForm)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from the database with one row per active payment type. Column 2 gets the
    ''' sum of transactions already recorded for this sale under that type, or Nothing when the sum
    ''' is zero, so UpdateTotals and the completion loop skip it. Transactions under payment types
    ''' that are no longer active do not appear. If anything throws, m_blnPaymentTypesLoaded stays
    ''' False and the error goes to the trace object, and rows added before the failure stay in the
    ''' grid.
    ''' </summary>
    Private Sub PopulatePaymentTypes()
        Using tmrTrace As New modPerformance.TraceObject()
            Try
                Dim lTransactions As List(Of DbPcsPosPaymentsTransaction)
                Dim lPaymentTypes As List(Of DbPcsPayment)

                Using cnn As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)
                    cnn.Open()
                    lTransactions = DbPcsPosPaymentsTransaction.LoadBySaleID(SaleID, cnn, Nothing)

                    lPaymentTypes = DbPcsPayment.LoadAllActive(cnn, Nothing)

                    cnn.Close()
                End Using

                'Lookup payment types by PaymentID
                m_lPaymentsTypes = lPaymentTypes.ToLookup(Function(p) p.fldPaymentID)

                'Puting all posible payment options
                dgvPayment.Rows.Clear()
                For Each pt As DbPcsPayment In lPaymentTypes
                    ' Example: transactions of 20.00 and -5.00 under one type give 15.00, while
                    ' 10.00 and -10.00 give 0 and leave the cell empty.
                    Dim totalPaymentByTypes = lTransactions.Where(Function(p) p.TransactionPaymentID = pt.fldPaymentID).Sum(Function(p) p.TransactionAmount)

                    If totalPaymentByTypes <> 0 Then
                        dgvPayment.Rows.Add(pt.fldPaymentID, pt.fldPaymentDescription, totalPaymentByTypes, pt.fldPaymentProcess)
                    Else
                        dgvPayment.Rows.Add(pt.fldPaymentID, pt.fldPaymentDescription, Nothing, pt.fldPaymentProcess)
                    End If
                Next

                'Init surcharges for those payments
                m_lstSurcharges.Clear()
                For Each transaction In lTransactions.Where(Function(p) p.TransactionSurcharge.HasValue)
                    If transaction.TransactionSurcharge.Value = 0D Then Continue For

                    Dim paymentType = m_lPaymentsTypes(transaction.TransactionPaymentID).FirstOrDefault()

                    If paymentType Is Nothing Then Continue For

                    Dim surchargeDescription = $"{paymentType.fldPaymentDescription} surcharge ({transaction.TransactionSurcharge.Value:C2})"

                    ' CType to Integer throws OverflowException if a payment ID is beyond the
                    ' Integer range.
                    m_lstSurcharges.Add(New Surcharge(transaction.TransactionGuid, CType(transaction.TransactionPaymentID, Integer), surchargeDescription, transaction.TransactionSurcharge.Value))

                Next
                m_blnPaymentTypesLoaded = True
            Catch ex As Exception
                m_blnPaymentTypesLoaded = False
                tmrTrace.Exception(ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Marks the sale as being tendered on this terminal, stamped with the database server's UTC
    ''' clock rather than the local clock, so timestamps from different terminals share one clock.
    ''' Any failure, including a lost connection, is ignored and the next tick tries again.
    ''' </summary>
    Private Sub timTenderTimer_Tick(sender As Object, e As EventArgs) Handles timTenderTimer.Tick
        Try
            Using cnn As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)
                cnn.Open()

                Dim dtmNowUtc As Date
                Dim strSQL As String
                strSQL = "SELECT GETUTCDATE();"
                Using cmm As New SqlClient.SqlCommand(strSQL, cnn)
                    dtmNowUtc = CDate(cmm.ExecuteScalar)
                End Using

                clsDbSales.Update(cnn, Me.SaleID,
                                  clsDbSales.ParamfldSaleInTender(modGlobals.Settings.TerminalName),
                                  clsDbSales.ParamSaleInTenderTimestampUtc(dtmNowUtc))

                cnn.Close()
            End Using
        Catch
            ' do nothing
        End Try
    End Sub

    ''' <summary>
    ''' Header clicks arrive with RowIndex -1 and are ignored. The disabled-tender check compares
    ''' column 1, the description, while column 3 picks the handler. Every handler recalculates
    ''' totals, so m_blnPaymentComplete reflects the new tender once it returns.
    ''' </summary>
    Private Sub dgvPayment_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvPayment.CellClick
        Dim dgvrPaymentRow As DataGridViewRow

        Using New modPerformance.TraceObject()
            ' Check that we've clicked on a payment type and get the payment row.
            If e.RowIndex < 0 Then Return
            dgvrPaymentRow = Me.dgvPayment.Rows(e.RowIndex)

            ' Check that the tender type is allowed.
            If modGlobals.Settings.DisabledTenderTypes.Contains(CStr(dgvrPaymentRow.Cells(1).Value)) Then
                MessageBox.Show(Me, "Sorry, this tender type is not allowed on this register.", "Disabled Tender Type",
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If

            ' Check the process type and set up values.
            Select Case CStr(dgvrPaymentRow.Cells(3).Value).ToUpper
                Case "CASH"
                    PerformCash(dgvrPaymentRow)
                Case "EFT"
                    ' With SimplifiedManualEftpos and the manual provider, the terminal flow is
                    ' replaced by a plain amount entry that is recorded only at completion.
                    ' Otherwise PerformEft drives the terminal and records the payment at once.
                    ' EFT_MOTO differs only in passing True as blnIsMoto.
                    If modGlobals.Config.SimplifiedManualEftpos AndAlso TypeOf Me.m_objEFTPOS Is BradaNor.clsEftposProviderManual Then
                        PerformSimplifiedEft(dgvrPaymentRow)
                    Else
                        PerformEft(dgvrPaymentRow, False)
                    End If
                Case "EFT_MOTO"
                    If modGlobals.Config.SimplifiedManualEftpos AndAlso TypeOf Me.m_objEFTPOS Is BradaNor.clsEftposProviderManual Then
                        PerformSimplifiedEft(dgvrPaymentRow)
                    Else
                        PerformEft(dgvrPaymentRow, True)
                    End If
                Case "CHEQUE"
                    PerformCheque(dgvrPaymentRow)
                Case "ACCOUNT"
                    If modGlobals.Config.RequireCustomerForAccountTender AndAlso Not IsCustomerSelected Then
                        MessageBox.Show(Me, "You must select a customer before tendering to account.", "Select Customer",
                                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        ' Exit Select skips PerformAccount, but the completion check below still
                        ' runs.
                        Exit Select
                    End If
                    PerformAccount(dgvrPaymentRow)
                Case "VOUCHER"
                    PerformVoucher(dgvrPaymentRow)
                Case "GIFT CARD"
                    PerformGiftCard(dgvrPaymentRow)
                Case "LOYALTY APP"
                    Log.LogDebug("Payment type 'Loyalty app' chosen.")
                    PerformLoyaltyApp(dgvrPaymentRow)
                Case "VALTATIA LOYALTY"
                    PerformValtatiaLoyalty(dgvrPaymentRow)
                Case Else
                    PerformUnknown(dgvrPaymentRow)
            End Select

            ' Check if the payment is now valid.
            If m_blnPaymentComplete Then

                ' Create payment transactions for each payment type.
                For Each dgvrRow As DataGridViewRow In Me.dgvPayment.Rows
                    ' Each row with an amount is recorded here unless it was already recorded when
                    ' it was tendered. EFT rows are recorded here only in simplified manual mode,
                    ' because PerformEft records them otherwise. Gift card and loyalty rows are
                    ' never recorded here.
                    If dgvrRow.Cells(2).Value IsNot Nothing AndAlso Not TypeOf dgvrRow.Cells(2).Value Is DBNull Then
                        Select Case CStr(dgvrRow.Cells(3).Value).ToUpper
                            Case "EFT", "EFT_MOTO"
                                If modGlobals.Config.SimplifiedManualEftpos AndAlso TypeOf m_objEFTPOS Is BradaNor.clsEftposProviderManual Then
                                    clsBusinessLogic.ReceivePayment(SaleID, CLng(dgvrRow.Cells(0).Value),
                                                                    False, CDec(dgvrRow.Cells(2).Value), 0D,
                                                                    Nothing, Nothing, Nothing, Nothing)
                                End If
                            Case "GIFT CARD", "LOYALTY APP", "VALTATIA LOYALTY"
                                ' Payments for these types are already handled.
                                Continue For
                            Case "CASH"
                                ' Cash is recorded net of change. For example, a sale of 17.50
                                ' paid with 20.00 cash leaves owing -2.50, so 20.00 + (-2.50) =
                                ' 17.50 is recorded.
                                clsBusinessLogic.ReceivePayment(SaleID, CLng(dgvrRow.Cells(0).Value),
                                                                True, CDec(dgvrRow.Cells(2).Value) + m_decTotalOwing, 0,
                                                                Nothing, Nothing, Nothing, Nothing)
                            Case Else
                                clsBusinessLogic.ReceivePayment(SaleID, CLng(dgvrRow.Cells(0).Value),
                                                                False, CDec(dgvrRow.Cells(2).Value), 0D,
                                                                Nothing, Nothing, Nothing, Nothing)
                        End Select
                    End If
                Next

                ' Open the cash drawer if necessary.
                For Each dgvrRow As DataGridViewRow In Me.dgvPayment.Rows
                    ' Only the first qualifying row opens the drawer: its description must be in
                    ' PaymentTypesKickCashDrawer and its amount nonzero. The Exit For inside the
                    ' retry loop leaves the row loop when the operator stops retrying.
                    If ShouldKickCashDrawer(CStr(dgvrRow.Cells(1).Value)) AndAlso
                            dgvrRow.Cells(2).Value IsNot Nothing AndAlso
                            Not TypeOf dgvrRow.Cells(2).Value Is DBNull AndAlso
                            CDec(dgvrRow.Cells(2).Value) <> 0D Then
                        Dim blnCashDrawerOpen As Boolean = PosHardware.KickCashDrawer()

                        While Not blnCashDrawerOpen
                            Select Case MsgBox("Cash drawer failed to open. Try again?", MsgBoxStyle.YesNo, "Cash Drawer")
                                Case MsgBoxResult.Yes
                                    blnCashDrawerOpen = PosHardware.KickCashDrawer()
                                Case Else
                                    Exit For
                            End Select
                        End While

                        Exit For
                    End If
                Next

                ' Exit the window.
                DialogResult = Windows.Forms.DialogResult.OK
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Recomputes every total from the grid each time, so handlers only need to set column 2 and
    ''' call this method. Amounts that are Nothing, empty text or zero are skipped.
    ''' </summary>
    Private Sub UpdateTotals()
        Dim decTotalPaid As Decimal

        Using New modPerformance.TraceObject()
            ' Calculate total paid.
            decTotalPaid = 0
            Me.m_blnHasCash = False
            Me.m_decTotalNonLoyalty = 0
            Me.m_decTotalLoyaltyApp = 0
            For Each dgvrRow As DataGridViewRow In Me.dgvPayment.Rows
                If dgvrRow.Cells(2).Value IsNot Nothing AndAlso CStr(dgvrRow.Cells(2).Value).Length > 0 AndAlso CDec(dgvrRow.Cells(2).Value) <> 0D Then
                    decTotalPaid = decTotalPaid + CDec(dgvrRow.Cells(2).Value)
                    If CStr(dgvrRow.Cells(3).Value).ToUpper = "CASH" Then
                        Me.m_blnHasCash = True
                    End If
                    If CStr(dgvrRow.Cells(3).Value).ToUpper <> "LOYALTY APP" AndAlso CStr(dgvrRow.Cells(3).Value).ToUpper <> "VALTATIA LOYALTY" Then
                        m_decTotalNonLoyalty += CDec(dgvrRow.Cells(2).Value)
                    Else
                        m_decTotalLoyaltyApp += CDec(dgvrRow.Cells(2).Value)
                    End If
                End If
            Next
            Me.m_decTotalPaid = decTotalPaid
            Me.m_decTotalOwing = Me.m_decTotalSale - Me.m_decTotalPaid

            ' Check if we've fully paid.
            If Me.m_decTotalSale > -0.005D AndAlso Me.m_decTotalSale < 0.005D Then
                ' Don't allow the tendering to go any further if the sale total is $0.00.
                ' This prevents the $0 EFTPOS issue.
                Me.m_blnPaymentComplete = True
            ElseIf Me.m_blnHasCash Then
                ' With cash, the owing is rounded by RoundMoneyToFiveCents first, so a leftover
                ' that rounds to zero counts as paid. For a positive sale, complete means owing
                ' below half a cent. For a refund (negative sale) it means owing above minus half
                ' a cent, so overpaying either way also completes.
                Me.m_blnPaymentComplete = ((CDbl(Me.m_decTotalSale) >= 0.005 And CDbl(modHelpers.RoundMoneyToFiveCents(Me.m_decTotalOwing)) < 0.005) Or
                                       (CDbl(Me.m_decTotalSale) <= (-0.005) And CDbl(modHelpers.RoundMoneyToFiveCents(Me.m_decTotalOwing)) > -0.005))
            Else
                ' Without cash, a sale of 10.00 with 9.99 paid leaves 0.01 owing and is not
                ' complete. A refund sale of -5.00 with -5.00 paid leaves 0 and is complete.
                Me.m_blnPaymentComplete = ((CDbl(Me.m_decTotalSale) >= 0.005 And CDbl(Me.m_decTotalOwing) < 0.005) Or
                                       (CDbl(Me.m_decTotalSale) <= (-0.005) And CDbl(Me.m_decTotalOwing) > -0.005))
            End If

            ' Update display.
            Me.txtSaleTotal.Text = Me.m_decTotalSale.ToString("C2")
            Me.txtOwing.Text = Me.m_decTotalOwing.ToString("C2")
            ' Zero owing also shows red; only an overpayment, meaning change or a refund is due,
            ' shows green.
            If Me.m_decTotalOwing >= 0 Then
                Me.txtOwing.ForeColor = Color.Red
            Else
                Me.txtOwing.ForeColor = Color.Green
            End If
            Me.txtPaid.Text = Me.m_decTotalPaid.ToString("C2")
            ' The cancel button is disabled as soon as any tender amount is in the grid.
            Me.butCancel.Enabled = (Me.m_decTotalPaid = 0)
        End Using
    End Sub

    ''' <summary>
    ''' After a reversal, the grid and surcharges are rebuilt from the database because the recorded
    ''' transactions have changed. Amounts typed into rows that were not yet recorded are replaced
    ''' by the stored sums.
    ''' </summary>
    Private Sub butReverse_Click(sender As Object, e As EventArgs) Handles butReverse.Click
        Using New modPerformance.TraceObject()
            Using frmReverse As New frmPopupSelectPaymentsTransaction(Me.SaleID)
                frmReverse.ShowDialog(Me)

                PopulatePaymentTypes()
                UpdateTotals()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Matches the payment description against the configured list, ignoring case. An empty list
    ''' means no payment type kicks the drawer.
    ''' </summary>
    Private Function ShouldKickCashDrawer(strPaymentName As String) As Boolean
        For Each strType As String In modGlobals.Config.PaymentTypesKickCashDrawer
            If String.Equals(strType, strPaymentName, StringComparison.OrdinalIgnoreCase) Then
                Return True
            End If
        Next

        Return False
    End Function

#Region "Perform payment functions"
    ''' <summary>
    ''' The default amount is the owing when the row is empty, otherwise the row's current amount,
    ''' rounded by RoundMoneyToFiveCents. A negative default (change or refund due) switches to the
    ''' plain amount dialog, which shows the value as positive and negates it on return. The entry
    ''' replaces the row amount rather than adding to it; blank or zero empties the row, and Cancel
    ''' changes nothing.
    ''' </summary>
    Private Sub PerformCash(dgvrPaymentRow As DataGridViewRow)
        Dim decAmount As Decimal

        decAmount = modHelpers.RoundMoneyToFiveCents(If(dgvrPaymentRow.Cells(2).Value Is Nothing, Me.m_decTotalOwing, CDec(dgvrPaymentRow.Cells(2).Value)))
        If decAmount >= 0 Then
            Using frmTender As New frmPopupMoneyCashAmount("Enter amount for " & CStr(dgvrPaymentRow.Cells(1).Value).ToUpper, decAmount)
                If frmTender.ShowDialog(Me) = DialogResult.OK Then
                    If frmTender.IsBlank Then
                        decAmount = 0
                    Else
                        decAmount = frmTender.Value
                    End If
                    If decAmount = 0 Then
                        dgvrPaymentRow.Cells(2).Value = Nothing
                        Me.m_decTotalCashIn = 0
                    Else
                        dgvrPaymentRow.Cells(2).Value = decAmount
                        Me.m_decTotalCashIn = decAmount
                    End If
                    UpdateTotals()
                End If
            End Using
        Else
            Using frmTender As New frmPopupMoneyAmount("Enter amount for " & CStr(dgvrPaymentRow.Cells(1).Value).ToUpper, decAmount * -1)
                If frmTender.ShowDialog(Me) = DialogResult.OK Then
                    If frmTender.IsBlank Then
                        decAmount = 0
                    Else
                        decAmount = frmTender.Value * -1
                    End If
                    If decAmount = 0 Then
                        dgvrPaymentRow.Cells(2).Value = Nothing
                        Me.m_decTotalCashIn = 0
                    Else
                        dgvrPaymentRow.Cells(2).Value = decAmount
                        Me.m_decTotalCashIn = decAmount
                    End If
                    UpdateTotals()
                End If
            End Using
        End If
    End Sub

    ''' <summary>
    ''' No terminal transaction runs here: the amount is only written to the grid and is recorded by
    ''' dgvPayment_CellClick once the sale completes. The default amount is not rounded. The drawer
    ''' is kicked after any confirmed entry, even a zero one, unless EFTNoKick is set.
    ''' </summary>
    Private Sub PerformSimplifiedEft(dgvrPaymentRow As DataGridViewRow)
        Dim decAmount As Decimal
        Dim blnCashDrawerOpen As Boolean

        ' IIf evaluates both branches, so CDec runs even on an empty cell. CDec(Nothing) gives 0,
        ' so that evaluation does not throw.
        decAmount = CType(IIf(dgvrPaymentRow.Cells(2).Value Is Nothing, Me.m_decTotalOwing, CDec(dgvrPaymentRow.Cells(2).Value)), Decimal)
        If decAmount >= 0 Then
            Using frmTender As New frmPopupMoneyAmount("Enter amount for " & CStr(dgvrPaymentRow.Cells(1).Value).ToUpper, decAmount)
                If frmTender.ShowDialog(Me) = DialogResult.OK Then
                    If frmTender.IsBlank Then
                        decAmount = 0
                    Else
                        decAmount = frmTender.Value
                    End If
                    If decAmount = 0 Then
                        dgvrPaymentRow.Cells(2).Value = Nothing
                    Else
                        dgvrPaymentRow.Cells(2).Value = decAmount
                    End If
                    UpdateTotals()

                    ' Kick cash drawer.
                    If Not modGlobals.Config.EFTNoKick Then
                        blnCashDrawerOpen = PosHardware.KickCashDrawer()
                        While Not blnCashDrawerOpen
                            Select Case MsgBox(
                                "Cash drawer failed to open. Try again?", MsgBoxStyle.YesNo,
                                "Cash Drawer")

                                Case MsgBoxResult.Yes
                                    blnCashDrawerOpen = PosHardware.KickCashDrawer()
                                Case Else
                                    Exit While
                            End Select
                        End While
                    End If
                End If
            End Using
        Else
            Using frmTender As New frmPopupMoneyAmount("Enter amount for " & CStr(dgvrPaymentRow.Cells(1).Value).ToUpper, decAmount * -1)
                If frmTender.ShowDialog(Me) = DialogResult.OK Then
                    If frmTender.IsBlank Then
                        decAmount = 0
                    Else
                        decAmount = frmTender.Value * -1
                    End If
                    If decAmount = 0 Then
                        dgvrPaymentRow.Cells(2).Value = Nothing
                    Else
                        dgvrPaymentRow.Cells(2).Value = decAmount
                    End If
                    UpdateTotals()

                    ' Kick cash drawer.
                    If Not modGlobals.Config.EFTNoKick Then
                        blnCashDrawerOpen = PosHardware.KickCashDrawer()
                        While Not blnCashDrawerOpen
                            Select Case MsgBox(
                                "Cash drawer failed to open. Try again?", MsgBoxStyle.YesNo,
                                "Cash Drawer")

                                Case MsgBoxResult.Yes
                                    blnCashDrawerOpen = PosHardware.KickCashDrawer()
                                Case Else
                                    Exit While
                            End Select
                        End While
                    End If
                End If
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Runs a terminal sale for the owing when it is zero or more, otherwise a refund of the
    ''' negated owing. Because AllowAmount is on and MaxAmount caps it at the owing, the terminal
    ''' may settle a smaller amount, leaving the rest owing. A successful payment is recorded at
    ''' once and the completion loop later skips it. Power fail flags are cleared on both success
    ''' and failure.
    ''' </summary>
    Private Sub PerformEft(dgvrPaymentRow As DataGridViewRow, blnIsMoto As Boolean)
        Dim tresResult As BradaNor.TransactionResult
        Dim blnCashDrawerOpen As Boolean

        ' Reset stored receipt.
        m_strCustomerEftposReceipt = Nothing

        ' Check if the amount is +ve or -ve.
        If Me.m_decTotalOwing >= 0 Then
            ' Positive amount: perform sale.
            Me.m_objEFTPOS.Prompt = CStr(dgvrPaymentRow.Cells(1).Value).ToUpper & " Sale"
            ' Cash out is offered only when the upper-cased description is in
            ' PaymentTypesAllowCashOut and cash flow is enabled on this terminal.
            Me.m_objEFTPOS.AllowCashOut =
                modGlobals.Config.PaymentTypesAllowCashOut.Contains(CStr(dgvrPaymentRow.Cells(1).Value).ToUpper) AndAlso
                modGlobals.Settings.EnableCashFlow
            Me.m_objEFTPOS.AllowAmount = True
            Me.m_objEFTPOS.MaxAmount = Me.m_decTotalOwing
            Me.m_objEFTPOS.MaxCashOut = Decimal.MaxValue

            ' Start power fail recover process.
            modGlobals.Settings.InEftposSaleID = Me.SaleID
            ' Kept, with the sale ID above, for PerformPowerFailCheck, which finds the row by this
            ' description. Neither value is saved until TransactionBegin calls SaveSettings.
            modGlobals.Settings.InEftposPaymentType = CStr(dgvrPaymentRow.Cells(1).Value).ToUpper

            ' Perform sale.
            tresResult = Me.m_objEFTPOS.PerformSale(Me, Me.m_decTotalOwing, 0, blnIsMoto)
        Else
            ' Negative amount: perform refund.
            ' Set CashOut to 0 because it makes no sense to allow the user to take cash out while
            ' refunding.
            Me.m_objEFTPOS.Prompt = CStr(dgvrPaymentRow.Cells(1).Value).ToUpper & " Refund"
            Me.m_objEFTPOS.AllowCashOut = False
            Me.m_objEFTPOS.AllowAmount = True
            ' The terminal takes a positive amount, so an owing of -12.00 is sent as a 12.00
            ' refund.
            Me.m_objEFTPOS.MaxAmount = Me.m_decTotalOwing * -1

            ' Start power fail recover process.
            modGlobals.Settings.InEftposSaleID = Me.SaleID
            modGlobals.Settings.InEftposPaymentType = CStr(dgvrPaymentRow.Cells(1).Value).ToUpper

            ' Perform refund.
            tresResult = Me.m_objEFTPOS.PerformRefund(Me, Me.m_decTotalOwing * -1, 0, blnIsMoto)
        End If

        ' Called whatever the result, so listeners always see the terminal flow end.
        ApplicationMessager.OnEftposEnd()

        If tresResult.Result = BradaNor.TransactionStatus.Success Then
            ' The surcharge is added to both the sale total and the payment. For example, owing
            ' 50.00 with a 0.75 surcharge raises the total by 0.75 and adds 50.75 to the row, so
            ' UpdateTotals leaves owing at 0.00.
            Dim paymentAmount = Me.m_objEFTPOS.Amount + Me.m_objEFTPOS.Surcharge
            Dim paymentID As Long = CLng(dgvrPaymentRow.Cells(0).Value)
            Dim isCash = CStr(dgvrPaymentRow.Cells(3).Value).Equals("CASH", StringComparison.OrdinalIgnoreCase)

            Me.m_decTotalSale += Me.m_objEFTPOS.Surcharge
            Me.m_decTotalOwing += Me.m_objEFTPOS.Surcharge

            ' Tender payment.
            If Me.m_objEFTPOS.LastTransactionType = BradaNor.TransactionType.Sale Then
                ' CType of an empty cell gives 0, so the first payment on a row just takes
                ' paymentAmount.
                dgvrPaymentRow.Cells(2).Value = CType(dgvrPaymentRow.Cells(2).Value, Decimal) + paymentAmount

                ' The returned transaction ID keys the surcharge entry, tying it to the stored
                ' payment.
                Dim transactionGuid = clsBusinessLogic.ReceivePayment(SaleID, paymentID,
                                                isCash,
                                                paymentAmount, Me.m_objEFTPOS.CashOut,
                                                m_strCustomerEftposReceipt,
                                                Me.m_objEFTPOS.TransactionReference,
                                                Me.m_objEFTPOS.TransactionAuth,
                                                Me.m_objEFTPOS.Surcharge)

                If m_objEFTPOS.Surcharge <> 0 Then
                    Dim payment = m_lPaymentsTypes(paymentID).FirstOrDefault()

                    If payment IsNot Nothing Then
                        Dim surchargeDescription = $"{payment.fldPaymentDescription} surcharge ({m_objEFTPOS.Surcharge.ToString("C2")})"

                        m_lstSurcharges.Add(New Surcharge(transactionGuid, CType(paymentID, Integer), surchargeDescription, m_objEFTPOS.Surcharge))
                    End If
                End If
            ElseIf Me.m_objEFTPOS.LastTransactionType = BradaNor.TransactionType.Refund Then
                ' Refunds are subtracted from the row and recorded as negative with no cash out.
                ' Any surcharge entry is added with the surcharge as the terminal reports it.
                dgvrPaymentRow.Cells(2).Value = CType(dgvrPaymentRow.Cells(2).Value, Decimal) - paymentAmount

                Dim transactionGuid = clsBusinessLogic.ReceivePayment(SaleID, paymentID,
                                                isCash,
                                                paymentAmount * -1, 0,
                                                m_strCustomerEftposReceipt,
                                                Me.m_objEFTPOS.TransactionReference,
                                                Me.m_objEFTPOS.TransactionAuth,
                                                Me.m_objEFTPOS.Surcharge)

                If m_objEFTPOS.Surcharge <> 0 Then
                    Dim payment = m_lPaymentsTypes(paymentID).FirstOrDefault()

                    If payment IsNot Nothing Then
                        Dim surchargeDescription = $"{payment.fldPaymentDescription} surcharge ({m_objEFTPOS.Surcharge.ToString("C2")})"

                        m_lstSurcharges.Add(New Surcharge(transactionGuid, CType(paymentID, Integer), surchargeDescription, m_objEFTPOS.Surcharge))
                    End If
                End If
            End If

            ' Reset stored receipt.
            m_strCustomerEftposReceipt = Nothing

            ' Clear power fail flags.
            modGlobals.Settings.InEftpos = False
            modGlobals.Settings.InEftposSaleID = 0
            modGlobals.Settings.InEftposLastTransactionRef = String.Empty
            modGlobals.Settings.InEftposPaymentType = String.Empty
            modGlobals.Settings.InEftposAmount = 0
            modGlobals.Settings.InEftposCash = 0
            modGlobals.Settings.SaveSettings()

            ' Update totals display.
            UpdateTotals()

            ' Kick cash drawer.
            If Me.m_objEFTPOS.CashOut > 0 Then
                ' On this path only cash out opens the drawer; EFTNoKick is not consulted.
                blnCashDrawerOpen = PosHardware.KickCashDrawer()
                While Not blnCashDrawerOpen
                    Select Case MsgBox(
                        "Cash drawer failed to open. Try again?", MsgBoxStyle.YesNo,
                        "Cash Drawer")

                        Case MsgBoxResult.Yes
                            blnCashDrawerOpen = PosHardware.KickCashDrawer()
                        Case Else
                            Exit While
                    End Select
                End While
            End If

            ' Display cash-out to customer.
            If Me.m_objEFTPOS.CashOut > 0 Then
                Using frmDisplayInfo As New frmPopupCashDisplay("Cash Out", Me.m_objEFTPOS.CashOut)
                    frmDisplayInfo.ShowDialog(g_objDisplayManager.PrimaryForm)
                End Using
            End If
        Else
            ' Clear power fail flags.
            modGlobals.Settings.InEftpos = False
            modGlobals.Settings.InEftposSaleID = 0
            modGlobals.Settings.InEftposLastTransactionRef = String.Empty
            modGlobals.Settings.InEftposPaymentType = String.Empty
            modGlobals.Settings.InEftposAmount = 0
            modGlobals.Settings.InEftposCash = 0
            modGlobals.Settings.SaveSettings()
        End If
    End Sub

    Private Sub PerformCheque(dgvrPaymentRow As DataGridViewRow)
        ' Currently no different from PerformUnknown.
        PerformUnknown(dgvrPaymentRow)
    End Sub

    Private Sub PerformAccount(dgvrPaymentRow As DataGridViewRow)
        ' Currently no different from PerformUnknown.
        PerformUnknown(dgvrPaymentRow)
    End Sub

    Private Sub PerformVoucher(dgvrPaymentRow As DataGridViewRow)
        ' Currently no different from PerformUnknown.
        PerformUnknown(dgvrPaymentRow)
    End Sub

    ''' <summary>
    ''' When money is owed, the gift card is charged, capped at the owing; otherwise the refund goes
    ''' onto a card, capped at the negated owing. A confirmed amount is added to or taken from the
    ''' row and recorded at once with the gift card ID as the reference, so the completion loop
    ''' skips it. m_decTotalGiftCard takes the row's running total, not just this amount.
    ''' </summary>
    Private Sub PerformGiftCard(dgvrPaymentRow As DataGridViewRow)
        If Me.m_decTotalOwing >= 0 Then
            Using frmGiftCard As New frmPopupGiftCard
                frmGiftCard.Mode = frmPopupGiftCard.GiftCardMode.UsingCard
                frmGiftCard.MaxAmount = Me.m_decTotalOwing
                If frmGiftCard.ShowDialog(Me) = DialogResult.OK Then
                    dgvrPaymentRow.Cells(2).Value = CType(dgvrPaymentRow.Cells(2).Value, Decimal) + frmGiftCard.Amount

                    clsBusinessLogic.ReceivePayment(SaleID, CLng(dgvrPaymentRow.Cells(0).Value), False, frmGiftCard.Amount, 0, Nothing, frmGiftCard.GiftCard.GiftCardID.ToString, Nothing, Nothing)
                    Me.m_decTotalGiftCard = CDec(dgvrPaymentRow.Cells(2).Value)
                    Me.m_decGiftCardAmountRemaining = frmGiftCard.GiftCard.CurrentValue

                    ' Once set, the reminder flag stays True for the rest of the form's life,
                    ' because nothing in this class clears it.
                    If frmGiftCard.GiftCard IsNot Nothing AndAlso
                            frmGiftCard.GiftCard.CurrentValue >= modGlobals.Config.RemindGiveGiftCardMinValue Then
                        Me.m_blnShouldRemindGiftCard = True
                    End If
                End If

                ' Runs even when the card dialog is cancelled, in which case it only refreshes the
                ' display.
                UpdateTotals()
            End Using
        Else
            Using frmGiftCard As New frmPopupGiftCard
                frmGiftCard.Mode = frmPopupGiftCard.GiftCardMode.RefundingCard
                frmGiftCard.MaxAmount = Me.m_decTotalOwing * -1
                If frmGiftCard.ShowDialog(Me) = DialogResult.OK Then
                    ' If(..., 0D) treats an empty cell as 0 before subtracting. For example, an
                    ' empty row with a 15.00 refund becomes -15.00.
                    dgvrPaymentRow.Cells(2).Value = CDec(If(dgvrPaymentRow.Cells(2).Value, 0D)) - frmGiftCard.Amount

                    clsBusinessLogic.ReceivePayment(SaleID, CLng(dgvrPaymentRow.Cells(0).Value), False, frmGiftCard.Amount * -1, 0, Nothing, frmGiftCard.GiftCard.GiftCardID.ToString, Nothing, Nothing)
                    Me.m_decTotalGiftCard = CDec(dgvrPaymentRow.Cells(2).Value)
                    Me.m_decGiftCardAmountRemaining = frmGiftCard.GiftCard.CurrentValue

                    If frmGiftCard.GiftCard IsNot Nothing AndAlso
                            frmGiftCard.GiftCard.CurrentValue >= modGlobals.Config.RemindGiveGiftCardMinValue Then
                        Me.m_blnShouldRemindGiftCard = True
                    End If
                End If

                UpdateTotals()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Only logs unless the loyalty app user, password and PIN are all configured. The dialog is
    ''' preset with the sale ID, the sale total and the row's amount (or the owing when the row is
    ''' empty). On OK, the amount the dialog returns is added to the row and recorded at once with
    ''' the app's transaction ID as the reference. OnSaleInPayment is raised on both OK and cancel.
    ''' </summary>
    Private Sub PerformLoyaltyApp(dgvrPaymentRow As DataGridViewRow)
        Log.LogDebug("Entered PerformLoyaltyApp:")
        For intCount As Integer = 0 To dgvrPaymentRow.Cells.Count - 1
            Log.LogDebug("    Cell #" & intCount & ": " & If(dgvrPaymentRow.Cells(intCount).Value, "<null>").ToString)
        Next

        ' Perform if user creds are available.
        If Not String.IsNullOrEmpty(modGlobals.Config.LoyaltyAppUser) AndAlso
                Not String.IsNullOrEmpty(modGlobals.Config.LoyaltyAppPass) AndAlso
                Not String.IsNullOrEmpty(modGlobals.Config.LoyaltyAppPin) Then
            Dim decAmount As Decimal

            decAmount = CType(IIf(dgvrPaymentRow.Cells(2).Value Is Nothing, Me.m_decTotalOwing, CDec(dgvrPaymentRow.Cells(2).Value)), Decimal)

            Log.LogDebug("Sale ID: " & Me.SaleID)
            Log.LogDebug("Sale Total: " & m_decTotalSale)
            Log.LogDebug("Amount: " & decAmount)

            Using frmPayment As New frmPopupPaymentLoyaltyApp
                frmPayment.SaleID = Me.SaleID
                frmPayment.SaleTotal = Me.m_decTotalSale
                frmPayment.Amount = decAmount

                Log.LogDebug("Showing Loyaltyapp form")
                If frmPayment.ShowDialog(Me) = DialogResult.OK Then
                    Log.LogDebug("Loyaltyapp screen accepted")
                    Log.LogDebug("Performing OnSaleInPayment(" & Me.SaleID & ", " & Me.m_decTotalSale & ")")
                    ApplicationMessager.OnSaleInPayment(Me.SaleID, Me.m_decTotalSale)

                    decAmount = frmPayment.Amount
                    Log.LogDebug("LA Amount: " & decAmount)
                    If dgvrPaymentRow.Cells(2).Value Is Nothing Then
                        Log.LogDebug("Setting grid amount: " & decAmount)
                        dgvrPaymentRow.Cells(2).Value = decAmount
                    Else
                        Log.LogDebug("Adding grid amount: " & decAmount)
                        ' += on the Object cell uses late binding to add the numeric value.
                        dgvrPaymentRow.Cells(2).Value += decAmount
                    End If
                    clsBusinessLogic.ReceivePayment(Me.SaleID, CType(dgvrPaymentRow.Cells(0).Value, Long), False, decAmount, 0, Nothing, CStr(frmPayment.TransactionID), Nothing, Nothing)

                    UpdateTotals()

                Else
                    Log.LogDebug("Loyaltyapp screen cancelled")
                    Log.LogDebug("Performing OnSaleInPayment(" & Me.SaleID & ", " & Me.m_decTotalSale & ")")
                    ApplicationMessager.OnSaleInPayment(Me.SaleID, Me.m_decTotalSale)
                End If
            End Using
        End If

        Log.LogDebug("Exiting PerformLoyaltyApp:")
        For intCount As Integer = 0 To dgvrPaymentRow.Cells.Count - 1
            Log.LogDebug("    Cell #" & intCount & ": " & If(dgvrPaymentRow.Cells(intCount).Value, "<null>").ToString)
        Next
    End Sub

    ''' <summary>
    ''' The loyalty dialog is capped at the current owing, and there is no separate refund path. On
    ''' OK the amount is added to the row and recorded at once with the card ID as the reference.
    ''' The card and its log entry are kept for callers through GetLoyaltyCardDeductions, and
    ''' UpdateTotals runs only on OK.
    ''' </summary>
    Private Sub PerformValtatiaLoyalty(dgvrPaymentRow As DataGridViewRow)
        Using frmPayment As New frmPopupValtatiaLoyaltyPayment
            frmPayment.SaleID = Me.SaleID
            frmPayment.MaxAmount = Me.m_decTotalOwing

            If frmPayment.ShowDialog(Me) = DialogResult.OK Then
                dgvrPaymentRow.Cells(2).Value = If(dgvrPaymentRow.Cells(2).Value, 0D) + frmPayment.Amount
                clsBusinessLogic.ReceivePayment(Me.SaleID, CLng(dgvrPaymentRow.Cells(0).Value), False, frmPayment.Amount, 0D,
                                                Nothing, frmPayment.LoyaltyCard.CardID.ToString, Nothing, Nothing)

                Me.m_lstLoyaltyCardDeductions.Add(New LoyaltyCardDeduction(frmPayment.LoyaltyCard, frmPayment.LoyaltyCardLog))

                UpdateTotals()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Manual amount entry for cheque, account, voucher and any unrecognised process type. It works
    ''' like PerformCash but without five-cent rounding, and uses the plain amount dialog for both
    ''' signs. It also writes m_decTotalCashIn, so an entry here replaces the value a cash entry
    ''' set.
    ''' </summary>
    Private Sub PerformUnknown(dgvrPaymentRow As DataGridViewRow)
        Dim decAmount As Decimal

        decAmount = CType(IIf(dgvrPaymentRow.Cells(2).Value Is Nothing, Me.m_decTotalOwing, CDec(dgvrPaymentRow.Cells(2).Value)), Decimal)
        If decAmount >= 0 Then
            Using frmTender As New frmPopupMoneyAmount("Enter amount for " & CStr(dgvrPaymentRow.Cells(1).Value).ToUpper, decAmount)
                If frmTender.ShowDialog(Me) = DialogResult.OK Then
                    If frmTender.IsBlank Then
                        decAmount = 0
                    Else
                        decAmount = frmTender.Value
                    End If
                    If decAmount = 0 Then
                        dgvrPaymentRow.Cells(2).Value = Nothing
                        Me.m_decTotalCashIn = 0
                    Else
                        dgvrPaymentRow.Cells(2).Value = decAmount
                        Me.m_decTotalCashIn = decAmount
                    End If
                    UpdateTotals()
                End If
            End Using
        Else
            Using frmTender As New frmPopupMoneyAmount("Enter amount for " & CStr(dgvrPaymentRow.Cells(1).Value).ToUpper, decAmount * -1)
                If frmTender.ShowDialog(Me) = DialogResult.OK Then
                    If frmTender.IsBlank Then
                        decAmount = 0
                    Else
                        decAmount = frmTender.Value * -1
                    End If
                    If decAmount = 0 Then
                        dgvrPaymentRow.Cells(2).Value = Nothing
                        Me.m_decTotalCashIn = 0
                    Else
                        dgvrPaymentRow.Cells(2).Value = decAmount
                        Me.m_decTotalCashIn = decAmount
                    End If
                    UpdateTotals()
                End If
            End Using
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Card and log entry produced by one Valtatia loyalty payment. Both are set once in the
    ''' constructor and read by callers after the dialog closes.
    ''' </summary>
    Public Class LoyaltyCardDeduction
        Public Sub New(plcCard As PosLoyaltyCard, plclLog As PosLoyaltyCardLog)
            _LoyaltyCard = plcCard
            _LoyaltyCardLog = plclLog
        End Sub

        Public ReadOnly Property LoyaltyCard As PosLoyaltyCard

        Public ReadOnly Property LoyaltyCardLog As PosLoyaltyCardLog
    End Class

    ''' <summary>
    ''' One surcharge on a payment, tied through PosPaymentsTransactionID to the payments
    ''' transaction it was recorded with. This form builds the description as the payment
    ''' description followed by "surcharge" and the amount formatted as currency in brackets.
    ''' </summary>
    Public Class Surcharge
        Public Sub New(gPosPaymentsTransactionID As Guid, intPaymentTypeID As Integer, strDescription As String, decAmount As Decimal)
            _PosPaymentsTransactionID = gPosPaymentsTransactionID
            _PaymentTypeID = intPaymentTypeID
            _Description = strDescription
            _Amount = decAmount
        End Sub

        Public ReadOnly Property PosPaymentsTransactionID As Guid
        Public ReadOnly Property PaymentTypeID As Integer
        Public ReadOnly Property Description As String
        Public ReadOnly Property Amount As Decimal
    End Class
End Class

' Runs a popup for paying with loyalty points: the cashier enters an amount, the form starts a
' transaction through LoyaltyAppManager and shows its token as a QR code, and the user can then
' confirm completion, cancel, retry after an error or print a voucher. The form moves between four
' pages of mpcContainer (amount, comms while waiting, QR and error). Each network call runs on a
' background task through the three wrapper functions at the end. m_tTransaction and m_lavVoucher
' are set together after a successful Pay and are read by the status, cancel, print and
' customer-display handlers, so those handlers depend on a transaction having been started. The
' caller reads DialogResult, which is set to OK only when the status check reports Complete.
Imports Valtatia.LoyaltyAppApi
Imports Valtatia.Logging

Public Class frmPopupPaymentLoyaltyApp

    ''' <summary>
    ''' The current loyalty transaction, which is Nothing until a Pay call succeeds and is replaced
    ''' by each successful retry.
    ''' </summary>
    Private m_tTransaction As Valtatia.LoyaltyAppApi.Transaction
    ''' <summary>
    ''' The voucher layout built from VoucherSpend.xml for the current transaction and printed by
    ''' butPrint.
    ''' </summary>
    Private m_lavVoucher As LoyaltyAppVoucher
    Public Property SaleID As Long
    Public Property SaleTotal As Decimal
    ''' <summary>
    ''' An optional amount preset by the caller; once entry is accepted it holds the value that was
    ''' actually sent to Pay.
    ''' </summary>
    Public Property Amount As Decimal

    Public ReadOnly Property Transaction As Valtatia.LoyaltyAppApi.Transaction
        Get
            Return m_tTransaction
        End Get
    End Property

    Public ReadOnly Property Voucher As LoyaltyAppVoucher
        Get
            Return m_lavVoucher
        End Get
    End Property

    Public ReadOnly Property TransactionID As Integer
        Get
            ' Returns -1 as a sentinel while no transaction has been started.
            If m_tTransaction IsNot Nothing Then
                Return m_tTransaction.TransactionID
            End If
            Return -1
        End Get
    End Property

    Public Sub New()
        ' Size minus ClientSize is the width and height of the border and title bar, so adding
        ' 424x619 makes the client area exactly that size.
        Me.Size = Me.Size - Me.ClientSize + New Drawing.Size(424, 619)

        ' This call is required by the designer.
        InitializeComponent()
    End Sub

    Private Sub frmPopupPaymentLoyaltyApp_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        g_objDisplayManager.CheckFormBounds(Me)

        Me.atmManager.EnrolledTextboxes.AddRange({txtAmount})
        Me.atmManager.ActiveTextbox = txtAmount

        ' Check for an amount value set by the caller
        If Amount > 0 Then
            Log.LogDebug("Loyaltyapp form start: Amount set to " & Amount.ToString)
            ' Only a positive preset is copied into the box; a preset of zero or less leaves the
            ' box as designed.
            txtAmount.Text = Amount.ToString
        Else
            Log.LogDebug("Loyaltyapp form start: Amount not set")

        End If

        ' The form opens on the amount page whether or not an amount was preset.
        mpcContainer.SelectedPage = mppAmount


    End Sub

    Private Sub cbShowCustomer_CheckedChanged(sender As Object, e As EventArgs) Handles cbShowCustomer.CheckedChanged
        ' This branch reads the token and points of m_tTransaction, so it relies on a transaction
        ' having been started; unchecking sends the sale's ID and total to the customer display
        ' instead.
        If cbShowCustomer.Checked Then
            ApplicationMessager.OnSaleInLoyaltyApp(False, m_tTransaction.Token, Amount, m_tTransaction.PointsSpent)

        Else
            ApplicationMessager.OnSaleInPayment(SaleID, SaleTotal)
        End If

        Log.LogDebug("Loyaltyapp form: Show customer: " & cbShowCustomer.Checked)
    End Sub

    Private Sub butAmountCancel_Click(sender As Object, e As EventArgs) Handles butAmountCancel.Click
        Log.LogDebug("Loyaltyapp form: butAmountCancel clicked!")
        DialogResult = DialogResult.Cancel
    End Sub

    Private Sub butPrint_Click(sender As Object, e As EventArgs) Handles butPrint.Click
        Log.LogDebug("Loyaltyapp form: Printing voucher")

        Try
            Dim pageWidth As Integer = PosHardware.PrinterWidthPixels1

            Log.LogDebug("Loyaltyapp form: Printing voucher - Width: " & pageWidth)

            If pageWidth > 0 Then
                ' The bitmap is rendered at the printer's pixel width and disposed after printing;
                ' a width of zero or less skips printing without a message.
                Using bmp As Bitmap = m_lavVoucher.RenderReceptBitmap(pageWidth)
                    PosHardware.ReceiptPrint1Bitmap(bmp, Me)  ' pass form so the error can be handled by form
                End Using
            End If
        Catch ex As Exception
            Log.LogError("Loyaltyapp form: Error printing voucher", ex)
            MsgBox("An error ocurred when printing the Loyaltp app voucher." & vbCrLf & vbCrLf & ex.GetType.Name & ": " & ex.Message, vbCritical, "Error")
        End Try

    End Sub

    Private Sub butErrorCancel_Click(sender As Object, e As EventArgs) Handles butErrorCancel.Click
        Log.LogDebug("Loyaltyapp form: Cancelled out of error screen")
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub txtAmount_TextChanged(sender As Object, e As EventArgs) Handles txtAmount.TextChanged
        ' Clears the red highlight set by a rejected amount as soon as the text is edited.
        txtAmount.BackColor = Color.FromKnownColor(KnownColor.Window)
    End Sub

    Private Function myGetTransactionStaus() As TransactionStatusEnum
        Log.LogDebug("Loyaltyapp form: Executing GetTransactionStaus(" & m_tTransaction.TransactionID.ToString & ")")
        ' Blocking call that is run off the UI thread by GetTransactionStatus.
        Return LoyaltyAppManager.CheckStatus(m_tTransaction)
    End Function

    Private Sub myCancelTransaction()
        Log.LogDebug("Loyaltyapp form: Executing CancelTransaction(" & m_tTransaction.TransactionID.ToString & ")")
        LoyaltyAppManager.Cancel(m_tTransaction)
    End Sub


    Private Async Sub atmManager_EnterChainEndReached(sender As Object, e As EventArgs) Handles atmManager.EnterChainEndReached
        Log.LogDebug("Loyaltyapp form: Amount entry complete")
        ' Decimal.TryParse writes to Amount through VB's copy-back of a ByRef property argument.
        ' For example, "12.50" sets Amount to 12.50 and continues. Text that fails IsNumeric never
        ' reaches TryParse and is flagged red.
        If IsNumeric(txtAmount.Text) AndAlso txtAmount.Text.Length > 0 AndAlso Decimal.TryParse(txtAmount.Text, Amount) Then
            Log.LogDebug("Loyaltyapp form: Amount accepted, value is: " & Amount)
            ' The comms page stays up while Pay runs on a background task. After the Await,
            ' execution resumes on the form's thread, so pages and the QR control can be updated
            ' directly.
            mpcContainer.SelectedPage = mppComms
            Try
                Log.LogDebug("Loyaltyapp form: Starting pay-with-points")
                m_tTransaction = Await BeginPayWithPoints(Amount)
                Log.LogDebug("Loyaltyapp form: Creating voucher layout")
                ' The voucher is built only after Pay returns, so a failed Pay leaves any earlier
                ' transaction and voucher unchanged.
                m_lavVoucher = New LoyaltyAppVoucher("VoucherSpend.xml", m_tTransaction)

                Log.LogDebug("Loyaltyapp form: Displaying transaction QR code")
                qcdCode.QrCodeData = m_tTransaction.Token
                mpcContainer.SelectedPage = mppQr

            Catch ex As Exception
                Log.LogError("Loyaltyapp form: Error executing BeginPayWithPoints", ex)
                ' Any exception from Pay or from building the voucher is shown on the error page,
                ' where butErrorRetry repeats the same steps.
                lblErrorMessage.Text = ex.Message
                mpcContainer.SelectedPage = mppError
            End Try

        Else
            txtAmount.BackColor = Color.Red
            Beep()
        End If
    End Sub

    Private Async Sub butQrCheckCompleted_Click(sender As Object, e As EventArgs) Handles butQrCheckCompleted.Click
        Try
            mpcContainer.SelectedPage = mppComms
            Log.LogDebug("Loyaltyapp form: Checking for transaction complete")
            ' Any status other than Complete, and any exception, returns the user to the QR page
            ' so the check can be repeated.
            If Await GetTransactionStatus() = TransactionStatusEnum.Complete Then
                Log.LogDebug("Loyaltyapp form: Transaction is complete!")
                DialogResult = DialogResult.OK
            Else
                mpcContainer.SelectedPage = mppQr
            End If
        Catch ex As Exception
            Log.LogError("Loyaltyapp form: Error checking for transaction complete", ex)
            mpcContainer.SelectedPage = mppQr
        End Try
    End Sub

    Private Async Sub butQrCancel_Click(sender As Object, e As EventArgs) Handles butQrCancel.Click
        Log.LogDebug("Loyaltyapp form: butQrCancel clicked")

        If MsgBox("Are you sure you want to cancel this transaction?", vbQuestion + vbYesNo, "Cancel") = vbYes Then
            mpcContainer.SelectedPage = mppComms
            Log.LogDebug("Loyaltyapp form: Cancelling transaction")

            ' A failure while cancelling is shown; Retry returns to the QR page, so the transaction can still be checked or cancelled, and Cancel closes the form.
            Try
                Await CancelTransaction()
            Catch ex As Exception
                Log.LogError("Loyaltyapp form: Error cancelling transaction", ex)
                If MsgBox("An error ocurred when cancelling the Loyalty app transaction." & vbCrLf & vbCrLf & ex.GetType.Name & ": " & ex.Message, vbCritical + vbRetryCancel, "Error") = vbRetry Then
                    mpcContainer.SelectedPage = mppQr
                    Return
                End If
            End Try

            ' Reached after a successful cancel, or when the user picks Cancel in the error box,
            ' so the form closes in both cases.
            Log.LogDebug("Loyaltyapp form: DialogResult=Cancel")
            DialogResult = DialogResult.Cancel

        End If

    End Sub

    Private Async Sub butErrorRetry_Click(sender As Object, e As EventArgs) Handles butErrorRetry.Click
        mpcContainer.SelectedPage = mppComms

        Log.LogDebug("Loyaltyapp form: Retrying transaction")
        Try
            ' Repeats Pay with the Amount accepted earlier, and replaces the stored transaction
            ' and voucher only if it succeeds.
            m_tTransaction = Await BeginPayWithPoints(Amount)
            m_lavVoucher = New LoyaltyAppVoucher("VoucherSpend.xml", m_tTransaction)

            qcdCode.QrCodeData = m_tTransaction.Token
            mpcContainer.SelectedPage = mppQr


        Catch ex As Exception
            Log.LogError("Loyaltyapp form: Error retrying voucher", ex)
            lblErrorMessage.Text = ex.Message
            mpcContainer.SelectedPage = mppError

        End Try
    End Sub


    Private Async Function BeginPayWithPoints(decAmount As Decimal) As Task(Of Valtatia.LoyaltyAppApi.Transaction)
        ' StartNew runs the blocking Pay call on a thread-pool thread, and the lambda captures
        ' decAmount. An exception thrown inside it is rethrown at the Await.
        Return Await Task(Of Valtatia.LoyaltyAppApi.Transaction).Factory.StartNew(Function()
                                                                                     Log.LogDebug("Loyaltyapp form: Executing BeginPayWithPoints(" & decAmount & ")")
                                                                                     Return LoyaltyAppManager.Pay(decAmount)
                                                                                 End Function)

    End Function

    Private Async Function GetTransactionStatus() As Task(Of TransactionStatusEnum)
        ' Uses the same pattern as BeginPayWithPoints: the blocking status and cancel calls run
        ' off the UI thread, and their exceptions surface at the caller's Await.
        Return Await Task(Of TransactionStatusEnum).Factory.StartNew(AddressOf myGetTransactionStaus)
    End Function

    Private Async Function CancelTransaction() As Task
        Await Task.Factory.StartNew(AddressOf myCancelTransaction)
    End Function

End Class

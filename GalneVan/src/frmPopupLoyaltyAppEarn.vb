' Requests a loyalty-app earn transaction for Amount, shows its token as a QR code, and offers
' retry or cancel when the request fails. StartProcess switches the multi-page container between
' the comms page while waiting, the QR page on success and the error page on failure. Amount must
' be set before the form loads, because loading starts the request. The transaction and voucher
' fields are filled only after a successful request, and the display checkbox and print handler
' read them.
Imports Valtatia.CommonUtils.StringEx
Imports Valtatia.Controls.MultiPageContainer
Imports Valtatia.PosHardwareInterface.API
Imports Newtonsoft.Json
Imports Valtatia.POS.ReceiptRendering

Public Class frmPopupLoyaltyAppEarn
    Public Property Amount As Decimal

    Private m_tTransaction As Valtatia.LoyaltyAppApi.Transaction
    Public ReadOnly Property Transaction As Valtatia.LoyaltyAppApi.Transaction
        Get
            Return m_tTransaction
        End Get
    End Property

    Private m_lavVoucher As LoyaltyAppVoucher
    Public ReadOnly Property Voucher As LoyaltyAppVoucher
        Get
            Return m_lavVoucher
        End Get
    End Property

    ''' <summary>
    ''' The request starts once the form bounds are checked.
    ''' </summary>
    Private Sub frmPopupPaymentLoyaltyApp_Load(sender As Object, e As EventArgs) Handles Me.Load
        GalneVan.g_objDisplayManager.CheckFormBounds(Me)
        StartProcess()
    End Sub

    Private Sub butPrint_Click(sender As Object, e As EventArgs)
        Try
            Dim intPrinterWidth As Integer = PosHardware.PrinterWidthPixels1
            If intPrinterWidth > 0 Then
                ' Printing is skipped when the printer width is zero or less, and Using disposes
                ' the rendered bitmap afterwards.
                Using bmpVoucher As Bitmap = m_lavVoucher.RenderReceptBitmap(intPrinterWidth)
                    PosHardware.ReceiptPrint1Bitmap(bmpVoucher, Me)
                End Using
            End If
        Catch ex As Exception
            MsgBox("An error ocurred when printing the Loyaltp app voucher." & vbCrLf & vbCrLf & ex.GetType.Name & ": " & ex.Message, vbCritical, "Error")
        End Try
    End Sub

    Private Sub cbShowCustomer_CheckedChanged(sender As Object, e As EventArgs) Handles cbShowCustomer.CheckedChanged
        If cbShowCustomer.Checked Then
            ' Shows the token, amount and earned points on the customer display, using the
            ' transaction from the last successful request.
            ApplicationMessager.OnSaleInLoyaltyApp(True, m_tTransaction.Token, Amount, m_tTransaction.PointsEarned)
        Else
            ApplicationMessager.OnSaleIdle()
        End If
    End Sub

    Private Sub butClose_Click(sender As Object, e As EventArgs) Handles butClose.Click
        ' Setting DialogResult closes the modal dialog, and OK reports a completed earn.
        DialogResult = DialogResult.OK
    End Sub

    Private Sub butErrorRetry_Click(sender As Object, e As EventArgs) Handles butErrorRetry.Click
        StartProcess()
    End Sub

    Private Sub butErrorCancel_Click(sender As Object, e As EventArgs) Handles butErrorCancel.Click
        DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' A retry reruns the whole sequence, which replaces the transaction and voucher.
    ''' </summary>
    Private Async Sub StartProcess()
        mpcContainer.SelectedPage = mppComms
        Try
            ' The await resumes on the UI thread, so the control updates below are made there.
            m_tTransaction = Await BeginPayWithCash(Amount)
            qcdCode.QrCodeData = m_tTransaction.Token
            m_lavVoucher = New LoyaltyAppVoucher("VoucherEarn.xml", m_tTransaction)
            mpcContainer.SelectedPage = mppQr
        Catch ex As Exception
            lblErrorMessage.Text = ex.Message
            mpcContainer.SelectedPage = mppError
        End Try
    End Sub

    Private Async Function BeginPayWithCash(decAmount As Decimal) As Task(Of Valtatia.LoyaltyAppApi.Transaction)
        ' Earn runs on a worker thread so the form stays responsive, and the await rethrows its
        ' exceptions into StartProcess's Catch.
        Return Await Task(Of Valtatia.LoyaltyAppApi.Transaction).Factory.StartNew(Function() LoyaltyAppManager.Earn(decAmount))
    End Function
End Class

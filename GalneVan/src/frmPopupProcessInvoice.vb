' Captures an invoice number, weight and amount through an on-screen keypad, then records the
' invoice as a one-line sale and takes payment for it. Every text change revalidates all three
' fields and enables the tender button only when all of them pass. The keypad's Enter moves
' through number, weight and amount, then clicks tender. The tender handler reads the validated
' values held in the private fields, saves the sale, runs the tender dialog, and then either
' completes the sale with payments, surcharges, receipt and change, or cancels it.
Imports System.Globalization
Imports Valtatia.Barcoding

Public Class frmPopupProcessInvoice

    ''' <summary>
    ''' Filled by reference from the validators and written only on success, so each field keeps the
    ''' last value that passed validation.
    ''' </summary>
    Private m_strNumber As String
    Private m_decWeight As Decimal
    Private m_decAmount As Decimal

    ''' <summary>
    ''' Exposes the validated values after the form closes with OK.
    ''' </summary>
    Public ReadOnly Property InvoiceNumber As String
        Get
            Return m_strNumber
        End Get
    End Property

    Public ReadOnly Property InvocieWeight As Decimal
        Get
            Return m_decWeight
        End Get
    End Property

    Public ReadOnly Property InvocieAmount As Decimal
        Get
            Return m_decAmount
        End Get
    End Property

    Private Sub frmPopupProcessInvoice_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        Using objTrace As New TraceObject
            g_objDisplayManager.CheckFormBounds(Me)

            ' Keypad input starts in the number box; the Enter handler below moves the active box
            ' forward from there.
            atmManager.EnrolledTextboxes.AddRange(New TextBox() {txtNumber, txtWeight, txtAmount})
            atmManager.ActiveTextbox = txtNumber
        End Using

    End Sub

    Private Function ValidateInputCurrency(ByVal strAmount As String, ByRef decAmount As Decimal) As Boolean
        Using objTrace As New TraceObject
            Try
                Dim decValue As Decimal
                ' Currency style accepts a currency symbol, group separators and parentheses in
                ' the current culture, so text produced by ToString("C2") parses back. For
                ' example, "($5.00)" parses to -5 and is rejected by the non-negative test.
                If Decimal.TryParse(strAmount, NumberStyles.Currency, Nothing, decValue) AndAlso decValue >= 0 Then
                    decAmount = decValue
                    Return True
                End If
            Catch ex As Exception
            End Try
            Return False
        End Using
    End Function

    Private Function ValidateInputWeight(ByVal strAmount As String, ByRef decAmount As Decimal) As Boolean
        Using objTrace As New TraceObject
            Try
                Dim decValue As Decimal
                ' Default parsing accepts plain numbers such as "2.5" but not a currency symbol;
                ' negative weights are rejected.
                If Decimal.TryParse(strAmount, decValue) AndAlso decValue >= 0 Then
                    decAmount = decValue
                    Return True
                End If
            Catch ex As Exception
            End Try
            Return False
        End Using
    End Function

    Private Function ValidateInputNumberString(ByVal strAmount As String, ByRef strNumber As String) As Boolean
        Using objTrace As New TraceObject
            Try
                ' Rejecting exponent, decimal point and minus sign narrows numeric text to
                ' whole-number input such as "00123". The text is kept as a string, so leading
                ' zeros survive.
                If (IsNumeric(strAmount) AndAlso Not strAmount.Contains("e") AndAlso Not strAmount.Contains("E") AndAlso Not strAmount.Contains(".") AndAlso Not strAmount.Contains("-")) Then
                    strNumber = strAmount
                    Return True
                End If
            Catch ex As Exception
            End Try
        End Using
        Return False
    End Function

    Private Function ValidateForm() As Boolean
        Using objTrace As New TraceObject
            ' Plain And, not AndAlso, runs every validator, so each field is refreshed even when
            ' an earlier field fails.
            Dim boolOK As Boolean = ValidateInputNumberString(txtNumber.Text, m_strNumber) And ValidateInputWeight(txtWeight.Text, m_decWeight) And ValidateInputCurrency(txtAmount.Text, m_decAmount)
            butTender.Enabled = boolOK
            Return boolOK
        End Using
    End Function

    Private Sub Textbox_TextChanged(sender As Object, e As System.EventArgs) Handles txtAmount.TextChanged, txtNumber.TextChanged, txtWeight.TextChanged
        Using objTrace As New TraceObject
            ValidateForm()
        End Using
    End Sub

    ''' <summary>
    ''' Enter advances only when the current box is valid, so the user cannot move past bad input
    ''' with the keypad.
    ''' </summary>
    Private Sub kpKeypad_InputEnter() Handles kpKeypad.InputEnter
        Using objTrace As New TraceObject
            If (atmManager.ActiveTextbox IsNot Nothing) Then
                If (atmManager.ActiveTextbox Is txtNumber) Then
                    If (ValidateInputNumberString(atmManager.ActiveTextbox.Text, m_strNumber)) Then
                        atmManager.ActiveTextbox = txtWeight
                        txtWeight.Focus()
                        txtWeight.SelectAll()
                    End If
                ElseIf (atmManager.ActiveTextbox Is txtWeight) Then
                    ' A blank weight becomes "0.000", so pressing Enter on an empty box accepts
                    ' zero weight.
                    If (atmManager.ActiveTextbox.Text.Length = 0) Then
                        atmManager.ActiveTextbox.Text = 0D.ToString("F3")
                    End If
                    If (ValidateInputWeight(txtWeight.Text, m_decWeight)) Then
                        ' Normalises the display to three decimals, e.g. "2.5" becomes "2.500".
                        txtWeight.Text = m_decWeight.ToString("F3")

                        atmManager.ActiveTextbox = txtAmount
                        txtAmount.Focus()
                        txtAmount.SelectAll()
                    End If
                ElseIf (atmManager.ActiveTextbox Is txtAmount) Then
                    If (atmManager.ActiveTextbox.Text.Length = 0) Then
                        ' A blank amount becomes zero formatted in the current culture's currency,
                        ' which the currency validator parses back.
                        atmManager.ActiveTextbox.Text = 0D.ToString("C2")
                    End If
                    If (ValidateInputCurrency(txtAmount.Text, m_decAmount)) Then
                        ' Reformats the entry as currency, e.g. "12.5" shows as "$12.50" under an
                        ' en-US culture.
                        txtAmount.Text = m_decAmount.ToString("C2")

                        ' Rechecks all three fields before tendering, since the number or weight
                        ' may have been edited after Enter moved past them.
                        If (ValidateForm()) Then
                            atmManager.ActiveTextbox = Nothing
                            butTender.Focus()
                            butTender.PerformClick()
                        End If
                    End If
                End If
            End If
        End Using
    End Sub

    Private Sub butTender_Click(sender As Object, e As EventArgs) Handles butTender.Click
        Using objTrace As New TraceObject
            Dim objSale As DbPcsSale = Nothing
            Try
                ' Writes the validated values back into the boxes; the number box text is used
                ' below as the invoice number and in the line description.
                txtNumber.Text = m_strNumber
                txtAmount.Text = m_decAmount.ToString("C2")

                Dim strProductCode As String
                Dim objProduct As Product = Nothing
                ' The configured value is tried first as a product code and then as a barcode
                ' mapped to a code. Any failure shows a message and returns before anything is
                ' saved.
                If (String.IsNullOrWhiteSpace(Config.DefaultSaleAccountProduct)) Then
                    MessageBox.Show(Me, "Product used for recording invoices is not configured. Please inform your manager.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return
                ElseIf (Cache.ProductsByCode.ContainsKey(Config.DefaultSaleAccountProduct)) Then
                    objProduct = Cache.ProductsByCode(Config.DefaultSaleAccountProduct)
                ElseIf (Cache.BarcodeToProductCode.ContainsKey(Config.DefaultSaleAccountProduct)) Then
                    strProductCode = Cache.BarcodeToProductCode(Config.DefaultSaleAccountProduct)
                    If (Cache.ProductsByCode.ContainsKey(strProductCode)) Then
                        objProduct = Cache.ProductsByCode(strProductCode)
                    Else
                        MessageBox.Show(Me, "Product used for recording invoices was not found or is not active. Please inform your manager.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return
                    End If
                Else
                    MessageBox.Show(Me, "Product used for recording invoices was not found or is not active. Please inform your manager.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return
                End If

                Dim objSurchargeProduct As Product = Nothing
                ' The surcharge product is optional. Without it, tender surcharges are neither
                ' recorded as rows nor added to the total.
                If (Not String.IsNullOrEmpty(Config.SurchargeProductPLU) AndAlso Cache.ProductsByCode.ContainsKey(Config.SurchargeProductPLU)) Then
                    objSurchargeProduct = Cache.ProductsByCode(Config.SurchargeProductPLU)
                End If

                ' Starts at zero and is incremented before each row, so the invoice line is 1 and
                ' any surcharge lines are 2, 3 and so on.
                Dim SaleProductID As Integer
                Using sqlConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlConnection.Open()
                    objSale = CreateSaleObject(g_lngShiftID, 1, 1, 1, String.Empty)
                    ' The sale is saved with the invoice amount as its grand total before payment
                    ' is taken, so the tender dialog can refer to its ID.
                    objSale.fldSaleInvoiceNumber = txtNumber.Text
                    objSale.fldSaleGrandTotalEx = m_decAmount
                    objSale.Save(sqlConnection, Nothing)

                    SaleProductID += 1
                    ' A single line of quantity 1 carries the weight and amount. Its description
                    ' gets the invoice number appended, e.g. "Account (Invoice #00123)".
                    Dim objSaleProduct As DbPcsSaleProduct = CreateSaleProductObject(objSale.fldSaleID, SaleProductID, objProduct.Barcode, objProduct.ProductCode, False, 1, m_decWeight, objProduct.Description & " (Invoice #" & txtNumber.Text & ")", m_decAmount, 0, False)
                    objSaleProduct.fldSaleProductCostPrice = m_decAmount
                    objSaleProduct.fldSaleProductManualWeight = True
                    objSaleProduct.fldSaleProductManualPrice = True
                    objSaleProduct.Save(sqlConnection, Nothing)

                    sqlConnection.Close()
                End Using

                ' Announces the sale as in payment before the tender dialog opens.
                ApplicationMessager.OnSaleInPayment(objSale.fldSaleID, m_decAmount)

                Using frmTender As New frmPopupTender(m_decAmount, objSale.fldSaleID)
                    If (frmTender.ShowDialog(g_objDisplayManager.PrimaryForm) = Windows.Forms.DialogResult.OK) Then
                        Dim dicPayments As Dictionary(Of Long, Decimal) = frmTender.GetPaymentList()
                        Dim aryFees() As frmPopupTender.Surcharge = frmTender.GetSurcharges()
                        Dim decTotalSurcharges As Decimal
                        Using objConnection As New SqlClient.SqlConnection(g_strConnectionString)
                            objConnection.Open()

                            ' Each fee becomes its own surcharge row, and the sale total is raised
                            ' by their sum. For example, an amount of 100.00 with fees of 1.50 and
                            ' 0.50 saves a grand total of 102.00.
                            If (objSurchargeProduct IsNot Nothing AndAlso aryFees IsNot Nothing AndAlso aryFees.Length > 0) Then
                                For Each objFee As frmPopupTender.Surcharge In aryFees
                                    SaleProductID += 1
                                    Dim objSaleProductSurcharge As DbPcsSaleProduct = CreateSaleProductObject(objSale.fldSaleID, SaleProductID, objSurchargeProduct.Barcode, objSurchargeProduct.ProductCode, False, 1, 0D, objFee.Description, objFee.Amount, 0, False)
                                    objSaleProductSurcharge.IsSurchargeRow = True
                                    objSaleProductSurcharge.Save(objConnection, Nothing)
                                    decTotalSurcharges += objFee.Amount
                                Next

                                objSale.fldSaleGrandTotalEx = m_decAmount + decTotalSurcharges
                                objSale.Save(objConnection, Nothing)
                            End If

                            ' Payments are saved, then the sale is completed and stock is reduced,
                            ' all on the same open connection.
                            SavePaymentInfo(objSale.fldSaleID, dicPayments, objConnection)
                            CompleteSale(objSale.fldSaleID, objConnection)
                            MarkItemsAsSoldAndReduceStock(objSale.fldSaleID, objConnection, Nothing)
                            objConnection.Close()
                        End Using
                        ' Clearing the reference keeps the catch block from cancelling a sale that
                        ' has already been completed if receipt printing or a later display step
                        ' throws.
                        objSale = Nothing
                        ApplicationMessager.OnSaleComplete(frmTender.SaleID, frmTender.Total, frmTender.Paid, frmTender.CashOut, frmTender.Change)

                        If (Config.ReceiptMethod = ReceiptMethodEnum.Basic) Then
                            PrintReceipt(frmTender.SaleID, Me, False, Nothing, Nothing)
                        Else
                            Using frmReceipt As New frmPopupReceipt
                                frmReceipt.SaleID = frmTender.SaleID
                                frmReceipt.Reprint = True
                                frmReceipt.ShowDialog(g_objDisplayManager.PrimaryForm)
                            End Using
                        End If

                        ApplicationMessager.OnSaleIdle()

                        ' The change display is shown only when change is due.
                        If (frmTender.Change > 0) Then
                            Using frmCash As New frmPopupCashDisplay("Change", frmTender.Change)
                                frmCash.ShowDialog(g_objDisplayManager.PrimaryForm)
                            End Using
                        End If

                        ' Setting DialogResult closes this modal popup with OK, so the caller can
                        ' read the invoice properties.
                        DialogResult = System.Windows.Forms.DialogResult.OK
                    Else
                        ' The sale was already saved before tendering, so declining payment
                        ' cancels it; the popup stays open for another attempt.
                        CancelSale(objSale.fldSaleID)

                        ApplicationMessager.OnSalePaymentCancelled(objSale.fldSaleID)
                    End If
                End Using
            Catch ex As Exception
                objTrace.Exception(ex)
                ' A sale that was created but not completed is cancelled. Errors from the
                ' cancellation itself are swallowed so the original exception is the one rethrown.
                If (objSale IsNot Nothing) Then
                    Try
                        CancelSale(objSale.fldSaleID)
                    Catch
                    End Try
                End If

                ' A bare Throw rethrows with the original stack trace.
                Throw
            End Try
        End Using
    End Sub

End Class

Option Strict On
Option Explicit On

Imports Valtatia.Logging

Partial Public Class frmSaleSalesScreen
    Inherits SaleFormBase

#Region "Product barcode entered"

    ''' <summary>
    ''' Returns True when the scan was fully handled here, and the caller must do nothing more. That
    ''' covers gift card purchase or top-up, reward redemption and invoices, and it holds even when
    ''' their popup is cancelled. Returns False when the regular path has only prepared the entry
    ''' row and still needs a quantity, weight or line total. It also returns False when a gift card
    ''' already in the sale is rejected.
    ''' </summary>
    Private Function ProductBarcodeEntered(pProduct As Product, sSpecial As Special) As Boolean
        ' Exceptions are recorded through this trace before being rethrown.
        Using om As New modPerformance.TraceObject
            ' Held for the whole method, including every modal popup, and released by Using on
            ' every exit path.
            Using tmTimeout.AcquireDisableHandle
                ' The scanner state on entry is restored in Finally. Every branch that switches
                ' the scanner off, and any exception, therefore leaves it as it was found. The
                ' Enter handler still forces it on afterwards in its own Finally.
                Dim blnWasUsingHardware As Boolean = UsesScanner
                Try
                    ' Log
                    Log.LogInfo($"Product barcode entered. PLU={pProduct.ProductCode}")

                    ' Handle special cases
                    If pProduct.ProductCode.ToUpper.Equals("GIFTCARD") Then

                        ' Buy gift card

                        ' Disable scanner until popup window is cancelled/accepted
                        Me.UsesScanner = False

                        ' Show popup window
                        Using frmGiftCard As New frmPopupGiftCard

                            ' Set mode
                            frmGiftCard.Mode = frmPopupGiftCard.GiftCardMode.BuyingCard

                            If frmGiftCard.ShowDialog(g_objDisplayManager.PrimaryForm) = DialogResult.OK Then
                                ' Check the gift card hasn't already been bought for this sale
                                If (m_smSaleManager.DsSale IsNot Nothing) AndAlso (m_smSaleManager.DsSale.dtSaleLines IsNot Nothing) Then
                                    ' This check runs before MakeSureSaleExists, so rejecting a
                                    ' duplicate never creates a sale. Only GIFTCARD lines with a
                                    ' stored card code are compared, and the comparison ignores
                                    ' case.
                                    For Each drExistingSaleLine As dsSaleEntry.dtSaleLinesRow In m_smSaleManager.DsSale.dtSaleLines.Rows
                                        If drExistingSaleLine.ProductCode.Equals("GIFTCARD", StringComparison.OrdinalIgnoreCase) Then
                                            If frmGiftCard.GiftCard IsNot Nothing AndAlso Not drExistingSaleLine.IsMetaGiftCardCodeNull AndAlso drExistingSaleLine.MetaGiftCardCode.Equals(frmGiftCard.GiftCard.Code, StringComparison.OrdinalIgnoreCase) Then
                                                AppSound.EmitProductNotFound()
                                                Using mp As New frmPopupMessage
                                                    mp.IsError = True
                                                    mp.Message = $"The scanned gift card is already in the sale.{vbCrLf}{vbCrLf}Please try again with a different card."
                                                    mp.ShowDialog(Me)
                                                End Using
                                                ' Returning False hands control back to the Enter
                                                ' handler with the entry row untouched.
                                                Return False
                                            End If
                                        End If
                                    Next
                                End If
                                ' Make sure a sale exists
                                MakeSureSaleExists()

                                ' If the popup returns OK without a card, no line is added, but
                                ' totals are still recalculated and the sale saved. The
                                ' description keeps at most the last six characters of the card
                                ' code: 1234567890 shows as "(...567890)", and codes of six
                                ' characters or fewer appear whole.
                                If frmGiftCard.GiftCard IsNot Nothing Then
                                    ' Create item description
                                    Dim strItemDescription As String = $"{pProduct.Description} ({If(frmGiftCard.GiftCard.Code.Length > 6, $"...{frmGiftCard.GiftCard.Code.Substring(frmGiftCard.GiftCard.Code.Length - 6)}", frmGiftCard.GiftCard.Code)})"

                                    ' Add to sale lines table
                                    If frmGiftCard.GiftCard.IsVariable Then
                                        ' A variable card is sold for the amount keyed in the
                                        ' popup.
                                        m_smSaleManager.AddProduct(
                                            pProduct,
                                            Nothing, Nothing,
                                            strItemDescription,
                                            1,
                                            0D,
                                            frmGiftCard.Amount,
                                            False,
                                            pProduct.Taxable,
                                            False,
                                            False,
                                            False,
                                            False,
                                            frmGiftCard.GiftCard,
                                            False,
                                            Nothing)
                                    Else
                                        ' A fixed card is sold at its InitialValue, and the keyed
                                        ' amount is not used.
                                        m_smSaleManager.AddProduct(
                                            pProduct,
                                            Nothing, Nothing,
                                            strItemDescription,
                                            1,
                                            0D,
                                            frmGiftCard.GiftCard.InitialValue,
                                            False,
                                            pProduct.Taxable,
                                            False,
                                            False,
                                            False,
                                            False,
                                            frmGiftCard.GiftCard,
                                            False,
                                            Nothing)
                                    End If

                                    ' If product has options, handle option selection now
                                    MaybeHandleProductOptionSelection(pProduct)
                                End If

                                ' Update price breaks
                                m_smSaleManager.UpdatePriceBreaks()

                                ' Update sale line totals
                                m_smSaleManager.UpdateSaleRowTotals()

                                ' Update sale header with new running total
                                m_smSaleManager.UpdateSaleTotal()

                                ' Save sale to db
                                m_smSaleManager.SaveSale(True)

                                ' Clear inputs
                                ClearInputs()

                                ' Now update the form state
                                UpdateFormState()

                                ' Check operator time - we might have just switched to session override where timeout is zero
                                CheckOperatorInstantTimeout()

                            End If
                        End Using

                        ' Return success
                        Return True

                    ElseIf pProduct.ProductCode.ToUpper.Equals("ADDGIFTCARD") Then

                        ' Load and top up gift card

                        ' Disable scanner until popup window is cancelled/accepted
                        Me.UsesScanner = False

                        ' Show popup window
                        Using frmGiftCard As New frmPopupGiftCard

                            ' Set mode
                            frmGiftCard.Mode = frmPopupGiftCard.GiftCardMode.ToppingUpCard

                            ' Display form; return if dialog not OK
                            If frmGiftCard.ShowDialog(g_objDisplayManager.PrimaryForm) <> DialogResult.OK Then
                                ' Cancelling a top-up still returns True, so the caller adds
                                ' nothing, and no sale is created.
                                Return True
                            End If

                            ' Make sure a sale exists
                            MakeSureSaleExists()

                            ' Add to sale lines table
                            m_smSaleManager.AddProduct(
                                pProduct,
                                Nothing, Nothing, Nothing,
                                1,
                                0D,
                                frmGiftCard.Amount,
                                False,
                                pProduct.Taxable,
                                False,
                                False,
                                False,
                                False,
                                frmGiftCard.GiftCard,
                                False,
                                Nothing)

                            ' If product has options, handle option selection now
                            MaybeHandleProductOptionSelection(pProduct)

                            ' Update price breaks
                            m_smSaleManager.UpdatePriceBreaks()

                            ' Update sale line totals
                            m_smSaleManager.UpdateSaleRowTotals()

                            ' Update sale header with new running total
                            m_smSaleManager.UpdateSaleTotal()

                            ' Save sale to db
                            m_smSaleManager.SaveSale(True)

                            ' Clear inputs
                            ClearInputs()

                            ' Now update the form state
                            UpdateFormState()

                            ' Check operator time - we might have just switched to session override where timeout is zero
                            CheckOperatorInstantTimeout()

                        End Using

                        ' Return success
                        Return True

                    ElseIf pProduct.ProductCode.ToUpper.Equals("EBERREDEEM") Then

                        ' Handle special cases
                        Me.UsesScanner = False

                        ' Redeem Eber QR codes
                        DoEberRedeem()

                        ' Return success
                        Return True

                    ElseIf pProduct.Barcode = Config.DefaultSaleAccountProduct Then

                        ' Handle special cases
                        Me.UsesScanner = False

                        ' Scan invoice

                        ' Make sure a sale exists
                        MakeSureSaleExists()

                        ' Check a sale doesn't already have an invoice settled against it
                        If String.IsNullOrEmpty(m_smSaleManager.Sale.fldSaleInvoiceNumber) Then

                            ' Show popup window
                            Using frmInvoice As New frmPopupInvoice
                                ' MakeSureSaleExists has already run, so opening this popup
                                ' creates a sale even if it is then cancelled. A cancel falls
                                ' through to ClearInputs and returns True. A sale takes one
                                ' invoice: the header number must be empty to get here, and it is
                                ' set before the line is added.
                                If frmInvoice.ShowDialog(g_objDisplayManager.PrimaryForm) = DialogResult.OK Then

                                    ' Save invoice number to sale header
                                    m_smSaleManager.Sale.fldSaleInvoiceNumber = frmInvoice.InvoiceNumber

                                    ' Add to sale lines table
                                    m_smSaleManager.AddProduct(
                                        pProduct,
                                        Nothing, Nothing,
                                        $"{pProduct.Description} (Invoice #{frmInvoice.InvoiceNumber})",
                                        1,
                                        frmInvoice.InvocieWeight,
                                        frmInvoice.InvocieAmount,
                                        False,
                                        pProduct.Taxable,
                                        True, True, False,
                                        False, Nothing,
                                        False, Nothing)

                                    ' If product has options, handle option selection now
                                    MaybeHandleProductOptionSelection(pProduct)

                                    ' Update price breaks
                                    m_smSaleManager.UpdatePriceBreaks()

                                    ' Update sale line totals
                                    m_smSaleManager.UpdateSaleRowTotals()

                                    ' Update sale header with new running total
                                    m_smSaleManager.UpdateSaleTotal()

                                    ' Save sale to db
                                    m_smSaleManager.SaveSale(True)

                                    ' Clear inputs
                                    ClearInputs()

                                    ' Now update the form state
                                    UpdateFormState()

                                    ' Check operator time - we might have just switched to session override where timeout is zero
                                    CheckOperatorInstantTimeout()

                                    ' Return success
                                    Return True

                                End If
                            End Using
                        Else

                            ' Show error to operator
                            MessageBox.Show(g_objDisplayManager.PrimaryForm, "Cannot add more than once invoice to a sale. Please remove the other invoive before adding a new one.", "Invoice", MessageBoxButtons.OK, MessageBoxIcon.Error)

                        End If

                        ' Clear inputs
                        ClearInputs()

                        ' Return success
                        Return True

                    Else

                        ' Handle regular scan case

                        ' Populate scanned item fields
                        With sdoSaleLines
                            ' The barcode cell keeps this value until ClearInputs, and the Enter
                            ' handler looks the product up again from it at every later stage.
                            .Item(sdcBarcode) = pProduct.Barcode
                            .Item(sdcDescription) = pProduct.Description
                            ' With WeightDecimalPlaces of 3 this shows 0.000.
                            .Item(sdcWeight) = 0D.ToString($"N{Config.WeightDecimalPlaces}")

                            ' Check if we have a weight-based product
                            If pProduct.WeightBased Then

                                ' Weight based item

                                ' Work out total and fix up GUI
                                .Item(sdcLineTotal) = 0D.ToString("0.00")
                                ' For a weight-based product the quantity is fixed at 1, the
                                ' weight cell is emptied and opened for entry, and the unit price
                                ' shown is inc tax.
                                sdcQuantity.Editable = False
                                .Item(sdcQuantity) = "1"
                                sdcWeight.Editable = True
                                .Item(sdcWeight) = ""
                                .Item(sdcPricePerItem) = pProduct.PricePerUnitIncTax.ToString("0.00")

                                ' Need to get weight; make sure input is focused
                                .ActiveInputColumn = sdcWeight
                                .Focus()

                            Else

                                ' Non-weight based item

                                ' Got a special on this item?
                                Dim oPricing As New Pricing(Config.TaxRate)
                                ' A special price is inc tax and the regular price is ex tax;
                                ' Pricing works out the other side using Config.TaxRate. Both
                                ' paths price a quantity of 1, so the line total previews a single
                                ' item.
                                If sSpecial IsNot Nothing Then

                                    ' Yes
                                    oPricing.UpdateProductDetails(1, pProduct.FixWeight, pProduct.WeightBased, pProduct.Taxable)
                                    oPricing.PricePerUnitIncTax = sSpecial.PriceIncTax

                                Else

                                    ' No
                                    oPricing.UpdateProductDetails(1, pProduct.FixWeight, pProduct.WeightBased, pProduct.Taxable)
                                    oPricing.PricePerUnitExTax = pProduct.PricePerUnitExTax

                                End If

                                ' Work out total and fix up GUI
                                .Item(sdcLineTotal) = oPricing.PricePerLineIncTax.ToString("0.00")
                                ' For other products the quantity opens for entry, and the weight
                                ' cell only displays the product's fixed weight.
                                sdcQuantity.Editable = True
                                .Item(sdcQuantity) = "1"
                                sdcWeight.Editable = False
                                .Item(sdcWeight) = pProduct.FixWeight.ToString($"N{Config.WeightDecimalPlaces}")
                                .Item(sdcPricePerItem) = oPricing.PricePerUnitIncTax.ToString("0.00")

                                ' Need to get quantity; make sure input is focused
                                .ActiveInputColumn = sdcQuantity
                                .Focus()

                            End If

                        End With

                        ' False means the entry row is waiting for a quantity or weight.
                        Return False
                    End If
                Catch ex As Exception
                    ' The exception is recorded and rethrown; the Enter handler reports it through
                    ' HandleError.
                    om.Exception(ex)
                    Throw
                Finally
                    ' Re-enable scanner
                    Me.UsesScanner = blnWasUsingHardware
                End Try
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Percentage-off rewards set the sale discount (DiscountType) of that percentage. Dollar-off
    ''' rewards add the configured product at quantity -1 with the reward value, so the line reduces
    ''' the sale. Product rewards add the chosen product at zero value. A missing or unknown
    ''' dollar-off PLU, or no sale discount of the percentage, shows an error and creates no sale.
    ''' </summary>
    Private Sub DoEberRedeem()
        Using frmEberRedeem As New frmPopupEberRedeem
            Using tmTimeout.AcquireDisableHandle
                If frmEberRedeem.ShowDialog(g_objDisplayManager.PrimaryForm) = DialogResult.OK Then

                    Select Case frmEberRedeem.RewardType
                        Case frmPopupEberRedeem.RewardTypeEnum.PercentageOffReward

                            ' The sale discount of the reward's percentage takes it off the sale
                            Dim dtpType As DbPcsDiscountType = Cache.DiscountTypes.FirstOrDefault(Function(t) t.fldDiscountTypePercentage.GetValueOrDefault() * 100D = frmEberRedeem.RewardValue)
                            If dtpType IsNot Nothing Then
                                MakeSureSaleExists()
                                m_smSaleManager.Sale.fldDiscountTypeID = dtpType.fldDiscountTypeID
                                m_smSaleManager.UpdateSaleTotal()
                                m_smSaleManager.SaveSale(True)
                                UpdateFormState()
                            Else
                                MessageBox.Show(g_objDisplayManager.PrimaryForm, $"There is no sale discount of {frmEberRedeem.RewardValue}%. Please ask your manager to add one.", "Eber Redeem", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End If

                        Case frmPopupEberRedeem.RewardTypeEnum.DollarOffReward

                            ' A dollar-off product is required
                            If Not String.IsNullOrEmpty(Config.EberDollarOffPLU) Then

                                ' Looked up by product code, not by barcode.
                                Dim dollarOffProduct As Product = Cache.GetProductByCode(Config.EberDollarOffPLU)
                                If dollarOffProduct IsNot Nothing Then

                                    ' Make sure a sale exists
                                    MakeSureSaleExists()

                                    ' Add to sale lines table (use dollar-off product and reward value)
                                    m_smSaleManager.AddProduct(dollarOffProduct, Nothing, String.Empty, $"Eber: {frmEberRedeem.RewardName}", -1, 0D, frmEberRedeem.RewardValue, False, True, False, False, False, False, Nothing, False, Nothing)

                                    ' If product has options, handle option selection now
                                    MaybeHandleProductOptionSelection(dollarOffProduct)

                                    ' Update price breaks
                                    m_smSaleManager.UpdatePriceBreaks()

                                    ' Update sale line totals
                                    m_smSaleManager.UpdateSaleRowTotals()

                                    ' Update sale header with new running total
                                    m_smSaleManager.UpdateSaleTotal()

                                    ' Save sale to db
                                    m_smSaleManager.SaveSale(True)

                                    ' Clear inputs
                                    ClearInputs()

                                    ' Now update the form state
                                    UpdateFormState()

                                    ' Check operator time - we might have just switched to session override where timeout is zero
                                    CheckOperatorInstantTimeout()

                                Else

                                    ' Error: Doesn't exist
                                    MessageBox.Show(g_objDisplayManager.PrimaryForm, "The configured dollar-off product was not found in the product database." & vbCrLf & vbCrLf & "Please ask your manager to check the product list.", "Eber Redeem", MessageBoxButtons.OK, MessageBoxIcon.Error)

                                End If
                            Else

                                ' Error: PLU not set
                                MessageBox.Show(g_objDisplayManager.PrimaryForm, "Dollar-off product PLU has not been set. Please ask your manager to specify a product for dollar-off rewards.", "Eber Redeem", MessageBoxButtons.OK, MessageBoxIcon.Error)

                            End If

                        ' The reward product is added as one item at 0.00.
                        Case frmPopupEberRedeem.RewardTypeEnum.ProductReward

                            ' Get product
                            Dim rewardProduct As Product = frmEberRedeem.RewardProduct

                            ' Make sure a sale exists
                            MakeSureSaleExists()

                            ' Add to sale lines table (0.00 value)
                            m_smSaleManager.AddProduct(rewardProduct, Nothing, String.Empty, $"Eber: {frmEberRedeem.RewardName}", 1, 0D, 0D, False, True, False, False, False, False, Nothing, False, Nothing)

                            ' If product has options, handle option selection now
                            MaybeHandleProductOptionSelection(rewardProduct)

                            ' Update price breaks
                            m_smSaleManager.UpdatePriceBreaks()

                            ' Update sale line totals
                            m_smSaleManager.UpdateSaleRowTotals()

                            ' Update sale header with new running total
                            m_smSaleManager.UpdateSaleTotal()

                            ' Save sale to db
                            m_smSaleManager.SaveSale(True)

                            ' Clear inputs
                            ClearInputs()

                            ' Now update the form state
                            UpdateFormState()

                            ' Check operator time - we might have just switched to session override where timeout is zero
                            CheckOperatorInstantTimeout()

                    End Select

                End If
            End Using
        End Using
    End Sub

#End Region

#Region "Product weight entered"

    ''' <summary>
    ''' Used both after scale weighing and after manual weight entry. When the line is then added
    ''' straight away, ClearInputs undoes these settings. When it is not, the operator is left on
    ''' line-total entry with quantity 1 and the weight shown.
    ''' </summary>
    Private Sub ProductWeightEntered(decWeight As Decimal)
        Using om As New modPerformance.TraceObject
            Try
                ' Fix-up quantity and weight fields
                sdcQuantity.Editable = False
                sdoSaleLines.Item(sdcQuantity) = "1"

                sdcWeight.Editable = False
                sdoSaleLines.Item(sdcWeight) = decWeight.ToString($"N{Config.WeightDecimalPlaces}")

                ' Need to get line total; make sure input is focused
                sdcLineTotal.Editable = True
                sdoSaleLines.Item(sdcLineTotal) = String.Empty
                sdoSaleLines.ActiveInputColumn = sdcLineTotal
                sdoSaleLines.Focus()
            Catch ex As Exception
                om.Exception(ex)
                Throw
            End Try
        End Using
    End Sub

#End Region

#Region "Product quantity entered"

    ''' <summary>
    ''' Reached only for products priced below 0.005. Quantity and weight lock, and the line total
    ''' is keyed next.
    ''' </summary>
    Private Sub ProductQuantityEntered(intQuantity As Integer)
        Using om As New modPerformance.TraceObject
            Try
                ' Fix-up quantity and weight fields
                sdcQuantity.Editable = False
                sdoSaleLines.Item(sdcQuantity) = intQuantity.ToString("G")

                ' Not adding a weight-based item yet - make weight field read-only
                sdcWeight.Editable = False

                ' Need to get total; make sure input is focused
                sdcLineTotal.Editable = True
                sdoSaleLines.Item(sdcLineTotal) = String.Empty
                sdoSaleLines.ActiveInputColumn = sdcLineTotal
                sdoSaleLines.Focus()
            Catch ex As Exception
                om.Exception(ex)
                Throw
            End Try
        End Using
    End Sub

#End Region

#Region "'Enter' key pressed on keypad entry control"

    ''' <summary>
    ''' Each Enter is dispatched on the active input column: barcode first, then weight or quantity,
    ''' then line total. The product is looked up again from the barcode cell every time. Errors are
    ''' reported through HandleError and not rethrown, and the scanner is always switched back on.
    ''' </summary>
    Private Sub kpEntry_InputEnter() Handles kpEntry.InputEnter
        Using om As New modPerformance.TraceObject
            Using tmTimeout.AcquireDisableHandle
                Try
                    ' Off while this Enter is processed; the Finally switches it on whatever its
                    ' state was before.
                    UsesScanner = False

                    Dim vrProduct As Product = Nothing
                    ' A lookup failure leaves vrProduct as Nothing, which sends the input down the
                    ' loyalty-card or not-on-file path.
                    Try
                        ' Attempt to get a product for barcode entered
                        vrProduct = BarcodeSearch.FromKeypadEntry(sdoSaleLines.Item(sdcBarcode))
                    Catch
                        ' If the barcode entered is invalid, don't annoy the user with an exception!
                    End Try

                    If vrProduct IsNot Nothing Then

                        ' Log
                        Log.LogInfo($"Enter key: PLU={vrProduct.ProductCode}")

                        ' Look up any 'specials' on this product
                        Dim sSpecial As Special
                        ' Specials are keyed by product code; a product without one gets Nothing.
                        If Cache.SpecialsByCode.ContainsKey(vrProduct.ProductCode) Then
                            sSpecial = Cache.SpecialsByCode.Item(vrProduct.ProductCode)
                        Else
                            sSpecial = Nothing
                        End If

                        ' Variables
                        Dim intQuantity As Integer
                        Dim decWeight As Decimal
                        Dim decTotal As Decimal

                        ' Check if we are waiting for barcode entry
                        If sdoSaleLines.ActiveInputColumn Is sdcBarcode Then

                            ' On False the entry row is already set up for the next input. Only
                            ' weight-based products with a ready scale skip manual entry, by being
                            ' weighed through the popup.
                            If Not ProductBarcodeEntered(vrProduct, sSpecial) Then

                                ' Could be a weight-based non-special item
                                If vrProduct.WeightBased AndAlso PosHardware.ScaleReady Then

                                    ' Get weight being entered for weight-based item
                                    Using frmGetWeight As New frmPopupGetWeight(m_smSaleManager.Sale?.fldSaleID, vrProduct, sSpecial, Nothing)
                                        ' Before the first item the sale may not exist yet, so the
                                        ' popup can receive a null sale ID.
                                        If frmGetWeight.ShowDialog(g_objDisplayManager.PrimaryForm) = DialogResult.OK Then

                                            ProductWeightEntered(frmGetWeight.NetWeight)

                                            ' A weight-based product priced at zero is not added
                                            ' here. ProductWeightEntered has already opened the
                                            ' line-total cell, so the operator keys the total and
                                            ' the next Enter goes through the line-total branch.
                                            If vrProduct.PricePerUnitExTax > 0 Then
                                                ' Make sure a sale exists
                                                MakeSureSaleExists()

                                                ' The two calls differ only in the special flag; the
                                                ' price comes from the popup's inc-tax total.
                                                If sSpecial IsNot Nothing Then
                                                    ' Add new sale line (weight-based)
                                                    m_smSaleManager.AddProduct(vrProduct, Nothing, Nothing, Nothing, 1, frmGetWeight.NetWeight, frmGetWeight.TotalPriceIncTax, True, True, False, False, True, False, Nothing, True, Nothing)
                                                Else
                                                    ' Add new sale line (weight-based)
                                                    m_smSaleManager.AddProduct(vrProduct, Nothing, Nothing, Nothing, 1, frmGetWeight.NetWeight, frmGetWeight.TotalPriceIncTax, True, True, False, False, True, False, Nothing, False, Nothing)
                                                End If

                                                ' If product has options, handle option selection now
                                                MaybeHandleProductOptionSelection(vrProduct)

                                                ' Update price breaks
                                                m_smSaleManager.UpdatePriceBreaks()

                                                ' Update sale line totals
                                                m_smSaleManager.UpdateSaleRowTotals()

                                                ' Update sale header with new running total
                                                m_smSaleManager.UpdateSaleTotal()

                                                ' Save sale to db
                                                m_smSaleManager.SaveSale(True)

                                                ' Clear inputs
                                                ClearInputs()

                                                ' Now update the form state
                                                UpdateFormState()

                                                ' Check operator time - we might have just switched to session override where timeout is zero
                                                CheckOperatorInstantTimeout()

                                            End If

                                        End If
                                    End Using

                                Else
                                    ' Does not require quantity or weight entry!
                                End If
                            End If

                        ElseIf sdoSaleLines.ActiveInputColumn Is sdcWeight Then

                            ' Zero is accepted; only negative or unparseable weights are rejected.
                            If Decimal.TryParse(sdoSaleLines.Item(sdcWeight), decWeight) AndAlso (decWeight >= 0) Then

                                ' Check if the weight entered is above the warning level
                                If (Config.ManualWeightEntryWarnLevel > 0) AndAlso (decWeight > Config.ManualWeightEntryWarnLevel) Then
                                    ' Operator has entered a weight greater than the configured warning level - show warning message
                                    ApplicationMessager.OnInvalidInput()
                                    ' The warning fires only when the level is set above zero and
                                    ' the weight exceeds it, for example a level of 10 and an
                                    ' entry of 12.5. Declining selects the weight text and returns
                                    ' with the weight cell still active, so the next Enter runs
                                    ' this check again. The prompt always shows three decimals,
                                    ' whatever WeightDecimalPlaces is.
                                    If frmPopupAsk.Ask(Me, $"You entered a weight of {decWeight:#,##0.000}kg{vbCrLf}{vbCrLf}Are you sure this is correct?", "It's Correct", "Re-enter Weight") <> DialogResult.OK Then
                                        ' Operator has decided the weight is entered incorrectly and wishes to re-enter the weight
                                        ' Ensure that the entire contents is selected when focus is returned to the text box (makes it easier to just replace existing contents of box)
                                        sdoSaleLines.SelectAll()
                                        ' Return; don't keep processing
                                        Return
                                    End If
                                End If

                                ' Save weight to GUI
                                ProductWeightEntered(decWeight)

                                ' Check whether to calculate the line price from the product weight
                                If Config.CalculatePriceFromManualWeight AndAlso
                                   ((Math.Abs(vrProduct.PricePerUnitExTax) > 0.015D) OrElse
                                    ((sSpecial IsNot Nothing) AndAlso (sSpecial.PriceIncTax > 0.015D))) Then
                                    ' Make sure a sale exists
                                    MakeSureSaleExists()

                                    ' Prices at or below 0.015 count as zero, so a line is added
                                    ' here only when the product or its special has a real price.
                                    ' Otherwise the line-total cell left open by
                                    ' ProductWeightEntered takes the total. With a special at
                                    ' 12.00 per kg and 0.750 kg entered, the line total is 9.00.
                                    If sSpecial IsNot Nothing Then
                                        ' Add new sale line
                                        m_smSaleManager.AddProduct(vrProduct, Nothing, Nothing, Nothing, 1, decWeight, sSpecial.PriceIncTax * decWeight, vrProduct.WeightBased, False, True, True, False, True, Nothing, True, vrProduct.PricePerUnitIncTax)
                                    Else
                                        ' Add new sale line
                                        m_smSaleManager.AddProduct(vrProduct, Nothing, Nothing, Nothing, 1, decWeight, vrProduct.PricePerUnitExTax * decWeight, vrProduct.WeightBased, False, True, True, False, True, Nothing, False, vrProduct.PricePerUnitIncTax)
                                    End If

                                    ' If product has options, handle option selection now
                                    MaybeHandleProductOptionSelection(vrProduct)

                                    ' Update price breaks
                                    m_smSaleManager.UpdatePriceBreaks()

                                    ' Update sale line totals
                                    m_smSaleManager.UpdateSaleRowTotals()

                                    ' Update sale header with new running total
                                    m_smSaleManager.UpdateSaleTotal()

                                    ' Save sale to db
                                    m_smSaleManager.SaveSale(True)

                                    ' Clear inputs
                                    ClearInputs()

                                    ' Now update the form state
                                    UpdateFormState()

                                    ' Check operator time - we might have just switched to session override where timeout is zero
                                    CheckOperatorInstantTimeout()

                                End If

                            Else

                                ' Show error to operator
                                ApplicationMessager.OnInputParseError()

                            End If

                        ElseIf sdoSaleLines.ActiveInputColumn Is sdcQuantity Then

                            ' A zero quantity passes. Products priced at 0.005 or more go straight
                            ' into the sale; cheaper or unpriced products move on to line-total
                            ' entry. A special's price is inc tax and the regular price is ex tax.
                            ' The last argument to FromItemPrice is True exactly when the
                            ' special's price is the one passed.
                            If Integer.TryParse(sdoSaleLines.Item(sdcQuantity), intQuantity) AndAlso (intQuantity >= 0) Then
                                ' Check whether to add products without input of line total
                                If (vrProduct.PricePerUnitExTax >= 0.005D) Then
                                    ' Add directly to sale without entering line total

                                    ' Make sure a sale exists
                                    MakeSureSaleExists()

                                    ' Add new sale line
                                    m_smSaleManager.AddProduct(vrProduct, Nothing, Nothing, Nothing, Pricing.FromItemPrice(intQuantity, vrProduct.FixWeight, vrProduct.WeightBased, vrProduct.Taxable, If(sSpecial?.PriceIncTax, vrProduct.PricePerUnitExTax), sSpecial IsNot Nothing), False, False, False, False, Nothing, sSpecial IsNot Nothing)

                                    ' If product has options, handle option selection now
                                    MaybeHandleProductOptionSelection(vrProduct)

                                    ' Update price breaks
                                    m_smSaleManager.UpdatePriceBreaks()

                                    ' Update sale line totals
                                    m_smSaleManager.UpdateSaleRowTotals()

                                    ' Update sale header with new running total
                                    m_smSaleManager.UpdateSaleTotal()

                                    ' Save sale to db
                                    m_smSaleManager.SaveSale(True)

                                    ' Clear inputs
                                    ClearInputs()

                                    ' Now update the form state
                                    UpdateFormState()

                                    ' Check operator time - we might have just switched to session override where timeout is zero
                                    CheckOperatorInstantTimeout()

                                Else
                                    ' Save quantity to GUI
                                    ProductQuantityEntered(intQuantity)
                                End If
                            Else

                                ' Show error to operator
                                ApplicationMessager.OnInputParseError()

                            End If

                        ElseIf sdoSaleLines.ActiveInputColumn Is sdcLineTotal Then

                            ' When the weight is derived from the price, it is the keyed total
                            ' divided by ProductCostPrice: 9.00 against 12.00 gives 0.75.
                            ' Non-weight products take quantity and total from the cells, and
                            ' Pricing.FromLineTotal works out the unit price.
                            If vrProduct.WeightBased Then

                                ' If configured, calculate the weight from the price that has been entered by the operator
                                If Config.CalculateWeightFromPrice AndAlso PosHardware.ScaleReady Then
                                    ' Get line total
                                    If Decimal.TryParse(sdoSaleLines.Item(sdcLineTotal), decTotal) AndAlso (decTotal >= 0) Then
                                        ' Work out weight from price
                                        If Math.Abs(vrProduct.ProductCostPrice) > 0.015D Then
                                            ' Don't calculate weight from price if vrProduct.ProductCostPrice is so small that it may be 0 when rounded to the required number of decimal places
                                            decWeight = decTotal / vrProduct.ProductCostPrice
                                        Else
                                            ' Otherwise use the entered weight; zero it if it cannot be parsed
                                            If (sdoSaleLines.Item(sdcWeight).Length > 0) AndAlso (Not Decimal.TryParse(sdoSaleLines.Item(sdcWeight), decWeight)) Then
                                                ' decWeight starts at zero from its declaration, so
                                                ' an empty weight cell and an unparseable one both
                                                ' give a zero weight. Only a parseable cell supplies
                                                ' a value.
                                                decWeight = 0D
                                            End If
                                        End If

                                        ' Make sure a sale exists
                                        MakeSureSaleExists()

                                        ' Add to sale lines table
                                        m_smSaleManager.AddProduct(vrProduct, Nothing, Nothing, Nothing, 1, decWeight, decTotal, vrProduct.WeightBased, vrProduct.Taxable, True, True, False, True, Nothing, sSpecial IsNot Nothing, vrProduct.PricePerUnitIncTax)

                                        ' If product has options, handle option selection now
                                        MaybeHandleProductOptionSelection(vrProduct)

                                        ' Update price breaks
                                        m_smSaleManager.UpdatePriceBreaks()

                                        ' Update sale line totals
                                        m_smSaleManager.UpdateSaleRowTotals()

                                        ' Update sale header with new running total
                                        m_smSaleManager.UpdateSaleTotal()

                                        ' Save sale to db
                                        m_smSaleManager.SaveSale(True)

                                        ' Clear inputs
                                        ClearInputs()

                                        ' Now update the form state
                                        UpdateFormState()

                                        ' Check operator time - we might have just switched to session override where timeout is zero
                                        CheckOperatorInstantTimeout()

                                    Else

                                        ' Show error to operator
                                        ApplicationMessager.OnInputParseError()

                                    End If
                                Else

                                ' If not, then assume weight entered and check that.
                                ' Get total from active cell
                                If Decimal.TryParse(sdoSaleLines.Item(sdcWeight), decWeight) AndAlso Decimal.TryParse(sdoSaleLines.Item(sdcLineTotal), decTotal) AndAlso (decWeight >= 0) AndAlso (decTotal >= 0) Then

                                        ' Make sure a sale exists
                                        MakeSureSaleExists()

                                        ' Add to sale lines table
                                        If Convert.ToDouble(vrProduct.PricePerUnitIncTax) > 0.01 AndAlso Convert.ToDouble(Math.Abs(RoundMoneyToWholeCents(vrProduct.PricePerUnitIncTax * decWeight) - decTotal)) < 0.01 Then
                                            ' sometimes, floating-point weirdness suggests the price is an imperceptible fraction of a cent off from the expected price, and needs to be suppressed
                                            m_smSaleManager.AddProduct(vrProduct, Nothing, Nothing, Nothing, 1, decWeight, decTotal, vrProduct.WeightBased, vrProduct.Taxable, True, True, False, False, Nothing, sSpecial IsNot Nothing, vrProduct.PricePerUnitIncTax)
                                        Else
                                            ' The unit price is kept only when it accounts for the
                                            ' keyed total. At 12.99 per kg and 0.400 kg, 5.196
                                            ' rounds to 5.20, so a keyed 5.20 differs by less than
                                            ' a cent and the line keeps the unit price. A keyed
                                            ' 5.00 is stored with no unit price. Unit prices of a
                                            ' cent or less always land here.
                                            m_smSaleManager.AddProduct(vrProduct, Nothing, Nothing, Nothing, 1, decWeight, decTotal, vrProduct.WeightBased, vrProduct.Taxable, True, True, False, False, Nothing, sSpecial IsNot Nothing, Nothing) ' no unit price
                                        End If

                                        ' If product has options, handle option selection now
                                        MaybeHandleProductOptionSelection(vrProduct)

                                        ' Update price breaks
                                        m_smSaleManager.UpdatePriceBreaks()

                                        ' Update sale line totals
                                        m_smSaleManager.UpdateSaleRowTotals()

                                        ' Update sale header with new running total
                                        m_smSaleManager.UpdateSaleTotal()

                                        ' Save sale to db
                                        m_smSaleManager.SaveSale(True)

                                        ' Clear inputs
                                        ClearInputs()

                                        ' Now update the form state
                                        UpdateFormState()

                                        ' Check operator time - we might have just switched to session override where timeout is zero
                                        CheckOperatorInstantTimeout()

                                    Else

                                        ' Show error to operator
                                        ApplicationMessager.OnInputParseError()

                                    End If
                                End If

                            Else
                                ' Non-weight based: get quantity and total from active cells
                                If Integer.TryParse(sdoSaleLines.Item(sdcQuantity), intQuantity) AndAlso Decimal.TryParse(sdoSaleLines.Item(sdcLineTotal), decTotal) Then

                                    ' Make sure a sale exists
                                    MakeSureSaleExists()

                                    ' Add to sale lines table
                                    m_smSaleManager.AddProduct(vrProduct, Nothing, Nothing, Nothing, Pricing.FromLineTotal(intQuantity, vrProduct.FixWeight, vrProduct.WeightBased, vrProduct.Taxable, decTotal, vrProduct.Taxable), False, False, False, False, Nothing, sSpecial IsNot Nothing)

                                    ' If product has options, handle option selection now
                                    MaybeHandleProductOptionSelection(vrProduct)

                                    ' Update price breaks
                                    m_smSaleManager.UpdatePriceBreaks()

                                    ' Update sale line totals
                                    m_smSaleManager.UpdateSaleRowTotals()

                                    ' Update sale header with new running total
                                    m_smSaleManager.UpdateSaleTotal()

                                    ' Save sale to db
                                    m_smSaleManager.SaveSale(True)

                                    ' Clear inputs
                                    ClearInputs()

                                    ' Now update the form state
                                    UpdateFormState()

                                    ' Check operator time - we might have just switched to session override where timeout is zero
                                    CheckOperatorInstantTimeout()

                                Else

                                    ' Show error to operator
                                    ApplicationMessager.OnInputParseError()

                                End If
                            End If
                        End If

                    Else
                        ' Product not on file - maybe it's a loyalty card?
                        If (Style.Branding <> Style.BrandingEnum.Loyaltyapp) AndAlso (Not String.IsNullOrEmpty(Config.LoyaltyCardRegex)) AndAlso
                           (System.Text.RegularExpressions.Regex.IsMatch(sdoSaleLines.Item(sdcBarcode), Config.LoyaltyCardRegex)) Then

                            ' Load card data
                            Dim vrLoyaltyCard As PosLoyaltyCard
                            ' Reached only when branding is not Loyaltyapp, a card pattern is
                            ' configured and the barcode cell matches it. The connection is opened
                            ' for this lookup alone.
                            Using cnSql As New SqlClient.SqlConnection(g_strConnectionString)
                                cnSql.Open()
                                vrLoyaltyCard = PosLoyaltyCard.LoadByCardNumber(sdoSaleLines.Item(sdcBarcode), cnSql, Nothing)
                                cnSql.Close()
                            End Using

                            ' A sale is created only for a card that was found, so an unknown card
                            ' never starts one. The error then reports sale ID 0 when no sale
                            ' exists.
                            If vrLoyaltyCard IsNot Nothing Then
                                ' Make sure a sale exists
                                MakeSureSaleExists()
                            End If

                            If vrLoyaltyCard Is Nothing Then

                                ' Card is not registered / active / enabled

                                ' Show error to operator
                                ApplicationMessager.OnLoyaltyCardNotFound(If(m_smSaleManager.Sale?.fldSaleID, 0L))

                                ' Card is on file and valid
                            Else

                                ' Update loyalty card selection
                                m_smSaleManager.CurrentLoyaltyCard = vrLoyaltyCard

                                ' Log change
                                ApplicationMessager.OnLoyaltyCardSelected(m_smSaleManager.Sale.fldSaleID, vrLoyaltyCard, True)

                            End If

                            ' Update price breaks (as loyalty card selection might have altered price breaks)
                            m_smSaleManager.UpdatePriceBreaks()

                            ' Update sale line totals
                            m_smSaleManager.UpdateSaleRowTotals()

                            ' Update sale header with new running total
                            m_smSaleManager.UpdateSaleTotal()

                            ' Save sale to db
                            m_smSaleManager.SaveSale(True)

                            ' Clear inputs
                            ClearInputs()

                        Else
                            ' Non-loyalty card scanned in - just show generic error to customer
                            ApplicationMessager.OnSaleScanProductNotOnFile()

                            ' Resets to barcode entry so the next scan starts fresh.
                            ClearInputs()
                        End If

                    End If

                Catch ex As Exception
                    om.Exception(ex)
                    HandleError(ex)
                Finally
                    ' Re-enable scanner
                    UsesScanner = True
                End Try
            End Using
        End Using
    End Sub

#End Region

#Region "Clear inputs"

    ''' <summary>
    ''' Returns the entry row to its starting state: all cells empty, the barcode cell active, and
    ''' quantity, weight and line total locked.
    ''' </summary>
    Private Sub ClearInputs()
        Using om As New modPerformance.TraceObject
            Try
                ' Clear input fields
                sdoSaleLines.Item(sdcBarcode) = String.Empty
                sdoSaleLines.Item(sdcDescription) = String.Empty
                sdoSaleLines.Item(sdcQuantity) = String.Empty
                sdoSaleLines.Item(sdcWeight) = String.Empty
                sdoSaleLines.Item(sdcPricePerItem) = String.Empty
                sdoSaleLines.Item(sdcLineTotal) = String.Empty

                sdcQuantity.Editable = False
                sdcWeight.Editable = False
                sdcLineTotal.Editable = False

                ' Need to get barcode; make sure input is focused
                sdoSaleLines.ActiveInputColumn = sdcBarcode
                sdoSaleLines.Focus()
            Catch ex As Exception
                om.Exception(ex)
                Throw
            End Try
        End Using
    End Sub

#End Region

#Region "Set Safe Drop button highlighted or not"

    ''' <summary>
    ''' Highlights only when safe drop is enabled and the till level is strictly above the
    ''' threshold. With a threshold of 500, a level of exactly 500 is not highlighted. Any error
    ''' while reading the level just clears the highlight.
    ''' </summary>
    Private Sub UpdateSafeDropStatus()
        Using om As New modPerformance.TraceObject
            Try
                ' Update status of safe drop button
                If Settings.EnableSafeDrop Then
                    If BusinessLogic.GetCurrentTillLevel(g_lngShiftID, False) > Settings.SafeDropThreshold Then
                        pbpButtons(PosButtonAction.SafeDrop).Highlight = True
                    Else
                        pbpButtons(PosButtonAction.SafeDrop).Highlight = False
                    End If
                Else
                    pbpButtons(PosButtonAction.SafeDrop).Highlight = False
                End If
            Catch ex As Exception
                om.Exception(ex)
                pbpButtons(PosButtonAction.SafeDrop).Highlight = False
                ' Error occured - just ignore it
            End Try
        End Using
    End Sub

#End Region

#Region "Check whether timeout should be instantaneous for the operator"

    ''' <summary>
    ''' Called after each line is added. It acts only when forcing is configured, operator expiry is
    ''' on and the expiry span is exactly zero.
    ''' </summary>
    Private Sub CheckOperatorInstantTimeout()
        ' Check operator time - we might have just switched to session override where timeout is zero
        If Config.SaleCompleteForceHotCashier AndAlso
           g_blnOperatorExpiryEnabled AndAlso
           (g_tsOperatorExpiry = TimeSpan.Zero) Then
            ' Yes - force hot cashier
            ActionHotCashier()
        End If
    End Sub

#End Region

#Region "Is barcode an Eber QR code? PRIVATE"

    ''' <summary>
    ''' True only for exactly 40 characters containing at least five characters from '0' to '9'. For
    ''' example, 35 letters plus 5 digits passes, and 36 letters plus 4 digits fails. A Nothing
    ''' argument throws on Length.
    ''' </summary>
    Private Function IsEberQrCode(strData As String) As Boolean
        ' Quick checks on length and numeric characters
        If strData.Length = 40 Then
            Dim intNumericCharCount As Integer
            For Each chr As Char In strData
                If (chr >= "0") AndAlso (chr <= "9") Then
                    intNumericCharCount += 1
                End If
            Next
            Return intNumericCharCount >= 5
        End If

        Return False
    End Function

#End Region

End Class

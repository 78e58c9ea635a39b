' Routes each sale-screen button action to its handler and implements handlers for markdowns,
' product entry, tendering, reprints, suspend and resume, discounts and notes on the current sale.
' The dialog-driven handlers hold a timeout-disable handle while their popups are open, and
' several also switch the scanner off and back on in Finally. Most changes to the sale end with
' the same steps through m_smSaleManager: UpdatePriceBreaks, UpdateSaleRowTotals, UpdateSaleTotal,
' then SaveSale(True), usually followed by UpdateFormState to refresh the form. Product entry
' gives ProductBarcodeEntered the first chance to handle a product, and a line is added directly
' with AddProduct only when that returns False.
Option Explicit On
Option Infer On

Imports Valtatia.POS.Discounting
Imports Valtatia.POS.ReceiptRendering
Imports Valtatia.POS.ReceiptRendering.BaseData
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports Valtatia.POS.ReceiptEntities
Imports Valtatia.POS.Mopping
Imports Valtatia.POS.ReceiptEntities.Extensions
Imports Valtatia.EberApi
Imports Valtatia.LoyaltyAppApi
Imports Newtonsoft.Json
Imports Valtatia.Logging
Imports Valtatia.Barcoding
Imports Valtatia.Serial.PosHardware
Imports System.Collections.Specialized.StringCollection
Imports SearchStringOption = Valtatia.POS.ReceiptEntities.Extensions.SearchStringOption
Imports Valtatia.EmailTemplate
Imports Weltero.Pcs
Imports Valtatia.Controls
Imports Valtatia.Controls.ObjectVisualization.Abstract
Imports XmlSerialization = Weltero.Pcs.XmlSerialization

Partial Public Class frmSaleSalesScreen
    Inherits SaleFormBase

#Region "Sale Screan"

#Region "Event Handlers"

    ''' <summary>
    ''' Dispatches the action of the pressed sale-screen button to its Action handler. An action
    ''' with no matching Case does nothing beyond the two debug log lines. The completion message is
    ''' logged after the Select, so it is skipped when a handler lets an exception escape.
    ''' </summary>
    Private Sub pbpButtons_ActionSelected(sender As Object, e As ActionSelectedEventArgs) Handles pbpButtons.ActionSelected

        Log.LogDebug("frmSalesSalesScreen: Performing action """ & e.Action.ToString & """.")
        Select Case e.Action
            Case PosButtonAction.CancelEntry
                ActionCancelEntry()

            Case PosButtonAction.DeleteRow
                ActionDeleteRow()

            Case PosButtonAction.ChangeQuantity
                ActionChangeQuantity()

            Case PosButtonAction.SaleDiscount
                ActionSaleDiscount()

            Case PosButtonAction.SaleNotes
                ActionSaleNotes()

            Case PosButtonAction.LineNotes
                ActionLineNotes()

            Case PosButtonAction.PrintLabel
                ActionPrintLabel()

            Case PosButtonAction.ProductMenu
                ActionProductMenu()

            Case PosButtonAction.CancelSale
                ActionCancelSale()

            Case PosButtonAction.RefundLine
                ActionRefundLine()

            Case PosButtonAction.ProductSearch
                ActionProductSearch()

            Case PosButtonAction.Loyalty
                ActionLoyalty()

            Case PosButtonAction.ProductOptions
                ActionProductOptions()

            Case PosButtonAction.ReprintReceipt
                ActionReprintReceipt()

            Case PosButtonAction.SuspendResume
                ActionSuspendResume()

            Case PosButtonAction.ChangePrice
                ActionChangePrice()

            Case PosButtonAction.HotCashier
                ActionHotCashier()

            Case PosButtonAction.Tender
                ActionTender()

            Case PosButtonAction.SafeDrop
                ActionSafeDrop()

            Case PosButtonAction.CashDrawer
                ActionCashDrawer()

            Case PosButtonAction.ProcessInvoice
                ActionProcessInvoice()

            Case PosButtonAction.AddAmount
                ActionAddAmount()

            Case PosButtonAction.UnloadAndPrintBarcode
                ActionUnloadAndPrintBarcode()

        End Select

        Log.LogDebug("frmSalesSalesScreen: Action """ & e.Action.ToString & """ complete.")

    End Sub

#End Region

#Region "Actions"

    ''' <summary>
    ''' Reprices the selected sale line so that its whole line total, including tax, moves by
    ''' decAmount, either as a percentage of the current GrandTotal or as a flat amount. Nothing
    ''' happens when no line is selected.
    ''' </summary>
    Private Sub AddMarkDown(decAmount As Decimal, blnIsPercentage As Boolean)

        Using PerfTrace As New modPerformance.TraceObject

            Try

                Dim rwCurrent As dsSaleEntry.dtSaleLinesRow = sdoSaleLines.SelectedRootRow

                If rwCurrent IsNot Nothing Then

                    ' A line whose price already differs from its original price is repriced again
                    ' only when ForceSingleMarkdown is off. With that setting on, a line already
                    ' marked down is left unchanged.
                    If rwCurrent.OrigPricePerItem = rwCurrent.PricePerItem OrElse Not Config.ForceSingleMarkdown Then

                        ' Pricing is seeded with the line's quantity, weight and tax flags. The
                        ' per-item and per-unit prices and tax read from it below come from the
                        ' line total set on it next.
                        Dim p As New Pricing(rwCurrent.Quantity, rwCurrent.Weight, rwCurrent.WeightBased, rwCurrent.Taxable)

                        Log.LogInfo("Adding markdown. Amount=" & decAmount & ", IsPercentagle=" & blnIsPercentage)

                        ' The amount is added to the total, so a negative decAmount reduces it.
                        ' For example, a GrandTotal of 20.00 with a percentage decAmount of -10
                        ' gives 20 + (20 × -10 / 100) = 18.00, and the flat form with -2.50 gives
                        ' 17.50.
                        If blnIsPercentage Then

                            'WHOLE PRICE GETS PERCENTED
                            p.PricePerLineIncTax = rwCurrent.GrandTotal + ((rwCurrent.GrandTotal * decAmount) / 100)

                        Else

                            'WHOLE PRICE GETS SUBTRACTED
                            p.PricePerLineIncTax = rwCurrent.GrandTotal + decAmount

                        End If

                        ' ManualPrice is set on the row first because the update call below reads
                        ' it back from the row.
                        rwCurrent.ManualPrice = True

                        ' Rewrites the line in place by its index. It keeps the line's codes,
                        ' original price, gift card fields and printed state, and substitutes the
                        ' new per-item price, tax and unit price from the Pricing object. For
                        ' price-break lines that hold stored price-break values, those values stay
                        ' in place of the newly derived unit price and tax.
                        m_smSaleManager.SaleDisplayUpdateLine(rwCurrent.Index,
                        rwCurrent.ProductCode,
                        rwCurrent.Barcode,
                        rwCurrent.Description,
                        rwCurrent.WeightBased,
                        rwCurrent.Taxable,
                        p.Quantity,
                        p.Weight,
                        p.PricePerItemExTax,
                        p.TaxPerItem,
                        rwCurrent.OrigPricePerItem,
                        rwCurrent.OrigTaxPerItem,
                        p.PricePerUnitIncTax,
                        rwCurrent.ManualWeight,
                        rwCurrent.ManualPrice,
                        rwCurrent.IsWeightCalculated,
                        If(rwCurrent.IsMetaGiftCardIDNull, CType(Nothing, Integer?), rwCurrent.MetaGiftCardID),
                        If(rwCurrent.IsMetaGiftCardCodeNull, Nothing, rwCurrent.MetaGiftCardCode),
                        If(rwCurrent.IsPriceBreak AndAlso Not rwCurrent.IsPriceBreakPricePerUnitIncTaxNull, rwCurrent.PriceBreakPricePerUnitIncTax, p.PricePerUnitIncTax),
                        If(rwCurrent.IsPriceBreak AndAlso Not rwCurrent.IsPriceBreakTaxPerItemNull, rwCurrent.PriceBreakTaxPerItem, p.TaxPerUnit),
                        If(Not rwCurrent.IsPrintedNull, rwCurrent.Printed, CType(Nothing, Boolean?)),
                        rwCurrent.IsPriceBreak)

                        ' Recalculates in the order used after sale changes throughout this file:
                        ' price breaks, row totals, sale total, then SaveSale(True) to persist the
                        ' result.
                        m_smSaleManager.UpdatePriceBreaks()
                        m_smSaleManager.UpdateSaleRowTotals()
                        m_smSaleManager.UpdateSaleTotal()
                        m_smSaleManager.SaveSale(True)

                        UpdateFormState()

                    End If

                End If

            Catch ex As Exception
                ' The exception is recorded on the performance trace and rethrown unchanged, so
                ' the caller decides how to report it.
                PerfTrace.Exception(ex)
                Throw
            End Try

        End Using

    End Sub

    'Handles a product barcode being entered into the barcode box. 
    ' - If product exists, and has relevant special, return both. 
    ' - If only one matches the code, that one is returned with null value for other. 
    ' - If both are null, error was encountered - usually last barcode caused refresh while this one was being typed.
    Private Function GetProductFromEntry(strEntry As String) As (Product, Special)

        Dim pProduct As Product = Nothing
        Dim sSpecial As Special = Nothing

        ' Any exception from the lookup is swallowed, which leaves both results Nothing. That is
        ' the error signal described in the header comment.
        Try

            pProduct = BarcodeSearch.FromProductMenuEntry(strEntry)

        Catch

            'the product was unavailable, probably because of caching

        End Try

        If pProduct IsNot Nothing Then

            ' A special is looked up only for a found product, keyed by product code. A product
            ' without an entry is returned with a Nothing special.
            If Cache.SpecialsByCode.ContainsKey(pProduct.ProductCode) Then

                sSpecial = Cache.SpecialsByCode(pProduct.ProductCode)

            Else

                sSpecial = Nothing

            End If

        End If

        Return _
            (pProduct, sSpecial)

    End Function

    'Performs the actions required for added a product via barcode typing, 
    'automaticly using price from the special if applicable.
    'Returns true if product was found and entry was performed, false on error or product not found.
    Private Function PerformProductSaleEntry(iwParent As IWin32Window,
                                             pProduct As Product,
                                             sSpecial As Special,
                                             blnDoQuantityEntry As Boolean,
                                             decPriceIncTax As Decimal?) _
                                             As Boolean

        ' ProductBarcodeEntered gets the first chance to handle the product. When it reports True,
        ' the entry counts as done and no line is added here.
        If ProductBarcodeEntered(pProduct, sSpecial) Then

            Return True

        End If

        ' decWeight stays 0 for products that are not weight based. decPrice is the unit price and
        ' decTotal is the line total, and both are passed to AddProduct.
        Dim decWeight As Decimal

        Dim decPrice As Decimal, decTotal As Decimal

        If pProduct.WeightBased Then

            ' With a ready scale, the weight dialog supplies the net weight, unit price and total.
            ' The special and any price from the product menu are handed to it for pricing, and
            ' cancelling the dialog adds nothing.
            If PosHardware.ScaleReady Then

                Using frmWeight As New frmPopupGetWeight(m_smSaleManager.Sale?.fldSaleID,
                                                         pProduct,
                                                         sSpecial,
                                                         decPriceIncTax)

                    If frmWeight.ShowDialog(iwParent) = DialogResult.OK Then

                        decWeight = frmWeight.NetWeight

                        decPrice = frmWeight.PricePerUnitIncTax

                        decTotal = frmWeight.TotalPriceIncTax

                        ProductWeightEntered(decWeight)

                    Else

                        ' Cancelling the weight dialog still returns True, so the product menu
                        ' treats it as handled.
                        Return True

                    End If

                End Using

            Else

                'if we are using the fixweight and setting, use it for the weight
                If Config.ProductMenuUseFixWeight AndAlso pProduct.FixWeight > 0 Then

                    ' Without a scale, the product's fixed weight is used only when the config
                    ' allows it and the weight is positive. The total is the unit price times that
                    ' weight, for example 12.50 × 0.400 = 5.00.
                    decWeight = pProduct.FixWeight

                    If sSpecial IsNot Nothing Then 'Special present.

                        decPrice = sSpecial.PriceIncTax
                        decTotal = sSpecial.PriceIncTax * pProduct.FixWeight

                    Else

                        ' A price supplied by the product menu takes the place of the product's
                        ' own unit price. The special price, when present, takes precedence over
                        ' both.
                        decPrice = If(decPriceIncTax, pProduct.PricePerUnitIncTax)
                        decTotal = decPrice * pProduct.FixWeight

                    End If

                    ProductWeightEntered(decWeight)

                Else

                    'can't process weight based with no scale, just return false
                    Return False

                End If

            End If

        Else

            ' A product that is not weighed is a single item, so the unit price and the total are
            ' the same value.
            If sSpecial IsNot Nothing Then  'Special present.

                decPrice = sSpecial.PriceIncTax
                decTotal = sSpecial.PriceIncTax

            Else

                decPrice = If(decPriceIncTax, pProduct.PricePerUnitIncTax)
                decTotal = decPrice

            End If

            'quantity entry should be done if it is required by the payment method
            'and if the flag for doing it is active
            'skip it if it is not required for this product
            If blnDoQuantityEntry Then

                ' When quantity entry is requested, the method returns False without adding a line
                ' or calling ProductQuantityEntered.
                Return False

            End If

            ' Otherwise the quantity is fixed at 1, which matches the quantity passed to
            ' AddProduct below.
            ProductQuantityEntered(1)

        End If

        'the salemanager will not allow negative product prices
        'so inspect config to determine if we should perform this operation
        'only perform the operation if we are accepting zero prices
        '(if we do not perform the check then the negative value gets changed to zero)
        If Not Config.ProductMenuAcceptZeroDollar Then

            'so now if our price is zero or less then we don't want to process this entry
            If decPrice <= 0.01D Then

                ' The comparison is inclusive at one cent. With ProductMenuAcceptZeroDollar off, a
                ' price of 0.01 is rejected along with zero and negative prices, while 0.02
                ' passes.
                Return False

            End If

        End If

        ' MakeSureSaleExists runs only after every early return above, so a rejected or cancelled
        ' entry does not create a sale.
        MakeSureSaleExists()

        'we need to this if the product is on the currently selected 
        'catalogue and has a special otherwise we'll charge full price
        'for things that supposedly have specials
        m_smSaleManager.AddProduct(pProduct,
                                   Nothing,
                                   Nothing,
                                   Nothing,
                                   1,
                                   decWeight,
                                   decTotal,
                                   pProduct.WeightBased,
                                   pProduct.Taxable,
                                   False,
                                   False,
                                   False,
                                   False,
                                   Nothing,
                                   sSpecial IsNot Nothing,
                                   decPrice)

        ' Option selection for the product happens after the line is added and before the
        ' recalculation and save, so the saved totals are computed after it.
        MaybeHandleProductOptionSelection(pProduct)

        m_smSaleManager.UpdatePriceBreaks()
        m_smSaleManager.UpdateSaleRowTotals()
        m_smSaleManager.UpdateSaleTotal()

        m_smSaleManager.SaveSale(True)

        ClearInputs()

        UpdateFormState()

        ' Each successful entry ends by checking the operator's instant timeout and returning
        ' True.
        CheckOperatorInstantTimeout()

        Return True

    End Function

    ''' <summary>
    ''' Shows the product search popup and adds the chosen product. A weighed product goes through
    ''' one of three weight paths, and any other product goes through ProductBarcodeEntered. The
    ''' timeout is disabled and the scanner switched off while the dialog is open, and the scanner
    ''' is switched back on in Finally even when an error is handled.
    ''' </summary>
    Private Sub ActionProductSearch()

        Using tmTimeout.AcquireDisableHandle()

            Try

                UsesScanner = False

                Log.LogInfo("Showing product search.")

                Using frm As New frmPopupProductSearch

                    If frm.ShowDialog(g_objDisplayManager.PrimaryForm) = DialogResult.OK Then

                        If frm.SelectedProduct IsNot Nothing Then

                            Dim product = frm.SelectedProduct
                            ' The special is looked up by product code and is Nothing when the
                            ' code has no entry. The branches below are tried in order: scale
                            ' ready, fixed weight with product price, and fixed weight alone.
                            ' Everything else, including a weight-based product that fits none of
                            ' these, goes only to ProductBarcodeEntered.
                            Dim special = If(Cache.SpecialsByCode.ContainsKey(product.ProductCode),
                                         Cache.SpecialsByCode(product.ProductCode),
                                         Nothing)

                            'IF WEIGHTBASE AND SCALE IS AVAIABLE
                            If product.WeightBased AndAlso PosHardware.ScaleReady Then

                                ' The weight popup opens only when ProductBarcodeEntered did not
                                ' already handle the product. No menu price is passed on this
                                ' path, and cancelling the popup adds nothing.
                                If Not ProductBarcodeEntered(product, special) Then

                                    Using frmWeight As New frmPopupGetWeight(m_smSaleManager.Sale?.fldSaleID,
                                                                             product,
                                                                             special,
                                                                             Nothing)

                                        If frmWeight.ShowDialog(g_objDisplayManager.PrimaryForm) = DialogResult.OK Then

                                            ProductWeightEntered(frmWeight.NetWeight)

                                            MakeSureSaleExists()

                                            ' The line is added with the scale's net weight, total
                                            ' and unit price, and the tenth argument is True here,
                                            ' where the product menu path passes False.
                                            m_smSaleManager.AddProduct(product, Nothing, Nothing, Nothing, 1, frmWeight.NetWeight, frmWeight.TotalPriceIncTax, product.WeightBased, product.Taxable, True, False, True, False, Nothing, special IsNot Nothing, frmWeight.PricePerUnitIncTax)

                                            ' On this path ClearInputs runs before option
                                            ' selection, whereas PerformProductSaleEntry clears
                                            ' inputs only after saving.
                                            ClearInputs()

                                            MaybeHandleProductOptionSelection(product)

                                            m_smSaleManager.UpdatePriceBreaks()
                                            m_smSaleManager.UpdateSaleRowTotals()
                                            m_smSaleManager.UpdateSaleTotal()
                                            m_smSaleManager.SaveSale(True)

                                            UpdateFormState()

                                            CheckOperatorInstantTimeout()

                                        End If

                                    End Using

                                End If

                                'IF WEIGHTBASE AND NO SCALE

                                'check config setting for "use fix weight for weight based products with no scale"
                            ElseIf product.WeightBased AndAlso
                                Config.ProductMenuUseFixWeight AndAlso Config.ProductMenuUseProductPrice AndAlso
                                product.FixWeight > 0 Then

                                ' This branch needs ProductMenuUseFixWeight,
                                ' ProductMenuUseProductPrice and a positive fixed weight. It adds
                                ' the line directly at the fixed weight without calling
                                ' ProductBarcodeEntered.
                                MakeSureSaleExists()

                                'we need to this if the product is on the currently selected 
                                'catalogue and has a special otherwise we'll charge full price
                                'for things that supposedly have specials
                                ' here we pass the product price (by the source catalogue) to
                                ' include in the calculations the product price on the catalogue selected

                                If special IsNot Nothing Then 'SPECIAL PRESENT

                                    ' With a special, the total argument is the special's
                                    ' PriceIncTax and the special flag is True, while the
                                    ' product's own unit price is still passed as the last
                                    ' argument.
                                    m_smSaleManager.AddProduct(product, Nothing, Nothing, Nothing, 1, product.FixWeight, special.PriceIncTax, True, True, True, False, False, False, Nothing, True, product.PricePerUnitIncTax)

                                Else

                                    ' Without a special, the total is the unit price times the
                                    ' fixed weight, for example 8.00 × 0.250 = 2.00.
                                    m_smSaleManager.AddProduct(product, Nothing, Nothing, Nothing, 1, product.FixWeight, product.PricePerUnitIncTax * product.FixWeight, True, product.Taxable, True, False, False, False, Nothing, False, product.PricePerUnitIncTax)

                                End If

                                ClearInputs()

                                MaybeHandleProductOptionSelection(product)

                                m_smSaleManager.UpdatePriceBreaks()
                                m_smSaleManager.UpdateSaleRowTotals()
                                m_smSaleManager.UpdateSaleTotal()
                                m_smSaleManager.SaveSale(True)

                                UpdateFormState()

                                CheckOperatorInstantTimeout()

                            ElseIf product.WeightBased AndAlso
                                Config.ProductMenuUseFixWeight AndAlso
                                product.FixWeight > 0 Then

                                ' When only ProductMenuUseFixWeight applies, the product goes
                                ' through ProductBarcodeEntered first. If that does not handle it,
                                ' the fixed weight is supplied through ProductWeightEntered, and
                                ' no line is added or saved directly on this path.
                                If Not ProductBarcodeEntered(product, special) Then

                                    ProductWeightEntered(product.FixWeight)

                                End If

                            Else

                                'IF NOT WEIGHTBASE

                                ProductBarcodeEntered(product, special)

                            End If

                        Else

                            ' An OK result with no selected product is reported as a product not
                            ' on file.
                            ApplicationMessager.OnSaleScanProductNotOnFile()

                        End If

                    End If

                End Using
            Catch ex As Exception

                ' Errors are passed to HandleError rather than rethrown, so the button dispatcher
                ' still logs completion.
                HandleError(ex)

            Finally

                UsesScanner = True

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Opens the product menu and turns each ProductSelected event raised while the dialog is open
    ''' into a sale entry through PerformProductSaleEntry.
    ''' </summary>
    Private Sub ActionProductMenu()

        ' The handler passes on the menu's window, product, special, quantity-entry flag and menu
        ' price. Its Boolean result is not read here.
        Dim phProductSelected As EventHandler(Of ProductMenuProductSelectedEventArgs) =
            Sub(sender As Object, e As ProductMenuProductSelectedEventArgs)

                ' The Eber product (EBERREDEEM) opens its redeem popup from ProductBarcodeEntered.
                PerformProductSaleEntry(e.Window, e.Product, e.Special, e.DoQuantityEntry, e.PriceIncTaxFromProductMenu)

            End Sub

        Using tmTimeout.AcquireDisableHandle()

            Try

                UsesScanner = False

                Log.LogInfo("Showing product menu.")

                Using frm As New frmPopupProductMenu

                    ' The handler is attached before ShowDialog so that selections made while the
                    ' modal dialog is open reach it.
                    AddHandler frm.ProductSelected, phProductSelected

                    frm.ShowDialog(g_objDisplayManager.PrimaryForm)

                    ' The handler is detached after the dialog closes so the form's event no
                    ' longer refers to this method.
                    RemoveHandler frm.ProductSelected, phProductSelected

                End Using

            Catch ex As Exception

                HandleError(ex)

            Finally

                UsesScanner = True

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Prepares the current sale for payment and then hands over to DoTender. It may require a
    ''' postcode, applies automatic kits, recalculates and saves, then reads the saved total back
    ''' from the database to stop negative sales for operators without permission. Each early exit
    ''' leaves DoTender uncalled.
    ''' </summary>
    Private Sub ActionTender()

        Using Perf As New modPerformance.TraceObject

            Using tmTimeout.AcquireDisableHandle()

                Try

                    UsesScanner = False

                    'check for postcode requirement
                    If Config.AskForPostcode AndAlso String.IsNullOrEmpty(m_smSaleManager.Postcode) Then

                        ' With AskForPostcode on and no postcode yet, the popup is shown as
                        ' required, and cancelling it exits without tendering. An entered postcode
                        ' is kept on both the sale row and the sale manager, so the next tender of
                        ' the same sale skips the prompt.
                        Using frm As New frmPopupPostcode

                            'set the form status as required
                            frm.IsRequired = True

                            If frm.ShowDialog(g_objDisplayManager.PrimaryForm) = DialogResult.OK Then

                                m_smSaleManager.Sale.fldSalePostcode = frm.Postcode

                                m_smSaleManager.Postcode = frm.Postcode

                            Else

                                Exit Sub

                            End If

                        End Using

                    End If

                    If Config.EnableAutoKitting Then

                        ' The kit processor searches the sale lines for kit matches. Each match is
                        ' applied in turn, and the sale's line indexes are then consolidated once,
                        ' only when at least one kit was found.
                        Dim plKitList As List(Of PosKitUsageEntry) = m_pkpKitProcessor.PerformSearch(m_smSaleManager.DsSale.dtSaleLines)

                        If plKitList.Count > 0 Then

                            For Each KitEntry As PosKitUsageEntry In plKitList

                                ApplyAutoKit(KitEntry)

                            Next

                            m_smSaleManager.ConsolidateSaleIndexes()

                        End If

                    End If

                    ' Totals are recalculated and the sale saved before the total is read, because
                    ' the negative check below uses the figure stored in the database rather than
                    ' the one in memory.
                    m_smSaleManager.UpdatePriceBreaks()
                    m_smSaleManager.UpdateSaleRowTotals()
                    m_smSaleManager.UpdateSaleTotal()

                    m_smSaleManager.SaveSale(True)

                    Dim decSaleTotal As Decimal

                    ' A short-lived connection is opened just for the total lookup and is disposed
                    ' by the Using block.
                    Using cnn As New SqlConnection(g_strConnectionString)

                        cnn.Open()

                        decSaleTotal = DbPcsSale.GetSaleTotal(m_smSaleManager.Sale.fldSaleID, cnn)

                        cnn.Close()

                    End Using

                    'Check for negative sale
                    If decSaleTotal < 0 AndAlso Not PermissionSet.GetPermission(g_objDisplayManager.PrimaryForm, PermissionEnum.AllowNegativeSales, g_psOperatorPermissions) Then Exit Sub

                    ' A negative total reaches this point only when the operator has
                    ' AllowNegativeSales. A zero or positive total needs no permission.
                    DoTender()


                Catch ex As Exception
                    ' Failures are traced and passed to HandleError. The scanner is re-enabled in
                    ' Finally on every path, including the early Exit Sub statements inside the
                    ' Try.
                    Perf.Exception(ex)
                    HandleError(ex)

                Finally

                    UsesScanner = True

                End Try

            End Using

        End Using

    End Sub

    ''' <summary>
    ''' Lets the operator pick a past sale and prints its receipt again. It uses either the receipt
    ''' popup or sends the receipt straight to the first receipt printer.
    ''' </summary>
    Private Sub ActionReprintReceipt()
        ' No voucher is assigned in this method, so the popup receives Nothing for LoyaltyVoucher.
        Dim lvVoucher As LoyaltyAppVoucher = Nothing

        Using Perf As New modPerformance.TraceObject

            Using tmTimeout.AcquireDisableHandle()

                Try

                    UsesScanner = False

                    'check permission
                    If Not PermissionSet.GetPermission(g_objDisplayManager.PrimaryForm, PermissionEnum.AllowReprintReceipt, g_psOperatorPermissions) Then Exit Sub

                    ' The permission check happens before the sale picker is shown, so an operator
                    ' without AllowReprintReceipt never sees the picker.
                    Using frm As New frmPopupSelectSale

                        If frm.ShowDialog(g_objDisplayManager.PrimaryForm) = DialogResult.OK Then

                            ' The popup is used when the operator may choose the layout or a
                            ' second printer is available. Otherwise the receipt goes directly to
                            ' printer 1 with the customer layout.
                            If Config.ReceiptLayoutOperatorChoose OrElse PosHardware.ReceiptPrinter2Available Then

                                'stall form load until after the showing to perform initialisation by writing the form variable
                                Using frmReceiptDisplay As New frmPopupReceipt

                                    ' SaleID and Reprint are set before ShowDialog so that the
                                    ' form already has them when it loads on being shown.
                                    frmReceiptDisplay.SaleID = frm.SaleID

                                    frmReceiptDisplay.Reprint = True

                                    frmReceiptDisplay.LoyaltyVoucher = lvVoucher

                                    frmReceiptDisplay.ShowDialog(g_objDisplayManager.PrimaryForm)

                                End Using

                            Else

                                Using cnn As New SqlConnection(g_strConnectionString)

                                    cnn.Open()

                                    ' The sale is loaded and the receipt processed on the same
                                    ' open connection. The receipt is formatted to printer 1's
                                    ' character width and the configured weight decimal places.
                                    Dim sSale = Sale.Load(frm.SaleID, cnn, Nothing)
                                    PosHardware.ReceiptPrint1(ReceiptProcessor.Process(New SaleReceiptData(cnn, sSale,
                                                                                                           Config.ReceiptLayoutCustomer,
                                                                                                           False,
                                                                                                           0D),
                                                                                       cnn,
                                                                                       Config.ReceiptLayoutCustomer,
                                                                                       PosHardware.PrinterWidthChars1,
                                                                                       Config.WeightDecimalPlaces,
                                                                                       True),
                                                              Nothing,
                                                              Me)
                                    cnn.Close()

                                End Using

                            End If

                        End If

                    End Using

                Catch ex As Exception
                    Perf.Exception(ex)
                    HandleError(ex)

                Finally

                    UsesScanner = True

                End Try

            End Using

        End Using

    End Sub

    ''' <summary>
    ''' Works as a toggle: with no current sale it resumes a suspended one, and otherwise it
    ''' suspends the current sale.
    ''' </summary>
    Private Sub ActionSuspendResume()
        Using Perf As New modPerformance.TraceObject

            Using tmTimeout.AcquireDisableHandle()

                Try

                    UsesScanner = False

                    'if no current sale, show the load sale dialog
                    If m_smSaleManager.Sale Is Nothing Then

                        Using frm As New frmPopupResumeSale

                            ' A negative SaleID marks the back button. A sale is loaded only after
                            ' PosSync.RequestSaleLoad agrees, and a refusal is reported as another
                            ' terminal tendering it.
                            If frm.ShowDialog(g_objDisplayManager.PrimaryForm) = DialogResult.OK Then

                                'resume sale - unless the user just got out of the dialog by pressing the back button
                                If frm.SaleID < 0 Then
                                    'back button pressed, nothing to resume
                                ElseIf PosSync.RequestSaleLoad(frm.SaleID) Then

                                    Log.LogInfo("Resuming sale. SaleID=" & frm.SaleID)
                                    LoadSale(frm.SaleID)

                                Else

                                    MessageBox.Show(Me, "Sorry, another terminal is tendering this sale." & vbNewLine & vbNewLine & "This sale cannot be opened here.", "Load Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)

                                End If

                            End If

                        End Using

                    Else

                        'if a sale is loaded, assume the user wants to suspend this one

                        If Config.EnableRestarauntMode Then

                            'folowing part is made to ask the operator to print the product dockets if any of the
                            'saled lines is not printed
                            Dim blnHasNotPrintedLines = False

                            ' Deleted rows are filtered out before Printed is read, because
                            ' reading a deleted DataRow's values throws. A null Printed counts as
                            ' not printed, and the loop stops at the first such line.
                            For Each LineRow In From LinesRows As dsSaleEntry.dtSaleLinesRow In m_smSaleManager.DsSale.dtSaleLines.Rows
                                                Where LinesRows.RowState <> DataRowState.Deleted
                                                Select LinesRows
                                If LineRow.IsPrintedNull OrElse Not LineRow.Printed Then
                                    blnHasNotPrintedLines = True
                                    Exit For
                                End If
                            Next

                            'if the user whant to access and the print
                            If blnHasNotPrintedLines Then

                                ' Declining the prompt still continues to the suspend dialog, so
                                ' unprinted lines are suspended as they are.
                                If MsgBox("There are sale lines that have not been printed. Print them now?",
                                            Title:="Print",
                                            Buttons:=MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                                    PrintProductDocket()

                                End If

                            End If

                        End If

                        Using frm As New frmPopupSuspendSale

                            If frm.ShowDialog(g_objDisplayManager.PrimaryForm) = DialogResult.OK Then

                                ' The ID is captured first because Sale is set to Nothing further
                                ' down, while ApplicationMessager still needs the ID after
                                ' unloading.
                                Dim lngSuspendedSaleID = m_smSaleManager.Sale.fldSaleID

                                Log.LogInfo("Suspending sale. SaleID=" & m_smSaleManager.Sale.fldSaleID)
                                ' The hold flag and comment are written onto the sale before the
                                ' recalculation and save, so they are persisted with it.
                                m_smSaleManager.Sale.fldSaledHold = True

                                m_smSaleManager.Sale.fldSaleHoldComment = frm.Comment


                                m_smSaleManager.UpdatePriceBreaks()
                                m_smSaleManager.UpdateSaleRowTotals()
                                m_smSaleManager.UpdateSaleTotal()

                                m_smSaleManager.SaveSale(True)

                                ' After saving, the sale is unloaded and the suspend is announced.
                                ' The sale, Eber user, customer and postcode are then reset, with
                                ' the customer going back to the default, before the display rows
                                ' and inputs are cleared.
                                UnloadSale(True)

                                ApplicationMessager.OnSaleSuspend(lngSuspendedSaleID)

                                m_smSaleManager.Sale = Nothing

                                m_smSaleManager.EberUser = Nothing

                                m_smSaleManager.CurrentSaleCustomer = m_smSaleManager.DefaultSaleCustomer

                                m_smSaleManager.Postcode = String.Empty

                                SaleDisplayClearRows()
                                ClearInputs()
                                UpdateSafeDropStatus()

                                m_smSaleManager.UpdateSaleTotal()

                                UpdateFormState()

                                ' With SaleCompleteForceHotCashier on, suspending a sale is
                                ' followed by the hot cashier routine.
                                If Config.SaleCompleteForceHotCashier Then

                                    DoHotCashierInternal()

                                End If

                            End If


                        End Using

                    End If


                Catch ex As Exception
                    Perf.Exception(ex)
                    HandleError(ex)

                Finally

                    UsesScanner = True

                End Try

            End Using

        End Using

    End Sub

    ''' <summary>
    ''' Edits the sale-level discount reason and type. The discount button is then highlighted when
    ''' the chosen type carries a non-zero percentage.
    ''' </summary>
    Private Sub ActionSaleDiscount()

        Using tmTimeout.AcquireDisableHandle()

            Using frm As New frmPopupDiscount

                ' A sale is created before the dialog opens because its current reason and type
                ' IDs seed the dialog. The check is repeated after OK, before the sale is written
                ' to.
                MakeSureSaleExists()

                frm.DiscountReasonID = m_smSaleManager.Sale.fldDiscountResonID
                frm.DiscountTypeID = m_smSaleManager.Sale.fldDiscountTypeID

                If frm.ShowDialog(g_objDisplayManager.PrimaryForm) = DialogResult.OK Then

                    MakeSureSaleExists()

                    'set the discount reason and type id
                    m_smSaleManager.Sale.fldDiscountResonID = frm.DiscountReasonID
                    m_smSaleManager.Sale.fldDiscountTypeID = frm.DiscountTypeID

                    'check for the returned discount type and based on reuirement assign the highlight value to the 
                    'sale discount button
                    If Cache.DiscountTypesByID.ContainsKey(m_smSaleManager.Sale.fldDiscountTypeID) Then

                        ' An unknown type ID clears the highlight. A known type with a null
                        ' percentage counts as 0 and also clears it, so a type of 10 lights the
                        ' button while null does not.
                        Dim dtpType = Cache.DiscountTypesByID(m_smSaleManager.Sale.fldDiscountTypeID)

                        pbpButtons(PosButtonAction.SaleDiscount).Highlight = dtpType.fldDiscountTypePercentage.GetValueOrDefault() <> 0

                    Else

                        'discount type not present
                        pbpButtons(PosButtonAction.SaleDiscount).Highlight = False

                    End If

                    m_smSaleManager.UpdatePriceBreaks()
                    m_smSaleManager.UpdateSaleRowTotals()
                    m_smSaleManager.UpdateSaleTotal()
                    m_smSaleManager.SaveSale(True)

                    UpdateFormState()

                End If

            End Using

        End Using

    End Sub

    ''' <summary>
    ''' Edits the sale's notes, creating a sale first if needed. A null note is shown as empty, and
    ''' the entered text is stored as given, including an empty string.
    ''' </summary>
    Private Sub ActionSaleNotes()

        Using tmTimeout.AcquireDisableHandle()

            MakeSureSaleExists()

            Using frm As New frmPopupSaleNotes

                frm.Notes = If(m_smSaleManager.Sale.SaleNotes, String.Empty)

                If frm.ShowDialog(g_objDisplayManager.PrimaryForm) = DialogResult.OK Then

                    MakeSureSaleExists()

                    m_smSaleManager.Sale.SaleNotes = frm.Notes

                    m_smSaleManager.UpdatePriceBreaks()
                    m_smSaleManager.UpdateSaleRowTotals()
                    m_smSaleManager.UpdateSaleTotal()
                    m_smSaleManager.SaveSale(True)

                End If

            End Using

        End Using

    End Sub

    ''' <summary>
    ''' Edits the notes of the selected root line. Nothing happens when no line is selected.
    ''' </summary>
    Private Sub ActionLineNotes()

        Using tmTimeout.AcquireDisableHandle()

            If sdoSaleLines.SelectedRootRow IsNot Nothing Then

                Using frm As New frmPopupSaleNotes

                    If sdoSaleLines.SelectedRootRow.IsNotesNull Then

                        frm.Notes = String.Empty

                    Else

                        frm.Notes = sdoSaleLines.SelectedRootRow.Notes

                    End If

                    If frm.ShowDialog(g_objDisplayManager.PrimaryForm) = DialogResult.OK Then

                        ' An empty result sets the column to null rather than storing an empty
                        ' string, so a cleared note and a note never set both read as null through
                        ' IsNotesNull.
                        If Not String.IsNullOrEmpty(frm.Notes) Then

                            sdoSaleLines.SelectedRootRow.Notes = frm.Notes

                        Else

                            sdoSaleLines.SelectedRootRow.SetNotesNull()

                        End If

                        m_smSaleManager.UpdatePriceBreaks()
                        m_smSaleManager.UpdateSaleRowTotals()
                        m_smSaleManager.UpdateSaleTotal()
                        m_smSaleManager.SaveSale(True)

                    End If

                End Using

            End If

        End Using

    End Sub

#End Region

#End Region


End Class

Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports GalneVan

''' <summary>
''' An account invoice paid, a Shopify order picked and tendered, and the end of shift with a coin
''' weigh, an adjusted start float and the shift docket, through the forms and classes those jobs
''' run on, on a till database built by the upgrade.
''' </summary>
Public Class ShiftInvoiceTests
    ''' <summary>
    ''' Payment ID of the CASH payment type that OpenTill saves. The tests record payments against
    ''' it, and each OpenTill call replaces it with the ID from the new database.
    ''' </summary>
    Private m_lngCashID As Long

    ''' <summary>A fresh till: the CASH payment, an operator's shift with a $100 float, the config read.</summary>
    Private Function OpenTill() As SqlConnection
        ' Each call builds a new till database, so tests share no rows. The config is read from
        ' that database first, since Config values such as the picking day limit are used later.
        Dim strConnection = TillDatabase.Create()
        Config.LoadConfig(strConnection)
        modGlobals.Settings = New clsSettings With {.TerminalName = "TILL1"}
        ' The operator code and terminal name are globals that the business logic reads, and they
        ' are set here before any shift or sale is made.
        modGlobals.g_intOperatorCode = 1
        Dim scConnection As New SqlConnection(strConnection)
        scConnection.Open()
        Dim ptCash As New DbPcsPayment With {.fldPaymentDescription = "CASH", .fldPaymentActive = True, .fldPaymentProcess = "CASH", .fldPaymentIncludeInTakings = True}
        ptCash.Save(scConnection)
        m_lngCashID = ptCash.fldPaymentID
        ' The $100 float opens the shift, and its ID goes into g_lngShiftID, which the tests pass
        ' as the shift of each sale and till count. The connection is returned open, and callers
        ' dispose of it through Using.
        modGlobals.g_lngShiftID = BusinessLogic.StartShift(100D, scConnection)
        Return scConnection
    End Function

    ''' <summary>
    ''' Saves a pick for an order number with a fixed customer and totals: $41.10 including $11
    ''' shipping, of which $1 is tax. SaleID is 0 until a tender sets it, and blnComplete decides
    ''' whether the order counts as already picked.
    ''' </summary>
    Private Shared Function NewPick(scConnection As SqlConnection, strOrderNo As String, dtCreated As Date, blnComplete As Boolean) As DbPcsPosShopifyOrderPick
        Dim psopPick As New DbPcsPosShopifyOrderPick With {.OrderPickID = Guid.NewGuid(), .OrderPickCreated = dtCreated, .OrderPickDownloaded = Now, .OrderPickShopifyOrderNo = strOrderNo,
            .OrderPickShopifyFirstName = "Jane", .OrderPickShopifyLastName = "Citizen", .OrderPickShopifyCompany = "", .OrderPickShopifyPhone = "0400111222", .OrderPickShopifyEmail = "jane@example.com",
            .OrderPickNotes = "", .OrderPickTotalIncTax = 41.1D, .OrderPickShippingTotalIncTax = 11D, .OrderPickShippingTotalTax = 1D, .SaleID = 0, .OrderPickComplete = blnComplete}
        psopPick.Save(scConnection)
        Return psopPick
    End Function

    <Fact>
    Public Sub AccountInvoicePaidIsASaleOfTheAccountProductUnderItsNumberForTheAccountCustomer()
        Using scConnection = OpenTill()
            ' As frmPopupProcessInvoice records invoice 10045 for $125.50 and pays it in cash.
            Dim slSale = BusinessLogic.CreateSaleObject(g_lngShiftID, 1, 1, 1, String.Empty)
            slSale.fldSaleInvoiceNumber = "10045"
            slSale.fldSaleGrandTotalEx = 125.5D
            slSale.Save(scConnection, Nothing)
            ' The single line carries the invoice number in its description and the full $125.50
            ' as its price, and the assertions below read both back.
            Dim spLine = BusinessLogic.CreateSaleProductObject(slSale.fldSaleID, 1, "2000000000015", "ACCOUNT", False, 1, 0D, "Account payment (Invoice #10045)", 125.5D, 0, False)
            spLine.fldSaleProductManualPrice = True
            spLine.Save(scConnection, Nothing)
            ' Payment is recorded in three steps: the cash transaction, then the amounts tendered
            ' per payment type, then completion. Afterwards the sale must read complete with
            ' $125.50 received.
            clsBusinessLogic.ReceivePayment(slSale.fldSaleID, m_lngCashID, True, 125.5D, 0D)
            BusinessLogic.SavePaymentInfo(slSale.fldSaleID, New Dictionary(Of Long, Decimal) From {{m_lngCashID, 125.5D}}, scConnection)
            BusinessLogic.CompleteSale(slSale.fldSaleID, scConnection)

            Dim slPaid = DbPcsSale.LoadByID(slSale.fldSaleID, scConnection)
            Assert.True(slPaid.fldSaleComplete.Value)
            ' Invoice number and customer ID are compared as one string array, so a failure shows
            ' both values.
            Assert.Equal({"10045", "1"}, {slPaid.fldSaleInvoiceNumber, CStr(slPaid.fldCustomerID)})
            Assert.Equal(125.5D, slPaid.fldSaleMoneyReceived)
            Dim spPaid = DbPcsSaleProduct.LoadBySaleID(slSale.fldSaleID, scConnection).Single()
            Assert.Equal("Account payment (Invoice #10045)", spPaid.fldSaleProductDescription)
            Assert.Equal(125.5D, spPaid.fldSaleProductPrice)
            ' The sale's payment transactions sum to the invoice amount, which here is a single
            ' $125.50 cash transaction.
            Assert.Equal(125.5D, DbPcsPosPaymentsTransaction.GetSaleTotal(slSale.fldSaleID, scConnection))
        End Using
    End Sub

    <Fact>
    Public Sub InvoiceButtonOpensBetweenSalesOnly()
        ' Only the till's globals and config are needed, so the connection is closed straight
        ' away.
        OpenTill().Dispose()
        Using frmSale As New frmSaleSalesScreen
            ' UpdateFormState is not public, so it is called through reflection to recompute the
            ' button states the way the screen would.
            Dim miUpdate = GetType(frmSaleSalesScreen).GetMethod("UpdateFormState", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            miUpdate.Invoke(frmSale, Nothing)
            Assert.True(frmSale.pbpButtons(PosButtonAction.ProcessInvoice).Enabled)
            ' An invoice is paid as a sale of its own, so not while a sale is on the screen.
            Dim smSale As New SaleManager(frmSale.pbpButtons, frmSale.sdoSaleLines)
            ' A sale created on a manager bound to the screen's buttons and lines puts a sale in
            ' progress. Once it is set on the screen, the invoice button must be disabled.
            smSale.CreateSale()
            TillDatabase.ScreenSaleManager.SetValue(frmSale, smSale)
            miUpdate.Invoke(frmSale, Nothing)
            Assert.False(frmSale.pbpButtons(PosButtonAction.ProcessInvoice).Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ShopifyPickListsTheUnpickedOrdersAndTheSelectedOneCanBeTendered()
        Using scConnection = OpenTill()
            ' Only two of the four picks qualify. #1001 and #1002 are open and recent, #1000 is
            ' complete, and #0900 was created one day beyond Config.ShopifyPickingDaysLimit, so it
            ' falls outside the listing.
            NewPick(scConnection, "#1001", Now.AddDays(-1), False)
            NewPick(scConnection, "#1002", Now, False)
            NewPick(scConnection, "#1000", Now.AddDays(-2), True)
            NewPick(scConnection, "#0900", Now.AddDays(-Config.ShopifyPickingDaysLimit - 1), False)
            Using frmPick As New frmPopupShopifyPick
                frmPick.Show()
                ' The form loads its orders while disabled, so the test waits until it is enabled
                ' and shows two rows.
                Assert.True(TillDatabase.WaitFor(Function() frmPick.Enabled AndAlso frmPick.dgvOrders.RowCount = 2))
                ' Rows come oldest first: #1001 (yesterday) before #1002 (today).
                Assert.Equal({"#1001", "#1002"}, frmPick.dgvOrders.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("dgvcOrderNo").Value)))
                frmPick.dgvOrders.Rows(1).Selected = True
                ' DoEvents lets the selection change be handled, so the Complete and Print buttons
                ' are updated before they are checked.
                Application.DoEvents()
                Assert.True(frmPick.butComplete.Enabled)
                Assert.True(frmPick.butPrint.Enabled)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ShopifyOrderTenderedIsASaleWithItsShippingAndLeavesThePickList()
        Using scConnection = OpenTill()
            ' Adds the ordered product and the shipping product, each with a stock level of 20 and
            ' no price, since the pick supplies the prices.
            For Each strCode In {"1001", "SHIP"}
                Call New DbPcsProduct With {.fldProductCode = strCode, .fldProductEANBarcode = If(strCode = "SHIP", 9300000099998, 9300000010011), .fldProductDescription = strCode, .fldProductGeneralStatement = "",
                    .fldProductActive = True, .fldProductWeightBase = False, .fldProductPrice = 0D, .fldProductValue = 0D, .fldProductLevel = 20D}.Save(scConnection)
            Next
            ' The cache is refreshed so that the GetProductByCode lookups below find the products
            ' just saved.
            Cache.Refresh()
            Dim psopPick = NewPick(scConnection, "#1001", Now, False)
            ' One item line: 2 × $15.05 = $30.10, which with $11 shipping makes the pick's $41.10.
            Call New DbPcsPosShopifyOrderPickItem With {.OrderPickItemID = Guid.NewGuid(), .OrderPickID = psopPick.OrderPickID, .ProductCode = "1001", .OrderPickItemQuantity = 2, .OrderPickItemUnitPriceIncTax = 15.05D, .OrderPickItemNotes = ""}.Save(scConnection)

            ' frmPopupShopifyPick.TenderOrder: a line per item and the taxable shipping, saved before the tender.
            Dim salSale = Sale.Create(1, 1, 1, String.Empty)
            Dim intLine As Integer = 1
            ' Each pick item becomes a sale line numbered from 1, priced from the pick and
            ' described from the cached product.
            For Each psoiItem In DbPcsPosShopifyOrderPickItem.LoadByOrderPickIDAsync(psopPick.OrderPickID, scConnection, Nothing).Result
                Dim pProduct = Cache.GetProductByCode(psoiItem.ProductCode)
                salSale.SaleLines.Add(New SaleLine(intLine, pProduct.ProductCode, pProduct.Barcode, psoiItem.OrderPickItemWeight, psoiItem.OrderPickItemQuantity, pProduct.Description, psoiItem.OrderPickItemWeightBased, pProduct.ProductCostPrice, psoiItem.OrderPickItemUnitPriceIncTax, psoiItem.OrderPickItemTaxable, False))
                intLine += 1
            Next
            Dim pShipping = Cache.GetProductByCode("SHIP")
            ' The shipping line comes last, at the pick's shipping total for both cost and price.
            ' It is taxable because the $1 shipping tax is above zero.
            salSale.SaleLines.Add(New SaleLine(intLine, pShipping.ProductCode, pShipping.Barcode, 0, 1, pShipping.Description, False, psopPick.OrderPickShippingTotalIncTax, psopPick.OrderPickShippingTotalIncTax, psopPick.OrderPickShippingTotalTax > 0, False))
            salSale.Save(scConnection)
            ' 30.10 + 11.00 = 41.10.
            Assert.Equal(41.1D, salSale.GrandTotalIncTax)

            ' Paid $50 in cash; the pick records its sale and is complete.
            clsBusinessLogic.ReceivePayment(salSale.SaleID, m_lngCashID, True, 41.1D, 0D)
            ' SavePaymentInfo records the $50 handed over, while ReceivePayment recorded the
            ' $41.10 due.
            BusinessLogic.SavePaymentInfo(salSale.SaleID, New Dictionary(Of Long, Decimal) From {{m_lngCashID, 50D}}, scConnection)
            BusinessLogic.CompleteSale(salSale.SaleID, scConnection)
            ' Stock falls by the quantity sold, so product 1001 goes from 20 to 18.
            BusinessLogic.MarkItemsAsSoldAndReduceStock(salSale.SaleID, scConnection)
            psopPick.SaleID = salSale.SaleID
            psopPick.OrderPickComplete = True
            ' Setting SaleID and Complete ties the pick to its sale, so it drops out of the
            ' unfulfilled list checked below.
            psopPick.SaveAsync(scConnection).Wait()

            Assert.True(DbPcsSale.LoadByID(salSale.SaleID, scConnection).fldSaleComplete.Value)
            Assert.Equal(18D, DbPcsProduct.LoadByID("1001", scConnection).fldProductLevel.Value)
            ' The pick was created now, so loading from a day ago returns just this one.
            Dim lstPicks = DbPcsPosShopifyOrderPick.LoadAllAfterAsync(Now.AddDays(-1), scConnection).Result
            Assert.Equal(salSale.SaleID, lstPicks.Single().SaleID.Value)
            Assert.Empty(New frmPopupShopifyPick.ShopifyPickFilter With {.Fulfilled = False}.Apply(lstPicks))
        End Using
    End Sub

    <Fact>
    Public Sub CoinWeighCountsTheCoinsOnTheScale()
        Using frmWeigh As New frmPopupCoinWeigh
            ' Weights here are in kilograms: 0.009 is a 9 g coin, matching the 0.0275 reading
            ' below.
            frmWeigh.CoinWeight = 0.009D
            frmWeigh.CoinValue = 1D
            frmWeigh.Show()
            ' 27.5 g of $1 coins at 9 g each is three coins.
            ApplicationMessager.OnScaleGotWeight(New ScaleEventArgs(ScaleStatusEnum.Valid, 0D, 0.0275D, 0D))
            ' The form handles the weight event itself, so the test waits on CoinCount rather than
            ' reading it at once.
            Assert.True(TillDatabase.WaitFor(Function() frmWeigh.CoinCount = 3))
        End Using
    End Sub

    <Fact>
    Public Sub ShiftDocketCountsTheTillAgainstTheAdjustedStartFloat()
        Using scConnection = OpenTill()
            ' Shift > Adjust Start Shift: the float becomes $150.
            Using frmFloat As New frmPopupEditStartShift With {.ShiftID = g_lngShiftID}
                frmFloat.Show()
                Assert.True(TillDatabase.WaitFor(Function() frmFloat.Enabled AndAlso frmFloat.txtAmount.Text <> ""))
                frmFloat.txtAmount.Text = "150"
                ' Enter on the keypad saves the $150 float and closes the form with OK.
                frmFloat.kpKeypad.butPickAmountEnter.PerformClick()
                Assert.True(TillDatabase.WaitFor(Function() frmFloat.DialogResult = DialogResult.OK))
            End Using
            ' The till count as frmSaleShiftEndCount records it against the upgrade's denominations: two $100 notes and three $1 coins.
            For Each aCount In {({"$100 Notes", 100, 2}), ({"$1 Coins", 1, 3})}
                ' SortIndex reuses the face value. Each count row stores count × value: 2 × 100 =
                ' 200 and 3 × 1 = 3.
                Dim ptdDenomination As New DbPcsPosTillCountDenomination With {.Name = CStr(aCount(0)), .Value = CDec(aCount(1)), .SortIndex = CInt(aCount(1))}
                ptdDenomination.Save(scConnection)
                Call New DbPcsPosTillCount With {.fldSalesShiftID = g_lngShiftID, .DenominationID = ptdDenomination.DenominationID, .Count = CInt(aCount(2)), .Value = CDec(aCount(1)), .TotalValue = CInt(aCount(2)) * CDec(aCount(1))}.Save(scConnection)
            Next
            ' The docket's layout; Menu > Reprint Shift Docket prints the count, each denomination's total counted.
            Call New DbPcsPosReceipt With {.ReceiptName = "Shift Receipt", .ReceiptSortOrder = 1, .ReceiptXslt = "<xsl:stylesheet version=""1.0"" xmlns:xsl=""http://www.w3.org/1999/XSL/Transform""><xsl:output method=""text""/><xsl:template match=""/"">" &
                "<xsl:for-each select=""//shiftpayments/paymentitem""><xsl:value-of select=""concat(paymentname, ' float ', format-number(floatin, '0.00'))""/><xsl:text>&#13;</xsl:text></xsl:for-each>" &
                "<xsl:for-each select=""//cashdenominations/denomination""><xsl:value-of select=""concat(name, ' x', count, ' ', format-number(total, '0.00'))""/><xsl:text>&#13;</xsl:text></xsl:for-each></xsl:template></xsl:stylesheet>"}.Save(scConnection, Nothing)
            ' The shift ends with $203 counted. Its cash row must then hold the $150 float, $203
            ' counted and a difference of 203 − 150 = 53, as no cash sales were made.
            BusinessLogic.EndShift(g_lngShiftID, 203D, scConnection, Nothing)

            Dim sspCash = DbPcsSalesShiftPayment.LoadBySalesShiftID(g_lngShiftID, scConnection).Single()
            Assert.Equal({150D, 203D, 53D}, {sspCash.fldSalesShiftPaymentAmount, sspCash.fldSalesShiftCountedAmount.Value, sspCash.fldSalesShiftPaymentDiffrence})
            ' The docket is rendered from the layout saved above. The carriage returns leave blank
            ' entries, which are filtered out before comparing.
            Dim lstLines = ReceiptProcessor.Process(New ShiftEndReceiptData(scConnection, g_lngShiftID, 1, "Shift Receipt"), scConnection, "Shift Receipt", 40, 3)
            Assert.Equal({"CASH float 150.00", "$100 Notes x2 200.00", "$1 Coins x3 3.00"}, lstLines.Where(Function(s) s <> ""))
        End Using
    End Sub
End Class

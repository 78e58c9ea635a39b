Imports System.Data.SqlClient
Imports System.Net
Imports System.Net.Sockets
Imports GalneVan

''' <summary>
''' Gift cards (local and at head office), the house loyalty card, the e-mailed receipt, safe drops,
''' cash adjustments, stock adjustments and stocktakes, through the classes and forms the till's
''' screens use, on a till database built by the upgrade.
''' </summary>
Public Class TenderExtrasTests
    ''' <summary>
    ''' The shift started by OpenTill. NewSale opens sales on it, and the safe drop and cash
    ''' adjustment are recorded against it.
    ''' </summary>
    Private m_lngShiftID As Long

    ''' <summary>A fresh till with an operator's shift and one payment type of the given process.</summary>
    Private Function OpenTill(strProcess As String, ByRef lngPaymentID As Long) As SqlConnection
        ' The returned string is not kept. The connection below uses g_strConnectionString, which
        ' the test relies on pointing at the new database.
        TillDatabase.Create()
        modGlobals.Settings = New clsSettings With {.TerminalName = "TILL1"}
        modGlobals.g_intOperatorCode = 1
        modGlobals.g_strOperatorUserName = "ann"
        Dim scConnection As New SqlConnection(g_strConnectionString)
        scConnection.Open()
        ' The payment type's description and process both take strProcess, so each test names its
        ' tender through this argument.
        Dim ptPayment As New DbPcsPayment With {.fldPaymentDescription = strProcess, .fldPaymentActive = True, .fldPaymentProcess = strProcess, .fldPaymentIncludeInTakings = True}
        ptPayment.Save(scConnection)
        lngPaymentID = ptPayment.fldPaymentID
        ' Kept both in the field and in the global, because the business logic reads g_lngShiftID
        ' while the tests use the field.
        m_lngShiftID = BusinessLogic.StartShift(100D, scConnection)
        modGlobals.g_lngShiftID = m_lngShiftID
        Return scConnection
    End Function

    ''' <summary>
    ''' Creates a sale on the shift with one untaxed "Rump steak" line at decTotal, sets the sale's
    ''' grand total to match, and returns the sale ID.
    ''' </summary>
    Private Function NewSale(scConnection As SqlConnection, decTotal As Decimal) As Long
        Dim lngSaleID = BusinessLogic.CreateSale(m_lngShiftID, 0, 0, 0, String.Empty)
        Call New DbPcsSaleProduct With {.fldSaleID = lngSaleID, .fldSaleProductID = 1, .fldSaleProductCode = "P1", .fldSaleProductDescription = "Rump steak",
            .fldSaleProductQuantity = 1, .fldSaleProductPrice = decTotal, .fldSaleProductPricePerUnit = decTotal, .fldSaleProductPriceOrg = decTotal, .fldSaleProductTax = 0, .Taxable = False, .fldSaleProductWeightBased = False}.Save(scConnection)
        Dim slSale = DbPcsSale.LoadByID(lngSaleID, scConnection)
        slSale.fldSaleGrandTotalEx = decTotal
        slSale.Save(scConnection)
        Return lngSaleID
    End Function

    ''' <summary>
    ''' Runs a query and returns every row as an array of its column values, in reader order. An
    ''' empty result gives an empty list.
    ''' </summary>
    Private Shared Function Rows(scConnection As SqlConnection, strSql As String) As List(Of Object())
        Dim lstRows As New List(Of Object())
        Using scCommand As New SqlCommand(strSql, scConnection)
            Using drReader = scCommand.ExecuteReader()
                While drReader.Read()
                    ' In VB the array bound is an upper bound, so FieldCount − 1 gives exactly one
                    ' slot per column.
                    Dim aoValues(drReader.FieldCount - 1) As Object
                    drReader.GetValues(aoValues)
                    lstRows.Add(aoValues)
                End While
            End Using
        End Using
        Return lstRows
    End Function

    ''' <summary>
    ''' The card's life as the sale screen's completion (create, activate, add value), the tender's
    ''' gift-card form (load by code, deduct) and the tender's ReceivePayment drive it.
    ''' </summary>
    Private Sub SellTopUpPayWithAndCheck(scConnection As SqlConnection, lngGiftPaymentID As Long)
        ' The card sold for $50 starts inactive and becomes active only after Activate. The $20
        ' top-up then brings it to $70.
        Dim gcSold = GiftCard.CreateGiftCard("GC-1001", 50D, New Date(2031, 6, 30))
        Assert.False(gcSold.Active)
        gcSold.Activate()
        GiftCard.LoadCode("GC-1001").AddValueToCard(20D)

        Dim lngSaleID = NewSale(scConnection, 64.5D)
        Dim gcPaying = GiftCard.LoadCode("GC-1001")
        ' A refusal: locally an ApplicationException, at head office the service's fault.
        Assert.Contains("Insufficient funds", Assert.ThrowsAny(Of Exception)(Sub() gcPaying.DeductValueFromCard(70.01D)).Message)
        ' Deducting $64.50 leaves 70 − 64.50 = $5.50. The check below reads that back as the
        ' current value, while the initial value stays $50.
        gcPaying.DeductValueFromCard(64.5D)
        ' The card's ID is passed as the payment reference, and the transaction row stores it as
        ' TransactionRef.
        clsBusinessLogic.ReceivePayment(lngSaleID, lngGiftPaymentID, False, 64.5D, 0D, Nothing, gcPaying.GiftCardID.ToString, Nothing, Nothing)
        Assert.Equal(gcSold.GiftCardID.ToString, DbPcsPosPaymentsTransaction.LoadBySaleID(lngSaleID, scConnection).Single().TransactionRef)

        Dim gcChecked = GiftCard.LoadCode("GC-1001")
        Assert.True(gcChecked.Active)
        Assert.Equal({50D, 5.5D}, {gcChecked.InitialValue, gcChecked.CurrentValue})
        Assert.Equal(New Date(2031, 6, 30), gcChecked.Expiry.Value)
    End Sub

    <Fact>
    Public Sub LocalGiftCardSoldToppedUpPaidWithAndChecked()
        Dim lngGiftID As Long
        Using scConnection = OpenTill("GIFT CARD", lngGiftID)
            ' SiteName is written into each gift-card log row, and the deduction row is checked
            ' for it below.
            modGlobals.Config.SiteName = "Shop 1"
            SellTopUpPayWithAndCheck(scConnection, lngGiftID)
            ' On the local source an unknown code loads as Nothing, whereas the head-office test
            ' expects an exception.
            Assert.Null(GiftCard.LoadCode("GC-9999"))

            ' Ordering by balance descending gives AddValue (70), Activate (50) and DeductValue
            ' (5.5), which is the order the assertions index by.
            Dim lstLog = Rows(scConnection, "SELECT [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog] ORDER BY [NewBalance] DESC")
            Assert.Equal({"AddValue", "Activate", "DeductValue"}, lstLog.Select(Function(ao) CStr(ao(0))))
            Assert.Equal({70D, 50D, 5.5D}, lstLog.Select(Function(ao) CDec(ao(3))))
            Assert.Equal(20D, CDec(lstLog(0)(1)))
            Assert.Equal(64.5D, CDec(lstLog(2)(2)))
            Assert.Equal("Shop 1", lstLog(2)(4))
        End Using
    End Sub

    <Fact>
    Public Sub AnUnsoldVariableCardIsCreatedAgainAtItsNewValueAndExpiryAndActivated()
        Dim lngGiftID As Long
        Using scConnection = OpenTill("GIFT CARD", lngGiftID)
            ' A card row saved inactive, with no value and an old expiry, like a variable card
            ' that has been printed but not sold.
            Using scCommand As New SqlCommand("INSERT INTO [GiftCard] ([Code], [Created], [Active], [Expiry]) VALUES (@Code, @Created, 0, @Expiry)", scConnection)
                scCommand.Parameters.AddWithValue("@Code", "GC-2001")
                scCommand.Parameters.AddWithValue("@Created", New Date(2024, 1, 1))
                scCommand.Parameters.AddWithValue("@Expiry", New Date(2025, 1, 1))
                scCommand.ExecuteNonQuery()
            End Using
            ' Creating the same code again gives the existing card the new value and expiry
            ' instead of being refused. Once activated, it holds $30 as both initial and current
            ' value.
            Dim gcSold = GiftCard.CreateGiftCard("GC-2001", 30D, New Date(2031, 6, 30))
            Assert.Equal(New Date(2031, 6, 30), gcSold.Expiry.Value)
            gcSold.Activate()
            Dim gcChecked = GiftCard.LoadCode("GC-2001")
            Assert.True(gcChecked.Active)
            Assert.Equal({30D, 30D}, {gcChecked.InitialValue, gcChecked.CurrentValue})
        End Using
    End Sub

    <Fact>
    Public Sub RefundToAnUnsoldVariableCardActivatesItAtTheRefund()
        Dim lngGiftID As Long
        Using scConnection = OpenTill("GIFT CARD", lngGiftID)
            ' An inactive card with no expiry, ready to receive a refund.
            Using scCommand As New SqlCommand("INSERT INTO [GiftCard] ([Code], [Created], [Active], [Expiry]) VALUES ('GC-3001', GETDATE(), 0, NULL)", scConnection)
                scCommand.ExecuteNonQuery()
            End Using
            ' The tender's refund to a gift card: the card is scanned and the $25 owed back is accepted.
            Using frmRefund As New frmPopupGiftCard With {.Mode = frmPopupGiftCard.GiftCardMode.RefundingCard, .MaxAmount = 25D, .Code = "GC-3001"},
                  timEnter As New Windows.Forms.Timer With {.Interval = 100}
                ' Every 100 ms the timer enters the amount on the amount page. If the form reaches
                ' the result or error page, the timer cancels it, so the OK assertion fails
                ' instead of the dialog staying open.
                AddHandler timEnter.Tick, Sub()
                                              If frmRefund.mpcContainer.SelectedPage Is frmRefund.mppAmount Then frmRefund.kpAmount.OnInputEnter()
                                              If frmRefund.mpcContainer.SelectedPage Is frmRefund.mppResult OrElse frmRefund.mpcContainer.SelectedPage Is frmRefund.mppError Then frmRefund.DialogResult = Windows.Forms.DialogResult.Cancel
                                          End Sub
                timEnter.Start()
                ' ShowDialog runs the form's message loop, which is what lets the timer tick.
                Assert.Equal(Windows.Forms.DialogResult.OK, frmRefund.ShowDialog())
            End Using
            Dim gcRefunded = GiftCard.LoadCode("GC-3001")
            Assert.True(gcRefunded.Active)
            ' The refund activates the card with the $25 as its balance.
            Assert.Equal(25D, gcRefunded.CurrentValue)
        End Using
    End Sub

    <Fact>
    Public Sub HeadOfficeGiftCardSoldToppedUpPaidWithAndCheckedThroughTheWebService()
        ' Listening on port 0 lets the system pick a free port. The listener is then stopped so
        ' the stub service can bind that port.
        Dim tlFree As New TcpListener(IPAddress.Loopback, 0)
        tlFree.Start()
        Dim intPort As Integer = CType(tlFree.LocalEndpoint, IPEndPoint).Port
        tlFree.Stop()
        Dim strExe As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(TenderExtrasTests).Assembly.Location), "PcsWebService.exe")
        Dim lngGiftID As Long
        ' The stub service is started with the port and the password stored in the synch row
        ' below. Its output is redirected so the test can wait on it.
        Using pStub = Process.Start(New ProcessStartInfo("mono", $"""{strExe}"" {intPort} ho-secret") With {.UseShellExecute = False, .RedirectStandardOutput = True}),
              scConnection = OpenTill("GIFT CARD", lngGiftID)
            Try
                ' The first output line is awaited so the stub is up before any gift-card call is
                ' made.
                pStub.StandardOutput.ReadLine()
                ' An active head-office entry that points at the stub's address. With
                ' PosGiftCardSource set to HeadOffice, the gift-card calls go through it.
                Using scCommand As New SqlCommand("INSERT INTO [xDBSynch] ([DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword]) VALUES (@id, 'Head Office', @url, 0, 1, 'ho-secret')", scConnection)
                    scCommand.Parameters.AddWithValue("@id", Guid.NewGuid())
                    scCommand.Parameters.AddWithValue("@url", $"http://127.0.0.1:{intPort}/")
                    scCommand.ExecuteNonQuery()
                End Using
                modGlobals.Config.PosGiftCardSource = GiftCardSource.HeadOffice
                SellTopUpPayWithAndCheck(scConnection, lngGiftID)
                ' At head office an unknown code throws an ApplicationException that mentions "not
                ' found", and no card row is written to the local GiftCard table.
                Assert.Contains("not found", Assert.Throws(Of ApplicationException)(Function() GiftCard.LoadCode("GC-9999")).Message)
                Assert.Empty(Rows(scConnection, "SELECT [GiftCardID] FROM [GiftCard]"))
            Finally
                ' The source is a shared global, so it is put back to Local whatever the outcome,
                ' and the stub is killed.
                modGlobals.Config.PosGiftCardSource = GiftCardSource.Local
                pStub.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub NewGiftCardSoldOnTheSaleScreenIsMadeAndActivatedAtTender()
        Dim lngCashID As Long
        Using scConnection = OpenTill("CASH", lngCashID)
            For Each strCode In {"GIFTCARD", "RETURN"}
                ' The barcodes differ by code length: 9300000000008 for GIFTCARD and 9300000000006
                ' for RETURN.
                Call New DbPcsProduct With {.fldProductCode = strCode, .fldProductEANBarcode = 9300000000000 + strCode.Length, .fldProductDescription = strCode, .fldProductPrice = 50D, .fldProductTax = False,
                    .fldProductWeightBase = False, .fldProductFixWeight = 0D, .fldProductActive = True, .fldProductValue = 0D, .fldProductGeneralStatement = ""}.Save(scConnection)
            Next
            Cache.Refresh()
            Using frmSale As New frmSaleSalesScreen, timAccept As New Windows.Forms.Timer With {.Interval = 100}
                ' The sale screen adds the new card that frmPopupGiftCard hands it; a $50 item returned pays for it (the $0 tender).
                Dim smSale As New SaleManager(frmSale.pbpButtons, frmSale.sdoSaleLines)
                smSale.CreateSale()
                ' The gift-card line carries a temporary card container for code 5001001 at $50,
                ' and the real card is made and activated at tender.
                smSale.AddProduct(Cache.GetProductByCode("GIFTCARD"), Nothing, Nothing, "Gift Card (5001001)", 1, 0D, 50D, False, gcGiftCard:=GiftCard.CreateTemporaryGiftCardContainer("5001001", 50D, Nothing))
                ' Quantity −1 at $50 offsets the $50 gift card, so the sale totals $0.
                smSale.AddProduct(Cache.GetProductByCode("RETURN"), Nothing, Nothing, Nothing, -1, 0D, 50D, False)
                Dim lngSaleID = smSale.Sale.fldSaleID
                TillDatabase.ScreenSaleManager.SetValue(frmSale, smSale)
                ' Each popup of the tender (complete sale, give the card, receipt) is accepted.
                AddHandler timAccept.Tick, Sub() Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).Where(Function(f) f.Modal).ToList().ForEach(Sub(f) f.DialogResult = Windows.Forms.DialogResult.OK)
                timAccept.Start()
                ' DoTender is private, so it is called through reflection and runs the full tender
                ' on the sale set on the screen.
                GetType(frmSaleSalesScreen).GetMethod("DoTender", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frmSale, Nothing)

                Assert.True(DbPcsSale.LoadByID(lngSaleID, scConnection).fldSaleComplete.Value)
                Dim gcSold = GiftCard.LoadCode("5001001")
                ' The null-conditional keeps a missing card from throwing, so a missing card fails
                ' the assertion instead.
                Assert.True(gcSold?.Active)
                Assert.Equal({50D, 50D}, {gcSold.InitialValue, gcSold.CurrentValue})
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ShopifyOrderWithShippingPaidWithTwoSurchargedCardsGetsOneLineNumberALine()
        Dim lngEftID As Long
        Using scConnection = OpenTill("EFT", lngEftID)
            ' Adds the item, shipping and surcharge products, and the config then names SHIP and
            ' SURCH as the shipping and surcharge PLUs.
            For Each strCode In {"P1", "SHIP", "SURCH"}
                Call New DbPcsProduct With {.fldProductCode = strCode, .fldProductEANBarcode = 9300000000000 + strCode.Length, .fldProductDescription = strCode, .fldProductPrice = 20D, .fldProductTax = False,
                    .fldProductWeightBase = False, .fldProductFixWeight = 0D, .fldProductActive = True, .fldProductValue = 0D, .fldProductGeneralStatement = ""}.Save(scConnection)
            Next
            modGlobals.Config.ShopifyShippingPLU = "SHIP"
            modGlobals.Config.SurchargeProductPLU = "SURCH"
            ' A $30 order: one $20 item plus $10 shipping.
            Dim psopOrder As New DbPcsPosShopifyOrderPick With {.OrderPickID = Guid.NewGuid(), .OrderPickCreated = Now, .OrderPickDownloaded = Now, .OrderPickShopifyOrderNo = "1001", .OrderPickTotalIncTax = 30D, .OrderPickShippingTotalIncTax = 10D, .SaleID = 0}
            psopOrder.Save(scConnection)
            Call New DbPcsPosShopifyOrderPickItem With {.OrderPickItemID = Guid.NewGuid(), .OrderPickID = psopOrder.OrderPickID, .ProductCode = "P1", .OrderPickItemQuantity = 1, .OrderPickItemUnitPriceIncTax = 20D, .OrderPickItemNotes = ""}.Save(scConnection)
            ' Two card payments with a surcharge each, as the terminal's approvals record them while the tender is open.
            Dim lngSaleID As Long
            ' Runs when the sale goes into payment and records two card payments: $15.50 with a
            ' $0.50 surcharge and $16 with a $1 surcharge. Without the surcharges these cover 15 +
            ' 15 = $30.
            Dim dlgPaid As ApplicationMessager.SaleInPaymentEventHandler = Sub(lngID, decTotal)
                                                                               lngSaleID = lngID
                                                                               clsBusinessLogic.ReceivePayment(lngID, lngEftID, False, 15.5D, 0D, Nothing, "REF1", "AUTH1", 0.5D)
                                                                               clsBusinessLogic.ReceivePayment(lngID, lngEftID, False, 16D, 0D, Nothing, "REF2", "AUTH2", 1D)
                                                                           End Sub
            ' The event is shared, so the handler is removed in the Finally block below to keep it
            ' out of later tests.
            AddHandler ApplicationMessager.SaleInPayment, dlgPaid
            ' The pick screen's Complete on the order; every popup (tender, receipt) is accepted.
            Using frmPick As New frmPopupShopifyPick, timAccept As New Windows.Forms.Timer With {.Interval = 100}
                AddHandler timAccept.Tick, Sub() Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).Where(Function(f) f.Modal).ToList().ForEach(Sub(f) f.DialogResult = Windows.Forms.DialogResult.OK)
                timAccept.Start()
                Try
                    ' TenderOrder is private and returns a Task(Of Boolean). It is invoked with
                    ' the order, and the test waits until the task completes.
                    Dim tskTender = DirectCast(GetType(frmPopupShopifyPick).GetMethod("TenderOrder", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frmPick, {psopOrder}), Threading.Tasks.Task(Of Boolean))
                    TillDatabase.WaitFor(Function() tskTender.IsCompleted)
                    Assert.True(tskTender.Result)
                Finally
                    RemoveHandler ApplicationMessager.SaleInPayment, dlgPaid
                    ' The surcharge PLU is cleared so that later tests add no surcharge lines.
                    modGlobals.Config.SurchargeProductPLU = String.Empty
                End Try
            End Using

            Dim lstLines = DbPcsSaleProduct.LoadBySaleID(lngSaleID, scConnection).OrderBy(Function(sp) sp.fldSaleProductID).ToList()
            ' Four lines (item, shipping and the two surcharges) numbered 1 to 4, with no number
            ' used twice.
            Assert.Equal({1, 2, 3, 4}, lstLines.Select(Function(sp) CInt(sp.fldSaleProductID)))
            Assert.True(DbPcsSale.LoadByID(lngSaleID, scConnection).fldSaleComplete.Value)
        End Using
    End Sub

    <Fact>
    Public Sub LoyaltyCardIssuedEarnsOnASaleAndPaysForAnother()
        Dim lngLoyaltyID As Long
        Using scConnection = OpenTill("VALTATIA LOYALTY", lngLoyaltyID)
            ' Issued (frmPopupValtatiaLoyaltyIssue), then checked by number as the check screen does.
            Call New PosLoyaltyCard("LC-77", True, 0L, Nothing, String.Empty).Save(scConnection, Nothing)
            Dim plcCard = PosLoyaltyCard.LoadByCardNumber("LC-77", scConnection, Nothing)
            Assert.Equal(0L, plcCard.CardBalance)
            Assert.Null(plcCard.CustomerID)

            ' Earned on a $30 sale as the tender's completion does: at 1 point a dollar.
            Dim lngEarnSale = NewSale(scConnection, 30D)
            Using stTransaction = scConnection.BeginTransaction()
                ' The card is re-read inside the transaction before its balance changes, and its
                ' log row is saved in the same transaction.
                plcCard.RefreshForUpdate(scConnection, stTransaction)
                ' Points are the sale total times the earn rate, rounded up, and the log below
                ' records 30 points for $30.
                plcCard.AddBalance(CLng(Math.Ceiling(30D * modGlobals.Config.LoyaltyEarnRate)), scConnection, stTransaction)
                Call New PosLoyaltyCardLog(plcCard.CardID, lngEarnSale, 30D, 30L, Nothing, Nothing).Save(scConnection, stTransaction)
                stTransaction.Commit()
            End Using

            ' Paid with (frmPopupValtatiaLoyaltyPayment): $0.10 at 0.005 a point is 20 points; more than the balance is refused.
            Dim lngPaySale = NewSale(scConnection, 0.1D)
            Dim plcPaying = PosLoyaltyCard.LoadByCardNumber("LC-77", scConnection, Nothing)
            ' 30 points at the redeem rate, floored to cents, are worth $0.15.
            Assert.Equal(0.15D, Math.Floor(plcPaying.CardBalance * modGlobals.Config.LoyaltyRedeemRate * 100) / 100)
            Using stTransaction = scConnection.BeginTransaction()
                plcPaying.RefreshForUpdate(scConnection, stTransaction)
                ' 31 points is one more than the 30 held, so DeductBalance returns False. Then
                ' $0.10 / 0.005 = 20 points are deducted.
                Assert.False(plcPaying.DeductBalance(31L, scConnection, stTransaction))
                Assert.True(plcPaying.DeductBalance(CLng(Math.Ceiling(0.1D / modGlobals.Config.LoyaltyRedeemRate)), scConnection, stTransaction))
                Call New PosLoyaltyCardLog(plcPaying.CardID, lngPaySale, Nothing, Nothing, 0.1D, 20L).Save(scConnection, stTransaction)
                stTransaction.Commit()
            End Using
            clsBusinessLogic.ReceivePayment(lngPaySale, lngLoyaltyID, False, 0.1D, 0D, Nothing, plcPaying.CardID.ToString, Nothing, Nothing)

            ' 30 − 20 = 10 points remain.
            Assert.Equal(10L, PosLoyaltyCard.LoadByID(plcCard.CardID, scConnection).CardBalance)
            Dim lstLogs = PosLoyaltyCardLog.LoadByCardID(plcCard.CardID, scConnection).OrderBy(Function(l) l.SaleID).ToList()
            ' Ordered by sale ID, the earn sale comes first. The redemption log has no points
            ' earned, which reads as 0.
            Assert.Equal({30L, 0L}, lstLogs.Select(Function(l) l.CardLogPointsEarned.GetValueOrDefault()))
            Assert.Equal(20L, lstLogs(1).CardLogPointsRedeemed.Value)
            Assert.Equal(plcCard.CardID.ToString, DbPcsPosPaymentsTransaction.LoadBySaleID(lngPaySale, scConnection).Single().TransactionRef)
        End Using
    End Sub

    <Fact>
    Public Sub ReceiptEmailIsQueuedFromTheTemplateWithTheReceiptAttached()
        Dim lngCashID As Long
        Using scConnection = OpenTill("CASH", lngCashID)
            ' A $17.48 sale, paid in cash and completed, so there is a receipt to render.
            Dim lngSaleID = NewSale(scConnection, 17.48D)
            clsBusinessLogic.ReceivePayment(lngSaleID, lngCashID, True, 17.48D, 0D)
            BusinessLogic.CompleteSale(lngSaleID)
            ' The receipt layout prints each item's description and total, and its output becomes
            ' the attachment.
            Call New DbPcsPosReceipt With {.ReceiptName = "Sale Receipt", .ReceiptSortOrder = 1, .ReceiptXslt =
                "<xsl:stylesheet version=""1.0"" xmlns:xsl=""http://www.w3.org/1999/XSL/Transform""><xsl:output method=""text""/>" &
                "<xsl:template match=""/""><xsl:for-each select=""//saleitems/item""><xsl:value-of select=""concat(description, ' ', format-number(totalIncTax, '0.00'))""/></xsl:for-each></xsl:template></xsl:stylesheet>"}.Save(scConnection, Nothing)
            ' The template's title becomes the subject, and its body shows the sale ID.
            Call New DbPcsEmailTemplate With {.EmailTemplateID = Guid.NewGuid(), .EmailTemplateName = "Customer Receipt Email Template", .EmailTemplateActive = True, .EmailTemplateXslt =
                "<xsl:stylesheet version=""1.0"" xmlns:xsl=""http://www.w3.org/1999/XSL/Transform""><xsl:output method=""html""/>" &
                "<xsl:template match=""/""><html><head><title>Your receipt</title></head><body>Sale <xsl:value-of select=""//Sale/SaleID""/></body></html></xsl:template></xsl:stylesheet>"}.Save(scConnection, Nothing)
            modGlobals.Config.EmailReceiptFrom = "shop@example.com"

            ' The receipt is queued rather than sent. The queue row must be ready to send, with
            ' the receipt attached as a text file.
            BusinessLogic.EmailReceipt(lngSaleID, "customer@example.com")

            Dim eqQueued = DbPcsEmailQueue.LoadAll(scConnection).Single()
            Assert.Equal({"shop@example.com", "customer@example.com", "Your receipt"}, {eqQueued.EmailQueueFrom, eqQueued.EmailQueueTo, eqQueued.EmailQueueSubject})
            Assert.Contains($"Sale {lngSaleID}", eqQueued.EmailQueueBody)
            Assert.True(eqQueued.EmailQueueReadyToSend)
            Dim eqaReceipt = DbPcsEmailQueueAttachment.LoadAll(scConnection).Single()
            Assert.Equal(eqQueued.EmailQueueID, eqaReceipt.EmailQueueID)
            Assert.Equal($"Receipt {lngSaleID}.txt", eqaReceipt.EmailQueueAttachmentFileName)
            Assert.Equal("Rump steak 17.48", Text.Encoding.UTF8.GetString(eqaReceipt.EmailQueueAttachmentContent).Trim())
        End Using
    End Sub

    <Fact>
    Public Sub SafeDropAndCashAdjustmentAreRecordedAgainstTheShift()
        Dim lngCashID As Long
        Using scConnection = OpenTill("CASH", lngCashID)
            ' The slip's layout, which the upgrade's data steps put in [PosReceipts].
            Call New DbPcsPosReceipt With {.ReceiptName = "Safe Drop", .ReceiptSortOrder = 1, .ReceiptXslt = "<xsl:stylesheet version=""1.0"" xmlns:xsl=""http://www.w3.org/1999/XSL/Transform""><xsl:output method=""text""/><xsl:template match=""/"">Safe drop</xsl:template></xsl:stylesheet>"}.Save(scConnection, Nothing)
            Using frmDrop As New frmPopupSafeDrop
                frmDrop.txtAmount.Text = "50.00"
                ' Value is read from the typed "50.00". The drop is recorded with the operator
                ' name and terminal from the globals set in OpenTill.
                BusinessLogic.SafeDrop(m_lngShiftID, frmDrop.Value, Nothing)
            End Using
            ' The cash adjustment form: cash returned to the till is a negative adjustment.
            Using frmAdjust As New frmPopupCashAdjustment
                ' Value is set directly to −5 for cash returned to the till.
                frmAdjust.Value = -5D
                Call New DbPcsPosCashAdjustment With {.SalesShiftID = m_lngShiftID, .OperatorCode = 1, .OperatorCodeAuth = 1, .PosCashAdjustmentTimestamp = Now, .PosCashAdjustmentAmount = frmAdjust.Value}.Save(scConnection, Nothing)
            End Using

            Dim sdDrop = DbPcsPosSafeDrop.LoadAll(scConnection).Single()
            Assert.Equal({"ann", "TILL1"}, {sdDrop.SafeDropUser, sdDrop.SafeDropTerminal})
            ' The shift totals sum the drop (50) and the adjustment (−5) recorded on the shift.
            Assert.Equal(50D, DbPcsPosSafeDrop.GetShiftSafeDropTotal(m_lngShiftID, scConnection))
            Assert.Equal(-5D, DbPcsPosCashAdjustment.GetShiftCashAdjustmentTotal(m_lngShiftID, scConnection))
        End Using
    End Sub

    ''' <summary>A category, a counted product (P1) and a weighed one (P2), as the stock screens read them.</summary>
    Private Shared Sub SaveProducts(scConnection As SqlConnection)
        ' The category is saved first, since the products below store its ID.
        Dim pcBeef As New DbPcsProductCategory With {.fldProductCategoryDescription = "Beef", .fldProductCategoryActive = True}
        pcBeef.Save(scConnection)
        ' P1 is counted and P2 is weighed. Both start at level 10 and weight 25.5, so each
        ' adjustment shows which field a product changes.
        For Each strCode In {"P1", "P2"}
            Call New DbPcsProduct With {.fldProductCode = strCode, .fldProductEANBarcode = If(strCode = "P1", 111, 222), .fldProductCustCode = strCode, .fldProductDescription = "Beef " & strCode, .fldProductGeneralStatement = "",
                .fldProductActive = True, .fldProductWeightBase = strCode = "P2", .fldProductCategoryID = pcBeef.fldProductCategoryID, .fldProductLevel = 10D, .fldProductLevelWeight = 25.5D}.Save(scConnection)
            Call New DbPcsProductAdditional With {.ProductAdditionalID = Guid.NewGuid(), .ProductCode = strCode, .ProductTraceble = False}.Save(scConnection)
        Next
    End Sub

    <Fact>
    Public Sub StockAdjustSetsTheCountedLevelOrWeightOfEachProduct()
        Dim lngCashID As Long
        Using scConnection = OpenTill("CASH", lngCashID)
            SaveProducts(scConnection)
            Using frmAdjust As New frmPopupStockAdjust
                frmAdjust.Show()
                For Each strCount In {"12", "7.25"}
                    ' Rows 0 and 1 are P1 and P2, and each count is typed while its row is
                    ' selected.
                    frmAdjust.dgvgSale.CurrentCell = frmAdjust.dgvgSale.Rows(If(strCount = "12", 0, 1)).Cells(0)
                    frmAdjust.txtCount.Text = strCount
                Next
                ' Accept saves the counts. P1, being counted, takes 12 as its level and keeps
                ' weight 25.5. P2, being weighed, takes 7.25 as its weight and keeps level 10.
                frmAdjust.butAccept.PerformClick()
            End Using

            Dim pCounted = DbPcsProduct.LoadByID("P1", scConnection)
            Dim pWeighed = DbPcsProduct.LoadByID("P2", scConnection)
            Assert.Equal({12D, 25.5D}, {pCounted.fldProductLevel.Value, pCounted.fldProductLevelWeight.Value})
            Assert.Equal({10D, 7.25D}, {pWeighed.fldProductLevel.Value, pWeighed.fldProductLevelWeight.Value})
        End Using
    End Sub

    <Fact>
    Public Sub StocktakeRecordsOneEntryPerItemCountedAtTheLocation()
        Dim lngCashID As Long
        Using scConnection = OpenTill("CASH", lngCashID)
            SaveProducts(scConnection)
            ' The location whose entries are loaded below.
            Dim stlCoolroom As New DbPcsStockTakeLocation With {.fldStockTakeLocationDescription = "Coolroom"}
            stlCoolroom.Save(scConnection)
            Using frmStocktake As New frmPopupFullStocktake
                frmStocktake.Show()
                ' 111 is P1's barcode. A quantity of 3 adds three rows of one each.
                frmStocktake.txtProductCode.Text = "111"
                frmStocktake.txtQuantity.Text = "3"
                frmStocktake.butAddEntry.PerformClick()
                Assert.Equal(3, frmStocktake.dgvData.RowCount)
            End Using

            ' Loads the location's entries from today up to tomorrow.
            Dim lstCounted = DbPcsStockTake.LoadAllByLocationDate(stlCoolroom.fldStockTakeLocationID, Today, Today.AddDays(1), scConnection)
            Assert.Equal(3, lstCounted.Count)
            Assert.All(lstCounted, Sub(st) Assert.Equal(1, st.fldStockTakeProductQty))
            ' Each entry's barcode is the GS1-128 of the product's GTIN, the count and its own serial.
            Dim eBarcode As New Valtatia.Barcoding.Parsing.EAN128(lstCounted(0).fldStockTakeProductBarCode, False)
            Assert.Equal("90000000001116", eBarcode.GTIN)
            ' Three distinct barcodes, since each entry carries its own serial.
            Assert.Equal(3, lstCounted.Select(Function(st) st.fldStockTakeProductBarCode).Distinct().Count())
        End Using
    End Sub
End Class

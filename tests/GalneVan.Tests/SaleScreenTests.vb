Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports GalneVan

''' <summary>
''' Faults met running the sale screen on the till, driven through the screen's actions or the classes that it
''' joins: its SaleManager with the button panel, and the data layer beneath them.
''' </summary>
Public Class SaleScreenTests

    ''' <summary>A till database with products A and B, and a sale holding one of each.</summary>
    Private Shared Function SaleWithTwoLines(Optional blnButtons As Boolean = False) As SaleManager
        ' Each test builds its own till database, and the global configuration is loaded from that
        ' connection, so the calls below and the tests' own connections all reach the same data.
        Dim strConnection = TillDatabase.Create()
        Config.LoadConfig(strConnection)
        ' Settings is shared across tests, so it is only created when no earlier test has set it,
        ' and a test that replaced it keeps its values.
        If Settings Is Nothing Then Settings = New clsSettings
        Using scConnection As New SqlConnection(strConnection)
            scConnection.Open()
            For Each strCode In {"A", "B"}
                ' Each product gets a barcode of 9300000000000 plus the character code of its
                ' letter, so A is 9300000000065 and B is 9300000000066. Both are taxable, in
                ' category 5 and priced at 10.00, which the price-break and total tests rely on.
                Call New DbPcsProduct With {.fldProductCode = strCode, .fldProductEANBarcode = 9300000000000 + Asc(strCode), .fldProductDescription = strCode, .fldProductCategoryID = 5,
                    .fldProductPrice = 10D, .fldProductTax = True, .fldProductWeightBase = False, .fldProductFixWeight = 0D, .fldProductActive = True,
                    .fldProductValue = 0D, .fldProductGeneralStatement = ""}.Save(scConnection)
            Next
        End Using
        ' The products were written straight to the database, so the cache must be refreshed
        ' before GetProductByCode can find them.
        Cache.Refresh()
        ' The button panel is only created when a test needs to read the totals shown on it.
        ' Otherwise the sale runs with no panel and no line display.
        Dim smSale As New SaleManager(If(blnButtons, New PosButtonsPanel, Nothing), Nothing)
        smSale.CreateSale()
        For Each strCode In {"A", "B"}
            Dim pProduct = Cache.GetProductByCode(strCode)
            ' Each product is added as one unit at its ex-tax price, giving two lines with indexes
            ' 1 and 2.
            smSale.AddProduct(pProduct, Nothing, Nothing, Nothing, 1, 0D, pProduct.PricePerUnitExTax, False)
        Next
        ' The total is worked out before saving, so the stored sale carries it. Later tests read
        ' 22.00 for the two 10.00 lines with tax.
        smSale.UpdateSaleTotal()
        smSale.SaveSale(True)
        Return smSale
    End Function

    <Fact>
    Public Sub CancelledSaleLeavesNoLinesBehind()
        Dim smSale = SaleWithTwoLines()
        Dim lngSaleID = smSale.Sale.fldSaleID
        ' The screen's Cancel: the sale is cancelled, then unloaded, which saves a sale still loaded.
        smSale.CancelSale()
        smSale.SaveSale(True)
        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()
            ' A sale that is gone loads as Nothing, and its lines load as an empty list.
            Assert.Null(DbPcsSale.LoadByID(lngSaleID, scConnection))
            Assert.Empty(DbPcsSaleProduct.LoadBySaleID(lngSaleID, scConnection))
        End Using
    End Sub

    <Fact>
    Public Sub RefundSaleRefundsOptionLinesUnderTheirLine()
        Dim smSale = SaleWithTwoLines()
        ' B as an add-on of A, as the options popup adds it (AddUpdateProductOptions).
        Dim drA = smSale.DsSale.dtSaleLines(0), pB = Cache.GetProductByCode("B")
        Dim lAddon As New frmPopupProductOptions.Line, drAddon = smSale.DsSale.dtSaleLines.NewdtSaleLinesRow
        ' The options popup's line object prices B as one unit at its ex-tax price. It then fills
        ' a fresh row whose parent index is A's index, which is what makes B an add-on of A.
        lAddon.UpdateSaleLine(pB, New Pricing(1, 0D, False, True, pB.PricePerUnitExTax), Nothing)
        ' GetNextSaleRowIndex gives the add-on its own index after the two existing lines, so it
        ' does not clash with A or B.
        lAddon.UpdateSaleRow(smSale.Sale.fldSaleID, smSale.GetNextSaleRowIndex(), drA.Index, drAddon)
        smSale.DsSale.dtSaleLines.AdddtSaleLinesRow(drAddon)
        ' The total is taken after the add-on is added, so it covers all three lines that the
        ' refund must negate.
        Dim decTotal = smSale.UpdateSaleTotal()
        smSale.SaveSale(True)

        ' Menu > Refund Sale: the stored sale's lines go into a new sale.
        Dim smRefund As New SaleManager(Nothing, Nothing)
        smRefund.CreateSale()
        ' The refund is built from the sale as reloaded from the database, not from the in-memory
        ' rows. The parent links therefore come from the stored line IDs.
        smRefund.AddRefundLines(Sale.Load(smSale.Sale.fldSaleID).SaleLines, Nothing)
        Assert.Equal(-decTotal, smRefund.UpdateSaleTotal())
        smRefund.SaveSale(True)
        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()
            Dim lstRows = DbPcsSaleProduct.LoadBySaleID(smRefund.Sale.fldSaleID, scConnection)
            ' Each of the three refunded lines, the add-on included, must carry quantity -1.
            Assert.Equal({-1, -1, -1}, lstRows.Select(Function(r) CInt(r.fldSaleProductQuantity)))
            Dim rA = lstRows.Single(Function(r) r.ProductPLU = "A")
            ' The one refunded line with a parent must point at the refund's own A row. It must
            ' not point at the line ID from the original sale.
            Assert.Equal(rA.fldSaleProductID, lstRows.Single(Function(r) r.ParentSaleProductID.HasValue).ParentSaleProductID.Value)
        End Using
    End Sub

    <Fact>
    Public Sub RefundSaleOfPriceBreakLinesRefundsEachLineAtItsBreakPrice()
        Dim smSale = SaleWithTwoLines()
        ' A and B (category 5) on one price break: 2 or more at $5.00 each.
        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()
            ' The break is tied to category 5, the category of both A and B.
            Dim ppbBreak As New DbPcsPosPriceBreak With {.PriceBreakID = Guid.NewGuid(), .Name = "2 for $10", .CategoryID = 5, .AvailableDays = "1234567", .Active = True}
            ppbBreak.Save(scConnection)
            Call New DbPcsPosPriceBreakQuantity With {.PriceBreakQuantityID = Guid.NewGuid(), .PriceBreakID = ppbBreak.PriceBreakID, .BreakQuantity = 2, .PriceEachIncGst = 5D, .Active = True}.Save(scConnection)
        End Using
        Cache.Refresh()
        ' UpdatePriceBreaks is run before UpdateSaleRowTotals so the row totals use the break
        ' prices. Two qualifying items at 5.00 each give 10.00 instead of the 22.00 from list
        ' prices.
        smSale.UpdatePriceBreaks()
        smSale.UpdateSaleRowTotals()
        Assert.Equal(10D, smSale.UpdateSaleTotal())
        smSale.SaveSale(True)

        ' Menu > Refund Sale, as mnuMenuRefundSale_Click builds it.
        Dim smRefund As New SaleManager(Nothing, Nothing)
        smRefund.CreateSale()
        smRefund.AddRefundLines(Sale.Load(smSale.Sale.fldSaleID).SaleLines, Nothing)
        ' The refund runs the same break and total steps. Its two lines have quantity -1 each, and
        ' the break must still price them at -5.00 each, for -10.00 in all.
        smRefund.UpdatePriceBreaks()
        smRefund.UpdateSaleRowTotals()
        Assert.Equal(-10D, smRefund.UpdateSaleTotal())
        Assert.Equal({-5D, -5D}, smRefund.DsSale.dtSaleLines.Select(Function(r) r.GrandTotal))
    End Sub

    <Fact>
    Public Sub ProductMenuOpensTheEberPopupForTheEberProductOnly()
        SaleWithTwoLines()
        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()
            ' The Eber product is saved with a zero price, and no category or tax flag is set.
            Call New DbPcsProduct With {.fldProductCode = "EBERREDEEM", .fldProductEANBarcode = 9300000000099, .fldProductDescription = "Eber", .fldProductPrice = 0D,
                .fldProductWeightBase = False, .fldProductFixWeight = 0D, .fldProductActive = True, .fldProductValue = 0D, .fldProductGeneralStatement = ""}.Save(scConnection)
            For Each strCode In {"A", "EBERREDEEM"}
                ' A sits at menu column 0 and the Eber product at column 1. The timer presses
                ' abButton1 for the first and abButton2 for the second.
                Call New DbPcsPosProductMenu With {.ProductMenuGuid = Guid.NewGuid(), .ProductMenuXPos = If(strCode = "A", 0, 1), .ProductMenuWidth = 1, .ProductMenuHeight = 1,
                    .ProductMenuText = strCode, .ProductMenuProductCode = strCode}.Save(scConnection)
            Next
        End Using
        Cache.Refresh()

        Using frmSale As New frmSaleSalesScreen
            Dim smSale As New SaleManager(frmSale.pbpButtons, frmSale.sdoSaleLines)
            ' The screen's private sale manager field is replaced, so the screen acts on a sale
            ' the test can inspect.
            TillDatabase.ScreenSaleManager.SetValue(frmSale, smSale)
            Dim hsEberPopups As New HashSet(Of Windows.Forms.Form), intButton As Integer, blnPicked, blnDone As Boolean
            ' The operator: presses the menu's button intButton once, then closes the menu; an Eber member popup is counted and cancelled.
            Dim tmOperator As New Windows.Forms.Timer With {.Interval = 50}
            AddHandler tmOperator.Tick,
                Sub()
                    For Each frmOpen In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).Where(Function(f) f.Visible).ToList()
                        Dim frmMenu = TryCast(frmOpen, frmPopupProductMenu)
                        If TypeOf frmOpen Is frmPopupEberIdentify Then
                            ' HashSet.Add returns True only the first time a form is seen. A popup
                            ' still visible on later ticks is therefore counted and closed only
                            ' once.
                            If hsEberPopups.Add(frmOpen) Then frmOpen.Close()
                        ElseIf frmMenu IsNot Nothing AndAlso Not blnPicked Then
                            ' blnPicked limits each menu invocation to a single button press,
                            ' however many ticks fire while the menu is open.
                            blnPicked = True
                            ' The press is posted with BeginInvoke so it runs after this tick
                            ' returns. blnDone is only set once the click, and any popup it
                            ' opened, has finished.
                            frmMenu.BeginInvoke(Sub()
                                                    TillDatabase.Click(If(intButton = 1, frmMenu.abButton1, frmMenu.abButton2))
                                                    blnDone = True
                                                End Sub)
                        ElseIf frmMenu IsNot Nothing AndAlso blnDone Then
                            ' The menu is closed on a later tick after the press completes. That
                            ' close ends the Invoke call in the test.
                            frmMenu.Close()
                        End If
                    Next
                End Sub
            tmOperator.Start()
            Dim miMenu = GetType(frmSaleSalesScreen).GetMethod("ActionProductMenu", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)

            ' Prod. Menu > A: the line is added and no Eber popup follows.
            intButton = 1
            miMenu.Invoke(frmSale, Nothing)
            Assert.Equal(1, smSale.DsSale.dtSaleLines.Count)
            Assert.Empty(hsEberPopups)

            ' Prod. Menu > the Eber product: its redeem popup opens, once.
            intButton = 2 : blnPicked = False : blnDone = False
            miMenu.Invoke(frmSale, Nothing)
            ' The timer is disposed before the assertion, so no further tick can add to the set.
            tmOperator.Dispose()
            ' Single fails both when the Eber popup never opened and when it opened more than
            ' once.
            Assert.Single(hsEberPopups)
        End Using
    End Sub

    <Fact>
    Public Sub ProductSearchPricesAFixedWeightProductForItsWeightWithTax()
        SaleWithTwoLines() ' for its till database
        ' W: weighed, 20.00 a kg ex tax, taxable, sold without a scale at its fixed 0.500 kg.
        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()
            Call New DbPcsProduct With {.fldProductCode = "W", .fldProductEANBarcode = 9300000000087, .fldProductDescription = "W", .fldProductPrice = 20D, .fldProductTax = True,
                .fldProductWeightBase = True, .fldProductFixWeight = 0.5D, .fldProductActive = True, .fldProductValue = 0D, .fldProductGeneralStatement = ""}.Save(scConnection)
        End Using
        Cache.Refresh()
        ' These Config switches are shared state. The Finally block turns them off again, so later
        ' tests see the defaults.
        Config.ProductMenuUseFixWeight = True
        Config.ProductMenuUseProductPrice = True
        Try
            Using frmSale As New frmSaleSalesScreen, tmPick As New Timer With {.Interval = 50}
                Dim smSale As New SaleManager(frmSale.pbpButtons, frmSale.sdoSaleLines)
                TillDatabase.ScreenSaleManager.SetValue(frmSale, smSale)
                ' The operator picks W in the search and accepts it.
                AddHandler tmPick.Tick, Sub()
                                            ' Only a visible search popup counts. Until it shows,
                                            ' the tick returns and waits for the next one.
                                            Dim frmSearch = Application.OpenForms.OfType(Of frmPopupProductSearch).SingleOrDefault(Function(f) f.Visible)
                                            If frmSearch Is Nothing Then Exit Sub
                                            ' The timer is stopped first, so the pick happens only
                                            ' once.
                                            tmPick.Stop()
                                            ' The private m_pProduct field is set as the
                                            ' operator's choice would set it. Setting DialogResult
                                            ' then closes the modal search with OK.
                                            GetType(frmPopupProductSearch).GetField("m_pProduct", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(frmSearch, Cache.GetProductByCode("W"))
                                            frmSearch.DialogResult = DialogResult.OK
                                        End Sub
                tmPick.Start()
                GetType(frmSaleSalesScreen).GetMethod("ActionProductSearch", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frmSale, Nothing)
                ' 0.500 kg at 22.00 a kg with tax.
                Assert.Equal(11D, smSale.DsSale.dtSaleLines.Single().GrandTotal)
            End Using
        Finally
            Config.ProductMenuUseFixWeight = False
            Config.ProductMenuUseProductPrice = False
        End Try
    End Sub

    <Fact>
    Public Sub RestaurantSuspendHoldsASaleWhoseRepricedLineHasNoPrintedFlag()
        SaleWithTwoLines() ' for its till database and products
        ' Restaurant mode is global config and is switched back off in the Finally block.
        Config.EnableRestarauntMode = True
        Try
            Using frmSale As New frmSaleSalesScreen, tmOperator As New Timer With {.Interval = 50}
                Dim smSale As New SaleManager(frmSale.pbpButtons, frmSale.sdoSaleLines)
                TillDatabase.ScreenSaleManager.SetValue(frmSale, smSale)
                smSale.CreateSale()
                Dim pProduct = Cache.GetProductByCode("A")
                ' A price change rewrites the line without a printed flag.
                smSale.AddProduct(pProduct, Nothing, Nothing, Nothing, 1, 0D, pProduct.PricePerUnitExTax, False).SetPrintedNull()
                ' The sale is saved so the suspend can be checked against its stored row by ID.
                smSale.SaveSale(True)
                Dim lngSaleID = smSale.Sale.fldSaleID
                ' The operator declines to print the dockets and accepts the suspend popup; an error popup is closed.
                AddHandler tmOperator.Tick, Sub()
                                                For Each frmOpen In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible).ToList()
                                                    If TypeOf frmOpen Is frmPopupSuspendSale Then
                                                        frmOpen.DialogResult = DialogResult.OK
                                                    ElseIf frmOpen.Text = "Print" Then
                                                        frmOpen.DialogResult = DialogResult.No
                                                    ElseIf TypeOf frmOpen Is frmRecoverableError Then
                                                        frmOpen.Close()
                                                    End If
                                                Next
                                            End Sub
                tmOperator.Start()
                GetType(frmSaleSalesScreen).GetMethod("ActionSuspendResume", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frmSale, Nothing)
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    ' The stored sale must be marked as held after the suspend, even though its
                    ' line has no printed flag.
                    Assert.True(DbPcsSale.LoadByID(lngSaleID, scConnection).fldSaledHold)
                End Using
            End Using
        Finally
            Config.EnableRestarauntMode = False
        End Try
    End Sub

    <Fact>
    Public Sub SummaryIsEmptiedWhenTheSaleIsUnloaded()
        Dim smSale = SaleWithTwoLines(True)
        ' The manager's private panel field is read, so the test sees the panel that
        ' SaleWithTwoLines(True) created.
        Dim pbpButtons = DirectCast(GetType(SaleManager).GetField("m_pbpButtons", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(smSale), PosButtonsPanel)
        Assert.Equal(22D, pbpButtons.Total.Value)
        ' The screen's unload after a suspend or a cancel.
        smSale.Sale = Nothing
        smSale.DsSale.dtSaleLines.Clear()
        smSale.UpdateSaleTotal()
        Assert.Null(pbpButtons.Total)
        Assert.Null(pbpButtons.ItemCount)
    End Sub

    <Fact>
    Public Sub CustomerCreatedAtTheTillIsThereAfterARestart()
        SaleWithTwoLines()
        ' As the customer create form saves it.
        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()
            ' The customer is saved with only a code, name and postcode, so it must count as
            ' active by default.
            Call New DbPcsCustomer With {.fldCustomerCode = "C2", .fldCustomerName = "Bob", .fldCustomerPostcode = "3121"}.Save(scConnection, Nothing)
            ' The customer cache loads the active customers.
            Assert.Equal({"Bob"}, DbPcsCustomer.LoadAllActive(scConnection).Select(Function(c) c.fldCustomerName))
        End Using
    End Sub

    <Fact>
    Public Sub CustomerEditedFromTheSelectListStaysOneRow()
        SaleWithTwoLines()
        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()
            Call New DbPcsCustomer With {.fldCustomerCode = "C3", .fldCustomerName = "Cy"}.Save(scConnection, Nothing)
        End Using
        Cache.Refresh()
        ' The sale screen's Customer button: the list selects its top customer, Edit opens it and Update saves it.
        Using frmSelect As New frmPopupCustomerSelect, timSave As New Timer With {.Interval = 100}
            ' Edit opens the add/edit form modally. The timer clicks Save on any open add/edit
            ' form so that PerformClick below can return.
            AddHandler timSave.Tick, Sub() Application.OpenForms.OfType(Of frmPopupCustomerAddEdit).ToList().ForEach(Sub(f) f.butSave.PerformClick())
            timSave.Start()
            frmSelect.Show()
            frmSelect.butEdit.PerformClick()
            ' After the edit, the list must still hold exactly one Cy. Saving must not have added
            ' a second row.
            Assert.Equal({"Cy"}, DirectCast(frmSelect.Controls.Find("ddcCustomers", True).Single(), DataDisplayConfigurable).DataList.Cast(Of DbPcsCustomer).Select(Function(c) c.fldCustomerName))
        End Using
    End Sub

    <Fact>
    Public Sub EmptyCategoryFilterReadsBackEmptySoBoutiqueShowsEveryCategory()
        Dim strConnection = TillDatabase.Create()
        ' A first ConfigManager seeds the settings. A second one then reads them back from the
        ' database, which checks the round trip of the empty filter.
        Call New ConfigManager().LoadConfig(strConnection) ' seeds the settings, the empty filter as ""
        Dim cmLoaded As New ConfigManager()
        cmLoaded.LoadConfig(strConnection)
        Assert.Empty(cmLoaded.CategoryDisplayList)
    End Sub

    <Fact>
    Public Sub BoutiqueQuantityScanWithoutPriceChargesEachItemAtItsPrice()
        ' Only the sale ID is kept. The boutique screen loads the sale from the database itself.
        Dim lngSaleID = SaleWithTwoLines().Sale.fldSaleID
        Using frmSale As New frmSaleSalesScreenMenu With {.SaleID = lngSaleID}
            frmSale.Show()
            ' A GS1-128 label for A (10.00 ex tax) with a count of 3 and no price, as the scanner sends it.
            GetType(frmSaleSalesScreenMenu).GetMethod("frmSaleSalesScreen_ScannerData", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frmSale,
                {frmSale, New ScannerEventArgs("0109300000000065303", Microsoft.PointOfService.BarCodeSymbology.Unknown)})
        End Using
        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()
            ' The stored line with quantity 3 must carry 30.00, which is three times A's 10.00
            ' ex-tax price.
            Assert.Equal(30D, DbPcsSaleProduct.LoadBySaleID(lngSaleID, scConnection).Single(Function(l) l.fldSaleProductQuantity = 3).fldSaleProductPrice)
        End Using
    End Sub

    <Fact>
    Public Sub QuantityScanWithoutPriceChargesEachItemAtItsPrice()
        SaleWithTwoLines()
        g_strOperatorUserName = "ann"
        Using frmSale As New frmSaleSalesScreen
            Dim smSale As New SaleManager(frmSale.pbpButtons, frmSale.sdoSaleLines)
            TillDatabase.ScreenSaleManager.SetValue(frmSale, smSale)
            ' A GS1-128 label for A (10.00 ex tax) with a count of 3 and no price, as the scanner sends it.
            GetType(frmSaleSalesScreen).GetMethod("frmSaleSalesScreen_ScannerData", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frmSale,
                {frmSale, New ScannerEventArgs("0109300000000065303", Microsoft.PointOfService.BarCodeSymbology.Unknown)})
            ' GrandTotal includes tax, so three units of A come to 33.00 on the sales screen.
            Assert.Equal(33D, smSale.DsSale.dtSaleLines.Single().GrandTotal)
        End Using
    End Sub

    <Fact>
    Public Sub BoutiqueLineInsertedAboveALineWithAnAddonKeepsTheAddonUnderItsLine()
        Dim smSale = SaleWithTwoLines()
        Dim lngSaleID = smSale.Sale.fldSaleID
        ' B (index 2) as an add-on of A (index 1).
        smSale.DsSale.dtSaleLines(1).ParentIndex = smSale.DsSale.dtSaleLines(0).Index
        smSale.SaveSale(True)
        Using frmSale As New frmSaleSalesScreenMenu With {.SaleID = lngSaleID}
            frmSale.Show()
            ' Another A inserted at the top: A moves to 2 and its add-on to 3.
            Dim pProduct = Cache.GetProductByCode("A")
            ' The private AddProduct is called with Integer? 1 as its second argument, which puts
            ' the new A at the top so the existing lines move down.
            GetType(frmSaleSalesScreenMenu).GetMethod("AddProduct", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frmSale,
                {pProduct, CType(1, Integer?), Nothing, 1, 0D, pProduct.PricePerUnitExTax, False, False, False, False, False, False, Nothing})
        End Using
        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()
            ' The add-on, now at 3, must point at A's new position 2 and not at its old position
            ' 1.
            Assert.Equal(2, DbPcsSaleProduct.LoadByID(lngSaleID, 3, scConnection).ParentSaleProductID)
        End Using
    End Sub

    ''' <summary>Presses Cashier on the screen and picks the operator in the list; returns the sale total the list shows for them.</summary>
    Private Shared Function PickCashier(frmSale As frmSaleSalesScreen, intOperatorCode As Integer) As Decimal?
        ' decShown is filled in by the timer. It stays Nothing if the cashier popup never appears.
        Dim decShown As Decimal?
        Using tmPick As New Timer With {.Interval = 100}
            AddHandler tmPick.Tick, Sub()
                                        Dim frmPopup = Application.OpenForms.OfType(Of frmPopupHotCashier).SingleOrDefault()
                                        If frmPopup Is Nothing Then Exit Sub
                                        tmPick.Stop()
                                        ' The button is matched by operator code. Its SaleTotal is
                                        ' read before the click, because the click may close the
                                        ' popup.
                                        Dim btnCashier = frmPopup.flpOperators.Controls.OfType(Of ucHotCashierButton).Single(Function(b) b.OperatorCode = intOperatorCode)
                                        decShown = btnCashier.SaleTotal
                                        TillDatabase.Click(btnCashier)
                                    End Sub
            tmPick.Start()
            ' Pressing Cashier blocks in the popup's modal loop, and the timer makes the pick
            ' meanwhile.
            frmSale.pbpButtons.Controls(0).Controls.OfType(Of Button).Single(Function(b) b.Text = "Cashier").PerformClick()
        End Using
        Return decShown
    End Function

    <Fact>
    Public Sub HotCashierOnOneTillKeepsTheLeavingCashiersSaleForTheirReturn()
        ' The terminal name and operator 1 are set globally before the screen is built.
        Settings = New clsSettings With {.TerminalName = "TILL1"}
        g_intOperatorCode = 1
        g_blnOperatorExpiryEnabled = False ' an earlier test's zero timeout would log the screen off
        SaleWithTwoLines() ' for its till database and products
        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()
            ' Each operator gets a hot cashier entry sorted by its own code, so both appear in the
            ' popup.
            For intCode As Short = 1 To 2
                Call New DbPcsOperator With {.fldOperatorCode = intCode, .fldOperatorName = "Op" & intCode, .fldOperatorPassword = "1", .fldOperatorActive = True, .OperatorTimeout = TimeSpan.FromMinutes(15)}.Save(scConnection)
                Call New DbPcsPosHotCashier With {.OperatorCode = intCode, .HotCashierSortOrder = intCode}.Save(scConnection)
            Next
        End Using
        ' A listener on port 0 is given a free port by the system. The port is read and the
        ' listener stopped, so the sync host can bind that port.
        Dim tlProbe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        tlProbe.Start()
        Config.SyncServer = "127.0.0.1"
        Config.SyncPort = CType(tlProbe.LocalEndpoint, Net.IPEndPoint).Port
        tlProbe.Stop()
        Using pshHost As New Valtatia.PosSync.Server.PosSyncHost(Config.SyncPort)
            Try
                ' The sync connection is opened against the server and port just put into Config.
                PosSync.UpdateConnection()
                g_objDisplayManager.Initialize()
                Dim frmSale As New frmSaleSalesScreen
                g_objDisplayManager.ShowPrimaryForm(frmSale)
                ' Operator 1 rings up A and B on the screen's sale, as its scan does.
                Dim smSale = DirectCast(TillDatabase.ScreenSaleManager.GetValue(frmSale), SaleManager)
                smSale.CreateSale()
                For Each strCode In {"A", "B"}
                    Dim pProduct = Cache.GetProductByCode(strCode)
                    smSale.AddProduct(pProduct, Nothing, Nothing, Nothing, 1, 0D, pProduct.PricePerUnitExTax, False)
                Next
                smSale.UpdateSaleTotal()
                Dim lngSaleID = smSale.Sale.fldSaleID

                ' Switching to operator 2 must unload operator 1's sale from the screen without
                ' losing it.
                PickCashier(frmSale, 2)
                Assert.Null(smSale.Sale)
                ' Back on operator 1, the popup must show their 22.00 total, and picking them must
                ' reload the same sale with both lines.
                Assert.Equal(22D, PickCashier(frmSale, 1).Value)
                Assert.Equal(lngSaleID, smSale.Sale.fldSaleID)
                Assert.Equal(2, smSale.DsSale.dtSaleLines.Count)
            Finally
                ' The display manager and the sync connection are global, so they are torn down
                ' even when an assertion fails.
                g_objDisplayManager.Dispose()
                PosSync.Close()
            End Try
        End Using
    End Sub

    ''' <summary>Clicks the table switcher as the mouse does, at a point of its client area.</summary>
    Private Class ClickedTableSwitcher
        Inherits RestaurantTableSwitcher
        Public Sub ClickAt(intX As Integer, intY As Integer)
            ' OnMouseClick is protected, so this subclass exposes it to simulate a left click at a
            ' client point.
            OnMouseClick(New MouseEventArgs(MouseButtons.Left, 1, intX, intY, 0))
        End Sub
    End Class

    <Fact>
    Public Sub TableSwitcherScrolledDownSelectsTheTableUnderTheClick()
        Using frmHost As New Form With {.ClientSize = New Drawing.Size(120, 100)}
            Dim rtsSwitcher As New ClickedTableSwitcher With {.Dock = DockStyle.Fill, .HideTablesWithoutSale = False}
            For intTable = 1 To 10
                rtsSwitcher.Tables.Add(New RestaurantTable(New DbPcsPosTable With {.Name = "T" & intTable}))
            Next
            frmHost.Controls.Add(rtsSwitcher)
            frmHost.Show()
            ' The switcher is scrolled down by 100 pixels before the click.
            rtsSwitcher.AutoScrollPosition = New Drawing.Point(0, 100)
            ' 25-pixel buttons: 100 scrolled plus 10 down the view is the fifth table.
            rtsSwitcher.ClickAt(10, 10)
            Assert.Equal("T5", rtsSwitcher.SelectedTable.Name)
        End Using
    End Sub

    <Fact>
    Public Sub Gs1LabelGivesItsLotNumberAsScanned()
        ' A GTIN and an ordinary lot number under AI 23 with indicator 0.
        Dim eLabel As New clsEAN128("0109300000000065" & "230CT173556")
        Assert.True(eLabel.HasLotNumber0)
        Assert.Equal("CT173556", eLabel.ValueLotNumber0)
    End Sub

    <Fact>
    Public Sub SimulatorOffersTheGs1ScanForADigitCodeOnly()
        Using frmSim As New frmSimulator With {.ScannerOpen = True}
            frmSim.Show()
            ' Twelve digits enable the scan button.
            frmSim.txtScannerEan128Code.Text = "930000000001"
            Assert.True(frmSim.butScannerEan128Scan.Enabled)
            ' A letter in the code would make the check digit throw on Scan.
            frmSim.txtScannerEan128Code.Text = "93000000000A"
            Assert.False(frmSim.butScannerEan128Scan.Enabled)
        End Using
    End Sub

End Class

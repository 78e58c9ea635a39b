Imports System.Data.SqlClient
Imports GalneVan

''' <summary>
''' The sale rules (pricing, specials, price breaks, kits and the sale's lines and totals) through
''' the program's own classes, on a till database whose products are written by the data layer
''' and read back by the Cache as the till loads it. The tax rate is the program's default, 10%.
''' </summary>
Public Class SaleRulesTests

#Region "A till with products"

    ''' <summary>
    ''' Each test gets a fresh till database and loads the program's config from it; Settings is
    ''' only created when none is set, so settings left by an earlier test are kept.
    ''' </summary>
    Private Shared Function OpenTill() As String
        Dim strConnection = TillDatabase.Create()
        Config.LoadConfig(strConnection)
        If Settings Is Nothing Then Settings = New clsSettings
        Return strConnection
    End Function

    Private Shared Sub SaveProduct(scConnection As SqlConnection, strCode As String, strBarcode As String, decPriceExTax As Decimal,
                                   Optional blnTaxable As Boolean = True, Optional blnWeightBased As Boolean = False, Optional lngCategoryID As Long? = Nothing)
        ' The barcode goes through CLng, so it must be all digits and fit a Long; the price is ex
        ' tax, and the description is built from the code.
        Dim dbp As New DbPcsProduct With {.fldProductCode = strCode, .fldProductEANBarcode = CLng(strBarcode), .fldProductDescription = "Product " & strCode,
            .fldProductPrice = decPriceExTax, .fldProductTax = blnTaxable, .fldProductWeightBase = blnWeightBased, .fldProductFixWeight = 0D,
            .fldProductActive = True, .fldProductCategoryID = lngCategoryID, .fldProductValue = 0D, .fldProductGeneralStatement = ""}
        dbp.Save(scConnection)
    End Sub

    ''' <summary>A sale of this shift on a SaleManager as the sale screen makes it, without its controls.</summary>
    Private Shared Function NewSale() As SaleManager
        ' Both constructor arguments are Nothing, and CreateSale must run before lines are added.
        Dim smSale As New SaleManager(Nothing, Nothing)
        smSale.CreateSale()
        Return smSale
    End Function

    ''' <summary>Adds one scanned item as the scanner path does: the product's ex-tax price for a quantity of one.</summary>
    Private Shared Function Scan(smSale As SaleManager, strCode As String) As dsSaleEntry.dtSaleLinesRow
        Dim pProduct As Product = Cache.GetProductByCode(strCode)
        ' Quantity one, the product's fixed weight and its ex-tax unit price; the returned row is
        ' what later tests edit or remove.
        Return smSale.AddProduct(pProduct, Nothing, Nothing, Nothing, 1, pProduct.FixWeight, pProduct.PricePerUnitExTax, False)
    End Function

    ''' <summary>What the sale screen does after every change: price breaks, line totals, sale total, save.</summary>
    Private Shared Function Recalculate(smSale As SaleManager) As Decimal
        ' Price breaks go first so that the line totals computed next, and the sale total summed
        ' from them, use the break prices; SaveSale(True) then writes the sale so tests can read
        ' it back from the database.
        smSale.UpdatePriceBreaks()
        smSale.UpdateSaleRowTotals()
        Dim decTotal = smSale.UpdateSaleTotal()
        smSale.SaveSale(True)
        Return decTotal
    End Function

#End Region

#Region "Pricing"

    <Fact>
    Public Sub TaxIsAddedToTaxableLinesOnly()
        ' Three at 10.00 ex tax is 30.00, and 10% tax on a taxable line adds 3.00 for 33.00; the
        ' same call with taxable False leaves 30.00 and no tax.
        Dim pTaxed = Pricing.FromUnitPrice(3, 0D, False, True, 10D, False)
        Assert.Equal(33D, pTaxed.PricePerLineIncTax)
        Assert.Equal(3D, pTaxed.TaxPerLine)

        Dim pUntaxed = Pricing.FromUnitPrice(3, 0D, False, False, 10D, False)
        Assert.Equal(30D, pUntaxed.PricePerLineIncTax)
        Assert.Equal(0D, pUntaxed.TaxPerLine)
    End Sub

    <Fact>
    Public Sub WeighedLineIsPricedByItsWeightAndKeepsItsRateWhenReweighed()
        ' A weighed line of 0.4 kg at 12.99 a kilo inc tax: the item price stays 5.196 unrounded,
        ' while the line is rounded to 5.20.
        Dim p = Pricing.FromUnitPrice(1, 0.4D, True, True, 12.99D, True)
        Assert.Equal(5.2D, p.PricePerLineIncTax)
        Assert.Equal(12.99D * 0.4D, p.PricePerItemIncTax)

        ' Reweighing to 1 kg reprices from the kept kilo rate, giving 12.99 rather than scaling
        ' the old 5.20.
        p.Weight = 1D
        Assert.Equal(12.99D, p.PricePerLineIncTax)
    End Sub

    <Fact>
    Public Sub LineTotalIsRoundedToWholeCentsAndSpreadOverTheQuantity()
        ' A line total of 10.005 is rounded to 10.01, and the per-item price is 10.01 / 3 without
        ' rounding.
        Dim p = Pricing.FromLineTotal(3, 0D, False, True, 10.005D, True)
        Assert.Equal(10.01D, p.PricePerLineIncTax)
        Assert.Equal(10.01D / 3, p.PricePerItemIncTax)

        ' A new quantity keeps the unit price, not the line total.
        p.Quantity = 6
        ' Doubling the quantity multiplies the kept item price, 10.01 / 3 × 6, which gives 20.02.
        Assert.Equal(20.02D, p.PricePerLineIncTax)
    End Sub

    <Fact>
    Public Sub RefundLineIsNegative()
        ' A quantity of -2 at 5.00 ex tax gives -10.00 plus -1.00 tax, so the line is -11.00; tax
        ' keeps the sign of the quantity.
        Dim p = Pricing.FromItemPrice(-2, 0D, False, True, 5D, False)
        Assert.Equal(-11D, p.PricePerLineIncTax)
        Assert.Equal(-1D, p.TaxPerLine)
    End Sub

#End Region

#Region "Specials"

    <Fact>
    Public Sub CheapestLiveSpecialIsTheOneApplied()
        Using scConnection As New SqlConnection(OpenTill())
            scConnection.Open()
            SaveProduct(scConnection, "S1", "9300000000011", 10D)
            ' Four enabled specials: 9.00 with no dates, 8.00 from yesterday to tomorrow, 5.00
            ' that ended yesterday and 4.00 that starts tomorrow; the expired 5.00 and the future
            ' 4.00 are cheaper, yet only 9.00 and 8.00 are live, so 8.00 wins.
            For Each oSpecial In {New With {.Price = 9D, .Start = CType(Nothing, Date?), .End = CType(Nothing, Date?)},
                                  New With {.Price = 8D, .Start = CType(Date.Now.AddDays(-1), Date?), .End = CType(Date.Now.AddDays(1), Date?)},
                                  New With {.Price = 5D, .Start = CType(Date.Now.AddDays(-10), Date?), .End = CType(Date.Now.AddDays(-1), Date?)},
                                  New With {.Price = 4D, .Start = CType(Date.Now.AddDays(1), Date?), .End = CType(Nothing, Date?)}}
                Call New DbPcsPosOnSpecial With {.ProductCode = "S1", .PriceIncTax = oSpecial.Price, .DateStart = oSpecial.Start, .DateEnd = oSpecial.End, .Enabled = True}.Save(scConnection)
            Next
        End Using
        ' The rows were written straight to the database, so the cache is reloaded before it is
        ' asked.
        Cache.Refresh()

        Assert.Equal(8D, Cache.SpecialsByCode("S1").PriceIncTax)
    End Sub

#End Region

#Region "Price breaks"

    ''' <summary>Products A and B in category 1 at 4.00 inc tax, C outside it, and a break on the category: 3 or more at 3.00 each.</summary>
    Private Shared Sub OpenTillWithPriceBreak()
        Using scConnection As New SqlConnection(OpenTill())
            scConnection.Open()
            ' 4.00 / 1.1 ex tax makes each product 4.00 inc tax at the 10% rate; A and B are in
            ' category 1 with the break, and C is in category 2.
            SaveProduct(scConnection, "A", "9300000000028", 4D / 1.1D, lngCategoryID:=1)
            SaveProduct(scConnection, "B", "9300000000035", 4D / 1.1D, lngCategoryID:=1)
            SaveProduct(scConnection, "C", "9300000000042", 4D / 1.1D, lngCategoryID:=2)
            Dim dbpb As New DbPcsPosPriceBreak With {.PriceBreakID = Guid.NewGuid, .Name = "3 for 9", .CategoryID = 1, .AvailableDays = "1234567", .Active = True}
            dbpb.Save(scConnection)
            Call New DbPcsPosPriceBreakQuantity With {.PriceBreakQuantityID = Guid.NewGuid, .PriceBreakID = dbpb.PriceBreakID, .BreakQuantity = 3D, .PriceEachIncGst = 3D, .Active = True}.Save(scConnection)
        End Using
        Cache.Refresh()
    End Sub

    <Fact>
    Public Sub PriceBreakPricesEveryMatchingLineOnceTheTierIsReached()
        ' A, C, B puts two category-1 lines in the sale, below the tier of three, so all three
        ' lines are at 4.00 for 12.00.
        OpenTillWithPriceBreak()
        Dim smSale = NewSale()
        Scan(smSale, "A")
        Scan(smSale, "C")
        Scan(smSale, "B")
        Assert.Equal(12D, Recalculate(smSale))

        ' A third category-1 line reaches the tier: A, B and A at 3.00 each make 9.00, and C adds
        ' 4.00 for 13.00.
        Scan(smSale, "A")
        Assert.Equal(13D, Recalculate(smSale))
    End Sub

#End Region

#Region "Kits"

    <Fact>
    Public Sub KitIsFoundForEachCompleteSetAtListPrice()
        Using scConnection As New SqlConnection(OpenTill())
            scConnection.Open()
            ' The kit product K is priced at zero; kit K, with cost 6.00, needs one A and one B.
            SaveProduct(scConnection, "K", "9300000000059", 0D)
            SaveProduct(scConnection, "A", "9300000000028", 4D)
            SaveProduct(scConnection, "B", "9300000000035", 3D)
            SaveKit(scConnection, "K", 6D, "A", "B")
        End Using
        Cache.Refresh()

        ' Scanning A, B, A, B, A gives two complete A+B sets and leaves one A over, so the kit
        ' quantities sum to 2.
        Dim smSale = NewSale()
        Scan(smSale, "A")
        Scan(smSale, "B")
        Scan(smSale, "A")
        Dim drB = Scan(smSale, "B")
        Scan(smSale, "A")
        Dim lstKits = New PosKitProcessor().PerformSearch(smSale.DsSale.dtSaleLines)
        Assert.Equal(2D, lstKits.Sum(Function(i) i.KitQuantity))

        ' A marked-down line is not kitted.
        smSale.SaleDisplayUpdateLine(drB.Index, drB.ProductCode, drB.Barcode, drB.Description, False, True, 1, 0D, 2D, 0.2D, drB.OrigPricePerItem, drB.OrigTaxPerItem, 2.2D, False, True, False, Nothing, Nothing, 2.2D, 0.2D, Nothing, False)
        ' Once the second B is marked down to 2.00 ex tax, only one unmarked B remains, so the
        ' search finds a single kit of quantity one.
        Assert.Equal(1D, New PosKitProcessor().PerformSearch(smSale.DsSale.dtSaleLines).Single.KitQuantity)
    End Sub

    ''' <summary>
    ''' Writes the kit header with its cost, then one active item of quantity one for each code
    ''' given; with no codes the kit has no items.
    ''' </summary>
    Private Shared Sub SaveKit(scConnection As SqlConnection, strKitCode As String, decCost As Decimal, ParamArray arrItemCodes As String())
        Dim dbk As New DbPcsPosKit With {.PosKitID = Guid.NewGuid, .ProductCode = strKitCode, .PosKitDescription = "Kit " & strKitCode, .PosKitAltDescription = "", .PosKitCost = decCost, .PosKitIsActive = True, .PosKitCreated = Date.Now, .PosKitModified = Date.Now}
        dbk.Save(scConnection)
        For Each strCode In arrItemCodes
            Call New DbPcsPosKitItem With {.PosKitItemID = Guid.NewGuid, .PosKitID = dbk.PosKitID, .ProductCode = strCode, .PosKitItemQty = 1D, .PosKitItemIsActive = True, .PosKitItemCreated = Date.Now, .PosKitItemModified = Date.Now}.Save(scConnection)
        Next
    End Sub

    <Fact>
    Public Sub KitThatSavesMostTakesTheSharedLine()
        Using scConnection As New SqlConnection(OpenTill())
            scConnection.Open()
            ' A+B and A+C both list at 7.00 ex tax, but K1 costs 6.50 and K2 costs 5.00, so K2
            ' saves more; with a single A in the sale, only one of the two kits can take it.
            SaveProduct(scConnection, "K1", "9300000000080", 0D)
            SaveProduct(scConnection, "K2", "9300000000097", 0D)
            SaveProduct(scConnection, "A", "9300000000028", 4D)
            SaveProduct(scConnection, "B", "9300000000035", 3D)
            SaveProduct(scConnection, "C", "9300000000042", 3D)
            SaveKit(scConnection, "K1", 6.5D, "A", "B")
            SaveKit(scConnection, "K2", 5D, "A", "C")
        End Using
        Cache.Refresh()

        Dim smSale = NewSale()
        Scan(smSale, "A")
        Scan(smSale, "B")
        Scan(smSale, "C")
        Assert.Equal("K2", New PosKitProcessor().PerformSearch(smSale.DsSale.dtSaleLines).Single.PosKit.KitProductCode)
    End Sub

    <Fact>
    Public Sub KitWithNoItemsDoesNotHoldUpTheSale()
        Using scConnection As New SqlConnection(OpenTill())
            scConnection.Open()
            SaveProduct(scConnection, "K", "9300000000059", 0D)
            SaveProduct(scConnection, "A", "9300000000028", 4D)
            SaveKit(scConnection, "K", 6D)
        End Using
        Cache.Refresh()

        Dim smSale = NewSale()
        Scan(smSale, "A")
        ' The search runs on a task with a ten-second limit, so a search that never ends fails the
        ' test instead of hanging the run; a kit with no items must yield no kits.
        Dim tSearch = Task.Run(Function() New PosKitProcessor().PerformSearch(smSale.DsSale.dtSaleLines))
        Assert.True(tSearch.Wait(TimeSpan.FromSeconds(10)), "The kit search never ended.")
        Assert.Empty(tSearch.Result)
    End Sub

#End Region

#Region "The sale's lines and totals"

    Private Shared Function OpenTillWithShelf() As SaleManager
        Using scConnection As New SqlConnection(OpenTill())
            scConnection.Open()
            ' A is taxable at 10.00 ex tax, M is weighed at 20.00 a kilo, and N is untaxed at
            ' 5.00.
            SaveProduct(scConnection, "A", "9300000000028", 10D)
            SaveProduct(scConnection, "M", "9300000000066", 20D, blnWeightBased:=True)
            SaveProduct(scConnection, "N", "9300000000073", 5D, blnTaxable:=False)
        End Using
        Cache.Refresh()
        Return NewSale()
    End Function

    <Fact>
    Public Sub LinesAreTotalledIntoTheSaleAndStored()
        Dim smSale = OpenTillWithShelf()
        Scan(smSale, "A")
        Scan(smSale, "N")
        ' A weighed item as the scale path adds it: the price of the whole weight, inc tax.
        Dim pM = Cache.GetProductByCode("M")
        ' 0.5 kg of M at 20.00 a kilo is 10.00 ex tax, or 11.00 inc tax, so the sale is A 11.00 +
        ' N 5.00 + M 11.00 = 27.00, with tax of 1.00 + 0 + 1.00 = 2.00.
        smSale.AddProduct(pM, Nothing, Nothing, Nothing, 1, 0.5D, 11D, True, True)

        Assert.Equal(27D, Recalculate(smSale))
        Assert.Equal(2D, CDec(smSale.Sale.fldSaleTaxTotal))

        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()
            Dim lstStored = DbPcsSaleProduct.LoadBySaleID(smSale.Sale.fldSaleID, scConnection)
            ' Ordered by ID, the stored lines keep the scan order, and each line's price plus tax
            ' matches its inc-tax line total.
            Assert.Equal({11D, 5D, 11D}, lstStored.OrderBy(Function(i) i.fldSaleProductID).Select(Function(i) i.fldSaleProductPrice + i.fldSaleProductTax))
            Assert.Equal(27D, CDec(DbPcsSale.LoadByID(smSale.Sale.fldSaleID, scConnection).fldSaleGrandTotalEx))
        End Using
    End Sub

    <Fact>
    Public Sub QuantityChangeKeepsTheItemPrice()
        Dim smSale = OpenTillWithShelf()
        Dim dr = Scan(smSale, "A")
        ' The Pricing is rebuilt from the line and keeps its ex-tax item price of 10.00; at
        ' quantity three that gives 30.00 + 3.00 tax = 33.00, with no markdown because the item
        ' price never changed.
        Dim p As New Pricing(dr.Quantity, dr.Weight, dr.WeightBased, dr.Taxable)
        p.PricePerItemExTax = dr.PricePerItem
        p.Quantity = 3
        smSale.SaleDisplayUpdateLine(dr.Index, dr.ProductCode, dr.Barcode, dr.Description, False, True, p.Quantity, 0D, p.PricePerItemExTax, p.TaxPerItem, dr.OrigPricePerItem, dr.OrigTaxPerItem, p.PricePerUnitIncTax, False, False, False, Nothing, Nothing, p.PricePerUnitIncTax, p.TaxPerItem, Nothing, False)
        Assert.Equal(33D, Recalculate(smSale))
        Assert.Equal(0D, CDec(smSale.Sale.fldSaleMarkDown))
    End Sub

    <Fact>
    Public Sub MarkdownIsTheLineAtItsOriginalPriceLessAsCharged()
        Dim smSale = OpenTillWithShelf()
        Dim dr = Scan(smSale, "A")
        ' The sale screen's markdown: a new line total, inc tax, for the whole line.
        Dim p As New Pricing(dr.Quantity, dr.Weight, dr.WeightBased, dr.Taxable)
        ' The line total drops from 11.00 to 7.70 inc tax, so the recorded markdown is 11.00 −
        ' 7.70 = 3.30.
        p.PricePerLineIncTax = dr.GrandTotal - 3.3D
        smSale.SaleDisplayUpdateLine(dr.Index, dr.ProductCode, dr.Barcode, dr.Description, False, True, p.Quantity, 0D, p.PricePerItemExTax, p.TaxPerItem, dr.OrigPricePerItem, dr.OrigTaxPerItem, p.PricePerUnitIncTax, False, True, False, Nothing, Nothing, p.PricePerUnitIncTax, p.TaxPerUnit, Nothing, False)
        Assert.Equal(7.7D, Recalculate(smSale))
        Assert.Equal(3.3D, CDec(smSale.Sale.fldSaleMarkDown))
    End Sub

    <Fact>
    Public Sub MarkdownPerItemOrPerKiloAcceptedAsShownKeepsTheLinePrice()
        ' 3 items at 10.00 a line show 3.33 each; 0.375 kg at 5.00 shows 13.33 a kilo.
        For Each frmMarkdown In {New frmPopupMarkdownMultiMode With {.OriginalPricePerLineIncTax = 10D, .Quantity = 3D},
                                 New frmPopupMarkdownMultiMode With {.OriginalPricePerLineIncTax = 5D, .Weight = 0.375D, .WeightBased = True}}
            ' Accepted unchanged in item-price mode, the rounded per-item or per-kilo figure on
            ' show must not alter the line total. Keyed at 3.00, three items cost 9.00, and 0.375
            ' kg costs 1.125, which is rounded to 1.13.
            Using frmMarkdown
                frmMarkdown.Show()
                frmMarkdown.rbItemPrice.Checked = True
                frmMarkdown.butAccept.PerformClick()
                Assert.Equal(frmMarkdown.OriginalPricePerLineIncTax, frmMarkdown.PricePerLineIncTax)
                ' A price keyed in is charged as keyed, the line rounded to the cent.
                frmMarkdown.txtAmount.Text = "3.00"
                frmMarkdown.butAccept.PerformClick()
                Assert.Equal(If(frmMarkdown.WeightBased, 1.13D, 9D), frmMarkdown.PricePerLineIncTax)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub SaleDiscountTakesItsRateOffTheDiscountableLines()
        Dim smSale = OpenTillWithShelf()
        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()
            ' A 10% discount type, stored as 0.1; A at 11.00 plus N at 5.00 is 16.00, so 1.60
            ' comes off and 14.40 is left.
            Call New DbPcsDiscountType With {.fldDiscountTypeDescription = "Staff", .fldDiscountTypeActive = True, .fldDiscountTypePercentage = 0.1D}.Save(scConnection)
        End Using
        Cache.Refresh()
        Scan(smSale, "A")
        Scan(smSale, "N")
        smSale.Sale.fldDiscountTypeID = Cache.DiscountTypes.Single.fldDiscountTypeID
        Assert.Equal(14.4D, Recalculate(smSale))
        Assert.Equal(1.6D, CDec(smSale.Sale.fldSaleDiscount))
    End Sub

    <Fact>
    Public Sub RemovedLineLeavesTheStoredSale()
        Dim smSale = OpenTillWithShelf()
        Dim dr = Scan(smSale, "A")
        Scan(smSale, "N")
        Recalculate(smSale)
        ' The sale was saved with both lines first, so this checks that removing the line also
        ' deletes its stored row once the sale is saved again, leaving only N at 5.00.
        smSale.RemoveRow(dr, True)
        Assert.Equal(5D, Recalculate(smSale))
        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()
            Assert.Equal("N", DbPcsSaleProduct.LoadBySaleID(smSale.Sale.fldSaleID, scConnection).Single.ProductPLU)
        End Using
    End Sub

    <Fact>
    Public Sub SuspendedSaleComesBackWithItsLines()
        Dim smSale = OpenTillWithShelf()
        Scan(smSale, "A")
        Scan(smSale, "N")
        Recalculate(smSale)

        ' Resuming: a new sale screen's SaleManager given the stored header fills its lines from the database.
        Dim smResumed As New SaleManager(Nothing, Nothing)
        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()
            ' Only the header is loaded here; PopulateSale then fills the lines from the database
            ' in their stored order, and UpdateSaleTotal sums them to 11.00 + 5.00 = 16.00 without
            ' a save.
            smResumed.Sale = DbPcsSale.LoadByID(smSale.Sale.fldSaleID, scConnection)
        End Using
        smResumed.PopulateSale()
        Assert.Equal({"A", "N"}, smResumed.DsSale.dtSaleLines.Select(Function(dr) dr.ProductCode))
        Assert.Equal({11D, 5D}, smResumed.DsSale.dtSaleLines.Select(Function(dr) dr.GrandTotal))
        Assert.Equal(16D, smResumed.UpdateSaleTotal())
    End Sub

#End Region

End Class

Imports System.Data.SqlClient
Imports GalneVan
Imports Valtatia.POS.ReceiptEntities
Imports Valtatia.POS.ReceiptRendering

''' <summary>
''' Tender, change, receipts and shift totals through the classes that the tender screen, the sale
''' screen's DoTender and the end of shift use, on a till database built by the upgrade.
''' </summary>
Public Class TenderTests
    Private m_lngCashID As Long
    Private m_lngEftposID As Long
    Private m_lngShiftID As Long

    ''' <summary>A fresh till: the payment types, an operator's shift with a $100 float.</summary>
    Private Function OpenTill() As SqlConnection
        ' CreateSale, ReceivePayment, SavePaymentInfo and CompleteSale are called without a
        ' connection, so the terminal, the operator and the connection string must be in the
        ' module globals before any of them runs.
        TillDatabase.Create()
        modGlobals.Settings = New clsSettings With {.TerminalName = "TILL1"}
        modGlobals.g_intOperatorCode = 1
        Dim scConnection As New SqlConnection(g_strConnectionString)
        scConnection.Open()
        ' Exactly two payment types are saved. The zero-dollar test counts on that when it expects
        ' two SalesPayments rows.
        Dim ptCash As New DbPcsPayment With {.fldPaymentDescription = "Cash", .fldPaymentActive = True, .fldPaymentProcess = "CASH", .fldPaymentIncludeInTakings = True}
        Dim ptEftpos As New DbPcsPayment With {.fldPaymentDescription = "EFTPOS", .fldPaymentActive = True, .fldPaymentProcess = "EFT", .fldPaymentIncludeInTakings = True}
        ptCash.Save(scConnection)
        ptEftpos.Save(scConnection)
        ' The ids are read only after Save, which fills fldPaymentID on each object.
        m_lngCashID = ptCash.fldPaymentID
        m_lngEftposID = ptEftpos.fldPaymentID
        ' Every sale, safe drop and cash adjustment in these tests hangs off this shift. Its $100
        ' float is the cash starting point that EndShift counts against.
        m_lngShiftID = BusinessLogic.StartShift(100D, scConnection)
        Return scConnection
    End Function

    ''' <summary>A sale of one line at the given price (tax free), as the sale screen saves it before the tender.</summary>
    Private Function NewSale(scConnection As SqlConnection, decTotal As Decimal) As Long
        ' The line has no tax, so its price also serves as the header's ex-tax grand total, which
        ' is set after the line is saved.
        Dim lngSaleID = BusinessLogic.CreateSale(m_lngShiftID, 0, 0, 0, String.Empty)
        Dim spLine As New DbPcsSaleProduct With {.fldSaleID = lngSaleID, .fldSaleProductID = 1, .fldSaleProductCode = "9300000000017", .fldSaleProductDescription = "Rump steak",
            .fldSaleProductQuantity = 1, .fldSaleProductPrice = decTotal, .fldSaleProductPricePerUnit = decTotal, .fldSaleProductPriceOrg = decTotal, .fldSaleProductTax = 0, .Taxable = False, .fldSaleProductWeightBased = False}
        spLine.Save(scConnection)
        ' The header is reloaded after the line is saved and then saved again with the total.
        Dim slSale = DbPcsSale.LoadByID(lngSaleID, scConnection)
        slSale.fldSaleGrandTotalEx = decTotal
        slSale.Save(scConnection)
        Return lngSaleID
    End Function

    Private Shared Function Scalar(scConnection As SqlConnection, strSql As String, lngSaleID As Long) As Object
        Using scCommand As New SqlCommand(strSql, scConnection)
            scCommand.Parameters.AddWithValue("@id", lngSaleID)
            Return scCommand.ExecuteScalar()
        End Using
    End Function

    <Fact>
    Public Sub CashTenderRecordsTheSaleNetOfChangeAndTheCashHandedOver()
        Using scConnection = OpenTill()
            Dim lngSaleID = NewSale(scConnection, 17.48D)
            ' The tender screen: $20.00 cash on $17.48 leaves owing at -2.52, and the cash row is
            ' written net of it; GetPaymentList then hands the cell's $20.00 to DoTender.
            clsBusinessLogic.ReceivePayment(lngSaleID, m_lngCashID, True, 20D + (17.48D - 20D), 0D)
            ' The amount passed to ReceivePayment works out to 20 + (-2.52) = 17.48, the sale net
            ' of change. SavePaymentInfo is given the full 20 that was handed over.
            BusinessLogic.SavePaymentInfo(lngSaleID, New Dictionary(Of Long, Decimal) From {{m_lngCashID, 20D}})
            BusinessLogic.CompleteSale(lngSaleID)

            ' Single requires exactly one transaction row, the cash one.
            Dim pptCash = DbPcsPosPaymentsTransaction.LoadBySaleID(lngSaleID, scConnection).Single()
            Assert.Equal(17.48D, pptCash.TransactionAmount)
            ' Cash is also stored rounded to five cents, so 17.48 becomes 17.50.
            Assert.Equal(17.5D, pptCash.TransactionAmountRounded.Value)
            Dim slSale = DbPcsSale.LoadByID(lngSaleID, scConnection)
            Assert.True(slSale.fldSaleComplete.Value)
            Assert.Equal(20D, slSale.fldSaleMoneyReceived)
            Dim dicPaid = DbPcsSalePayment.LoadAllBySaleID(lngSaleID, scConnection).ToDictionary(Function(sp) sp.fldPaymentID, Function(sp) sp.fldPaymentAmount)
            Assert.Equal(20D, dicPaid(m_lngCashID))
            ' EFTPOS was never passed to SavePaymentInfo, yet a zero row for it is expected.
            ' Without that row the dictionary lookup would throw.
            Assert.Equal(0D, dicPaid(m_lngEftposID))
            ' The change handed back is the rounded difference.
            Assert.Equal(2.5D, modHelpers.RoundMoneyToFiveCents(slSale.fldSaleMoneyReceived - 17.48D))
        End Using
    End Sub

    <Fact>
    Public Sub SplitTenderRecordsEachPaymentTypeAndTheEftposReference()
        Using scConnection = OpenTill()
            Dim lngSaleID = NewSale(scConnection, 30D)
            ' The EFTPOS part is taken without cash rounding and carries a reference and an
            ' authorisation number. The fifth argument, cash out, is 0 here.
            clsBusinessLogic.ReceivePayment(lngSaleID, m_lngEftposID, False, 20D, 0D, "CUSTOMER COPY", "REF1", "AUTH1")
            clsBusinessLogic.ReceivePayment(lngSaleID, m_lngCashID, True, 10D, 0D)
            BusinessLogic.SavePaymentInfo(lngSaleID, New Dictionary(Of Long, Decimal) From {{m_lngCashID, 10D}, {m_lngEftposID, 20D}})
            BusinessLogic.CompleteSale(lngSaleID)

            ' The transactions sum to 20 + 10 = 30, the sale total.
            Assert.Equal(30D, DbPcsPosPaymentsTransaction.GetSaleTotal(lngSaleID, scConnection))
            Dim pptEftpos = DbPcsPosPaymentsTransaction.LoadBySaleID(lngSaleID, scConnection).Single(Function(p) p.TransactionPaymentID = m_lngEftposID)
            Assert.Equal("REF1", pptEftpos.TransactionRef)
            Assert.Equal("AUTH1", pptEftpos.TransactionAuthNo)
            ' SalesPayments is checked directly so that the two amounts given to SavePaymentInfo
            ' are seen to add up to the sale total.
            Assert.Equal(30D, CDec(Scalar(scConnection, "SELECT SUM([fldPaymentAmount]) FROM [SalesPayments] WHERE [fldSaleID] = @id", lngSaleID)))
            Assert.Equal(30D, DbPcsSale.LoadByID(lngSaleID, scConnection).fldSaleMoneyReceived)
        End Using
    End Sub

    <Fact>
    Public Sub ZeroDollarSaleCompletesWithEveryPaymentTypeAtZero()
        Using scConnection = OpenTill()
            Dim lngSaleID = NewSale(scConnection, 0D)
            ' DoTender's zero path: every payment type (inactive ones too) at 0, and no transactions.
            Dim dicPayments = DbPcsPayment.GetPaymentsDictionary(True, scConnection).ToDictionary(Function(kvp) kvp.Key, Function(kvp) 0D)
            BusinessLogic.SavePaymentInfo(lngSaleID, dicPayments)
            BusinessLogic.CompleteSale(lngSaleID)

            Assert.True(DbPcsSale.LoadByID(lngSaleID, scConnection).fldSaleComplete.Value)
            ' Two rows are expected, one for each payment type OpenTill saved, and both must be
            ' zero.
            Assert.Equal(2, CInt(Scalar(scConnection, "SELECT COUNT(*) FROM [SalesPayments] WHERE [fldSaleID] = @id AND [fldPaymentAmount] = 0", lngSaleID)))
            Assert.Empty(DbPcsPosPaymentsTransaction.LoadBySaleID(lngSaleID, scConnection))
        End Using
    End Sub

    <Fact>
    Public Sub EndOfShiftCountsTheTillAgainstFloatCashSalesDropsAndAdjustments()
        Using scConnection = OpenTill()
            SaveLayout(scConnection, "Shift Receipt")
            Dim lngCashSale = NewSale(scConnection, 17.48D)
            ' SavePaymentInfo is never called in this test, so the shift totals can only come from
            ' these ReceivePayment transactions.
            clsBusinessLogic.ReceivePayment(lngCashSale, m_lngCashID, True, 17.48D, 0D)
            BusinessLogic.CompleteSale(lngCashSale)
            Dim lngSplitSale = NewSale(scConnection, 30D)
            ' The fifth argument, 5, is the EFTPOS cash out. It leaves the till as cash, which is
            ' why it comes off the expected count.
            clsBusinessLogic.ReceivePayment(lngSplitSale, m_lngEftposID, False, 20D, 5D)
            clsBusinessLogic.ReceivePayment(lngSplitSale, m_lngCashID, True, 10D, 0D)
            BusinessLogic.CompleteSale(lngSplitSale)
            ' A $50 safe drop against this shift on TILL1. Call lets Save run on a new object that
            ' is never stored in a variable.
            Call New DbPcsPosSafeDrop With {.SafeDropDate = Now, .SafeDropShiftID = m_lngShiftID, .SafeDropUser = "op", .SafeDropTerminal = "TILL1", .SafeDropAmount = 50D}.Save(scConnection)
            ' A $2 cash adjustment, which the expected count also subtracts.
            Call New DbPcsPosCashAdjustment With {.SalesShiftID = m_lngShiftID, .OperatorCode = 1, .OperatorCodeAuth = 1, .PosCashAdjustmentTimestamp = Now, .PosCashAdjustmentAmount = 2D}.Save(scConnection, Nothing)

            ' Counted 70.00 against float 100 + cash 27.50 (rounded) - EFTPOS cash out 5 - drop 50 - adjustment 2 = 70.50.
            BusinessLogic.EndShift(m_lngShiftID, 70D, scConnection, Nothing)

            Assert.True(DbPcsSalesShift.LoadByID(m_lngShiftID, scConnection).fldSalesShiftClosed)
            Dim dicShift = DbPcsSalesShiftPayment.LoadBySalesShiftID(m_lngShiftID, scConnection).ToDictionary(Function(sp) sp.fldPaymentID)
            ' The shift's cash payment amount still holds the $100 float.
            Assert.Equal(100D, dicShift(m_lngCashID).fldSalesShiftPaymentAmount)
            Assert.Equal(70D, dicShift(m_lngCashID).fldSalesShiftCountedAmount.Value)
            ' The difference is counted minus expected: 70.00 - 70.50 = -0.50.
            Assert.Equal(-0.5D, dicShift(m_lngCashID).fldSalesShiftPaymentDiffrence)
            ' Collected cash is the rounded 17.50 plus the 10.00 from the split sale, which gives
            ' 27.50.
            Assert.Equal(27.5D, dicShift(m_lngCashID).fldSalesShiftPaymentCollected.Value)
            ' No EFTPOS count is passed to EndShift, yet its counted amount equals its 20 of
            ' takings, and so its difference is zero.
            Assert.Equal(20D, dicShift(m_lngEftposID).fldSalesShiftCountedAmount.Value)
            Assert.Equal(0D, dicShift(m_lngEftposID).fldSalesShiftPaymentDiffrence)
        End Using
    End Sub

    <Fact>
    Public Sub SaleReceiptListsTheLinesAndPaymentsOfACompletedSale()
        Using scConnection = OpenTill()
            SaveLayout(scConnection, "Sale Receipt")
            Dim lngSaleID = NewSale(scConnection, 17.48D)
            clsBusinessLogic.ReceivePayment(lngSaleID, m_lngCashID, True, 17.48D, 0D)
            BusinessLogic.SavePaymentInfo(lngSaleID, New Dictionary(Of Long, Decimal) From {{m_lngCashID, 20D}})
            BusinessLogic.CompleteSale(lngSaleID)

            ' As BusinessLogic.PrintReceipt builds it for the receipt printer.
            Dim srdData As New SaleReceiptData(scConnection, Sale.Load(lngSaleID, scConnection, Nothing), "Sale Receipt", False, 0)
            ' The REPRINT assertion expects the layout's Reprint parameter to read 'true'.
            Dim lstLines = ReceiptProcessor.Process(srdData, scConnection, "Sale Receipt", 40, 3, True)
            Assert.Contains("REPRINT", lstLines)
            ' The layout turns the item into quantity, description and a two-place total.
            Assert.Contains("1 Rump steak 17.48", lstLines)
            ' The payment line shows the 20 given to SavePaymentInfo, not the 17.48 transaction.
            Assert.Contains("Cash 20.00", lstLines)
            ' 20.00 - 17.48 = 2.52, which rounds to the five-cent 2.50.
            Assert.Contains("Change 2.50", lstLines)
            ' The lines are joined back into one string so the {BOLD} tag from SaveLayout can be
            ' parsed into a bold entity.
            Dim lstEntities = ReceiptPrinter.BreakDownTaggedString(String.Join(vbNewLine, lstLines))
            Assert.Contains(lstEntities, Function(re) TypeOf re Is ReceiptEntityBold)
        End Using
    End Sub

    <Fact>
    Public Sub ReceiptKeepsTheCurrencySignOfItsLayout()
        ' The stylesheet declares ISO-8859-1 and holds a pound sign, which must come through
        ' unchanged. This overload takes the layout object directly, so no database is needed.
        Dim prLayout As New DbPcsPosReceipt With {.ReceiptName = "Sale Receipt", .ReceiptXslt = "<?xml version=""1.0"" encoding=""ISO-8859-1""?>" &
            "<xsl:stylesheet version=""1.0"" xmlns:xsl=""http://www.w3.org/1999/XSL/Transform""><xsl:output method=""text""/><xsl:template match=""/"">Total £ 5.00</xsl:template></xsl:stylesheet>"}
        Dim lstLines = ReceiptProcessor.Process(New EmptyReceipt, prLayout, 40, 3, False)
        Assert.Equal("Total £ 5.00", lstLines(0))
    End Sub

    <Fact>
    Public Sub ReceiptCentresAFullWidthFieldAndPrintsAnAfternoonTimeOnTheTwelveHourClock()
        ' FixAlignText is asked to fit 'Thanks!', seven characters, into width 7, so centring adds
        ' no padding. FormatDate gets 14:30, which should print as 02:30 PM.
        Dim prLayout As New DbPcsPosReceipt With {.ReceiptName = "Sale Receipt", .ReceiptXslt = "<xsl:stylesheet version=""1.0"" xmlns:xsl=""http://www.w3.org/1999/XSL/Transform"" xmlns:ext=""urn:XsltTextExtensions"">" &
            "<xsl:output method=""text""/><xsl:template match=""/""><xsl:value-of select=""ext:FixAlignText('Thanks!', 7, 1)""/><xsl:text>&#13;</xsl:text><xsl:value-of select=""ext:FormatDate('2025-03-01T14:30:00')""/></xsl:template></xsl:stylesheet>"}
        Dim ciCulture = Threading.Thread.CurrentThread.CurrentCulture
        ' The culture is made invariant so the date text does not depend on the machine running
        ' the test. The Finally block restores it for the other tests on the thread.
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.InvariantCulture
        Try
            Dim lstLines = ReceiptProcessor.Process(New EmptyReceipt, prLayout, 40, 3, False)
            ' The carriage return in the stylesheet splits the output into these two lines.
            Assert.Equal({"Thanks!", "Saturday, 01/03/2025  02:30 PM"}, lstLines)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = ciCulture
        End Try
    End Sub

    <Fact>
    Public Sub ReceiptImageHoldsAFullLineARowAndDrawsInTheChosenFont()
        ' 97 characters at 576 dots in 12-dot cells: 48 a row, so three rows of 24 dots.
        Using bmpReceipt = ReceiptPrinterEmulator.ProcessStream(Text.Encoding.ASCII.GetBytes(New String("M"c, 97)), 576, ReceiptFont.Font12x24)
            ' A height of 3 × 24 = 72 shows the image has no rows beyond the text.
            Assert.Equal(72, bmpReceipt.Height)
        End Using
        ' One character in the 8 x 16 font stays inside its 8-dot cell.
        Using bmpReceipt = ReceiptPrinterEmulator.ProcessStream(Text.Encoding.ASCII.GetBytes("M"), 32, New ReceiptFont(FontSize.Small))
            ' Walks every pixel by flat index. The column is i Mod Width, the row is i \ Width,
            ' and a pixel counts as black when its red value is under 128.
            Dim lstBlack = Enumerable.Range(0, bmpReceipt.Width * bmpReceipt.Height).Where(Function(i) bmpReceipt.GetPixel(i Mod bmpReceipt.Width, i \ bmpReceipt.Width).R < 128).ToList()
            Assert.NotEmpty(lstBlack)
            ' Every black pixel must fall in columns 0 to 7, the first 8-dot cell.
            Assert.All(lstBlack, Sub(i) Assert.InRange(i Mod bmpReceipt.Width, 0, 7))
        End Using
    End Sub

    <Fact>
    Public Sub SaleCompleteReachesEveryListenerWhenOneFails()
        Dim decSeen As Decimal
        ' The failing listener is added first. The second listener can only record the total if
        ' OnSaleComplete carries on past the exception.
        Dim ehFails As ApplicationMessager.SaleCompleteEventHandler = Sub(lngSaleID, decTotal, decPaid, decCashOut, decChange) Throw New InvalidOperationException("display offline")
        Dim ehRecords As ApplicationMessager.SaleCompleteEventHandler = Sub(lngSaleID, decTotal, decPaid, decCashOut, decChange) decSeen = decTotal
        AddHandler ApplicationMessager.SaleComplete, ehFails
        AddHandler ApplicationMessager.SaleComplete, ehRecords
        Try
            ' If the exception escaped OnSaleComplete, the test would fail here before the
            ' assertion.
            ApplicationMessager.OnSaleComplete(1, 17.48D, 20D, 0D, 2.52D)
        Finally
            ' SaleComplete is reached through the class rather than an instance, so the handlers
            ' are removed in Finally to keep them out of other tests.
            RemoveHandler ApplicationMessager.SaleComplete, ehFails
            RemoveHandler ApplicationMessager.SaleComplete, ehRecords
        End Try
        Assert.Equal(17.48D, decSeen)
    End Sub

    ''' <summary>
    ''' A data source of a bare receipt element, for layouts that read no sale data and need no
    ''' database.
    ''' </summary>
    Private Class EmptyReceipt
        Implements IReceiptDataSource
        Public Function Serialize() As XDocument Implements IReceiptDataSource.Serialize
            Return XDocument.Parse("<receipt/>")
        End Function
    End Class

    ''' <summary>A plain text layout in [PosReceipts]: a bold title, the lines, the payments.</summary>
    Private Shared Sub SaveLayout(scConnection As SqlConnection, strName As String)
        ' {BOLD} and {NORMAL} are tags for the receipt printer, and carriage returns separate the
        ' lines. Items print as quantity, description and tax-inclusive total, and payments as
        ' type and amount, each to two places. Change is printed last.
        Dim strXslt = "<xsl:stylesheet version=""1.0"" xmlns:xsl=""http://www.w3.org/1999/XSL/Transform"">" &
            "<xsl:output method=""text""/><xsl:param name=""Reprint""/>" &
            "<xsl:template match=""/"">{BOLD}" & strName & "{NORMAL}&#13;<xsl:if test=""$Reprint='true'"">REPRINT&#13;</xsl:if>" &
            "<xsl:for-each select=""//saleitems/item""><xsl:value-of select=""concat(quantity, ' ', description, ' ', format-number(totalIncTax, '0.00'))""/><xsl:text>&#13;</xsl:text></xsl:for-each>" &
            "<xsl:for-each select=""//payments/payment""><xsl:value-of select=""concat(type, ' ', format-number(amount, '0.00'))""/><xsl:text>&#13;</xsl:text></xsl:for-each>" &
            "Change <xsl:value-of select=""format-number(//saletotal/change, '0.00')""/><xsl:text>&#13;</xsl:text>" &
            "</xsl:template></xsl:stylesheet>"
        ' A sort order of 1 and the given name are stored with the layout in PosReceipts.
        Call New DbPcsPosReceipt With {.ReceiptName = strName, .ReceiptSortOrder = 1, .ReceiptXslt = strXslt}.Save(scConnection, Nothing)
    End Sub
End Class

Imports System.ComponentModel
Imports System.Data.SqlClient

''' <summary>
''' The sale on frmSaleSalesScreen: the sale header (Sale, a [Sales] row), its lines in DsSale
''' (dtSaleLines, one row per [SalesProducts] row, keyed by Index) and the customer, postcode,
''' loyalty card and Eber user chosen for it. Lines are added and changed in memory; after each
''' change the screen calls UpdatePriceBreaks, UpdateSaleRowTotals, UpdateSaleTotal and SaveSale, in
''' that order, which works the prices out again and writes the header and the lines back.
''' </summary>
Public Class SaleManager
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private ReadOnly m_pbpButtons As PosButtonsPanel
    Private ReadOnly m_sdoSaleLines As SaleDisplayConfigurableEntry
    Private m_dcCurrentSaleCustomer As DbPcsCustomer
    Private m_strPostcode As String = String.Empty

    Public Sub New(pbpButtons As PosButtonsPanel, sdoSaleLines As SaleDisplayConfigurableEntry)
        m_pbpButtons = pbpButtons
        m_sdoSaleLines = sdoSaleLines
        DsSale = New dsSaleEntry
    End Sub

    ''' <summary>
    ''' The sale header, or Nothing while no sale exists.
    ''' </summary>
    Public Property Sale As DbPcsSale

    Public ReadOnly Property DsSale As dsSaleEntry

    Public Property CurrentLoyaltyCard As PosLoyaltyCard

    Public Property EberUser As Valtatia.EberApi.Models.UserInfo

    ''' <summary>
    ''' The customer set by POSDefaultSaleCustomerID, used when no other customer is chosen.
    ''' </summary>
    Public ReadOnly Property DefaultSaleCustomer As DbPcsCustomer
        Get
            Return Cache.GetCustomerByID(Config.PosDefaultSaleCustomerID)
        End Get
    End Property

    Public Property CurrentSaleCustomer As DbPcsCustomer
        Get
            Return m_dcCurrentSaleCustomer
        End Get
        Set(value As DbPcsCustomer)
            m_dcCurrentSaleCustomer = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(CurrentSaleCustomer)))
        End Set
    End Property

    Public Property Postcode As String
        Get
            Return m_strPostcode
        End Get
        Set(value As String)
            m_strPostcode = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(Postcode)))
        End Set
    End Property

    ''' <summary>
    ''' The rows of the sale that are not deleted.
    ''' </summary>
    Private Function Lines() As List(Of dsSaleEntry.dtSaleLinesRow)
        Return (From dr In DsSale.dtSaleLines Where dr.RowState <> DataRowState.Deleted AndAlso dr.RowState <> DataRowState.Detached).ToList
    End Function

#Region "Creating, loading and saving"

    ''' <summary>
    ''' Starts a sale for this shift with the current customer and postcode, saving it so that it
    ''' has an ID. On a public holiday the configured holiday discount type applies.
    ''' </summary>
    Public Sub CreateSale()
        Dim lngDiscountTypeID As Long = 0
        If Config.PublicHolidayDefaultDiscountTypeID > 0 AndAlso BusinessLogic.IsPublicHoliday() Then lngDiscountTypeID = Config.PublicHolidayDefaultDiscountTypeID

        Sale = BusinessLogic.CreateSaleObject(g_lngShiftID, If(CurrentSaleCustomer?.fldCustomerID, Config.PosDefaultSaleCustomerID), lngDiscountTypeID, 0, Postcode)
        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()
            Sale.Save(scConnection)
            scConnection.Close()
        End Using

        DsSale.dtSaleLines.Clear()
        PosSync.OnSaleCreated(Sale.fldSaleID)
        ApplicationMessager.OnSaleBegin(Sale.fldSaleID)
    End Sub

    ''' <summary>
    ''' Fills the lines from the stored sale, and the customer, postcode and loyalty card from its
    ''' header.
    ''' </summary>
    Public Sub PopulateSale()
        DsSale.dtSaleLines.Clear()
        If Sale Is Nothing Then Exit Sub

        Using dtStored As dsSaleEntry.dtSaleLinesDataTable = BusinessLogic.LoadSale(Sale.fldSaleID)
            For Each drStored As dsSaleEntry.dtSaleLinesRow In dtStored
                DsSale.dtSaleLines.ImportRow(drStored)
            Next
        End Using
        DsSale.dtSaleLines.AcceptChanges()

        For Each dr In Lines()
            NotifyLine(dr, Nothing, True)
        Next

        CurrentSaleCustomer = Cache.GetCustomerByID(Sale.fldCustomerID)
        Postcode = If(Sale.fldSalePostcode, String.Empty)
        CurrentLoyaltyCard = Nothing
        If Sale.LoyaltyCardID.HasValue Then
            Using scConnection As New SqlConnection(g_strConnectionString)
                scConnection.Open()
                CurrentLoyaltyCard = PosLoyaltyCard.LoadByID(Sale.LoyaltyCardID.Value, scConnection)
                scConnection.Close()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Writes the header; with blnSaveLines also the lines: each row to the [SalesProducts] row of
    ''' the same Index, and stored rows whose Index is no longer in the sale are deleted.
    ''' </summary>
    Public Sub SaveSale(blnSaveLines As Boolean)
        If Sale Is Nothing Then Exit Sub

        If CurrentSaleCustomer IsNot Nothing Then Sale.fldCustomerID = CurrentSaleCustomer.fldCustomerID

        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()
            Sale.Save(scConnection)

            If blnSaveLines Then
                Dim dicStored As Dictionary(Of Integer, DbPcsSaleProduct) = DbPcsSaleProduct.LoadBySaleID(Sale.fldSaleID, scConnection).ToDictionary(Function(i) i.fldSaleProductID)
                Dim lstLines As List(Of dsSaleEntry.dtSaleLinesRow) = Lines()

                For Each intStoredIndex In dicStored.Keys.ToList
                    If Not lstLines.Any(Function(i) i.Index = intStoredIndex) Then dicStored(intStoredIndex).Delete(scConnection)
                Next

                For Each dr In lstLines
                    Dim dbpLine As DbPcsSaleProduct = Nothing
                    If Not dicStored.TryGetValue(dr.Index, dbpLine) Then dbpLine = New DbPcsSaleProduct With {.fldSaleID = Sale.fldSaleID, .fldSaleProductID = dr.Index}
                    FillSaleProduct(dr, dbpLine)
                    dbpLine.Save(scConnection)
                Next
                DsSale.dtSaleLines.AcceptChanges()
            End If

            scConnection.Close()
        End Using
    End Sub

    Private Shared Sub FillSaleProduct(dr As dsSaleEntry.dtSaleLinesRow, dbpLine As DbPcsSaleProduct)
        With dbpLine
            ' The stored product code field receives the barcode, as everywhere else.
            .fldSaleProductCode = dr.Barcode
            .ProductPLU = dr.ProductCode
            .fldSaleProductDescription = dr.Description
            .fldSaleProductQuantity = dr.Quantity
            .fldSaleProductWeight = dr.Weight
            .fldSaleProductWeightBased = dr.WeightBased
            .Taxable = dr.Taxable
            .fldSaleProductPrice = dr.PriceTotal
            .fldSaleProductTax = dr.TaxTotal
            .fldSaleProductPriceOrg = dr.OrigPricePerItem
            .fldSaleProductPricePerUnit = dr.PricePerUnitIncTax
            .fldSaleProductCostPrice = If(dr.IsCostPriceNull, 0D, dr.CostPrice)
            .fldSaleProductManualWeight = dr.ManualWeight
            .fldSaleProductManualPrice = dr.ManualPrice
            .IsWeightCalculated = dr.IsWeightCalculated
            .ScannedBarcode = If(dr.IsScannedBarcodeNull, Nothing, dr.ScannedBarcode)
            .GiftCardID = If(dr.IsMetaGiftCardIDNull, CType(Nothing, Integer?), dr.MetaGiftCardID)
            .GiftCardCode = If(dr.IsMetaGiftCardCodeNull, Nothing, dr.MetaGiftCardCode)
            .ParentSaleProductID = If(dr.IsParentIndexNull, CType(Nothing, Integer?), dr.ParentIndex)
            .PosKitItemID = If(dr.IsPosKitItemIDNull, CType(Nothing, Guid?), dr.PosKitItemID)
            .PosKitID = If(dr.IsPosKitIDNull, CType(Nothing, Guid?), dr.PosKitID)
            .PosProductOptionID = If(dr.IsProductOptionIDNull, CType(Nothing, Guid?), dr.ProductOptionID)
            .Notes = If(dr.IsNotesNull, Nothing, dr.Notes)
            .IsSpecial = dr.IsSpecial
            .PriceBreakPricePerUnitIncTax = If(dr.IsPriceBreakPricePerUnitIncTaxNull, CType(Nothing, Decimal?), dr.PriceBreakPricePerUnitIncTax)
            .PriceBreakTaxPerItem = If(dr.IsPriceBreakTaxPerItemNull, CType(Nothing, Decimal?), dr.PriceBreakTaxPerItem)
            .IsPriceBreak = dr.IsPriceBreak
            .Printed = If(dr.IsPrintedNull, CType(Nothing, Boolean?), dr.Printed)
            .IsSurchargeRow = dr.IsSurchargeRow
            .IsDiscountable = dr.IsDiscountable
        End With
    End Sub

    ''' <summary>
    ''' Cancels the sale in the database and tells the displays and the other tills; no sale is left.
    ''' </summary>
    Public Sub CancelSale()
        If Sale Is Nothing Then Exit Sub
        BusinessLogic.CancelSale(Sale.fldSaleID)
        ApplicationMessager.OnSaleCancelled(Sale.fldSaleID)
        PosSync.OnSaleDeleted()
        ' The sale is gone: the screen's unload that follows has nothing left to save.
        Sale = Nothing
    End Sub

#End Region

#Region "Lines"

    ''' <summary>
    ''' Adds a line priced from price, the price of the whole quantity or weight of one item (inc
    ''' tax when applyTax). The parameter names are the ones the sale screen's callers use:
    ''' pricePerBaseUnit is the weight (in base units) that the price covers, applyPrice that the
    ''' line is weight based, allowOverrides that the weight and setPriceManually that the price
    ''' was keyed by hand. pricePerUnitIncTax, when given, is the unit price shown for the line.
    ''' isBarcodeScan tells that the line came from a scanned label; the scanned barcode is kept
    ''' either way.
    ''' </summary>
    Public Function AddProduct(pProduct As Product,
                               intInsertAt As Integer?,
                               strScannedBarcode As String,
                               strDescription As String,
                               intQuantity As Integer,
                               pricePerBaseUnit As Decimal,
                               price As Decimal,
                               applyPrice As Boolean,
                               Optional applyTax As Boolean = False,
                               Optional allowOverrides As Boolean = False,
                               Optional setPriceManually As Boolean = False,
                               Optional blnPrintLabel As Boolean = False,
                               Optional blnIsWeightCalculated As Boolean = False,
                               Optional gcGiftCard As GiftCard = Nothing,
                               Optional isSpecial As Boolean = False,
                               Optional pricePerUnitIncTax As Decimal? = Nothing,
                               Optional isBarcodeScan As Boolean = False) As dsSaleEntry.dtSaleLinesRow
        Dim pPricing As New Pricing(intQuantity, pricePerBaseUnit, applyPrice, If(pProduct?.Taxable, True))
        If applyTax Then
            pPricing.PricePerItemIncTax = price
        Else
            pPricing.PricePerItemExTax = price
        End If

        Dim dr As dsSaleEntry.dtSaleLinesRow = AddProduct(pProduct, intInsertAt, strScannedBarcode, strDescription, pPricing, allowOverrides, setPriceManually, blnPrintLabel, blnIsWeightCalculated, gcGiftCard, isSpecial)
        If pricePerUnitIncTax.HasValue Then dr.PricePerUnitIncTax = pricePerUnitIncTax.Value
        Return dr
    End Function

    ''' <summary>
    ''' Adds a line priced by pPricing. With no product (a refunded line whose product is no longer
    ''' on file) the line keeps the scanned barcode and description given.
    ''' </summary>
    Public Function AddProduct(pProduct As Product,
                               intInsertAt As Integer?,
                               strScannedBarcode As String,
                               strDescription As String,
                               pPricing As Pricing,
                               blnWeightManualEntry As Boolean,
                               blnPriceManualEntry As Boolean,
                               blnPrintLabel As Boolean,
                               blnIsWeightCalculated As Boolean,
                               gcGiftCard As GiftCard,
                               blnIsSpecial As Boolean) As dsSaleEntry.dtSaleLinesRow
        Dim intIndex As Integer
        If intInsertAt.HasValue Then
            CreateSaleRowGap(intInsertAt.Value)
            intIndex = intInsertAt.Value
        Else
            intIndex = GetNextSaleRowIndex()
        End If

        Dim dr As dsSaleEntry.dtSaleLinesRow = DsSale.dtSaleLines.NewdtSaleLinesRow
        dr.SaleID = Sale.fldSaleID
        dr.Index = intIndex
        dr.ProductCode = If(pProduct?.ProductCode, String.Empty)
        dr.Barcode = If(pProduct?.Barcode, If(strScannedBarcode, String.Empty))
        dr.Description = If(String.IsNullOrEmpty(strDescription), If(pProduct?.Description, String.Empty), strDescription)
        dr.WeightBased = pPricing.WeightBased
        dr.Taxable = pPricing.Taxable
        dr.Quantity = pPricing.Quantity
        dr.Weight = pPricing.Weight
        ' The original price starts equal to the price; markdowns and price changes move only the
        ' price, and the markdown total is the difference.
        dr.PricePerItem = pPricing.PricePerItemExTax
        dr.TaxPerItem = pPricing.TaxPerItem
        dr.OrigPricePerItem = pPricing.PricePerItemExTax
        dr.OrigTaxPerItem = pPricing.TaxPerItem
        dr.PriceTotal = pPricing.PricePerLineExTax
        dr.TaxTotal = pPricing.TaxPerLine
        dr.GrandTotal = RoundMoneyToWholeCents(pPricing.PricePerLineIncTax)
        dr.PricePerUnitIncTax = pPricing.PricePerUnitIncTax
        dr.PriceBreakPricePerUnitIncTax = pPricing.PricePerUnitIncTax
        dr.PriceBreakTaxPerItem = pPricing.TaxPerItem
        dr.ManualWeight = blnWeightManualEntry
        dr.ManualPrice = blnPriceManualEntry
        dr.IsWeightCalculated = blnIsWeightCalculated
        dr.CostPrice = If(pProduct?.ProductCostPrice, 0D)
        dr.IsSpecial = blnIsSpecial
        dr.IsDiscountable = True
        If Not String.IsNullOrEmpty(strScannedBarcode) Then dr.ScannedBarcode = strScannedBarcode
        If gcGiftCard IsNot Nothing Then
            If gcGiftCard.GiftCardID <> 0 Then dr.MetaGiftCardID = gcGiftCard.GiftCardID
            dr.MetaGiftCardCode = gcGiftCard.Code
        End If

        DsSale.dtSaleLines.AdddtSaleLinesRow(dr)
        NotifyLine(dr, Nothing, True)

        If blnPrintLabel AndAlso pProduct IsNot Nothing AndAlso Settings.LabelPrintingEnable Then PrintLabel(pProduct, dr, pPricing)

        Return dr
    End Function

    ''' <summary>
    ''' Prints the product label of a new line on the configured label files (the nutrition
    ''' information ones when the product has ingredients), as boutique mode does.
    ''' </summary>
    Private Shared Sub PrintLabel(pProduct As Product, dr As dsSaleEntry.dtSaleLinesRow, pPricing As Pricing)
        Dim blnNI As Boolean = Not String.IsNullOrEmpty(pProduct.NutritionIngredients)
        Dim lstFiles As List(Of String)
        Using dt As New DataTable("label")
            dt.Columns.Add("Product", GetType(String))
            If dr.WeightBased Then
                For Each strColumn In {"GTIN", "PLU", "Weight", "PricePerUnit", "PriceExGST", "PriceTotal"}
                    dt.Columns.Add(strColumn, GetType(String))
                Next
                dt.Rows.Add(pProduct.Description, pProduct.Barcode.PadLeft(13, "0"c), pProduct.ProductCode, dr.Weight.ToString("0.###"),
                            pPricing.PricePerUnitIncTax.ToString("0.##"), pPricing.PricePerLineExTax.ToString("0.##"), pPricing.PricePerLineIncTax.ToString("0.##"))
                lstFiles = If(blnNI, Settings.LabelPrintingWeightLabelNIList, Settings.LabelPrintingWeightLabelList)
            Else
                For Each strColumn In {"EAN", "PLU", "PriceExGST", "PriceTotal"}
                    dt.Columns.Add(strColumn, GetType(String))
                Next
                dt.Rows.Add(pProduct.Description, pProduct.Barcode.PadLeft(12, "0"c), pProduct.ProductCode,
                            pPricing.PricePerLineExTax.ToString("0.##"), pPricing.PricePerLineIncTax.ToString("0.##"))
                lstFiles = If(blnNI, Settings.LabelPrintingQuantityLabelNIList, Settings.LabelPrintingQuantityLabelList)
            End If

            If lstFiles.Count > 0 Then
                For Each strFile As String In lstFiles
                    g_lpLabelPrinter.PrintLabelFile(strFile, dt, Settings.LabelPrintingPrinter)
                Next
            Else
                g_lpLabelPrinter.PrintLabelName("ProductLabel" & If(dr.WeightBased, "Weight", "Quantity") & If(blnNI, "NI", ""), dt, Settings.LabelPrintingPrinter)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Adds a payment surcharge as a line of its own, left out of the sale discount.
    ''' </summary>
    Public Function AddSurchargeRow(pProduct As Product, intInsertAt As Integer?, strDescription As String, decAmountIncTax As Decimal) As dsSaleEntry.dtSaleLinesRow
        Dim dr As dsSaleEntry.dtSaleLinesRow = AddProduct(pProduct, intInsertAt, Nothing, strDescription, Pricing.FromLineTotal(1, 0D, False, If(pProduct?.Taxable, True), decAmountIncTax, True), False, True, False, False, Nothing, False)
        dr.IsSurchargeRow = True
        dr.IsDiscountable = False
        Return dr
    End Function

    ''' <summary>
    ''' Adds the lines of a stored sale as its refund (the sale screen's Refund Sale), each under the
    ''' refund of its parent line, so that option, add-on and kit item lines are refunded with theirs.
    ''' </summary>
    Public Sub AddRefundLines(slcLines As SaleLineCollection, intParentIndex As Integer?)
        Dim pRefundProduct As Product

        For Each drLine As SaleLine In slcLines
            If Cache.ProductsByCode.ContainsKey(drLine.ProductCode) Then
                pRefundProduct = Cache.ProductsByCode(drLine.ProductCode)
            Else
                pRefundProduct = Nothing
            End If

            ' Each original line is added with its quantity, weight and line total
            ' negated, so the refund sale totals come out negative. For example, 2 units
            ' totalling 10.00 become -2 units totalling -10.00. Lines whose product code
            ' is not in the cache are still added, with no product but the original
            ' barcode and description.
            Dim dr As dsSaleEntry.dtSaleLinesRow = AddProduct(pRefundProduct, Nothing, drLine.ScannedBarcode, drLine.Description, Pricing.FromLineTotal(-drLine.Quantity, -drLine.Weight, drLine.WeightBased, drLine.Taxable, -drLine.LineTotalIncTax, True), drLine.ManualWeight, drLine.ManualPrice, False, drLine.IsWeightCalculated, Nothing, drLine.IsSpecial)
            If intParentIndex.HasValue Then dr.ParentIndex = intParentIndex.Value
            AddRefundLines(drLine.SubItems, dr.Index)
        Next
    End Sub

    ''' <summary>
    ''' Overwrites the line with this Index. Totals are price × quantity and tax × quantity.
    ''' </summary>
    Public Function SaleDisplayUpdateLine(intIndex As Integer,
                                          strProductCode As String,
                                          strBarcode As String,
                                          strDescription As String,
                                          blnWeightBased As Boolean,
                                          blnTaxable As Boolean,
                                          intQuantity As Integer,
                                          decWeight As Decimal,
                                          decPricePerItem As Decimal,
                                          decTaxPerItem As Decimal,
                                          decOrigPricePerItem As Decimal,
                                          decOrigTaxPerItem As Decimal,
                                          decPricePerUnitIncTax As Decimal,
                                          blnManualWeight As Boolean,
                                          blnManualPrice As Boolean,
                                          blnIsWeightCalculated As Boolean,
                                          intGiftCardID As Integer?,
                                          strGiftCardCode As String,
                                          decPriceBreakPricePerUnitIncTax As Decimal,
                                          decPriceBreakTaxPerItem As Decimal,
                                          blnPrinted As Boolean?,
                                          blnIsPriceBreak As Boolean) As dsSaleEntry.dtSaleLinesRow
        Dim dr As dsSaleEntry.dtSaleLinesRow = Lines.FirstOrDefault(Function(i) i.Index = intIndex)
        If dr Is Nothing Then Return Nothing

        dr.ProductCode = strProductCode
        dr.Barcode = strBarcode
        dr.Description = strDescription
        dr.WeightBased = blnWeightBased
        dr.Taxable = blnTaxable
        dr.Quantity = intQuantity
        dr.Weight = decWeight
        dr.PricePerItem = decPricePerItem
        dr.TaxPerItem = decTaxPerItem
        dr.PriceTotal = decPricePerItem * intQuantity
        dr.TaxTotal = decTaxPerItem * intQuantity
        dr.GrandTotal = RoundMoneyToWholeCents((decPricePerItem + decTaxPerItem) * intQuantity)
        dr.PricePerUnitIncTax = decPricePerUnitIncTax
        dr.OrigPricePerItem = decOrigPricePerItem
        dr.OrigTaxPerItem = decOrigTaxPerItem
        dr.ManualWeight = blnManualWeight
        dr.ManualPrice = blnManualPrice
        dr.IsWeightCalculated = blnIsWeightCalculated
        If intGiftCardID.HasValue Then dr.MetaGiftCardID = intGiftCardID.Value Else dr.SetMetaGiftCardIDNull()
        If strGiftCardCode IsNot Nothing Then dr.MetaGiftCardCode = strGiftCardCode Else dr.SetMetaGiftCardCodeNull()
        dr.PriceBreakPricePerUnitIncTax = decPriceBreakPricePerUnitIncTax
        dr.PriceBreakTaxPerItem = decPriceBreakTaxPerItem
        If blnPrinted.HasValue Then dr.Printed = blnPrinted.Value Else dr.SetPrintedNull()
        dr.IsPriceBreak = blnIsPriceBreak

        NotifyLine(dr, dr.Index, False)
        Return dr
    End Function

    ''' <summary>
    ''' Removes a line (and with blnIncludeChildren the lines under it) from the sale. The stored
    ''' line goes at the next SaveSale.
    ''' </summary>
    Public Sub RemoveRow(dr As dsSaleEntry.dtSaleLinesRow, blnIncludeChildren As Boolean)
        If blnIncludeChildren Then
            For Each drChild In Lines.Where(Function(i) Not i.IsParentIndexNull AndAlso i.ParentIndex = dr.Index).ToList
                RemoveRow(drChild, True)
            Next
        End If
        ApplicationMessager.OnSaleItemRemoved(dr.SaleID, dr.Index)
        DsSale.dtSaleLines.RemovedtSaleLinesRow(dr)
    End Sub

    Public Function GetNextSaleRowIndex() As Integer
        Dim lstLines As List(Of dsSaleEntry.dtSaleLinesRow) = Lines()
        Return If(lstLines.Count = 0, 1, lstLines.Max(Function(i) i.Index) + 1)
    End Function

    ''' <summary>
    ''' Frees intStartIndex by moving that row and every row above it up by one.
    ''' </summary>
    Private Sub CreateSaleRowGap(intStartIndex As Integer)
        Dim lstLines As List(Of dsSaleEntry.dtSaleLinesRow) = Lines()
        If Not lstLines.Any(Function(i) i.Index = intStartIndex) Then Exit Sub
        Dim dicMap As New Dictionary(Of Integer, Integer)
        For Each dr In lstLines.Where(Function(i) i.Index >= intStartIndex)
            dicMap(dr.Index) = dr.Index + 1
        Next
        Renumber(dicMap)
    End Sub

    ''' <summary>
    ''' Renumbers the sale so that each top-level line is followed by its children, depth first,
    ''' from 1 up. Autokitting appends its rows at the end, so this runs after it.
    ''' </summary>
    Public Sub ConsolidateSaleIndexes()
        Dim lstLines As List(Of dsSaleEntry.dtSaleLinesRow) = Lines()
        Dim dicMap As New Dictionary(Of Integer, Integer)
        Dim intNext As Integer = 1
        Dim addTree As Action(Of dsSaleEntry.dtSaleLinesRow) = Nothing
        addTree = Sub(drParent)
                      dicMap(drParent.Index) = intNext
                      intNext += 1
                      For Each drChild In lstLines.Where(Function(i) Not i.IsParentIndexNull AndAlso i.ParentIndex = drParent.Index AndAlso i IsNot drParent).OrderBy(Function(i) i.Index)
                          If Not dicMap.ContainsKey(drChild.Index) Then addTree(drChild)
                      Next
                  End Sub
        For Each drRoot In lstLines.Where(Function(i) i.IsParentIndexNull).OrderBy(Function(i) i.Index)
            addTree(drRoot)
        Next
        ' Lines whose parent is missing keep their order after the rest.
        For Each dr In lstLines.OrderBy(Function(i) i.Index)
            If Not dicMap.ContainsKey(dr.Index) Then addTree(dr)
        Next
        Renumber(dicMap)
    End Sub

    Private Sub Renumber(dicMap As Dictionary(Of Integer, Integer))
        Dim lstLines As List(Of dsSaleEntry.dtSaleLinesRow) = Lines()
        Dim dicOldIndex As Dictionary(Of dsSaleEntry.dtSaleLinesRow, Integer) = lstLines.ToDictionary(Function(i) i, Function(i) i.Index)
        For Each dr In lstLines
            If Not dr.IsParentIndexNull AndAlso dicMap.ContainsKey(dr.ParentIndex) Then dr.ParentIndex = dicMap(dr.ParentIndex)
        Next
        For Each dr In lstLines
            If dicMap.ContainsKey(dicOldIndex(dr)) AndAlso dicMap(dicOldIndex(dr)) <> dicOldIndex(dr) Then
                dr.Index = dicMap(dicOldIndex(dr))
                NotifyLine(dr, dicOldIndex(dr), False)
            End If
        Next
    End Sub

    Private Sub NotifyLine(dr As dsSaleEntry.dtSaleLinesRow, intPreviousIndex As Integer?, blnAdded As Boolean)
        Dim strNotes As String = If(dr.IsNotesNull, String.Empty, dr.Notes)
        Dim intParent As Integer? = If(dr.IsParentIndexNull, CType(Nothing, Integer?), dr.ParentIndex)
        If blnAdded Then
            ApplicationMessager.OnSaleItemAdded(dr.SaleID, dr.Index, dr.Barcode, dr.Description, dr.WeightBased, dr.Taxable, dr.Quantity, dr.Weight, dr.PricePerUnitIncTax, dr.TaxPerItem, dr.PriceTotal, dr.TaxTotal, dr.GrandTotal, dr.ManualWeight, dr.ManualPrice, dr.IsWeightCalculated, strNotes, True, intParent, dr.IsSpecial)
        Else
            ApplicationMessager.OnSaleItemUpdated(dr.SaleID, intPreviousIndex.Value, dr.Index, dr.Barcode, dr.Description, dr.WeightBased, dr.Taxable, dr.Quantity, dr.Weight, dr.PricePerUnitIncTax, dr.TaxPerItem, dr.PriceTotal, dr.TaxTotal, dr.GrandTotal, dr.ManualWeight, dr.ManualPrice, dr.IsWeightCalculated, strNotes, False, intParent, dr.IsSpecial)
        End If
    End Sub

#End Region

#Region "Pricing"

    ''' <summary>
    ''' Prices the top-level lines that together reach a price break tier at the tier's rate, and
    ''' resets the others.
    ''' </summary>
    Public Sub UpdatePriceBreaks()
        PriceBreakProcessor.ApplyPriceBreaks(DsSale.dtSaleLines)
    End Sub

    ''' <summary>
    ''' Works each line's totals out again: at its price break price while one applies, else at its
    ''' item price.
    ''' </summary>
    Public Sub UpdateSaleRowTotals()
        Dim pPricing As New Pricing(Config.TaxRate)
        For Each dr In Lines()
            pPricing.UpdateProductDetails(dr.Quantity, dr.Weight, dr.WeightBased, dr.Taxable)
            If dr.IsPriceBreak AndAlso Not dr.IsPriceBreakPricePerUnitIncTaxNull Then
                pPricing.PricePerUnitIncTax = dr.PriceBreakPricePerUnitIncTax
            Else
                pPricing.PricePerItemExTax = dr.PricePerItem
            End If
            dr.PriceTotal = pPricing.PricePerLineExTax
            dr.TaxTotal = pPricing.TaxPerLine
            dr.GrandTotal = RoundMoneyToWholeCents(pPricing.PricePerLineIncTax)
        Next
    End Sub

    ''' <summary>
    ''' Totals the lines into the sale header (total inc tax, tax, sale discount and markdown) and
    ''' returns the total. The sale discount (a fraction of the discountable lines) leaves out
    ''' surcharges and, as configured, marked-down lines and kits. Returns 0 with no sale.
    ''' </summary>
    Public Function UpdateSaleTotal() As Decimal
        Dim decTotalIncTax, decTotalTax, decDiscountableIncTax, decDiscountableTax, decDiscount, decMarkDown As Decimal
        Dim pPricing As New Pricing(Config.TaxRate)
        Dim blnDiscount As Boolean

        If Sale Is Nothing Then
            ' With no sale the summary is emptied, as the screen shows before the first sale.
            If m_pbpButtons IsNot Nothing Then
                m_pbpButtons.Item(PosButtonAction.SaleDiscount).Highlight = False
                m_pbpButtons.ItemCount = Nothing
                m_pbpButtons.SubTotal = Nothing
                m_pbpButtons.Markdowns = Nothing
                m_pbpButtons.Discounts = Nothing
                m_pbpButtons.Total = Nothing
            End If
            PosSync.SetTotal(0D)
            Return 0D
        End If

        For Each dr In Lines()
            decTotalIncTax += dr.GrandTotal
            decTotalTax += dr.TaxTotal
            If dr.IsDiscountable AndAlso Not dr.IsSurchargeRow AndAlso
               Not (Config.NoDiscountOnMarkdowns AndAlso dr.PricePerItem <> dr.OrigPricePerItem) AndAlso
               Not (Config.NoDiscountOnKits AndAlso (Not dr.IsPosKitIDNull OrElse Not dr.IsParentIndexNull)) Then
                decDiscountableIncTax += dr.GrandTotal
                decDiscountableTax += dr.TaxTotal
            End If

            ' The markdown is the line at its original price less the line as charged.
            pPricing.UpdateProductDetails(dr.Quantity, dr.Weight, dr.WeightBased, dr.Taxable)
            pPricing.PricePerItemExTax = dr.OrigPricePerItem
            decMarkDown += pPricing.PricePerLineIncTax - dr.GrandTotal
        Next

        If Sale.fldDiscountTypeID.HasValue AndAlso Cache.DiscountTypesByID.ContainsKey(Sale.fldDiscountTypeID.Value) Then
            Dim decRate As Decimal = Cache.DiscountTypesByID(Sale.fldDiscountTypeID.Value).fldDiscountTypePercentage.GetValueOrDefault
            blnDiscount = decRate <> 0D
            decTotalTax -= decDiscountableTax * decRate
            decDiscount = RoundMoneyToWholeCents(decDiscountableIncTax * decRate)
            decTotalIncTax -= decDiscount
        End If
        If m_pbpButtons IsNot Nothing Then
            m_pbpButtons.Item(PosButtonAction.SaleDiscount).Highlight = blnDiscount
            m_pbpButtons.ItemCount = Lines.Where(Function(i) i.IsParentIndexNull).Sum(Function(i) i.Quantity)
            m_pbpButtons.SubTotal = decTotalIncTax + decDiscount + decMarkDown
            m_pbpButtons.Markdowns = decMarkDown
            m_pbpButtons.Discounts = decDiscount
            m_pbpButtons.Total = decTotalIncTax
        End If

        Sale.fldSaleGrandTotalEx = decTotalIncTax
        Sale.fldSaleTaxTotal = decTotalTax
        Sale.fldSaleDiscount = decDiscount
        Sale.fldSaleMarkDown = decMarkDown

        PosSync.SetTotal(decTotalIncTax)
        Return decTotalIncTax
    End Function

#End Region

End Class

Partial Public Class frmPopupProductOptions
    Public Class Line
        Public Property Barcode As String
        Public Property ProductCode As String
        Public Property Description As String
        Public Property WeightBased As Boolean
        Public Property Taxable As Boolean
        Public Property Quantity As Decimal
        Public Property Weight As Decimal
        Public Property PricePerItemExTax As Decimal
        Public Property TaxPerItem As Decimal
        Public Property PriceTotal As Decimal
        Public Property Taxtotal As Decimal
        Public Property PricePerUnitIncTax As Decimal
        Public Property CostPrice As Decimal
        Public Property ProductOptionID As Guid?
        Public Sub UpdateSaleRow(lngSaleID As Long, intIndex As Integer, intParentIndex As Integer?, drSaleRow As dsSaleEntry.dtSaleLinesRow)
            drSaleRow.SaleID = lngSaleID
            drSaleRow.Index = intIndex
            drSaleRow.Barcode = Barcode
            drSaleRow.Description = Description
            drSaleRow.WeightBased = WeightBased
            drSaleRow.Taxable = Taxable
            drSaleRow.Quantity = Quantity
            drSaleRow.Weight = Weight
            drSaleRow.PricePerItem = PricePerItemExTax
            drSaleRow.TaxPerItem = TaxPerItem
            drSaleRow.OrigPricePerItem = PricePerItemExTax
            drSaleRow.OrigTaxPerItem = TaxPerItem
            drSaleRow.PriceTotal = PriceTotal
            drSaleRow.TaxTotal = Taxtotal
            drSaleRow.GrandTotal = modHelpers.RoundMoneyToWholeCents(drSaleRow.PriceTotal + drSaleRow.TaxTotal)
            drSaleRow.PricePerUnitIncTax = PricePerUnitIncTax
            drSaleRow.ManualWeight = False
            drSaleRow.ManualPrice = False
            drSaleRow.CostPrice = CostPrice
            drSaleRow.IsWeightCalculated = False
            If intParentIndex.HasValue Then
                drSaleRow.ParentIndex = intParentIndex.Value
            Else
                drSaleRow.SetParentIndexNull()
            End If
            drSaleRow.Notes = String.Empty
            drSaleRow.IsSpecial = False
            drSaleRow.PriceBreakPricePerUnitIncTax = drSaleRow.PricePerUnitIncTax
            drSaleRow.PriceBreakTaxPerItem = drSaleRow.OrigTaxPerItem
            drSaleRow.ProductCode = ProductCode
            drSaleRow.Printed = False
            drSaleRow.IsPriceBreak = False
            drSaleRow.IsSurchargeRow = False
            drSaleRow.IsDiscountable = True
            If ProductOptionID.HasValue Then
                drSaleRow.ProductOptionID = ProductOptionID.Value
            Else
                drSaleRow.SetProductOptionIDNull()
            End If
        End Sub
        Public Sub UpdateSaleLine(pProduct As Product, pPricing As Pricing, poOption As ProductOption)
            Barcode = pProduct.Barcode
            ProductCode = pProduct.ProductCode
            Description = pProduct.Description
            WeightBased = pPricing.WeightBased
            Taxable = pPricing.Taxable
            Quantity = pPricing.Quantity
            Weight = pPricing.Weight
            PricePerItemExTax = pPricing.PricePerItemExTax
            TaxPerItem = pPricing.TaxPerItem
            PriceTotal = pPricing.PricePerLineExTax
            Taxtotal = pPricing.TaxPerLine
            PricePerUnitIncTax = pPricing.PricePerUnitIncTax
            CostPrice = pProduct.ProductCostPrice
            ProductOptionID = poOption?.ID
        End Sub
        Public Shared Function FromSaleRow(drSaleRow As dsSaleEntry.dtSaleLinesRow) As Line
            Dim lNewLine As New Line
            lNewLine.Barcode = drSaleRow.Barcode
            lNewLine.ProductCode = drSaleRow.ProductCode
            lNewLine.Description = drSaleRow.Description
            lNewLine.WeightBased = drSaleRow.WeightBased
            lNewLine.Taxable = drSaleRow.Taxable
            lNewLine.Quantity = drSaleRow.Quantity
            lNewLine.Weight = drSaleRow.Weight
            lNewLine.PricePerItemExTax = drSaleRow.PricePerItem
            lNewLine.TaxPerItem = drSaleRow.TaxPerItem
            lNewLine.PricePerItemExTax = drSaleRow.OrigPricePerItem
            lNewLine.TaxPerItem = drSaleRow.OrigTaxPerItem
            lNewLine.PriceTotal = drSaleRow.PriceTotal
            lNewLine.Taxtotal = drSaleRow.TaxTotal
            lNewLine.PricePerUnitIncTax = drSaleRow.PricePerUnitIncTax
            lNewLine.CostPrice = drSaleRow.CostPrice
            lNewLine.ProductOptionID = If(drSaleRow.IsProductOptionIDNull(), CType(Nothing, Guid?), drSaleRow.ProductOptionID)
            Return lNewLine
        End Function
    End Class
End Class

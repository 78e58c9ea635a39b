''' <summary>
''' Fills each sale line's price-break price, price-break tax and price-break flag from the cached
''' price breaks, using one of two pricing modes. Both public methods first turn the sale table into
''' SaleLineEntry records through LoadProductsFromSaleItems. They then walk Cache.PriceBreaks in
''' order, moving each matching entry out of the working list into a PriceBreakUsage, so the first
''' break that matches a line claims it. Each usage picks the largest tier its total quantity meets
''' and spreads that tier's price over its lines, and the last line takes whatever total is left.
''' Lines in usages that meet no tier, and lines that no break matched, get their regular price and
''' tax copied back and the flag cleared.
''' </summary>
Public Class PriceBreakProcessor

    ''' <summary>
    ''' Pairs a sale row with its cached product and the quantity that tiers are measured in, which
    ''' is the weight for weight-based products.
    ''' </summary>
    Private Class SaleLineEntry
        Public Property SaleLine As dsSaleEntry.dtSaleLinesRow
        Public Property Product As Product
        Public Property SaleLineUnitQuantity As Decimal

        Public Sub New(drSaleLine As dsSaleEntry.dtSaleLinesRow, pProduct As Product, decSaleLineUnitQuantity As Decimal)
            SaleLine = drSaleLine
            Product = pProduct
            Me.SaleLineUnitQuantity = decSaleLineUnitQuantity
        End Sub
    End Class

    ''' <summary>
    ''' One is created per price break that matched at least one line, and only on the first match,
    ''' so breaks with no matching lines never get a usage.
    ''' </summary>
    Private Class PriceBreakUsage
        Public Property PriceBreak As PosPriceBreak
        Public Property SaleLines As New List(Of SaleLineEntry)
        ''' <summary>
        ''' Sum of the entries' quantities; negative for refunds, where line quantities are
        ''' negative.
        ''' </summary>
        Public Property TotalQuantity As Decimal
    End Class

    ''' <summary>
    ''' Prices only whole multiples of the tier quantity at the tier rate; any quantity beyond the
    ''' last complete kit stays at the regular price, blended into each line's single unit price.
    ''' </summary>
    Public Shared Sub ApplyKitting(dtSaleItems As dsSaleEntry.dtSaleLinesDataTable)
        Dim lstPriceBreakUsages As New List(Of PriceBreakUsage)
        Dim lstProductsInSale As List(Of SaleLineEntry) = LoadProductsFromSaleItems(dtSaleItems)
        ' The order of Cache.PriceBreaks decides which break wins a line that several breaks
        ' match, because matched entries are removed and no line is counted in two usages.
        For Each pPriceBreak As PosPriceBreak In Cache.PriceBreaks
            Dim pUsage As PriceBreakUsage = Nothing
            Dim i As Integer = 0
            ' The index advances only when nothing was removed, because RemoveAt shifts the next
            ' entry down into position i.
            While i < lstProductsInSale.Count
                Dim pProductEntry As SaleLineEntry = lstProductsInSale(i)
                If pPriceBreak.MatchProduct(pProductEntry.Product) Then
                    If pUsage Is Nothing Then
                        pUsage = New PriceBreakUsage
                        pUsage.PriceBreak = pPriceBreak
                    End If
                    pUsage.SaleLines.Add(pProductEntry) 'add SaleLine, Product and Quantity copy
                    pUsage.TotalQuantity += pProductEntry.SaleLineUnitQuantity
                    lstProductsInSale.RemoveAt(i)
                Else
                    i += 1
                End If
            End While
            If pUsage IsNot Nothing Then 'usage added to the bucket if price break triggered
                lstPriceBreakUsages.Add(pUsage)
            End If
        Next

        'update remaining products with kit price breaks
        For Each pPriceBreakUsage As PriceBreakUsage In lstPriceBreakUsages
            Dim pBestTier As PosPriceBreakQuantity = Nothing 'find the highest quantity met
            For Each pQuantityTier As PosPriceBreakQuantity In pPriceBreakUsage.PriceBreak.Quantities
                ' Comparing the absolute total lets a refund reach the same tiers as a sale; with
                ' tiers of 3 and 6, a total of -7 selects the 6 tier.
                If Math.Abs(pPriceBreakUsage.TotalQuantity) >= pQuantityTier.Quantity Then 'its a valid tier
                    If pBestTier Is Nothing OrElse pQuantityTier.Quantity > Math.Abs(pBestTier.Quantity) Then 'found a better tier
                        pBestTier = pQuantityTier
                    End If
                End If
            Next
            If pBestTier IsNot Nothing Then 'we meet the conditions of the price break and the price exists that meets our quantity
                ' Example: a total of 7, a tier quantity of 3 and a tier total of 10 give
                ' Truncate(7/3) = 2 kits, so 20 is shared across 6 units and 1 unit stays at the
                ' regular price. A refund total of -7 gives -2, and both figures below turn
                ' negative.
                Dim iPriceBreakUpdates As Integer = CInt(Math.Truncate(pPriceBreakUsage.TotalQuantity / pBestTier.Quantity)) 'number of complete kits
                Dim decNewTotalPriceIncTaxRemaining As Decimal = pBestTier.TotalPriceIncTax * iPriceBreakUpdates 'total price left to be deducted when calculating the cost of remaining products
                Dim decQuantityToApplyPriceBreak As Decimal = pBestTier.Quantity * iPriceBreakUpdates 'total Quantity of items going on price break
                For j As Integer = 0 To pPriceBreakUsage.SaleLines.Count - 1
                    Dim pSaleLine As SaleLineEntry = pPriceBreakUsage.SaleLines(j)
                    ' With negative totals, Max picks the value nearer zero. Continuing the
                    ' example with lines of 4 and 3, the first line takes 4 and leaves 2 for the
                    ' second.
                    Dim decQuantityForProduct As Decimal = If(decQuantityToApplyPriceBreak < 0, Math.Max(decQuantityToApplyPriceBreak, pSaleLine.SaleLineUnitQuantity), Math.Min(decQuantityToApplyPriceBreak, pSaleLine.SaleLineUnitQuantity)) 'amount of quantity we are using for this pricebreak provided we have less than we need
                    ' A value of 1 means the whole line is kitted; in the example's last line, 2/3
                    ' means two of its three units are.
                    Dim decPercentage As Decimal = decQuantityForProduct / pSaleLine.SaleLineUnitQuantity 'share of this line's quantity going on the price break
                    Dim decNewPriceIncTax As Decimal 'newPriceInTax we will be updating
                    ' For lines other than the last, the remaining total drops by the cent-rounded
                    ' tier amount. With PriceEachIncGst at 3.33, the first line is priced fully at
                    ' 3.33 and the remaining total becomes 20 - 13.32 = 6.68.
                    If j < pPriceBreakUsage.SaleLines.Count - 1 Then
                        decNewPriceIncTax = decPercentage * pBestTier.PriceEachIncGst + (1 - decPercentage) * pSaleLine.SaleLine.PricePerUnitIncTax 'get the percentage of the price break price
                        decNewTotalPriceIncTaxRemaining -= modHelpers.RoundMoneyToWholeCents(pBestTier.PriceEachIncGst * decQuantityForProduct) 'reduce the remaining total by the price we are using
                    Else 'last product processed so charge the remaining price
                        ' A last line that takes none of the kitted quantity keeps its regular
                        ' price, and this also avoids dividing by zero.
                        If decQuantityForProduct = 0 Then
                            decNewPriceIncTax = pSaleLine.SaleLine.PricePerUnitIncTax
                        Else
                            ' The last line gets whatever total is left, divided by its kitted
                            ' units, so the kit amounts add up to exactly the tier total despite
                            ' per-line cent rounding. In the example this is 6.68 / 2 = 3.34,
                            ' blended two thirds with one third of the regular price.
                            decNewPriceIncTax = decPercentage * (decNewTotalPriceIncTaxRemaining / decQuantityForProduct) + (1 - decPercentage) * pSaleLine.SaleLine.PricePerUnitIncTax
                        End If
                        decNewTotalPriceIncTaxRemaining = 0 'drop to zero as this is the last product and they are all being charged
                    End If
                    Dim decNewTaxPerItem As Decimal
                    ' Tax is derived from the new inclusive price in Double arithmetic and
                    ' converted back to Decimal on assignment; for weight-based products it is
                    ' also multiplied by the row's Weight.
                    If pSaleLine.Product.Taxable = True Then
                        If pSaleLine.Product.WeightBased Then
                            decNewTaxPerItem = (CDbl(decNewPriceIncTax) - CDbl(decNewPriceIncTax) / 1.1) * CDbl(pSaleLine.SaleLine.Weight)
                        Else
                            decNewTaxPerItem = CDbl(decNewPriceIncTax) - (CDbl(decNewPriceIncTax) / 1.1)
                        End If
                    Else
                        decNewTaxPerItem = 0
                    End If
                    ' Each field is written only when it is null or differs, so a recalculation
                    ' that gives the same values makes no new column write.
                    If pSaleLine.SaleLine.IsPriceBreakPricePerUnitIncTaxNull OrElse pSaleLine.SaleLine.PriceBreakPricePerUnitIncTax <> decNewPriceIncTax Then
                        pSaleLine.SaleLine.PriceBreakPricePerUnitIncTax = decNewPriceIncTax
                    End If
                    If pSaleLine.SaleLine.IsPriceBreakTaxPerItemNull OrElse pSaleLine.SaleLine.PriceBreakTaxPerItem <> decNewTaxPerItem Then
                        pSaleLine.SaleLine.PriceBreakTaxPerItem = decNewTaxPerItem
                    End If
                    If pSaleLine.SaleLine.IsPriceBreak = False Then
                        pSaleLine.SaleLine.IsPriceBreak = True
                    End If
                    ' Later lines take only what the kits still need. Once this reaches zero, any
                    ' remaining non-last line gets a percentage of 0 and keeps its regular price.
                    decQuantityToApplyPriceBreak -= decQuantityForProduct 'take purchased items off the pricebreak
                Next
            Else 'no price break so clean up remaining sale lines
                ' No tier was met, for example a total of 2 against a smallest tier of 3, so the
                ' price-break fields mirror the regular price and tax.
                For Each pSaleLine As SaleLineEntry In pPriceBreakUsage.SaleLines
                    Dim decNewPriceInTax As Decimal = pSaleLine.SaleLine.PricePerUnitIncTax
                    Dim decNewTaxPerItem As Decimal = pSaleLine.SaleLine.TaxPerItem
                    If pSaleLine.SaleLine.IsPriceBreakPricePerUnitIncTaxNull OrElse pSaleLine.SaleLine.PriceBreakPricePerUnitIncTax <> decNewPriceInTax Then
                        pSaleLine.SaleLine.PriceBreakPricePerUnitIncTax = decNewPriceInTax
                    End If
                    If pSaleLine.SaleLine.IsPriceBreakTaxPerItemNull OrElse pSaleLine.SaleLine.PriceBreakTaxPerItem <> decNewTaxPerItem Then
                        pSaleLine.SaleLine.PriceBreakTaxPerItem = decNewTaxPerItem
                    End If
                    If pSaleLine.SaleLine.IsPriceBreak = True Then
                        pSaleLine.SaleLine.IsPriceBreak = False
                    End If
                Next
            End If
        Next
        'update sale line items with the data remaining
        For Each pSaleLine As SaleLineEntry In lstProductsInSale
            ' Lines that matched no price break get the same reset, so price-break values left
            ' from an earlier call are overwritten.
            Dim decNewPriceInTax As Decimal = pSaleLine.SaleLine.PricePerUnitIncTax
            Dim decNewTaxPerItem As Decimal = pSaleLine.SaleLine.TaxPerItem
            If pSaleLine.SaleLine.IsPriceBreakPricePerUnitIncTaxNull OrElse pSaleLine.SaleLine.PriceBreakPricePerUnitIncTax <> decNewPriceInTax Then
                pSaleLine.SaleLine.PriceBreakPricePerUnitIncTax = decNewPriceInTax
            End If
            If pSaleLine.SaleLine.IsPriceBreakTaxPerItemNull OrElse pSaleLine.SaleLine.PriceBreakTaxPerItem <> decNewTaxPerItem Then
                pSaleLine.SaleLine.PriceBreakTaxPerItem = decNewTaxPerItem
            End If
            If pSaleLine.SaleLine.IsPriceBreak = True Then
                pSaleLine.SaleLine.IsPriceBreak = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' Unlike ApplyKitting, once a tier is met the whole matched quantity is priced at the tier
    ''' rate, not only complete multiples of the tier quantity.
    ''' </summary>
    Public Shared Sub ApplyPriceBreaks(dtSaleItems As dsSaleEntry.dtSaleLinesDataTable)
        Dim lstPriceBreakUsages As New List(Of PriceBreakUsage)
        Dim lstProductsInSale As List(Of SaleLineEntry) = LoadProductsFromSaleItems(dtSaleItems)
        ' As in ApplyKitting, break order decides ownership, and removing matched entries keeps
        ' each line in at most one usage.
        For Each pPriceBreak As PosPriceBreak In Cache.PriceBreaks
            Dim pUsage As PriceBreakUsage = Nothing
            Dim i As Integer = 0
            While i < lstProductsInSale.Count
                Dim pProductEntry As SaleLineEntry = lstProductsInSale(i)
                If pPriceBreak.MatchProduct(pProductEntry.Product) Then
                    If pUsage Is Nothing Then
                        pUsage = New PriceBreakUsage
                        pUsage.PriceBreak = pPriceBreak
                    End If
                    pUsage.SaleLines.Add(pProductEntry) 'add SaleLine, Product and Quantity copy
                    pUsage.TotalQuantity += pProductEntry.SaleLineUnitQuantity
                    lstProductsInSale.RemoveAt(i)
                Else
                    i += 1
                End If
            End While
            If pUsage IsNot Nothing Then 'usage added to the bucket if price break triggered
                lstPriceBreakUsages.Add(pUsage)
            End If
        Next

        'apply discounted pricing to relevant sale line items in remaining pricebreaks
        For Each pPriceBreakUsage As PriceBreakUsage In lstPriceBreakUsages
            Dim pBestTier As PosPriceBreakQuantity = Nothing 'include the highest quantity met
            For Each pQuantityTier As PosPriceBreakQuantity In pPriceBreakUsage.PriceBreak.Quantities
                If Math.Abs(pPriceBreakUsage.TotalQuantity) >= pQuantityTier.Quantity Then 'their a valid tier
                    If pBestTier Is Nothing OrElse pQuantityTier.Quantity > Math.Abs(pBestTier.Quantity) Then 'found a better tier
                        pBestTier = pQuantityTier
                    End If
                End If
            Next
            If pBestTier IsNot Nothing Then 'we meet the conditions of the price break
                ' The tier total is scaled to the matched quantity. Example: a total of 5 and a
                ' tier of 3 units for 10 give 10 * 5 / 3 = 16.666...
                Dim decNewTotalPriceIncTaxRemaining As Decimal = pBestTier.TotalPriceIncTax * pPriceBreakUsage.TotalQuantity / pBestTier.Quantity 'total price needing to be assigned
                Dim decQuantityRemaining As Decimal = pPriceBreakUsage.TotalQuantity 'total quantity
                For j As Integer = 0 To pPriceBreakUsage.SaleLines.Count - 1
                    Dim pSaleLine As SaleLineEntry = pPriceBreakUsage.SaleLines(j)
                    ' The starting quantity equals the sum of the lines, so each line takes its
                    ' full quantity. With lines of 2 and 3, the first takes 2 and the last takes
                    ' 3.
                    Dim decQuantityForProduct As Decimal = If(decQuantityRemaining < 0, Math.Max(decQuantityRemaining, pSaleLine.SaleLineUnitQuantity), Math.Min(decQuantityRemaining, pSaleLine.SaleLineUnitQuantity)) 'amount of quantity we are using for this pricebreak provided we have less than we need (a refund's quantities are negative)
                    Dim decNewPriceIncTax As Decimal 'newPriceInTax we will be updating
                    If j < pPriceBreakUsage.SaleLines.Count - 1 Then
                        decNewPriceIncTax = pBestTier.PriceEachIncGst
                        ' With PriceEachIncGst at 3.33, the remaining total drops from 16.666...
                        ' by 6.66 to 10.00666...
                        decNewTotalPriceIncTaxRemaining -= modHelpers.RoundMoneyToWholeCents(pBestTier.PriceEachIncGst * decQuantityForProduct)
                    Else 'last product processed so charge the remaining price
                        ' The last line absorbs the leftover so the line amounts add up to the
                        ' scaled tier total; in the example this is 10.00666... / 3, about 3.3356.
                        decNewPriceIncTax = decNewTotalPriceIncTaxRemaining / decQuantityForProduct
                        decNewTotalPriceIncTaxRemaining = 0 'drop to zero as this is the last product and they are all being charged
                    End If
                    Dim decNewTaxPerItem As Decimal
                    ' Same tax rule as ApplyKitting: inclusive price minus that price divided by
                    ' 1.1, computed in Double, and multiplied by Weight for weight-based products.
                    If pSaleLine.Product.Taxable = True Then
                        If pSaleLine.Product.WeightBased Then
                            decNewTaxPerItem = (CDbl(decNewPriceIncTax) - CDbl(decNewPriceIncTax) / 1.1) * CDbl(pSaleLine.SaleLine.Weight)
                        Else
                            decNewTaxPerItem = CDbl(decNewPriceIncTax) - (CDbl(decNewPriceIncTax) / 1.1)
                        End If
                    Else
                        decNewTaxPerItem = 0
                    End If
                    ' Writes only on null or a changed value, so an unchanged result makes no new
                    ' column write.
                    If pSaleLine.SaleLine.IsPriceBreakPricePerUnitIncTaxNull OrElse pSaleLine.SaleLine.PriceBreakPricePerUnitIncTax <> decNewPriceIncTax Then
                        pSaleLine.SaleLine.PriceBreakPricePerUnitIncTax = decNewPriceIncTax
                    End If
                    If pSaleLine.SaleLine.IsPriceBreakTaxPerItemNull OrElse pSaleLine.SaleLine.PriceBreakTaxPerItem <> decNewTaxPerItem Then
                        pSaleLine.SaleLine.PriceBreakTaxPerItem = decNewTaxPerItem
                    End If
                    If pSaleLine.SaleLine.IsPriceBreak = False Then
                        pSaleLine.SaleLine.IsPriceBreak = True
                    End If
                    ' Because the lines sum to the starting quantity, this reaches zero after the
                    ' last line.
                    decQuantityRemaining -= decQuantityForProduct
                Next
            Else 'No pricebreak so need to reset data
                ' Reset for usages with no met tier, so a line that qualified on an earlier call
                ' loses its price-break values.
                For Each pSaleLine As SaleLineEntry In pPriceBreakUsage.SaleLines
                    Dim decNewPriceInTax As Decimal = pSaleLine.SaleLine.PricePerUnitIncTax
                    Dim decNewTaxPerItem As Decimal = pSaleLine.SaleLine.TaxPerItem
                    If pSaleLine.SaleLine.IsPriceBreakPricePerUnitIncTaxNull OrElse pSaleLine.SaleLine.PriceBreakPricePerUnitIncTax <> decNewPriceInTax Then
                        pSaleLine.SaleLine.PriceBreakPricePerUnitIncTax = decNewPriceInTax
                    End If
                    If pSaleLine.SaleLine.IsPriceBreakTaxPerItemNull OrElse pSaleLine.SaleLine.PriceBreakTaxPerItem <> decNewTaxPerItem Then
                        pSaleLine.SaleLine.PriceBreakTaxPerItem = decNewTaxPerItem
                    End If
                    If pSaleLine.SaleLine.IsPriceBreak = True Then
                        pSaleLine.SaleLine.IsPriceBreak = False
                    End If
                Next
            End If
        Next

        'update sale line items with the data remaining
        For Each pSaleLine As SaleLineEntry In lstProductsInSale
            ' Lines outside every price break are reset the same way, clearing price-break values
            ' from any earlier call.
            Dim decNewPriceInTax As Decimal = pSaleLine.SaleLine.PricePerUnitIncTax
            Dim decNewTaxPerItem As Decimal = pSaleLine.SaleLine.TaxPerItem
            If pSaleLine.SaleLine.IsPriceBreakPricePerUnitIncTaxNull OrElse pSaleLine.SaleLine.PriceBreakPricePerUnitIncTax <> decNewPriceInTax Then
                pSaleLine.SaleLine.PriceBreakPricePerUnitIncTax = decNewPriceInTax
            End If
            If pSaleLine.SaleLine.IsPriceBreakTaxPerItemNull OrElse pSaleLine.SaleLine.PriceBreakTaxPerItem <> decNewTaxPerItem Then
                pSaleLine.SaleLine.PriceBreakTaxPerItem = decNewTaxPerItem
            End If
            If pSaleLine.SaleLine.IsPriceBreak = True Then
                pSaleLine.SaleLine.IsPriceBreak = False
            End If
        Next
    End Sub


    ''' <summary>
    ''' Builds the working list. Deleted rows are skipped, and so is any row with a parent index,
    ''' kit ID or kit item ID set, so only top-level lines are priced. A weight-based quantity is
    ''' count times weight, so 2 items of 1.5 give 3.
    ''' </summary>
    Private Shared Function LoadProductsFromSaleItems(dtSaleItems As dsSaleEntry.dtSaleLinesDataTable) As List(Of SaleLineEntry)
        Dim lstProductsInSale As New List(Of SaleLineEntry)
        Dim lstProductCache As List(Of Product) = Cache.Products
        For Each dr As dsSaleEntry.dtSaleLinesRow In dtSaleItems.Rows
            ' A deleted row is tested first, before any of its fields are read.
            If dr.RowState <> DataRowState.Deleted AndAlso (dr.IsParentIndexNull AndAlso dr.IsPosKitIDNull AndAlso dr.IsPosKitItemIDNull) Then
                Dim bFound As Boolean = False
                For Each pProduct As Product In lstProductCache
                    ' The whole cache is searched by product code before any barcode lookup, so a
                    ' code match always wins over a barcode match.
                    If pProduct.ProductCode = dr.ProductCode Then
                        bFound = True
                        If pProduct.WeightBased Then
                            lstProductsInSale.Add(New SaleLineEntry(dr, pProduct, CDec(dr.Quantity) * dr.Weight))
                        Else
                            lstProductsInSale.Add(New SaleLineEntry(dr, pProduct, dr.Quantity))
                        End If
                        Exit For
                    End If
                Next
                ' The barcode is tried only when no product has the row's code.
                If bFound = False Then
                    For Each pProduct As Product In lstProductCache
                        If pProduct.Barcode = dr.Barcode Then
                            bFound = True
                            If pProduct.WeightBased Then
                                lstProductsInSale.Add(New SaleLineEntry(dr, pProduct, CDec(dr.Quantity) * dr.Weight))
                            Else
                                lstProductsInSale.Add(New SaleLineEntry(dr, pProduct, dr.Quantity))
                            End If
                            Exit For
                        End If
                    Next
                End If
                If bFound = False Then
                    ' The exception is raised during loading, before either public method writes
                    ' to any row, so a single unknown product leaves the whole table unchanged.
                    Throw New ApplicationException("Product not found: " & dr.ProductCode & " (Barcode " & dr.Barcode & ")")
                End If
            End If
        Next
        ' Entries follow the table's row order, and that order decides which line is last in each
        ' usage and so absorbs the leftover total.
        Return lstProductsInSale
    End Function

End Class

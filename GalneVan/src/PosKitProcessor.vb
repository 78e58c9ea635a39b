''' <summary>
''' Finds kits in a sale greedily. Eligible sale lines become PosKitLineEntry objects, with their
''' quantities copied into a parallel list. Each pass gathers every kit that one instance can be
''' fully filled from the remaining quantities, commits the one with the largest saving, and
''' subtracts what it used. The loop ends when no kit fits. Committed kits with identical usage are
''' then merged by adding their kit quantities. IntersectPosKits only reads the quantity list;
''' PerformSearch alone decrements it, and index j in that list always matches index j in the line
''' list.
''' </summary>
Friend Class PosKitProcessor

    ''' <summary>
    ''' Returns one entry per distinct kit usage, each with its KitQuantity. The sale rows
    ''' themselves are not changed.
    ''' </summary>
    Public Function PerformSearch(ByVal dtSaleItems As dsSaleEntry.dtSaleLinesDataTable) As List(Of PosKitUsageEntry)
        Dim lstKits As New List(Of PosKitUsageEntry)
        Dim lstPotentialKits As New List(Of PosKitUsageEntry)
        Dim lstLineItems As List(Of PosKitLineEntry)
        Dim lstLineItemQuantities As New List(Of Decimal)

        lstLineItems = LoadLineItems(dtSaleItems, Cache.BarcodeToProductCode, Cache.ProductsByCode)

        ' Remaining quantities start as each line's full quantity and shrink as kits are
        ' committed.
        For Each lliLineItem As PosKitLineEntry In lstLineItems
            lstLineItemQuantities.Add(lliLineItem.Quantity)
        Next

        Do
            ' Candidates are rebuilt every pass from the current remaining quantities, so each
            ' candidate represents exactly one kit instance.
            lstPotentialKits = IntersectPosKits(lstLineItems, Cache.PosKits, lstLineItemQuantities)
            Dim lstKitSavings As List(Of Decimal) = GetKitSavings(lstPotentialKits)

            If lstPotentialKits.Count = 0 Then Exit Do

            Dim pkBestKit As PosKitUsageEntry = Nothing
            Dim decBestSaving As Decimal
            ' The strict comparison keeps the first candidate among equal savings. The first
            ' candidate is taken even if its saving is zero or negative.
            For i As Integer = 0 To lstPotentialKits.Count - 1
                If pkBestKit Is Nothing OrElse decBestSaving < lstKitSavings(i) Then
                    pkBestKit = lstPotentialKits(i)
                    decBestSaving = lstKitSavings(i)
                End If
            Next

            If pkBestKit Is Nothing Then Exit Do

            lstKits.Add(pkBestKit)
            ' Usage entries point at line objects, so the matching index is found by reference
            ' identity, not by product.
            For Each pkiebItem As PosKitItemUsageEntry In pkBestKit.Items
                Dim plePosKitLineItem As PosKitLineEntry
                For j As Integer = 0 To lstLineItems.Count - 1
                    plePosKitLineItem = lstLineItems(j)

                    If pkiebItem.LineItem Is plePosKitLineItem Then
                        lstLineItemQuantities(j) -= pkiebItem.Quantity
                        Exit For
                    End If
                Next
            Next
        Loop

        ' Combine duplicate kits
        Dim k As Integer = 0
        ' Merges later duplicates into the first occurrence. With committed kits A, A, B each of
        ' quantity 1, the result is A with quantity 2 and B with 1. j is not advanced after
        ' RemoveAt because the next element shifts into slot j.
        While k < lstKits.Count
            Dim j As Integer = k + 1
            While j < lstKits.Count
                If PosKitUsageEntry.CanGroup(lstKits(k), lstKits(j)) Then
                    lstKits(k).KitQuantity += lstKits(j).KitQuantity
                    lstKits.RemoveAt(j)
                Else
                    j += 1
                End If
            End While
            k += 1
        End While

        Return lstKits
    End Function

    Private Function GetKitSavings(lstPotentialKits As List(Of PosKitUsageEntry)) As List(Of Decimal)
        Dim lstKitSavings As New List(Of Decimal)

        For Each pkuebKit As PosKitUsageEntry In lstPotentialKits
            ' Saving is what the used lines cost at their own unit prices minus the kit price.
            ' Lines at 3.00 × 2 plus 4.00 × 1 total 10.00, so against a kit price of 8.50 the
            ' saving is 1.50.
            lstKitSavings.Add(pkuebKit.ConstituentPriceTotal - pkuebKit.PosKit.Price)
        Next

        Return lstKitSavings
    End Function

    Private Function LoadLineItems(dtSaleItems As dsSaleEntry.dtSaleLinesDataTable, dicBarcodeToProductCode As Dictionary(Of String, String), dicProductsByCode As Dictionary(Of String, Product)) As List(Of PosKitLineEntry)
        Dim lstLineItems As New List(Of PosKitLineEntry)

        For Each slrItem As dsSaleEntry.dtSaleLinesRow In dtSaleItems.Rows
            ' A line qualifies only if it has no parent index and its price is within 0.001 of its
            ' original price. Its barcode must also map to a product code that exists in the
            ' product cache.
            If slrItem.IsParentIndexNull AndAlso Math.Abs(slrItem.PricePerItem - slrItem.OrigPricePerItem) < 0.001D AndAlso dicBarcodeToProductCode.ContainsKey(slrItem.Barcode) Then
                Dim strProductCode As String = dicBarcodeToProductCode(slrItem.Barcode)
                If dicProductsByCode.ContainsKey(strProductCode) Then
                    ' Packaged items should be considered separate
                    lstLineItems.Add(New PosKitLineEntry(slrItem, dicProductsByCode(strProductCode)))
                End If

            End If
        Next

        Return lstLineItems
    End Function

    ''' <summary>
    ''' For each kit, tries to fill one instance by walking the lines in order. A kit item stays in
    ''' dicRequiredQuantities until its required quantity is met.
    ''' </summary>
    Private Function IntersectPosKits(lstLineItems As List(Of PosKitLineEntry), lstPosKits As List(Of PosKit), lstLineItemQuantitiesLeft As List(Of Decimal)) As List(Of PosKitUsageEntry)
        Dim lstPreliminaryKits As New List(Of PosKitUsageEntry)

        For Each kitItem As PosKit In lstPosKits
            Dim dicRequiredQuantities As New Dictionary(Of Guid, Decimal)

            For Each pkiItem As PosKitItem In kitItem.Items
                dicRequiredQuantities.Add(pkiItem.ID, pkiItem.Quantity)
            Next

            Dim lstInPrelimKit As New List(Of PosKitItemUsageEntry)
            ' One line may supply several items of the same kit, as long as it still has quantity
            ' left.
            For iLineIndex As Integer = 0 To lstLineItems.Count - 1
                Dim plePosKitLineItem As PosKitLineEntry
                plePosKitLineItem = lstLineItems(iLineIndex)

                Dim decLineItemQuantityLeft As Decimal = lstLineItemQuantitiesLeft(iLineIndex)

                For Each pkiItem As PosKitItem In kitItem.Items
                    ' A line serves a kit item only if that item is still needed and the line's
                    ' product is one of the item's matching products. The line's unit price must
                    ' also lie within the item's tolerance of the product's ex-tax unit price.
                    If dicRequiredQuantities.ContainsKey(pkiItem.ID) AndAlso pkiItem.MatchingProducts.Contains(plePosKitLineItem.Product) AndAlso Math.Abs(plePosKitLineItem.UnitPrice - plePosKitLineItem.Product.PricePerUnitExTax) <= pkiItem.Tolerance Then
                        ' Takes as much as both sides allow. If 3 are needed and the line has 2
                        ' left, it takes 2 and 1 remains needed.
                        Dim decMinQty As Decimal = Math.Min(dicRequiredQuantities(pkiItem.ID), decLineItemQuantityLeft)
                        ' Amounts below 0.0001 are treated as zero. This guard keeps an exhausted
                        ' line from adding empty usage entries.
                        If decMinQty >= 0.0001D Then
                            dicRequiredQuantities(pkiItem.ID) -= decMinQty
                            decLineItemQuantityLeft -= decMinQty
                            lstInPrelimKit.Add(New PosKitItemUsageEntry(pkiItem, plePosKitLineItem, decMinQty))
                            If dicRequiredQuantities(pkiItem.ID) < 0.0001D Then
                                dicRequiredQuantities.Remove(pkiItem.ID)
                                ' Leaves this line only when the line is used up just as an item
                                ' is completed. Otherwise later kit items are still checked, and
                                ' the guard above skips them if nothing is left.
                                If decLineItemQuantityLeft < 0.0001D Then Exit For
                            End If
                        End If
                    End If
                Next
            Next

            ' A kit with no active items takes nothing, so it would be committed on every pass.
            If dicRequiredQuantities.Count = 0 AndAlso lstInPrelimKit.Count > 0 Then lstPreliminaryKits.Add(New PosKitUsageEntry(kitItem) With {.Items = lstInPrelimKit, .KitQuantity = 1})
        Next

        Return lstPreliminaryKits
    End Function
End Class

''' <summary>
''' One committed kit instance, or several merged ones via KitQuantity, together with the line usage
''' that filled it.
''' </summary>
Class PosKitUsageEntry
    Private _PosKit As PosKit
    Private _ID As Guid
    Public Property Items As New List(Of PosKitItemUsageEntry)
    Public Property KitQuantity As Decimal
    Public Property KitProductCode As String

    Public ReadOnly Property PosKit As PosKit
        Get
            Return _PosKit
        End Get
    End Property

    Public ReadOnly Property ID As Guid
        Get
            Return _ID
        End Get
    End Property

    ''' <summary>
    ''' Sums unit price times quantity used over the usage entries, taking prices from the sale
    ''' lines rather than the product records.
    ''' </summary>
    Public ReadOnly Property ConstituentPriceTotal As Decimal
        Get
            Dim decTotal As Decimal

            For Each pkiubItem As PosKitItemUsageEntry In Items
                decTotal += pkiubItem.LineItem.UnitPrice * pkiubItem.Quantity
            Next

            Return decTotal
        End Get
    End Property

    Public Sub New(pkPosKit As PosKit)
        _PosKit = pkPosKit
        _ID = pkPosKit.ID
        KitProductCode = pkPosKit.KitProductCode
    End Sub

    ''' <summary>
    ''' Groupable only when both refer to the same kit object and have the same number of usage
    ''' entries, and those entries are pairwise groupable in order. Order matters because entries
    ''' are compared by index.
    ''' </summary>
    Public Shared Function CanGroup(left As PosKitUsageEntry, right As PosKitUsageEntry) As Boolean
        If left.PosKit IsNot right.PosKit Then
            Return False
        ElseIf left.Items.Count <> right.Items.Count Then
            Return False
        End If

        For i As Integer = 0 To left.Items.Count - 1
            If Not PosKitItemUsageEntry.CanGroup(left.Items(i), right.Items(i)) Then Return False
        Next

        Return True
    End Function

    Public Overrides Function ToString() As String
        Dim lstItemStrings As New List(Of String)
        For Each pkiubItem As PosKitItemUsageEntry In Items
            lstItemStrings.Add("(" & pkiubItem.Quantity & "x" & pkiubItem.LineItem.SaleLineRow.Description & ")")
        Next

        ' Produces text such as "2 x ((1xCola), (2xChips))".
        Return KitQuantity & " x (" & String.Join(", ", lstItemStrings) & ")"
    End Function
End Class

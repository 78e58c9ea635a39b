' Caches the active pos kits and finds which kits a sale's lines can form. For each kit item, the
' cache holds the product barcodes that may fill it. LoadKits reads exclusions, products, kits and
' kit items over one SQL connection, resolves the barcodes and replaces the shared kit list; it
' must have run before GetMatches. GetMatches sums usable quantities per barcode, then lets each
' cached kit match repeatedly, each success consuming quantities. PosKitLineItemQuantity's Push,
' Pop and Apply let a kit attempt undo what it took when a later kit item fails.
Imports System.Data.SqlClient

Public Class PosKits

#Region "Local types"
    ''' <summary>
    ''' Product row used for barcode resolution. The nullable fields stay Nothing when the column is
    ''' DB null, and PosKitItem.Load treats Nothing as failing any criterion the kit item sets.
    ''' </summary>
    Private Class Product

        Public ReadOnly Property ProductCode As String

        Public ReadOnly Property Barcode As String

        Public ReadOnly Property CategoryID As Long?

        Public ReadOnly Property LocationID As Long?

        Public ReadOnly Property TypeID As Integer?

        Public ReadOnly Property Grade As String

        Public Shared Function LoadProducts(scConnection As SqlConnection) As List(Of Product)
            '
            Dim lstResults As New List(Of Product)
            '
            Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductCategoryID], [fldProductLocationID], [fldProductTypeID], [fldProductGrade] FROM [Product] WHERE [fldProductActive] = 1"
            Using sc As New SqlCommand(strSQL, scConnection)
                Using dr As SqlDataReader = sc.ExecuteReader
                    Try
                        Do While dr.Read
                            '
                            lstResults.Add(New Product(dr))
                            '
                        Loop
                    Finally
                        dr.Close()
                    End Try
                End Using
            End Using
            '
            Return lstResults
            '
        End Function

        Public Sub New(drReader As SqlDataReader)
            '
            ProductCode = drReader(0)
            Barcode = drReader(1)
            If Not drReader.IsDBNull(2) Then
                CategoryID = drReader(2)
            End If
            If Not drReader.IsDBNull(3) Then
                LocationID = drReader(3)
            End If
            If Not drReader.IsDBNull(4) Then
                TypeID = drReader(4)
            End If
            If Not drReader.IsDBNull(5) Then
                Grade = drReader(5)
            End If
            '
        End Sub

    End Class

    ''' <summary>
    ''' Remaining usable quantity of one barcode during matching, with a stack of saved values. Push
    ''' saves the current value, Pop restores the last saved one, and Apply drops the saved values
    ''' while keeping the current one. Example: 5, Push, subtract 2 gives 3. Pop then returns 5,
    ''' while Apply keeps 3 with an empty stack.
    ''' </summary>
    Private Class PosKitLineItemQuantity

        Private m_sQuantityStack As New Stack(Of Integer)

        Public Property Quantity As Integer

        Public Sub New(intQuantity As Integer)
            Me.Quantity = intQuantity
        End Sub

        Public Sub Push()
            m_sQuantityStack.Push(Me.Quantity)
        End Sub

        Public Sub Pop()
            ' Stack.Pop throws InvalidOperationException on an empty stack, so each Pop needs an
            ' earlier Push that no Apply has cleared.
            Me.Quantity = m_sQuantityStack.Pop
        End Sub

        Public Sub Apply()
            m_sQuantityStack.Clear()
        End Sub

    End Class

    Private Class PosKit

        ''' <summary>
        ''' Builds a kit from its record and the items found through the lookup by kit id. A kit
        ''' with no items gets an empty list, since a Lookup returns an empty sequence for a missing
        ''' key. Each item receives its excluded product codes, or Nothing when it has none.
        ''' </summary>
        Public Shared Function Load(pkPosKit As DbPcsPosKit, lPosKitItems As Lookup(Of Guid, DbPcsPosKitItem), lstProducts As List(Of Product), lExclusions As Lookup(Of Guid, String)) As PosKit
            '
            Dim lstKitItems As New List(Of PosKitItem)
            '
            'Load the pos kit items
            For Each pkiPosKitItem In lPosKitItems(pkPosKit.PosKitID)
                '
                'Double check if the pos kit id is the same
                If pkiPosKitItem.PosKitID <> pkPosKit.PosKitID Then Continue For
                '
                'Check if the pos kit item has an exclusion
                If lExclusions.Contains(pkiPosKitItem.PosKitItemID) Then
                    lstKitItems.Add(PosKitItem.Load(pkiPosKitItem, lstProducts, lExclusions(pkiPosKitItem.PosKitItemID).ToList))
                Else
                    lstKitItems.Add(PosKitItem.Load(pkiPosKitItem, lstProducts, Nothing))
                End If
                '
            Next

            '
            Return New PosKit(pkPosKit, lstKitItems)
            '
        End Function

#Region "Local types"

        Private Class PosKitItem

            Public ReadOnly Property Quantity As Integer

            Private m_pkiPosKitItem As DbPcsPosKitItem
            Private m_lstBarcodes As List(Of String)

            ''' <summary>
            ''' Collects the barcodes of products that either have exactly the kit item's product
            ''' code, or pass every criterion the kit item sets (category, location, type, grade).
            ''' Each set criterion requires an equal value on the product. Exclusions are checked
            ''' only on the criteria path, so an exact code match is added even if excluded. Each
            ''' barcode is kept once. Example: an item with category 10 and grade A accepts a
            ''' non-excluded product with category 10 and grade A, but not one with category 10 and
            ''' no grade.
            ''' </summary>
            Public Shared Function Load(pkiPosKitItem As DbPcsPosKitItem, lstProducts As List(Of Product), lstExclude As List(Of String)) As PosKitItem
                '
                Dim lstBarcodes As New List(Of String)
                '
                'Load items matching the product code of the kit item
                For Each prdProduct As Product In lstProducts
                    '
                    'Exact product code
                    If prdProduct.ProductCode = pkiPosKitItem.ProductCode Then
                        '
                        If Not lstBarcodes.Contains(prdProduct.Barcode) Then
                            lstBarcodes.Add(prdProduct.Barcode)
                        End If
                        '
                    Else
                        '
                        'No category, no location and no type code set: do not allow matching by "all"
                        If Not pkiPosKitItem.ProductCategoryID.HasValue AndAlso Not pkiPosKitItem.ProductLocationID.HasValue AndAlso Not pkiPosKitItem.ProductTypeID.HasValue AndAlso String.IsNullOrEmpty(pkiPosKitItem.ProductGrade) Then Continue For
                        '
                        'Category code set but does not match
                        If pkiPosKitItem.ProductCategoryID.HasValue Then
                            If Not prdProduct.CategoryID.HasValue Then Continue For
                            If prdProduct.CategoryID.Value <> pkiPosKitItem.ProductCategoryID Then Continue For
                        End If
                        '
                        'Location code set but does not match
                        If pkiPosKitItem.ProductLocationID.HasValue Then
                            If Not prdProduct.LocationID.HasValue Then Continue For
                            If prdProduct.LocationID.Value <> pkiPosKitItem.ProductLocationID Then Continue For
                        End If
                        '
                        'Type code set but does not match
                        If pkiPosKitItem.ProductTypeID.HasValue Then
                            If Not prdProduct.TypeID.HasValue Then Continue For
                            If prdProduct.TypeID.Value <> pkiPosKitItem.ProductTypeID Then Continue For
                        End If
                        '
                        'Grade set but does not match
                        If String.IsNullOrEmpty(pkiPosKitItem.ProductGrade) Then
                            'Specified grade is empty, so anything will pass the test
                        Else
                            'Kit item grade was not empty: if the product grade does not exist or is different, the product does not match
                            If prdProduct.Grade Is Nothing OrElse prdProduct.Grade <> pkiPosKitItem.ProductGrade Then Continue For
                        End If
                        '
                        'The item matched all of the locations that were not set.
                        If lstExclude Is Nothing OrElse Not lstExclude.Contains(prdProduct.ProductCode) Then
                            If Not lstBarcodes.Contains(prdProduct.Barcode) Then
                                lstBarcodes.Add(prdProduct.Barcode)
                            End If
                        End If
                        '
                    End If
                    '
                Next
                '
                Return New PosKitItem(pkiPosKitItem, lstBarcodes)
                '
            End Function

            Private Sub New(pkiPosKitItem As DbPcsPosKitItem, lstBarcodes As List(Of String))
                '
                Quantity = pkiPosKitItem.PosKitItemQty
                m_pkiPosKitItem = pkiPosKitItem
                m_lstBarcodes = lstBarcodes
                '
            End Sub

            ''' <summary>
            ''' Returns the first barcode, in dictionary order, that this item accepts and that
            ''' still holds the full required quantity. The quantity is never split across barcodes:
            ''' needing 3 with X:2 and Y:2 gives Nothing. Nothing is subtracted here;
            ''' PosKit.GetMatch does that.
            ''' </summary>
            Public Function GetMatch(dicLineItems As Dictionary(Of String, PosKitLineItemQuantity)) As KitSearchMatchItem
                '
                For Each kvpItem In dicLineItems
                    '
                    If m_lstBarcodes.Contains(kvpItem.Key) Then
                        If m_pkiPosKitItem.PosKitItemQty <= kvpItem.Value.Quantity Then
                            Return New KitSearchMatchItem(m_pkiPosKitItem, kvpItem.Key)
                        End If
                    End If
                    '
                Next
                Return Nothing
                '
            End Function

        End Class

#End Region

        Private m_pkPosKit As DbPcsPosKit

        Private lstKitItems As List(Of PosKitItem)

        Private Sub New(pkPosKit As DbPcsPosKit, lstKitItems As List(Of PosKitItem))
            m_pkPosKit = pkPosKit
            Me.lstKitItems = lstKitItems
        End Sub

        ''' <summary>
        ''' Tries to fill every kit item in order from the remaining quantities, subtracting as it
        ''' goes, so two items sharing a barcode cannot both count the same units. On success Apply
        ''' keeps the reductions; on the first unmatched item Pop restores every quantity. Example:
        ''' a kit of A x2 and B x1 with A:5 and B:1 succeeds, leaving A:3 and B:0. The next call
        ''' fails on B and leaves A at 3.
        ''' </summary>
        Public Function GetMatch(dicLineItems As Dictionary(Of String, PosKitLineItemQuantity)) As KitSearchMatch
            '
            'A kit that takes no quantity could match without end
            If Not Me.lstKitItems.Any(Function(ki) ki.Quantity > 0) Then Return Nothing
            '
            'Temporary list holding matching kit items
            Dim lstMatch As New List(Of KitSearchMatchItem)
            '
            'Push the quantities
            For Each kvpItem In dicLineItems
                kvpItem.Value.Push()
            Next
            '
            Dim blnMatch As Boolean = True
            For Each kiKitItem In Me.lstKitItems
                '
                'Try to find a match
                Dim ksmiItem As KitSearchMatchItem = kiKitItem.GetMatch(dicLineItems)
                If ksmiItem IsNot Nothing Then
                    '
                    'Possible item found
                    'Reduce the quantity
                    dicLineItems(ksmiItem.Barcode).Quantity -= kiKitItem.Quantity
                    '
                    'Add the item to the current list of matches
                    lstMatch.Add(ksmiItem)
                    '
                Else
                    blnMatch = False
                    Exit For
                End If
                '
            Next
            '
            If blnMatch Then
                '
                'All items were found
                'Commit the quantity
                For Each kvpItem In dicLineItems
                    kvpItem.Value.Apply()
                Next
                '
                'Create a match
                Return New KitSearchMatch(m_pkPosKit, lstMatch)
                '
            Else
                '
                'Kit items could not all be found
                'Reset the quantities
                For Each kvpItem In dicLineItems
                    kvpItem.Value.Pop()
                Next
                '
                Return Nothing
                '
            End If
            '
        End Function

    End Class

#End Region

#Region "Variables"

    ''' <summary>
    ''' Replaced as a whole by LoadKits. It is Nothing until LoadKits has run, and in that case the
    ''' For Each in GetMatches throws.
    ''' </summary>
    Private Shared ms_lstKits As List(Of PosKit)

#End Region

#Region "Caching"

    ''' <summary>
    ''' Opens its own connection from g_strConnectionString; the Using block disposes it even if
    ''' loading throws.
    ''' </summary>
    Public Shared Sub LoadKits()
        '
        Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
            scConnection.Open()
            LoadKits(scConnection)
            scConnection.Close()
        End Using
        '
    End Sub

    ''' <summary>
    ''' Expects an open connection. The new list is built fully before it is assigned, so a failure
    ''' partway leaves the previous cache in place. dtmNow is read once, so every kit is judged
    ''' against the same instant.
    ''' </summary>
    Public Shared Sub LoadKits(scConnection As SqlClient.SqlConnection)
        '
        Dim lstKits As New List(Of PosKit)
        '
        Dim dtmNow As DateTime = Date.Now
        '
        'Load all exclusions
        TimingMonitor.StartTiming("Load exclusions")
        ' Exclusions without a kit item id are dropped. The lookup maps each kit item id to its
        ' excluded product codes.
        Dim lExclusions As Lookup(Of Guid, String) = DbPcsPosKitItemExclude.LoadAllActive(scConnection, Nothing).Where(Function(pkie) pkie.PosKitItemID.HasValue).ToLookup(Function(pkie) pkie.PosKitItemID.Value, Function(pkie) pkie.ProductCode)
        TimingMonitor.EndTiming("Load exclusions")
        '
        'Load all products
        TimingMonitor.StartTiming("Load products")
        Dim lstProducts As List(Of Product) = Product.LoadProducts(scConnection)
        TimingMonitor.EndTiming("Load products")
        '
        'Load all pos kits
        TimingMonitor.StartTiming("Load pos kits")
        Dim lstPosKits As List(Of DbPcsPosKit) = DbPcsPosKit.LoadAllActive(scConnection, Nothing)
        TimingMonitor.EndTiming("Load pos kits")
        '
        'Load all pos kit items
        TimingMonitor.StartTiming("Load pos kit items")
        ' Grouping items by kit id lets PosKit.Load fetch one kit's items without scanning all
        ' items.
        Dim lPosKitItems As Lookup(Of Guid, DbPcsPosKitItem) = DbPcsPosKitItem.LoadAllActive(scConnection, Nothing).ToLookup(Function(pki) pki.PosKitID)
        TimingMonitor.EndTiming("Load pos kit items")
        '
        'Loop over all pos kits
        TimingMonitor.StartTiming("Pos kit search")
        ' Inactive kits are skipped. A date-dependent kit is skipped only when both dates are set
        ' and the current time lies outside them, bounds inclusive; with either date missing, the
        ' kit is kept.
        For Each pkPosKit In lstPosKits
            '
            'Is active?
            If Not pkPosKit.PosKitIsActive Then Continue For
            '
            'Does it need to be date checked?
            If pkPosKit.PosKitDateDependent AndAlso pkPosKit.PosKitStartDate IsNot Nothing AndAlso pkPosKit.PosKitEndDate IsNot Nothing AndAlso (dtmNow < pkPosKit.PosKitStartDate.Value OrElse dtmNow > pkPosKit.PosKitEndDate.Value) Then Continue For
            '
            'Add the kit to the list
            'Process the kit
            lstKits.Add(PosKit.Load(pkPosKit, lPosKitItems, lstProducts, lExclusions))
            '
        Next
        TimingMonitor.EndTiming("Pos kit search")
        '
        'Set the kits
        ms_lstKits = lstKits
        '
    End Sub

#End Region

#Region "Queries"

    ''' <summary>
    ''' Sums quantities per barcode over rows with no ParentIndex, no PosKitID and no PosKitItemID,
    ''' whose price still equals OrigPricePerItem. Other rows are ignored. Example: two qualifying
    ''' rows for barcode X with 2 and 3 give X:5. A new dictionary is built on each call, so
    ''' matching never changes the cached kits.
    ''' </summary>
    Private Shared Function GetUsableLineItems(dtSaleItems As dsSaleEntry.dtSaleLinesDataTable) As Dictionary(Of String, PosKitLineItemQuantity)
        '
        Dim dicItemQuantities As New Dictionary(Of String, PosKitLineItemQuantity)
        For Each drRow As dsSaleEntry.dtSaleLinesRow In dtSaleItems.Rows
            'If the item is not a parent, is not a pos kit item and the price is unaltered, consider the quantity for pos kits
            If drRow.IsParentIndexNull AndAlso drRow.IsPosKitIDNull AndAlso drRow.IsPosKitItemIDNull AndAlso drRow.OrigPricePerItem = drRow.PricePerItem Then
                If dicItemQuantities.ContainsKey(drRow.Barcode) Then
                    dicItemQuantities(drRow.Barcode).Quantity += drRow.Quantity
                Else
                    dicItemQuantities.Add(drRow.Barcode, New PosKitLineItemQuantity(drRow.Quantity))
                End If
            End If
        Next
        Return dicItemQuantities
        '
    End Function

    ''' <summary>
    ''' Calls each kit's GetMatch until it returns Nothing, so one kit can be found several times,
    ''' and kits earlier in the cache get first claim on shared quantities. A match equal to an
    ''' earlier one by IsEqual raises that one's KitCount instead of being added. Example: a kit
    ''' needing X x2 with X:5 matches twice, leaving X:1, and yields one entry with KitCount 2.
    ''' </summary>
    Public Shared Function GetMatches(dtSaleItems As dsSaleEntry.dtSaleLinesDataTable) As List(Of KitSearchMatch)
        '
        Dim lstMatches As New List(Of KitSearchMatch)
        '
        'Get all usable quantities of all barcodes
        TimingMonitor.StartTiming("GetUsableLineItems")
        Dim dicItemQuantities As Dictionary(Of String, PosKitLineItemQuantity) = GetUsableLineItems(dtSaleItems)
        TimingMonitor.EndTiming("GetUsableLineItems")
        '
        'Loop over all known pos kits
        TimingMonitor.StartTiming("Find kits")
        For Each pkPosKit In ms_lstKits
            '
            'Get matches
            Do While True
                Dim ksmMatch As KitSearchMatch = pkPosKit.GetMatch(dicItemQuantities)
                If ksmMatch Is Nothing Then Exit Do
                '
                Dim blnMatchExists As Boolean = False
                For Each ksmExistingMatch In lstMatches
                    If ksmExistingMatch.IsEqual(ksmMatch) Then
                        'Same match was found: update the count
                        ksmExistingMatch.IncrementCount()
                        '
                        'Set indicator to true
                        blnMatchExists = True
                        Exit For
                    End If
                Next
                '
                'If match did not exist, add it
                If Not blnMatchExists Then
                    lstMatches.Add(ksmMatch)
                End If
            Loop
        Next
        TimingMonitor.EndTiming("Find kits")
        '
        Return lstMatches
        '
    End Function

#End Region

End Class

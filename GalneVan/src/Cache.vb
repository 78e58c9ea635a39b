' Holds shared in-memory copies of reference data read from SQL Server: products with their
' barcodes and suppliers, kits, price breaks, customers, discounts, specials, product options and
' addons. Each data group has its own CacheAccessManager, and when that manager raises
' RequestLoadData the matching handler here builds the lists and the lookups derived from them and
' stores them in shared fields. The public properties call the group's WaitForDataReady before
' handing back a field, while Refresh, BackgroundRefresh, WaitForDataReady and ClearCache act on
' all eight managers at once. Kits depend on products: the kit handler waits on the product
' manager because kit items are matched against the product dictionary.
Imports System.Data.SqlClient
Friend Class Cache

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below attach each RequestLoadData handler to its
    ''' manager; this one guards the three product fields, and the kit handler also waits on it.
    ''' </summary>
    Private Shared WithEvents m_camProduct As New CacheAccessManager("ProductCache")
    Private Shared WithEvents m_camPosKit As New CacheAccessManager("KitCache")
    Private Shared WithEvents m_camPriceBreak As New CacheAccessManager("PriceBreakCache")
    Private Shared WithEvents m_camCustomer As New CacheAccessManager("CustomerCache")
    ''' <summary>
    ''' One manager guards three fields here: the discount type list, the discount reason list and
    ''' the ID dictionary built from the type list.
    ''' </summary>
    Private Shared WithEvents m_camDiscounts As New CacheAccessManager("DiscountCache")
    Private Shared WithEvents m_camSpecials As New CacheAccessManager("SpecialCache")
    Private Shared WithEvents m_camProductOptions As New CacheAccessManager("ProductOptionsCache")
    Private Shared WithEvents m_camProductAddons As New CacheAccessManager("ProductAddonsCache")

    Private Shared m_lstProducts As List(Of Product)
    ''' <summary>
    ''' Maps every known barcode, main or extra, to a product code; see
    ''' LoadBarcodeToProductCodeDictionary for which product wins when a barcode is shared.
    ''' </summary>
    Private Shared m_dicBarcodeToProductCode As Dictionary(Of String, String)
    Private Shared m_dicProductsByCode As Dictionary(Of String, Product)
    Private Shared m_lstPosKits As List(Of PosKit)
    Private Shared m_lstPriceBreaks As List(Of PosPriceBreak)
    Private Shared m_lstCustomers As List(Of DbPcsCustomer)
    Private Shared m_lstDiscountTypes As List(Of DbPcsDiscountType)
    Private Shared m_dicDiscountTypesByID As Dictionary(Of Long, DbPcsDiscountType)
    Private Shared m_lstDiscountReasons As List(Of DbPcsDiscountReason)
    Private Shared m_lstSpecials As List(Of Special)
    Private Shared m_dicSpecialsByCode As Dictionary(Of String, Special)
    ''' <summary>
    ''' Lookup indexing with a code that has no options gives an empty sequence rather than
    ''' throwing, so callers can index with any product code.
    ''' </summary>
    Private Shared m_lProductOptionsByCode As Lookup(Of String, ProductOption)
    Private Shared m_lProductAddonsByCode As Lookup(Of String, DbPcsPosProductAddon)

    ''' <summary>
    ''' Each data property below follows the same pattern: wait on the group's manager, then return
    ''' the shared field as it stands after the wait.
    ''' </summary>
    Public Shared ReadOnly Property Products As List(Of Product)
        Get
            m_camProduct.WaitForDataReady()
            Return m_lstProducts
        End Get
    End Property

    Public Shared ReadOnly Property BarcodeToProductCode As Dictionary(Of String, String)
        Get
            m_camProduct.WaitForDataReady()
            Return m_dicBarcodeToProductCode
        End Get
    End Property

    Public Shared ReadOnly Property ProductsByCode As Dictionary(Of String, Product)
        Get
            m_camProduct.WaitForDataReady()
            Return m_dicProductsByCode
        End Get
    End Property

    Public Shared ReadOnly Property PosKits As List(Of PosKit)
        Get
            m_camPosKit.WaitForDataReady()
            Return m_lstPosKits
        End Get
    End Property

    Public Shared ReadOnly Property PriceBreaks As List(Of PosPriceBreak)
        Get
            m_camPriceBreak.WaitForDataReady()
            Return m_lstPriceBreaks
        End Get
    End Property

    Public Shared ReadOnly Property Customers As List(Of DbPcsCustomer)
        Get
            m_camCustomer.WaitForDataReady()
            Return m_lstCustomers
        End Get
    End Property

    Public Shared ReadOnly Property DiscountTypes As List(Of DbPcsDiscountType)
        Get
            m_camDiscounts.WaitForDataReady()
            Return m_lstDiscountTypes
        End Get
    End Property

    Public Shared ReadOnly Property DiscountTypesByID As Dictionary(Of Long, DbPcsDiscountType)
        Get
            m_camDiscounts.WaitForDataReady()
            Return m_dicDiscountTypesByID
        End Get
    End Property

    Public Shared ReadOnly Property DiscountReasons As List(Of DbPcsDiscountReason)
        Get
            m_camDiscounts.WaitForDataReady()
            Return m_lstDiscountReasons
        End Get
    End Property

    Public Shared ReadOnly Property Specials As List(Of Special)
        Get
            m_camSpecials.WaitForDataReady()
            Return m_lstSpecials
        End Get
    End Property

    Public Shared ReadOnly Property SpecialsByCode As Dictionary(Of String, Special)
        Get
            m_camSpecials.WaitForDataReady()
            Return m_dicSpecialsByCode
        End Get
    End Property

    Public Shared ReadOnly Property ProductOptionsByCode As Lookup(Of String, ProductOption)
        Get
            m_camProductOptions.WaitForDataReady()
            Return m_lProductOptionsByCode
        End Get
    End Property

    Public Shared ReadOnly Property ProductAddonByCode As Lookup(Of String, DbPcsPosProductAddon)
        Get
            m_camProductAddons.WaitForDataReady()
            Return m_lProductAddonsByCode
        End Get
    End Property

    ''' <summary>
    ''' The state properties read the manager's State directly and do not wait, so they can be
    ''' polled while a load is still running.
    ''' </summary>
    Public Shared ReadOnly Property ProductsSate As CacheAccessManager.CacheState
        Get
            Return m_camProduct.State
        End Get
    End Property

    Public Shared ReadOnly Property KitsState As CacheAccessManager.CacheState
        Get
            Return m_camPosKit.State
        End Get
    End Property

    Public Shared ReadOnly Property PriceBreaksState As CacheAccessManager.CacheState
        Get
            Return m_camPriceBreak.State
        End Get
    End Property

    Public Shared ReadOnly Property CustomersState As CacheAccessManager.CacheState
        Get
            Return m_camCustomer.State
        End Get
    End Property

    Public Shared ReadOnly Property DiscountsState As CacheAccessManager.CacheState
        Get
            Return m_camDiscounts.State
        End Get
    End Property


    Public Shared ReadOnly Property SpecialsState As CacheAccessManager.CacheState
        Get
            Return m_camSpecials.State
        End Get
    End Property

    Public Shared ReadOnly Property ProductOptionsState As CacheAccessManager.CacheState
        Get
            Return m_camProductOptions.State
        End Get
    End Property

    Public Shared ReadOnly Property ProductAddonsState As CacheAccessManager.CacheState
        Get
            Return m_camProductAddons.State
        End Get
    End Property

    ''' <summary>
    ''' Reads m_dicBarcodeToProductCode directly rather than through the property, so there is no
    ''' wait; the product cache must already be loaded, because after ClearCache or before the first
    ''' load the field is Nothing. An unknown barcode returns Nothing.
    ''' </summary>
    Public Shared Function GetProductByBarcode(strBarcode As String) As Product
        If m_dicBarcodeToProductCode.ContainsKey(strBarcode) = True Then Return GetProductByCode(m_dicBarcodeToProductCode(strBarcode))
        Return Nothing
    End Function

    ''' <summary>
    ''' Like GetProductByBarcode this skips the wait and needs the product cache loaded; an unknown
    ''' code returns Nothing.
    ''' </summary>
    Public Shared Function GetProductByCode(strProductCode As String) As Product
        If m_dicProductsByCode.ContainsKey(strProductCode) = True Then Return m_dicProductsByCode(strProductCode)
        Return Nothing
    End Function

    ''' <summary>
    ''' Goes through the Customers property, so it waits for the customer load, then scans linearly
    ''' and returns the first customer whose ID matches, or Nothing when none does.
    ''' </summary>
    Public Shared Function GetCustomerByID(lngCustomerID As Long) As DbPcsCustomer
        For Each pcCustomer In Customers
            If pcCustomer.fldCustomerID = lngCustomerID Then
                Return pcCustomer
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Unlike Refresh, every manager is first marked not loaded and the call returns without
    ''' waiting on any of them.
    ''' </summary>
    Public Shared Sub BackgroundRefresh()
        m_camProduct.MarkNotLoaded()
        m_camPosKit.MarkNotLoaded()
        m_camPriceBreak.MarkNotLoaded()
        m_camCustomer.MarkNotLoaded()
        m_camDiscounts.MarkNotLoaded()
        m_camSpecials.MarkNotLoaded()
        m_camProductOptions.MarkNotLoaded()
        m_camProductAddons.MarkNotLoaded()

        m_camProduct.AsyncRefreshData()
        m_camPosKit.AsyncRefreshData()
        m_camPriceBreak.AsyncRefreshData()
        m_camCustomer.AsyncRefreshData()
        m_camDiscounts.AsyncRefreshData()
        m_camSpecials.AsyncRefreshData()
        m_camProductOptions.AsyncRefreshData()
        m_camProductAddons.AsyncRefreshData()
    End Sub

    ''' <summary>
    ''' All eight refreshes are requested before the first wait, so waiting on one group does not
    ''' hold up requesting the others; the call returns only after every group reports ready.
    ''' </summary>
    Public Shared Sub Refresh()
        m_camProduct.AsyncRefreshData()
        m_camPosKit.AsyncRefreshData()
        m_camPriceBreak.AsyncRefreshData()
        m_camCustomer.AsyncRefreshData()
        m_camDiscounts.AsyncRefreshData()
        m_camSpecials.AsyncRefreshData()
        m_camProductOptions.AsyncRefreshData()
        m_camProductAddons.AsyncRefreshData()
        m_camProduct.WaitForDataReady()
        m_camPosKit.WaitForDataReady()
        m_camPriceBreak.WaitForDataReady()
        m_camCustomer.WaitForDataReady()
        m_camDiscounts.WaitForDataReady()
        m_camSpecials.WaitForDataReady()
        m_camProductOptions.WaitForDataReady()
        m_camProductAddons.WaitForDataReady()
    End Sub

    ''' <summary>
    ''' Blocks until every group is ready, in a fixed order; the total wait is set by the slowest
    ''' group.
    ''' </summary>
    Public Shared Sub WaitForDataReady()
        m_camProduct.WaitForDataReady()
        m_camPosKit.WaitForDataReady()
        m_camPriceBreak.WaitForDataReady()
        m_camCustomer.WaitForDataReady()
        m_camDiscounts.WaitForDataReady()
        m_camSpecials.WaitForDataReady()
        m_camProductOptions.WaitForDataReady()
        m_camProductAddons.WaitForDataReady()
    End Sub

    ''' <summary>
    ''' Each manager is marked not loaded before its fields are set to Nothing. Afterwards
    ''' GetProductByBarcode, GetProductByCode and RebuildBarcodeList, which read fields without
    ''' waiting, must not run until the data has been loaded again.
    ''' </summary>
    Public Shared Sub ClearCache()
        m_camProduct.MarkNotLoaded()
        m_lstProducts = Nothing
        m_dicBarcodeToProductCode = Nothing
        m_dicProductsByCode = Nothing
        m_camPosKit.MarkNotLoaded()
        m_lstPosKits = Nothing
        m_camPriceBreak.MarkNotLoaded()
        m_lstPriceBreaks = Nothing
        m_camCustomer.MarkNotLoaded()
        m_lstCustomers = Nothing
        m_camDiscounts.MarkNotLoaded()
        m_lstDiscountTypes = Nothing
        m_lstDiscountReasons = Nothing
        m_dicDiscountTypesByID = Nothing
        m_camSpecials.MarkNotLoaded()
        m_lstSpecials = Nothing
        m_dicSpecialsByCode = Nothing
        m_camProductOptions.MarkNotLoaded()
        m_lProductOptionsByCode = Nothing
        m_camProductAddons.MarkNotLoaded()
        m_lProductAddonsByCode = Nothing
    End Sub

    ''' <summary>
    ''' Rebuilds only the barcode map from the current m_lstProducts, leaving ProductsByCode
    ''' untouched; it does not wait on the manager, so products must already be loaded.
    ''' </summary>
    Public Shared Sub RebuildBarcodeList()
        m_dicBarcodeToProductCode = LoadBarcodeToProductCodeDictionary()
    End Sub

#Region "m_camProduct"

    ''' <summary>
    ''' Order matters: both dictionary builders iterate m_lstProducts, so the list has to be
    ''' assigned first.
    ''' </summary>
    Private Shared Sub m_camProduct_RequestLoadData(sender As Object, e As System.EventArgs) Handles m_camProduct.RequestLoadData
        m_lstProducts = LoadProducts()
        m_dicBarcodeToProductCode = LoadBarcodeToProductCodeDictionary()
        m_dicProductsByCode = LoadProductsByCode()
    End Sub

#End Region
#Region "m_camPosKit"

    Private Shared Sub m_camPosKit_RequestLoadData(sender As Object, e As System.EventArgs) Handles m_camPosKit.RequestLoadData
        ' LoadPosKits reads m_dicProductsByCode to find each kit's product and the items' matching
        ' products, so kit loading cannot start until products are ready.
        m_camProduct.WaitForDataReady()
        m_lstPosKits = LoadPosKits()
    End Sub

#End Region
#Region "m_camPriceBreak"

    Private Shared Sub m_camPriceBreak_RequestLoadData(sender As Object, e As System.EventArgs) Handles m_camPriceBreak.RequestLoadData
        m_lstPriceBreaks = LoadPriceBreaks()
    End Sub

#End Region
#Region "m_camCustomer"

    Private Shared Sub m_camCustomer_RequestLoadData(sender As Object, e As System.EventArgs) Handles m_camCustomer.RequestLoadData
        m_lstCustomers = LoadCustomers()
    End Sub

#End Region
#Region "m_camDiscounts"

    Private Shared Sub m_camDiscounts_RequestLoadData(sender As Object, e As System.EventArgs) Handles m_camDiscounts.RequestLoadData
        ' The type and reason loads share one open connection; the ID dictionary comes last
        ' because it is built from m_lstDiscountTypes in memory and needs no connection.
        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()
            m_lstDiscountTypes = LoadDiscountTypes(scConnection)
            m_lstDiscountReasons = LoadDiscountReasons(scConnection)
            m_dicDiscountTypesByID = LoadDiscountTypesByID()
            scConnection.Close()
        End Using
    End Sub

    Private Shared Sub m_camSpecials_RequestLoadData(sender As Object, e As System.EventArgs) Handles m_camSpecials.RequestLoadData
        m_lstSpecials = LoadSpecials()
        ' LoadSpecialsByCode groups m_lstSpecials, so it has to run after the list is assigned.
        m_dicSpecialsByCode = LoadSpecialsByCode()
    End Sub

    Private Shared Sub m_camProductOptions_RequestLoadData(sender As Object, e As System.EventArgs) Handles m_camProductOptions.RequestLoadData
        m_lProductOptionsByCode = LoadProductOptionsByCode()
    End Sub

#End Region

    Private Shared Sub m_camProductAddons_RequestLoadData(sender As Object, e As System.EventArgs) Handles m_camProductAddons.RequestLoadData
        m_lProductAddonsByCode = LoadProductAddonsByCode()
    End Sub

    ''' <summary>
    ''' Category, type and location IDs are turned into ID-to-description dictionaries, and supplier
    ''' and barcode data into per-product dictionaries, all on one connection, before
    ''' Product.LoadAllActive receives them. Dictionary.Add throws on a repeated ID, so each of
    ''' those tables must have unique IDs.
    ''' </summary>
    Private Shared Function LoadProducts() As List(Of Product)
        Dim dicProductCategories As New Dictionary(Of Int32, String)
        Dim dicProductTypes As New Dictionary(Of Int32, String)
        Dim dicProductLocations As New Dictionary(Of Int64, String)
        Dim lstProductSuppliers As New List(Of ProductSupplier)

        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()

            For Each oProductCategory As DbPcsProductCategory In DbPcsProductCategory.LoadAll(scConnection, Nothing)
                dicProductCategories.Add(oProductCategory.fldProductCategoryID, oProductCategory.fldProductCategoryDescription)
            Next

            For Each oProductType As DbPcsProductType In DbPcsProductType.LoadAll(scConnection, Nothing)
                dicProductTypes.Add(oProductType.fldProductTypeID, oProductType.fldProductTypeDescription)
            Next

            For Each oProductLocation As DbPcsProductLocation In DbPcsProductLocation.LoadAll(scConnection, Nothing)
                dicProductLocations.Add(oProductLocation.fldProductLocationID, oProductLocation.fldProductLocationDescription)
            Next

            Dim productSuppliers = GetProductSupplierDictionary(scConnection)
            Dim productBarcodes = GetProductBarcodesDictionary(scConnection)

            ' The result is assigned to the function name inside the Using block, so the
            ' connection is disposed before the function returns it.
            LoadProducts = Product.LoadAllActive(scConnection, dicProductCategories, dicProductTypes, dicProductLocations, productSuppliers, productBarcodes)

            scConnection.Close()
        End Using
    End Function

    ''' <summary>
    ''' Builds product code to supplier entries in three passes: supplier code to name, product code
    ''' to its distinct supplier codes, and (product code, supplier) to distinct supplier-specific
    ''' codes taken from barcode rows.
    ''' </summary>
    Private Shared Function GetProductSupplierDictionary(scConnection As SqlConnection) As Dictionary(Of String, List(Of ProductSupplier))

        Dim productSuppliers = New Dictionary(Of String, List(Of ProductSupplier))
        Dim suppliers = New Dictionary(Of String, String)

        ' Only active suppliers are put in this map, and product-supplier links whose supplier is
        ' missing from it are dropped further down.
        For Each supplier In DbPcsSupplier.LoadAllActive(scConnection)
            suppliers.Add(supplier.fldSupplierCode, supplier.fldSupplierName)
        Next

        Dim codedProductSuppliers = New Dictionary(Of String, List(Of String))
        For Each dbProductSupplier In DbPcsProductSupplier.LoadAllActive(scConnection)
            If codedProductSuppliers.ContainsKey(dbProductSupplier.fldProductCode) Then
                If Not codedProductSuppliers(dbProductSupplier.fldProductCode).Contains(dbProductSupplier.fldSupplierCode) Then
                    codedProductSuppliers(dbProductSupplier.fldProductCode).Add(dbProductSupplier.fldSupplierCode)
                End If
            Else
                codedProductSuppliers.Add(dbProductSupplier.fldProductCode, New List(Of String) From {dbProductSupplier.fldSupplierCode})
            End If
        Next

        ' cache all specific supplier codes against the tuple (product code, supplier code)

        Dim codes = New Dictionary(Of Tuple(Of String, String), List(Of String))

        ' scan barcodes for specific supplier codes and cache against the tuple (product code, supplier code)

        For Each dbProductBarcode In DbPcsProductBarcode.LoadAll(scConnection)
            ' Barcode rows without a supplier-specific code are ignored; the key pairs the product
            ' code with the row's alternate supplier, which is matched later against the supplier
            ' codes from the product-supplier links.
            If Not String.IsNullOrEmpty(dbProductBarcode.fldProductAltSupplierCode) Then
                ' Tuple(Of String, String) compares by value, so the new tuple built later from
                ' the same two strings finds this entry.
                Dim tplKey = New Tuple(Of String, String)(dbProductBarcode.fldProductCode, dbProductBarcode.fldProductAltSupplier)
                Dim lst As List(Of String)
                If codes.ContainsKey(tplKey) Then
                    lst = codes(tplKey)
                Else
                    lst = New List(Of String)
                    codes.Add(tplKey, lst)
                End If
                If Not lst.Contains(dbProductBarcode.fldProductAltSupplierCode) Then
                    lst.Add(dbProductBarcode.fldProductAltSupplierCode)
                End If
            End If
        Next

        Dim productSupplierList As List(Of ProductSupplier)

        ' Worked example: product P linked to suppliers S1 and S2, with barcode rows giving codes
        ' A and B for (P, S1), yields P -> [S1 name/A, S1 name/B, S2 name/empty code]. A product
        ' whose links all point at unknown suppliers still gets a key, with an empty list.
        For Each codedProductSupplier In codedProductSuppliers

            If productSuppliers.ContainsKey(codedProductSupplier.Key) Then
                productSupplierList = productSuppliers(codedProductSupplier.Key)
            Else
                productSupplierList = New List(Of ProductSupplier)
                productSuppliers.Add(codedProductSupplier.Key, productSupplierList)
            End If

            For Each productSupplierCode In codedProductSupplier.Value

                If suppliers.ContainsKey(productSupplierCode) Then

                    Dim productSupplierName = suppliers(productSupplierCode)

                    Dim tplKey = New Tuple(Of String, String)(codedProductSupplier.Key, productSupplierCode)

                    ' product specific supplier codes may exist for this supplier
                    If codes.ContainsKey(tplKey) AndAlso codes(tplKey).Count > 0 Then
                        ' specific supplier codes exist for this product/supplier
                        For Each altSupplierCode In codes(tplKey)
                            ' add each specific supplier code found
                            productSupplierList.Add(New ProductSupplier(productSupplierName, altSupplierCode))
                        Next
                    Else
                        ' no specific supplier codes exist for this product/supplier, so add the supplier with an empty code
                        productSupplierList.Add(New ProductSupplier(productSupplierName, String.Empty))
                    End If

                End If

            Next

        Next

        Return productSuppliers

    End Function

    ''' <summary>
    ''' Maps each product code to its alternate barcodes. A product appears even when all its rows
    ''' have no alternate barcode; only Nothing is skipped, so empty strings and repeats are kept.
    ''' </summary>
    Private Shared Function GetProductBarcodesDictionary(scConnection As SqlConnection) As Dictionary(Of String, List(Of String))

        Dim productBarcodes = New Dictionary(Of String, List(Of String))

        Dim lst As List(Of String)

        For Each barcode As ProductBarcode In ProductBarcode.LoadAll(scConnection)
            If productBarcodes.ContainsKey(barcode.ProductCode) Then
                lst = productBarcodes(barcode.ProductCode)
            Else
                lst = New List(Of String)
                productBarcodes.Add(barcode.ProductCode, lst)
            End If
            If barcode.ProductAltBarcode IsNot Nothing Then
                lst.Add(barcode.ProductAltBarcode)
            End If
        Next

        Return productBarcodes
    End Function

    ''' <summary>
    ''' Main barcodes go in first and a later product overwrites an earlier one with the same
    ''' barcode; extra barcodes are added only when not already present, so a main barcode always
    ''' beats an extra one. Example: if A's main barcode is 111 and B lists 111 as an extra, 111
    ''' maps to A.
    ''' </summary>
    Private Shared Function LoadBarcodeToProductCodeDictionary() As Dictionary(Of String, String)
        Dim dicBcToPC As New Dictionary(Of String, String)

        For Each oProduct In m_lstProducts

            ' A product's Barcode must not be Nothing, since a Nothing key makes ContainsKey throw
            ' ArgumentNullException.
            If dicBcToPC.ContainsKey(oProduct.Barcode) = True Then
                dicBcToPC(oProduct.Barcode) = oProduct.ProductCode
            Else
                dicBcToPC.Add(oProduct.Barcode, oProduct.ProductCode)
            End If

        Next

        For Each oProduct In m_lstProducts

            If Not oProduct.ExtraBarcodes Is Nothing Then
                If oProduct.ExtraBarcodes.Count > 0 Then
                    For Each extraBarcode In oProduct.ExtraBarcodes
                        If Not dicBcToPC.ContainsKey(extraBarcode) Then
                            dicBcToPC.Add(extraBarcode, oProduct.ProductCode)
                        End If
                    Next
                End If
            End If

        Next

        Return dicBcToPC
    End Function

    ''' <summary>
    ''' Product codes must be unique: a repeated code calls Debugger.Break, and the Add after it
    ''' then throws ArgumentException, which stops the product load.
    ''' </summary>
    Private Shared Function LoadProductsByCode() As Dictionary(Of String, Product)
        Dim dicPbC As New Dictionary(Of String, Product)

        For Each oProduct In m_lstProducts
            If dicPbC.ContainsKey(oProduct.ProductCode) = True Then
                Debugger.Break()
            End If
            dicPbC.Add(oProduct.ProductCode, oProduct)
        Next

        Return dicPbC
    End Function

    ''' <summary>
    ''' Reads kits, their items grouped by kit ID, and exclusions grouped by kit item ID on one
    ''' connection, then resolves each item to the cached products it can stand for. This needs
    ''' m_dicProductsByCode to be loaded first.
    ''' </summary>
    Private Shared Function LoadPosKits() As List(Of PosKit)
        Dim lstKits As New List(Of PosKit)
        Dim lstPosKits As List(Of DbPcsPosKit)
        Dim lPosKitItemsByPosKit As Lookup(Of Guid, DbPcsPosKitItem)
        Dim dPosKitExcludeProducts As New Dictionary(Of Guid, List(Of String))
        Dim lstExcludeProductCodes As List(Of String)

        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()

            lstPosKits = DbPcsPosKit.LoadAllActive(scConnection)
            lPosKitItemsByPosKit = DbPcsPosKitItem.LoadAllActive(scConnection).ToLookup(Function(pki) pki.PosKitID)
            For Each pkie As DbPcsPosKitItemExclude In DbPcsPosKitItemExclude.LoadAllActive(scConnection)
                ' PosKitItemID is read with .Value, so every exclusion row must carry a kit item
                ' ID or InvalidOperationException is thrown.
                If dPosKitExcludeProducts.ContainsKey(pkie.PosKitItemID.Value) Then
                    dPosKitExcludeProducts(pkie.PosKitItemID.Value).Add(pkie.ProductCode)
                Else
                    dPosKitExcludeProducts.Add(pkie.PosKitItemID.Value, New List(Of String) From {pkie.ProductCode})
                End If
            Next

            scConnection.Close()
        End Using

        For Each pkKit As DbPcsPosKit In lstPosKits
            ' Add Kit to Cache
            If m_dicProductsByCode.ContainsKey(pkKit.ProductCode) = True Then
                Dim pkKitCache = New PosKit(pkKit, m_dicProductsByCode(pkKit.ProductCode))

                ' Go through Each Item In Kit
                For Each pkiKitItem As DbPcsPosKitItem In lPosKitItemsByPosKit(pkKit.PosKitID)
                    Dim pkiKitItemCache = New PosKitItem(pkiKitItem)

                    lstExcludeProductCodes = If(dPosKitExcludeProducts.ContainsKey(pkiKitItem.PosKitItemID), dPosKitExcludeProducts(pkiKitItem.PosKitItemID), Nothing)

                    ' Check Every Product that matches this criteria 
                    For Each pProduct As Product In From pkpe In m_dicProductsByCode Where MatchItem(pkiKitItemCache, pkpe.Value, pkKitCache.AllowInterchange And pkiKitItemCache.AllowInterchange) = True Select pkpe.Value
                        ' An excluded code is dropped even when it matched exactly by product
                        ' code.
                        If lstExcludeProductCodes Is Nothing OrElse Not lstExcludeProductCodes.Contains(pProduct.ProductCode) Then
                            pkiKitItemCache.MatchingProducts.Add(pProduct)
                        End If
                    Next

                    pkKitCache.Items.Add(pkiKitItemCache)
                Next

                lstKits.Add(pkKitCache)
            End If
        Next

        Return lstKits
    End Function

    ''' <summary>
    ''' An exact product code match always counts. Otherwise, with interchange allowed, any single
    ''' criterion that is set and equal is enough, because the checks are ORed: an item with
    ''' category 5 and grade A matches a product of category 5 and grade B. An item with no criteria
    ''' set matches only by code.
    ''' </summary>
    Private Shared Function MatchItem(pkiEntry As PosKitItem, pProduct As Product, blnKitAllowInterchange As Boolean) As Boolean
        If pkiEntry.ProductCode = pProduct.ProductCode Then Return True

        If blnKitAllowInterchange = True AndAlso pkiEntry.AllowInterchange Then
            If pkiEntry.CategoryID IsNot Nothing OrElse _
               pkiEntry.TypeID IsNot Nothing OrElse _
               pkiEntry.LocationID IsNot Nothing OrElse _
               pkiEntry.Grade IsNot Nothing Then
                If pkiEntry.CategoryID IsNot Nothing AndAlso pkiEntry.CategoryID = pProduct.CategoryID Then Return True
                If pkiEntry.TypeID IsNot Nothing AndAlso pkiEntry.TypeID = pProduct.TypeID Then Return True
                If pkiEntry.LocationID IsNot Nothing AndAlso pkiEntry.LocationID = pProduct.LocationID Then Return True
                If pkiEntry.Grade IsNot Nothing AndAlso pkiEntry.Grade = pProduct.Grade Then Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' The day-of-week and date checks use one DateTime.Now taken at load time, so the list shows
    ''' what was valid then and is not updated until the next refresh.
    ''' </summary>
    Private Shared Function LoadPriceBreaks() As List(Of PosPriceBreak)
        Dim lstPriceBreaks As New List(Of PosPriceBreak)
        Dim dtNow As DateTime = DateTime.Now
        ' DayOfWeek numbers Sunday as 0, so adding one gives 1 for Sunday through 7 for Saturday;
        ' on a Wednesday (3) the value is "4".
        Dim strTodayNum As String = (dtNow.DayOfWeek + 1).ToString()

        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()

            For Each pcpb In DbPcsPosPriceBreak.LoadAllActive(scConnection)

                ' Date limits are applied only when both start and end are set: the break is
                ' skipped once the end has been reached or before the start. If either date is
                ' missing, no date check is made.
                If pcpb.StartDate IsNot Nothing AndAlso pcpb.EndDate IsNot Nothing AndAlso (pcpb.EndDate <= dtNow OrElse pcpb.StartDate > dtNow) Then
                    Continue For
                End If
                If pcpb.AvailableDays.Contains(strTodayNum) Then
                    Dim pcpbPriceBreak As New PosPriceBreak(pcpb)

                    ' All active quantity rows are fetched again for every break that passes and
                    ' then filtered by ID, so the number of queries grows with the number of
                    ' breaks.
                    For Each dbPosPriceBreakQuantity In DbPcsPosPriceBreakQuantity.LoadAllActive(scConnection)
                        If dbPosPriceBreakQuantity.PriceBreakID = pcpb.PriceBreakID Then
                            pcpbPriceBreak.Quantities.Add(New PosPriceBreakQuantity(dbPosPriceBreakQuantity))
                        End If
                    Next
                    ' A break with no quantities is dropped, which guarantees that each kept break
                    ' has at least one quantity for the final sort to index.
                    If pcpbPriceBreak.Quantities.Count > 0 Then
                        ' Quantities are sorted ascending by unit price including GST, so the last
                        ' entry holds the highest unit price.
                        pcpbPriceBreak.Quantities.Sort(Function(l, r) l.PriceEachIncGst.CompareTo(r.PriceEachIncGst))
                        lstPriceBreaks.Add(pcpbPriceBreak)
                    End If
                End If
            Next

            scConnection.Close()
        End Using

        ' Breaks are ordered by the highest unit price in each one (their last quantity after the
        ' earlier sort), lowest first; e.g. breaks topping out at 4.50 and 3.00 are ordered 3.00
        ' then 4.50.
        lstPriceBreaks.Sort(Function(l, r) l.Quantities(l.Quantities.Count - 1).PriceEachIncGst.CompareTo(r.Quantities(r.Quantities.Count - 1).PriceEachIncGst))

        Return lstPriceBreaks
    End Function

    Private Shared Function LoadCustomers() As List(Of DbPcsCustomer)
        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()
            Dim lstDbPcsCustomers = DbPcsCustomer.LoadAllActive(scConnection)
            scConnection.Close()
            ' Returning inside Using still disposes the connection; the Close just before it only
            ' closes the connection earlier.
            Return lstDbPcsCustomers
        End Using
    End Function

    Private Shared Function LoadDiscountTypes(scConnection As SqlConnection) As List(Of DbPcsDiscountType)
        Return DbPcsDiscountType.LoadAllActive(scConnection)
    End Function
    Private Shared Function LoadDiscountReasons(scConnection As SqlConnection) As List(Of DbPcsDiscountReason)
        Return DbPcsDiscountReason.LoadAllActive(scConnection)
    End Function
    Private Shared Function LoadDiscountTypesByID() As Dictionary(Of Long, DbPcsDiscountType)
        ' ToDictionary throws ArgumentException if two discount types share an ID, so the discount
        ' load fails on duplicates.
        Return (From dt As DbPcsDiscountType In m_lstDiscountTypes Select dt).ToDictionary(Function(dt) dt.fldDiscountTypeID)
    End Function

    ''' <summary>
    ''' Each bound is checked on its own: a special is dropped if its end has been reached or its
    ''' start is still ahead, and a missing bound leaves that side open. Like price breaks, this
    ''' uses the time of loading.
    ''' </summary>
    Private Shared Function LoadSpecials() As List(Of Special)
        Dim lstSpecials As New List(Of Special)
        Dim dtNow As DateTime = DateTime.Now

        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()

            For Each ppos In DbPcsPosOnSpecial.LoadAvailable(scConnection)

                If ppos.DateEnd IsNot Nothing AndAlso (ppos.DateEnd <= dtNow) Then
                    Continue For
                End If
                If ppos.DateStart IsNot Nothing AndAlso (ppos.DateStart > dtNow) Then
                    Continue For
                End If
                lstSpecials.Add(New Special(ppos))
            Next

            scConnection.Close()
        End Using

        Return lstSpecials
    End Function

    ''' <summary>
    ''' Only the cheapest special per product code is kept. The comparison is strict, so on a tie
    ''' the one earlier in m_lstSpecials wins: prices 10, 8 and 8 keep the first 8.
    ''' </summary>
    Private Shared Function LoadSpecialsByCode() As Dictionary(Of String, Special)
        Dim result As New Dictionary(Of String, Special)

        ' Map specials onto dictionary by product code

        Dim lstSpecials As List(Of Special)
        Dim dSpecials As New Dictionary(Of String, List(Of Special))
        For Each oSpecial As Special In m_lstSpecials
            If dSpecials.ContainsKey(oSpecial.ProductCode) Then
                lstSpecials = dSpecials(oSpecial.ProductCode)
            Else
                lstSpecials = New List(Of Special)
                dSpecials.Add(oSpecial.ProductCode, lstSpecials)
            End If
            lstSpecials.Add(oSpecial)
        Next

        ' Find lowest priced special for each product code

        For Each pair As KeyValuePair(Of String, List(Of Special)) In dSpecials

            Dim cheapestSpecial As Special = Nothing
            For Each oSpecial In pair.Value
                If cheapestSpecial Is Nothing OrElse oSpecial.PriceIncTax < cheapestSpecial.PriceIncTax Then
                    cheapestSpecial = oSpecial
                End If
            Next
            ' Every grouped list has at least one special, so cheapestSpecial is always set by
            ' this point; the check only guards the Add.
            If cheapestSpecial IsNot Nothing Then
                result.Add(pair.Key, cheapestSpecial)
            End If

        Next

        Return result
    End Function

    ''' <summary>
    ''' Options with no items are discarded; the rest are grouped by product code, so one code can
    ''' have several options.
    ''' </summary>
    Private Shared Function LoadProductOptionsByCode() As Lookup(Of String, ProductOption)
        Dim lProductOptions As New List(Of ProductOption)
        Dim lPosProductOptions As List(Of DbPcsPosProductOption)
        Dim lPosProductOptionItemsByPosProductOption As Lookup(Of Guid, DbPcsPosProductOptionItem)

        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()
            lPosProductOptions = DbPcsPosProductOption.LoadAll(scConnection)
            lPosProductOptionItemsByPosProductOption = DbPcsPosProductOptionItem.LoadAll(scConnection).ToLookup(Function(ppoi) ppoi.PosProductOptionID)
            scConnection.Close()
        End Using

        Dim poProductOption As ProductOption
        For Each posProductOption As DbPcsPosProductOption In lPosProductOptions
            poProductOption = New ProductOption(posProductOption)
            ' An option with no item rows gets an empty sequence from the lookup here, which is
            ' what makes the Items.Count check below drop it.
            For Each posProductOptionItem As DbPcsPosProductOptionItem In lPosProductOptionItemsByPosProductOption(posProductOption.PosProductOptionID)
                poProductOption.Items.Add(New ProductOptionItem(posProductOptionItem))
            Next
            If poProductOption.Items.Count > 0 Then
                lProductOptions.Add(poProductOption)
            End If
        Next

        Return lProductOptions.ToLookup(Function(po) po.ProductCode)
    End Function

    ''' <summary>
    ''' Loads every addon row without filtering and groups them by product code, so a product with
    ''' no addons gets an empty sequence when the lookup is indexed.
    ''' </summary>
    Private Shared Function LoadProductAddonsByCode() As Lookup(Of String, DbPcsPosProductAddon)
        Dim lProductOptions As List(Of DbPcsPosProductAddon)

        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()
            lProductOptions = DbPcsPosProductAddon.LoadAll(scConnection)
            scConnection.Close()
        End Using

        Return lProductOptions.ToLookup(Function(ppa) ppa.ProductCode)
    End Function

End Class

Imports System.Data.SqlClient

Public Class DbCustSaleItem
    ''' <summary>
    ''' Every property is read-only and is set only through its underscore-prefixed backing field in
    ''' the private constructor, so an item cannot change after it is loaded.
    ''' </summary>
    Public ReadOnly Property fldSaleID As Int64
    Public ReadOnly Property fldSaleProductID As Integer
    ''' <summary>
    ''' Comes from the joined Product row, not from the sale line, so it is Nothing whenever the
    ''' join found no product.
    ''' </summary>
    Public ReadOnly Property fldProductEANBarcode As String
    Public ReadOnly Property fldSaleProductCode As String
    Public ReadOnly Property fldSaleProductWeight As Decimal
    Public ReadOnly Property fldSaleProductPrice As Decimal
    Public ReadOnly Property fldSaleProductQuantity As Integer
    Public ReadOnly Property fldSaleProductDescription As String
    ''' <summary>
    ''' Nullable properties keep a NULL column as Nothing rather than a default, so callers can tell
    ''' an unset value from zero or False.
    ''' </summary>
    Public ReadOnly Property fldSaleProductTax As Decimal?
    Public ReadOnly Property fldSaleProductPriceOrg As Decimal?
    Public ReadOnly Property fldSaleProductPricePerUnit As Decimal?
    Public ReadOnly Property fldSaleProductWeightBased As Boolean?
    Public ReadOnly Property fldSaleProductManualWeight As Boolean?
    ''' <summary>
    ''' Unlike the nullable flags, this flag has no null state; a NULL column throws in the
    ''' constructor rather than reaching here.
    ''' </summary>
    Public ReadOnly Property fldSaleProductManualPrice As Boolean
    ''' <summary>
    ''' Also taken from the joined Product row; a missing product or a NULL column gives False
    ''' rather than Nothing.
    ''' </summary>
    Public ReadOnly Property fldProductTax As Boolean
    ''' <summary>
    ''' Holds the ISNULL result from the query, so it may carry the product's fldProductValue rather
    ''' than a value stored on the sale line.
    ''' </summary>
    Public ReadOnly Property fldSaleProductCostPrice As Decimal?
    Public ReadOnly Property GiftCardID As Integer?
    Public ReadOnly Property ScannedBarcode As String
    Public ReadOnly Property IsWeightCalculated As Boolean?
    Public ReadOnly Property ParentSaleProductID As Integer?
    Public ReadOnly Property PosKitItemID As Guid?
    Public ReadOnly Property PosKitID As Guid?
    Public ReadOnly Property Notes As String
    Public ReadOnly Property IsSpecial As Boolean?
    Public ReadOnly Property PriceBreakPricePerUnitIncTax As Decimal?
    Public ReadOnly Property PriceBreakTaxPerItem As Decimal?
    Public ReadOnly Property Taxable As Boolean?
    Public ReadOnly Property ProductPLU As String
    Public ReadOnly Property Printed As Boolean?
    Public ReadOnly Property GiftCardCode As String
    Public ReadOnly Property IsPriceBreak As Boolean?
    Public ReadOnly Property PosProductOptionID As Guid?
    Public ReadOnly Property IsSurchargeRow As Boolean?
    Public ReadOnly Property IsDiscountable As Boolean?

    ''' <summary>
    ''' Private, so instances only come from LoadBySaleID. Each call reads the reader's current row
    ''' through the ordinals resolved once for that result set.
    ''' </summary>
    Private Sub New(drReader As SqlDataReader, oOrds As Ordinals)
        ' The reader's indexer returns Object, and these assignments convert it implicitly, which
        ' compiles only with Option Strict Off. Both ID columns are read without a null check.
        _fldSaleID = drReader(oOrds.fldSaleID)
        _fldSaleProductID = drReader(oOrds.fldSaleProductID)
        _fldProductEANBarcode = If(drReader.IsDBNull(oOrds.fldProductEANBarcode), Nothing, drReader(oOrds.fldProductEANBarcode))
        ' A NULL string column is mapped to Nothing here. Assigning DBNull.Value directly to a
        ' String throws an invalid cast.
        _fldSaleProductCode = If(drReader.IsDBNull(oOrds.fldSaleProductCode), Nothing, drReader(oOrds.fldSaleProductCode))
        ' Weight, price, quantity, description and the manual-price flag are read without a null
        ' check. A NULL in any of these columns throws during conversion.
        _fldSaleProductWeight = drReader(oOrds.fldSaleProductWeight)
        _fldSaleProductPrice = drReader(oOrds.fldSaleProductPrice)
        _fldSaleProductQuantity = drReader(oOrds.fldSaleProductQuantity)
        _fldSaleProductDescription = drReader(oOrds.fldSaleProductDescription)
        ' The CType to Decimal? keeps the If typed as nullable, so a NULL column gives Nothing. If
        ' the false branch were a plain Decimal, the Nothing branch would turn into 0 instead.
        _fldSaleProductTax = If(drReader.IsDBNull(oOrds.fldSaleProductTax), Nothing, CType(drReader(oOrds.fldSaleProductTax), Decimal?))
        _fldSaleProductPriceOrg = If(drReader.IsDBNull(oOrds.fldSaleProductPriceOrg), Nothing, CType(drReader(oOrds.fldSaleProductPriceOrg), Decimal?))
        _fldSaleProductPricePerUnit = If(drReader.IsDBNull(oOrds.fldSaleProductPricePerUnit), Nothing, CType(drReader(oOrds.fldSaleProductPricePerUnit), Decimal?))
        _fldSaleProductManualWeight = If(drReader.IsDBNull(oOrds.fldSaleProductManualWeight), Nothing, CType(drReader(oOrds.fldSaleProductManualWeight), Boolean?))
        _fldSaleProductManualPrice = drReader(oOrds.fldSaleProductManualPrice)
        ' If is typed Boolean here, so a NULL column becomes False. For example, a sale line whose
        ' ProductPLU matches no fldProductCode gets NULL from the LEFT JOIN and ends with
        ' fldProductTax False.
        _fldProductTax = If(drReader.IsDBNull(oOrds.fldProductTax), False, CBool(drReader(oOrds.fldProductTax)))
        ' Columns are read by ordinal in an order that differs from the SELECT; the default reader
        ' behaviour allows this, but reading with CommandBehavior.SequentialAccess would not.
        _fldSaleProductWeightBased = If(drReader.IsDBNull(oOrds.fldSaleProductWeightBased), Nothing, CType(drReader(oOrds.fldSaleProductWeightBased), Boolean?))
        _fldSaleProductCostPrice = If(drReader.IsDBNull(oOrds.fldSaleProductCostPrice), Nothing, CType(drReader(oOrds.fldSaleProductCostPrice), Decimal?))
        ' Same nullable pattern for integers: a NULL GiftCardID gives Nothing, not 0.
        _GiftCardID = If(drReader.IsDBNull(oOrds.GiftCardID), Nothing, CType(drReader(oOrds.GiftCardID), Integer?))
        _ScannedBarcode = If(drReader.IsDBNull(oOrds.ScannedBarcode), Nothing, drReader(oOrds.ScannedBarcode))
        _IsWeightCalculated = If(drReader.IsDBNull(oOrds.IsWeightCalculated), Nothing, CType(drReader(oOrds.IsWeightCalculated), Boolean?))
        _ParentSaleProductID = If(drReader.IsDBNull(oOrds.ParentSaleProductID), Nothing, CType(drReader(oOrds.ParentSaleProductID), Integer?))
        ' The boxed Guid from the reader unboxes into Guid?, so uniqueidentifier values come
        ' through unchanged and NULL becomes Nothing.
        _PosKitItemID = If(drReader.IsDBNull(oOrds.PosKitItemID), Nothing, CType(drReader(oOrds.PosKitItemID), Guid?))
        _PosKitID = If(drReader.IsDBNull(oOrds.PosKitID), Nothing, CType(drReader(oOrds.PosKitID), Guid?))
        _Notes = If(drReader.IsDBNull(oOrds.Notes), Nothing, drReader(oOrds.Notes))
        _IsSpecial = If(drReader.IsDBNull(oOrds.IsSpecial), Nothing, CType(drReader(oOrds.IsSpecial), Boolean?))
        _PriceBreakPricePerUnitIncTax = If(drReader.IsDBNull(oOrds.PriceBreakPricePerUnitIncTax), Nothing, CType(drReader(oOrds.PriceBreakPricePerUnitIncTax), Decimal?))
        _PriceBreakTaxPerItem = If(drReader.IsDBNull(oOrds.PriceBreakTaxPerItem), Nothing, CType(drReader(oOrds.PriceBreakTaxPerItem), Decimal?))
        _Taxable = If(drReader.IsDBNull(oOrds.Taxable), Nothing, CType(drReader(oOrds.Taxable), Boolean?))
        _ProductPLU = If(drReader.IsDBNull(oOrds.ProductPLU), Nothing, drReader(oOrds.ProductPLU))
        _Printed = If(drReader.IsDBNull(oOrds.Printed), Nothing, CType(drReader(oOrds.Printed), Boolean?))
        _GiftCardCode = If(drReader.IsDBNull(oOrds.GiftCardCode), Nothing, drReader(oOrds.GiftCardCode))
        _IsPriceBreak = If(drReader.IsDBNull(oOrds.IsPriceBreak), Nothing, CType(drReader(oOrds.IsPriceBreak), Boolean?))
        _PosProductOptionID = If(drReader.IsDBNull(oOrds.PosProductOptionID), Nothing, CType(drReader(oOrds.PosProductOptionID), Guid?))
        _IsSurchargeRow = If(drReader.IsDBNull(oOrds.IsSurchargeRow), Nothing, CType(drReader(oOrds.IsSurchargeRow), Boolean?))
        _IsDiscountable = If(drReader.IsDBNull(oOrds.IsDiscountable), Nothing, CType(drReader(oOrds.IsDiscountable), Boolean?))
    End Sub

    ''' <summary>
    ''' The connection must already be open; ExecuteReader throws on a closed one. It is left open
    ''' for the caller. A sale with no lines returns an empty list, never Nothing.
    ''' </summary>
    Public Shared Function LoadBySaleID(lngSaleID As Int64, scConnection As SqlConnection) As List(Of DbCustSaleItem)
        ' Created before the query runs and returned as it stands, so a sale with no rows yields
        ' this empty list.
        Dim oDbCustSaleItems As New List(Of DbCustSaleItem)

        ' ISNULL falls back to the product's fldProductValue when the sale line has no stored cost
        ' price. The result is NULL only when both are missing or no product matched.
        Dim sSQL As String = "SELECT sp.[fldSaleID], sp.[fldSaleProductID], p.[fldProductEANBarcode], sp.[fldSaleProductCode], sp.[fldSaleProductWeight], sp.[fldSaleProductPrice],
sp.[fldSaleProductQuantity], sp.[fldSaleProductDescription], sp.[fldSaleProductTax], sp.[fldSaleProductPriceOrg], sp.[fldSaleProductPricePerUnit],
sp.[fldSaleProductWeightBased], sp.[fldSaleProductManualWeight], sp.[fldSaleProductManualPrice], p.[fldProductTax], ISNULL(sp.[fldSaleProductCostPrice],
p.[fldProductValue]) AS [fldSaleProductCostPrice], sp.[GiftCardID], sp.[ScannedBarcode], sp.[IsWeightcalculated], sp.[ParentSaleProductID], sp.[PosKitItemID],
sp.[PosKitID], sp.[Notes], sp.[IsSpecial], sp.[PriceBreakPricePerUnitIncTax], sp.[PriceBreakTaxPerItem], sp.[Taxable], sp.[ProductPLU], sp.[Printed],
sp.[GiftCardCode], sp.[IsPriceBreak], sp.[PosProductOptionID], sp.[IsSurchargeRow], sp.[IsDiscountable]
FROM [SalesProducts] sp
LEFT JOIN [Product] p ON CASE WHEN sp.[ProductPLU] IS NOT NULL AND p.[fldProductCode] = sp.[ProductPLU] THEN 1 WHEN sp.[ProductPLU] IS NULL AND p.[fldProductEANBarcode] = sp.[fldSaleProductCode] THEN 1 ELSE 0 END = 1
WHERE sp.[fldSaleID] = @fldSaleID
ORDER BY sp.[fldSaleProductID] ASC"

        ' The LEFT JOIN matches a product by fldProductCode when the line has a ProductPLU, and by
        ' fldProductEANBarcode against fldSaleProductCode when it does not. A line with ProductPLU
        ' 'A1' joins the product coded 'A1'; a line with no PLU and code '5012' joins the product
        ' whose barcode is '5012'. Lines with no match still come back with NULL product columns,
        ' and a line matching two products comes back twice.
        Using scCommand As New SqlCommand(sSQL, scConnection)
            ' The parameter takes its type from the Int64 value, so it is sent as bigint.
            scCommand.Parameters.AddWithValue("@fldSaleID", lngSaleID)

            ' ExecuteReader runs with default behaviour, so closing or disposing this reader does
            ' not close scConnection.
            Using drReader = scCommand.ExecuteReader()
                ' If a row fails to convert, Finally closes the reader and the exception leaves
                ' the method, so no partially filled list is returned.
                Try
                    ' Column positions are looked up once per result set rather than by name on
                    ' every row.
                    Dim oOrds = New Ordinals(drReader)

                    ' Each Read moves to the next row, in ascending fldSaleProductID from the
                    ' ORDER BY; the constructor reads only the current row.
                    While drReader.Read
                        oDbCustSaleItems.Add(New DbCustSaleItem(drReader, oOrds))
                    End While
                Finally
                    drReader.Close()
                End Try
            End Using
        End Using

        ' Items keep the order the rows arrived in; a line duplicated by the join gives two items
        ' with the same fldSaleProductID.
        Return oDbCustSaleItems
    End Function

    ''' <summary>
    ''' Holds the column position for each selected field. Every name here must match a column or
    ''' alias in the SELECT, or GetOrdinal throws IndexOutOfRangeException.
    ''' </summary>
    Private Class Ordinals
        ''' <summary>
        ''' Public fields set once in the constructor and then only read by DbCustSaleItem's
        ''' constructor. One instance serves every row of a single result set and fits only a reader
        ''' built from this SELECT.
        ''' </summary>
        Public fldSaleID As Integer
        Public fldSaleProductID As Integer
        Public fldProductEANBarcode As Integer
        Public fldSaleProductCode As Integer
        Public fldSaleProductWeight As Integer
        Public fldSaleProductPrice As Integer
        Public fldSaleProductQuantity As Integer
        Public fldSaleProductDescription As Integer
        Public fldSaleProductTax As Integer
        Public fldSaleProductPriceOrg As Integer
        Public fldSaleProductPricePerUnit As Integer
        Public fldSaleProductWeightBased As Integer
        Public fldSaleProductManualWeight As Integer
        Public fldSaleProductManualPrice As Integer
        Public fldProductTax As Integer
        Public fldSaleProductCostPrice As Integer
        Public GiftCardID As Integer
        Public ScannedBarcode As Integer
        Public IsWeightCalculated As Integer
        Public ParentSaleProductID As Integer
        Public PosKitItemID As Integer
        Public PosKitID As Integer
        Public Notes As Integer
        Public IsSpecial As Integer
        Public PriceBreakPricePerUnitIncTax As Integer
        Public PriceBreakTaxPerItem As Integer
        Public Taxable As Integer
        Public ProductPLU As Integer
        Public Printed As Integer
        Public GiftCardCode As Integer
        Public IsPriceBreak As Integer
        Public PosProductOptionID As Integer
        Public IsSurchargeRow As Integer
        Public IsDiscountable As Integer

        ''' <summary>
        ''' GetOrdinal needs only the result set's schema, so this runs before the first Read and
        ''' also works when the sale has no rows.
        ''' </summary>
        Public Sub New(drReader As SqlDataReader)
            fldSaleID = drReader.GetOrdinal("fldSaleID")
            fldSaleProductID = drReader.GetOrdinal("fldSaleProductID")
            ' Only the Product table supplies this name in the SELECT, so the ordinal points at
            ' the joined barcode, not at fldSaleProductCode.
            fldProductEANBarcode = drReader.GetOrdinal("fldProductEANBarcode")
            fldSaleProductCode = drReader.GetOrdinal("fldSaleProductCode")
            fldSaleProductWeight = drReader.GetOrdinal("fldSaleProductWeight")
            fldSaleProductPrice = drReader.GetOrdinal("fldSaleProductPrice")
            fldSaleProductQuantity = drReader.GetOrdinal("fldSaleProductQuantity")
            fldSaleProductDescription = drReader.GetOrdinal("fldSaleProductDescription")
            fldSaleProductTax = drReader.GetOrdinal("fldSaleProductTax")
            fldSaleProductPriceOrg = drReader.GetOrdinal("fldSaleProductPriceOrg")
            fldSaleProductPricePerUnit = drReader.GetOrdinal("fldSaleProductPricePerUnit")
            fldSaleProductWeightBased = drReader.GetOrdinal("fldSaleProductWeightBased")
            fldSaleProductManualWeight = drReader.GetOrdinal("fldSaleProductManualWeight")
            fldSaleProductManualPrice = drReader.GetOrdinal("fldSaleProductManualPrice")
            fldProductTax = drReader.GetOrdinal("fldProductTax")
            ' This resolves to the ISNULL alias, not the raw SalesProducts column.
            fldSaleProductCostPrice = drReader.GetOrdinal("fldSaleProductCostPrice")
            GiftCardID = drReader.GetOrdinal("GiftCardID")
            ScannedBarcode = drReader.GetOrdinal("ScannedBarcode")
            ' The SELECT spells this column IsWeightcalculated. GetOrdinal finds it through its
            ' case-insensitive fallback after the exact-case lookup fails.
            IsWeightCalculated = drReader.GetOrdinal("IsWeightCalculated")
            ParentSaleProductID = drReader.GetOrdinal("ParentSaleProductID")
            PosKitItemID = drReader.GetOrdinal("PosKitItemID")
            PosKitID = drReader.GetOrdinal("PosKitID")
            Notes = drReader.GetOrdinal("Notes")
            IsSpecial = drReader.GetOrdinal("IsSpecial")
            PriceBreakPricePerUnitIncTax = drReader.GetOrdinal("PriceBreakPricePerUnitIncTax")
            PriceBreakTaxPerItem = drReader.GetOrdinal("PriceBreakTaxPerItem")
            Taxable = drReader.GetOrdinal("Taxable")
            ' This is the same ProductPLU column the join tests, so a value here means the join
            ' tried fldProductCode, not the barcode, for this line.
            ProductPLU = drReader.GetOrdinal("ProductPLU")
            Printed = drReader.GetOrdinal("Printed")
            GiftCardCode = drReader.GetOrdinal("GiftCardCode")
            IsPriceBreak = drReader.GetOrdinal("IsPriceBreak")
            PosProductOptionID = drReader.GetOrdinal("PosProductOptionID")
            IsSurchargeRow = drReader.GetOrdinal("IsSurchargeRow")
            ' Adding a column means adding it to the SELECT, a field here, a lookup in this
            ' constructor and a read in the item constructor together.
            IsDiscountable = drReader.GetOrdinal("IsDiscountable")
        End Sub
    End Class
End Class

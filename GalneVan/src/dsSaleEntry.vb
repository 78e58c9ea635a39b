Imports System.ComponentModel

''' <summary>
''' The in-memory sale: one table, dtSaleLines, holding the lines of the sale on screen. Index is the
''' line's number within the sale (SalesProducts.fldSaleProductID) and ParentIndex the Index of the
''' line it belongs to (kit items, product options). Every column may hold DBNull; reading a null
''' column through its property throws, so callers test Is...Null first. Boolean flags start False.
''' </summary>
<Serializable()>
<DesignerCategory("code")>
Partial Public Class dsSaleEntry
    Inherits DataSet

    ''' <summary>
    ''' The one table this DataSet owns. The constructor creates it and adds it to Tables, so the
    ''' dtSaleLines property and Tables("dtSaleLines") return the same object, and it is never
    ''' replaced.
    ''' </summary>
    Private ReadOnly m_dtSaleLines As dtSaleLinesDataTable

    ''' <summary>
    ''' Only one table is registered. No primary key, unique constraint or relation is defined, so
    ''' the DataSet does not reject duplicate Index values. It also does not check that a
    ''' ParentIndex matches any line.
    ''' </summary>
    Public Sub New()
        DataSetName = "dsSaleEntry"
        m_dtSaleLines = New dtSaleLinesDataTable
        ' Tables.Add gives ownership of the table to this DataSet. A DataTable can belong to only
        ' one DataSet, so this instance cannot also be added to another DataSet.
        Tables.Add(m_dtSaleLines)
    End Sub

    ''' <summary>
    ''' Browsable(False) hides the table from property grids.
    ''' DesignerSerializationVisibility.Content makes a designer serialize the table's contents
    ''' rather than assign a new reference, which fits a ReadOnly property.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property dtSaleLines As dtSaleLinesDataTable
        Get
            Return m_dtSaleLines
        End Get
    End Property

    <Serializable()>
    Partial Public Class dtSaleLinesDataTable
        Inherits TypedTableBase(Of dtSaleLinesRow)

        ''' <summary>
        ''' BeginInit and EndInit bracket the column adds. The order of the Add calls fixes each
        ''' column's ordinal, from SaleID at 0 up to IsDiscountable as the last. Columns without a
        ''' DefaultValue read as DBNull on a new row until they are set.
        ''' </summary>
        Public Sub New()
            TableName = "dtSaleLines"
            BeginInit()
            ' SaleID is the only Long column. Index and ParentIndex are Integer, so a line number
            ' above Integer.MaxValue cannot be stored.
            Columns.Add(New DataColumn("SaleID", GetType(Long)))
            Columns.Add(New DataColumn("Index", GetType(Integer)))
            Columns.Add(New DataColumn("ProductCode", GetType(String)))
            Columns.Add(New DataColumn("Barcode", GetType(String)))
            Columns.Add(New DataColumn("Description", GetType(String)))
            ' A DefaultValue is copied into a row only when NewRow creates it. After
            ' SetWeightBasedNull, or any other SetXNull on a flag, the column holds DBNull and the
            ' typed getter throws again.
            Columns.Add(New DataColumn("WeightBased", GetType(Boolean)) With {.DefaultValue = False})
            Columns.Add(New DataColumn("Taxable", GetType(Boolean)) With {.DefaultValue = False})
            ' Quantity is Integer and Weight is Decimal. A fractional amount such as 1.25 can be
            ' stored only in Weight, because the Quantity property accepts whole numbers only.
            Columns.Add(New DataColumn("Quantity", GetType(Integer)))
            Columns.Add(New DataColumn("Weight", GetType(Decimal)))
            ' None of the price, tax or total columns has an Expression. The table computes
            ' nothing: each value is exactly what the caller last stored.
            Columns.Add(New DataColumn("PricePerItem", GetType(Decimal)))
            Columns.Add(New DataColumn("TaxPerItem", GetType(Decimal)))
            ' OrigPricePerItem and OrigTaxPerItem are separate stored columns. Changing
            ' PricePerItem or TaxPerItem leaves them as they were.
            Columns.Add(New DataColumn("OrigPricePerItem", GetType(Decimal)))
            Columns.Add(New DataColumn("OrigTaxPerItem", GetType(Decimal)))
            ' PriceTotal, TaxTotal and GrandTotal are not linked to Quantity, Weight or the
            ' per-item columns. If a caller changes Quantity from 2 to 3, the totals stay at their
            ' old values until code sets them again.
            Columns.Add(New DataColumn("PriceTotal", GetType(Decimal)))
            Columns.Add(New DataColumn("TaxTotal", GetType(Decimal)))
            Columns.Add(New DataColumn("GrandTotal", GetType(Decimal)))
            Columns.Add(New DataColumn("PricePerUnitIncTax", GetType(Decimal)))
            Columns.Add(New DataColumn("PricePerUnit", GetType(Decimal)))
            Columns.Add(New DataColumn("ManualWeight", GetType(Boolean)) With {.DefaultValue = False})
            Columns.Add(New DataColumn("ManualPrice", GetType(Boolean)) With {.DefaultValue = False})
            Columns.Add(New DataColumn("CostPrice", GetType(Decimal)))
            ' ScannedBarcode is a separate column from Barcode. Nothing here copies one into the
            ' other, so the two can differ on the same line.
            Columns.Add(New DataColumn("ScannedBarcode", GetType(String)))
            Columns.Add(New DataColumn("IsWeightCalculated", GetType(Boolean)) With {.DefaultValue = False})
            Columns.Add(New DataColumn("MetaGiftCardID", GetType(Integer)))
            Columns.Add(New DataColumn("MetaGiftCardCode", GetType(String)))
            ' ParentIndex holds another line's Index value, not a row position. No DataRelation
            ' backs it, so finding the parent means searching the rows for a matching Index.
            Columns.Add(New DataColumn("ParentIndex", GetType(Integer)))
            ' Guid columns can hold both DBNull and Guid.Empty, and these are distinct.
            ' IsPosKitIDNull and the other Guid null checks return False for Guid.Empty.
            Columns.Add(New DataColumn("PosKitItemID", GetType(Guid)))
            Columns.Add(New DataColumn("PosKitID", GetType(Guid)))
            Columns.Add(New DataColumn("Notes", GetType(String)))
            Columns.Add(New DataColumn("IsSpecial", GetType(Boolean)) With {.DefaultValue = False})
            Columns.Add(New DataColumn("PriceBreakPricePerUnitIncTax", GetType(Decimal)))
            Columns.Add(New DataColumn("PriceBreakTaxPerItem", GetType(Decimal)))
            Columns.Add(New DataColumn("Printed", GetType(Boolean)) With {.DefaultValue = False})
            Columns.Add(New DataColumn("IsPriceBreak", GetType(Boolean)) With {.DefaultValue = False})
            Columns.Add(New DataColumn("ProductOptionID", GetType(Guid)))
            Columns.Add(New DataColumn("IsSurchargeRow", GetType(Boolean)) With {.DefaultValue = False})
            Columns.Add(New DataColumn("IsDiscountable", GetType(Boolean)) With {.DefaultValue = False})
            EndInit()
        End Sub

        ''' <summary>
        ''' The lookup is by position in Rows, not by the Index column. For example, after the first
        ''' of three rows is removed, Item(0) returns the row that was second, whatever its Index
        ''' is. A position outside 0 to Count - 1 throws IndexOutOfRangeException.
        ''' </summary>
        Default Public ReadOnly Property Item(intIndex As Integer) As dtSaleLinesRow
            Get
                ' The cast always succeeds, because NewRowFromBuilder makes every row in this
                ' table a dtSaleLinesRow.
                Return CType(Rows(intIndex), dtSaleLinesRow)
            End Get
        End Property

        ''' <summary>
        ''' Count is Rows.Count, so it includes rows marked Deleted that are not yet accepted.
        ''' Reading a column of such a row throws.
        ''' </summary>
        <Browsable(False)>
        Public ReadOnly Property Count As Integer
            Get
                Return Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' The new row is detached and already carries the Boolean defaults. It is not counted or
        ''' visible through Item until it is passed to AdddtSaleLinesRow.
        ''' </summary>
        Public Function NewdtSaleLinesRow() As dtSaleLinesRow
            Return CType(NewRow(), dtSaleLinesRow)
        End Function

        ''' <summary>
        ''' Rows.Add throws if the row already belongs to a table or was created by a different
        ''' table. Each row from NewdtSaleLinesRow can therefore be added once.
        ''' </summary>
        Public Sub AdddtSaleLinesRow(drRow As dtSaleLinesRow)
            Rows.Add(drRow)
        End Sub

        ''' <summary>
        ''' Rows.Remove takes the row out at once, with no Deleted state left to reject. Lines whose
        ''' ParentIndex pointed at the removed line's Index keep that value.
        ''' </summary>
        Public Sub RemovedtSaleLinesRow(drRow As dtSaleLinesRow)
            Rows.Remove(drRow)
        End Sub

        ''' <summary>
        ''' NewRow, and any loading through this table, creates rows here, which makes every row the
        ''' typed class. The casts in Item and NewdtSaleLinesRow depend on this.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New dtSaleLinesRow(builder)
        End Function

        ''' <summary>
        ''' The DataTable uses this type when it builds row arrays, such as the result of Select.
        ''' The elements of those arrays can then be cast to dtSaleLinesRow.
        ''' </summary>
        Protected Overrides Function GetRowType() As Type
            Return GetType(dtSaleLinesRow)
        End Function

        ''' <summary>
        ''' Clone and Copy call this method, so their result is a dtSaleLinesDataTable rather than a
        ''' plain DataTable.
        ''' </summary>
        Protected Overrides Function CreateInstance() As DataTable
            Return New dtSaleLinesDataTable
        End Function
    End Class

    Partial Public Class dtSaleLinesRow
        Inherits DataRow

        ''' <summary>
        ''' The constructor is Friend, so code outside this assembly cannot construct rows directly
        ''' and must go through NewdtSaleLinesRow. The builder ties the row to its table.
        ''' </summary>
        Friend Sub New(rb As DataRowBuilder)
            MyBase.New(rb)
        End Sub

        ''' <summary>
        ''' Every typed property below follows this pattern. The getter checks IsNull first and
        ''' throws StrongTypingException naming the column and table, and otherwise unboxes the
        ''' stored value. The setter can store only a real value; clearing is done through the
        ''' matching SetXNull method.
        ''' </summary>
        Public Property SaleID As Long
            Get
                ' IsNull and the indexer look the column up by name on each call. The string must
                ' match the name given in the table constructor exactly, or the lookup throws
                ' rather than returning a value.
                If IsNull("SaleID") Then Throw New StrongTypingException("The value for column 'SaleID' in table 'dtSaleLines' is DBNull.")
                ' The column is typed Long, so a non-null stored value is always a boxed Long and
                ' the unboxing cast cannot fail.
                Return CType(Me("SaleID"), Long)
            End Get
            Set(value As Long)
                ' On a row already in the table, assigning a column raises the table's
                ' ColumnChanging and ColumnChanged events. It also moves an Unchanged row to
                ' Modified.
                Me("SaleID") = value
            End Set
        End Property

        ''' <summary>
        ''' Callers are expected to test this before reading SaleID, because the getter throws on
        ''' DBNull instead of returning 0.
        ''' </summary>
        Public Function IsSaleIDNull() As Boolean
            Return IsNull("SaleID")
        End Function

        ''' <summary>
        ''' Convert.DBNull is DBNull.Value, the same marker that IsNull detects. After this call
        ''' IsSaleIDNull returns True.
        ''' </summary>
        Public Sub SetSaleIDNull()
            Me("SaleID") = Convert.DBNull
        End Sub

        ''' <summary>
        ''' This Index is the line number stored in the row. It is not the row's position used by
        ''' the table's Item property, and the two can differ once rows are removed or inserted out
        ''' of order.
        ''' </summary>
        Public Property Index As Integer
            Get
                If IsNull("Index") Then Throw New StrongTypingException("The value for column 'Index' in table 'dtSaleLines' is DBNull.")
                Return CType(Me("Index"), Integer)
            End Get
            Set(value As Integer)
                ' No check is made here for other rows with the same Index. Two lines can carry
                ' equal values, and a ParentIndex match would then be ambiguous.
                Me("Index") = value
            End Set
        End Property

        Public Function IsIndexNull() As Boolean
            Return IsNull("Index")
        End Function

        Public Sub SetIndexNull()
            Me("Index") = Convert.DBNull
        End Sub

        Public Property ProductCode As String
            Get
                If IsNull("ProductCode") Then Throw New StrongTypingException("The value for column 'ProductCode' in table 'dtSaleLines' is DBNull.")
                ' An empty string is a real value, not DBNull. IsProductCodeNull returns False for
                ' "", and the getter returns "" without throwing.
                Return CType(Me("ProductCode"), String)
            End Get
            Set(value As String)
                Me("ProductCode") = value
            End Set
        End Property

        Public Function IsProductCodeNull() As Boolean
            Return IsNull("ProductCode")
        End Function

        Public Sub SetProductCodeNull()
            Me("ProductCode") = Convert.DBNull
        End Sub

        Public Property Barcode As String
            Get
                If IsNull("Barcode") Then Throw New StrongTypingException("The value for column 'Barcode' in table 'dtSaleLines' is DBNull.")
                Return CType(Me("Barcode"), String)
            End Get
            Set(value As String)
                Me("Barcode") = value
            End Set
        End Property

        Public Function IsBarcodeNull() As Boolean
            Return IsNull("Barcode")
        End Function

        Public Sub SetBarcodeNull()
            Me("Barcode") = Convert.DBNull
        End Sub

        Public Property Description As String
            Get
                If IsNull("Description") Then Throw New StrongTypingException("The value for column 'Description' in table 'dtSaleLines' is DBNull.")
                Return CType(Me("Description"), String)
            End Get
            Set(value As String)
                Me("Description") = value
            End Set
        End Property

        Public Function IsDescriptionNull() As Boolean
            Return IsNull("Description")
        End Function

        Public Sub SetDescriptionNull()
            Me("Description") = Convert.DBNull
        End Sub

        ''' <summary>
        ''' WeightBased starts False on a new row. It throws only if SetWeightBasedNull has been
        ''' called or DBNull was stored through the indexer.
        ''' </summary>
        Public Property WeightBased As Boolean
            Get
                If IsNull("WeightBased") Then Throw New StrongTypingException("The value for column 'WeightBased' in table 'dtSaleLines' is DBNull.")
                Return CType(Me("WeightBased"), Boolean)
            End Get
            Set(value As Boolean)
                Me("WeightBased") = value
            End Set
        End Property

        Public Function IsWeightBasedNull() As Boolean
            Return IsNull("WeightBased")
        End Function

        Public Sub SetWeightBasedNull()
            Me("WeightBased") = Convert.DBNull
        End Sub

        Public Property Taxable As Boolean
            Get
                If IsNull("Taxable") Then Throw New StrongTypingException("The value for column 'Taxable' in table 'dtSaleLines' is DBNull.")
                Return CType(Me("Taxable"), Boolean)
            End Get
            Set(value As Boolean)
                Me("Taxable") = value
            End Set
        End Property

        Public Function IsTaxableNull() As Boolean
            Return IsNull("Taxable")
        End Function

        Public Sub SetTaxableNull()
            Me("Taxable") = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Quantity has no default, so a new row throws here until it is set. Test IsQuantityNull
        ''' first, especially on lines that carry a Weight instead.
        ''' </summary>
        Public Property Quantity As Integer
            Get
                If IsNull("Quantity") Then Throw New StrongTypingException("The value for column 'Quantity' in table 'dtSaleLines' is DBNull.")
                Return CType(Me("Quantity"), Integer)
            End Get
            Set(value As Integer)
                Me("Quantity") = value
            End Set
        End Property

        Public Function IsQuantityNull() As Boolean
            Return IsNull("Quantity")
        End Function

        Public Sub SetQuantityNull()
            Me("Quantity") = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Weight has no default and no link to Quantity. A row may hold either, both or neither,
        ''' and each must be null-checked on its own.
        ''' </summary>
        Public Property Weight As Decimal
            Get
                If IsNull("Weight") Then Throw New StrongTypingException("The value for column 'Weight' in table 'dtSaleLines' is DBNull.")
                Return CType(Me("Weight"), Decimal)
            End Get
            Set(value As Decimal)
                Me("Weight") = value
            End Set
        End Property

        Public Function IsWeightNull() As Boolean
            Return IsNull("Weight")
        End Function

        Public Sub SetWeightNull()
            Me("Weight") = Convert.DBNull
        End Sub

        Public Property PricePerItem As Decimal
            Get
                If IsNull("PricePerItem") Then Throw New StrongTypingException("The value for column 'PricePerItem' in table 'dtSaleLines' is DBNull.")
                Return CType(Me("PricePerItem"), Decimal)
            End Get
            Set(value As Decimal)
                Me("PricePerItem") = value
            End Set
        End Property

        Public Function IsPricePerItemNull() As Boolean
            Return IsNull("PricePerItem")
        End Function

        Public Sub SetPricePerItemNull()
            Me("PricePerItem") = Convert.DBNull
        End Sub

        Public Property TaxPerItem As Decimal
            Get
                If IsNull("TaxPerItem") Then Throw New StrongTypingException("The value for column 'TaxPerItem' in table 'dtSaleLines' is DBNull.")
                Return CType(Me("TaxPerItem"), Decimal)
            End Get
            Set(value As Decimal)
                Me("TaxPerItem") = value
            End Set
        End Property

        Public Function IsTaxPerItemNull() As Boolean
            Return IsNull("TaxPerItem")
        End Function

        Public Sub SetTaxPerItemNull()
            Me("TaxPerItem") = Convert.DBNull
        End Sub

        Public Property OrigPricePerItem As Decimal
            Get
                If IsNull("OrigPricePerItem") Then Throw New StrongTypingException("The value for column 'OrigPricePerItem' in table 'dtSaleLines' is DBNull.")
                Return CType(Me("OrigPricePerItem"), Decimal)
            End Get
            Set(value As Decimal)
                Me("OrigPricePerItem") = value
            End Set
        End Property

        Public Function IsOrigPricePerItemNull() As Boolean
            Return IsNull("OrigPricePerItem")
        End Function

        Public Sub SetOrigPricePerItemNull()
            Me("OrigPricePerItem") = Convert.DBNull
        End Sub

        Public Property OrigTaxPerItem As Decimal
            Get
                If IsNull("OrigTaxPerItem") Then Throw New StrongTypingException("The value for column 'OrigTaxPerItem' in table 'dtSaleLines' is DBNull.")
                Return CType(Me("OrigTaxPerItem"), Decimal)
            End Get
            Set(value As Decimal)
                Me("OrigTaxPerItem") = value
            End Set
        End Property

        Public Function IsOrigTaxPerItemNull() As Boolean
            Return IsNull("OrigTaxPerItem")
        End Function

        Public Sub SetOrigTaxPerItemNull()
            Me("OrigTaxPerItem") = Convert.DBNull
        End Sub

        ''' <summary>
        ''' This total is read back as stored. If a line's price changes, the code that changed it
        ''' must also write PriceTotal, or the line shows the old total.
        ''' </summary>
        Public Property PriceTotal As Decimal
            Get
                If IsNull("PriceTotal") Then Throw New StrongTypingException("The value for column 'PriceTotal' in table 'dtSaleLines' is DBNull.")
                Return CType(Me("PriceTotal"), Decimal)
            End Get
            Set(value As Decimal)
                Me("PriceTotal") = value
            End Set
        End Property

        Public Function IsPriceTotalNull() As Boolean
            Return IsNull("PriceTotal")
        End Function

        Public Sub SetPriceTotalNull()
            Me("PriceTotal") = Convert.DBNull
        End Sub

        Public Property TaxTotal As Decimal
            Get
                If IsNull("TaxTotal") Then Throw New StrongTypingException("The value for column 'TaxTotal' in table 'dtSaleLines' is DBNull.")
                Return CType(Me("TaxTotal"), Decimal)
            End Get
            Set(value As Decimal)
                Me("TaxTotal") = value
            End Set
        End Property

        Public Function IsTaxTotalNull() As Boolean
            Return IsNull("TaxTotal")
        End Function

        Public Sub SetTaxTotalNull()
            Me("TaxTotal") = Convert.DBNull
        End Sub

        ''' <summary>
        ''' GrandTotal is another independent column. The table never checks it against PriceTotal
        ''' and TaxTotal, so any consistency between them depends on the callers that set all three.
        ''' </summary>
        Public Property GrandTotal As Decimal
            Get
                If IsNull("GrandTotal") Then Throw New StrongTypingException("The value for column 'GrandTotal' in table 'dtSaleLines' is DBNull.")
                Return CType(Me("GrandTotal"), Decimal)
            End Get
            Set(value As Decimal)
                Me("GrandTotal") = value
            End Set
        End Property

        Public Function IsGrandTotalNull() As Boolean
            Return IsNull("GrandTotal")
        End Function

        Public Sub SetGrandTotalNull()
            Me("GrandTotal") = Convert.DBNull
        End Sub

        ''' <summary>
        ''' PricePerUnitIncTax and PricePerUnit are stored separately. Setting one does not update
        ''' the other.
        ''' </summary>
        Public Property PricePerUnitIncTax As Decimal
            Get
                If IsNull("PricePerUnitIncTax") Then Throw New StrongTypingException("The value for column 'PricePerUnitIncTax' in table 'dtSaleLines' is DBNull.")
                Return CType(Me("PricePerUnitIncTax"), Decimal)
            End Get
            Set(value As Decimal)
                Me("PricePerUnitIncTax") = value
            End Set
        End Property

        Public Function IsPricePerUnitIncTaxNull() As Boolean
            Return IsNull("PricePerUnitIncTax")
        End Function

        Public Sub SetPricePerUnitIncTaxNull()
            Me("PricePerUnitIncTax") = Convert.DBNull
        End Sub

        Public Property PricePerUnit As Decimal
            Get
                If IsNull("PricePerUnit") Then Throw New StrongTypingException("The value for column 'PricePerUnit' in table 'dtSaleLines' is DBNull.")
                Return CType(Me("PricePerUnit"), Decimal)
            End Get
            Set(value As Decimal)
                Me("PricePerUnit") = value
            End Set
        End Property

        Public Function IsPricePerUnitNull() As Boolean
            Return IsNull("PricePerUnit")
        End Function

        Public Sub SetPricePerUnitNull()
            Me("PricePerUnit") = Convert.DBNull
        End Sub

        ''' <summary>
        ''' ManualWeight starts False through its column default. Like the other flags, it reads as
        ''' False on a fresh row without a null check.
        ''' </summary>
        Public Property ManualWeight As Boolean
            Get
                If IsNull("ManualWeight") Then Throw New StrongTypingException("The value for column 'ManualWeight' in table 'dtSaleLines' is DBNull.")
                Return CType(Me("ManualWeight"), Boolean)
            End Get
            Set(value As Boolean)
                Me("ManualWeight") = value
            End Set
        End Property

        Public Function IsManualWeightNull() As Boolean
            Return IsNull("ManualWeight")
        End Function

        Public Sub SetManualWeightNull()
            Me("ManualWeight") = Convert.DBNull
        End Sub

        Public Property ManualPrice As Boolean
            Get
                If IsNull("ManualPrice") Then Throw New StrongTypingException("The value for column 'ManualPrice' in table 'dtSaleLines' is DBNull.")
                Return CType(Me("ManualPrice"), Boolean)
            End Get
            Set(value As Boolean)
                Me("ManualPrice") = value
            End Set
        End Property

        Public Function IsManualPriceNull() As Boolean
            Return IsNull("ManualPrice")
        End Function

        Public Sub SetManualPriceNull()
            Me("ManualPrice") = Convert.DBNull
        End Sub

        Public Property CostPrice As Decimal
            Get
                If IsNull("CostPrice") Then Throw New StrongTypingException("The value for column 'CostPrice' in table 'dtSaleLines' is DBNull.")
                Return CType(Me("CostPrice"), Decimal)
            End Get
            Set(value As Decimal)
                Me("CostPrice") = value
            End Set
        End Property

        Public Function IsCostPriceNull() As Boolean
            Return IsNull("CostPrice")
        End Function

        Public Sub SetCostPriceNull()
            Me("CostPrice") = Convert.DBNull
        End Sub

        ''' <summary>
        ''' ScannedBarcode has no default, so on a line added without a scan the getter throws.
        ''' Check IsScannedBarcodeNull first.
        ''' </summary>
        Public Property ScannedBarcode As String
            Get
                If IsNull("ScannedBarcode") Then Throw New StrongTypingException("The value for column 'ScannedBarcode' in table 'dtSaleLines' is DBNull.")
                Return CType(Me("ScannedBarcode"), String)
            End Get
            Set(value As String)
                Me("ScannedBarcode") = value
            End Set
        End Property

        Public Function IsScannedBarcodeNull() As Boolean
            Return IsNull("ScannedBarcode")
        End Function

        Public Sub SetScannedBarcodeNull()
            Me("ScannedBarcode") = Convert.DBNull
        End Sub

        Public Property IsWeightCalculated As Boolean
            Get
                If IsNull("IsWeightCalculated") Then Throw New StrongTypingException("The value for column 'IsWeightCalculated' in table 'dtSaleLines' is DBNull.")
                Return CType(Me("IsWeightCalculated"), Boolean)
            End Get
            Set(value As Boolean)
                Me("IsWeightCalculated") = value
            End Set
        End Property

        Public Function IsIsWeightCalculatedNull() As Boolean
            Return IsNull("IsWeightCalculated")
        End Function

        Public Sub SetIsWeightCalculatedNull()
            Me("IsWeightCalculated") = Convert.DBNull
        End Sub

        ''' <summary>
        ''' MetaGiftCardID has no default. Lines that never had it set hold DBNull, and reading it
        ''' without IsMetaGiftCardIDNull throws.
        ''' </summary>
        Public Property MetaGiftCardID As Integer
            Get
                If IsNull("MetaGiftCardID") Then Throw New StrongTypingException("The value for column 'MetaGiftCardID' in table 'dtSaleLines' is DBNull.")
                Return CType(Me("MetaGiftCardID"), Integer)
            End Get
            Set(value As Integer)
                Me("MetaGiftCardID") = value
            End Set
        End Property

        Public Function IsMetaGiftCardIDNull() As Boolean
            Return IsNull("MetaGiftCardID")
        End Function

        Public Sub SetMetaGiftCardIDNull()
            Me("MetaGiftCardID") = Convert.DBNull
        End Sub

        Public Property MetaGiftCardCode As String
            Get
                If IsNull("MetaGiftCardCode") Then Throw New StrongTypingException("The value for column 'MetaGiftCardCode' in table 'dtSaleLines' is DBNull.")
                Return CType(Me("MetaGiftCardCode"), String)
            End Get
            Set(value As String)
                Me("MetaGiftCardCode") = value
            End Set
        End Property

        Public Function IsMetaGiftCardCodeNull() As Boolean
            Return IsNull("MetaGiftCardCode")
        End Function

        Public Sub SetMetaGiftCardCodeNull()
            Me("MetaGiftCardCode") = Convert.DBNull
        End Sub

        ''' <summary>
        ''' The getter throws on a line that has no ParentIndex stored. Code walking parent links
        ''' should call IsParentIndexNull before reading it.
        ''' </summary>
        Public Property ParentIndex As Integer
            Get
                If IsNull("ParentIndex") Then Throw New StrongTypingException("The value for column 'ParentIndex' in table 'dtSaleLines' is DBNull.")
                Return CType(Me("ParentIndex"), Integer)
            End Get
            Set(value As Integer)
                Me("ParentIndex") = value
            End Set
        End Property

        Public Function IsParentIndexNull() As Boolean
            Return IsNull("ParentIndex")
        End Function

        Public Sub SetParentIndexNull()
            Me("ParentIndex") = Convert.DBNull
        End Sub

        ''' <summary>
        ''' A Guid getter returns Guid.Empty only when Guid.Empty was actually stored. DBNull throws
        ''' instead.
        ''' </summary>
        Public Property PosKitItemID As Guid
            Get
                If IsNull("PosKitItemID") Then Throw New StrongTypingException("The value for column 'PosKitItemID' in table 'dtSaleLines' is DBNull.")
                Return CType(Me("PosKitItemID"), Guid)
            End Get
            Set(value As Guid)
                Me("PosKitItemID") = value
            End Set
        End Property

        Public Function IsPosKitItemIDNull() As Boolean
            Return IsNull("PosKitItemID")
        End Function

        Public Sub SetPosKitItemIDNull()
            Me("PosKitItemID") = Convert.DBNull
        End Sub

        Public Property PosKitID As Guid
            Get
                If IsNull("PosKitID") Then Throw New StrongTypingException("The value for column 'PosKitID' in table 'dtSaleLines' is DBNull.")
                Return CType(Me("PosKitID"), Guid)
            End Get
            Set(value As Guid)
                Me("PosKitID") = value
            End Set
        End Property

        Public Function IsPosKitIDNull() As Boolean
            Return IsNull("PosKitID")
        End Function

        Public Sub SetPosKitIDNull()
            Me("PosKitID") = Convert.DBNull
        End Sub

        Public Property Notes As String
            Get
                If IsNull("Notes") Then Throw New StrongTypingException("The value for column 'Notes' in table 'dtSaleLines' is DBNull.")
                Return CType(Me("Notes"), String)
            End Get
            Set(value As String)
                Me("Notes") = value
            End Set
        End Property

        Public Function IsNotesNull() As Boolean
            Return IsNull("Notes")
        End Function

        Public Sub SetNotesNull()
            Me("Notes") = Convert.DBNull
        End Sub

        Public Property IsSpecial As Boolean
            Get
                If IsNull("IsSpecial") Then Throw New StrongTypingException("The value for column 'IsSpecial' in table 'dtSaleLines' is DBNull.")
                Return CType(Me("IsSpecial"), Boolean)
            End Get
            Set(value As Boolean)
                Me("IsSpecial") = value
            End Set
        End Property

        Public Function IsIsSpecialNull() As Boolean
            Return IsNull("IsSpecial")
        End Function

        Public Sub SetIsSpecialNull()
            Me("IsSpecial") = Convert.DBNull
        End Sub

        ''' <summary>
        ''' PriceBreakPricePerUnitIncTax and PriceBreakTaxPerItem have no defaults and are
        ''' independent of IsPriceBreak. Setting the flag does not fill them.
        ''' </summary>
        Public Property PriceBreakPricePerUnitIncTax As Decimal
            Get
                If IsNull("PriceBreakPricePerUnitIncTax") Then Throw New StrongTypingException("The value for column 'PriceBreakPricePerUnitIncTax' in table 'dtSaleLines' is DBNull.")
                Return CType(Me("PriceBreakPricePerUnitIncTax"), Decimal)
            End Get
            Set(value As Decimal)
                Me("PriceBreakPricePerUnitIncTax") = value
            End Set
        End Property

        Public Function IsPriceBreakPricePerUnitIncTaxNull() As Boolean
            Return IsNull("PriceBreakPricePerUnitIncTax")
        End Function

        Public Sub SetPriceBreakPricePerUnitIncTaxNull()
            Me("PriceBreakPricePerUnitIncTax") = Convert.DBNull
        End Sub

        Public Property PriceBreakTaxPerItem As Decimal
            Get
                If IsNull("PriceBreakTaxPerItem") Then Throw New StrongTypingException("The value for column 'PriceBreakTaxPerItem' in table 'dtSaleLines' is DBNull.")
                Return CType(Me("PriceBreakTaxPerItem"), Decimal)
            End Get
            Set(value As Decimal)
                Me("PriceBreakTaxPerItem") = value
            End Set
        End Property

        Public Function IsPriceBreakTaxPerItemNull() As Boolean
            Return IsNull("PriceBreakTaxPerItem")
        End Function

        Public Sub SetPriceBreakTaxPerItemNull()
            Me("PriceBreakTaxPerItem") = Convert.DBNull
        End Sub

        ''' <summary>
        ''' Printed starts False and changes only when a caller sets it. Nothing in the table
        ''' updates it.
        ''' </summary>
        Public Property Printed As Boolean
            Get
                If IsNull("Printed") Then Throw New StrongTypingException("The value for column 'Printed' in table 'dtSaleLines' is DBNull.")
                Return CType(Me("Printed"), Boolean)
            End Get
            Set(value As Boolean)
                Me("Printed") = value
            End Set
        End Property

        Public Function IsPrintedNull() As Boolean
            Return IsNull("Printed")
        End Function

        Public Sub SetPrintedNull()
            Me("Printed") = Convert.DBNull
        End Sub

        Public Property IsPriceBreak As Boolean
            Get
                If IsNull("IsPriceBreak") Then Throw New StrongTypingException("The value for column 'IsPriceBreak' in table 'dtSaleLines' is DBNull.")
                Return CType(Me("IsPriceBreak"), Boolean)
            End Get
            Set(value As Boolean)
                Me("IsPriceBreak") = value
            End Set
        End Property

        Public Function IsIsPriceBreakNull() As Boolean
            Return IsNull("IsPriceBreak")
        End Function

        Public Sub SetIsPriceBreakNull()
            Me("IsPriceBreak") = Convert.DBNull
        End Sub

        ''' <summary>
        ''' ProductOptionID, like the other Guid columns, distinguishes DBNull from Guid.Empty
        ''' through IsProductOptionIDNull.
        ''' </summary>
        Public Property ProductOptionID As Guid
            Get
                If IsNull("ProductOptionID") Then Throw New StrongTypingException("The value for column 'ProductOptionID' in table 'dtSaleLines' is DBNull.")
                Return CType(Me("ProductOptionID"), Guid)
            End Get
            Set(value As Guid)
                Me("ProductOptionID") = value
            End Set
        End Property

        Public Function IsProductOptionIDNull() As Boolean
            Return IsNull("ProductOptionID")
        End Function

        Public Sub SetProductOptionIDNull()
            Me("ProductOptionID") = Convert.DBNull
        End Sub

        Public Property IsSurchargeRow As Boolean
            Get
                If IsNull("IsSurchargeRow") Then Throw New StrongTypingException("The value for column 'IsSurchargeRow' in table 'dtSaleLines' is DBNull.")
                Return CType(Me("IsSurchargeRow"), Boolean)
            End Get
            Set(value As Boolean)
                Me("IsSurchargeRow") = value
            End Set
        End Property

        Public Function IsIsSurchargeRowNull() As Boolean
            Return IsNull("IsSurchargeRow")
        End Function

        Public Sub SetIsSurchargeRowNull()
            Me("IsSurchargeRow") = Convert.DBNull
        End Sub

        ''' <summary>
        ''' IsDiscountable is the last column. Its default of False means a new line reads as not
        ''' discountable until a caller sets it to True.
        ''' </summary>
        Public Property IsDiscountable As Boolean
            Get
                If IsNull("IsDiscountable") Then Throw New StrongTypingException("The value for column 'IsDiscountable' in table 'dtSaleLines' is DBNull.")
                Return CType(Me("IsDiscountable"), Boolean)
            End Get
            Set(value As Boolean)
                Me("IsDiscountable") = value
            End Set
        End Property

        Public Function IsIsDiscountableNull() As Boolean
            Return IsNull("IsDiscountable")
        End Function

        ''' <summary>
        ''' After this call the IsDiscountable default no longer applies, and the getter throws
        ''' until a value is stored again.
        ''' </summary>
        Public Sub SetIsDiscountableNull()
            Me("IsDiscountable") = Convert.DBNull
        End Sub
    End Class
End Class

' Defines a strongly typed table and row pair for sale line items, built on the ADO.NET DataTable
' and DataRow classes. The table's InitClass creates 29 columns in a fixed order and marks which
' may hold DBNull. AddSalesProductsRow and the ItemArray it fills depend on that order. Row
' objects come from NewRowFromBuilder, so the table's event overrides and the row's cached table
' reference can safely cast to the typed classes. Nullable columns pair a throwing getter with
' IsXNull and SetXNull helpers, so callers should test for null before they read.
Partial Public NotInheritable Class clsDbSalesProducts
    Partial Public Class clsDtSalesProducts
        Inherits Data.TypedTableBase(Of clsDrSalesProducts)


        ''' <summary>
        ''' Typed counterparts of the base RowDeleting and RowDeleted events. They are raised from
        ''' OnRowDeleting and OnRowDeleted only when a handler is attached.
        ''' </summary>
        Public Event SalesProductsRowDeleting As SalesProductsRowChangeEventHandler
        Public Event SalesProductsRowDeleted As SalesProductsRowChangeEventHandler

        ''' <summary>
        ''' Adds a row that the caller has already built, normally one from NewSalesProductsRow.
        ''' Rows.Add validates the row, so a column with AllowDBNull False that was never assigned
        ''' makes the add throw NoNullAllowedException.
        ''' </summary>
        Public Overloads Sub AddSalesProductsRow(ByVal row As clsDrSalesProducts)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' Builds, fills and attaches a row in one call. Because every non-string parameter is a
        ''' value type, this overload cannot leave a nullable numeric, Boolean or Guid column as
        ''' DBNull. Callers who need those nulls should use NewSalesProductsRow and SetXNull
        ''' instead.
        ''' </summary>
        Public Overloads Function AddSalesProductsRow(ByVal fldSaleID As Long, ByVal fldSaleProductID As Integer,
                                                      ByVal fldSaleProductCode As String, ByVal fldSaleProductWeight As Decimal,
                                                      ByVal fldSaleProductPrice As Decimal, ByVal fldSaleProductQuantity As Integer,
                                                      ByVal fldSaleProductDescription As String, ByVal fldSaleProductTax As Decimal,
                                                      ByVal fldSaleProductPriceOrg As Decimal, ByVal fldSaleProductPricePerUnit As Decimal,
                                                      ByVal fldSaleProductManualWeight As Boolean, ByVal fldSaleProductManualPrice As Boolean,
                                                      ByVal fldSaleProductWeightBased As Boolean, ByVal fldSaleProductCostPrice As Decimal,
                                                      ByVal GiftCardID As Integer, ByVal ScannedBarcode As String, ByVal IsWeightCalculated As Boolean,
                                                      ByVal ParentSaleProductID As Integer, ByVal PosKitItemID As Guid, ByVal PosKitID As Guid,
                                                      ByVal Notes As String, ByVal IsSpecial As Boolean, ByVal PriceBreakPricePerUnitIncTax As Decimal,
                                                      ByVal PriceBreakTaxPerItem As Decimal, ByVal Taxable As Boolean, ByVal ProductPLU As String, ByVal Printed As Boolean, ByVal GiftCardCode As String, ByVal IsPriceBreak As Boolean) As clsDrSalesProducts
            ' NewRow goes through NewRowFromBuilder, so this cast to the typed row always
            ' succeeds.
            Dim rowSalesProducts As clsDrSalesProducts = CType(Me.NewRow, clsDrSalesProducts)
            ' The values are matched to columns by position, not by name. Element 0 (fldSaleID)
            ' lands in the first column InitClass created and element 28 (IsPriceBreak) in the
            ' twenty-ninth. Reordering either this array or InitClass silently shifts every later
            ' value into the wrong column or fails its type conversion.
            Dim columnValuesArray() As Object = New Object() {fldSaleID, fldSaleProductID, fldSaleProductCode, fldSaleProductWeight,
                fldSaleProductPrice, fldSaleProductQuantity, fldSaleProductDescription, fldSaleProductTax, fldSaleProductPriceOrg,
                fldSaleProductPricePerUnit, fldSaleProductManualWeight, fldSaleProductManualPrice, fldSaleProductWeightBased,
                fldSaleProductCostPrice, GiftCardID, ScannedBarcode, IsWeightCalculated, ParentSaleProductID,
                PosKitItemID, PosKitID, Notes, IsSpecial, PriceBreakPricePerUnitIncTax, PriceBreakTaxPerItem, Taxable,
                ProductPLU, Printed, GiftCardCode, IsPriceBreak}

            ' Assigning ItemArray sets all 29 fields while the row is still detached, so the table
            ' raises no change events until the Add below.
            rowSalesProducts.ItemArray = columnValuesArray
            ' Adding the row is the point where the AllowDBNull rules are enforced and the table's
            ' RowChanging and RowChanged overrides run.
            Me.Rows.Add(rowSalesProducts)
            Return rowSalesProducts
        End Function

        ''' <summary>
        ''' Copies the schema without the data and returns it as the typed table.
        ''' </summary>
        Public Overrides Function Clone() As DataTable
            ' The base Clone obtains its new instance through CreateInstance, which is why that
            ' override is needed for this cast to succeed.
            Dim cln As clsDtSalesProducts = CType(MyBase.Clone, clsDtSalesProducts)
            ' Re-reads the column fields by name from the clone's own Columns collection, so that
            ' the clone's typed accessors resolve against its own columns.
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' Used by the base class whenever it needs a fresh table of the same type, for example
        ''' during Clone.
        ''' </summary>
        Protected Overrides Function CreateInstance() As DataTable
            Return New clsDtSalesProducts()
        End Function

        ''' <summary>
        ''' Rebinds each cached column field by looking up its name in Columns. Use it after the
        ''' column set has been rebuilt outside InitClass, as in Clone. The string indexer returns
        ''' Nothing for a name that is absent, so a missing column shows up later as a failure in
        ''' the accessor that uses it, not here.
        ''' </summary>
        Friend Sub InitVars()
            ' The lookups run in the same order as in InitClass, but this method depends only on
            ' the names, not on column positions.
            Me.m_dcfldSaleID = Me.Columns(FieldNamefldSaleID)
            Me.m_dcfldSaleProductID = Me.Columns(FieldNamefldSaleProductID)
            Me.m_dcfldSaleProductCode = Me.Columns(FieldNamefldSaleProductCode)
            Me.m_dcfldSaleProductWeight = Me.Columns(FieldNamefldSaleProductWeight)
            Me.m_dcfldSaleProductPrice = Me.Columns(FieldNamefldSaleProductPrice)
            Me.m_dcfldSaleProductQuantity = Me.Columns(FieldNamefldSaleProductQuantity)
            Me.m_dcfldSaleProductDescription = Me.Columns(FieldNamefldSaleProductDescription)
            Me.m_dcfldSaleProductTax = Me.Columns(FieldNamefldSaleProductTax)
            Me.m_dcfldSaleProductPriceOrg = Me.Columns(FieldNamefldSaleProductPriceOrg)
            Me.m_dcfldSaleProductPricePerUnit = Me.Columns(FieldNamefldSaleProductPricePerUnit)
            Me.m_dcfldSaleProductManualWeight = Me.Columns(FieldNamefldSaleProductManualWeight)
            Me.m_dcfldSaleProductManualPrice = Me.Columns(FieldNamefldSaleProductManualPrice)
            Me.m_dcfldSaleProductWeightBased = Me.Columns(FieldNamefldSaleProductWeightBased)
            Me.m_dcfldSaleProductCostPrice = Me.Columns(FieldNamefldSaleProductCostPrice)
            Me.m_dcGiftCardID = Me.Columns(FieldNameGiftCardID)
            Me.m_dcScannedBarcode = Me.Columns(FieldNameScannedBarcode)
            Me.m_dcIsWeightCalculated = Me.Columns(FieldNameIsWeightCalculated)
            Me.m_dcParentSaleProductID = Me.Columns(FieldNameParentSaleProductID)
            Me.m_dcPosKitItemID = Me.Columns(FieldNamePosKitItemID)
            Me.m_dcPosKitID = Me.Columns(FieldNamePosKitID)
            Me.m_dcNotes = Me.Columns(FieldNameNotes)
            Me.m_dcIsSpecial = Me.Columns(FieldNameIsSpecial)
            Me.m_dcPriceBreakPricePerUnitIncTax = Me.Columns(FieldNamePriceBreakPricePerUnitIncTax)
            Me.m_dcPriceBreakTaxPerItem = Me.Columns(FieldNamePriceBreakTaxPerItem)
            Me.m_dcTaxable = Me.Columns(FieldNameTaxable)
            Me.m_dcProductPLU = Me.Columns(FieldNameProductPLU)
            Me.m_dcPrinted = Me.Columns(FieldNamePrinted)
            Me.m_dcGiftCardCode = Me.Columns(FieldNameGiftCardCode)
            Me.m_dcIsPriceBreak = Me.Columns(FieldNameIsPriceBreak)
        End Sub

        ''' <summary>
        ''' Creates the schema from scratch. The order of Columns.Add calls fixes each column's
        ''' ordinal, and AddSalesProductsRow's value array relies on those ordinals.
        ''' </summary>
        Private Sub InitClass()
            ' MappingType.Element makes the column serialize as an XML child element when the
            ' table is written or read as XML.
            Me.m_dcfldSaleID = New DataColumn(FieldNamefldSaleID, GetType(Long), Nothing, MappingType.Element)
            ' Seven columns forbid DBNull: sale ID, product ID, weight, price, quantity,
            ' description and the manual price flag. Their row getters have no null guard and no
            ' IsXNull or SetXNull helpers.
            Me.m_dcfldSaleID.AllowDBNull = False
            Me.Columns.Add(Me.m_dcfldSaleID)

            Me.m_dcfldSaleProductID = New DataColumn(FieldNamefldSaleProductID, GetType(Integer), Nothing, MappingType.Element)
            Me.m_dcfldSaleProductID.AllowDBNull = False
            Me.Columns.Add(Me.m_dcfldSaleProductID)

            Me.m_dcfldSaleProductCode = New DataColumn(FieldNamefldSaleProductCode, GetType(String), Nothing, MappingType.Element)
            ' Code is the only nullable column among the first six. Its row accessor therefore has
            ' the null-guarded getter and the IsNull and SetNull pair.
            Me.m_dcfldSaleProductCode.AllowDBNull = True
            Me.Columns.Add(Me.m_dcfldSaleProductCode)

            Me.m_dcfldSaleProductWeight = New DataColumn(FieldNamefldSaleProductWeight, GetType(Decimal), Nothing, MappingType.Element)
            Me.m_dcfldSaleProductWeight.AllowDBNull = False
            Me.Columns.Add(Me.m_dcfldSaleProductWeight)

            Me.m_dcfldSaleProductPrice = New DataColumn(FieldNamefldSaleProductPrice, GetType(Decimal), Nothing, MappingType.Element)
            Me.m_dcfldSaleProductPrice.AllowDBNull = False
            Me.Columns.Add(Me.m_dcfldSaleProductPrice)

            Me.m_dcfldSaleProductQuantity = New DataColumn(FieldNamefldSaleProductQuantity, GetType(Integer), Nothing, MappingType.Element)
            Me.m_dcfldSaleProductQuantity.AllowDBNull = False
            Me.Columns.Add(Me.m_dcfldSaleProductQuantity)

            Me.m_dcfldSaleProductDescription = New DataColumn(FieldNamefldSaleProductDescription, GetType(String), Nothing, MappingType.Element)
            ' Description is a string but still non-nullable, so a row added without it, or with
            ' it set to DBNull, is rejected by Rows.Add.
            Me.m_dcfldSaleProductDescription.AllowDBNull = False
            Me.Columns.Add(Me.m_dcfldSaleProductDescription)

            Me.m_dcfldSaleProductTax = New DataColumn(FieldNamefldSaleProductTax, GetType(Decimal), Nothing, MappingType.Element)
            Me.m_dcfldSaleProductTax.AllowDBNull = True
            Me.Columns.Add(Me.m_dcfldSaleProductTax)

            Me.m_dcfldSaleProductPriceOrg = New DataColumn(FieldNamefldSaleProductPriceOrg, GetType(Decimal), Nothing, MappingType.Element)
            Me.m_dcfldSaleProductPriceOrg.AllowDBNull = True
            Me.Columns.Add(Me.m_dcfldSaleProductPriceOrg)

            Me.m_dcfldSaleProductPricePerUnit = New DataColumn(FieldNamefldSaleProductPricePerUnit, GetType(Decimal), Nothing, MappingType.Element)
            Me.m_dcfldSaleProductPricePerUnit.AllowDBNull = True
            Me.Columns.Add(Me.m_dcfldSaleProductPricePerUnit)

            Me.m_dcfldSaleProductManualWeight = New DataColumn(FieldNamefldSaleProductManualWeight, GetType(Boolean), Nothing, MappingType.Element)
            Me.m_dcfldSaleProductManualWeight.AllowDBNull = True
            Me.Columns.Add(Me.m_dcfldSaleProductManualWeight)

            Me.m_dcfldSaleProductManualPrice = New DataColumn(FieldNamefldSaleProductManualPrice, GetType(Boolean), Nothing, MappingType.Element)
            ' The manual price flag is non-nullable, unlike the manual weight flag just above, so
            ' its row property has no null helpers.
            Me.m_dcfldSaleProductManualPrice.AllowDBNull = False
            Me.Columns.Add(Me.m_dcfldSaleProductManualPrice)

            Me.m_dcfldSaleProductWeightBased = New DataColumn(FieldNamefldSaleProductWeightBased, GetType(Boolean), Nothing, MappingType.Element)
            Me.m_dcfldSaleProductWeightBased.AllowDBNull = True
            Me.Columns.Add(Me.m_dcfldSaleProductWeightBased)

            Me.m_dcfldSaleProductCostPrice = New DataColumn(FieldNamefldSaleProductCostPrice, GetType(Decimal), Nothing, MappingType.Element)
            Me.m_dcfldSaleProductCostPrice.AllowDBNull = True
            Me.Columns.Add(Me.m_dcfldSaleProductCostPrice)

            Me.m_dcGiftCardID = New DataColumn(FieldNameGiftCardID, GetType(Integer), Nothing, MappingType.Element)
            Me.m_dcGiftCardID.AllowDBNull = True
            Me.Columns.Add(Me.m_dcGiftCardID)

            Me.m_dcScannedBarcode = New DataColumn(FieldNameScannedBarcode, GetType(String), Nothing, MappingType.Element)
            Me.m_dcScannedBarcode.AllowDBNull = True
            Me.Columns.Add(Me.m_dcScannedBarcode)

            Me.m_dcIsWeightCalculated = New DataColumn(FieldNameIsWeightCalculated, GetType(Boolean), Nothing, MappingType.Element)
            Me.m_dcIsWeightCalculated.AllowDBNull = True
            Me.Columns.Add(Me.m_dcIsWeightCalculated)

            Me.m_dcParentSaleProductID = New DataColumn(FieldNameParentSaleProductID, GetType(Integer), Nothing, MappingType.Element)
            Me.m_dcParentSaleProductID.AllowDBNull = True
            Me.Columns.Add(Me.m_dcParentSaleProductID)

            ' Kit item and kit identifiers are stored as Guid columns. Both allow DBNull, so a
            ' line item need not belong to a kit.
            Me.m_dcPosKitItemID = New DataColumn(FieldNamePosKitItemID, GetType(Guid), Nothing, MappingType.Element)
            Me.m_dcPosKitItemID.AllowDBNull = True
            Me.Columns.Add(Me.m_dcPosKitItemID)

            Me.m_dcPosKitID = New DataColumn(FieldNamePosKitID, GetType(Guid), Nothing, MappingType.Element)
            Me.m_dcPosKitID.AllowDBNull = True
            Me.Columns.Add(Me.m_dcPosKitID)

            Me.m_dcNotes = New DataColumn(FieldNameNotes, GetType(String), Nothing, MappingType.Element)
            Me.m_dcNotes.AllowDBNull = True
            Me.Columns.Add(Me.m_dcNotes)

            Me.m_dcIsSpecial = New DataColumn(FieldNameIsSpecial, GetType(Boolean), Nothing, MappingType.Element)
            Me.m_dcIsSpecial.AllowDBNull = True
            Me.Columns.Add(Me.m_dcIsSpecial)

            Me.m_dcPriceBreakPricePerUnitIncTax = New DataColumn(FieldNamePriceBreakPricePerUnitIncTax, GetType(Decimal), Nothing, MappingType.Element)
            Me.m_dcPriceBreakPricePerUnitIncTax.AllowDBNull = True
            Me.Columns.Add(Me.m_dcPriceBreakPricePerUnitIncTax)

            Me.m_dcPriceBreakTaxPerItem = New DataColumn(FieldNamePriceBreakTaxPerItem, GetType(Decimal), Nothing, MappingType.Element)
            Me.m_dcPriceBreakTaxPerItem.AllowDBNull = True
            Me.Columns.Add(Me.m_dcPriceBreakTaxPerItem)

            Me.m_dcTaxable = New DataColumn(FieldNameTaxable, GetType(Boolean), Nothing, MappingType.Element)
            Me.m_dcTaxable.AllowDBNull = True
            Me.Columns.Add(Me.m_dcTaxable)

            Me.m_dcProductPLU = New DataColumn(FieldNameProductPLU, GetType(String), Nothing, MappingType.Element)
            Me.m_dcProductPLU.AllowDBNull = True
            Me.Columns.Add(Me.m_dcProductPLU)

            Me.m_dcPrinted = New DataColumn(FieldNamePrinted, GetType(Boolean), Nothing, MappingType.Element)
            Me.m_dcPrinted.AllowDBNull = True
            Me.Columns.Add(Me.m_dcPrinted)

            Me.m_dcGiftCardCode = New DataColumn(FieldNameGiftCardCode, GetType(String), Nothing, MappingType.Element)
            Me.m_dcGiftCardCode.AllowDBNull = True
            Me.Columns.Add(Me.m_dcGiftCardCode)

            Me.m_dcIsPriceBreak = New DataColumn(FieldNameIsPriceBreak, GetType(Boolean), Nothing, MappingType.Element)
            Me.m_dcIsPriceBreak.AllowDBNull = True
            Me.Columns.Add(Me.m_dcIsPriceBreak)

        End Sub

        ''' <summary>
        ''' Returns a detached row that is not yet in Rows. The caller must set at least the
        ''' non-nullable columns and then pass it to AddSalesProductsRow(row).
        ''' </summary>
        Public Function NewSalesProductsRow() As clsDrSalesProducts
            Return CType(Me.NewRow, clsDrSalesProducts)
        End Function

        ''' <summary>
        ''' The base NewRow calls this factory, so every row this table creates is a
        ''' clsDrSalesProducts. That guarantee is what the casts in NewSalesProductsRow and the
        ''' event overrides depend on.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New clsDrSalesProducts(builder)
        End Function

        ''' <summary>
        ''' Tells the base class which row type to use when it creates typed row arrays.
        ''' </summary>
        Protected Overrides Function GetRowType() As System.Type
            Return GetType(clsDrSalesProducts)
        End Function

        ''' <summary>
        ''' Fires after a row is added, changed, committed or rolled back. Setting any property on
        ''' an attached row outside BeginEdit also reaches this method, with Action set to Change.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            ' The base method runs first, so handlers of the untyped RowChanged event see the
            ' change before the typed handlers do.
            MyBase.OnRowChanged(e)
            ' Tests the hidden VB backing field of the event, which skips allocating the typed
            ' event arguments when no one has subscribed.
            If (Not (Me.SalesProductsRowChangedEvent) Is Nothing) Then
                RaiseEvent SalesProductsRowChanged(Me, New clsDtSalesProductsRowChangeEventArgs(CType(e.Row, clsDrSalesProducts), e.Action))
            End If

        End Sub

        ''' <summary>
        ''' Fires before the change is committed to the row. An exception thrown from a typed
        ''' handler here propagates out of the operation that triggered the change, such as Rows.Add
        ''' or a property setter.
        ''' </summary>
        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.SalesProductsRowChangingEvent) Is Nothing) Then
                RaiseEvent SalesProductsRowChanging(Me, New clsDtSalesProductsRowChangeEventArgs(CType(e.Row, clsDrSalesProducts), e.Action))
            End If

        End Sub

        ''' <summary>
        ''' Fires after Delete has marked the row. At that point the row's current values can no
        ''' longer be read through the typed properties without an exception.
        ''' </summary>
        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.SalesProductsRowDeletedEvent) Is Nothing) Then
                RaiseEvent SalesProductsRowDeleted(Me, New clsDtSalesProductsRowChangeEventArgs(CType(e.Row, clsDrSalesProducts), e.Action))
            End If

        End Sub

        ''' <summary>
        ''' Fires before the row is marked deleted, so handlers can still read its current values.
        ''' </summary>
        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.SalesProductsRowDeletingEvent) Is Nothing) Then
                RaiseEvent SalesProductsRowDeleting(Me, New clsDtSalesProductsRowChangeEventArgs(CType(e.Row, clsDrSalesProducts), e.Action))
            End If

        End Sub

        ''' <summary>
        ''' Rows.Remove takes the row out of the collection outright, not just marking it Deleted. A
        ''' row removed this way leaves no pending delete for a data adapter to send to the
        ''' database.
        ''' </summary>
        Public Sub RemoveSalesProductsRow(ByVal row As clsDrSalesProducts)
            Me.Rows.Remove(row)
        End Sub

        ''' <summary>
        ''' Signature shared by the four typed events, carrying the typed row and the DataRowAction.
        ''' </summary>
        Public Delegate Sub SalesProductsRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtSalesProductsRowChangeEventArgs)

    End Class

    Partial Public Class clsDrSalesProducts
        Inherits Data.DataRow

        ''' <summary>
        ''' Called only through the table's NewRowFromBuilder, since the builder type cannot be
        ''' created by user code.
        ''' </summary>
        Friend Sub New(ByVal rb As DataRowBuilder)

            MyBase.New(rb)
            ' Caches the owning typed table once. Every property below reaches its column through
            ' this reference, so it must be set before any accessor runs.
            Me.m_dtSalesProducts = CType(Me.Table, clsDtSalesProducts)

        End Sub

        ''' <summary>
        ''' The column is non-nullable, so the getter has no null guard. Reading it on a fresh row
        ''' before it is assigned fails in the cast with an unwrapped InvalidCastException.
        ''' </summary>
        Public Property fldSaleID() As Long
            Get
                ' CType unboxes the stored Long. The column type and the property type must stay
                ' the same, or the conversion here changes behaviour.
                Return CType(Me(Me.m_dtSalesProducts.fldSaleIDColumn), Long)
            End Get
            Set(ByVal value As Long)
                Me(Me.m_dtSalesProducts.fldSaleIDColumn) = value
            End Set
        End Property

        Public Property fldSaleProductID() As Integer
            Get
                Return CType(Me(Me.m_dtSalesProducts.fldSaleProductIDColumn), Integer)
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtSalesProducts.fldSaleProductIDColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' This is the null-guarded pattern used for each nullable column. The getter converts
        ''' DBNull into a StrongTypingException, so callers should test IsfldSaleProductCodeNull
        ''' first.
        ''' </summary>
        Public Property fldSaleProductCode() As String
            Get
                Try
                    ' Converting DBNull.Value to String throws InvalidCastException. That is the
                    ' only path into the Catch below for a String column.
                    Return CType(Me(Me.m_dtSalesProducts.fldSaleProductCodeColumn), String)
                Catch e As InvalidCastException
                    ' Wraps the cast failure so the caller gets a typed-data exception that keeps
                    ' the original as InnerException. The message text is fixed and does not
                    ' change with the table's actual name.
                    Throw New StrongTypingException("The value for column 'fldSaleProductCode' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtSalesProducts.fldSaleProductCodeColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Returns True both for a value that was never set on a new row and for one cleared with
        ''' SetfldSaleProductCodeNull.
        ''' </summary>
        Public Function IsfldSaleProductCodeNull() As Boolean
            Return Me.IsNull(Me.m_dtSalesProducts.fldSaleProductCodeColumn)
        End Function

        ''' <summary>
        ''' Stores DBNull.Value instead of Nothing or an empty string, so IsfldSaleProductCodeNull
        ''' then reports True. This is allowed only because InitClass set AllowDBNull True for this
        ''' column.
        ''' </summary>
        Public Sub SetfldSaleProductCodeNull()
            Me(Me.m_dtSalesProducts.fldSaleProductCodeColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' The weight is non-nullable and unguarded. A weight of 0 is a valid stored value and is
        ''' distinct from an unset one, which throws on read.
        ''' </summary>
        Public Property fldSaleProductWeight() As Decimal
            Get
                Return CType(Me(Me.m_dtSalesProducts.fldSaleProductWeightColumn), Decimal)
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtSalesProducts.fldSaleProductWeightColumn) = value
            End Set
        End Property

        Public Property fldSaleProductPrice() As Decimal
            Get
                Return CType(Me(Me.m_dtSalesProducts.fldSaleProductPriceColumn), Decimal)
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtSalesProducts.fldSaleProductPriceColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Quantity is an Integer column. Assigning a value outside the Int32 range fails at the
        ''' call site, before it reaches the row.
        ''' </summary>
        Public Property fldSaleProductQuantity() As Integer
            Get
                Return CType(Me(Me.m_dtSalesProducts.fldSaleProductQuantityColumn), Integer)
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtSalesProducts.fldSaleProductQuantityColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Unlike fldSaleProductCode, this String getter has no Catch, because the column forbids
        ''' DBNull once the row is in the table.
        ''' </summary>
        Public Property fldSaleProductDescription() As String
            Get
                Return CType(Me(Me.m_dtSalesProducts.fldSaleProductDescriptionColumn), String)
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtSalesProducts.fldSaleProductDescriptionColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Example: for a row whose tax column was cleared, IsfldSaleProductTaxNull returns True,
        ''' while reading this property throws StrongTypingException wrapping the
        ''' InvalidCastException from unboxing DBNull to Decimal.
        ''' </summary>
        Public Property fldSaleProductTax() As Decimal
            Get
                Try
                    Return CType(Me(Me.m_dtSalesProducts.fldSaleProductTaxColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldSaleProductTax' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtSalesProducts.fldSaleProductTaxColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Check this before reading fldSaleProductTax, because a null tax is stored as DBNull and
        ''' not as zero.
        ''' </summary>
        Public Function IsfldSaleProductTaxNull() As Boolean
            Return Me.IsNull(Me.m_dtSalesProducts.fldSaleProductTaxColumn)
        End Function

        ''' <summary>
        ''' Clears the tax to DBNull. A later read of fldSaleProductTax throws until a Decimal is
        ''' assigned again.
        ''' </summary>
        Public Sub SetfldSaleProductTaxNull()
            Me(Me.m_dtSalesProducts.fldSaleProductTaxColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' The price column stands apart from this nullable one: price must always be present,
        ''' while this value may be absent and is guarded like the tax.
        ''' </summary>
        Public Property fldSaleProductPriceOrg() As Decimal
            Get
                Try
                    Return CType(Me(Me.m_dtSalesProducts.fldSaleProductPriceOrgColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldSaleProductPriceOrg' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtSalesProducts.fldSaleProductPriceOrgColumn) = value
            End Set
        End Property

        Public Function IsfldSaleProductPriceOrgNull() As Boolean
            Return Me.IsNull(Me.m_dtSalesProducts.fldSaleProductPriceOrgColumn)
        End Function

        Public Sub SetfldSaleProductPriceOrgNull()
            Me(Me.m_dtSalesProducts.fldSaleProductPriceOrgColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Nullable like the tax. A zero per-unit price is a stored value and is different from
        ''' DBNull.
        ''' </summary>
        Public Property fldSaleProductPricePerUnit() As Decimal
            Get
                Try
                    Return CType(Me(Me.m_dtSalesProducts.fldSaleProductPricePerUnitColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldSaleProductPricePerUnit' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtSalesProducts.fldSaleProductPricePerUnitColumn) = value
            End Set
        End Property

        Public Function IsfldSaleProductPricePerUnitNull() As Boolean
            Return Me.IsNull(Me.m_dtSalesProducts.fldSaleProductPricePerUnitColumn)
        End Function

        Public Sub SetfldSaleProductPricePerUnitNull()
            Me(Me.m_dtSalesProducts.fldSaleProductPricePerUnitColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Although this is a Boolean flag, it allows DBNull, so there are three states: True,
        ''' False and null. Only the null state throws on read.
        ''' </summary>
        Public Property fldSaleProductManualWeight() As Boolean
            Get
                Try
                    Return CType(Me(Me.m_dtSalesProducts.fldSaleProductManualWeightColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldSaleProductManualWeight' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtSalesProducts.fldSaleProductManualWeightColumn) = value
            End Set
        End Property

        Public Function IsfldSaleProductManualWeightNull() As Boolean
            Return Me.IsNull(Me.m_dtSalesProducts.fldSaleProductManualWeightColumn)
        End Function

        Public Sub SetfldSaleProductManualWeightNull()
            Me(Me.m_dtSalesProducts.fldSaleProductManualWeightColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Non-nullable flag with no guard, in contrast to the manual weight flag above.
        ''' </summary>
        Public Property fldSaleProductManualPrice() As Boolean
            Get
                Return CType(Me(Me.m_dtSalesProducts.fldSaleProductManualPriceColumn), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtSalesProducts.fldSaleProductManualPriceColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Nullable three-state flag. Use IsfldSaleProductWeightBasedNull to tell null apart from
        ''' False before reading.
        ''' </summary>
        Public Property fldSaleProductWeightBased() As Boolean
            Get
                Try
                    Return CType(Me(Me.m_dtSalesProducts.fldSaleProductWeightBasedColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldSaleProductWeightBased' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtSalesProducts.fldSaleProductWeightBasedColumn) = value
            End Set
        End Property

        Public Function IsfldSaleProductWeightBasedNull() As Boolean
            Return Me.IsNull(Me.m_dtSalesProducts.fldSaleProductWeightBasedColumn)
        End Function

        Public Sub SetfldSaleProductWeightBasedNull()
            Me(Me.m_dtSalesProducts.fldSaleProductWeightBasedColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Nullable cost price. Reading it when absent throws StrongTypingException, not returning
        ''' zero.
        ''' </summary>
        Public Property fldSaleProductCostPrice() As Decimal
            Get
                Try
                    Return CType(Me(Me.m_dtSalesProducts.fldSaleProductCostPriceColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldSaleProductCostPrice' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtSalesProducts.fldSaleProductCostPriceColumn) = value
            End Set
        End Property

        Public Function IsfldSaleProductCostPriceNull() As Boolean
            Return Me.IsNull(Me.m_dtSalesProducts.fldSaleProductCostPriceColumn)
        End Function

        Public Sub SetfldSaleProductCostPriceNull()
            Me(Me.m_dtSalesProducts.fldSaleProductCostPriceColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Nullable integer. A line with no gift card keeps DBNull here, which the getter reports
        ''' as StrongTypingException.
        ''' </summary>
        Public Property GiftCardID() As Integer
            Get
                Try
                    Return CType(Me(Me.m_dtSalesProducts.GiftCardIDColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'GiftCardID' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtSalesProducts.GiftCardIDColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Test this before reading GiftCardID, because the getter throws when the value is DBNull.
        ''' </summary>
        Public Function IsGiftCardIDNull() As Boolean
            Return Me.IsNull(Me.m_dtSalesProducts.GiftCardIDColumn)
        End Function

        ''' <summary>
        ''' Clears the gift card reference to DBNull. As with the other setters, on an attached row
        ''' this raises the table's RowChanging and RowChanged handlers.
        ''' </summary>
        Public Sub SetGiftCardIDNull()
            Me(Me.m_dtSalesProducts.GiftCardIDColumn) = System.Convert.DBNull
        End Sub

    End Class
End Class

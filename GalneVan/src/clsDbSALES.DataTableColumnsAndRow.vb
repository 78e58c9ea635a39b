' Defines a strongly typed in-memory table of sale records and the row type that reads and writes
' its values. The table class builds nineteen columns in InitClass, keeps one field per column,
' and exposes each column through a read-only property. The row class caches its owning table and
' indexes its own values through those column properties. The table creates rows through NewRow,
' which the base class routes to NewRowFromBuilder, so rows it makes are clsDrSALES and the casts
' in Item, NewSALESRow and the event overrides succeed. Clone relies on InitVars to point the
' copy's column fields at the copy's own columns.
Partial Public NotInheritable Class clsDbSALES

    Partial Public Class clsDtSALES
        Inherits System.Data.TypedTableBase(Of clsDrSALES)

        ''' <summary>
        ''' Each column property returns the cached field, not a fresh lookup by name. The value is
        ''' only valid once InitClass or InitVars has set the field. The row class uses these
        ''' properties as indexers, so a field left unset here would make every matching row
        ''' accessor fail.
        ''' </summary>
        Public ReadOnly Property fldSaleDateTimeColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcfldSaleDateTime
            End Get
        End Property

        Public ReadOnly Property fldOperatorCodeColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcfldOperatorCode
            End Get
        End Property

        Public ReadOnly Property fldCustomerIDColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcfldCustomerID
            End Get
        End Property

        ''' <summary>
        ''' Money columns such as this one are Decimal in InitClass. Amounts therefore round-trip
        ''' without binary floating-point error.
        ''' </summary>
        Public ReadOnly Property fldSaleMoneyReceivedColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcfldSaleMoneyReceived
            End Get
        End Property

        Public ReadOnly Property fldDiscountResonIDColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcfldDiscountResonID
            End Get
        End Property

        Public ReadOnly Property fldDiscountTypeIDColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcfldDiscountTypeID
            End Get
        End Property

        Public ReadOnly Property fldSaleDiscountColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcfldSaleDiscount
            End Get
        End Property

        Public ReadOnly Property fldSaleInvoiceNumberColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcfldSaleInvoiceNumber
            End Get
        End Property

        Public ReadOnly Property fldSaleMarkDownColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcfldSaleMarkDown
            End Get
        End Property

        Public ReadOnly Property fldSaleComputerNameColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcfldSaleComputerName
            End Get
        End Property

        ''' <summary>
        ''' Backs fldSaledHold on the row class. InitClass types this column as Boolean and lets it
        ''' be DBNull, so a row can be neither held nor unheld until it is set.
        ''' </summary>
        Public ReadOnly Property fldSaledHoldColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcfldSaledHold
            End Get
        End Property

        Public ReadOnly Property fldSaleHoldCommentColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcfldSaleHoldComment
            End Get
        End Property

        Public ReadOnly Property fldSalesShiftIDColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcfldSalesShiftID
            End Get
        End Property

        Public ReadOnly Property fldSaleGrandTotalExColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcfldSaleGrandTotalEx
            End Get
        End Property

        Public ReadOnly Property fldSalePostcodeColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcfldSalePostcode
            End Get
        End Property

        Public ReadOnly Property fldSaleCompleteColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcfldSaleComplete
            End Get
        End Property

        Public ReadOnly Property fldSaleInTenderColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcfldSaleInTender
            End Get
        End Property

        Public ReadOnly Property fldSaleTaxTotalColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcfldSaleTaxTotal
            End Get
        End Property

        ''' <summary>
        ''' This is the row collection's count, which still includes rows marked Deleted and not yet
        ''' accepted. For example, with 3 rows where one has had Delete called, Count is 3 until
        ''' AcceptChanges removes it.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Position-based access to the table's rows, cast to the typed row. An index outside 0 to
        ''' Count-1 makes the row collection throw before the cast runs.
        ''' </summary>
        Public Default ReadOnly Property Item(ByVal index As Integer) As clsDrSALES
            Get
                Return CType(Me.Rows(index), clsDrSALES)
            End Get
        End Property

        ''' <summary>
        ''' Adds a row that must already have been made by this table, for example through
        ''' NewSALESRow. Rows.Add raises the change events that the overrides below forward as SALES
        ''' events.
        ''' </summary>
        Public Overloads Sub AddSALESRow(ByVal row As clsDrSALES)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' Builds and adds a row in one call from a value for every column. The parameter order
        ''' must match the column order in InitClass, because the values are assigned positionally.
        ''' </summary>
        Public Overloads Function AddSALESRow( _
                    ByVal fldSaleID As Long, ByVal fldSaleDateTime As Date, ByVal fldOperatorCode As Short, _
                    ByVal fldCustomerID As Long, ByVal fldSaleMoneyReceived As Decimal, ByVal fldDiscountResonID As Long, _
                    ByVal fldDiscountTypeID As Long, ByVal fldSaleDiscount As Decimal, _
                    ByVal fldSaleInvoiceNumber As String, ByVal fldSaleMarkDown As Decimal, ByVal fldSaleComputerName As String, _
                    ByVal fldSaledHold As Boolean, ByVal fldSaleHoldComment As String, ByVal fldSalesShiftID As Long, _
                    ByVal fldSaleGrandTotalEx As Decimal, ByVal fldSalePostcode As String, ByVal fldSaleComplete As Boolean, _
                    ByVal fldSaleInTender As String, ByVal fldSaleTaxTotal As Decimal) As clsDrSALES
            ' NewRow goes through NewRowFromBuilder, so the cast to clsDrSALES holds.
            Dim rowSALESRow As clsDrSALES = CType(Me.NewRow, clsDrSALES)
            ' This array holds 19 values in exactly the order InitClass adds the columns: index 0
            ' is fldSaleID and index 18 is fldSaleTaxTotal. Reordering either list silently stores
            ' values in the wrong columns, or fails the type conversion when the types differ.
            Dim columnValuesArray() As Object = New Object() {fldSaleID, fldSaleDateTime, fldOperatorCode, fldCustomerID, fldSaleMoneyReceived, fldDiscountResonID, fldDiscountTypeID, fldSaleDiscount, fldSaleInvoiceNumber, fldSaleMarkDown, fldSaleComputerName, fldSaledHold, fldSaleHoldComment, fldSalesShiftID, fldSaleGrandTotalEx, fldSalePostcode, fldSaleComplete, fldSaleInTender, fldSaleTaxTotal}
            ' ItemArray assigns every column at once and converts each value to its column's type.
            ' A value that cannot convert throws here, before the row is added.
            rowSALESRow.ItemArray = columnValuesArray
            ' Adding checks the columns created with AllowDBNull False. A row reaching this point
            ' already has values for them, because those parameters are value types.
            Me.Rows.Add(rowSALESRow)
            Return rowSALESRow
        End Function

        ''' <summary>
        ''' The base Clone copies the schema into an instance from CreateInstance but does not fill
        ''' the typed column fields. InitVars then looks each column up by name in the clone's
        ''' collection, so the clone's properties return the clone's columns and not stale
        ''' references.
        ''' </summary>
        Public Overrides Function Clone() As System.Data.DataTable
            Dim cln As clsDtSALES = CType(MyBase.Clone, clsDtSALES)
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' The base class calls this when it needs a new table of the same kind, for example during
        ''' Clone. Returning the typed class keeps the copy typed.
        ''' </summary>
        Protected Overrides Function CreateInstance() As System.Data.DataTable
            Return New clsDtSALES
        End Function

        ''' <summary>
        ''' Rebinds every column field by name from the existing Columns collection, without
        ''' creating columns. A column name missing from the collection leaves its field Nothing,
        ''' and any accessor that uses that field then fails.
        ''' </summary>
        Friend Sub InitVars()
            Me.m_dcfldSaleID = MyBase.Columns(clsDbSALES.FieldNamefldSaleID)
            Me.m_dcfldSaleDateTime = MyBase.Columns(clsDbSALES.FieldNamefldSaleDateTime)
            Me.m_dcfldOperatorCode = MyBase.Columns(clsDbSALES.FieldNamefldOperatorCode)
            Me.m_dcfldCustomerID = MyBase.Columns(clsDbSALES.FieldNamefldCustomerID)
            Me.m_dcfldSaleMoneyReceived = MyBase.Columns(clsDbSALES.FieldNamefldSaleMoneyReceived)
            Me.m_dcfldDiscountResonID = MyBase.Columns(clsDbSALES.FieldNamefldDiscountResonID)
            Me.m_dcfldDiscountTypeID = MyBase.Columns(clsDbSALES.FieldNamefldDiscountTypeID)
            Me.m_dcfldSaleDiscount = MyBase.Columns(clsDbSALES.FieldNamefldSaleDiscount)
            Me.m_dcfldSaleInvoiceNumber = MyBase.Columns(clsDbSALES.FieldNamefldSaleInvoiceNumber)
            Me.m_dcfldSaleMarkDown = MyBase.Columns(clsDbSALES.FieldNamefldSaleMarkDown)
            Me.m_dcfldSaleComputerName = MyBase.Columns(clsDbSALES.FieldNamefldSaleComputerName)
            Me.m_dcfldSaledHold = MyBase.Columns(clsDbSALES.FieldNamefldSaledHold)
            Me.m_dcfldSaleHoldComment = MyBase.Columns(clsDbSALES.FieldNamefldSaleHoldComment)
            Me.m_dcfldSalesShiftID = MyBase.Columns(clsDbSALES.FieldNamefldSalesShiftID)
            Me.m_dcfldSaleGrandTotalEx = MyBase.Columns(clsDbSALES.FieldNamefldSaleGrandTotalEx)
            Me.m_dcfldSalePostcode = MyBase.Columns(clsDbSALES.FieldNamefldSalePostcode)
            Me.m_dcfldSaleComplete = MyBase.Columns(clsDbSALES.FieldNamefldSaleComplete)
            Me.m_dcfldSaleInTender = MyBase.Columns(clsDbSALES.FieldNamefldSaleInTender)
            Me.m_dcfldSaleTaxTotal = MyBase.Columns(clsDbSALES.FieldNamefldSaleTaxTotal)
        End Sub

        ''' <summary>
        ''' Creates and adds all nineteen columns in a fixed order. That order is also the
        ''' positional order AddSALESRow relies on. Each column uses its shared field-name constant,
        ''' its .NET type, no expression, and element mapping for XML.
        ''' </summary>
        Private Sub InitClass()
            ' Only fldSaleID, fldSaleDateTime and fldCustomerID are created with AllowDBNull
            ' False. This is why the row class has no Is/Set null helpers for them, and why their
            ' getters do not catch casts.
            Me.m_dcfldSaleID = New System.Data.DataColumn(clsDbSALES.FieldNamefldSaleID, GetType(Long), Nothing, System.Data.MappingType.Element)
            Me.m_dcfldSaleID.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcfldSaleID)
            Me.m_dcfldSaleDateTime = New System.Data.DataColumn(clsDbSALES.FieldNamefldSaleDateTime, GetType(Date), Nothing, System.Data.MappingType.Element)
            Me.m_dcfldSaleDateTime.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcfldSaleDateTime)
            ' fldOperatorCode is a Short column, so values must fit from -32768 to 32767. Setting
            ' a wider number through the Short property fails at the caller's conversion, not in
            ' the table.
            Me.m_dcfldOperatorCode = New System.Data.DataColumn(clsDbSALES.FieldNamefldOperatorCode, GetType(Short), Nothing, System.Data.MappingType.Element)
            Me.m_dcfldOperatorCode.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcfldOperatorCode)
            Me.m_dcfldCustomerID = New System.Data.DataColumn(clsDbSALES.FieldNamefldCustomerID, GetType(Long), Nothing, System.Data.MappingType.Element)
            Me.m_dcfldCustomerID.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcfldCustomerID)
            Me.m_dcfldSaleMoneyReceived = New System.Data.DataColumn(clsDbSALES.FieldNamefldSaleMoneyReceived, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            Me.m_dcfldSaleMoneyReceived.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcfldSaleMoneyReceived)
            Me.m_dcfldDiscountResonID = New System.Data.DataColumn(clsDbSALES.FieldNamefldDiscountResonID, GetType(Long), Nothing, System.Data.MappingType.Element)
            Me.m_dcfldDiscountResonID.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcfldDiscountResonID)
            Me.m_dcfldDiscountTypeID = New System.Data.DataColumn(clsDbSALES.FieldNamefldDiscountTypeID, GetType(Long), Nothing, System.Data.MappingType.Element)
            Me.m_dcfldDiscountTypeID.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcfldDiscountTypeID)
            Me.m_dcfldSaleDiscount = New System.Data.DataColumn(clsDbSALES.FieldNamefldSaleDiscount, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            Me.m_dcfldSaleDiscount.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcfldSaleDiscount)
            Me.m_dcfldSaleInvoiceNumber = New System.Data.DataColumn(clsDbSALES.FieldNamefldSaleInvoiceNumber, GetType(String), Nothing, System.Data.MappingType.Element)
            Me.m_dcfldSaleInvoiceNumber.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcfldSaleInvoiceNumber)
            Me.m_dcfldSaleMarkDown = New System.Data.DataColumn(clsDbSALES.FieldNamefldSaleMarkDown, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            Me.m_dcfldSaleMarkDown.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcfldSaleMarkDown)
            Me.m_dcfldSaleComputerName = New System.Data.DataColumn(clsDbSALES.FieldNamefldSaleComputerName, GetType(String), Nothing, System.Data.MappingType.Element)
            Me.m_dcfldSaleComputerName.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcfldSaleComputerName)
            Me.m_dcfldSaledHold = New System.Data.DataColumn(clsDbSALES.FieldNamefldSaledHold, GetType(Boolean), Nothing, System.Data.MappingType.Element)
            Me.m_dcfldSaledHold.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcfldSaledHold)
            Me.m_dcfldSaleHoldComment = New System.Data.DataColumn(clsDbSALES.FieldNamefldSaleHoldComment, GetType(String), Nothing, System.Data.MappingType.Element)
            Me.m_dcfldSaleHoldComment.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcfldSaleHoldComment)
            Me.m_dcfldSalesShiftID = New System.Data.DataColumn(clsDbSALES.FieldNamefldSalesShiftID, GetType(Long), Nothing, System.Data.MappingType.Element)
            Me.m_dcfldSalesShiftID.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcfldSalesShiftID)
            Me.m_dcfldSaleGrandTotalEx = New System.Data.DataColumn(clsDbSALES.FieldNamefldSaleGrandTotalEx, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            Me.m_dcfldSaleGrandTotalEx.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcfldSaleGrandTotalEx)
            Me.m_dcfldSalePostcode = New System.Data.DataColumn(clsDbSALES.FieldNamefldSalePostcode, GetType(String), Nothing, System.Data.MappingType.Element)
            Me.m_dcfldSalePostcode.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcfldSalePostcode)
            Me.m_dcfldSaleComplete = New System.Data.DataColumn(clsDbSALES.FieldNamefldSaleComplete, GetType(Boolean), Nothing, System.Data.MappingType.Element)
            Me.m_dcfldSaleComplete.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcfldSaleComplete)
            Me.m_dcfldSaleInTender = New System.Data.DataColumn(clsDbSALES.FieldNamefldSaleInTender, GetType(String), Nothing, System.Data.MappingType.Element)
            Me.m_dcfldSaleInTender.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcfldSaleInTender)
            Me.m_dcfldSaleTaxTotal = New System.Data.DataColumn(clsDbSALES.FieldNamefldSaleTaxTotal, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            Me.m_dcfldSaleTaxTotal.AllowDBNull = True
            MyBase.Columns.Add(Me.m_dcfldSaleTaxTotal)
        End Sub

        ''' <summary>
        ''' Makes a detached row with this table's schema. The caller must set at least the three
        ''' non-nullable columns before passing it to AddSALESRow, or adding it throws.
        ''' </summary>
        Public Function NewSALESRow() As clsDrSALES
            Return CType(Me.NewRow, clsDrSALES)
        End Function

        ''' <summary>
        ''' The base NewRow calls this factory. Returning clsDrSALES here is what makes every row
        ''' the table creates a typed row.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As System.Data.DataRowBuilder) As System.Data.DataRow
            Return New clsDrSALES(builder)
        End Function

        ''' <summary>
        ''' Tells the base class which row type to use, for example when it builds typed row arrays.
        ''' </summary>
        Protected Overrides Function GetRowType() As System.Type
            Return GetType(clsDrSALES)
        End Function

        ''' <summary>
        ''' The base handler runs first, so plain RowChanged subscribers see the change before typed
        ''' SALESRowChanged subscribers. The same base-then-typed order holds for the other three
        ''' row events.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            ' The cast is valid because rows in this table come from NewRowFromBuilder. Action
            ' carries what happened to the row, such as Add or Change.
            RaiseEvent SALESRowChanged(Me, New clsDtSALESRowChangeEventArgs(CType(e.Row, clsDrSALES), e.Action))
        End Sub

        Protected Overrides Sub OnRowChanging(ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            RaiseEvent SALESRowChanging(Me, New clsDtSALESRowChangeEventArgs(CType(e.Row, clsDrSALES), e.Action))
        End Sub

        Protected Overrides Sub OnRowDeleted(ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            RaiseEvent SALESRowDeleted(Me, New clsDtSALESRowChangeEventArgs(CType(e.Row, clsDrSALES), e.Action))
        End Sub

        ''' <summary>
        ''' Raised before a row is deleted. A handler that throws here stops the delete, because the
        ''' exception propagates out of the deleting call.
        ''' </summary>
        Protected Overrides Sub OnRowDeleting(ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            RaiseEvent SALESRowDeleting(Me, New clsDtSALESRowChangeEventArgs(CType(e.Row, clsDrSALES), e.Action))
        End Sub

        ''' <summary>
        ''' Rows.Remove deletes the row and accepts that change at once. No Deleted row is left
        ''' behind, so a later data-adapter update will not see this removal as a delete.
        ''' </summary>
        Public Sub RemoveSALESRow(ByVal row As clsDrSALES)
            Me.Rows.Remove(row)
        End Sub

        ''' <summary>
        ''' Signature for the four typed row events. The event arguments carry the typed row, so
        ''' handlers need not cast.
        ''' </summary>
        Public Delegate Sub SALESRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtSALESRowChangeEventArgs)

    End Class

    Partial Public Class clsDrSALES
        Inherits System.Data.DataRow

        ''' <summary>
        ''' Only the table's NewRowFromBuilder calls this, since the constructor is Friend and needs
        ''' a DataRowBuilder. It caches the owning table so accessors can reach the column fields
        ''' without casting Me.Table each time.
        ''' </summary>
        Friend Sub New(ByVal rb As System.Data.DataRowBuilder)
            MyBase.New(rb)
            ' Holds because NewRowFromBuilder is the only place these rows are built.
            Me.m_dtSALES = CType(Me.Table, clsDtSALES)
        End Sub

        ''' <summary>
        ''' This column disallows DBNull, so the getter does not catch. On a fresh row from
        ''' NewSALESRow the value is still DBNull until it is set, and reading it then throws
        ''' InvalidCastException rather than StrongTypingException.
        ''' </summary>
        Public Property fldSaleID() As Long
            Get
                Return CType(Me(Me.m_dtSALES.fldSaleIDColumn), Long)
            End Get
            Set(ByVal value As Long)
                Me(Me.m_dtSALES.fldSaleIDColumn) = value
            End Set
        End Property

        Public Property fldSaleDateTime() As Date
            Get
                Return CType(Me(Me.m_dtSALES.fldSaleDateTimeColumn), Date)
            End Get
            Set(ByVal value As Date)
                Me(Me.m_dtSALES.fldSaleDateTimeColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Nullable columns follow one pattern: the getter casts, and a DBNull value makes the cast
        ''' throw InvalidCastException, which is rethrown as StrongTypingException with the original
        ''' as the inner exception. Callers should test IsfldOperatorCodeNull before reading.
        ''' </summary>
        Public Property fldOperatorCode() As Short
            Get
                Try
                    Return CType(Me(Me.m_dtSALES.fldOperatorCodeColumn), Short)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("The value for column 'fldOperatorCode' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Short)
                Me(Me.m_dtSALES.fldOperatorCodeColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Reports whether the stored value is DBNull. It is the only read of this column that
        ''' cannot throw for a null value.
        ''' </summary>
        Public Function IsfldOperatorCodeNull() As Boolean
            Return Me.IsNull(Me.m_dtSALES.fldOperatorCodeColumn)
        End Function

        ''' <summary>
        ''' Stores DBNull, which the Short setter cannot express. After this call,
        ''' IsfldOperatorCodeNull returns True and reading fldOperatorCode throws
        ''' StrongTypingException.
        ''' </summary>
        Public Sub SetfldOperatorCodeNull()
            Me(Me.m_dtSALES.fldOperatorCodeColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Non-nullable like fldSaleID, so it has no null helpers and the getter does not catch.
        ''' </summary>
        Public Property fldCustomerID() As Long
            Get
                Return CType(Me(Me.m_dtSALES.fldCustomerIDColumn), Long)
            End Get
            Set(ByVal value As Long)
                Me(Me.m_dtSALES.fldCustomerIDColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Decimal amount that may be DBNull. For example, after SetfldSaleMoneyReceivedNull,
        ''' IsfldSaleMoneyReceivedNull gives True, and reading this property throws until a value
        ''' such as 20.00D is assigned.
        ''' </summary>
        Public Property fldSaleMoneyReceived() As Decimal
            Get
                Try
                    Return CType(Me(Me.m_dtSALES.fldSaleMoneyReceivedColumn), Decimal)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("The value for column 'fldSaleMoneyReceived' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtSALES.fldSaleMoneyReceivedColumn) = value
            End Set
        End Property

        Public Function IsfldSaleMoneyReceivedNull() As Boolean
            Return Me.IsNull(Me.m_dtSALES.fldSaleMoneyReceivedColumn)
        End Function

        Public Sub SetfldSaleMoneyReceivedNull()
            Me(Me.m_dtSALES.fldSaleMoneyReceivedColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Same nullable pattern as fldOperatorCode, for a Long identifier. Check
        ''' IsfldDiscountResonIDNull first, because a row with no discount reason holds DBNull here.
        ''' </summary>
        Public Property fldDiscountResonID() As Long
            Get
                Try
                    Return CType(Me(Me.m_dtSALES.fldDiscountResonIDColumn), Long)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("The value for column 'fldDiscountResonID' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Long)
                Me(Me.m_dtSALES.fldDiscountResonIDColumn) = value
            End Set
        End Property

        Public Function IsfldDiscountResonIDNull() As Boolean
            Return Me.IsNull(Me.m_dtSALES.fldDiscountResonIDColumn)
        End Function

        Public Sub SetfldDiscountResonIDNull()
            Me(Me.m_dtSALES.fldDiscountResonIDColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Same nullable pattern as fldOperatorCode, for a Long identifier. Reading it while DBNull
        ''' throws StrongTypingException.
        ''' </summary>
        Public Property fldDiscountTypeID() As Long
            Get
                Try
                    Return CType(Me(Me.m_dtSALES.fldDiscountTypeIDColumn), Long)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("The value for column 'fldDiscountTypeID' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Long)
                Me(Me.m_dtSALES.fldDiscountTypeIDColumn) = value
            End Set
        End Property

        Public Function IsfldDiscountTypeIDNull() As Boolean
            Return Me.IsNull(Me.m_dtSALES.fldDiscountTypeIDColumn)
        End Function

        Public Sub SetfldDiscountTypeIDNull()
            Me(Me.m_dtSALES.fldDiscountTypeIDColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Decimal discount that may be DBNull. Code that adds it into a total should treat a null
        ''' as a case of its own, because the getter throws rather than returning 0.
        ''' </summary>
        Public Property fldSaleDiscount() As Decimal
            Get
                Try
                    Return CType(Me(Me.m_dtSALES.fldSaleDiscountColumn), Decimal)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("The value for column 'fldSaleDiscount' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtSALES.fldSaleDiscountColumn) = value
            End Set
        End Property

        Public Function IsfldSaleDiscountNull() As Boolean
            Return Me.IsNull(Me.m_dtSALES.fldSaleDiscountColumn)
        End Function

        Public Sub SetfldSaleDiscountNull()
            Me(Me.m_dtSALES.fldSaleDiscountColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' String column that may be DBNull. Converting DBNull to String also throws in the getter,
        ''' so an unset invoice number raises StrongTypingException rather than returning an empty
        ''' string.
        ''' </summary>
        Public Property fldSaleInvoiceNumber() As String
            Get
                Try
                    Return CType(Me(Me.m_dtSALES.fldSaleInvoiceNumberColumn), String)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("The value for column 'fldSaleInvoiceNumber' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtSALES.fldSaleInvoiceNumberColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Use this to tell an absent invoice number from an empty one. Both cases differ from the
        ''' getter's point of view, since only DBNull makes it throw.
        ''' </summary>
        Public Function IsfldSaleInvoiceNumberNull() As Boolean
            Return Me.IsNull(Me.m_dtSALES.fldSaleInvoiceNumberColumn)
        End Function

        Public Sub SetfldSaleInvoiceNumberNull()
            Me(Me.m_dtSALES.fldSaleInvoiceNumberColumn) = System.Convert.DBNull
        End Sub

        Public Property fldSaleMarkDown() As Decimal
            Get
                Try
                    Return CType(Me(Me.m_dtSALES.fldSaleMarkDownColumn), Decimal)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("The value for column 'fldSaleMarkDown' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtSALES.fldSaleMarkDownColumn) = value
            End Set
        End Property

        Public Function IsfldSaleMarkDownNull() As Boolean
            Return Me.IsNull(Me.m_dtSALES.fldSaleMarkDownColumn)
        End Function

        Public Sub SetfldSaleMarkDownNull()
            Me(Me.m_dtSALES.fldSaleMarkDownColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' String column that may be DBNull. It follows the same throw-on-null getter and Is/Set
        ''' null helpers as fldSaleInvoiceNumber.
        ''' </summary>
        Public Property fldSaleComputerName() As String
            Get
                Try
                    Return CType(Me(Me.m_dtSALES.fldSaleComputerNameColumn), String)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("The value for column 'fldSaleComputerName' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtSALES.fldSaleComputerNameColumn) = value
            End Set
        End Property

        Public Function IsfldSaleComputerNameNull() As Boolean
            Return Me.IsNull(Me.m_dtSALES.fldSaleComputerNameColumn)
        End Function

        Public Sub SetfldSaleComputerNameNull()
            Me(Me.m_dtSALES.fldSaleComputerNameColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Boolean that may be DBNull, so it has three states: True, False or null. The getter
        ''' throws on null instead of returning False, so callers treating null as not held must
        ''' check IsfldSaledHoldNull first.
        ''' </summary>
        Public Property fldSaledHold() As Boolean
            Get
                Try
                    Return CType(Me(Me.m_dtSALES.fldSaledHoldColumn), Boolean)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("The value for column 'fldSaledHold' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtSALES.fldSaledHoldColumn) = value
            End Set
        End Property

        Public Function IsfldSaledHoldNull() As Boolean
            Return Me.IsNull(Me.m_dtSALES.fldSaledHoldColumn)
        End Function

        ''' <summary>
        ''' Putting the value back to DBNull is the only way to return to the third, unset state.
        ''' The Boolean setter can store only True or False.
        ''' </summary>
        Public Sub SetfldSaledHoldNull()
            Me(Me.m_dtSALES.fldSaledHoldColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' String comment that may be DBNull. It is read through the same cast-and-rethrow getter
        ''' as the other nullable strings, so check for null before reading.
        ''' </summary>
        Public Property fldSaleHoldComment() As String
            Get
                Try
                    Return CType(Me(Me.m_dtSALES.fldSaleHoldCommentColumn), String)
                Catch e As System.InvalidCastException
                    Throw New System.Data.StrongTypingException("The value for column 'fldSaleHoldComment' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtSALES.fldSaleHoldCommentColumn) = value
            End Set
        End Property

    End Class

End Class

' Defines a strongly typed ADO.NET table and row for kit items, plus two SqlParameter factories
' for the created and modified timestamps. The table builds its thirteen columns once in InitClass
' and keeps a reference to each in a private field. InitVars re-reads those fields by column name
' when the columns come from somewhere else, such as deserialization or Clone. Rows are made
' through NewRow, which the base class routes to NewRowFromBuilder, so every row is a
' clsDrPosKitItem. Each row captures its owning table at construction and reads and writes values
' through the table's cached column properties. Each base row event is passed on as a typed event
' carrying a clsDtPosKitItemRowChangeEventArgs.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosKitItem

    Friend Shared Function ParamPosKitItemCreated(ByVal dtPosKitItemCreated As DateTime) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@PosKitItemCreated", .SqlDbType = SqlDbType.DateTime, .Value = dtPosKitItemCreated}
    End Function

    Friend Shared Function ParamPosKitItemModified(ByVal dtPosKitItemModified As DateTime) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@PosKitItemModified", .SqlDbType = SqlDbType.DateTime, .Value = dtPosKitItemModified}
    End Function

    Partial Public Class clsDtPosKitItem
        Inherits TypedTableBase(Of clsDrPosKitItem)

        ''' <summary>
        ''' These cached column references are filled by InitClass for a freshly built table and by
        ''' InitVars after deserialization or Clone. Every typed accessor on the row goes through
        ''' them, so they must point at the columns actually in Columns.
        ''' </summary>
        Private m_dcPosKitItemID As DataColumn
        Private m_dcPosKitID As DataColumn
        Private m_dcProductCode As DataColumn
        Private m_dcProductCategoryID As DataColumn
        Private m_dcProductTypeID As DataColumn
        Private m_dcProductLocationID As DataColumn
        Private m_dcProductGrade As DataColumn
        Private m_dcPosKitItemQty As DataColumn
        Private m_dcPosKitItemTolerance As DataColumn
        Private m_dcPosKitItmeAllowInterchange As DataColumn
        Private m_dcPosKitItemIsActive As DataColumn
        Private m_dcPosKitItemCreated As DataColumn
        Private m_dcPosKitItemModified As DataColumn

        ''' <summary>
        ''' BeginInit and EndInit bracket the column setup so the table treats the whole schema
        ''' build as one initialisation step.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            TableName = "PosKitItem"
            BeginInit()
            InitClass()
            EndInit()
        End Sub

        ''' <summary>
        ''' Copies CaseSensitive, Locale and Namespace only when they differ from the source table's
        ''' DataSet, so values that merely match the DataSet are left as they are here. The source
        ''' table must belong to a DataSet, or reading table.DataSet throws NullReferenceException.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
            MyBase.New()
            TableName = table.TableName
            If table.CaseSensitive <> table.DataSet.CaseSensitive Then CaseSensitive = table.CaseSensitive
            If table.Locale.ToString <> table.DataSet.Locale.ToString Then Locale = table.Locale
            If table.Namespace <> table.DataSet.Namespace Then Me.Namespace = table.Namespace
            Prefix = table.Prefix
            MinimumCapacity = table.MinimumCapacity
        End Sub

        ''' <summary>
        ''' The base constructor restores the columns from the serialized data. InitVars then binds
        ''' the private column fields to them by name, because those fields are not part of the
        ''' serialized state.
        ''' </summary>
        Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            InitVars()
        End Sub

        Public ReadOnly Property PosKitItemIDColumn() As DataColumn
            Get
                Return m_dcPosKitItemID
            End Get
        End Property

        Public ReadOnly Property PosKitIDColumn() As DataColumn
            Get
                Return m_dcPosKitID
            End Get
        End Property

        Public ReadOnly Property ProductCodeColumn() As DataColumn
            Get
                Return m_dcProductCode
            End Get
        End Property

        Public ReadOnly Property ProductCategoryIDColumn() As DataColumn
            Get
                Return m_dcProductCategoryID
            End Get
        End Property

        Public ReadOnly Property ProductTypeIDColumn() As DataColumn
            Get
                Return m_dcProductTypeID
            End Get
        End Property

        Public ReadOnly Property ProductLocationIDColumn() As DataColumn
            Get
                Return m_dcProductLocationID
            End Get
        End Property

        Public ReadOnly Property ProductGradeColumn() As DataColumn
            Get
                Return m_dcProductGrade
            End Get
        End Property

        Public ReadOnly Property PosKitItemQtyColumn() As DataColumn
            Get
                Return m_dcPosKitItemQty
            End Get
        End Property

        Public ReadOnly Property PosKitItemToleranceColumn() As DataColumn
            Get
                Return m_dcPosKitItemTolerance
            End Get
        End Property

        Public ReadOnly Property PosKitItmeAllowInterchangeColumn() As DataColumn
            Get
                Return m_dcPosKitItmeAllowInterchange
            End Get
        End Property

        Public ReadOnly Property PosKitItemIsActiveColumn() As DataColumn
            Get
                Return m_dcPosKitItemIsActive
            End Get
        End Property

        Public ReadOnly Property PosKitItemCreatedColumn() As DataColumn
            Get
                Return m_dcPosKitItemCreated
            End Get
        End Property

        Public ReadOnly Property PosKitItemModifiedColumn() As DataColumn
            Get
                Return m_dcPosKitItemModified
            End Get
        End Property

        ''' <summary>
        ''' Rows.Count includes rows whose RowState is Deleted until AcceptChanges runs, so this can
        ''' be larger than the number of live kit items.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Casts the row at the given position. An index outside 0 to Count-1 throws from the Rows
        ''' collection. The cast holds because NewRowFromBuilder makes every row of this table a
        ''' clsDrPosKitItem.
        ''' </summary>
        Public Default ReadOnly Property Item(ByVal index As Integer) As clsDrPosKitItem
            Get
                Return CType(Rows(index), clsDrPosKitItem)
            End Get
        End Property

        ''' <summary>
        ''' The four typed events mirror the base RowChanging, RowChanged, RowDeleting and
        ''' RowDeleted events. They are raised from the overrides below, after the base handlers
        ''' have run.
        ''' </summary>
        Public Event PosKitItemRowChanging As PosKitItemRowChangeEventHandler

        Public Event PosKitItemRowChanged As PosKitItemRowChangeEventHandler

        Public Event PosKitItemRowDeleting As PosKitItemRowChangeEventHandler

        Public Event PosKitItemRowDeleted As PosKitItemRowChangeEventHandler

        ''' <summary>
        ''' Expects a detached row from NewPosKitItemRow. Passing a row that already belongs to this
        ''' or another table makes Rows.Add throw ArgumentException.
        ''' </summary>
        Public Overloads Sub AddPosKitItemRow(ByVal row As clsDrPosKitItem)
            Rows.Add(row)
        End Sub

        ''' <summary>
        ''' ItemArray assigns by position, so the array order must match the column order set up in
        ''' InitClass. For example, the third element, ProductCode, lands in the third column. The
        ''' four nullable columns get typed parameters here, so to leave one null, call its SetXNull
        ''' method on the returned row.
        ''' </summary>
        Public Overloads Function AddPosKitItemRow(ByVal PosKitItemID As Guid, ByVal PosKitID As Guid, ByVal ProductCode As String, ByVal ProductCategoryID As Integer, ByVal ProductTypeID As Integer, ByVal ProductLocationID As Integer, ByVal ProductGrade As String, ByVal PosKitItemQty As Decimal, ByVal PosKitItemTolerance As Decimal, ByVal PosKitItmeAllowInterchange As Boolean, ByVal PosKitItemIsActive As Boolean, ByVal PosKitItemCreated As Date, ByVal PosKitItemModified As Date) As clsDrPosKitItem
            Dim p_rowPosKitItem As clsDrPosKitItem = CType(NewRow, clsDrPosKitItem)
            Dim columnValuesArray() As Object = New Object() {PosKitItemID, PosKitID, ProductCode, ProductCategoryID, ProductTypeID, ProductLocationID, ProductGrade, PosKitItemQty, PosKitItemTolerance, PosKitItmeAllowInterchange, PosKitItemIsActive, PosKitItemCreated, PosKitItemModified}
            ' Assigning ItemArray converts each value to its column's type and checks AllowDBNull,
            ' so a bad value fails here, before the row is added to Rows.
            p_rowPosKitItem.ItemArray = columnValuesArray
            Rows.Add(p_rowPosKitItem)
            Return p_rowPosKitItem
        End Function

        ''' <summary>
        ''' The base Clone copies the schema into a new instance obtained from CreateInstance but
        ''' does not set this class's private column fields. InitVars binds them to the cloned
        ''' columns before the clone is handed out.
        ''' </summary>
        Public Overrides Function Clone() As DataTable
            Dim cln As clsDtPosKitItem = CType(MyBase.Clone, clsDtPosKitItem)
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' Used by the base Clone and Copy so that they produce a clsDtPosKitItem rather than a
        ''' plain DataTable.
        ''' </summary>
        Protected Overrides Function CreateInstance() As DataTable
            Return New clsDtPosKitItem
        End Function

        ''' <summary>
        ''' Looks up each column by its FieldName constant. A name absent from Columns gives
        ''' Nothing, and any later row accessor that uses that column then fails.
        ''' </summary>
        Friend Sub InitVars()
            m_dcPosKitItemID = Columns(FieldNamePosKitItemID)
            m_dcPosKitID = Columns(FieldNamePosKitID)
            m_dcProductCode = Columns(FieldNameProductCode)
            m_dcProductCategoryID = Columns(FieldNameProductCategoryID)
            m_dcProductTypeID = Columns(FieldNameProductTypeID)
            m_dcProductLocationID = Columns(FieldNameProductLocationID)
            m_dcProductGrade = Columns(FieldNameProductGrade)
            m_dcPosKitItemQty = Columns(FieldNamePosKitItemQty)
            m_dcPosKitItemTolerance = Columns(FieldNamePosKitItemTolerance)
            m_dcPosKitItmeAllowInterchange = Columns(FieldNamePosKitItmeAllowInterchange)
            m_dcPosKitItemIsActive = Columns(FieldNamePosKitItemIsActive)
            m_dcPosKitItemCreated = Columns(FieldNamePosKitItemCreated)
            m_dcPosKitItemModified = Columns(FieldNamePosKitItemModified)
        End Sub

        ''' <summary>
        ''' The order in which columns are added here sets their ordinals, which AddPosKitItemRow's
        ''' value array depends on.
        ''' </summary>
        Private Sub InitClass()
            m_dcPosKitItemID = New DataColumn(FieldNamePosKitItemID, GetType(Guid), Nothing, MappingType.Element)
            m_dcPosKitItemID.AllowDBNull = False
            Columns.Add(m_dcPosKitItemID)
            m_dcPosKitID = New DataColumn(FieldNamePosKitID, GetType(Guid), Nothing, MappingType.Element)
            m_dcPosKitID.AllowDBNull = False
            Columns.Add(m_dcPosKitID)
            m_dcProductCode = New DataColumn(FieldNameProductCode, GetType(String), Nothing, MappingType.Element)
            m_dcProductCode.AllowDBNull = False
            Columns.Add(m_dcProductCode)
            m_dcProductCategoryID = New DataColumn(FieldNameProductCategoryID, GetType(Integer), Nothing, MappingType.Element)
            ' ProductCategoryID, ProductTypeID, ProductLocationID and ProductGrade are the only
            ' columns that accept DBNull. That is why only they have IsXNull and SetXNull methods
            ' on the row.
            m_dcProductCategoryID.AllowDBNull = True
            Columns.Add(m_dcProductCategoryID)
            m_dcProductTypeID = New DataColumn(FieldNameProductTypeID, GetType(Integer), Nothing, MappingType.Element)
            m_dcProductTypeID.AllowDBNull = True
            Columns.Add(m_dcProductTypeID)
            m_dcProductLocationID = New DataColumn(FieldNameProductLocationID, GetType(Integer), Nothing, MappingType.Element)
            m_dcProductLocationID.AllowDBNull = True
            Columns.Add(m_dcProductLocationID)
            m_dcProductGrade = New DataColumn(FieldNameProductGrade, GetType(String), Nothing, MappingType.Element)
            m_dcProductGrade.AllowDBNull = True
            Columns.Add(m_dcProductGrade)
            m_dcPosKitItemQty = New DataColumn(FieldNamePosKitItemQty, GetType(Decimal), Nothing, MappingType.Element)
            m_dcPosKitItemQty.AllowDBNull = False
            Columns.Add(m_dcPosKitItemQty)
            m_dcPosKitItemTolerance = New DataColumn(FieldNamePosKitItemTolerance, GetType(Decimal), Nothing, MappingType.Element)
            m_dcPosKitItemTolerance.AllowDBNull = False
            Columns.Add(m_dcPosKitItemTolerance)
            m_dcPosKitItmeAllowInterchange = New DataColumn(FieldNamePosKitItmeAllowInterchange, GetType(Boolean), Nothing, MappingType.Element)
            m_dcPosKitItmeAllowInterchange.AllowDBNull = False
            Columns.Add(m_dcPosKitItmeAllowInterchange)
            m_dcPosKitItemIsActive = New DataColumn(FieldNamePosKitItemIsActive, GetType(Boolean), Nothing, MappingType.Element)
            m_dcPosKitItemIsActive.AllowDBNull = False
            Columns.Add(m_dcPosKitItemIsActive)
            m_dcPosKitItemCreated = New DataColumn(FieldNamePosKitItemCreated, GetType(Date), Nothing, MappingType.Element)
            m_dcPosKitItemCreated.AllowDBNull = False
            Columns.Add(m_dcPosKitItemCreated)
            m_dcPosKitItemModified = New DataColumn(FieldNamePosKitItemModified, GetType(Date), Nothing, MappingType.Element)
            m_dcPosKitItemModified.AllowDBNull = False
            Columns.Add(m_dcPosKitItemModified)
        End Sub

        ''' <summary>
        ''' Returns a detached typed row whose columns are unset. Fill the required columns, then
        ''' add it with AddPosKitItemRow, because the AllowDBNull checks apply when the row joins
        ''' the table.
        ''' </summary>
        Public Function NewPosKitItemRow() As clsDrPosKitItem
            Return CType(NewRow, clsDrPosKitItem)
        End Function

        ''' <summary>
        ''' The base NewRow calls this, so every row created by this table, including rows loaded by
        ''' a data adapter, is a clsDrPosKitItem.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New clsDrPosKitItem(builder)
        End Function

        ''' <summary>
        ''' Tells the base class which row type to use when it allocates row arrays, keeping them
        ''' consistent with NewRowFromBuilder.
        ''' </summary>
        Protected Overrides Function GetRowType() As System.Type
            Return GetType(clsDrPosKitItem)
        End Function

        ''' <summary>
        ''' Runs the base handling first, so the untyped RowChanged event fires before the typed
        ''' one. The event args object is only built when at least one handler is attached.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If Not (PosKitItemRowChangedEvent Is Nothing) Then
                RaiseEvent PosKitItemRowChanged(Me, New clsDtPosKitItemRowChangeEventArgs(CType(e.Row, clsDrPosKitItem), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Raised before the change is committed. An exception thrown by a handler stops the
        ''' change, as it does for the base RowChanging event.
        ''' </summary>
        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If Not (PosKitItemRowChangingEvent Is Nothing) Then
                RaiseEvent PosKitItemRowChanging(Me, New clsDtPosKitItemRowChangeEventArgs(CType(e.Row, clsDrPosKitItem), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' By this point the row's RowState is Deleted, so handlers reading its column values
        ''' through the typed properties get an exception from the base row indexer.
        ''' </summary>
        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If Not (PosKitItemRowDeletedEvent Is Nothing) Then
                RaiseEvent PosKitItemRowDeleted(Me, New clsDtPosKitItemRowChangeEventArgs(CType(e.Row, clsDrPosKitItem), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Raised before the row is marked Deleted, while its current values can still be read.
        ''' </summary>
        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If Not (PosKitItemRowDeletingEvent Is Nothing) Then
                RaiseEvent PosKitItemRowDeleting(Me, New clsDtPosKitItemRowChangeEventArgs(CType(e.Row, clsDrPosKitItem), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Rows.Remove detaches the row at once rather than marking it Deleted. A data adapter
        ''' therefore never sees it, and no DELETE is issued for it.
        ''' </summary>
        Public Sub RemovePosKitItemRow(ByVal row As clsDrPosKitItem)
            Rows.Remove(row)
        End Sub

        ''' <summary>
        ''' Signature shared by the four typed row events, with the typed row and action wrapped in
        ''' clsDtPosKitItemRowChangeEventArgs.
        ''' </summary>
        Public Delegate Sub PosKitItemRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtPosKitItemRowChangeEventArgs)

    End Class

    Partial Public Class clsDrPosKitItem
        Inherits DataRow

        ''' <summary>
        ''' The owning table, captured once at construction so that each property can reach the
        ''' cached column objects without casting Table again.
        ''' </summary>
        Private m_dtPosKitItem As clsDtPosKitItem

        ''' <summary>
        ''' The builder attaches the row to its table before the base constructor returns, which is
        ''' why Table can be cast and stored here.
        ''' </summary>
        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            m_dtPosKitItem = CType(Table, clsDtPosKitItem)
        End Sub

        Public Property PosKitItemID() As Guid
            Get
                ' Reads through the cached column. The value is then unboxed with CType, so
                ' anything that is not a Guid throws InvalidCastException.
                Dim value = Me(m_dtPosKitItem.PosKitItemIDColumn)
                If value Is Nothing Then Return Nothing
                Return CType(value, Guid)
            End Get
            Set
                Me(m_dtPosKitItem.PosKitItemIDColumn) = Value
            End Set
        End Property

        Public Property PosKitID() As Guid
            Get
                Dim value = Me(m_dtPosKitItem.PosKitIDColumn)
                If value Is Nothing Then Return Nothing
                Return CType(value, Guid)
            End Get
            Set
                Me(m_dtPosKitItem.PosKitIDColumn) = Value
            End Set
        End Property

        Public Property ProductCode() As String
            Get
                ' ProductCode does not allow DBNull once the row is in the table, so a plain cast
                ' is used without a null check.
                Return CType(Me(m_dtPosKitItem.ProductCodeColumn), String)
            End Get
            Set
                Me(m_dtPosKitItem.ProductCodeColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' For a null column the base indexer returns DBNull.Value. Casting it to Integer throws
        ''' InvalidCastException, which is rethrown as StrongTypingException with the original as
        ''' the inner exception. Call IsProductCategoryIDNull first to avoid this.
        ''' </summary>
        Public Property ProductCategoryID() As Integer
            Get
                Try
                    Return CType(Me(m_dtPosKitItem.ProductCategoryIDColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductCategoryID' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(m_dtPosKitItem.ProductCategoryIDColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' Calls DataRow.IsNull on the cached column. This is the check to make before reading
        ''' ProductCategoryID.
        ''' </summary>
        Public Function IsProductCategoryIDNull() As Boolean
            Return IsNull(m_dtPosKitItem.ProductCategoryIDColumn)
        End Function

        ''' <summary>
        ''' Writes DBNull.Value, the only way to clear this column, because the Integer setter
        ''' cannot carry null.
        ''' </summary>
        Public Sub SetProductCategoryIDNull()
            Me(m_dtPosKitItem.ProductCategoryIDColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Same pattern as ProductCategoryID: a DBNull value raises StrongTypingException, so test
        ''' IsProductTypeIDNull before reading.
        ''' </summary>
        Public Property ProductTypeID() As Integer
            Get
                Try
                    Return CType(Me(m_dtPosKitItem.ProductTypeIDColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductTypeID' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(m_dtPosKitItem.ProductTypeIDColumn) = Value
            End Set
        End Property

        Public Function IsProductTypeIDNull() As Boolean
            Return IsNull(m_dtPosKitItem.ProductTypeIDColumn)
        End Function

        Public Sub SetProductTypeIDNull()
            Me(m_dtPosKitItem.ProductTypeIDColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Same pattern as ProductCategoryID. Check IsProductLocationIDNull before reading, or use
        ''' SetProductLocationIDNull to clear the value.
        ''' </summary>
        Public Property ProductLocationID() As Integer
            Get
                Try
                    Return CType(Me(m_dtPosKitItem.ProductLocationIDColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductLocationID' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(m_dtPosKitItem.ProductLocationIDColumn) = Value
            End Set
        End Property

        Public Function IsProductLocationIDNull() As Boolean
            Return IsNull(m_dtPosKitItem.ProductLocationIDColumn)
        End Function

        Public Sub SetProductLocationIDNull()
            Me(m_dtPosKitItem.ProductLocationIDColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' A String property, but it uses the same catch-and-rethrow pattern as the nullable
        ''' Integer columns. A DBNull grade is reported as StrongTypingException, so check
        ''' IsProductGradeNull first.
        ''' </summary>
        Public Property ProductGrade() As String
            Get
                Try
                    Return CType(Me(m_dtPosKitItem.ProductGradeColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductGrade' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(m_dtPosKitItem.ProductGradeColumn) = Value
            End Set
        End Property

        Public Function IsProductGradeNull() As Boolean
            Return IsNull(m_dtPosKitItem.ProductGradeColumn)
        End Function

        Public Sub SetProductGradeNull()
            Me(m_dtPosKitItem.ProductGradeColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' No DBNull handling, because the column is required once the row is in the table. On a
        ''' new row that has not been filled yet, the value is DBNull and this cast throws
        ''' InvalidCastException.
        ''' </summary>
        Public Property PosKitItemQty() As Decimal
            Get
                Return CType(Me(m_dtPosKitItem.PosKitItemQtyColumn), Decimal)
            End Get
            Set
                Me(m_dtPosKitItem.PosKitItemQtyColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' Required Decimal like PosKitItemQty, so it should be read only after a value has been
        ''' set or loaded.
        ''' </summary>
        Public Property PosKitItemTolerance() As Decimal
            Get
                Return CType(Me(m_dtPosKitItem.PosKitItemToleranceColumn), Decimal)
            End Get
            Set
                Me(m_dtPosKitItem.PosKitItemToleranceColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' Required Boolean column backing interchange permission. The name's spelling must match
        ''' the PosKitItmeAllowInterchangeColumn property and field it uses.
        ''' </summary>
        Public Property PosKitItmeAllowInterchange() As Boolean
            Get
                Return CType(Me(m_dtPosKitItem.PosKitItmeAllowInterchangeColumn), Boolean)
            End Get
            Set
                Me(m_dtPosKitItem.PosKitItmeAllowInterchangeColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' Required Boolean, stored directly with no DBNull handling.
        ''' </summary>
        Public Property PosKitItemIsActive() As Boolean
            Get
                Return CType(Me(m_dtPosKitItem.PosKitItemIsActiveColumn), Boolean)
            End Get
            Set
                Me(m_dtPosKitItem.PosKitItemIsActiveColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' Stored as a .NET Date here. Only when sent through ParamPosKitItemCreated does it become
        ''' subject to the SQL datetime range and precision.
        ''' </summary>
        Public Property PosKitItemCreated() As Date
            Get
                Return CType(Me(m_dtPosKitItem.PosKitItemCreatedColumn), Date)
            End Get
            Set
                Me(m_dtPosKitItem.PosKitItemCreatedColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' Required Date paired with ParamPosKitItemModified on the SQL side.
        ''' </summary>
        Public Property PosKitItemModified() As Date
            Get
                Return CType(Me(m_dtPosKitItem.PosKitItemModifiedColumn), Date)
            End Get
            Set
                Me(m_dtPosKitItem.PosKitItemModifiedColumn) = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Immutable carrier for the typed row events. Row and Action are fixed when the event is
    ''' raised and cannot be changed by handlers.
    ''' </summary>
    Public Class clsDtPosKitItemRowChangeEventArgs
        Inherits EventArgs

        Private eventRow As clsDrPosKitItem
        Private eventAction As DataRowAction

        ''' <summary>
        ''' The stored row is the table's own instance, not a copy, so handlers that change it
        ''' change the table.
        ''' </summary>
        Public Sub New(ByVal row As clsDrPosKitItem, ByVal action As DataRowAction)
            eventRow = row
            eventAction = action
        End Sub

        Public ReadOnly Property Row() As clsDrPosKitItem
            Get
                Return eventRow
            End Get
        End Property

        Public ReadOnly Property Action() As DataRowAction
            Get
                Return eventAction
            End Get
        End Property
    End Class
End Class

' The members of the PosSpecialProducts table's typed classes that no piece holds, in the pattern of the other clsDb* tables.
Imports System.Runtime.Serialization

Partial Public NotInheritable Class clsDbPosSpecialProducts

    ''' <summary>
    ''' Signature shared by the four typed row events below. The arguments carry the row already
    ''' cast to clsDrPosSpecialProducts, together with the DataRowAction from the base event.
    ''' </summary>
    Public Delegate Sub PosSpecialProductsRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtPosSpecialProductsRowChangeEventArgs)

    Partial Public Class clsDtPosSpecialProducts
        Inherits TypedTableBase(Of clsDrPosSpecialProducts)

        ''' <summary>
        ''' These column references are set by InitClass for a new table, and by InitVars for a
        ''' deserialized or cloned one. Every typed row property reads its column through them, so a
        ''' Nothing here makes that property fail.
        ''' </summary>
        Private m_dcSpecialProductID As DataColumn
        Private m_dcSpecialProductProductCode As DataColumn
        Private m_dcSpecialProductQuantity As DataColumn
        Private m_dcSpecialProductSpecialID As DataColumn
        ''' <summary>
        ''' Each typed event is raised only after the matching base method has run, so handlers of
        ''' the untyped DataTable event run first.
        ''' </summary>
        Public Event PosSpecialProductsRowChanging As PosSpecialProductsRowChangeEventHandler
        Public Event PosSpecialProductsRowChanged As PosSpecialProductsRowChangeEventHandler
        Public Event PosSpecialProductsRowDeleting As PosSpecialProductsRowChangeEventHandler
        Public Event PosSpecialProductsRowDeleted As PosSpecialProductsRowChangeEventHandler

        ''' <summary>
        ''' The schema is built between BeginInit and EndInit. Column names come from the FieldName*
        ''' constants, which are also used by Update to index drRow.
        ''' </summary>
        Public Sub New()
            Me.TableName = "PosSpecialProducts"
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Only table-level settings are copied here; no columns are added and InitVars is not
        ''' called. The comparisons read table.DataSet, so the table passed must belong to a
        ''' DataSet. Case sensitivity, locale and namespace are copied only when they differ from
        ''' that DataSet's values.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
            Me.TableName = table.TableName
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then Me.CaseSensitive = table.CaseSensitive
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then Me.Locale = table.Locale
            If (table.Namespace <> table.DataSet.Namespace) Then Me.Namespace = table.Namespace
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub

        ''' <summary>
        ''' The base constructor restores the columns from the serialized data, so InitVars only
        ''' rebinds the fields to them by name.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
            Me.InitVars()
        End Sub

        Public ReadOnly Property SpecialProductIDColumn() As DataColumn
            Get
                Return Me.m_dcSpecialProductID
            End Get
        End Property

        Public ReadOnly Property SpecialProductProductCodeColumn() As DataColumn
            Get
                Return Me.m_dcSpecialProductProductCode
            End Get
        End Property

        Public ReadOnly Property SpecialProductQuantityColumn() As DataColumn
            Get
                Return Me.m_dcSpecialProductQuantity
            End Get
        End Property

        Public ReadOnly Property SpecialProductSpecialIDColumn() As DataColumn
            Get
                Return Me.m_dcSpecialProductSpecialID
            End Get
        End Property

        ''' <summary>
        ''' Rows.Count includes rows marked Deleted until their changes are accepted.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' The cast holds because NewRowFromBuilder creates every row of this table as
        ''' clsDrPosSpecialProducts.
        ''' </summary>
        Public Default ReadOnly Property Item(ByVal index As Integer) As clsDrPosSpecialProducts
            Get
                Return CType(Me.Rows(index), clsDrPosSpecialProducts)
            End Get
        End Property

        Public Sub AddPosSpecialProductsRow(ByVal row As clsDrPosSpecialProducts)
            ' Rows.Add checks AllowDBNull here, so a row whose SpecialProductID was never set is
            ' rejected.
            Me.Rows.Add(row)
        End Sub

        Public Function NewPosSpecialProductsRow() As clsDrPosSpecialProducts
            ' NewRow goes through NewRowFromBuilder. The row it returns has this schema but stays
            ' detached until AddPosSpecialProductsRow.
            Return CType(Me.NewRow, clsDrPosSpecialProducts)
        End Function

        Public Sub RemovePosSpecialProductsRow(ByVal row As clsDrPosSpecialProducts)
            ' The row leaves the collection at once instead of being marked Deleted, so no pending
            ' delete is kept for it.
            Me.Rows.Remove(row)
        End Sub

        Public Overrides Function Clone() As DataTable
            Dim cln As clsDtPosSpecialProducts = CType(MyBase.Clone, clsDtPosSpecialProducts)
            ' After the base copy, InitVars rebinds the clone's fields by name to the columns in
            ' the clone's own Columns collection.
            cln.InitVars()
            Return cln
        End Function

        Protected Overrides Function CreateInstance() As DataTable
            ' The base class calls this when it needs a new instance, for example in Clone. The
            ' constructor gives that instance the full schema through InitClass.
            Return New clsDtPosSpecialProducts()
        End Function

        Friend Sub InitVars()
            ' A column name that is not found leaves its field Nothing, because the string indexer
            ' of DataColumnCollection returns Nothing for a missing name.
            m_dcSpecialProductID = Me.Columns(FieldNameSpecialProductID)
            m_dcSpecialProductProductCode = Me.Columns(FieldNameSpecialProductProductCode)
            m_dcSpecialProductQuantity = Me.Columns(FieldNameSpecialProductQuantity)
            m_dcSpecialProductSpecialID = Me.Columns(FieldNameSpecialProductSpecialID)
        End Sub

        Private Sub InitClass()
            ' Only the id column disallows DBNull, which is why the row class has no IsNull or
            ' SetNull pair for it. The other three columns accept DBNull. DataAdapter.Fill matches
            ' result columns to these by name, so the column order here need not follow the SELECT
            ' lists.
            m_dcSpecialProductID = New DataColumn(FieldNameSpecialProductID, GetType(System.Guid), Nothing, MappingType.Element)
            m_dcSpecialProductID.AllowDBNull = False
            Me.Columns.Add(m_dcSpecialProductID)
            m_dcSpecialProductProductCode = New DataColumn(FieldNameSpecialProductProductCode, GetType(String), Nothing, MappingType.Element)
            Me.Columns.Add(m_dcSpecialProductProductCode)
            m_dcSpecialProductQuantity = New DataColumn(FieldNameSpecialProductQuantity, GetType(Decimal), Nothing, MappingType.Element)
            Me.Columns.Add(m_dcSpecialProductQuantity)
            m_dcSpecialProductSpecialID = New DataColumn(FieldNameSpecialProductSpecialID, GetType(System.Guid), Nothing, MappingType.Element)
            Me.Columns.Add(m_dcSpecialProductSpecialID)
        End Sub

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            ' Every row this table creates, whether through NewRow or Fill, is built here. This is
            ' what makes the typed casts elsewhere succeed.
            Return New clsDrPosSpecialProducts(builder)
        End Function

        Protected Overrides Function GetRowType() As System.Type
            Return GetType(clsDrPosSpecialProducts)
        End Function

        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            ' A new args object is built for each event and wraps e.Row cast to the typed row.
            MyBase.OnRowChanged(e)
            RaiseEvent PosSpecialProductsRowChanged(Me, New clsDtPosSpecialProductsRowChangeEventArgs(CType(e.Row, clsDrPosSpecialProducts), e.Action))
        End Sub

        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            RaiseEvent PosSpecialProductsRowChanging(Me, New clsDtPosSpecialProductsRowChangeEventArgs(CType(e.Row, clsDrPosSpecialProducts), e.Action))
        End Sub

        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            RaiseEvent PosSpecialProductsRowDeleted(Me, New clsDtPosSpecialProductsRowChangeEventArgs(CType(e.Row, clsDrPosSpecialProducts), e.Action))
        End Sub

        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            RaiseEvent PosSpecialProductsRowDeleting(Me, New clsDtPosSpecialProductsRowChangeEventArgs(CType(e.Row, clsDrPosSpecialProducts), e.Action))
        End Sub

    End Class

    Public Class clsDrPosSpecialProducts
        Inherits DataRow

        ''' <summary>
        ''' Cached once in the constructor. Every property and null helper below reaches its column
        ''' object through this field.
        ''' </summary>
        Private ReadOnly m_dtPosSpecialProducts As clsDtPosSpecialProducts

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            ' The builder has already attached the row to its table, so this cast holds only for
            ' rows built by clsDtPosSpecialProducts.
            Me.m_dtPosSpecialProducts = CType(Me.Table, clsDtPosSpecialProducts)
        End Sub

        Public Property SpecialProductID() As System.Guid
            Get
                ' A new row whose id was never assigned holds DBNull, and this conversion then
                ' throws.
                Return CType(Me(Me.m_dtPosSpecialProducts.SpecialProductIDColumn), System.Guid)
            End Get
            Set(ByVal value As System.Guid)
                Me(Me.m_dtPosSpecialProducts.SpecialProductIDColumn) = value
            End Set
        End Property

        Public Property SpecialProductProductCode() As String
            Get
                ' Reading a DBNull value makes the conversion throw, so callers test
                ' IsSpecialProductProductCodeNull first.
                Return CType(Me(Me.m_dtPosSpecialProducts.SpecialProductProductCodeColumn), String)
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtPosSpecialProducts.SpecialProductProductCodeColumn) = value
            End Set
        End Property

        Public Function IsSpecialProductProductCodeNull() As Boolean
            Return Me.IsNull(Me.m_dtPosSpecialProducts.SpecialProductProductCodeColumn)
        End Function

        Public Sub SetSpecialProductProductCodeNull()
            ' Convert.DBNull is DBNull.Value. It is accepted because this column allows DBNull.
            Me(Me.m_dtPosSpecialProducts.SpecialProductProductCodeColumn) = Convert.DBNull
        End Sub

        Public Property SpecialProductQuantity() As Decimal
            Get
                ' A DBNull quantity cannot convert to Decimal. Test IsSpecialProductQuantityNull
                ' before reading.
                Return CType(Me(Me.m_dtPosSpecialProducts.SpecialProductQuantityColumn), Decimal)
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtPosSpecialProducts.SpecialProductQuantityColumn) = value
            End Set
        End Property

        Public Function IsSpecialProductQuantityNull() As Boolean
            Return Me.IsNull(Me.m_dtPosSpecialProducts.SpecialProductQuantityColumn)
        End Function

        Public Sub SetSpecialProductQuantityNull()
            Me(Me.m_dtPosSpecialProducts.SpecialProductQuantityColumn) = Convert.DBNull
        End Sub

        Public Property SpecialProductSpecialID() As System.Guid
            Get
                ' Same rule as the other nullable columns: a DBNull value throws here, so check
                ' IsSpecialProductSpecialIDNull first.
                Return CType(Me(Me.m_dtPosSpecialProducts.SpecialProductSpecialIDColumn), System.Guid)
            End Get
            Set(ByVal value As System.Guid)
                Me(Me.m_dtPosSpecialProducts.SpecialProductSpecialIDColumn) = value
            End Set
        End Property

        Public Function IsSpecialProductSpecialIDNull() As Boolean
            Return Me.IsNull(Me.m_dtPosSpecialProducts.SpecialProductSpecialIDColumn)
        End Function

        Public Sub SetSpecialProductSpecialIDNull()
            Me(Me.m_dtPosSpecialProducts.SpecialProductSpecialIDColumn) = Convert.DBNull
        End Sub

    End Class

    ''' <summary>
    ''' Carries a typed row and its action to handlers of the four PosSpecialProducts row events.
    ''' </summary>
    Public Class clsDtPosSpecialProductsRowChangeEventArgs
        Inherits EventArgs

        Public Sub New(ByVal row As clsDrPosSpecialProducts, ByVal action As DataRowAction)
            Me.Row = row
            Me.Action = action
        End Sub

        ''' <summary>
        ''' Auto-implemented read-only properties, so they can be assigned only in the constructor
        ''' above.
        ''' </summary>
        Public ReadOnly Property Row() As clsDrPosSpecialProducts
        Public ReadOnly Property Action() As DataRowAction
    End Class

End Class

' Builds SQL parameters and a strongly typed in-memory table for rows that link a PosPrinterID to
' an integer CategoryID. The shared Param functions return SqlParameter objects with fixed names
' and SQL types for commands on these rows. clsDtPosPrinterCategories defines three non-nullable
' columns and keeps private fields pointing at them. It creates clsDrPosPrinterCategories rows
' through NewRowFromBuilder and re-raises the DataTable row events with typed arguments. Only the
' parameterless constructor creates the columns; every other way of building the table needs
' InitVars to bind the column fields before the typed rows can read through them.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosPrinterCategories

    ''' <summary>
    ''' Each call returns a new SqlParameter, so each instance can be added to only one command's
    ''' parameter collection; the name must match the placeholder in the SQL text.
    ''' </summary>
    Friend Shared Function ParamPosPrinterCategoryID(guidPosPrinterCategoryID As Guid) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@PosPrinterCategoryID", .SqlDbType = SqlDbType.UniqueIdentifier, .Value = guidPosPrinterCategoryID}
    End Function

    Friend Shared Function ParamPosPrinterID(guidPosPrinterID As Guid) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@PosPrinterID", .SqlDbType = SqlDbType.UniqueIdentifier, .Value = guidPosPrinterID}
    End Function

    Friend Shared Function ParamCategoryID(intCategoryID As Integer) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@CategoryID", .SqlDbType = SqlDbType.Int, .Value = intCategoryID}
    End Function

    Public Class clsDtPosPrinterCategories
        Inherits System.Data.TypedTableBase(Of clsDrPosPrinterCategories)

        ''' <summary>
        ''' These column fields are set either by InitClass, which creates the columns, or by
        ''' InitVars, which looks them up by name; the typed row properties read every cell through
        ''' them.
        ''' </summary>
        Private m_dcPosPrinterCategoryID As System.Data.DataColumn

        Private m_dcPosPrinterID As System.Data.DataColumn

        Private m_dcCategoryID As System.Data.DataColumn
        ''' <summary>
        ''' The columns are built between BeginInit and EndInit, so the schema is assembled as one
        ''' initialization.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.TableName = "PosPrinterCategories"
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub
        
        ''' <summary>
        ''' Used when dataset deserialization rebuilds from a schema-only table: it copies
        ''' table-level settings but adds no columns. The columns arrive later through the dataset's
        ''' Merge and are bound by InitVars. The source table must belong to a DataSet, because its
        ''' DataSet is read.
        ''' </summary>
        Friend Sub New(ByVal table As System.Data.DataTable)
            MyBase.New
            Me.TableName = table.TableName
            ' Settings are copied only when they differ from the owning DataSet's, so values the
            ' table merely inherits stay inherited.
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                Me.Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub
        
        ''' <summary>
        ''' The base constructor restores the columns from the serialized data, and InitVars then
        ''' points the column fields at them.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars
        End Sub
        
        Public ReadOnly Property PosPrinterCategoryIDColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcPosPrinterCategoryID
            End Get
        End Property
        
        Public ReadOnly Property PosPrinterIDColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcPosPrinterID
            End Get
        End Property
        
        Public ReadOnly Property CategoryIDColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcCategoryID
            End Get
        End Property
        
        ''' <summary>
        ''' Rows.Count includes rows marked Deleted until changes are accepted.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property
        
        ''' <summary>
        ''' The cast relies on NewRowFromBuilder; an index outside 0 to Count-1 throws from the Rows
        ''' collection.
        ''' </summary>
        Public Default ReadOnly Property Item(ByVal index As Integer) As clsDrPosPrinterCategories
            Get
                Return CType(Me.Rows(index),clsDrPosPrinterCategories)
            End Get
        End Property
        
        Public Event PosPrinterCategoriesRowChanging As PosPrinterCategoriesRowChangeEventHandler
        
        Public Event PosPrinterCategoriesRowChanged As PosPrinterCategoriesRowChangeEventHandler
        
        Public Event PosPrinterCategoriesRowDeleting As PosPrinterCategoriesRowChangeEventHandler
        
        Public Event PosPrinterCategoriesRowDeleted As PosPrinterCategoriesRowChangeEventHandler
        
        Public Overloads Sub AddPosPrinterCategoriesRow(ByVal row As clsDrPosPrinterCategories)
            Me.Rows.Add(row)
        End Sub
        
        ''' <summary>
        ''' Values go into ItemArray by position, so their order must match the column order
        ''' InitClass adds: PosPrinterCategoryID, PosPrinterID, CategoryID. For example (g1, g2, 5)
        ''' yields a row whose CategoryID is 5, already attached to the table when returned.
        ''' </summary>
        Public Overloads Function AddPosPrinterCategoriesRow(ByVal PosPrinterCategoryID As System.Guid, ByVal PosPrinterID As System.Guid, ByVal CategoryID As Integer) As clsDrPosPrinterCategories
            Dim rowclsDrPosPrinterCategories As clsDrPosPrinterCategories = CType(Me.NewRow,clsDrPosPrinterCategories)
            Dim columnValuesArray() As Object = New Object() {PosPrinterCategoryID, PosPrinterID, CategoryID}
            rowclsDrPosPrinterCategories.ItemArray = columnValuesArray
            Me.Rows.Add(rowclsDrPosPrinterCategories)
            Return rowclsDrPosPrinterCategories
        End Function
        
        ''' <summary>
        ''' MyBase.Clone builds the copy through CreateInstance and copies the schema, but the
        ''' copy's column fields stay unbound until InitVars runs on it.
        ''' </summary>
        Public Overrides Function Clone() As System.Data.DataTable
            Dim cln As clsDtPosPrinterCategories = CType(MyBase.Clone,clsDtPosPrinterCategories)
            cln.InitVars
            Return cln
        End Function
        
        ''' <summary>
        ''' Needed so base cloning and copying produce this typed class rather than a plain
        ''' DataTable.
        ''' </summary>
        Protected Overrides Function CreateInstance() As System.Data.DataTable
            Return New clsDtPosPrinterCategories
        End Function
        
        ''' <summary>
        ''' Each column is looked up by name; a column absent from the schema leaves its field
        ''' Nothing, and the typed row accessors that use it would then fail.
        ''' </summary>
        Friend Sub InitVars()
            Me.m_dcPosPrinterCategoryID = MyBase.Columns(FieldNamePosPrinterCategoryID)
            Me.m_dcPosPrinterID = MyBase.Columns(FieldNamePosPrinterID)
            Me.m_dcCategoryID = MyBase.Columns(FieldNameCategoryID)
        End Sub
        
        ''' <summary>
        ''' All three columns reject DBNull, so a row needs all three values before the table
        ''' accepts it.
        ''' </summary>
        Private Sub InitClass()
            Me.m_dcPosPrinterCategoryID = New System.Data.DataColumn(FieldNamePosPrinterCategoryID, GetType(System.Guid), Nothing, System.Data.MappingType.Element)
            Me.m_dcPosPrinterCategoryID.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcPosPrinterCategoryID)
            Me.m_dcPosPrinterID = New System.Data.DataColumn(FieldNamePosPrinterID, GetType(System.Guid), Nothing, System.Data.MappingType.Element)
            Me.m_dcPosPrinterID.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcPosPrinterID)
            Me.m_dcCategoryID = New System.Data.DataColumn(FieldNameCategoryID, GetType(Integer), Nothing, System.Data.MappingType.Element)
            Me.m_dcCategoryID.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcCategoryID)
        End Sub
        
        Public Function NewPosPrinterCategoriesRow() As clsDrPosPrinterCategories
            Return CType(Me.NewRow,clsDrPosPrinterCategories)
        End Function
        
        ''' <summary>
        ''' NewRow calls this, and returning the typed row here is what lets the casts in
        ''' NewPosPrinterCategoriesRow, Item and AddPosPrinterCategoriesRow succeed.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As System.Data.DataRowBuilder) As System.Data.DataRow
            Return New clsDrPosPrinterCategories(builder)
        End Function
        
        Protected Overrides Function GetRowType() As System.Type
            Return GetType(clsDrPosPrinterCategories)
        End Function
        
        ''' <summary>
        ''' The base handling runs first, and the typed event is raised only when a handler is
        ''' attached; the changing, deleting and deleted overrides below follow the same order.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.PosPrinterCategoriesRowChangedEvent) Is Nothing) Then
                RaiseEvent PosPrinterCategoriesRowChanged(Me, New clsDtPosPrinterCategoriesRowChangeEventArgs(CType(e.Row,clsDrPosPrinterCategories), e.Action))
            End If
        End Sub
        
        Protected Overrides Sub OnRowChanging(ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.PosPrinterCategoriesRowChangingEvent) Is Nothing) Then
                RaiseEvent PosPrinterCategoriesRowChanging(Me, New clsDtPosPrinterCategoriesRowChangeEventArgs(CType(e.Row,clsDrPosPrinterCategories), e.Action))
            End If
        End Sub
        
        Protected Overrides Sub OnRowDeleted(ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.PosPrinterCategoriesRowDeletedEvent) Is Nothing) Then
                RaiseEvent PosPrinterCategoriesRowDeleted(Me, New clsDtPosPrinterCategoriesRowChangeEventArgs(CType(e.Row,clsDrPosPrinterCategories), e.Action))
            End If
        End Sub
        
        Protected Overrides Sub OnRowDeleting(ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.PosPrinterCategoriesRowDeletingEvent) Is Nothing) Then
                RaiseEvent PosPrinterCategoriesRowDeleting(Me, New clsDtPosPrinterCategoriesRowChangeEventArgs(CType(e.Row,clsDrPosPrinterCategories), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Rows.Remove takes the row out of the collection outright rather than marking it Deleted.
        ''' </summary>
        Public Sub RemovePosPrinterCategoriesRow(ByVal row As clsDrPosPrinterCategories)
            Me.Rows.Remove(row)
        End Sub
        
        Public Delegate Sub PosPrinterCategoriesRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtPosPrinterCategoriesRowChangeEventArgs)
    End Class

    Public Class clsDrPosPrinterCategories
        Inherits System.Data.DataRow

        ''' <summary>
        ''' Caches the typed table, so each property reaches its column object without a lookup by
        ''' name.
        ''' </summary>
        Private m_dtPosPrinterCategories As clsDtPosPrinterCategories

        ''' <summary>
        ''' The cast assumes the builder belongs to a clsDtPosPrinterCategories, which
        ''' NewRowFromBuilder ensures for rows this table creates.
        ''' </summary>
        Friend Sub New(ByVal rb As System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.m_dtPosPrinterCategories = CType(Me.Table,clsDtPosPrinterCategories)
        End Sub
        
        Public Property PosPrinterCategoryID() As System.Guid
            Get
                Dim obj As Object = Me(Me.m_dtPosPrinterCategories.PosPrinterCategoryIDColumn)
                If (obj Is Nothing) Then
                    Return New System.Guid
                Else
                    Return CType(obj,System.Guid)
                End If
            End Get
            Set
                Me(Me.m_dtPosPrinterCategories.PosPrinterCategoryIDColumn) = value
            End Set
        End Property
        
        Public Property PosPrinterID() As System.Guid
            Get
                Dim obj As Object = Me(Me.m_dtPosPrinterCategories.PosPrinterIDColumn)
                If (obj Is Nothing) Then
                    Return New System.Guid
                Else
                    Return CType(obj,System.Guid)
                End If
            End Get
            Set
                Me(Me.m_dtPosPrinterCategories.PosPrinterIDColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' The boxed cell value is cast directly to Integer.
        ''' </summary>
        Public Property CategoryID() As Integer
            Get
                Return CType(Me(Me.m_dtPosPrinterCategories.CategoryIDColumn),Integer)
            End Get
            Set
                Me(Me.m_dtPosPrinterCategories.CategoryIDColumn) = value
            End Set
        End Property
        
    End Class


    ''' <summary>
    ''' Carries the typed row and the DataRowAction from the base event to handlers of the typed
    ''' events.
    ''' </summary>
    Public Class clsDtPosPrinterCategoriesRowChangeEventArgs
        Inherits System.EventArgs

        Private eventRow As clsDrPosPrinterCategories

        Private eventAction As System.Data.DataRowAction

        Public Sub New(ByVal row As clsDrPosPrinterCategories, ByVal action As System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        Public ReadOnly Property Row() As clsDrPosPrinterCategories
            Get
                Return Me.eventRow
            End Get
        End Property
        
        Public ReadOnly Property Action() As System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
        
    End Class

End Class

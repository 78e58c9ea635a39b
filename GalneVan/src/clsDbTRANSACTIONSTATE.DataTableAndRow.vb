' Defines a strongly typed table, its row class and its row-event arguments for records of three
' columns: a Long ID, a String description and a Boolean active flag. The table creates its
' columns in InitClass when built fresh. When it is cloned or deserialized, InitVars instead looks
' up existing columns by name and stores them in the cached fields. Rows read and write values
' only through those cached column fields, so the fields must be bound before any row property is
' used. Row events from the DataTable base are re-raised as typed events that carry the typed row
' and its action.
Option Strict Off
Option Explicit On

Partial Public NotInheritable Class clsDbTRANSACTIONSTATE
    
    Public Class clsDtTRANSACTIONSTATE
        Inherits TypedTableBase(Of clsDrTRANSACTIONSTATE)
        
        ''' <summary>
        ''' Cached column reference, set by InitClass on a fresh table or by name lookup in
        ''' InitVars; it stays Nothing until one of those runs.
        ''' </summary>
        Private m_dcfldTransactionStateID As DataColumn
        
        Private m_dcfldTransactionStateDescription As DataColumn
        
        Private m_dcfldTransactionStateActive As DataColumn
        
        ''' <summary>
        ''' BeginInit and EndInit bracket column creation so the table treats the three column
        ''' additions as one initialization step.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.TableName = "TRANSACTIONSTATE"
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub
        
        ''' <summary>
        ''' Copies only table-level settings from a schema-only table and adds no columns, so the
        ''' column fields stay Nothing until columns arrive (for example by a Merge) and InitVars is
        ''' called. The source table must belong to a DataSet, because its settings are compared
        ''' with that DataSet's. CaseSensitive, Locale and Namespace are copied only when they
        ''' differ, so otherwise they keep following the DataSet this table joins.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
            MyBase.New
            Me.TableName = table.TableName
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
        ''' The base constructor restores the columns from the serialized data, so only the cached
        ''' fields need rebinding.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars
        End Sub
        
        Public ReadOnly Property fldTransactionStateIDColumn() As DataColumn
            Get
                Return Me.m_dcfldTransactionStateID
            End Get
        End Property
        
        Public ReadOnly Property fldTransactionStateDescriptionColumn() As DataColumn
            Get
                Return Me.m_dcfldTransactionStateDescription
            End Get
        End Property
        
        Public ReadOnly Property fldTransactionStateActiveColumn() As DataColumn
            Get
                Return Me.m_dcfldTransactionStateActive
            End Get
        End Property
        
        ''' <summary>
        ''' Mirrors Rows.Count, so rows marked Deleted but not yet accepted are still counted.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property
        
        ''' <summary>
        ''' Casts the row at the index to the typed row; an out-of-range index throws from the Rows
        ''' collection.
        ''' </summary>
        Public Default ReadOnly Property Item(ByVal index As Integer) As clsDrTRANSACTIONSTATE
            Get
                Return CType(Me.Rows(index),clsDrTRANSACTIONSTATE)
            End Get
        End Property
        
        Public Event TRANSACTIONSTATERowChanging As TRANSACTIONSTATERowChangeEventHandler
        
        Public Event TRANSACTIONSTATERowChanged As TRANSACTIONSTATERowChangeEventHandler
        
        Public Event TRANSACTIONSTATERowDeleting As TRANSACTIONSTATERowChangeEventHandler
        
        Public Event TRANSACTIONSTATERowDeleted As TRANSACTIONSTATERowChangeEventHandler
        
        ''' <summary>
        ''' The row must come from this table's NewRow or NewTRANSACTIONSTATERow, or Rows.Add
        ''' rejects it.
        ''' </summary>
        Public Overloads Sub AddTRANSACTIONSTATERow(ByVal row As clsDrTRANSACTIONSTATE)
            Me.Rows.Add(row)
        End Sub
        
        ''' <summary>
        ''' Array order must match the column order set in InitClass; for example (3, "Open", True)
        ''' fills ID, description and active in that order. The row is added to the table
        ''' immediately, not just created.
        ''' </summary>
        Public Overloads Function AddTRANSACTIONSTATERow(ByVal fldTransactionStateID As Long, ByVal fldTransactionStateDescription As String, ByVal fldTransactionStateActive As Boolean) As clsDrTRANSACTIONSTATE
            Dim rowclsDrTRANSACTIONSTATE As clsDrTRANSACTIONSTATE = CType(Me.NewRow,clsDrTRANSACTIONSTATE)
            Dim columnValuesArray() As Object = New Object() {fldTransactionStateID, fldTransactionStateDescription, fldTransactionStateActive}
            rowclsDrTRANSACTIONSTATE.ItemArray = columnValuesArray
            Me.Rows.Add(rowclsDrTRANSACTIONSTATE)
            Return rowclsDrTRANSACTIONSTATE
        End Function
        
        ''' <summary>
        ''' Base Clone builds the copy through CreateInstance and copies the schema. InitVars then
        ''' points the copy's fields at its own columns instead of leaving them Nothing.
        ''' </summary>
        Public Overrides Function Clone() As DataTable
            Dim cln As clsDtTRANSACTIONSTATE = CType(MyBase.Clone,clsDtTRANSACTIONSTATE)
            cln.InitVars
            Return cln
        End Function
        
        ''' <summary>
        ''' Lets the DataTable base produce copies of this typed class rather than a plain
        ''' DataTable.
        ''' </summary>
        Protected Overrides Function CreateInstance() As DataTable
            Return New clsDtTRANSACTIONSTATE()
        End Function
        
        ''' <summary>
        ''' Name lookup through the enclosing class's field-name constants; a column missing under
        ''' that name leaves its field Nothing, and row access through it then fails.
        ''' </summary>
        Friend Sub InitVars()
            Me.m_dcfldTransactionStateID = MyBase.Columns(clsDbTRANSACTIONSTATE.FieldNamefldTransactionStateID)
            Me.m_dcfldTransactionStateDescription = MyBase.Columns(clsDbTRANSACTIONSTATE.FieldNamefldTransactionStateDescription)
            Me.m_dcfldTransactionStateActive = MyBase.Columns(clsDbTRANSACTIONSTATE.FieldNamefldTransactionStateActive)
        End Sub
        
        ''' <summary>
        ''' Creation order here fixes the ItemArray positions that AddTRANSACTIONSTATERow relies on.
        ''' Each column rejects DBNull, so a row added without a value in every column throws.
        ''' </summary>
        Private Sub InitClass()
            Me.m_dcfldTransactionStateID = New DataColumn(clsDbTRANSACTIONSTATE.FieldNamefldTransactionStateID, GetType(Long), Nothing, System.Data.MappingType.Element)
            Me.m_dcfldTransactionStateID.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcfldTransactionStateID)
            Me.m_dcfldTransactionStateDescription = New DataColumn(clsDbTRANSACTIONSTATE.FieldNamefldTransactionStateDescription, GetType(String), Nothing, System.Data.MappingType.Element)
            Me.m_dcfldTransactionStateDescription.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcfldTransactionStateDescription)
            Me.m_dcfldTransactionStateActive = New DataColumn(clsDbTRANSACTIONSTATE.FieldNamefldTransactionStateActive, GetType(Boolean), Nothing, System.Data.MappingType.Element)
            Me.m_dcfldTransactionStateActive.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcfldTransactionStateActive)
        End Sub
        
        Public Function NewTRANSACTIONSTATERow() As clsDrTRANSACTIONSTATE
            Return CType(Me.NewRow,clsDrTRANSACTIONSTATE)
        End Function
        
        ''' <summary>
        ''' NewRow calls this, so every row this table creates is the typed row class.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New clsDrTRANSACTIONSTATE(builder)
        End Function
        
        Protected Overrides Function GetRowType() As System.Type
            Return GetType(clsDrTRANSACTIONSTATE)
        End Function
        
        ''' <summary>
        ''' The base handler runs first; the typed event is raised only when a handler is attached,
        ''' and it wraps the same row and action.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.TRANSACTIONSTATERowChangedEvent) Is Nothing) Then
                RaiseEvent TRANSACTIONSTATERowChanged(Me, New clsDtTRANSACTIONSTATERowChangeEventArgs(CType(e.Row,clsDrTRANSACTIONSTATE), e.Action))
            End If
        End Sub
        
        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.TRANSACTIONSTATERowChangingEvent) Is Nothing) Then
                RaiseEvent TRANSACTIONSTATERowChanging(Me, New clsDtTRANSACTIONSTATERowChangeEventArgs(CType(e.Row,clsDrTRANSACTIONSTATE), e.Action))
            End If
        End Sub
        
        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.TRANSACTIONSTATERowDeletedEvent) Is Nothing) Then
                RaiseEvent TRANSACTIONSTATERowDeleted(Me, New clsDtTRANSACTIONSTATERowChangeEventArgs(CType(e.Row,clsDrTRANSACTIONSTATE), e.Action))
            End If
        End Sub
        
        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.TRANSACTIONSTATERowDeletingEvent) Is Nothing) Then
                RaiseEvent TRANSACTIONSTATERowDeleting(Me, New clsDtTRANSACTIONSTATERowChangeEventArgs(CType(e.Row,clsDrTRANSACTIONSTATE), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Rows.Remove detaches the row rather than marking it Deleted, so no pending deletion is
        ''' left for a later update.
        ''' </summary>
        Public Sub RemoveTRANSACTIONSTATERow(ByVal row As clsDrTRANSACTIONSTATE)
            Me.Rows.Remove(row)
        End Sub
        
        Public Delegate Sub TRANSACTIONSTATERowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtTRANSACTIONSTATERowChangeEventArgs)
        
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Public Class clsDrTRANSACTIONSTATE
        Inherits DataRow
        
        ''' <summary>
        ''' Owning table, captured at construction; every property accessor indexes the row through
        ''' this table's column fields.
        ''' </summary>
        Private m_dtTRANSACTIONSTATE As clsDtTRANSACTIONSTATE
        
        ''' <summary>
        ''' Reached through NewRowFromBuilder, where the builder has already set Table, so the cast
        ''' to the typed table succeeds.
        ''' </summary>
        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            Me.m_dtTRANSACTIONSTATE = CType(Me.Table,clsDtTRANSACTIONSTATE)
        End Sub
        
        ''' <summary>
        ''' The getter casts the stored value directly, so reading it while the value is still
        ''' DBNull, as on a fresh row from NewRow, throws.
        ''' </summary>
        Public Property fldTransactionStateID() As Long
            Get
                Return CType(Me(Me.m_dtTRANSACTIONSTATE.fldTransactionStateIDColumn),Long)
            End Get
            Set
                Me(Me.m_dtTRANSACTIONSTATE.fldTransactionStateIDColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same direct cast as the ID getter; a DBNull value throws rather than returning Nothing.
        ''' </summary>
        Public Property fldTransactionStateDescription() As String
            Get
                Return CType(Me(Me.m_dtTRANSACTIONSTATE.fldTransactionStateDescriptionColumn),String)
            End Get
            Set
                Me(Me.m_dtTRANSACTIONSTATE.fldTransactionStateDescriptionColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same direct cast as the ID getter; a DBNull value throws rather than returning False.
        ''' </summary>
        Public Property fldTransactionStateActive() As Boolean
            Get
                Return CType(Me(Me.m_dtTRANSACTIONSTATE.fldTransactionStateActiveColumn),Boolean)
            End Get
            Set
                Me(Me.m_dtTRANSACTIONSTATE.fldTransactionStateActiveColumn) = value
            End Set
        End Property
        
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    Public Class clsDtTRANSACTIONSTATERowChangeEventArgs
        Inherits EventArgs
        
        Private eventRow As clsDrTRANSACTIONSTATE
        
        Private eventAction As DataRowAction
        
        ''' <summary>
        ''' Holds the typed row and action passed by the table's overridden row-event handlers.
        ''' </summary>
        Public Sub New(ByVal row As clsDrTRANSACTIONSTATE, ByVal action As DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        Public ReadOnly Property Row() As clsDrTRANSACTIONSTATE
            Get
                Return Me.eventRow
            End Get
        End Property
        
        Public ReadOnly Property Action() As DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
        
    End Class
    
End Class

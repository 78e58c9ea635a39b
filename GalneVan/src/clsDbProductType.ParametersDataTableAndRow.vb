' Defines a typed in-memory table of product types with six columns, its typed row class, an
' event-argument type for row events, and shared helpers that build SqlParameter objects and
' filter a table by them. The table builds its columns in InitClass and keeps them in fields that
' InitVars rebinds by name after cloning or deserialization. Each row reaches those columns
' through a cached reference to its table. Each Param helper names its parameter '@' plus a column
' name. LookupDataTableFromTable strips that '@' to turn each parameter into a filter clause,
' joins the clauses with AND, and copies the matching rows into a new table.
Imports System.Runtime.Serialization
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbProductType

    ''' <summary>
    ''' Represents the DataTable class dtDataTable.
    ''' </summary>
    Public Class clsDtProductType
        Inherits TypedTableBase(Of clsDrProductType)
        
        ''' <exclude />
        Private m_dcfldProductTypeID As DataColumn
        
        ''' <exclude />
        Private m_dcfldProductTypeDescription As DataColumn
        
        ''' <exclude />
        Private m_dcfldProductTypeActive As DataColumn
        
        ''' <exclude />
        Private m_dcfldProductTypeOrder As DataColumn
        
        ''' <exclude />
        Private m_dcfldProductTypeIsSubOp As DataColumn
        
        ''' <summary>
        ''' Created last in InitClass, so it is the sixth value in every ItemArray built by
        ''' AddProductTypeRow; like the order and sub-op columns it accepts DBNull.
        ''' </summary>
        Private m_dcProductExoGroupID As DataColumn
        
        ''' <summary>
        ''' Initializes a new instance of the <see cref="clsDbProductType.clsDtProductType" /> class.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.TableName = ("ProductType")
            ' InitClass runs between BeginInit and EndInit, the table's ISupportInitialize
            ' bracket, so the columns are set up as one initialization step.
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub
        
        ''' <exclude />
        Friend Sub New(ByVal table As DataTable)
            ' Copies only the settings of an existing table and builds no columns, so the cached
            ' column fields stay Nothing here unless InitVars later runs against matching columns.
            MyBase.New
            Me.TableName = table.TableName
            ' The table must belong to a DataSet, because CaseSensitive, Locale and Namespace are
            ' each compared with the DataSet's value and copied only when they differ; locales are
            ' compared by their culture names.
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
        
        ''' <exclude />
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' The base restores the serialized columns; since this path does not run InitClass,
            ' InitVars is what points the cached column fields at them.
            MyBase.New(info, context)
            Me.InitVars
        End Sub
        
        ''' <summary>
        ''' Represents the <see cref="System.Data.DataColumn" /> for the <see cref="clsDbProductType.clsDrProductType.fldProductTypeID" /> property.
        ''' </summary>
        ReadOnly Property fldProductTypeIDColumn As DataColumn
            Get
                ' Each column property returns the field set by InitClass or InitVars; the row
                ' class reads and writes every value through these, so a field left Nothing breaks
                ' that column's row accessors.
                Return Me.m_dcfldProductTypeID
            End Get
        End Property
        
        ''' <summary>
        ''' Represents the <see cref="System.Data.DataColumn" /> for the <see cref="clsDbProductType.clsDrProductType.fldProductTypeDescription" /> property.
        ''' </summary>
        ReadOnly Property fldProductTypeDescriptionColumn As DataColumn
            Get
                Return Me.m_dcfldProductTypeDescription
            End Get
        End Property
        
        ''' <summary>
        ''' Represents the <see cref="System.Data.DataColumn" /> for the <see cref="clsDbProductType.clsDrProductType.fldProductTypeActive" /> property.
        ''' </summary>
        ReadOnly Property fldProductTypeActiveColumn As DataColumn
            Get
                Return Me.m_dcfldProductTypeActive
            End Get
        End Property
        
        ''' <summary>
        ''' Represents the <see cref="System.Data.DataColumn" /> for the <see cref="clsDbProductType.clsDrProductType.fldProductTypeOrder" /> property.
        ''' </summary>
        ReadOnly Property fldProductTypeOrderColumn As DataColumn
            Get
                Return Me.m_dcfldProductTypeOrder
            End Get
        End Property
        
        ''' <summary>
        ''' Represents the <see cref="System.Data.DataColumn" /> for the <see cref="clsDbProductType.clsDrProductType.fldProductTypeIsSubOp" /> property.
        ''' </summary>
        ReadOnly Property fldProductTypeIsSubOpColumn As DataColumn
            Get
                Return Me.m_dcfldProductTypeIsSubOp
            End Get
        End Property
        
        Public ReadOnly Property ProductExoGroupIDColumn() As DataColumn
            Get
                Return Me.m_dcProductExoGroupID
            End Get
        End Property
        
        ''' <summary>
        ''' Gets the number of rows in this table.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                ' Counts everything in the Rows collection, which includes rows marked Deleted
                ' until their changes are accepted.
                Return Me.Rows.Count
            End Get
        End Property
        
        ''' <summary>
        ''' Gets the row at the specified index.
        ''' </summary>
        Public Default ReadOnly Property Item(ByVal index As Integer) As clsDrProductType
            Get
                ' Index is zero-based; an index outside 0 to Count-1 throws from the Rows
                ' collection. The cast holds because rows of this table are built by
                ' NewRowFromBuilder.
                Return CType(Me.Rows(index),clsDrProductType)
            End Get
        End Property
        
        ''' <summary>
        ''' Occurs when a <see cref="clsDbProductType.clsDrProductType" /> row is changing.
        ''' </summary>
        Public Event ProductTypeRowChanging As ProductTypeRowChangeEventHandler
        
        ''' <summary>
        ''' Occurs when a <see cref="clsDbProductType.clsDrProductType" /> row has been changed successfully.
        ''' </summary>
        Public Event ProductTypeRowChanged As ProductTypeRowChangeEventHandler
        
        ''' <summary>
        ''' Occurs when a <see cref="clsDbProductType.clsDrProductType" /> row is being deleted.
        ''' </summary>
        Public Event ProductTypeRowDeleting As ProductTypeRowChangeEventHandler
        
        ''' <summary>
        ''' Occurs when a <see cref="clsDbProductType.clsDrProductType" /> row is deleted.
        ''' </summary>
        Public Event ProductTypeRowDeleted As ProductTypeRowChangeEventHandler
        
        ''' <summary>
        ''' Adds the given <paramref name="row" /> to the list of rows in this table.
        ''' </summary>
        ''' <param name="row">The <see cref="clsDbProductType.clsDrProductType" /> to be added.</param>
        Public Overloads Sub AddProductTypeRow(ByVal row As clsDrProductType)
            ' The row must be detached and created by this table, for example through
            ' NewProductTypeRow; adding it raises the changing and changed events with the Add
            ' action.
            Me.Rows.Add(row)
        End Sub
        
        ''' <summary>
        ''' Creates a new <see cref="clsDbProductType.clsDrProductType" /> row, then adds it to the list of rows in this table.
        ''' </summary>
        ''' <returns>The <see cref="clsDbProductType.clsDrProductType" /> row that was created.</returns>
        Public Overloads Function AddProductTypeRow(ByVal fldProductTypeID As Integer, ByVal fldProductTypeDescription As String, ByVal fldProductTypeActive As Boolean, ByVal fldProductTypeOrder As Integer, ByVal fldProductTypeIsSubOp As Boolean, ByVal ProductExoGroupID As Integer) As clsDrProductType
            ' Values go in through ItemArray, so their order must match the column order set in
            ' InitClass. For example AddProductTypeRow(3, "Bulk", True, 10, False, 7) stores 3 in
            ' fldProductTypeID and 7 in ProductExoGroupID. The Integer and Boolean parameters
            ' cannot carry DBNull, so this overload always fills the three nullable columns; use
            ' NewProductTypeRow and the SetNull helpers to leave them null.
            Dim row As clsDrProductType = CType(Me.NewRow,clsDrProductType)
            Dim columnArray() As Object = New Object() {fldProductTypeID, fldProductTypeDescription, fldProductTypeActive, fldProductTypeOrder, fldProductTypeIsSubOp, ProductExoGroupID}
            row.ItemArray = columnArray
            Me.Rows.Add(row)
            Return row
        End Function
        
        Public Overrides Function Clone() As DataTable
            ' After the base copy, InitVars rebinds the clone's column fields by name to the
            ' columns the clone actually holds, so its rows read their own columns.
            Dim cln As clsDtProductType = CType(MyBase.Clone,clsDtProductType)
            cln.InitVars
            Return cln
        End Function
        
        Protected Overrides Function CreateInstance() As DataTable
            ' The base calls this when it needs a fresh table of this type, as during Clone; going
            ' through the public constructor gives the new table its six columns.
            Return New clsDtProductType()
        End Function
        
        ''' <exclude />
        Friend Sub InitVars()
            ' Looks up each column by the shared field-name constants. The name indexer returns
            ' Nothing for a missing name, so a table lacking a column leaves that field Nothing
            ' instead of failing here.
            Me.m_dcfldProductTypeID = MyBase.Columns(clsDbProductType.FieldNamefldProductTypeID)
            Me.m_dcfldProductTypeDescription = MyBase.Columns(clsDbProductType.FieldNamefldProductTypeDescription)
            Me.m_dcfldProductTypeActive = MyBase.Columns(clsDbProductType.FieldNamefldProductTypeActive)
            Me.m_dcfldProductTypeOrder = MyBase.Columns(clsDbProductType.FieldNamefldProductTypeOrder)
            Me.m_dcfldProductTypeIsSubOp = MyBase.Columns(clsDbProductType.FieldNamefldProductTypeIsSubOp)
            Me.m_dcProductExoGroupID = MyBase.Columns(clsDbProductType.FieldNameProductExoGroupID)
        End Sub
        
        Private Sub InitClass()
            ' Columns are added in this fixed order, which AddProductTypeRow relies on. ID,
            ' description and active reject DBNull; order, sub-op flag and exo group accept it,
            ' and only those three have IsNull and SetNull helpers and wrapped getters on the row.
            Me.m_dcfldProductTypeID = New DataColumn(clsDbProductType.FieldNamefldProductTypeID, GetType(Integer), Nothing, System.Data.MappingType.Element)
            Me.m_dcfldProductTypeID.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcfldProductTypeID)
            Me.m_dcfldProductTypeDescription = New DataColumn(clsDbProductType.FieldNamefldProductTypeDescription, GetType(String), Nothing, System.Data.MappingType.Element)
            Me.m_dcfldProductTypeDescription.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcfldProductTypeDescription)
            Me.m_dcfldProductTypeActive = New DataColumn(clsDbProductType.FieldNamefldProductTypeActive, GetType(Boolean), Nothing, System.Data.MappingType.Element)
            Me.m_dcfldProductTypeActive.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcfldProductTypeActive)
            Me.m_dcfldProductTypeOrder = New DataColumn(clsDbProductType.FieldNamefldProductTypeOrder, GetType(Integer), Nothing, System.Data.MappingType.Element)
            Me.m_dcfldProductTypeOrder.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcfldProductTypeOrder)
            Me.m_dcfldProductTypeIsSubOp = New DataColumn(clsDbProductType.FieldNamefldProductTypeIsSubOp, GetType(Boolean), Nothing, System.Data.MappingType.Element)
            Me.m_dcfldProductTypeIsSubOp.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcfldProductTypeIsSubOp)
            Me.m_dcProductExoGroupID = New DataColumn(clsDbProductType.FieldNameProductExoGroupID, GetType(Integer), Nothing, System.Data.MappingType.Element)
            Me.m_dcProductExoGroupID.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcProductExoGroupID)
        End Sub
        
        ''' <summary>
        ''' Returns a new, unadded <see cref="clsDbProductType.clsDrProductType" /> row.
        ''' </summary>
        Public Function NewProductTypeRow() As clsDrProductType
            ' NewRow goes through NewRowFromBuilder, so the result is a clsDrProductType; it stays
            ' detached until added, and its columns hold their default values until set.
            Return CType(Me.NewRow,clsDrProductType)
        End Function
        
        ''' <exclude />
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            ' This is where every row of this table is constructed, which is what lets the casts
            ' from DataRow to clsDrProductType elsewhere in this file succeed.
            Return New clsDrProductType(builder)
        End Function
        
        ''' <exclude />
        Protected Overrides Function GetRowType() As System.Type
            ' The base uses this type when it builds row arrays, so Select on this table returns
            ' an array that LookupDataTableFromTable can cast to clsDrProductType().
            Return GetType(clsDrProductType)
        End Function
        
        ''' <exclude />
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            ' Base handling runs first. The typed event is raised only when a handler is attached,
            ' ProductTypeRowChangedEvent being the backing delegate VB declares for the event, so
            ' no event args are allocated otherwise.
            MyBase.OnRowChanged(e)
            If (Not (Me.ProductTypeRowChangedEvent) Is Nothing) Then
                RaiseEvent ProductTypeRowChanged(Me, New clsDtProductTypeRowChangeEventArgs(CType(e.Row,clsDrProductType), e.Action))
            End If
        End Sub
        
        ''' <exclude />
        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            ' Runs before the change is committed, after the base handler; the typed event fires
            ' only if someone subscribed.
            MyBase.OnRowChanging(e)
            If (Not (Me.ProductTypeRowChangingEvent) Is Nothing) Then
                RaiseEvent ProductTypeRowChanging(Me, New clsDtProductTypeRowChangeEventArgs(CType(e.Row,clsDrProductType), e.Action))
            End If
        End Sub
        
        ''' <exclude />
        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            ' Handlers of the deleted event receive a row whose current values can no longer be
            ' read through the typed properties, only its original version.
            MyBase.OnRowDeleted(e)
            If (Not (Me.ProductTypeRowDeletedEvent) Is Nothing) Then
                RaiseEvent ProductTypeRowDeleted(Me, New clsDtProductTypeRowChangeEventArgs(CType(e.Row,clsDrProductType), e.Action))
            End If
        End Sub
        
        ''' <exclude />
        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            ' Raised before the delete takes effect, so handlers can still read the row's current
            ' values here.
            MyBase.OnRowDeleting(e)
            If (Not (Me.ProductTypeRowDeletingEvent) Is Nothing) Then
                RaiseEvent ProductTypeRowDeleting(Me, New clsDtProductTypeRowChangeEventArgs(CType(e.Row,clsDrProductType), e.Action))
            End If
        End Sub
        
        ''' <summary>
        ''' Removes the specified <see cref="clsDbProductType.clsDrProductType" /> row from the list of rows in this table.
        ''' </summary>
        Public Sub RemoveProductTypeRow(ByVal row As clsDrProductType)
            ' Rows.Remove takes the row out of the collection at once rather than leaving it
            ' marked Deleted, so no pending delete remains for a later update; the deleting and
            ' deleted events still fire.
            Me.Rows.Remove(row)
        End Sub
        
        ''' <summary>
        ''' Signature shared by all four typed row events, with the typed row and action carried in
        ''' clsDtProductTypeRowChangeEventArgs.
        ''' </summary>
        Public Delegate Sub ProductTypeRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtProductTypeRowChangeEventArgs)
        
    End Class
    
    ''' <summary>
    ''' Represents strongly named DataRow class.
    ''' </summary>
    Public Class clsDrProductType
        Inherits DataRow
        
        ''' <exclude />
        Private m_dtProductType As clsDtProductType
        
        ''' <exclude />
        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            ' The builder has already attached the row to its table; caching the typed table
            ' spares a cast of Table on each property access.
            Me.m_dtProductType = CType(Me.Table,clsDtProductType)
        End Sub
        
        Public Property fldProductTypeID() As Integer
            Get
                ' Direct cast with no wrapping: the column rejects DBNull once the row is in the
                ' table, but a new row read before assignment can still hold DBNull, and then this
                ' throws InvalidCastException.
                Return CType(Me(Me.m_dtProductType.fldProductTypeIDColumn),Integer)
            End Get
            Set
                Me(Me.m_dtProductType.fldProductTypeIDColumn) = value
            End Set
        End Property
        
        Public Property fldProductTypeDescription() As String
            Get
                Return CType(Me(Me.m_dtProductType.fldProductTypeDescriptionColumn),String)
            End Get
            Set
                Me(Me.m_dtProductType.fldProductTypeDescriptionColumn) = value
            End Set
        End Property
        
        Public Property fldProductTypeActive() As Boolean
            Get
                Return CType(Me(Me.m_dtProductType.fldProductTypeActiveColumn),Boolean)
            End Get
            Set
                Me(Me.m_dtProductType.fldProductTypeActiveColumn) = value
            End Set
        End Property
        
        Public Property fldProductTypeOrder() As Integer
            Get
                Try 
                    ' Only the nullable columns wrap the cast: the InvalidCastException raised for
                    ' DBNull becomes a StrongTypingException naming the column, so callers should
                    ' test IsfldProductTypeOrderNull first.
                    Return CType(Me(Me.m_dtProductType.fldProductTypeOrderColumn),Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductTypeOrder' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                ' The Integer setter cannot store DBNull; SetfldProductTypeOrderNull is the way to
                ' clear this value.
                Me(Me.m_dtProductType.fldProductTypeOrderColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Gets whether the value for column <see cref="clsDbProductType.clsDrProductType.fldProductTypeOrder" /> is <c>null</c>.
        ''' </summary>
        Public Function IsfldProductTypeOrderNull() As Boolean
            ' Reports DBNull in the row's current version; pair it with the getter above to avoid
            ' the StrongTypingException.
            Return Me.IsNull(Me.m_dtProductType.fldProductTypeOrderColumn)
        End Function
        
        ''' <summary>
        ''' Sets the value of column <see cref="clsDbProductType.clsDrProductType.fldProductTypeOrder" /> to <c>null</c>.
        ''' </summary>
        Public Sub SetfldProductTypeOrderNull()
            Me(Me.m_dtProductType.fldProductTypeOrderColumn) = System.Convert.DBNull
        End Sub
        
        Public Property fldProductTypeIsSubOp() As Boolean
            Get
                Try 
                    ' Same pattern as fldProductTypeOrder: DBNull makes the cast fail, and the
                    ' failure is rethrown as a StrongTypingException, so check
                    ' IsfldProductTypeIsSubOpNull before reading.
                    Return CType(Me(Me.m_dtProductType.fldProductTypeIsSubOpColumn),Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductTypeIsSubOp' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtProductType.fldProductTypeIsSubOpColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Gets whether the value for column <see cref="clsDbProductType.clsDrProductType.fldProductTypeIsSubOp" /> is <c>null</c>.
        ''' </summary>
        Public Function IsfldProductTypeIsSubOpNull() As Boolean
            Return Me.IsNull(Me.m_dtProductType.fldProductTypeIsSubOpColumn)
        End Function
        
        ''' <summary>
        ''' Sets the value of column <see cref="clsDbProductType.clsDrProductType.fldProductTypeIsSubOp" /> to <c>null</c>.
        ''' </summary>
        Public Sub SetfldProductTypeIsSubOpNull()
            Me(Me.m_dtProductType.fldProductTypeIsSubOpColumn) = System.Convert.DBNull
        End Sub
        
        Public Property ProductExoGroupID() As Integer
            Get
                Try 
                    ' DBNull in this column surfaces as a StrongTypingException; test
                    ' IsProductExoGroupIDNull first or clear the value with
                    ' SetProductExoGroupIDNull.
                    Return CType(Me(Me.m_dtProductType.ProductExoGroupIDColumn),Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductExoGroupID' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtProductType.ProductExoGroupIDColumn) = value
            End Set
        End Property
        
        ''' <summary>
        ''' Gets whether the value for column <see cref="clsDbProductType.clsDrProductType.ProductExoGroupID" /> is <c>null</c>.
        ''' </summary>
        Public Function IsProductExoGroupIDNull() As Boolean
            Return Me.IsNull(Me.m_dtProductType.ProductExoGroupIDColumn)
        End Function
        
        ''' <summary>
        ''' Sets the value of column <see cref="clsDbProductType.clsDrProductType.ProductExoGroupID" /> to <c>null</c>.
        ''' </summary>
        Public Sub SetProductExoGroupIDNull()
            Me(Me.m_dtProductType.ProductExoGroupIDColumn) = System.Convert.DBNull
        End Sub
        
    End Class
    
    ''' <exclude />
    Public Class clsDtProductTypeRowChangeEventArgs
        Inherits EventArgs
        
        ''' <summary>
        ''' Set once by the constructor and exposed read-only; it holds a reference to the row
        ''' passed in, the same object that sits in the table.
        ''' </summary>
        Private eventRow As clsDrProductType
        
        Private eventAction As DataRowAction
        
        Public Sub New(ByVal row As clsDrProductType, ByVal action As DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        Public ReadOnly Property Row() As clsDrProductType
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
    
    ''' <summary>
    ''' Filters an in-memory table rather than querying the database. Each parameter becomes one
    ''' clause of a DataTable.Select expression, with the parameter name minus its leading '@' as
    ''' the column name, and the clauses are joined with AND. Matching rows are copied into a new
    ''' table, so dtTable is left unchanged. For example ParamfldProductTypeID(5) and
    ''' ParamfldProductTypeActive(True) yield "fldProductTypeID = 5 AND fldProductTypeActive =
    ''' 'True'".
    ''' </summary>
    Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtProductType, ParamArray ByVal aspParams() As SqlParameter) As clsDtProductType
        Using tlTrace As TraceObject = New TraceObject()
            Dim listSelectFilters As List(Of String) = New List(Of String)()
            Try 
                Dim dtResults As clsDtProductType = New clsDtProductType()
                For Each spParam As SqlParameter In aspParams
                    ' The '@' is required because Substring(1) below drops the first character to
                    ' get the column name.
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException(("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName))
                    End If
                    ' Strings are quoted with embedded single quotes doubled, so O'Neil becomes
                    ' 'O''Neil'. A numeric string such as "5" also lands here and is compared as
                    ' quoted text, because this branch is tested before IsNumeric.
                    If (TypeOf (spParam.Value) Is String) Then
                        listSelectFilters.Add(((spParam.ParameterName.Substring(1) + " = '") _
                                        + CType(spParam.Value, String).Replace("'", "''") _
                                        + "'"))
                    Else
                        ' Booleans and dates are tested before IsNumeric so each gets its own
                        ' literal form; CStr writes a Boolean as True or False inside quotes.
                        If (TypeOf (spParam.Value) Is Boolean) Then
                            listSelectFilters.Add(((spParam.ParameterName.Substring(1) + " = '") _
                                            + CStr(CBool(spParam.Value)) _
                                            + "'"))
                        Else
                            If (TypeOf (spParam.Value) Is DateTime) Then
                                ' Dates use the # delimiter with a fixed month-first pattern under
                                ' the invariant culture, so the filter text does not depend on the
                                ' current culture.
                                listSelectFilters.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, (spParam.ParameterName.Substring(1) + " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#"), spParam.Value))
                            Else
                                If IsNumeric(spParam.Value) Then
                                    ' Numbers are formatted with the invariant culture, so the
                                    ' decimal separator is always '.'; for example 2.5 stays 2.5
                                    ' even under a comma-decimal culture.
                                    listSelectFilters.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, (spParam.ParameterName.Substring(1) + " = {0}"), spParam.Value))
                                Else
                                    If (TypeOf (spParam.Value) Is System.Guid) Then
                                        ' A Guid is compared as quoted text from its ToString
                                        ' form.
                                        listSelectFilters.Add(((((spParam.ParameterName.Substring(1) + " = '") _
                                                        + spParam.Value.ToString) _
                                                        + "'")))
                                    Else
                                        ' Any other value type ends here. A value of Nothing fails
                                        ' every test above and then throws a
                                        ' NullReferenceException on GetType, which the Catch below
                                        ' wraps like any other error.
                                        Throw New ApplicationException(((("Cannot select by data type '" _
                                                            + spParam.Value.GetType.ToString) _
                                                            + "' on field [") _
                                                            + (spParam.ParameterName.Substring(1) + "]")))
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
                ' Select returns a row array of the table's row type, so the array cast holds; no
                ' match gives an empty array, while the Nothing check below still guards the loop.
                Dim aryResults() As clsDrProductType = CType(dtTable.Select(String.Join(" AND ", listSelectFilters.ToArray)), clsDrProductType())
                If (Not (aryResults) Is Nothing) Then
                    For Each rowResult As clsDrProductType In aryResults
                        ' ImportRow copies values and row state into dtResults, whose columns come
                        ' from its constructor and match dtTable's by name.
                        dtResults.ImportRow(rowResult)
                    Next
                End If
                Return dtResults
            Catch exThreadAbort As Threading.ThreadAbortException
                ' Thread aborts are rethrown unchanged and untraced. Every other failure,
                ' including the ApplicationExceptions thrown above, is traced and wrapped in a new
                ' ApplicationException that names the table and keeps the original as inner
                ' exception.
                Throw
            Catch ex As Exception
                tlTrace.Exception(ex)
                Throw New ApplicationException(("clsDbProductType.LookupDataTableFromTable: Error filtering data in table """ _
                                + ("ProductType"": " + ex.Message)), ex)
            End Try
        End Using
    End Function
    
    ''' <summary>
    ''' Each Param helper names its parameter '@' plus the column name, which lets
    ''' LookupDataTableFromTable recover the column. The SqlDbType follows the column's type: Int
    ''' for Integer, VarChar for String and Bit for Boolean.
    ''' </summary>
    Friend Shared Function ParamfldProductTypeID(
                    ByVal intfldProductTypeID As Integer) As SqlParameter
        Dim spParam As SqlParameter = New SqlParameter()
        spParam.ParameterName = "@fldProductTypeID"
        spParam.SqlDbType = SqlDbType.Int
        spParam.Value = intfldProductTypeID
        Return spParam
    End Function
    
    Friend Shared Function ParamfldProductTypeDescription(
                    ByVal strfldProductTypeDescription As String) As SqlParameter
        Dim spParam As SqlParameter = New SqlParameter()
        spParam.ParameterName = "@fldProductTypeDescription"
        spParam.SqlDbType = SqlDbType.VarChar
        spParam.Value = strfldProductTypeDescription
        Return spParam
    End Function
    
    ''' <summary>
    ''' Builds a contains-style LIKE pattern. '[' is escaped first so the brackets added for '%' and
    ''' '_' are not escaped again, then the text is wrapped in '%'; for example 50%_off becomes
    ''' %50[%][_]off%. A Nothing argument throws from Replace.
    ''' </summary>
    Friend Shared Function LikeParamfldProductTypeDescription(
                    ByVal strfldProductTypeDescription As String) As SqlParameter
        Dim spParam As SqlParameter = New SqlParameter()
        spParam.ParameterName = "@fldProductTypeDescription"
        spParam.SqlDbType = SqlDbType.VarChar
        spParam.Value = ("%" _
                    + (strfldProductTypeDescription.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") + "%"))
        Return spParam
    End Function
    
    Friend Shared Function ParamfldProductTypeActive(
                    ByVal blnfldProductTypeActive As Boolean) As SqlParameter
        Dim spParam As SqlParameter = New SqlParameter()
        spParam.ParameterName = "@fldProductTypeActive"
        spParam.SqlDbType = SqlDbType.Bit
        spParam.Value = blnfldProductTypeActive
        Return spParam
    End Function
    
    Friend Shared Function ParamfldProductTypeOrder(
                    ByVal intfldProductTypeOrder As Nullable(Of Integer)) As SqlParameter
        Dim spParam As SqlParameter = New SqlParameter()
        spParam.ParameterName = "@fldProductTypeOrder"
        spParam.SqlDbType = SqlDbType.Int
        ' A missing value becomes DBNull.Value so the parameter sends SQL NULL; otherwise the
        ' boxed Nullable carries just the Integer.
        If Not intfldProductTypeOrder.HasValue Then
            spParam.Value = System.DBNull.Value
        Else
            spParam.Value = intfldProductTypeOrder
        End If
        Return spParam
    End Function
    
    Friend Shared Function ParamfldProductTypeIsSubOp(
                    ByVal blnfldProductTypeIsSubOp As Nullable(Of Boolean)) As SqlParameter
        Dim spParam As SqlParameter = New SqlParameter()
        spParam.ParameterName = "@fldProductTypeIsSubOp"
        spParam.SqlDbType = SqlDbType.Bit
        ' Same null handling as the order helper: no value maps to DBNull.Value and otherwise the
        ' Boolean is sent as a bit.
        If Not blnfldProductTypeIsSubOp.HasValue Then
            spParam.Value = System.DBNull.Value
        Else
            spParam.Value = blnfldProductTypeIsSubOp
        End If
        Return spParam
    End Function
    
    Friend Shared Function ParamProductExoGroupID(ByVal intProductExoGroupID As Nullable(Of Integer)) As SqlParameter
        Dim spParam As SqlParameter = New SqlParameter()
        spParam.ParameterName = "@ProductExoGroupID"
        spParam.SqlDbType = SqlDbType.Int
        ' No value maps to DBNull.Value, matching the column's AllowDBNull setting; otherwise the
        ' Integer is sent.
        If Not intProductExoGroupID.HasValue Then
            spParam.Value = System.DBNull.Value
        Else
            spParam.Value = intProductExoGroupID
        End If
        Return spParam
    End Function
    
End Class

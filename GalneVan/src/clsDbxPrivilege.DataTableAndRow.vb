' Defines a strongly typed ADO.NET table and row for privilege records, nested in clsDbxPrivilege,
' with one Guid key, one Decimal, one String and five Boolean columns. The table builds its
' columns in InitClass, and InitVars re-binds the column fields by name when the columns already
' exist, after deserialization or cloning. Rows reach their values through the owning table's
' column properties, so every row accessor depends on those fields being set. NewRowFromBuilder
' makes the base NewRow produce clsDrxPrivilege rows. The row-event overrides forward each base
' notification as a typed event carrying clsDtxPrivilegeRowChangeEventArgs.
Option Explicit On
Option Strict On

Partial Public NotInheritable Class clsDbxPrivilege
    ''' <summary>
    ''' Typed DataTable that caches its column objects so row accessors avoid lookups by name; the
    ''' cached fields must refer to the columns actually present in Columns.
    ''' </summary>
    Public Class clsDtxPrivilege
        Inherits TypedTableBase(Of clsDrxPrivilege)

        ''' <summary>
        ''' Column references filled by InitClass when the table is built fresh and by InitVars when
        ''' the columns already exist.
        ''' </summary>
        Private m_dcPrivilegeID As DataColumn
        Private m_dcAccessID As DataColumn
        Private m_dcAccessDescription As DataColumn
        Private m_dcAccessInsert As DataColumn
        Private m_dcAccessUpdate As DataColumn
        Private m_dcAccessDelete As DataColumn
        Private m_dcAccessView As DataColumn
        Private m_dcAccessIsActive As DataColumn

        ''' <summary>
        ''' Builds an empty table named xPrivilege; InitClass runs between BeginInit and EndInit so
        ''' the column additions form one initialization.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.TableName = "xPrivilege"
            MyBase.BeginInit()
            Me.InitClass()
            MyBase.EndInit()
        End Sub

        ''' <summary>
        ''' Copies naming and settings from an existing table, taking CaseSensitive, Locale and
        ''' Namespace only where they differ from the owning DataSet's, so values inherited from the
        ''' DataSet stay inherited. The table must belong to a DataSet, since table.DataSet is read
        ''' without a check. No columns are built here, so the column fields stay Nothing until
        ''' InitVars runs.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
            MyBase.New()
            Me.TableName = table.TableName
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If (table.Locale.ToString() <> table.DataSet.Locale.ToString()) Then
                Me.Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub

        ''' <summary>
        ''' The base constructor restores schema and rows from the serialized data; InitVars then
        ''' points the column fields at those restored columns, without which every typed accessor
        ''' would see Nothing.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars()
        End Sub

        Public ReadOnly Property PrivilegeIDColumn() As DataColumn
            Get
                Return Me.m_dcPrivilegeID
            End Get
        End Property

        Public ReadOnly Property AccessIDColumn() As DataColumn
            Get
                Return Me.m_dcAccessID
            End Get
        End Property

        Public ReadOnly Property AccessDescriptionColumn() As DataColumn
            Get
                Return Me.m_dcAccessDescription
            End Get
        End Property

        Public ReadOnly Property AccessInsertColumn() As DataColumn
            Get
                Return Me.m_dcAccessInsert
            End Get
        End Property

        Public ReadOnly Property AccessUpdateColumn() As DataColumn
            Get
                Return Me.m_dcAccessUpdate
            End Get
        End Property

        Public ReadOnly Property AccessDeleteColumn() As DataColumn
            Get
                Return Me.m_dcAccessDelete
            End Get
        End Property

        Public ReadOnly Property AccessViewColumn() As DataColumn
            Get
                Return Me.m_dcAccessView
            End Get
        End Property

        Public ReadOnly Property AccessIsActiveColumn() As DataColumn
            Get
                Return Me.m_dcAccessIsActive
            End Get
        End Property

        ''' <summary>
        ''' Counts every entry in Rows, which includes rows marked Deleted until changes are
        ''' accepted.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Indexed by position in Rows, so an index outside 0 to Count - 1 makes the collection
        ''' throw; the cast holds for rows made through NewRow because NewRowFromBuilder builds
        ''' clsDrxPrivilege.
        ''' </summary>
        Public Default ReadOnly Property xPrivilege(ByVal index As Integer) As clsDrxPrivilege
            Get
                Return CType(Me.Rows(index), clsDrxPrivilege)
            End Get
        End Property

        ''' <summary>
        ''' Typed counterparts of the base row events, raised from the On... overrides below after
        ''' the base events have fired.
        ''' </summary>
        Public Event xPrivilegeRowChanging As xPrivilegeRowChangeEventHandler

        Public Event xPrivilegeRowChanged As xPrivilegeRowChangeEventHandler

        Public Event xPrivilegeRowDeleting As xPrivilegeRowChangeEventHandler

        Public Event xPrivilegeRowDeleted As xPrivilegeRowChangeEventHandler

        ''' <summary>
        ''' Adds a row made by NewxPrivilegeRow or NewRow; the row must not already belong to a
        ''' table.
        ''' </summary>
        Public Sub AddxPrivilegeRow(ByVal row As clsDrxPrivilege)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' Creates, fills and adds a row in one step. Values are placed by position, so the array
        ''' order must stay PrivilegeID, AccessID, AccessDescription, the three access flags for
        ''' insert, update and delete, then AccessView and AccessIsActive, matching the order in
        ''' which InitClass adds the columns; reordering either side puts values into the wrong
        ''' columns or fails the type conversion.
        ''' </summary>
        Public Function AddxPrivilegeRow _
                (ByVal PrivilegeID As System.Guid, ByVal AccessID As Decimal, ByVal AccessDescription As String, ByVal AccessInsert As Boolean, ByVal AccessUpdate As Boolean, ByVal AccessDelete As Boolean, ByVal AccessView As Boolean, ByVal AccessIsActive As Boolean) As clsDrxPrivilege
            Dim rowclsDrxPrivilege As clsDrxPrivilege = CType(Me.NewRow, clsDrxPrivilege)
            Dim columnValuesArray() As Object = New Object() {PrivilegeID, AccessID, AccessDescription, AccessInsert, AccessUpdate, AccessDelete, AccessView, AccessIsActive}
            rowclsDrxPrivilege.ItemArray = columnValuesArray
            Me.Rows.Add(rowclsDrxPrivilege)
            Return rowclsDrxPrivilege
        End Function

        ''' <summary>
        ''' The base Clone makes the copy through CreateInstance and copies the schema; InitVars
        ''' then re-binds the copy's column fields by name so they refer to the copy's own columns.
        ''' </summary>
        Public Overrides Function Clone() As DataTable
            Dim cln As clsDtxPrivilege = CType(MyBase.Clone, clsDtxPrivilege)
            cln.InitVars()
            Return cln
        End Function

        Protected Overrides Function CreateInstance() As DataTable
            Return New clsDtxPrivilege()
        End Function

        ''' <summary>
        ''' Looks up each column by its field name constant; a name with no matching column leaves
        ''' that field Nothing, and the row accessors for it then fail.
        ''' </summary>
        Friend Sub InitVars()
            Me.m_dcPrivilegeID = Me.Columns(FieldNamePrivilegeID)
            Me.m_dcAccessID = Me.Columns(FieldNameAccessID)
            Me.m_dcAccessDescription = Me.Columns(FieldNameAccessDescription)
            Me.m_dcAccessInsert = Me.Columns(FieldNameAccessInsert)
            Me.m_dcAccessUpdate = Me.Columns(FieldNameAccessUpdate)
            Me.m_dcAccessDelete = Me.Columns(FieldNameAccessDelete)
            Me.m_dcAccessView = Me.Columns(FieldNameAccessView)
            Me.m_dcAccessIsActive = Me.Columns(FieldNameAccessIsActive)
        End Sub

        ''' <summary>
        ''' The order of Columns.Add fixes the ordinals that AddxPrivilegeRow's ItemArray depends
        ''' on. PrivilegeID is the only column that rejects DBNull, so a row cannot be added while
        ''' its key is unset; the other seven accept DBNull and are read through the Is...Null
        ''' checks on the row.
        ''' </summary>
        Private Sub InitClass()
            Me.m_dcPrivilegeID = New DataColumn(FieldNamePrivilegeID, GetType(System.Guid), Nothing, MappingType.Element)
            Me.m_dcPrivilegeID.AllowDBNull = False
            Me.Columns.Add(Me.m_dcPrivilegeID)
            Me.m_dcAccessID = New DataColumn(FieldNameAccessID, GetType(Decimal), Nothing, MappingType.Element)
            Me.m_dcAccessID.AllowDBNull = True
            Me.Columns.Add(Me.m_dcAccessID)
            Me.m_dcAccessDescription = New DataColumn(FieldNameAccessDescription, GetType(String), Nothing, MappingType.Element)
            Me.m_dcAccessDescription.AllowDBNull = True
            Me.Columns.Add(Me.m_dcAccessDescription)
            Me.m_dcAccessInsert = New DataColumn(FieldNameAccessInsert, GetType(Boolean), Nothing, MappingType.Element)
            Me.m_dcAccessInsert.AllowDBNull = True
            Me.Columns.Add(Me.m_dcAccessInsert)
            Me.m_dcAccessUpdate = New DataColumn(FieldNameAccessUpdate, GetType(Boolean), Nothing, MappingType.Element)
            Me.m_dcAccessUpdate.AllowDBNull = True
            Me.Columns.Add(Me.m_dcAccessUpdate)
            Me.m_dcAccessDelete = New DataColumn(FieldNameAccessDelete, GetType(Boolean), Nothing, MappingType.Element)
            Me.m_dcAccessDelete.AllowDBNull = True
            Me.Columns.Add(Me.m_dcAccessDelete)
            Me.m_dcAccessView = New DataColumn(FieldNameAccessView, GetType(Boolean), Nothing, MappingType.Element)
            Me.m_dcAccessView.AllowDBNull = True
            Me.Columns.Add(Me.m_dcAccessView)
            Me.m_dcAccessIsActive = New DataColumn(FieldNameAccessIsActive, GetType(Boolean), Nothing, MappingType.Element)
            Me.m_dcAccessIsActive.AllowDBNull = True
            Me.Columns.Add(Me.m_dcAccessIsActive)
        End Sub

        ''' <summary>
        ''' Returns a detached row with this table's schema; it is not in Rows until passed to
        ''' AddxPrivilegeRow.
        ''' </summary>
        Public Function NewxPrivilegeRow() As clsDrxPrivilege
            Return CType(Me.NewRow, clsDrxPrivilege)
        End Function

        ''' <summary>
        ''' Called by the base NewRow, so rows this table creates are clsDrxPrivilege and the casts
        ''' elsewhere in the table succeed.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder _
                (ByVal builder As DataRowBuilder) As DataRow
            Return New clsDrxPrivilege(builder)
        End Function

        ''' <summary>
        ''' Tells the base table which row type to use when it builds typed row arrays.
        ''' </summary>
        Protected Overrides Function GetRowType() As System.Type
            Return GetType(clsDrxPrivilege)
        End Function

        ''' <summary>
        ''' Each override calls the base first so the untyped events fire, then raises the typed
        ''' event only when a handler is attached; xPrivilegeRowChangedEvent is the backing field
        ''' Visual Basic generates for the event.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.xPrivilegeRowChangedEvent) Is Nothing) Then
                RaiseEvent xPrivilegeRowChanged(Me, New clsDtxPrivilegeRowChangeEventArgs(CType(e.Row, clsDrxPrivilege), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Fires before a change is applied, so a handler that throws here stops the change.
        ''' </summary>
        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.xPrivilegeRowChangingEvent) Is Nothing) Then
                RaiseEvent xPrivilegeRowChanging(Me, New clsDtxPrivilegeRowChangeEventArgs(CType(e.Row, clsDrxPrivilege), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Same forwarding as OnRowChanged, for the deleted notification.
        ''' </summary>
        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.xPrivilegeRowDeletedEvent) Is Nothing) Then
                RaiseEvent xPrivilegeRowDeleted(Me, New clsDtxPrivilegeRowChangeEventArgs(CType(e.Row, clsDrxPrivilege), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Same forwarding as OnRowChanging, raised before the row is marked deleted.
        ''' </summary>
        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.xPrivilegeRowDeletingEvent) Is Nothing) Then
                RaiseEvent xPrivilegeRowDeleting(Me, New clsDtxPrivilegeRowChangeEventArgs(CType(e.Row, clsDrxPrivilege), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Removes the row from Rows outright, unlike Delete, which only marks it; a row not in
        ''' this table makes the collection throw.
        ''' </summary>
        Public Sub RemovexPrivilegeRow(ByVal row As clsDrxPrivilege)
            Me.Rows.Remove(row)
        End Sub

        ''' <summary>
        ''' Handler shape shared by the four typed row events.
        ''' </summary>
        Public Delegate Sub xPrivilegeRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtxPrivilegeRowChangeEventArgs)
    End Class

    ''' <summary>
    ''' Typed row whose properties read and write through the owning table's cached column fields.
    ''' </summary>
    Public Class clsDrxPrivilege
        Inherits DataRow

        ''' <summary>
        ''' Owning table captured once at construction; the row reaches its columns only through
        ''' this reference.
        ''' </summary>
        Private m_dtxPrivilege As clsDtxPrivilege

        ''' <summary>
        ''' When called from NewRowFromBuilder, Table is a clsDtxPrivilege and the cast holds.
        ''' </summary>
        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            Me.m_dtxPrivilege = CType(Me.Table, clsDtxPrivilege)
        End Sub

        ''' <summary>
        ''' No StrongTypingException wrapping here. The column rejects DBNull only when the row is
        ''' added, so a new row whose key has not been set still holds DBNull, and reading it raises
        ''' a plain InvalidCastException.
        ''' </summary>
        Public Property PrivilegeID() As System.Guid
            Get
                Return CType(Me.Item(Me.m_dtxPrivilege.PrivilegeIDColumn), Guid)
            End Get
            Set(ByVal value As System.Guid)
                Me.Item(Me.m_dtxPrivilege.PrivilegeIDColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Reading DBNull makes the cast throw InvalidCastException, which is rethrown as
        ''' StrongTypingException with the original as inner exception, so callers check
        ''' IsAccessIDNull first. The same pattern holds for the five nullable properties below.
        ''' </summary>
        Public Property AccessID() As Decimal
            Get
                Try
                    Return CType(Me.Item(Me.m_dtxPrivilege.AccessIDColumn), Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException _
                        ("The value for column 'AccessID' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Decimal)
                Me.Item(Me.m_dtxPrivilege.AccessIDColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' True when the stored value is DBNull, the state SetAccessIDNull produces.
        ''' </summary>
        Public Function IsAccessIDNull() As Boolean
            Return Me.IsNull(Me.m_dtxPrivilege.AccessIDColumn)
        End Function

        ''' <summary>
        ''' Stores DBNull, the table's form of a missing value, rather than zero.
        ''' </summary>
        Public Sub SetAccessIDNull()
            Me.Item(Me.m_dtxPrivilege.AccessIDColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Same DBNull rule as AccessID; check IsAccessDescriptionNull before reading.
        ''' </summary>
        Public Property AccessDescription() As String
            Get
                Try
                    Return CType(Me.Item(Me.m_dtxPrivilege.AccessDescriptionColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException _
                        ("The value for column 'AccessDescription' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me.Item(Me.m_dtxPrivilege.AccessDescriptionColumn) = value
            End Set
        End Property

        Public Function IsAccessDescriptionNull() As Boolean
            Return Me.IsNull(Me.m_dtxPrivilege.AccessDescriptionColumn)
        End Function

        Public Sub SetAccessDescriptionNull()
            Me.Item(Me.m_dtxPrivilege.AccessDescriptionColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Each access flag is its own nullable column, so it may be True, False or unset; reading
        ''' an unset flag throws instead of returning False.
        ''' </summary>
        Public Property AccessInsert() As Boolean
            Get
                Try
                    Return CType(Me.Item(Me.m_dtxPrivilege.AccessInsertColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException _
                        ("The value for column 'AccessInsert' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me.Item(Me.m_dtxPrivilege.AccessInsertColumn) = value
            End Set
        End Property

        Public Function IsAccessInsertNull() As Boolean
            Return Me.IsNull(Me.m_dtxPrivilege.AccessInsertColumn)
        End Function

        ''' <summary>
        ''' Unset differs from False: afterwards IsAccessInsertNull returns True and the getter
        ''' throws.
        ''' </summary>
        Public Sub SetAccessInsertNull()
            Me.Item(Me.m_dtxPrivilege.AccessInsertColumn) = System.Convert.DBNull
        End Sub

        Public Property AccessUpdate() As Boolean
            Get
                Try
                    Return CType(Me.Item(Me.m_dtxPrivilege.AccessUpdateColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException _
                        ("The value for column 'AccessUpdate' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me.Item(Me.m_dtxPrivilege.AccessUpdateColumn) = value
            End Set
        End Property

        Public Function IsAccessUpdateNull() As Boolean
            Return Me.IsNull(Me.m_dtxPrivilege.AccessUpdateColumn)
        End Function

        ''' <summary>
        ''' Clears the update flag to DBNull, with the same effect on IsAccessUpdateNull and the
        ''' getter as for AccessInsert.
        ''' </summary>
        Public Sub SetAccessUpdateNull()
            Me.Item(Me.m_dtxPrivilege.AccessUpdateColumn) = System.Convert.DBNull
        End Sub

        Public Property AccessDelete() As Boolean
            Get
                Try
                    Return CType(Me.Item(Me.m_dtxPrivilege.AccessDeleteColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException _
                        ("The value for column 'AccessDelete' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me.Item(Me.m_dtxPrivilege.AccessDeleteColumn) = value
            End Set
        End Property

        Public Function IsAccessDeleteNull() As Boolean
            Return Me.IsNull(Me.m_dtxPrivilege.AccessDeleteColumn)
        End Function

        ''' <summary>
        ''' Clears the delete flag to DBNull; AccessDelete then throws until a value is set again.
        ''' </summary>
        Public Sub SetAccessDeleteNull()
            Me.Item(Me.m_dtxPrivilege.AccessDeleteColumn) = System.Convert.DBNull
        End Sub

        Public Property AccessView() As Boolean
            Get
                Try
                    Return CType(Me.Item(Me.m_dtxPrivilege.AccessViewColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException _
                        ("The value for column 'AccessView' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me.Item(Me.m_dtxPrivilege.AccessViewColumn) = value
            End Set
        End Property

        Public Function IsAccessViewNull() As Boolean
            Return Me.IsNull(Me.m_dtxPrivilege.AccessViewColumn)
        End Function

        ''' <summary>
        ''' Clears the view flag to DBNull; IsAccessViewNull then returns True.
        ''' </summary>
        Public Sub SetAccessViewNull()
            Me.Item(Me.m_dtxPrivilege.AccessViewColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Like the four access flags, this column accepts DBNull, so an unset value throws rather
        ''' than reading as False.
        ''' </summary>
        Public Property AccessIsActive() As Boolean
            Get
                Try
                    Return CType(Me.Item(Me.m_dtxPrivilege.AccessIsActiveColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException _
                        ("The value for column 'AccessIsActive' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me.Item(Me.m_dtxPrivilege.AccessIsActiveColumn) = value
            End Set
        End Property

        Public Function IsAccessIsActiveNull() As Boolean
            Return Me.IsNull(Me.m_dtxPrivilege.AccessIsActiveColumn)
        End Function

        ''' <summary>
        ''' Returns AccessIsActive to the unset state, which IsAccessIsActiveNull reports.
        ''' </summary>
        Public Sub SetAccessIsActiveNull()
            Me.Item(Me.m_dtxPrivilege.AccessIsActiveColumn) = System.Convert.DBNull
        End Sub
    End Class

    ''' <summary>
    ''' Carries the typed row and the action for the table's four typed events; both values are
    ''' fixed at construction.
    ''' </summary>
    Public Class clsDtxPrivilegeRowChangeEventArgs
        Inherits EventArgs

        Private eventRow As clsDrxPrivilege
        Private eventAction As DataRowAction

        ''' <summary>
        ''' Receives the row already cast by the table's On... overrides and the action taken from
        ''' the base event.
        ''' </summary>
        Public Sub New(ByVal row As clsDrxPrivilege, ByVal action As DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As clsDrxPrivilege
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

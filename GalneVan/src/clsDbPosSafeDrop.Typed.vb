' The members of the PosSafeDrop table's typed classes that no piece holds, in the pattern of the other clsDb* tables.
Imports System.Runtime.Serialization

Partial Public NotInheritable Class clsDbPosSafeDrop

    Public Delegate Sub PosSafeDropRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtPosSafeDropRowChangeEventArgs)

    Partial Public Class clsDtPosSafeDrop

        Friend Sub New(ByVal table As DataTable)
            Me.TableName = table.TableName
            ' The source table must belong to a DataSet, because each of these checks reads
            ' table.DataSet and a table without one makes the first check fail. CaseSensitive,
            ' Locale and Namespace are copied only when the source table overrides its DataSet's
            ' value; otherwise the new table keeps inheriting them. Columns and rows are not
            ' copied.
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then Me.CaseSensitive = table.CaseSensitive
            ' Locales are compared by culture name. For example, two separate culture objects that
            ' both render as "en-US" count as equal, so nothing is copied.
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then Me.Locale = table.Locale
            If (table.Namespace <> table.DataSet.Namespace) Then Me.Namespace = table.Namespace
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub

        ''' <summary>
        ''' The base constructor restores the columns from the serialized data. InitVars then points
        ''' the cached column fields at those restored columns, which the column properties and row
        ''' accessors read.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
            Me.InitVars()
        End Sub

        ''' <summary>
        ''' Each column property returns the field that InitClass or InitVars last set. The typed
        ''' accessors in clsDrPosSafeDrop locate their cell through these properties.
        ''' </summary>
        Public ReadOnly Property SafeDropGuidColumn() As DataColumn
            Get
                Return Me.m_dcSafeDropGuid
            End Get
        End Property

        Public ReadOnly Property SafeDropDateColumn() As DataColumn
            Get
                Return Me.m_dcSafeDropDate
            End Get
        End Property

        Public ReadOnly Property SafeDropShiftIDColumn() As DataColumn
            Get
                Return Me.m_dcSafeDropShiftID
            End Get
        End Property

        Public ReadOnly Property SafeDropUserColumn() As DataColumn
            Get
                Return Me.m_dcSafeDropUser
            End Get
        End Property

        Public ReadOnly Property SafeDropTerminalColumn() As DataColumn
            Get
                Return Me.m_dcSafeDropTerminal
            End Get
        End Property

        Public ReadOnly Property SafeDropAmountColumn() As DataColumn
            Get
                Return Me.m_dcSafeDropAmount
            End Get
        End Property

        ''' <summary>
        ''' Rows.Count still includes rows marked Deleted until changes are accepted.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' The cast holds because NewRowFromBuilder creates every row of this table as
        ''' clsDrPosSafeDrop. An index outside 0 to Count - 1 throws.
        ''' </summary>
        Public Default ReadOnly Property Item(ByVal index As Integer) As clsDrPosSafeDrop
            Get
                Return CType(Me.Rows(index), clsDrPosSafeDrop)
            End Get
        End Property

        ''' <summary>
        ''' The row must come from this table's NewPosSafeDropRow and not be added yet. SafeDropGuid
        ''' must be set first, since that column rejects DBNull.
        ''' </summary>
        Public Sub AddPosSafeDropRow(ByVal row As clsDrPosSafeDrop)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' The row is created through NewRowFromBuilder but stays detached until AddPosSafeDropRow.
        ''' All its cells start as DBNull.
        ''' </summary>
        Public Function NewPosSafeDropRow() As clsDrPosSafeDrop
            Return CType(Me.NewRow, clsDrPosSafeDrop)
        End Function

        ''' <summary>
        ''' Rows.Remove drops the row at once instead of marking it Deleted, so no pending deletion
        ''' is left for a later save.
        ''' </summary>
        Public Sub RemovePosSafeDropRow(ByVal row As clsDrPosSafeDrop)
            Me.Rows.Remove(row)
        End Sub

        Public Overrides Function Clone() As DataTable
            ' The base Clone builds the copy through CreateInstance, so the cast to
            ' clsDtPosSafeDrop holds. InitVars then binds the cached fields to the clone's own
            ' columns.
            Dim cln As clsDtPosSafeDrop = CType(MyBase.Clone, clsDtPosSafeDrop)
            cln.InitVars()
            Return cln
        End Function

        Protected Overrides Function CreateInstance() As DataTable
            Return New clsDtPosSafeDrop()
        End Function

        Friend Sub InitVars()
            ' Columns(name) returns Nothing for a name the table lacks. The matching property then
            ' returns Nothing, and row access through it fails.
            m_dcSafeDropGuid = Me.Columns(FieldNameSafeDropGuid)
            m_dcSafeDropDate = Me.Columns(FieldNameSafeDropDate)
            m_dcSafeDropShiftID = Me.Columns(FieldNameSafeDropShiftID)
            m_dcSafeDropUser = Me.Columns(FieldNameSafeDropUser)
            m_dcSafeDropTerminal = Me.Columns(FieldNameSafeDropTerminal)
            m_dcSafeDropAmount = Me.Columns(FieldNameSafeDropAmount)
        End Sub

        Private Sub InitClass()
            ' Columns are added in this order, so their ordinals run from 0 (SafeDropGuid) to 5
            ' (SafeDropAmount). SafeDropGuid is the only column that refuses DBNull, which is why
            ' it alone has no IsNull and SetNull pair on the row.
            m_dcSafeDropGuid = New DataColumn(FieldNameSafeDropGuid, GetType(System.Guid), Nothing, MappingType.Element)
            m_dcSafeDropGuid.AllowDBNull = False
            Me.Columns.Add(m_dcSafeDropGuid)
            m_dcSafeDropDate = New DataColumn(FieldNameSafeDropDate, GetType(Date), Nothing, MappingType.Element)
            Me.Columns.Add(m_dcSafeDropDate)
            m_dcSafeDropShiftID = New DataColumn(FieldNameSafeDropShiftID, GetType(Long), Nothing, MappingType.Element)
            Me.Columns.Add(m_dcSafeDropShiftID)
            m_dcSafeDropUser = New DataColumn(FieldNameSafeDropUser, GetType(String), Nothing, MappingType.Element)
            Me.Columns.Add(m_dcSafeDropUser)
            m_dcSafeDropTerminal = New DataColumn(FieldNameSafeDropTerminal, GetType(String), Nothing, MappingType.Element)
            Me.Columns.Add(m_dcSafeDropTerminal)
            m_dcSafeDropAmount = New DataColumn(FieldNameSafeDropAmount, GetType(Decimal), Nothing, MappingType.Element)
            Me.Columns.Add(m_dcSafeDropAmount)
        End Sub

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            ' Every row this table creates, including rows filled by a data adapter, is built here
            ' as a clsDrPosSafeDrop.
            Return New clsDrPosSafeDrop(builder)
        End Function

        Protected Overrides Function GetRowType() As System.Type
            Return GetType(clsDrPosSafeDrop)
        End Function

        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            ' The typed event is raised after the base handlers have run. It carries the same
            ' action and the row cast to its typed class.
            RaiseEvent PosSafeDropRowChanged(Me, New clsDtPosSafeDropRowChangeEventArgs(CType(e.Row, clsDrPosSafeDrop), e.Action))
        End Sub

        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            RaiseEvent PosSafeDropRowChanging(Me, New clsDtPosSafeDropRowChangeEventArgs(CType(e.Row, clsDrPosSafeDrop), e.Action))
        End Sub

        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            RaiseEvent PosSafeDropRowDeleted(Me, New clsDtPosSafeDropRowChangeEventArgs(CType(e.Row, clsDrPosSafeDrop), e.Action))
        End Sub

        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            RaiseEvent PosSafeDropRowDeleting(Me, New clsDtPosSafeDropRowChangeEventArgs(CType(e.Row, clsDrPosSafeDrop), e.Action))
        End Sub

    End Class

    Public Class clsDrPosSafeDrop
        Inherits DataRow

        Private ReadOnly m_dtPosSafeDrop As clsDtPosSafeDrop

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            ' The typed table is cached once, so every accessor on this row reads its column
            ' objects from the table that built it.
            Me.m_dtPosSafeDrop = CType(Me.Table, clsDtPosSafeDrop)
        End Sub

        Public Property SafeDropGuid() As System.Guid
            Get
                ' A new row's SafeDropGuid is DBNull until it is assigned, and reading it then
                ' throws InvalidCastException.
                Return CType(Me(Me.m_dtPosSafeDrop.SafeDropGuidColumn), System.Guid)
            End Get
            Set(ByVal value As System.Guid)
                Me(Me.m_dtPosSafeDrop.SafeDropGuidColumn) = value
            End Set
        End Property

        Public Property SafeDropDate() As Date
            Get
                ' For every nullable column, the getter throws InvalidCastException on DBNull.
                ' Check the matching Is...Null function before reading.
                Return CType(Me(Me.m_dtPosSafeDrop.SafeDropDateColumn), Date)
            End Get
            Set(ByVal value As Date)
                Me(Me.m_dtPosSafeDrop.SafeDropDateColumn) = value
            End Set
        End Property

        Public Function IsSafeDropDateNull() As Boolean
            Return Me.IsNull(Me.m_dtPosSafeDrop.SafeDropDateColumn)
        End Function

        Public Sub SetSafeDropDateNull()
            ' Convert.DBNull is DBNull.Value, so this makes IsSafeDropDateNull return True.
            Me(Me.m_dtPosSafeDrop.SafeDropDateColumn) = Convert.DBNull
        End Sub

        Public Property SafeDropShiftID() As Long
            Get
                Return CType(Me(Me.m_dtPosSafeDrop.SafeDropShiftIDColumn), Long)
            End Get
            Set(ByVal value As Long)
                Me(Me.m_dtPosSafeDrop.SafeDropShiftIDColumn) = value
            End Set
        End Property

        Public Function IsSafeDropShiftIDNull() As Boolean
            Return Me.IsNull(Me.m_dtPosSafeDrop.SafeDropShiftIDColumn)
        End Function

        Public Sub SetSafeDropShiftIDNull()
            Me(Me.m_dtPosSafeDrop.SafeDropShiftIDColumn) = Convert.DBNull
        End Sub

        Public Property SafeDropUser() As String
            Get
                Return CType(Me(Me.m_dtPosSafeDrop.SafeDropUserColumn), String)
            End Get
            Set(ByVal value As String)
                ' DataRow stores Nothing as DBNull, so assigning Nothing has the same effect as
                ' SetSafeDropUserNull.
                Me(Me.m_dtPosSafeDrop.SafeDropUserColumn) = value
            End Set
        End Property

        Public Function IsSafeDropUserNull() As Boolean
            Return Me.IsNull(Me.m_dtPosSafeDrop.SafeDropUserColumn)
        End Function

        Public Sub SetSafeDropUserNull()
            Me(Me.m_dtPosSafeDrop.SafeDropUserColumn) = Convert.DBNull
        End Sub

        Public Property SafeDropTerminal() As String
            Get
                Return CType(Me(Me.m_dtPosSafeDrop.SafeDropTerminalColumn), String)
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtPosSafeDrop.SafeDropTerminalColumn) = value
            End Set
        End Property

        Public Function IsSafeDropTerminalNull() As Boolean
            Return Me.IsNull(Me.m_dtPosSafeDrop.SafeDropTerminalColumn)
        End Function

        Public Sub SetSafeDropTerminalNull()
            Me(Me.m_dtPosSafeDrop.SafeDropTerminalColumn) = Convert.DBNull
        End Sub

        Public Property SafeDropAmount() As Decimal
            Get
                Return CType(Me(Me.m_dtPosSafeDrop.SafeDropAmountColumn), Decimal)
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtPosSafeDrop.SafeDropAmountColumn) = value
            End Set
        End Property

        Public Function IsSafeDropAmountNull() As Boolean
            Return Me.IsNull(Me.m_dtPosSafeDrop.SafeDropAmountColumn)
        End Function

        Public Sub SetSafeDropAmountNull()
            Me(Me.m_dtPosSafeDrop.SafeDropAmountColumn) = Convert.DBNull
        End Sub

    End Class

    ''' <summary>
    ''' Passed to the typed row events. Row and Action are set only by the constructor.
    ''' </summary>
    Public Class clsDtPosSafeDropRowChangeEventArgs
        Inherits EventArgs

        Public Sub New(ByVal row As clsDrPosSafeDrop, ByVal action As DataRowAction)
            Me.Row = row
            Me.Action = action
        End Sub

        Public ReadOnly Property Row() As clsDrPosSafeDrop
        Public ReadOnly Property Action() As DataRowAction
    End Class

End Class

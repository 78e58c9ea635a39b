' The members of the PosSpecials table's typed classes that no piece holds, in the pattern of the other clsDb* tables.
Imports System.Runtime.Serialization

Partial Public NotInheritable Class clsDbPosSpecials

    ''' <summary>
    ''' Signature shared by the typed row events, so handlers receive the row already cast to
    ''' clsDrPosSpecials together with the DataRowAction.
    ''' </summary>
    Public Delegate Sub PosSpecialsRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtPosSpecialsRowChangeEventArgs)

    Partial Public Class clsDtPosSpecials
        Public Event PosSpecialsRowChanged As PosSpecialsRowChangeEventHandler
        Public Event PosSpecialsRowDeleting As PosSpecialsRowChangeEventHandler
        Public Event PosSpecialsRowDeleted As PosSpecialsRowChangeEventHandler

        ''' <summary>
        ''' DataRowCollection.Add throws if the row already belongs to this or another table, so
        ''' only a detached row from NewPosSpecialsRow can be added.
        ''' </summary>
        Public Sub AddPosSpecialsRow(ByVal row As clsDrPosSpecials)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' NewRow goes through NewRowFromBuilder below, which is why this cast always succeeds; the
        ''' row stays detached until AddPosSpecialsRow.
        ''' </summary>
        Public Function NewPosSpecialsRow() As clsDrPosSpecials
            Return CType(Me.NewRow, clsDrPosSpecials)
        End Function

        ''' <summary>
        ''' Rows.Remove takes the row out of the collection entirely rather than marking it Deleted,
        ''' so a later adapter update sends no delete for it.
        ''' </summary>
        Public Sub RemovePosSpecialsRow(ByVal row As clsDrPosSpecials)
            Me.Rows.Remove(row)
        End Sub

        ''' <summary>
        ''' The base clone copies the schema into the instance from CreateInstance; InitVars then
        ''' points the column fields at the clone's own columns, which the typed row properties read
        ''' through.
        ''' </summary>
        Public Overrides Function Clone() As DataTable
            Dim cln As clsDtPosSpecials = CType(MyBase.Clone, clsDtPosSpecials)
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' Used by Clone and Copy so the result is this typed table rather than a plain DataTable.
        ''' </summary>
        Protected Overrides Function CreateInstance() As DataTable
            Return New clsDtPosSpecials()
        End Function

        ''' <summary>
        ''' Looks up existing columns by name instead of creating them, for a table whose schema
        ''' already exists; a name that is absent leaves its field Nothing.
        ''' </summary>
        Friend Sub InitVars()
            m_dcSpecialID = Me.Columns(FieldNameSpecialID)
            m_dcSpecialName = Me.Columns(FieldNameSpecialName)
            m_dcSpecialTotal = Me.Columns(FieldNameSpecialTotal)
            m_dcSpecialEnabled = Me.Columns(FieldNameSpecialEnabled)
        End Sub

        ''' <summary>
        ''' Creates the four columns in this order; only SpecialID refuses DBNull, which is why the
        ''' row class has Is*Null and Set*Null pairs for the other three.
        ''' </summary>
        Private Sub InitClass()
            m_dcSpecialID = New DataColumn(FieldNameSpecialID, GetType(System.Guid), Nothing, MappingType.Element)
            m_dcSpecialID.AllowDBNull = False
            Me.Columns.Add(m_dcSpecialID)
            m_dcSpecialName = New DataColumn(FieldNameSpecialName, GetType(String), Nothing, MappingType.Element)
            Me.Columns.Add(m_dcSpecialName)
            m_dcSpecialTotal = New DataColumn(FieldNameSpecialTotal, GetType(Decimal), Nothing, MappingType.Element)
            Me.Columns.Add(m_dcSpecialTotal)
            m_dcSpecialEnabled = New DataColumn(FieldNameSpecialEnabled, GetType(Boolean), Nothing, MappingType.Element)
            Me.Columns.Add(m_dcSpecialEnabled)
        End Sub

        ''' <summary>
        ''' Every row this table builds is a clsDrPosSpecials, which the casts in NewPosSpecialsRow
        ''' and the On* overrides below depend on.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New clsDrPosSpecials(builder)
        End Function

        Protected Overrides Function GetRowType() As System.Type
            Return GetType(clsDrPosSpecials)
        End Function

        ''' <summary>
        ''' The base handlers run first, then the typed event fires with the same row and action.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            RaiseEvent PosSpecialsRowChanged(Me, New clsDtPosSpecialsRowChangeEventArgs(CType(e.Row, clsDrPosSpecials), e.Action))
        End Sub

        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            RaiseEvent PosSpecialsRowChanging(Me, New clsDtPosSpecialsRowChangeEventArgs(CType(e.Row, clsDrPosSpecials), e.Action))
        End Sub

        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            RaiseEvent PosSpecialsRowDeleted(Me, New clsDtPosSpecialsRowChangeEventArgs(CType(e.Row, clsDrPosSpecials), e.Action))
        End Sub

        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            RaiseEvent PosSpecialsRowDeleting(Me, New clsDtPosSpecialsRowChangeEventArgs(CType(e.Row, clsDrPosSpecials), e.Action))
        End Sub

    End Class

    Public Class clsDrPosSpecials
        Inherits DataRow

        ''' <summary>
        ''' The owning table, cached once so each property can reach its column without casting
        ''' Table again.
        ''' </summary>
        Private ReadOnly m_dtPosSpecials As clsDtPosSpecials

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            ' The builder has already attached the row to its table, so Table is set here; the
            ' cast holds because only clsDtPosSpecials constructs these rows.
            Me.m_dtPosSpecials = CType(Me.Table, clsDtPosSpecials)
        End Sub

        Public Property SpecialID() As System.Guid
            Get
                Return CType(Me(Me.m_dtPosSpecials.SpecialIDColumn), System.Guid)
            End Get
            Set(ByVal value As System.Guid)
                Me(Me.m_dtPosSpecials.SpecialIDColumn) = value
            End Set
        End Property

        Public Property SpecialName() As String
            Get
                ' When the column holds DBNull, CType to String throws InvalidCastException, so
                ' callers check IsSpecialNameNull first; the Decimal and Boolean getters behave
                ' the same way.
                Return CType(Me(Me.m_dtPosSpecials.SpecialNameColumn), String)
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtPosSpecials.SpecialNameColumn) = value
            End Set
        End Property

        Public Function IsSpecialNameNull() As Boolean
            Return Me.IsNull(Me.m_dtPosSpecials.SpecialNameColumn)
        End Function

        ''' <summary>
        ''' Convert.DBNull is DBNull.Value, so afterwards IsSpecialNameNull returns True and the
        ''' getter throws.
        ''' </summary>
        Public Sub SetSpecialNameNull()
            Me(Me.m_dtPosSpecials.SpecialNameColumn) = Convert.DBNull
        End Sub

        Public Property SpecialTotal() As Decimal
            Get
                Return CType(Me(Me.m_dtPosSpecials.SpecialTotalColumn), Decimal)
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtPosSpecials.SpecialTotalColumn) = value
            End Set
        End Property

        Public Function IsSpecialTotalNull() As Boolean
            Return Me.IsNull(Me.m_dtPosSpecials.SpecialTotalColumn)
        End Function

        Public Sub SetSpecialTotalNull()
            Me(Me.m_dtPosSpecials.SpecialTotalColumn) = Convert.DBNull
        End Sub

        Public Property SpecialEnabled() As Boolean
            Get
                Return CType(Me(Me.m_dtPosSpecials.SpecialEnabledColumn), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtPosSpecials.SpecialEnabledColumn) = value
            End Set
        End Property

        Public Function IsSpecialEnabledNull() As Boolean
            Return Me.IsNull(Me.m_dtPosSpecials.SpecialEnabledColumn)
        End Function

        Public Sub SetSpecialEnabledNull()
            Me(Me.m_dtPosSpecials.SpecialEnabledColumn) = Convert.DBNull
        End Sub

    End Class

    ''' <summary>
    ''' Carries the typed row and the DataRowAction, copied from the underlying
    ''' DataRowChangeEventArgs.
    ''' </summary>
    Public Class clsDtPosSpecialsRowChangeEventArgs
        Inherits EventArgs

        Public Sub New(ByVal row As clsDrPosSpecials, ByVal action As DataRowAction)
            Me.Row = row
            Me.Action = action
        End Sub

        ''' <summary>
        ''' Read-only auto-properties, set once in the constructor.
        ''' </summary>
        Public ReadOnly Property Row() As clsDrPosSpecials
        Public ReadOnly Property Action() As DataRowAction
    End Class

End Class

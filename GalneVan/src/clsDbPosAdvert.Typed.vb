' The members of the PosAdvert table's typed classes that no piece holds, in the pattern of the other clsDb* tables.
Imports System.Runtime.Serialization

Partial Public NotInheritable Class clsDbPosAdvert

    ''' <summary>
    ''' Handlers built on this delegate receive the row already cast to clsDrPosAdvert and the
    ''' DataRowAction, so they need no cast of their own.
    ''' </summary>
    Public Delegate Sub PosAdvertRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtPosAdvertRowChangeEventArgs)

    Partial Public Class clsDtPosAdvert

        Public Sub RemovePosAdvertRow(ByVal row As clsDrPosAdvert)
            Me.Rows.Remove(row)
        End Sub

        ''' <summary>
        ''' DataTable calls this whenever it builds a row, for example through NewRow, so every row
        ''' in this table is a clsDrPosAdvert; the cast in the clsDrPosAdvert constructor and the
        ''' casts in the On* handlers below rely on this.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New clsDrPosAdvert(builder)
        End Function

        ''' <summary>
        ''' DataTable uses this type for the row arrays it builds, which is what lets the result of
        ''' Select be cast to clsDrPosAdvert().
        ''' </summary>
        Protected Overrides Function GetRowType() As System.Type
            Return GetType(clsDrPosAdvert)
        End Function

        ''' <summary>
        ''' The base handler runs first, so untyped RowChanged handlers see the change before the
        ''' typed PosAdvertRowChanged event is raised.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            RaiseEvent PosAdvertRowChanged(Me, New clsDtPosAdvertRowChangeEventArgs(CType(e.Row, clsDrPosAdvert), e.Action))
        End Sub

        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            RaiseEvent PosAdvertRowChanging(Me, New clsDtPosAdvertRowChangeEventArgs(CType(e.Row, clsDrPosAdvert), e.Action))
        End Sub

        ''' <summary>
        ''' The row is still passed after deletion, but reading its current values then fails
        ''' because a deleted row has no current version.
        ''' </summary>
        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            RaiseEvent PosAdvertRowDeleted(Me, New clsDtPosAdvertRowChangeEventArgs(CType(e.Row, clsDrPosAdvert), e.Action))
        End Sub

        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            RaiseEvent PosAdvertRowDeleting(Me, New clsDtPosAdvertRowChangeEventArgs(CType(e.Row, clsDrPosAdvert), e.Action))
        End Sub

    End Class

    Public Class clsDrPosAdvert
        Inherits DataRow

        ''' <summary>
        ''' This is set once in the constructor, so each property can reach the column objects of
        ''' the owning table without casting on every access.
        ''' </summary>
        Private ReadOnly m_dtPosAdvert As clsDtPosAdvert

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            ' The base constructor has already attached the row to its table, and the cast holds
            ' because NewRowFromBuilder is the only code shown that creates these rows.
            Me.m_dtPosAdvert = CType(Me.Table, clsDtPosAdvert)
        End Sub

        Public Property AdvertGuid() As System.Guid
            Get
                ' AdvertGuid has no IsNull or SetNull pair, unlike the other properties, so the
                ' code treats this column as always holding a value.
                Return CType(Me(Me.m_dtPosAdvert.AdvertGuidColumn), System.Guid)
            End Get
            Set(ByVal value As System.Guid)
                Me(Me.m_dtPosAdvert.AdvertGuidColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' For this and the other properties that have an IsNull pair, the getter casts DBNull with
        ''' CType and throws InvalidCastException, so call IsAdvertLengthNull first.
        ''' </summary>
        Public Property AdvertLength() As Date
            Get
                Return CType(Me(Me.m_dtPosAdvert.AdvertLengthColumn), Date)
            End Get
            Set(ByVal value As Date)
                Me(Me.m_dtPosAdvert.AdvertLengthColumn) = value
            End Set
        End Property

        Public Function IsAdvertLengthNull() As Boolean
            Return Me.IsNull(Me.m_dtPosAdvert.AdvertLengthColumn)
        End Function

        Public Sub SetAdvertLengthNull()
            ' Convert.DBNull is DBNull.Value; after this, IsAdvertLengthNull returns True until a
            ' value is set again.
            Me(Me.m_dtPosAdvert.AdvertLengthColumn) = Convert.DBNull
        End Sub

        Public Property AdvertFrequency() As Double
            Get
                Return CType(Me(Me.m_dtPosAdvert.AdvertFrequencyColumn), Double)
            End Get
            Set(ByVal value As Double)
                Me(Me.m_dtPosAdvert.AdvertFrequencyColumn) = value
            End Set
        End Property

        Public Function IsAdvertFrequencyNull() As Boolean
            Return Me.IsNull(Me.m_dtPosAdvert.AdvertFrequencyColumn)
        End Function

        Public Sub SetAdvertFrequencyNull()
            Me(Me.m_dtPosAdvert.AdvertFrequencyColumn) = Convert.DBNull
        End Sub

        ''' <summary>
        ''' For a null column the getter throws rather than returning 0, so a missing count and a
        ''' count of zero stay distinct.
        ''' </summary>
        Public Property AdvertDisplayCount() As Integer
            Get
                Return CType(Me(Me.m_dtPosAdvert.AdvertDisplayCountColumn), Integer)
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtPosAdvert.AdvertDisplayCountColumn) = value
            End Set
        End Property

        Public Function IsAdvertDisplayCountNull() As Boolean
            Return Me.IsNull(Me.m_dtPosAdvert.AdvertDisplayCountColumn)
        End Function

        Public Sub SetAdvertDisplayCountNull()
            Me(Me.m_dtPosAdvert.AdvertDisplayCountColumn) = Convert.DBNull
        End Sub

        Public Property AdvertFileName() As String
            Get
                Return CType(Me(Me.m_dtPosAdvert.AdvertFileNameColumn), String)
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtPosAdvert.AdvertFileNameColumn) = value
            End Set
        End Property

        Public Function IsAdvertFileNameNull() As Boolean
            Return Me.IsNull(Me.m_dtPosAdvert.AdvertFileNameColumn)
        End Function

        Public Sub SetAdvertFileNameNull()
            Me(Me.m_dtPosAdvert.AdvertFileNameColumn) = Convert.DBNull
        End Sub

        Public Property AdvertEnabled() As Boolean
            Get
                Return CType(Me(Me.m_dtPosAdvert.AdvertEnabledColumn), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtPosAdvert.AdvertEnabledColumn) = value
            End Set
        End Property

        Public Function IsAdvertEnabledNull() As Boolean
            Return Me.IsNull(Me.m_dtPosAdvert.AdvertEnabledColumn)
        End Function

        Public Sub SetAdvertEnabledNull()
            Me(Me.m_dtPosAdvert.AdvertEnabledColumn) = Convert.DBNull
        End Sub

    End Class

    Public Class clsDtPosAdvertRowChangeEventArgs
        Inherits EventArgs

        ''' <summary>
        ''' Row and Action are read-only auto properties, so these assignments in the constructor
        ''' are the only place their values are set.
        ''' </summary>
        Public Sub New(ByVal row As clsDrPosAdvert, ByVal action As DataRowAction)
            Me.Row = row
            Me.Action = action
        End Sub

        Public ReadOnly Property Row() As clsDrPosAdvert
        Public ReadOnly Property Action() As DataRowAction
    End Class

End Class

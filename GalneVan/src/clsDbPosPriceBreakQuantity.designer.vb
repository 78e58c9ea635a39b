Partial Public NotInheritable Class clsDbPosPriceBreakQuantity
    Partial Public Class clsDtPosPriceBreakQuantity
        Inherits System.Data.TypedTableBase(Of clsDrPosPriceBreakQuantity)

        Private m_dcPriceBreakQuantityID As System.Data.DataColumn
        Private m_dcPriceBreakID As System.Data.DataColumn
        Private m_dcBreakQuantity As System.Data.DataColumn
        Private m_dcPriceEachIncGst As System.Data.DataColumn
        Private m_dcActive As System.Data.DataColumn

        Public Event PosPriceBreakQuantityRowChanged As PosPriceBreakQuantityRowChangeEventHandler

        Public Event PosPriceBreakQuantityRowDeleting As PosPriceBreakQuantityRowChangeEventHandler

        Public Event PosPriceBreakQuantityRowDeleted As PosPriceBreakQuantityRowChangeEventHandler

        Public Overloads Sub AddPosPriceBreakQuantityRow(ByVal row As clsDrPosPriceBreakQuantity)
            Rows.Add(row)
        End Sub

        Public Overloads Function AddPosPriceBreakQuantityRow(ByVal PriceBreakQuantityID As System.Guid, ByVal PriceBreakID As System.Guid, ByVal BreakQuantity As Decimal, ByVal PriceEachIncGst As Decimal, ByVal Active As Boolean) As clsDrPosPriceBreakQuantity
            Dim rowPosPriceBreakQuantity As clsDrPosPriceBreakQuantity = CType(NewRow, clsDrPosPriceBreakQuantity)
            Dim columnValuesArray() As Object = New Object() {PriceBreakQuantityID, PriceBreakID, BreakQuantity, PriceEachIncGst, Active}
            rowPosPriceBreakQuantity.ItemArray = columnValuesArray
            Rows.Add(rowPosPriceBreakQuantity)
            Return rowPosPriceBreakQuantity
        End Function

        Public Overrides Function Clone() As System.Data.DataTable
            Dim cln As clsDtPosPriceBreakQuantity = CType(MyBase.Clone, clsDtPosPriceBreakQuantity)
            cln.InitVars()
            Return cln
        End Function

        Protected Overrides Function CreateInstance() As System.Data.DataTable
            Return New clsDtPosPriceBreakQuantity()
        End Function

        Friend Sub InitVars()
            m_dcPriceBreakQuantityID = Columns(FieldNamePriceBreakQuantityID)
            m_dcPriceBreakID = Columns(FieldNamePriceBreakID)
            m_dcBreakQuantity = Columns(FieldNameBreakQuantity)
            m_dcPriceEachIncGst = Columns(FieldNamePriceEachIncGst)
            m_dcActive = Columns(FieldNameActive)
        End Sub

        Private Sub InitClass()
            m_dcPriceBreakQuantityID = New System.Data.DataColumn(FieldNamePriceBreakQuantityID, GetType(System.Guid), Nothing, System.Data.MappingType.Element)
            m_dcPriceBreakQuantityID.AllowDBNull = False
            Columns.Add(m_dcPriceBreakQuantityID)
            m_dcPriceBreakID = New System.Data.DataColumn(FieldNamePriceBreakID, GetType(System.Guid), Nothing, System.Data.MappingType.Element)
            m_dcPriceBreakID.AllowDBNull = False
            Columns.Add(m_dcPriceBreakID)
            m_dcBreakQuantity = New System.Data.DataColumn(FieldNameBreakQuantity, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcBreakQuantity.AllowDBNull = False
            Columns.Add(m_dcBreakQuantity)
            m_dcPriceEachIncGst = New System.Data.DataColumn(FieldNamePriceEachIncGst, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcPriceEachIncGst.AllowDBNull = False
            Columns.Add(m_dcPriceEachIncGst)
            m_dcActive = New System.Data.DataColumn(FieldNameActive, GetType(Boolean), Nothing, System.Data.MappingType.Element)
            m_dcActive.AllowDBNull = False
            Columns.Add(m_dcActive)
        End Sub

        Public Function NewPosPriceBreakQuantityRow() As clsDrPosPriceBreakQuantity
            Return CType(NewRow, clsDrPosPriceBreakQuantity)
        End Function

        Protected Overrides Function NewRowFromBuilder(ByVal builder As System.Data.DataRowBuilder) As System.Data.DataRow
            Return New clsDrPosPriceBreakQuantity(builder)
        End Function

        Protected Overrides Function GetRowType() As System.Type
            Return GetType(clsDrPosPriceBreakQuantity)
        End Function

        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.PosPriceBreakQuantityRowChangedEvent) Is Nothing) Then
                RaiseEvent PosPriceBreakQuantityRowChanged(Me, New clsDtPosPriceBreakQuantityRowChangeEventArgs(CType(e.Row, clsDrPosPriceBreakQuantity), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.PosPriceBreakQuantityRowChangingEvent) Is Nothing) Then
                RaiseEvent PosPriceBreakQuantityRowChanging(Me, New clsDtPosPriceBreakQuantityRowChangeEventArgs(CType(e.Row, clsDrPosPriceBreakQuantity), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.PosPriceBreakQuantityRowDeletedEvent) Is Nothing) Then
                RaiseEvent PosPriceBreakQuantityRowDeleted(Me, New clsDtPosPriceBreakQuantityRowChangeEventArgs(CType(e.Row, clsDrPosPriceBreakQuantity), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.PosPriceBreakQuantityRowDeletingEvent) Is Nothing) Then
                RaiseEvent PosPriceBreakQuantityRowDeleting(Me, New clsDtPosPriceBreakQuantityRowChangeEventArgs(CType(e.Row, clsDrPosPriceBreakQuantity), e.Action))
            End If
        End Sub

        Public Sub RemovePosPriceBreakQuantityRow(ByVal row As clsDrPosPriceBreakQuantity)
            Rows.Remove(row)
        End Sub

        Public Delegate Sub PosPriceBreakQuantityRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtPosPriceBreakQuantityRowChangeEventArgs)
    End Class

    Public Class clsDrPosPriceBreakQuantity
        Inherits System.Data.DataRow

        Private m_dtPosPriceBreakQuantity As clsDtPosPriceBreakQuantity

        Friend Sub New(ByVal rb As System.Data.DataRowBuilder)
            MyBase.New(rb)
            m_dtPosPriceBreakQuantity = CType(Me.Table, clsDtPosPriceBreakQuantity)
        End Sub

        Public Property PriceBreakQuantityID As System.Guid
            Get
                Dim value As Object = Me(m_dtPosPriceBreakQuantity.PriceBreakQuantityIDColumn)
                If (value Is Nothing) Then
                    Return New System.Guid
                Else
                    Return CType(value, System.Guid)
                End If
            End Get
            Set(ByVal value As System.Guid)
                Me(m_dtPosPriceBreakQuantity.PriceBreakQuantityIDColumn) = value
            End Set
        End Property

        Public Property PriceBreakID As System.Guid
            Get
                Dim value As Object = Me(m_dtPosPriceBreakQuantity.PriceBreakIDColumn)
                If (value Is Nothing) Then
                    Return New System.Guid
                Else
                    Return CType(value, System.Guid)
                End If
            End Get
            Set(ByVal value As System.Guid)
                Me(m_dtPosPriceBreakQuantity.PriceBreakIDColumn) = value
            End Set
        End Property

        Public Property BreakQuantity As Decimal
            Get
                Return CType(Me(m_dtPosPriceBreakQuantity.BreakQuantityColumn),Decimal)
            End Get
            Set(ByVal value As Decimal)
                Me(m_dtPosPriceBreakQuantity.BreakQuantityColumn) = value
            End Set
        End Property

        Public Property PriceEachIncGst As Decimal
            Get
                Return CType(Me(m_dtPosPriceBreakQuantity.PriceEachIncGstColumn),Decimal)
            End Get
            Set(ByVal value As Decimal)
                Me(m_dtPosPriceBreakQuantity.PriceEachIncGstColumn) = value
            End Set
        End Property

        Public Property Active As Boolean
            Get
                Return CType(Me(m_dtPosPriceBreakQuantity.ActiveColumn),Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me(m_dtPosPriceBreakQuantity.ActiveColumn) = value
            End Set
        End Property
    End Class

    Public Class clsDtPosPriceBreakQuantityRowChangeEventArgs
        Inherits System.EventArgs

        Private eventRow As clsDrPosPriceBreakQuantity

        Private eventAction As System.Data.DataRowAction

        Public Sub New(ByVal row As clsDrPosPriceBreakQuantity, ByVal action As System.Data.DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As clsDrPosPriceBreakQuantity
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

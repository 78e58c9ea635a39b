' Defines the POS kit table and row classes of a typed DataSet, plus the event-argument type that
' carries a kit row and its DataRowAction. The table's InitClass builds fifteen typed columns.
' Every row the table creates passes through NewRowFromBuilder, so each row is a clsDrPOSKit. Each
' row caches its owning table in its constructor and reads and writes every value through that
' table's column properties. The table's row-event overrides run the base DataTable handling
' first, then raise typed events that wrap the same row and action in
' clsDtPOSKitRowChangeEventArgs.
Imports GalneVan.clsTableEnums

Partial Public NotInheritable Class clsDbPOSKit

#Region "clsDtPOSKit"

    Partial Public Class clsDtPOSKit
        Inherits TypedTableBase(Of clsDrPOSKit)

        ''' <summary>
        ''' Columns are added in a fixed sequence, so ordinals follow it: POSKitID is ordinal 0 and
        ''' PosKitSortOrder is ordinal 14. POSKitID is the only column with AllowDBNull False, so
        ''' the table rejects adding or ending an edit on a row whose ID is still DBNull. All the
        ''' other columns accept DBNull, which is why each of them gets an Is...Null and Set...Null
        ''' pair on the row class.
        ''' </summary>
        Private Sub InitClass()
            ' MappingType.Element makes the column serialize as a child element, not an attribute,
            ' when the table is written to or read from XML.
            m_dcPOSKitID = New DataColumn(FieldNamePOSKitID, GetType(System.Guid), Nothing, MappingType.Element)
            m_dcPOSKitID.AllowDBNull = False
            Columns.Add(m_dcPOSKitID)
            m_dcProductCode = New DataColumn(FieldNameProductCode, GetType(System.String), Nothing, MappingType.Element)
            m_dcProductCode.AllowDBNull = True
            Columns.Add(m_dcProductCode)
            m_dcPOSKitDescription = New DataColumn(FieldNamePOSKitDescription, GetType(System.String), Nothing, MappingType.Element)
            m_dcPOSKitDescription.AllowDBNull = True
            Columns.Add(m_dcPOSKitDescription)
            m_dcPOSKitAltDescription = New DataColumn(FieldNamePOSKitAltDescription, GetType(System.String), Nothing, MappingType.Element)
            m_dcPOSKitAltDescription.AllowDBNull = True
            Columns.Add(m_dcPOSKitAltDescription)
            m_dcPOSKitStartDate = New DataColumn(FieldNamePOSKitStartDate, GetType(System.DateTime), Nothing, MappingType.Element)
            m_dcPOSKitStartDate.AllowDBNull = True
            Columns.Add(m_dcPOSKitStartDate)
            m_dcPOSKitEndDate = New DataColumn(FieldNamePOSKitEndDate, GetType(System.DateTime), Nothing, MappingType.Element)
            m_dcPOSKitEndDate.AllowDBNull = True
            Columns.Add(m_dcPOSKitEndDate)
            m_dcPOSKitDateDependent = New DataColumn(FieldNamePOSKitDateDependent, GetType(System.Boolean), Nothing, MappingType.Element)
            m_dcPOSKitDateDependent.AllowDBNull = True
            Columns.Add(m_dcPOSKitDateDependent)
            ' Cost is a Decimal column, so amounts keep exact base-10 values; for example, 0.1
            ' plus 0.2 stays exactly 0.3 rather than picking up binary floating-point error.
            m_dcPOSKitCost = New DataColumn(FieldNamePOSKitCost, GetType(System.Decimal), Nothing, MappingType.Element)
            m_dcPOSKitCost.AllowDBNull = True
            Columns.Add(m_dcPOSKitCost)
            m_dcPOSKitAllowInterchange = New DataColumn(FieldNamePOSKitAllowInterchange, GetType(System.Boolean), Nothing, MappingType.Element)
            m_dcPOSKitAllowInterchange.AllowDBNull = True
            Columns.Add(m_dcPOSKitAllowInterchange)
            m_dcPOSKitIsActive = New DataColumn(FieldNamePOSKitIsActive, GetType(System.Boolean), Nothing, MappingType.Element)
            m_dcPOSKitIsActive.AllowDBNull = True
            Columns.Add(m_dcPOSKitIsActive)
            m_dcPOSKitCreated = New DataColumn(FieldNamePOSKitCreated, GetType(System.DateTime), Nothing, MappingType.Element)
            m_dcPOSKitCreated.AllowDBNull = True
            Columns.Add(m_dcPOSKitCreated)
            m_dcPOSKitModified = New DataColumn(FieldNamePOSKitModified, GetType(System.DateTime), Nothing, MappingType.Element)
            m_dcPOSKitModified.AllowDBNull = True
            Columns.Add(m_dcPOSKitModified)
            ' Fore and back colours are plain String columns; this table applies no format or
            ' parsing to them.
            m_dcPosKitForeColor = New DataColumn(FieldNamePosKitForeColor, GetType(System.String), Nothing, MappingType.Element)
            m_dcPosKitForeColor.AllowDBNull = True
            Columns.Add(m_dcPosKitForeColor)
            m_dcPosKitBackColor = New DataColumn(FieldNamePosKitBackColor, GetType(System.String), Nothing, MappingType.Element)
            m_dcPosKitBackColor.AllowDBNull = True
            Columns.Add(m_dcPosKitBackColor)
            m_dcPosKitSortOrder = New DataColumn(FieldNamePosKitSortOrder, GetType(System.Int32), Nothing, MappingType.Element)
            m_dcPosKitSortOrder.AllowDBNull = True
            Columns.Add(m_dcPosKitSortOrder)
        End Sub
        ''' <summary>
        ''' NewRow on the base table calls NewRowFromBuilder below, which is why this cast always
        ''' succeeds. The new row is detached and holds column defaults until it is passed to
        ''' Rows.Add.
        ''' </summary>
        Public Function NewPOSKitRow() As clsDrPOSKit
            Return CType(NewRow(), clsDrPOSKit)
        End Function
        ''' <summary>
        ''' The base DataTable calls this whenever it materializes a row, for example on NewRow or
        ''' while loading data. That makes every row of this table a clsDrPOSKit, and the casts in
        ''' the event overrides depend on it.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New clsDrPOSKit(builder)
        End Function
        ''' <summary>
        ''' Tells the base table which row class it holds; it must match the type built in
        ''' NewRowFromBuilder.
        ''' </summary>
        Protected Overrides Function GetRowType() As System.Type
            Return GetType(clsDrPOSKit)
        End Function
        ''' <summary>
        ''' The base call comes first, so untyped RowChanged subscribers hear of the change before
        ''' POSKitRowChanged handlers. RaiseEvent does nothing when no typed handler is attached.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            RaiseEvent POSKitRowChanged(Me, New clsDtPOSKitRowChangeEventArgs(CType(e.Row, clsDrPOSKit), e.Action))
        End Sub
        ''' <summary>
        ''' Pre-change notification, ordered the same way as OnRowChanged: base handlers first, then
        ''' the typed event. e.Action tells handlers whether the row is being added, changed or
        ''' otherwise altered.
        ''' </summary>
        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            RaiseEvent POSKitRowChanging(Me, New clsDtPOSKitRowChangeEventArgs(CType(e.Row, clsDrPOSKit), e.Action))
        End Sub
        ''' <summary>
        ''' After Delete, the row's current version no longer exists. Reading the typed properties
        ''' in a POSKitRowDeleted handler therefore throws DeletedRowInaccessibleException; handlers
        ''' must read values with DataRowVersion.Original instead.
        ''' </summary>
        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            RaiseEvent POSKitRowDeleted(Me, New clsDtPOSKitRowChangeEventArgs(CType(e.Row, clsDrPOSKit), e.Action))
        End Sub
        ''' <summary>
        ''' Raised before the deletion takes effect, so handlers here can still read the row's
        ''' current values through the typed properties.
        ''' </summary>
        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            RaiseEvent POSKitRowDeleting(Me, New clsDtPOSKitRowChangeEventArgs(CType(e.Row, clsDrPOSKit), e.Action))
        End Sub
        ''' <summary>
        ''' Rows.Remove takes the row out of the collection completely instead of marking it
        ''' Deleted. No pending delete is left for a data adapter to send; call Delete on the row
        ''' when the deletion must be persisted.
        ''' </summary>
        Public Sub RemovePOSKitRow(ByVal row As clsDrPOSKit)
            Rows.Remove(row)
        End Sub
        ''' <summary>
        ''' Handler signature shared by the four typed row events raised in the overrides above.
        ''' </summary>
        Public Delegate Sub POSKitRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtPOSKitRowChangeEventArgs)
    End Class

#End Region

#Region "clsDrPOSKit"

    Public Class clsDrPOSKit
        Inherits DataRow

        ''' <summary>
        ''' Set once in the constructor, so each accessor finds its column through the owning table
        ''' without casting Me.Table again.
        ''' </summary>
        Private m_dtPOSKit As clsDtPOSKit

        ''' <summary>
        ''' The builder attaches the row to its table before Me.Table is read, so the cast yields
        ''' the clsDtPOSKit that created it.
        ''' </summary>
        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            m_dtPOSKit = CType(Me.Table, clsDtPOSKit)
        End Sub

        Public Property POSKitID() As Guid
            Get
                ' Returns an empty Guid only when Item yields Nothing; otherwise the stored value
                ' is cast to Guid. There is no Is/Set null pair here because the column does not
                ' allow DBNull.
                Dim rVal As Object = Me.Item(m_dtPOSKit.POSKitIDColumn)
                If (rVal Is Nothing) Then Return New Guid Else Return CType(rVal, Guid)
            End Get
            Set(ByVal Value As Guid)
                Me.Item(m_dtPOSKit.POSKitIDColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' Strings, dates, flags, cost and sort order all follow one pattern: the getter casts Item
        ''' for the column, and any InvalidCastException is rethrown as StrongTypingException with
        ''' the original kept as the inner exception. Callers should test IsProductCodeNull before
        ''' reading.
        ''' </summary>
        Public Property ProductCode() As String
            Get
                Try
                    Return CType(Me.Item(m_dtPOSKit.ProductCodeColumn),String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductCode' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me.Item(m_dtPOSKit.ProductCodeColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' IsNull checks the column by its DataColumn object and reports True when the stored value
        ''' is DBNull.
        ''' </summary>
        Public Function IsProductCodeNull() As Boolean
            Return Me.IsNull(m_dtPOSKit.ProductCodeColumn)
        End Function

        ''' <summary>
        ''' Writes DBNull.Value, which the column accepts because it allows DBNull. On an attached
        ''' row this raises the same change events as any other assignment.
        ''' </summary>
        Public Sub SetProductCodeNull()
            Me.Item(m_dtPOSKit.ProductCodeColumn) = System.Convert.DBNull
        End Sub

        Public Property POSKitDescription() As String
            Get
                Try
                    Return CType(Me.Item(m_dtPOSKit.POSKitDescriptionColumn),String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'POSKitDescription' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me.Item(m_dtPOSKit.POSKitDescriptionColumn) = Value
            End Set
        End Property

        Public Function IsPOSKitDescriptionNull() As Boolean
            Return Me.IsNull(m_dtPOSKit.POSKitDescriptionColumn)
        End Function

        Public Sub SetPOSKitDescriptionNull()
            Me.Item(m_dtPOSKit.POSKitDescriptionColumn) = System.Convert.DBNull
        End Sub

        Public Property POSKitAltDescription() As String
            Get
                Try
                    Return CType(Me.Item(m_dtPOSKit.POSKitAltDescriptionColumn),String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'POSKitAltDescription' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me.Item(m_dtPOSKit.POSKitAltDescriptionColumn) = Value
            End Set
        End Property

        Public Function IsPOSKitAltDescriptionNull() As Boolean
            Return Me.IsNull(m_dtPOSKit.POSKitAltDescriptionColumn)
        End Function

        Public Sub SetPOSKitAltDescriptionNull()
            Me.Item(m_dtPOSKit.POSKitAltDescriptionColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Start and end dates are independent columns; setting one never adjusts or checks the
        ''' other.
        ''' </summary>
        Public Property POSKitStartDate() As Date
            Get
                Try
                    Return CType(Me.Item(m_dtPOSKit.POSKitStartDateColumn),Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'POSKitStartDate' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Date)
                Me.Item(m_dtPOSKit.POSKitStartDateColumn) = Value
            End Set
        End Property

        Public Function IsPOSKitStartDateNull() As Boolean
            Return Me.IsNull(m_dtPOSKit.POSKitStartDateColumn)
        End Function

        Public Sub SetPOSKitStartDateNull()
            Me.Item(m_dtPOSKit.POSKitStartDateColumn) = System.Convert.DBNull
        End Sub

        Public Property POSKitEndDate() As Date
            Get
                Try
                    Return CType(Me.Item(m_dtPOSKit.POSKitEndDateColumn),Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'POSKitEndDate' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Date)
                Me.Item(m_dtPOSKit.POSKitEndDateColumn) = Value
            End Set
        End Property

        Public Function IsPOSKitEndDateNull() As Boolean
            Return Me.IsNull(m_dtPOSKit.POSKitEndDateColumn)
        End Function

        Public Sub SetPOSKitEndDateNull()
            Me.Item(m_dtPOSKit.POSKitEndDateColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Like the other flags, a DBNull value does not read as False; it makes the getter throw,
        ''' so check IsPOSKitDateDependentNull first.
        ''' </summary>
        Public Property POSKitDateDependent() As Boolean
            Get
                Try
                    Return CType(Me.Item(m_dtPOSKit.POSKitDateDependentColumn),Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'POSKitDateDependent' in table 'dtDataTable' is DBNull." _
                            , e)
                End Try
            End Get
            Set(ByVal Value As Boolean)
                Me.Item(m_dtPOSKit.POSKitDateDependentColumn) = Value
            End Set
        End Property

        Public Function IsPOSKitDateDependentNull() As Boolean
            Return Me.IsNull(m_dtPOSKit.POSKitDateDependentColumn)
        End Function

        Public Sub SetPOSKitDateDependentNull()
            Me.Item(m_dtPOSKit.POSKitDateDependentColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Reading a DBNull cost throws rather than returning zero. A caller that wants zero must
        ''' test IsPOSKitCostNull and supply it.
        ''' </summary>
        Public Property POSKitCost() As Decimal
            Get
                Try
                    Return CType(Me.Item(m_dtPOSKit.POSKitCostColumn),Decimal)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'POSKitCost' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Decimal)
                Me.Item(m_dtPOSKit.POSKitCostColumn) = Value
            End Set
        End Property

        Public Function IsPOSKitCostNull() As Boolean
            Return Me.IsNull(m_dtPOSKit.POSKitCostColumn)
        End Function

        Public Sub SetPOSKitCostNull()
            Me.Item(m_dtPOSKit.POSKitCostColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' For Boolean columns, the cast fails on DBNull and surfaces as the StrongTypingException
        ''' below.
        ''' </summary>
        Public Property POSKitAllowInterchange() As Boolean
            Get
                Try
                    Return CType(Me.Item(m_dtPOSKit.POSKitAllowInterchangeColumn),Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'POSKitAllowInterchange' in table 'dtDataTable' is DBNu" & _
                            "ll.", e)
                End Try
            End Get
            Set(ByVal Value As Boolean)
                Me.Item(m_dtPOSKit.POSKitAllowInterchangeColumn) = Value
            End Set
        End Property

        Public Function IsPOSKitAllowInterchangeNull() As Boolean
            Return Me.IsNull(m_dtPOSKit.POSKitAllowInterchangeColumn)
        End Function

        Public Sub SetPOSKitAllowInterchangeNull()
            Me.Item(m_dtPOSKit.POSKitAllowInterchangeColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' The active flag has three states in storage: True, False or DBNull. Only the first two
        ''' can be read through this property.
        ''' </summary>
        Public Property POSKitIsActive() As Boolean
            Get
                Try
                    Return CType(Me.Item(m_dtPOSKit.POSKitIsActiveColumn),Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'POSKitIsActive' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Boolean)
                Me.Item(m_dtPOSKit.POSKitIsActiveColumn) = Value
            End Set
        End Property

        Public Function IsPOSKitIsActiveNull() As Boolean
            Return Me.IsNull(m_dtPOSKit.POSKitIsActiveColumn)
        End Function

        Public Sub SetPOSKitIsActiveNull()
            Me.Item(m_dtPOSKit.POSKitIsActiveColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' The created and modified stamps store exactly the Date that is assigned; nothing in this
        ''' class fills them in automatically.
        ''' </summary>
        Public Property POSKitCreated() As Date
            Get
                Try
                    Return CType(Me.Item(m_dtPOSKit.POSKitCreatedColumn),Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'POSKitCreated' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Date)
                Me.Item(m_dtPOSKit.POSKitCreatedColumn) = Value
            End Set
        End Property

        Public Function IsPOSKitCreatedNull() As Boolean
            Return Me.IsNull(m_dtPOSKit.POSKitCreatedColumn)
        End Function

        Public Sub SetPOSKitCreatedNull()
            Me.Item(m_dtPOSKit.POSKitCreatedColumn) = System.Convert.DBNull
        End Sub

        Public Property POSKitModified() As Date
            Get
                Try
                    Return CType(Me.Item(m_dtPOSKit.POSKitModifiedColumn),Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'POSKitModified' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Date)
                Me.Item(m_dtPOSKit.POSKitModifiedColumn) = Value
            End Set
        End Property

        Public Function IsPOSKitModifiedNull() As Boolean
            Return Me.IsNull(m_dtPOSKit.POSKitModifiedColumn)
        End Function

        Public Sub SetPOSKitModifiedNull()
            Me.Item(m_dtPOSKit.POSKitModifiedColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Colour strings are stored and returned unchanged, with no validation of their contents.
        ''' </summary>
        Public Property PosKitForeColor() As String
            Get
                Try
                    Return CType(Me.Item(m_dtPOSKit.PosKitForeColorColumn),String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'PosKitForeColor' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me.Item(m_dtPOSKit.PosKitForeColorColumn) = Value
            End Set
        End Property

        Public Function IsPosKitForeColorNull() As Boolean
            Return Me.IsNull(m_dtPOSKit.PosKitForeColorColumn)
        End Function

        Public Sub SetPosKitForeColorNull()
            Me.Item(m_dtPOSKit.PosKitForeColorColumn) = System.Convert.DBNull
        End Sub

        Public Property PosKitBackColor() As String
            Get
                Try
                    Return CType(Me.Item(m_dtPOSKit.PosKitBackColorColumn),String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'PosKitBackColor' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As String)
                Me.Item(m_dtPOSKit.PosKitBackColorColumn) = Value
            End Set
        End Property

        Public Function IsPosKitBackColorNull() As Boolean
            Return Me.IsNull(m_dtPOSKit.PosKitBackColorColumn)
        End Function

        Public Sub SetPosKitBackColorNull()
            Me.Item(m_dtPOSKit.PosKitBackColorColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' A DBNull sort order throws on read instead of sorting as zero, so ordering code must
        ''' check IsPosKitSortOrderNull.
        ''' </summary>
        Public Property PosKitSortOrder() As Integer
            Get
                Try
                    Return CType(Me.Item(m_dtPOSKit.PosKitSortOrderColumn),Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'PosKitSortOrder' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal Value As Integer)
                Me.Item(m_dtPOSKit.PosKitSortOrderColumn) = Value
            End Set
        End Property

        Public Function IsPosKitSortOrderNull() As Boolean
            Return Me.IsNull(m_dtPOSKit.PosKitSortOrderColumn)
        End Function

        ''' <summary>
        ''' Clearing the sort order stores DBNull, which the table allows because the column was
        ''' created with AllowDBNull True.
        ''' </summary>
        Public Sub SetPosKitSortOrderNull()
            Me.Item(m_dtPOSKit.PosKitSortOrderColumn) = System.Convert.DBNull
        End Sub
    End Class

#End Region

#Region "clsDtPOSKitRowChangeEventArgs"

    ''' <summary>
    ''' Carries the typed row and the DataRowAction from each table event to handlers of the typed
    ''' POSKit row events.
    ''' </summary>
    Public Class clsDtPOSKitRowChangeEventArgs
        Inherits EventArgs
        Private eventRow As clsDrPOSKit
        Private eventAction As DataRowAction

        ''' <summary>
        ''' Stores the references as given; the args object exposes them read-only and has no
        ''' setters.
        ''' </summary>
        Public Sub New(ByVal row As clsDrPOSKit, ByVal action As DataRowAction)
            MyBase.New()
            eventRow = row
            eventAction = action
        End Sub

        ''' <summary>
        ''' The same row instance the table event concerns; for a deleted row, its current values
        ''' cannot be read.
        ''' </summary>
        Public ReadOnly Property Row() As clsDrPOSKit
            Get
                Return eventRow
            End Get
        End Property

        ''' <summary>
        ''' The base DataRowAction passed through unchanged, for example Add when Rows.Add inserts
        ''' the row, or Change after a column assignment.
        ''' </summary>
        Public ReadOnly Property Action() As DataRowAction
            Get
                Return eventAction
            End Get
        End Property
    End Class

#End Region

End Class

' A strongly typed DataTable and DataRow pair for kit-item exclusion records, plus an event-args
' type that carries a typed row. The table builds six columns in a fixed order and holds a
' reference to each column, and every row reads and writes its values through those references on
' its owning table. Rows are created as clsDrPOSKitItemExclude through NewRowFromBuilder, so each
' row in the table can be cast to the typed row. The base row events are re-raised as typed events
' that carry the same row and action.
Option Explicit On
Option Strict On

Partial Public NotInheritable Class clsDbPOSKitItemExclude

    Partial Public Class clsDtPOSKitItemExclude
        Inherits TypedTableBase(Of clsDrPOSKitItemExclude)

        ''' <summary>
        ''' Casts the row at a zero-based position to the typed row; an index past Rows.Count - 1
        ''' throws from the underlying collection.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As clsDrPOSKitItemExclude
            Get
                Return CType(Rows(index), clsDrPOSKitItemExclude)
            End Get
        End Property

        Public Overloads Sub AddPOSKitItemExcludeRow(ByVal row As clsDrPOSKitItemExclude)
            Rows.Add(row)
        End Sub

        ''' <summary>
        ''' The array order must match the column order that InitClass adds (ID, kit item ID,
        ''' product code, active flag, created, modified), because ItemArray assigns by position;
        ''' reordering columns without reordering this array puts values in the wrong fields or
        ''' fails the type conversion.
        ''' </summary>
        Public Overloads Function AddPOSKitItemExcludeRow(ByVal POSKitItemExcludeID As System.Guid, ByVal POSKitItemID As System.Guid, ByVal ProductCode As String, ByVal POSKitItemExcludeIsActive As Boolean, ByVal POSKitItemExcludeCreated As Date, ByVal POSKitItemExcludeModified As Date) As clsDrPOSKitItemExclude
            Dim rowclsDrPOSKitItemExclude As clsDrPOSKitItemExclude = CType(NewRow, clsDrPOSKitItemExclude)
            Dim columnValuesArray() As Object = New Object() {POSKitItemExcludeID, POSKitItemID, ProductCode, POSKitItemExcludeIsActive, POSKitItemExcludeCreated, POSKitItemExcludeModified}
            rowclsDrPOSKitItemExclude.ItemArray = columnValuesArray
            Rows.Add(rowclsDrPOSKitItemExclude)
            Return rowclsDrPOSKitItemExclude
        End Function

        ''' <summary>
        ''' The base Clone copies the schema into new DataColumn objects, so InitVars re-points the
        ''' clone's column fields at its own columns; without it the clone's rows would index with
        ''' columns that belong to the source table.
        ''' </summary>
        Public Overrides Function Clone() As DataTable
            Dim cln As clsDtPOSKitItemExclude = CType(MyBase.Clone, clsDtPOSKitItemExclude)
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' Lets base-class copy operations such as Clone produce this typed table instead of a
        ''' plain DataTable.
        ''' </summary>
        Protected Overrides Function CreateInstance() As DataTable
            Return New clsDtPOSKitItemExclude()
        End Function

        ''' <summary>
        ''' Looks each column up by name, so it only finds columns whose names match the FieldName
        ''' values used in InitClass; a missing name leaves the field as Nothing and later row
        ''' access fails.
        ''' </summary>
        Friend Sub InitVars()
            m_dcPOSKitItemExcludeID = Columns(FieldNamePOSKitItemExcludeID)
            m_dcPOSKitItemID = Columns(FieldNamePOSKitItemID)
            m_dcProductCode = Columns(FieldNameProductCode)
            m_dcPOSKitItemExcludeIsActive = Columns(FieldNamePOSKitItemExcludeIsActive)
            m_dcPOSKitItemExcludeCreated = Columns(FieldNamePOSKitItemExcludeCreated)
            m_dcPOSKitItemExcludeModified = Columns(FieldNamePOSKitItemExcludeModified)
        End Sub

        ''' <summary>
        ''' Only the ID column has AllowDBNull set to False, so Rows.Add rejects a row whose ID is
        ''' still DBNull, while the other five columns accept DBNull and are guarded by the row's
        ''' IsNull and SetNull helpers.
        ''' </summary>
        Private Sub InitClass()
            m_dcPOSKitItemExcludeID = New DataColumn(FieldNamePOSKitItemExcludeID, GetType(System.Guid), Nothing, System.Data.MappingType.Element)
            m_dcPOSKitItemExcludeID.AllowDBNull = False
            Columns.Add(m_dcPOSKitItemExcludeID)
            m_dcPOSKitItemID = New DataColumn(FieldNamePOSKitItemID, GetType(System.Guid), Nothing, System.Data.MappingType.Element)
            m_dcPOSKitItemID.AllowDBNull = True
            Columns.Add(m_dcPOSKitItemID)
            m_dcProductCode = New DataColumn(FieldNameProductCode, GetType(String), Nothing, System.Data.MappingType.Element)
            m_dcProductCode.AllowDBNull = True
            Columns.Add(m_dcProductCode)
            m_dcPOSKitItemExcludeIsActive = New DataColumn(FieldNamePOSKitItemExcludeIsActive, GetType(Boolean), Nothing, System.Data.MappingType.Element)
            m_dcPOSKitItemExcludeIsActive.AllowDBNull = True
            Columns.Add(m_dcPOSKitItemExcludeIsActive)
            m_dcPOSKitItemExcludeCreated = New DataColumn(FieldNamePOSKitItemExcludeCreated, GetType(Date), Nothing, System.Data.MappingType.Element)
            m_dcPOSKitItemExcludeCreated.AllowDBNull = True
            Columns.Add(m_dcPOSKitItemExcludeCreated)
            m_dcPOSKitItemExcludeModified = New DataColumn(FieldNamePOSKitItemExcludeModified, GetType(Date), Nothing, System.Data.MappingType.Element)
            m_dcPOSKitItemExcludeModified.AllowDBNull = True
            Columns.Add(m_dcPOSKitItemExcludeModified)
        End Sub

        ''' <summary>
        ''' The returned row is detached, so its values are not kept until the row is passed to
        ''' AddPOSKitItemExcludeRow.
        ''' </summary>
        Public Function NewPOSKitItemExcludeRow() As clsDrPOSKitItemExclude
            Return CType(NewRow, clsDrPOSKitItemExclude)
        End Function

        ''' <summary>
        ''' Every row the table creates comes through here, which is what makes the casts in the
        ''' indexer and the event overrides succeed.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New clsDrPOSKitItemExclude(builder)
        End Function

        Protected Overrides Function GetRowType() As System.Type
            Return GetType(clsDrPOSKitItemExclude)
        End Function

        ''' <summary>
        ''' The base handler runs first, so the untyped RowChanged event fires before the typed one;
        ''' the Nothing check skips building event args when no typed handler is attached.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (POSKitItemExcludeRowChangedEvent) Is Nothing) Then
                RaiseEvent POSKitItemExcludeRowChanged(Me, New clsDtPOSKitItemExcludeRowChangeEventArgs(CType(e.Row, clsDrPOSKitItemExclude), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (POSKitItemExcludeRowChangingEvent) Is Nothing) Then
                RaiseEvent POSKitItemExcludeRowChanging(Me, New clsDtPOSKitItemExcludeRowChangeEventArgs(CType(e.Row, clsDrPOSKitItemExclude), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (POSKitItemExcludeRowDeletedEvent) Is Nothing) Then
                RaiseEvent POSKitItemExcludeRowDeleted(Me, New clsDtPOSKitItemExcludeRowChangeEventArgs(CType(e.Row, clsDrPOSKitItemExclude), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (POSKitItemExcludeRowDeletingEvent) Is Nothing) Then
                RaiseEvent POSKitItemExcludeRowDeleting(Me, New clsDtPOSKitItemExcludeRowChangeEventArgs(CType(e.Row, clsDrPOSKitItemExclude), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' DataRowCollection.Remove deletes the row and accepts the change at once, so the row is
        ''' dropped without a Deleted state that an update pass could see; to keep a pending
        ''' deletion, call Delete on the row instead.
        ''' </summary>
        Public Sub RemovePOSKitItemExcludeRow(ByVal row As clsDrPOSKitItemExclude)
            Rows.Remove(row)
        End Sub

        ''' <summary>
        ''' Signature shared by the four typed row events raised in the overrides above.
        ''' </summary>
        Public Delegate Sub POSKitItemExcludeRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtPOSKitItemExcludeRowChangeEventArgs)

    End Class

    ''' <summary>
    ''' Typed row whose properties each index the row by the matching column reference held on its
    ''' owning table.
    ''' </summary>
    Public Class clsDrPOSKitItemExclude
        Inherits DataRow

        Private m_dtPOSKitItemExclude As clsDtPOSKitItemExclude

        ''' <summary>
        ''' Caches the owning table cast to the typed table so every property can reach its column
        ''' field; this relies on the builder having already attached the row to its table.
        ''' </summary>
        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            m_dtPOSKitItemExclude = CType(Me.Table, clsDtPOSKitItemExclude)
        End Sub

        ''' <summary>
        ''' No DBNull guard here, because the ID column is non-nullable once the row is in the
        ''' table; a detached row whose ID was never set still throws a plain InvalidCastException.
        ''' </summary>
        Public Property POSKitItemExcludeID As System.Guid
            Get
                Return CType(Me(m_dtPOSKitItemExclude.POSKitItemExcludeIDColumn), System.Guid)
            End Get
            Set(value As System.Guid)
                Me(m_dtPOSKitItemExclude.POSKitItemExcludeIDColumn) = value
            End Set
        End Property

        Public Property POSKitItemID As System.Guid
            Get
                ' Reading DBNull makes the cast throw InvalidCastException, which is rethrown as
                ' StrongTypingException with the original attached; callers should test
                ' IsPOSKitItemIDNull first.
                Try
                    Return CType(Me(m_dtPOSKitItemExclude.POSKitItemIDColumn), System.Guid)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'POSKitItemID' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(value As System.Guid)
                Me(m_dtPOSKitItemExclude.POSKitItemIDColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' The one safe way to tell a stored empty Guid apart from a missing value before calling
        ''' the getter.
        ''' </summary>
        Public Function IsPOSKitItemIDNull() As Boolean
            Return Me.IsNull(m_dtPOSKitItemExclude.POSKitItemIDColumn)
        End Function

        ''' <summary>
        ''' Writes DBNull because a Guid property cannot hold Nothing; after this call the getter
        ''' throws until a value is set again.
        ''' </summary>
        Public Sub SetPOSKitItemIDNull()
            Me(m_dtPOSKitItemExclude.POSKitItemIDColumn) = System.Convert.DBNull
        End Sub

        Public Property ProductCode As String
            Get
                Try
                    Return CType(Me(m_dtPOSKitItemExclude.ProductCodeColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductCode' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(m_dtPOSKitItemExclude.ProductCodeColumn) = value
            End Set
        End Property

        Public Function IsProductCodeNull() As Boolean
            Return Me.IsNull(m_dtPOSKitItemExclude.ProductCodeColumn)
        End Function

        Public Sub SetProductCodeNull()
            Me(m_dtPOSKitItemExclude.ProductCodeColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' A record whose active flag was never set reads as DBNull, so this getter throws rather
        ''' than returning False; check IsPOSKitItemExcludeIsActiveNull to treat a missing flag
        ''' explicitly.
        ''' </summary>
        Public Property POSKitItemExcludeIsActive As Boolean
            Get
                Try
                    Return CType(Me(m_dtPOSKitItemExclude.POSKitItemExcludeIsActiveColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'POSKitItemExcludeIsActive' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(value As Boolean)
                Me(m_dtPOSKitItemExclude.POSKitItemExcludeIsActiveColumn) = value
            End Set
        End Property

        Public Function IsPOSKitItemExcludeIsActiveNull() As Boolean
            Return Me.IsNull(m_dtPOSKitItemExclude.POSKitItemExcludeIsActiveColumn)
        End Function

        Public Sub SetPOSKitItemExcludeIsActiveNull()
            Me(m_dtPOSKitItemExclude.POSKitItemExcludeIsActiveColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' The created and modified stamps are optional columns, so both follow the same rule as
        ''' the getters above: test the IsNull helper before reading.
        ''' </summary>
        Public Property POSKitItemExcludeCreated As Date
            Get
                Try
                    Return CType(Me(m_dtPOSKitItemExclude.POSKitItemExcludeCreatedColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'POSKitItemExcludeCreated' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(value As Date)
                Me(m_dtPOSKitItemExclude.POSKitItemExcludeCreatedColumn) = value
            End Set
        End Property

        Public Function IsPOSKitItemExcludeCreatedNull() As Boolean
            Return Me.IsNull(m_dtPOSKitItemExclude.POSKitItemExcludeCreatedColumn)
        End Function

        Public Sub SetPOSKitItemExcludeCreatedNull()
            Me(m_dtPOSKitItemExclude.POSKitItemExcludeCreatedColumn) = System.Convert.DBNull
        End Sub

        Public Property POSKitItemExcludeModified As Date
            Get
                Try
                    Return CType(Me(m_dtPOSKitItemExclude.POSKitItemExcludeModifiedColumn), Date)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'POSKitItemExcludeModified' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(value As Date)
                Me(m_dtPOSKitItemExclude.POSKitItemExcludeModifiedColumn) = value
            End Set
        End Property

        Public Function IsPOSKitItemExcludeModifiedNull() As Boolean
            Return Me.IsNull(m_dtPOSKitItemExclude.POSKitItemExcludeModifiedColumn)
        End Function

        Public Sub SetPOSKitItemExcludeModifiedNull()
            Me(m_dtPOSKitItemExclude.POSKitItemExcludeModifiedColumn) = System.Convert.DBNull
        End Sub

    End Class

    ''' <summary>
    ''' Immutable carrier that pairs the typed row with the DataRowAction taken from the base event,
    ''' for the typed row events.
    ''' </summary>
    Public Class clsDtPOSKitItemExcludeRowChangeEventArgs
        Inherits EventArgs

        Private eventRow As clsDrPOSKitItemExclude
        Private eventAction As DataRowAction

        Public Sub New(ByVal row As clsDrPOSKitItemExclude, ByVal action As DataRowAction)
            MyBase.New()
            eventRow = row
            eventAction = action
        End Sub

        Public ReadOnly Property Row As clsDrPOSKitItemExclude
            Get
                Return eventRow
            End Get
        End Property

        Public ReadOnly Property Action As DataRowAction
            Get
                Return eventAction
            End Get
        End Property

    End Class

End Class

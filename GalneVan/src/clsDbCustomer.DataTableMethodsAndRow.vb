' Defines a strongly typed customer table, its row class and the event arguments that carry a row.
' InitClass builds nineteen columns in a fixed order and caches each DataColumn in an m_dc field.
' InitVars re-binds those fields by column name, which Clone depends on. Rows are produced by
' NewRowFromBuilder, so every row in the table is a clsDrCustomer that keeps a reference to its
' owning table and reads and writes each column through that table's column accessors. The
' overridden OnRow* handlers turn the base DataTable notifications into typed events that carry
' clsDtCustomerRowChangeEventArgs.
Partial Public NotInheritable Class clsDbCustomer

    Partial Public Class clsDtCustomer

        Inherits System.Data.TypedTableBase(Of clsDrCustomer)

        ''' <summary>
        ''' Raised from OnRowDeleted once the base class has finished its own handling. Handlers
        ''' receive the row already cast to clsDrCustomer.
        ''' </summary>
        Public Event CustomerRowDeleted As CustomerRowChangeEventHandler

        ''' <summary>
        ''' Adds a row that the caller already has, usually one made by NewCustomerRow and filled
        ''' through its typed properties. Rows.Add raises an exception if the row already belongs to
        ''' a table or breaks a column constraint.
        ''' </summary>
        Public Overloads Sub AddCustomerRow(ByVal row As clsDrCustomer)
            Me.Rows.Add(row)
        End Sub
        ''' <summary>
        ''' Builds, fills and attaches a row in one call. The parameter order has to match the
        ''' column order that InitClass creates, because the values are copied by position rather
        ''' than by name.
        ''' </summary>
        Public Overloads Function AddCustomerRow( _
            ByVal fldCustomerID As Long, _
            ByVal fldCustomerCode As String, _
            ByVal fldCustomerName As String, _
            ByVal fldCustomerAddress As String, _
            ByVal fldCustomerCity As String, _
            ByVal fldCustomerState As String, _
            ByVal fldCustomerPostcode As String, _
            ByVal fldCustomerTel As String, _
            ByVal fldCustomerFax As String, _
            ByVal fldCustomerEmail As String, _
            ByVal fldCustomerWeb As String, _
            ByVal fldCustomerABN As String, _
            ByVal fldCustomerContact1 As String, _
            ByVal fldCustomerContact2 As String, _
            ByVal fldCustomerActive As Boolean, _
            ByVal fldCustomerPoints As Long, _
            ByVal IsPosCustomer As Boolean, _
            ByVal PosDiscountTypeID As Long, _
            ByVal PosDiscountReasonID As Long _
        ) As clsDrCustomer

            ' NewRow goes through NewRowFromBuilder, so the CType cast to clsDrCustomer cannot
            ' fail for a row made by this table.
            Dim rowCustomerRow As clsDrCustomer = CType(Me.NewRow, clsDrCustomer)

            ' Each element lands in the column at the same index. For example, element 14
            ' (fldCustomerActive) goes into the fifteenth column added by InitClass, and element
            ' 18 goes into PosDiscountReasonID. If the parameters or the columns are reordered
            ' without the other, values end up in the wrong columns or fail the column type
            ' conversion.
            Dim columnValuesArray() As Object = New Object() { _
                fldCustomerID, _
                fldCustomerCode, _
                fldCustomerName, _
                fldCustomerAddress, _
                fldCustomerCity, _
                fldCustomerState, _
                fldCustomerPostcode, _
                fldCustomerTel, _
                fldCustomerFax, _
                fldCustomerEmail, _
                fldCustomerWeb, _
                fldCustomerABN, _
                fldCustomerContact1, _
                fldCustomerContact2, _
                fldCustomerActive, _
                fldCustomerPoints, _
                IsPosCustomer, _
                PosDiscountTypeID, _
                PosDiscountReasonID _
            }
            ' ItemArray is set while the row is still detached, so the values are in place before
            ' the table sees the row.
            rowCustomerRow.ItemArray = columnValuesArray
            ' The row is added only after it has been filled. The non-null ID, code and name
            ' columns are checked at this point, and the row-changing and row-changed events fire
            ' once with the complete values.
            Me.Rows.Add(rowCustomerRow)
            Return rowCustomerRow
        End Function

        ''' <summary>
        ''' Returns an empty copy of the table's schema as a clsDtCustomer, not as a plain
        ''' DataTable.
        ''' </summary>
        Public Overrides Function Clone() As System.Data.DataTable
            Dim cln As clsDtCustomer = CType(MyBase.Clone, clsDtCustomer)
            ' The base Clone returns a new instance with its own Columns collection. InitVars
            ' re-reads the cached m_dc fields from that collection so the clone's typed accessors
            ' point at the clone's columns.
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' The base DataTable calls this when it needs a fresh instance, for example during Clone.
        ''' Returning the typed class keeps clones and copies strongly typed.
        ''' </summary>
        Protected Overrides Function CreateInstance() As System.Data.DataTable
            Return New clsDtCustomer()
        End Function

        ''' <summary>
        ''' Looks each cached column up by name instead of creating it. It only works on a table
        ''' whose columns already exist, such as a clone. A name that is not in the collection
        ''' leaves the matching field as Nothing, and the accessors that use that field then fail.
        ''' </summary>
        Friend Sub InitVars()
            ' Every lookup uses the same FieldName constants that InitClass uses, so the names
            ' stay in step with the schema.
            m_dcfldCustomerID = Me.Columns(clsDbCustomer.FieldNamefldCustomerID)
            m_dcfldCustomerCode = Me.Columns(clsDbCustomer.FieldNamefldCustomerCode)
            m_dcfldCustomerName = Me.Columns(clsDbCustomer.FieldNamefldCustomerName)
            m_dcfldCustomerAddress = Me.Columns(clsDbCustomer.FieldNamefldCustomerAddress)
            m_dcfldCustomerCity = Me.Columns(clsDbCustomer.FieldNamefldCustomerCity)
            m_dcfldCustomerState = Me.Columns(clsDbCustomer.FieldNamefldCustomerState)
            m_dcfldCustomerPostcode = Me.Columns(clsDbCustomer.FieldNamefldCustomerPostcode)
            m_dcfldCustomerTel = Me.Columns(clsDbCustomer.FieldNamefldCustomerTel)
            m_dcfldCustomerFax = Me.Columns(clsDbCustomer.FieldNamefldCustomerFax)
            m_dcfldCustomerEmail = Me.Columns(clsDbCustomer.FieldNamefldCustomerEmail)
            m_dcfldCustomerWeb = Me.Columns(clsDbCustomer.FieldNamefldCustomerWeb)
            m_dcfldCustomerABN = Me.Columns(clsDbCustomer.FieldNamefldCustomerABN)
            m_dcfldCustomerContact1 = Me.Columns(clsDbCustomer.FieldNamefldCustomerContact1)
            m_dcfldCustomerContact2 = Me.Columns(clsDbCustomer.FieldNamefldCustomerContact2)
            m_dcfldCustomerActive = Me.Columns(clsDbCustomer.FieldNamefldCustomerActive)
            m_dcfldCustomerPoints = Me.Columns(clsDbCustomer.FieldNamefldCustomerPoints)
            m_dcIsPosCustomer = Me.Columns(clsDbCustomer.FieldNameIsPosCustomer)
            m_dcPosDiscountTypeID = Me.Columns(clsDbCustomer.FieldNamePosDiscountTypeID)
            m_dcPosDiscountReasonID = Me.Columns(clsDbCustomer.FieldNamePosDiscountReasonID)
        End Sub

        ''' <summary>
        ''' Creates the full schema: nineteen element-mapped columns added in the order that
        ''' AddCustomerRow's value array expects. Each new DataColumn is stored in its m_dc field
        ''' before it is added, so the accessors work without a name lookup.
        ''' </summary>
        Private Sub InitClass()
            ' The Long type is what makes the row's CType(..., Long) getter succeed. Values
            ' written to the column are converted to this type on assignment.
            m_dcfldCustomerID = New DataColumn(clsDbCustomer.FieldNamefldCustomerID, GetType(Long), Nothing, System.Data.MappingType.Element)
            ' The ID, code and name columns are the only three declared non-null. That is why
            ' their row properties have no DBNull handling and no Is/Set*Null pair.
            m_dcfldCustomerID.AllowDBNull = False
            Me.Columns.Add(m_dcfldCustomerID)
            m_dcfldCustomerCode = New DataColumn(clsDbCustomer.FieldNamefldCustomerCode, GetType(String), Nothing, System.Data.MappingType.Element)
            m_dcfldCustomerCode.AllowDBNull = False
            Me.Columns.Add(m_dcfldCustomerCode)
            m_dcfldCustomerName = New DataColumn(clsDbCustomer.FieldNamefldCustomerName, GetType(String), Nothing, System.Data.MappingType.Element)
            m_dcfldCustomerName.AllowDBNull = False
            Me.Columns.Add(m_dcfldCustomerName)
            ' From here on every column allows DBNull. The row class gives each of these columns
            ' an Is*Null check and a Set*Null method.
            m_dcfldCustomerAddress = New DataColumn(clsDbCustomer.FieldNamefldCustomerAddress, GetType(String), Nothing, System.Data.MappingType.Element)
            m_dcfldCustomerAddress.AllowDBNull = True
            Me.Columns.Add(m_dcfldCustomerAddress)
            m_dcfldCustomerCity = New DataColumn(clsDbCustomer.FieldNamefldCustomerCity, GetType(String), Nothing, System.Data.MappingType.Element)
            m_dcfldCustomerCity.AllowDBNull = True
            Me.Columns.Add(m_dcfldCustomerCity)
            m_dcfldCustomerState = New DataColumn(clsDbCustomer.FieldNamefldCustomerState, GetType(String), Nothing, System.Data.MappingType.Element)
            m_dcfldCustomerState.AllowDBNull = True
            Me.Columns.Add(m_dcfldCustomerState)
            m_dcfldCustomerPostcode = New DataColumn(clsDbCustomer.FieldNamefldCustomerPostcode, GetType(String), Nothing, System.Data.MappingType.Element)
            m_dcfldCustomerPostcode.AllowDBNull = True
            Me.Columns.Add(m_dcfldCustomerPostcode)
            m_dcfldCustomerTel = New DataColumn(clsDbCustomer.FieldNamefldCustomerTel, GetType(String), Nothing, System.Data.MappingType.Element)
            m_dcfldCustomerTel.AllowDBNull = True
            Me.Columns.Add(m_dcfldCustomerTel)
            m_dcfldCustomerFax = New DataColumn(clsDbCustomer.FieldNamefldCustomerFax, GetType(String), Nothing, System.Data.MappingType.Element)
            m_dcfldCustomerFax.AllowDBNull = True
            Me.Columns.Add(m_dcfldCustomerFax)
            m_dcfldCustomerEmail = New DataColumn(clsDbCustomer.FieldNamefldCustomerEmail, GetType(String), Nothing, System.Data.MappingType.Element)
            m_dcfldCustomerEmail.AllowDBNull = True
            Me.Columns.Add(m_dcfldCustomerEmail)
            m_dcfldCustomerWeb = New DataColumn(clsDbCustomer.FieldNamefldCustomerWeb, GetType(String), Nothing, System.Data.MappingType.Element)
            m_dcfldCustomerWeb.AllowDBNull = True
            Me.Columns.Add(m_dcfldCustomerWeb)
            m_dcfldCustomerABN = New DataColumn(clsDbCustomer.FieldNamefldCustomerABN, GetType(String), Nothing, System.Data.MappingType.Element)
            m_dcfldCustomerABN.AllowDBNull = True
            Me.Columns.Add(m_dcfldCustomerABN)
            m_dcfldCustomerContact1 = New DataColumn(clsDbCustomer.FieldNamefldCustomerContact1, GetType(String), Nothing, System.Data.MappingType.Element)
            m_dcfldCustomerContact1.AllowDBNull = True
            Me.Columns.Add(m_dcfldCustomerContact1)
            m_dcfldCustomerContact2 = New DataColumn(clsDbCustomer.FieldNamefldCustomerContact2, GetType(String), Nothing, System.Data.MappingType.Element)
            m_dcfldCustomerContact2.AllowDBNull = True
            Me.Columns.Add(m_dcfldCustomerContact2)
            ' The Active flag is nullable even though it is a Boolean. Reading it from a row where
            ' it was never set throws instead of returning False.
            m_dcfldCustomerActive = New DataColumn(clsDbCustomer.FieldNamefldCustomerActive, GetType(Boolean), Nothing, System.Data.MappingType.Element)
            m_dcfldCustomerActive.AllowDBNull = True
            Me.Columns.Add(m_dcfldCustomerActive)

            ' Points and the two POS discount IDs are Long columns. AddCustomerRow takes them as
            ' Long parameters, so its path never leaves them DBNull, but rows filled through
            ' NewCustomerRow can.
            m_dcfldCustomerPoints = New DataColumn(clsDbCustomer.FieldNamefldCustomerPoints, GetType(Long), Nothing, System.Data.MappingType.Element)
            m_dcfldCustomerPoints.AllowDBNull = True
            Me.Columns.Add(m_dcfldCustomerPoints)
            m_dcIsPosCustomer = New DataColumn(clsDbCustomer.FieldNameIsPosCustomer, GetType(Boolean), Nothing, System.Data.MappingType.Element)
            m_dcIsPosCustomer.AllowDBNull = True
            Me.Columns.Add(m_dcIsPosCustomer)

            m_dcPosDiscountTypeID = New DataColumn(clsDbCustomer.FieldNamePosDiscountTypeID, GetType(Long), Nothing, System.Data.MappingType.Element)
            m_dcPosDiscountTypeID.AllowDBNull = True
            Me.Columns.Add(m_dcPosDiscountTypeID)

            m_dcPosDiscountReasonID = New DataColumn(clsDbCustomer.FieldNamePosDiscountReasonID, GetType(Long), Nothing, System.Data.MappingType.Element)
            m_dcPosDiscountReasonID.AllowDBNull = True
            Me.Columns.Add(m_dcPosDiscountReasonID)

        End Sub

        ''' <summary>
        ''' Returns a detached, empty row with this table's schema. The caller sets its properties
        ''' and then passes it to AddCustomerRow(row). It is not part of Rows until then.
        ''' </summary>
        Public Function NewCustomerRow() As clsDrCustomer
            Return CType(Me.NewRow(), clsDrCustomer)
        End Function

        ''' <summary>
        ''' The DataTable machinery calls this for every row it creates. This is what guarantees
        ''' that every row is a clsDrCustomer, and the casts in the event handlers below depend on
        ''' that.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As System.Data.DataRowBuilder) As System.Data.DataRow
            Return New clsDrCustomer(builder)
        End Function

        ''' <summary>
        ''' Tells the base class which row type this table holds, matching the type created in
        ''' NewRowFromBuilder.
        ''' </summary>
        Protected Overrides Function GetRowType() As System.Type
            Return GetType(clsDrCustomer)
        End Function

        ''' <summary>
        ''' The base handler runs first so its listeners see the change before the typed event does.
        ''' The typed event is raised only when a handler is attached, so no event-args object is
        ''' created otherwise.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            ' CustomerRowChangedEvent is the hidden delegate field that Visual Basic generates for
            ' the CustomerRowChanged event. It is Nothing while no handler is attached.
            If (Not (Me.CustomerRowChangedEvent) Is Nothing) Then
                RaiseEvent CustomerRowChanged(Me, New clsDtCustomerRowChangeEventArgs(CType(e.Row, clsDrCustomer), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Fires before a change is committed to the row. An exception thrown by a typed handler
        ''' propagates out of the change and can stop it.
        ''' </summary>
        Protected Overrides Sub OnRowChanging(ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.CustomerRowChangingEvent) Is Nothing) Then
                RaiseEvent CustomerRowChanging(Me, New clsDtCustomerRowChangeEventArgs(CType(e.Row, clsDrCustomer), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Runs after a row has been marked deleted, so handlers that read its current column
        ''' values through the typed properties may hit an exception.
        ''' </summary>
        Protected Overrides Sub OnRowDeleted(ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.CustomerRowDeletedEvent) Is Nothing) Then
                RaiseEvent CustomerRowDeleted(Me, New clsDtCustomerRowChangeEventArgs(CType(e.Row, clsDrCustomer), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Fires before the deletion is applied, while the row's values can still be read normally.
        ''' </summary>
        Protected Overrides Sub OnRowDeleting(ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.CustomerRowDeletingEvent) Is Nothing) Then
                RaiseEvent CustomerRowDeleting(Me, New clsDtCustomerRowChangeEventArgs(CType(e.Row, clsDrCustomer), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Rows.Remove takes the row out of the collection outright instead of marking it Deleted,
        ''' so no pending delete remains for a later database update. To keep a pending delete, call
        ''' Delete on the row.
        ''' </summary>
        Public Sub RemoveCustomerRow(ByVal row As clsDrCustomer)
            Me.Rows.Remove(row)
        End Sub

        ''' <summary>
        ''' Signature shared by the four typed row events, carrying the table as sender and the
        ''' typed row with its action.
        ''' </summary>
        Public Delegate Sub CustomerRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtCustomerRowChangeEventArgs)

    End Class

    ''' <summary>
    ''' Typed view of one customer row. Each property reads or writes a column through the owning
    ''' table's column field. Nullable columns add an Is*Null check and a Set*Null method, which
    ''' should be used before reading when DBNull is possible.
    ''' </summary>
    Public Class clsDrCustomer
        Inherits System.Data.DataRow

        ''' <summary>
        ''' Cached once in the constructor so each property access skips a cast of Me.Table. The row
        ''' is permanently tied to the table that built it.
        ''' </summary>
        Private m_dtCustomer As clsDtCustomer

        ''' <summary>
        ''' Friend so that rows are only created through the table's NewRowFromBuilder, which passes
        ''' the builder that binds the row to that table.
        ''' </summary>
        Friend Sub New(ByVal rb As System.Data.DataRowBuilder)
            MyBase.New(rb)
            ' The cast succeeds because only clsDtCustomer creates these rows. Me.Table is already
            ' set by the base constructor.
            Me.m_dtCustomer = CType(Me.Table, clsDtCustomer)
        End Sub

        ''' <summary>
        ''' The key column cannot be DBNull, so the getter converts directly to Long with no
        ''' StrongTypingException wrapping.
        ''' </summary>
        Public Property fldCustomerID() As Long
            Get
                ' If the value is somehow DBNull, the conversion raises InvalidCastException
                ' directly, unlike the nullable properties below.
                Return CType(Me(Me.m_dtCustomer.fldCustomerIDColumn), Long)
            End Get
            Set(ByVal value As Long)
                Me(Me.m_dtCustomer.fldCustomerIDColumn) = value
            End Set
        End Property

        Public Property fldCustomerCode() As String
            Get
                Return CType(Me(Me.m_dtCustomer.fldCustomerCodeColumn), String)
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtCustomer.fldCustomerCodeColumn) = value
            End Set
        End Property

        Public Property fldCustomerName() As String
            Get
                Return CType(Me(Me.m_dtCustomer.fldCustomerNameColumn), String)
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtCustomer.fldCustomerNameColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' This getter and the ones below wrap the conversion in Try. Converting DBNull to String
        ''' raises InvalidCastException, which is rethrown as StrongTypingException with the
        ''' original as the inner exception.
        ''' </summary>
        Public Property fldCustomerAddress() As String
            Get
                Try
                    Return CType(Me(Me.m_dtCustomer.fldCustomerAddressColumn), String)
                Catch e As InvalidCastException
                    ' Callers should test IsfldCustomerAddressNull first instead of relying on
                    ' this exception. The message text is fixed and does not change with the row.
                    Throw New StrongTypingException("The value for column 'fldCustomerAddress' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtCustomer.fldCustomerAddressColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Uses DataRow.IsNull, so it returns True only for DBNull. An empty string counts as a
        ''' value.
        ''' </summary>
        Public Function IsfldCustomerAddressNull() As Boolean
            Return Me.IsNull(Me.m_dtCustomer.fldCustomerAddressColumn)
        End Function

        ''' <summary>
        ''' Writes DBNull rather than Nothing or an empty string, so IsfldCustomerAddressNull
        ''' returns True afterwards and the getter throws until a new value is set.
        ''' </summary>
        Public Sub SetfldCustomerAddressNull()
            Me(Me.m_dtCustomer.fldCustomerAddressColumn) = System.Convert.DBNull
        End Sub

        Public Property fldCustomerCity() As String
            Get
                Try
                    Return CType(Me(Me.m_dtCustomer.fldCustomerCityColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldCustomerCity' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtCustomer.fldCustomerCityColumn) = value
            End Set
        End Property

        Public Function IsfldCustomerCityNull() As Boolean
            Return Me.IsNull(Me.m_dtCustomer.fldCustomerCityColumn)
        End Function

        Public Sub SetfldCustomerCityNull()
            Me(Me.m_dtCustomer.fldCustomerCityColumn) = System.Convert.DBNull
        End Sub

        Public Property fldCustomerState() As String
            Get
                Try
                    Return CType(Me(Me.m_dtCustomer.fldCustomerStateColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldCustomerState' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtCustomer.fldCustomerStateColumn) = value
            End Set
        End Property

        Public Function IsfldCustomerStateNull() As Boolean
            Return Me.IsNull(Me.m_dtCustomer.fldCustomerStateColumn)
        End Function

        Public Sub SetfldCustomerStateNull()
            Me(Me.m_dtCustomer.fldCustomerStateColumn) = System.Convert.DBNull
        End Sub

        Public Property fldCustomerPostcode() As String
            Get
                Try
                    Return CType(Me(Me.m_dtCustomer.fldCustomerPostcodeColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldCustomerPostcode' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtCustomer.fldCustomerPostcodeColumn) = value
            End Set
        End Property

        Public Function IsfldCustomerPostcodeNull() As Boolean
            Return Me.IsNull(Me.m_dtCustomer.fldCustomerPostcodeColumn)
        End Function

        Public Sub SetfldCustomerPostcodeNull()
            Me(Me.m_dtCustomer.fldCustomerPostcodeColumn) = System.Convert.DBNull
        End Sub

        Public Property fldCustomerTel() As String
            Get
                Try
                    Return CType(Me(Me.m_dtCustomer.fldCustomerTelColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldCustomerTel' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtCustomer.fldCustomerTelColumn) = value
            End Set
        End Property

        Public Function IsfldCustomerTelNull() As Boolean
            Return Me.IsNull(Me.m_dtCustomer.fldCustomerTelColumn)
        End Function

        Public Sub SetfldCustomerTelNull()
            Me(Me.m_dtCustomer.fldCustomerTelColumn) = System.Convert.DBNull
        End Sub

        Public Property fldCustomerFax() As String
            Get
                Try
                    Return CType(Me(Me.m_dtCustomer.fldCustomerFaxColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldCustomerFax' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtCustomer.fldCustomerFaxColumn) = value
            End Set
        End Property

        Public Function IsfldCustomerFaxNull() As Boolean
            Return Me.IsNull(Me.m_dtCustomer.fldCustomerFaxColumn)
        End Function

        Public Sub SetfldCustomerFaxNull()
            Me(Me.m_dtCustomer.fldCustomerFaxColumn) = System.Convert.DBNull
        End Sub

        Public Property fldCustomerEmail() As String
            Get
                Try
                    Return CType(Me(Me.m_dtCustomer.fldCustomerEmailColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldCustomerEmail' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtCustomer.fldCustomerEmailColumn) = value
            End Set
        End Property

        Public Function IsfldCustomerEmailNull() As Boolean
            Return Me.IsNull(Me.m_dtCustomer.fldCustomerEmailColumn)
        End Function

        Public Sub SetfldCustomerEmailNull()
            Me(Me.m_dtCustomer.fldCustomerEmailColumn) = System.Convert.DBNull
        End Sub

        Public Property fldCustomerWeb() As String
            Get
                Try
                    Return CType(Me(Me.m_dtCustomer.fldCustomerWebColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldCustomerWeb' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtCustomer.fldCustomerWebColumn) = value
            End Set
        End Property

        Public Function IsfldCustomerWebNull() As Boolean
            Return Me.IsNull(Me.m_dtCustomer.fldCustomerWebColumn)
        End Function

        Public Sub SetfldCustomerWebNull()
            Me(Me.m_dtCustomer.fldCustomerWebColumn) = System.Convert.DBNull
        End Sub

        Public Property fldCustomerABN() As String
            Get
                Try
                    Return CType(Me(Me.m_dtCustomer.fldCustomerABNColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldCustomerABN' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtCustomer.fldCustomerABNColumn) = value
            End Set
        End Property

        Public Function IsfldCustomerABNNull() As Boolean
            Return Me.IsNull(Me.m_dtCustomer.fldCustomerABNColumn)
        End Function

        Public Sub SetfldCustomerABNNull()
            Me(Me.m_dtCustomer.fldCustomerABNColumn) = System.Convert.DBNull
        End Sub

        Public Property fldCustomerContact1() As String
            Get
                Try
                    Return CType(Me(Me.m_dtCustomer.fldCustomerContact1Column), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldCustomerContact1' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtCustomer.fldCustomerContact1Column) = value
            End Set
        End Property

        Public Function IsfldCustomerContact1Null() As Boolean
            Return Me.IsNull(Me.m_dtCustomer.fldCustomerContact1Column)
        End Function

        Public Sub SetfldCustomerContact1Null()
            Me(Me.m_dtCustomer.fldCustomerContact1Column) = System.Convert.DBNull
        End Sub

        Public Property fldCustomerContact2() As String
            Get
                Try
                    Return CType(Me(Me.m_dtCustomer.fldCustomerContact2Column), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldCustomerContact2' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtCustomer.fldCustomerContact2Column) = value
            End Set
        End Property

        Public Function IsfldCustomerContact2Null() As Boolean
            Return Me.IsNull(Me.m_dtCustomer.fldCustomerContact2Column)
        End Function

        Public Sub SetfldCustomerContact2Null()
            Me(Me.m_dtCustomer.fldCustomerContact2Column) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Boolean column that allows DBNull. A DBNull value cannot be turned into False, so the
        ''' getter throws StrongTypingException and callers must check IsfldCustomerActiveNull to
        ''' tell "unset" apart from False.
        ''' </summary>
        Public Property fldCustomerActive As Boolean
            Get
                Try
                    Return CType(Me(Me.m_dtCustomer.fldCustomerActiveColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldCustomerActive' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtCustomer.fldCustomerActiveColumn) = value
            End Set
        End Property

        Public Function IsfldCustomerActiveNull() As Boolean
            Return Me.IsNull(Me.m_dtCustomer.fldCustomerActiveColumn)
        End Function

        Public Sub SetfldCustomerActiveNull()
            Me(Me.m_dtCustomer.fldCustomerActiveColumn) = System.Convert.DBNull
        End Sub


        ''' <summary>
        ''' A DBNull points value is not read as zero. Reading it throws, so check
        ''' IsfldCustomerPointsNull before doing arithmetic on it.
        ''' </summary>
        Public Property fldCustomerPoints() As Long
            Get
                Try
                    Return CType(Me(Me.m_dtCustomer.fldCustomerPointsColumn), Long)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldCustomerPoints' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Long)
                Me(Me.m_dtCustomer.fldCustomerPointsColumn) = value
            End Set
        End Property

        Public Function IsfldCustomerPointsNull() As Boolean
            Return Me.IsNull(Me.m_dtCustomer.fldCustomerPointsColumn)
        End Function

        Public Sub SetfldCustomerPointsNull()
            Me(Me.m_dtCustomer.fldCustomerPointsColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' The method that checks this property's column is named IsIsPosCustomerNull, because the
        ''' column name already starts with "Is".
        ''' </summary>
        Public Property IsPosCustomer() As Boolean
            Get
                Try
                    Return CType(Me(Me.m_dtCustomer.IsPosCustomerColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'IsPosCustomer' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtCustomer.IsPosCustomerColumn) = value
            End Set
        End Property

        Public Function IsIsPosCustomerNull() As Boolean
            Return Me.IsNull(Me.m_dtCustomer.IsPosCustomerColumn)
        End Function

        Public Sub SetIsPosCustomerNull()
            Me(Me.m_dtCustomer.IsPosCustomerColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Same DBNull rule as the other nullable Long columns: check IsPosDiscountTypeIDNull
        ''' before reading it.
        ''' </summary>
        Public Property PosDiscountTypeID() As Long
            Get
                Try
                    Return CType(Me(Me.m_dtCustomer.PosDiscountTypeIDColumn), Long)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'PosDiscountTypeID' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Long)
                Me(Me.m_dtCustomer.PosDiscountTypeIDColumn) = value
            End Set
        End Property

        Public Function IsPosDiscountTypeIDNull() As Boolean
            Return Me.IsNull(Me.m_dtCustomer.PosDiscountTypeIDColumn)
        End Function

        Public Sub SetPosDiscountTypeIDNull()
            Me(Me.m_dtCustomer.PosDiscountTypeIDColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Last column in the schema, at index 18 of the value array in AddCustomerRow.
        ''' </summary>
        Public Property PosDiscountReasonID() As Long
            Get
                Try
                    Return CType(Me(Me.m_dtCustomer.PosDiscountReasonIDColumn), Long)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'PosDiscountReasonID' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Long)
                Me(Me.m_dtCustomer.PosDiscountReasonIDColumn) = value
            End Set
        End Property

        Public Function IsPosDiscountReasonIDNull() As Boolean
            Return Me.IsNull(Me.m_dtCustomer.PosDiscountReasonIDColumn)
        End Function

        Public Sub SetPosDiscountReasonIDNull()
            ' Setting DBNull goes through the row indexer, so the table's row-changing and
            ' row-changed events fire for an attached row just as they do for a normal value.
            Me(Me.m_dtCustomer.PosDiscountReasonIDColumn) = System.Convert.DBNull
        End Sub

    End Class

    ''' <summary>
    ''' Carries the typed row and the DataRowAction for the table's typed events. Both are fixed at
    ''' construction and exposed read-only.
    ''' </summary>
    Public Class clsDtCustomerRowChangeEventArgs
        Inherits System.EventArgs

        Private eventRow As clsDrCustomer
        Private eventAction As System.Data.DataRowAction

        ''' <summary>
        ''' The row is stored by reference, so handlers see the live row and any later changes to
        ''' it, not a snapshot.
        ''' </summary>
        Public Sub New(ByVal row As clsDrCustomer, ByVal action As System.Data.DataRowAction)
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As clsDrCustomer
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

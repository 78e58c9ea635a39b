' Defines a strongly typed customer table and its row class on top of ADO.NET's DataTable and
' DataRow. The table caches one DataColumn reference per customer field. InitClass creates those
' columns in a fixed order, while InitVars looks them up again by name from an existing column
' set, as the clone and deserialization paths do. Rows are built through NewRowFromBuilder, so
' they can be cast to clsDrCUSTOMER, and each row caches its owning table to reach those columns.
' Nullable fields throw StrongTypingException when read as DBNull, so callers test the matching
' IsXNull function first.
Imports System.Data.SqlClient
Imports GalneVan.clsGeneral
Imports GalneVan.clsDBAccess
Imports GalneVan.clsDbCUSTOMER

Partial Public NotInheritable Class clsDbCUSTOMER

	Partial Public Class clsDtCUSTOMER
		Inherits TypedTableBase(Of clsDrCUSTOMER)

		''' <summary>
		''' Copies table-level settings (not columns or rows) from an existing table. The source
		''' table must belong to a DataSet, because table.DataSet is dereferenced unconditionally
		''' and Nothing there raises NullReferenceException.
		''' </summary>
		Friend Sub New(ByVal table As DataTable)
			Me.TableName = table.TableName
			' Case sensitivity, locale and namespace are copied only when they differ from the
			' owning DataSet's value. Where they match, they are left unset on this table.
			If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
				Me.CaseSensitive = table.CaseSensitive
			End If
			' Locales are compared by their ToString culture names rather than by reference, so
			' two equal cultures count as the same.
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
		''' The base constructor rebuilds the schema from the serialized data, but the cached column
		''' fields are not part of that. InitVars must run afterwards, or every typed column
		''' property and row accessor would see Nothing.
		''' </summary>
		Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
			Me.InitVars()
		End Sub

		''' <summary>
		''' Each of these column properties returns the reference cached by InitClass or InitVars,
		''' not a fresh lookup, so it is only as current as the last call to one of those.
		''' </summary>
		Public ReadOnly Property fldCustomerIDColumn() As DataColumn
			Get
				Return Me.m_dcfldCustomerID
			End Get
		End Property

		Public ReadOnly Property fldCustomerCodeColumn() As DataColumn
			Get
				Return Me.m_dcfldCustomerCode
			End Get
		End Property

		Public ReadOnly Property fldCustomerNameColumn() As DataColumn
			Get
				Return Me.m_dcfldCustomerName
			End Get
		End Property

		Public ReadOnly Property fldCustomerAddressColumn() As DataColumn
			Get
				Return Me.m_dcfldCustomerAddress
			End Get
		End Property

		Public ReadOnly Property fldCustomerCityColumn() As DataColumn
			Get
				Return Me.m_dcfldCustomerCity
			End Get
		End Property

		Public ReadOnly Property fldCustomerStateColumn() As DataColumn
			Get
				Return Me.m_dcfldCustomerState
			End Get
		End Property

		Public ReadOnly Property fldCustomerPostcodeColumn() As DataColumn
			Get
				Return Me.m_dcfldCustomerPostcode
			End Get
		End Property

		Public ReadOnly Property fldCustomerTelColumn() As DataColumn
			Get
				Return Me.m_dcfldCustomerTel
			End Get
		End Property

		Public ReadOnly Property fldCustomerFaxColumn() As DataColumn
			Get
				Return Me.m_dcfldCustomerFax
			End Get
		End Property

		Public ReadOnly Property fldCustomerEmailColumn() As DataColumn
			Get
				Return Me.m_dcfldCustomerEmail
			End Get
		End Property

		Public ReadOnly Property fldCustomerWebColumn() As DataColumn
			Get
				Return Me.m_dcfldCustomerWeb
			End Get
		End Property

		Public ReadOnly Property fldCustomerABNColumn() As DataColumn
			Get
				Return Me.m_dcfldCustomerABN
			End Get
		End Property

		Public ReadOnly Property fldCustomerContact1Column() As DataColumn
			Get
				Return Me.m_dcfldCustomerContact1
			End Get
		End Property

		Public ReadOnly Property fldCustomerContact2Column() As DataColumn
			Get
				Return Me.m_dcfldCustomerContact2
			End Get
		End Property

		Public ReadOnly Property fldCustomerActiveColumn() As DataColumn
			Get
				Return Me.m_dcfldCustomerActive
			End Get
		End Property

		Public ReadOnly Property fldCustomerPointsColumn() As DataColumn
			Get
				Return Me.m_dcfldCustomerPoints
			End Get
		End Property

		''' <summary>
		''' Counts every row in the collection, including rows whose state is Deleted but not yet
		''' accepted.
		''' </summary>
		Public ReadOnly Property Count() As Integer
			Get
				Return Me.Rows.Count
			End Get
		End Property

		''' <summary>
		''' The cast cannot fail for rows of this table because NewRowFromBuilder always creates
		''' clsDrCUSTOMER. An index outside 0 to Count-1 makes the row collection throw.
		''' </summary>
		Default Public ReadOnly Property Item(ByVal index As Integer) As clsDrCUSTOMER
			Get
				Return CType(Me.Rows(index), clsDrCUSTOMER)
			End Get
		End Property

		''' <summary>
		''' Adds a row made by NewCUSTOMERRow. A row that belongs to another table, or is already in
		''' this one, is rejected by the row collection.
		''' </summary>
		Public Overloads Sub AddCUSTOMERRow(ByVal row As clsDrCUSTOMER)
			Me.Rows.Add(row)
		End Sub

		Public Overloads Function AddCUSTOMERRow( _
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
			ByVal fldCustomerPoints As Long) As clsDrCUSTOMER
			' NewRow routes through NewRowFromBuilder, so the detached row is a clsDrCUSTOMER and
			' the cast holds.
			Dim rowclsDrCUSTOMER As clsDrCUSTOMER = CType(Me.NewRow, clsDrCUSTOMER)
			' The array is positional and must list the 16 values in the exact order InitClass
			' adds the columns. For example, the third value, fldCustomerName, lands in column
			' index 2. Reordering either list silently puts values in the wrong fields, or fails
			' on a type mismatch such as a String landing in the Int64 ID column.
			Dim columnValuesArray() As Object = New Object() {fldCustomerID, fldCustomerCode, fldCustomerName, fldCustomerAddress, fldCustomerCity, fldCustomerState, fldCustomerPostcode, fldCustomerTel, fldCustomerFax, fldCustomerEmail, fldCustomerWeb, fldCustomerABN, fldCustomerContact1, fldCustomerContact2, fldCustomerActive, fldCustomerPoints}
			rowclsDrCUSTOMER.ItemArray = columnValuesArray
			' Adding is the point where constraints are checked, so the non-nullable ID, code and
			' name columns are enforced here rather than when the array is assigned.
			Me.Rows.Add(rowclsDrCUSTOMER)
			Return rowclsDrCUSTOMER
		End Function

		''' <summary>
		''' The base Clone copies the schema into a new instance obtained from CreateInstance.
		''' </summary>
		Public Overrides Function Clone() As System.Data.DataTable
			Dim cln As clsDtCUSTOMER = CType(MyBase.Clone, clsDtCUSTOMER)
			' Rebinds the cached column fields to the clone's own columns. Without this, the typed
			' accessors on the clone would not point at the clone's columns.
			cln.InitVars()
			Return cln
		End Function

		''' <summary>
		''' Called by the base class whenever it needs a blank table of this type, for example from
		''' Clone.
		''' </summary>
		Protected Overrides Function CreateInstance() As System.Data.DataTable
			Return New clsDtCUSTOMER
		End Function

		''' <summary>
		''' Looks each column up by its field-name constant in the existing collection, so the names
		''' here must match those used in InitClass. A name that is not present leaves the field as
		''' Nothing rather than throwing.
		''' </summary>
		Friend Sub InitVars()
			Me.m_dcfldCustomerID = MyBase.Columns(FieldNamefldCustomerID)
			Me.m_dcfldCustomerCode = MyBase.Columns(FieldNamefldCustomerCode)
			Me.m_dcfldCustomerName = MyBase.Columns(FieldNamefldCustomerName)
			Me.m_dcfldCustomerAddress = MyBase.Columns(FieldNamefldCustomerAddress)
			Me.m_dcfldCustomerCity = MyBase.Columns(FieldNamefldCustomerCity)
			Me.m_dcfldCustomerState = MyBase.Columns(FieldNamefldCustomerState)
			Me.m_dcfldCustomerPostcode = MyBase.Columns(FieldNamefldCustomerPostcode)
			Me.m_dcfldCustomerTel = MyBase.Columns(FieldNamefldCustomerTel)
			Me.m_dcfldCustomerFax = MyBase.Columns(FieldNamefldCustomerFax)
			Me.m_dcfldCustomerEmail = MyBase.Columns(FieldNamefldCustomerEmail)
			Me.m_dcfldCustomerWeb = MyBase.Columns(FieldNamefldCustomerWeb)
			Me.m_dcfldCustomerABN = MyBase.Columns(FieldNamefldCustomerABN)
			Me.m_dcfldCustomerContact1 = MyBase.Columns(FieldNamefldCustomerContact1)
			Me.m_dcfldCustomerContact2 = MyBase.Columns(FieldNamefldCustomerContact2)
			Me.m_dcfldCustomerActive = MyBase.Columns(FieldNamefldCustomerActive)
			Me.m_dcfldCustomerPoints = MyBase.Columns(FieldNamefldCustomerPoints)
		End Sub

		''' <summary>
		''' Builds the schema from scratch. The column order here defines the positional layout that
		''' AddCUSTOMERRow's value array depends on.
		''' </summary>
		Private Sub InitClass()
			Me.m_dcfldCustomerID = New System.Data.DataColumn(FieldNamefldCustomerID, GetType(System.Int64), Nothing, System.Data.MappingType.Element)
			' The ID, code and name columns are the only ones created as non-nullable, so only
			' these three have plain getters with no null test on the row class.
			Me.m_dcfldCustomerID.AllowDBNull = False
			MyBase.Columns.Add(Me.m_dcfldCustomerID)
			Me.m_dcfldCustomerCode = New System.Data.DataColumn(FieldNamefldCustomerCode, GetType(System.String), Nothing, System.Data.MappingType.Element)
			Me.m_dcfldCustomerCode.AllowDBNull = False
			MyBase.Columns.Add(Me.m_dcfldCustomerCode)
			Me.m_dcfldCustomerName = New System.Data.DataColumn(FieldNamefldCustomerName, GetType(System.String), Nothing, System.Data.MappingType.Element)
			Me.m_dcfldCustomerName.AllowDBNull = False
			MyBase.Columns.Add(Me.m_dcfldCustomerName)
			Me.m_dcfldCustomerAddress = New System.Data.DataColumn(FieldNamefldCustomerAddress, GetType(System.String), Nothing, System.Data.MappingType.Element)
			Me.m_dcfldCustomerAddress.AllowDBNull = True
			MyBase.Columns.Add(Me.m_dcfldCustomerAddress)
			Me.m_dcfldCustomerCity = New System.Data.DataColumn(FieldNamefldCustomerCity, GetType(System.String), Nothing, System.Data.MappingType.Element)
			Me.m_dcfldCustomerCity.AllowDBNull = True
			MyBase.Columns.Add(Me.m_dcfldCustomerCity)
			Me.m_dcfldCustomerState = New System.Data.DataColumn(FieldNamefldCustomerState, GetType(System.String), Nothing, System.Data.MappingType.Element)
			Me.m_dcfldCustomerState.AllowDBNull = True
			MyBase.Columns.Add(Me.m_dcfldCustomerState)
			Me.m_dcfldCustomerPostcode = New System.Data.DataColumn(FieldNamefldCustomerPostcode, GetType(System.String), Nothing, System.Data.MappingType.Element)
			Me.m_dcfldCustomerPostcode.AllowDBNull = True
			MyBase.Columns.Add(Me.m_dcfldCustomerPostcode)
			Me.m_dcfldCustomerTel = New System.Data.DataColumn(FieldNamefldCustomerTel, GetType(System.String), Nothing, System.Data.MappingType.Element)
			Me.m_dcfldCustomerTel.AllowDBNull = True
			MyBase.Columns.Add(Me.m_dcfldCustomerTel)
			Me.m_dcfldCustomerFax = New System.Data.DataColumn(FieldNamefldCustomerFax, GetType(System.String), Nothing, System.Data.MappingType.Element)
			Me.m_dcfldCustomerFax.AllowDBNull = True
			MyBase.Columns.Add(Me.m_dcfldCustomerFax)
			Me.m_dcfldCustomerEmail = New System.Data.DataColumn(FieldNamefldCustomerEmail, GetType(System.String), Nothing, System.Data.MappingType.Element)
			Me.m_dcfldCustomerEmail.AllowDBNull = True
			MyBase.Columns.Add(Me.m_dcfldCustomerEmail)
			Me.m_dcfldCustomerWeb = New System.Data.DataColumn(FieldNamefldCustomerWeb, GetType(System.String), Nothing, System.Data.MappingType.Element)
			Me.m_dcfldCustomerWeb.AllowDBNull = True
			MyBase.Columns.Add(Me.m_dcfldCustomerWeb)
			Me.m_dcfldCustomerABN = New System.Data.DataColumn(FieldNamefldCustomerABN, GetType(System.String), Nothing, System.Data.MappingType.Element)
			Me.m_dcfldCustomerABN.AllowDBNull = True
			MyBase.Columns.Add(Me.m_dcfldCustomerABN)
			Me.m_dcfldCustomerContact1 = New System.Data.DataColumn(FieldNamefldCustomerContact1, GetType(System.String), Nothing, System.Data.MappingType.Element)
			Me.m_dcfldCustomerContact1.AllowDBNull = True
			MyBase.Columns.Add(Me.m_dcfldCustomerContact1)
			Me.m_dcfldCustomerContact2 = New System.Data.DataColumn(FieldNamefldCustomerContact2, GetType(System.String), Nothing, System.Data.MappingType.Element)
			Me.m_dcfldCustomerContact2.AllowDBNull = True
			MyBase.Columns.Add(Me.m_dcfldCustomerContact2)
			' The active flag is a nullable Boolean and the points total a nullable Int64. A
			' missing value is therefore DBNull rather than False or 0.
			Me.m_dcfldCustomerActive = New System.Data.DataColumn(FieldNamefldCustomerActive, GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
			Me.m_dcfldCustomerActive.AllowDBNull = True
			MyBase.Columns.Add(Me.m_dcfldCustomerActive)
			Me.m_dcfldCustomerPoints = New System.Data.DataColumn(FieldNamefldCustomerPoints, GetType(System.Int64), Nothing, System.Data.MappingType.Element)
			Me.m_dcfldCustomerPoints.AllowDBNull = True
			MyBase.Columns.Add(Me.m_dcfldCustomerPoints)
		End Sub

		''' <summary>
		''' Returns a detached row carrying the column defaults. It is not in Rows until it is
		''' passed to AddCUSTOMERRow.
		''' </summary>
		Public Function NewCUSTOMERRow() As clsDrCUSTOMER
			Return CType(Me.NewRow, clsDrCUSTOMER)
		End Function

		''' <summary>
		''' Every row creation path in DataTable ends here, which is what makes all the casts to
		''' clsDrCUSTOMER in this class succeed.
		''' </summary>
		Protected Overrides Function NewRowFromBuilder(ByVal builder As System.Data.DataRowBuilder) As DataRow
			Return New clsDrCUSTOMER(builder)
		End Function

		''' <summary>
		''' Reports the typed row class to the base table, which uses it when it needs arrays of
		''' this row type.
		''' </summary>
		Protected Overrides Function GetRowType() As System.Type
			Return GetType(clsDrCUSTOMER)
		End Function

		''' <summary>
		''' The base notification runs first. The typed event is raised only when a handler is
		''' attached, since CUSTOMERRowChangedEvent is the hidden backing field Visual Basic
		''' generates for the event.
		''' </summary>
		Protected Overrides Sub OnRowChanged(ByVal e As System.Data.DataRowChangeEventArgs)
			MyBase.OnRowChanged(e)
			If (Not (CUSTOMERRowChangedEvent) Is Nothing) Then
				RaiseEvent CUSTOMERRowChanged(Me, New clsDtCUSTOMERRowChangeEventArgs(CType(e.Row, clsDrCUSTOMER), e.Action))
			End If
		End Sub

		''' <summary>
		''' Raised before a change is committed, so a handler that throws here stops the change. The
		''' same base-then-typed order applies as for the other notifications.
		''' </summary>
		Protected Overrides Sub OnRowChanging(ByVal e As System.Data.DataRowChangeEventArgs)
			MyBase.OnRowChanging(e)
			If (Not (CUSTOMERRowChangingEvent) Is Nothing) Then
				RaiseEvent CUSTOMERRowChanging(Me, New clsDtCUSTOMERRowChangeEventArgs(CType(e.Row, clsDrCUSTOMER), e.Action))
			End If
		End Sub

		''' <summary>
		''' By the time this fires the row is already marked Deleted, so reading its current column
		''' values from a handler will throw.
		''' </summary>
		Protected Overrides Sub OnRowDeleted(ByVal e As System.Data.DataRowChangeEventArgs)
			MyBase.OnRowDeleted(e)
			If (Not (CUSTOMERRowDeletedEvent) Is Nothing) Then
				RaiseEvent CUSTOMERRowDeleted(Me, New clsDtCUSTOMERRowChangeEventArgs(CType(e.Row, clsDrCUSTOMER), e.Action))
			End If
		End Sub

		''' <summary>
		''' Fires before the delete takes effect, while the row's values can still be read.
		''' </summary>
		Protected Overrides Sub OnRowDeleting(ByVal e As System.Data.DataRowChangeEventArgs)
			MyBase.OnRowDeleting(e)
			If (Not (CUSTOMERRowDeletingEvent) Is Nothing) Then
				RaiseEvent CUSTOMERRowDeleting(Me, New clsDtCUSTOMERRowChangeEventArgs(CType(e.Row, clsDrCUSTOMER), e.Action))
			End If
		End Sub

		''' <summary>
		''' Rows.Remove takes the row out of the collection entirely instead of marking it Deleted.
		''' A data adapter therefore has no pending delete to send for it.
		''' </summary>
		Public Sub RemoveCUSTOMERRow(ByVal row As clsDrCUSTOMER)
			Me.Rows.Remove(row)
		End Sub

		''' <summary>
		''' Handler signature shared by all four typed row events. It carries the row already cast
		''' to clsDrCUSTOMER, together with the action.
		''' </summary>
		Public Delegate Sub CUSTOMERRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtCUSTOMERRowChangeEventArgs)

	End Class

	Partial Public Class clsDrCUSTOMER
		Inherits DataRow

		''' <summary>
		''' Caches the owning table once, cast to its typed class, so every property below can reach
		''' the cached DataColumn objects without a name lookup.
		''' </summary>
		Friend Sub New(ByVal rb As DataRowBuilder)
			MyBase.New(rb)
			Me.m_dtCUSTOMER = CType(Me.Table, clsDtCUSTOMER)
		End Sub

		''' <summary>
		''' The ID column does not allow DBNull, so a plain cast is used. A row whose ID was never
		''' set still throws InvalidCastException here instead of StrongTypingException.
		''' </summary>
		Public Property fldCustomerID() As Long
			Get
				Return CType(Me(Me.m_dtCUSTOMER.fldCustomerIDColumn), Long)
			End Get
			Set(ByVal value As Long)
				Me(Me.m_dtCUSTOMER.fldCustomerIDColumn) = value
			End Set
		End Property

		Public Property fldCustomerCode() As String
			Get
				Return CType(Me(Me.m_dtCUSTOMER.fldCustomerCodeColumn), String)
			End Get
			Set(ByVal value As String)
				Me(Me.m_dtCUSTOMER.fldCustomerCodeColumn) = value
			End Set
		End Property

		Public Property fldCustomerName() As String
			Get
				Return CType(Me(Me.m_dtCUSTOMER.fldCustomerNameColumn), String)
			End Get
			Set(ByVal value As String)
				Me(Me.m_dtCUSTOMER.fldCustomerNameColumn) = value
			End Set
		End Property

		''' <summary>
		''' Nullable string field. Reading DBNull makes the cast throw InvalidCastException, which
		''' is rethrown as StrongTypingException with the original as its inner exception.
		''' </summary>
		Public Property fldCustomerAddress() As String
			Get
				Try
					Return CType(Me(Me.m_dtCUSTOMER.fldCustomerAddressColumn), String)
				Catch e As InvalidCastException
					Throw New StrongTypingException("The value for column 'fldCustomerAddress' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set(ByVal value As String)
				Me(Me.m_dtCUSTOMER.fldCustomerAddressColumn) = value
			End Set
		End Property

		''' <summary>
		''' Callers should test this before reading fldCustomerAddress to avoid the exception path
		''' in its getter.
		''' </summary>
		Public Function IsfldCustomerAddressNull() As Boolean
			Return Me.IsNull(Me.m_dtCUSTOMER.fldCustomerAddressColumn)
		End Function

		''' <summary>
		''' Convert.DBNull is the same DBNull.Value instance, so this marks the field as missing
		''' rather than storing an empty string.
		''' </summary>
		Public Sub SetfldCustomerAddressNull()
			Me(Me.m_dtCUSTOMER.fldCustomerAddressColumn) = System.Convert.DBNull
		End Sub

		''' <summary>
		''' Same pattern as the address field: the getter throws StrongTypingException on DBNull,
		''' IsfldCustomerCityNull tests for it, and SetfldCustomerCityNull stores it.
		''' </summary>
		Public Property fldCustomerCity() As String
			Get
				Try
					Return CType(Me(Me.m_dtCUSTOMER.fldCustomerCityColumn), String)
				Catch e As InvalidCastException
					Throw New StrongTypingException("The value for column 'fldCustomerCity' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set(ByVal value As String)
				Me(Me.m_dtCUSTOMER.fldCustomerCityColumn) = value
			End Set
		End Property

		Public Function IsfldCustomerCityNull() As Boolean
			Return Me.IsNull(Me.m_dtCUSTOMER.fldCustomerCityColumn)
		End Function

		Public Sub SetfldCustomerCityNull()
			Me(Me.m_dtCUSTOMER.fldCustomerCityColumn) = System.Convert.DBNull
		End Sub

		Public Property fldCustomerState() As String
			Get
				Try
					Return CType(Me(Me.m_dtCUSTOMER.fldCustomerStateColumn), String)
				Catch e As InvalidCastException
					Throw New StrongTypingException("The value for column 'fldCustomerState' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set(ByVal value As String)
				Me(Me.m_dtCUSTOMER.fldCustomerStateColumn) = value
			End Set
		End Property

		Public Function IsfldCustomerStateNull() As Boolean
			Return Me.IsNull(Me.m_dtCUSTOMER.fldCustomerStateColumn)
		End Function

		Public Sub SetfldCustomerStateNull()
			Me(Me.m_dtCUSTOMER.fldCustomerStateColumn) = System.Convert.DBNull
		End Sub

		''' <summary>
		''' Postcode is held as a string, so leading zeros and letters are kept as entered; it
		''' follows the same null-handling pattern.
		''' </summary>
		Public Property fldCustomerPostcode() As String
			Get
				Try
					Return CType(Me(Me.m_dtCUSTOMER.fldCustomerPostcodeColumn), String)
				Catch e As InvalidCastException
					Throw New StrongTypingException("The value for column 'fldCustomerPostcode' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set(ByVal value As String)
				Me(Me.m_dtCUSTOMER.fldCustomerPostcodeColumn) = value
			End Set
		End Property

		Public Function IsfldCustomerPostcodeNull() As Boolean
			Return Me.IsNull(Me.m_dtCUSTOMER.fldCustomerPostcodeColumn)
		End Function

		Public Sub SetfldCustomerPostcodeNull()
			Me(Me.m_dtCUSTOMER.fldCustomerPostcodeColumn) = System.Convert.DBNull
		End Sub

		Public Property fldCustomerTel() As String
			Get
				Try
					Return CType(Me(Me.m_dtCUSTOMER.fldCustomerTelColumn), String)
				Catch e As InvalidCastException
					Throw New StrongTypingException("The value for column 'fldCustomerTel' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set(ByVal value As String)
				Me(Me.m_dtCUSTOMER.fldCustomerTelColumn) = value
			End Set
		End Property

		Public Function IsfldCustomerTelNull() As Boolean
			Return Me.IsNull(Me.m_dtCUSTOMER.fldCustomerTelColumn)
		End Function

		Public Sub SetfldCustomerTelNull()
			Me(Me.m_dtCUSTOMER.fldCustomerTelColumn) = System.Convert.DBNull
		End Sub

		''' <summary>
		''' The fax field follows the same pattern, so an empty fax must be tested with
		''' IsfldCustomerFaxNull before its value is read.
		''' </summary>
		Public Property fldCustomerFax() As String
			Get
				Try
					Return CType(Me(Me.m_dtCUSTOMER.fldCustomerFaxColumn), String)
				Catch e As InvalidCastException
					Throw New StrongTypingException("The value for column 'fldCustomerFax' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set(ByVal value As String)
				Me(Me.m_dtCUSTOMER.fldCustomerFaxColumn) = value
			End Set
		End Property

		Public Function IsfldCustomerFaxNull() As Boolean
			Return Me.IsNull(Me.m_dtCUSTOMER.fldCustomerFaxColumn)
		End Function

		Public Sub SetfldCustomerFaxNull()
			Me(Me.m_dtCUSTOMER.fldCustomerFaxColumn) = System.Convert.DBNull
		End Sub

		Public Property fldCustomerEmail() As String
			Get
				Try
					Return CType(Me(Me.m_dtCUSTOMER.fldCustomerEmailColumn), String)
				Catch e As InvalidCastException
					Throw New StrongTypingException("The value for column 'fldCustomerEmail' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set(ByVal value As String)
				Me(Me.m_dtCUSTOMER.fldCustomerEmailColumn) = value
			End Set
		End Property

		Public Function IsfldCustomerEmailNull() As Boolean
			Return Me.IsNull(Me.m_dtCUSTOMER.fldCustomerEmailColumn)
		End Function

		Public Sub SetfldCustomerEmailNull()
			Me(Me.m_dtCUSTOMER.fldCustomerEmailColumn) = System.Convert.DBNull
		End Sub

		''' <summary>
		''' The web field follows the same pattern. The Is/Set helper pair below is the only way
		''' provided to test for or store DBNull without going through the throwing getter.
		''' </summary>
		Public Property fldCustomerWeb() As String
			Get
				Try
					Return CType(Me(Me.m_dtCUSTOMER.fldCustomerWebColumn), String)
				Catch e As InvalidCastException
					Throw New StrongTypingException("The value for column 'fldCustomerWeb' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set(ByVal value As String)
				Me(Me.m_dtCUSTOMER.fldCustomerWebColumn) = value
			End Set
		End Property

		Public Function IsfldCustomerWebNull() As Boolean
			Return Me.IsNull(Me.m_dtCUSTOMER.fldCustomerWebColumn)
		End Function

		''' <summary>
		''' Writes DBNull into the web column. A later read through fldCustomerWeb will then throw
		''' until a string is assigned again.
		''' </summary>
		Public Sub SetfldCustomerWebNull()
			Me(Me.m_dtCUSTOMER.fldCustomerWebColumn) = System.Convert.DBNull
		End Sub

	End Class

End Class

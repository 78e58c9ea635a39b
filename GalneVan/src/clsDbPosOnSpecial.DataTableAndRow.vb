' Defines a strongly typed in-memory table and row for special-price records, an event-argument
' type for row changes, and factories that build SQL parameters for the price and the two flag
' columns. The table builds its seven-column schema once, either through InitClass or by
' re-binding existing columns by name in InitVars. NewRowFromBuilder makes every row it creates a
' clsDrPosOnSpecial, which lets the row properties, indexer and change events cast rows without
' checks. Each row keeps a reference to its table and reads values through that table's cached
' column fields, so those fields must be set before any row accessor runs.
Partial Public NotInheritable Class clsDbPosOnSpecial
	Public Class clsDtPosOnSpecial
		Inherits TypedTableBase(Of clsDrPosOnSpecial)
		''' <summary>
		''' Cached columns used by the row accessors; they stay Nothing until InitClass or InitVars
		''' assigns them.
		''' </summary>
		Private m_dcID As DataColumn
		Private m_dcProductCode As DataColumn
		Private m_dcDateStart As DataColumn
		Private m_dcDateEnd As DataColumn
		Private m_dcPriceIncTax As DataColumn
		Private m_dcEnabled As DataColumn
		Private m_dcIsDeleted As DataColumn

		''' <summary>
		''' BeginInit and EndInit bracket the schema build so the table treats the column additions
		''' as a single initialisation.
		''' </summary>
		Public Sub New()
			TableName = "PosOnSpecial"
			BeginInit()
			InitClass()
			EndInit()
		End Sub

		''' <summary>
		''' Copies table-level settings from an existing table, which must belong to a DataSet
		''' because its DataSet settings are read; CaseSensitive, Locale and Namespace are set here
		''' only when they differ from the DataSet's.
		''' </summary>
		Friend Sub New(ByVal table As DataTable)
			TableName = table.TableName
			If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then CaseSensitive = table.CaseSensitive
			If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then Locale = table.Locale
			If (table.Namespace <> table.DataSet.Namespace) Then Me.Namespace = table.Namespace
			Prefix = table.Prefix
			MinimumCapacity = table.MinimumCapacity
		End Sub

		''' <summary>
		''' The base constructor restores the columns from the serialized data, and InitVars then
		''' finds them by name so the cached fields are not left Nothing.
		''' </summary>
		Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
			InitVars()
		End Sub

		Public ReadOnly Property IDColumn() As DataColumn
			Get
				Return m_dcID
			End Get
		End Property

		Public ReadOnly Property ProductCodeColumn() As DataColumn
			Get
				Return m_dcProductCode
			End Get
		End Property

		Public ReadOnly Property DateStartColumn() As DataColumn
			Get
				Return m_dcDateStart
			End Get
		End Property

		Public ReadOnly Property DateEndColumn() As DataColumn
			Get
				Return m_dcDateEnd
			End Get
		End Property

		Public ReadOnly Property PriceIncTaxColumn() As DataColumn
			Get
				Return m_dcPriceIncTax
			End Get
		End Property

		Public ReadOnly Property EnabledColumn() As DataColumn
			Get
				Return m_dcEnabled
			End Get
		End Property

		Public ReadOnly Property IsDeletedColumn() As DataColumn
			Get
				Return m_dcIsDeleted
			End Get
		End Property

		Public ReadOnly Property Count() As Integer
			Get
				Return Rows.Count
			End Get
		End Property

		''' <summary>
		''' Casts the base row to the typed row; an out-of-range index throws from the Rows
		''' collection.
		''' </summary>
		Public Default ReadOnly Property Item(ByVal index As Integer) As clsDrPosOnSpecial
			Get
				Return CType(Rows(index), clsDrPosOnSpecial)
			End Get
		End Property

		Public Event PosOnSpecialRowChanging As PosOnSpecialRowChangeEventHandler

		Public Event PosOnSpecialRowChanged As PosOnSpecialRowChangeEventHandler

		Public Event PosOnSpecialRowDeleting As PosOnSpecialRowChangeEventHandler

		Public Event PosOnSpecialRowDeleted As PosOnSpecialRowChangeEventHandler
		''' <summary>
		''' The row should come from NewPosOnSpecialRow on this table, since the Rows collection
		''' rejects a row that belongs to another table.
		''' </summary>
		Public Overloads Sub AddPosOnSpecialRow(ByVal row As clsDrPosOnSpecial)
			Rows.Add(row)
		End Sub

		''' <summary>
		''' Values go into ItemArray by position, so their order must match the column order in
		''' InitClass; ID 5 lands in the first column and IsDeleted in the seventh.
		''' </summary>
		Public Overloads Function AddPosOnSpecialRow(ByVal ID As Integer, ByVal ProductCode As String, ByVal DateStart As Date, ByVal DateEnd As Date, ByVal PriceIncTax As Decimal, ByVal Enabled As Boolean, ByVal IsDeleted As Boolean) As clsDrPosOnSpecial
			Dim rowPosOnSpecial As clsDrPosOnSpecial = CType(NewRow, clsDrPosOnSpecial)
			Dim aobjColumnValues() As Object = {ID, ProductCode, DateStart, DateEnd, PriceIncTax, Enabled, IsDeleted}
			rowPosOnSpecial.ItemArray = aobjColumnValues
			Rows.Add(rowPosOnSpecial)
			Return rowPosOnSpecial
		End Function

		''' <summary>
		''' InitVars points the clone's cached fields at the clone's own columns, found by name, so
		''' its rows do not read through the source table's columns.
		''' </summary>
		Public Overrides Function Clone() As DataTable
			Dim objClone As clsDtPosOnSpecial = CType(MyBase.Clone, clsDtPosOnSpecial)
			objClone.InitVars()
			Return objClone
		End Function

		Protected Overrides Function CreateInstance() As DataTable
			Return New clsDtPosOnSpecial
		End Function

		''' <summary>
		''' Looks up each column by its name; a name with no matching column leaves that field
		''' Nothing.
		''' </summary>
		Friend Sub InitVars()
			m_dcID = Columns(clsDbPosOnSpecial.FieldNameID)
			m_dcProductCode = Columns(clsDbPosOnSpecial.FieldNameProductCode)
			m_dcDateStart = Columns(clsDbPosOnSpecial.FieldNameDateStart)
			m_dcDateEnd = Columns(clsDbPosOnSpecial.FieldNameDateEnd)
			m_dcPriceIncTax = Columns(clsDbPosOnSpecial.FieldNamePriceIncTax)
			m_dcEnabled = Columns(clsDbPosOnSpecial.FieldNameEnabled)
			m_dcIsDeleted = Columns(clsDbPosOnSpecial.FieldNameIsDeleted)
		End Sub

		''' <summary>
		''' The order of Columns.Add sets the positions used by the ItemArray overload. Only
		''' DateStart and DateEnd accept DBNull, so every other column needs a value before the row
		''' can be added.
		''' </summary>
		Private Sub InitClass()
			m_dcID = New DataColumn(clsDbPosOnSpecial.FieldNameID, GetType(System.Int32), Nothing, MappingType.Element)
			m_dcID.AllowDBNull = False
			Columns.Add(m_dcID)
			m_dcProductCode = New DataColumn(clsDbPosOnSpecial.FieldNameProductCode, GetType(System.String), Nothing, MappingType.Element)
			m_dcProductCode.AllowDBNull = False
			Columns.Add(m_dcProductCode)
			m_dcDateStart = New DataColumn(clsDbPosOnSpecial.FieldNameDateStart, GetType(System.DateTime), Nothing, MappingType.Element)
			m_dcDateStart.AllowDBNull = True
			Columns.Add(m_dcDateStart)
			m_dcDateEnd = New DataColumn(clsDbPosOnSpecial.FieldNameDateEnd, GetType(System.DateTime), Nothing, MappingType.Element)
			m_dcDateEnd.AllowDBNull = True
			Columns.Add(m_dcDateEnd)
			m_dcPriceIncTax = New DataColumn(clsDbPosOnSpecial.FieldNamePriceIncTax, GetType(System.Decimal), Nothing, MappingType.Element)
			m_dcPriceIncTax.AllowDBNull = False
			Columns.Add(m_dcPriceIncTax)
			m_dcEnabled = New DataColumn(clsDbPosOnSpecial.FieldNameEnabled, GetType(System.Boolean), Nothing, MappingType.Element)
			m_dcEnabled.AllowDBNull = False
			Columns.Add(m_dcEnabled)
			m_dcIsDeleted = New DataColumn(clsDbPosOnSpecial.FieldNameIsDeleted, GetType(System.Boolean), Nothing, MappingType.Element)
			m_dcIsDeleted.AllowDBNull = False
			Columns.Add(m_dcIsDeleted)
		End Sub

		Public Function NewPosOnSpecialRow() As clsDrPosOnSpecial
			Return CType(NewRow, clsDrPosOnSpecial)
		End Function

		''' <summary>
		''' Called by NewRow, this override makes the table create typed rows, which the CType casts
		''' throughout rely on.
		''' </summary>
		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			Return New clsDrPosOnSpecial(builder)
		End Function

		Protected Overrides Function GetRowType() As System.Type
			Return GetType(clsDrPosOnSpecial)
		End Function

		''' <summary>
		''' The base handler runs first and raises the standard event; the typed event is raised
		''' only when a handler is attached, and it carries the cast row and the same action.
		''' </summary>
		Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
			MyBase.OnRowChanged(e)
			If (Not (PosOnSpecialRowChangedEvent) Is Nothing) Then RaiseEvent PosOnSpecialRowChanged(Me, New clsDtPosOnSpecialRowChangeEventArgs(CType(e.Row, clsDrPosOnSpecial), e.Action))
		End Sub

		Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
			MyBase.OnRowChanging(e)
			If (Not (PosOnSpecialRowChangingEvent) Is Nothing) Then RaiseEvent PosOnSpecialRowChanging(Me, New clsDtPosOnSpecialRowChangeEventArgs(CType(e.Row, clsDrPosOnSpecial), e.Action))
		End Sub

		Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
			MyBase.OnRowDeleted(e)
			If (Not (PosOnSpecialRowDeletedEvent) Is Nothing) Then RaiseEvent PosOnSpecialRowDeleted(Me, New clsDtPosOnSpecialRowChangeEventArgs(CType(e.Row, clsDrPosOnSpecial), e.Action))
		End Sub

		''' <summary>
		''' Deleting handlers receive the row before the base table marks it deleted.
		''' </summary>
		Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
			MyBase.OnRowDeleting(e)
			If (Not (PosOnSpecialRowDeletingEvent) Is Nothing) Then RaiseEvent PosOnSpecialRowDeleting(Me, New clsDtPosOnSpecialRowChangeEventArgs(CType(e.Row, clsDrPosOnSpecial), e.Action))
		End Sub

		''' <summary>
		''' Rows.Remove takes the row out of the table entirely rather than marking it deleted, so
		''' no Deleted row remains for an update to act on.
		''' </summary>
		Public Sub RemovePosOnSpecialRow(ByVal row As clsDrPosOnSpecial)
			Rows.Remove(row)
		End Sub

		Public Delegate Sub PosOnSpecialRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtPosOnSpecialRowChangeEventArgs)
	End Class

	Public Class clsDrPosOnSpecial
		Inherits DataRow

		''' <summary>
		''' Set once at construction from the table that built the row, and used by every property
		''' to find its column.
		''' </summary>
		Private m_dtPosOnSpecial As clsDtPosOnSpecial

		Friend Sub New(ByVal rb As DataRowBuilder)
			MyBase.New(rb)
			m_dtPosOnSpecial = CType(Table, clsDtPosOnSpecial)
		End Sub

		''' <summary>
		''' ID disallows DBNull, so the cast fails only on a row whose required values were never
		''' filled in.
		''' </summary>
		Public Property ID() As Integer
			Get
				Return CType(Me(m_dtPosOnSpecial.IDColumn), System.Int32)
			End Get
			Set(ByVal value As Integer)
				Me(m_dtPosOnSpecial.IDColumn) = value
			End Set
		End Property

		Public Property ProductCode() As String
			Get
				Return CType(Me(m_dtPosOnSpecial.ProductCodeColumn), System.String)
			End Get
			Set(ByVal value As String)
				Me(m_dtPosOnSpecial.ProductCodeColumn) = value
			End Set
		End Property

		''' <summary>
		''' A DBNull value makes the cast throw InvalidCastException, which is rethrown as
		''' StrongTypingException; callers should check IsDateStartNull first.
		''' </summary>
		Public Property DateStart() As Date
			Get
				Try
					Return CType(Me(m_dtPosOnSpecial.DateStartColumn), System.DateTime)
				Catch e As InvalidCastException
					Throw New StrongTypingException("The value for column 'DateStart' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set(ByVal value As Date)
				Me(m_dtPosOnSpecial.DateStartColumn) = value
			End Set
		End Property

		Public Function IsDateStartNull() As Boolean
			Return IsNull(m_dtPosOnSpecial.DateStartColumn)
		End Function

		''' <summary>
		''' Stores DBNull, which this column allows, so afterwards IsDateStartNull returns True and
		''' the DateStart getter throws.
		''' </summary>
		Public Sub SetDateStartNull()
			Me(m_dtPosOnSpecial.DateStartColumn) = System.Convert.DBNull
		End Sub

		''' <summary>
		''' Behaves like DateStart: it throws StrongTypingException when the value is DBNull, so
		''' check IsDateEndNull before reading.
		''' </summary>
		Public Property DateEnd() As Date
			Get
				Try
					Return CType(Me(m_dtPosOnSpecial.DateEndColumn), System.DateTime)
				Catch e As InvalidCastException
					Throw New StrongTypingException("The value for column 'DateEnd' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set(ByVal value As Date)
				Me(m_dtPosOnSpecial.DateEndColumn) = value
			End Set
		End Property

		Public Function IsDateEndNull() As Boolean
			Return IsNull(m_dtPosOnSpecial.DateEndColumn)
		End Function

		Public Sub SetDateEndNull()
			Me(m_dtPosOnSpecial.DateEndColumn) = System.Convert.DBNull
		End Sub

		Public Property PriceIncTax() As Decimal
			Get
				Return CType(Me(m_dtPosOnSpecial.PriceIncTaxColumn), System.Decimal)
			End Get
			Set(ByVal value As Decimal)
				Me(m_dtPosOnSpecial.PriceIncTaxColumn) = value
			End Set
		End Property

		Public Property Enabled() As Boolean
			Get
				Return CType(Me(m_dtPosOnSpecial.EnabledColumn), System.Boolean)
			End Get
			Set(ByVal value As Boolean)
				Me(m_dtPosOnSpecial.EnabledColumn) = value
			End Set
		End Property

		Public Property IsDeleted() As Boolean
			Get
				Return CType(Me(m_dtPosOnSpecial.IsDeletedColumn), System.Boolean)
			End Get
			Set(ByVal value As Boolean)
				Me(m_dtPosOnSpecial.IsDeletedColumn) = value
			End Set
		End Property
	End Class
	Public Class clsDtPosOnSpecialRowChangeEventArgs
		Inherits EventArgs

		''' <summary>
		''' Both values are set once in the constructor and only exposed read-only, so handlers
		''' cannot replace the row or the action.
		''' </summary>
		Private eventRow As clsDrPosOnSpecial
		Private eventAction As DataRowAction

		Public Sub New(ByVal row As clsDrPosOnSpecial, ByVal action As DataRowAction)
			Me.eventRow = row
			Me.eventAction = action
		End Sub

		Public ReadOnly Property Row() As clsDrPosOnSpecial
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

	Friend Shared Function ParamPriceIncTax(decPriceIncTax As Decimal) As SqlClient.SqlParameter
		Return New SqlClient.SqlParameter With {
			.ParameterName = "@PriceIncTax",
			.SqlDbType = SqlDbType.Decimal,
			.Value = decPriceIncTax
		}
	End Function

	Friend Shared Function ParamEnabled(blnEnabled As Boolean) As SqlClient.SqlParameter
		Return New SqlClient.SqlParameter With {
			.ParameterName = "@Enabled",
			.SqlDbType = SqlDbType.Bit,
			.Value = blnEnabled
		}
	End Function

	Friend Shared Function ParamIsDeleted(blnIsDeleted As Boolean) As SqlClient.SqlParameter
		Return New SqlClient.SqlParameter With {
			.ParameterName = "@IsDeleted",
			.SqlDbType = SqlDbType.Bit,
			.Value = blnIsDeleted
		}
	End Function
End Class

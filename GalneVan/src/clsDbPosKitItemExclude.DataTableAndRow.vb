' Builds the SqlClient parameters and the typed in-memory table and row for records that hold an
' ID, a kit item ID, a product code, an active flag, and created and modified times. Each Param
' function turns one .NET value into a typed SQL parameter, sending DBNull when the value is
' absent. LikeParamProductCode instead turns a code into an escaped contains-pattern.
' clsDtPosKitItemExclude creates six columns in a fixed order, caches them in fields, and produces
' clsDrPosKitItemExclude rows through NewRowFromBuilder. Each row reads and writes its cells
' through the owning table's cached columns, and the table's row-event overrides wrap base
' notifications in clsDtPosKitItemExcludeRowChangeEventArgs before raising its typed events.
Partial Public NotInheritable Class clsDbPosKitItemExclude

	''' <summary>
	''' An empty Nullable becomes DBNull.Value, so the parameter sends SQL NULL; a present value is
	''' sent as that Guid.
	''' </summary>
	Friend Shared Function ParamPosKitItemID(ByVal guidPosKitItemID As System.Nullable(Of Guid)) As SqlClient.SqlParameter
		Dim sqlparamPosKitItemID As New SqlClient.SqlParameter
		sqlparamPosKitItemID.ParameterName = "@PosKitItemID"
		sqlparamPosKitItemID.SqlDbType = SqlDbType.UniqueIdentifier

		If guidPosKitItemID.HasValue = False Then
			sqlparamPosKitItemID.Value = DBNull.Value
		Else
			sqlparamPosKitItemID.Value = guidPosKitItemID
		End If

		Return sqlparamPosKitItemID
	End Function

	''' <summary>
	''' Only Nothing becomes DBNull; an empty string is sent as an empty NVarChar value, not as
	''' NULL.
	''' </summary>
	Friend Shared Function ParamProductCode(ByVal strProductCode As String) As SqlClient.SqlParameter
		Dim sqlparamProductCode As New SqlClient.SqlParameter
		sqlparamProductCode.ParameterName = "@ProductCode"
		sqlparamProductCode.SqlDbType = SqlDbType.NVarChar

		If strProductCode Is Nothing Then
			sqlparamProductCode.Value = DBNull.Value
		Else
			sqlparamProductCode.Value = strProductCode
		End If

		Return sqlparamProductCode
	End Function

	Friend Shared Function LikeParamProductCode(ByVal strProductCode As String) As SqlClient.SqlParameter
		Dim sqlparamProductCode As New SqlClient.SqlParameter
		sqlparamProductCode.ParameterName = "@ProductCode"
		sqlparamProductCode.SqlDbType = SqlDbType.NVarChar

		' The code is wrapped in % wildcards for a contains-match, and any literal [, % or _ is
		' bracketed so it matches itself. For example, "10%" becomes "%10[%]%". strProductCode must not be
		' Nothing, because Replace would then throw.
		sqlparamProductCode.Value = "%" & strProductCode.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"

		Return sqlparamProductCode
	End Function

	''' <summary>
	''' An empty Nullable becomes DBNull, never False; a present value is sent as a Bit.
	''' </summary>
	Friend Shared Function ParamPosKitItemExcludeIsActive(ByVal blnPosKitItemExcludeIsActive As System.Nullable(Of Boolean)) As SqlClient.SqlParameter
		Dim sqlparamPosKitItemExcludeIsActive As New SqlClient.SqlParameter
		sqlparamPosKitItemExcludeIsActive.ParameterName = "@PosKitItemExcludeIsActive"
		sqlparamPosKitItemExcludeIsActive.SqlDbType = SqlDbType.Bit

		If blnPosKitItemExcludeIsActive.HasValue = False Then
			sqlparamPosKitItemExcludeIsActive.Value = DBNull.Value
		Else
			sqlparamPosKitItemExcludeIsActive.Value = blnPosKitItemExcludeIsActive
		End If

		Return sqlparamPosKitItemExcludeIsActive
	End Function

	''' <summary>
	''' SqlDbType.DateTime maps to SQL datetime, whose range starts in the year 1753, so an earlier
	''' value such as Date.MinValue fails when the command runs. An absent value becomes DBNull.
	''' </summary>
	Friend Shared Function ParamPosKitItemExcludeCreated(ByVal dtPosKitItemExcludeCreated As System.Nullable(Of Date)) As SqlClient.SqlParameter
		Dim sqlparamPosKitItemExcludeCreated As New SqlClient.SqlParameter
		sqlparamPosKitItemExcludeCreated.ParameterName = "@PosKitItemExcludeCreated"
		sqlparamPosKitItemExcludeCreated.SqlDbType = SqlDbType.DateTime

		If dtPosKitItemExcludeCreated.HasValue = False Then
			sqlparamPosKitItemExcludeCreated.Value = DBNull.Value
		Else
			sqlparamPosKitItemExcludeCreated.Value = dtPosKitItemExcludeCreated
		End If

		Return sqlparamPosKitItemExcludeCreated
	End Function

	Friend Shared Function ParamPosKitItemExcludeModified(ByVal dtPosKitItemExcludeModified As System.Nullable(Of Date)) As SqlClient.SqlParameter
		Dim sqlparamPosKitItemExcludeModified As New SqlClient.SqlParameter
		sqlparamPosKitItemExcludeModified.ParameterName = "@PosKitItemExcludeModified"
		sqlparamPosKitItemExcludeModified.SqlDbType = SqlDbType.DateTime

		If dtPosKitItemExcludeModified.HasValue = False Then
			sqlparamPosKitItemExcludeModified.Value = DBNull.Value
		Else
			sqlparamPosKitItemExcludeModified.Value = dtPosKitItemExcludeModified
		End If

		Return sqlparamPosKitItemExcludeModified
	End Function

	''' <summary>
	''' The cached column fields must refer to this instance's own columns, so the serialization
	''' constructor and Clone both call InitVars to rebind them by name.
	''' </summary>
	Public Class clsDtPosKitItemExclude
		Inherits TypedTableBase(Of clsDrPosKitItemExclude)

		''' <summary>
		''' Filled by InitClass or InitVars; the row accessors index cells through these fields
		''' instead of looking columns up by name on each access.
		''' </summary>
		Private m_dcPosKitItemExcludeID As DataColumn
		Private m_dcPosKitItemID As DataColumn
		Private m_dcProductCode As DataColumn
		Private m_dcPosKitItemExcludeIsActive As DataColumn
		Private m_dcPosKitItemExcludeCreated As DataColumn
		Private m_dcPosKitItemExcludeModified As DataColumn

		''' <summary>
		''' BeginInit and EndInit bracket the column setup, so the table stays in its initialising
		''' state while InitClass adds the six columns.
		''' </summary>
		Public Sub New()
			MyBase.New()
			Me.TableName = "PosKitItemExclude"
			Me.BeginInit()
			InitClass()
			Me.EndInit()
		End Sub

		''' <summary>
		''' Copies settings only; no columns are created, and the column fields stay Nothing. table
		''' must belong to a DataSet, because its DataSet properties are read. CaseSensitive, Locale
		''' and Namespace are copied only when they differ from that DataSet's values.
		''' </summary>
		Friend Sub New(ByVal table As DataTable)
			MyBase.New()
			Me.TableName = table.TableName
			If table.CaseSensitive <> table.DataSet.CaseSensitive Then
				Me.CaseSensitive = table.CaseSensitive
			End If
			If table.Locale.ToString <> table.DataSet.Locale.ToString Then
				Me.Locale = table.Locale
			End If
			If table.Namespace <> table.DataSet.Namespace Then
				Me.Namespace = table.Namespace
			End If
			Me.Prefix = table.Prefix
			Me.MinimumCapacity = table.MinimumCapacity
		End Sub

		''' <summary>
		''' The base constructor restores the serialized columns, and InitVars then binds the cached
		''' fields to them by name.
		''' </summary>
		Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
			InitVars()
		End Sub

		Public ReadOnly Property PosKitItemExcludeIDColumn() As DataColumn
			Get
				Return m_dcPosKitItemExcludeID
			End Get
		End Property

		Public ReadOnly Property PosKitItemIDColumn() As DataColumn
			Get
				Return m_dcPosKitItemID
			End Get
		End Property

		Public ReadOnly Property ProductCodeColumn() As DataColumn
			Get
				Return m_dcProductCode
			End Get
		End Property

		Public ReadOnly Property PosKitItemExcludeIsActiveColumn() As DataColumn
			Get
				Return m_dcPosKitItemExcludeIsActive
			End Get
		End Property

		Public ReadOnly Property PosKitItemExcludeCreatedColumn() As DataColumn
			Get
				Return m_dcPosKitItemExcludeCreated
			End Get
		End Property

		Public ReadOnly Property PosKitItemExcludeModifiedColumn() As DataColumn
			Get
				Return m_dcPosKitItemExcludeModified
			End Get
		End Property

		''' <summary>
		''' Counts Rows, which still includes rows marked Deleted until their changes are accepted.
		''' </summary>
		Public ReadOnly Property Count() As Integer
			Get
				Return Me.Rows.Count
			End Get
		End Property

		''' <summary>
		''' Indexes Rows by position and casts the result; an index outside 0 to Count - 1 throws
		''' from Rows.
		''' </summary>
		Default Public ReadOnly Property Item(ByVal index As Integer) As clsDrPosKitItemExclude
			Get
				Return CType(Me.Rows(index), clsDrPosKitItemExclude)
			End Get
		End Property

		Public Event PosKitItemExcludeRowChanging As PosKitItemExcludeRowChangeEventHandler

		Public Event PosKitItemExcludeRowChanged As PosKitItemExcludeRowChangeEventHandler

		Public Event PosKitItemExcludeRowDeleting As PosKitItemExcludeRowChangeEventHandler

		Public Event PosKitItemExcludeRowDeleted As PosKitItemExcludeRowChangeEventHandler

		Public Overloads Sub AddPosKitItemExcludeRow(ByVal row As clsDrPosKitItemExclude)
			Me.Rows.Add(row)
		End Sub

		''' <summary>
		''' The array order must match the column order set in InitClass (ID, kit item ID, product
		''' code, active flag, created, modified), because ItemArray fills columns by position. This
		''' overload takes non-Nullable arguments, so it cannot store DBNull; use
		''' NewPosKitItemExcludeRow with the SetXNull methods for that.
		''' </summary>
		Public Overloads Function AddPosKitItemExcludeRow(ByVal PosKitItemExcludeID As Guid, ByVal PosKitItemID As Guid, ByVal ProductCode As String, ByVal PosKitItemExcludeIsActive As Boolean, ByVal PosKitItemExcludeCreated As Date, ByVal PosKitItemExcludeModified As Date) As clsDrPosKitItemExclude
			Dim rowclsDrPosKitItemExclude As clsDrPosKitItemExclude = CType(Me.NewRow, clsDrPosKitItemExclude)
			Dim columnValuesArray() As Object = New Object() {PosKitItemExcludeID, PosKitItemID, ProductCode, PosKitItemExcludeIsActive, PosKitItemExcludeCreated, PosKitItemExcludeModified}
			rowclsDrPosKitItemExclude.ItemArray = columnValuesArray
			Me.Rows.Add(rowclsDrPosKitItemExclude)
			Return rowclsDrPosKitItemExclude
		End Function

		''' <summary>
		''' MyBase.Clone builds the new table through CreateInstance and copies the schema. InitVars
		''' then rebinds the clone's cached fields to the clone's own columns.
		''' </summary>
		Public Overrides Function Clone() As DataTable
			Dim cln As clsDtPosKitItemExclude = CType(MyBase.Clone, clsDtPosKitItemExclude)
			cln.InitVars()
			Return cln
		End Function

		''' <summary>
		''' Returning this type makes base-created copies such as Clone produce a
		''' clsDtPosKitItemExclude rather than a plain DataTable.
		''' </summary>
		Protected Overrides Function CreateInstance() As DataTable
			Return New clsDtPosKitItemExclude
		End Function

		''' <summary>
		''' Looks each column up by its FieldName value. A name missing from Columns leaves its
		''' field Nothing, and any accessor that uses that field then fails.
		''' </summary>
		Friend Sub InitVars()
			m_dcPosKitItemExcludeID = Me.Columns(FieldNamePosKitItemExcludeID)
			m_dcPosKitItemID = Me.Columns(FieldNamePosKitItemID)
			m_dcProductCode = Me.Columns(FieldNameProductCode)
			m_dcPosKitItemExcludeIsActive = Me.Columns(FieldNamePosKitItemExcludeIsActive)
			m_dcPosKitItemExcludeCreated = Me.Columns(FieldNamePosKitItemExcludeCreated)
			m_dcPosKitItemExcludeModified = Me.Columns(FieldNamePosKitItemExcludeModified)
		End Sub

		''' <summary>
		''' Only PosKitItemExcludeID disallows DBNull, while the other five columns accept it; this
		''' is why the row class offers IsXNull and SetXNull for each of those five.
		''' </summary>
		Private Sub InitClass()
			m_dcPosKitItemExcludeID = New DataColumn(FieldNamePosKitItemExcludeID, GetType(Guid), Nothing, MappingType.Element)
			m_dcPosKitItemExcludeID.AllowDBNull = False
			Me.Columns.Add(m_dcPosKitItemExcludeID)

			m_dcPosKitItemID = New DataColumn(FieldNamePosKitItemID, GetType(Guid), Nothing, MappingType.Element)
			m_dcPosKitItemID.AllowDBNull = True
			Me.Columns.Add(m_dcPosKitItemID)

			m_dcProductCode = New DataColumn(FieldNameProductCode, GetType(String), Nothing, MappingType.Element)
			m_dcProductCode.AllowDBNull = True
			Me.Columns.Add(m_dcProductCode)

			m_dcPosKitItemExcludeIsActive = New DataColumn(FieldNamePosKitItemExcludeIsActive, GetType(Boolean), Nothing, MappingType.Element)
			m_dcPosKitItemExcludeIsActive.AllowDBNull = True
			Me.Columns.Add(m_dcPosKitItemExcludeIsActive)

			m_dcPosKitItemExcludeCreated = New DataColumn(FieldNamePosKitItemExcludeCreated, GetType(Date), Nothing, MappingType.Element)
			m_dcPosKitItemExcludeCreated.AllowDBNull = True
			Me.Columns.Add(m_dcPosKitItemExcludeCreated)

			m_dcPosKitItemExcludeModified = New DataColumn(FieldNamePosKitItemExcludeModified, GetType(Date), Nothing, MappingType.Element)
			m_dcPosKitItemExcludeModified.AllowDBNull = True
			Me.Columns.Add(m_dcPosKitItemExcludeModified)

		End Sub

		''' <summary>
		''' NewRow goes through NewRowFromBuilder, so the result is a detached
		''' clsDrPosKitItemExclude. It joins the table only after being added with
		''' AddPosKitItemExcludeRow.
		''' </summary>
		Public Function NewPosKitItemExcludeRow() As clsDrPosKitItemExclude
			Return CType(Me.NewRow, clsDrPosKitItemExclude)
		End Function

		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			Return New clsDrPosKitItemExclude(builder)
		End Function

		Protected Overrides Function GetRowType() As System.Type
			Return GetType(clsDrPosKitItemExclude)
		End Function

		''' <summary>
		''' The base handler runs first, and the typed event is raised only when
		''' PosKitItemExcludeRowChangedEvent, the event's backing delegate, has a subscriber. The
		''' three overrides below follow the same pattern.
		''' </summary>
		Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
			MyBase.OnRowChanged(e)
			If Not (PosKitItemExcludeRowChangedEvent Is Nothing) Then
				RaiseEvent PosKitItemExcludeRowChanged(Me, New clsDtPosKitItemExcludeRowChangeEventArgs(CType(e.Row, clsDrPosKitItemExclude), e.Action))
			End If
		End Sub

		Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
			MyBase.OnRowChanging(e)
			If Not (PosKitItemExcludeRowChangingEvent Is Nothing) Then
				RaiseEvent PosKitItemExcludeRowChanging(Me, New clsDtPosKitItemExcludeRowChangeEventArgs(CType(e.Row, clsDrPosKitItemExclude), e.Action))
			End If
		End Sub

		Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
			MyBase.OnRowDeleted(e)
			If Not (PosKitItemExcludeRowDeletedEvent Is Nothing) Then
				RaiseEvent PosKitItemExcludeRowDeleted(Me, New clsDtPosKitItemExcludeRowChangeEventArgs(CType(e.Row, clsDrPosKitItemExclude), e.Action))
			End If
		End Sub

		Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
			MyBase.OnRowDeleting(e)
			If Not (PosKitItemExcludeRowDeletingEvent Is Nothing) Then
				RaiseEvent PosKitItemExcludeRowDeleting(Me, New clsDtPosKitItemExcludeRowChangeEventArgs(CType(e.Row, clsDrPosKitItemExclude), e.Action))
			End If
		End Sub

		''' <summary>
		''' Rows.Remove takes the row out of the table outright instead of leaving it marked
		''' Deleted, so a later update sees no delete for it.
		''' </summary>
		Public Sub RemovePosKitItemExcludeRow(ByVal row As clsDrPosKitItemExclude)
			Me.Rows.Remove(row)
		End Sub

		Public Delegate Sub PosKitItemExcludeRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtPosKitItemExcludeRowChangeEventArgs)

	End Class

	''' <summary>
	''' Each row keeps its owning table to reach the cached columns. Getters for the nullable
	''' columns throw StrongTypingException on DBNull, so check the matching IsXNull first.
	''' </summary>
	Public Class clsDrPosKitItemExclude
		Inherits DataRow

		Private m_dtPosKitItemExclude As clsDtPosKitItemExclude

		''' <summary>
		''' The cast expects the builder to belong to a clsDtPosKitItemExclude, which holds for rows
		''' made through NewRowFromBuilder.
		''' </summary>
		Friend Sub New(ByVal rb As DataRowBuilder)
			MyBase.New(rb)
			Me.m_dtPosKitItemExclude = CType(Me.Table, clsDtPosKitItemExclude)
		End Sub

		''' <summary>
		''' Unlike the other getters, this one has no StrongTypingException wrapper; its column is
		''' declared not to allow DBNull.
		''' </summary>
		Public Property PosKitItemExcludeID() As Guid
			Get
				Dim value As Object = Me(Me.m_dtPosKitItemExclude.PosKitItemExcludeIDColumn)
				If value Is Nothing Then
					Return CType(Nothing, Guid)
				Else
					Return CType(value, Guid)
				End If
			End Get
			Set(ByVal value As Guid)
				Me(Me.m_dtPosKitItemExclude.PosKitItemExcludeIDColumn) = value
			End Set
		End Property

		Public Property PosKitItemID() As Guid
			Get
				' A DBNull cell fails the cast to Guid with InvalidCastException. That exception
				' is rethrown as StrongTypingException, with the original kept as the inner
				' exception.
				Try
					Dim value As Object = Me(Me.m_dtPosKitItemExclude.PosKitItemIDColumn)
					If value Is Nothing Then
						Return CType(Nothing, Guid)
					Else
						Return CType(value, Guid)
					End If
				Catch e As InvalidCastException
					Throw New StrongTypingException("The value for column 'PosKitItemID' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set(ByVal value As Guid)
				Me(Me.m_dtPosKitItemExclude.PosKitItemIDColumn) = value
			End Set
		End Property

		Public Function IsPosKitItemIDNull() As Boolean
			Return Me.IsNull(Me.m_dtPosKitItemExclude.PosKitItemIDColumn)
		End Function

		''' <summary>
		''' System.Convert.DBNull is the same DBNull.Value that the Param functions send, and it
		''' marks the cell as database NULL.
		''' </summary>
		Public Sub SetPosKitItemIDNull()
			Me(Me.m_dtPosKitItemExclude.PosKitItemIDColumn) = System.Convert.DBNull
		End Sub

		Public Property ProductCode() As String
			Get
				Try
					' Reading a DBNull code throws StrongTypingException rather than returning
					' Nothing.
					Return CType(Me(Me.m_dtPosKitItemExclude.ProductCodeColumn), String)
				Catch e As InvalidCastException
					Throw New StrongTypingException("The value for column 'ProductCode' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set(ByVal value As String)
				Me(Me.m_dtPosKitItemExclude.ProductCodeColumn) = value
			End Set
		End Property

		Public Function IsProductCodeNull() As Boolean
			Return Me.IsNull(Me.m_dtPosKitItemExclude.ProductCodeColumn)
		End Function

		Public Sub SetProductCodeNull()
			Me(Me.m_dtPosKitItemExclude.ProductCodeColumn) = System.Convert.DBNull
		End Sub

		Public Property PosKitItemExcludeIsActive() As Boolean
			Get
				Try
					' A DBNull flag throws StrongTypingException instead of reading as False.
					Return CType(Me(Me.m_dtPosKitItemExclude.PosKitItemExcludeIsActiveColumn), Boolean)
				Catch e As InvalidCastException
					Throw New StrongTypingException("The value for column 'PosKitItemExcludeIsActive' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set(ByVal value As Boolean)
				Me(Me.m_dtPosKitItemExclude.PosKitItemExcludeIsActiveColumn) = value
			End Set
		End Property

		Public Function IsPosKitItemExcludeIsActiveNull() As Boolean
			Return Me.IsNull(Me.m_dtPosKitItemExclude.PosKitItemExcludeIsActiveColumn)
		End Function

		Public Sub SetPosKitItemExcludeIsActiveNull()
			Me(Me.m_dtPosKitItemExclude.PosKitItemExcludeIsActiveColumn) = System.Convert.DBNull
		End Sub

		Public Property PosKitItemExcludeCreated() As Date
			Get
				Try
					' A DBNull date throws StrongTypingException rather than returning
					' Date.MinValue; PosKitItemExcludeModified below behaves the same way.
					Return CType(Me(Me.m_dtPosKitItemExclude.PosKitItemExcludeCreatedColumn), Date)
				Catch e As InvalidCastException
					Throw New StrongTypingException("The value for column 'PosKitItemExcludeCreated' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set(ByVal value As Date)
				Me(Me.m_dtPosKitItemExclude.PosKitItemExcludeCreatedColumn) = value
			End Set
		End Property

		Public Function IsPosKitItemExcludeCreatedNull() As Boolean
			Return Me.IsNull(Me.m_dtPosKitItemExclude.PosKitItemExcludeCreatedColumn)
		End Function

		Public Sub SetPosKitItemExcludeCreatedNull()
			Me(Me.m_dtPosKitItemExclude.PosKitItemExcludeCreatedColumn) = System.Convert.DBNull
		End Sub

		Public Property PosKitItemExcludeModified() As Date
			Get
				Try
					Return CType(Me(Me.m_dtPosKitItemExclude.PosKitItemExcludeModifiedColumn), Date)
				Catch e As InvalidCastException
					Throw New StrongTypingException("The value for column 'PosKitItemExcludeModified' in table 'dtDataTable' is DBNull.", e)
				End Try
			End Get
			Set(ByVal value As Date)
				Me(Me.m_dtPosKitItemExclude.PosKitItemExcludeModifiedColumn) = value
			End Set
		End Property

		Public Function IsPosKitItemExcludeModifiedNull() As Boolean
			Return Me.IsNull(Me.m_dtPosKitItemExclude.PosKitItemExcludeModifiedColumn)
		End Function

		Public Sub SetPosKitItemExcludeModifiedNull()
			Me(Me.m_dtPosKitItemExclude.PosKitItemExcludeModifiedColumn) = System.Convert.DBNull
		End Sub
	End Class

	''' <summary>
	''' Read-only pair of the affected row and its DataRowAction, built by the table's four
	''' row-event overrides.
	''' </summary>
	Public Class clsDtPosKitItemExcludeRowChangeEventArgs
		Inherits System.EventArgs

		Private eventRow As clsDrPosKitItemExclude
		Private eventAction As DataRowAction

		Public Sub New(ByVal row As clsDrPosKitItemExclude, ByVal action As DataRowAction)
			MyBase.New()
			Me.eventRow = row
			Me.eventAction = action
		End Sub

		Public ReadOnly Property Row() As clsDrPosKitItemExclude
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

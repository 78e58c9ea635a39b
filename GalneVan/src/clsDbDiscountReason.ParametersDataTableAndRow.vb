' Reads and deletes rows of the DiscountReason table and holds a typed in-memory copy of it. The
' two Delete overloads run parameterized DELETE statements on a connection and transaction that
' the caller supplies. The Param helpers build the SqlParameter objects that those overloads and
' the two lookup functions take as filters. The lookups turn the same parameters into a
' DataTable.Select expression over a clsDtDiscountReason, returning either the first matching row
' or a new table of copied rows. clsDtDiscountReason builds three non-null columns, creates
' clsDrDiscountReason rows, and re-raises row change events as typed events that carry
' clsDtDiscountReasonRowChangeEventArgs.
Imports System.Data.SqlClient
Imports System.Runtime.Serialization

Partial Public NotInheritable Class clsDbDiscountReason

#Region "table DiscountReason"

#Region "Delete"

	''' <summary>
	''' Delete one row of [DiscountReason] by calling DELETE statement
	''' </summary>
	Friend Shared Sub Delete(scConnection As SqlConnection, stTransaction As SqlTransaction, lngfldDiscountResonID As Long)

		' The trace object spans the whole call, and failures are reported to it before being
		' rethrown.
		Using clsPerformanceTrace As New modPerformance.TraceObject()

			Try

				Dim strSQL As String

				strSQL = "DELETE FROM [DiscountReason] WHERE [fldDiscountResonID] = @fldDiscountResonID"
				' Runs on the caller's connection and transaction, so the connection must already
				' be open and the delete commits or rolls back with the caller's other work; the
				' timeout is 60 seconds.
				Using cmdDelete As New SqlCommand(strSQL, scConnection, stTransaction)
					cmdDelete.CommandTimeout = 60

					cmdDelete.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)
					cmdDelete.ExecuteNonQuery()
				End Using

			Catch threx As Threading.ThreadAbortException
				' A thread abort is traced and rethrown as is, so the general handler below never
				' wraps it.
				clsPerformanceTrace.Exception(threx)
				Throw
			Catch ex As Exception
				clsPerformanceTrace.Exception(ex)
				' Any other failure, including a database error, is wrapped in an
				' ApplicationException whose message starts with the method name and keeps the
				' original as InnerException.
				Throw New ApplicationException("clsDbDiscountReason.Delete: Error deleting data from table ""DiscountReason"": " + ex.Message, ex)
			End Try

		End Using

	End Sub	 'Delete

	''' <summary>
	''' Delete a set of rows of [DiscountReason] by calling DELETE statement
	''' </summary>
	Friend Shared Sub Delete(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)

		Using clsPerformanceTrace As New modPerformance.TraceObject()

			Try

				Dim strSQL As String
				Dim spParam As SqlParameter
				Dim strConditionList As New List(Of String)

				' With no parameters no WHERE clause is appended, so the statement removes every
				' row in the table.
				strSQL = "DELETE FROM [DiscountReason]"

				' Build WHERE clause out of the parameters that are passed in
				For Each spParam In aspParams

					' The name must start with '@' because, once the '@' is stripped, it doubles
					' as the column name in the condition.
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
					End If

					' For @fldDiscountResonActive this adds "[fldDiscountResonActive] =
					' @fldDiscountResonActive"; Trim removes '@' from both ends of the name.
					strConditionList.Add("[" + spParam.ParameterName.Trim(New Char() {"@"c}) + "] = " + spParam.ParameterName)
				Next
				If strConditionList.Count > 0 Then
					' Conditions are joined with AND, so two parameters give " WHERE
					' [fldDiscountResonID] = @fldDiscountResonID AND [fldDiscountResonActive] =
					' @fldDiscountResonActive" and a row is deleted only when every condition
					' holds.
					strSQL += " WHERE " + Join(strConditionList.ToArray, " AND ")
				End If

				Using cmdDelete As New SqlCommand(strSQL, scConnection, stTransaction)
					cmdDelete.CommandTimeout = 60

					' The same parameter objects supply the values for the placeholders built
					' above; a SqlParameter can belong to only one parameter collection, so each
					' call needs fresh parameter objects.
					cmdDelete.Parameters.AddRange(aspParams)

					cmdDelete.ExecuteNonQuery()
				End Using

			Catch threx As Threading.ThreadAbortException
				clsPerformanceTrace.Exception(threx)
				Throw
			Catch ex As Exception
				clsPerformanceTrace.Exception(ex)
				Throw New ApplicationException("clsDbDiscountReason.Delete: Error deleting data from table ""DiscountReason"": " + ex.Message, ex)
			End Try

		End Using

	End Sub	 'Delete

	''' <summary>
	''' Returns a corresponding data row from a data table, matching with a set of parameters passed in
	''' </summary>
	Friend Shared Function LookupDataRowFromTable(dtTable As clsDbDiscountReason.clsDtDiscountReason, ParamArray aspParams() As SqlParameter) As clsDbDiscountReason.clsDrDiscountReason

		Using clsPerformanceTrace As New modPerformance.TraceObject()

			Dim lstrConditionList As New List(Of String)

			Try

				Dim spParam As SqlParameter
				Dim drRows() As clsDbDiscountReason.clsDrDiscountReason

				' Build WHERE clause out of the parameters that are passed in
				For Each spParam In aspParams

					' As in Delete, the name without its '@' is used as the column name in the
					' filter expression.
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
					End If

					' The runtime type of the value picks the literal syntax. String is tested
					' first, so a numeric-looking string such as "5" is still quoted, and quotes
					' are doubled: "Staff's" becomes fldDiscountResonDescription = 'Staff''s'.
					If TypeOf (spParam.Value) Is String Then
						lstrConditionList.Add(spParam.ParameterName.Substring(1) + " = '" + CStr(spParam.Value).Replace("'", "''") + "'")
					ElseIf TypeOf (spParam.Value) Is Boolean Then
						lstrConditionList.Add(spParam.ParameterName.Substring(1) + " = " + CStr(CBool(spParam.Value)))
					ElseIf TypeOf (spParam.Value) Is DateTime Then
						' Dates use the filter expression's #...# literal in invariant
						' month/day/year order with seven fractional second digits, so the thread
						' culture does not change the text.
						lstrConditionList.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) + " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
					ElseIf IsNumeric(spParam.Value) Then
						' Invariant formatting keeps the decimal separator a period, so 2.5 is
						' written as 2.5 whatever the thread culture.
						lstrConditionList.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) + " = {0}", spParam.Value))
					ElseIf TypeOf (spParam.Value) Is Guid Then
						' Note that a DataTable's .Select does not support LIKE or = on binary fields, so only do exact matches
						lstrConditionList.Add(spParam.ParameterName.Substring(1) + " = '" + spParam.Value.ToString + "'")
					Else
						' Any other type, such as DBNull, is rejected; a value of Nothing fails on
						' GetType instead and is wrapped by the general handler below.
						Throw New ApplicationException("Cannot select by data type '" + spParam.Value.GetType.ToString + "' on field [" + spParam.ParameterName.Substring(1) + "]")
					End If
				Next

				' An empty condition list gives Select an empty filter, which returns all rows.
				' The cast works because GetRowType makes Select build a clsDrDiscountReason
				' array.
				drRows = CType(dtTable.Select(String.Join(" AND ", lstrConditionList.ToArray)), clsDbDiscountReason.clsDrDiscountReason())

				' Only the first match in the table's row order is returned; Nothing means no row
				' matched.
				If drRows Is Nothing OrElse drRows.Length = 0 Then
					Return Nothing
				End If

				Return drRows(0)

			Catch threx As Threading.ThreadAbortException
				' Thread aborts pass through untraced and unwrapped.
				Throw
			Catch ex As Exception
				clsPerformanceTrace.Exception(ex)
				Throw New ApplicationException("clsDbDiscountReason.LookupDataRowFromTable: Error filtering data in table ""DiscountReason"": " + ex.Message, ex)
			End Try

		End Using

	End Function


	''' <summary>
	''' Returns a corresponding data table, matching with a set of parameters passed in
	''' </summary>
	Friend Shared Function LookupDataTableFromTable(dtTable As clsDbDiscountReason.clsDtDiscountReason, ParamArray aspParams() As SqlParameter) As clsDbDiscountReason.clsDtDiscountReason

		Using clsPerformanceTrace As New modPerformance.TraceObject()

			Dim lstrConditionList As New List(Of String)
			Dim spParam As SqlParameter
			Dim drRows() As clsDbDiscountReason.clsDrDiscountReason
			Dim drRow As clsDbDiscountReason.clsDrDiscountReason
			Dim dtNewTable As clsDbDiscountReason.clsDtDiscountReason

			Try

				' The result is a separate table; matches are copied into it rather than moved, so
				' edits to the result leave dtTable unchanged.
				dtNewTable = New clsDbDiscountReason.clsDtDiscountReason

				' Build WHERE clause out of the parameters that are passed in
				For Each spParam In aspParams

					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
					End If

					' The same literal rules as in LookupDataRowFromTable apply, with strings
					' checked before numbers and quotes doubled.
					If TypeOf (spParam.Value) Is String Then
						lstrConditionList.Add(spParam.ParameterName.Substring(1) + " = '" + CStr(spParam.Value).Replace("'", "''") + "'")
					ElseIf TypeOf (spParam.Value) Is Boolean Then
						lstrConditionList.Add(spParam.ParameterName.Substring(1) + " = " + CStr(CBool(spParam.Value)))
					ElseIf TypeOf (spParam.Value) Is DateTime Then
						lstrConditionList.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) + " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
					ElseIf IsNumeric(spParam.Value) Then
						lstrConditionList.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) + " = {0}", spParam.Value))
					ElseIf TypeOf (spParam.Value) Is Guid Then
						' Note that a DataTable's .Select does not support LIKE or = on binary fields, so only do exact matches
						lstrConditionList.Add(spParam.ParameterName.Substring(1) + " = '" + spParam.Value.ToString + "'")
					Else
						Throw New ApplicationException("Cannot select by data type '" + spParam.Value.GetType.ToString + "' on field [" + spParam.ParameterName.Substring(1) + "]")
					End If

				Next

				drRows = CType(dtTable.Select(String.Join(" AND ", lstrConditionList.ToArray)), clsDbDiscountReason.clsDrDiscountReason())

				If Not drRows Is Nothing Then
					For Each drRow In drRows
						' ImportRow copies each row's values and RowState into the new table.
						dtNewTable.ImportRow(drRow)
					Next
				End If

			Catch threx As Threading.ThreadAbortException
				Throw
			Catch ex As Exception
				clsPerformanceTrace.Exception(ex)
				Throw New ApplicationException("clsDbDiscountReason.LookupDataTableFromTable: Error filtering data in table ""DiscountReason"": " + ex.Message, ex)
			End Try

			' With no matches an empty table with the three columns is returned, not Nothing.
			Return dtNewTable
		End Using

	End Function


	''' <summary>
	''' SqlParameter object for parameter @fldDiscountResonID with value from lngfldDiscountResonID
	''' </summary>
	Friend Shared Function ParamfldDiscountResonID(lngfldDiscountResonID As Long) As SqlParameter
		' BigInt matches the Long id column.
		Return New SqlParameter() With {
			.ParameterName = "@fldDiscountResonID",
			.SqlDbType = SqlDbType.BigInt,
			.Value = lngfldDiscountResonID}
	End Function

	''' <summary>
	''' SqlParameter object for parameter @fldDiscountResonDescription with value from strfldDiscountResonDescription
	''' </summary>
	Friend Shared Function ParamfldDiscountResonDescription(strfldDiscountResonDescription As String) As SqlParameter
		Return New SqlParameter() With {
			.ParameterName = "@fldDiscountResonDescription",
			.SqlDbType = SqlDbType.VarChar,
			.Value = strfldDiscountResonDescription}
	End Function

	''' <summary>
	''' SqlParameter object for parameter @fldDiscountResonDescription with a LIKE '%value%' condition
	''' </summary>
	Friend Shared Function LikeParamfldDiscountResonDescription(strfldDiscountResonDescription As String) As SqlParameter
		' Wraps the text in % and brackets the LIKE wildcards so they match literally: "a_b"
		' becomes "%a[_]b%". '[' is escaped first so that the brackets added for % and _ are not
		' escaped again.
		Return New SqlParameter() With {
			.ParameterName = "@fldDiscountResonDescription",
			.SqlDbType = SqlDbType.VarChar,
			.Value = "%" + strfldDiscountResonDescription.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") + "%"}
	End Function


	''' <summary>
	''' SqlParameter object for parameter @fldDiscountResonActive with value from blnfldDiscountResonActive
	''' </summary>
	Friend Shared Function ParamfldDiscountResonActive(blnfldDiscountResonActive As Boolean) As SqlParameter
		' Bit matches the Boolean active column.
		Return New SqlParameter() With {
			.ParameterName = "@fldDiscountResonActive",
			.SqlDbType = SqlDbType.Bit,
			.Value = blnfldDiscountResonActive}
	End Function

#End Region

#Region "DataTable"

	''' <summary>
	''' Typed in-memory DiscountReason table whose three cached column fields are set by InitClass
	''' when built and by InitVars after cloning or deserialization.
	''' </summary>
	Public Class clsDtDiscountReason
		Inherits TypedTableBase(Of clsDrDiscountReason)

		''' <summary>
		''' Cached column references used by the row properties; they must point at columns of this
		''' table instance.
		''' </summary>
		Private m_dcfldDiscountResonID As DataColumn
		Private m_dcfldDiscountResonDescription As DataColumn
		Private m_dcfldDiscountResonActive As DataColumn

		Public Sub New()
			MyBase.New()
			Me.TableName = "DiscountReason"
			' The three columns are created between BeginInit and EndInit.
			Me.BeginInit()
			Me.InitClass()
			Me.EndInit()
		End Sub

		''' <summary>
		''' Copies table settings but adds no columns; CaseSensitive, Locale and Namespace are taken
		''' only where the source table differs from its DataSet, so table.DataSet must not be
		''' Nothing.
		''' </summary>
		Friend Sub New(table As DataTable)
			MyBase.New()
			Me.TableName = table.TableName
			If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
				Me.CaseSensitive = table.CaseSensitive
			End If
			If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
				Me.Locale = table.Locale
			End If
			If (table.Namespace <> table.DataSet.Namespace) Then
				Me.Namespace = table.Namespace
			End If
			Me.Prefix = table.Prefix
			Me.MinimumCapacity = table.MinimumCapacity
		End Sub

		Protected Sub New(info As SerializationInfo, context As StreamingContext)
			MyBase.New(info, context)
			' Deserialization restores the columns, so InitVars only rebinds the cached column
			' fields by name.
			Me.InitVars()
		End Sub

		Public ReadOnly Property fldDiscountResonIDColumn As DataColumn
			Get
				Return Me.m_dcfldDiscountResonID
			End Get
		End Property

		Public ReadOnly Property fldDiscountResonDescriptionColumn As DataColumn
			Get
				Return Me.m_dcfldDiscountResonDescription
			End Get
		End Property

		Public ReadOnly Property fldDiscountResonActiveColumn As DataColumn
			Get
				Return Me.m_dcfldDiscountResonActive
			End Get
		End Property

		''' <summary>
		''' Counts all rows in Rows, including rows marked deleted but not yet accepted.
		''' </summary>
		Public ReadOnly Property Count As Integer
			Get
				Return Me.Rows.Count
			End Get
		End Property

		''' <summary>
		''' Row data for using index and each row is clsDbDiscountReason.clsDrDiscountReason object
		''' </summary>
		Default Public ReadOnly Property Item(index As Integer) As clsDbDiscountReason.clsDrDiscountReason
			Get
				' The cast succeeds because every row is created through NewRowFromBuilder.
				Return CType(Me.Rows(index), clsDbDiscountReason.clsDrDiscountReason)
			End Get
		End Property

		Public Event DiscountReasonRowChanging As DiscountReasonRowChangeEventHandler

		Public Event DiscountReasonRowChanged As DiscountReasonRowChangeEventHandler

		Public Event DiscountReasonRowDeleting As DiscountReasonRowChangeEventHandler

		Public Event DiscountReasonRowDeleted As DiscountReasonRowChangeEventHandler

		Public Overloads Sub AddDiscountReasonRow(row As clsDbDiscountReason.clsDrDiscountReason)
			Me.Rows.Add(row)
		End Sub

		Public Overloads Function AddDiscountReasonRow(fldDiscountResonID As Long, fldDiscountResonDescription As String, fldDiscountResonActive As Boolean) As clsDbDiscountReason.clsDrDiscountReason
			' NewRow gives a detached row with this table's columns; it becomes part of the table
			' only on Rows.Add below.
			Dim rowclsDrDiscountReason As clsDbDiscountReason.clsDrDiscountReason = CType(Me.NewRow, clsDbDiscountReason.clsDrDiscountReason)
			' The value order must match the column order set in InitClass: id, description,
			' active.
			Dim columnValuesArray() As Object = New Object() {fldDiscountResonID, fldDiscountResonDescription, fldDiscountResonActive}
			rowclsDrDiscountReason.ItemArray = columnValuesArray
			Me.Rows.Add(rowclsDrDiscountReason)
			Return rowclsDrDiscountReason
		End Function

		Public Overrides Function Clone() As DataTable
			Dim cln As clsDbDiscountReason.clsDtDiscountReason = CType(MyBase.Clone, clsDbDiscountReason.clsDtDiscountReason)
			' Rebinds the cached columns to the clone's own columns; without this they would refer
			' to columns of another table.
			cln.InitVars()
			Return cln
		End Function

		Protected Overrides Function CreateInstance() As DataTable
			' Lets DataTable create new instances of this type, for example in Clone.
			Return New clsDbDiscountReason.clsDtDiscountReason
		End Function

		Friend Sub InitVars()
			' Looks the columns up by the same FieldName constants that InitClass uses, so the two
			' stay in step.
			Me.m_dcfldDiscountResonID = MyBase.Columns(clsDbDiscountReason.FieldNamefldDiscountResonID)
			Me.m_dcfldDiscountResonDescription = MyBase.Columns(clsDbDiscountReason.FieldNamefldDiscountResonDescription)
			Me.m_dcfldDiscountResonActive = MyBase.Columns(clsDbDiscountReason.FieldNamefldDiscountResonActive)
		End Sub

		Private Sub InitClass()
			Me.m_dcfldDiscountResonID = New DataColumn(FieldNamefldDiscountResonID, GetType(Long), Nothing, MappingType.Element)
			' None of the three columns accepts DBNull.
			Me.m_dcfldDiscountResonID.AllowDBNull = False
			Me.Columns.Add(Me.m_dcfldDiscountResonID)

			Me.m_dcfldDiscountResonDescription = New DataColumn(FieldNamefldDiscountResonDescription, GetType(String), Nothing, MappingType.Element)
			Me.m_dcfldDiscountResonDescription.AllowDBNull = False
			Me.Columns.Add(Me.m_dcfldDiscountResonDescription)

			Me.m_dcfldDiscountResonActive = New DataColumn(FieldNamefldDiscountResonActive, GetType(Boolean), Nothing, MappingType.Element)
			Me.m_dcfldDiscountResonActive.AllowDBNull = False
			Me.Columns.Add(Me.m_dcfldDiscountResonActive)
		End Sub

		Public Function NewDiscountReasonRow() As clsDbDiscountReason.clsDrDiscountReason
			Return CType(Me.NewRow, clsDbDiscountReason.clsDrDiscountReason)
		End Function

		Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
			' Every row this table creates is a clsDrDiscountReason, which the casts in Item,
			' NewDiscountReasonRow and the lookups rely on.
			Return New clsDbDiscountReason.clsDrDiscountReason(builder)
		End Function

		Protected Overrides Function GetRowType() As Type
			' DataTable uses this type for the row arrays it returns, such as from Select, so the
			' lookups can cast them.
			Return GetType(clsDbDiscountReason.clsDrDiscountReason)
		End Function

		Protected Overrides Sub OnRowChanged(e As DataRowChangeEventArgs)
			' The base handler runs first; the typed event is raised only when it has subscribers,
			' checked through the event's hidden backing field.
			MyBase.OnRowChanged(e)
			If Not (Me.DiscountReasonRowChangedEvent Is Nothing) Then
				RaiseEvent DiscountReasonRowChanged(Me, New clsDbDiscountReason.clsDtDiscountReasonRowChangeEventArgs(CType(e.Row, clsDbDiscountReason.clsDrDiscountReason), e.Action))
			End If
		End Sub

		Protected Overrides Sub OnRowChanging(e As DataRowChangeEventArgs)
			MyBase.OnRowChanging(e)
			If Not (Me.DiscountReasonRowChangingEvent Is Nothing) Then
				RaiseEvent DiscountReasonRowChanging(Me, New clsDbDiscountReason.clsDtDiscountReasonRowChangeEventArgs(CType(e.Row, clsDbDiscountReason.clsDrDiscountReason), e.Action))
			End If
		End Sub

		Protected Overrides Sub OnRowDeleted(e As DataRowChangeEventArgs)
			MyBase.OnRowDeleted(e)
			If Not (Me.DiscountReasonRowDeletedEvent Is Nothing) Then
				RaiseEvent DiscountReasonRowDeleted(Me, New clsDbDiscountReason.clsDtDiscountReasonRowChangeEventArgs(CType(e.Row, clsDbDiscountReason.clsDrDiscountReason), e.Action))
			End If
		End Sub

		Protected Overrides Sub OnRowDeleting(e As DataRowChangeEventArgs)
			MyBase.OnRowDeleting(e)
			If Not (Me.DiscountReasonRowDeletingEvent Is Nothing) Then
				RaiseEvent DiscountReasonRowDeleting(Me, New clsDbDiscountReason.clsDtDiscountReasonRowChangeEventArgs(CType(e.Row, clsDbDiscountReason.clsDrDiscountReason), e.Action))
			End If
		End Sub

		Public Sub RemoveDiscountReasonRow(row As clsDbDiscountReason.clsDrDiscountReason)
			Me.Rows.Remove(row)
		End Sub

		Public Delegate Sub DiscountReasonRowChangeEventHandler(sender As Object, e As clsDbDiscountReason.clsDtDiscountReasonRowChangeEventArgs)

	End Class

#End Region

#Region "DataRow"

	''' <summary>
	''' Row type whose properties read and write through the cached columns of its typed table.
	''' </summary>
	Public Class clsDrDiscountReason
		Inherits DataRow

		Private m_dtDiscountReason As clsDbDiscountReason.clsDtDiscountReason

		Friend Sub New(rb As DataRowBuilder)
			MyBase.New(rb)
			' Caches the owning typed table so each property can reach its column without a lookup
			' by name.
			Me.m_dtDiscountReason = CType(Me.Table, clsDbDiscountReason.clsDtDiscountReason)
		End Sub

		''' <summary>
		''' Handles access to field fldDiscountResonID from data row
		''' </summary>
		Public Property fldDiscountResonID As Long
			Get
				' A freshly created row holds DBNull here until it is set, and CLng then throws
				' InvalidCastException.
				Return CLng(Me(Me.m_dtDiscountReason.fldDiscountResonIDColumn))
			End Get
			Set(Value As Long)
				Me(Me.m_dtDiscountReason.fldDiscountResonIDColumn) = Value
			End Set
		End Property

		''' <summary>
		''' Handles access to field fldDiscountResonDescription from data row
		''' </summary>
		Public Property fldDiscountResonDescription As String
			Get
				' As with the id, reading before a value is set fails on DBNull.
				Return CStr(Me(Me.m_dtDiscountReason.fldDiscountResonDescriptionColumn))
			End Get
			Set(Value As String)
				Me(Me.m_dtDiscountReason.fldDiscountResonDescriptionColumn) = Value
			End Set
		End Property

		''' <summary>
		''' Handles access to field fldDiscountResonActive from data row
		''' </summary>
		Public Property fldDiscountResonActive As Boolean
			Get
				Return CBool(Me(Me.m_dtDiscountReason.fldDiscountResonActiveColumn))
			End Get
			Set(Value As Boolean)
				Me(Me.m_dtDiscountReason.fldDiscountResonActiveColumn) = Value
			End Set
		End Property

	End Class

#End Region

#Region "RowChangeEvent"

	Public Class clsDtDiscountReasonRowChangeEventArgs
		Inherits EventArgs

		''' <summary>
		''' Row and action captured when the typed table raises one of its row events.
		''' </summary>
		Private eventRow As clsDbDiscountReason.clsDrDiscountReason
		Private eventAction As DataRowAction

		Public Sub New(row As clsDbDiscountReason.clsDrDiscountReason, action As DataRowAction)
			Me.eventRow = row
			Me.eventAction = action
		End Sub

		Public ReadOnly Property Row As clsDbDiscountReason.clsDrDiscountReason
			Get
				Return Me.eventRow
			End Get
		End Property

		Public ReadOnly Property Action As DataRowAction
			Get
				Return Me.eventAction
			End Get
		End Property
	End Class

#End Region

#End Region 'DiscountReasons

End Class

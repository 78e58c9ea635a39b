' Provides database and in-memory access to the OPERATORACCESS table, whose rows pair a 16-bit
' operator code and a 64-bit access ID with a granted flag. The shared Param helpers build typed
' SqlParameters whose names, minus the leading '@', are read as column names. Delete turns them
' into a SQL WHERE clause run on the caller's connection and transaction. The two lookups turn
' them into a DataTable.Select filter over an already loaded clsDtOPERATORACCESS. The nested typed
' table, row and event-args classes keep column fields bound to the table's columns, either built
' by InitClass or rebound by name in InitVars after cloning or deserialization.
Option Strict Off
Option Explicit On

Imports System.Globalization

Partial Public NotInheritable Class clsDbOPERATORACCESS
#Region " Delete "

	''' <summary>
	''' Deletes the rows whose columns equal every given parameter, ANDed together. With no
	''' parameters no WHERE clause is added, so every row in the table is deleted. The caller owns
	''' the connection and transaction; it must be open, and a transaction, if given, must belong to
	''' it.
	''' </summary>
	Friend Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

		Using oTrace As New TraceObject
			Try
				'get the sql
				Dim strSQL As String
				Dim spParam As SqlClient.SqlParameter
				Dim lstrParams As New List(Of String)
				strSQL = "DELETE FROM [OPERATORACCESS]"

				For Each spParam In aspParams
					' Each parameter name is also the column name, so it must carry the '@' prefix
					' that the SQL placeholder uses. This exception is itself caught below and
					' wrapped again.
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					Else
						' Trim removes '@' from both ends, so "@fldAccessID" yields "[fldAccessID]
						' = @fldAccessID".
						lstrParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next

				'if any paramters, add the where clause
				If lstrParams.Count > 0 Then strSQL &= " WHERE " & Join(lstrParams.ToArray, " AND ")

				'execute the delete
				Using lcmCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					' The timeout is in seconds, so a delete blocked for longer than 5 seconds
					' fails with an exception that is wrapped below.
					lcmCommand.CommandTimeout = 5
					' The same parameter objects supply both the WHERE names built above and the
					' values, so the clause and the bindings cannot drift apart.
					lcmCommand.Parameters.AddRange(aspParams)
					lcmCommand.ExecuteNonQuery()
				End Using
			Catch exAbort As Threading.ThreadAbortException
				oTrace.Exception(exAbort)
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbOPERATORACCESS.Delete: Error deleting data from table ""OPERATORACCESS"": " & ex.Message, ex)
			End Try
		End Using

	End Sub

#End Region
#Region " LookupDataRowFromTable, LookupDataTableFromTable "

	''' <summary>
	''' Returns the first row of an in-memory table matching all parameters, or Nothing when none
	''' match. No database is touched. With no parameters the filter is empty, and Select then
	''' returns every row, so the first row of the table comes back.
	''' </summary>
	Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDtOPERATORACCESS, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrOPERATORACCESS

		Using oTrace As New TraceObject
			Dim lstrFilters As New List(Of String)

			Try
				'put together the filter
				For Each spParam As SqlClient.SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					ElseIf TypeOf spParam.Value Is String Then
						lstrFilters.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
					ElseIf TypeOf spParam.Value Is Boolean Then
						lstrFilters.Add(spParam.ParameterName.Substring(1) & " = " & CBool(spParam.Value))
					ElseIf TypeOf spParam.Value Is Date Then
						' The invariant culture keeps the date text independent of the thread's
						' current culture.
						lstrFilters.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
					ElseIf IsNumeric(spParam.Value) Then
						' Invariant formatting always writes '.' as the decimal separator,
						' whatever the current culture. For example, ParamfldAccessID(7) becomes
						' "fldAccessID = 7".
						lstrFilters.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
					ElseIf TypeOf spParam.Value Is System.Guid Then
						lstrFilters.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString & "'")
					Else
						' A Nothing value passes none of the tests and reaches this branch. Its
						' GetType call then fails, and the error ends up wrapped by the outer
						' Catch.
						Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")
					End If
				Next

				'filter the rows from the table
				Dim ldrRows() As clsDrOPERATORACCESS
				' Select returns an array built from GetRowType, so it is already typed as
				' clsDrOPERATORACCESS rows and the assignment succeeds.
				ldrRows = dtTable.Select(String.Join(" AND ", lstrFilters.ToArray))

				'does the requested row exist in the table?
				If ldrRows Is Nothing OrElse ldrRows.Length = 0 Then
					Return Nothing
				Else
					Return ldrRows(0)
				End If
			Catch exAbort As Threading.ThreadAbortException
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbOPERATORACCESS.LookupDataRowFromTable: Error filtering data in table ""OPERATORACCESS"": " & ex.Message, ex)
			End Try
		End Using

	End Function

	''' <summary>
	''' Copies every matching row into a new, separate typed table and returns it. An empty table
	''' means no matches. The source table is only read, never changed.
	''' </summary>
	Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtOPERATORACCESS, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtOPERATORACCESS

		Using oTrace As New TraceObject
			Dim lstrFilters As New List(Of String)
			Dim spParam As SqlClient.SqlParameter
			Dim ldrRows() As clsDrOPERATORACCESS
			Dim ldrRow As clsDrOPERATORACCESS
			Dim ldtTable As clsDtOPERATORACCESS

			Try
				ldtTable = New clsDtOPERATORACCESS

				'put together the filter
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					ElseIf TypeOf spParam.Value Is String Then
						lstrFilters.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
					ElseIf TypeOf spParam.Value Is Boolean Then
						lstrFilters.Add(spParam.ParameterName.Substring(1) & " = " & CBool(spParam.Value))
					ElseIf TypeOf spParam.Value Is Date Then
						lstrFilters.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
					ElseIf IsNumeric(spParam.Value) Then
						lstrFilters.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
					ElseIf TypeOf spParam.Value Is System.Guid Then
						lstrFilters.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString & "'")
					Else
						Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")
					End If
				Next

				'filter the rows from the table
				ldrRows = dtTable.Select(String.Join(" AND ", lstrFilters.ToArray))

				'does the requested row exist in the table?
				If Not ldrRows Is Nothing Then
					For Each ldrRow In ldrRows
						' ImportRow copies the row's values and row state into the new table,
						' leaving the source row attached to its own table.
						ldtTable.ImportRow(ldrRow)
					Next
				End If
			Catch exAbort As Threading.ThreadAbortException
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbOPERATORACCESS.LookupDataTableFromTable: Error filtering data in table ""OPERATORACCESS"": " & ex.Message, ex)
			End Try

			' Reached only when no exception was thrown, since every failure inside the Try is
			' rethrown.
			Return ldtTable
		End Using

	End Function

#End Region
#Region " Parameter Helpers "

	''' <summary>
	''' The parameter name, minus '@', is used as the column name by Delete and both lookups, so it
	''' must match the table's column.
	''' </summary>
	Friend Shared Function ParamfldOperatorCode(ByVal shtfldOperatorCode As Int16) As SqlClient.SqlParameter
		Dim arParameter As New SqlClient.SqlParameter
		arParameter.ParameterName = "@fldOperatorCode"
		arParameter.SqlDbType = SqlDbType.SmallInt
		arParameter.Value = shtfldOperatorCode
		Return arParameter
	End Function

	Friend Shared Function ParamfldAccessID(ByVal lngfldAccessID As Int64) As SqlClient.SqlParameter
		Dim arParameter As New SqlClient.SqlParameter
		arParameter.ParameterName = "@fldAccessID"
		arParameter.SqlDbType = SqlDbType.BigInt
		arParameter.Value = lngfldAccessID
		Return arParameter
	End Function

	Friend Shared Function ParamfldOperatorAccessGranted(ByVal blnfldOperatorAccessGranted As Boolean) As SqlClient.SqlParameter
		Dim arParameter As New SqlClient.SqlParameter
		arParameter.ParameterName = "@fldOperatorAccessGranted"
		arParameter.SqlDbType = SqlDbType.Bit
		arParameter.Value = blnfldOperatorAccessGranted
		Return arParameter
	End Function

#End Region
#Region " DataTable "

	''' <summary>
	''' Typed DataTable whose three non-null columns are held in fields, so rows can reach them
	''' without looking them up by name each time.
	''' </summary>
	Public Class clsDtOPERATORACCESS
        Inherits TypedTableBase(Of clsDrOPERATORACCESS)

		Private m_dcfldOperatorCode As DataColumn
		Private m_dcfldAccessID As DataColumn
		Private m_dcfldOperatorAccessGranted As DataColumn

		Public Sub New()
			MyBase.New()
			Me.TableName = "OPERATORACCESS"
			' Columns are created between BeginInit and EndInit, so the table finishes
			' initializing only once the whole schema exists.
			BeginInit() : InitClass() : EndInit()
		End Sub

		''' <summary>
		''' Copies naming and capacity settings from an existing table. CaseSensitive, Locale and
		''' Namespace are copied only where they differ from the owning DataSet, so the table must
		''' belong to a DataSet. No columns are created here.
		''' </summary>
		Friend Sub New(ByVal table As DataTable)
			MyBase.New()
			Me.TableName = table.TableName
			If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then Me.CaseSensitive = table.CaseSensitive
			If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then Me.Locale = table.Locale
			If (table.Namespace <> table.DataSet.Namespace) Then Me.Namespace = table.Namespace
			Me.Prefix = table.Prefix
			Me.MinimumCapacity = table.MinimumCapacity
		End Sub

		''' <summary>
		''' The base constructor restores the serialized columns, and InitVars then rebinds the
		''' fields to them by name.
		''' </summary>
		Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
			InitVars()
		End Sub

        '----- fldOperatorCode -----
		Public ReadOnly Property fldOperatorCodeColumn() As DataColumn
			Get
				Return m_dcfldOperatorCode
			End Get
		End Property

        '----- fldAccessID -----
		Public ReadOnly Property fldAccessIDColumn() As DataColumn
			Get
				Return m_dcfldAccessID
			End Get
		End Property

        '----- fldOperatorAccessGranted -----
		Public ReadOnly Property fldOperatorAccessGrantedColumn() As DataColumn
			Get
				Return m_dcfldOperatorAccessGranted
			End Get
		End Property

		Public ReadOnly Property Count() As Integer
			Get
				Return Me.Rows.Count
			End Get
		End Property

		''' <summary>
		''' Rows(index) returns a DataRow, which is narrowed to the typed row implicitly, as Option
		''' Strict is Off. An index outside 0 to Count - 1 throws.
		''' </summary>
		Public Default ReadOnly Property Item(ByVal index As Integer) As clsDrOPERATORACCESS
			Get
				Return Me.Rows(index)
			End Get
		End Property

		Public Event OPERATORACCESSRowChanging As OPERATORACCESSRowChangeEventHandler
		Public Event OPERATORACCESSRowChanged As OPERATORACCESSRowChangeEventHandler
		Public Event OPERATORACCESSRowDeleting As OPERATORACCESSRowChangeEventHandler
		Public Event OPERATORACCESSRowDeleted As OPERATORACCESSRowChangeEventHandler

		Public Overloads Sub AddOPERATORACCESSRow(ByVal row As clsDrOPERATORACCESS)
			Me.Rows.Add(row)
		End Sub

		Public Overloads Function AddOPERATORACCESSRow(ByVal fldOperatorCode As Int16, ByVal fldAccessID As Int64, ByVal fldOperatorAccessGranted As Boolean) As clsDrOPERATORACCESS
			Dim rowOPERATORACCESSRow As clsDrOPERATORACCESS = DirectCast(Me.NewRow, clsDrOPERATORACCESS)
            ' The value order must match the column order created in InitClass: operator code,
            ' access ID, then the granted flag.
            Dim columnValuesArray() As Object = New Object() {fldOperatorCode, fldAccessID, fldOperatorAccessGranted}
            rowOPERATORACCESSRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowOPERATORACCESSRow)
			Return rowOPERATORACCESSRow
		End Function

		Public Overrides Function Clone() As DataTable
			Dim clnTable As clsDtOPERATORACCESS = DirectCast(MyBase.Clone, clsDtOPERATORACCESS)
			' The clone has its own column objects, so the fields are rebound to them. Without
			' this the typed properties would read the source table's columns.
			clnTable.InitVars()
			Return clnTable
		End Function

		Protected Overrides Function CreateInstance() As DataTable
			Return New clsDtOPERATORACCESS()
		End Function

		''' <summary>
		''' Finds columns by name. A missing column leaves its field Nothing, and the row properties
		''' using it would then fail.
		''' </summary>
		Friend Sub InitVars()
			m_dcfldOperatorCode = MyBase.Columns(FieldNamefldOperatorCode)
			m_dcfldAccessID = MyBase.Columns(FieldNamefldAccessID)
			m_dcfldOperatorAccessGranted = MyBase.Columns(FieldNamefldOperatorAccessGranted)
		End Sub

		Private Sub InitClass()
			' Every column disallows DBNull, so the row getters' CShort, CLng and CBool
			' conversions always receive a value.
			m_dcfldOperatorCode = New DataColumn(FieldNamefldOperatorCode, GetType(System.Int16), Nothing, MappingType.Element)
			m_dcfldOperatorCode.AllowDBNull = False
			MyBase.Columns.Add(m_dcfldOperatorCode)
			m_dcfldAccessID = New DataColumn(FieldNamefldAccessID, GetType(System.Int64), Nothing, MappingType.Element)
			m_dcfldAccessID.AllowDBNull = False
			MyBase.Columns.Add(m_dcfldAccessID)
			m_dcfldOperatorAccessGranted = New DataColumn(FieldNamefldOperatorAccessGranted, GetType(System.Boolean), Nothing, MappingType.Element)
			m_dcfldOperatorAccessGranted.AllowDBNull = False
			MyBase.Columns.Add(m_dcfldOperatorAccessGranted)
		End Sub

		Public Function NewOPERATORACCESSRow() As clsDrOPERATORACCESS
			Return DirectCast(Me.NewRow, clsDrOPERATORACCESS)
		End Function

		''' <summary>
		''' The base table calls this for every new row, which is what makes the DirectCast to
		''' clsDrOPERATORACCESS elsewhere succeed.
		''' </summary>
		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			Return New clsDrOPERATORACCESS(builder)
		End Function

		''' <summary>
		''' The base table uses this type to create the arrays returned by Select, which the lookups
		''' assign to clsDrOPERATORACCESS arrays.
		''' </summary>
		Protected Overrides Function GetRowType() As System.Type
			Return GetType(clsDrOPERATORACCESS)
		End Function

		Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
			MyBase.OnRowChanged(e)
			' The check uses the event's backing field, so the event-args object is built only
			' when a handler is attached.
			If Not (OPERATORACCESSRowChangedEvent Is Nothing) Then
				RaiseEvent OPERATORACCESSRowChanged(Me, New clsDtOPERATORACCESSRowChangeEventArgs(DirectCast(e.Row, clsDrOPERATORACCESS), e.Action))
			End If
		End Sub

		Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
			MyBase.OnRowChanging(e)
			If Not (OPERATORACCESSRowChangingEvent Is Nothing) Then
				RaiseEvent OPERATORACCESSRowChanging(Me, New clsDtOPERATORACCESSRowChangeEventArgs(DirectCast(e.Row, clsDrOPERATORACCESS), e.Action))
			End If
		End Sub

		Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
			MyBase.OnRowDeleted(e)
			If Not (OPERATORACCESSRowDeletedEvent Is Nothing) Then
				RaiseEvent OPERATORACCESSRowDeleted(Me, New clsDtOPERATORACCESSRowChangeEventArgs(DirectCast(e.Row, clsDrOPERATORACCESS), e.Action))
			End If
		End Sub

		Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
			MyBase.OnRowDeleting(e)
			If Not (OPERATORACCESSRowDeletingEvent Is Nothing) Then
				RaiseEvent OPERATORACCESSRowDeleting(Me, New clsDtOPERATORACCESSRowChangeEventArgs(DirectCast(e.Row, clsDrOPERATORACCESS), e.Action))
			End If
		End Sub

		Public Sub RemoveOPERATORACCESSRow(ByVal row As clsDrOPERATORACCESS)
			Me.Rows.Remove(row)
		End Sub

		Public Delegate Sub OPERATORACCESSRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtOPERATORACCESSRowChangeEventArgs)

    End Class

#End Region
#Region " DataRow "

    ''' <summary>
    ''' Typed row exposing each column as a strongly typed property. It is created only through the
    ''' table's NewRowFromBuilder.
    ''' </summary>
    Public Class clsDrOPERATORACCESS
		Inherits DataRow

		Private m_dtOPERATORACCESS As clsDtOPERATORACCESS

		Friend Sub New(ByVal rb As DataRowBuilder)
			MyBase.New(rb)
			' Caches the owning table so the properties can reach its column fields directly.
			m_dtOPERATORACCESS = DirectCast(Me.Table, clsDtOPERATORACCESS)
		End Sub

        '----- fldOperatorCode -----
		Public Property fldOperatorCode() As Int16
			Get
				' The column disallows DBNull, so this conversion gets a stored Int16. It is only
				' possible to read before the row is first set if the value was supplied.
				Return CShort(Me(m_dtOPERATORACCESS.fldOperatorCodeColumn))
			End Get
			Set(ByVal value As Int16)
				Me(m_dtOPERATORACCESS.fldOperatorCodeColumn) = value
			End Set
		End Property

        '----- fldAccessID -----
		Public Property fldAccessID() As Int64
			Get
				Return CLng(Me(m_dtOPERATORACCESS.fldAccessIDColumn))
			End Get
			Set(ByVal value As Int64)
				Me(m_dtOPERATORACCESS.fldAccessIDColumn) = value
			End Set
		End Property

        '----- fldOperatorAccessGranted -----
		Public Property fldOperatorAccessGranted() As Boolean
			Get
				Return CBool(Me(m_dtOPERATORACCESS.fldOperatorAccessGrantedColumn))
			End Get
			Set(ByVal value As Boolean)
				Me(m_dtOPERATORACCESS.fldOperatorAccessGrantedColumn) = value
			End Set
		End Property

	End Class

#End Region
#Region " EventArgs "

	''' <summary>
	''' Immutable carrier of the typed row and the DataRowAction from the base table's change
	''' events.
	''' </summary>
	Public Class clsDtOPERATORACCESSRowChangeEventArgs
		Inherits EventArgs

		Private eventRow As clsDrOPERATORACCESS
		Private eventAction As DataRowAction

		Public Sub New(ByVal row As clsDrOPERATORACCESS, ByVal action As DataRowAction)
			MyBase.New()
			eventRow = row
			eventAction = action
		End Sub

		Public ReadOnly Property Row() As clsDrOPERATORACCESS
			Get
				Return eventRow
			End Get
		End Property

		Public ReadOnly Property Action() As DataRowAction
			Get
				Return eventAction
			End Get
		End Property
	End Class

#End Region

End Class

' Provides a typed DataTable for SalesShift rows and shared helpers that delete rows from the
' SalesShift database table, filter in-memory SalesShift tables, and build typed SqlParameters.
' The Param functions name each parameter "@" plus a column name. The Delete and Lookup methods
' strip that "@" to get the column to match, so the usual flow is Param output passed into Delete
' or Lookup. The Delete overloads differ in who owns the connection: one opens its own from
' g_strConnectionString, and the others use the caller's connection and, optionally, a
' transaction. Each helper runs inside a modPerformance.TraceObject and rethrows failures wrapped
' in an ApplicationException, except ThreadAbortException, which is rethrown as is.
#Region "Imports"

Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Globalization
Imports System.Runtime.Serialization
Imports System.Linq

#End Region

Partial Public NotInheritable Class clsDbSalesShift

#Region "Public Classes"

	Partial Public Class clsDtSalesShift
		Inherits TypedTableBase(Of clsDrSalesShift)

		''' <summary>
		''' Names the table "SalesShift" and calls InitClass between BeginInit and EndInit, so the
		''' schema setup is handled as one initialization.
		''' </summary>
		Public Sub New()
			MyBase.New()
			Me.TableName = "SalesShift"
			Me.BeginInit()
			Me.InitClass()
			Me.EndInit()
		End Sub

		''' <summary>
		''' Copies only table-level settings, not rows or columns. Case sensitivity, locale and
		''' namespace are taken only where they differ from the source DataSet's, so matching values
		''' stay inherited. The source table must belong to a DataSet, because table.DataSet is read
		''' without a check.
		''' </summary>
		Friend Sub New(table As DataTable)
			MyBase.New()
			Me.TableName = table.TableName
			If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
				Me.CaseSensitive = table.CaseSensitive
			End If
			If (table.Locale.ToString() <> table.DataSet.Locale.ToString()) Then
				Me.Locale = table.Locale
			End If
			If (table.Namespace <> table.DataSet.Namespace) Then
				Me.Namespace = table.Namespace
			End If
			Me.Prefix = table.Prefix
			Me.MinimumCapacity = table.MinimumCapacity
		End Sub

		''' <summary>
		''' Deserialization constructor; InitVars runs after the base class has rebuilt the table
		''' from the serialized data.
		''' </summary>
		Protected Sub New(info As SerializationInfo, context As StreamingContext)
			MyBase.New(info, context)
			Me.InitVars()
		End Sub

		Public ReadOnly Property fldSalesShiftIDColumn() As DataColumn
			Get
				Return (Me.m_dcfldSalesShiftID)
			End Get
		End Property

		Public ReadOnly Property fldSalesShiftOpenDateColumn() As DataColumn
			Get
				Return (Me.m_dcfldSalesShiftOpenDate)
			End Get
		End Property

		Public ReadOnly Property fldSalesShiftCloseDateColumn() As DataColumn
			Get
				Return (Me.m_dcfldSalesShiftCloseDate)
			End Get
		End Property

		Public ReadOnly Property fldSalesShiftClosedColumn() As DataColumn
			Get
				Return (Me.m_dcfldSalesShiftClosed)
			End Get
		End Property

		Public ReadOnly Property fldSalesShiftComputerNameColumn() As DataColumn
			Get
				Return (Me.m_dcfldSalesShiftComputerName)
			End Get
		End Property

		Public ReadOnly Property fldSalesShiftNoteColumn() As DataColumn
			Get
				Return (Me.m_dcfldSalesShiftNote)
			End Get
		End Property

		Public ReadOnly Property fldSalesShiftExportedColumn() As DataColumn
			Get
				Return (Me.m_dcfldSalesShiftExported)
			End Get
		End Property

		Public ReadOnly Property Count() As Integer
			Get
				Return (Me.Rows.Count)
			End Get
		End Property

		''' <summary>
		''' Index is zero-based; an index outside 0 to Count-1 throws from the Rows collection.
		''' </summary>
		Public Default ReadOnly Property Item(index As Integer) As clsDrSalesShift
			Get
				Return (DirectCast(Me.Rows(index), clsDrSalesShift))
			End Get
		End Property

		''' <summary>
		''' The row should come from this table's NewRow and be detached; DataRowCollection.Add
		''' throws if the row already belongs to a table.
		''' </summary>
		Public Overloads Sub AddSalesShiftRow(row As clsDrSalesShift)
			Me.Rows.Add(row)
		End Sub

		''' <summary>
		''' Values are assigned by position through ItemArray, so the array order must match the
		''' column order: ID, open date, close date, closed, computer name, note, exported. Adding
		''' the row can throw if it breaks a constraint on the table.
		''' </summary>
		Public Overloads Function AddSalesShiftRow(fldSalesShiftID As Long, fldSalesShiftOpenDate As Date, fldSalesShiftCloseDate As Date, fldSalesShiftClosed As Boolean, fldSalesShiftComputerName As String, fldSalesShiftNote As String, fldSalesShiftExported As Boolean) As clsDrSalesShift
			Dim drSalesShift As clsDrSalesShift = DirectCast(Me.NewRow, clsDrSalesShift)
			Dim aobjColumnValues As Object() = {fldSalesShiftID, fldSalesShiftOpenDate, fldSalesShiftCloseDate, fldSalesShiftClosed, fldSalesShiftComputerName, fldSalesShiftNote, fldSalesShiftExported}
			drSalesShift.ItemArray = aobjColumnValues
			Me.Rows.Add(drSalesShift)
			Return drSalesShift
		End Function

		''' <summary>
		''' The base Clone copies the schema without rows; InitVars is then run on the copy, as in
		''' the deserialization constructor.
		''' </summary>
		Public Overrides Function Clone() As DataTable
			Dim cln As clsDtSalesShift = DirectCast(MyBase.Clone, clsDtSalesShift)
			cln.InitVars()
			Return cln
		End Function

		''' <summary>
		''' Lets the base Clone create a clsDtSalesShift, which makes the DirectCast in Clone valid.
		''' </summary>
		Protected Overrides Function CreateInstance() As DataTable
			Return (New clsDtSalesShift)
		End Function

	End Class

#End Region

#Region "Database Specific Functions"

	'/ <summary>
	'/ Delete records from database.
	'/ </summary>
	'/ <param name="aspParams">Parameter array of type SqlParameter.</param>
	Friend Shared Sub Delete(ParamArray aspParams() As SqlParameter)
		' Opens and owns its own connection, then deletes the rows matching every parameter: one
		' equality per parameter, all joined with AND. The SqlParameter objects become part of
		' this command's collection, so each call needs freshly built parameters rather than ones
		' already added to another command.
		Using pt As New modPerformance.TraceObject

			Try
				Dim strDeleteSQL As String
				Dim sp As SqlParameter

				'initialise variables
				Dim lstrWhere As New List(Of String)

				' With no parameters, no WHERE is added and every row in SalesShift is deleted.
				strDeleteSQL = "DELETE FROM [SalesShift]"
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					' The column name is the parameter name with its "@" trimmed. For example,
					' @fldSalesShiftID gives "[fldSalesShiftID] = @fldSalesShiftID", and adding
					' @fldSalesShiftClosed appends " AND [fldSalesShiftClosed] =
					' @fldSalesShiftClosed". A name without "@" throws before any SQL runs, and
					' the outer catch then wraps that exception.
					For Each sp In aspParams
						'check parameter name is valid
						If sp.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)

						'build where string
						lstrWhere.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
					Next

					'append where string to sql command if there are any parameters
					If lstrWhere.Count > 0 Then strDeleteSQL &= " WHERE " + Join(lstrWhere.ToArray(), " AND ")

					Using scCommand As New SqlCommand(strDeleteSQL, scConnection)
						scCommand.CommandTimeout = 60
						'add parameters
						scCommand.Parameters.AddRange(aspParams)

						' The count of affected rows is ignored, so deleting zero rows is not an
						' error.
						scCommand.ExecuteNonQuery()
					End Using

					scConnection.Close()
				End Using
				Return
			Catch ex As Threading.ThreadAbortException

				' Thread aborts are reported to the trace object and rethrown unwrapped, so the
				' abort is not hidden inside an ApplicationException.
				pt.Exception(ex)
				Throw
			Catch ex As Exception

				'error deleting data
				pt.Exception(ex)
				' Other errors keep the original exception as InnerException, and its message is
				' appended to the table-specific text.
				Throw New ApplicationException("clsDbSalesShift.Delete: Error deleting data from table ""SalesShift"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	'/ <summary>
	'/ Delete records from database.
	'/ </summary>
	'/ <param name="scConnection">SqlConnection object to be used.</param>
	'/ <param name="lngfldSalesShiftID">A Long value containing the value of fldSalesShiftID field.</param>
	Friend Shared Sub Delete(scConnection As SqlConnection, lngfldSalesShiftID As Long)
		' Uses the caller's connection, which must already be open; it is neither opened nor
		' closed here. Deletes at most the single shift whose ID matches.
		Using pt As New modPerformance.TraceObject

			Try
				Dim strDeleteSQL As String = "DELETE FROM [SalesShift] WHERE [fldSalesShiftID] = @fldSalesShiftID"
				Using scCommand As New SqlCommand(strDeleteSQL, scConnection)
					scCommand.CommandTimeout = 60

					' AddWithValue infers the parameter type from the Long argument.
					scCommand.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)

					scCommand.ExecuteNonQuery()
				End Using
				Return
			Catch ex As Threading.ThreadAbortException

				pt.Exception(ex)
				Throw
			Catch ex As Exception

				'error deleting data
				pt.Exception(ex)
				Throw New ApplicationException("clsDbSalesShift.Delete: Error deleting data from table ""SalesShift"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	'/ <summary>
	'/ Delete records from database.
	'/ </summary>
	'/ <param name="scConnection">SqlConnection object to be used.</param>
	'/ <param name="aspParams">Parameter array of type SqlParameter.</param>
	Friend Shared Sub Delete(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)
		' Same WHERE building as the overload that opens its own connection, but runs on the
		' caller's open connection and leaves it open.
		Using pt As New modPerformance.TraceObject

			Try
				Dim strDeleteSQL As String
				Dim sp As SqlParameter

				'initialise variables
				Dim lstrWhere As New List(Of String)

				strDeleteSQL = "DELETE FROM [SalesShift]"
				For Each sp In aspParams
					'check parameter name is valid
					If sp.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)

					'build where string
					lstrWhere.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
				Next

				'append where string to sql command if there are any parameters
				If lstrWhere.Count > 0 Then strDeleteSQL &= " WHERE " + Join(lstrWhere.ToArray(), " AND ")

				Using scCommand As New SqlCommand(strDeleteSQL, scConnection)
					scCommand.CommandTimeout = 60
					'add parameters
					scCommand.Parameters.AddRange(aspParams)

					scCommand.ExecuteNonQuery()
				End Using
				Return
			Catch ex As Threading.ThreadAbortException

				pt.Exception(ex)
				Throw
			Catch ex As Exception

				'error deleting data
				pt.Exception(ex)
				Throw New ApplicationException("clsDbSalesShift.Delete: Error deleting data from table ""SalesShift"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	'/ <summary>
	'/ Delete records from database.
	'/ </summary>
	'/ <param name="scConnection">SqlConnection object to be used.</param>
	'/ <param name="stTransaction">SqlTransaction object to be used.</param>
	'/ <param name="lngfldSalesShiftID">A Long value containing the value of fldSalesShiftID field.</param>
	Friend Shared Sub Delete(scConnection As SqlConnection, stTransaction As SqlTransaction, lngfldSalesShiftID As Long)
		' Runs inside the caller's transaction, which must belong to scConnection; committing or
		' rolling back is left to the caller.
		Using pt As New modPerformance.TraceObject

			Try
				Dim strDeleteSQL As String = "DELETE FROM [SalesShift] WHERE [fldSalesShiftID] = @fldSalesShiftID"
				Using scCommand As New SqlCommand(strDeleteSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60

					scCommand.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)

					scCommand.ExecuteNonQuery()
				End Using
				Return
			Catch ex As Threading.ThreadAbortException

				pt.Exception(ex)
				Throw
			Catch ex As Exception

				'error deleting data
				pt.Exception(ex)
				Throw New ApplicationException("clsDbSalesShift.Delete: Error deleting data from table ""SalesShift"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	'/ <summary>
	'/ Delete records from database.
	'/ </summary>
	'/ <param name="scConnection">SqlConnection object to be used.</param>
	'/ <param name="stTransaction">SqlTransaction object to be used.</param>
	'/ <param name="aspParams">Parameter array of type SqlParameter.</param>
	Friend Shared Sub Delete(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)
		' Same parameter-driven WHERE as the other overloads, enlisted in the caller's transaction
		' so the delete commits or rolls back with the caller's other work.
		Using pt As New modPerformance.TraceObject

			Try
				Dim strDeleteSQL As String
				Dim sp As SqlParameter

				'initialise variables
				Dim lstrWhere As New List(Of String)

				strDeleteSQL = "DELETE FROM [SalesShift]"
				For Each sp In aspParams
					'check parameter name is valid
					If sp.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)

					'build where string
					lstrWhere.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
				Next

				'append where string to sql command if there are any parameters
				If lstrWhere.Count > 0 Then strDeleteSQL &= " WHERE " + Join(lstrWhere.ToArray(), " AND ")

				Using scCommand As New SqlCommand(strDeleteSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					'add parameters
					scCommand.Parameters.AddRange(aspParams)

					scCommand.ExecuteNonQuery()
				End Using
				Return
			Catch ex As Threading.ThreadAbortException

				pt.Exception(ex)
				Throw
			Catch ex As Exception

				'error deleting data
				pt.Exception(ex)
				Throw New ApplicationException("clsDbSalesShift.Delete: Error deleting data from table ""SalesShift"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	'/ <summary>
	'/ Lookup an existing instance of clsDrSalesShift from the given datatable.
	'/ </summary>
	'/ <param name="dtTable">Instance of clsDtSalesShift containing rows.</param>
	'/ <param name="aspParams">Parameter array of type SqlParameter.</param>
	'/ <returns>Existing instance of clsDrSalesShift if row found. Null if no matching row found.</returns>
	Friend Shared Function LookupDataRowFromTable(dtTable As clsDtSalesShift, ParamArray aspParams() As SqlParameter) As clsDrSalesShift
		' Matches rows in memory with DataTable.Select rather than SQL. Each parameter value is
		' written into the filter expression as a literal, and the terms are joined with AND.
		Using pt As New modPerformance.TraceObject

			Dim lstrWhere As New List(Of String)
			Dim drs() As clsDrSalesShift
			Dim sp As SqlParameter

			Try
				'build filter string
				For Each sp In aspParams
					'check parameter name is valid
					If sp.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)

					'check data type
					If TypeOf sp.Value Is String Then

						' Strings are quoted with single quotes doubled, so O'Neil becomes
						' 'O''Neil'. Substring(1) removes only the leading "@".
						lstrWhere.Add(sp.ParameterName.Substring(1) & " = '" & CType(sp.Value, String).Replace("'", "''") & "'")

					ElseIf TypeOf sp.Value Is Boolean Then

						' The Boolean is written as True or False, which the Select expression
						' syntax accepts.
						lstrWhere.Add(sp.ParameterName.Substring(1) & " = " & CType(CType(sp.Value, Boolean), String))

					ElseIf TypeOf sp.Value Is DateTime Then

						' Dates use the invariant culture and the #MM/dd/yyyy HH:mm:ss.fffffff#
						' form, so month comes first whatever the thread culture is.
						lstrWhere.Add(String.Format(CultureInfo.InvariantCulture.DateTimeFormat, sp.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", sp.Value))

					ElseIf IsNumeric(sp.Value) = True Then

						' String, Boolean and DateTime are tested first so they keep their own
						' formats. Numbers use the invariant format, so 12.5 is written as "=
						' 12.5" even under a culture that uses a comma.
						lstrWhere.Add(String.Format(CultureInfo.InvariantCulture.NumberFormat, sp.ParameterName.Substring(1) & " = {0}", sp.Value))

					ElseIf TypeOf sp.Value Is Guid Then

						' A Guid is compared as its quoted string form.
						lstrWhere.Add(sp.ParameterName.Substring(1) & " = '" & sp.Value.ToString() & "'")

					Else

						' Any other type throws. A DBNull value, as from
						' ParamfldSalesShiftNote(Nothing) or ParamfldSalesShiftExported(Nothing),
						' fails every test and ends here.
						Throw New ApplicationException("Cannot select by data type '" & sp.Value.GetType().ToString() & "' on field [" & sp.ParameterName.Substring(1) & "]")

					End If
				Next

				'lookup row via select
				drs = DirectCast(dtTable.Select(String.Join(" AND ", lstrWhere.ToArray())), clsDrSalesShift())
				' With no parameters the filter is empty and Select returns every row. When
				' several rows match, only the first in Select's order is returned.
				If drs Is Nothing OrElse drs.Length = 0 Then
					Return Nothing
				Else
					Return drs(0)
				End If
			Catch ex As Threading.ThreadAbortException

				' Unlike the Delete methods, the abort is rethrown without being reported to the
				' trace object.
				Throw
			Catch ex As Exception

				'error filtering data
				pt.Exception(ex)
				' Filter-building errors and Select syntax errors are both wrapped here.
				Throw New ApplicationException("clsDbSalesShift.LookupDataRowFromTable: Error filtering data in table ""SalesShift"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	'/ <summary>
	'/ Lookup existing instance of clsDbSalesShift from the given datatable.
	'/ </summary>
	'/ <param name="dtTable">Instance of clsDtSalesShift containing rows.</param>
	'/ <param name="aspParams">Parameter array of type SqlParameter.</param>
	'/ <returns>New instance of clsDtSalesShift. Rows will be empty if no match.</returns>
	Friend Shared Function LookupDataTableFromTable(dtTable As clsDtSalesShift, ParamArray aspParams() As SqlParameter) As clsDtSalesShift
		' Uses the same filter building as LookupDataRowFromTable, but returns every match in a
		' new table instead of the first row.
		Using pt As New modPerformance.TraceObject

			Dim lstrWhere As New List(Of String)
			Dim sp As SqlParameter
			Dim drs() As clsDrSalesShift
			Dim dr As clsDrSalesShift
			Dim dtNew As clsDtSalesShift

			Try
				' The result table is independent of dtTable, so changes to its rows do not reach
				' the source.
				dtNew = New clsDtSalesShift

				'build filter string
				For Each sp In aspParams
					'check parameter name is valid
					If sp.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)

					'check data type
					If TypeOf sp.Value Is String Then

						lstrWhere.Add(sp.ParameterName.Substring(1) & " = '" & CType(sp.Value, String).Replace("'", "''") & "'")

					ElseIf TypeOf sp.Value Is Boolean Then

						lstrWhere.Add(sp.ParameterName.Substring(1) & " = " & CType(CType(sp.Value, Boolean), String))

					ElseIf TypeOf sp.Value Is DateTime Then

						lstrWhere.Add(String.Format(CultureInfo.InvariantCulture.DateTimeFormat, sp.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", sp.Value))

					ElseIf IsNumeric(sp.Value) = True Then

						lstrWhere.Add(String.Format(CultureInfo.InvariantCulture.NumberFormat, sp.ParameterName.Substring(1) & " = {0}", sp.Value))

					ElseIf TypeOf sp.Value Is Guid Then

						lstrWhere.Add(sp.ParameterName.Substring(1) & " = '" & sp.Value.ToString() & "'")

					Else

						Throw New ApplicationException("Cannot select by data type '" & sp.Value.GetType().ToString() & "' on field [" & sp.ParameterName.Substring(1) & "]")

					End If
				Next

				'lookup row via select
				drs = DirectCast(dtTable.Select(String.Join(" AND ", lstrWhere.ToArray())), clsDrSalesShift())
				If drs IsNot Nothing Then
					' ImportRow copies each row's values and row state into dtNew instead of
					' moving the row.
					For Each dr In drs
						dtNew.ImportRow(dr)
					Next
				End If
			Catch ex As Threading.ThreadAbortException

				Throw
			Catch ex As Exception

				'error filtering data
				pt.Exception(ex)
				Throw New ApplicationException("clsDbSalesShift.LookupDataTableFromTable: Error filtering data in table ""SalesShift"": " & ex.Message, ex)
			End Try

			' When nothing matches, the result is an empty clsDtSalesShift, never Nothing.
			Return dtNew
		End Using
	End Function

#End Region

#Region "Parameter Functions"

	''' <summary>
	''' The parameter name is the column name with "@" in front, which Delete and the Lookup methods
	''' rely on to derive the column.
	''' </summary>
	Friend Shared Function ParamfldSalesShiftID(lngfldSalesShiftID As Long) As SqlParameter
		Return New SqlParameter With {.ParameterName = "@fldSalesShiftID", .SqlDbType = SqlDbType.BigInt, .Value = lngfldSalesShiftID}
	End Function

	Friend Shared Function ParamfldSalesShiftOpenDate(dtfldSalesShiftOpenDate As Date) As SqlParameter
		Return New SqlParameter With {.ParameterName = "@fldSalesShiftOpenDate", .SqlDbType = SqlDbType.DateTime, .Value = dtfldSalesShiftOpenDate}
	End Function

	Friend Shared Function ParamfldSalesShiftCloseDate(dtfldSalesShiftCloseDate As Date) As SqlParameter
		Return New SqlParameter With {.ParameterName = "@fldSalesShiftCloseDate", .SqlDbType = SqlDbType.DateTime, .Value = dtfldSalesShiftCloseDate}
	End Function

	Friend Shared Function ParamfldSalesShiftClosed(blnfldSalesShiftClosed As Boolean) As SqlParameter
		Return New SqlParameter With {.ParameterName = "@fldSalesShiftClosed", .SqlDbType = SqlDbType.Bit, .Value = blnfldSalesShiftClosed}
	End Function

	''' <summary>
	''' Unlike ParamfldSalesShiftNote, this does not turn Nothing into DBNull.
	''' </summary>
	Friend Shared Function ParamfldSalesShiftComputerName(strfldSalesShiftComputerName As String) As SqlParameter
		Return New SqlParameter With {.ParameterName = "@fldSalesShiftComputerName", .SqlDbType = SqlDbType.VarChar, .Value = strfldSalesShiftComputerName}
	End Function

	Friend Shared Function LikeParamfldSalesShiftComputerName(strfldSalesShiftComputerName As String) As SqlParameter
		' Builds a contains pattern with LIKE wildcards escaped. "[" is replaced first so the
		' brackets added for % and _ are not escaped again; for example, "PC_1" becomes
		' "%PC[_]1%". A Nothing argument throws.
		Return New SqlParameter With {.ParameterName = "@fldSalesShiftComputerName", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strfldSalesShiftComputerName.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
	End Function

	''' <summary>
	''' Nothing becomes DBNull.Value; the Lookup methods reject such a parameter because DBNull
	''' matches none of their type tests.
	''' </summary>
	Friend Shared Function ParamfldSalesShiftNote(strfldSalesShiftNote As String) As SqlParameter
		Dim prm As New SqlParameter
		prm.ParameterName = "@fldSalesShiftNote"
		prm.SqlDbType = SqlDbType.VarChar
		If strfldSalesShiftNote Is Nothing Then
			prm.Value = DBNull.Value
		Else
			prm.Value = strfldSalesShiftNote
		End If
		Return prm
	End Function

	Friend Shared Function LikeParamfldSalesShiftNote(strfldSalesShiftNote As String) As SqlParameter
		' Uses the same escaping and % wrapping as LikeParamfldSalesShiftComputerName, and a
		' Nothing argument also throws.
		Return New SqlParameter With {.ParameterName = "@fldSalesShiftNote", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strfldSalesShiftNote.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
	End Function

	''' <summary>
	''' A nullable argument without a value becomes DBNull.Value; otherwise the value is stored as a
	''' boxed Boolean, which the Lookup methods format as True or False.
	''' </summary>
	Friend Shared Function ParamfldSalesShiftExported(blnfldSalesShiftExported As Boolean?) As SqlParameter
		Dim prm As New SqlParameter
		prm.ParameterName = "@fldSalesShiftExported"
		prm.SqlDbType = SqlDbType.Bit
		If Not blnfldSalesShiftExported.HasValue Then
			prm.Value = DBNull.Value
		Else
			prm.Value = blnfldSalesShiftExported
		End If
		Return prm
	End Function

#End Region

End Class

' Reads, deletes, filters and totals rows of the PosSafeDrop table for the partial class
' clsDbPosSafeDrop, and declares its typed DataTable. Each ParamArray method builds its WHERE
' clause by stripping the leading '@' from each parameter name to get the column name, so
' parameter names must match column names, as those from the Param helpers do. Database work
' either opens its own connection from g_strConnectionString or runs on a connection the caller
' has already opened, with or without a transaction. The Lookup functions work on an already
' filled table in memory, turning the same parameters into a DataTable.Select filter instead of
' SQL. Each method traces through modPerformance.TraceObject and rethrows failures as
' ApplicationException with the inner exception attached.
Imports System.Data.SqlClient

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
Partial Public NotInheritable Class clsDbPosSafeDrop

#Region "PosSafeDrop Field Name Constants"
#End Region

#Region "PosSafeDrop Methods"

#Region "Fill Methods"

	''' <summary>
	''' Loads matching rows into the PosSafeDrop table of dsDataSet on the caller's open connection,
	''' inside stTransaction when one is given. String-valued parameters are matched with LIKE and
	''' all others with equality. With no parameters the WHERE clause is left off and the whole
	''' table is loaded.
	''' </summary>
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
		Using otiTracer As New modPerformance.TraceObject()

			Try

				Dim strFill As String
				Dim aspParam As SqlParameter
				Dim lst As New List(Of String)

				strFill = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop]"

				For Each aspParam In aspParams

					' Checked up front because the same name becomes the SQL placeholder, and
					' SqlClient placeholders must start with '@'.
					If aspParam.ParameterName.StartsWith("@") = False Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If

					' Example: LikeParamSafeDropUser("an") has the value "%an%", giving
					' [SafeDropUser] LIKE @SafeDropUser. ParamSafeDropUser also carries a String,
					' so it is compared with LIKE too, and any % or _ in its value act as
					' wildcards. Non-string values such as the BigInt shift ID get '='.
					If TypeOf (aspParam.Value) Is String Then
						lst.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
					Else
						lst.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
					End If
				Next

				If lst.Count > 0 Then
					' Conditions are joined with AND, so each extra parameter narrows the result.
					strFill &= " WHERE " & Join(lst.ToArray, " AND ")
				End If

				' strOrderBy is appended exactly as given, so it must be ORDER BY
				' text such as "[SafeDropDate] DESC".
				strFill &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scCommand As New SqlCommand(strFill, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					' The same parameter objects whose names built the clause are attached, so
					' each placeholder gets exactly one value.
					scCommand.Parameters.AddRange(aspParams)
					Using sdpAdapter As New SqlDataAdapter(scCommand)
						' PosSafeDrop matches the TableName that the clsDtPosSafeDrop constructor
						' sets, so an instance of that table in the DataSet receives these rows.
						' Fill adds to the rows already there rather than clearing them.
						sdpAdapter.Fill(dsDataSet, "PosSafeDrop")
					End Using
				End Using

			Catch ex As Threading.ThreadAbortException
				' Thread aborts are traced and rethrown as they are instead of being wrapped, so
				' the runtime still sees its own exception type.
				otiTracer.Exception(ex)
				Throw
			Catch ex As Exception
				otiTracer.Exception(ex)
				' Every other failure is wrapped with the table name, with the original exception
				' kept as the inner exception. This includes the '@' check above.
				Throw New ApplicationException("clsDbPosSafeDrop.Fill: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)
			End Try

		End Using
	End Sub

	''' <summary>
	''' Loads the single row with the given key into the PosSafeDrop table of dsDataSet, inside the
	''' caller's transaction. A key that matches no row adds nothing and raises no error.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidSafeDropGuid As Guid)
		Using otiTracer As New modPerformance.TraceObject()

			Try

				Dim strFill As String

				strFill = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop] WHERE [SafeDropGuid] = @SafeDropGuid"

				Using scCommand As New SqlCommand(strFill, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					' AddWithValue infers UniqueIdentifier from the Guid, which is the same type
					' ParamSafeDropGuid sets explicitly.
					scCommand.Parameters.AddWithValue("@SafeDropGuid", guidSafeDropGuid)
					Using sdpAdapter As New SqlDataAdapter(scCommand)
						sdpAdapter.Fill(dsDataSet, "PosSafeDrop")
					End Using
				End Using

			Catch ex As Threading.ThreadAbortException
				otiTracer.Exception(ex)
				Throw
			Catch ex As Exception
				otiTracer.Exception(ex)
				Throw New ApplicationException("clsDbPosSafeDrop.Fill: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)
			End Try

		End Using
	End Sub

#End Region

#Region "Get Methods"
#End Region

#Region "Delete Methods"

	''' <summary>
	''' Removes the row with this key on a connection of its own from g_strConnectionString. The
	''' delete therefore commits by itself and is not part of any transaction the caller holds. A
	''' key that matches no row is not an error.
	''' </summary>
	Friend Shared Sub Delete(ByVal guidSafeDropGuid As Guid)
		Using otiTracer As New modPerformance.TraceObject()

			Try

				Dim strDelete As String

				strDelete = "DELETE FROM [PosSafeDrop] WHERE [SafeDropGuid] = @SafeDropGuid"

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strDelete, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddWithValue("@SafeDropGuid", guidSafeDropGuid)
						scCommand.ExecuteNonQuery()
					End Using
					' The Using block would also release the connection, including when
					' ExecuteNonQuery throws.
					scConnection.Close()
				End Using

			Catch ex As Threading.ThreadAbortException
				otiTracer.Exception(ex)
				Throw
			Catch ex As Exception
				otiTracer.Exception(ex)
				Throw New ApplicationException("clsDbPosSafeDrop.Delete: Error deleting data from table ""PosSafeDrop"": " & ex.Message, ex)
			End Try

		End Using
	End Sub

	''' <summary>
	''' Deletes every row that matches all parameters by equality, on its own connection. Called
	''' with no parameters, the WHERE clause is left off and the statement removes every row of
	''' PosSafeDrop.
	''' </summary>
	Friend Shared Sub Delete(ByVal ParamArray aspParams() As SqlParameter)
		Using otiTracer As New modPerformance.TraceObject()

			Try

				Dim strDelete As String
				Dim aspParam As SqlParameter
				Dim lst As New List(Of String)

				strDelete = "DELETE FROM [PosSafeDrop]"

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					For Each aspParam In aspParams

						If aspParam.ParameterName.StartsWith("@") = False Then
							Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
						End If

						' Unlike FillLikeSort, strings are compared with '=' here. A LikeParam
						' value such as "%an%" therefore matches only that literal text.
						lst.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
					Next

					If lst.Count > 0 Then
						strDelete &= " WHERE " & Join(lst.ToArray, " AND ")
					End If

					Using scCommand As New SqlCommand(strDelete, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)
						scCommand.ExecuteNonQuery()
					End Using

					scConnection.Close()
				End Using

			Catch ex As Threading.ThreadAbortException
				otiTracer.Exception(ex)
				Throw
			Catch ex As Exception
				otiTracer.Exception(ex)
				Throw New ApplicationException("clsDbPosSafeDrop.Delete: Error deleting data from table ""PosSafeDrop"": " & ex.Message, ex)
			End Try

		End Using
	End Sub

	''' <summary>
	''' Deletes by key on a connection the caller has already opened. Because the command is created
	''' without a transaction, SqlClient requires that connection to have no pending transaction.
	''' </summary>
	Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal guidSafeDropGuid As Guid)
		Using otiTracer As New modPerformance.TraceObject()

			Try

				Dim strDelete As String

				strDelete = "DELETE FROM [PosSafeDrop] WHERE [SafeDropGuid] = @SafeDropGuid"

				Using scCommand As New SqlCommand(strDelete, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@SafeDropGuid", guidSafeDropGuid)
					scCommand.ExecuteNonQuery()
				End Using

			Catch ex As Threading.ThreadAbortException
				otiTracer.Exception(ex)
				Throw
			Catch ex As Exception
				otiTracer.Exception(ex)
				Throw New ApplicationException("clsDbPosSafeDrop.Delete: Error deleting data from table ""PosSafeDrop"": " & ex.Message, ex)
			End Try

		End Using
	End Sub

	''' <summary>
	''' Equality delete on the caller's open connection without a transaction. An empty parameter
	''' list deletes every row.
	''' </summary>
	Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
		Using otiTracer As New modPerformance.TraceObject()

			Try

				Dim strDelete As String
				Dim aspParam As SqlParameter
				Dim lst As New List(Of String)

				strDelete = "DELETE FROM [PosSafeDrop]"

				For Each aspParam In aspParams

					If aspParam.ParameterName.StartsWith("@") = False Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If

					lst.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
				Next

				If lst.Count > 0 Then
					strDelete &= " WHERE " & Join(lst.ToArray, " AND ")
				End If

				Using scCommand As New SqlCommand(strDelete, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					scCommand.ExecuteNonQuery()
				End Using

			Catch ex As Threading.ThreadAbortException
				otiTracer.Exception(ex)
				Throw
			Catch ex As Exception
				otiTracer.Exception(ex)
				Throw New ApplicationException("clsDbPosSafeDrop.Delete: Error deleting data from table ""PosSafeDrop"": " & ex.Message, ex)
			End Try

		End Using
	End Sub

	''' <summary>
	''' Deletes by key inside stTransaction, so the delete is undone if the caller rolls back.
	''' </summary>
	Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidSafeDropGuid As Guid)
		Using otiTracer As New modPerformance.TraceObject()

			Try

				Dim strDelete As String

				strDelete = "DELETE FROM [PosSafeDrop] WHERE [SafeDropGuid] = @SafeDropGuid"

				Using scCommand As New SqlCommand(strDelete, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@SafeDropGuid", guidSafeDropGuid)
					scCommand.ExecuteNonQuery()
				End Using

			Catch ex As Threading.ThreadAbortException
				otiTracer.Exception(ex)
				Throw
			Catch ex As Exception
				otiTracer.Exception(ex)
				Throw New ApplicationException("clsDbPosSafeDrop.Delete: Error deleting data from table ""PosSafeDrop"": " & ex.Message, ex)
			End Try

		End Using
	End Sub

	''' <summary>
	''' Transactional form of the parameter delete. As with the other forms, passing no parameters
	''' deletes every row, here within the transaction.
	''' </summary>
	Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
		Using otiTracer As New modPerformance.TraceObject()

			Try

				Dim strDelete As String
				Dim aspParam As SqlParameter
				Dim lst As New List(Of String)

				strDelete = "DELETE FROM [PosSafeDrop]"

				For Each aspParam In aspParams

					If aspParam.ParameterName.StartsWith("@") = False Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If

					lst.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
				Next

				If lst.Count > 0 Then
					strDelete &= " WHERE " & Join(lst.ToArray, " AND ")
				End If

				Using scCommand As New SqlCommand(strDelete, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					scCommand.ExecuteNonQuery()
				End Using

			Catch ex As Threading.ThreadAbortException
				otiTracer.Exception(ex)
				Throw
			Catch ex As Exception
				otiTracer.Exception(ex)
				Throw New ApplicationException("clsDbPosSafeDrop.Delete: Error deleting data from table ""PosSafeDrop"": " & ex.Message, ex)
			End Try

		End Using
	End Sub

#End Region

#Region "Lookup Methods"
	''' <summary>
	''' Finds a row in an already loaded table without touching the database. Each parameter becomes
	''' one DataTable.Select term, and the terms are joined with AND. Returns the first row Select
	''' yields, or Nothing when none match. With no parameters the filter is empty, Select returns
	''' every row, and the table's first row comes back.
	''' </summary>
	Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDbPosSafeDrop.clsDtPosSafeDrop, ByVal ParamArray aspParams() As SqlParameter) As clsDbPosSafeDrop.clsDrPosSafeDrop
		Using otiTracer As New modPerformance.TraceObject()

			Dim aspParam As SqlParameter
			Dim lst As New List(Of String)

			Try

				For Each aspParam In aspParams

					If aspParam.ParameterName.StartsWith("@") = False Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If

					' The String test comes before IsNumeric, so numeric text such as "42" stays a
					' quoted string literal. Date is also tested before IsNumeric.
					If TypeOf (aspParam.Value) Is String Then
						' Single quotes are doubled for the filter syntax; for example, "O'Neil"
						' becomes SafeDropUser = 'O''Neil'.
						lst.Add(aspParam.ParameterName.Substring(1) & " = '" & CStr(aspParam.Value).Replace("'", "''") & "'")
					ElseIf TypeOf (aspParam.Value) Is Boolean Then
						' Concatenation turns the Boolean into the text True or False, which the
						' filter syntax reads as a boolean constant.
						lst.Add(aspParam.ParameterName.Substring(1) & " = " & CBool(aspParam.Value))
					ElseIf TypeOf (aspParam.Value) Is Date Then
						' Filter date literals go between # marks. The invariant format with seven
						' fractional digits keeps the full DateTime value whatever the current
						' culture.
						lst.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat, aspParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", aspParam.Value))
					ElseIf IsNumeric(aspParam.Value) Then
						' Invariant formatting keeps '.' as the decimal separator. For example,
						' 12.5D gives SafeDropAmount = 12.5 even where the culture uses a comma.
						lst.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat, aspParam.ParameterName.Substring(1) & " = {0}", aspParam.Value))
					ElseIf TypeOf (aspParam.Value) Is Guid Then
						' Guids are written as quoted text from ToString.
						lst.Add(aspParam.ParameterName.Substring(1) & " = '" & aspParam.Value.ToString & "'")
					Else
						' Any other value type has no literal form in this builder and is
						' rejected. The rejection reaches the caller wrapped in
						' ApplicationException.
						Throw New ApplicationException("Cannot select by data type '" & aspParam.Value.GetType.ToString & "' on field [" & aspParam.ParameterName.Substring(1) & "]")
					End If
				Next

				' Worked example: ParamSafeDropShiftID(7) with ParamSafeDropUser("O'Neil")
				' produces the filter SafeDropShiftID = 7 AND SafeDropUser = 'O''Neil'.
				Dim adrFound As clsDbPosSafeDrop.clsDrPosSafeDrop() = CType(dtTable.Select(String.Join(" AND ", lst.ToArray)), clsDbPosSafeDrop.clsDrPosSafeDrop())

				If adrFound Is Nothing OrElse adrFound.Length = 0 Then
					LookupDataRowFromTable = Nothing
				Else
					LookupDataRowFromTable = CType(adrFound(0), clsDbPosSafeDrop.clsDrPosSafeDrop)
				End If

			Catch ex As Threading.ThreadAbortException
				Throw
			Catch ex As Exception
				otiTracer.Exception(ex)
				Throw New ApplicationException("clsDbPosSafeDrop.LookupDataRowFromTable: Error filtering data in table ""PosSafeDrop"": " & ex.Message, ex)
			End Try

		End Using
	End Function

	''' <summary>
	''' Builds the filter the same way as LookupDataRowFromTable, but copies every match into a new
	''' clsDtPosSafeDrop and returns it. When nothing matches, the returned table is empty rather
	''' than Nothing.
	''' </summary>
	Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDbPosSafeDrop.clsDtPosSafeDrop, ByVal ParamArray aspParams() As SqlParameter) As clsDbPosSafeDrop.clsDtPosSafeDrop
		Using otiTracer As New modPerformance.TraceObject()

			Dim aspParam As SqlParameter
			Dim lst As New List(Of String)

			Try
				Dim dtResult As New clsDbPosSafeDrop.clsDtPosSafeDrop

				For Each aspParam In aspParams

					If aspParam.ParameterName.StartsWith("@") = False Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If

					If TypeOf (aspParam.Value) Is String Then
						lst.Add(aspParam.ParameterName.Substring(1) & " = '" & CStr(aspParam.Value).Replace("'", "''") & "'")
					ElseIf TypeOf (aspParam.Value) Is Boolean Then
						lst.Add(aspParam.ParameterName.Substring(1) & " = " & CBool(aspParam.Value))
					ElseIf TypeOf (aspParam.Value) Is Date Then
						lst.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat, aspParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", aspParam.Value))
					ElseIf IsNumeric(aspParam.Value) Then
						lst.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat, aspParam.ParameterName.Substring(1) & " = {0}", aspParam.Value))
					ElseIf TypeOf (aspParam.Value) Is Guid Then
						lst.Add(aspParam.ParameterName.Substring(1) & " = '" & aspParam.Value.ToString & "'")
					Else
						Throw New ApplicationException("Cannot select by data type '" & aspParam.Value.GetType.ToString & "' on field [" & aspParam.ParameterName.Substring(1) & "]")
					End If
				Next

				Dim adrSelect As clsDbPosSafeDrop.clsDrPosSafeDrop() = CType(dtTable.Select(String.Join(" AND ", lst.ToArray)), clsDbPosSafeDrop.clsDrPosSafeDrop())

				If adrSelect IsNot Nothing Then
					For Each drFound In adrSelect
						' ImportRow copies the row's values and row state and leaves the source
						' row in dtTable, so edits to the result do not reach the original table.
						dtResult.ImportRow(drFound)
					Next
				End If

				Return dtResult

			Catch ex As Threading.ThreadAbortException
				Throw
			Catch ex As Exception
				otiTracer.Exception(ex)
				Throw New ApplicationException("clsDbPosSafeDrop.LookupDataTableFromTable: Error filtering data in table ""PosSafeDrop"": " & ex.Message, ex)
			End Try

		End Using
	End Function

#End Region

#Region "Parameter Methods"

#Region "Typed Parameter Methods"

	''' <summary>
	''' Each typed builder names its parameter '@' plus the column name, which the ParamArray
	''' methods strip to find the column.
	''' </summary>
	Friend Shared Function ParamSafeDropGuid(ByVal guidSafeDropGuid As Guid) As SqlParameter
		ParamSafeDropGuid = New SqlParameter With {.ParameterName = "@SafeDropGuid", .SqlDbType = SqlDbType.UniqueIdentifier, .Value = guidSafeDropGuid}
	End Function

	Friend Shared Function ParamSafeDropDate(ByVal dtSafeDropDate As DateTime) As SqlParameter
		' SqlDbType.DateTime is the SQL Server datetime type, whose range and precision are
		' narrower than those of .NET DateTime.
		ParamSafeDropDate = New SqlParameter With {.ParameterName = "@SafeDropDate", .SqlDbType = SqlDbType.DateTime, .Value = dtSafeDropDate}
	End Function

	Friend Shared Function ParamSafeDropShiftID(ByVal lngSafeDropShiftID As Long) As SqlParameter
		' BigInt matches the Long shift ID; in the Lookup functions this value takes the IsNumeric
		' branch.
		ParamSafeDropShiftID = New SqlParameter With {.ParameterName = "@SafeDropShiftID", .SqlDbType = SqlDbType.BigInt, .Value = lngSafeDropShiftID}
	End Function

	Friend Shared Function ParamSafeDropUser(ByVal strSafeDropUser As String) As SqlParameter
		ParamSafeDropUser = New SqlParameter With {.ParameterName = "@SafeDropUser", .SqlDbType = SqlDbType.VarChar, .Value = strSafeDropUser}
	End Function

	Friend Shared Function LikeParamSafeDropUser(ByVal strSafeDropUser As String) As SqlParameter
		' Builds a contains-pattern: [, % and _ are wrapped in brackets so they match literally,
		' then % is added at both ends, so "a_b" becomes "%a[_]b%". The [ replacement runs first
		' so the brackets added for % and _ are not escaped again. The input must not be Nothing,
		' because Replace is called on it.
		LikeParamSafeDropUser = New SqlParameter With {.ParameterName = "@SafeDropUser", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strSafeDropUser.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
	End Function

	Friend Shared Function ParamSafeDropTerminal(ByVal strSafeDropTerminal As String) As SqlParameter
		ParamSafeDropTerminal = New SqlParameter With {.ParameterName = "@SafeDropTerminal", .SqlDbType = SqlDbType.VarChar, .Value = strSafeDropTerminal}
	End Function

	Friend Shared Function LikeParamSafeDropTerminal(ByVal strSafeDropTerminal As String) As SqlParameter
		' Uses the same escaping and wrapping as LikeParamSafeDropUser, for the terminal column.
		LikeParamSafeDropTerminal = New SqlParameter With {.ParameterName = "@SafeDropTerminal", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strSafeDropTerminal.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
	End Function

	Friend Shared Function ParamSafeDropAmount(ByVal decSafeDropAmount As Decimal) As SqlParameter
		' SQL Server money keeps four decimal places, so amounts with more digits are rounded when
		' sent.
		ParamSafeDropAmount = New SqlParameter With {.ParameterName = "@SafeDropAmount", .SqlDbType = SqlDbType.Money, .Value = decSafeDropAmount}
	End Function

	''' <summary>
	''' Sums SafeDropAmount over all rows of one shift on the caller's open connection, inside
	''' stTransaction when one is given. Returns 0 when the shift has no rows, because SUM then
	''' yields NULL and decResult keeps its default.
	''' </summary>
	Friend Shared Function GetShiftSafeDropTotal(ByVal lngShiftID As Long, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Decimal
		Using otiTracer As New modPerformance.TraceObject()

			Dim decResult As Decimal
			Dim objResult As Object
			Dim strSelect As String

			Try
				strSelect = "SELECT SUM([SafeDropAmount]) FROM [PosSafeDrop] WHERE [SafeDropShiftID] = @SafeDropShiftID"
				' No CommandTimeout is set, so the SqlCommand default of 30 seconds applies
				' instead of the 60 used by the other queries here.
				Using sccCommand As New SqlCommand(strSelect, scConnection, stTransaction)
					sccCommand.Parameters.AddWithValue("@SafeDropShiftID", lngShiftID)
					objResult = sccCommand.ExecuteScalar()
					' ExecuteScalar returns DBNull for a NULL sum and Nothing when no row comes
					' back; both leave the result at 0.
					If objResult IsNot Nothing AndAlso TypeOf (objResult) IsNot DBNull Then
						' A value CDec cannot convert is ignored, so the method returns 0 instead
						' of failing.
						Try
							decResult = CDec(objResult)
						Catch
						End Try
					End If
				End Using
			Catch ex As Threading.ThreadAbortException
				otiTracer.Exception(ex)
				Throw
			Catch ex As Exception
				otiTracer.Exception(ex)
				Throw New ApplicationException("clsDbPosSafeDrop.GetTableData: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)
			End Try

			Return decResult
		End Using
	End Function

	''' <summary>
	''' Overload without a transaction, with the same result rules as the first one. The connection
	''' must be open and, as SqlClient requires, must have no pending transaction.
	''' </summary>
	Friend Shared Function GetShiftSafeDropTotal(ByVal scConnection As SqlConnection, ByVal lngShiftID As Long) As Decimal
		Using otiTracer As New modPerformance.TraceObject()

			Dim decResult As Decimal
			Dim objResult As Object
			Dim strSelect As String

			Try
				strSelect = "SELECT SUM([SafeDropAmount]) FROM [PosSafeDrop] WHERE [SafeDropShiftID] = @SafeDropShiftID"
				Using sccCommand As New SqlCommand(strSelect, scConnection)
					sccCommand.Parameters.AddWithValue("@SafeDropShiftID", lngShiftID)
					objResult = sccCommand.ExecuteScalar()
					If objResult IsNot Nothing AndAlso TypeOf (objResult) IsNot DBNull Then
						Try
							decResult = CDec(objResult)
						Catch
						End Try
					End If
				End Using
			Catch ex As Threading.ThreadAbortException
				otiTracer.Exception(ex)
				Throw
			Catch ex As Exception
				otiTracer.Exception(ex)
				Throw New ApplicationException("clsDbPosSafeDrop.GetTableData: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)
			End Try

			Return decResult
		End Using
	End Function

	''' <summary>
	''' Same as the first overload with the transaction placed before the shift ID. A Nothing
	''' transaction behaves like the overload without one.
	''' </summary>
	Friend Shared Function GetShiftSafeDropTotal(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngShiftID As Long) As Decimal
		Using otiTracer As New modPerformance.TraceObject()

			Dim decResult As Decimal
			Dim objResult As Object
			Dim strSelect As String

			Try
				strSelect = "SELECT SUM([SafeDropAmount]) FROM [PosSafeDrop] WHERE [SafeDropShiftID] = @SafeDropShiftID"
				Using sccCommand As New SqlCommand(strSelect, scConnection, stTransaction)
					sccCommand.Parameters.AddWithValue("@SafeDropShiftID", lngShiftID)
					objResult = sccCommand.ExecuteScalar()
					If objResult IsNot Nothing AndAlso TypeOf (objResult) IsNot DBNull Then
						Try
							decResult = CDec(objResult)
						Catch
						End Try
					End If
				End Using
			Catch ex As Threading.ThreadAbortException
				otiTracer.Exception(ex)
				Throw
			Catch ex As Exception
				otiTracer.Exception(ex)
				Throw New ApplicationException("clsDbPosSafeDrop.GetTableData: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)
			End Try

			Return decResult
		End Using
	End Function

#End Region

#End Region

#End Region

#Region "PosSafeDrop DataTable"
	Partial Public Class clsDtPosSafeDrop
		Inherits TypedTableBase(Of clsDbPosSafeDrop.clsDrPosSafeDrop)

#Region "Column Variables"
		''' <summary>
		''' Column references for the six columns the Fill queries select.
		''' </summary>
		Private m_dcSafeDropGuid As DataColumn
		Private m_dcSafeDropDate As DataColumn
		Private m_dcSafeDropShiftID As DataColumn
		Private m_dcSafeDropUser As DataColumn
		Private m_dcSafeDropTerminal As DataColumn
		Private m_dcSafeDropAmount As DataColumn
#End Region

#Region "Events"
		Public Event PosSafeDropRowChanging As PosSafeDropRowChangeEventHandler
		Public Event PosSafeDropRowChanged As PosSafeDropRowChangeEventHandler
		Public Event PosSafeDropRowDeleting As PosSafeDropRowChangeEventHandler
		Public Event PosSafeDropRowDeleted As PosSafeDropRowChangeEventHandler
#End Region

#Region "Constructors"
		''' <summary>
		''' TableName is set to PosSafeDrop, the same name the Fill methods pass to
		''' SqlDataAdapter.Fill. InitClass runs between BeginInit and EndInit, so the DataTable
		''' holds back its initialization work until InitClass has finished.
		''' </summary>
		Public Sub New()
			MyBase.New()
			Me.TableName = "PosSafeDrop"
			Me.BeginInit()
			Me.InitClass()
			Me.EndInit()
		End Sub
#End Region

	End Class
#End Region

End Class
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths

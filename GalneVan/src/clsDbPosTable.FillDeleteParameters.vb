' Builds and runs SQL against the PosTable table, and filters PosTable data already in memory. The
' Fill variants turn SqlParameter objects into WHERE clauses by using each parameter's name, minus
' '@', as the column name, so the Param* factories at the end must produce names that match
' PosTable columns. The Delete overloads reuse the same clause builder and either open their own
' connection from g_strConnectionString or run on a caller's connection and optional transaction.
' The Lookup functions turn the same parameters into DataTable.Select expressions instead of SQL.
' GetAllTables reads rows into RestaurantTable objects ordered by SortOrder, then Name.
Imports System.Data.SqlClient
Imports System.Threading

Partial Public NotInheritable Class clsDbPosTable
	#Region "Fill Methods"
	''' <summary>
	''' Loads the PosTable rows that match every supplied parameter into the DataSet. With no
	''' parameters no WHERE is added and every row is returned. The connection and transaction come
	''' from the caller, so the command joins whatever transaction the caller opened.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlClient.SqlParameter())
		Using o As New modPerformance.TraceObject
			Try
				Dim strSql As String
				Dim aslFilter As New List(Of String)

				strSql = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable]"
				For Each sp As SqlParameter In aspParams
					If sp.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					' The column name is the parameter name with '@' trimmed from both ends, so
					' ParamCapacity(4), named "@Capacity", yields "[Capacity] = @Capacity". The
					' value itself never enters the SQL text.
					aslFilter.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
				Next
				' Two parameters, @Location and @Active, give " WHERE [Location] = @Location AND
				' [Active] = @Active".
				If aslFilter.Count > 0 Then strSql &= " WHERE " & Join(aslFilter.ToArray, " AND ")

				Using cmdCommand As New SqlCommand(strSql, scConnection, stTransaction)
					' The timeout is 60 seconds, double the SqlCommand default of 30.
					cmdCommand.CommandTimeout = 60
					' The same SqlParameter objects are attached, so their names match the
					' placeholders built above.
					cmdCommand.Parameters.AddRange(aspParams)
					Using daDataAdapter As New SqlDataAdapter(cmdCommand)
						' Rows go into the table named "PosTable", which is created if absent.
						' Repeated calls on the same DataSet add to that table, or update rows
						' when a primary key is defined, rather than clearing it.
						daDataAdapter.Fill(dsDataSet, "PosTable")
					End Using
				End Using
			Catch t As ThreadAbortException
				' Thread aborts are logged and rethrown unchanged rather than wrapped, so callers
				' still see the abort type.
				o.Exception(t)
				Throw
			Catch ex As Exception
				o.Exception(ex)
				' Any other failure, including the missing-'@' check, is logged and rewrapped with
				' the table name; the original exception stays as InnerException.
				Throw New ApplicationException("clsDbPosTable.Fill: Error retrieving data from table ""PosTable"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Same as Fill, but strOrderBy is inserted verbatim after ORDER BY. It must be a valid column
	''' list, for example "[SortOrder], [Name]".
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlClient.SqlParameter())
		Using o As New modPerformance.TraceObject
			Try
				Dim strSql As String
				Dim aslFilter As New List(Of String)

				strSql = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable]"
				For Each sp As SqlParameter In aspParams
					If sp.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					aslFilter.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
				Next
				If aslFilter.Count > 0 Then strSql &= " WHERE " & Join(aslFilter.ToArray, " AND ")
				' An empty or Nothing order falls back to ORDER BY (SELECT NULL), which is valid
				' T-SQL but imposes no particular order.
				strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using cmdCommand As New SqlCommand(strSql, scConnection, stTransaction)
					cmdCommand.CommandTimeout = 60
					cmdCommand.Parameters.AddRange(aspParams)
					Using daDataAdapter As New SqlDataAdapter(cmdCommand)
						daDataAdapter.Fill(dsDataSet, "PosTable")
					End Using
				End Using
			Catch t As ThreadAbortException
				o.Exception(t)
				Throw
			Catch ex As Exception
				o.Exception(ex)
				Throw New ApplicationException("clsDbPosTable.Fill: Error retrieving data from table ""PosTable"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Works like Fill, but string-valued parameters are compared with LIKE, so they should come
	''' from the LikeParam* functions for substring matching. Non-string values still use equality.
	''' </summary>
	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlClient.SqlParameter())
		Using o As New modPerformance.TraceObject
			Try
				Dim strSql As String
				Dim aslFilter As New List(Of String)

				strSql = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable]"
				For Each sp As SqlParameter In aspParams
					If sp.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					' The choice follows the runtime type of Value, not SqlDbType. A ParamName
					' value also goes through LIKE, where any '%' or '_' it contains acts as a
					' wildcard because ParamName does not escape them.
					If TypeOf sp.Value Is String Then
						aslFilter.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
					Else
						aslFilter.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
					End If
				Next
				If aslFilter.Count > 0 Then strSql &= " WHERE " & Join(aslFilter.ToArray, " AND ")

				Using cmdCommand As New SqlCommand(strSql, scConnection, stTransaction)
					cmdCommand.CommandTimeout = 60
					cmdCommand.Parameters.AddRange(aspParams)
					Using daDataAdapter As New SqlDataAdapter(cmdCommand)
						daDataAdapter.Fill(dsDataSet, "PosTable")
					End Using
				End Using
			Catch t As ThreadAbortException
				o.Exception(t)
				Throw
			Catch ex As Exception
				o.Exception(ex)
				Throw New ApplicationException("clsDbPosTable.Fill: Error retrieving data from table ""PosTable"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Combines FillLike's LIKE-for-strings filter with FillSort's ORDER BY handling.
	''' </summary>
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlClient.SqlParameter())
		Using o As New modPerformance.TraceObject
			Try
				Dim strSql As String
				Dim aslFilter As New List(Of String)

				strSql = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable]"
				For Each sp As SqlParameter In aspParams
					If sp.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					If TypeOf sp.Value Is String Then
						aslFilter.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
					Else
						aslFilter.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
					End If
				Next
				If aslFilter.Count > 0 Then strSql &= " WHERE " & Join(aslFilter.ToArray, " AND ")
				strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using cmdCommand As New SqlCommand(strSql, scConnection, stTransaction)
					cmdCommand.CommandTimeout = 60
					cmdCommand.Parameters.AddRange(aspParams)
					Using daDataAdapter As New SqlDataAdapter(cmdCommand)
						daDataAdapter.Fill(dsDataSet, "PosTable")
					End Using
				End Using
			Catch t As ThreadAbortException
				o.Exception(t)
				Throw
			Catch ex As Exception
				o.Exception(ex)
				Throw New ApplicationException("clsDbPosTable.Fill: Error retrieving data from table ""PosTable"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Loads the row, if any, whose PosTableID equals the given Guid, using a fixed query instead
	''' of the parameter-driven builder.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPosTableID As System.Guid)
		Using o As New modPerformance.TraceObject
			Try
				Dim strSql As String

				strSql = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable] WHERE [PosTableID] = @PosTableID"

				Using cmdCommand As New SqlCommand(strSql, scConnection, stTransaction)
					cmdCommand.CommandTimeout = 60
					' AddWithValue infers the SQL type from the Guid, giving uniqueidentifier.
					cmdCommand.Parameters.AddWithValue("@PosTableID", guidPosTableID)
					Using daDataAdapter As New SqlDataAdapter(cmdCommand)
						daDataAdapter.Fill(dsDataSet, "PosTable")
					End Using
				End Using
			Catch t As ThreadAbortException
				o.Exception(t)
				Throw
			Catch ex As Exception
				o.Exception(ex)
				Throw New ApplicationException("clsDbPosTable.Fill: Error retrieving data from table ""PosTable"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	#End Region 'Fill Methods

	#Region "Delete Methods"
	''' <summary>
	''' Opens its own connection from g_strConnectionString, so the delete runs outside any
	''' transaction the caller holds and takes effect immediately.
	''' </summary>
	Friend Shared Sub Delete(ByVal guidPosTableID As System.Guid)
		Using o As New modPerformance.TraceObject
			Try
				Dim strSql As String

				strSql = "DELETE FROM [PosTable] WHERE [PosTableID] = @PosTableID"

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using cmdCommand As New SqlCommand(strSql, scConnection)
						cmdCommand.CommandTimeout = 60
						cmdCommand.Parameters.AddWithValue("@PosTableID", guidPosTableID)
						' The affected-row count is discarded, so deleting an ID that does not
						' exist is not an error.
						cmdCommand.ExecuteNonQuery()
					End Using
					scConnection.Close()
				End Using
			Catch t As ThreadAbortException
				o.Exception(t)
				Throw
			Catch ex As Exception
				o.Exception(ex)
				Throw New ApplicationException("clsDbPosTable.Delete: Error deleting data from table ""PosTable"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Deletes the rows matching every parameter on a private connection. With no parameters no
	''' WHERE is added, and every row in PosTable is deleted.
	''' </summary>
	Friend Shared Sub Delete(ByVal ParamArray aspParams As SqlClient.SqlParameter())
		Using o As New modPerformance.TraceObject
			Try
				Dim strSql As String
				Dim aslFilter As New List(Of String)

				strSql = "DELETE FROM [PosTable]"
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					For Each sp As SqlParameter In aspParams
						If sp.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
						aslFilter.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
					Next
					If aslFilter.Count > 0 Then strSql &= " WHERE " & Join(aslFilter.ToArray, " AND ")

					Using cmdCommand As New SqlCommand(strSql, scConnection)
						cmdCommand.CommandTimeout = 60
						cmdCommand.Parameters.AddRange(aspParams)
						cmdCommand.ExecuteNonQuery()
					End Using
					scConnection.Close()
				End Using
			Catch t As ThreadAbortException
				o.Exception(t)
				Throw
			Catch ex As Exception
				o.Exception(ex)
				Throw New ApplicationException("clsDbPosTable.Delete: Error deleting data from table ""PosTable"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Runs on the caller's connection, which must already be open. No transaction is passed, so
	''' ADO.NET rejects the command if that connection has a pending local transaction; use the
	''' overload with stTransaction in that case.
	''' </summary>
	Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal guidPosTableID As System.Guid)
		Using o As New modPerformance.TraceObject
			Try
				Dim strSql As String

				strSql = "DELETE FROM [PosTable] WHERE [PosTableID] = @PosTableID"

				Using cmdCommand As New SqlCommand(strSql, scConnection)
					cmdCommand.CommandTimeout = 60
					cmdCommand.Parameters.AddWithValue("@PosTableID", guidPosTableID)
					cmdCommand.ExecuteNonQuery()
				End Using
			Catch t As ThreadAbortException
				o.Exception(t)
				Throw
			Catch ex As Exception
				o.Exception(ex)
				Throw New ApplicationException("clsDbPosTable.Delete: Error deleting data from table ""PosTable"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Parameter-filtered delete on the caller's open connection without a transaction. An empty
	''' parameter list removes all rows.
	''' </summary>
	Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlClient.SqlParameter())
		Using o As New modPerformance.TraceObject
			Try
				Dim strSql As String
				Dim aslFilter As New List(Of String)

				strSql = "DELETE FROM [PosTable]"
				For Each sp As SqlParameter In aspParams
					If sp.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					aslFilter.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
				Next
				If aslFilter.Count > 0 Then strSql &= " WHERE " & Join(aslFilter.ToArray, " AND ")

				Using cmdCommand As New SqlCommand(strSql, scConnection)
					cmdCommand.CommandTimeout = 60
					cmdCommand.Parameters.AddRange(aspParams)
					cmdCommand.ExecuteNonQuery()
				End Using
			Catch t As ThreadAbortException
				o.Exception(t)
				Throw
			Catch ex As Exception
				o.Exception(ex)
				Throw New ApplicationException("clsDbPosTable.Delete: Error deleting data from table ""PosTable"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Enlists the delete in stTransaction, so it is undone if the caller rolls back. The
	''' transaction must belong to scConnection.
	''' </summary>
	Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPosTableID As System.Guid)
		Using o As New modPerformance.TraceObject
			Try
				Dim strSql As String

				strSql = "DELETE FROM [PosTable] WHERE [PosTableID] = @PosTableID"

				Using cmdCommand As New SqlCommand(strSql, scConnection, stTransaction)
					cmdCommand.CommandTimeout = 60
					cmdCommand.Parameters.AddWithValue("@PosTableID", guidPosTableID)
					cmdCommand.ExecuteNonQuery()
				End Using
			Catch t As ThreadAbortException
				o.Exception(t)
				Throw
			Catch ex As Exception
				o.Exception(ex)
				Throw New ApplicationException("clsDbPosTable.Delete: Error deleting data from table ""PosTable"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Transactional counterpart of the parameter-filtered delete, with the same WHERE building and
	''' the same all-rows behaviour on an empty list.
	''' </summary>
	Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlClient.SqlParameter())
		Using o As New modPerformance.TraceObject
			Try
				Dim strSql As String
				Dim aslFilter As New List(Of String)

				strSql = "DELETE FROM [PosTable]"
				For Each sp As SqlParameter In aspParams
					If sp.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					aslFilter.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
				Next
				If aslFilter.Count > 0 Then strSql &= " WHERE " & Join(aslFilter.ToArray, " AND ")

				Using cmdCommand As New SqlCommand(strSql, scConnection, stTransaction)
					cmdCommand.CommandTimeout = 60
					cmdCommand.Parameters.AddRange(aspParams)
					cmdCommand.ExecuteNonQuery()
				End Using
			Catch t As ThreadAbortException
				o.Exception(t)
				Throw
			Catch ex As Exception
				o.Exception(ex)
				Throw New ApplicationException("clsDbPosTable.Delete: Error deleting data from table ""PosTable"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	#End Region 'Delete Methods

	#Region "LookupDataRowFromTable"
	''' <summary>
	''' Searches an in-memory clsDtPosTable instead of the database and returns the first matching
	''' row, or Nothing. Parameters become a DataTable.Select expression, with values written as
	''' literals because Select has no parameter binding.
	''' </summary>
	Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDtPosTable, ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDrPosTable
		Using o As New modPerformance.TraceObject
			Dim aslFilter As New List(Of String)

			Try
				For Each sp As SqlParameter In aspParams
					' Here the leading character is dropped with Substring(1), and the column name
					' is not bracketed as it is in the SQL builders.
					If sp.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					If TypeOf (sp.Value) Is String Then
						' Single quotes are doubled, so the value Bob's becomes 'Bob''s' inside
						' the expression.
						aslFilter.Add(sp.ParameterName.Substring(1) & " = '" & CStr(sp.Value).Replace("'", "''") & "'")
					ElseIf TypeOf (sp.Value) Is Boolean Then
						' Concatenating a Boolean yields True or False, which the expression
						' parser accepts as a literal.
						aslFilter.Add(sp.ParameterName.Substring(1) & " = " & CBool(sp.Value))
					ElseIf TypeOf (sp.Value) Is Date Then
						' Dates are written in invariant culture between # delimiters as
						' month/day/year with seven fractional digits, so the literal does not
						' depend on the current culture's day and month order.
						aslFilter.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, sp.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", sp.Value))
					ElseIf IsNumeric(sp.Value) Then ' For some reason, IsNumeric returns True if sp.Value is a Boolean...
						' Invariant number formatting keeps '.' as the decimal separator, so 2.5
						' is written as 2.5 and never as 2,5.
						aslFilter.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, sp.ParameterName.Substring(1) & " = {0}", sp.Value))
					ElseIf TypeOf (sp.Value) Is Guid Then
						' Guids are compared as quoted strings in their default hyphenated form.
						aslFilter.Add(sp.ParameterName.Substring(1) & " = '" & sp.Value.ToString() & "'")
					Else
						' Any value type not matched above is refused; the outer Catch wraps this
						' message with the table name.
						Throw New ApplicationException("Cannot select by data type '" & sp.Value.GetType().ToString() & "' on field [" & sp.ParameterName.Substring(1) & "]")
					End If
				Next

				' Conditions are joined with AND. No parameters gives an empty filter, which
				' Select treats as no filter, so the table's first row is returned.
				Dim drRows() As clsDrPosTable = CType(dtTable.Select(String.Join(" AND ", aslFilter.ToArray)), clsDrPosTable())
				' No match returns Nothing rather than throwing, so callers must check the result.
				If drRows Is Nothing OrElse drRows.Length = 0 Then Return Nothing

				' When several rows match, the first in Select's order is returned.
				Return drRows(0)
			Catch t As ThreadAbortException
				' Thread aborts are rethrown here without being logged, unlike in the Fill and
				' Delete methods.
				Throw
			Catch ex As Exception
				o.Exception(ex)
				Throw New ApplicationException("clsDbPosTable.LookupDataRowFromTable: Error filtering data in table ""PosTable"": " & ex.Message, ex)
			End Try
		End Using
	End Function
	''' <summary>
	''' Uses the same filter translation as LookupDataRowFromTable but copies every matching row
	''' into a new clsDtPosTable. No match yields an empty table, not Nothing.
	''' </summary>
	Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtPosTable, ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDtPosTable
		Using o As New modPerformance.TraceObject
			Dim aslFilter As New List(Of String)

			Try
				Dim dtReturn As New clsDtPosTable
				For Each sp As SqlParameter In aspParams
					If sp.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					If TypeOf (sp.Value) Is String Then
						aslFilter.Add(sp.ParameterName.Substring(1) & " = '" & CStr(sp.Value).Replace("'", "''") & "'")
					ElseIf TypeOf (sp.Value) Is Boolean Then
						aslFilter.Add(sp.ParameterName.Substring(1) & " = " & CBool(sp.Value))
					ElseIf TypeOf (sp.Value) Is Date Then
						aslFilter.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, sp.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", sp.Value))
					ElseIf IsNumeric(sp.Value) Then ' For some reason, IsNumeric returns True if sp.Value is a Boolean...
						aslFilter.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, sp.ParameterName.Substring(1) & " = {0}", sp.Value))
					ElseIf TypeOf (sp.Value) Is Guid Then
						aslFilter.Add(sp.ParameterName.Substring(1) & " = '" & sp.Value.ToString() & "'")
					Else
						Throw New ApplicationException("Cannot select by data type '" & sp.Value.GetType().ToString() & "' on field [" & sp.ParameterName.Substring(1) & "]")
					End If
				Next

				Dim drRows() As clsDrPosTable = CType(dtTable.Select(String.Join(" AND ", aslFilter.ToArray)), clsDrPosTable())
				If drRows IsNot Nothing Then
					For Each drRow As clsDrPosTable In drRows
						' ImportRow copies the row's values and row state, so edits to the
						' returned table do not touch dtTable.
						dtReturn.ImportRow(drRow)
					Next
				End If

				Return dtReturn
			Catch t As ThreadAbortException
				Throw
			Catch ex As Exception
				o.Exception(ex)
				Throw New ApplicationException("clsDbPosTable.LookupDataTableFromTable: Error filtering data in table ""PosTable"": " & ex.Message, ex)
			End Try
		End Using
	End Function
	#End Region 'LookupDataRowFromTable

	#Region "Parameter Methods"
	''' <summary>
	''' Each Param* factory fixes the parameter name to its column name. The Fill, Delete and Lookup
	''' builders derive column names from it.
	''' </summary>
	Friend Shared Function ParamPosTableID(ByVal guidPosTableID As System.Guid) As SqlClient.SqlParameter
		Return New SqlClient.SqlParameter With {.ParameterName = "@PosTableID", .SqlDbType = SqlDbType.UniqueIdentifier, .Value = guidPosTableID}
	End Function
	Friend Shared Function ParamLocation(ByVal strLocation As String) As SqlClient.SqlParameter
		Return New SqlClient.SqlParameter With {.ParameterName = "@Location", .SqlDbType = SqlDbType.NVarChar, .Value = strLocation}
	End Function
	Friend Shared Function LikeParamLocation(ByVal strLocation As String) As SqlClient.SqlParameter
		' Escapes LIKE metacharacters by bracketing them, then wraps the result in '%' for a
		' contains-match, so A_1% becomes %A[_]1[%]%. '[' is replaced first so the brackets added
		' for '%' and '_' are not escaped again.
		Return New SqlClient.SqlParameter With {.ParameterName = "@Location", .SqlDbType = SqlDbType.NVarChar, .Value = "%" & strLocation.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
	End Function
	Friend Shared Function ParamName(ByVal strName As String) As SqlClient.SqlParameter
		Return New SqlClient.SqlParameter With {.ParameterName = "@Name", .SqlDbType = SqlDbType.NVarChar, .Value = strName}
	End Function
	Friend Shared Function LikeParamName(ByVal strName As String) As SqlClient.SqlParameter
		' Applies the same escaping as LikeParamLocation, for the Name column.
		Return New SqlClient.SqlParameter With {.ParameterName = "@Name", .SqlDbType = SqlDbType.NVarChar, .Value = "%" & strName.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
	End Function
	Friend Shared Function ParamCapacity(ByVal intCapacity As Integer) As SqlClient.SqlParameter
		Return New SqlClient.SqlParameter With {.ParameterName = "@Capacity", .SqlDbType = SqlDbType.Int, .Value = intCapacity}
	End Function
	''' <summary>
	''' Bit parameter; in the Lookup functions its Boolean value takes the True/False branch before
	''' the numeric test.
	''' </summary>
	Friend Shared Function ParamActive(ByVal blnActive As Boolean) As SqlClient.SqlParameter
		Return New SqlClient.SqlParameter With {.ParameterName = "@Active", .SqlDbType = SqlDbType.Bit, .Value = blnActive}
	End Function
	''' <summary>
	''' SortOrder is the only parameter that accepts Nothing; a missing value is sent as
	''' DBNull.Value.
	''' </summary>
	Friend Shared Function ParamSortOrder(ByVal intSortOrder As System.Nullable(Of Integer)) As SqlClient.SqlParameter
		Dim pResult As New SqlClient.SqlParameter
		pResult.ParameterName = "@SortOrder"
		pResult.SqlDbType = SqlDbType.Int
		' Is Nothing on a Nullable is true when it holds no value.
		If intSortOrder Is Nothing Then
			pResult.Value = DBNull.Value
		Else
			pResult.Value = intSortOrder
		End If
		Return pResult
	End Function
	#End Region 'Parameter Methods
	''' <summary>
	''' Opens a connection from g_strConnectionString, passes it to the overload that takes a
	''' connection, and closes it before returning. The Using block also closes it if the read
	''' throws.
	''' </summary>
	Public Shared Function GetAllTables() As List(Of RestaurantTable)
		Using scConnection As New SqlConnection(g_strConnectionString)
			scConnection.Open()
			Dim aTables As List(Of RestaurantTable) = GetAllTables(scConnection)
			scConnection.Close()
			Return aTables
		End Using
	End Function

	''' <summary>
	''' Reads every PosTable row, active or not, through a SqlDataReader on an already open
	''' connection. No transaction is attached, and the default command timeout applies.
	''' </summary>
	Public Shared Function GetAllTables(ByVal scConnection As SqlConnection) As List(Of RestaurantTable)
		Dim asTables As New List(Of RestaurantTable)
		' Rows are ordered by SortOrder, with Name breaking ties. Active and SortOrder are not
		' selected.
		Dim strSql As String = "SELECT [PosTableID], [Location], [Name], [Capacity] FROM [PosTable] ORDER BY [SortOrder] ASC, [Name] ASC"

		Using cmdCommand As New SqlCommand(strSql, scConnection)
			Using drDataReader As SqlDataReader = cmdCommand.ExecuteReader()
				Try
					While drDataReader.Read()
						' A new DbPcsPosTable.Ordinals is built from the reader for each row and
						' passed with the reader to DbPcsPosTable; the result is wrapped in a
						' RestaurantTable.
						asTables.Add(New RestaurantTable(New DbPcsPosTable(drDataReader, New DbPcsPosTable.Ordinals(drDataReader))))
					End While
				Finally
					drDataReader.Close()
				End Try
			End Using
		End Using

		Return asTables
	End Function

	''' <summary>
	''' Uses the same connection handling as GetAllTables and passes the open connection to the
	''' GetActiveTables overload that takes one.
	''' </summary>
	Public Shared Function GetActiveTables() As List(Of RestaurantTable)
		Using scConnection As New SqlConnection(g_strConnectionString)
			scConnection.Open()
			Dim aTables As List(Of RestaurantTable) = GetActiveTables(scConnection)
			scConnection.Close()
			Return aTables
		End Using
	End Function
End Class

' Reads rows of the PosTillCountDenominations table with ADO.NET and returns them as a typed
' dataset, a typed data table or a single typed row. Each method selects the same four columns. It
' may add a WHERE clause built from the names of the SqlParameters passed in, and an ORDER BY
' clause that has gone through CheckOrderBy4. It then fills a newly created typed container with a
' SqlDataAdapter. GetRecordLike opens and closes its own connection from g_strConnectionString,
' while every other method runs on the connection the caller supplies. Failures other than thread
' aborts are traced and rethrown inside an ApplicationException that keeps the original as its
' inner exception.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosTillCountDenominations

#Region " GetRecord "

	''' <summary>
	''' Returns data for the table "PosTillCountDenominations" into a strongly-typed dataset.
	''' Only records that match the supplied parameters are returned.
	''' LIKE is used for comparison for string values otherwise = is used.
	''' </summary>
	Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosTillCountDenominations
		' The trace object encloses the whole body, including the Return, so it is disposed only
		' after a result has been produced or an exception has left the method.
		Using _TRACE As New TraceObject()
			' This variable is assigned only inside the Try. Every failing path rethrows, so the
			' Return below never reads it unassigned.
			Dim dsDenominations As clsDsPosTillCountDenominations
			Try
				'---------------------------------------------------------------
				'	declare variables
				'---------------------------------------------------------------
				Dim strSql As String
				' Each entry is one condition. For parameters "@Name" = "Eu%" and "@Value" = 5D
				' the list ends up as "[Name] LIKE @Name" and "[Value] = @Value".
				Dim aryWhere As New List(Of String)
				'---------------------------------------------------------------
				'	build parameterized sql statement
				'	using the "like" operator for strings
				'	and "=" operator for all other types
				'---------------------------------------------------------------
				strSql = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations]"
				' A call with no extra arguments passes an empty array, so the loop adds nothing.
				For Each spParam As SqlParameter In aspParams
					' The parameter name is also used as the column name, so it must start with
					' "@". This throws before any SQL is sent, and the general Catch below wraps
					' it, so the caller sees the message behind the GetRecord prefix.
					If spParam.ParameterName.StartsWith("@") = False Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					ElseIf TypeOf spParam.Value Is String Then
						' Trim strips every leading and trailing "@", so "@Name" becomes "[Name]".
						' The test checks the runtime type of Value, not DbType. A String gets
						' LIKE, so "%" and "_" in it act as SQL Server wildcards, and a string
						' without them matches much as equality would.
						aryWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						' Numbers, dates, Nothing and DBNull.Value land here. A null value yields
						' "= @X", which matches no row under SQL Server's default ANSI_NULLS
						' setting.
						aryWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If aryWhere.Count > 0 Then
					' With no conditions the WHERE clause is skipped and the whole table is
					' returned. Two conditions are joined as "WHERE [Name] LIKE @Name AND [Value]
					' = @Value".
					strSql &= " WHERE " & Join(aryWhere.ToArray, " AND ")
				End If
				'---------------------------------------------------------------
				'	execute sql and fill results into table
				'---------------------------------------------------------------
				Using scConnection As New SqlConnection(g_strConnectionString)
					' This method owns its connection. It opens it here from the global connection
					' string and closes and disposes it before returning, so callers need no open
					' connection of their own.
					scConnection.Open()
					Using scCommand As New SqlCommand(strSql, scConnection)
						' Sixty seconds, double the SqlCommand default of 30.
						scCommand.CommandTimeout = 60
						' The caller's own SqlParameter objects are attached. Their names must
						' therefore match the placeholders written into the WHERE clause, and
						' their values travel as typed parameters rather than as SQL text.
						scCommand.Parameters.AddRange(aspParams)
						Using adpAdapter As New SqlDataAdapter(scCommand)
							dsDenominations = New clsDsPosTillCountDenominations
							' Passing the table name maps the result onto the dataset's table of
							' that name. Without it, Fill would put the rows into a new table
							' named "Table".
							adpAdapter.Fill(dsDenominations, "PosTillCountDenominations")
						End Using
					End Using
					' Closing here releases the connection (back to the pool when pooling is on)
					' before the Using disposes it.
					scConnection.Close()
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				' ThreadAbortException is caught ahead of the general handler so that it is traced
				' and rethrown unchanged rather than wrapped.
				_TRACE.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				_TRACE.Exception(ex)
				' The original exception is kept as InnerException and its message is copied into
				' the new one, so a caller catching ApplicationException still sees the SQL Server
				' text.
				Throw New ApplicationException("clsDbPosTillCountDenominations.GetRecord: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
			End Try
			' This is reached only after a successful fill. An empty result still returns a
			' dataset, not Nothing.
			Return dsDenominations
		End Using
	End Function

#End Region

#Region " GetDataRow "

	''' <summary>
	''' Returns the first record of the table "PosTillCountDenominations", or Nothing if the table is empty.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDrPosTillCountDenominations
		' Here the connection belongs to the caller and is neither opened nor closed.
		' SqlDataAdapter.Fill opens a closed connection for the call and closes it again, and it
		' leaves an open connection open.
		Using _TRACE As New TraceObject()
			Dim drDenomination As clsDrPosTillCountDenominations = Nothing
			Try
				' There is no WHERE or ORDER BY, so the whole table is read only to keep one row,
				' and SQL Server decides which row comes first.
				Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations]"
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					Using adpAdapter As New SqlDataAdapter(scCommand)
						Using dtDenominations As New clsDtPosTillCountDenominations
							adpAdapter.Fill(dtDenominations)
							If dtDenominations.Rows.Count > 0 Then
								' The cast relies on the typed table producing rows of the typed
								' row class. An empty result leaves the variable Nothing.
								drDenomination = CType(dtDenominations.Rows(0), clsDrPosTillCountDenominations)
							End If
						End Using
					End Using
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				_TRACE.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				_TRACE.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataRow: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
			End Try
			' The result is Nothing when no row was read, so callers must test it before reading
			' its columns.
			Return drDenomination
		End Using
	End Function

	''' <summary>
	''' Returns the first record of the table "PosTillCountDenominations" that matches the supplied parameters.
	''' = is used for comparison.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosTillCountDenominations
		Using _TRACE As New TraceObject()
			Dim drDenomination As clsDrPosTillCountDenominations = Nothing
			Try
				Dim strSql As String
				Dim aryWhere As New List(Of String)
				strSql = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations]"
				For Each spParam As SqlParameter In aspParams
					' Unlike the Like methods, this overload never looks at the value's type.
					' Every parameter, strings included, becomes an exact "=" test, so "Eu%"
					' matches only a name that literally contains a percent sign.
					If spParam.ParameterName.StartsWith("@") = False Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					aryWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If aryWhere.Count > 0 Then
					strSql &= " WHERE " & Join(aryWhere.ToArray, " AND ")
				End If
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using adpAdapter As New SqlDataAdapter(scCommand)
						Using dtDenominations As New clsDtPosTillCountDenominations
							adpAdapter.Fill(dtDenominations)
							If dtDenominations.Rows.Count > 0 Then
								' Only the first matching row is kept when several match, and with
								' no ORDER BY the choice among them is not fixed.
								drDenomination = CType(dtDenominations.Rows(0), clsDrPosTillCountDenominations)
							End If
						End Using
					End Using
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				_TRACE.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				_TRACE.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataRow: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
			End Try
			Return drDenomination
		End Using
	End Function

	''' <summary>
	''' Returns the first record of the table "PosTillCountDenominations" that matches the supplied parameters.
	''' LIKE is used for comparison for string values otherwise = is used.
	''' </summary>
	Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosTillCountDenominations
		Using _TRACE As New TraceObject()
			Dim drDenomination As clsDrPosTillCountDenominations = Nothing
			Try
				Dim strSql As String
				Dim aryWhere As New List(Of String)
				strSql = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations]"
				For Each spParam As SqlParameter In aspParams
					If spParam.ParameterName.StartsWith("@") = False Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					ElseIf TypeOf spParam.Value Is String Then
						' Here a String value such as "Eu%" gives "[Name] LIKE @Name", so the
						' first row whose name starts with "Eu" is returned. Every other type
						' keeps "=".
						aryWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						aryWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If aryWhere.Count > 0 Then
					strSql &= " WHERE " & Join(aryWhere.ToArray, " AND ")
				End If
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using adpAdapter As New SqlDataAdapter(scCommand)
						Using dtDenominations As New clsDtPosTillCountDenominations
							adpAdapter.Fill(dtDenominations)
							If dtDenominations.Rows.Count > 0 Then
								drDenomination = CType(dtDenominations.Rows(0), clsDrPosTillCountDenominations)
							End If
						End Using
					End Using
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				_TRACE.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				_TRACE.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataRow: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
			End Try
			Return drDenomination
		End Using
	End Function

	''' <summary>
	''' Returns the record of the table "PosTillCountDenominations" with the supplied primary key, or Nothing.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal intDenominationID As Integer) As clsDrPosTillCountDenominations
		Using _TRACE As New TraceObject()
			Dim drDenomination As clsDrPosTillCountDenominations = Nothing
			Try
				' The key is the only filter. Calling with an Integer second argument selects this
				' overload rather than the ParamArray one, and an ID with no row gives Nothing.
				Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations] WHERE [DenominationID] = @DenominationID"
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					' AddWithValue infers SqlDbType.Int from the Integer argument, so the
					' comparison with the key column is typed, not textual.
					scCommand.Parameters.AddWithValue("@DenominationID", intDenominationID)
					Using adpAdapter As New SqlDataAdapter(scCommand)
						Using dtDenominations As New clsDtPosTillCountDenominations
							adpAdapter.Fill(dtDenominations)
							If dtDenominations.Rows.Count > 0 Then
								drDenomination = CType(dtDenominations.Rows(0), clsDrPosTillCountDenominations)
							End If
						End Using
					End Using
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				_TRACE.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				_TRACE.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataRow: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
			End Try
			Return drDenomination
		End Using
	End Function

#End Region

#Region " GetDataTable "

	''' <summary>
	''' Returns all records of the table "PosTillCountDenominations".
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDtPosTillCountDenominations
		Using _TRACE As New TraceObject()
			Dim dtDenominations As clsDtPosTillCountDenominations
			Try
				' Every row of the table is read, with no filter and no set order.
				Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations]"
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					Using adpAdapter As New SqlDataAdapter(scCommand)
						dtDenominations = New clsDtPosTillCountDenominations
						' An empty table produces an empty typed table, never Nothing.
						adpAdapter.Fill(dtDenominations)
					End Using
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				_TRACE.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				_TRACE.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataTable: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
			End Try
			Return dtDenominations
		End Using
	End Function

	''' <summary>
	''' Returns all records of the table "PosTillCountDenominations" sorted by strOrderBy.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDtPosTillCountDenominations
		Using _TRACE As New TraceObject()
			Dim dtDenominations As clsDtPosTillCountDenominations
			Try
				' The sort text is concatenated into the SQL, not passed as a parameter, so
				' CheckOrderBy4 is the only filter on it. Its ArgumentException is caught below and
				' wrapped like a database error.
				Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations] ORDER BY " & CheckOrderBy4(strOrderBy)
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					Using adpAdapter As New SqlDataAdapter(scCommand)
						dtDenominations = New clsDtPosTillCountDenominations
						' The rows arrive already sorted by SQL Server. The typed table keeps that
						' order but has no sort of its own.
						adpAdapter.Fill(dtDenominations)
					End Using
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				_TRACE.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				_TRACE.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataTable: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
			End Try
			Return dtDenominations
		End Using
	End Function

	''' <summary>
	''' Returns the records of the table "PosTillCountDenominations" that match the supplied parameters.
	''' = is used for comparison.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosTillCountDenominations
		Using _TRACE As New TraceObject()
			Dim dtDenominations As clsDtPosTillCountDenominations
			Try
				Dim strSql As String
				Dim aryWhere As New List(Of String)
				strSql = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations]"
				For Each spParam As SqlParameter In aspParams
					If spParam.ParameterName.StartsWith("@") = False Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' Each parameter becomes an exact "=" test, strings included. Several
					' parameters must all hold for a row to be returned.
					aryWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If aryWhere.Count > 0 Then
					strSql &= " WHERE " & Join(aryWhere.ToArray, " AND ")
				End If
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using adpAdapter As New SqlDataAdapter(scCommand)
						dtDenominations = New clsDtPosTillCountDenominations
						adpAdapter.Fill(dtDenominations)
					End Using
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				_TRACE.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				_TRACE.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataTable: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
			End Try
			Return dtDenominations
		End Using
	End Function

	''' <summary>
	''' Returns the records of the table "PosTillCountDenominations" that match the supplied parameters, sorted by strOrderBy.
	''' = is used for comparison.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosTillCountDenominations
		Using _TRACE As New TraceObject()
			Dim dtDenominations As clsDtPosTillCountDenominations
			Try
				Dim strSql As String
				Dim aryWhere As New List(Of String)
				strSql = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations]"
				For Each spParam As SqlParameter In aspParams
					If spParam.ParameterName.StartsWith("@") = False Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					aryWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If aryWhere.Count > 0 Then
					strSql &= " WHERE " & Join(aryWhere.ToArray, " AND ")
				End If
				' ORDER BY goes after the WHERE clause because SQL requires that order. An empty
				' strOrderBy still appends "(SELECT NULL)", so the keyword is never left dangling.
				strSql &= " ORDER BY " & CheckOrderBy4(strOrderBy)
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using adpAdapter As New SqlDataAdapter(scCommand)
						dtDenominations = New clsDtPosTillCountDenominations
						adpAdapter.Fill(dtDenominations)
					End Using
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				_TRACE.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				_TRACE.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataTable: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
			End Try
			Return dtDenominations
		End Using
	End Function

	''' <summary>
	''' Returns the records of the table "PosTillCountDenominations" that match the supplied parameters.
	''' LIKE is used for comparison for string values otherwise = is used.
	''' </summary>
	Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosTillCountDenominations
		Using _TRACE As New TraceObject()
			Dim dtDenominations As clsDtPosTillCountDenominations
			Try
				Dim strSql As String
				Dim aryWhere As New List(Of String)
				strSql = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations]"
				For Each spParam As SqlParameter In aspParams
					If spParam.ParameterName.StartsWith("@") = False Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					ElseIf TypeOf spParam.Value Is String Then
						' Strings get LIKE with wildcards, as in GetDataRowLike, but here every
						' matching row is kept rather than only the first.
						aryWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						aryWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If aryWhere.Count > 0 Then
					strSql &= " WHERE " & Join(aryWhere.ToArray, " AND ")
				End If
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using adpAdapter As New SqlDataAdapter(scCommand)
						dtDenominations = New clsDtPosTillCountDenominations
						adpAdapter.Fill(dtDenominations)
					End Using
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				_TRACE.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				_TRACE.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataTable: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
			End Try
			Return dtDenominations
		End Using
	End Function

	''' <summary>
	''' Returns the records of the table "PosTillCountDenominations" that match the supplied parameters, sorted by strOrderBy.
	''' LIKE is used for comparison for string values otherwise = is used.
	''' </summary>
	Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosTillCountDenominations
		Using _TRACE As New TraceObject()
			Dim dtDenominations As clsDtPosTillCountDenominations
			Try
				Dim strSql As String
				Dim aryWhere As New List(Of String)
				strSql = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations]"
				For Each spParam As SqlParameter In aspParams
					If spParam.ParameterName.StartsWith("@") = False Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					ElseIf TypeOf spParam.Value Is String Then
						aryWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						aryWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If aryWhere.Count > 0 Then
					strSql &= " WHERE " & Join(aryWhere.ToArray, " AND ")
				End If
				' The Like filter is followed by the checked sort, for example "... WHERE [Name]
				' LIKE @Name ORDER BY [SortIndex] DESC".
				strSql &= " ORDER BY " & CheckOrderBy4(strOrderBy)
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using adpAdapter As New SqlDataAdapter(scCommand)
						dtDenominations = New clsDtPosTillCountDenominations
						adpAdapter.Fill(dtDenominations)
					End Using
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				_TRACE.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				_TRACE.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataTable: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
			End Try
			Return dtDenominations
		End Using
	End Function

	''' <summary>
	''' Returns the records of the table "PosTillCountDenominations" with the supplied primary key.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal intDenominationID As Integer) As clsDtPosTillCountDenominations
		Using _TRACE As New TraceObject()
			Dim dtDenominations As clsDtPosTillCountDenominations
			Try
				' The table holds only rows with this ID. It comes back empty, not Nothing, when
				' no row has it.
				Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations] WHERE [DenominationID] = @DenominationID"
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@DenominationID", intDenominationID)
					Using adpAdapter As New SqlDataAdapter(scCommand)
						dtDenominations = New clsDtPosTillCountDenominations
						adpAdapter.Fill(dtDenominations)
					End Using
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				_TRACE.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				_TRACE.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataTable: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
			End Try
			Return dtDenominations
		End Using
	End Function

	''' <summary>
	''' Returns the records of the table "PosTillCountDenominations" with the supplied primary key, sorted by strOrderBy.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal intDenominationID As Integer) As clsDtPosTillCountDenominations
		Using _TRACE As New TraceObject()
			Dim dtDenominations As clsDtPosTillCountDenominations
			Try
				' The key filter and the checked sort are fixed in one string. The sort only
				' changes the result when more than one row shares the ID.
				Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations] WHERE [DenominationID] = @DenominationID ORDER BY " & CheckOrderBy4(strOrderBy)
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@DenominationID", intDenominationID)
					Using adpAdapter As New SqlDataAdapter(scCommand)
						dtDenominations = New clsDtPosTillCountDenominations
						adpAdapter.Fill(dtDenominations)
					End Using
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				_TRACE.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				_TRACE.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataTable: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
			End Try
			Return dtDenominations
		End Using
	End Function

	''' <summary>
	''' Allows only column names, brackets, dots, commas and whitespace in an ORDER BY clause.
	''' </summary>
	Private Shared Function CheckOrderBy4(ByVal strOrderBy As String) As String
		' Only word characters, square brackets, dots, commas and whitespace pass. "[SortIndex]
		' DESC, Name" passes; "Value;" or "Name--" throws an ArgumentException. Nothing or an empty
		' string gives (SELECT NULL), a sort in no set order.
		If String.IsNullOrEmpty(strOrderBy) Then Return "(SELECT NULL)"
		' The pattern comes from the global g_strOrderByListPattern. Text that matches passes
		' through, and text that fails throws before any command is built.
		If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
			Throw New ArgumentException("Invalid ORDER BY clause: " & strOrderBy)
		End If
		' The text is returned exactly as given, with no trimming or quoting, so names in it that
		' are not columns of the table fail in SQL Server and come back wrapped by the caller's
		' Catch.
		Return strOrderBy
	End Function

#End Region

#Region " GetDataSet "

	''' <summary>
	''' Returns all records of the table "PosTillCountDenominations" into a strongly-typed dataset.
	''' </summary>
	Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDsPosTillCountDenominations
		Using _TRACE As New TraceObject()
			Dim dsDenominations As clsDsPosTillCountDenominations
			Try
				' This runs the same query as the parameterless GetDataTable but fills a new typed
				' dataset. Unlike GetRecordLike, it uses the caller's connection and applies no
				' filter.
				Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations]"
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					Using adpAdapter As New SqlDataAdapter(scCommand)
						dsDenominations = New clsDsPosTillCountDenominations
						' Naming the source table puts the rows into the dataset's typed table of
						' that name rather than a new default "Table".
						adpAdapter.Fill(dsDenominations, "PosTillCountDenominations")
					End Using
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				_TRACE.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				_TRACE.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataSet: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
			End Try
			Return dsDenominations
		End Using
	End Function

#End Region

End Class

' Reads the three columns of the TRANSACTIONSTATE table into a typed DataTable
' (clsDtTRANSACTIONSTATE) or a typed DataSet (clsDsTRANSACTIONSTATE). Each query method first
' builds its SELECT text: each SqlParameter's name becomes a column test, the tests are joined
' with AND, and the sorted variants append an ORDER BY list that must match
' g_strOrderByListPattern. Only then does it open a connection from g_strConnectionString, attach
' the parameters and fill the result through a SqlDataAdapter. The Like variants compare string
' values with LIKE instead of =. Failures are passed to the trace object and rethrown wrapped in
' an ApplicationException, except thread aborts.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbTRANSACTIONSTATE

	#Region "Select DataTable"

	''' <summary>
	''' Returns the rows that match every supplied parameter at once. With an empty parameter list
	''' the WHERE clause is left off and the whole table is returned.
	''' </summary>
	Friend Overloads Shared Function GetDataTable(ParamArray aspParams() As SqlParameter) As clsDtTRANSACTIONSTATE
		' The trace object encloses the Try, so it is disposed on every way out of the method,
		' rethrows included, and only after a catch block has already reported the exception to
		' it.
		Using STrace As New modPerformance.TraceObject
			Try
				Dim strSelect As String
				Dim objParam As SqlParameter
				Dim aryParams As New Generic.List(Of String)

				' build SELECT section
				strSelect =
					"SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive]" &
					" FROM [TRANSACTIONSTATE]"

				' build WHERE section
				For Each objParam In aspParams
					' This check runs inside the Try. A badly named parameter is therefore caught
					' below and reaches the caller wrapped in a second ApplicationException,
					' before any connection is opened.
					If objParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					' The parameter name doubles as the column name, so it must name a real column
					' of TRANSACTIONSTATE or the server rejects the query. For example,
					' "@fldTransactionStateActive" becomes "[fldTransactionStateActive] =
					' @fldTransactionStateActive". Trim removes '@' from both ends of the name.
					aryParams.Add("[" & objParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & objParam.ParameterName)
				Next

				' Two parameters, @fldTransactionStateActive and @fldTransactionStateID, give "
				' WHERE [fldTransactionStateActive] = @fldTransactionStateActive AND
				' [fldTransactionStateID] = @fldTransactionStateID".
				If aryParams.Count > 0 Then strSelect &= " WHERE " & Join(aryParams.ToArray, " AND ")

				' Open Connection.
				Using sqlConnection As New SqlConnection(g_strConnectionString)
					' The connection opens only after the SQL text is complete, so a rejected
					' parameter name never reaches the database.
					sqlConnection.Open()

					' Create Command.
					Using sqlCommand As New Data.SqlClient.SqlCommand(strSelect, sqlConnection)
						' The value is in seconds. A query that runs longer raises a SqlException,
						' which the general catch below wraps like any other error.
						sqlCommand.CommandTimeout = 5
						' The same objects whose names built the WHERE text are attached here.
						' Their values therefore travel as typed parameters and never become part
						' of the SQL string.
						sqlCommand.Parameters.AddRange(aspParams)

						' Create DataAdapter.
						Using sqlDataAdapter As New Data.SqlClient.SqlDataAdapter(sqlCommand)
							' Assigning to the function name sets the return value. Fill matches
							' the three selected columns to the typed table's columns by name. If
							' Fill throws, the caller gets the wrapped exception and no table.
							GetDataTable = New clsDtTRANSACTIONSTATE
							' Fill DataTable.
							sqlDataAdapter.Fill(GetDataTable)
						End Using
					End Using

					' Close Connection.
					sqlConnection.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				' A thread abort is reported and rethrown unchanged rather than wrapped, so
				' callers still see the abort itself.
				STrace.Exception(ex)
				Throw
			Catch ex As Exception
				STrace.Exception(ex)
				' The original exception is kept as InnerException and its message is appended. A
				' server error, a timeout and a failed name check all reach the caller in this
				' same form.
				Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataTable: Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Applies the same equality filter as GetDataTable and adds an ordering. A Nothing or blank
	''' strOrderBy returns the rows with no ORDER BY.
	''' </summary>
	Friend Overloads Shared Function GetDataTableSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDtTRANSACTIONSTATE
		Using STrace As New modPerformance.TraceObject
			Try
				Dim strSelect As String
				Dim objParam As SqlParameter
				Dim aryParams As New Generic.List(Of String)

				' build SELECT section
				strSelect =
					"SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive]" &
					" FROM [TRANSACTIONSTATE]"

				' build WHERE section
				For Each objParam In aspParams
					If objParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					aryParams.Add("[" & objParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & objParam.ParameterName)
				Next
				If aryParams.Count > 0 Then strSelect &= " WHERE " & Join(aryParams.ToArray, " AND ")

				' ORDER BY clause
				If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
				' The check above restricts strOrderBy to a comma-separated list of column names,
				' each with an optional ASC or DESC. A rejected value is caught below and reaches
				' the caller wrapped in a second ApplicationException.
				If strOrderBy IsNot Nothing AndAlso strOrderBy.Trim().Length > 0 Then strSelect &= " ORDER BY " & strOrderBy

				' Open Connection.
				Using sqlConnection As New SqlConnection(g_strConnectionString)
					' The ORDER BY text has been checked by this point, so an invalid list fails
					' before a connection is opened.
					sqlConnection.Open()

					' Create Command.
					Using sqlCommand As New Data.SqlClient.SqlCommand(strSelect, sqlConnection)
						sqlCommand.CommandTimeout = 5
						' Only the filter parameters are attached. The ORDER BY text is part of
						' the SQL string itself, which is why it has to pass the pattern check.
						sqlCommand.Parameters.AddRange(aspParams)

						' Create DataAdapter.
						Using sqlDataAdapter As New Data.SqlClient.SqlDataAdapter(sqlCommand)
							' With strOrderBy "fldTransactionStateDescription DESC" and one
							' parameter @fldTransactionStateActive, the command text ends with
							' "WHERE [fldTransactionStateActive] = @fldTransactionStateActive
							' ORDER BY fldTransactionStateDescription DESC".
							GetDataTableSort = New clsDtTRANSACTIONSTATE
							' Fill DataTable.
							sqlDataAdapter.Fill(GetDataTableSort)
						End Using
					End Using

					' Close Connection.
					sqlConnection.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				' As in GetDataTable, a thread abort is passed through unwrapped after it is
				' reported.
				STrace.Exception(ex)
				Throw
			Catch ex As Exception
				STrace.Exception(ex)
				Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataTable: Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Filters like GetDataTable, but each parameter whose value is a String is compared with LIKE.
	''' The caller's % and _ wildcards in that value therefore take effect.
	''' </summary>
	Friend Overloads Shared Function GetDataTableLike(ParamArray aspParams() As SqlParameter) As clsDtTRANSACTIONSTATE
		Using STrace As New modPerformance.TraceObject
			Try
				Dim strSelect As String
				Dim objParam As SqlParameter
				Dim aryParams As New Generic.List(Of String)

				' build SELECT section
				strSelect =
					"SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive]" &
					" FROM [TRANSACTIONSTATE]"

				' build WHERE section
				For Each objParam In aspParams
					If objParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					' The test looks at the runtime type of Value. "Pend%" on
					' @fldTransactionStateDescription gives a LIKE test, True on
					' @fldTransactionStateActive gives "=", and a Value of Nothing or DBNull is
					' not a String, so it also gets "=".
					If TypeOf objParam.Value Is String Then
						aryParams.Add("[" & objParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & objParam.ParameterName)
					Else
						aryParams.Add("[" & objParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & objParam.ParameterName)
					End If
				Next
				If aryParams.Count > 0 Then strSelect &= " WHERE " & Join(aryParams.ToArray, " AND ")

				' Open Connection.
				Using sqlConnection As New SqlConnection(g_strConnectionString)
					sqlConnection.Open()

					' Create Command.
					Using sqlCommand As New Data.SqlClient.SqlCommand(strSelect, sqlConnection)
						sqlCommand.CommandTimeout = 5
						' LIKE patterns are passed as parameter values, so wildcards in them are
						' read by LIKE, not as SQL text.
						sqlCommand.Parameters.AddRange(aspParams)

						' Create DataAdapter.
						Using sqlDataAdapter As New Data.SqlClient.SqlDataAdapter(sqlCommand)
							GetDataTableLike = New clsDtTRANSACTIONSTATE
							' Fill DataTable.
							sqlDataAdapter.Fill(GetDataTableLike)
						End Using
					End Using

					' Close Connection.
					sqlConnection.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				STrace.Exception(ex)
				Throw
			Catch ex As Exception
				STrace.Exception(ex)
				Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataTable: Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Combines the LIKE filtering of GetDataTableLike with an ORDER BY list.
	''' </summary>
	Friend Overloads Shared Function GetDataTableLikeSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDtTRANSACTIONSTATE
		Using STrace As New modPerformance.TraceObject
			Try
				Dim strSelect As String
				Dim objParam As SqlParameter
				Dim aryParams As New Generic.List(Of String)

				' build SELECT section
				strSelect =
					"SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive]" &
					" FROM [TRANSACTIONSTATE]"

				' build WHERE section
				For Each objParam In aspParams
					If objParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					If TypeOf objParam.Value Is String Then
						aryParams.Add("[" & objParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & objParam.ParameterName)
					Else
						aryParams.Add("[" & objParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & objParam.ParameterName)
					End If
				Next
				If aryParams.Count > 0 Then strSelect &= " WHERE " & Join(aryParams.ToArray, " AND ")

				' ORDER BY clause
				If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
				' Unlike GetDataTableSort, the clause is appended even when strOrderBy is Nothing
				' or blank. A Nothing value skips the pattern check and leaves a bare ORDER BY,
				' which the server will not run, so callers must pass a non-empty column list.
				strSelect &= " ORDER BY " & strOrderBy

				' Open Connection.
				Using sqlConnection As New SqlConnection(g_strConnectionString)
					sqlConnection.Open()

					' Create Command.
					Using sqlCommand As New Data.SqlClient.SqlCommand(strSelect, sqlConnection)
						sqlCommand.CommandTimeout = 5
						sqlCommand.Parameters.AddRange(aspParams)

						' Create DataAdapter.
						Using sqlDataAdapter As New Data.SqlClient.SqlDataAdapter(sqlCommand)
							' The rows come back already sorted by the server. The typed table
							' holds them in that order.
							GetDataTableLikeSort = New clsDtTRANSACTIONSTATE
							' Fill DataTable.
							sqlDataAdapter.Fill(GetDataTableLikeSort)
						End Using
					End Using

					' Close Connection.
					sqlConnection.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				STrace.Exception(ex)
				Throw
			Catch ex As Exception
				STrace.Exception(ex)
				Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataTable: Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Looks up rows by a single ID. The WHERE text is fixed, so no parameter-name check is needed.
	''' </summary>
	Friend Overloads Shared Function GetDataTable(lngfldTransactionStateID As Long) As clsDtTRANSACTIONSTATE
		Using STrace As New modPerformance.TraceObject
			Try
				Dim strSelect As String

				' build SELECT section
				strSelect =
					"SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive]" &
				" FROM [TRANSACTIONSTATE]" &
					" WHERE [fldTransactionStateID] = @fldTransactionStateID"

				' Open Connection.
				Using sqlConnection As New SqlConnection(g_strConnectionString)
					sqlConnection.Open()

					' Create Command.
					Using sqlCommand As New Data.SqlClient.SqlCommand(strSelect, sqlConnection)
						sqlCommand.CommandTimeout = 5
						' AddWithValue infers the SQL type from the Long argument, which is a
						' BigInt. An ID with no matching row yields an empty table, not an
						' exception.
						sqlCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)

						' Create DataAdapter.
						Using sqlDataAdapter As New Data.SqlClient.SqlDataAdapter(sqlCommand)
							' The caller checks the row count to tell a missing ID from a found
							' one.
							GetDataTable = New clsDtTRANSACTIONSTATE
							' Fill DataTable.
							sqlDataAdapter.Fill(GetDataTable)
						End Using
					End Using

					' Close Connection.
					sqlConnection.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				STrace.Exception(ex)
				Throw
			Catch ex As Exception
				STrace.Exception(ex)
				Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataTable: Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' The ID lookup of GetDataTable(Long) plus an optional ordering. It matters only if more than
	''' one row can share an ID.
	''' </summary>
	Friend Overloads Shared Function GetDataTableSort(strOrderBy As String, lngfldTransactionStateID As Long) As clsDtTRANSACTIONSTATE
		Using STrace As New modPerformance.TraceObject
			Try
				Dim strSelect As String

				' Only a comma-separated list of column names, each plain or bracketed, optionally
				' dotted and followed by ASC or DESC, passes.
				' "[fldTransactionStateDescription] DESC, fldTransactionStateID" is accepted,
				' while text with a quote, semicolon, hyphen, parenthesis or further word throws
				' before the query is built.
				If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)

				' build SELECT section
				strSelect =
					"SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive]" &
				" FROM [TRANSACTIONSTATE]" &
					" WHERE [fldTransactionStateID] = @fldTransactionStateID"
				' Nothing or a blank list adds no ORDER BY, so this overload accepts an empty
				' sort.
				If strOrderBy IsNot Nothing AndAlso strOrderBy.Trim().Length > 0 Then strSelect &= " ORDER BY " & strOrderBy

				' Open Connection.
				Using sqlConnection As New SqlConnection(g_strConnectionString)
					sqlConnection.Open()

					' Create Command.
					Using sqlCommand As New Data.SqlClient.SqlCommand(strSelect, sqlConnection)
						sqlCommand.CommandTimeout = 5
						' Only the ID is passed as a parameter. The ORDER BY text was validated
						' above.
						sqlCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)

						' Create DataAdapter.
						Using sqlDataAdapter As New Data.SqlClient.SqlDataAdapter(sqlCommand)
							GetDataTableSort = New clsDtTRANSACTIONSTATE
							' Fill DataTable.
							sqlDataAdapter.Fill(GetDataTableSort)
						End Using
					End Using

					' Close Connection.
					sqlConnection.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				STrace.Exception(ex)
				Throw
			Catch ex As Exception
				STrace.Exception(ex)
				Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataTable: Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	#End Region


	#Region "Select DataSet"

	''' <summary>
	''' Loads the entire table into a typed DataSet, with no filter and no ordering.
	''' </summary>
	Friend Overloads Shared Function GetDataSet() As clsDsTRANSACTIONSTATE
		Using STrace As New modPerformance.TraceObject
			Try
				Dim strSelect As String

				' build SELECT section
				strSelect =
					"SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive]" &
					" FROM [TRANSACTIONSTATE]"

				' Open Connection.
				Using sqlConnection As New SqlConnection(g_strConnectionString)
					sqlConnection.Open()

					' Create Command.
					Using sqlCommand As New Data.SqlClient.SqlCommand(strSelect, sqlConnection)
						sqlCommand.CommandTimeout = 5

						' Create DataAdapter.
						Using sqlDataAdapter As New Data.SqlClient.SqlDataAdapter(sqlCommand)
							' Fill with a source table name puts the rows into the DataSet table
							' named TRANSACTIONSTATE, and creates that table if the DataSet does
							' not already hold one by that name.
							GetDataSet = New clsDsTRANSACTIONSTATE
							' Fill DataSet.
							sqlDataAdapter.Fill(GetDataSet, "TRANSACTIONSTATE")
						End Using
					End Using

					' Close Connection.
					sqlConnection.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				STrace.Exception(ex)
				Throw
			Catch ex As Exception
				STrace.Exception(ex)
				' The wrap is the same as in the DataTable methods, so callers can catch
				' ApplicationException for every read in this class.
				Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataSet: Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' A call with only an order-by argument binds to this overload, not to the ParamArray one,
	''' because Visual Basic prefers a method that needs no expanded ParamArray. This overload
	''' tolerates a blank list.
	''' </summary>
	Friend Overloads Shared Function GetDataSetSort(strOrderBy As String) As clsDsTRANSACTIONSTATE
		Using STrace As New modPerformance.TraceObject
			Try
				Dim strSelect As String

				' Same ORDER BY rule as the other sorted queries, checked before the
				' connection opens.
				If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)

				' build SELECT section
				strSelect =
					"SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive]" &
					" FROM [TRANSACTIONSTATE]"
				' A Nothing or blank strOrderBy returns the rows unordered.
				If strOrderBy IsNot Nothing AndAlso strOrderBy.Trim().Length > 0 Then strSelect &= " ORDER BY " & strOrderBy

				' Open Connection.
				Using sqlConnection As New SqlConnection(g_strConnectionString)
					sqlConnection.Open()

					' Create Command.
					Using sqlCommand As New Data.SqlClient.SqlCommand(strSelect, sqlConnection)
						sqlCommand.CommandTimeout = 5

						' Create DataAdapter.
						Using sqlDataAdapter As New Data.SqlClient.SqlDataAdapter(sqlCommand)
							' The sorted rows land in the TRANSACTIONSTATE table of the new
							' DataSet.
							GetDataSetSort = New clsDsTRANSACTIONSTATE
							' Fill DataSet.
							sqlDataAdapter.Fill(GetDataSetSort, "TRANSACTIONSTATE")
						End Using
					End Using

					' Close Connection.
					sqlConnection.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				STrace.Exception(ex)
				Throw
			Catch ex As Exception
				STrace.Exception(ex)
				Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataSet: Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' A call with no arguments binds to the parameterless GetDataSet. This overload runs when
	''' parameters or an explicit array are passed.
	''' </summary>
	Friend Overloads Shared Function GetDataSet(ParamArray aspParams() As SqlParameter) As clsDsTRANSACTIONSTATE
		Using STrace As New modPerformance.TraceObject
			Try
				Dim strSelect As String
				Dim objParam As SqlParameter
				Dim aryParams As New Generic.List(Of String)

				' build SELECT section
				strSelect =
					"SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive]" &
					" FROM [TRANSACTIONSTATE]"

				' build WHERE section
				For Each objParam In aspParams
					If objParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					' As in GetDataTable, "@fldTransactionStateID" turns into the test
					' "[fldTransactionStateID] = @fldTransactionStateID".
					aryParams.Add("[" & objParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & objParam.ParameterName)
				Next
				' An explicitly passed empty array leaves the WHERE off and loads the whole table.
				If aryParams.Count > 0 Then strSelect &= " WHERE " & Join(aryParams.ToArray, " AND ")

				' Open Connection.
				Using sqlConnection As New SqlConnection(g_strConnectionString)
					sqlConnection.Open()

					' Create Command.
					Using sqlCommand As New Data.SqlClient.SqlCommand(strSelect, sqlConnection)
						sqlCommand.CommandTimeout = 5
						sqlCommand.Parameters.AddRange(aspParams)

						' Create DataAdapter.
						Using sqlDataAdapter As New Data.SqlClient.SqlDataAdapter(sqlCommand)
							GetDataSet = New clsDsTRANSACTIONSTATE
							' Fill DataSet.
							sqlDataAdapter.Fill(GetDataSet, "TRANSACTIONSTATE")
						End Using
					End Using

					' Close Connection.
					sqlConnection.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				STrace.Exception(ex)
				Throw
			Catch ex As Exception
				STrace.Exception(ex)
				Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataSet: Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' The DataSet counterpart of GetDataTableSort with filter parameters.
	''' </summary>
	Friend Overloads Shared Function GetDataSetSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDsTRANSACTIONSTATE
		Using STrace As New modPerformance.TraceObject
			Try
				Dim strSelect As String
				Dim objParam As SqlParameter
				Dim aryParams As New Generic.List(Of String)

				' build SELECT section
				strSelect =
					"SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive]" &
					" FROM [TRANSACTIONSTATE]"

				' build WHERE section
				For Each objParam In aspParams
					If objParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					aryParams.Add("[" & objParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & objParam.ParameterName)
				Next
				If aryParams.Count > 0 Then strSelect &= " WHERE " & Join(aryParams.ToArray, " AND ")

				' ORDER BY clause
				If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
				' The clause is appended unconditionally here. A Nothing strOrderBy passes the
				' check unvalidated and leaves a bare ORDER BY, so callers must pass a real column
				' list.
				strSelect &= " ORDER BY " & strOrderBy

				' Open Connection.
				Using sqlConnection As New SqlConnection(g_strConnectionString)
					sqlConnection.Open()

					' Create Command.
					Using sqlCommand As New Data.SqlClient.SqlCommand(strSelect, sqlConnection)
						sqlCommand.CommandTimeout = 5
						' The filter values travel as parameters. The sort text has no parameter
						' form and relies on the pattern check above.
						sqlCommand.Parameters.AddRange(aspParams)

						' Create DataAdapter.
						Using sqlDataAdapter As New Data.SqlClient.SqlDataAdapter(sqlCommand)
							GetDataSetSort = New clsDsTRANSACTIONSTATE
							' Fill DataSet.
							sqlDataAdapter.Fill(GetDataSetSort, "TRANSACTIONSTATE")
						End Using
					End Using

					' Close Connection.
					sqlConnection.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				STrace.Exception(ex)
				Throw
			Catch ex As Exception
				STrace.Exception(ex)
				Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataSet: Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' The DataSet counterpart of GetDataTableLike: String values are compared with LIKE, and every
	''' other value with =.
	''' </summary>
	Friend Overloads Shared Function GetDataSetLike(ParamArray aspParams() As SqlParameter) As clsDsTRANSACTIONSTATE
		Using STrace As New modPerformance.TraceObject
			Try
				Dim strSelect As String
				Dim objParam As SqlParameter
				Dim aryParams As New Generic.List(Of String)

				' build SELECT section
				strSelect =
					"SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive]" &
					" FROM [TRANSACTIONSTATE]"

				' build WHERE section
				For Each objParam In aspParams
					If objParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					' Mixed parameters mix the two operators. "Open%" on the description plus True
					' on the active flag gives "[fldTransactionStateDescription] LIKE
					' @fldTransactionStateDescription AND [fldTransactionStateActive] =
					' @fldTransactionStateActive".
					If TypeOf objParam.Value Is String Then
						aryParams.Add("[" & objParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & objParam.ParameterName)
					Else
						aryParams.Add("[" & objParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & objParam.ParameterName)
					End If
				Next
				If aryParams.Count > 0 Then strSelect &= " WHERE " & Join(aryParams.ToArray, " AND ")

				' Open Connection.
				Using sqlConnection As New SqlConnection(g_strConnectionString)
					sqlConnection.Open()

					' Create Command.
					Using sqlCommand As New Data.SqlClient.SqlCommand(strSelect, sqlConnection)
						sqlCommand.CommandTimeout = 5
						sqlCommand.Parameters.AddRange(aspParams)

						' Create DataAdapter.
						Using sqlDataAdapter As New Data.SqlClient.SqlDataAdapter(sqlCommand)
							' The matching rows fill the TRANSACTIONSTATE table of a fresh DataSet
							' on each call.
							GetDataSetLike = New clsDsTRANSACTIONSTATE
							' Fill DataSet.
							sqlDataAdapter.Fill(GetDataSetLike, "TRANSACTIONSTATE")
						End Using
					End Using

					' Close Connection.
					sqlConnection.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				STrace.Exception(ex)
				Throw
			Catch ex As Exception
				STrace.Exception(ex)
				Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataSet: Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Combines LIKE filtering with an ordering and returns the rows in a DataSet.
	''' </summary>
	Friend Overloads Shared Function GetDataSetLikeSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDsTRANSACTIONSTATE
		Using STrace As New modPerformance.TraceObject
			Try
				Dim strSelect As String
				Dim objParam As SqlParameter
				Dim aryParams As New Generic.List(Of String)

				' build SELECT section
				strSelect =
					"SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive]" &
					" FROM [TRANSACTIONSTATE]"

				' build WHERE section
				For Each objParam In aspParams
					If objParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					If TypeOf objParam.Value Is String Then
						aryParams.Add("[" & objParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & objParam.ParameterName)
					Else
						aryParams.Add("[" & objParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & objParam.ParameterName)
					End If
				Next
				If aryParams.Count > 0 Then strSelect &= " WHERE " & Join(aryParams.ToArray, " AND ")

				' ORDER BY clause
				If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
				' As in GetDataSetSort with parameters, a Nothing or blank strOrderBy is not
				' skipped here, so callers must supply at least one column.
				strSelect &= " ORDER BY " & strOrderBy

				' Open Connection.
				Using sqlConnection As New SqlConnection(g_strConnectionString)
					sqlConnection.Open()

					' Create Command.
					Using sqlCommand As New Data.SqlClient.SqlCommand(strSelect, sqlConnection)
						sqlCommand.CommandTimeout = 5
						sqlCommand.Parameters.AddRange(aspParams)

						' Create DataAdapter.
						Using sqlDataAdapter As New Data.SqlClient.SqlDataAdapter(sqlCommand)
							' A DataSet is created on each call and owned by the caller. No state
							' is kept between calls apart from the shared connection string and
							' pattern.
							GetDataSetLikeSort = New clsDsTRANSACTIONSTATE
							' Fill DataSet.
							sqlDataAdapter.Fill(GetDataSetLikeSort, "TRANSACTIONSTATE")
						End Using
					End Using

					' Close Connection.
					sqlConnection.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				STrace.Exception(ex)
				Throw
			Catch ex As Exception
				STrace.Exception(ex)
				' A failed pattern check, a bad parameter name and a server error all reach the
				' caller as one ApplicationException that carries the original as its
				' InnerException.
				Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataSet: Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	#End Region


End Class

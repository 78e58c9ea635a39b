' Loads rows of the CUSTOMER table into a new clsDtCUSTOMER table or clsDsCUSTOMER data set,
' selecting the same sixteen columns in every query. Filters come from SqlParameter names: each
' "@name" becomes a condition on column [name], and the conditions are joined with AND. The Like
' variants compare string values with LIKE, and the Sort variants append the caller's text after
' ORDER BY. Each method opens its own connection from g_strConnectionString, runs with a
' five-second timeout, fills a fresh result object and closes, so calls share no state beyond that
' global string. Failures are reported to a modPerformance.TraceObject; thread aborts are rethrown
' unchanged and other errors are wrapped in an ApplicationException.
Option Explicit On
Option Infer Off
Option Strict On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbCUSTOMER
	''' <summary>Load the rows that match all given parameters.</summary>
	Friend Shared Function GetDataTable(ParamArray aspParams() As SqlParameter) As clsDbCUSTOMER.clsDtCUSTOMER
		' The trace object is created before the Try so both Catch blocks can pass it the
		' exception, and its Using disposes it whether the method returns or throws.
		Using TraceObject As New modPerformance.TraceObject
			Try
				Dim strSQL As String
				Dim spParam As SqlParameter
				' astrWhere holds one condition per parameter. With no parameters it stays empty,
				' the query gets no WHERE clause, and every CUSTOMER row is returned.
				Dim astrWhere As New List(Of String)

				' Build SQL Select statement.
				strSQL = ("SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity]" _
				 & ", [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail]" _
				 & ", [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive]" _
				 & ", [fldCustomerPoints]" _
				 & " FROM [CUSTOMER]")

				' Column names come straight from parameter names, because Trim("@"c) strips the
				' leading '@' (and any trailing one). A parameter named "@fldCustomerCode" yields
				' "[fldCustomerCode] = @fldCustomerCode", so each name must match a CUSTOMER
				' column exactly or SQL Server rejects the statement when Fill runs.
				For Each spParam In aspParams
					' This exception is raised inside the Try, so the generic Catch below catches
					' it and wraps it again; callers receive it as the InnerException of an
					' ApplicationException.
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

					' Append to collection.
					astrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next

				' Append the WHERE clause.
				If astrWhere.Count > 0 Then strSQL &= (" WHERE " & Join(astrWhere.ToArray, " AND "))

				' The connection is opened and released within this call, so the returned table
				' holds no live connection.
				Using sqlConnection As New SqlConnection(g_strConnectionString)
					sqlConnection.Open()
					Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
						' CommandTimeout is in seconds. A query running longer than five seconds
						' fails with a SqlException, which the generic Catch then wraps.
						sqlCommand.CommandTimeout = 5
						' The same parameter objects whose names built the WHERE text are attached
						' here, so each placeholder has a matching parameter and the values travel
						' as parameters rather than as SQL text.
						sqlCommand.Parameters.AddRange(aspParams)

						'Load into the CUSTOMER data table.
						Using adpData As New SqlDataAdapter(sqlCommand)
							' Assigning to the function name sets the return value. It reaches the
							' caller only if Fill completes, because every failure path rethrows.
							GetDataTable = New clsDtCUSTOMER
							' Fill adds the result rows to the new table. When nothing matches,
							' the table comes back empty rather than Nothing.
							adpData.Fill(GetDataTable)
						End Using
					End Using
					' Close is called explicitly here, but if Fill throws first the enclosing
					' Using still closes the connection.
					sqlConnection.Close()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				' Throw with no argument rethrows the original ThreadAbortException with its stack
				' trace instead of wrapping it.
				TraceObject.Exception(ex)
				Throw

			Catch ex As Exception
				TraceObject.Exception(ex)
				' Every other failure, including the '@' check above, is logged and then
				' rewrapped; the original exception stays reachable as InnerException.
				Throw New ApplicationException("clsDbCUSTOMER.GetDataTable: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>Load the rows that match all given parameters, sorted.</summary>
	''' <param name="strOrderBy">Sort order for the returned rows.</param>
	Friend Shared Function GetDataTableSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDbCUSTOMER.clsDtCUSTOMER
		Using TraceObject As New modPerformance.TraceObject
			Try
				Dim strSQL As String
				Dim spParam As SqlParameter
				Dim astrWhere As New List(Of String)

				' Build SQL Select statement.
				strSQL = ("SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity]" _
				 & ", [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail]" _
				 & ", [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive]" _
				 & ", [fldCustomerPoints]" _
				 & " FROM [CUSTOMER]")

				' Filtering matches the ParamArray GetDataTable: one "[column] = @column"
				' condition per parameter, joined by AND. The ORDER BY text is appended after the
				' optional WHERE clause because SQL requires that order.
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

					' Append to collection.
					astrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next

				' Append the WHERE clause.
				If astrWhere.Count > 0 Then strSQL &= (" WHERE " & Join(astrWhere.ToArray, " AND "))

				' Sort the data.
				strSQL &= " ORDER BY " & strOrderBy

				' strOrderBy is concatenated verbatim, so it must be a valid ORDER BY list such as
				' "[fldCustomerName] DESC". An empty or unknown value makes the statement fail
				' inside Fill, and the caller receives the wrapped ApplicationException.
				Using sqlConnection As New SqlConnection(g_strConnectionString)
					sqlConnection.Open()
					Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
						sqlCommand.CommandTimeout = 5
						sqlCommand.Parameters.AddRange(aspParams)

						'Load into the CUSTOMER data table.
						Using adpData As New SqlDataAdapter(sqlCommand)
							GetDataTableSort = New clsDtCUSTOMER
							' The rows are added in the order produced by strOrderBy.
							adpData.Fill(GetDataTableSort)
						End Using
					End Using
					sqlConnection.Close()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				TraceObject.Exception(ex)
				Throw

			Catch ex As Exception
				TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbCUSTOMER.GetDataTable: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>Load the rows that match all given parameters; string values are matched with LIKE.</summary>
	Friend Shared Function GetDataTableLike(ParamArray aspParams() As SqlParameter) As clsDbCUSTOMER.clsDtCUSTOMER
		Using TraceObject As New modPerformance.TraceObject
			Try
				Dim strSQL As String
				Dim spParam As SqlParameter
				Dim astrWhere As New List(Of String)

				' Build SQL Select statement.
				strSQL = ("SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity]" _
				 & ", [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail]" _
				 & ", [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive]" _
				 & ", [fldCustomerPoints]" _
				 & " FROM [CUSTOMER]")

				' The operator depends on the runtime type of each parameter's Value. A String
				' uses LIKE, so the caller supplies any wildcards: Value "Smi%" on
				' "@fldCustomerName" gives "[fldCustomerName] LIKE @fldCustomerName" and matches
				' names starting with Smi. A string without wildcards acts like equality.
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

					' Append to collection.
					If TypeOf spParam.Value Is String Then
						astrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						' Numbers, booleans and other non-string values use equality. DBNull.Value
						' is not a String either, so it also gets '=', and under SQL Server's
						' default ANSI_NULLS setting an equality test against NULL matches no
						' rows.
						astrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next

				' Append the WHERE clause.
				If astrWhere.Count > 0 Then strSQL &= (" WHERE " & Join(astrWhere.ToArray, " AND "))

				Using sqlConnection As New SqlConnection(g_strConnectionString)
					sqlConnection.Open()
					Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
						sqlCommand.CommandTimeout = 5
						sqlCommand.Parameters.AddRange(aspParams)

						'Load into the CUSTOMER data table.
						Using adpData As New SqlDataAdapter(sqlCommand)
							GetDataTableLike = New clsDtCUSTOMER
							adpData.Fill(GetDataTableLike)
						End Using
					End Using
					sqlConnection.Close()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				TraceObject.Exception(ex)
				Throw

			Catch ex As Exception
				TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbCUSTOMER.GetDataTable: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>Load the rows that match all given parameters, sorted; string values are matched with LIKE.</summary>
	''' <param name="strOrderBy">Sort order for the returned rows.</param>
	Friend Shared Function GetDataTableLikeSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDbCUSTOMER.clsDtCUSTOMER
		Using TraceObject As New modPerformance.TraceObject
			Try
				Dim strSQL As String
				Dim spParam As SqlParameter
				Dim astrWhere As New List(Of String)

				' Build SQL Select statement.
				strSQL = ("SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity]" _
				 & ", [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail]" _
				 & ", [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive]" _
				 & ", [fldCustomerPoints]" _
				 & " FROM [CUSTOMER]")

				' This combines the LIKE rules of GetDataTableLike with the ORDER BY suffix of
				' GetDataTableSort. For example, the string "%Pty%" on "@fldCustomerName" with
				' strOrderBy "[fldCustomerCode]" lists the matching customers by code.
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

					' Append to collection.
					If TypeOf spParam.Value Is String Then
						astrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						astrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next

				' Append the WHERE clause.
				If astrWhere.Count > 0 Then strSQL &= (" WHERE " & Join(astrWhere.ToArray, " AND "))

				' Sort the data.
				strSQL &= " ORDER BY " & strOrderBy

				' As in the other sorted loaders, strOrderBy must already be valid SQL, because it
				' is appended after the WHERE clause without any checks.
				Using sqlConnection As New SqlConnection(g_strConnectionString)
					sqlConnection.Open()
					Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
						sqlCommand.CommandTimeout = 5
						sqlCommand.Parameters.AddRange(aspParams)

						'Load into the CUSTOMER data table.
						Using adpData As New SqlDataAdapter(sqlCommand)
							GetDataTableLikeSort = New clsDtCUSTOMER
							adpData.Fill(GetDataTableLikeSort)
						End Using
					End Using
					sqlConnection.Close()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				TraceObject.Exception(ex)
				Throw

			Catch ex As Exception
				TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbCUSTOMER.GetDataTable: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>Load single row via fldCustomerID.</summary>
	''' <param name="lngfldCustomerID"></param>
	Friend Shared Function GetDataTable(lngfldCustomerID As Long) As clsDbCUSTOMER.clsDtCUSTOMER
		Using TraceObject As New modPerformance.TraceObject
			Try
				' Passing a Long selects this overload over the ParamArray one. The ID is the only
				' filter and its placeholder is fixed in the SQL text, so no name checks are
				' needed; when no customer has that ID, the query returns zero rows.
				Dim strSQL As String =
				 "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], " & _
						  "[fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], " & _
						  "[fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] " & _
				 "FROM [CUSTOMER] " & _
				 "WHERE [fldCustomerID] = @fldCustomerID"

				Using sqlConnection As New SqlConnection(g_strConnectionString)
					sqlConnection.Open()
					Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
						sqlCommand.CommandTimeout = 5
						' AddWithValue infers the SQL type from the .NET value, so the Long is
						' sent as a bigint.
						sqlCommand.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)

						'Load into the CUSTOMER data table.
						Using adpData As New SqlDataAdapter(sqlCommand)
							GetDataTable = New clsDtCUSTOMER
							adpData.Fill(GetDataTable)
						End Using
					End Using
					sqlConnection.Close()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				TraceObject.Exception(ex)
				Throw

			Catch ex As Exception
				TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbCUSTOMER.GetDataTable: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>Load single row via fldCustomerID, sorted.</summary>
	''' <param name="strOrderBy">Sort order for the returned rows.</param>
	''' <param name="lngfldCustomerID"></param>
	Friend Shared Function GetDataTableSort(strOrderBy As String, lngfldCustomerID As Long) As clsDbCUSTOMER.clsDtCUSTOMER
		Using TraceObject As New modPerformance.TraceObject
			Try
				' ORDER BY applies only to the rows carrying this one ID. strOrderBy is appended
				' verbatim after the WHERE clause and must therefore be valid column-list text.
				Dim strSQL As String =
				 "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], " & _
						  "[fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], " & _
						  "[fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] " & _
				 "FROM [CUSTOMER] " & _
				 "WHERE [fldCustomerID] = @fldCustomerID " & _
				 "ORDER BY " & strOrderBy

				Using sqlConnection As New SqlConnection(g_strConnectionString)
					sqlConnection.Open()
					Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
						sqlCommand.CommandTimeout = 5
						sqlCommand.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)

						'Load into the CUSTOMER data table.
						Using adpData As New SqlDataAdapter(sqlCommand)
							GetDataTableSort = New clsDtCUSTOMER
							adpData.Fill(GetDataTableSort)
						End Using
					End Using
					sqlConnection.Close()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				TraceObject.Exception(ex)
				Throw

			Catch ex As Exception
				TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbCUSTOMER.GetDataTable: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Loads every CUSTOMER row, unfiltered, into a new clsDsCUSTOMER. A call with no arguments
	''' binds to this overload rather than the ParamArray one, and both return the same rows.
	''' </summary>
	Friend Shared Function GetDataSet() As clsDsCUSTOMER
		Using TraceObject As New modPerformance.TraceObject
			Try
				Dim strSQL As String =
				 "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], " & _
						  "[fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], " & _
						  "[fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] " & _
				 "FROM [CUSTOMER]"

				Using sqlConnection As New SqlConnection(g_strConnectionString)
					sqlConnection.Open()
					Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
						' No parameters are attached because this statement has no placeholders.
						sqlCommand.CommandTimeout = 5

						'Load into the CUSTOMER data table.
						Using adpData As New SqlDataAdapter(sqlCommand)
							GetDataSet = New clsDsCUSTOMER
							' Fill with the name "CUSTOMER" puts the rows in the data set's table
							' of that name, creating that table if the data set has none. Callers
							' should therefore read the rows through the "CUSTOMER" table.
							adpData.Fill(GetDataSet, "CUSTOMER")
						End Using
					End Using
					sqlConnection.Close()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				TraceObject.Exception(ex)
				Throw

			Catch ex As Exception
				TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbCUSTOMER.GetDataSet: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Returns every CUSTOMER row in a new clsDsCUSTOMER, ordered by strOrderBy. The order text is
	''' appended verbatim and must be valid SQL; no filter is applied.
	''' </summary>
	Friend Shared Function GetDataSetSort(strOrderBy As String) As clsDsCUSTOMER
		Using TraceObject As New modPerformance.TraceObject
			Try
				Dim strSQL As String =
				 "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], " & _
						  "[fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], " & _
						  "[fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints] " & _
				 "FROM [CUSTOMER] " & _
				 "ORDER BY " & strOrderBy

				Using sqlConnection As New SqlConnection(g_strConnectionString)
					sqlConnection.Open()
					Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
						sqlCommand.CommandTimeout = 5

						'Load into the CUSTOMER data table.
						Using adpData As New SqlDataAdapter(sqlCommand)
							GetDataSetSort = New clsDsCUSTOMER
							' The sorted rows go into the data set's "CUSTOMER" table, as in
							' GetDataSet.
							adpData.Fill(GetDataSetSort, "CUSTOMER")
						End Using
					End Using
					sqlConnection.Close()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				TraceObject.Exception(ex)
				Throw

			Catch ex As Exception
				TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbCUSTOMER.GetDataSet: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	Friend Shared Function GetDataSet(ParamArray aspParams() As SqlParameter) As clsDsCUSTOMER
		Using TraceObject As New modPerformance.TraceObject
			Try
				Dim strSQL As String
				Dim spParam As SqlParameter
				Dim astrWhere As New List(Of String)

				' Build SQL Select statement.
				strSQL = ("SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity]" _
				 & ", [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail]" _
				 & ", [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive]" _
				 & ", [fldCustomerPoints]" _
				 & " FROM [CUSTOMER]")

				' A parameter without its leading '@' stops the method before any connection is
				' opened.
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

					' Append to collection.
					astrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next

				' Append the WHERE clause.
				If astrWhere.Count > 0 Then strSQL &= (" WHERE " & Join(astrWhere.ToArray, " AND "))

				Using sqlConnection As New SqlConnection(g_strConnectionString)
					sqlConnection.Open()
					Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
						sqlCommand.CommandTimeout = 5
						sqlCommand.Parameters.AddRange(aspParams)

						'Load into the CUSTOMER data table.
						Using adpData As New SqlDataAdapter(sqlCommand)
							GetDataSet = New clsDsCUSTOMER
							adpData.Fill(GetDataSet, "CUSTOMER")
						End Using
					End Using
					sqlConnection.Close()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				TraceObject.Exception(ex)
				Throw

			Catch ex As Exception
				TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbCUSTOMER.GetDataSet: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Data-set counterpart of GetDataTableSort: equality filters come from the parameters, then
	''' ORDER BY strOrderBy is added. A call with only the order text binds to the single-argument
	''' GetDataSetSort, which returns the same sorted rows.
	''' </summary>
	Friend Shared Function GetDataSetSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDsCUSTOMER
		Using TraceObject As New modPerformance.TraceObject
			Try
				Dim strSQL As String
				Dim spParam As SqlParameter
				Dim astrWhere As New List(Of String)

				' Build SQL Select statement.
				strSQL = ("SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity]" _
				 & ", [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail]" _
				 & ", [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive]" _
				 & ", [fldCustomerPoints]" _
				 & " FROM [CUSTOMER]")

				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

					' Append to collection.
					astrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next

				' Append the WHERE clause.
				If astrWhere.Count > 0 Then strSQL &= (" WHERE " & Join(astrWhere.ToArray, " AND "))

				' Sort the data.
				strSQL &= " ORDER BY " & strOrderBy

				Using sqlConnection As New SqlConnection(g_strConnectionString)
					sqlConnection.Open()
					Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
						sqlCommand.CommandTimeout = 5
						sqlCommand.Parameters.AddRange(aspParams)

						'Load into the CUSTOMER data table.
						Using adpData As New SqlDataAdapter(sqlCommand)
							GetDataSetSort = New clsDsCUSTOMER
							adpData.Fill(GetDataSetSort, "CUSTOMER")
						End Using
					End Using
					sqlConnection.Close()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				TraceObject.Exception(ex)
				Throw

			Catch ex As Exception
				TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbCUSTOMER.GetDataSet: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Data-set counterpart of GetDataTableLike: string values are compared with LIKE and
	''' everything else with '='. The result is unsorted and goes into the "CUSTOMER" table of a new
	''' clsDsCUSTOMER.
	''' </summary>
	Friend Shared Function GetDataSetLike(ParamArray aspParams() As SqlParameter) As clsDsCUSTOMER
		Using TraceObject As New modPerformance.TraceObject
			Try
				Dim strSQL As String
				Dim spParam As SqlParameter
				Dim astrWhere As New List(Of String)

				' Build SQL Select statement.
				strSQL = ("SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity]" _
				 & ", [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail]" _
				 & ", [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive]" _
				 & ", [fldCustomerPoints]" _
				 & " FROM [CUSTOMER]")

				' As in GetDataTableLike, each parameter's Value is checked at run time, so the
				' same parameter name can produce LIKE in one call and '=' in another.
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

					' Append to collection.
					If TypeOf spParam.Value Is String Then
						astrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						astrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next

				' Append the WHERE clause.
				If astrWhere.Count > 0 Then strSQL &= (" WHERE " & Join(astrWhere.ToArray, " AND "))

				Using sqlConnection As New SqlConnection(g_strConnectionString)
					sqlConnection.Open()
					Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
						sqlCommand.CommandTimeout = 5
						sqlCommand.Parameters.AddRange(aspParams)

						'Load into the CUSTOMER data table.
						Using adpData As New SqlDataAdapter(sqlCommand)
							GetDataSetLike = New clsDsCUSTOMER
							' With no parameters the WHERE clause is omitted, and the data set
							' receives the whole CUSTOMER table.
							adpData.Fill(GetDataSetLike, "CUSTOMER")
						End Using
					End Using
					sqlConnection.Close()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				TraceObject.Exception(ex)
				Throw

			Catch ex As Exception
				TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbCUSTOMER.GetDataSet: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
			End Try
		End Using
	End Function

End Class

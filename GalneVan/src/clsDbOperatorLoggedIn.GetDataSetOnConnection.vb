' Reads the OperatorLoggedIn table over a caller-supplied SqlConnection and returns its
' OperatorCode, Register and LastSeenUTC columns as a typed dataset, a typed data table or a
' single typed row. Each method builds a SELECT text and may add a WHERE clause derived from the
' names of the SqlParameter objects passed in. The Sort variants also add an ORDER BY clause that
' SafeOrderBy has checked against the three known columns. The Like variants compare string-valued
' parameters with LIKE and all other values with =, while the remaining filtered variants use =
' throughout. Failures are logged through the trace scope and rethrown wrapped in an
' ApplicationException, except thread aborts, which pass through unchanged.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports Valtatia.Logging
Imports Valtatia.Environment

Partial Public NotInheritable Class clsDbOperatorLoggedIn

	' ----- Sort order check: only known columns with an optional direction -----
	Private Shared Function SafeOrderBy(strOrderBy As String) As String
		' Each comma-separated term is checked on its own, so a list such as "LastSeenUTC DESC,
		' [Register]" passes term by term. An empty string still yields one empty term, which the
		' pattern rejects, so an empty sort order always throws.
		For Each strTerm As String In strOrderBy.Split(","c)
			' The pattern accepts surrounding spaces, one of the three column names with or
			' without square brackets, and an optional ASC or DESC in any letter case. Anything
			' else in a term fails the match, such as a second word, a semicolon or an unknown
			' column.
			If Not Regex.IsMatch(strTerm, "^\s*\[?(OperatorCode|Register|LastSeenUTC)\]?(\s+(ASC|DESC))?\s*$", RegexOptions.IgnoreCase) Then
				' The message carries the whole original string. Callers invoke this inside their
				' Try blocks, so this exception reaches their general handler and is wrapped again
				' with that method's own message.
				Throw New ApplicationException("Invalid sort order: " & strOrderBy)
			End If
		Next strTerm
		' The input is returned unchanged rather than rebuilt, so the caller's spacing, brackets
		' and letter case appear in the SQL exactly as given.
		Return strOrderBy
	End Function

	' ----- GetDataTableLikeSort functions: Returns table with search criteria, sorted -----
	Friend Shared Function GetDataTableLikeSort(strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) _
	 As clsDtOperatorLoggedIn

		' The trace scope encloses the whole body, so it is disposed on every exit path, including
		' the rethrows below.
		Using Trace As New TraceObject
			Dim dtRet As clsDtOperatorLoggedIn

			Try
				Dim strSelect, strWhere As String
				Dim aslWhereConditions As New List(Of String)
				Dim spParam As SqlParameter

				' Select with all fields retrieved
				strSelect = "SELECT [OperatorCode], [Register], [LastSeenUTC] " & _
				 "FROM [OperatorLoggedIn]"
				' Each parameter's name, minus its @ sign, becomes the column name of one
				' condition, so the parameter names must match columns of OperatorLoggedIn. For
				' example, @OperatorCode yields a condition on [OperatorCode] compared against
				' @OperatorCode.
				For Each spParam In aspParams
					' The check runs before any SQL is sent. A name such as OperatorCode without
					' the prefix throws here, and because this is inside the Try, the caller
					' receives it wrapped by the general handler.
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' The choice is made per parameter from the runtime type of its Value. A
					' String value of "AB%" for @Register gives [Register] LIKE @Register, so the
					' caller supplies any wildcards. A DateTime for @LastSeenUTC gives
					' [LastSeenUTC] = @LastSeenUTC, and a DBNull value is not a String, so it also
					' takes the = form.
					If TypeOf spParam.Value Is String Then
						aslWhereConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						aslWhereConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next spParam
				' With no parameters the list stays empty and no WHERE is added, so every row is
				' returned. Two parameters produce the two conditions joined by AND, never OR.
				If aslWhereConditions.Count > 0 Then
					strSelect = strSelect & " WHERE " & Join(aslWhereConditions.ToArray, " AND ")
				End If

				' Sort order
				strSelect = strSelect & " ORDER BY " & SafeOrderBy(strOrderBy)

				Using scmd As New SqlCommand(strSelect, scConnection)
					' Sixty seconds, double the SqlCommand default of thirty, applies to each
					' execution of this command.
					scmd.CommandTimeout = 60

					' The parameters are added after the text is built, and the text refers to
					' them by the same names, so each @name placeholder in the WHERE clause is
					' bound to one of these objects.
					scmd.Parameters.AddRange(aspParams)
					Using sda As New SqlDataAdapter(scmd)
						dtRet = New clsDtOperatorLoggedIn
						' Fill opens the connection if it is closed and closes it again
						' afterwards. A connection that is already open is left open.
						sda.Fill(dtRet)
					End Using
				End Using
			Catch exThread As Threading.ThreadAbortException
				' Thread aborts are caught before the general handler so they are never wrapped.
				' They are logged and rethrown as they are.
				Trace.Exception(exThread)
				Throw
			Catch ex As Exception
				' Every other failure is logged and wrapped with the original as the inner
				' exception, so the message carries the server or validation text. This includes a
				' rejected sort order or parameter name.
				Trace.Exception(ex)
				Throw New ApplicationException("clsDbOperatorLoggedIn.GetDataTable: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
			End Try

			' This line is reached only when the Try completed, since every Catch rethrows. An
			' empty result therefore gives an empty table here, not Nothing.
			Return dtRet

		End Using

	End Function


	' ----- GetDataSet functions: Returns all rows in OperatorLoggedIn table -----
	Friend Shared Function GetDataSet(scConnection As SqlConnection) As clsDsOperatorLoggedIn

		Using Trace As New TraceObject
			Dim dsRet As clsDsOperatorLoggedIn

			Try
				' No WHERE or ORDER BY is added, so every row comes back in whatever order the
				' server returns them.
				Dim strSelect As String

				' Select with all fields retrieved
				strSelect = "SELECT [OperatorCode], [Register], [LastSeenUTC] " & _
				 "FROM [OperatorLoggedIn]"

				Using scmd As New SqlCommand(strSelect, scConnection)
					scmd.CommandTimeout = 60

					Using sda As New SqlDataAdapter(scmd)
						dsRet = New clsDsOperatorLoggedIn
						' The source table name maps the result into the dataset's
						' OperatorLoggedIn table. The rows therefore land in the typed table of
						' that name rather than in a new table named Table.
						sda.Fill(dsRet, "OperatorLoggedIn")
					End Using
				End Using
			Catch exThread As Threading.ThreadAbortException
				Trace.Exception(exThread)
				Throw
			Catch ex As Exception
				Trace.Exception(ex)
				Throw New ApplicationException("clsDbOperatorLoggedIn.GetDataSet: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
			End Try

			Return dsRet

		End Using

	End Function

	' ----- GetDataSetSort functions: Returns all rows in OperatorLoggedIn table, sorted -----
	Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection) As clsDsOperatorLoggedIn

		Using Trace As New TraceObject
			Dim dsRet As clsDsOperatorLoggedIn

			Try
				' The sort order is validated while the SELECT text is assembled, so an invalid
				' order throws before any command is created and no query is sent.
				Dim strSelect As String

				' Select with all fields retrieved
				strSelect = "SELECT [OperatorCode], [Register], [LastSeenUTC] " & _
				 "FROM [OperatorLoggedIn]" & _
				 " ORDER BY " & SafeOrderBy(strOrderBy)

				Using scmd As New SqlCommand(strSelect, scConnection)
					scmd.CommandTimeout = 60

					Using sda As New SqlDataAdapter(scmd)
						dsRet = New clsDsOperatorLoggedIn
						sda.Fill(dsRet, "OperatorLoggedIn")
					End Using
				End Using
			Catch exThread As Threading.ThreadAbortException
				Trace.Exception(exThread)
				Throw
			Catch ex As Exception
				Trace.Exception(ex)
				Throw New ApplicationException("clsDbOperatorLoggedIn.GetDataSet: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
			End Try

			Return dsRet

		End Using

	End Function


	' ----- GetDataSet functions: Returns only rows in OperatorLoggedIn table matching SqlParameters -----
	Friend Shared Function GetDataSet(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsOperatorLoggedIn

		Using Trace As New TraceObject
			Dim dsRet As clsDsOperatorLoggedIn

			Try
				Dim strSelect, strWhere As String
				Dim aslWhereConditions As New List(Of String)
				Dim spParam As SqlParameter

				' Select with all fields retrieved
				strSelect = "SELECT [OperatorCode], [Register], [LastSeenUTC] " & _
				 "FROM [OperatorLoggedIn]"
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' Unlike the Like variants, every parameter here is matched with =, including
					' strings, so a value containing % is compared literally.
					aslWhereConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next spParam
				If aslWhereConditions.Count > 0 Then
					strSelect = strSelect & " WHERE " & Join(aslWhereConditions.ToArray, " AND ")
				End If

				Using scmd As New SqlCommand(strSelect, scConnection)
					scmd.CommandTimeout = 60

					scmd.Parameters.AddRange(aspParams)
					Using sda As New SqlDataAdapter(scmd)
						dsRet = New clsDsOperatorLoggedIn
						sda.Fill(dsRet, "OperatorLoggedIn")
					End Using
				End Using
			Catch exThread As Threading.ThreadAbortException
				Trace.Exception(exThread)
				Throw
			Catch ex As Exception
				Trace.Exception(ex)
				Throw New ApplicationException("clsDbOperatorLoggedIn.GetDataSet: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
			End Try

			Return dsRet

		End Using

	End Function

	' ----- GetDataSetSort functions: Returns only rows in OperatorLoggedIn table matching SqlParameters, sorted -----
	Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) _
	 As clsDsOperatorLoggedIn

		Using Trace As New TraceObject
			Dim dsRet As clsDsOperatorLoggedIn

			Try
				Dim strSelect, strWhere As String
				Dim aslWhereConditions As New List(Of String)
				Dim spParam As SqlParameter

				' Select with all fields retrieved
				strSelect = "SELECT [OperatorCode], [Register], [LastSeenUTC] " & _
				 "FROM [OperatorLoggedIn]"
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					aslWhereConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next spParam
				' The WHERE clause has to come before the ORDER BY that is appended next, so the
				' filter is joined first. Without parameters, the sort applies to all rows.
				If aslWhereConditions.Count > 0 Then
					strSelect = strSelect & " WHERE " & Join(aslWhereConditions.ToArray, " AND ")
				End If

				' Sort order
				strSelect = strSelect & " ORDER BY " & SafeOrderBy(strOrderBy)

				Using scmd As New SqlCommand(strSelect, scConnection)
					scmd.CommandTimeout = 60

					scmd.Parameters.AddRange(aspParams)
					Using sda As New SqlDataAdapter(scmd)
						dsRet = New clsDsOperatorLoggedIn
						sda.Fill(dsRet, "OperatorLoggedIn")
					End Using
				End Using
			Catch exThread As Threading.ThreadAbortException
				Trace.Exception(exThread)
				Throw
			Catch ex As Exception
				Trace.Exception(ex)
				Throw New ApplicationException("clsDbOperatorLoggedIn.GetDataSet: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
			End Try

			Return dsRet

		End Using

	End Function

	''' <summary>
	''' Same filter rules as GetDataTableLikeSort, with LIKE for string values and = otherwise, but
	''' unsorted and filled into the typed dataset.
	''' </summary>
	Friend Shared Function GetDataSetLike(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsOperatorLoggedIn

		Using Trace As New TraceObject
			Dim dsRet As clsDsOperatorLoggedIn

			Try
				Dim strSelect, strWhere As String
				Dim aslWhereConditions As New List(Of String)
				Dim spParam As SqlParameter

				' Select with all fields retrieved
				strSelect = "SELECT [OperatorCode], [Register], [LastSeenUTC] " & _
				 "FROM [OperatorLoggedIn]"
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					If TypeOf spParam.Value Is String Then
						aslWhereConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						aslWhereConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next spParam
				If aslWhereConditions.Count > 0 Then
					strSelect = strSelect & " WHERE " & Join(aslWhereConditions.ToArray, " AND ")
				End If

				Using scmd As New SqlCommand(strSelect, scConnection)
					scmd.CommandTimeout = 60

					scmd.Parameters.AddRange(aspParams)
					Using sda As New SqlDataAdapter(scmd)
						dsRet = New clsDsOperatorLoggedIn
						sda.Fill(dsRet, "OperatorLoggedIn")
					End Using
				End Using
			Catch exThread As Threading.ThreadAbortException
				Trace.Exception(exThread)
				Throw
			Catch ex As Exception
				Trace.Exception(ex)
				Throw New ApplicationException("clsDbOperatorLoggedIn.GetDataSet: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
			End Try

			Return dsRet

		End Using

	End Function

	''' <summary>
	''' Combines the LIKE-or-= filter with a validated ORDER BY and fills the typed dataset. An
	''' invalid sort order throws after the filter text is built but before the command exists.
	''' </summary>
	Friend Shared Function GetDataSetLikeSort(strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) _
	 As clsDsOperatorLoggedIn

		Using Trace As New TraceObject
			Dim dsRet As clsDsOperatorLoggedIn

			Try
				Dim strSelect, strWhere As String
				Dim aslWhereConditions As New List(Of String)
				Dim spParam As SqlParameter

				' Select with all fields retrieved
				strSelect = "SELECT [OperatorCode], [Register], [LastSeenUTC] " & _
				 "FROM [OperatorLoggedIn]"
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					If TypeOf spParam.Value Is String Then
						aslWhereConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						aslWhereConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next spParam
				If aslWhereConditions.Count > 0 Then
					strSelect = strSelect & " WHERE " & Join(aslWhereConditions.ToArray, " AND ")
				End If

				' Sort order
				strSelect = strSelect & " ORDER BY " & SafeOrderBy(strOrderBy)

				Using scmd As New SqlCommand(strSelect, scConnection)
					scmd.CommandTimeout = 60

					scmd.Parameters.AddRange(aspParams)
					Using sda As New SqlDataAdapter(scmd)
						dsRet = New clsDsOperatorLoggedIn
						sda.Fill(dsRet, "OperatorLoggedIn")
					End Using
				End Using
			Catch exThread As Threading.ThreadAbortException
				Trace.Exception(exThread)
				Throw
			Catch ex As Exception
				Trace.Exception(ex)
				Throw New ApplicationException("clsDbOperatorLoggedIn.GetDataSet: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
			End Try

			Return dsRet

		End Using

	End Function

	' ----------------------------------------------------------------------------------------------------
	' ----- GetRecord functions: Returns rows in OperatorLoggedIn table -----


	' ----- GetRecord functions: Returns all rows in OperatorLoggedIn table -----
	Friend Shared Function GetRecord(scConnection As SqlConnection) As clsDsOperatorLoggedIn

		Using Trace As New TraceObject
			Dim dsRet As clsDsOperatorLoggedIn

			Try
				Dim strSelect As String

				' Select with all fields retrieved
				strSelect = "SELECT [OperatorCode], [Register], [LastSeenUTC] " & _
				 "FROM [OperatorLoggedIn]"

				' The query is identical to the unfiltered GetDataSet, and only the method name in
				' the error message differs.
				Using scmd As New SqlCommand(strSelect, scConnection)
					scmd.CommandTimeout = 60

					Using sda As New SqlDataAdapter(scmd)
						dsRet = New clsDsOperatorLoggedIn
						sda.Fill(dsRet, "OperatorLoggedIn")
					End Using
				End Using
			Catch exThread As Threading.ThreadAbortException
				Trace.Exception(exThread)
				Throw
			Catch ex As Exception
				Trace.Exception(ex)
				Throw New ApplicationException("clsDbOperatorLoggedIn.GetRecord: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
			End Try

			Return dsRet

		End Using

	End Function


	' ----- GetRecord functions: Returns only rows in OperatorLoggedIn table matching SqlParameters -----
	Friend Shared Function GetRecord(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsOperatorLoggedIn

		Using Trace As New TraceObject
			Dim dsRet As clsDsOperatorLoggedIn

			Try
				Dim strSelect, strWhere As String
				Dim aslWhereConditions As New List(Of String)
				Dim spParam As SqlParameter

				' Select with all fields retrieved
				strSelect = "SELECT [OperatorCode], [Register], [LastSeenUTC] " & _
				 "FROM [OperatorLoggedIn]"
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' Uses exact matches only, as in the filtered GetDataSet. Several rows can
					' come back, since nothing limits the result to one.
					aslWhereConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next spParam
				If aslWhereConditions.Count > 0 Then
					strSelect = strSelect & " WHERE " & Join(aslWhereConditions.ToArray, " AND ")
				End If

				Using scmd As New SqlCommand(strSelect, scConnection)
					scmd.CommandTimeout = 60

					scmd.Parameters.AddRange(aspParams)
					Using sda As New SqlDataAdapter(scmd)
						dsRet = New clsDsOperatorLoggedIn
						sda.Fill(dsRet, "OperatorLoggedIn")
					End Using
				End Using
			Catch exThread As Threading.ThreadAbortException
				Trace.Exception(exThread)
				Throw
			Catch ex As Exception
				Trace.Exception(ex)
				Throw New ApplicationException("clsDbOperatorLoggedIn.GetRecord: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
			End Try

			Return dsRet

		End Using

	End Function


	''' <summary>
	''' Applies the same LIKE-or-= rule as GetDataSetLike and reports failures under the GetRecord
	''' name.
	''' </summary>
	Friend Shared Function GetRecordLike(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsOperatorLoggedIn

		Using Trace As New TraceObject
			Dim dsRet As clsDsOperatorLoggedIn

			Try
				Dim strSelect, strWhere As String
				Dim aslWhereConditions As New List(Of String)
				Dim spParam As SqlParameter

				' Select with all fields retrieved
				strSelect = "SELECT [OperatorCode], [Register], [LastSeenUTC] " & _
				 "FROM [OperatorLoggedIn]"
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					If TypeOf spParam.Value Is String Then
						aslWhereConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						aslWhereConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next spParam
				If aslWhereConditions.Count > 0 Then
					strSelect = strSelect & " WHERE " & Join(aslWhereConditions.ToArray, " AND ")
				End If

				Using scmd As New SqlCommand(strSelect, scConnection)
					scmd.CommandTimeout = 60

					scmd.Parameters.AddRange(aspParams)
					Using sda As New SqlDataAdapter(scmd)
						dsRet = New clsDsOperatorLoggedIn
						sda.Fill(dsRet, "OperatorLoggedIn")
					End Using
				End Using
			Catch exThread As Threading.ThreadAbortException
				Trace.Exception(exThread)
				Throw
			Catch ex As Exception
				Trace.Exception(ex)
				Throw New ApplicationException("clsDbOperatorLoggedIn.GetRecord: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
			End Try

			Return dsRet

		End Using

	End Function


	' ----------------------------------------------------------------------------------------------------
	' ----- GetDataRow functions: Returns only first row in OperatorLoggedIn table -----


	' ----- GetDataRow functions: Returns only first row in OperatorLoggedIn table -----
	Friend Shared Function GetDataRow(scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDrOperatorLoggedIn

		Using Trace As New TraceObject
			Dim drRet As clsDrOperatorLoggedIn = Nothing

			Try
				Dim strSelect As String

				' Select with all fields retrieved
				strSelect = "SELECT [OperatorCode], [Register], [LastSeenUTC] " & _
				 "FROM [OperatorLoggedIn]"

				' The transaction is passed to the command because SqlClient requires a command on
				' a connection with a pending local transaction to be enlisted in it. Nothing is
				' accepted when there is no transaction.
				Using scmd As New SqlCommand(strSelect, scConnection, stTransaction)
					scmd.CommandTimeout = 60

					Using sda As New SqlDataAdapter(scmd)
						Using dt As New clsDtOperatorLoggedIn
							' The whole result is read and only its first row is kept. With no
							' ORDER BY, which row comes first depends on the server.
							sda.Fill(dt)
							If dt.Rows.Count > 0 Then
								' The row is converted to the typed row class. When the query
								' returns no rows, drRet stays Nothing.
								drRet = dt.Rows(0)
							End If
						End Using
					End Using
				End Using
			Catch exThread As Threading.ThreadAbortException
				Trace.Exception(exThread)
				Throw
			Catch ex As Exception
				Trace.Exception(ex)
				Throw New ApplicationException("clsDbOperatorLoggedIn.GetDataRow: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
			End Try

			' Nothing here means that no row was found, not that an error occurred, since errors
			' always throw.
			Return drRet

		End Using

	End Function


	' ----- GetDataRow functions: Returns only first row in OperatorLoggedIn table matching SqlParameters -----
	Friend Shared Function GetDataRow(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) _
	 As clsDrOperatorLoggedIn

		Using Trace As New TraceObject
			Dim drRet As clsDrOperatorLoggedIn = Nothing

			Try
				Dim strSelect, strWhere As String
				Dim aslWhereConditions As New List(Of String)
				Dim spParam As SqlParameter

				' Select with all fields retrieved
				strSelect = "SELECT [OperatorCode], [Register], [LastSeenUTC] " & _
				 "FROM [OperatorLoggedIn]"
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					aslWhereConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next spParam
				If aslWhereConditions.Count > 0 Then
					strSelect = strSelect & " WHERE " & Join(aslWhereConditions.ToArray, " AND ")
				End If

				' Runs the exact-match filter inside the caller's transaction when one is given.
				' An empty parameter list reads the first row of the whole table.
				Using scmd As New SqlCommand(strSelect, scConnection, stTransaction)
					scmd.CommandTimeout = 60

					scmd.Parameters.AddRange(aspParams)
					Using sda As New SqlDataAdapter(scmd)
						Using dt As New clsDtOperatorLoggedIn
							sda.Fill(dt)
							If dt.Rows.Count > 0 Then
								drRet = dt.Rows(0)
							End If
						End Using
					End Using
				End Using
			Catch exThread As Threading.ThreadAbortException
				Trace.Exception(exThread)
				Throw
			Catch ex As Exception
				Trace.Exception(ex)
				Throw New ApplicationException("clsDbOperatorLoggedIn.GetDataRow: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
			End Try

			Return drRet

		End Using

	End Function

	''' <summary>
	''' Works like the filtered GetDataRow, except that a string value such as "AB%" is compared
	''' with LIKE. The first of possibly many matching rows is returned.
	''' </summary>
	Friend Shared Function GetDataRowLike(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) _
	 As clsDrOperatorLoggedIn

		Using Trace As New TraceObject
			Dim drRet As clsDrOperatorLoggedIn = Nothing

			Try
				Dim strSelect, strWhere As String
				Dim aslWhereConditions As New List(Of String)
				Dim spParam As SqlParameter

				' Select with all fields retrieved
				strSelect = "SELECT [OperatorCode], [Register], [LastSeenUTC] " & _
				 "FROM [OperatorLoggedIn]"
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					If TypeOf spParam.Value Is String Then
						aslWhereConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						aslWhereConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next spParam
				If aslWhereConditions.Count > 0 Then
					strSelect = strSelect & " WHERE " & Join(aslWhereConditions.ToArray, " AND ")
				End If

				Using scmd As New SqlCommand(strSelect, scConnection, stTransaction)
					scmd.CommandTimeout = 60

					scmd.Parameters.AddRange(aspParams)
					Using sda As New SqlDataAdapter(scmd)
						Using dt As New clsDtOperatorLoggedIn
							sda.Fill(dt)
							If dt.Rows.Count > 0 Then
								drRet = dt.Rows(0)
							End If
						End Using
					End Using
				End Using
			Catch exThread As Threading.ThreadAbortException
				Trace.Exception(exThread)
				Throw
			Catch ex As Exception
				Trace.Exception(ex)
				Throw New ApplicationException("clsDbOperatorLoggedIn.GetDataRow: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
			End Try

			Return drRet

		End Using

	End Function

End Class

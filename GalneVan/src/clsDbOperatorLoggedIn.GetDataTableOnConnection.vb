' Runs read-only SELECT queries for the [OperatorCode], [Register] and [LastSeenUTC] columns of
' the OperatorLoggedIn table and returns the results as typed datasets, data tables or single
' rows. The dataset methods open and close their own connection from
' modGlobals.g_strConnectionString, while the DataRow and DataTable methods run on a connection
' the caller supplies and leave it as they found it. Filtered variants turn each SqlParameter name
' into a column test joined with AND, and the "Like" variants use LIKE instead of equality for
' string values. The Sort variants add an ORDER BY clause. Every method traces failures through a
' TraceObject and rethrows them wrapped in an ApplicationException, except ThreadAbortException,
' which passes through unchanged.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbOperatorLoggedIn

#Region " Select "

#Region " Text "

	''' <summary>
	''' Opens its own connection and returns a new clsDsOperatorLoggedIn filled under the table name
	''' "OperatorLoggedIn". String-valued parameters become LIKE tests, so callers can pass patterns
	''' with % or _, and other values become equality tests.
	''' </summary>
	Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsOperatorLoggedIn
		' The TraceObject spans the whole body, so both Catch blocks can hand it the exception
		' before it propagates.
		Using tiTrace As New TraceObject

		Try

			Dim sSQL As String
			Dim lspParams As SqlParameter
			Dim aCriteria As New List(Of String)

			sSQL = "SELECT [OperatorCode], [Register], [LastSeenUTC] FROM [OperatorLoggedIn]"

			' Each parameter name maps to a column. For example, "@OperatorCode" holding "AB%"
			' yields "[OperatorCode] LIKE @OperatorCode", while "@LastSeenUTC" holding a Date
			' yields "[LastSeenUTC] = @LastSeenUTC".
			For Each lspParams In aspParams
				' A name without a leading '@' stops the method before any SQL runs; the generic
				' Catch below rewraps this exception like any other failure.
				If lspParams.ParameterName.StartsWith("@") = False Then
					Throw New ApplicationException( _
						"Parameter name missing leading '@'. Parameter: " & _
						lspParams.ParameterName)
				Else
					' A value of Nothing or DBNull.Value is not a String, so it falls to the
					' equality branch.
					If TypeOf lspParams.Value Is String Then
						' Trim removes '@' from both ends of the name, so the bracketed column is
						' the parameter name without its marker.
						aCriteria.Add("[" & lspParams.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & lspParams.ParameterName)
					Else
						aCriteria.Add("[" & lspParams.ParameterName.Trim(New Char() {"@"c}) & "] = " & lspParams.ParameterName)
					End If
				End If
			Next

			' Criteria are joined with AND, so every parameter must match. An empty ParamArray
			' adds no WHERE clause and returns all rows.
			If aCriteria.Count > 0 Then sSQL &= " WHERE " & Join(aCriteria.ToArray(), " AND ")

			' The connection belongs to this call, and the Using disposes it even when Open or
			' Fill throws.
			Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
				scConnection.Open()
				Using scmCommand As New SqlCommand(sSQL, scConnection)
					scmCommand.CommandTimeout = 60 '60 seconds

					' The caller's SqlParameter objects are attached to this command.
					' SqlParameterCollection refuses a parameter already held by another
					' collection, so the same instances cannot be passed to a later query.
					scmCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scmCommand)

						' Assigning to the function name sets the return value. A new dataset is
						' created for every call.
						GetDataSetLike = New clsDsOperatorLoggedIn()
						' Fill puts the rows into the dataset's "OperatorLoggedIn" table, the same
						' table name every dataset method in this file uses.
						sdaAdapter.Fill(GetDataSetLike, "OperatorLoggedIn")
					End Using
				End Using
				scConnection.Close()
			End Using

		Catch exError As System.Threading.ThreadAbortException
			' ThreadAbortException is logged and rethrown unchanged, so it is never wrapped by the
			' generic handler below.
			tiTrace.Exception(exError)
			Throw
		Catch exError As Exception
			tiTrace.Exception(exError)
			' The original exception becomes the InnerException, and its message is appended to
			' the new one.
			Throw New System.ApplicationException("clsDbOperatorLoggedIn.GetDataSet: Error retrieving data from table ""OperatorLoggedIn"": " & exError.Message, exError)

		End Try

		End Using
	End Function

	''' <summary>
	''' Filters exactly like GetDataSetLike and then always adds ORDER BY. When strOrderBy is
	''' Nothing or empty, the clause becomes "ORDER BY (SELECT NULL)", which is valid SQL but leaves
	''' the row order unspecified.
	''' </summary>
	Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsOperatorLoggedIn
		Using tiTrace As New TraceObject

		Try

			Dim sSQL As String
			Dim lspParams As SqlParameter
			Dim aCriteria As New List(Of String)

			sSQL = "SELECT [OperatorCode], [Register], [LastSeenUTC] FROM [OperatorLoggedIn]"

			' The LIKE-or-equality choice per parameter is the same as in GetDataSetLike, so the
			' WHERE clause is complete before the ORDER BY is appended.
			For Each lspParams In aspParams
				If lspParams.ParameterName.StartsWith("@") = False Then
					Throw New ApplicationException( _
						"Parameter name missing leading '@'. Parameter: " & _
						lspParams.ParameterName)
				Else
					If TypeOf lspParams.Value Is String Then
						aCriteria.Add("[" & lspParams.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & lspParams.ParameterName)
					Else
						aCriteria.Add("[" & lspParams.ParameterName.Trim(New Char() {"@"c}) & "] = " & lspParams.ParameterName)
					End If
				End If
			Next

			' The WHERE clause must come before the ORDER BY that follows, which is why sorting is
			' appended only after the criteria are joined.
			If aCriteria.Count > 0 Then sSQL &= " WHERE " & Join(aCriteria.ToArray(), " AND ")

			' strOrderBy is appended verbatim after any WHERE clause, for example "[LastSeenUTC]
			' DESC".
			sSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

			Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
				scConnection.Open()
				Using scmCommand As New SqlCommand(sSQL, scConnection)
					scmCommand.CommandTimeout = 60 '60 seconds

					' The parameters are bound after the SQL text is final; their names must match
					' the placeholders built above.
					scmCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scmCommand)

						GetDataSetLikeSort = New clsDsOperatorLoggedIn()
						sdaAdapter.Fill(GetDataSetLikeSort, "OperatorLoggedIn")
					End Using
				End Using
				scConnection.Close()
			End Using

		Catch exError As System.Threading.ThreadAbortException
			tiTrace.Exception(exError)
			Throw
		Catch exError As Exception
			tiTrace.Exception(exError)
			Throw New System.ApplicationException("clsDbOperatorLoggedIn.GetDataSet: Error retrieving data from table ""OperatorLoggedIn"": " & exError.Message, exError)

		End Try

		End Using
	End Function

#End Region

#Region " DataSet "

	''' <summary>
	''' Takes no parameters, builds no WHERE clause and binds nothing to the command; otherwise it
	''' follows the same connection and fill steps as the filtered overload.
	''' </summary>
	Friend Shared Function GetRecord() As clsDsOperatorLoggedIn
		Using tiTrace As New TraceObject

		Try
			'Pre: None
			'Post: returns a dataset containing all records in the table

			Dim sSQL As String

			sSQL = "SELECT [OperatorCode], [Register], [LastSeenUTC] FROM [OperatorLoggedIn]"

			Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
				' The connection is opened here and closed below, so the method needs nothing from
				' the caller but its return value.
				scConnection.Open()
				Using scmCommand As New SqlCommand(sSQL, scConnection)
					scmCommand.CommandTimeout = 60 '60 seconds

					Using sdaAdapter As New SqlDataAdapter(scmCommand)

						GetRecord = New clsDsOperatorLoggedIn()
						sdaAdapter.Fill(GetRecord, "OperatorLoggedIn")
					End Using
				End Using
				scConnection.Close()
			End Using

		Catch exError As System.Threading.ThreadAbortException
			tiTrace.Exception(exError)
			Throw
		Catch exError As Exception
			tiTrace.Exception(exError)
			Throw New System.ApplicationException("clsDbOperatorLoggedIn.GetRecord: Error retrieving data from table ""OperatorLoggedIn"": " & exError.Message, exError)

		End Try

		End Using
	End Function

	''' <summary>
	''' Every parameter becomes an equality test, even for string values, so a '%' in a string only
	''' matches literally; GetRecordLike is the LIKE-aware counterpart.
	''' </summary>
	Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlParameter) As clsDsOperatorLoggedIn
		Using tiTrace As New TraceObject

		Try
			'Pre: aspParams contains an array of parameters to be used as a WHERE clause. Must not be Nothing.
			'Post: returns a dataset containing the table.

			Dim sSQL As String
			Dim lspParams As SqlParameter
			Dim aCriteria As New List(Of String)

			sSQL = "SELECT [OperatorCode], [Register], [LastSeenUTC] FROM [OperatorLoggedIn]"

			For Each lspParams In aspParams
				If lspParams.ParameterName.StartsWith("@") = False Then
					Throw New ApplicationException( _
						"Parameter name missing leading '@'. Parameter: " & _
						lspParams.ParameterName)
				Else
					' For example, "@Register" yields "[Register] = @Register".
					aCriteria.Add("[" & lspParams.ParameterName.Trim(New Char() {"@"c}) & "] = " & lspParams.ParameterName)
				End If
			Next

			' With "@OperatorCode" and "@Register", the text becomes "... WHERE [OperatorCode] =
			' @OperatorCode AND [Register] = @Register".
			If aCriteria.Count > 0 Then sSQL &= " WHERE " & Join(aCriteria.ToArray(), " AND ")

			Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
				scConnection.Open()
				Using scmCommand As New SqlCommand(sSQL, scConnection)
					scmCommand.CommandTimeout = 60 '60 seconds

					' Without this binding, the placeholders in the WHERE clause would have no
					' values and the query would fail.
					scmCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scmCommand)

						GetRecord = New clsDsOperatorLoggedIn()
						sdaAdapter.Fill(GetRecord, "OperatorLoggedIn")
					End Using
				End Using
				scConnection.Close()
			End Using

		Catch exError As System.Threading.ThreadAbortException
			tiTrace.Exception(exError)
			Throw
		Catch exError As Exception
			tiTrace.Exception(exError)
			Throw New System.ApplicationException("clsDbOperatorLoggedIn.GetRecord: Error retrieving data from table ""OperatorLoggedIn"": " & exError.Message, exError)

		End Try

		End Using
	End Function

	''' <summary>
	''' Builds the same LIKE-or-equality WHERE clause as GetDataSetLike and fills a new dataset over
	''' its own connection.
	''' </summary>
	Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsOperatorLoggedIn
		Using tiTrace As New TraceObject

		Try
			'Pre: aspParams contains an array of parameters to be used as a WHERE clause. Must not be Nothing.
			'Post: returns a dataset containing the table.

			Dim sSQL As String
			Dim lspParams As SqlParameter
			Dim aCriteria As New List(Of String)

			sSQL = "SELECT [OperatorCode], [Register], [LastSeenUTC] FROM [OperatorLoggedIn]"

			For Each lspParams In aspParams
				If lspParams.ParameterName.StartsWith("@") = False Then
					Throw New ApplicationException( _
						"Parameter name missing leading '@'. Parameter: " & _
						lspParams.ParameterName)
				Else
					' For example, a string value "Z%" on "@OperatorCode" selects every row whose
					' code begins with Z, while an Integer on "@Register" needs an exact match.
					If TypeOf lspParams.Value Is String Then
						aCriteria.Add("[" & lspParams.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & lspParams.ParameterName)
					Else
						aCriteria.Add("[" & lspParams.ParameterName.Trim(New Char() {"@"c}) & "] = " & lspParams.ParameterName)
					End If
				End If
			Next

			If aCriteria.Count > 0 Then sSQL &= " WHERE " & Join(aCriteria.ToArray(), " AND ")

			' Unlike the DataRow and DataTable methods further down, this method creates its own
			' connection.
			Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
				scConnection.Open()
				Using scmCommand As New SqlCommand(sSQL, scConnection)
					scmCommand.CommandTimeout = 60 '60 seconds

					scmCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scmCommand)

						GetRecordLike = New clsDsOperatorLoggedIn()
						sdaAdapter.Fill(GetRecordLike, "OperatorLoggedIn")
					End Using
				End Using
				scConnection.Close()
			End Using

		Catch exError As System.Threading.ThreadAbortException
			tiTrace.Exception(exError)
			Throw
		Catch exError As Exception
			tiTrace.Exception(exError)
			Throw New System.ApplicationException("clsDbOperatorLoggedIn.GetRecord: Error retrieving data from table ""OperatorLoggedIn"": " & exError.Message, exError)

		End Try

		End Using
	End Function

#End Region

#Region " DataRow "

	''' <summary>
	''' Runs on the caller's connection. Fill leaves an open connection open, and this method never
	''' closes it, so the caller keeps ownership. It returns the first row of the whole table, or
	''' Nothing when the table is empty.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDbOperatorLoggedIn.clsDrOperatorLoggedIn
		Using tiTrace As New TraceObject

		Try
			'Pre: scConnection is a valid SqlConnection. Must not be Nothing. Must be open.
			'Post: returns the first DataRow in the dataset if there are any.
			'		returns Nothing if there are no records.

			Dim sSQL As String

			' Presetting Nothing makes an empty result return Nothing rather than leaving the
			' result unassigned.
			GetDataRow = Nothing

			sSQL = "SELECT [OperatorCode], [Register], [LastSeenUTC] FROM [OperatorLoggedIn]"

			Using scmCommand As New SqlCommand(sSQL, scConnection)
				scmCommand.CommandTimeout = 60 '60 seconds

				Using sdaAdapter As New SqlDataAdapter(scmCommand)
					' The rows are filled into a scratch typed table, and only its first row is
					' handed back.
					Using dtTableAdapted As New clsDbOperatorLoggedIn.clsDtOperatorLoggedIn()

						sdaAdapter.Fill(dtTableAdapted)

						' The query has no ORDER BY, so when several rows exist the server decides
						' which one comes first.
						If dtTableAdapted.Rows.Count > 0 Then
							' DirectCast performs no conversion, so the row must already be of the
							' typed row class.
							GetDataRow = DirectCast(dtTableAdapted.Rows(0), clsDbOperatorLoggedIn.clsDrOperatorLoggedIn)
						End If
					End Using
				End Using
			End Using

		Catch exError As System.Threading.ThreadAbortException
			tiTrace.Exception(exError)
			Throw
		Catch exError As Exception
			tiTrace.Exception(exError)
			Throw New System.ApplicationException("clsDbOperatorLoggedIn.GetDataRow: Error retrieving data from table ""OperatorLoggedIn"": " & exError.Message, exError)

		End Try

		End Using
	End Function

	''' <summary>
	''' Filters with equality on every parameter over the caller's connection and returns only the
	''' first matching row, or Nothing when none match.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbOperatorLoggedIn.clsDrOperatorLoggedIn
		Using tiTrace As New TraceObject

		Try
			'Pre: scConnection is a valid SqlConnection. Must not be Nothing. Must be open.
			'		aspParams contains an array of parameters to be used as a WHERE clause. Must not be Nothing.
			'Post: returns the first DataRow in the dataset if there are any.
			'		returns Nothing if there are no records.

			Dim sSQL As String
			Dim lspParams As SqlParameter
			Dim aCriteria As New List(Of String)

			GetDataRow = Nothing

			sSQL = "SELECT [OperatorCode], [Register], [LastSeenUTC] FROM [OperatorLoggedIn]"

			' Parameter names are checked and mapped exactly as in GetRecord, so a name without
			' '@' fails before the command is built.
			For Each lspParams In aspParams
				If lspParams.ParameterName.StartsWith("@") = False Then
					Throw New ApplicationException( _
						"Parameter name missing leading '@'. Parameter: " & _
						lspParams.ParameterName)
				Else
					aCriteria.Add("[" & lspParams.ParameterName.Trim(New Char() {"@"c}) & "] = " & lspParams.ParameterName)
				End If
			Next

			' An empty ParamArray leaves no filter, which makes this overload behave like
			' GetDataRow(scConnection).
			If aCriteria.Count > 0 Then sSQL &= " WHERE " & Join(aCriteria.ToArray(), " AND ")

			Using scmCommand As New SqlCommand(sSQL, scConnection)
				scmCommand.CommandTimeout = 60 '60 seconds

				scmCommand.Parameters.AddRange(aspParams)
				Using sdaAdapter As New SqlDataAdapter(scmCommand)
					Using dtTableAdapted As New clsDbOperatorLoggedIn.clsDtOperatorLoggedIn()

						sdaAdapter.Fill(dtTableAdapted)

						' A parameter set that matches several rows still yields only one, with no
						' ORDER BY to decide which.
						If dtTableAdapted.Rows.Count > 0 Then
							GetDataRow = DirectCast(dtTableAdapted.Rows(0), clsDbOperatorLoggedIn.clsDrOperatorLoggedIn)
						End If
					End Using
				End Using
			End Using

		Catch exError As System.Threading.ThreadAbortException
			tiTrace.Exception(exError)
			Throw
		Catch exError As Exception
			tiTrace.Exception(exError)
			Throw New System.ApplicationException("clsDbOperatorLoggedIn.GetDataRow: Error retrieving data from table ""OperatorLoggedIn"": " & exError.Message, exError)

		End Try

		End Using
	End Function

	Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbOperatorLoggedIn.clsDrOperatorLoggedIn
		Using tiTrace As New TraceObject

		Try
			'Pre: scConnection is a valid SqlConnection. Must not be Nothing. Must be open.
			'		aspParams contains an array of parameters to be used as a WHERE clause. Must not be Nothing.
			'Post: returns the first DataRow in the dataset if there are any.
			'		returns Nothing if there are no records.

			Dim sSQL As String
			Dim lspParams As SqlParameter
			Dim aCriteria As New List(Of String)

			GetDataRowLike = Nothing

			sSQL = "SELECT [OperatorCode], [Register], [LastSeenUTC] FROM [OperatorLoggedIn]"

			For Each lspParams In aspParams
				If lspParams.ParameterName.StartsWith("@") = False Then
					Throw New ApplicationException( _
						"Parameter name missing leading '@'. Parameter: " & _
						lspParams.ParameterName)
				Else
					' Only a String value switches to LIKE; numbers and dates still require exact
					' equality.
					If TypeOf lspParams.Value Is String Then
						aCriteria.Add("[" & lspParams.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & lspParams.ParameterName)
					Else
						aCriteria.Add("[" & lspParams.ParameterName.Trim(New Char() {"@"c}) & "] = " & lspParams.ParameterName)
					End If
				End If
			Next

			If aCriteria.Count > 0 Then sSQL &= " WHERE " & Join(aCriteria.ToArray(), " AND ")

			Using scmCommand As New SqlCommand(sSQL, scConnection)
				scmCommand.CommandTimeout = 60 '60 seconds

				' Parameters are attached after the text is built, and their names double as both
				' the column source and the placeholder.
				scmCommand.Parameters.AddRange(aspParams)
				Using sdaAdapter As New SqlDataAdapter(scmCommand)
					Using dtTableAdapted As New clsDbOperatorLoggedIn.clsDtOperatorLoggedIn()

						sdaAdapter.Fill(dtTableAdapted)

						If dtTableAdapted.Rows.Count > 0 Then
							GetDataRowLike = DirectCast(dtTableAdapted.Rows(0), clsDbOperatorLoggedIn.clsDrOperatorLoggedIn)
						End If
					End Using
				End Using
			End Using

		Catch exError As System.Threading.ThreadAbortException
			tiTrace.Exception(exError)
			Throw
		Catch exError As Exception
			tiTrace.Exception(exError)
			Throw New System.ApplicationException("clsDbOperatorLoggedIn.GetDataRow: Error retrieving data from table ""OperatorLoggedIn"": " & exError.Message, exError)

		End Try

		End Using
	End Function

#End Region

#Region " DataTable "

	''' <summary>
	''' Fills and returns a new typed table holding every row, using the caller's connection without
	''' opening or closing it.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDbOperatorLoggedIn.clsDtOperatorLoggedIn
		Using tiTrace As New TraceObject

		Try
			'Pre: scConnection is a valid SqlConnection. Must not be Nothing. Must be open.
			'Post: returns a datatable containing all records in the table

			Dim sSQL As String

			sSQL = "SELECT [OperatorCode], [Register], [LastSeenUTC] FROM [OperatorLoggedIn]"

			Using scmCommand As New SqlCommand(sSQL, scConnection)
				scmCommand.CommandTimeout = 60 '60 seconds

				Using sdaAdapter As New SqlDataAdapter(scmCommand)
					GetDataTable = New clsDbOperatorLoggedIn.clsDtOperatorLoggedIn()

					' Fill adds one row per record returned; an empty table comes back as an empty
					' clsDtOperatorLoggedIn, not as Nothing.
					sdaAdapter.Fill(GetDataTable)
				End Using
			End Using

		Catch exError As System.Threading.ThreadAbortException
			tiTrace.Exception(exError)
			Throw
		Catch exError As Exception
			tiTrace.Exception(exError)
			Throw New System.ApplicationException("clsDbOperatorLoggedIn.GetDataTable: Error retrieving data from table ""OperatorLoggedIn"": " & exError.Message, exError)

		End Try

		End Using
	End Function

	''' <summary>
	''' The ORDER BY is always present. For example, strOrderBy "[Register], [OperatorCode]" gives
	''' "... ORDER BY [Register], [OperatorCode]", while Nothing or "" gives "ORDER BY (SELECT
	''' NULL)" with no defined order.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDbOperatorLoggedIn.clsDtOperatorLoggedIn
		Using tiTrace As New TraceObject

		Try
			'Pre: scConnection is a valid SqlConnection. Must not be Nothing. Must be open.
			'Post: returns a sorted datatable containing all records in the table

			Dim sSQL As String

			' strOrderBy is concatenated directly into the SQL text rather than bound as a
			' parameter, so it must be a valid ORDER BY expression list.
			sSQL = "SELECT [OperatorCode], [Register], [LastSeenUTC] FROM [OperatorLoggedIn] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

			Using scmCommand As New SqlCommand(sSQL, scConnection)
				scmCommand.CommandTimeout = 60 '60 seconds

				Using sdaAdapter As New SqlDataAdapter(scmCommand)
					GetDataTableSort = New clsDbOperatorLoggedIn.clsDtOperatorLoggedIn()

					sdaAdapter.Fill(GetDataTableSort)
				End Using
			End Using

		Catch exError As System.Threading.ThreadAbortException
			tiTrace.Exception(exError)
			Throw
		Catch exError As Exception
			tiTrace.Exception(exError)
			Throw New System.ApplicationException("clsDbOperatorLoggedIn.GetDataTable: Error retrieving data from table ""OperatorLoggedIn"": " & exError.Message, exError)

		End Try

		End Using
	End Function

	''' <summary>
	''' Returns every row that matches all parameters by equality, in a new typed table filled over
	''' the caller's connection.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbOperatorLoggedIn.clsDtOperatorLoggedIn
		Using tiTrace As New TraceObject

		Try
			'Pre: scConnection is a valid SqlConnection. Must not be Nothing. Must be open.
			'		aspParams contains an array of parameters to be used as a WHERE clause. Must not be Nothing.
			'Post: returns a datatable containing the matching records in the table

			Dim sSQL As String
			Dim lspParams As SqlParameter
			Dim aCriteria As New List(Of String)

			sSQL = "SELECT [OperatorCode], [Register], [LastSeenUTC] FROM [OperatorLoggedIn]"

			For Each lspParams In aspParams
				If lspParams.ParameterName.StartsWith("@") = False Then
					Throw New ApplicationException( _
						"Parameter name missing leading '@'. Parameter: " & _
						lspParams.ParameterName)
				Else
					aCriteria.Add("[" & lspParams.ParameterName.Trim(New Char() {"@"c}) & "] = " & lspParams.ParameterName)
				End If
			Next

			' The parameters are joined with AND, so adding a parameter can only narrow the
			' result.
			If aCriteria.Count > 0 Then sSQL &= " WHERE " & Join(aCriteria.ToArray(), " AND ")

			Using scmCommand As New SqlCommand(sSQL, scConnection)
				scmCommand.CommandTimeout = 60 '60 seconds

				scmCommand.Parameters.AddRange(aspParams)
				Using sdaAdapter As New SqlDataAdapter(scmCommand)
					GetDataTable = New clsDbOperatorLoggedIn.clsDtOperatorLoggedIn()

					sdaAdapter.Fill(GetDataTable)
				End Using
			End Using

		Catch exError As System.Threading.ThreadAbortException
			tiTrace.Exception(exError)
			Throw
		Catch exError As Exception
			tiTrace.Exception(exError)
			Throw New System.ApplicationException("clsDbOperatorLoggedIn.GetDataTable: Error retrieving data from table ""OperatorLoggedIn"": " & exError.Message, exError)

		End Try

		End Using
	End Function

	''' <summary>
	''' Combines the equality filter of GetDataTable with the ordering rule of GetDataTableSort,
	''' putting WHERE first and ORDER BY last.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbOperatorLoggedIn.clsDtOperatorLoggedIn
		Using tiTrace As New TraceObject

		Try
			'Pre: scConnection is a valid SqlConnection. Must not be Nothing. Must be open.
			'		aspParams contains an array of parameters to be used as a WHERE clause. Must not be Nothing.
			'Post: returns a sorted datatable containing the matching records in the table

			Dim sSQL As String
			Dim lspParams As SqlParameter
			Dim aCriteria As New List(Of String)

			sSQL = "SELECT [OperatorCode], [Register], [LastSeenUTC] FROM [OperatorLoggedIn]"

			For Each lspParams In aspParams
				If lspParams.ParameterName.StartsWith("@") = False Then
					Throw New ApplicationException( _
						"Parameter name missing leading '@'. Parameter: " & _
						lspParams.ParameterName)
				Else
					aCriteria.Add("[" & lspParams.ParameterName.Trim(New Char() {"@"c}) & "] = " & lspParams.ParameterName)
				End If
			Next

			' For example, "@Register" plus strOrderBy "[LastSeenUTC] DESC" gives "... WHERE
			' [Register] = @Register ORDER BY [LastSeenUTC] DESC".
			If aCriteria.Count > 0 Then sSQL &= " WHERE " & Join(aCriteria.ToArray(), " AND ")

			sSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

			Using scmCommand As New SqlCommand(sSQL, scConnection)
				scmCommand.CommandTimeout = 60 '60 seconds

				' The binding must happen before Fill, because Fill runs the command text as it
				' stands.
				scmCommand.Parameters.AddRange(aspParams)
				Using sdaAdapter As New SqlDataAdapter(scmCommand)
					GetDataTableSort = New clsDbOperatorLoggedIn.clsDtOperatorLoggedIn()

					sdaAdapter.Fill(GetDataTableSort)
				End Using
			End Using

		Catch exError As System.Threading.ThreadAbortException
			tiTrace.Exception(exError)
			Throw
		Catch exError As Exception
			tiTrace.Exception(exError)
			Throw New System.ApplicationException("clsDbOperatorLoggedIn.GetDataTable: Error retrieving data from table ""OperatorLoggedIn"": " & exError.Message, exError)

		End Try

		End Using
	End Function

	''' <summary>
	''' The table-returning counterpart of GetDataRowLike: string values match by LIKE, other values
	''' by equality, and every matching row is returned.
	''' </summary>
	Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbOperatorLoggedIn.clsDtOperatorLoggedIn
		Using tiTrace As New TraceObject

		Try
			' Pre: scConnection is a valid SqlConnection. Must not be Nothing. Must be open.
			' aspParams contains an array of parameters to be used as a WHERE clause. Must not be Nothing.
			' Post: returns a datatable containing the matching records in the table

			Dim sSQL As String
			Dim lspParams As SqlParameter
			Dim aCriteria As New List(Of String)

			sSQL = "SELECT [OperatorCode], [Register], [LastSeenUTC] FROM [OperatorLoggedIn]"

			For Each lspParams In aspParams
				If lspParams.ParameterName.StartsWith("@") = False Then
					Throw New ApplicationException( _
						"Parameter name missing leading '@'. Parameter: " & _
						lspParams.ParameterName)
				Else
					' Both the column name and the placeholder come from the same parameter name,
					' so a name that matches no column fails when the command runs and is
					' rewrapped by the Catch below.
					If TypeOf lspParams.Value Is String Then
						aCriteria.Add("[" & lspParams.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & lspParams.ParameterName)
					Else
						aCriteria.Add("[" & lspParams.ParameterName.Trim(New Char() {"@"c}) & "] = " & lspParams.ParameterName)
					End If
				End If
			Next

			If aCriteria.Count > 0 Then sSQL &= " WHERE " & Join(aCriteria.ToArray(), " AND ")

			Using scmCommand As New SqlCommand(sSQL, scConnection)
				scmCommand.CommandTimeout = 60 '60 seconds

				' Parameters that failed the '@' check never get here, because the loop above has
				' already thrown.
				scmCommand.Parameters.AddRange(aspParams)
				Using sdaAdapter As New SqlDataAdapter(scmCommand)
					GetDataTableLike = New clsDbOperatorLoggedIn.clsDtOperatorLoggedIn()

					' The returned table belongs to the caller; the adapter and command are
					' disposed at End Using, but the connection stays open.
					sdaAdapter.Fill(GetDataTableLike)
				End Using
			End Using

		Catch exError As System.Threading.ThreadAbortException
			tiTrace.Exception(exError)
			Throw
		Catch exError As Exception
			tiTrace.Exception(exError)
			Throw New System.ApplicationException("clsDbOperatorLoggedIn.GetDataTable: Error retrieving data from table ""OperatorLoggedIn"": " & exError.Message, exError)

		End Try

		End Using
	End Function

#End Region

#End Region

End Class

' Reads rows of the PosReceipts table (ReceiptName, ReceiptSortOrder, ReceiptXslt) into a
' clsDsPosReceipts dataset, a clsDtPosReceipts table or a single clsDrPosReceipts row. The
' dataset-returning methods open and close their own connection from g_strConnectionString, while
' the row and table methods run on a connection the caller passes in and never open or close it
' themselves. Filters come either from a fixed ReceiptName parameter or from SqlParameter arrays
' whose names, minus the leading '@', become column names; the Like variants switch string values
' to LIKE. Optional ORDER BY text is checked against g_strOrderByListPattern before it is
' appended. Failures are logged on a TraceObject and rethrown as ApplicationException, except
' ThreadAbortException, which is rethrown unchanged.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosReceipts

#Region "Methods"

#Region "Public Methods"
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosReceipts
		' The trace object spans the whole call so that both catch blocks can record the exception
		' before it leaves the method.
		Using powerTraceObject As New TraceObject
			Try
				Dim asWhere As New List(Of String)

				Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] " & _
				"FROM [PosReceipts]"

				For Each spParam As SqlParameter In aspParams
					' Each parameter name serves both as the placeholder and, once stripped, as
					' the column name. Without the '@' the placeholder in the SQL text would not
					' match the parameter, so the name is rejected before any SQL is sent.
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' Trim removes '@' from both ends, so "@ReceiptName" becomes "[ReceiptName] =
					' @ReceiptName". The column name is written into the SQL text, so it must be a
					' real PosReceipts column. Otherwise the server error comes back wrapped in
					' ApplicationException.
					asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next

				' With no parameters the list stays empty and the SELECT keeps no WHERE clause.
				If asWhere.Count > 0 Then
					strSql &= " WHERE " & Join(asWhere.ToArray, " AND ")
				End If

				' ORDER BY cannot be passed as a parameter and is concatenated as literal SQL. It
				' must therefore match g_strOrderByListPattern first. Nothing skips both the check
				' and the clause.
				If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid ORDER BY clause.")
				' A string that is empty or only whitespace adds no ORDER BY, provided it passed
				' the pattern check above.
				If strOrderBy IsNot Nothing AndAlso strOrderBy.Trim().Length > 0 Then strSql &= " ORDER BY " & strOrderBy

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSql, scConnection)
						' Allows the query up to 60 seconds instead of the SqlCommand default of
						' 30.
						scCommand.CommandTimeout = 60
						' The caller's own SqlParameter objects are attached, which is why their
						' names had to match the placeholders built in the loop.
						scCommand.Parameters.AddRange(aspParams)

						Using daDataAdapter As New SqlDataAdapter(scCommand)
							GetDataSetSort = New clsDsPosReceipts
							' Fills the table named "PosReceipts" inside the typed dataset. When
							' nothing matches, the dataset comes back with an empty table rather
							' than Nothing.
							daDataAdapter.Fill(GetDataSetSort, "PosReceipts")
						End Using
					End Using

					' The explicit close happens only on success. On an exception the Using block
					' still disposes the connection.
					scConnection.Close()
				End Using
			Catch exError As Threading.ThreadAbortException
				powerTraceObject.Exception(exError)
				Throw
			Catch exError As Exception
				powerTraceObject.Exception(exError)
				' Every other failure, including the validation exceptions thrown above, is
				' wrapped with the original kept as InnerException.
				Throw New ApplicationException("clsDbPosReceipts.GetDataSet: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
			End Try
		End Using
	End Function

	Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosReceipts
		Using powerTraceObject As New TraceObject
			Try
				Dim asWhere As New List(Of String)

				Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] " & _
				"FROM [PosReceipts]"

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' Only values whose runtime type is String use LIKE. Numbers, Nothing and
					' DBNull fall through to the equality branch.
					If TypeOf spParam.Value Is String Then
						asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next

				If asWhere.Count > 0 Then
					strSql &= " WHERE " & Join(asWhere.ToArray, " AND ")
				End If

				' Opens its own connection, so the caller needs no connection for this query.
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)

						Using daDataAdapter As New SqlDataAdapter(scCommand)
							GetDataSetLike = New clsDsPosReceipts
							daDataAdapter.Fill(GetDataSetLike, "PosReceipts")
						End Using
					End Using

					scConnection.Close()
				End Using
			Catch exError As Threading.ThreadAbortException
				powerTraceObject.Exception(exError)
				Throw
			Catch exError As Exception
				powerTraceObject.Exception(exError)
				Throw New ApplicationException("clsDbPosReceipts.GetDataSet: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
			End Try
		End Using
	End Function

	''' <summary>
	''' Combines the LIKE/equality filter with the validated ORDER BY, so a string pattern can be
	''' matched and the result sorted by, for example, ReceiptSortOrder.
	''' </summary>
	Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosReceipts
		Using powerTraceObject As New TraceObject
			Try
				Dim asWhere As New List(Of String)

				Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] " & _
				"FROM [PosReceipts]"

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					If TypeOf spParam.Value Is String Then
						asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next

				If asWhere.Count > 0 Then
					strSql &= " WHERE " & Join(asWhere.ToArray, " AND ")
				End If

				' The ORDER BY check runs after the WHERE text is built but before any connection
				' is opened, so an invalid ordering fails without touching the database.
				If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid ORDER BY clause.")
				If strOrderBy IsNot Nothing AndAlso strOrderBy.Trim().Length > 0 Then strSql &= " ORDER BY " & strOrderBy

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)

						Using daDataAdapter As New SqlDataAdapter(scCommand)
							GetDataSetLikeSort = New clsDsPosReceipts
							daDataAdapter.Fill(GetDataSetLikeSort, "PosReceipts")
						End Using
					End Using

					scConnection.Close()
				End Using
			Catch exError As Threading.ThreadAbortException
				powerTraceObject.Exception(exError)
				Throw
			Catch exError As Exception
				powerTraceObject.Exception(exError)
				Throw New ApplicationException("clsDbPosReceipts.GetDataSet: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
			End Try
		End Using
	End Function

	''' <summary>
	''' Looks up receipts by exact ReceiptName through a fixed WHERE clause. An unmatched name
	''' returns a dataset whose PosReceipts table has no rows.
	''' </summary>
	Friend Shared Function GetDataSet(ByVal strReceiptName As String) As clsDsPosReceipts
		Using powerTraceObject As New TraceObject
			Try
				Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] " & _
				"FROM [PosReceipts] " & _
				"WHERE [ReceiptName] = @ReceiptName"

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 60
						' AddWithValue infers the SQL type from the .NET String. A Nothing name
						' leaves the parameter without a value, which SQL Server reports as not
						' supplied and which surfaces here as ApplicationException.
						scCommand.Parameters.AddWithValue("@ReceiptName", strReceiptName)

						Using daDataAdapter As New SqlDataAdapter(scCommand)
							GetDataSet = New clsDsPosReceipts
							daDataAdapter.Fill(GetDataSet, "PosReceipts")
						End Using
					End Using

					scConnection.Close()
				End Using
			Catch exError As Threading.ThreadAbortException
				powerTraceObject.Exception(exError)
				Throw
			Catch exError As Exception
				powerTraceObject.Exception(exError)
				Throw New ApplicationException("clsDbPosReceipts.GetDataSet: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
			End Try
		End Using
	End Function

	''' <summary>
	''' Same exact-name lookup as GetDataSet but sorted. The first argument is the ordering and the
	''' second is the name.
	''' </summary>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal strReceiptName As String) As clsDsPosReceipts
		Using powerTraceObject As New TraceObject
			Try
				' The ordering is validated before the SQL string even exists, for the same reason
				' as in the parameter-array version: it is concatenated, not parameterized.
				If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid ORDER BY clause.")
				Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] " & _
				"FROM [PosReceipts] " & _
				"WHERE [ReceiptName] = @ReceiptName"
				If strOrderBy IsNot Nothing AndAlso strOrderBy.Trim().Length > 0 Then strSql &= " ORDER BY " & strOrderBy

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddWithValue("@ReceiptName", strReceiptName)

						Using daDataAdapter As New SqlDataAdapter(scCommand)
							GetDataSetSort = New clsDsPosReceipts
							daDataAdapter.Fill(GetDataSetSort, "PosReceipts")
						End Using
					End Using

					scConnection.Close()
				End Using
			Catch exError As Threading.ThreadAbortException
				powerTraceObject.Exception(exError)
				Throw
			Catch exError As Exception
				powerTraceObject.Exception(exError)
				Throw New ApplicationException("clsDbPosReceipts.GetDataSet: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
			End Try
		End Using
	End Function


	''' <summary>
	''' Runs the same exact-name query as GetDataSet and also returns a whole dataset. The caller
	''' reads the row from its PosReceipts table.
	''' </summary>
	Friend Shared Function GetRecord(ByVal strReceiptName As String) As clsDsPosReceipts
		Using powerTraceObject As New TraceObject
			Try
				Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] " & _
				"FROM [PosReceipts] " & _
				"WHERE [ReceiptName] = @ReceiptName"

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddWithValue("@ReceiptName", strReceiptName)

						Using daDataAdapter As New SqlDataAdapter(scCommand)
							GetRecord = New clsDsPosReceipts
							daDataAdapter.Fill(GetRecord, "PosReceipts")
						End Using
					End Using

					scConnection.Close()
				End Using
			Catch exError As Threading.ThreadAbortException
				powerTraceObject.Exception(exError)
				Throw
			Catch exError As Exception
				powerTraceObject.Exception(exError)
				Throw New ApplicationException("clsDbPosReceipts.GetRecord: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
			End Try
		End Using
	End Function

	''' <summary>
	''' Returns a dataset filtered by equality on each supplied parameter. The WHERE text is built
	''' the same way as in GetDataSetSort, but no ordering is applied.
	''' </summary>
	Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosReceipts
		Using powerTraceObject As New TraceObject
			Try
				Dim asWhere As New List(Of String)

				Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] " & _
				"FROM [PosReceipts]"

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next

				If asWhere.Count > 0 Then
					strSql &= " WHERE " & Join(asWhere.ToArray, " AND ")
				End If

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)

						Using daDataAdapter As New SqlDataAdapter(scCommand)
							GetRecord = New clsDsPosReceipts
							daDataAdapter.Fill(GetRecord, "PosReceipts")
						End Using
					End Using

					scConnection.Close()
				End Using
			Catch exError As Threading.ThreadAbortException
				powerTraceObject.Exception(exError)
				Throw
			Catch exError As Exception
				powerTraceObject.Exception(exError)
				Throw New ApplicationException("clsDbPosReceipts.GetRecord: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
			End Try
		End Using
	End Function

	''' <summary>
	''' Returns a dataset filtered with LIKE for string parameters and equality for the rest,
	''' unsorted. Only the error text differs from GetDataSetLike.
	''' </summary>
	Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosReceipts
		Using powerTraceObject As New TraceObject
			Try
				Dim asWhere As New List(Of String)

				Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] " & _
				"FROM [PosReceipts]"

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					If TypeOf spParam.Value Is String Then
						asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next

				If asWhere.Count > 0 Then
					strSql &= " WHERE " & Join(asWhere.ToArray, " AND ")
				End If

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)

						Using daDataAdapter As New SqlDataAdapter(scCommand)
							GetRecordLike = New clsDsPosReceipts
							daDataAdapter.Fill(GetRecordLike, "PosReceipts")
						End Using
					End Using

					scConnection.Close()
				End Using
			Catch exError As Threading.ThreadAbortException
				powerTraceObject.Exception(exError)
				Throw
			Catch exError As Exception
				powerTraceObject.Exception(exError)
				Throw New ApplicationException("clsDbPosReceipts.GetRecord: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
			End Try
		End Using
	End Function

	''' <summary>
	''' Reads the whole table on the caller's connection and returns only the first row the server
	''' hands back. With no ORDER BY, which row that is depends on the server.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDrPosReceipts
		Using powerTraceObject As New TraceObject
			' Preset to Nothing so that an empty table returns Nothing instead of failing.
			GetDataRow = Nothing
			Try
				Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] " & _
				"FROM [PosReceipts]"

				' The command borrows the caller's connection and never closes it.
				' SqlDataAdapter.Fill opens a closed connection for the duration of the fill and
				' leaves an open one open.
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60

					Using daDataAdapter As New SqlDataAdapter(scCommand)
						' The typed table is filled directly, without a table name, since there is
						' no dataset here.
						Using dtDataTable As New clsDtPosReceipts
							daDataAdapter.Fill(dtDataTable)
							' Only Rows(0) is returned. Any further matching rows are discarded.
							If dtDataTable.Rows.Count > 0 Then GetDataRow = dtDataTable.Rows(0)
						End Using
					End Using
				End Using
			Catch exError As Threading.ThreadAbortException
				powerTraceObject.Exception(exError)
				Throw
			Catch exError As Exception
				powerTraceObject.Exception(exError)
				Throw New ApplicationException("clsDbPosReceipts.GetDataRow: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
			End Try
		End Using
	End Function

	''' <summary>
	''' Equality filter from the parameter array on the caller's connection, returning the first
	''' matching row or Nothing when no row matches.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosReceipts
		Using powerTraceObject As New TraceObject
			GetDataRow = Nothing
			Try
				Dim asWhere As New List(Of String)

				Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] " & _
				"FROM [PosReceipts]"

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next

				If asWhere.Count > 0 Then
					strSql &= " WHERE " & Join(asWhere.ToArray, " AND ")
				End If

				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					' The parameters attached here must be the same objects whose names were
					' turned into column conditions above.
					scCommand.Parameters.AddRange(aspParams)

					Using daDataAdapter As New SqlDataAdapter(scCommand)
						Using dtDataTable As New clsDtPosReceipts
							daDataAdapter.Fill(dtDataTable)
							If dtDataTable.Rows.Count > 0 Then GetDataRow = dtDataTable.Rows(0)
						End Using
					End Using
				End Using
			Catch exError As Threading.ThreadAbortException
				powerTraceObject.Exception(exError)
				Throw
			Catch exError As Exception
				powerTraceObject.Exception(exError)
				Throw New ApplicationException("clsDbPosReceipts.GetDataRow: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
			End Try
		End Using
	End Function

	''' <summary>
	''' Same first-row lookup on the caller's connection, but string values use LIKE. A broad
	''' pattern can match many rows, of which only the first is kept.
	''' </summary>
	Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosReceipts
		Using powerTraceObject As New TraceObject
			GetDataRowLike = Nothing
			Try
				Dim asWhere As New List(Of String)

				Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] " & _
				"FROM [PosReceipts]"

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' Chooses between LIKE and equality by the runtime type of Value, exactly as
					' in the dataset-returning Like methods.
					If TypeOf spParam.Value Is String Then
						asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next

				If asWhere.Count > 0 Then
					strSql &= " WHERE " & Join(asWhere.ToArray, " AND ")
				End If

				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)

					Using daDataAdapter As New SqlDataAdapter(scCommand)
						Using dtDataTable As New clsDtPosReceipts
							daDataAdapter.Fill(dtDataTable)
							If dtDataTable.Rows.Count > 0 Then GetDataRowLike = dtDataTable.Rows(0)
						End Using
					End Using
				End Using
			Catch exError As Threading.ThreadAbortException
				powerTraceObject.Exception(exError)
				Throw
			Catch exError As Exception
				powerTraceObject.Exception(exError)
				Throw New ApplicationException("clsDbPosReceipts.GetDataRow: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
			End Try
		End Using
	End Function

	''' <summary>
	''' Exact-name lookup on the caller's connection, returning the matching row or Nothing.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal strReceiptName As String) As clsDrPosReceipts
		Using powerTraceObject As New TraceObject
			GetDataRow = Nothing
			Try
				Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] " & _
				"FROM [PosReceipts] " & _
				"WHERE [ReceiptName] = @ReceiptName"

				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@ReceiptName", strReceiptName)

					Using daDataAdapter As New SqlDataAdapter(scCommand)
						Using dtDataTable As New clsDtPosReceipts
							daDataAdapter.Fill(dtDataTable)
							If dtDataTable.Rows.Count > 0 Then GetDataRow = dtDataTable.Rows(0)
						End Using
					End Using
				End Using
			Catch exError As Threading.ThreadAbortException
				powerTraceObject.Exception(exError)
				Throw
			Catch exError As Exception
				powerTraceObject.Exception(exError)
				Throw New ApplicationException("clsDbPosReceipts.GetDataRow: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
			End Try
		End Using
	End Function


	''' <summary>
	''' Returns every PosReceipts row as a typed table, read through the caller's connection. An
	''' empty table yields a table with zero rows, not Nothing.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDtPosReceipts
		Using powerTraceObject As New TraceObject
			Try
				Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] " & _
				"FROM [PosReceipts]"

				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60

					Using daDataAdapter As New SqlDataAdapter(scCommand)
						GetDataTable = New clsDtPosReceipts
						daDataAdapter.Fill(GetDataTable)
					End Using
				End Using
			Catch exError As Threading.ThreadAbortException
				powerTraceObject.Exception(exError)
				Throw
			Catch exError As Exception
				powerTraceObject.Exception(exError)
				Throw New ApplicationException("clsDbPosReceipts.GetDataTable: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
			End Try
		End Using
	End Function

	''' <summary>
	''' Returns every row, optionally ordered, through the caller's connection. The ordering comes
	''' first in the argument list and the connection second.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDtPosReceipts
		Using powerTraceObject As New TraceObject
			Try
				' Rejects ordering text that does not match g_strOrderByListPattern before it is
				' concatenated into the SQL.
				If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid ORDER BY clause.")
				Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] " & _
				"FROM [PosReceipts]"
				If strOrderBy IsNot Nothing AndAlso strOrderBy.Trim().Length > 0 Then strSql &= " ORDER BY " & strOrderBy

				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60

					Using daDataAdapter As New SqlDataAdapter(scCommand)
						' The table is created just before Fill. If Fill fails, the exception is
						' wrapped in ApplicationException and the partly filled table is not
						' returned.
						GetDataTableSort = New clsDtPosReceipts
						daDataAdapter.Fill(GetDataTableSort)
					End Using
				End Using
			Catch exError As Threading.ThreadAbortException
				powerTraceObject.Exception(exError)
				Throw
			Catch exError As Exception
				powerTraceObject.Exception(exError)
				Throw New ApplicationException("clsDbPosReceipts.GetDataTable: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
			End Try
		End Using
	End Function

#End Region

#End Region

End Class

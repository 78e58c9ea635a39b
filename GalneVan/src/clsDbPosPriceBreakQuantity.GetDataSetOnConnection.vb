' Reads rows of the PosPriceBreakQuantity table over a caller-supplied SqlConnection and returns
' them either as a filled typed dataset or as a single typed row. Each method builds a SELECT over
' the same five columns. It may add a WHERE clause built from SqlParameter names, using equality
' or LIKE for string values, and an ORDER BY that CheckOrderBy5 has checked, then runs the query
' through a SqlDataAdapter with a 60-second timeout. The only shared state is the read-only regex
' rxOrderByItem. Every method reports failures to a TraceObject, rethrows thread aborts as they
' are, and wraps any other exception in an ApplicationException that keeps the original as
' InnerException.
Option Strict On
Option Explicit On

Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosPriceBreakQuantity
#Region "Select"
#Region "GetDataSet"
	''' <summary>
	''' Returns every row of the table in a new typed dataset, with no filter and in whatever order
	''' the server yields.
	''' </summary>
	Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDsPosPriceBreakQuantity
		' The tracer lives for the whole call, and Using disposes it even when an exception
		' escapes.
		Using objTracer As New TraceObject()
			' Left unassigned here because every Catch branch throws, so the Return below is only
			' reached after Fill has run.
			Dim dsPosPriceBreakQuantity As clsDsPosPriceBreakQuantity

			Try
				Dim strSQL As String = _
					"SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"

				' No transaction is given, so the connection must not have a pending local
				' transaction; SqlCommand refuses to execute on such a connection unless the
				' command carries that transaction.
				Using scCommand As New SqlCommand(strSQL, scConnection)
					' The timeout is in seconds; a longer-running query raises a SqlException,
					' which the general Catch wraps.
					scCommand.CommandTimeout = 60

					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						dsPosPriceBreakQuantity = New clsDsPosPriceBreakQuantity
						' Fill opens a closed connection and closes it again afterward, but leaves
						' an already-open connection open; the rows land in the dataset table
						' named PosPriceBreakQuantity.
						sdaDataAdapter.Fill(dsPosPriceBreakQuantity, _
							"PosPriceBreakQuantity")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				' ThreadAbortException is rethrown unchanged rather than wrapped, so callers still
				' see it as an abort; the runtime would re-raise it at the end of the Catch block
				' anyway.
				objTracer.Exception(ex)
				Throw
			Catch ex As Exception
				objTracer.Exception(ex)
				' The new message is prefixed with a method name and the table name, and the
				' original exception is kept as InnerException.
				Throw New ApplicationException( _
					"clsDbPosPriceBreakQuantity.GetDataSet: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
			End Try

			Return dsPosPriceBreakQuantity
		End Using
	End Function

	''' <summary>
	''' Same as GetDataSet, with rows ordered by a caller-supplied column list that CheckOrderBy5
	''' validates.
	''' </summary>
	Friend Shared Function GetDataSetSort( _
			ByVal strOrderBy As String, _
			ByVal scConnection As SqlConnection) As clsDsPosPriceBreakQuantity
		Using objTracer As New TraceObject()
			Dim dsPosPriceBreakQuantity As clsDsPosPriceBreakQuantity

			Try
				' The ORDER BY text goes into the SQL exactly as given once CheckOrderBy5 accepts
				' it. A rejected expression throws ArgumentException inside the Try, so the caller
				' receives it wrapped in an ApplicationException.
				Dim strSQL As String = _
					"SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] " & _
						"FROM [PosPriceBreakQuantity] " & _
						"ORDER BY " & CheckOrderBy5(strOrderBy)

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60

					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						dsPosPriceBreakQuantity = New clsDsPosPriceBreakQuantity
						sdaDataAdapter.Fill(dsPosPriceBreakQuantity, _
							"PosPriceBreakQuantity")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTracer.Exception(ex)
				Throw
			Catch ex As Exception
				objTracer.Exception(ex)
				Throw New ApplicationException( _
					"clsDbPosPriceBreakQuantity.GetDataSet: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
			End Try

			Return dsPosPriceBreakQuantity
		End Using
	End Function

	''' <summary>
	''' Filters with one equality test per parameter, all joined by AND; with no parameters it
	''' returns every row, like the unfiltered GetDataSet.
	''' </summary>
	Friend Shared Function GetDataSet( _
			ByVal scConnection As SqlConnection, _
			ParamArray ByVal aspParams() As SqlParameter) As clsDsPosPriceBreakQuantity
		Using objTracer As New TraceObject()
			Dim dsPosPriceBreakQuantity As clsDsPosPriceBreakQuantity

			Try
				Dim lstParameters As New System.Collections.Generic.List(Of String)

				Dim strSQL As String = _
					"SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"

				' Each parameter name doubles as the column name, so a parameter must be named
				' after a column with a leading '@'; for example @PriceBreakID becomes
				' [PriceBreakID] = @PriceBreakID.
				For Each spParam As SqlParameter In aspParams
					' A name without '@' is rejected before any SQL runs, and the
					' ApplicationException raised here is caught below and wrapped a second time.
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					Else
						' Trim removes every leading and trailing '@' character to get the
						' bracketed column name, while the placeholder keeps the full parameter
						' name.
						lstParameters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next

				If lstParameters.Count > 0 Then
					' With @PriceBreakID and @Active the clause becomes WHERE [PriceBreakID] =
					' @PriceBreakID AND [Active] = @Active.
					strSQL &= " WHERE " & Join(lstParameters.ToArray, " AND ")
				End If

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					' The caller's own SqlParameter objects supply the values for the placeholders
					' above; a SqlParameter can belong to only one parameter collection at a time.
					scCommand.Parameters.AddRange(aspParams)

					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						dsPosPriceBreakQuantity = New clsDsPosPriceBreakQuantity
						sdaDataAdapter.Fill(dsPosPriceBreakQuantity, _
							"PosPriceBreakQuantity")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTracer.Exception(ex)
				Throw
			Catch ex As Exception
				objTracer.Exception(ex)
				Throw New ApplicationException( _
					"clsDbPosPriceBreakQuantity.GetDataSet: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
			End Try

			Return dsPosPriceBreakQuantity
		End Using
	End Function

	''' <summary>
	''' Combines the equality filter of the ParamArray GetDataSet with the checked sort of
	''' GetDataSetSort.
	''' </summary>
	Friend Shared Function GetDataSetSort( _
			ByVal strOrderBy As String, _
			ByVal scConnection As SqlConnection, _
			ParamArray ByVal aspParams() As SqlParameter) As clsDsPosPriceBreakQuantity
		Using objTracer As New TraceObject()
			Dim dsPosPriceBreakQuantity As clsDsPosPriceBreakQuantity

			Try
				Dim lstParameters As New System.Collections.Generic.List(Of String)

				Dim strSQL As String = _
					"SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					Else
						lstParameters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next

				If lstParameters.Count > 0 Then
					strSQL &= " WHERE " & Join(lstParameters.ToArray, " AND ")
				End If

				' Appended after any WHERE clause because SQL requires ORDER BY to follow it; with
				' no parameters the query is the plain SELECT plus the sort.
				strSQL &= " ORDER BY " & CheckOrderBy5(strOrderBy)

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)

					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						dsPosPriceBreakQuantity = New clsDsPosPriceBreakQuantity
						sdaDataAdapter.Fill(dsPosPriceBreakQuantity, _
							"PosPriceBreakQuantity")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTracer.Exception(ex)
				Throw
			Catch ex As Exception
				objTracer.Exception(ex)
				Throw New ApplicationException( _
					"clsDbPosPriceBreakQuantity.GetDataSet: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
			End Try

			Return dsPosPriceBreakQuantity
		End Using
	End Function

	''' <summary>
	''' Works like the equality filter, except that parameters holding strings are compared with
	''' LIKE, so callers can pass SQL wildcard patterns.
	''' </summary>
	Friend Shared Function GetDataSetLike( _
			ByVal scConnection As SqlConnection, _
			ParamArray ByVal aspParams() As SqlParameter) As clsDsPosPriceBreakQuantity
		Using objTracer As New TraceObject()
			Dim dsPosPriceBreakQuantity As clsDsPosPriceBreakQuantity

			Try
				Dim lstParameters As New System.Collections.Generic.List(Of String)

				Dim strSQL As String = _
					"SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					Else
						' The operator depends on the runtime type of Value. A Guid or number
						' stays an equality test, while a String such as "A%" gives LIKE and
						' matches values starting with A. A value of Nothing or DBNull is not a
						' String, so it gets '='.
						If TypeOf spParam.Value Is String Then
							' Under LIKE the characters '%', '_' and '[' in the value act as
							' pattern syntax, so a caller who wants them matched literally must
							' escape them.
							lstParameters.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
						Else
							lstParameters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
						End If
					End If
				Next

				If lstParameters.Count > 0 Then
					strSQL &= " WHERE " & Join(lstParameters.ToArray, " AND ")
				End If

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)

					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						dsPosPriceBreakQuantity = New clsDsPosPriceBreakQuantity
						sdaDataAdapter.Fill(dsPosPriceBreakQuantity, _
							"PosPriceBreakQuantity")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTracer.Exception(ex)
				Throw
			Catch ex As Exception
				objTracer.Exception(ex)
				Throw New ApplicationException( _
					"clsDbPosPriceBreakQuantity.GetDataSet: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
			End Try

			Return dsPosPriceBreakQuantity
		End Using
	End Function

	''' <summary>
	''' Applies the same filtering as GetDataSetLike and then appends a checked ORDER BY.
	''' </summary>
	Friend Shared Function GetDataSetLikeSort( _
			ByVal strOrderBy As String, _
			ByVal scConnection As SqlConnection, _
			ParamArray ByVal aspParams() As SqlParameter) As clsDsPosPriceBreakQuantity
		Using objTracer As New TraceObject()
			Dim dsPosPriceBreakQuantity As clsDsPosPriceBreakQuantity

			Try
				Dim lstParameters As New System.Collections.Generic.List(Of String)

				Dim strSQL As String = _
					"SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					Else
						If TypeOf spParam.Value Is String Then
							lstParameters.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
						Else
							lstParameters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
						End If
					End If
				Next

				If lstParameters.Count > 0 Then
					strSQL &= " WHERE " & Join(lstParameters.ToArray, " AND ")
				End If

				' Validated text is appended exactly as given; for example "BreakQuantity DESC"
				' ends the query with ORDER BY BreakQuantity DESC.
				strSQL &= " ORDER BY " & CheckOrderBy5(strOrderBy)

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)

					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						dsPosPriceBreakQuantity = New clsDsPosPriceBreakQuantity
						sdaDataAdapter.Fill(dsPosPriceBreakQuantity, _
							"PosPriceBreakQuantity")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTracer.Exception(ex)
				Throw
			Catch ex As Exception
				objTracer.Exception(ex)
				Throw New ApplicationException( _
					"clsDbPosPriceBreakQuantity.GetDataSet: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
			End Try

			Return dsPosPriceBreakQuantity
		End Using
	End Function

	''' <summary>
	''' Filters on PriceBreakQuantityID through a fixed named parameter, so the caller passes only
	''' the Guid; the result is still a whole dataset.
	''' </summary>
	Friend Shared Function GetDataSet( _
			ByVal scConnection As SqlConnection, _
			ByVal guidPriceBreakQuantityID As Guid) As clsDsPosPriceBreakQuantity
		Using objTracer As New TraceObject()
			Dim dsPosPriceBreakQuantity As clsDsPosPriceBreakQuantity

			Try
				Dim strSQL As String = _
					"SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]" & _
						" WHERE [PriceBreakQuantityID] = @PriceBreakQuantityID"

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					' AddWithValue infers the SQL type from the Guid value, which gives a
					' uniqueidentifier parameter.
					scCommand.Parameters.AddWithValue("@PriceBreakQuantityID", guidPriceBreakQuantityID)

					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						dsPosPriceBreakQuantity = New clsDsPosPriceBreakQuantity
						sdaDataAdapter.Fill(dsPosPriceBreakQuantity, _
							"PosPriceBreakQuantity")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTracer.Exception(ex)
				Throw
			Catch ex As Exception
				objTracer.Exception(ex)
				Throw New ApplicationException( _
					"clsDbPosPriceBreakQuantity.GetDataSet: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
			End Try

			Return dsPosPriceBreakQuantity
		End Using
	End Function

	''' <summary>
	''' Looks up a single ID with a fixed parameter and appends a checked sort after the WHERE
	''' clause.
	''' </summary>
	Friend Shared Function GetDataSetSort( _
			ByVal strOrderBy As String, _
			ByVal scConnection As SqlConnection, _
			ByVal guidPriceBreakQuantityID As Guid) As clsDsPosPriceBreakQuantity
		Using objTracer As New TraceObject()
			Dim dsPosPriceBreakQuantity As clsDsPosPriceBreakQuantity

			Try
				' The sort only changes the result when more than one row carries the given ID.
				Dim strSQL As String = _
					"SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]" & _
						" WHERE [PriceBreakQuantityID] = @PriceBreakQuantityID ORDER BY " & CheckOrderBy5(strOrderBy)

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@PriceBreakQuantityID", guidPriceBreakQuantityID)

					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						dsPosPriceBreakQuantity = New clsDsPosPriceBreakQuantity
						sdaDataAdapter.Fill(dsPosPriceBreakQuantity, _
							"PosPriceBreakQuantity")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTracer.Exception(ex)
				Throw
			Catch ex As Exception
				objTracer.Exception(ex)
				Throw New ApplicationException( _
					"clsDbPosPriceBreakQuantity.GetDataSet: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
			End Try

			Return dsPosPriceBreakQuantity
		End Using
	End Function
#End Region
#Region "GetRecord"
	''' <summary>
	''' Runs the same query as GetDataSet with a Guid; the only difference is the method name in the
	''' wrapped error message.
	''' </summary>
	Friend Shared Function GetRecord( _
			ByVal scConnection As SqlConnection, _
			ByVal guidPriceBreakQuantityID As Guid) As clsDsPosPriceBreakQuantity
		' Tracing, command setup and error handling follow the same pattern as GetDataSet above.
		Using objTracer As New TraceObject()
			Dim dsPosPriceBreakQuantity As clsDsPosPriceBreakQuantity

			Try
				Dim strSQL As String = _
					"SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]" & _
						" WHERE [PriceBreakQuantityID] = @PriceBreakQuantityID"

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@PriceBreakQuantityID", guidPriceBreakQuantityID)

					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						dsPosPriceBreakQuantity = New clsDsPosPriceBreakQuantity
						sdaDataAdapter.Fill(dsPosPriceBreakQuantity, _
							"PosPriceBreakQuantity")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTracer.Exception(ex)
				Throw
			Catch ex As Exception
				objTracer.Exception(ex)
				Throw New ApplicationException( _
					"clsDbPosPriceBreakQuantity.GetRecord: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
			End Try

			Return dsPosPriceBreakQuantity
		End Using
	End Function

	''' <summary>
	''' Runs the same equality-filtered query as the ParamArray GetDataSet; every matching row is
	''' returned, not just the first, and failures are reported under GetRecord.
	''' </summary>
	Friend Shared Function GetRecord( _
			ByVal scConnection As SqlConnection, _
			ParamArray ByVal aspParams() As SqlParameter) As clsDsPosPriceBreakQuantity
		Using objTracer As New TraceObject()
			Dim dsPosPriceBreakQuantity As clsDsPosPriceBreakQuantity

			Try
				Dim lstParameters As New System.Collections.Generic.List(Of String)

				Dim strSQL As String = _
					"SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"

				' The same '@' check and name-to-column mapping as the other ParamArray methods; a
				' bad name fails before the command is built.
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					Else
						lstParameters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next

				If lstParameters.Count > 0 Then
					strSQL &= " WHERE " & Join(lstParameters.ToArray, " AND ")
				End If

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)

					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						dsPosPriceBreakQuantity = New clsDsPosPriceBreakQuantity
						sdaDataAdapter.Fill(dsPosPriceBreakQuantity, _
							"PosPriceBreakQuantity")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTracer.Exception(ex)
				Throw
			Catch ex As Exception
				objTracer.Exception(ex)
				Throw New ApplicationException( _
					"clsDbPosPriceBreakQuantity.GetRecord: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
			End Try

			Return dsPosPriceBreakQuantity
		End Using
	End Function

	''' <summary>
	''' Uses the same LIKE-for-strings filtering as GetDataSetLike, with failures reported under
	''' GetRecord.
	''' </summary>
	Friend Shared Function GetRecordLike( _
			ByVal scConnection As SqlConnection, _
			ParamArray ByVal aspParams() As SqlParameter) As clsDsPosPriceBreakQuantity
		Using objTracer As New TraceObject()
			Dim dsPosPriceBreakQuantity As clsDsPosPriceBreakQuantity

			Try
				Dim lstParameters As New System.Collections.Generic.List(Of String)

				Dim strSQL As String = _
					"SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					Else
						' As in GetDataSetLike, the String test is made per parameter, so one call
						' can mix LIKE and '=' conditions.
						If TypeOf spParam.Value Is String Then
							lstParameters.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
						Else
							lstParameters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
						End If
					End If
				Next

				If lstParameters.Count > 0 Then
					strSQL &= " WHERE " & Join(lstParameters.ToArray, " AND ")
				End If

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)

					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						dsPosPriceBreakQuantity = New clsDsPosPriceBreakQuantity
						sdaDataAdapter.Fill(dsPosPriceBreakQuantity, _
							"PosPriceBreakQuantity")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTracer.Exception(ex)
				Throw
			Catch ex As Exception
				objTracer.Exception(ex)
				Throw New ApplicationException( _
					"clsDbPosPriceBreakQuantity.GetRecord: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
			End Try

			Return dsPosPriceBreakQuantity
		End Using
	End Function
#End Region
#Region "GetDataRow"
	''' <summary>
	''' Returns only the first row the unfiltered query yields, or Nothing when the table is empty;
	''' no ORDER BY is added, so which row comes first is up to the server.
	''' </summary>
	Friend Shared Function GetDataRow( _
			ByVal scConnection As SqlConnection, _
			ByVal stTransaction As SqlTransaction) As clsDbPosPriceBreakQuantity.clsDrPosPriceBreakQuantity
		Using objTracer As New TraceObject()
			Dim drPosPriceBreakQuantity As clsDbPosPriceBreakQuantity.clsDrPosPriceBreakQuantity = Nothing

			Try
				Dim strSQL As String = _
					"SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"

				' Passing the transaction lets this read run inside the caller's open transaction
				' on the same connection; Nothing is accepted when no transaction is pending.
				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						' Fills a bare typed table rather than a dataset, since only one row is
						' handed back.
						Using dtPosPriceBreakQuantity As New clsDbPosPriceBreakQuantity.clsDtPosPriceBreakQuantity
							sdaDataAdapter.Fill(dtPosPriceBreakQuantity)
							If dtPosPriceBreakQuantity.Rows.Count > 0 Then
								' Rows(0) is cast to the typed row class; when Fill adds no rows,
								' the variable keeps its initial Nothing.
								drPosPriceBreakQuantity = CType(dtPosPriceBreakQuantity.Rows(0), clsDbPosPriceBreakQuantity.clsDrPosPriceBreakQuantity)
							End If
						End Using
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTracer.Exception(ex)
				Throw
			Catch ex As Exception
				objTracer.Exception(ex)
				Throw New ApplicationException( _
					"clsDbPosPriceBreakQuantity.GetDataRow: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
			End Try

			Return drPosPriceBreakQuantity
		End Using
	End Function

	Friend Shared Function GetDataRow( _
			ByVal scConnection As SqlConnection, _
			ByVal stTransaction As SqlTransaction, _
			ParamArray ByVal aspParams() As SqlParameter) As clsDbPosPriceBreakQuantity.clsDrPosPriceBreakQuantity
		Using objTracer As New TraceObject()
			Dim drPosPriceBreakQuantity As clsDbPosPriceBreakQuantity.clsDrPosPriceBreakQuantity = Nothing

			Try
				Dim lstParameters As New System.Collections.Generic.List(Of String)

				Dim strSQL As String = _
					"SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					Else
						lstParameters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next

				If lstParameters.Count > 0 Then
					strSQL &= " WHERE " & Join(lstParameters.ToArray, " AND ")
				End If

				' The command joins the given transaction so that it can run on a connection with
				' a pending local transaction.
				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)

					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						Using dtPosPriceBreakQuantity As New clsDbPosPriceBreakQuantity.clsDtPosPriceBreakQuantity
							sdaDataAdapter.Fill(dtPosPriceBreakQuantity)
							' With no match the method returns Nothing rather than throwing, so
							' callers must test the result.
							If dtPosPriceBreakQuantity.Rows.Count > 0 Then
								drPosPriceBreakQuantity = CType(dtPosPriceBreakQuantity.Rows(0), clsDbPosPriceBreakQuantity.clsDrPosPriceBreakQuantity)
							End If
						End Using
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTracer.Exception(ex)
				Throw
			Catch ex As Exception
				objTracer.Exception(ex)
				Throw New ApplicationException( _
					"clsDbPosPriceBreakQuantity.GetDataRow: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
			End Try

			Return drPosPriceBreakQuantity
		End Using
	End Function
#End Region
#End Region

	''' <summary>
	''' Describes one ORDER BY item: either a bracketed name made of letters, digits, underscores
	''' and spaces, or a bare identifier. It may be followed by ASC or DESC in any letter case, with
	''' surrounding whitespace allowed. Dots, function calls, numbers and other expressions do not
	''' match.
	''' </summary>
	Private Shared ReadOnly rxOrderByItem As New Regex( _
		"^\s*(\[[A-Za-z_][A-Za-z0-9_ ]*\]|[A-Za-z_][A-Za-z0-9_]*)(\s+(ASC|DESC))?\s*$", RegexOptions.IgnoreCase)

	''' <summary>
	''' Splits the sort text on commas and requires every piece to match rxOrderByItem, then returns
	''' the input unchanged so callers can put it straight into the SQL. For "[BreakQuantity] desc,
	''' PriceEachIncGst" both pieces pass, while "BreakQuantity DESC," fails on its empty last
	''' piece.
	''' </summary>
	Private Shared Function CheckOrderBy5(ByVal strOrderBy As String) As String
		' VB's Split turns an empty string or Nothing into a single empty item, which fails the
		' pattern, so a missing sort expression throws.
		For Each strItem As String In Split(strOrderBy, ",")
			If Not rxOrderByItem.IsMatch(strItem) Then
				' The message quotes the whole sort text as passed in, not only the piece that
				' failed.
				Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
			End If
		Next
		' Nothing is trimmed or normalised, so spacing and letter case reach the SQL exactly as
		' the caller wrote them.
		Return strOrderBy
	End Function
End Class

' Reads rows of the PosKit table over a SqlConnection supplied by the caller and returns them in a
' strongly-typed clsDtPosKit table or clsDsPosKit set. Every method builds the same fifteen-column
' SELECT. It then narrows the query by a single PosKitID Guid, or by a ParamArray of SqlParameters
' turned into AND-joined WHERE terms, or not at all. Some methods append an ORDER BY, and each one
' fills a fresh container through a SqlDataAdapter. Each body runs inside a TraceObject scope that
' logs exceptions. Thread aborts are rethrown as they are, and any other failure comes back as an
' ApplicationException wrapping the original; no method here opens or closes the connection
' itself.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosKit

#Region "Methods - Public - Data Access Methods - Get Records"
	''' <summary>
	'''     Returns a strongly-typed DataTable filled with the data from the database. Uses LIKE comparisons for supplied parameters.
	''' </summary>
	''' <param name="scConnection">An opened SqlConnection object.</param>
	''' <returns>
	'''     A strongly-typed DataTable with any modifications pending.
	''' </returns>
	Friend Shared Function GetDataTableLikeSort(strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams As SqlParameter()) As clsDtPosKit
		' The trace scope encloses the whole body, so the Using disposes it on every way out,
		' including the normal return and both rethrows below.
		Using trace As New TraceObject()
			Try

				Dim dtReturn As clsDtPosKit

				Dim strSQL As String
				Dim asWhere As New List(Of String)
				Dim spParam As SqlParameter

				' All copies of this column list in the file are identical, so adding, removing or
				' renaming a PosKit column means editing every method the same way, or Fill will
				' leave typed columns empty.
				strSQL = "SELECT [PosKitID], " & _
							"[ProductCode], " & _
							"[PosKitDescription], " & _
							"[PosKitAltDescription], " & _
							"[PosKitStartDate], " & _
							"[PosKitEndDate], " & _
							"[PosKitDateDependent], " & _
							"[PosKitCost], " & _
							"[PosKitAllowInterchange], " & _
							"[PosKitIsActive], " & _
							"[PosKitCreated], " & _
							"[PosKitModified], " & _
							"[PosKitForeColor], " & _
							"[PosKitBackColor], " & _
							"[PosKitSortOrder] " & _
							"FROM [PosKit]"

				' Each parameter becomes one WHERE term, and the parameter name also serves as the
				' column name. For example, "@ProductCode" holding "AB%" yields "[ProductCode]
				' LIKE @ProductCode", and "@PosKitIsActive" holding True yields "[PosKitIsActive]
				' = @PosKitIsActive". An empty ParamArray adds no terms and returns the whole
				' table.
				For Each spParam In aspParams
					' The name is written verbatim into the SQL text as the placeholder, so it has
					' to carry the '@' that SQL Server expects. A name without it fails here
					' before any query is sent, and the catch below wraps that error too.
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' Only a String value gets LIKE, so any wildcards must already be inside the
					' value, because none are added here. Guid, Boolean, numeric, date or DBNull
					' values fall through to an equality comparison.
					If TypeOf (spParam.Value) Is String Then
						' Trim strips '@' from both ends of the name, so "@ProductCode" gives the
						' bracketed column "[ProductCode]" while the placeholder keeps its '@'.
						asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next

				' WHERE is added only when at least one term exists. Joining with AND means a row
				' must satisfy every supplied condition.
				If asWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(asWhere.ToArray(), " AND ")
				End If

				' strOrderBy is appended as raw SQL text, for example "[PosKitSortOrder],
				' [PosKitDescription]".
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' The command runs on the caller's connection; disposing the command and adapter
				' at the end of their Using blocks leaves that connection as it was.
				Using scCommand As New SqlCommand(strSQL, scConnection)
					' CommandTimeout is in seconds; a query still running after 60 of them raises
					' a SqlException, which the general catch wraps.
					scCommand.CommandTimeout = 60
					' AddRange attaches the caller's own SqlParameter objects, not copies.
					' SqlClient lets a parameter belong to one collection only, so passing one
					' still attached to another command throws ArgumentException here.
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						' A new table is created on each call, so results never mix with rows from
						' an earlier call.
						dtReturn = New clsDtPosKit()
						' Fill matches result columns to the typed table's columns by name, which
						' is why the SELECT names them exactly.
						sdaAdapter.Fill(dtReturn)
					End Using
				End Using

				' With the adapter's default AcceptChangesDuringFill the returned rows are
				' Unchanged; no match yields an empty table, never Nothing.
				Return dtReturn

			Catch ex As System.Threading.ThreadAbortException
				trace.Exception(ex)
				Throw

			Catch ex As System.Exception
				' The trace logs the original exception before wrapping. The new
				' ApplicationException keeps it as InnerException, so callers can still inspect
				' the SqlException or the parameter-name error beneath it.
				trace.Exception(ex)
				Throw New System.ApplicationException("clsDbPosKit.GetDataTable: Error retrieving data from table ""PosKit"": " & ex.Message, ex)
			End Try

		End Using
	End Function
	''' <summary>
	'''     Returns a strongly-typed DataTable filled with the data from the database.
	''' </summary>
	''' <param name="scConnection">An opened SqlConnection object.</param>
	''' <returns>
	'''     A strongly-typed DataTable with any modifications pending.
	''' </returns>
	Friend Shared Function GetDataTable(scConnection As SqlConnection,guidPosKitID As Guid) As clsDtPosKit
		Using trace As New TraceObject()
			Try

				Dim dtReturn As clsDtPosKit

				Dim strSQL As String

				' The Guid is the only filter. Every row whose PosKitID equals it is returned, and
				' an unknown Guid gives an empty table.
				strSQL = "SELECT [PosKitID], " & _
							"[ProductCode], " & _
							"[PosKitDescription], " & _
							"[PosKitAltDescription], " & _
							"[PosKitStartDate], " & _
							"[PosKitEndDate], " & _
							"[PosKitDateDependent], " & _
							"[PosKitCost], " & _
							"[PosKitAllowInterchange], " & _
							"[PosKitIsActive], " & _
							"[PosKitCreated], " & _
							"[PosKitModified], " & _
							"[PosKitForeColor], " & _
							"[PosKitBackColor], " & _
							"[PosKitSortOrder] " & _
							"FROM [PosKit] " & _
							"WHERE [PosKitID] = @PosKitID"

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					' AddWithValue infers the SQL type from the Guid, so the parameter is sent as
					' a uniqueidentifier without an explicit SqlDbType.
					scCommand.Parameters.AddWithValue("@PosKitID", guidPosKitID)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						dtReturn = New clsDtPosKit()
						sdaAdapter.Fill(dtReturn)
					End Using
				End Using

				Return dtReturn

			Catch ex As System.Threading.ThreadAbortException
				trace.Exception(ex)
				Throw

			Catch ex As System.Exception
				trace.Exception(ex)
				Throw New System.ApplicationException("clsDbPosKit.GetDataTable: Error retrieving data from table ""PosKit"": " & ex.Message, ex)
			End Try

		End Using
	End Function
	''' <summary>
	'''     Returns a strongly-typed DataTable filled with the data from the database.
	''' </summary>
	''' <param name="scConnection">An opened SqlConnection object.</param>
	''' <returns>
	'''     A strongly-typed DataTable with any modifications pending.
	''' </returns>
	Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection,guidPosKitID As Guid) As clsDtPosKit
		Using trace As New TraceObject()
			Try

				Dim dtReturn As clsDtPosKit

				Dim strSQL As String

				' When strOrderBy is Nothing or empty, the clause becomes ORDER BY (SELECT NULL).
				' The statement stays valid but imposes no particular order; otherwise the
				' caller's text is inserted as-is after the WHERE.
				strSQL = "SELECT [PosKitID], " & _
							"[ProductCode], " & _
							"[PosKitDescription], " & _
							"[PosKitAltDescription], " & _
							"[PosKitStartDate], " & _
							"[PosKitEndDate], " & _
							"[PosKitDateDependent], " & _
							"[PosKitCost], " & _
							"[PosKitAllowInterchange], " & _
							"[PosKitIsActive], " & _
							"[PosKitCreated], " & _
							"[PosKitModified], " & _
							"[PosKitForeColor], " & _
							"[PosKitBackColor], " & _
							"[PosKitSortOrder] " & _
							"FROM [PosKit] " & _
							"WHERE [PosKitID] = @PosKitID " & _
							"ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					' The parameter name here must match the @PosKitID placeholder in the text
					' above exactly, or SQL Server reports an undeclared variable.
					scCommand.Parameters.AddWithValue("@PosKitID", guidPosKitID)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						dtReturn = New clsDtPosKit()
						sdaAdapter.Fill(dtReturn)
					End Using
				End Using

				Return dtReturn

			Catch ex As System.Threading.ThreadAbortException
				trace.Exception(ex)
				Throw

			Catch ex As System.Exception
				trace.Exception(ex)
				Throw New System.ApplicationException("clsDbPosKit.GetDataTable: Error retrieving data from table ""PosKit"": " & ex.Message, ex)
			End Try

		End Using
	End Function
	''' <summary>
	'''     Returns a strongly-typed DataSet filled with the data from the database.
	''' </summary>
	''' <param name="scConnection">An opened SqlConnection object.</param>
	''' <returns>
	'''     A strongly-typed DataSet.
	''' </returns>
	Friend Shared Function GetDataSet(scConnection As SqlConnection) As clsDsPosKit
		Using trace As New TraceObject()
			Try

				Dim dsReturn As clsDsPosKit

				Dim strSQL As String

				' Without a WHERE clause every row of PosKit is loaded; the row count depends only
				' on the table's size.
				strSQL = "SELECT [PosKitID], " & _
							"[ProductCode], " & _
							"[PosKitDescription], " & _
							"[PosKitAltDescription], " & _
							"[PosKitStartDate], " & _
							"[PosKitEndDate], " & _
							"[PosKitDateDependent], " & _
							"[PosKitCost], " & _
							"[PosKitAllowInterchange], " & _
							"[PosKitIsActive], " & _
							"[PosKitCreated], " & _
							"[PosKitModified], " & _
							"[PosKitForeColor], " & _
							"[PosKitBackColor], " & _
							"[PosKitSortOrder] " & _
							"FROM [PosKit]"

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						dsReturn = New clsDsPosKit()
						' The "PosKit" argument sends the rows into the DataSet table of that name
						' through the adapter's default table mapping; a missing table would be
						' created without the typed schema.
						sdaAdapter.Fill(dsReturn, "PosKit")
					End Using
				End Using

				Return dsReturn

			Catch ex As System.Threading.ThreadAbortException
				trace.Exception(ex)
				Throw

			Catch ex As System.Exception
				trace.Exception(ex)
				Throw New System.ApplicationException("clsDbPosKit.GetDataSet: Error retrieving data from table ""PosKit"": " & ex.Message, ex)
			End Try

		End Using
	End Function
	''' <summary>
	'''     Returns a strongly-typed DataSet filled with the data from the database.
	''' </summary>
	''' <param name="scConnection">An opened SqlConnection object.</param>
	''' <returns>
	'''     A strongly-typed DataSet.
	''' </returns>
	Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection) As clsDsPosKit
		Using trace As New TraceObject()
			Try

				Dim dsReturn As clsDsPosKit

				Dim strSQL As String

				' Here ORDER BY follows FROM directly because this overload has no filter. An
				' empty strOrderBy again falls back to (SELECT NULL).
				strSQL = "SELECT [PosKitID], " & _
							"[ProductCode], " & _
							"[PosKitDescription], " & _
							"[PosKitAltDescription], " & _
							"[PosKitStartDate], " & _
							"[PosKitEndDate], " & _
							"[PosKitDateDependent], " & _
							"[PosKitCost], " & _
							"[PosKitAllowInterchange], " & _
							"[PosKitIsActive], " & _
							"[PosKitCreated], " & _
							"[PosKitModified], " & _
							"[PosKitForeColor], " & _
							"[PosKitBackColor], " & _
							"[PosKitSortOrder] " & _
							"FROM [PosKit] " & _
							"ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						dsReturn = New clsDsPosKit()
						' Fill appends into the freshly created set, so the "PosKit" table holds
						' only this query's rows.
						sdaAdapter.Fill(dsReturn, "PosKit")
					End Using
				End Using

				Return dsReturn

			Catch ex As System.Threading.ThreadAbortException
				trace.Exception(ex)
				Throw

			Catch ex As System.Exception
				trace.Exception(ex)
				Throw New System.ApplicationException("clsDbPosKit.GetDataSet: Error retrieving data from table ""PosKit"": " & ex.Message, ex)
			End Try

		End Using
	End Function
	''' <summary>
	'''     Returns a strongly-typed DataSet filled with the data from the database.
	''' </summary>
	''' <param name="scConnection">An opened SqlConnection object.</param>
	''' <returns>
	'''     A strongly-typed DataSet.
	''' </returns>
	Friend Shared Function GetDataSet(scConnection As SqlConnection, ParamArray aspParams As SqlParameter()) As clsDsPosKit
		Using trace As New TraceObject()
			Try

				Dim dsReturn As clsDsPosKit

				Dim strSQL As String
				Dim asWhere As New List(Of String)
				Dim spParam As SqlParameter

				strSQL = "SELECT [PosKitID], " & _
							"[ProductCode], " & _
							"[PosKitDescription], " & _
							"[PosKitAltDescription], " & _
							"[PosKitStartDate], " & _
							"[PosKitEndDate], " & _
							"[PosKitDateDependent], " & _
							"[PosKitCost], " & _
							"[PosKitAllowInterchange], " & _
							"[PosKitIsActive], " & _
							"[PosKitCreated], " & _
							"[PosKitModified], " & _
							"[PosKitForeColor], " & _
							"[PosKitBackColor], " & _
							"[PosKitSortOrder] " & _
							"FROM [PosKit]"

				' Unlike the Like overloads, every parameter here becomes an equality term,
				' strings included. "@ProductCode" holding "AB%" therefore matches only the
				' literal text "AB%".
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next

				If asWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(asWhere.ToArray(), " AND ")
				End If

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					' The parameters are attached after the SQL text is complete; the text and the
					' collection must carry the same names for the query to bind.
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						dsReturn = New clsDsPosKit()
						sdaAdapter.Fill(dsReturn, "PosKit")
					End Using
				End Using

				Return dsReturn

			Catch ex As System.Threading.ThreadAbortException
				trace.Exception(ex)
				Throw

			Catch ex As System.Exception
				trace.Exception(ex)
				Throw New System.ApplicationException("clsDbPosKit.GetDataSet: Error retrieving data from table ""PosKit"": " & ex.Message, ex)
			End Try

		End Using
	End Function
	''' <summary>
	'''     Returns a strongly-typed DataSet filled with the data from the database.
	''' </summary>
	''' <param name="scConnection">An opened SqlConnection object.</param>
	''' <returns>
	'''     A strongly-typed DataSet.
	''' </returns>
	Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams As SqlParameter()) As clsDsPosKit
		Using trace As New TraceObject()
			Try

				Dim dsReturn As clsDsPosKit

				Dim strSQL As String
				Dim asWhere As New List(Of String)
				Dim spParam As SqlParameter

				strSQL = "SELECT [PosKitID], " & _
							"[ProductCode], " & _
							"[PosKitDescription], " & _
							"[PosKitAltDescription], " & _
							"[PosKitStartDate], " & _
							"[PosKitEndDate], " & _
							"[PosKitDateDependent], " & _
							"[PosKitCost], " & _
							"[PosKitAllowInterchange], " & _
							"[PosKitIsActive], " & _
							"[PosKitCreated], " & _
							"[PosKitModified], " & _
							"[PosKitForeColor], " & _
							"[PosKitBackColor], " & _
							"[PosKitSortOrder] " & _
							"FROM [PosKit]"

				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' This equality-only loop is the same as the one in the unsorted parameter
					' overload above; only the ORDER BY step below differs.
					asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next

				If asWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(asWhere.ToArray(), " AND ")
				End If

				' The sort is appended after the WHERE terms because SQL requires ORDER BY to come
				' last. Appending it before the loop would put WHERE after ORDER BY and the
				' statement would fail to parse.
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					' Parameters are added once the text, including the ORDER BY, is final; the
					' ORDER BY text itself carries no parameters.
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						dsReturn = New clsDsPosKit()
						sdaAdapter.Fill(dsReturn, "PosKit")
					End Using
				End Using

				Return dsReturn

			Catch ex As System.Threading.ThreadAbortException
				trace.Exception(ex)
				Throw

			Catch ex As System.Exception
				trace.Exception(ex)
				Throw New System.ApplicationException("clsDbPosKit.GetDataSet: Error retrieving data from table ""PosKit"": " & ex.Message, ex)
			End Try

		End Using
	End Function
	''' <summary>
	'''     Returns a strongly-typed DataSet filled with the data from the database. Uses LIKE comparisons for supplied parameters.
	''' </summary>
	''' <param name="scConnection">An opened SqlConnection object.</param>
	''' <returns>
	'''     A strongly-typed DataSet.
	''' </returns>
	Friend Shared Function GetDataSetLike(scConnection As SqlConnection, ParamArray aspParams As SqlParameter()) As clsDsPosKit
		Using trace As New TraceObject()
			Try

				Dim dsReturn As clsDsPosKit

				Dim strSQL As String
				Dim asWhere As New List(Of String)
				Dim spParam As SqlParameter

				strSQL = "SELECT [PosKitID], " & _
							"[ProductCode], " & _
							"[PosKitDescription], " & _
							"[PosKitAltDescription], " & _
							"[PosKitStartDate], " & _
							"[PosKitEndDate], " & _
							"[PosKitDateDependent], " & _
							"[PosKitCost], " & _
							"[PosKitAllowInterchange], " & _
							"[PosKitIsActive], " & _
							"[PosKitCreated], " & _
							"[PosKitModified], " & _
							"[PosKitForeColor], " & _
							"[PosKitBackColor], " & _
							"[PosKitSortOrder] " & _
							"FROM [PosKit]"

				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' As in the Like table overload, a String value yields LIKE and anything else
					' yields =. Mixed calls such as a string code plus a Boolean flag produce
					' "[ProductCode] LIKE @ProductCode AND [PosKitIsActive] = @PosKitIsActive".
					If TypeOf (spParam.Value) Is String Then
						asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next

				If asWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(asWhere.ToArray(), " AND ")
				End If

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						dsReturn = New clsDsPosKit()
						' Fill creates no rows when nothing matches, so callers get a set whose
						' "PosKit" table is empty.
						sdaAdapter.Fill(dsReturn, "PosKit")
					End Using
				End Using

				Return dsReturn

			Catch ex As System.Threading.ThreadAbortException
				trace.Exception(ex)
				Throw

			Catch ex As System.Exception
				trace.Exception(ex)
				Throw New System.ApplicationException("clsDbPosKit.GetDataSet: Error retrieving data from table ""PosKit"": " & ex.Message, ex)
			End Try

		End Using
	End Function
	''' <summary>
	'''     Returns a strongly-typed DataSet filled with the data from the database. Uses LIKE comparisons for supplied parameters.
	''' </summary>
	''' <param name="scConnection">An opened SqlConnection object.</param>
	''' <returns>
	'''     A strongly-typed DataSet.
	''' </returns>
	Friend Shared Function GetDataSetLikeSort(strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams As SqlParameter()) As clsDsPosKit
		Using trace As New TraceObject()
			Try

				Dim dsReturn As clsDsPosKit

				Dim strSQL As String
				Dim asWhere As New List(Of String)
				Dim spParam As SqlParameter

				strSQL = "SELECT [PosKitID], " & _
							"[ProductCode], " & _
							"[PosKitDescription], " & _
							"[PosKitAltDescription], " & _
							"[PosKitStartDate], " & _
							"[PosKitEndDate], " & _
							"[PosKitDateDependent], " & _
							"[PosKitCost], " & _
							"[PosKitAllowInterchange], " & _
							"[PosKitIsActive], " & _
							"[PosKitCreated], " & _
							"[PosKitModified], " & _
							"[PosKitForeColor], " & _
							"[PosKitBackColor], " & _
							"[PosKitSortOrder] " & _
							"FROM [PosKit]"

				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					If TypeOf (spParam.Value) Is String Then
						' Same LIKE rule as the unsorted overload. Wildcard placement is left
						' entirely to the caller's value, for example "%kit%" for a substring
						' match.
						asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next

				If asWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(asWhere.ToArray(), " AND ")
				End If

				' Sorting is applied after filtering; with two terms and strOrderBy
				' "[PosKitSortOrder]" the query ends "WHERE a LIKE @a AND b = @b ORDER BY
				' [PosKitSortOrder]".
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						dsReturn = New clsDsPosKit()
						sdaAdapter.Fill(dsReturn, "PosKit")
					End Using
				End Using

				Return dsReturn

			Catch ex As System.Threading.ThreadAbortException
				trace.Exception(ex)
				Throw

			Catch ex As System.Exception
				trace.Exception(ex)
				Throw New System.ApplicationException("clsDbPosKit.GetDataSet: Error retrieving data from table ""PosKit"": " & ex.Message, ex)
			End Try

		End Using
	End Function
	''' <summary>
	'''     Returns a strongly-typed DataSet filled with the data from the database.
	''' </summary>
	''' <param name="scConnection">An opened SqlConnection object.</param>
	''' <returns>
	'''     A strongly-typed DataSet.
	''' </returns>
	Friend Shared Function GetDataSet(scConnection As SqlConnection,guidPosKitID As Guid) As clsDsPosKit
		Using trace As New TraceObject()
			Try

				Dim dsReturn As clsDsPosKit

				Dim strSQL As String

				strSQL = "SELECT [PosKitID], " & _
							"[ProductCode], " & _
							"[PosKitDescription], " & _
							"[PosKitAltDescription], " & _
							"[PosKitStartDate], " & _
							"[PosKitEndDate], " & _
							"[PosKitDateDependent], " & _
							"[PosKitCost], " & _
							"[PosKitAllowInterchange], " & _
							"[PosKitIsActive], " & _
							"[PosKitCreated], " & _
							"[PosKitModified], " & _
							"[PosKitForeColor], " & _
							"[PosKitBackColor], " & _
							"[PosKitSortOrder] " & _
							"FROM [PosKit] " & _
							"WHERE [PosKitID] = @PosKitID"

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					' The Guid is bound as a parameter rather than written into the text, so its
					' formatting never affects the SQL.
					scCommand.Parameters.AddWithValue("@PosKitID", guidPosKitID)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						dsReturn = New clsDsPosKit()
						sdaAdapter.Fill(dsReturn, "PosKit")
					End Using
				End Using

				Return dsReturn

			Catch ex As System.Threading.ThreadAbortException
				trace.Exception(ex)
				Throw

			Catch ex As System.Exception
				trace.Exception(ex)
				Throw New System.ApplicationException("clsDbPosKit.GetDataSet: Error retrieving data from table ""PosKit"": " & ex.Message, ex)
			End Try

		End Using
	End Function
	''' <summary>
	'''     Returns a strongly-typed DataSet filled with the data from the database.
	''' </summary>
	''' <param name="scConnection">An opened SqlConnection object.</param>
	''' <returns>
	'''     A strongly-typed DataSet.
	''' </returns>
	Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection,guidPosKitID As Guid) As clsDsPosKit
		Using trace As New TraceObject()
			Try

				Dim dsReturn As clsDsPosKit

				Dim strSQL As String

				' Filter and optional sort are combined in one expression here, with the WHERE
				' part fixed and only the ORDER BY text varying by caller.
				strSQL = "SELECT [PosKitID], " & _
							"[ProductCode], " & _
							"[PosKitDescription], " & _
							"[PosKitAltDescription], " & _
							"[PosKitStartDate], " & _
							"[PosKitEndDate], " & _
							"[PosKitDateDependent], " & _
							"[PosKitCost], " & _
							"[PosKitAllowInterchange], " & _
							"[PosKitIsActive], " & _
							"[PosKitCreated], " & _
							"[PosKitModified], " & _
							"[PosKitForeColor], " & _
							"[PosKitBackColor], " & _
							"[PosKitSortOrder] " & _
							"FROM [PosKit] " & _
							"WHERE [PosKitID] = @PosKitID " & _
							"ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@PosKitID", guidPosKitID)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						dsReturn = New clsDsPosKit()
						sdaAdapter.Fill(dsReturn, "PosKit")
					End Using
				End Using

				Return dsReturn

			Catch ex As System.Threading.ThreadAbortException
				trace.Exception(ex)
				Throw

			Catch ex As System.Exception
				trace.Exception(ex)
				Throw New System.ApplicationException("clsDbPosKit.GetDataSet: Error retrieving data from table ""PosKit"": " & ex.Message, ex)
			End Try

		End Using
	End Function
	''' <summary>
	'''     Returns a strongly-typed DataSet filled with the data from the database.
	''' </summary>
	''' <param name="scConnection">An opened SqlConnection object.</param>
	''' <returns>
	'''     A strongly-typed DataSet.
	''' </returns>
	Friend Shared Function GetRecord(scConnection As SqlConnection,guidPosKitID As Guid) As clsDsPosKit
		Using trace As New TraceObject()
			Try

				Dim dsReturn As clsDsPosKit

				Dim strSQL As String

				' This query is the same as the one in GetDataSet taking a Guid; the two methods
				' differ only in the prefix of the wrapped error message.
				strSQL = "SELECT [PosKitID], " & _
							"[ProductCode], " & _
							"[PosKitDescription], " & _
							"[PosKitAltDescription], " & _
							"[PosKitStartDate], " & _
							"[PosKitEndDate], " & _
							"[PosKitDateDependent], " & _
							"[PosKitCost], " & _
							"[PosKitAllowInterchange], " & _
							"[PosKitIsActive], " & _
							"[PosKitCreated], " & _
							"[PosKitModified], " & _
							"[PosKitForeColor], " & _
							"[PosKitBackColor], " & _
							"[PosKitSortOrder] " & _
							"FROM [PosKit] " & _
							"WHERE [PosKitID] = @PosKitID"

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@PosKitID", guidPosKitID)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						dsReturn = New clsDsPosKit()
						sdaAdapter.Fill(dsReturn, "PosKit")
					End Using
				End Using

				' Nothing limits the result to one row; with no match the set's "PosKit" table is
				' empty and the caller must check its row count.
				Return dsReturn

			Catch ex As System.Threading.ThreadAbortException
				trace.Exception(ex)
				Throw

			Catch ex As System.Exception
				trace.Exception(ex)
				Throw New System.ApplicationException("clsDbPosKit.GetRecord: Error retrieving data from table ""PosKit"": " & ex.Message, ex)
			End Try

		End Using
	End Function
	''' <summary>
	'''     Returns a strongly-typed DataSet filled with the data from the database.
	''' </summary>
	''' <param name="scConnection">An opened SqlConnection object.</param>
	''' <returns>
	'''     A strongly-typed DataSet.
	''' </returns>
	Friend Shared Function GetRecord(scConnection As SqlConnection, ParamArray aspParams As SqlParameter()) As clsDsPosKit
		Using trace As New TraceObject()
			Try

				Dim dsReturn As clsDsPosKit

				Dim strSQL As String
				Dim asWhere As New List(Of String)
				Dim spParam As SqlParameter

				strSQL = "SELECT [PosKitID], " & _
							"[ProductCode], " & _
							"[PosKitDescription], " & _
							"[PosKitAltDescription], " & _
							"[PosKitStartDate], " & _
							"[PosKitEndDate], " & _
							"[PosKitDateDependent], " & _
							"[PosKitCost], " & _
							"[PosKitAllowInterchange], " & _
							"[PosKitIsActive], " & _
							"[PosKitCreated], " & _
							"[PosKitModified], " & _
							"[PosKitForeColor], " & _
							"[PosKitBackColor], " & _
							"[PosKitSortOrder] " & _
							"FROM [PosKit]"

				' Equality terms only, as in the parameter GetDataSet overload. Each supplied
				' parameter narrows the result further, and an empty ParamArray returns every row.
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next

				If asWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(asWhere.ToArray(), " AND ")
				End If

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						dsReturn = New clsDsPosKit()
						sdaAdapter.Fill(dsReturn, "PosKit")
					End Using
				End Using

				' The name suggests a single record, but the query has no TOP, so every row
				' matching all terms is returned.
				Return dsReturn

			Catch ex As System.Threading.ThreadAbortException
				trace.Exception(ex)
				Throw

			Catch ex As System.Exception
				trace.Exception(ex)
				Throw New System.ApplicationException("clsDbPosKit.GetRecord: Error retrieving data from table ""PosKit"": " & ex.Message, ex)
			End Try

		End Using
	End Function

#End Region

End Class

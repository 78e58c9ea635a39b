' Fills the "PosMarkdowns" table of a caller's DataSet. Each overload builds a SELECT of five
' fixed columns and runs it through a SqlDataAdapter. The overloads vary in three ways. First,
' they either open their own connection from g_strConnectionString or use a connection the caller
' supplies, with or without a transaction. Second, rows are filtered by a key value, by
' SqlParameter names, or not at all. Third, an ORDER BY may be appended. Parameter-driven
' overloads take each column name from the parameter's name, and the Like variants compare string
' values with LIKE. Each overload logs failures through TraceObject and rethrows them wrapped in
' ApplicationException, except ThreadAbortException, which is rethrown unchanged.
Imports System.Data.SqlClient
Imports GalneVan.modGlobals
Imports Valtatia.Logging

''' -----------------------------------------------------------------------------
''' Project	 : clsDbPosMarkdowns
''' -----------------------------------------------------------------------------
''' <summary>
''' 	Data Access class.
''' </summary>
''' <remarks>
'''     Methods that Get, Save or Delete data a SQL Database
''' </remarks>
''' <history>
'''		Created from template 2021-04-07 11:14:16
''' </history>
''' -----------------------------------------------------------------------------
Partial Public NotInheritable Class clsDbPosMarkdowns

#Region " clsDbPosMarkdowns Methods "

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' 	Fill DataSet with values from table "PosMarkdowns"
	''' </summary>
	''' <param name="dsDataSet">DataSet to fill</param>
	''' <history>
	'''		Created from template 2021-04-07 11:14:16
	''' </history>
	''' -----------------------------------------------------------------------------
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
		' TraceObject wraps the whole body so both catch blocks can log through it before
		' rethrowing. The Using disposes it even when an exception leaves the Try.
		Using ttTrace As New TraceObject()
			Try

				Dim strSql As String
				' Holds one condition per parameter, in the order the caller passed them. The
				' conditions are later joined with AND.
				Dim aMatches As New List(Of String)
				Dim spParam As SqlParameter

				strSql = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns]"
				For Each spParam In aspParams
					' The check runs before any SQL is sent. Because it sits inside the Try, the
					' ApplicationException thrown here is caught by the general handler below. It
					' therefore reaches the caller wrapped in a second ApplicationException, with
					' this one as InnerException.
					If Not spParam.ParameterName.StartsWith("@") _
							Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' The column name is the parameter name with '@' trimmed from both ends,
					' placed in brackets as raw SQL text, so it must match a real column of the
					' table. For example, "@POSMarkdownType" becomes "[POSMarkdownType] =
					' @POSMarkdownType". The value itself stays a bound parameter.
					aMatches.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
				Next spParam
				' With parameters @POSMarkdownType and @POSMarkdownEnabled the clause reads "WHERE
				' [POSMarkdownType] = @POSMarkdownType AND [POSMarkdownEnabled] =
				' @POSMarkdownEnabled". A call with no parameters leaves the list empty, so no
				' WHERE is added and every row is selected.
				If aMatches.Count > 0 Then strSql &= " WHERE " & String.Join(" AND ", aMatches.ToArray)
				' ORDER BY has to come after the WHERE clause. strOrderBy must be a valid ORDER BY
				' list such as "[POSMarkdownName] DESC".
				strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)


				' This overload owns its connection. It is built from the global connection
				' string, opened here, and closed and disposed when the Using ends, whether or not
				' Fill succeeds.
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSql, scConnection)
						' Allows sixty seconds, twice the SqlCommand default of thirty, before the
						' query is cancelled. The timeout exception is then wrapped by the general
						' handler.
						scCommand.CommandTimeout = 60
						' The caller's SqlParameter objects are attached to this command as they
						' are, so their names must match the placeholders written into the WHERE
						' text. ADO.NET rejects a parameter that already belongs to another
						' SqlParameterCollection.
						scCommand.Parameters.AddRange(aspParams)
						Using sdaDataAdapter As New SqlDataAdapter(scCommand)
							' Fill adds rows to the DataTable named "PosMarkdowns", creating it
							' with the five selected columns if the DataSet lacks it. Rows already
							' in the table are kept, so repeated calls accumulate rows unless the
							' table has a primary key, in which case matching rows are refreshed.
							sdaDataAdapter.Fill(dsDataSet, "PosMarkdowns")
						End Using
					End Using

					' Closing here and the end of the Using both release the connection back to
					' the pool.
					scConnection.Close()
				End Using


			Catch ex As Threading.ThreadAbortException
				' ThreadAbortException is logged and rethrown as is rather than wrapped, so it
				' keeps its own type for code further up the stack.
				ttTrace.Exception(ex)
				Throw
			Catch ex As Exception
				ttTrace.Exception(ex)
				' Any other failure is logged and rethrown as ApplicationException, with the
				' original as InnerException and its message appended after the fixed prefix. This
				' covers the '@' check, an invalid ORDER BY text and SQL errors alike. The prefix
				' is the same in every overload.
				Throw New ApplicationException("clsDbPosMarkdowns.Fill: Error retrieving data from table ""PosMarkdowns"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' 	Fill DataSet with values from table "PosMarkdowns"
	''' </summary>
	''' <param name="dsDataSet">DataSet to fill</param>
	''' <history>
	'''		Created from template 2021-04-07 11:14:16
	''' </history>
	''' -----------------------------------------------------------------------------
	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
		' Follows the same path as the filtered FillSort, without ordering, but string values are
		' matched with LIKE instead of equality.
		Using ttTrace As New TraceObject()
			Try

				Dim strSql As String
				Dim aMatches As New List(Of String)
				Dim spParam As SqlParameter

				strSql = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns]"
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") _
							Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' The operator is chosen from the runtime type of each parameter's Value. A
					' String gets LIKE, so the caller may put SQL wildcards in it: "Staff%"
					' matches values starting with Staff. Any other value gets "=", including
					' Int32, Boolean, Decimal, DBNull or Nothing.
					If TypeOf spParam.Value Is String Then
						' A string without wildcards still goes through LIKE and so matches only
						' the whole value.
						aMatches.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
					Else
						aMatches.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
					End If
				Next spParam
				' No ORDER BY is appended, so rows come back in whatever order the server chooses.
				If aMatches.Count > 0 Then strSql &= " WHERE " & String.Join(" AND ", aMatches.ToArray)

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)
						Using sdaDataAdapter As New SqlDataAdapter(scCommand)
							sdaDataAdapter.Fill(dsDataSet, "PosMarkdowns")
						End Using
					End Using

					scConnection.Close()
				End Using


			Catch ex As Threading.ThreadAbortException
				ttTrace.Exception(ex)
				Throw
			Catch ex As Exception
				ttTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosMarkdowns.Fill: Error retrieving data from table ""PosMarkdowns"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' 	Fill DataSet with values from table "PosMarkdowns"
	''' </summary>
	''' <param name="dsDataSet">DataSet to fill</param>
	''' <history>
	'''		Created from template 2021-04-07 11:14:16
	''' </history>
	''' -----------------------------------------------------------------------------
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
		' Combines the LIKE-or-equals filter of FillLike with the ORDER BY handling of FillSort.
		Using ttTrace As New TraceObject()
			Try

				Dim strSql As String
				Dim aMatches As New List(Of String)
				Dim spParam As SqlParameter

				strSql = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns]"
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") _
							Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' The same runtime-type test as FillLike, so a numeric value compares with "="
					' even if the column holds text.
					If TypeOf spParam.Value Is String Then
						aMatches.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
					Else
						aMatches.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
					End If
				Next spParam
				If aMatches.Count > 0 Then strSql &= " WHERE " & String.Join(" AND ", aMatches.ToArray)
				' strOrderBy is concatenated as raw SQL text, not bound as a parameter. When it is
				' Nothing or "", the clause becomes "ORDER BY (SELECT NULL)", which is valid T-SQL
				' that imposes no particular order. That way one statement shape serves both
				' cases.
				strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)


				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)
						Using sdaDataAdapter As New SqlDataAdapter(scCommand)
							sdaDataAdapter.Fill(dsDataSet, "PosMarkdowns")
						End Using
					End Using

					scConnection.Close()
				End Using


			Catch ex As Threading.ThreadAbortException
				ttTrace.Exception(ex)
				Throw
			Catch ex As Exception
				ttTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosMarkdowns.Fill: Error retrieving data from table ""PosMarkdowns"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' 	Fill DataSet with values from table "PosMarkdowns"
	''' </summary>
	''' <param name="dsDataSet">DataSet to fill</param>
	''' <param name="intPOSMarkdownID">Key value</param>
	''' <history>
	'''		Created from template 2021-04-07 11:14:16
	''' </history>
	''' -----------------------------------------------------------------------------
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet _
			, ByVal intPOSMarkdownID As Int32)
		' Reads by key on a connection of its own. The key is the only filter, and the WHERE text
		' is fixed, so no column name comes from input.
		Using ttTrace As New TraceObject()
			Try

				Dim strSql As String

				strSql = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns] WHERE [POSMarkdownID] = @POSMarkdownID"

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 60
						' AddWithValue infers an int SQL type from the Int32 argument. An id with
						' no matching row adds no rows and raises no error.
						scCommand.Parameters.AddWithValue("@POSMarkdownID", intPOSMarkdownID)
						Using sdaDataAdapter As New SqlDataAdapter(scCommand)
							sdaDataAdapter.Fill(dsDataSet, "PosMarkdowns")
						End Using
					End Using

					scConnection.Close()
				End Using


			Catch ex As Threading.ThreadAbortException
				ttTrace.Exception(ex)
				Throw
			Catch ex As Exception
				ttTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosMarkdowns.Fill: Error retrieving data from table ""PosMarkdowns"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' 	Fill DataSet with values from table "PosMarkdowns"
	''' </summary>
	''' <param name="dsDataSet">DataSet to fill</param>
	''' <param name="intPOSMarkdownID">Key value</param>
	''' <history>
	'''		Created from template 2021-04-07 11:14:16
	''' </history>
	''' -----------------------------------------------------------------------------
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet _
			, ByVal strOrderBy As String _
			, ByVal intPOSMarkdownID As Int32)
		Using ttTrace As New TraceObject()
			Try

				Dim strSql As String

				' Ordering is still appended even though only rows with this key are selected. An
				' empty strOrderBy gives "... WHERE [POSMarkdownID] = @POSMarkdownID ORDER BY
				' (SELECT NULL)".
				strSql = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns] WHERE [POSMarkdownID] = @POSMarkdownID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddWithValue("@POSMarkdownID", intPOSMarkdownID)
						Using sdaDataAdapter As New SqlDataAdapter(scCommand)
							sdaDataAdapter.Fill(dsDataSet, "PosMarkdowns")
						End Using
					End Using

					scConnection.Close()
				End Using


			Catch ex As Threading.ThreadAbortException
				ttTrace.Exception(ex)
				Throw
			Catch ex As Exception
				ttTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosMarkdowns.Fill: Error retrieving data from table ""PosMarkdowns"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' 	Fill DataSet with values from table "PosMarkdowns"
	''' </summary>
	''' <param name="dsDataSet">DataSet to fill</param>
	''' <param name="scConnection">Database connection to use</param>
	''' <history>
	'''		Created from template 2021-04-07 11:14:16
	''' </history>
	''' -----------------------------------------------------------------------------
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet _
			, ByVal scConnection As SqlConnection)
		' Unfiltered read of every row through a connection the caller supplies.
		Using ttTrace As New TraceObject()
			Try

				Dim strSql As String

				strSql = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns]"

				' The connection belongs to the caller and is not disposed here.
				' SqlDataAdapter.Fill opens a closed connection and closes it again afterwards,
				' and leaves an already open one open, so either state works.
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "PosMarkdowns")
					End Using
				End Using


			Catch ex As Threading.ThreadAbortException
				ttTrace.Exception(ex)
				Throw
			Catch ex As Exception
				ttTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosMarkdowns.Fill: Error retrieving data from table ""PosMarkdowns"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' 	Fill DataSet with values from table "PosMarkdowns"
	''' </summary>
	''' <param name="dsDataSet">DataSet to fill</param>
	''' <param name="scConnection">Database connection to use</param>
	''' <history>
	'''		Created from template 2021-04-07 11:14:16
	''' </history>
	''' -----------------------------------------------------------------------------
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet _
			, ByVal strOrderBy As String _
			, ByVal scConnection As SqlConnection)
		Using ttTrace As New TraceObject()
			Try

				Dim strSql As String

				' Every row is read, ordered by strOrderBy, or by (SELECT NULL) when it is empty.
				' The sort text is raw SQL, as in the self-connecting overloads.
				strSql = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "PosMarkdowns")
					End Using
				End Using


			Catch ex As Threading.ThreadAbortException
				ttTrace.Exception(ex)
				Throw
			Catch ex As Exception
				ttTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosMarkdowns.Fill: Error retrieving data from table ""PosMarkdowns"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' 	Fill DataSet with values from table "PosMarkdowns"
	''' </summary>
	''' <param name="dsDataSet">DataSet to fill</param>
	''' <param name="scConnection">Database connection to use</param>
	''' <history>
	'''		Created from template 2021-04-07 11:14:16
	''' </history>
	''' -----------------------------------------------------------------------------
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet _
			, ByVal scConnection As SqlConnection _
			, ByVal ParamArray aspParams() As SqlParameter)
		' Equality filter built from parameter names, run on the caller's connection instead of a
		' new one.
		Using ttTrace As New TraceObject()
			Try

				Dim strSql As String
				Dim aMatches As New List(Of String)
				Dim spParam As SqlParameter

				strSql = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns]"
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") _
							Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' Same name-to-column rule as before: "@POSMarkdownEnabled" filters
					' [POSMarkdownEnabled] by equality, whatever the value's type.
					aMatches.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
				Next spParam
				If aMatches.Count > 0 Then strSql &= " WHERE " & String.Join(" AND ", aMatches.ToArray)

				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					' The command is disposed after the read, but the caller's connection keeps
					' the open or closed state it had before the call.
					scCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "PosMarkdowns")
					End Using
				End Using


			Catch ex As Threading.ThreadAbortException
				ttTrace.Exception(ex)
				Throw
			Catch ex As Exception
				ttTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosMarkdowns.Fill: Error retrieving data from table ""PosMarkdowns"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' 	Fill DataSet with values from table "PosMarkdowns"
	''' </summary>
	''' <param name="dsDataSet">DataSet to fill</param>
	''' <param name="scConnection">Database connection to use</param>
	''' <history>
	'''		Created from template 2021-04-07 11:14:16
	''' </history>
	''' -----------------------------------------------------------------------------
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet _
			, ByVal strOrderBy As String _
			, ByVal scConnection As SqlConnection _
			, ByVal ParamArray aspParams() As SqlParameter)
		' Equality filter plus ordering on the caller's connection.
		Using ttTrace As New TraceObject()
			Try

				Dim strSql As String
				Dim aMatches As New List(Of String)
				Dim spParam As SqlParameter

				strSql = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns]"
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") _
							Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					aMatches.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
				Next spParam
				If aMatches.Count > 0 Then strSql &= " WHERE " & String.Join(" AND ", aMatches.ToArray)
				' For example, one parameter @POSMarkdownType and strOrderBy "[POSMarkdownName]"
				' yield "... WHERE [POSMarkdownType] = @POSMarkdownType ORDER BY
				' [POSMarkdownName]".
				strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "PosMarkdowns")
					End Using
				End Using


			Catch ex As Threading.ThreadAbortException
				ttTrace.Exception(ex)
				Throw
			Catch ex As Exception
				ttTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosMarkdowns.Fill: Error retrieving data from table ""PosMarkdowns"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' 	Fill DataSet with values from table "PosMarkdowns"
	''' </summary>
	''' <param name="dsDataSet">DataSet to fill</param>
	''' <param name="scConnection">Database connection to use</param>
	''' <history>
	'''		Created from template 2021-04-07 11:14:16
	''' </history>
	''' -----------------------------------------------------------------------------
	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet _
			, ByVal scConnection As SqlConnection _
			, ByVal ParamArray aspParams() As SqlParameter)
		' LIKE-or-equals filter on the caller's connection, with no ordering.
		Using ttTrace As New TraceObject()
			Try

				Dim strSql As String
				Dim aMatches As New List(Of String)
				Dim spParam As SqlParameter

				strSql = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns]"
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") _
							Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' String values use LIKE with any wildcards the caller supplies. All other
					' values use "=".
					If TypeOf spParam.Value Is String Then
						aMatches.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
					Else
						aMatches.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
					End If
				Next spParam
				If aMatches.Count > 0 Then strSql &= " WHERE " & String.Join(" AND ", aMatches.ToArray)

				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "PosMarkdowns")
					End Using
				End Using


			Catch ex As Threading.ThreadAbortException
				ttTrace.Exception(ex)
				Throw
			Catch ex As Exception
				ttTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosMarkdowns.Fill: Error retrieving data from table ""PosMarkdowns"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' 	Fill DataSet with values from table "PosMarkdowns"
	''' </summary>
	''' <param name="dsDataSet">DataSet to fill</param>
	''' <param name="scConnection">Database connection to use</param>
	''' <history>
	'''		Created from template 2021-04-07 11:14:16
	''' </history>
	''' -----------------------------------------------------------------------------
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet _
			, ByVal strOrderBy As String _
			, ByVal scConnection As SqlConnection _
			, ByVal ParamArray aspParams() As SqlParameter)
		' LIKE-or-equals filter with ordering, on the caller's connection.
		Using ttTrace As New TraceObject()
			Try

				Dim strSql As String
				Dim aMatches As New List(Of String)
				Dim spParam As SqlParameter

				strSql = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns]"
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") _
							Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					If TypeOf spParam.Value Is String Then
						aMatches.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
					Else
						aMatches.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
					End If
				Next spParam
				If aMatches.Count > 0 Then strSql &= " WHERE " & String.Join(" AND ", aMatches.ToArray)
				' An empty strOrderBy still produces a complete statement through the (SELECT
				' NULL) fallback.
				strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "PosMarkdowns")
					End Using
				End Using


			Catch ex As Threading.ThreadAbortException
				ttTrace.Exception(ex)
				Throw
			Catch ex As Exception
				ttTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosMarkdowns.Fill: Error retrieving data from table ""PosMarkdowns"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' 	Fill DataSet with values from table "PosMarkdowns"
	''' </summary>
	''' <param name="dsDataSet">DataSet to fill</param>
	''' <param name="scConnection">Database connection to use</param>
	''' <param name="intPOSMarkdownID">Key value</param>
	''' <history>
	'''		Created from template 2021-04-07 11:14:16
	''' </history>
	''' -----------------------------------------------------------------------------
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet _
			, ByVal scConnection As SqlConnection _
			, ByVal intPOSMarkdownID As Int32)
		' Keyed read on the caller's connection. The connection is not opened, closed or disposed
		' here.
		Using ttTrace As New TraceObject()
			Try

				Dim strSql As String

				strSql = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns] WHERE [POSMarkdownID] = @POSMarkdownID"

				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					' The key is bound as an int parameter. A missing id adds no rows.
					scCommand.Parameters.AddWithValue("@POSMarkdownID", intPOSMarkdownID)
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "PosMarkdowns")
					End Using
				End Using


			Catch ex As Threading.ThreadAbortException
				ttTrace.Exception(ex)
				Throw
			Catch ex As Exception
				ttTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosMarkdowns.Fill: Error retrieving data from table ""PosMarkdowns"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' 	Fill DataSet with values from table "PosMarkdowns"
	''' </summary>
	''' <param name="dsDataSet">DataSet to fill</param>
	''' <param name="scConnection">Database connection to use</param>
	''' <param name="intPOSMarkdownID">Key value</param>
	''' <history>
	'''		Created from template 2021-04-07 11:14:16
	''' </history>
	''' -----------------------------------------------------------------------------
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet _
			, ByVal strOrderBy As String _
			, ByVal scConnection As SqlConnection _
			, ByVal intPOSMarkdownID As Int32)
		Using ttTrace As New TraceObject()
			Try

				Dim strSql As String

				' The key filter and the ORDER BY are written into one string, with the same
				' (SELECT NULL) fallback for an empty sort text.
				strSql = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns] WHERE [POSMarkdownID] = @POSMarkdownID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@POSMarkdownID", intPOSMarkdownID)
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "PosMarkdowns")
					End Using
				End Using


			Catch ex As Threading.ThreadAbortException
				ttTrace.Exception(ex)
				Throw
			Catch ex As Exception
				ttTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosMarkdowns.Fill: Error retrieving data from table ""PosMarkdowns"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' 	Fill DataSet with values from table "PosMarkdowns"
	''' </summary>
	''' <param name="dsDataSet">DataSet to fill</param>
	''' <param name="scConnection">Database connection to use</param>
	''' <param name="stTransaction">Database transaction to use</param>
	''' <history>
	'''		Created from template 2021-04-07 11:14:16
	''' </history>
	''' -----------------------------------------------------------------------------
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet _
			, ByVal scConnection As SqlConnection _
			, ByVal stTransaction As SqlTransaction)
		' Unfiltered read that runs inside a transaction the caller already holds.
		Using ttTrace As New TraceObject()
			Try

				Dim strSql As String

				strSql = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns]"

				' The transaction is passed to the command because SqlClient refuses to run a
				' command on a connection with a pending local transaction unless the command's
				' Transaction is that transaction. stTransaction must belong to scConnection and
				' still be active. The read then sees the transaction's own uncommitted changes.
				Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "PosMarkdowns")
					End Using
				End Using


			Catch ex As Threading.ThreadAbortException
				ttTrace.Exception(ex)
				Throw
			Catch ex As Exception
				ttTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosMarkdowns.Fill: Error retrieving data from table ""PosMarkdowns"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' 	Fill DataSet with values from table "PosMarkdowns"
	''' </summary>
	''' <param name="dsDataSet">DataSet to fill</param>
	''' <param name="scConnection">Database connection to use</param>
	''' <param name="stTransaction">Database transaction to use</param>
	''' <history>
	'''		Created from template 2021-04-07 11:14:16
	''' </history>
	''' -----------------------------------------------------------------------------
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet _
			, ByVal strOrderBy As String _
			, ByVal scConnection As SqlConnection _
			, ByVal stTransaction As SqlTransaction)
		Using ttTrace As New TraceObject()
			Try

				Dim strSql As String

				' The same ordered, unfiltered SELECT as the connection-only FillSort, with an
				' empty strOrderBy falling back to (SELECT NULL).
				strSql = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Enlisting the command in stTransaction lets this sorted read run on a connection
				' that is mid-transaction, as in the transaction Fill above.
				Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "PosMarkdowns")
					End Using
				End Using


			Catch ex As Threading.ThreadAbortException
				ttTrace.Exception(ex)
				Throw
			Catch ex As Exception
				ttTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosMarkdowns.Fill: Error retrieving data from table ""PosMarkdowns"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

#End Region

End Class

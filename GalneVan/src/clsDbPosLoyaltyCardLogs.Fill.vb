' Loads rows of the PosLoyaltyCardLogs table into a caller's DataSet, and deletes rows by
' CardLogID. Each Fill-family method builds a SELECT over the same eight columns. It may add a
' WHERE clause built from the names of the supplied SqlParameters or from a single Guid key, and
' it may add an ORDER BY checked by ValidateCardLogOrderBy. It then runs the query through a
' SqlDataAdapter into a DataTable named PosLoyaltyCardLogs. The overloads vary in three ways: a
' parameter filter or a fixed CardLogID key, equality or LIKE for string values, and with or
' without the caller's SqlTransaction. Every Fill overload and Delete reports failures to a
' modPerformance.TraceObject before rethrowing, and Delete opens its own connection from
' modGlobals.g_strConnectionString instead of using one from the caller.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Partial Public NotInheritable Class clsDbPosLoyaltyCardLogs

	' Columns that may be named in a sort order
	Private Shared ReadOnly s_astrCardLogOrderByColumns As String() = {"CardLogID", "CardID", "CardLogTimestamp", "SaleID", "CardLogDollarsEarned", "CardLogPointsEarned", "CardLogDollarsRedeemed", "CardLogPointsRedeemed"}

	' ********************************************************************************
	'   Checks that a sort order only names this table's columns
	' ********************************************************************************
	Private Shared Function ValidateCardLogOrderBy(ByVal strOrderBy As String) As String
		' Each comma-separated item is checked on its own, and the first item that fails stops the
		' loop with an exception; on success the caller's original text is returned unchanged,
		' with its spacing and brackets, rather than a rebuilt string.
		Dim strItem As String
		Dim rxMatch As Match
		' Nothing becomes an empty string, which Split turns into a single empty item; that item
		' cannot match because the pattern needs at least one word character, so a missing or
		' empty sort order throws instead of leaving a bare ORDER BY.
		For Each strItem In If(strOrderBy, "").Split(","c)
			' The pattern allows an optional table prefix with or without brackets, then a column
			' name captured as group 2, then an optional ASC or DESC, with whitespace around each
			' item. Example: " [PosLoyaltyCardLogs].[CardID] desc" matches with group 2 = CardID
			' because of IgnoreCase, while "CardID ASC NULLS" or "CardID+1" do not match at all.
			rxMatch = Regex.Match(strItem, "^\s*(\[?PosLoyaltyCardLogs\]?\.)?\[?(\w+)\]?(\s+(ASC|DESC))?\s*$", RegexOptions.IgnoreCase)
			' Group 2 is compared, ignoring case, against the eight names in
			' s_astrCardLogOrderByColumns, so "cardlogtimestamp" passes while a column of another
			' table, an expression or a function call fails. A column added to the SELECT lists
			' below cannot be sorted on until it is also added to that array.
			If Not rxMatch.Success OrElse Not s_astrCardLogOrderByColumns.Contains(rxMatch.Groups(2).Value, StringComparer.OrdinalIgnoreCase) Then
				' The message quotes the whole input string. Inside the Fill methods this
				' exception is caught by their general handler and reaches the caller wrapped in
				' ApplicationException, with this one as InnerException.
				Throw New ArgumentException("Invalid sort order: " & strOrderBy)
			End If
		Next
		' Every item has already matched the pattern, so the returned text holds only column names
		' from the list, optional table prefixes, brackets, ASC or DESC, commas and whitespace
		' when it is concatenated after ORDER BY.
		Return strOrderBy
	End Function

	' ********************************************************************************
	'   PosLoyaltyCardLogs_Fill
	' ********************************************************************************
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
		' Selects rows whose columns equal all supplied parameters, on the caller's connection
		' with no transaction. SqlDataAdapter.Fill opens the connection itself if it is closed and
		' returns it to that state afterwards. The rows go into the DataTable named
		' PosLoyaltyCardLogs in dsDataSet, which is created if absent and added to otherwise. The
		' Using block disposes the trace object on every exit, normal or exceptional.
		Using po_TraceObject As New modPerformance.TraceObject()
			Try
				' Declarations
				Dim strSelectQuery As String
				' Holds one condition string per parameter; an empty ParamArray leaves the list
				' empty, and the query then returns every row of the table.
				Dim apl_strWhereStatements As List(Of String)
				' The loop variable is declared here because the For Each below has no As clause.
				Dim sp_Param As SqlClient.SqlParameter

				' Add the where clauses, if there are any
				apl_strWhereStatements = New List(Of String)()
				' --------------------------------------------------------------------------------
				' Build queries
				' --------------------------------------------------------------------------------
				' SELECT Query
				strSelectQuery = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs]"
				' Add the where statements
				For Each sp_Param In aspParams
					' The column name is derived from the parameter name, so the leading '@' is
					' needed both to form a valid SQL parameter reference and to be stripped off
					' again; a name such as "CardID" is rejected before any SQL is built.
					If Not sp_Param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp_Param.ParameterName)
					' Example: a parameter named "@CardID" yields "[CardID] = @CardID". Trim
					' removes '@' from both ends of the name, and the parameter's value never
					' enters the text; it is bound separately below.
					apl_strWhereStatements.Add("[" & sp_Param.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp_Param.ParameterName)
				Next
				' With parameters @CardID and @SaleID the query ends in " WHERE [CardID] = @CardID
				' AND [SaleID] = @SaleID"; with none, the WHERE keyword is left out entirely.
				If apl_strWhereStatements.Count > 0 Then
					strSelectQuery = strSelectQuery & " WHERE " & Join(apl_strWhereStatements.ToArray(), " AND ")
				End If

				' --------------------------------------------------------------------------------
				' Query table and fill dataset
				' --------------------------------------------------------------------------------
				' Select information
				Using dbCommand As New SqlClient.SqlCommand(strSelectQuery, scConnection)
					' Command timeout
					dbCommand.CommandTimeout = 60
					' The same parameter objects whose names went into the WHERE text are bound
					' here, so each placeholder has exactly one value. A SqlParameter can belong
					' to only one SqlParameterCollection at a time, so the objects passed in must
					' not already be attached to another command.
					dbCommand.Parameters.AddRange(aspParams)
					' Create adapter
					Using adDatabase As New SqlClient.SqlDataAdapter(dbCommand)
						' Fill the dataset
						adDatabase.Fill(dsDataSet, "PosLoyaltyCardLogs")
					End Using
				End Using
			Catch threadAbort_ex As Threading.ThreadAbortException
				' ThreadAbortException is caught first so that it is logged and rethrown with its
				' own type instead of being wrapped; this handler must stay ahead of the general
				' Exception handler, which would otherwise take it.
				po_TraceObject.Exception(threadAbort_ex)
				Throw
			Catch ex As Exception
				' Every other failure is logged here, including SQL errors, the 60-second timeout
				' and the '@' check above.
				po_TraceObject.Exception(ex)
				' The rethrown ApplicationException appends the original message and keeps the
				' original exception as InnerException, so callers can still inspect the
				' underlying SqlException.
				Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Fill: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	' ********************************************************************************
	'   PosLoyaltyCardLogs_FillSort
	' ********************************************************************************
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
		' Filters by parameter equality in the same way as the parameter Fill, then appends a
		' validated ORDER BY. A sort order is required, since ValidateCardLogOrderBy rejects
		' Nothing and empty strings.
		Using po_TraceObject As New modPerformance.TraceObject()
			Try
				' Declarations
				Dim strSelectQuery As String
				' Filled by the same name-to-column rule as in Fill: one "[name] = @name" entry
				' per parameter.
				Dim apl_strWhereStatements As List(Of String)
				Dim sp_Param As SqlClient.SqlParameter

				' Add the where clauses, if there are any
				apl_strWhereStatements = New List(Of String)()
				' --------------------------------------------------------------------------------
				' Build queries
				' --------------------------------------------------------------------------------
				' SELECT Query
				strSelectQuery = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs]"
				' Add the where statements
				For Each sp_Param In aspParams
					' A missing '@' throws here before the sort order is checked, so a bad
					' parameter name is reported ahead of a bad sort order.
					If Not sp_Param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp_Param.ParameterName)
					' Example: "@SaleID" gives "[SaleID] = @SaleID".
					apl_strWhereStatements.Add("[" & sp_Param.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp_Param.ParameterName)
				Next
				' No parameters means no WHERE, and the ORDER BY below then sorts the whole table.
				If apl_strWhereStatements.Count > 0 Then
					strSelectQuery = strSelectQuery & " WHERE " & Join(apl_strWhereStatements.ToArray(), " AND ")
				End If
				' ORDER BY is appended after WHERE, as SQL clause order requires. Example:
				' strOrderBy "CardLogTimestamp DESC" with one parameter @CardID gives "... WHERE
				' [CardID] = @CardID ORDER BY CardLogTimestamp DESC". Validation runs before the
				' command is created, so a rejected sort order never reaches the server.
				strSelectQuery = strSelectQuery & " ORDER BY " & ValidateCardLogOrderBy(strOrderBy)

				' --------------------------------------------------------------------------------
				' Query table and fill dataset
				' --------------------------------------------------------------------------------
				' Select information
				Using dbCommand As New SqlClient.SqlCommand(strSelectQuery, scConnection)
					' Command timeout
					dbCommand.CommandTimeout = 60
					' Binding comes after the text is complete; the parameter names in the text
					' and in the collection are the same objects' names, so they cannot drift
					' apart.
					dbCommand.Parameters.AddRange(aspParams)
					' Create adapter
					Using adDatabase As New SqlClient.SqlDataAdapter(dbCommand)
						' Fill the dataset
						adDatabase.Fill(dsDataSet, "PosLoyaltyCardLogs")
					End Using
				End Using
			Catch threadAbort_ex As Threading.ThreadAbortException
				' Logged, then rethrown with its own type, unwrapped.
				po_TraceObject.Exception(threadAbort_ex)
				Throw
			Catch ex As Exception
				' This includes the ArgumentException from ValidateCardLogOrderBy, which is
				' wrapped in the same way as a database error.
				po_TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Fill: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	' ********************************************************************************
	'   PosLoyaltyCardLogs_FillLike
	' ********************************************************************************
	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
		' Like the parameter Fill, except that string-valued parameters are compared with LIKE, so
		' wildcards inside the value itself control the match.
		Using po_TraceObject As New modPerformance.TraceObject()
			Try
				' Declarations
				Dim strSelectQuery As String
				' Conditions are chosen per parameter, so one call can mix LIKE and '=' entries
				' joined by AND.
				Dim apl_strWhereStatements As List(Of String)
				Dim sp_Param As SqlClient.SqlParameter

				' Add the where clauses, if there are any
				apl_strWhereStatements = New List(Of String)()
				' --------------------------------------------------------------------------------
				' Build queries
				' --------------------------------------------------------------------------------
				' SELECT Query
				strSelectQuery = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs]"
				' Add the where statements
				For Each sp_Param In aspParams
					' The '@' check runs before the operator is chosen, so a bad name fails
					' whatever its value type.
					If Not sp_Param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp_Param.ParameterName)
					' The operator depends on the runtime type of Value: a String gives LIKE, and
					' anything else, including Nothing, DBNull, a Guid or a number, gives '='.
					' Example: @SaleID holding "12%" gives "[SaleID] LIKE @SaleID", while the same
					' parameter holding an Integer gives "[SaleID] = @SaleID".
					If TypeOf sp_Param.Value Is String Then
						' No wildcards are added here; callers who want partial matches must put %
						' or _ into the string value themselves.
						apl_strWhereStatements.Add("[" & sp_Param.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sp_Param.ParameterName)
					Else
						' Non-string values keep plain equality, exactly as in Fill.
						apl_strWhereStatements.Add("[" & sp_Param.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp_Param.ParameterName)
					End If
				Next
				' The joined conditions read, for example, " WHERE [CardID] = @CardID AND [SaleID]
				' LIKE @SaleID".
				If apl_strWhereStatements.Count > 0 Then
					strSelectQuery = strSelectQuery & " WHERE " & Join(apl_strWhereStatements.ToArray(), " AND ")
				End If

				' --------------------------------------------------------------------------------
				' Query table and fill dataset
				' --------------------------------------------------------------------------------
				' Select information
				Using dbCommand As New SqlClient.SqlCommand(strSelectQuery, scConnection)
					' Command timeout
					dbCommand.CommandTimeout = 60
					' Binding is the same as in the equality version; only the operator in the
					' text differs, so any wildcard characters in the value are interpreted by the
					' server, not escaped.
					dbCommand.Parameters.AddRange(aspParams)
					' Create adapter
					Using adDatabase As New SqlClient.SqlDataAdapter(dbCommand)
						' Fill the dataset
						adDatabase.Fill(dsDataSet, "PosLoyaltyCardLogs")
					End Using
				End Using
			Catch threadAbort_ex As Threading.ThreadAbortException
				' Logged and rethrown without wrapping.
				po_TraceObject.Exception(threadAbort_ex)
				Throw
			Catch ex As Exception
				' Other failures are logged and wrapped as in the other overloads.
				po_TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Fill: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	' ********************************************************************************
	'   PosLoyaltyCardLogs_FillLikeSort
	' ********************************************************************************
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
		' Combines FillLike's per-parameter choice of operator with FillSort's validated ORDER BY,
		' on the caller's connection without a transaction.
		Using po_TraceObject As New modPerformance.TraceObject()
			Try
				' Declarations
				Dim strSelectQuery As String
				' Gets LIKE entries for string values and '=' entries for all others.
				Dim apl_strWhereStatements As List(Of String)
				Dim sp_Param As SqlClient.SqlParameter

				' Add the where clauses, if there are any
				apl_strWhereStatements = New List(Of String)()
				' --------------------------------------------------------------------------------
				' Build queries
				' --------------------------------------------------------------------------------
				' SELECT Query
				strSelectQuery = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs]"
				' Add the where statements
				For Each sp_Param In aspParams
					' The '@' check runs before the sort order is validated.
					If Not sp_Param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp_Param.ParameterName)
					' As in FillLike, only a String Value switches the condition to LIKE.
					If TypeOf sp_Param.Value Is String Then
						apl_strWhereStatements.Add("[" & sp_Param.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sp_Param.ParameterName)
					Else
						apl_strWhereStatements.Add("[" & sp_Param.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp_Param.ParameterName)
					End If
				Next
				' An empty parameter set skips WHERE but still sorts.
				If apl_strWhereStatements.Count > 0 Then
					strSelectQuery = strSelectQuery & " WHERE " & Join(apl_strWhereStatements.ToArray(), " AND ")
				End If
				' The sort is appended only after all conditions are joined; appending it earlier
				' would place ORDER BY before WHERE and make the SQL invalid.
				strSelectQuery = strSelectQuery & " ORDER BY " & ValidateCardLogOrderBy(strOrderBy)

				' --------------------------------------------------------------------------------
				' Query table and fill dataset
				' --------------------------------------------------------------------------------
				' Select information
				Using dbCommand As New SqlClient.SqlCommand(strSelectQuery, scConnection)
					' Command timeout
					dbCommand.CommandTimeout = 60
					' Parameters are bound after the text, including ORDER BY, is fully built and
					' validated.
					dbCommand.Parameters.AddRange(aspParams)
					' Create adapter
					Using adDatabase As New SqlClient.SqlDataAdapter(dbCommand)
						' Fill the dataset
						adDatabase.Fill(dsDataSet, "PosLoyaltyCardLogs")
					End Using
				End Using
			Catch threadAbort_ex As Threading.ThreadAbortException
				' Logged, then rethrown with its original type.
				po_TraceObject.Exception(threadAbort_ex)
				Throw
			Catch ex As Exception
				' Sort-order, name and database errors all leave here as ApplicationException.
				po_TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Fill: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	' ********************************************************************************
	'   PosLoyaltyCardLogs_Fill
	' ********************************************************************************
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal guidCardLogID As System.Guid)
		' Loads the rows whose CardLogID equals the given Guid; if nothing matches, no rows are
		' added and no error is raised. The query text is fixed, so there is no parameter-name
		' check and no dynamic WHERE.
		Using po_TraceObject As New modPerformance.TraceObject()
			Try
				' Only the SELECT text is needed; the single parameter is added directly to the
				' command below.
				Dim strSelectQuery As String

				' --------------------------------------------------------------------------------
				' Build queries
				' --------------------------------------------------------------------------------
				' SELECT Query
				strSelectQuery = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs] WHERE [CardLogID] = @CardLogID"

				' --------------------------------------------------------------------------------
				' Query table and fill dataset
				' --------------------------------------------------------------------------------
				' Select information
				Using dbCommand As New SqlClient.SqlCommand(strSelectQuery, scConnection)
					' Command timeout
					dbCommand.CommandTimeout = 60
					' AddWithValue infers the SQL type from the Guid value, so the key is bound as
					' uniqueidentifier.
					dbCommand.Parameters.AddWithValue("@CardLogID", guidCardLogID)
					' Create adapter
					Using adDatabase As New SqlClient.SqlDataAdapter(dbCommand)
						' Fill the dataset
						adDatabase.Fill(dsDataSet, "PosLoyaltyCardLogs")
					End Using
				End Using
			Catch threadAbort_ex As Threading.ThreadAbortException
				' Logged, then rethrown unwrapped.
				po_TraceObject.Exception(threadAbort_ex)
				Throw
			Catch ex As Exception
				' Other errors are logged and wrapped with the original as InnerException.
				po_TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Fill: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	' ********************************************************************************
	'   PosLoyaltyCardLogs_FillSort
	' ********************************************************************************
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal guidCardLogID As System.Guid)
		' Same key lookup as the Guid Fill, with a validated ORDER BY appended after the fixed
		' WHERE.
		Using po_TraceObject As New modPerformance.TraceObject()
			Try
				' The sort order is validated while this text is built inside the Try, so an
				' invalid value is caught below and wrapped like any other failure.
				Dim strSelectQuery As String

				' --------------------------------------------------------------------------------
				' Build queries
				' --------------------------------------------------------------------------------
				' SELECT Query
				strSelectQuery = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs] WHERE [CardLogID] = @CardLogID ORDER BY " & ValidateCardLogOrderBy(strOrderBy)

				' --------------------------------------------------------------------------------
				' Query table and fill dataset
				' --------------------------------------------------------------------------------
				' Select information
				Using dbCommand As New SqlClient.SqlCommand(strSelectQuery, scConnection)
					' Command timeout
					dbCommand.CommandTimeout = 60
					' The only bound value is the key; the ORDER BY text holds no parameters.
					dbCommand.Parameters.AddWithValue("@CardLogID", guidCardLogID)
					' Create adapter
					Using adDatabase As New SqlClient.SqlDataAdapter(dbCommand)
						' Fill the dataset
						adDatabase.Fill(dsDataSet, "PosLoyaltyCardLogs")
					End Using
				End Using
			Catch threadAbort_ex As Threading.ThreadAbortException
				' Logged, then rethrown with its own type.
				po_TraceObject.Exception(threadAbort_ex)
				Throw
			Catch ex As Exception
				' Includes the ArgumentException from a rejected sort order.
				po_TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Fill: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	' ********************************************************************************
	'   PosLoyaltyCardLogs_Fill
	' ********************************************************************************
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)
		' Reads the whole table, with no WHERE, inside the caller's transaction. A SqlCommand run
		' on a connection that has a pending local transaction must be given that transaction,
		' which is why these overloads pass stTransaction to the command; stTransaction must
		' belong to scConnection.
		Using po_TraceObject As New modPerformance.TraceObject()
			Try
				' No filter and no parameters, so the text is the bare eight-column SELECT.
				Dim strSelectQuery As String

				' --------------------------------------------------------------------------------
				' Build queries
				' --------------------------------------------------------------------------------
				' SELECT Query
				strSelectQuery = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs]"

				' --------------------------------------------------------------------------------
				' Query table and fill dataset
				' --------------------------------------------------------------------------------
				' Select information
				Using dbCommand As New SqlClient.SqlCommand(strSelectQuery, scConnection, stTransaction)
					' Command timeout
					dbCommand.CommandTimeout = 60
					' Create adapter
					Using adDatabase As New SqlClient.SqlDataAdapter(dbCommand)
						' Fill the dataset
						adDatabase.Fill(dsDataSet, "PosLoyaltyCardLogs")
					End Using
				End Using
			Catch threadAbort_ex As Threading.ThreadAbortException
				' Logged, then rethrown unwrapped; the transaction is left for the caller to
				' commit or roll back.
				po_TraceObject.Exception(threadAbort_ex)
				Throw
			Catch ex As Exception
				' Failures are wrapped, but the transaction itself is not touched here.
				po_TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Fill: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	' ********************************************************************************
	'   PosLoyaltyCardLogs_FillSort
	' ********************************************************************************
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)
		' Reads and sorts the whole table inside the caller's transaction; the command has no
		' bound values.
		Using po_TraceObject As New modPerformance.TraceObject()
			Try
				' The query depends only on strOrderBy, which must name at least one listed
				' column.
				Dim strSelectQuery As String

				' --------------------------------------------------------------------------------
				' Build queries
				' --------------------------------------------------------------------------------
				' SELECT Query
				strSelectQuery = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs] ORDER BY " & ValidateCardLogOrderBy(strOrderBy)

				' --------------------------------------------------------------------------------
				' Query table and fill dataset
				' --------------------------------------------------------------------------------
				' Select information
				Using dbCommand As New SqlClient.SqlCommand(strSelectQuery, scConnection, stTransaction)
					' Command timeout
					dbCommand.CommandTimeout = 60
					' Create adapter
					Using adDatabase As New SqlClient.SqlDataAdapter(dbCommand)
						' Fill the dataset
						adDatabase.Fill(dsDataSet, "PosLoyaltyCardLogs")
					End Using
				End Using
			Catch threadAbort_ex As Threading.ThreadAbortException
				' Logged, then rethrown with its own type.
				po_TraceObject.Exception(threadAbort_ex)
				Throw
			Catch ex As Exception
				' Includes a rejected sort order, wrapped in ApplicationException.
				po_TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Fill: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	' ********************************************************************************
	'   PosLoyaltyCardLogs_Fill
	' ********************************************************************************
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
		' Parameter-equality filter run inside the caller's transaction; the text is built in the
		' same way as in the non-transaction version, and only the command constructor differs.
		Using po_TraceObject As New modPerformance.TraceObject()
			Try
				' Declarations
				Dim strSelectQuery As String
				' An empty ParamArray yields no conditions, so every row is read within the
				' transaction.
				Dim apl_strWhereStatements As List(Of String)
				Dim sp_Param As SqlClient.SqlParameter

				' Add the where clauses, if there are any
				apl_strWhereStatements = New List(Of String)()
				' --------------------------------------------------------------------------------
				' Build queries
				' --------------------------------------------------------------------------------
				' SELECT Query
				strSelectQuery = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs]"
				' Add the where statements
				For Each sp_Param In aspParams
					' A missing '@' stops the call before any command is created on the
					' transaction's connection.
					If Not sp_Param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp_Param.ParameterName)
					' Example: "@CardID" gives "[CardID] = @CardID".
					apl_strWhereStatements.Add("[" & sp_Param.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp_Param.ParameterName)
				Next
				' The conditions are joined with AND, so every parameter must match for a row to
				' be returned.
				If apl_strWhereStatements.Count > 0 Then
					strSelectQuery = strSelectQuery & " WHERE " & Join(apl_strWhereStatements.ToArray(), " AND ")
				End If

				' --------------------------------------------------------------------------------
				' Query table and fill dataset
				' --------------------------------------------------------------------------------
				' Select information
				Using dbCommand As New SqlClient.SqlCommand(strSelectQuery, scConnection, stTransaction)
					' Command timeout
					dbCommand.CommandTimeout = 60
					' Each object must not already belong to another command's parameter
					' collection.
					dbCommand.Parameters.AddRange(aspParams)
					' Create adapter
					Using adDatabase As New SqlClient.SqlDataAdapter(dbCommand)
						' Fill the dataset
						adDatabase.Fill(dsDataSet, "PosLoyaltyCardLogs")
					End Using
				End Using
			Catch threadAbort_ex As Threading.ThreadAbortException
				' Logged, then rethrown unwrapped.
				po_TraceObject.Exception(threadAbort_ex)
				Throw
			Catch ex As Exception
				' Wrapped with the original exception kept as InnerException.
				po_TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Fill: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	' ********************************************************************************
	'   PosLoyaltyCardLogs_FillSort
	' ********************************************************************************
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
		' Equality filter plus a validated ORDER BY, inside the caller's transaction.
		Using po_TraceObject As New modPerformance.TraceObject()
			Try
				' Declarations
				Dim strSelectQuery As String
				' Gets one "[name] = @name" entry per parameter.
				Dim apl_strWhereStatements As List(Of String)
				Dim sp_Param As SqlClient.SqlParameter

				' Add the where clauses, if there are any
				apl_strWhereStatements = New List(Of String)()
				' --------------------------------------------------------------------------------
				' Build queries
				' --------------------------------------------------------------------------------
				' SELECT Query
				strSelectQuery = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs]"
				' Add the where statements
				For Each sp_Param In aspParams
					' The '@' check runs before the sort order is validated.
					If Not sp_Param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp_Param.ParameterName)
					' The column name comes from the parameter name with '@' trimmed from both
					' ends.
					apl_strWhereStatements.Add("[" & sp_Param.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp_Param.ParameterName)
				Next
				' No parameters gives a sorted read of the whole table.
				If apl_strWhereStatements.Count > 0 Then
					strSelectQuery = strSelectQuery & " WHERE " & Join(apl_strWhereStatements.ToArray(), " AND ")
				End If
				' Appended after WHERE; ValidateCardLogOrderBy throws for Nothing, empty strings
				' and unlisted columns.
				strSelectQuery = strSelectQuery & " ORDER BY " & ValidateCardLogOrderBy(strOrderBy)

				' --------------------------------------------------------------------------------
				' Query table and fill dataset
				' --------------------------------------------------------------------------------
				' Select information
				Using dbCommand As New SqlClient.SqlCommand(strSelectQuery, scConnection, stTransaction)
					' Command timeout
					dbCommand.CommandTimeout = 60
					' Bound after the full text is built.
					dbCommand.Parameters.AddRange(aspParams)
					' Create adapter
					Using adDatabase As New SqlClient.SqlDataAdapter(dbCommand)
						' Fill the dataset
						adDatabase.Fill(dsDataSet, "PosLoyaltyCardLogs")
					End Using
				End Using
			Catch threadAbort_ex As Threading.ThreadAbortException
				' Logged, then rethrown with its own type.
				po_TraceObject.Exception(threadAbort_ex)
				Throw
			Catch ex As Exception
				' Sort-order and database errors are wrapped in the same way.
				po_TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Fill: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	' ********************************************************************************
	'   PosLoyaltyCardLogs_FillLike
	' ********************************************************************************
	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
		' Per-parameter choice of LIKE or '=' inside the caller's transaction, with no sort.
		Using po_TraceObject As New modPerformance.TraceObject()
			Try
				' Declarations
				Dim strSelectQuery As String
				' Can mix LIKE entries for strings and '=' entries for other values.
				Dim apl_strWhereStatements As List(Of String)
				Dim sp_Param As SqlClient.SqlParameter

				' Add the where clauses, if there are any
				apl_strWhereStatements = New List(Of String)()
				' --------------------------------------------------------------------------------
				' Build queries
				' --------------------------------------------------------------------------------
				' SELECT Query
				strSelectQuery = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs]"
				' Add the where statements
				For Each sp_Param In aspParams
					' The name check runs first, whatever the value's type.
					If Not sp_Param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp_Param.ParameterName)
					' Only a runtime String value selects LIKE; Nothing and DBNull fall through to
					' '='.
					If TypeOf sp_Param.Value Is String Then
						' Wildcards must already be in the value; none are added here.
						apl_strWhereStatements.Add("[" & sp_Param.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sp_Param.ParameterName)
					Else
						' Non-string values use plain equality.
						apl_strWhereStatements.Add("[" & sp_Param.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp_Param.ParameterName)
					End If
				Next
				' The conditions are joined with AND.
				If apl_strWhereStatements.Count > 0 Then
					strSelectQuery = strSelectQuery & " WHERE " & Join(apl_strWhereStatements.ToArray(), " AND ")
				End If

				' --------------------------------------------------------------------------------
				' Query table and fill dataset
				' --------------------------------------------------------------------------------
				' Select information
				Using dbCommand As New SqlClient.SqlCommand(strSelectQuery, scConnection, stTransaction)
					' Command timeout
					dbCommand.CommandTimeout = 60
					' The values are bound unescaped, so % and _ in strings act as patterns.
					dbCommand.Parameters.AddRange(aspParams)
					' Create adapter
					Using adDatabase As New SqlClient.SqlDataAdapter(dbCommand)
						' Fill the dataset
						adDatabase.Fill(dsDataSet, "PosLoyaltyCardLogs")
					End Using
				End Using
			Catch threadAbort_ex As Threading.ThreadAbortException
				' Logged, then rethrown unwrapped.
				po_TraceObject.Exception(threadAbort_ex)
				Throw
			Catch ex As Exception
				' Wrapped with the original as InnerException.
				po_TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Fill: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	' ********************************************************************************
	'   PosLoyaltyCardLogs_FillLikeSort
	' ********************************************************************************
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
		' FillLike's operator choice plus a validated ORDER BY, inside the caller's transaction.
		Using po_TraceObject As New modPerformance.TraceObject()
			Try
				' Declarations
				Dim strSelectQuery As String
				' Gets LIKE or '=' entries according to each value's type.
				Dim apl_strWhereStatements As List(Of String)
				Dim sp_Param As SqlClient.SqlParameter

				' Add the where clauses, if there are any
				apl_strWhereStatements = New List(Of String)()
				' --------------------------------------------------------------------------------
				' Build queries
				' --------------------------------------------------------------------------------
				' SELECT Query
				strSelectQuery = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs]"
				' Add the where statements
				For Each sp_Param In aspParams
					' The '@' check runs before the sort order is validated.
					If Not sp_Param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp_Param.ParameterName)
					' A String Value gives LIKE; every other value gives '='.
					If TypeOf sp_Param.Value Is String Then
						apl_strWhereStatements.Add("[" & sp_Param.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sp_Param.ParameterName)
					Else
						apl_strWhereStatements.Add("[" & sp_Param.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp_Param.ParameterName)
					End If
				Next
				' An empty parameter set skips WHERE but still sorts.
				If apl_strWhereStatements.Count > 0 Then
					strSelectQuery = strSelectQuery & " WHERE " & Join(apl_strWhereStatements.ToArray(), " AND ")
				End If
				' Must follow the joined conditions so that ORDER BY lands after WHERE.
				strSelectQuery = strSelectQuery & " ORDER BY " & ValidateCardLogOrderBy(strOrderBy)

				' --------------------------------------------------------------------------------
				' Query table and fill dataset
				' --------------------------------------------------------------------------------
				' Select information
				Using dbCommand As New SqlClient.SqlCommand(strSelectQuery, scConnection, stTransaction)
					' Command timeout
					dbCommand.CommandTimeout = 60
					' Bound after the text, including ORDER BY, is final.
					dbCommand.Parameters.AddRange(aspParams)
					' Create adapter
					Using adDatabase As New SqlClient.SqlDataAdapter(dbCommand)
						' Fill the dataset
						adDatabase.Fill(dsDataSet, "PosLoyaltyCardLogs")
					End Using
				End Using
			Catch threadAbort_ex As Threading.ThreadAbortException
				' Logged, then rethrown with its own type.
				po_TraceObject.Exception(threadAbort_ex)
				Throw
			Catch ex As Exception
				' Invalid sort orders and database errors are both wrapped here.
				po_TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Fill: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	' ********************************************************************************
	'   PosLoyaltyCardLogs_Fill
	' ********************************************************************************
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidCardLogID As System.Guid)
		' Key lookup by CardLogID inside the caller's transaction; if no row matches, nothing is
		' added and no error is raised.
		Using po_TraceObject As New modPerformance.TraceObject()
			Try
				' The text is fixed, so the only input is the Guid bound below.
				Dim strSelectQuery As String

				' --------------------------------------------------------------------------------
				' Build queries
				' --------------------------------------------------------------------------------
				' SELECT Query
				strSelectQuery = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs] WHERE [CardLogID] = @CardLogID"

				' --------------------------------------------------------------------------------
				' Query table and fill dataset
				' --------------------------------------------------------------------------------
				' Select information
				Using dbCommand As New SqlClient.SqlCommand(strSelectQuery, scConnection, stTransaction)
					' Command timeout
					dbCommand.CommandTimeout = 60
					' Bound as uniqueidentifier, the type AddWithValue infers from a Guid.
					dbCommand.Parameters.AddWithValue("@CardLogID", guidCardLogID)
					' Create adapter
					Using adDatabase As New SqlClient.SqlDataAdapter(dbCommand)
						' Fill the dataset
						adDatabase.Fill(dsDataSet, "PosLoyaltyCardLogs")
					End Using
				End Using
			Catch threadAbort_ex As Threading.ThreadAbortException
				' Logged, then rethrown unwrapped.
				po_TraceObject.Exception(threadAbort_ex)
				Throw
			Catch ex As Exception
				' Wrapped with the original as InnerException.
				po_TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Fill: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

    ' ********************************************************************************
    '   PosLoyaltyCardLogs_Delete
    ' ********************************************************************************
    Friend Shared Sub Delete(ByVal guidCardLogID As System.Guid)
        ' Deletes rows whose CardLogID equals the given Guid on a new connection built from
        ' modGlobals.g_strConnectionString. Unlike the Fill methods it takes no connection or
        ' transaction argument, so the delete runs and commits apart from any transaction the
        ' caller holds on another connection.
        Using po_TraceObject As New modPerformance.TraceObject()
            Try
                ' Only the key is parameterized; the table and column names are fixed.
                Dim strDeleteQuery As String

                ' Build Query
                strDeleteQuery = "DELETE FROM [PosLoyaltyCardLogs] WHERE [CardLogID] = @CardLogID"

                ' Deleting from table
                Using dbConnection As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)
                    ' Open connection
                    dbConnection.Open()

                    ' The command uses the connection opened just above, which this method owns
                    ' and disposes.
                    Using dbCommand As New SqlClient.SqlCommand(strDeleteQuery, dbConnection)
                        ' Timeout in seconds, the same as in the Fill methods.
                        dbCommand.CommandTimeout = 60
                        ' Query
                        dbCommand.Parameters.AddWithValue("@CardLogID", guidCardLogID)

                        ' The affected-row count is discarded, so a CardLogID that matches nothing
                        ' finishes without error.
                        dbCommand.ExecuteNonQuery()
                    End Using

                    ' Close connection
                    dbConnection.Close()
                End Using
            Catch threadAbort_ex As Threading.ThreadAbortException
                ' Logged, then rethrown with its own type; the connection's Using block still
                ' disposes it as the exception leaves.
                po_TraceObject.Exception(threadAbort_ex)
                Throw
            Catch ex As Exception
                ' Includes failures to open the connection as well as errors from the DELETE
                ' itself.
                po_TraceObject.Exception(ex)
                ' Wrapped with a message naming Delete and the original exception as
                ' InnerException.
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Delete: Error deleting data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

End Class

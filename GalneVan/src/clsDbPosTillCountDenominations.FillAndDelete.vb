' Reads rows of the PosTillCountDenominations table into a caller's DataSet and deletes rows from
' that table, all through shared SqlClient methods. Every fill selects the same four columns into
' the DataSet table named PosTillCountDenominations. Rows are narrowed either by one
' DenominationID or by a WHERE clause built from the names of the caller's SqlParameters; the Like
' variants use LIKE for string values, and the Sort variants append the caller's ORDER BY text.
' Fills run on a caller's connection, optionally within a transaction, while Delete either opens
' its own connection from g_strConnectionString or uses a caller's connection that is already
' open. Each method runs inside a TraceObject, passes any failure to it, and rethrows it as an
' ApplicationException with the original as the inner exception, except thread aborts, which pass
' through unwrapped.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosTillCountDenominations

	''' <summary>
	''' Fills the specified <see cref="DataSet"/>, using a <see cref="SqlCommand"/> created from the given arguments.
	''' </summary>
	''' <param name="dsDataSet">The <see cref="DataSet"/> to be filled using the <see cref="SqlDataAdapter"/>.</param>
	''' <param name="scConnection">The <see cref="SqlConnection"/> to be used by the <see cref="SqlDataAdapter"/>.</param>
	''' <exception cref="System.ApplicationException">Thrown when any error occurs, wrapping the original exception.</exception>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
		' The TraceObject spans the whole call, so errors raised while building the SQL text reach
		' its Exception method just as database errors do.
		Using tmrTiming As New TraceObject
			Try
				Dim strSQL As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations]"
				Dim aWhere As New List(Of String)
				' Each parameter name serves as both the column and the placeholder: "@SortIndex"
				' yields "[SortIndex] = @SortIndex". A name must therefore match a column of the
				' table, or the server rejects the query. With no parameters the loop adds
				' nothing.
				For Each spParameter As SqlParameter In aspParams
					' This Throw is inside the Try, so the general Catch below wraps it a second
					' time; callers see the retrieval error message, with this message held in the
					' inner exception.
					If Not spParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
					aWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
				Next
				' Conditions are joined with AND only; parameters @Name and @Value give " WHERE
				' [Name] = @Name AND [Value] = @Value". With no conditions every row is read.
				If aWhere.Count > 0 Then strSQL &= " WHERE " & Join(aWhere.ToArray, " AND ")
				' An empty or Nothing sort falls back to ORDER BY (SELECT NULL), which SQL Server
				' accepts as an ordering with no defined sequence. Any other text is appended
				' verbatim, so it must already be a valid ORDER BY list such as "[SortIndex],
				' [Name]".
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using scmCommand As New SqlCommand(strSQL, scConnection)
					' Sixty seconds, twice the SqlCommand default of thirty.
					scmCommand.CommandTimeout = 60
					' The caller's own parameter objects join this command's collection. SqlClient
					' will not add a SqlParameter that another command's collection already holds,
					' so each call needs freshly built parameters.
					scmCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scmCommand)
						' Fill opens the connection if it is closed and closes it again
						' afterwards, and leaves an already open connection open. Rows go into the
						' DataSet table of this name, which is created if absent. An existing
						' table keeps its rows: new rows are appended or, where the table has a
						' primary key, matched and refreshed.
						sdaAdapter.Fill(dsDataSet, "PosTillCountDenominations")
					End Using
				End Using
			Catch exx As Threading.ThreadAbortException
				tmrTiming.Exception(exx)
				Throw
			Catch ex As Exception
				tmrTiming.Exception(ex)
				' Any other failure, including a rejected parameter name, becomes an
				' ApplicationException whose message carries the original text and whose
				' InnerException is the original exception.
				Throw New ApplicationException("clsDbPosTillCountDenominations.Fill: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Filters like the parameter overloads, except that string-valued parameters are matched with
	''' LIKE. No ORDER BY is added, so row order is whatever the server returns.
	''' </summary>
	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
		Using tmrTiming As New TraceObject
			Try
				Dim strSQL As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations]"
				Dim aWhere As New List(Of String)
				For Each spParameter As SqlParameter In aspParams
					If Not spParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
					' The operator follows the runtime type of Value. "@Name" holding "Fi%" gives
					' "[Name] LIKE @Name", where '%' and '_' act as wildcards. "@Value" holding a
					' Decimal 5 gives "[Value] = @Value".
					aWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] " & If(TypeOf spParameter.Value Is String, "LIKE", "=") & " " & spParameter.ParameterName)
				Next
				' No parameters means no WHERE clause, and the whole table is read.
				If aWhere.Count > 0 Then strSQL &= " WHERE " & Join(aWhere.ToArray, " AND ")
				Using scmCommand As New SqlCommand(strSQL, scConnection)
					scmCommand.CommandTimeout = 60
					scmCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scmCommand)
						sdaAdapter.Fill(dsDataSet, "PosTillCountDenominations")
					End Using
				End Using
			Catch exx As Threading.ThreadAbortException
				tmrTiming.Exception(exx)
				Throw
			Catch ex As Exception
				tmrTiming.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCountDenominations.Fill: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Combines FillLike's LIKE-or-equals filter with the sort handling of FillSort. The ORDER BY
	''' is appended after the WHERE clause, as SQL requires.
	''' </summary>
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
		Using tmrTiming As New TraceObject
			Try
				Dim strSQL As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations]"
				Dim aWhere As New List(Of String)
				For Each spParameter As SqlParameter In aspParams
					If Not spParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
					' A Value of Nothing or DBNull is not a String, so such a parameter gets "="
					' rather than LIKE.
					aWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] " & If(TypeOf spParameter.Value Is String, "LIKE", "=") & " " & spParameter.ParameterName)
				Next
				If aWhere.Count > 0 Then strSQL &= " WHERE " & Join(aWhere.ToArray, " AND ")
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using scmCommand As New SqlCommand(strSQL, scConnection)
					scmCommand.CommandTimeout = 60
					scmCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scmCommand)
						sdaAdapter.Fill(dsDataSet, "PosTillCountDenominations")
					End Using
				End Using
			Catch exx As Threading.ThreadAbortException
				tmrTiming.Exception(exx)
				Throw
			Catch ex As Exception
				tmrTiming.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCountDenominations.Fill: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills the specified <see cref="DataSet"/>, using a <see cref="SqlCommand"/> created from the given arguments.
	''' </summary>
	''' <param name="dsDataSet">The <see cref="DataSet"/> to be filled using the <see cref="SqlDataAdapter"/>.</param>
	''' <param name="scConnection">The <see cref="SqlConnection"/> to be used by the <see cref="SqlDataAdapter"/>.</param>
	''' <exception cref="System.ApplicationException">Thrown when any error occurs, wrapping the original exception.</exception>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal intDenominationID As Integer)
		Using tmrTiming As New TraceObject
			Try
				' The query text is fixed on the key column. An ID with no match adds no rows and
				' raises no error.
				Dim strSQL As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations] WHERE [DenominationID] = @DenominationID"
				Using scmCommand As New SqlCommand(strSQL, scConnection)
					scmCommand.CommandTimeout = 60
					' AddWithValue infers SqlDbType.Int from the Integer argument, matching the
					' @DenominationID placeholder in the query text.
					scmCommand.Parameters.AddWithValue("@DenominationID", intDenominationID)
					Using sdaAdapter As New SqlDataAdapter(scmCommand)
						sdaAdapter.Fill(dsDataSet, "PosTillCountDenominations")
					End Using
				End Using
			Catch exx As Threading.ThreadAbortException
				tmrTiming.Exception(exx)
				Throw
			Catch ex As Exception
				tmrTiming.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCountDenominations.Fill: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Applies the caller's ORDER BY to the single-ID query, with the same (SELECT NULL) fallback
	''' when strOrderBy is empty.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal intDenominationID As Integer)
		Using tmrTiming As New TraceObject
			Try
				Dim strSQL As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations] WHERE [DenominationID] = @DenominationID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using scmCommand As New SqlCommand(strSQL, scConnection)
					scmCommand.CommandTimeout = 60
					scmCommand.Parameters.AddWithValue("@DenominationID", intDenominationID)
					Using sdaAdapter As New SqlDataAdapter(scmCommand)
						sdaAdapter.Fill(dsDataSet, "PosTillCountDenominations")
					End Using
				End Using
			Catch exx As Threading.ThreadAbortException
				tmrTiming.Exception(exx)
				Throw
			Catch ex As Exception
				tmrTiming.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCountDenominations.Fill: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills the specified <see cref="DataSet"/>, using a <see cref="SqlCommand"/> created from the given arguments.
	''' </summary>
	''' <param name="dsDataSet">The <see cref="DataSet"/> to be filled using the <see cref="SqlDataAdapter"/>.</param>
	''' <param name="scConnection">The <see cref="SqlConnection"/> to be used by the <see cref="SqlDataAdapter"/>.</param>
	''' <param name="stTransaction">The <see cref="SqlTransaction"/> to be used by the <see cref="SqlCommand"/>, or <b>Nothing</b> for none.</param>
	''' <exception cref="System.ApplicationException">Thrown when any error occurs, wrapping the original exception.</exception>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
		Using tmrTiming As New TraceObject
			Try
				' There is no WHERE clause, so every row of the table is read.
				Dim strSQL As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations]"
				' If the connection has an open transaction, SqlClient requires each command on it
				' to carry that transaction, and passing stTransaction meets this. Nothing runs
				' the query outside any transaction.
				Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scmCommand.CommandTimeout = 60
					Using sdaAdapter As New SqlDataAdapter(scmCommand)
						sdaAdapter.Fill(dsDataSet, "PosTillCountDenominations")
					End Using
				End Using
			Catch exx As Threading.ThreadAbortException
				tmrTiming.Exception(exx)
				Throw
			Catch ex As Exception
				tmrTiming.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCountDenominations.Fill: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Reads the whole table, ordered by strOrderBy, or unordered when it is empty.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
		Using tmrTiming As New TraceObject
			Try
				' The sort text is concatenated directly after ORDER BY, so a value such as
				' "[Value] DESC" is used exactly as given.
				Dim strSQL As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scmCommand.CommandTimeout = 60
					Using sdaAdapter As New SqlDataAdapter(scmCommand)
						sdaAdapter.Fill(dsDataSet, "PosTillCountDenominations")
					End Using
				End Using
			Catch exx As Threading.ThreadAbortException
				tmrTiming.Exception(exx)
				Throw
			Catch ex As Exception
				tmrTiming.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCountDenominations.Fill: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills the specified <see cref="DataSet"/>, using a <see cref="SqlCommand"/> created from the given arguments.
	''' </summary>
	''' <param name="dsDataSet">The <see cref="DataSet"/> to be filled using the <see cref="SqlDataAdapter"/>.</param>
	''' <param name="scConnection">The <see cref="SqlConnection"/> to be used by the <see cref="SqlDataAdapter"/>.</param>
	''' <param name="stTransaction">The <see cref="SqlTransaction"/> to be used by the <see cref="SqlCommand"/>, or <b>Nothing</b> for none.</param>
	''' <exception cref="System.ApplicationException">Thrown when any error occurs, wrapping the original exception.</exception>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
		' Equality filter built from the parameters, run under the caller's transaction.
		Using tmrTiming As New TraceObject
			Try
				Dim strSQL As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations]"
				Dim aWhere As New List(Of String)
				For Each spParameter As SqlParameter In aspParams
					If Not spParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
					' Equality only: unlike FillLike, string values here must match exactly, and
					' '%' is taken literally.
					aWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
				Next
				If aWhere.Count > 0 Then strSQL &= " WHERE " & Join(aWhere.ToArray, " AND ")
				' The transaction must belong to scConnection; SqlClient checks this when the
				' command executes, and the resulting error is wrapped below.
				Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scmCommand.CommandTimeout = 60
					scmCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scmCommand)
						sdaAdapter.Fill(dsDataSet, "PosTillCountDenominations")
					End Using
				End Using
			Catch exx As Threading.ThreadAbortException
				tmrTiming.Exception(exx)
				Throw
			Catch ex As Exception
				tmrTiming.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCountDenominations.Fill: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Transaction-aware counterpart of the first FillSort: the same AND-joined equality filter,
	''' followed by the ORDER BY.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
		Using tmrTiming As New TraceObject
			Try
				Dim strSQL As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations]"
				Dim aWhere As New List(Of String)
				For Each spParameter As SqlParameter In aspParams
					If Not spParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
					aWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
				Next
				' An empty parameter list leaves only the ORDER BY, so the whole table is returned
				' sorted.
				If aWhere.Count > 0 Then strSQL &= " WHERE " & Join(aWhere.ToArray, " AND ")
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scmCommand.CommandTimeout = 60
					scmCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scmCommand)
						sdaAdapter.Fill(dsDataSet, "PosTillCountDenominations")
					End Using
				End Using
			Catch exx As Threading.ThreadAbortException
				tmrTiming.Exception(exx)
				Throw
			Catch ex As Exception
				tmrTiming.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCountDenominations.Fill: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Transaction-aware counterpart of FillLike: string values use LIKE, other values use
	''' equality, and no sort is applied.
	''' </summary>
	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
		Using tmrTiming As New TraceObject
			Try
				Dim strSQL As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations]"
				Dim aWhere As New List(Of String)
				For Each spParameter As SqlParameter In aspParams
					If Not spParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
					' For example, "@Name" holding "%Note" matches names ending in "Note", while
					' an Integer "@SortIndex" matches exactly.
					aWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] " & If(TypeOf spParameter.Value Is String, "LIKE", "=") & " " & spParameter.ParameterName)
				Next
				If aWhere.Count > 0 Then strSQL &= " WHERE " & Join(aWhere.ToArray, " AND ")
				Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scmCommand.CommandTimeout = 60
					scmCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scmCommand)
						sdaAdapter.Fill(dsDataSet, "PosTillCountDenominations")
					End Using
				End Using
			Catch exx As Threading.ThreadAbortException
				tmrTiming.Exception(exx)
				Throw
			Catch ex As Exception
				tmrTiming.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCountDenominations.Fill: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fullest fill variant: transaction, LIKE-or-equals filter and ORDER BY, built in that order
	''' within the SQL text.
	''' </summary>
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
		Using tmrTiming As New TraceObject
			Try
				Dim strSQL As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations]"
				Dim aWhere As New List(Of String)
				For Each spParameter As SqlParameter In aspParams
					If Not spParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
					aWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] " & If(TypeOf spParameter.Value Is String, "LIKE", "=") & " " & spParameter.ParameterName)
				Next
				If aWhere.Count > 0 Then strSQL &= " WHERE " & Join(aWhere.ToArray, " AND ")
				' Appended after any WHERE clause; an empty strOrderBy still yields a valid
				' statement through the (SELECT NULL) form.
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scmCommand.CommandTimeout = 60
					scmCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scmCommand)
						sdaAdapter.Fill(dsDataSet, "PosTillCountDenominations")
					End Using
				End Using
			Catch exx As Threading.ThreadAbortException
				tmrTiming.Exception(exx)
				Throw
			Catch ex As Exception
				tmrTiming.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCountDenominations.Fill: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills the specified <see cref="DataSet"/>, using a <see cref="SqlCommand"/> created from the given arguments.
	''' </summary>
	''' <param name="dsDataSet">The <see cref="DataSet"/> to be filled using the <see cref="SqlDataAdapter"/>.</param>
	''' <param name="scConnection">The <see cref="SqlConnection"/> to be used by the <see cref="SqlDataAdapter"/>.</param>
	''' <param name="stTransaction">The <see cref="SqlTransaction"/> to be used by the <see cref="SqlCommand"/>, or <b>Nothing</b> for none.</param>
	''' <exception cref="System.ApplicationException">Thrown when any error occurs, wrapping the original exception.</exception>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intDenominationID As Integer)
		Using tmrTiming As New TraceObject
			Try
				' Single-ID lookup, run within stTransaction so that it can read rows the same
				' transaction has changed but not yet committed.
				Dim strSQL As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations] WHERE [DenominationID] = @DenominationID"
				Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scmCommand.CommandTimeout = 60
					scmCommand.Parameters.AddWithValue("@DenominationID", intDenominationID)
					Using sdaAdapter As New SqlDataAdapter(scmCommand)
						sdaAdapter.Fill(dsDataSet, "PosTillCountDenominations")
					End Using
				End Using
			Catch exx As Threading.ThreadAbortException
				tmrTiming.Exception(exx)
				Throw
			Catch ex As Exception
				tmrTiming.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCountDenominations.Fill: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Deletes the record from the database.
	''' </summary>
	''' <param name="intDenominationID">Identifies the record to be deleted.</param>
	''' <exception cref="System.ApplicationException">Thrown when any error occurs, wrapping the original exception.</exception>
	Friend Shared Sub Delete(ByVal intDenominationID As Integer)
		' Opens and disposes its own connection from g_strConnectionString. The delete therefore
		' runs outside any transaction a caller holds on another connection.
		Using tmrTiming As New TraceObject
			Try
				Dim strSQL As String = "DELETE FROM [PosTillCountDenominations] WHERE [DenominationID] = @DenominationID"
				Using conConnection As New SqlConnection(g_strConnectionString)
					conConnection.Open()
					Using scmCommand As New SqlCommand(strSQL, conConnection)
						scmCommand.CommandTimeout = 60
						scmCommand.Parameters.AddWithValue("@DenominationID", intDenominationID)
						' The affected-row count is discarded, so deleting an ID that does not
						' exist completes without error.
						scmCommand.ExecuteNonQuery()
					End Using
					' Close is called on success; on an exception, the Using block still disposes
					' the connection.
					conConnection.Close()
				End Using
			Catch exx As Threading.ThreadAbortException
				tmrTiming.Exception(exx)
				Throw
			Catch ex As Exception
				tmrTiming.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCountDenominations.Delete: Error deleting data from table ""PosTillCountDenominations"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Deletes matching records from the PosTillCountDenominations table in the database.
	''' </summary>
	''' <param name="aspParams">An array of <see cref="SqlParameter"/> objects containing the database columns for matching criteria, e.g. spUser = funWhereCol("UserID",dr_intUserID).</param>
	''' <exception cref="System.ApplicationException">Thrown when any error occurs, wrapping the original exception.</exception>
	Friend Shared Sub Delete(ByVal ParamArray aspParams() As SqlParameter)
		' With no parameters the WHERE clause is omitted, and the statement deletes every row in
		' the table.
		Using tmrTiming As New TraceObject
			Try
				Dim strSQL As String = "DELETE FROM [PosTillCountDenominations]"
				Using conConnection As New SqlConnection(g_strConnectionString)
					' The connection is opened before the parameter names are checked, so a
					' rejected name fails with a connection already open; the Using block still
					' disposes it.
					conConnection.Open()
					Dim aWhere As New List(Of String)
					For Each spParameter As SqlParameter In aspParams
						If Not spParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
						' Equality only, joined by AND. The column comes from the parameter name,
						' so "@SortIndex" deletes rows where [SortIndex] = @SortIndex.
						aWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
					Next
					If aWhere.Count > 0 Then strSQL &= " WHERE " & Join(aWhere.ToArray, " AND ")
					Using scmCommand As New SqlCommand(strSQL, conConnection)
						scmCommand.CommandTimeout = 60
						scmCommand.Parameters.AddRange(aspParams)
						' The affected-row count is ignored, so zero matching rows is not treated
						' as an error.
						scmCommand.ExecuteNonQuery()
					End Using
					conConnection.Close()
				End Using
			Catch exx As Threading.ThreadAbortException
				tmrTiming.Exception(exx)
				Throw
			Catch ex As Exception
				tmrTiming.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCountDenominations.Delete: Error deleting data from table ""PosTillCountDenominations"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Deletes the record from the database.
	''' </summary>
	''' <param name="scConnection">The <see cref="SqlConnection"/> to be used by the <see cref="SqlCommand"/>.</param>
	''' <param name="intDenominationID">Identifies the record to be deleted.</param>
	''' <exception cref="System.ApplicationException">Thrown when any error occurs, wrapping the original exception.</exception>
	Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal intDenominationID As Integer)
		' Uses the caller's connection, which must already be open because ExecuteNonQuery does
		' not open it. The command carries no transaction, so a connection with a pending
		' transaction makes SqlClient refuse to run it.
		Using tmrTiming As New TraceObject
			Try
				Dim strSQL As String = "DELETE FROM [PosTillCountDenominations] WHERE [DenominationID] = @DenominationID"
				Using scmCommand As New SqlCommand(strSQL, scConnection)
					scmCommand.CommandTimeout = 60
					scmCommand.Parameters.AddWithValue("@DenominationID", intDenominationID)
					' Deleting an unknown ID succeeds silently, since the returned count is not
					' checked.
					scmCommand.ExecuteNonQuery()
				End Using
			Catch exx As Threading.ThreadAbortException
				tmrTiming.Exception(exx)
				Throw
			Catch ex As Exception
				tmrTiming.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCountDenominations.Delete: Error deleting data from table ""PosTillCountDenominations"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Deletes matching records from the PosTillCountDenominations table in the database.
	''' </summary>
	''' <param name="scConnection">The <see cref="SqlConnection"/> to be used by the <see cref="SqlCommand"/>.</param>
	''' <param name="aspParams">An array of <see cref="SqlParameter"/> objects containing the database columns for matching criteria, e.g. spUser = funWhereCol("UserID",dr_intUserID).</param>
	''' <exception cref="System.ApplicationException">Thrown when any error occurs, wrapping the original exception.</exception>
	Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
		' Runs on the caller's open connection without a transaction. As with the other
		' parameter-based Delete, an empty parameter list removes all rows.
		Using tmrTiming As New TraceObject
			Try
				Dim strSQL As String = "DELETE FROM [PosTillCountDenominations]"
				Dim aWhere As New List(Of String)
				For Each spParameter As SqlParameter In aspParams
					If Not spParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
					aWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
				Next
				' Conditions are AND-joined equality tests, so a row is deleted only when every
				' given column matches.
				If aWhere.Count > 0 Then strSQL &= " WHERE " & Join(aWhere.ToArray, " AND ")
				Using scmCommand As New SqlCommand(strSQL, scConnection)
					scmCommand.CommandTimeout = 60
					scmCommand.Parameters.AddRange(aspParams)
					' A closed connection, or a parameter name that is not a column, surfaces here
					' and is wrapped by the Catch below.
					scmCommand.ExecuteNonQuery()
				End Using
			Catch exx As Threading.ThreadAbortException
				tmrTiming.Exception(exx)
				Throw
			Catch ex As Exception
				tmrTiming.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCountDenominations.Delete: Error deleting data from table ""PosTillCountDenominations"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

End Class

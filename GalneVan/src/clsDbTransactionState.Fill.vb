' Reads rows of the TransactionState table, always the same three columns, through SqlDataAdapter.
' GetRecord and GetRecordLike run on the caller's connection and transaction and return a new
' clsDsTransactionState. The Fill family instead loads into a DataSet the caller passes, on a
' connection either opened here from g_strConnectionString or supplied by the caller. Parameter
' overloads turn each SqlParameter name into a column filter; the Like variants compare string
' values with LIKE, and the Sort variants append an ORDER BY. Every method logs failures through
' modPerformance.TraceObject and rethrows them wrapped in ApplicationException, except thread
' aborts, which pass through unwrapped.
Imports System.Data.SqlClient
Partial Public NotInheritable Class clsDbTransactionState
	
	''' <summary>
	''' Looks up rows by key inside the caller's transaction and returns them in a fresh
	''' clsDsTransactionState. A key with no row gives an empty TransactionState table rather than
	''' an error.
	''' </summary>
	Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldTransactionStateID As Long) As clsDsTransactionState
		' The trace object spans the whole call, so both the query and the exception handlers
		' below report to the same instance.
		Using trcTrace As New modPerformance.TraceObject()
			Try
				Dim strCommand As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TransactionState] WHERE [fldTransactionStateID] = @fldTransactionStateID"
				' Passing stTransaction enlists the command in the caller's transaction, so the
				' read sees that transaction's uncommitted changes. SqlClient requires the
				' transaction to belong to scConnection.
				Using scmCommand As New SqlCommand(strCommand, scConnection, stTransaction)
					' The timeout is in seconds; a query that runs past 60 raises a SqlException,
					' which the general catch below wraps.
					scmCommand.CommandTimeout = 60
					' AddWithValue infers the SQL type from the Long, so the key is sent as
					' bigint.
					scmCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)
					Using sdaAdapter As New SqlDataAdapter(scmCommand)
						Dim dsDataSet As New clsDsTransactionState()
						' Fill creates or fills the "TransactionState" table in the new dataset.
						' Returning from inside the Using blocks disposes the adapter and command
						' but leaves the returned dataset usable.
						sdaAdapter.Fill(dsDataSet, "TransactionState")
						Return dsDataSet
					End Using
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				' Thread aborts are caught first and rethrown with a bare Throw, so they keep
				' their type and stack instead of being wrapped by the general handler.
				trcTrace.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				' Any other failure is logged, then rethrown as ApplicationException. Its message
				' carries the original text and its InnerException keeps the original exception,
				' and this includes the '@' check in the parameter overloads.
				trcTrace.Exception(ex)
				Throw New ApplicationException("clsDbTransactionState.GetRecord: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
			End Try
        End Using
	End Function

	''' <summary>
	''' Same lookup as the key overload, but the filter is built from the given parameters. With no
	''' parameters there is no WHERE clause, so every row in the table is returned.
	''' </summary>
	Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsTransactionState
		Using trcTrace As New modPerformance.TraceObject()
			Try
				Dim lstParams As New List(Of String)
				Dim strCommand As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TransactionState]"
				For Each spParam As SqlParameter In aspParams
					' Each name serves both as the placeholder and, once stripped, as the column
					' name, so it must start with '@'. A bad name throws inside the Try and
					' reaches the caller wrapped by the general catch.
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' For a parameter named "@fldTransactionStateActive" this adds
					' "[fldTransactionStateActive] = @fldTransactionStateActive". Trim removes '@'
					' from both ends, so the rest of the name must match a column exactly.
					lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If lstParams.Count > 0 Then
					' Two parameters, "@fldTransactionStateID" and "@fldTransactionStateActive",
					' give "WHERE [fldTransactionStateID] = @fldTransactionStateID AND
					' [fldTransactionStateActive] = @fldTransactionStateActive". Conditions are
					' only ever combined with AND.
					strCommand &= " WHERE " & Join(lstParams.ToArray(), " AND ")
				End If
				' No connection is opened or closed here; the connection and transaction remain
				' the caller's to commit, roll back and close.
				Using scmCommand As New SqlCommand(strCommand, scConnection, stTransaction)
					scmCommand.CommandTimeout = 60
					' The same SqlParameter objects are attached to the command, so their names
					' match the placeholders written above by construction.
					scmCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scmCommand)
						Dim dsDataSet As New clsDsTransactionState()
						sdaAdapter.Fill(dsDataSet, "TransactionState")
						Return dsDataSet
					End Using
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				trcTrace.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				trcTrace.Exception(ex)
				Throw New ApplicationException("clsDbTransactionState.GetRecord: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
			End Try
        End Using
	End Function

	''' <summary>
	''' Variant of the parameter GetRecord in which string-valued parameters are matched with LIKE
	''' and all others with equality, still joined by AND.
	''' </summary>
	Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsTransactionState
		Using trcTrace As New modPerformance.TraceObject()
			Try
				Dim lstParams As New List(Of String)
				Dim strCommand As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TransactionState]"
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' The branch depends on the runtime type of Value: a String gets LIKE, while
					' numbers, booleans, Nothing or DBNull get '='. No wildcards are added here,
					' so the caller puts % or _ into the value. For example, "Pend%" matches
					' descriptions that begin with Pend, while a value with no wildcard matches
					' only that text.
					If TypeOf spParam.Value Is String Then
						lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If lstParams.Count > 0 Then
					strCommand &= " WHERE " & Join(lstParams.ToArray(), " AND ")
				End If
				Using scmCommand As New SqlCommand(strCommand, scConnection, stTransaction)
					scmCommand.CommandTimeout = 60
					scmCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scmCommand)
						Dim dsDataSet As New clsDsTransactionState()
						sdaAdapter.Fill(dsDataSet, "TransactionState")
						Return dsDataSet
					End Using
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				trcTrace.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				trcTrace.Exception(ex)
				Throw New ApplicationException("clsDbTransactionState.GetRecord: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
			End Try
        End Using
	End Function

	''' <summary>
	''' Loads the whole table into the caller's DataSet on a connection opened here and closed
	''' before returning. Existing rows in the "TransactionState" table are kept; incoming rows are
	''' appended or, where that table has a primary key, merged by key.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet)
		Using trcTrace As New modPerformance.TraceObject()
			Try
				Dim strCommand As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TransactionState]"
				' The connection is opened explicitly for this single Fill, and the Using block
				' disposes it even if Open or Fill throws.
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scmCommand As New SqlCommand(strCommand, scConnection)
						scmCommand.CommandTimeout = 60
						Using sdaAdapter As New SqlDataAdapter(scmCommand)
							sdaAdapter.Fill(dsDataSet, "TransactionState")
						End Using
					End Using
					' Close releases the connection on the normal path; the enclosing Using covers
					' the exception path.
					scConnection.Close()
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				trcTrace.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				trcTrace.Exception(ex)
				Throw New ApplicationException("clsDbTransactionState.Fill: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' strOrderBy is appended verbatim after ORDER BY and must be valid clause text, such as
	''' "[fldTransactionStateDescription] DESC".
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)
		Using trcTrace As New modPerformance.TraceObject()
			Try
				' An empty or Nothing strOrderBy becomes "ORDER BY (SELECT NULL)", which SQL
				' Server accepts as a clause that imposes no order. The command therefore always
				' has an ORDER BY, and row order is unspecified in the fallback case.
				Dim strCommand As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TransactionState] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scmCommand As New SqlCommand(strCommand, scConnection)
						scmCommand.CommandTimeout = 60
						Using sdaAdapter As New SqlDataAdapter(scmCommand)
							sdaAdapter.Fill(dsDataSet, "TransactionState")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				trcTrace.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				trcTrace.Exception(ex)
				Throw New ApplicationException("clsDbTransactionState.Fill: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Own-connection counterpart of the parameter GetRecord: same WHERE construction and same
	''' empty-array behaviour, but rows go into the caller's DataSet and no transaction is involved.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
		Using trcTrace As New modPerformance.TraceObject()
			Try
				Dim lstParams As New List(Of String)
				Dim strCommand As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TransactionState]"
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If lstParams.Count > 0 Then
					strCommand &= " WHERE " & Join(lstParams.ToArray(), " AND ")
				End If
				' The WHERE text is built before the connection is created, so a parameter name
				' without '@' fails without touching the database.
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scmCommand As New SqlCommand(strCommand, scConnection)
						scmCommand.CommandTimeout = 60
						scmCommand.Parameters.AddRange(aspParams)
						Using sdaAdapter As New SqlDataAdapter(scmCommand)
							sdaAdapter.Fill(dsDataSet, "TransactionState")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				trcTrace.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				trcTrace.Exception(ex)
				Throw New ApplicationException("clsDbTransactionState.Fill: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Filtered and sorted load on its own connection; the parameters narrow the rows and
	''' strOrderBy orders them.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
		Using trcTrace As New modPerformance.TraceObject()
			Try
				Dim lstParams As New List(Of String)
				Dim strCommand As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TransactionState]"
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If lstParams.Count > 0 Then
					strCommand &= " WHERE " & Join(lstParams.ToArray(), " AND ")
				End If
				' ORDER BY is appended after the optional WHERE, as SQL requires. With no
				' parameters and an empty sort, the command is the plain SELECT followed by "ORDER
				' BY (SELECT NULL)".
				strCommand &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scmCommand As New SqlCommand(strCommand, scConnection)
						scmCommand.CommandTimeout = 60
						scmCommand.Parameters.AddRange(aspParams)
						Using sdaAdapter As New SqlDataAdapter(scmCommand)
							sdaAdapter.Fill(dsDataSet, "TransactionState")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				trcTrace.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				trcTrace.Exception(ex)
				Throw New ApplicationException("clsDbTransactionState.Fill: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Own-connection form of GetRecordLike: string values use LIKE, others use '=', and the
	''' results go into the caller's DataSet.
	''' </summary>
	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
		Using trcTrace As New modPerformance.TraceObject()
			Try
				Dim lstParams As New List(Of String)
				Dim strCommand As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TransactionState]"
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' A parameter holding DBNull.Value is not a String at this point, so it takes
					' the '=' branch even if its SqlDbType is a text type.
					If TypeOf spParam.Value Is String Then
						lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If lstParams.Count > 0 Then
					strCommand &= " WHERE " & Join(lstParams.ToArray(), " AND ")
				End If
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scmCommand As New SqlCommand(strCommand, scConnection)
						scmCommand.CommandTimeout = 60
						scmCommand.Parameters.AddRange(aspParams)
						Using sdaAdapter As New SqlDataAdapter(scmCommand)
							sdaAdapter.Fill(dsDataSet, "TransactionState")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				trcTrace.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				trcTrace.Exception(ex)
				Throw New ApplicationException("clsDbTransactionState.Fill: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Combines the LIKE filter of FillLike with the ORDER BY handling of FillSort.
	''' </summary>
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
		Using trcTrace As New modPerformance.TraceObject()
			Try
				Dim lstParams As New List(Of String)
				Dim strCommand As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TransactionState]"
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					If TypeOf spParam.Value Is String Then
						lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If lstParams.Count > 0 Then
					strCommand &= " WHERE " & Join(lstParams.ToArray(), " AND ")
				End If
				' With "@fldTransactionStateDescription" = "A%" and strOrderBy
				' "[fldTransactionStateDescription]", the command ends in "WHERE
				' [fldTransactionStateDescription] LIKE @fldTransactionStateDescription ORDER BY
				' [fldTransactionStateDescription]".
				strCommand &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scmCommand As New SqlCommand(strCommand, scConnection)
						scmCommand.CommandTimeout = 60
						scmCommand.Parameters.AddRange(aspParams)
						Using sdaAdapter As New SqlDataAdapter(scmCommand)
							sdaAdapter.Fill(dsDataSet, "TransactionState")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				trcTrace.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				trcTrace.Exception(ex)
				Throw New ApplicationException("clsDbTransactionState.Fill: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Loads only the rows whose fldTransactionStateID equals the key, on its own connection. A
	''' missing key adds no rows and raises nothing.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal lngfldTransactionStateID As Long)
		Using trcTrace As New modPerformance.TraceObject()
			Try
				Dim strCommand As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TransactionState] WHERE [fldTransactionStateID] = @fldTransactionStateID"
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scmCommand As New SqlCommand(strCommand, scConnection)
						scmCommand.CommandTimeout = 60
						scmCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)
						Using sdaAdapter As New SqlDataAdapter(scmCommand)
							sdaAdapter.Fill(dsDataSet, "TransactionState")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				trcTrace.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				trcTrace.Exception(ex)
				Throw New ApplicationException("clsDbTransactionState.Fill: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal lngfldTransactionStateID As Long)
		Using trcTrace As New modPerformance.TraceObject()
			Try
				' The key filter and the ORDER BY are joined in one expression, so the ORDER BY
				' still follows the WHERE and uses the same (SELECT NULL) fallback.
				Dim strCommand As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TransactionState] WHERE [fldTransactionStateID] = @fldTransactionStateID" & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scmCommand As New SqlCommand(strCommand, scConnection)
						scmCommand.CommandTimeout = 60
						scmCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)
						Using sdaAdapter As New SqlDataAdapter(scmCommand)
							sdaAdapter.Fill(dsDataSet, "TransactionState")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				trcTrace.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				trcTrace.Exception(ex)
				Throw New ApplicationException("clsDbTransactionState.Fill: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Runs on the caller's connection without opening or closing it itself. SqlDataAdapter.Fill
	''' opens a closed connection for the call and closes it again, but leaves an already open one
	''' open. No transaction is attached, so SqlClient refuses to run this command on a connection
	''' with an active local transaction.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)
		Using trcTrace As New modPerformance.TraceObject()
			Try
				Dim strCommand As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TransactionState]"
				Using scmCommand As New SqlCommand(strCommand, scConnection)
					scmCommand.CommandTimeout = 60
					Using sdaAdapter As New SqlDataAdapter(scmCommand)
						sdaAdapter.Fill(dsDataSet, "TransactionState")
					End Using
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				trcTrace.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				trcTrace.Exception(ex)
				Throw New ApplicationException("clsDbTransactionState.Fill: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Caller-connection form of the unfiltered FillSort, with the same (SELECT NULL) fallback for
	''' an empty sort.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)
		Using trcTrace As New modPerformance.TraceObject()
			Try
				Dim strCommand As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TransactionState] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using scmCommand As New SqlCommand(strCommand, scConnection)
					scmCommand.CommandTimeout = 60
					Using sdaAdapter As New SqlDataAdapter(scmCommand)
						sdaAdapter.Fill(dsDataSet, "TransactionState")
					End Using
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				trcTrace.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				trcTrace.Exception(ex)
				Throw New ApplicationException("clsDbTransactionState.Fill: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Caller-connection form of the parameter Fill; the connection's open state is left as the
	''' adapter finds it.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
		Using trcTrace As New modPerformance.TraceObject()
			Try
				Dim lstParams As New List(Of String)
				Dim strCommand As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TransactionState]"
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If lstParams.Count > 0 Then
					strCommand &= " WHERE " & Join(lstParams.ToArray(), " AND ")
				End If
				' The command takes only the connection, so the no-transaction rule described for
				' the caller-connection Fill applies here too.
				Using scmCommand As New SqlCommand(strCommand, scConnection)
					scmCommand.CommandTimeout = 60
					scmCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scmCommand)
						sdaAdapter.Fill(dsDataSet, "TransactionState")
					End Using
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				trcTrace.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				trcTrace.Exception(ex)
				Throw New ApplicationException("clsDbTransactionState.Fill: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Caller-connection form of the filtered FillSort. It builds the WHERE from the parameters,
	''' then the ORDER BY, then fills the caller's DataSet without changing the connection's state.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
		Using trcTrace As New modPerformance.TraceObject()
			Try
				Dim lstParams As New List(Of String)
				Dim strCommand As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TransactionState]"
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If lstParams.Count > 0 Then
					strCommand &= " WHERE " & Join(lstParams.ToArray(), " AND ")
				End If
				strCommand &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using scmCommand As New SqlCommand(strCommand, scConnection)
					scmCommand.CommandTimeout = 60
					scmCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scmCommand)
						sdaAdapter.Fill(dsDataSet, "TransactionState")
					End Using
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				trcTrace.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				trcTrace.Exception(ex)
				Throw New ApplicationException("clsDbTransactionState.Fill: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

End Class

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbxDBSynch

	''' <summary>
	''' Loads the xDBSynch rows whose DBSynchID equals guidDBSynchID, sorted by strOrderBy, using a
	''' connection of its own.
	''' </summary>
	Friend Overloads Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String _
		, guidDBSynchID As Guid)

		' The trace object is disposed after either Catch has rethrown, so it is closed on success
		' and on failure.
		Using objTrace As modPerformance.TraceObject = New modPerformance.TraceObject()

			Try
				' strOrderBy is placed after the fixed WHERE as written.
				Dim strSQL As String = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] FROM [xDBSynch] WHERE [DBSynchID] = @DBSynchID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				' Only this overload owns its connection: it opens one from g_strConnectionString,
				' and the Using closes it even when Fill throws.
				Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using cmdTemp As SqlCommand = New SqlCommand(strSQL, scConnection)
						' The timeout is sixty seconds, double the SqlCommand default of thirty. A
						' timeout raises SqlException, which is rethrown wrapped below.
						cmdTemp.CommandTimeout = 60
						' The Guid makes AddWithValue type the parameter as UniqueIdentifier,
						' matching the DBSynchID comparison.
						cmdTemp.Parameters.AddWithValue("@DBSynchID", guidDBSynchID)

						Using daTemp As SqlDataAdapter = New SqlDataAdapter(cmdTemp)
							daTemp.Fill(dsDataSet, "xDBSynch")
						End Using
					End Using

					scConnection.Close()
				End Using

			Catch excError As System.Threading.ThreadAbortException
				' Rethrow as this is usually generated deliberately from Response.End or Server.Transfer
				objTrace.Exception(excError)
				' A bare Throw keeps the original stack trace. ThreadAbortException would be
				' raised again at the end of the Catch in any case.
				Throw
				' don't trap error as you need to preserve the thread abort exception or else ASPX won't run properly

			Catch excError As Exception
				' This handler must stay after the ThreadAbortException one, because the first
				' matching Catch is used and Exception would otherwise wrap the abort.
				objTrace.Exception(excError)
				' Every overload reports itself as clsDbxDBSynch.Fill. The original exception is
				' kept as InnerException, and its message is appended.
				Throw New ApplicationException("clsDbxDBSynch.Fill: Error retrieving data from table ""xDBSynch"": " _
					& excError.Message, excError)

			End Try
		End Using
	End Sub

	''' <summary>
	''' Loads every xDBSynch row on the caller's connection. Without ORDER BY, the row order is not
	''' guaranteed.
	''' </summary>
	Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection)

		Using objTrace As modPerformance.TraceObject = New modPerformance.TraceObject()

			Try
				Dim strSQL As String = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] FROM [xDBSynch]"
				Using cmdTemp As SqlCommand = New SqlCommand(strSQL, scConnection)
					cmdTemp.CommandTimeout = 60

					Using daTemp As SqlDataAdapter = New SqlDataAdapter(cmdTemp)
						daTemp.Fill(dsDataSet, "xDBSynch")
					End Using
				End Using

			Catch excError As System.Threading.ThreadAbortException
				' Rethrow as this is usually generated deliberately from Response.End or Server.Transfer
				objTrace.Exception(excError)
				Throw
				' don't trap error as you need to preserve the thread abort exception or else ASPX won't run properly

			Catch excError As Exception
				objTrace.Exception(excError)
				Throw New ApplicationException("clsDbxDBSynch.Fill: Error retrieving data from table ""xDBSynch"": " _
					& excError.Message, excError)

			End Try
		End Using
	End Sub

	''' <summary>
	''' Loads every xDBSynch row on the caller's connection, sorted by strOrderBy.
	''' </summary>
	Friend Overloads Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String _
		, scConnection As SqlConnection)

		Using objTrace As modPerformance.TraceObject = New modPerformance.TraceObject()

			Try
				Dim strSQL As String = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] FROM [xDBSynch] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using cmdTemp As SqlCommand = New SqlCommand(strSQL, scConnection)
					cmdTemp.CommandTimeout = 60

					Using daTemp As SqlDataAdapter = New SqlDataAdapter(cmdTemp)
						daTemp.Fill(dsDataSet, "xDBSynch")
					End Using
				End Using

			Catch excError As System.Threading.ThreadAbortException
				' Rethrow as this is usually generated deliberately from Response.End or Server.Transfer
				objTrace.Exception(excError)
				Throw
				' don't trap error as you need to preserve the thread abort exception or else ASPX won't run properly

			Catch excError As Exception
				objTrace.Exception(excError)
				Throw New ApplicationException("clsDbxDBSynch.Fill: Error retrieving data from table ""xDBSynch"": " _
					& excError.Message, excError)

			End Try
		End Using
	End Sub

	''' <summary>
	''' Loads the rows whose columns equal the given parameter values, with one column per parameter
	''' name.
	''' </summary>
	Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)

		Using objTrace As modPerformance.TraceObject = New modPerformance.TraceObject()

			Try
				' Filters are joined with AND. Passing @DBSynchIsClient and @DBSynchIsActive gives
				' WHERE [DBSynchIsClient] = @DBSynchIsClient AND [DBSynchIsActive] =
				' @DBSynchIsActive. An empty array adds no WHERE clause and returns every row.
				Dim lstrWhereItems As New List(Of String)
				Dim spFilterParam As SqlParameter
				' Each parameter name is also used as the column name. '@DBSynchIsActive' becomes
				' [DBSynchIsActive] = @DBSynchIsActive, so a name that is not a column of xDBSynch
				' fails when the command runs. Trim removes every leading and trailing @ but keeps
				' spaces, so the rest of the name must match the column exactly.
				Dim strSQL As String = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] FROM [xDBSynch]"
				' For each parameter in the array
				For Each spFilterParam In aspParams
					' If the parameter name does not have a leading @ then reject it
					If Not spFilterParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spFilterParam.ParameterName)
					' Add this parameter to the list of filters
					lstrWhereItems.Add("[" & spFilterParam.ParameterName.Trim("@"c) & "] = " & spFilterParam.ParameterName)
				Next

				' If there is at least one item in the list of filters then construct the WHERE clause accordingly
				If lstrWhereItems.Count > 0 Then
					' Add the WHERE clause
					strSQL = strSQL & " WHERE " & Join(lstrWhereItems.ToArray, " AND ")
				End If

				' The caller's connection is used as given and is not closed here.
				' SqlDataAdapter.Fill opens a closed connection for the call and closes it again,
				' and leaves an open connection open.
				Using cmdTemp As SqlCommand = New SqlCommand(strSQL, scConnection)
					cmdTemp.CommandTimeout = 60
					' An SqlParameter can belong to only one command's collection, so a parameter
					' object already added to another command is rejected with ArgumentException.
					' Callers should pass new parameter objects on every call.
					cmdTemp.Parameters.AddRange(aspParams)

					Using daTemp As SqlDataAdapter = New SqlDataAdapter(cmdTemp)
						' Fill adds rows to an existing xDBSynch table rather than replacing them.
						' No primary key is loaded here, so filling the same dataset twice
						' duplicates every row unless the table is cleared first or already has a
						' key.
						daTemp.Fill(dsDataSet, "xDBSynch")
					End Using
				End Using

			Catch excError As System.Threading.ThreadAbortException
				' Rethrow as this is usually generated deliberately from Response.End or Server.Transfer
				objTrace.Exception(excError)
				Throw
				' don't trap error as you need to preserve the thread abort exception or else ASPX won't run properly

			Catch excError As Exception
				objTrace.Exception(excError)
				Throw New ApplicationException("clsDbxDBSynch.Fill: Error retrieving data from table ""xDBSynch"": " _
					& excError.Message, excError)

			End Try
		End Using
	End Sub

	''' <summary>
	''' Loads the same rows as the parameter Fill, sorted by strOrderBy.
	''' </summary>
	Friend Overloads Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String _
		, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)

		Using objTrace As modPerformance.TraceObject = New modPerformance.TraceObject()

			Try
				Dim lstrWhereItems As New List(Of String)
				Dim spFilterParam As SqlParameter
				Dim strSQL As String = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] FROM [xDBSynch]"
				' For each parameter in the array
				For Each spFilterParam In aspParams
					' If the parameter name does not have a leading @ then reject it
					If Not spFilterParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spFilterParam.ParameterName)
					' Add this parameter to the list of filters
					lstrWhereItems.Add("[" & spFilterParam.ParameterName.Trim("@"c) & "] = " & spFilterParam.ParameterName)
				Next

				' If there is at least one item in the list of filters then construct the WHERE clause accordingly
				If lstrWhereItems.Count > 0 Then
					' Add the WHERE clause
					strSQL = strSQL & " WHERE " & Join(lstrWhereItems.ToArray, " AND ")
				End If
				' ORDER BY has to follow WHERE. strOrderBy is inserted as written.
				strSQL = strSQL & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using cmdTemp As SqlCommand = New SqlCommand(strSQL, scConnection)
					cmdTemp.CommandTimeout = 60
					cmdTemp.Parameters.AddRange(aspParams)

					Using daTemp As SqlDataAdapter = New SqlDataAdapter(cmdTemp)
						daTemp.Fill(dsDataSet, "xDBSynch")
					End Using
				End Using

			Catch excError As System.Threading.ThreadAbortException
				' Rethrow as this is usually generated deliberately from Response.End or Server.Transfer
				objTrace.Exception(excError)
				Throw
				' don't trap error as you need to preserve the thread abort exception or else ASPX won't run properly

			Catch excError As Exception
				objTrace.Exception(excError)
				Throw New ApplicationException("clsDbxDBSynch.Fill: Error retrieving data from table ""xDBSynch"": " _
					& excError.Message, excError)

			End Try
		End Using
	End Sub

	''' <summary>
	''' Works like the parameter Fill, except that String values are matched as LIKE patterns and
	''' other values with =.
	''' </summary>
	Friend Overloads Shared Sub FillLike(dsDataSet As DataSet, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)

		Using objTrace As modPerformance.TraceObject = New modPerformance.TraceObject()

			Try
				Dim lstrWhereItems As New List(Of String)
				Dim spFilterParam As SqlParameter
				' A String value is matched with LIKE, so % and _ in it act as wildcards. For
				' example, @DBSynchSiteName set to "North%" matches every site name starting with
				' North, and a value with no wildcards matches the whole column.
				Dim strSQL As String = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] FROM [xDBSynch]"
				' For each parameter in the array
				For Each spFilterParam In aspParams
					' If the parameter name does not have a leading @ then reject it
					If Not spFilterParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spFilterParam.ParameterName)
					' If this is a string then we will use LIKE
					If TypeOf spFilterParam.Value Is String Then
						' This is a string so use a like
						lstrWhereItems.Add("[" & spFilterParam.ParameterName.Trim("@"c) & "] LIKE " & spFilterParam.ParameterName)
					Else
					' Any value that is not a String, including Guid, Boolean and DBNull.Value, is
					' compared with =. Under the default ANSI_NULLS setting, a DBNull value
					' matches no rows.
					lstrWhereItems.Add("[" & spFilterParam.ParameterName.Trim("@"c) & "] = " & spFilterParam.ParameterName)
					End If
				Next

				' If there is at least one item in the list of filters then construct the WHERE clause accordingly
				If lstrWhereItems.Count > 0 Then
					' Add the WHERE clause
					strSQL = strSQL & " WHERE " & Join(lstrWhereItems.ToArray, " AND ")
				End If

				Using cmdTemp As SqlCommand = New SqlCommand(strSQL, scConnection)
					cmdTemp.CommandTimeout = 60
					cmdTemp.Parameters.AddRange(aspParams)

					Using daTemp As SqlDataAdapter = New SqlDataAdapter(cmdTemp)
						daTemp.Fill(dsDataSet, "xDBSynch")
					End Using
				End Using

			Catch excError As System.Threading.ThreadAbortException
				' Rethrow as this is usually generated deliberately from Response.End or Server.Transfer
				objTrace.Exception(excError)
				Throw
				' don't trap error as you need to preserve the thread abort exception or else ASPX won't run properly

			Catch excError As Exception
				objTrace.Exception(excError)
				Throw New ApplicationException("clsDbxDBSynch.Fill: Error retrieving data from table ""xDBSynch"": " _
					& excError.Message, excError)

			End Try
		End Using
	End Sub

	''' <summary>
	''' Works like FillLike, with the result sorted by strOrderBy.
	''' </summary>
	Friend Overloads Shared Sub FillLikeSort(dsDataSet As DataSet, strOrderBy As String _
		, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)

		Using objTrace As modPerformance.TraceObject = New modPerformance.TraceObject()

			Try
				Dim lstrWhereItems As New List(Of String)
				Dim spFilterParam As SqlParameter
				Dim strSQL As String = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] FROM [xDBSynch]"
				' For each parameter in the array
				For Each spFilterParam In aspParams
					' If the parameter name does not have a leading @ then reject it
					If Not spFilterParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spFilterParam.ParameterName)
					' If this is a string then we will use LIKE
					If TypeOf spFilterParam.Value Is String Then
						' This is a string so use a like
						lstrWhereItems.Add("[" & spFilterParam.ParameterName.Trim("@"c) & "] LIKE " & spFilterParam.ParameterName)
					Else
					lstrWhereItems.Add("[" & spFilterParam.ParameterName.Trim("@"c) & "] = " & spFilterParam.ParameterName)
					End If
				Next

				' If there is at least one item in the list of filters then construct the WHERE clause accordingly
				If lstrWhereItems.Count > 0 Then
					' Add the WHERE clause
					strSQL = strSQL & " WHERE " & Join(lstrWhereItems.ToArray, " AND ")
				End If
				strSQL = strSQL & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using cmdTemp As SqlCommand = New SqlCommand(strSQL, scConnection)
					cmdTemp.CommandTimeout = 60
					cmdTemp.Parameters.AddRange(aspParams)

					Using daTemp As SqlDataAdapter = New SqlDataAdapter(cmdTemp)
						daTemp.Fill(dsDataSet, "xDBSynch")
					End Using
				End Using

			Catch excError As System.Threading.ThreadAbortException
				' Rethrow as this is usually generated deliberately from Response.End or Server.Transfer
				objTrace.Exception(excError)
				Throw
				' don't trap error as you need to preserve the thread abort exception or else ASPX won't run properly

			Catch excError As Exception
				objTrace.Exception(excError)
				Throw New ApplicationException("clsDbxDBSynch.Fill: Error retrieving data from table ""xDBSynch"": " _
					& excError.Message, excError)

			End Try
		End Using
	End Sub

	''' <summary>
	''' Loads the rows whose DBSynchID equals guidDBSynchID on the caller's connection.
	''' </summary>
	Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, guidDBSynchID As Guid)

		Using objTrace As modPerformance.TraceObject = New modPerformance.TraceObject()

			Try
				Dim strSQL As String = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] FROM [xDBSynch] WHERE [DBSynchID] = @DBSynchID"
				Using cmdTemp As SqlCommand = New SqlCommand(strSQL, scConnection)
					cmdTemp.CommandTimeout = 60
					cmdTemp.Parameters.AddWithValue("@DBSynchID", guidDBSynchID)

					Using daTemp As SqlDataAdapter = New SqlDataAdapter(cmdTemp)
						daTemp.Fill(dsDataSet, "xDBSynch")
					End Using
				End Using

			Catch excError As System.Threading.ThreadAbortException
				' Rethrow as this is usually generated deliberately from Response.End or Server.Transfer
				objTrace.Exception(excError)
				Throw
				' don't trap error as you need to preserve the thread abort exception or else ASPX won't run properly

			Catch excError As Exception
				objTrace.Exception(excError)
				Throw New ApplicationException("clsDbxDBSynch.Fill: Error retrieving data from table ""xDBSynch"": " _
					& excError.Message, excError)

			End Try
		End Using
	End Sub

	''' <summary>
	''' Loads the rows whose DBSynchID equals guidDBSynchID on the caller's connection, sorted by
	''' strOrderBy.
	''' </summary>
	Friend Overloads Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String _
		, scConnection As SqlConnection, guidDBSynchID As Guid)

		Using objTrace As modPerformance.TraceObject = New modPerformance.TraceObject()

			Try
				Dim strSQL As String = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] FROM [xDBSynch] WHERE [DBSynchID] = @DBSynchID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using cmdTemp As SqlCommand = New SqlCommand(strSQL, scConnection)
					cmdTemp.CommandTimeout = 60
					cmdTemp.Parameters.AddWithValue("@DBSynchID", guidDBSynchID)

					Using daTemp As SqlDataAdapter = New SqlDataAdapter(cmdTemp)
						daTemp.Fill(dsDataSet, "xDBSynch")
					End Using
				End Using

			Catch excError As System.Threading.ThreadAbortException
				' Rethrow as this is usually generated deliberately from Response.End or Server.Transfer
				objTrace.Exception(excError)
				Throw
				' don't trap error as you need to preserve the thread abort exception or else ASPX won't run properly

			Catch excError As Exception
				objTrace.Exception(excError)
				Throw New ApplicationException("clsDbxDBSynch.Fill: Error retrieving data from table ""xDBSynch"": " _
					& excError.Message, excError)

			End Try
		End Using
	End Sub

	''' <summary>
	''' Loads every xDBSynch row inside the caller's transaction.
	''' </summary>
	Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection _
		, stTransaction As SqlTransaction)

		Using objTrace As modPerformance.TraceObject = New modPerformance.TraceObject()

			Try
				Dim strSQL As String = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] FROM [xDBSynch]"
				' The transaction is passed so the read runs inside the caller's pending
				' transaction on this connection.
				Using cmdTemp As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
					cmdTemp.CommandTimeout = 60

					Using daTemp As SqlDataAdapter = New SqlDataAdapter(cmdTemp)
						daTemp.Fill(dsDataSet, "xDBSynch")
					End Using
				End Using

			Catch excError As System.Threading.ThreadAbortException
				' Rethrow as this is usually generated deliberately from Response.End or Server.Transfer
				objTrace.Exception(excError)
				Throw
				' don't trap error as you need to preserve the thread abort exception or else ASPX won't run properly

			Catch excError As Exception
				objTrace.Exception(excError)
				Throw New ApplicationException("clsDbxDBSynch.Fill: Error retrieving data from table ""xDBSynch"": " _
					& excError.Message, excError)

			End Try
		End Using
	End Sub

	''' <summary>
	''' Loads every row inside the caller's transaction, sorted by strOrderBy.
	''' </summary>
	Friend Overloads Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String _
		, scConnection As SqlConnection, stTransaction As SqlTransaction)

		Using objTrace As modPerformance.TraceObject = New modPerformance.TraceObject()

			Try
				Dim strSQL As String = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] FROM [xDBSynch] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using cmdTemp As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
					cmdTemp.CommandTimeout = 60

					Using daTemp As SqlDataAdapter = New SqlDataAdapter(cmdTemp)
						daTemp.Fill(dsDataSet, "xDBSynch")
					End Using
				End Using

			Catch excError As System.Threading.ThreadAbortException
				' Rethrow as this is usually generated deliberately from Response.End or Server.Transfer
				objTrace.Exception(excError)
				Throw
				' don't trap error as you need to preserve the thread abort exception or else ASPX won't run properly

			Catch excError As Exception
				objTrace.Exception(excError)
				Throw New ApplicationException("clsDbxDBSynch.Fill: Error retrieving data from table ""xDBSynch"": " _
					& excError.Message, excError)

			End Try
		End Using
	End Sub

	''' <summary>
	''' Loads the rows equal to the given parameters inside the caller's transaction.
	''' </summary>
	Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection _
		, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)

		Using objTrace As modPerformance.TraceObject = New modPerformance.TraceObject()

			Try
				Dim lstrWhereItems As New List(Of String)
				Dim spFilterParam As SqlParameter
				Dim strSQL As String = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] FROM [xDBSynch]"
				' For each parameter in the array
				For Each spFilterParam In aspParams
					' If the parameter name does not have a leading @ then reject it
					If Not spFilterParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spFilterParam.ParameterName)
					' Add this parameter to the list of filters
					lstrWhereItems.Add("[" & spFilterParam.ParameterName.Trim("@"c) & "] = " & spFilterParam.ParameterName)
				Next

				' If there is at least one item in the list of filters then construct the WHERE clause accordingly
				If lstrWhereItems.Count > 0 Then
					' Add the WHERE clause
					strSQL = strSQL & " WHERE " & Join(lstrWhereItems.ToArray, " AND ")
				End If

				' stTransaction must be the pending transaction of scConnection. While a local
				' transaction is pending, a command without it, or with one from another
				' connection, throws InvalidOperationException.
				Using cmdTemp As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
					cmdTemp.CommandTimeout = 60
					cmdTemp.Parameters.AddRange(aspParams)

					Using daTemp As SqlDataAdapter = New SqlDataAdapter(cmdTemp)
						daTemp.Fill(dsDataSet, "xDBSynch")
					End Using
				End Using

			Catch excError As System.Threading.ThreadAbortException
				' Rethrow as this is usually generated deliberately from Response.End or Server.Transfer
				objTrace.Exception(excError)
				Throw
				' don't trap error as you need to preserve the thread abort exception or else ASPX won't run properly

			Catch excError As Exception
				objTrace.Exception(excError)
				Throw New ApplicationException("clsDbxDBSynch.Fill: Error retrieving data from table ""xDBSynch"": " _
					& excError.Message, excError)

			End Try
		End Using
	End Sub

	''' <summary>
	''' Loads the rows equal to the given parameters inside the caller's transaction, sorted by
	''' strOrderBy.
	''' </summary>
	Friend Overloads Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String _
		, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)

		Using objTrace As modPerformance.TraceObject = New modPerformance.TraceObject()

			Try
				Dim lstrWhereItems As New List(Of String)
				Dim spFilterParam As SqlParameter
				Dim strSQL As String = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] FROM [xDBSynch]"
				' For each parameter in the array
				For Each spFilterParam In aspParams
					' If the parameter name does not have a leading @ then reject it
					If Not spFilterParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spFilterParam.ParameterName)
					' Add this parameter to the list of filters
					lstrWhereItems.Add("[" & spFilterParam.ParameterName.Trim("@"c) & "] = " & spFilterParam.ParameterName)
				Next

				' If there is at least one item in the list of filters then construct the WHERE clause accordingly
				If lstrWhereItems.Count > 0 Then
					' Add the WHERE clause
					strSQL = strSQL & " WHERE " & Join(lstrWhereItems.ToArray, " AND ")
				End If
				strSQL = strSQL & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using cmdTemp As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
					cmdTemp.CommandTimeout = 60
					cmdTemp.Parameters.AddRange(aspParams)

					Using daTemp As SqlDataAdapter = New SqlDataAdapter(cmdTemp)
						daTemp.Fill(dsDataSet, "xDBSynch")
					End Using
				End Using

			Catch excError As System.Threading.ThreadAbortException
				' Rethrow as this is usually generated deliberately from Response.End or Server.Transfer
				objTrace.Exception(excError)
				Throw
				' don't trap error as you need to preserve the thread abort exception or else ASPX won't run properly

			Catch excError As Exception
				objTrace.Exception(excError)
				Throw New ApplicationException("clsDbxDBSynch.Fill: Error retrieving data from table ""xDBSynch"": " _
					& excError.Message, excError)

			End Try
		End Using
	End Sub

	''' <summary>
	''' Runs the LIKE filter inside the caller's transaction.
	''' </summary>
	Friend Overloads Shared Sub FillLike(dsDataSet As DataSet, scConnection As SqlConnection _
		, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)

		Using objTrace As modPerformance.TraceObject = New modPerformance.TraceObject()

			Try
				Dim lstrWhereItems As New List(Of String)
				Dim spFilterParam As SqlParameter
				Dim strSQL As String = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] FROM [xDBSynch]"
				' For each parameter in the array
				For Each spFilterParam In aspParams
					' If the parameter name does not have a leading @ then reject it
					If Not spFilterParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spFilterParam.ParameterName)
					' If this is a string then we will use LIKE
					If TypeOf spFilterParam.Value Is String Then
						' This is a string so use a like
						lstrWhereItems.Add("[" & spFilterParam.ParameterName.Trim("@"c) & "] LIKE " & spFilterParam.ParameterName)
					Else
					lstrWhereItems.Add("[" & spFilterParam.ParameterName.Trim("@"c) & "] = " & spFilterParam.ParameterName)
					End If
				Next

				' If there is at least one item in the list of filters then construct the WHERE clause accordingly
				If lstrWhereItems.Count > 0 Then
					' Add the WHERE clause
					strSQL = strSQL & " WHERE " & Join(lstrWhereItems.ToArray, " AND ")
				End If

				Using cmdTemp As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
					cmdTemp.CommandTimeout = 60
					cmdTemp.Parameters.AddRange(aspParams)

					Using daTemp As SqlDataAdapter = New SqlDataAdapter(cmdTemp)
						daTemp.Fill(dsDataSet, "xDBSynch")
					End Using
				End Using

			Catch excError As System.Threading.ThreadAbortException
				' Rethrow as this is usually generated deliberately from Response.End or Server.Transfer
				objTrace.Exception(excError)
				Throw
				' don't trap error as you need to preserve the thread abort exception or else ASPX won't run properly

			Catch excError As Exception
				objTrace.Exception(excError)
				Throw New ApplicationException("clsDbxDBSynch.Fill: Error retrieving data from table ""xDBSynch"": " _
					& excError.Message, excError)

			End Try
		End Using
	End Sub

	''' <summary>
	''' Runs the LIKE filter inside the caller's transaction, sorted by strOrderBy.
	''' </summary>
	Friend Overloads Shared Sub FillLikeSort(dsDataSet As DataSet, strOrderBy As String _
		, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)

		Using objTrace As modPerformance.TraceObject = New modPerformance.TraceObject()

			Try
				Dim lstrWhereItems As New List(Of String)
				Dim spFilterParam As SqlParameter
				Dim strSQL As String = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] FROM [xDBSynch]"
				' For each parameter in the array
				For Each spFilterParam In aspParams
					' If the parameter name does not have a leading @ then reject it
					If Not spFilterParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spFilterParam.ParameterName)
					' If this is a string then we will use LIKE
					If TypeOf spFilterParam.Value Is String Then
						' This is a string so use a like
						lstrWhereItems.Add("[" & spFilterParam.ParameterName.Trim("@"c) & "] LIKE " & spFilterParam.ParameterName)
					Else
					lstrWhereItems.Add("[" & spFilterParam.ParameterName.Trim("@"c) & "] = " & spFilterParam.ParameterName)
					End If
				Next

				' If there is at least one item in the list of filters then construct the WHERE clause accordingly
				If lstrWhereItems.Count > 0 Then
					' Add the WHERE clause
					strSQL = strSQL & " WHERE " & Join(lstrWhereItems.ToArray, " AND ")
				End If
				strSQL = strSQL & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using cmdTemp As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
					cmdTemp.CommandTimeout = 60
					cmdTemp.Parameters.AddRange(aspParams)

					Using daTemp As SqlDataAdapter = New SqlDataAdapter(cmdTemp)
						daTemp.Fill(dsDataSet, "xDBSynch")
					End Using
				End Using

			Catch excError As System.Threading.ThreadAbortException
				' Rethrow as this is usually generated deliberately from Response.End or Server.Transfer
				objTrace.Exception(excError)
				Throw
				' don't trap error as you need to preserve the thread abort exception or else ASPX won't run properly

			Catch excError As Exception
				objTrace.Exception(excError)
				Throw New ApplicationException("clsDbxDBSynch.Fill: Error retrieving data from table ""xDBSynch"": " _
					& excError.Message, excError)

			End Try
		End Using
	End Sub

End Class

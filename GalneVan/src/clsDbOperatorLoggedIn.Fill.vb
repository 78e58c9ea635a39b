' Reads rows with the three columns OperatorCode, Register and LastSeenUTC from the
' OperatorLoggedIn table through ADO.NET. Each GetRecord and Fill method builds one SELECT text,
' turns each SqlParameter into an equality or LIKE test on the column named by that parameter
' (minus its '@'), ANDs the tests into a WHERE clause, optionally appends an ORDER BY checked by
' ValidatedOperatorLoggedInOrderBy, and runs it with a SqlDataAdapter into a table named
' "OperatorLoggedIn". The overloads differ in where the connection comes from: a new one from
' g_strConnectionString, the caller's connection, or the caller's connection plus a transaction.
' GetRecord and GetRecordLike return a new clsDsOperatorLoggedIn instead of filling the caller's
' DataSet. Failures are passed to the trace object and rethrown wrapped in ApplicationException,
' except thread aborts, which are rethrown as they are.
Partial Public NotInheritable Class clsDbOperatorLoggedIn

#Region " GetRecord() methods "

	Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsOperatorLoggedIn

		' The trace object spans the whole call, including both Catch blocks, which report to it
		' before rethrowing.
		Using ptTrace As New modPerformance.TraceObject

			Try
				Dim strSelect As String
				Dim aslParameterList As New List(Of String)
				Dim sqlParameter As SqlClient.SqlParameter

				'***** Build SELECT statement *****

				' Initialise the SELECT statement
				strSelect = "SELECT [OperatorCode], [Register], [LastSeenUTC]" & _
					" FROM [OperatorLoggedIn]"

				' Add each parameter to the WHERE clause 
				For Each sqlParameter In aspParams
					' All parameter names should begin with an '@'
					If Not sqlParameter.ParameterName.StartsWith("@") Then
						' This throw happens inside the Try, so the general Catch below wraps it
						' again. The caller sees "clsDbOperatorLoggedIn.GetRecord: Error
						' retrieving data ...: Parameter name missing leading '@'. ..." with this
						' exception as InnerException. Because the check runs while the text is
						' built, no command is created for a bad name.
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParameter.ParameterName)
					End If
					' The column name comes from the parameter name itself. Trim("@"c) strips
					' leading and trailing '@' characters, so "@LastSeenUTC" yields "[LastSeenUTC]
					' = @LastSeenUTC". The name goes into the SQL text while only the value
					' travels as a parameter, so a name that is not a column of the table fails at
					' the server.
					aslParameterList.Add("[" & sqlParameter.ParameterName.Trim("@"c) & "] = " & sqlParameter.ParameterName)
				Next

				' Append the WHERE clause (if any parameters)
				If aslParameterList.Count > 0 Then
					' Join puts " AND " between the tests, so a row must satisfy all of them. The
					' Count check keeps an empty ParamArray from producing a bare WHERE.
					strSelect &= " WHERE " & Join(aslParameterList.ToArray, " AND ")
				End If

				'***** Create command *****

				Using sqlComm As New SqlClient.SqlCommand(strSelect, scConnection, stTransaction)

					' Set command timeout
					sqlComm.CommandTimeout = 60

					' Add parameters
					sqlComm.Parameters.AddRange(aspParams)

					' The adapter uses the command as its SelectCommand. The table name
					' "OperatorLoggedIn" passed to Fill decides which table of the DataSet
					' receives the rows, and Fill creates that table if the DataSet lacks it.
					Using sqlDA As New SqlClient.SqlDataAdapter(sqlComm)

						' Create dataset
						GetRecord = New clsDsOperatorLoggedIn

						'***** Fill DataAdapter via Command object *****

						sqlDA.Fill(GetRecord, "OperatorLoggedIn")

					End Using
				End Using

			Catch exThread As Threading.ThreadAbortException
				' A ThreadAbortException is traced and rethrown unchanged with Throw, so it is not
				' wrapped like other failures. This Catch must stay before the general one,
				' because the first matching Catch wins.
				ptTrace.Exception(exThread)
				Throw

			Catch ex As Exception
				ptTrace.Exception(ex)
				' Any other failure, whether from the server, a timeout or the '@' check above, is
				' rethrown as an ApplicationException. Its message puts the method and table
				' before ex.Message, and its InnerException keeps the original for the caller.
				Throw New ApplicationException("clsDbOperatorLoggedIn.GetRecord: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
			End Try

		End Using

	End Function

	Friend Shared Function GetRecordLike(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsOperatorLoggedIn

		Using ptTrace As New modPerformance.TraceObject

			Try
				Dim strSelect As String
				Dim aslParameterList As New List(Of String)
				Dim sqlParameter As SqlClient.SqlParameter

				'***** Build SELECT statement *****

				' Initialise the SELECT statement
				strSelect = "SELECT [OperatorCode], [Register], [LastSeenUTC]" & _
					" FROM [OperatorLoggedIn]"

				' Add each parameter to the WHERE clause 
				For Each sqlParameter In aspParams
					' All parameter names should begin with an '@'
					If Not sqlParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParameter.ParameterName)
					End If
					' TypeOf ... Is String is False for Nothing and for DBNull.Value, so those
					' parameters take the '=' branch, as do dates and numbers such as a
					' LastSeenUTC value.
					If TypeOf sqlParameter.Value Is String Then
						aslParameterList.Add("[" & sqlParameter.ParameterName.Trim("@"c) & "] LIKE " & sqlParameter.ParameterName)
					Else
						aslParameterList.Add("[" & sqlParameter.ParameterName.Trim("@"c) & "] = " & sqlParameter.ParameterName)
					End If
				Next

				' Append the WHERE clause (if any parameters)
				If aslParameterList.Count > 0 Then
					strSelect &= " WHERE " & Join(aslParameterList.ToArray, " AND ")
				End If

				'***** Create command *****

				Using sqlComm As New SqlClient.SqlCommand(strSelect, scConnection, stTransaction)

					' Set command timeout
					sqlComm.CommandTimeout = 60

					' Add parameters
					sqlComm.Parameters.AddRange(aspParams)

					Using sqlDA As New SqlClient.SqlDataAdapter(sqlComm)

						' Create dataset
						GetRecordLike = New clsDsOperatorLoggedIn

						'***** Fill DataAdapter via Command object *****

						sqlDA.Fill(GetRecordLike, "OperatorLoggedIn")

					End Using
				End Using

			Catch exThread As Threading.ThreadAbortException
				ptTrace.Exception(exThread)
				Throw

			Catch ex As Exception
				ptTrace.Exception(ex)
				Throw New ApplicationException("clsDbOperatorLoggedIn.GetRecord: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
			End Try

		End Using

	End Function

#End Region

#Region " Fill() methods "

	''' <summary>
	''' Loads every row of the table, unfiltered and unsorted, into the caller's DataSet on a
	''' connection it opens and disposes itself. If the "OperatorLoggedIn" table of dsDataSet
	''' already holds rows, Fill adds to them, or refreshes rows with the same key when the table
	''' has a primary key, rather than clearing the table first.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet)

		Using ptTrace As New modPerformance.TraceObject

			Try
				Dim strSelect As String

				' Initialise the SELECT statement
				strSelect = "SELECT [OperatorCode], [Register], [LastSeenUTC]" & _
					" FROM [OperatorLoggedIn]"

				' The connection lives only for this call. The Using block disposes it, which
				' closes it, even when Fill throws, so the explicit Close below only matters on
				' the success path.
				Using sqlConn As New SqlClient.SqlConnection(g_strConnectionString)

					sqlConn.Open()

					Using sqlComm As New SqlClient.SqlCommand(strSelect, sqlConn)

						' CommandTimeout is in seconds; 60 doubles the SqlCommand default of 30.
						sqlComm.CommandTimeout = 60

						Using sqlDA As New SqlClient.SqlDataAdapter(sqlComm)

							' Fill's return value, the number of rows added or refreshed, is not
							' used.
							sqlDA.Fill(dsDataSet, "OperatorLoggedIn")

						End Using
					End Using

					sqlConn.Close()

				End Using

			Catch exThread As Threading.ThreadAbortException
				ptTrace.Exception(exThread)
				Throw

			Catch ex As Exception
				ptTrace.Exception(ex)
				Throw New ApplicationException("clsDbOperatorLoggedIn.Fill: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
			End Try

		End Using

	End Sub

	''' <summary>
	''' Like Fill(dsDataSet), but the rows arrive sorted by strOrderBy, e.g. "LastSeenUTC DESC,
	''' OperatorCode". The clause is checked while the SELECT string is built, so a rejected clause
	''' throws before any connection is opened. It reaches the caller wrapped with the
	''' "clsDbOperatorLoggedIn.Fill:" prefix.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)

		Using ptTrace As New modPerformance.TraceObject

			Try
				Dim strSelect As String

				' Initialise the SELECT statement
				strSelect = "SELECT [OperatorCode], [Register], [LastSeenUTC]" & _
					" FROM [OperatorLoggedIn]" & _
					" ORDER BY " & ValidatedOperatorLoggedInOrderBy(strOrderBy)

				Using sqlConn As New SqlClient.SqlConnection(g_strConnectionString)

					sqlConn.Open()

					Using sqlComm As New SqlClient.SqlCommand(strSelect, sqlConn)

						sqlComm.CommandTimeout = 60

						Using sqlDA As New SqlClient.SqlDataAdapter(sqlComm)

							sqlDA.Fill(dsDataSet, "OperatorLoggedIn")

						End Using
					End Using

					sqlConn.Close()

				End Using

			Catch exThread As Threading.ThreadAbortException
				ptTrace.Exception(exThread)
				Throw

			Catch ex As Exception
				ptTrace.Exception(ex)
				Throw New ApplicationException("clsDbOperatorLoggedIn.Fill: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
			End Try

		End Using

	End Sub

	''' <summary>
	''' Filtered load on a private connection. Each parameter adds an exact-match test as in
	''' GetRecord, and with no parameters it behaves like Fill(dsDataSet). The '@' checks and the
	''' WHERE text are finished before the connection is opened.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

		Using ptTrace As New modPerformance.TraceObject

			Try
				Dim strSelect As String
				Dim aslParameterList As New List(Of String)
				Dim sqlParameter As SqlClient.SqlParameter


				'***** Build SELECT statement *****

				' Initialise the SELECT statement
				strSelect = "SELECT [OperatorCode], [Register], [LastSeenUTC]" & _
					" FROM [OperatorLoggedIn]"

				' Add each parameter to the WHERE clause 
				For Each sqlParameter In aspParams
					' All parameter names should begin with an '@'
					If Not sqlParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParameter.ParameterName)
					End If
					aslParameterList.Add("[" & sqlParameter.ParameterName.Trim("@"c) & "] = " & sqlParameter.ParameterName)
				Next

				' Append the WHERE clause (if any parameters)
				If aslParameterList.Count > 0 Then
					strSelect &= " WHERE " & Join(aslParameterList.ToArray, " AND ")
				End If

				'***** Create command *****

				Using sqlConn As New SqlClient.SqlConnection(g_strConnectionString)

					sqlConn.Open()

					Using sqlComm As New SqlClient.SqlCommand(strSelect, sqlConn)

						sqlComm.CommandTimeout = 60
						' ADO.NET lets a SqlParameter sit in only one command's Parameters
						' collection at a time. The @names written into the WHERE text always
						' match the parameters added here, because the text was built from these
						' same objects.
						sqlComm.Parameters.AddRange(aspParams)

						Using sqlDA As New SqlClient.SqlDataAdapter(sqlComm)

							sqlDA.Fill(dsDataSet, "OperatorLoggedIn")

						End Using
					End Using

					sqlConn.Close()

				End Using

			Catch exThread As Threading.ThreadAbortException
				ptTrace.Exception(exThread)
				Throw

			Catch ex As Exception
				ptTrace.Exception(ex)
				Throw New ApplicationException("clsDbOperatorLoggedIn.Fill: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
			End Try

		End Using

	End Sub

	''' <summary>
	''' Combines the filtered load of Fill(dsDataSet, params) with the sort of FillSort(dsDataSet,
	''' strOrderBy), on a connection opened here.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

		Using ptTrace As New modPerformance.TraceObject

			Try
				Dim strSelect As String
				Dim aslParameterList As New List(Of String)
				Dim sqlParameter As SqlClient.SqlParameter

				'***** Build SELECT statement *****

				' Initialise the SELECT statement
				strSelect = "SELECT [OperatorCode], [Register], [LastSeenUTC]" & _
					" FROM [OperatorLoggedIn]"

				' Add each parameter to the WHERE clause 
				For Each sqlParameter In aspParams
					' All parameter names should begin with an '@'
					If Not sqlParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParameter.ParameterName)
					End If
					aslParameterList.Add("[" & sqlParameter.ParameterName.Trim("@"c) & "] = " & sqlParameter.ParameterName)
				Next

				' Append the WHERE clause (if any parameters), and order by clause
				If aslParameterList.Count > 0 Then
					strSelect &= " WHERE " & Join(aslParameterList.ToArray, " AND ")
				End If
				' ORDER BY must follow WHERE in T-SQL, so it is appended only after the optional
				' WHERE. For example, one parameter @Register and "LastSeenUTC DESC" give "...
				' WHERE [Register] = @Register ORDER BY LastSeenUTC DESC".
				strSelect &= " ORDER BY " & ValidatedOperatorLoggedInOrderBy(strOrderBy)

				'***** Create command *****

				Using sqlConn As New SqlClient.SqlConnection(g_strConnectionString)

					sqlConn.Open()

					Using sqlComm As New SqlClient.SqlCommand(strSelect, sqlConn)

						sqlComm.CommandTimeout = 60
						sqlComm.Parameters.AddRange(aspParams)

						Using sqlDA As New SqlClient.SqlDataAdapter(sqlComm)

							sqlDA.Fill(dsDataSet, "OperatorLoggedIn")

						End Using
					End Using

					sqlConn.Close()

				End Using

			Catch exThread As Threading.ThreadAbortException
				ptTrace.Exception(exThread)
				Throw

			Catch ex As Exception
				ptTrace.Exception(ex)
				Throw New ApplicationException("clsDbOperatorLoggedIn.Fill: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
			End Try

		End Using

	End Sub

	''' <summary>
	''' Filtered load with the LIKE rule of GetRecordLike, where String values use LIKE and other
	''' values use '=', on a connection opened and disposed here.
	''' </summary>
	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

		Using ptTrace As New modPerformance.TraceObject

			Try
				Dim strSelect As String
				Dim aslParameterList As New List(Of String)
				Dim sqlParameter As SqlClient.SqlParameter


				'***** Build SELECT statement *****

				' Initialise the SELECT statement
				strSelect = "SELECT [OperatorCode], [Register], [LastSeenUTC]" & _
					" FROM [OperatorLoggedIn]"

				' Add each parameter to the WHERE clause 
				For Each sqlParameter In aspParams
					' All parameter names should begin with an '@'
					If Not sqlParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParameter.ParameterName)
					End If
					' Mixed parameters give mixed tests joined by AND, e.g. @OperatorCode = "A%"
					' and a date in @LastSeenUTC give "[OperatorCode] LIKE @OperatorCode AND
					' [LastSeenUTC] = @LastSeenUTC". Every String value goes through LIKE, so a
					' '%' or '_' inside it acts as a wildcard, not a literal.
					If TypeOf sqlParameter.Value Is String Then
						aslParameterList.Add("[" & sqlParameter.ParameterName.Trim("@"c) & "] LIKE " & sqlParameter.ParameterName)
					Else
						aslParameterList.Add("[" & sqlParameter.ParameterName.Trim("@"c) & "] = " & sqlParameter.ParameterName)
					End If
				Next

				' Append the WHERE clause (if any parameters)
				If aslParameterList.Count > 0 Then
					strSelect &= " WHERE " & Join(aslParameterList.ToArray, " AND ")
				End If

				'***** Create command *****

				Using sqlConn As New SqlClient.SqlConnection(g_strConnectionString)

					sqlConn.Open()

					Using sqlComm As New SqlClient.SqlCommand(strSelect, sqlConn)

						sqlComm.CommandTimeout = 60
						sqlComm.Parameters.AddRange(aspParams)

						Using sqlDA As New SqlClient.SqlDataAdapter(sqlComm)

							sqlDA.Fill(dsDataSet, "OperatorLoggedIn")

						End Using
					End Using

					sqlConn.Close()

				End Using

			Catch exThread As Threading.ThreadAbortException
				ptTrace.Exception(exThread)
				Throw

			Catch ex As Exception
				ptTrace.Exception(ex)
				Throw New ApplicationException("clsDbOperatorLoggedIn.Fill: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
			End Try

		End Using

	End Sub

	''' <summary>
	''' LIKE filtering plus a validated ORDER BY, on a connection opened here. A rejected ORDER BY
	''' or parameter name throws before the connection is opened.
	''' </summary>
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

		Using ptTrace As New modPerformance.TraceObject

			Try
				Dim strSelect As String
				Dim aslParameterList As New List(Of String)
				Dim sqlParameter As SqlClient.SqlParameter

				'***** Build SELECT statement *****

				' Initialise the SELECT statement
				strSelect = "SELECT [OperatorCode], [Register], [LastSeenUTC]" & _
					" FROM [OperatorLoggedIn]"

				' Add each parameter to the WHERE clause 
				For Each sqlParameter In aspParams
					' All parameter names should begin with an '@'
					If Not sqlParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParameter.ParameterName)
					End If
					If TypeOf sqlParameter.Value Is String Then
						aslParameterList.Add("[" & sqlParameter.ParameterName.Trim("@"c) & "] LIKE " & sqlParameter.ParameterName)
					Else
						aslParameterList.Add("[" & sqlParameter.ParameterName.Trim("@"c) & "] = " & sqlParameter.ParameterName)
					End If
				Next

				' Append the WHERE clause (if any parameters), and order by clause
				If aslParameterList.Count > 0 Then
					strSelect &= " WHERE " & Join(aslParameterList.ToArray, " AND ")
				End If
				' The checked text is strOrderBy unchanged, so its spacing, brackets and letter
				' case reach the SQL exactly as given.
				strSelect &= " ORDER BY " & ValidatedOperatorLoggedInOrderBy(strOrderBy)

				'***** Create command *****

				Using sqlConn As New SqlClient.SqlConnection(g_strConnectionString)

					sqlConn.Open()

					Using sqlComm As New SqlClient.SqlCommand(strSelect, sqlConn)

						sqlComm.CommandTimeout = 60
						sqlComm.Parameters.AddRange(aspParams)

						Using sqlDA As New SqlClient.SqlDataAdapter(sqlComm)

							sqlDA.Fill(dsDataSet, "OperatorLoggedIn")

						End Using
					End Using

					sqlConn.Close()

				End Using

			Catch exThread As Threading.ThreadAbortException
				ptTrace.Exception(exThread)
				Throw

			Catch ex As Exception
				ptTrace.Exception(ex)
				Throw New ApplicationException("clsDbOperatorLoggedIn.Fill: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
			End Try

		End Using

	End Sub

#End Region

#Region " Fill(,scConnection) methods "

	''' <summary>
	''' Loads every row through the caller's connection, without a transaction. The connection may
	''' be open or closed: SqlDataAdapter.Fill opens a closed one for the call and closes it again,
	''' and leaves an open one open. If the connection has an uncommitted SqlTransaction, this
	''' command fails, because SqlCommand requires its Transaction to be set in that case.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection)

		Using ptTrace As New modPerformance.TraceObject

			Try
				Dim strSelect As String

				' Initialise the SELECT statement
				strSelect = "SELECT [OperatorCode], [Register], [LastSeenUTC]" & _
					" FROM [OperatorLoggedIn]"

				Using sqlComm As New SqlClient.SqlCommand(strSelect, scConnection)

					sqlComm.CommandTimeout = 60

					Using sqlDA As New SqlClient.SqlDataAdapter(sqlComm)

						sqlDA.Fill(dsDataSet, "OperatorLoggedIn")

					End Using
				End Using

			Catch exThread As Threading.ThreadAbortException
				ptTrace.Exception(exThread)
				Throw

			Catch ex As Exception
				ptTrace.Exception(ex)
				Throw New ApplicationException("clsDbOperatorLoggedIn.Fill: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
			End Try

		End Using

	End Sub

	''' <summary>
	''' Sorted load of all rows through the caller's connection. strOrderBy is checked first, so an
	''' invalid value throws without the command ever being created.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection)

		Using ptTrace As New modPerformance.TraceObject

			Try
				Dim strSelect As String

				' Initialise the SELECT statement
				strSelect = "SELECT [OperatorCode], [Register], [LastSeenUTC]" & _
					" FROM [OperatorLoggedIn]" & _
					" ORDER BY " & ValidatedOperatorLoggedInOrderBy(strOrderBy)

				Using sqlComm As New SqlClient.SqlCommand(strSelect, scConnection)

					sqlComm.CommandTimeout = 60

					Using sqlDA As New SqlClient.SqlDataAdapter(sqlComm)

						sqlDA.Fill(dsDataSet, "OperatorLoggedIn")

					End Using
				End Using

			Catch exThread As Threading.ThreadAbortException
				ptTrace.Exception(exThread)
				Throw

			Catch ex As Exception
				ptTrace.Exception(ex)
				Throw New ApplicationException("clsDbOperatorLoggedIn.Fill: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
			End Try

		End Using

	End Sub

	''' <summary>
	''' Exact-match filtered load on the caller's connection, building the WHERE text exactly as
	''' Fill(dsDataSet, params) does. scConnection is not disposed here; only the command and
	''' adapter are.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

		Using ptTrace As New modPerformance.TraceObject

			Try
				Dim strSelect As String
				Dim aslParameterList As New List(Of String)
				Dim sqlParameter As SqlClient.SqlParameter


				'***** Build SELECT statement *****

				' Initialise the SELECT statement
				strSelect = "SELECT [OperatorCode], [Register], [LastSeenUTC]" & _
					" FROM [OperatorLoggedIn]"

				' Add each parameter to the WHERE clause 
				For Each sqlParameter In aspParams
					' All parameter names should begin with an '@'
					If Not sqlParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParameter.ParameterName)
					End If
					aslParameterList.Add("[" & sqlParameter.ParameterName.Trim("@"c) & "] = " & sqlParameter.ParameterName)
				Next

				' Append the WHERE clause (if any parameters)
				If aslParameterList.Count > 0 Then
					strSelect &= " WHERE " & Join(aslParameterList.ToArray, " AND ")
				End If

				'***** Create command *****

				Using sqlComm As New SqlClient.SqlCommand(strSelect, scConnection)

					sqlComm.CommandTimeout = 60
					sqlComm.Parameters.AddRange(aspParams)

					Using sqlDA As New SqlClient.SqlDataAdapter(sqlComm)

						sqlDA.Fill(dsDataSet, "OperatorLoggedIn")

					End Using
				End Using

			Catch exThread As Threading.ThreadAbortException
				ptTrace.Exception(exThread)
				Throw

			Catch ex As Exception
				ptTrace.Exception(ex)
				Throw New ApplicationException("clsDbOperatorLoggedIn.Fill: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
			End Try

		End Using

	End Sub

	''' <summary>
	''' Exact-match filter and validated sort on the caller's connection. The WHERE and ORDER BY
	''' text are built exactly as in FillSort(dsDataSet, strOrderBy, params).
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

		Using ptTrace As New modPerformance.TraceObject

			Try
				Dim strSelect As String
				Dim aslParameterList As New List(Of String)
				Dim sqlParameter As SqlClient.SqlParameter

				'***** Build SELECT statement *****

				' Initialise the SELECT statement
				strSelect = "SELECT [OperatorCode], [Register], [LastSeenUTC]" & _
					" FROM [OperatorLoggedIn]"

				' Add each parameter to the WHERE clause 
				For Each sqlParameter In aspParams
					' All parameter names should begin with an '@'
					If Not sqlParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParameter.ParameterName)
					End If
					aslParameterList.Add("[" & sqlParameter.ParameterName.Trim("@"c) & "] = " & sqlParameter.ParameterName)
				Next

				' Append the WHERE clause (if any parameters), and order by clause
				If aslParameterList.Count > 0 Then
					strSelect &= " WHERE " & Join(aslParameterList.ToArray, " AND ")
				End If
				strSelect &= " ORDER BY " & ValidatedOperatorLoggedInOrderBy(strOrderBy)

				'***** Create command *****

				Using sqlComm As New SqlClient.SqlCommand(strSelect, scConnection)

					sqlComm.CommandTimeout = 60
					sqlComm.Parameters.AddRange(aspParams)

					Using sqlDA As New SqlClient.SqlDataAdapter(sqlComm)

						sqlDA.Fill(dsDataSet, "OperatorLoggedIn")

					End Using
				End Using

			Catch exThread As Threading.ThreadAbortException
				ptTrace.Exception(exThread)
				Throw

			Catch ex As Exception
				ptTrace.Exception(ex)
				Throw New ApplicationException("clsDbOperatorLoggedIn.Fill: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
			End Try

		End Using

	End Sub

	''' <summary>
	''' LIKE-style filtered load on the caller's connection. Each parameter is turned into a test
	''' the same way as in FillLike(dsDataSet, params).
	''' </summary>
	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

		Using ptTrace As New modPerformance.TraceObject

			Try
				Dim strSelect As String
				Dim aslParameterList As New List(Of String)
				Dim sqlParameter As SqlClient.SqlParameter


				'***** Build SELECT statement *****

				' Initialise the SELECT statement
				strSelect = "SELECT [OperatorCode], [Register], [LastSeenUTC]" & _
					" FROM [OperatorLoggedIn]"

				' Add each parameter to the WHERE clause 
				For Each sqlParameter In aspParams
					' All parameter names should begin with an '@'
					If Not sqlParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParameter.ParameterName)
					End If
					' Only the Value's runtime type decides the operator; the parameter's
					' SqlDbType is not consulted, so a VarChar parameter holding Nothing still
					' gets '='.
					If TypeOf sqlParameter.Value Is String Then
						aslParameterList.Add("[" & sqlParameter.ParameterName.Trim("@"c) & "] LIKE " & sqlParameter.ParameterName)
					Else
						aslParameterList.Add("[" & sqlParameter.ParameterName.Trim("@"c) & "] = " & sqlParameter.ParameterName)
					End If
				Next

				' Append the WHERE clause (if any parameters)
				If aslParameterList.Count > 0 Then
					strSelect &= " WHERE " & Join(aslParameterList.ToArray, " AND ")
				End If

				'***** Create command *****

				Using sqlComm As New SqlClient.SqlCommand(strSelect, scConnection)

					sqlComm.CommandTimeout = 60
					sqlComm.Parameters.AddRange(aspParams)

					Using sqlDA As New SqlClient.SqlDataAdapter(sqlComm)

						sqlDA.Fill(dsDataSet, "OperatorLoggedIn")

					End Using
				End Using

			Catch exThread As Threading.ThreadAbortException
				ptTrace.Exception(exThread)
				Throw

			Catch ex As Exception
				ptTrace.Exception(ex)
				Throw New ApplicationException("clsDbOperatorLoggedIn.Fill: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
			End Try

		End Using

	End Sub

	''' <summary>
	''' The fullest LIKE variant, with LIKE or '=' tests, a validated ORDER BY and the caller's
	''' connection. It sets no transaction on the command, so it cannot run on a connection with an
	''' open local transaction.
	''' </summary>
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

		Using ptTrace As New modPerformance.TraceObject

			Try
				Dim strSelect As String
				Dim aslParameterList As New List(Of String)
				Dim sqlParameter As SqlClient.SqlParameter

				'***** Build SELECT statement *****

				' Initialise the SELECT statement
				strSelect = "SELECT [OperatorCode], [Register], [LastSeenUTC]" & _
					" FROM [OperatorLoggedIn]"

				' Add each parameter to the WHERE clause 
				For Each sqlParameter In aspParams
					' All parameter names should begin with an '@'
					If Not sqlParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParameter.ParameterName)
					End If
					If TypeOf sqlParameter.Value Is String Then
						aslParameterList.Add("[" & sqlParameter.ParameterName.Trim("@"c) & "] LIKE " & sqlParameter.ParameterName)
					Else
						aslParameterList.Add("[" & sqlParameter.ParameterName.Trim("@"c) & "] = " & sqlParameter.ParameterName)
					End If
				Next

				' Append the WHERE clause (if any parameters), and order by clause
				If aslParameterList.Count > 0 Then
					strSelect &= " WHERE " & Join(aslParameterList.ToArray, " AND ")
				End If
				' Every FillSort and FillLikeSort overload routes strOrderBy through this same
				' check before concatenating it into the statement.
				strSelect &= " ORDER BY " & ValidatedOperatorLoggedInOrderBy(strOrderBy)

				'***** Create command *****

				Using sqlComm As New SqlClient.SqlCommand(strSelect, scConnection)

					sqlComm.CommandTimeout = 60
					sqlComm.Parameters.AddRange(aspParams)

					Using sqlDA As New SqlClient.SqlDataAdapter(sqlComm)

						sqlDA.Fill(dsDataSet, "OperatorLoggedIn")

					End Using
				End Using

			Catch exThread As Threading.ThreadAbortException
				ptTrace.Exception(exThread)
				Throw

			Catch ex As Exception
				ptTrace.Exception(ex)
				Throw New ApplicationException("clsDbOperatorLoggedIn.Fill: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
			End Try

		End Using

	End Sub

#End Region

#Region " Fill(,scConnection,stTransaction) methods "

	''' <summary>
	''' Loads every row through the caller's connection with the command enlisted in stTransaction,
	''' so the read runs inside a transaction the caller began on scConnection; stTransaction must
	''' belong to that connection. This is the only Fill overload that takes a transaction, and it
	''' has no filter or sort.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)

		Using ptTrace As New modPerformance.TraceObject

			Try
				Dim strSelect As String

				' Initialise the SELECT statement
				strSelect = "SELECT [OperatorCode], [Register], [LastSeenUTC]" & _
					" FROM [OperatorLoggedIn]"

				Using sqlComm As New SqlClient.SqlCommand(strSelect, scConnection, stTransaction)

					sqlComm.CommandTimeout = 60

					Using sqlDA As New SqlClient.SqlDataAdapter(sqlComm)

						sqlDA.Fill(dsDataSet, "OperatorLoggedIn")

					End Using
				End Using

			Catch exThread As Threading.ThreadAbortException
				ptTrace.Exception(exThread)
				Throw

			Catch ex As Exception
				ptTrace.Exception(ex)
				Throw New ApplicationException("clsDbOperatorLoggedIn.Fill: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
			End Try

		End Using

	End Sub

#End Region

	' Only allow the table's own columns, each optionally followed by ASC or DESC
	Private Shared Function ValidatedOperatorLoggedInOrderBy(ByVal strOrderBy As String) As String

		' Each comma-separated term is checked on its own, e.g. "Register DESC,
		' [OperatorLoggedIn].[LastSeenUTC]" splits into two terms that both pass.
		Dim strTerm As String

		' An empty or Nothing strOrderBy splits into one empty term, which fails the pattern, so
		' at least one column is required. A trailing comma fails the same way, because it leaves
		' an empty last term.
		For Each strTerm In Split(strOrderBy, ",")
			' The pattern allows surrounding whitespace, an optional OperatorLoggedIn. prefix, one
			' of the three column names with or without square brackets, and an optional ASC or
			' DESC, in any letter case. Anything else in a term, such as a number, a function call
			' or a second word, makes it fail.
			If Not Text.RegularExpressions.Regex.IsMatch(strTerm, "^\s*(\[?OperatorLoggedIn\]?\.)?\[?(OperatorCode|Register|LastSeenUTC)\]?(\s+(ASC|DESC))?\s*$", Text.RegularExpressions.RegexOptions.IgnoreCase) Then
				' The whole clause is quoted in the message, and the calling method's Catch then
				' wraps this exception with its own prefix.
				Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
			End If
		Next

		' The input is returned unchanged once every term passes, so the SQL uses the caller's
		' exact text rather than a rebuilt column list.
		Return strOrderBy

	End Function

End Class

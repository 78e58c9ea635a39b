Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosTable

	''' <summary>
	''' Fills the given DataSet with rows from the PosTable table where the specified criteria are met.
	''' </summary>
	''' <param name="dsDataSet">DataSet to fill.</param>
	''' <param name="aspParams">Criteria for selecting rows.</param>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams As SqlParameter())
		' Runs the select with one equality condition per parameter. pfmTrace receives any
		' exception before it is rethrown.
		Using pfmTrace As TraceObject = New TraceObject
			Try
				Dim strSQL As String
				Dim aWhere As New Generic.List(Of String)

				'Build select statement.
				strSQL = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable]"

				'Build where clause.
				For Each pParam As SqlParameter In aspParams
					' This throw is inside the Try, so the caller gets it wrapped by the general
					' catch below, with the "Error retrieving data" prefix and this exception as
					' InnerException. No connection has been opened at this point.
					If Not pParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
					Else
						' The column name is the parameter name with the '@' trimmed off, so every
						' parameter name has to match a PosTable column. For example, "@Location"
						' becomes "[Location] = @Location".
						aWhere.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
					End If
				Next

				'Add where clause to select statement.
				If aWhere.Count > 0 Then
					' Conditions are joined with AND only. With no parameters there is no WHERE
					' clause and every row in PosTable is returned. Two parameters "@Location" and
					' "@Active" give " WHERE [Location] = @Location AND [Active] = @Active".
					strSQL &= " WHERE " & Join(aWhere.ToArray(), " AND ")
				End If

				'Open connection.
				Using scConnection As New SqlConnection(g_strConnectionString)
					' This overload owns its connection. It opens one from g_strConnectionString,
					' and the Using disposes it even when Fill throws.
					scConnection.Open()

					'Create SqlCommand object.
					Using scCommand As New SqlCommand(strSQL, scConnection)
						' Sixty seconds, twice the SqlCommand default of 30. A timeout reaches the
						' caller as the wrapped ApplicationException.
						scCommand.CommandTimeout = 60
						' The caller's own SqlParameter objects are attached to this command.
						' SqlClient allows a parameter in only one command's collection at a time,
						' so each call should get new SqlParameter instances.
						scCommand.Parameters.AddRange(aspParams)

						'Create SqlDataAdapter object.
						Using sdaAdapter As New SqlDataAdapter(scCommand)

							'Fill DataSet.
							sdaAdapter.Fill(dsDataSet, "PosTable")
						End Using
					End Using

					' Reached only on success. On an exception the Using block closes the
					' connection instead.
					scConnection.Close()
				End Using
			Catch pexException As Threading.ThreadAbortException
				' A thread abort is logged and rethrown as is rather than wrapped, so the abort
				' keeps its type. The runtime would raise it again at the end of the catch block
				' in any case.
				pfmTrace.Exception(pexException)
				Throw
			Catch pexException As Exception
				pfmTrace.Exception(pexException)
				' Every failure other than a thread abort reaches the caller as an
				' ApplicationException, with the original as InnerException. This includes the
				' leading '@' check above, SQL syntax errors and timeouts.
				Throw New ApplicationException("clsDbPosTable.Fill: Error retrieving data from table ""PosTable"": " & pexException.Message, pexException)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills the given DataSet with rows from the PosTable table where the specified criteria are met.
	''' </summary>
	''' <param name="dsDataSet">DataSet to fill.</param>
	''' <param name="strOrderBy">String containing the column names to order by with spaces and commas between each column name.</param>
	''' <param name="aspParams">Criteria for selecting rows.</param>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams As SqlParameter())
		' Same filtering as Fill, with strOrderBy added as text after the WHERE clause, for
		' example "[SortOrder], [Name]". The value is not checked here, so a misspelled
		' value only fails when SQL Server parses the statement.
		Using pfmTrace As TraceObject = New TraceObject
			Try
				Dim strSQL As String
				Dim aWhere As New Generic.List(Of String)

				'Build select statement.
				strSQL = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable]"


				'Build where clause.
				For Each pParam As SqlParameter In aspParams
					If Not pParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
					Else
						aWhere.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
					End If
				Next

				'Add where clause to select statement.
				If aWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(aWhere.ToArray(), " AND ")
				End If

				'Add orderby statement
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				'Open connection.
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					'Create SqlCommand object.
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)

						'Create SqlDataAdapter object.
						Using sdaAdapter As New SqlDataAdapter(scCommand)

							'Fill DataSet.
							sdaAdapter.Fill(dsDataSet, "PosTable")
						End Using
					End Using

					scConnection.Close()
				End Using
			Catch pexException As Threading.ThreadAbortException
				pfmTrace.Exception(pexException)
				Throw
			Catch pexException As Exception
				pfmTrace.Exception(pexException)
				Throw New ApplicationException("clsDbPosTable.Fill: Error retrieving data from table ""PosTable"": " & pexException.Message, pexException)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills the given DataSet with rows from the PosTable table where the specified criteria are met allowing the use of
	''' the LIKE comparison for string parameters.
	''' </summary>
	''' <param name="dsDataSet">DataSet to fill.</param>
	''' <param name="aspParams">Criteria for selecting rows.</param>
	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams As SqlParameter())
		' Like Fill, except that String parameter values are compared with LIKE instead of =.
		Using pfmTrace As TraceObject = New TraceObject
			Try
				Dim strSQL As String
				Dim aWhere As New Generic.List(Of String)

				'Build select statement.
				strSQL = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable]"

				'Build where clause.
				For Each pParam As SqlParameter In aspParams
					If Not pParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
					ElseIf TypeOf pParam.Value Is String Then
						' Only String values are compared with LIKE, so any wildcard must be in
						' the value itself. A value of "Patio%" matches every location starting
						' with "Patio", and a value with no wildcard acts as an exact match.
						aWhere.Add("[" & pParam.ParameterName.Trim("@"c) & "] LIKE " & pParam.ParameterName)
					Else
						' Guid, numeric, Boolean and DBNull values take this branch. Under SQL
						' Server's default ANSI_NULLS setting, comparing with NULL through =
						' matches no row.
						aWhere.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
					End If
				Next

				'Add where clause to select statement.
				If aWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(aWhere.ToArray(), " AND ")
				End If

				'Open connection.
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					'Create SqlCommand object.
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)

						'Create SqlDataAdapter object.
						Using sdaAdapter As New SqlDataAdapter(scCommand)

							'Fill DataSet.
							sdaAdapter.Fill(dsDataSet, "PosTable")
						End Using
					End Using

					scConnection.Close()
				End Using
			Catch pexException As Threading.ThreadAbortException
				pfmTrace.Exception(pexException)
				Throw
			Catch pexException As Exception
				pfmTrace.Exception(pexException)
				Throw New ApplicationException("clsDbPosTable.Fill: Error retrieving data from table ""PosTable"": " & pexException.Message, pexException)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills the given DataSet with rows from the PosTable table where the specified criteria are met allowing the use of
	''' the LIKE comparison for string parameters.
	''' </summary>
	''' <param name="dsDataSet">DataSet to fill.</param>
	''' <param name="strOrderBy">String containing the column names to order by with spaces and commas between each column name.</param>
	''' <param name="aspParams">Criteria for selecting rows.</param>
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams As SqlParameter())
		' Combines FillLike's filtering with FillSort's ORDER BY.
		Using pfmTrace As TraceObject = New TraceObject
			Try
				Dim strSQL As String
				Dim aWhere As New Generic.List(Of String)

				'Build select statement.
				strSQL = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable]"

				'Build where clause.
				For Each pParam As SqlParameter In aspParams
					If Not pParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
					ElseIf TypeOf pParam.Value Is String Then
						aWhere.Add("[" & pParam.ParameterName.Trim("@"c) & "] LIKE " & pParam.ParameterName)
					Else
						aWhere.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
					End If
				Next

				'Add where clause to select statement.
				If aWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(aWhere.ToArray(), " AND ")
				End If

				'Add orderby statement
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				'Open connection.
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					'Create SqlCommand object.
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)

						'Create SqlDataAdapter object.
						Using sdaAdapter As New SqlDataAdapter(scCommand)

							'Fill DataSet.
							sdaAdapter.Fill(dsDataSet, "PosTable")
						End Using
					End Using

					scConnection.Close()
				End Using
			Catch pexException As Threading.ThreadAbortException
				pfmTrace.Exception(pexException)
				Throw
			Catch pexException As Exception
				pfmTrace.Exception(pexException)
				Throw New ApplicationException("clsDbPosTable.Fill: Error retrieving data from table ""PosTable"": " & pexException.Message, pexException)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Overload of Fill function with primary key column as a parameter.
	''' </summary>
	''' <param name="dsDataSet">DataSet to fill.</param>
	''' <param name="guidPosTableID">Primary key of row to fill.</param>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal guidPosTableID As System.Guid)
		' Fetches the row whose PosTableID equals guidPosTableID. If none matches, no row is added
		' and no error is raised.
		Using pfmTrace As TraceObject = New TraceObject
			Try
				Dim strSQL As String
				strSQL = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable] WHERE [PosTableID] = @PosTableID"

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						' AddWithValue infers the parameter type from the Guid, which maps to SQL
						' Server's uniqueidentifier.
						scCommand.Parameters.AddWithValue("@PosTableID", guidPosTableID)

						Using sdaAdapter As New SqlDataAdapter(scCommand)
							' Rows are added to the DataSet table named "PosTable", which is
							' created if absent. Existing rows are kept, so filling the same
							' DataSet twice appends the rows again unless the caller has given
							' that table a primary key.
							sdaAdapter.Fill(dsDataSet, "PosTable")
						End Using
					End Using

					scConnection.Close()
				End Using
			Catch pexException As Threading.ThreadAbortException
				pfmTrace.Exception(pexException)
				Throw
			Catch pexException As Exception
				pfmTrace.Exception(pexException)
				Throw New ApplicationException("clsDbPosTable.Fill: Error retrieving data from table ""PosTable"": " & pexException.Message, pexException)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Overload of FillSort function with primary key column as a parameter.
	''' </summary>
	''' <param name="dsDataSet">DataSet to fill.</param>
	''' <param name="strOrderBy">String containing the column names to order by with spaces and commas between each column name.</param>
	''' <param name="guidPosTableID">Primary key of row to fill.</param>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal guidPosTableID As System.Guid)
		' Key lookup with an ORDER BY appended. strOrderBy is still required and must name valid
		' columns, or the whole statement fails.
		Using pfmTrace As TraceObject = New TraceObject
			Try
				Dim strSQL As String
				strSQL = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable] WHERE [PosTableID] = @PosTableID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddWithValue("@PosTableID", guidPosTableID)

						Using sdaAdapter As New SqlDataAdapter(scCommand)
							sdaAdapter.Fill(dsDataSet, "PosTable")
						End Using
					End Using

					scConnection.Close()
				End Using
			Catch pexException As Threading.ThreadAbortException
				pfmTrace.Exception(pexException)
				Throw
			Catch pexException As Exception
				pfmTrace.Exception(pexException)
				Throw New ApplicationException("clsDbPosTable.Fill: Error retrieving data from table ""PosTable"": " & pexException.Message, pexException)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Overload of Fill function with connection as a parameter.
	''' </summary>
	''' <param name="dsDataSet">DataSet to fill.</param>
	''' <param name="scConnection">Connection to use to fill DataSet.</param>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)
		' Returns every row, unfiltered, using the caller's connection.
		Using pfmTrace As TraceObject = New TraceObject
			Try
				Dim strSQL As String
				strSQL = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable]"

				' The caller owns scConnection, and it is never opened, closed or disposed here.
				' SqlDataAdapter.Fill opens a closed connection for the call and closes it again
				' afterwards, and leaves an already open one open.
				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "PosTable")
					End Using
				End Using
			Catch pexException As Threading.ThreadAbortException
				pfmTrace.Exception(pexException)
				Throw
			Catch pexException As Exception
				pfmTrace.Exception(pexException)
				Throw New ApplicationException("clsDbPosTable.Fill: Error retrieving data from table ""PosTable"": " & pexException.Message, pexException)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Overload of FillSort function with connection as a parameter.
	''' </summary>
	''' <param name="dsDataSet">DataSet to fill.</param>
	''' <param name="strOrderBy">String containing the column names to order by with spaces and commas between each column name.</param>
	''' <param name="scConnection">Connection to use to fill DataSet.</param>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)
		' All rows, sorted by strOrderBy, using the caller's connection.
		Using pfmTrace As TraceObject = New TraceObject
			Try
				Dim strSQL As String
				strSQL = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "PosTable")
					End Using
				End Using
			Catch pexException As Threading.ThreadAbortException
				pfmTrace.Exception(pexException)
				Throw
			Catch pexException As Exception
				pfmTrace.Exception(pexException)
				Throw New ApplicationException("clsDbPosTable.Fill: Error retrieving data from table ""PosTable"": " & pexException.Message, pexException)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Overload of Fill function with connection as a parameter.
	''' </summary>
	''' <param name="dsDataSet">DataSet to fill.</param>
	''' <param name="scConnection">Connection to use to fill DataSet.</param>
	''' <param name="aspParams">Criteria for selecting rows.</param>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter())
		' Same WHERE building as the first Fill, run on the caller's connection.
		Using pfmTrace As TraceObject = New TraceObject
			Try
				Dim strSQL As String
				Dim aWhere As New Generic.List(Of String)

				'Build select statement.
				strSQL = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable]"

				'Build where clause.
				For Each pParam As SqlParameter In aspParams
					If Not pParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
					Else
						aWhere.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
					End If
				Next

				'Add where clause to select statement.
				If aWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(aWhere.ToArray(), " AND ")
				End If

				'Create SqlCommand object.
				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)

					'Create SqlDataAdapter object.
					Using sdaAdapter As New SqlDataAdapter(scCommand)

						'Fill DataSet.
						sdaAdapter.Fill(dsDataSet, "PosTable")
					End Using
				End Using
			Catch pexException As Threading.ThreadAbortException
				pfmTrace.Exception(pexException)
				Throw
			Catch pexException As Exception
				pfmTrace.Exception(pexException)
				Throw New ApplicationException("clsDbPosTable.Fill: Error retrieving data from table ""PosTable"": " & pexException.Message, pexException)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Overload of Fill function with connection as a parameter.
	''' </summary>
	''' <param name="dsDataSet">DataSet to fill.</param>
	''' <param name="strOrderBy">String containing the column names to order by with spaces and commas between each column name.</param>
	''' <param name="scConnection">Connection to use to fill DataSet.</param>
	''' <param name="aspParams">Criteria for selecting rows.</param>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter())
		' Same filtering and ordering as FillSort, run on the caller's connection.
		Using pfmTrace As TraceObject = New TraceObject
			Try
				Dim strSQL As String
				Dim aWhere As New Generic.List(Of String)

				'Build select statement.
				strSQL = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable]"

				'Build where clause.
				For Each pParam As SqlParameter In aspParams
					If Not pParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
					Else
						aWhere.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
					End If
				Next

				'Add where clause to select statement.
				If aWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(aWhere.ToArray(), " AND ")
				End If

				'Add orderby statement
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				'Create SqlCommand object.
				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)

					'Create SqlDataAdapter object.
					Using sdaAdapter As New SqlDataAdapter(scCommand)

						'Fill DataSet.
						sdaAdapter.Fill(dsDataSet, "PosTable")
					End Using
				End Using
			Catch pexException As Threading.ThreadAbortException
				pfmTrace.Exception(pexException)
				Throw
			Catch pexException As Exception
				pfmTrace.Exception(pexException)
				Throw New ApplicationException("clsDbPosTable.Fill: Error retrieving data from table ""PosTable"": " & pexException.Message, pexException)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Overload of FillLike function with connection as a parameter.
	''' </summary>
	''' <param name="dsDataSet">DataSet to fill.</param>
	''' <param name="scConnection">Connection to use to fill DataSet.</param>
	''' <param name="aspParams">Criteria for selecting rows.</param>
	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter())
		' FillLike run on the caller's connection. String values still get LIKE and all others get
		' =.
		Using pfmTrace As TraceObject = New TraceObject
			Try
				Dim strSQL As String
				Dim aWhere As New Generic.List(Of String)

				'Build select statement.
				strSQL = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable]"

				'Build where clause.
				For Each pParam As SqlParameter In aspParams
					If Not pParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
					ElseIf TypeOf pParam.Value Is String Then
						aWhere.Add("[" & pParam.ParameterName.Trim("@"c) & "] LIKE " & pParam.ParameterName)
					Else
						aWhere.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
					End If
				Next

				'Add where clause to select statement.
				If aWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(aWhere.ToArray(), " AND ")
				End If

				'Create SqlCommand object.
				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)

					'Create SqlDataAdapter object.
					Using sdaAdapter As New SqlDataAdapter(scCommand)

						'Fill DataSet.
						sdaAdapter.Fill(dsDataSet, "PosTable")
					End Using
				End Using
			Catch pexException As Threading.ThreadAbortException
				pfmTrace.Exception(pexException)
				Throw
			Catch pexException As Exception
				pfmTrace.Exception(pexException)
				Throw New ApplicationException("clsDbPosTable.Fill: Error retrieving data from table ""PosTable"": " & pexException.Message, pexException)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Overload of FillLike function with connection as a parameter.
	''' </summary>
	''' <param name="dsDataSet">DataSet to fill.</param>
	''' <param name="strOrderBy">String containing the column names to order by with spaces and commas between each column name.</param>
	''' <param name="scConnection">Connection to use to fill DataSet.</param>
	''' <param name="aspParams">Criteria for selecting rows.</param>
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter())
		' FillLikeSort run on the caller's connection.
		Using pfmTrace As TraceObject = New TraceObject
			Try
				Dim strSQL As String
				Dim aWhere As New Generic.List(Of String)

				'Build select statement.
				strSQL = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable]"

				'Build where clause.
				For Each pParam As SqlParameter In aspParams
					If Not pParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
					ElseIf TypeOf pParam.Value Is String Then
						aWhere.Add("[" & pParam.ParameterName.Trim("@"c) & "] LIKE " & pParam.ParameterName)
					Else
						aWhere.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
					End If
				Next

				'Add where clause to select statement.
				If aWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(aWhere.ToArray(), " AND ")
				End If

				'Add orderby statement
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				'Create SqlCommand object.
				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)

					'Create SqlDataAdapter object.
					Using sdaAdapter As New SqlDataAdapter(scCommand)

						'Fill DataSet.
						sdaAdapter.Fill(dsDataSet, "PosTable")
					End Using
				End Using
			Catch pexException As Threading.ThreadAbortException
				pfmTrace.Exception(pexException)
				Throw
			Catch pexException As Exception
				pfmTrace.Exception(pexException)
				Throw New ApplicationException("clsDbPosTable.Fill: Error retrieving data from table ""PosTable"": " & pexException.Message, pexException)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Overload of Fill function with primary key column and connection as a parameter.
	''' </summary>
	''' <param name="dsDataSet">DataSet to fill.</param>
	''' <param name="scConnection">Connection to use to fill DataSet.</param>
	''' <param name="guidPosTableID">Primary key of row to fill.</param>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal guidPosTableID As System.Guid)
		' Key lookup run on the caller's connection. No matching key leaves the DataSet unchanged.
		Using pfmTrace As TraceObject = New TraceObject
			Try
				Dim strSQL As String
				strSQL = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable] WHERE [PosTableID] = @PosTableID"

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@PosTableID", guidPosTableID)

					Using sdaAdapter As New SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "PosTable")
					End Using
				End Using
			Catch pexException As Threading.ThreadAbortException
				pfmTrace.Exception(pexException)
				Throw
			Catch pexException As Exception
				pfmTrace.Exception(pexException)
				Throw New ApplicationException("clsDbPosTable.Fill: Error retrieving data from table ""PosTable"": " & pexException.Message, pexException)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Overload of Fill function with primary key column and connection as a parameter.
	''' </summary>
	''' <param name="dsDataSet">DataSet to fill.</param>
	''' <param name="strOrderBy">String containing the column names to order by with spaces and commas between each column name.</param>
	''' <param name="scConnection">Connection to use to fill DataSet.</param>
	''' <param name="guidPosTableID">Primary key of row to fill.</param>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal guidPosTableID As System.Guid)
		' Key lookup with ORDER BY, run on the caller's connection.
		Using pfmTrace As TraceObject = New TraceObject
			Try
				Dim strSQL As String
				strSQL = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable] WHERE [PosTableID] = @PosTableID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@PosTableID", guidPosTableID)

					Using sdaAdapter As New SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "PosTable")
					End Using
				End Using
			Catch pexException As Threading.ThreadAbortException
				pfmTrace.Exception(pexException)
				Throw
			Catch pexException As Exception
				pfmTrace.Exception(pexException)
				Throw New ApplicationException("clsDbPosTable.Fill: Error retrieving data from table ""PosTable"": " & pexException.Message, pexException)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Overload of Fill function with transaction as a parameter.
	''' </summary>
	''' <param name="dsDataSet">DataSet to fill.</param>
	''' <param name="scConnection">Connection to use to fill DataSet.</param>
	''' <param name="stTransaction">Transaction to use to fill DataSet.</param>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
		' Reads all rows inside the caller's transaction, so uncommitted changes made in that same
		' transaction are visible here.
		Using pfmTrace As TraceObject = New TraceObject
			Try
				Dim strSQL As String
				strSQL = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable]"

				' When scConnection has a pending local transaction, SqlClient requires the
				' command to carry it, or execution throws InvalidOperationException.
				' stTransaction therefore has to belong to scConnection.
				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "PosTable")
					End Using
				End Using
			Catch pexException As Threading.ThreadAbortException
				pfmTrace.Exception(pexException)
				Throw
			Catch pexException As Exception
				pfmTrace.Exception(pexException)
				Throw New ApplicationException("clsDbPosTable.Fill: Error retrieving data from table ""PosTable"": " & pexException.Message, pexException)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Overload of FillSort function with transaction as a parameter.
	''' </summary>
	''' <param name="dsDataSet">DataSet to fill.</param>
	''' <param name="strOrderBy">String containing the column names to order by with spaces and commas between each column name.</param>
	''' <param name="scConnection">Connection to use to fill DataSet.</param>
	''' <param name="stTransaction">Transaction to use to fill DataSet.</param>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
		' Same as the transaction overload of Fill, ordered by strOrderBy.
		Using pfmTrace As TraceObject = New TraceObject
			Try
				Dim strSQL As String
				strSQL = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "PosTable")
					End Using
				End Using
			Catch pexException As Threading.ThreadAbortException
				pfmTrace.Exception(pexException)
				Throw
			Catch pexException As Exception
				pfmTrace.Exception(pexException)
				Throw New ApplicationException("clsDbPosTable.Fill: Error retrieving data from table ""PosTable"": " & pexException.Message, pexException)
			End Try
		End Using
	End Sub

End Class

Imports System.Data.SqlClient
Imports System.Xml.Serialization
Imports Valtatia.Logging

Partial Public NotInheritable Class clsDbPosKitItemExclude
#Region "Fill Table"

#Region "Paramterised fills"
	''' <summary>
	''' used to get all records filtered by given parameters.
	''' </summary>
	''' <param name="dsDataSet">The dataset to be filled with the Select results</param>
	''' <param name="aspParams">List of parameters (use this overload if only expecting a single result)</param>
	Friend Shared Sub Fill(dsDataSet As DataSet, ParamArray aspParams As SqlParameter())
		Using tracer As New modPerformance.TraceObject()
			Try
				Dim strSQL, strCriteria As String
				Dim spParam As SqlParameter
				Const strTableName As String = "PosKitItemExclude"
				Dim alstCriteria As New List(Of String)

				'//create a Select Query clause and a WHERE clause
				strSQL = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]"
				'//add the where clause to the sql
				For Each spParam In aspParams
					' Column names come from the parameter names: "@ProductCode" becomes
					' "[ProductCode] = @ProductCode". Each name must therefore be '@' followed by
					' an exact column of PosKitItemExclude. This throw is inside the Try, so
					' callers receive it wrapped by the general catch below.
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' Trim removes '@' from both ends of the name. All criteria are joined with
					' AND, so a row must match every parameter.
					alstCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				' With no parameters there is no WHERE clause, and the whole table is loaded.
				If alstCriteria.Count > 0 Then
					strSQL &= " WHERE " & Join(alstCriteria.ToArray, " AND ")
				End If


				' A new connection is made for each call. End Using disposes it even when Fill
				' throws.
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					'//define the SqlCommand object
					Using scmdCommand As New SqlCommand(strSQL, scConnection)

						' The timeout is in seconds.
						scmdCommand.CommandTimeout = 60
						' The caller's own SqlParameter objects are attached to this command. A
						' SqlParameter can belong to only one parameter collection at a time.
						scmdCommand.Parameters.AddRange(aspParams)

						'//SqlDataAdapter, DataSet and fill it. It will open and close the SqlConnection automatically
						Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)
							' Fill adds rows to the DataTable named PosKitItemExclude and creates
							' it if it is absent. In an existing table, rows are merged by key
							' only when that table has a primary key. Otherwise, filling the same
							' DataSet again appends the rows a second time.
							sdaDataAdapter.Fill(dsDataSet, strTableName)
						End Using
					End Using

					scConnection.Close()

				End Using


			Catch ex As System.Threading.ThreadAbortException
				' This clause must stay ahead of the general Exception clause. That keeps an abort
				' rethrown unchanged instead of wrapped as a data error.
				tracer.Exception(ex)
				Throw
			Catch ex As Exception
				tracer.Exception(ex)
				' Every overload shares this message text naming Fill. The inner exception keeps
				' the original error and its stack trace.
				Throw New ApplicationException("clsDbPosKitItemExclude.Fill: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' used to get all records filtered by given parameters.
	''' </summary>
	''' <param name="dsDataSet">The dataset to be filled with the Select results</param>
	''' <param name="aspParams">List of parameters (use this overload if only expecting a single result)</param>
	Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, ParamArray aspParams As SqlParameter())
		' This matches Fill(dsDataSet, aspParams) plus an ORDER BY.
		Using tracer As New modPerformance.TraceObject()
			Try
				Dim strSQL, strCriteria As String
				Dim spParam As SqlParameter
				Const strTableName As String = "PosKitItemExclude"
				Dim alstCriteria As New List(Of String)

				'//create a Select Query clause and a WHERE clause
				strSQL = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]"
				'//add the where clause to the sql
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					alstCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If alstCriteria.Count > 0 Then
					strSQL &= " WHERE " & Join(alstCriteria.ToArray, " AND ")
				End If
				' strOrderBy is appended as SQL text, not as a parameter. It must be a valid ORDER
				' BY list of this table's columns, for example "[ProductCode] DESC". It has to
				' come after the WHERE clause.
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)


				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					'//define the SqlCommand object
					Using scmdCommand As New SqlCommand(strSQL, scConnection)

						scmdCommand.CommandTimeout = 60
						scmdCommand.Parameters.AddRange(aspParams)

						'//SqlDataAdapter, DataSet and fill it. It will open and close the SqlConnection automatically
						Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)
							sdaDataAdapter.Fill(dsDataSet, strTableName)
						End Using
					End Using

					scConnection.Close()

				End Using


			Catch ex As System.Threading.ThreadAbortException
				tracer.Exception(ex)
				Throw
			Catch ex As Exception
				tracer.Exception(ex)
				Throw New ApplicationException("clsDbPosKitItemExclude.Fill: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Creates a Like filtered Select query using given parameters. All fields passed in are expected to be strings. All passed in fields are assumed to be CASE SENSITIVE in the database. 
	''' </summary>
	''' <param name="dsDataSet">The dataset to be filled with the Select results</param>
	''' <param name="aspParams">List of parameters.</param>
	Friend Shared Sub FillLike(dsDataSet As DataSet, ParamArray aspParams As SqlParameter())
		' String parameters are matched with LIKE and all others with equality, so one call can
		' mix a pattern on ProductCode with an exact PosKitItemID.
		Using tracer As New modPerformance.TraceObject()
			Try
				Dim strSQL, strCriteria As String
				Dim spParam As SqlParameter
				Const strTableName As String = "PosKitItemExclude"
				Dim alstCriteria As New List(Of String)

				'//create a Select Query clause and a WHERE clause
				strSQL = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]"
				'//add the where clause to the sql
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' String values are used as LIKE patterns, and the caller supplies the
					' wildcards. "%A1%" matches any ProductCode containing A1, while a value with
					' no wildcard behaves as an equality test.
					If TypeOf spParam.Value Is String Then
						alstCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						' Guid, Boolean and DBNull values land here. A DBNull value gives "=
						' NULL", which matches no row under SQL Server's default ANSI_NULLS
						' setting.
						alstCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If alstCriteria.Count > 0 Then
					strSQL &= " WHERE " & Join(alstCriteria.ToArray, " AND ")
				End If


				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					'//define the SqlCommand object
					Using scmdCommand As New SqlCommand(strSQL, scConnection)

						scmdCommand.CommandTimeout = 60
						scmdCommand.Parameters.AddRange(aspParams)

						'//SqlDataAdapter, DataSet and fill it. It will open and close the SqlConnection automatically
						Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)
							sdaDataAdapter.Fill(dsDataSet, strTableName)
						End Using
					End Using

					scConnection.Close()

				End Using


			Catch ex As System.Threading.ThreadAbortException
				tracer.Exception(ex)
				Throw
			Catch ex As Exception
				tracer.Exception(ex)
				Throw New ApplicationException("clsDbPosKitItemExclude.Fill: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Creates a Like filtered Select query using given parameters. All fields passed in are expected to be strings. All passed in fields are assumed to be CASE SENSITIVE in the database. 
	''' </summary>
	''' <param name="dsDataSet">The dataset to be filled with the Select results</param>
	''' <param name="aspParams">List of parameters.</param>
	Friend Shared Sub FillLikeSort(dsDataSet As DataSet, strOrderBy As String, ParamArray aspParams As SqlParameter())
		' This matches FillLike plus an ORDER BY. The same rules apply to parameter names,
		' patterns and strOrderBy.
		Using tracer As New modPerformance.TraceObject()
			Try
				Dim strSQL, strCriteria As String
				Dim spParam As SqlParameter
				Const strTableName As String = "PosKitItemExclude"
				Dim alstCriteria As New List(Of String)

				'//create a Select Query clause and a WHERE clause
				strSQL = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]"
				'//add the where clause to the sql
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					If TypeOf spParam.Value Is String Then
						alstCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						alstCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If alstCriteria.Count > 0 Then
					strSQL &= " WHERE " & Join(alstCriteria.ToArray, " AND ")
				End If
				' The ORDER BY follows the WHERE clause, and strOrderBy is inserted as raw SQL
				' text.
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)


				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					'//define the SqlCommand object
					Using scmdCommand As New SqlCommand(strSQL, scConnection)

						scmdCommand.CommandTimeout = 60
						scmdCommand.Parameters.AddRange(aspParams)

						'//SqlDataAdapter, DataSet and fill it. It will open and close the SqlConnection automatically
						Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)
							sdaDataAdapter.Fill(dsDataSet, strTableName)
						End Using
					End Using

					scConnection.Close()

				End Using


			Catch ex As System.Threading.ThreadAbortException
				tracer.Exception(ex)
				Throw
			Catch ex As Exception
				tracer.Exception(ex)
				Throw New ApplicationException("clsDbPosKitItemExclude.Fill: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

#End Region

#Region "Fill by Member Variables"
	''' <summary>
	''' used to retrieve a single record.
	''' </summary>
	''' <param name="dsDataSet">The dataset to be filled with the Select results</param>
	''' <param name="guidPosKitItemExcludeID"></param>
	Friend Shared Sub Fill(dsDataSet As DataSet, guidPosKitItemExcludeID As Guid)
		' Only rows whose PosKitItemExcludeID equals the given Guid are loaded. If none match, the
		' DataTable is still created but gets no rows.
		Using tracer As New modPerformance.TraceObject()
			Try
				Dim strSQL As String
				Const strTableName As String = "PosKitItemExclude"

				'//create a Select Query clause
				strSQL = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude] WHERE [PosKitItemExcludeID] = @PosKitItemExcludeID"

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					'//define the SqlCommand object
					Using scmdCommand As New SqlCommand(strSQL, scConnection)

						scmdCommand.CommandTimeout = 60
						' AddWithValue infers a uniqueidentifier parameter from the Guid.
						scmdCommand.Parameters.AddWithValue("@PosKitItemExcludeID", guidPosKitItemExcludeID)

						'//SqlDataAdapter, DataSet and fill it. It will open and close the SqlConnection automatically
						Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)
							sdaDataAdapter.Fill(dsDataSet, strTableName)
						End Using
					End Using

					scConnection.Close()
				End Using


			Catch ex As System.Threading.ThreadAbortException
				tracer.Exception(ex)
				Throw
			Catch ex As Exception
				tracer.Exception(ex)
				Throw New ApplicationException("clsDbPosKitItemExclude.Fill: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' used to retrieve a single record.
	''' </summary>
	''' <param name="dsDataSet">The dataset to be filled with the Select results</param>
	''' <param name="guidPosKitItemExcludeID"></param>
	Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, guidPosKitItemExcludeID As Guid)
		' strOrderBy is appended after the ID filter as raw SQL, under the same rule as the
		' parameterised FillSort.
		Using tracer As New modPerformance.TraceObject()
			Try
				Dim strSQL As String
				Const strTableName As String = "PosKitItemExclude"

				'//create a Select Query clause
				strSQL = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude] WHERE [PosKitItemExcludeID] = @PosKitItemExcludeID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					'//define the SqlCommand object
					Using scmdCommand As New SqlCommand(strSQL, scConnection)

						scmdCommand.CommandTimeout = 60
						scmdCommand.Parameters.AddWithValue("@PosKitItemExcludeID", guidPosKitItemExcludeID)

						'//SqlDataAdapter, DataSet and fill it. It will open and close the SqlConnection automatically
						Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)
							sdaDataAdapter.Fill(dsDataSet, strTableName)
						End Using
					End Using

					scConnection.Close()
				End Using


			Catch ex As System.Threading.ThreadAbortException
				tracer.Exception(ex)
				Throw
			Catch ex As Exception
				tracer.Exception(ex)
				Throw New ApplicationException("clsDbPosKitItemExclude.Fill: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
#End Region

#End Region


#Region "Fill Table with Passed in Connection"

#Region "Paramterised fills"
	''' <summary>
	''' used to get all records.
	''' </summary>
	''' <param name="dsDataSet">The dataset to be filled with the Select results</param>
	Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection)
		' The caller owns scConnection, and it is never disposed here. The adapter opens a closed
		' connection for the Fill and closes it again, while an open one stays open. If the
		' connection has a pending local transaction, use the transaction overload, because a
		' command without that transaction set cannot run on it.
		Using tracer As New modPerformance.TraceObject()
			Try
				Dim strSQL As String
				Const strTableName As String = "PosKitItemExclude"

				'//create a Select Query clause
				strSQL = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]"

				'//define the SqlCommand object
				Using scmdCommand As New SqlCommand(strSQL, scConnection)

					scmdCommand.CommandTimeout = 60

					'//SqlDataAdapter, DataSet and fill it. It will open and close the SqlConnection automatically
					Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)
						' There is no WHERE clause, so every row of the table is loaded.
						sdaDataAdapter.Fill(dsDataSet, strTableName)
					End Using
				End Using


			Catch ex As System.Threading.ThreadAbortException
				tracer.Exception(ex)
				Throw
			Catch ex As Exception
				tracer.Exception(ex)
				Throw New ApplicationException("clsDbPosKitItemExclude.Fill: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' used to get all records.
	''' </summary>
	''' <param name="dsDataSet">The dataset to be filled with the Select results</param>
	Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection)
		' This loads every row, ordered by strOrderBy, which is inserted as raw SQL text.
		Using tracer As New modPerformance.TraceObject()
			Try
				Dim strSQL As String
				Const strTableName As String = "PosKitItemExclude"

				'//create a Select Query clause
				strSQL = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				'//define the SqlCommand object
				Using scmdCommand As New SqlCommand(strSQL, scConnection)

					scmdCommand.CommandTimeout = 60

					'//SqlDataAdapter, DataSet and fill it. It will open and close the SqlConnection automatically
					Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)
						sdaDataAdapter.Fill(dsDataSet, strTableName)
					End Using
				End Using


			Catch ex As System.Threading.ThreadAbortException
				tracer.Exception(ex)
				Throw
			Catch ex As Exception
				tracer.Exception(ex)
				Throw New ApplicationException("clsDbPosKitItemExclude.Fill: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' used to get all records filtered by given parameters.
	''' </summary>
	''' <param name="dsDataSet">The dataset to be filled with the Select results</param>
	''' <param name="aspParams">List of parameters (use this overload if only expecting a single result)</param>
	Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, ParamArray aspParams As SqlParameter())
		' This has the same WHERE rules as Fill(dsDataSet, aspParams), but it runs on the caller's
		' connection, whose state is left as it was.
		Using tracer As New modPerformance.TraceObject()
			Try
				Dim strSQL, strCriteria As String
				Dim spParam As SqlParameter
				Const strTableName As String = "PosKitItemExclude"
				Dim alstCriteria As New List(Of String)

				'//create a Select Query clause and a WHERE clause
				strSQL = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]"
				'//add the where clause to the sql
				For Each spParam In aspParams
					' Parameter names must start with '@' and name a column. This exception is
					' also wrapped by the catch below.
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					alstCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If alstCriteria.Count > 0 Then
					strSQL &= " WHERE " & Join(alstCriteria.ToArray, " AND ")
				End If


				'//define the SqlCommand object
				Using scmdCommand As New SqlCommand(strSQL, scConnection)

					scmdCommand.CommandTimeout = 60
					scmdCommand.Parameters.AddRange(aspParams)

					'//SqlDataAdapter, DataSet and fill it. It will open and close the SqlConnection automatically
					Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)
						sdaDataAdapter.Fill(dsDataSet, strTableName)
					End Using
				End Using


			Catch ex As System.Threading.ThreadAbortException
				tracer.Exception(ex)
				Throw
			Catch ex As Exception
				tracer.Exception(ex)
				Throw New ApplicationException("clsDbPosKitItemExclude.Fill: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' used to get all records filtered by given parameters.
	''' </summary>
	''' <param name="dsDataSet">The dataset to be filled with the Select results</param>
	''' <param name="aspParams">List of parameters (use this overload if only expecting a single result)</param>
	Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams As SqlParameter())
		' This has the same WHERE rules as the connection Fill, with strOrderBy appended after
		' them.
		Using tracer As New modPerformance.TraceObject()
			Try
				Dim strSQL, strCriteria As String
				Dim spParam As SqlParameter
				Const strTableName As String = "PosKitItemExclude"
				Dim alstCriteria As New List(Of String)

				'//create a Select Query clause and a WHERE clause
				strSQL = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]"
				'//add the where clause to the sql
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					alstCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If alstCriteria.Count > 0 Then
					strSQL &= " WHERE " & Join(alstCriteria.ToArray, " AND ")
				End If
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)


				'//define the SqlCommand object
				Using scmdCommand As New SqlCommand(strSQL, scConnection)

					scmdCommand.CommandTimeout = 60
					scmdCommand.Parameters.AddRange(aspParams)

					'//SqlDataAdapter, DataSet and fill it. It will open and close the SqlConnection automatically
					Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)
						sdaDataAdapter.Fill(dsDataSet, strTableName)
					End Using
				End Using


			Catch ex As System.Threading.ThreadAbortException
				tracer.Exception(ex)
				Throw
			Catch ex As Exception
				tracer.Exception(ex)
				Throw New ApplicationException("clsDbPosKitItemExclude.Fill: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Creates a Like filtered Select query using given parameters. All fields passed in are expected to be strings. All passed in fields are assumed to be CASE SENSITIVE in the database. 
	''' </summary>
	''' <param name="dsDataSet">The dataset to be filled with the Select results</param>
	''' <param name="aspParams">List of parameters.</param>
	Friend Shared Sub FillLike(dsDataSet As DataSet, scConnection As SqlConnection, ParamArray aspParams As SqlParameter())
		' This has the same LIKE and equality rules as FillLike, run on the caller's connection.
		Using tracer As New modPerformance.TraceObject()
			Try
				Dim strSQL, strCriteria As String
				Dim spParam As SqlParameter
				Const strTableName As String = "PosKitItemExclude"
				Dim alstCriteria As New List(Of String)

				'//create a Select Query clause and a WHERE clause
				strSQL = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]"
				'//add the where clause to the sql
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' Only a String value becomes a LIKE pattern, and wildcards are up to the
					' caller.
					If TypeOf spParam.Value Is String Then
						alstCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						alstCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If alstCriteria.Count > 0 Then
					strSQL &= " WHERE " & Join(alstCriteria.ToArray, " AND ")
				End If


				'//define the SqlCommand object
				Using scmdCommand As New SqlCommand(strSQL, scConnection)

					scmdCommand.CommandTimeout = 60
					scmdCommand.Parameters.AddRange(aspParams)

					'//SqlDataAdapter, DataSet and fill it. It will open and close the SqlConnection automatically
					Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)
						sdaDataAdapter.Fill(dsDataSet, strTableName)
					End Using
				End Using


			Catch ex As System.Threading.ThreadAbortException
				tracer.Exception(ex)
				Throw
			Catch ex As Exception
				tracer.Exception(ex)
				Throw New ApplicationException("clsDbPosKitItemExclude.Fill: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Creates a Like filtered Select query using given parameters. All fields passed in are expected to be strings. All passed in fields are assumed to be CASE SENSITIVE in the database. 
	''' </summary>
	''' <param name="dsDataSet">The dataset to be filled with the Select results</param>
	''' <param name="aspParams">List of parameters.</param>
	Friend Shared Sub FillLikeSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams As SqlParameter())
		' This has the same rules as FillLike, with strOrderBy appended as raw SQL after the WHERE
		' clause.
		Using tracer As New modPerformance.TraceObject()
			Try
				Dim strSQL, strCriteria As String
				Dim spParam As SqlParameter
				Const strTableName As String = "PosKitItemExclude"
				Dim alstCriteria As New List(Of String)

				'//create a Select Query clause and a WHERE clause
				strSQL = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]"
				'//add the where clause to the sql
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					If TypeOf spParam.Value Is String Then
						alstCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						alstCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If alstCriteria.Count > 0 Then
					strSQL &= " WHERE " & Join(alstCriteria.ToArray, " AND ")
				End If
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)


				'//define the SqlCommand object
				Using scmdCommand As New SqlCommand(strSQL, scConnection)

					scmdCommand.CommandTimeout = 60
					scmdCommand.Parameters.AddRange(aspParams)

					'//SqlDataAdapter, DataSet and fill it. It will open and close the SqlConnection automatically
					Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)
						sdaDataAdapter.Fill(dsDataSet, strTableName)
					End Using
				End Using


			Catch ex As System.Threading.ThreadAbortException
				tracer.Exception(ex)
				Throw
			Catch ex As Exception
				tracer.Exception(ex)
				Throw New ApplicationException("clsDbPosKitItemExclude.Fill: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

#End Region

#Region "Fill by Member Variables"
	''' <summary>
	''' used to retrieve a single record.
	''' </summary>
	''' <param name="dsDataSet">The dataset to be filled with the Select results</param>
	''' <param name="guidPosKitItemExcludeID"></param>
	Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, guidPosKitItemExcludeID As Guid)
		' This is a single-ID lookup on the caller's connection, and the connection's state is
		' left as it was.
		Using tracer As New modPerformance.TraceObject()
			Try
				Dim strSQL As String
				Const strTableName As String = "PosKitItemExclude"

				'//create a Select Query clause
				strSQL = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude] WHERE [PosKitItemExcludeID] = @PosKitItemExcludeID"

				'//define the SqlCommand object
				Using scmdCommand As New SqlCommand(strSQL, scConnection)

					scmdCommand.CommandTimeout = 60
					scmdCommand.Parameters.AddWithValue("@PosKitItemExcludeID", guidPosKitItemExcludeID)

					'//SqlDataAdapter, DataSet and fill it. It will open and close the SqlConnection automatically
					Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)
						sdaDataAdapter.Fill(dsDataSet, strTableName)
					End Using
				End Using


			Catch ex As System.Threading.ThreadAbortException
				tracer.Exception(ex)
				Throw
			Catch ex As Exception
				tracer.Exception(ex)
				Throw New ApplicationException("clsDbPosKitItemExclude.Fill: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' used to retrieve a single record.
	''' </summary>
	''' <param name="dsDataSet">The dataset to be filled with the Select results</param>
	''' <param name="guidPosKitItemExcludeID"></param>
	Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, guidPosKitItemExcludeID As Guid)
		' This is a single-ID lookup on the caller's connection, ordered by strOrderBy.
		Using tracer As New modPerformance.TraceObject()
			Try
				Dim strSQL As String
				Const strTableName As String = "PosKitItemExclude"

				'//create a Select Query clause
				strSQL = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude] WHERE [PosKitItemExcludeID] = @PosKitItemExcludeID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				'//define the SqlCommand object
				Using scmdCommand As New SqlCommand(strSQL, scConnection)

					scmdCommand.CommandTimeout = 60
					scmdCommand.Parameters.AddWithValue("@PosKitItemExcludeID", guidPosKitItemExcludeID)

					'//SqlDataAdapter, DataSet and fill it. It will open and close the SqlConnection automatically
					Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)
						sdaDataAdapter.Fill(dsDataSet, strTableName)
					End Using
				End Using


			Catch ex As System.Threading.ThreadAbortException
				tracer.Exception(ex)
				Throw
			Catch ex As Exception
				tracer.Exception(ex)
				Throw New ApplicationException("clsDbPosKitItemExclude.Fill: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
#End Region

#End Region


#Region "Fill Table With Passed in Transaction"

	''' <summary>
	''' used to get all records.
	''' </summary>
	''' <param name="dsDataSet">The dataset to be filled with the Select results</param>
	Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction)
		' scConnection must be the connection stTransaction was started on. The transaction is
		' neither committed nor rolled back here.
		Using tracer As New modPerformance.TraceObject()
			Try
				Dim strSQL As String
				Const strTableName As String = "PosKitItemExclude"

				'//create a Select Query clause
				strSQL = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]"

				'//define the SqlCommand object
				Using scmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)

					scmdCommand.CommandTimeout = 60
					Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)
						' There is no WHERE clause, so every row is loaded within the caller's
						' transaction.
						sdaDataAdapter.Fill(dsDataSet, strTableName)
					End Using
				End Using


			Catch ex As System.Threading.ThreadAbortException
				tracer.Exception(ex)
				Throw
			Catch ex As Exception
				tracer.Exception(ex)
				Throw New ApplicationException("clsDbPosKitItemExclude.Fill: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

#End Region

End Class

Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbProductCategory

#Region "Get Record Methods"

	''' <summary>
	''' Gets a single record from the ProductCategory table.
	''' </summary>
	''' <param name="aspParams">Parameters to be used to form the WHERE clause, if any parameters specified.</param>
	Friend Shared Function GetRecord( _
     ByVal scConnection As SqlConnection, _
     ByVal stTransaction As SqlTransaction, _
     ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDsProductCategory

		' Returns every row matching all the supplied parameters, or the whole table when none are
		' given. No match gives an empty ProductCategory table, not Nothing. stTransaction may be
		' Nothing; when set it must belong to scConnection.
		Using objTraceObject As New modPerformance.TraceObject
			Dim dsTheDataSet As clsDsProductCategory

			Try
				' Build SELECT statement based on WHERE parameters passed
				Dim astrWhere As New List(Of String)
				Dim strSelect As String = _
				 "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory]"

				Dim oParam As SqlClient.SqlParameter
				' Every parameter is checked before any SQL runs, so one bad name stops the whole
				' query.
				For Each oParam In aspParams
					' Test to make sure the parameter names supplied have the "@" prefix (this can be turned off to support a non-SQL DBMS).
					If Not oParam.ParameterName.StartsWith("@") Then
						' Thrown inside the Try, so it reaches the caller wrapped in the
						' ApplicationException below, after tracing.
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
					End If
					' The parameter name doubles as the column name, so it must match a column
					' exactly: "@ProductID" becomes "[ProductID] = @ProductID". Trim strips '@'
					' from both ends of the name.
					astrWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
				Next

				' With no parameters no WHERE is added, so every row is returned.
				If astrWhere.Count > 0 Then
					' Conditions are ANDed in the order given: two parameters give " WHERE [a] =
					' @a AND [b] = @b".
					strSelect &= " WHERE " & Join(astrWhere.ToArray, " AND ")
				End If

				' Instantiate the SqlClient objects
				Using cmdCommand As New SqlClient.SqlCommand(strSelect, scConnection, stTransaction)
					' Seconds; twice the SqlCommand default of 30.
					cmdCommand.CommandTimeout = 60

					' Add parameters to Select command to limit result set to required records
					cmdCommand.Parameters.AddRange(aspParams)

					' Instantiate the SqlClient DataAdapter
					Using sdaDataAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
						' Fill opens a closed connection itself and closes it again afterwards; a
						' connection passed in open is left open.
						dsTheDataSet = New clsDsProductCategory

						' Fill data set
						sdaDataAdapter.Fill(dsTheDataSet, "ProductCategory")
					End Using
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				' Caught ahead of the general handler so a thread abort is traced and rethrown
				' unchanged instead of being wrapped as an ApplicationException.
				objTraceObject.Exception(exThreadAbort)
				Throw

			Catch exError As Exception
				objTraceObject.Exception(exError)
				' The inner exception keeps the original SqlException, with its number and server
				' message, for callers that need them.
				Throw New ApplicationException("clsDbProductCategory.GetRecord: Error retrieving data from table ""ProductCategory"": " & exError.Message, exError)
			End Try

			' Reached only after a successful fill, since every failure path above throws.
			Return dsTheDataSet
		End Using
	End Function

	''' <summary>
	''' Gets a single record from the ProductCategory table.
	''' </summary>
	''' <param name="aspParams">Parameters to be used to form the WHERE clause, if any parameters specified.</param>
	Friend Shared Function GetRecordLike( _
     ByVal scConnection As SqlConnection, _
     ByVal stTransaction As SqlTransaction, _
     ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDsProductCategory

		' Same as GetRecord, except that string-valued parameters are matched with LIKE, so any
		' wildcards must already be in the value.
		Using objTraceObject As New modPerformance.TraceObject
			Dim dsTheDataSet As clsDsProductCategory

			Try
				' Build SELECT statement based on WHERE parameters passed
				Dim astrWhere As New List(Of String)
				Dim strSelect As String =
				 "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory]"

				Dim oParam As SqlClient.SqlParameter
				For Each oParam In aspParams
					' Test to make sure the parameter names supplied have the "@" prefix (this can be turned off to support a non-SQL DBMS).
					If Not oParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
					End If
					' Only the runtime type of Value decides the operator. "Dri%" gives "[col]
					' LIKE @col", while a Long 5 or DBNull.Value gives "[col] = @col". A string
					' with no wildcard still goes through LIKE, where '_' and '[' act as pattern
					' characters.
					If TypeOf (oParam.Value) Is String Then
						astrWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & oParam.ParameterName)
					Else
						astrWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
					End If
				Next

				If astrWhere.Count > 0 Then
					strSelect &= " WHERE " & Join(astrWhere.ToArray, " AND ")
				End If

				' Instantiate the SqlClient objects
				Using cmdCommand As New SqlClient.SqlCommand(strSelect, scConnection, stTransaction)
					cmdCommand.CommandTimeout = 60

					' Add parameters to Select command to limit result set to required records
					cmdCommand.Parameters.AddRange(aspParams)

					' Instantiate the SqlClient DataAdapter
					Using sdaDataAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
						dsTheDataSet = New clsDsProductCategory

						' Fill data set
						sdaDataAdapter.Fill(dsTheDataSet, "ProductCategory")
					End Using
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				objTraceObject.Exception(exThreadAbort)
				Throw

			Catch exError As Exception
				objTraceObject.Exception(exError)
				Throw New ApplicationException("clsDbProductCategory.GetRecord: Error retrieving data from table ""ProductCategory"": " & exError.Message, exError)
			End Try

			Return dsTheDataSet
		End Using
	End Function

#End Region

#Region "Fill Methods"

	''' <summary>
	''' Fills specified DataSet from the ProductCategory table.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet)

		' Loads the whole table on a new connection from g_strConnectionString. It therefore runs
		' outside any SqlTransaction the caller holds on another connection.
		Using objTraceObject As New modPerformance.TraceObject
			Try
				Dim strSelect As String =
				 "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory]"

				' Instantiate the SqlClient objects
				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()

					' Rows are added to the caller's DataSet. Repeated calls append to an existing
					' ProductCategory table, or refresh matching rows if that table has a primary
					' key.
					Using cmdCommand As New SqlClient.SqlCommand(strSelect, scConnection)
						cmdCommand.CommandTimeout = 60

						' Instantiate the SqlClient DataAdapter
						Using sdaDataAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
							' Fill data set
							sdaDataAdapter.Fill(dsDataSet, "ProductCategory")
						End Using
					End Using

					' Dispose at End Using also closes the connection when an exception skips this
					' line.
					scConnection.Close()
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				objTraceObject.Exception(exThreadAbort)
				Throw

			Catch exError As Exception
				objTraceObject.Exception(exError)
				Throw New ApplicationException("clsDbProductCategory.Fill: Error retrieving data from table ""ProductCategory"": " & exError.Message, exError)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills specified DataSet from the ProductCategory table.
	''' </summary>
	''' <param name="strOrderBy">List of fields to order by.</param>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)

		' Same as Fill, with strOrderBy appended after ORDER BY once it passes the character
		' check.
		Using objTraceObject As New modPerformance.TraceObject
			Try
				' strOrderBy is joined into the SQL text as is, so only word characters,
				' whitespace, brackets, commas and periods pass. For example,
				' "[ProductCategorySortOrder] DESC, fldProductCategoryID" is accepted, while any
				' value with quotes, semicolons, dashes or parentheses throws. Nothing is checked
				' as an empty string.
				If Not Regex.IsMatch(If(strOrderBy, String.Empty), g_strOrderByListPattern) Then
					Throw New ApplicationException("Invalid sort order: " & strOrderBy)
				End If

				Dim strSelect As String =
				 "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)


				' Instantiate the SqlClient objects
				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using cmdCommand As New SqlClient.SqlCommand(strSelect, scConnection)
						cmdCommand.CommandTimeout = 60

						' Instantiate the SqlClient DataAdapter
						Using sdaDataAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
							' Fill data set
							sdaDataAdapter.Fill(dsDataSet, "ProductCategory")
						End Using
					End Using

					scConnection.Close()
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				objTraceObject.Exception(exThreadAbort)
				Throw

			Catch exError As Exception
				objTraceObject.Exception(exError)
				Throw New ApplicationException("clsDbProductCategory.Fill: Error retrieving data from table ""ProductCategory"": " & exError.Message, exError)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills specified DataSet from the ProductCategory table.
	''' </summary>
	''' <param name="aspParams">Parameters to be used to form the WHERE clause, if any parameters specified.</param>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams As SqlClient.SqlParameter())

		' Same WHERE building as GetRecord, but on a new connection. No parameters loads the whole
		' table.
		Using objTraceObject As New modPerformance.TraceObject
			Try
				' Build SELECT statement based on WHERE parameters passed
				Dim astrWhere As New List(Of String)
				Dim strSelect As String =
				 "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory]"

				Dim oParam As SqlClient.SqlParameter
				For Each oParam In aspParams
					' Test to make sure the parameter names supplied have the "@" prefix (this can be turned off to support a non-SQL DBMS).
					If Not oParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
					End If
					astrWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
				Next

				If astrWhere.Count > 0 Then
					strSelect &= " WHERE " & Join(astrWhere.ToArray, " AND ")
				End If


				' Instantiate the SqlClient objects
				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()

					' The caller's SqlParameter objects are attached to this command's collection,
					' and SqlClient allows a parameter in only one collection at a time.
					Using cmdCommand As New SqlClient.SqlCommand(strSelect, scConnection)
						cmdCommand.CommandTimeout = 60

						' Add parameters to Select command to limit result set to required records
						cmdCommand.Parameters.AddRange(aspParams)

						' Instantiate the SqlClient DataAdapter
						Using sdaDataAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
							' Fill data set
							sdaDataAdapter.Fill(dsDataSet, "ProductCategory")
						End Using
					End Using

					scConnection.Close()
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				objTraceObject.Exception(exThreadAbort)
				Throw

			Catch exError As Exception
				objTraceObject.Exception(exError)
				Throw New ApplicationException("clsDbProductCategory.Fill: Error retrieving data from table ""ProductCategory"": " & exError.Message, exError)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills specified DataSet from the ProductCategory table.
	''' </summary>
	''' <param name="aspParams">Parameters to be used to form the WHERE clause, if any parameters specified.</param>
	''' <param name="strOrderBy">List of fields to order by.</param>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams As SqlClient.SqlParameter())

		' Filters like Fill with parameters, then sorts. The sort check runs before any SQL is
		' built, so a rejected order never reaches the server.
		Using objTraceObject As New modPerformance.TraceObject
			Try
				If Not Regex.IsMatch(If(strOrderBy, String.Empty), g_strOrderByListPattern) Then
					Throw New ApplicationException("Invalid sort order: " & strOrderBy)
				End If

				' Build SELECT statement based on WHERE parameters passed
				Dim astrWhere As New List(Of String)
				Dim strSelect As String =
				 "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory]"

				Dim oParam As SqlClient.SqlParameter
				For Each oParam In aspParams
					' Test to make sure the parameter names supplied have the "@" prefix (this can be turned off to support a non-SQL DBMS).
					If Not oParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
					End If
					astrWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
				Next

				If astrWhere.Count > 0 Then
					strSelect &= " WHERE " & Join(astrWhere.ToArray, " AND ")
				End If

				' ORDER BY must follow the WHERE clause, so it is appended only after the
				' conditions are in place.
				strSelect &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Instantiate the SqlClient objects
				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using cmdCommand As New SqlClient.SqlCommand(strSelect, scConnection)
						cmdCommand.CommandTimeout = 60

						' Add parameters to Select command to limit result set to required records
						cmdCommand.Parameters.AddRange(aspParams)

						' Instantiate the SqlClient DataAdapter
						Using sdaDataAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
							' Fill data set
							sdaDataAdapter.Fill(dsDataSet, "ProductCategory")
						End Using
					End Using

					scConnection.Close()
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				objTraceObject.Exception(exThreadAbort)
				Throw

			Catch exError As Exception
				objTraceObject.Exception(exError)
				Throw New ApplicationException("clsDbProductCategory.Fill: Error retrieving data from table ""ProductCategory"": " & exError.Message, exError)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills specified DataSet from the ProductCategory table.
	''' </summary>
	''' <param name="aspParams">Parameters to be used to form the WHERE clause, if any parameters specified.</param>
	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams As SqlClient.SqlParameter())

		' LIKE variant of Fill with parameters. String values match as patterns and all other
		' values by equality.
		Using objTraceObject As New modPerformance.TraceObject
			Try
				' Build SELECT statement based on WHERE parameters passed
				Dim astrWhere As New List(Of String)
				Dim strSelect As String =
				 "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory]"

				Dim oParam As SqlClient.SqlParameter
				For Each oParam In aspParams
					' Test to make sure the parameter names supplied have the "@" prefix (this can be turned off to support a non-SQL DBMS).
					If Not oParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
					End If
					If TypeOf (oParam.Value) Is String Then
						astrWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & oParam.ParameterName)
					Else
						astrWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
					End If
				Next

				If astrWhere.Count > 0 Then
					strSelect &= " WHERE " & Join(astrWhere.ToArray, " AND ")
				End If

				' Instantiate the SqlClient objects
				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using cmdCommand As New SqlClient.SqlCommand(strSelect, scConnection)
						cmdCommand.CommandTimeout = 60

						' Add parameters to Select command to limit result set to required records
						cmdCommand.Parameters.AddRange(aspParams)

						' Instantiate the SqlClient DataAdapter
						Using sdaDataAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
							' Fill data set
							sdaDataAdapter.Fill(dsDataSet, "ProductCategory")
						End Using
					End Using

					scConnection.Close()
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				objTraceObject.Exception(exThreadAbort)
				Throw

			Catch exError As Exception
				objTraceObject.Exception(exError)
				Throw New ApplicationException("clsDbProductCategory.Fill: Error retrieving data from table ""ProductCategory"": " & exError.Message, exError)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills specified DataSet from the ProductCategory table.
	''' </summary>
	''' <param name="aspParams">Parameters to be used to form the WHERE clause, if any parameters specified.</param>
	''' <param name="strOrderBy">List of fields to order by.</param>
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams As SqlClient.SqlParameter())

		' Combines FillLike filtering with the checked strOrderBy sort.
		Using objTraceObject As New modPerformance.TraceObject
			Try
				If Not Regex.IsMatch(If(strOrderBy, String.Empty), g_strOrderByListPattern) Then
					Throw New ApplicationException("Invalid sort order: " & strOrderBy)
				End If

				' Build SELECT statement based on WHERE parameters passed
				Dim astrWhere As New List(Of String)
				Dim strSelect As String =
				 "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory]"

				Dim oParam As SqlClient.SqlParameter
				For Each oParam In aspParams
					' Test to make sure the parameter names supplied have the "@" prefix (this can be turned off to support a non-SQL DBMS).
					If Not oParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
					End If
					If TypeOf (oParam.Value) Is String Then
						astrWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & oParam.ParameterName)
					Else
						astrWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
					End If
				Next

				If astrWhere.Count > 0 Then
					strSelect &= " WHERE " & Join(astrWhere.ToArray, " AND ")
				End If

				strSelect &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Instantiate the SqlClient objects
				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using cmdCommand As New SqlClient.SqlCommand(strSelect, scConnection)
						cmdCommand.CommandTimeout = 60

						' Add parameters to Select command to limit result set to required records
						cmdCommand.Parameters.AddRange(aspParams)

						' Instantiate the SqlClient DataAdapter
						Using sdaDataAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
							' Fill data set
							sdaDataAdapter.Fill(dsDataSet, "ProductCategory")
						End Using
					End Using

					scConnection.Close()
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				objTraceObject.Exception(exThreadAbort)
				Throw

			Catch exError As Exception
				objTraceObject.Exception(exError)
				Throw New ApplicationException("clsDbProductCategory.Fill: Error retrieving data from table ""ProductCategory"": " & exError.Message, exError)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills specified DataSet from the ProductCategory table.
	''' </summary>
	''' <param name="lngfldProductCategoryID">Value for the fldProductCategoryID field.</param>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal lngfldProductCategoryID As Long)

		' Loads only rows whose fldProductCategoryID equals the argument. When none exist, no rows
		' are added.
		Using objTraceObject As New modPerformance.TraceObject
			Try
				Dim strSelect As String =
				 "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory] WHERE [fldProductCategoryID] = @fldProductCategoryID"

				' Instantiate the SqlClient objects
				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using cmdCommand As New SqlClient.SqlCommand(strSelect, scConnection)
						cmdCommand.CommandTimeout = 60

						' AddWithValue infers bigint from the Long argument.
						cmdCommand.Parameters.AddWithValue("@fldProductCategoryID", lngfldProductCategoryID)

						' Instantiate the SqlClient DataAdapter
						Using sdaDataAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
							' Fill data set
							sdaDataAdapter.Fill(dsDataSet, "ProductCategory")
						End Using
					End Using

					scConnection.Close()
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				objTraceObject.Exception(exThreadAbort)
				Throw

			Catch exError As Exception
				objTraceObject.Exception(exError)
				Throw New ApplicationException("clsDbProductCategory.Fill: Error retrieving data from table ""ProductCategory"": " & exError.Message, exError)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills specified DataSet from the ProductCategory table.
	''' </summary>
	''' <param name="lngfldProductCategoryID">Value for the fldProductCategoryID field.</param>
	''' <param name="strOrderBy">List of fields to order by.</param>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal lngfldProductCategoryID As Long)

		' ID filter plus checked sort; the ORDER BY follows the fixed WHERE clause.
		Using objTraceObject As New modPerformance.TraceObject
			Try
				If Not Regex.IsMatch(If(strOrderBy, String.Empty), g_strOrderByListPattern) Then
					Throw New ApplicationException("Invalid sort order: " & strOrderBy)
				End If

				Dim strSelect As String =
				 "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory] WHERE [fldProductCategoryID] = @fldProductCategoryID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Instantiate the SqlClient objects
				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using cmdCommand As New SqlClient.SqlCommand(strSelect, scConnection)
						cmdCommand.CommandTimeout = 60

						cmdCommand.Parameters.AddWithValue("@fldProductCategoryID", lngfldProductCategoryID)

						' Instantiate the SqlClient DataAdapter
						Using sdaDataAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
							' Fill data set
							sdaDataAdapter.Fill(dsDataSet, "ProductCategory")
						End Using
					End Using

					scConnection.Close()
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				objTraceObject.Exception(exThreadAbort)
				Throw

			Catch exError As Exception
				objTraceObject.Exception(exError)
				Throw New ApplicationException("clsDbProductCategory.Fill: Error retrieving data from table ""ProductCategory"": " & exError.Message, exError)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills specified DataSet from the ProductCategory table using specified database connection.
	''' </summary>
	''' <param name="scConnection">SqlConnection to use to fill DataSet.</param>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)

		' Runs on the caller's connection and leaves it undisposed. If that connection has a
		' pending SqlTransaction, execution throws, because this command is given no transaction.
		Using objTraceObject As New modPerformance.TraceObject
			Try
				Dim strSelect As String =
				 "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory]"

				' Instantiate the SqlClient objects
				Using cmdCommand As New SqlClient.SqlCommand(strSelect, scConnection)
					cmdCommand.CommandTimeout = 60

					' Instantiate the SqlClient DataAdapter
					Using sdaDataAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
						' Fill data set
						sdaDataAdapter.Fill(dsDataSet, "ProductCategory")
					End Using
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				objTraceObject.Exception(exThreadAbort)
				Throw

			Catch exError As Exception
				objTraceObject.Exception(exError)
				Throw New ApplicationException("clsDbProductCategory.Fill: Error retrieving data from table ""ProductCategory"": " & exError.Message, exError)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills specified DataSet from the ProductCategory table using specified database connection.
	''' </summary>
	''' <param name="strOrderBy">List of fields to order by.</param>
	''' <param name="scConnection">SqlConnection to use to fill DataSet.</param>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)

		' Whole table, sorted, on the caller's connection. The same pending-transaction rule
		' applies as for Fill with a connection.
		Using objTraceObject As New modPerformance.TraceObject
			Try
				If Not Regex.IsMatch(If(strOrderBy, String.Empty), g_strOrderByListPattern) Then
					Throw New ApplicationException("Invalid sort order: " & strOrderBy)
				End If

				Dim strSelect As String =
				 "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Instantiate the SqlClient objects
				Using cmdCommand As New SqlClient.SqlCommand(strSelect, scConnection)
					cmdCommand.CommandTimeout = 60

					' Instantiate the SqlClient DataAdapter
					Using sdaDataAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
						' Fill data set
						sdaDataAdapter.Fill(dsDataSet, "ProductCategory")
					End Using
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				objTraceObject.Exception(exThreadAbort)
				Throw

			Catch exError As Exception
				objTraceObject.Exception(exError)
				Throw New ApplicationException("clsDbProductCategory.Fill: Error retrieving data from table ""ProductCategory"": " & exError.Message, exError)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills specified DataSet from the ProductCategory table using specified database connection.
	''' </summary>
	''' <param name="scConnection">SqlConnection to use to fill DataSet.</param>
	''' <param name="aspParams">Parameters to be used to form the WHERE clause, if any parameters specified.</param>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlClient.SqlParameter())

		' Equality filter on the caller's connection, which stays open or closed as it was passed.
		' No parameters loads the whole table.
		Using objTraceObject As New modPerformance.TraceObject
			Try
				' Build SELECT statement based on WHERE parameters passed
				Dim astrWhere As New List(Of String)
				Dim strSelect As String =
				 "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory]"

				Dim oParam As SqlClient.SqlParameter
				For Each oParam In aspParams
					' Test to make sure the parameter names supplied have the "@" prefix (this can be turned off to support a non-SQL DBMS).
					If Not oParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
					End If
					astrWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
				Next

				If astrWhere.Count > 0 Then
					strSelect &= " WHERE " & Join(astrWhere.ToArray, " AND ")
				End If

				' Instantiate the SqlClient objects
				Using cmdCommand As New SqlClient.SqlCommand(strSelect, scConnection)
					cmdCommand.CommandTimeout = 60

					' Add parameters to Select command to limit result set to required records
					cmdCommand.Parameters.AddRange(aspParams)

					' Instantiate the SqlClient DataAdapter
					Using sdaDataAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
						' Fill data set
						sdaDataAdapter.Fill(dsDataSet, "ProductCategory")
					End Using
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				objTraceObject.Exception(exThreadAbort)
				Throw

			Catch exError As Exception
				objTraceObject.Exception(exError)
				Throw New ApplicationException("clsDbProductCategory.Fill: Error retrieving data from table ""ProductCategory"": " & exError.Message, exError)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills specified DataSet from the ProductCategory table using specified database connection.
	''' </summary>
	''' <param name="scConnection">SqlConnection to use to fill DataSet.</param>
	''' <param name="aspParams">Parameters to be used to form the WHERE clause, if any parameters specified.</param>
	''' <param name="strOrderBy">List of fields to order by.</param>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlClient.SqlParameter())

		' Equality filter plus checked sort on the caller's connection. A name without '@' or a
		' rejected sort throws before the command runs.
		Using objTraceObject As New modPerformance.TraceObject
			Try
				If Not Regex.IsMatch(If(strOrderBy, String.Empty), g_strOrderByListPattern) Then
					Throw New ApplicationException("Invalid sort order: " & strOrderBy)
				End If

				' Build SELECT statement based on WHERE parameters passed
				Dim astrWhere As New List(Of String)
				Dim strSelect As String =
				 "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory]"

				Dim oParam As SqlClient.SqlParameter
				For Each oParam In aspParams
					' Test to make sure the parameter names supplied have the "@" prefix (this can be turned off to support a non-SQL DBMS).
					If Not oParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
					End If
					astrWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
				Next

				If astrWhere.Count > 0 Then
					strSelect &= " WHERE " & Join(astrWhere.ToArray, " AND ")
				End If

				strSelect &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Instantiate the SqlClient objects
				Using cmdCommand As New SqlClient.SqlCommand(strSelect, scConnection)
					cmdCommand.CommandTimeout = 60

					' Add parameters to Select command to limit result set to required records
					cmdCommand.Parameters.AddRange(aspParams)

					' Instantiate the SqlClient DataAdapter
					Using sdaDataAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
						' Fill data set
						sdaDataAdapter.Fill(dsDataSet, "ProductCategory")
					End Using
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				objTraceObject.Exception(exThreadAbort)
				Throw

			Catch exError As Exception
				objTraceObject.Exception(exError)
				Throw New ApplicationException("clsDbProductCategory.Fill: Error retrieving data from table ""ProductCategory"": " & exError.Message, exError)
			End Try
		End Using
	End Sub

#End Region

End Class

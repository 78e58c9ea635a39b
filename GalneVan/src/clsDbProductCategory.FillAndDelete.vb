Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbProductCategory
#Region "FILL FUNCTIONS"
	''' <summary>
	''' Fill a MS Access-format SQL query (Good for write-once, use many times style queries)
	''' </summary>
	''' <param name="dsDataSet">The DataSet to fill</param>
	''' <param name="scConnection">SQL Connection to use, ensure the connection is open before calling this</param>
	''' <param name="aspParams">List of any Sql Parameters associated with the query</param>
	''' <remarks></remarks>
	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
		' This builds a filtered query from the parameters, using pattern matching for strings and
		' equality for other values. The connection and parameters belong to the caller.
		Using trace = New modPerformance.TraceObject()
			Try
				' Build Sql clause
				Dim strSql As String
				Dim lstWhere As List(Of String) = New List(Of String)
				Dim spmParam As SqlParameter

				strSql = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory]"
				For Each spmParam In aspParams
					' Names are checked before any SQL is built, so a bad name throws before the
					' database is queried. Because the throw is inside the Try, the caller
					' receives it wrapped in a second ApplicationException.
					If Not (spmParam.ParameterName.StartsWith("@")) Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spmParam.ParameterName)
					End If

					If TypeOf (spmParam.Value) Is String Then
						' String values are compared with LIKE, so '%' and '_' in the value act as
						' wildcards; a value of "Rose%" matches every entry starting with "Rose".
						' Values of any other type, including Nothing, are compared with '='.
						lstWhere.Add("[" & spmParam.ParameterName.Trim("@"c) & "] LIKE " & spmParam.ParameterName)
					Else
						lstWhere.Add("[" & spmParam.ParameterName.Trim("@"c) & "] = " & spmParam.ParameterName)
					End If
				Next
				' All conditions are joined with AND, so every parameter must match. Two
				' parameters give "WHERE [ProductID] = @ProductID AND [fldProductCategoryActive] =
				' @fldProductCategoryActive".
				If (lstWhere.Count > 0) Then strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")

				Using scmCommand As SqlCommand = New SqlCommand(strSql, scConnection)
					scmCommand.CommandTimeout = 60 ' Longer timeout for bulk queries
					' A SqlParameter can sit in only one command's collection at a time, so
					' callers should pass new parameter objects on each call.
					scmCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(scmCommand)
						' Rows are added to the DataSet's "ProductCategory" table, which is
						' created if it is absent. Filling twice when that table has no primary
						' key adds the same rows twice.
						sdaDataAdapter.Fill(dsDataSet, "ProductCategory")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				' The abort is logged and then rethrown unchanged rather than wrapped, so it is
				' not reported as a data error.
				trace.Exception(ex)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				' Every other failure is wrapped, keeping the original exception as InnerException
				' and adding its message to the text.
				Throw New ApplicationException("clsDbProductCategory.Fill: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fill a MS Access-format SQL query (Good for write-once, use many times style queries) - Ordered
	''' </summary>
	''' <param name="dsDataSet">The DataSet to fill</param>
	''' <param name="strOrderBy">The order to return rows in the table</param>
	''' <param name="scConnection">SQL Connection to use, ensure the connection is open before calling this</param>
	''' <param name="aspParams">List of any Sql Parameters associated with the query</param>
	''' <remarks></remarks>
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
		' Works like FillLike, with a checked ORDER BY clause added after the WHERE clause.
		Using trace = New modPerformance.TraceObject()
			Try
				' Build Sql clause
				Dim strSql As String
				Dim lstWhere As List(Of String) = New List(Of String)
				Dim spmParam As SqlParameter

				strSql = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory]"
				For Each spmParam In aspParams
					If Not (spmParam.ParameterName.StartsWith("@")) Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spmParam.ParameterName)
					End If

					If TypeOf (spmParam.Value) Is String Then
						lstWhere.Add("[" & spmParam.ParameterName.Trim("@"c) & "] LIKE " & spmParam.ParameterName)
					Else
						lstWhere.Add("[" & spmParam.ParameterName.Trim("@"c) & "] = " & spmParam.ParameterName)
					End If
				Next
				If (lstWhere.Count > 0) Then strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")
				' The check runs before the ORDER BY is appended and inside the Try. A rejected
				' sort order therefore reaches the caller as an ApplicationException whose inner
				' exception is the ArgumentException.
				CheckOrderBy(strOrderBy)
				strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scmCommand As SqlCommand = New SqlCommand(strSql, scConnection)
					scmCommand.CommandTimeout = 60 ' Longer timeout for bulk queries
					scmCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(scmCommand)
						sdaDataAdapter.Fill(dsDataSet, "ProductCategory")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				trace.Exception(ex)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				Throw New ApplicationException("clsDbProductCategory.Fill: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
			End Try
		End Using
	End Sub


	''' <summary>
	''' Retreive a single row of data based on a primary key
	''' </summary>
	''' <param name="dsDataSet"></param>
	''' <param name="scConnection"></param>
	''' <param name="lngfldProductCategoryID">fldProductCategoryID</param>
	''' <remarks></remarks>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal lngfldProductCategoryID As Long)
		Using trace = New modPerformance.TraceObject()
			Try
				Dim strSql As String = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory] WHERE [fldProductCategoryID] = @fldProductCategoryID"
				Using scmCommand As SqlCommand = New SqlCommand(strSql, scConnection)
					scmCommand.CommandTimeout = 60 ' Longer timeout for bulk queries
					' A Long value is sent as bigint. An ID that matches nothing adds no rows and
					' raises no error.
					scmCommand.Parameters.AddWithValue("@fldProductCategoryID", lngfldProductCategoryID)
					Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(scmCommand)
						sdaDataAdapter.Fill(dsDataSet, "ProductCategory")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				trace.Exception(ex)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				Throw New ApplicationException("clsDbProductCategory.Fill: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
			End Try
		End Using
	End Sub


	''' <summary>
	''' Retreive a single row of data based on a primary key - Ordered
	''' </summary>
	''' <param name="dsDataSet"></param>
	''' <param name="scConnection"></param>
	''' <param name="strOrderBy"></param>
	''' <param name="lngfldProductCategoryID">fldProductCategoryID</param>
	''' <remarks></remarks>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal lngfldProductCategoryID As Long)
		Using trace = New modPerformance.TraceObject()
			Try
				CheckOrderBy(strOrderBy)
				' The sort order is added to the SQL text, not sent as a parameter, so the
				' CheckOrderBy call above it must stay ahead of this line.
				Dim strSql As String = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory] WHERE [fldProductCategoryID] = @fldProductCategoryID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using scmCommand As SqlCommand = New SqlCommand(strSql, scConnection)
					scmCommand.CommandTimeout = 60 ' Longer timeout for bulk queries
					scmCommand.Parameters.AddWithValue("@fldProductCategoryID", lngfldProductCategoryID)
					Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(scmCommand)
						sdaDataAdapter.Fill(dsDataSet, "ProductCategory")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				trace.Exception(ex)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				Throw New ApplicationException("clsDbProductCategory.Fill: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
			End Try
		End Using
	End Sub


	''' <summary>
	''' Retrieve an entire table
	''' </summary>
	''' <param name="dsDataSet"></param>
	''' <param name="scConnection"></param>
	''' <remarks></remarks>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
		Using trace = New modPerformance.TraceObject()
			Try
				Dim strSql As String = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory]"
				' When the connection has a pending local transaction, SqlClient requires the
				' command to carry that transaction. Pass the active one here, or Nothing when
				' none is open.
				Using scmCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
					scmCommand.CommandTimeout = 60 ' Longer timeout for bulk queries
					Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(scmCommand)
						sdaDataAdapter.Fill(dsDataSet, "ProductCategory")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				trace.Exception(ex)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				Throw New ApplicationException("clsDbProductCategory.Fill: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
			End Try
		End Using
	End Sub


	''' <summary>
	''' Retrieve an entire table - Ordered
	''' </summary>
	''' <param name="dsDataSet"></param>
	''' <param name="strOrderBy"></param>
	''' <param name="scConnection"></param>
	''' <remarks></remarks>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
		Using trace = New modPerformance.TraceObject()
			Try
				CheckOrderBy(strOrderBy)
				' The sort order is added to the SQL text here, so it must pass CheckOrderBy
				' first.
				Dim strSql As String = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using scmCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
					scmCommand.CommandTimeout = 60 ' Longer timeout for bulk queries
					Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(scmCommand)
						sdaDataAdapter.Fill(dsDataSet, "ProductCategory")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				trace.Exception(ex)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				Throw New ApplicationException("clsDbProductCategory.Fill: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
			End Try
		End Using
	End Sub


	''' <summary>
	''' Fill a MS Access-format SQL query (Good for write-once, use many times style queries)
	''' </summary>
	''' <param name="dsDataSet">The DataSet to fill</param>
	''' <param name="scConnection">SQL Connection to use, ensure the connection is open before calling this</param>
	''' <param name="stTransaction">SQL transaction, if active</param>
	''' <param name="aspParams">List of any Sql Parameters associated with the query</param>
	''' <remarks></remarks>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
		' Builds an exact-match filter from the parameters. With none given, the whole table is
		' read within the transaction.
		Using trace = New modPerformance.TraceObject()
			Try
				' Build Sql clause
				Dim strSql As String
				Dim lstWhere As List(Of String) = New List(Of String)
				Dim spmParam As SqlParameter

				strSql = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory]"
				For Each spmParam In aspParams
					If Not (spmParam.ParameterName.StartsWith("@")) Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spmParam.ParameterName)
					End If

					' Unlike FillLike, strings are matched here with '=', so '%' and '_' are
					' literal characters and only exact values match.
					lstWhere.Add("[" & spmParam.ParameterName.Trim("@"c) & "] = " & spmParam.ParameterName)
				Next
				If (lstWhere.Count > 0) Then strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")

				Using scmCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
					scmCommand.CommandTimeout = 60 ' Longer timeout for bulk queries
					scmCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(scmCommand)
						sdaDataAdapter.Fill(dsDataSet, "ProductCategory")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				trace.Exception(ex)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				Throw New ApplicationException("clsDbProductCategory.Fill: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fill a MS Access-format SQL query (Good for write-once, use many times style queries) - Ordered
	''' </summary>
	''' <param name="dsDataSet">The DataSet to fill</param>
	''' <param name="strOrderBy">The order to return rows in the table</param>
	''' <param name="scConnection">SQL Connection to use, ensure the connection is open before calling this</param>
	''' <param name="stTransaction">SQL transaction, if active</param>
	''' <param name="aspParams">List of any Sql Parameters associated with the query</param>
	''' <remarks></remarks>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
		Using trace = New modPerformance.TraceObject()
			Try
				' Build Sql clause
				Dim strSql As String
				Dim lstWhere As List(Of String) = New List(Of String)
				Dim spmParam As SqlParameter

				strSql = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory]"
				For Each spmParam In aspParams
					If Not (spmParam.ParameterName.StartsWith("@")) Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spmParam.ParameterName)
					End If

					lstWhere.Add("[" & spmParam.ParameterName.Trim("@"c) & "] = " & spmParam.ParameterName)
				Next
				If (lstWhere.Count > 0) Then strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")
				CheckOrderBy(strOrderBy)
				strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scmCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
					scmCommand.CommandTimeout = 60 ' Longer timeout for bulk queries
					scmCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(scmCommand)
						sdaDataAdapter.Fill(dsDataSet, "ProductCategory")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				trace.Exception(ex)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				Throw New ApplicationException("clsDbProductCategory.Fill: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fill a MS Access-format SQL query (Good for write-once, use many times style queries)
	''' </summary>
	''' <param name="dsDataSet">The DataSet to fill</param>
	''' <param name="scConnection">SQL Connection to use, ensure the connection is open before calling this</param>
	''' <param name="stTransaction">SQL transaction, if active</param>
	''' <param name="aspParams">List of any Sql Parameters associated with the query</param>
	''' <remarks></remarks>
	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
		Using trace = New modPerformance.TraceObject()
			Try
				' Build Sql clause
				Dim strSql As String
				Dim lstWhere As List(Of String) = New List(Of String)
				Dim spmParam As SqlParameter

				strSql = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory]"
				For Each spmParam In aspParams
					If Not (spmParam.ParameterName.StartsWith("@")) Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spmParam.ParameterName)
					End If

					If TypeOf (spmParam.Value) Is String Then
						lstWhere.Add("[" & spmParam.ParameterName.Trim("@"c) & "] LIKE " & spmParam.ParameterName)
					Else
						lstWhere.Add("[" & spmParam.ParameterName.Trim("@"c) & "] = " & spmParam.ParameterName)
					End If
				Next
				If (lstWhere.Count > 0) Then strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")

				Using scmCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
					scmCommand.CommandTimeout = 60 ' Longer timeout for bulk queries
					scmCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(scmCommand)
						sdaDataAdapter.Fill(dsDataSet, "ProductCategory")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				trace.Exception(ex)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				Throw New ApplicationException("clsDbProductCategory.Fill: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
			End Try
		End Using
	End Sub


	''' <summary>
	''' Fill a MS Access-format SQL query (Good for write-once, use many times style queries) - Ordered
	''' </summary>
	''' <param name="dsDataSet">The DataSet to fill</param>
	''' <param name="strOrderBy">The order to return rows in the table</param>
	''' <param name="scConnection">SQL Connection to use, ensure the connection is open before calling this</param>
	''' <param name="stTransaction">SQL transaction, if active</param>
	''' <param name="aspParams">List of any Sql Parameters associated with the query</param>
	''' <remarks></remarks>
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
		Using trace = New modPerformance.TraceObject()
			Try
				' Build Sql clause
				Dim strSql As String
				Dim lstWhere As List(Of String) = New List(Of String)
				Dim spmParam As SqlParameter

				strSql = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory]"
				For Each spmParam In aspParams
					If Not (spmParam.ParameterName.StartsWith("@")) Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spmParam.ParameterName)
					End If

					If TypeOf (spmParam.Value) Is String Then
						lstWhere.Add("[" & spmParam.ParameterName.Trim("@"c) & "] LIKE " & spmParam.ParameterName)
					Else
						lstWhere.Add("[" & spmParam.ParameterName.Trim("@"c) & "] = " & spmParam.ParameterName)
					End If
				Next
				If (lstWhere.Count > 0) Then strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")
				CheckOrderBy(strOrderBy)
				strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scmCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
					scmCommand.CommandTimeout = 60 ' Longer timeout for bulk queries
					scmCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(scmCommand)
						sdaDataAdapter.Fill(dsDataSet, "ProductCategory")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				trace.Exception(ex)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				Throw New ApplicationException("clsDbProductCategory.Fill: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
			End Try
		End Using
	End Sub


	''' <summary>
	''' Retreive a single row of data based on a primary key
	''' </summary>
	''' <param name="dsDataSet"></param>
	''' <param name="scConnection"></param>
	''' <param name="lngfldProductCategoryID">fldProductCategoryID</param>
	''' <remarks></remarks>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldProductCategoryID As Long)
		Using trace = New modPerformance.TraceObject()
			Try
				Dim strSql As String = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory] WHERE [fldProductCategoryID] = @fldProductCategoryID"
				Using scmCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
					scmCommand.CommandTimeout = 60 ' Longer timeout for bulk queries
					scmCommand.Parameters.AddWithValue("@fldProductCategoryID", lngfldProductCategoryID)
					Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(scmCommand)
						sdaDataAdapter.Fill(dsDataSet, "ProductCategory")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				trace.Exception(ex)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				Throw New ApplicationException("clsDbProductCategory.Fill: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Reject sort clauses that hold anything but column names, brackets, commas, dots and ASC/DESC words
	''' </summary>
	''' <param name="strOrderBy">The order clause to check</param>
	''' <remarks></remarks>
	Private Shared Sub CheckOrderBy(ByVal strOrderBy As String)
		' The pattern allows comma-separated column names, each optionally bracketed or dotted and
		' followed by ASC or DESC, so "[ProductCategorySortOrder] DESC,
		' [fldProductCategoryID]" is accepted, while quotes, semicolons, hyphens and parentheses
		' cause a throw.
		If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
			Throw New ArgumentException("Invalid characters in sort order: " & strOrderBy, "strOrderBy")
		End If
	End Sub
#End Region


#Region "DELETE FUNCTIONS"
	''' <summary>
	''' Delete a single row of data based on a primary key
	''' </summary>
	''' <param name="lngfldProductCategoryID">fldProductCategoryID</param>
	''' <remarks></remarks>
	Friend Shared Sub Delete(ByVal lngfldProductCategoryID As Long)
		Using trace = New modPerformance.TraceObject()
			Try
				Dim strSql As String = "DELETE FROM [ProductCategory] WHERE [fldProductCategoryID] = @fldProductCategoryID"
				' A new connection is opened for each call, so this delete commits on its own and
				' is never part of a caller's transaction.
				Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scmCommand As SqlCommand = New SqlCommand(strSql, scConnection)
						scmCommand.CommandTimeout = 60 ' Longer timeout for bulk queries
						scmCommand.Parameters.AddWithValue("@fldProductCategoryID", lngfldProductCategoryID)
						scmCommand.ExecuteNonQuery()
					End Using

					scConnection.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				' Same handling as the Fill methods: an abort passes through unwrapped, and other
				' errors are wrapped with a Delete message.
				trace.Exception(ex)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				Throw New ApplicationException("clsDbProductCategory.Delete: Error deleting data from table ""ProductCategory"": " & ex.Message, ex)
			End Try
		End Using
	End Sub


	''' <summary>
	''' Delete row[s] of data based on query parameters
	''' </summary>
	''' <param name="aspParams"></param>
	''' <remarks></remarks>
	Friend Shared Sub Delete(ByVal ParamArray aspParams() As SqlParameter)
		Using trace = New modPerformance.TraceObject()
			Try
				Dim strSql As String
				Dim lstWhere As List(Of String) = New List(Of String)
				Dim spmParam As SqlParameter

				' With no parameters no WHERE clause is added, so this statement removes every row
				' in ProductCategory.
				strSql = "DELETE FROM [ProductCategory]"
				' The connection is opened before the parameter names are checked, so a bad name
				' still costs a connection open before the throw.
				Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
					scConnection.Open()

					For Each spmParam In aspParams
						If Not spmParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spmParam.ParameterName)
						' The column name is the parameter name with its '@' removed, so
						' "@ProductID" becomes "[ProductID] = @ProductID"; each parameter name
						' must match a column exactly.
						lstWhere.Add("[" & spmParam.ParameterName.Trim("@"c) & "] = " & spmParam.ParameterName)
					Next
					If (lstWhere.Count > 0) Then strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")

					Using scmCommand As SqlCommand = New SqlCommand(strSql, scConnection)
						scmCommand.CommandTimeout = 60 ' Longer timeout for bulk queries
						scmCommand.Parameters.AddRange(aspParams)
						' The number of rows affected is discarded, so deleting rows that do not
						' exist raises no error.
						scmCommand.ExecuteNonQuery()
					End Using

					scConnection.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				trace.Exception(ex)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				Throw New ApplicationException("clsDbProductCategory.Delete: Error deleting data from table ""ProductCategory"": " & ex.Message, ex)
			End Try
		End Using
	End Sub


	''' <summary>
	''' Delete a single row of data based on a primary key
	''' </summary>
	''' <param name="scConnection">SQL Connection to use, ensure the connection is open before calling this</param>
	''' <param name="lngfldProductCategoryID">fldProductCategoryID</param>
	''' <remarks></remarks>
	Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal lngfldProductCategoryID As Long)
		Using trace = New modPerformance.TraceObject()
			Try
				Dim strSql As String = "DELETE FROM [ProductCategory] WHERE [fldProductCategoryID] = @fldProductCategoryID"
				' This overload attaches no transaction, so it cannot run on a connection that has
				' a pending local transaction.
				Using scmCommand As SqlCommand = New SqlCommand(strSql, scConnection)
					scmCommand.CommandTimeout = 60 ' Longer timeout for bulk queries
					scmCommand.Parameters.AddWithValue("@fldProductCategoryID", lngfldProductCategoryID)
					' ExecuteNonQuery needs an open connection; a closed one raises an error that
					' is wrapped like any other.
					scmCommand.ExecuteNonQuery()
				End Using
			Catch ex As Threading.ThreadAbortException
				trace.Exception(ex)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				Throw New ApplicationException("clsDbProductCategory.Delete: Error deleting data from table ""ProductCategory"": " & ex.Message, ex)
			End Try
		End Using
	End Sub


	''' <summary>
	''' Delete row[s] of data based on query parameters
	''' </summary>
	''' <param name="scConnection">SQL Connection to use, ensure the connection is open before calling this</param>
	''' <param name="aspParams"></param>
	''' <remarks></remarks>
	Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
		Using trace = New modPerformance.TraceObject()
			Try
				Dim strSql As String
				Dim lstWhere As List(Of String) = New List(Of String)
				Dim spmParam As SqlParameter

				' As in the overload above, an empty parameter list leaves the DELETE without a
				' WHERE clause and every row in the table is removed.
				strSql = "DELETE FROM [ProductCategory]"
				For Each spmParam In aspParams
					If Not spmParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spmParam.ParameterName)
					lstWhere.Add("[" & spmParam.ParameterName.Trim("@"c) & "] = " & spmParam.ParameterName)
				Next
				If (lstWhere.Count > 0) Then strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")

				Using scmCommand As SqlCommand = New SqlCommand(strSql, scConnection)
					scmCommand.CommandTimeout = 60 ' Longer timeout for bulk queries
					scmCommand.Parameters.AddRange(aspParams)
					' The number of rows affected is discarded, so a filter that matches nothing
					' completes silently.
					scmCommand.ExecuteNonQuery()
				End Using
			Catch ex As Threading.ThreadAbortException
				trace.Exception(ex)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				Throw New ApplicationException("clsDbProductCategory.Delete: Error deleting data from table ""ProductCategory"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
#End Region

End Class

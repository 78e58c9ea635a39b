' Reads rows of the ProductSuppliers table into a caller-supplied DataSet, always under the table
' name "ProductSuppliers" and always with the same six columns. The overloads differ in how they
' reach the database: they open their own connection from g_strConnectionString, or use a caller's
' SqlConnection, or use a caller's SqlConnection and SqlTransaction. They also differ in how rows
' are selected: all rows, one row by ProductSuppliersID, or a WHERE clause built from SqlParameter
' names. "Like" variants turn string-valued parameters into LIKE tests, and "Sort" variants append
' an ORDER BY checked by ValidateOrderBy. Every overload traces failures through TraceObject and
' rethrows them wrapped in ApplicationException, except ThreadAbortException.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Collections.Generic

Partial Public NotInheritable Class clsDbProductSuppliers

	''' <summary>
	''' Returns the text placed after ORDER BY by every Sort overload, after checking it against the
	''' shared g_strOrderByListPattern. The expression is concatenated into the SQL rather than sent
	''' as a parameter, so this check is its only gate.
	''' </summary>
	Private Shared Function ValidateOrderBy(ByVal strOrderBy As String) As String

		' Callers append " ORDER BY " unconditionally, so an empty or null sort still needs a
		' valid expression; (SELECT NULL) satisfies the syntax without imposing any particular row
		' order.
		If String.IsNullOrEmpty(strOrderBy) Then Return "(SELECT NULL)"
		' Rejects sort expressions that could end or extend the statement
		If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
			' The callers invoke this inside their Try, so this exception reaches their callers
			' wrapped in the generic "Error retrieving data" ApplicationException, with this
			' message appended.
			Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
		End If

		Return strOrderBy

	End Function

	''' <summary>
	''' Opens its own connection from g_strConnectionString and fills rows matching every supplied
	''' parameter: LIKE for string values, = for others, combined with AND, then sorted by
	''' strOrderBy. With no parameters it returns all rows.
	''' </summary>
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)

		' Disposing the tracer at End Using runs on both the normal and the exception paths, so
		' tracing is closed even when the Catch blocks rethrow.
		Using tpTracer As New TraceObject
			Try
				' Mount the SELECT statement
				Dim strCommand As String

				Dim listWhereClauseElements As New List(Of String)

				strCommand = "SELECT " & _
				"[ProductSuppliersID]" & _
				", [fldProductCode]" & _
				", [fldSupplierCode]" & _
				", [ProductSuppliersOrder]" & _
				", [ProductSuppliersCode]" & _
				", [ProductSuppliersIsActive]" & _
				" FROM [ProductSuppliers]"

				' Each parameter name doubles as the column name. For example, @fldProductCode
				' with value "AB%" and @ProductSuppliersIsActive with value True give "WHERE
				' [fldProductCode] LIKE @fldProductCode AND [ProductSuppliersIsActive] =
				' @ProductSuppliersIsActive".
				For Each spParameter As SqlParameter In aspParams

					' The name is used both as the bracketed column and as the placeholder.
					' Without the leading @, the placeholder text would be read by SQL Server as a
					' column name rather than a parameter.
					If Not spParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
					End If

					' A string value enables % and _ wildcards, so "AB%" matches every code
					' starting with AB. A string without wildcards behaves like an equality test.
					If TypeOf spParameter.Value Is String Then
						'Use Like function in where clause for strings so that they can use wildcards
						listWhereClauseElements.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
					Else
						' Any value that is not a String takes this branch, including DBNull.Value
						' and Nothing, and is compared with =.
						listWhereClauseElements.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
					End If

				Next

				' With no parameters the WHERE keyword is omitted entirely, because Join of an
				' empty array would leave a dangling " WHERE ".
				If listWhereClauseElements.Count > 0 Then
					strCommand &= " WHERE " & Join(listWhereClauseElements.ToArray(), " AND ")
				End If

				' ORDER BY must follow the WHERE clause, so it is appended only after the filter
				' is complete.
				strCommand &= " ORDER BY " & ValidateOrderBy(strOrderBy)

				' Get the records from the database
				Using cnConnection As New SqlConnection(g_strConnectionString)

					' Open the database connection
					cnConnection.Open()

					' Execute the select statement
					Using cmCommand As New SqlCommand(strCommand, cnConnection)
						' The timeout is in seconds and covers the query execution inside
						' daAdapter.Fill.
						cmCommand.CommandTimeout = 60
						' The caller's own SqlParameter objects are attached, so their values must
						' match the placeholders generated above. One placeholder is generated per
						' parameter, so the counts always line up.
						cmCommand.Parameters.AddRange(aspParams)

						' Fill the dataset
						Using daAdapter As New SqlDataAdapter(cmCommand)
							' If the DataSet already holds a ProductSuppliers table, Fill adds to
							' it rather than replacing it. Rows are appended, or updated by key
							' when the table has a primary key.
							daAdapter.Fill(dsDataSet, "ProductSuppliers")
						End Using
					End Using

					' Close the database connection
					cnConnection.Close()

				End Using

			Catch eError As Threading.ThreadAbortException
				' Rethrown unchanged so that thread aborts are not converted into
				' ApplicationException by the general handler below.
				tpTracer.Exception(eError)
				Throw
			Catch eError As Exception

				tpTracer.Exception(eError)

				' Every overload, including the Sort and Like ones, uses this same
				' "clsDbProductSuppliers.Fill" prefix. The original exception is kept as
				' InnerException.
				Throw New ApplicationException("clsDbProductSuppliers.Fill: Error retrieving data from table ""ProductSuppliers"": " & eError.Message, eError)

			End Try
		End Using

	End Sub

	''' <summary>
	''' Fills at most the row whose ProductSuppliersID equals the given Guid, using a connection
	''' opened and disposed here. If no row matches, the table is created or left as is with no rows
	''' added.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal guidProductSuppliersID As Guid)

		' Creates and fills a dataset with the ProductSuppliers table
		' Uses g_strConnectionString for the connection
		' Throws ApplicationException on error

		Using tpTracer As New TraceObject
			Try
				' Mount the SELECT statement
				Dim strCommand As String

				strCommand = "SELECT " & _
				"[ProductSuppliersID]" & _
				", [fldProductCode]" & _
				", [fldSupplierCode]" & _
				", [ProductSuppliersOrder]" & _
				", [ProductSuppliersCode]" & _
				", [ProductSuppliersIsActive]" & _
				" FROM [ProductSuppliers]" & _
				" WHERE [ProductSuppliersID] = @ProductSuppliersID"

				' Get the records from the database
				Using cnConnection As New SqlConnection(g_strConnectionString)

					' Open the database connection
					cnConnection.Open()

					' Execute the select statement
					Using cmCommand As New SqlCommand(strCommand, cnConnection)
						cmCommand.CommandTimeout = 60
						' AddWithValue infers the SQL type from the Guid, so the value is sent as
						' a uniqueidentifier.
						cmCommand.Parameters.AddWithValue("@ProductSuppliersID", guidProductSuppliersID)

						' Fill the dataset
						Using daAdapter As New SqlDataAdapter(cmCommand)
							daAdapter.Fill(dsDataSet, "ProductSuppliers")
						End Using
					End Using

					' Close the database connection
					cnConnection.Close()

				End Using

			Catch eError As Threading.ThreadAbortException
				tpTracer.Exception(eError)
				Throw
			Catch eError As Exception

				tpTracer.Exception(eError)

				Throw New ApplicationException("clsDbProductSuppliers.Fill: Error retrieving data from table ""ProductSuppliers"": " & eError.Message, eError)

			End Try
		End Using

	End Sub
	''' <summary>
	''' Same single-ID query as the Guid overload of Fill on its own connection, with a validated
	''' ORDER BY appended after the WHERE clause.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal guidProductSuppliersID As Guid)

		' Creates and fills a dataset with the ProductSuppliers table
		' Uses g_strConnectionString for the connection
		' Throws ApplicationException on error

		Using tpTracer As New TraceObject
			Try
				' Mount the SELECT statement
				Dim strCommand As String

				strCommand = "SELECT " & _
				"[ProductSuppliersID]" & _
				", [fldProductCode]" & _
				", [fldSupplierCode]" & _
				", [ProductSuppliersOrder]" & _
				", [ProductSuppliersCode]" & _
				", [ProductSuppliersIsActive]" & _
				" FROM [ProductSuppliers]" & _
				" WHERE [ProductSuppliersID] = @ProductSuppliersID" & _
				" ORDER BY " & ValidateOrderBy(strOrderBy)

				' Get the records from the database
				Using cnConnection As New SqlConnection(g_strConnectionString)

					' Open the database connection
					cnConnection.Open()

					' Execute the select statement
					Using cmCommand As New SqlCommand(strCommand, cnConnection)
						cmCommand.CommandTimeout = 60
						cmCommand.Parameters.AddWithValue("@ProductSuppliersID", guidProductSuppliersID)

						' Fill the dataset
						Using daAdapter As New SqlDataAdapter(cmCommand)
							daAdapter.Fill(dsDataSet, "ProductSuppliers")
						End Using
					End Using

					' Close the database connection
					cnConnection.Close()

				End Using

			Catch eError As Threading.ThreadAbortException
				tpTracer.Exception(eError)
				Throw
			Catch eError As Exception

				tpTracer.Exception(eError)

				Throw New ApplicationException("clsDbProductSuppliers.Fill: Error retrieving data from table ""ProductSuppliers"": " & eError.Message, eError)

			End Try
		End Using

	End Sub

	''' <summary>
	''' Fills every row of the table through the caller's connection, which is neither opened nor
	''' closed here. SqlDataAdapter.Fill opens a closed connection for the call and closes it again,
	''' while an open connection is left open.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)

		' Creates and fills a dataset with the ProductSuppliers table
		' Throws ApplicationException on error

		Using tpTracer As New TraceObject
			Try
				' Mount the SELECT statement
				Dim strCommand As String

				strCommand = "SELECT " & _
				"[ProductSuppliersID]" & _
				", [fldProductCode]" & _
				", [fldSupplierCode]" & _
				", [ProductSuppliersOrder]" & _
				", [ProductSuppliersCode]" & _
				", [ProductSuppliersIsActive]" & _
				" FROM [ProductSuppliers]"

				' Execute the select statement
				Using cmCommand As New SqlCommand(strCommand, scConnection)
					cmCommand.CommandTimeout = 60

					' Fill the dataset
					Using daAdapter As New SqlDataAdapter(cmCommand)
						daAdapter.Fill(dsDataSet, "ProductSuppliers")
					End Using
				End Using

			Catch eError As Threading.ThreadAbortException
				tpTracer.Exception(eError)
				Throw
			Catch eError As Exception

				tpTracer.Exception(eError)

				Throw New ApplicationException("clsDbProductSuppliers.Fill: Error retrieving data from table ""ProductSuppliers"": " & eError.Message, eError)

			End Try
		End Using

	End Sub
	''' <summary>
	''' All rows through the caller's connection, sorted by the validated strOrderBy.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)

		' Creates and fills a dataset with the ProductSuppliers table
		' Throws ApplicationException on error

		Using tpTracer As New TraceObject
			Try
				' Mount the SELECT statement
				Dim strCommand As String

				strCommand = "SELECT " & _
				"[ProductSuppliersID]" & _
				", [fldProductCode]" & _
				", [fldSupplierCode]" & _
				", [ProductSuppliersOrder]" & _
				", [ProductSuppliersCode]" & _
				", [ProductSuppliersIsActive]" & _
				" FROM [ProductSuppliers]" & _
				" ORDER BY " & ValidateOrderBy(strOrderBy)

				' Execute the select statement
				Using cmCommand As New SqlCommand(strCommand, scConnection)
					cmCommand.CommandTimeout = 60

					' Fill the dataset
					Using daAdapter As New SqlDataAdapter(cmCommand)
						daAdapter.Fill(dsDataSet, "ProductSuppliers")
					End Using
				End Using

			Catch eError As Threading.ThreadAbortException
				tpTracer.Exception(eError)
				Throw
			Catch eError As Exception

				tpTracer.Exception(eError)

				Throw New ApplicationException("clsDbProductSuppliers.Fill: Error retrieving data from table ""ProductSuppliers"": " & eError.Message, eError)

			End Try
		End Using

	End Sub

	''' <summary>
	''' Filters through the caller's connection using = for every parameter, strings included. A
	''' string value such as "AB%" is therefore matched literally, not as a wildcard pattern;
	''' FillLike is the variant that uses LIKE.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

		' Creates and fills a dataset with the ProductSuppliers table
		' Throws ApplicationException on error

		Using tpTracer As New TraceObject
			Try
				' Mount the SELECT statement
				Dim strCommand As String

				Dim listWhereClauseElements As New List(Of String)

				strCommand = "SELECT " & _
				"[ProductSuppliersID]" & _
				", [fldProductCode]" & _
				", [fldSupplierCode]" & _
				", [ProductSuppliersOrder]" & _
				", [ProductSuppliersCode]" & _
				", [ProductSuppliersIsActive]" & _
				" FROM [ProductSuppliers]"

				For Each spParameter As SqlParameter In aspParams

					If Not spParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
					End If

					' A name like @ProductSuppliersCode yields "[ProductSuppliersCode] =
					' @ProductSuppliersCode". Trim removes @ from both ends of the name, not only
					' the leading one.
					listWhereClauseElements.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)

				Next

				' No parameters means no WHERE clause, so every row is returned.
				If listWhereClauseElements.Count > 0 Then
					strCommand &= " WHERE " & Join(listWhereClauseElements.ToArray(), " AND ")
				End If

				' Execute the select statement
				Using cmCommand As New SqlCommand(strCommand, scConnection)
					cmCommand.CommandTimeout = 60
					' AddRange attaches the caller's SqlParameter instances themselves, so they
					' must not already belong to another command's parameter collection.
					cmCommand.Parameters.AddRange(aspParams)

					' Fill the dataset
					Using daAdapter As New SqlDataAdapter(cmCommand)
						daAdapter.Fill(dsDataSet, "ProductSuppliers")
					End Using
				End Using

			Catch eError As Threading.ThreadAbortException
				tpTracer.Exception(eError)
				Throw
			Catch eError As Exception

				tpTracer.Exception(eError)

				Throw New ApplicationException("clsDbProductSuppliers.Fill: Error retrieving data from table ""ProductSuppliers"": " & eError.Message, eError)

			End Try
		End Using

	End Sub
	''' <summary>
	''' Exact-match filter like the parameter overload of Fill on a caller connection, with a
	''' validated ORDER BY appended after the WHERE clause.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

		' Creates and fills a dataset with the ProductSuppliers table
		' Throws ApplicationException on error

		Using tpTracer As New TraceObject
			Try
				' Mount the SELECT statement
				Dim strCommand As String

				Dim listWhereClauseElements As New List(Of String)

				strCommand = "SELECT " & _
				"[ProductSuppliersID]" & _
				", [fldProductCode]" & _
				", [fldSupplierCode]" & _
				", [ProductSuppliersOrder]" & _
				", [ProductSuppliersCode]" & _
				", [ProductSuppliersIsActive]" & _
				" FROM [ProductSuppliers]"

				For Each spParameter As SqlParameter In aspParams

					If Not spParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
					End If

					listWhereClauseElements.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)

				Next

				If listWhereClauseElements.Count > 0 Then
					strCommand &= " WHERE " & Join(listWhereClauseElements.ToArray(), " AND ")
				End If

				' The sort text is validated only here, after the WHERE clause is built. An
				' invalid sort therefore fails before any database call is made.
				strCommand &= " ORDER BY " & ValidateOrderBy(strOrderBy)

				' Execute the select statement
				Using cmCommand As New SqlCommand(strCommand, scConnection)
					cmCommand.CommandTimeout = 60
					cmCommand.Parameters.AddRange(aspParams)

					' Fill the dataset
					Using daAdapter As New SqlDataAdapter(cmCommand)
						daAdapter.Fill(dsDataSet, "ProductSuppliers")
					End Using
				End Using

			Catch eError As Threading.ThreadAbortException
				tpTracer.Exception(eError)
				Throw
			Catch eError As Exception

				tpTracer.Exception(eError)

				Throw New ApplicationException("clsDbProductSuppliers.Fill: Error retrieving data from table ""ProductSuppliers"": " & eError.Message, eError)

			End Try
		End Using

	End Sub

	''' <summary>
	''' Through the caller's connection, string-valued parameters become LIKE tests and all others
	''' become = tests, joined with AND.
	''' </summary>
	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

		' Creates and fills a dataset with the ProductSuppliers table
		' Throws ApplicationException on error

		Using tpTracer As New TraceObject
			Try
				' Mount the SELECT statement
				Dim strCommand As String

				Dim listWhereClauseElements As New List(Of String)

				strCommand = "SELECT " & _
				"[ProductSuppliersID]" & _
				", [fldProductCode]" & _
				", [fldSupplierCode]" & _
				", [ProductSuppliersOrder]" & _
				", [ProductSuppliersCode]" & _
				", [ProductSuppliersIsActive]" & _
				" FROM [ProductSuppliers]"

				For Each spParameter As SqlParameter In aspParams

					If Not spParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
					End If

					If TypeOf spParameter.Value Is String Then
						'Use Like function in where clause for strings so that they can use wildcards
						listWhereClauseElements.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
					Else
						listWhereClauseElements.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
					End If

				Next

				If listWhereClauseElements.Count > 0 Then
					strCommand &= " WHERE " & Join(listWhereClauseElements.ToArray(), " AND ")
				End If

				' Execute the select statement
				Using cmCommand As New SqlCommand(strCommand, scConnection)
					cmCommand.CommandTimeout = 60
					cmCommand.Parameters.AddRange(aspParams)

					' Fill the dataset
					Using daAdapter As New SqlDataAdapter(cmCommand)
						daAdapter.Fill(dsDataSet, "ProductSuppliers")
					End Using
				End Using

			Catch eError As Threading.ThreadAbortException
				tpTracer.Exception(eError)
				Throw
			Catch eError As Exception

				tpTracer.Exception(eError)

				Throw New ApplicationException("clsDbProductSuppliers.Fill: Error retrieving data from table ""ProductSuppliers"": " & eError.Message, eError)

			End Try
		End Using

	End Sub
	''' <summary>
	''' Combines FillLike's filter with a validated ORDER BY, using the caller's connection without
	''' opening or closing it.
	''' </summary>
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

		' Creates and fills a dataset with the ProductSuppliers table
		' Throws ApplicationException on error

		Using tpTracer As New TraceObject
			Try
				' Mount the SELECT statement
				Dim strCommand As String

				Dim listWhereClauseElements As New List(Of String)

				strCommand = "SELECT " & _
				"[ProductSuppliersID]" & _
				", [fldProductCode]" & _
				", [fldSupplierCode]" & _
				", [ProductSuppliersOrder]" & _
				", [ProductSuppliersCode]" & _
				", [ProductSuppliersIsActive]" & _
				" FROM [ProductSuppliers]"

				For Each spParameter As SqlParameter In aspParams

					If Not spParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
					End If

					If TypeOf spParameter.Value Is String Then
						'Use Like function in where clause for strings so that they can use wildcards
						listWhereClauseElements.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
					Else
						listWhereClauseElements.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
					End If

				Next

				If listWhereClauseElements.Count > 0 Then
					strCommand &= " WHERE " & Join(listWhereClauseElements.ToArray(), " AND ")
				End If

				' With strOrderBy empty, the query ends in "ORDER BY (SELECT NULL)", and rows come
				' back in whatever order the server produces.
				strCommand &= " ORDER BY " & ValidateOrderBy(strOrderBy)

				' Execute the select statement
				Using cmCommand As New SqlCommand(strCommand, scConnection)
					cmCommand.CommandTimeout = 60
					cmCommand.Parameters.AddRange(aspParams)

					' Fill the dataset
					Using daAdapter As New SqlDataAdapter(cmCommand)
						daAdapter.Fill(dsDataSet, "ProductSuppliers")
					End Using
				End Using

			Catch eError As Threading.ThreadAbortException
				tpTracer.Exception(eError)
				Throw
			Catch eError As Exception

				tpTracer.Exception(eError)

				Throw New ApplicationException("clsDbProductSuppliers.Fill: Error retrieving data from table ""ProductSuppliers"": " & eError.Message, eError)

			End Try
		End Using

	End Sub

	''' <summary>
	''' Single-ID lookup through the caller's connection.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal guidProductSuppliersID As Guid)

		' Creates and fills a dataset with the ProductSuppliers table
		' Throws ApplicationException on error

		Using tpTracer As New TraceObject
			Try
				' Mount the SELECT statement
				Dim strCommand As String

				strCommand = "SELECT " & _
				"[ProductSuppliersID]" & _
				", [fldProductCode]" & _
				", [fldSupplierCode]" & _
				", [ProductSuppliersOrder]" & _
				", [ProductSuppliersCode]" & _
				", [ProductSuppliersIsActive]" & _
				" FROM [ProductSuppliers]" & _
				" WHERE [ProductSuppliersID] = @ProductSuppliersID"

				' Execute the select statement
				Using cmCommand As New SqlCommand(strCommand, scConnection)
					cmCommand.CommandTimeout = 60
					cmCommand.Parameters.AddWithValue("@ProductSuppliersID", guidProductSuppliersID)

					' Fill the dataset
					Using daAdapter As New SqlDataAdapter(cmCommand)
						daAdapter.Fill(dsDataSet, "ProductSuppliers")
					End Using
				End Using

			Catch eError As Threading.ThreadAbortException
				tpTracer.Exception(eError)
				Throw
			Catch eError As Exception

				tpTracer.Exception(eError)

				Throw New ApplicationException("clsDbProductSuppliers.Fill: Error retrieving data from table ""ProductSuppliers"": " & eError.Message, eError)

			End Try
		End Using

	End Sub
	''' <summary>
	''' Single-ID lookup through the caller's connection, with a validated ORDER BY.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal guidProductSuppliersID As Guid)

		' Creates and fills a dataset with the ProductSuppliers table
		' Throws ApplicationException on error

		Using tpTracer As New TraceObject
			Try
				' Mount the SELECT statement
				Dim strCommand As String

				strCommand = "SELECT " & _
				"[ProductSuppliersID]" & _
				", [fldProductCode]" & _
				", [fldSupplierCode]" & _
				", [ProductSuppliersOrder]" & _
				", [ProductSuppliersCode]" & _
				", [ProductSuppliersIsActive]" & _
				" FROM [ProductSuppliers]" & _
				" WHERE [ProductSuppliersID] = @ProductSuppliersID" & _
				" ORDER BY " & ValidateOrderBy(strOrderBy)

				' Execute the select statement
				Using cmCommand As New SqlCommand(strCommand, scConnection)
					cmCommand.CommandTimeout = 60
					cmCommand.Parameters.AddWithValue("@ProductSuppliersID", guidProductSuppliersID)

					' Fill the dataset
					Using daAdapter As New SqlDataAdapter(cmCommand)
						daAdapter.Fill(dsDataSet, "ProductSuppliers")
					End Using
				End Using

			Catch eError As Threading.ThreadAbortException
				tpTracer.Exception(eError)
				Throw
			Catch eError As Exception

				tpTracer.Exception(eError)

				Throw New ApplicationException("clsDbProductSuppliers.Fill: Error retrieving data from table ""ProductSuppliers"": " & eError.Message, eError)

			End Try
		End Using

	End Sub

	''' <summary>
	''' Reads all rows inside the caller's transaction on the caller's connection. The command is
	''' created with the transaction because SqlCommand rejects execution on a connection that has a
	''' pending local transaction unless that transaction is assigned.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)

		' Creates and fills a dataset with the ProductSuppliers table
		' Throws ApplicationException on error

		Using tpTracer As New TraceObject
			Try
				' Mount the SELECT statement
				Dim strCommand As String

				strCommand = "SELECT " & _
				"[ProductSuppliersID]" & _
				", [fldProductCode]" & _
				", [fldSupplierCode]" & _
				", [ProductSuppliersOrder]" & _
				", [ProductSuppliersCode]" & _
				", [ProductSuppliersIsActive]" & _
				" FROM [ProductSuppliers]"

				' Execute the select statement
				Using cmCommand As New SqlCommand(strCommand, scConnection, stTransaction)
					' The read runs under the transaction, so it can see rows the same transaction
					' has written but not yet committed.
					cmCommand.CommandTimeout = 60

					' Fill the dataset
					Using daAdapter As New SqlDataAdapter(cmCommand)
						daAdapter.Fill(dsDataSet, "ProductSuppliers")
					End Using
				End Using

			Catch eError As Threading.ThreadAbortException
				tpTracer.Exception(eError)
				Throw
			Catch eError As Exception

				tpTracer.Exception(eError)

				Throw New ApplicationException("clsDbProductSuppliers.Fill: Error retrieving data from table ""ProductSuppliers"": " & eError.Message, eError)

			End Try
		End Using

	End Sub
	''' <summary>
	''' All rows inside the caller's transaction, ordered by the validated strOrderBy.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)

		' Creates and fills a dataset with the ProductSuppliers table
		' Throws ApplicationException on error

		Using tpTracer As New TraceObject
			Try
				' Mount the SELECT statement
				Dim strCommand As String

				strCommand = "SELECT " & _
				"[ProductSuppliersID]" & _
				", [fldProductCode]" & _
				", [fldSupplierCode]" & _
				", [ProductSuppliersOrder]" & _
				", [ProductSuppliersCode]" & _
				", [ProductSuppliersIsActive]" & _
				" FROM [ProductSuppliers]" & _
				" ORDER BY " & ValidateOrderBy(strOrderBy)

				' Execute the select statement
				Using cmCommand As New SqlCommand(strCommand, scConnection, stTransaction)
					cmCommand.CommandTimeout = 60

					' Fill the dataset
					Using daAdapter As New SqlDataAdapter(cmCommand)
						daAdapter.Fill(dsDataSet, "ProductSuppliers")
					End Using
				End Using

			Catch eError As Threading.ThreadAbortException
				tpTracer.Exception(eError)
				Throw
			Catch eError As Exception

				tpTracer.Exception(eError)

				Throw New ApplicationException("clsDbProductSuppliers.Fill: Error retrieving data from table ""ProductSuppliers"": " & eError.Message, eError)

			End Try
		End Using

	End Sub

	''' <summary>
	''' Exact-match parameter filter executed inside the caller's transaction; strings are compared
	''' with =, not LIKE.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)

		' Creates and fills a dataset with the ProductSuppliers table
		' Throws ApplicationException on error

		Using tpTracer As New TraceObject
			Try
				' Mount the SELECT statement
				Dim strCommand As String

				Dim listWhereClauseElements As New List(Of String)

				strCommand = "SELECT " & _
				"[ProductSuppliersID]" & _
				", [fldProductCode]" & _
				", [fldSupplierCode]" & _
				", [ProductSuppliersOrder]" & _
				", [ProductSuppliersCode]" & _
				", [ProductSuppliersIsActive]" & _
				" FROM [ProductSuppliers]"

				For Each spParameter As SqlParameter In aspParams

					If Not spParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
					End If

					' The column name is taken from the parameter name, so a name that is not a
					' real column only fails when SQL Server compiles the query. That error is
					' then wrapped by the Catch below.
					listWhereClauseElements.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)

				Next

				If listWhereClauseElements.Count > 0 Then
					strCommand &= " WHERE " & Join(listWhereClauseElements.ToArray(), " AND ")
				End If

				' Execute the select statement
				Using cmCommand As New SqlCommand(strCommand, scConnection, stTransaction)
					cmCommand.CommandTimeout = 60
					cmCommand.Parameters.AddRange(aspParams)

					' Fill the dataset
					Using daAdapter As New SqlDataAdapter(cmCommand)
						daAdapter.Fill(dsDataSet, "ProductSuppliers")
					End Using
				End Using

			Catch eError As Threading.ThreadAbortException
				tpTracer.Exception(eError)
				Throw
			Catch eError As Exception

				tpTracer.Exception(eError)

				Throw New ApplicationException("clsDbProductSuppliers.Fill: Error retrieving data from table ""ProductSuppliers"": " & eError.Message, eError)

			End Try
		End Using

	End Sub
	''' <summary>
	''' Exact-match parameter filter inside the caller's transaction, followed by a validated ORDER
	''' BY.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)

		' Creates and fills a dataset with the ProductSuppliers table
		' Throws ApplicationException on error

		Using tpTracer As New TraceObject
			Try
				' Mount the SELECT statement
				Dim strCommand As String

				Dim listWhereClauseElements As New List(Of String)

				strCommand = "SELECT " & _
				"[ProductSuppliersID]" & _
				", [fldProductCode]" & _
				", [fldSupplierCode]" & _
				", [ProductSuppliersOrder]" & _
				", [ProductSuppliersCode]" & _
				", [ProductSuppliersIsActive]" & _
				" FROM [ProductSuppliers]"

				For Each spParameter As SqlParameter In aspParams

					If Not spParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
					End If

					listWhereClauseElements.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)

				Next

				If listWhereClauseElements.Count > 0 Then
					strCommand &= " WHERE " & Join(listWhereClauseElements.ToArray(), " AND ")
				End If

				' ValidateOrderBy is called inside the Try, so a rejected sort expression surfaces
				' as the wrapped ApplicationException, and the transaction is left to the caller
				' to commit or roll back.
				strCommand &= " ORDER BY " & ValidateOrderBy(strOrderBy)

				' Execute the select statement
				Using cmCommand As New SqlCommand(strCommand, scConnection, stTransaction)
					cmCommand.CommandTimeout = 60
					cmCommand.Parameters.AddRange(aspParams)

					' Fill the dataset
					Using daAdapter As New SqlDataAdapter(cmCommand)
						daAdapter.Fill(dsDataSet, "ProductSuppliers")
					End Using
				End Using

			Catch eError As Threading.ThreadAbortException
				tpTracer.Exception(eError)
				Throw
			Catch eError As Exception

				tpTracer.Exception(eError)

				Throw New ApplicationException("clsDbProductSuppliers.Fill: Error retrieving data from table ""ProductSuppliers"": " & eError.Message, eError)

			End Try
		End Using

	End Sub

End Class

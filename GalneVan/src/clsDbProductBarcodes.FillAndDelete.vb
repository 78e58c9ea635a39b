' Reads and deletes rows of the ProductBarcodes table through ADO.NET, and loads query results
' into the caller's DataSet under the table name ProductBarcodes. The Fill, FillSort, FillLike and
' FillLikeSort overloads differ only in how they build the WHERE and ORDER BY clauses: a fixed
' two-column key, no filter at all, or one condition per SqlParameter, where the parameter name
' without its @ is used as the column name. Overloads that take a SqlTransaction attach the
' command to it, and the others use the connection alone. The Delete overloads that take no
' connection open their own from g_strConnectionString. Every method reports failures to a
' TraceObject and rethrows them as ApplicationException, except ThreadAbortException, which is
' rethrown unchanged.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbProductBarcodes

	''' <summary>
	''' Filters by exact equality on each parameter and sorts by strOrderBy; with no parameters
	''' every row is returned. The connection may be closed, because SqlDataAdapter.Fill opens a
	''' closed connection for the read and closes it again afterwards.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, _
					   ByVal strOrderBy As String, _
					   ByVal scConnection As SqlConnection, _
					   ByVal ParamArray aspParams() As SqlParameter)

		' The TraceObject lives for the whole call and is disposed on every exit path, and the
		' catch blocks hand it each exception before rethrowing.
		Using objPerformance As New TraceObject
			Try
				Dim aWheres As New List(Of String)
				Dim strSQL As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes]"

				For Each spParam As SqlParameter In aspParams
					' This ApplicationException is raised inside the Try, so the general catch
					' below wraps it again, and callers receive it as the InnerException of a
					' second ApplicationException.
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' The column name is the parameter name with any leading or trailing @
					' removed: "@fldProductAltSupplier" yields "[fldProductAltSupplier] =
					' @fldProductAltSupplier". The name is not checked against the selected
					' columns, so an unknown column only fails when SQL Server runs the query.
					aWheres.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next

				If (aWheres.Count > 0) Then
					' Conditions are joined with AND, so @fldProductCode and
					' @fldProductAltSupplier give "WHERE [fldProductCode] = @fldProductCode AND
					' [fldProductAltSupplier] = @fldProductAltSupplier" and a row must match both.
					strSQL &= " WHERE " & Join(aWheres.ToArray(), " AND ")
				End If

				' strOrderBy goes into the SQL text exactly as written, not as a parameter. It
				' must be a valid ORDER BY list such as "[fldProductCode], [fldProductAltBarcodes]
				' DESC".
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scCommand As New SqlCommand(strSQL, scConnection)
					' The timeout is sixty seconds, the same for every command in this class. When
					' it runs out, the resulting exception is wrapped like any other error.
					scCommand.CommandTimeout = 60
					' The caller's own SqlParameter objects are added, not copies, so a parameter
					' still held by another command's collection makes AddRange throw. Each call
					' needs parameters that are not attached elsewhere.
					scCommand.Parameters.AddRange(aspParams)

					Using sdaAdapter As New SqlDataAdapter(scCommand)
						' Rows go into the DataSet table named ProductBarcodes, which the adapter
						' creates if it is absent. Rows from an earlier call are not cleared
						' first.
						sdaAdapter.Fill(dsDataSet, "ProductBarcodes")
					End Using
				End Using
			Catch tex As Threading.ThreadAbortException
				objPerformance.Exception(tex)
				' Throw without an argument keeps the original exception and its stack trace, so a
				' thread abort is never turned into an ApplicationException.
				Throw
			Catch ex As Exception
				objPerformance.Exception(ex)
				' The original exception is kept as the InnerException, and its message is
				' appended to the new one.
				Throw New ApplicationException("clsDbProductBarcodes.Fill: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
			End Try
		End Using

	End Sub

	''' <summary>
	''' Uses the same filtering as the parameter overload of FillSort, except that String-valued
	''' parameters are compared with LIKE. No ORDER BY is added, so rows arrive in whatever order
	''' SQL Server returns them.
	''' </summary>
	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, _
					   ByVal scConnection As SqlConnection, _
					   ByVal ParamArray aspParams() As SqlParameter)

		Using objPerformance As New TraceObject
			Try
				Dim aWheres As New List(Of String)
				Dim strSQL As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes]"

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' The choice depends on the runtime type of Value. "AB%" as a String gives
					' "[fldProductCode] LIKE @fldProductCode" and matches codes starting with AB,
					' while a Long 5 gives an equality test. A Nothing or DBNull value is not a
					' String and takes the = branch. No wildcards are added here, so they must be
					' in the value itself.
					If TypeOf spParam.Value Is String Then
						aWheres.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						aWheres.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next

				If (aWheres.Count > 0) Then
					strSQL &= " WHERE " & Join(aWheres.ToArray(), " AND ")
				End If

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)

					Using sdaAdapter As New SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "ProductBarcodes")
					End Using
				End Using
			Catch tex As Threading.ThreadAbortException
				objPerformance.Exception(tex)
				Throw
			Catch ex As Exception
				objPerformance.Exception(ex)
				Throw New ApplicationException("clsDbProductBarcodes.Fill: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
			End Try
		End Using

	End Sub

	''' <summary>
	''' Combines FillLike's LIKE-or-equals filter with the same ORDER BY handling as FillSort.
	''' </summary>
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, _
							ByVal strOrderBy As String, _
							ByVal scConnection As SqlConnection, _
							ByVal ParamArray aspParams() As SqlParameter)

		Using objPerformance As New TraceObject
			Try
				Dim aWheres As New List(Of String)
				Dim strSQL As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes]"

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					If TypeOf spParam.Value Is String Then
						aWheres.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						aWheres.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next

				If (aWheres.Count > 0) Then
					strSQL &= " WHERE " & Join(aWheres.ToArray(), " AND ")
				End If

				' An empty or Nothing strOrderBy becomes ORDER BY (SELECT NULL). SQL Server
				' accepts this as a valid clause, but it imposes no particular row order.
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)

					Using sdaAdapter As New SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "ProductBarcodes")
					End Using
				End Using
			Catch tex As Threading.ThreadAbortException
				objPerformance.Exception(tex)
				Throw
			Catch ex As Exception
				objPerformance.Exception(ex)
				Throw New ApplicationException("clsDbProductBarcodes.Fill: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
			End Try
		End Using

	End Sub

	''' <summary>
	''' Looks up rows that exactly match one key pair, product code and alternative barcode number.
	''' The SQL text is fixed, and only the two values are bound as parameters.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal strfldProductCode As String, ByVal lngfldProductAltBarcodes As Long)

		Using objPerformance As New TraceObject
			Try
				Dim strSQL As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes] WHERE [fldProductCode] = @fldProductCode AND [fldProductAltBarcodes] = @fldProductAltBarcodes"

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60

					' AddWithValue infers the SQL type from the .NET value, so the String binds as
					' nvarchar and the Long as bigint.
					scCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)
					scCommand.Parameters.AddWithValue("@fldProductAltBarcodes", lngfldProductAltBarcodes)

					Using sdaAdapter As New SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "ProductBarcodes")
					End Using
				End Using
			Catch tex As Threading.ThreadAbortException
				objPerformance.Exception(tex)
				Throw
			Catch ex As Exception
				objPerformance.Exception(ex)
				Throw New ApplicationException("clsDbProductBarcodes.Fill: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
			End Try
		End Using

	End Sub

	''' <summary>
	''' Runs the same key lookup as the two-value Fill, with strOrderBy appended as text, or (SELECT
	''' NULL) when it is empty.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal strfldProductCode As String, ByVal lngfldProductAltBarcodes As Long)

		Using objPerformance As New TraceObject
			Try
				Dim strSQL As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes] WHERE [fldProductCode] = @fldProductCode AND [fldProductAltBarcodes] = @fldProductAltBarcodes ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60

					scCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)
					scCommand.Parameters.AddWithValue("@fldProductAltBarcodes", lngfldProductAltBarcodes)

					Using sdaAdapter As New SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "ProductBarcodes")
					End Using
				End Using
			Catch tex As Threading.ThreadAbortException
				objPerformance.Exception(tex)
				Throw
			Catch ex As Exception
				objPerformance.Exception(ex)
				Throw New ApplicationException("clsDbProductBarcodes.Fill: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
			End Try
		End Using

	End Sub

	''' <summary>
	''' Reads the whole table with no filter and runs the command inside stTransaction.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)

		Using objPerformance As New TraceObject
			Try
				Dim strSQL As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes]"

				' The transaction must belong to scConnection. ADO.NET rejects a command whose
				' transaction and connection do not match, and a connection with a pending local
				' transaction rejects commands that leave it out.
				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60

					Using sdaAdapter As New SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "ProductBarcodes")
					End Using
				End Using
			Catch tex As Threading.ThreadAbortException
				objPerformance.Exception(tex)
				Throw
			Catch ex As Exception
				objPerformance.Exception(ex)
				Throw New ApplicationException("clsDbProductBarcodes.Fill: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
			End Try
		End Using

	End Sub

	''' <summary>
	''' Reads the whole table inside stTransaction, sorted by strOrderBy, or in no particular order
	''' when strOrderBy is empty.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)

		Using objPerformance As New TraceObject
			Try
				Dim strSQL As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60

					Using sdaAdapter As New SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "ProductBarcodes")
					End Using
				End Using
			Catch tex As Threading.ThreadAbortException
				objPerformance.Exception(tex)
				Throw
			Catch ex As Exception
				objPerformance.Exception(ex)
				Throw New ApplicationException("clsDbProductBarcodes.Fill: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
			End Try
		End Using

	End Sub

	''' <summary>
	''' Builds the equality filter from the parameters as the parameter overload of FillSort does,
	''' but adds no ORDER BY and runs inside stTransaction.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, _
					   ByVal scConnection As SqlConnection, _
					   ByVal stTransaction As SqlTransaction, _
					   ByVal ParamArray aspParams() As SqlParameter)

		Using objPerformance As New TraceObject
			Try
				Dim aWheres As New List(Of String)
				Dim strSQL As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes]"

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					aWheres.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next

				If (aWheres.Count > 0) Then
					strSQL &= " WHERE " & Join(aWheres.ToArray(), " AND ")
				End If

				' Because the command carries stTransaction, the read sees rows that transaction
				' has changed but not yet committed.
				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)

					Using sdaAdapter As New SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "ProductBarcodes")
					End Using
				End Using
			Catch tex As Threading.ThreadAbortException
				objPerformance.Exception(tex)
				Throw
			Catch ex As Exception
				objPerformance.Exception(ex)
				Throw New ApplicationException("clsDbProductBarcodes.Fill: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
			End Try
		End Using

	End Sub

	''' <summary>
	''' Transactional form of the parameter-filtered FillSort, with identical WHERE and ORDER BY
	''' building.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, _
					   ByVal strOrderBy As String, _
					   ByVal scConnection As SqlConnection, _
					   ByVal stTransaction As SqlTransaction, _
					   ByVal ParamArray aspParams() As SqlParameter)

		Using objPerformance As New TraceObject
			Try
				Dim aWheres As New List(Of String)
				Dim strSQL As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes]"

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					aWheres.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next

				If (aWheres.Count > 0) Then
					strSQL &= " WHERE " & Join(aWheres.ToArray(), " AND ")
				End If

				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)

					Using sdaAdapter As New SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "ProductBarcodes")
					End Using
				End Using
			Catch tex As Threading.ThreadAbortException
				objPerformance.Exception(tex)
				Throw
			Catch ex As Exception
				objPerformance.Exception(ex)
				Throw New ApplicationException("clsDbProductBarcodes.Fill: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
			End Try
		End Using

	End Sub

	''' <summary>
	''' Transactional form of FillLike: String values use LIKE, other values use =, and no sort is
	''' applied.
	''' </summary>
	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)

		Using objPerformance As New TraceObject
			Try
				Dim aWheres As New List(Of String)
				Dim strSQL As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes]"

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					If TypeOf spParam.Value Is String Then
						aWheres.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						aWheres.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next

				If (aWheres.Count > 0) Then
					strSQL &= " WHERE " & Join(aWheres.ToArray(), " AND ")
				End If

				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)

					Using sdaAdapter As New SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "ProductBarcodes")
					End Using
				End Using
			Catch tex As Threading.ThreadAbortException
				objPerformance.Exception(tex)
				Throw
			Catch ex As Exception
				objPerformance.Exception(ex)
				Throw New ApplicationException("clsDbProductBarcodes.Fill: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
			End Try
		End Using

	End Sub

	''' <summary>
	''' Transactional form of FillLikeSort, combining the LIKE-or-equals filter with strOrderBy or
	''' (SELECT NULL).
	''' </summary>
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)

		Using objPerformance As New TraceObject
			Try
				Dim aWheres As New List(Of String)
				Dim strSQL As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes]"

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					If TypeOf spParam.Value Is String Then
						aWheres.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						aWheres.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next

				If (aWheres.Count > 0) Then
					strSQL &= " WHERE " & Join(aWheres.ToArray(), " AND ")
				End If

				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)

					Using sdaAdapter As New SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "ProductBarcodes")
					End Using
				End Using
			Catch tex As Threading.ThreadAbortException
				objPerformance.Exception(tex)
				Throw
			Catch ex As Exception
				objPerformance.Exception(ex)
				Throw New ApplicationException("clsDbProductBarcodes.Fill: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
			End Try
		End Using

	End Sub

	''' <summary>
	''' Runs the exact key lookup inside stTransaction, binding the same two values as the
	''' non-transactional key Fill.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal strfldProductCode As String, ByVal lngfldProductAltBarcodes As Long)

		Using objPerformance As New TraceObject
			Try
				Dim strSQL As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes] WHERE [fldProductCode] = @fldProductCode AND [fldProductAltBarcodes] = @fldProductAltBarcodes"

				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60

					scCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)
					scCommand.Parameters.AddWithValue("@fldProductAltBarcodes", lngfldProductAltBarcodes)

					Using sdaAdapter As New SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "ProductBarcodes")
					End Using
				End Using
			Catch tex As Threading.ThreadAbortException
				objPerformance.Exception(tex)
				Throw
			Catch ex As Exception
				objPerformance.Exception(ex)
				Throw New ApplicationException("clsDbProductBarcodes.Fill: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
			End Try
		End Using

	End Sub

	''' <summary>
	''' Deletes the rows that match the key pair, using a connection of its own. The delete
	''' therefore takes no part in any transaction the caller holds and commits by itself.
	''' </summary>
	Friend Shared Sub Delete(ByVal strfldProductCode As String, ByVal lngfldProductAltBarcodes As Long)

		Using objPerformance As New TraceObject
			Try
				Dim strSQL As String = "DELETE FROM [ProductBarcodes] WHERE [fldProductCode] = @fldProductCode AND [fldProductAltBarcodes] = @fldProductAltBarcodes"

				' The connection is opened explicitly because ExecuteNonQuery, unlike
				' SqlDataAdapter.Fill, does not open a closed connection.
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60

						scCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)
						scCommand.Parameters.AddWithValue("@fldProductAltBarcodes", lngfldProductAltBarcodes)

						' The affected-row count is discarded, so a key that matches nothing
						' returns without error.
						scCommand.ExecuteNonQuery()
					End Using

					scConnection.Close()
				End Using
			Catch tex As Threading.ThreadAbortException
				objPerformance.Exception(tex)
				Throw
			Catch ex As Exception
				objPerformance.Exception(ex)
				Throw New ApplicationException("clsDbProductBarcodes.Delete: Error deleting data from table ""ProductBarcodes"": " & ex.Message, ex)
			End Try
		End Using

	End Sub

	''' <summary>
	''' Deletes rows where every parameter column equals its value, on its own connection. With no
	''' parameters no WHERE clause is added, and the statement removes every row in the table.
	''' </summary>
	Friend Shared Sub Delete(ByVal ParamArray aspParams() As SqlParameter)

		Using objPerformance As New TraceObject
			Try
				Dim aWheres As New List(Of String)
				Dim strSQL As String = "DELETE FROM [ProductBarcodes]"

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					For Each spParam As SqlParameter In aspParams
						' This check runs after the connection is open. A bad name leaves through
						' the Using block, which disposes the connection, and the error is then
						' wrapped by the catch below.
						If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
						aWheres.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					Next

					If (aWheres.Count > 0) Then
						strSQL &= " WHERE " & Join(aWheres.ToArray(), " AND ")
					End If

					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)

						' Because all conditions are equality tests, a String value here matches
						' literally, and a % in it is not treated as a wildcard.
						scCommand.ExecuteNonQuery()
					End Using

					scConnection.Close()
				End Using
			Catch tex As Threading.ThreadAbortException
				objPerformance.Exception(tex)
				Throw
			Catch ex As Exception
				objPerformance.Exception(ex)
				Throw New ApplicationException("clsDbProductBarcodes.Delete: Error deleting data from table ""ProductBarcodes"": " & ex.Message, ex)
			End Try
		End Using

	End Sub

	''' <summary>
	''' Deletes by key on the caller's connection, which must already be open. No transaction is
	''' attached, so the command fails on a connection that has a pending local transaction.
	''' </summary>
	Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal strfldProductCode As String, ByVal lngfldProductAltBarcodes As Long)

		Using objPerformance As New TraceObject
			Try
				Dim strSQL As String = "DELETE FROM [ProductBarcodes] WHERE [fldProductCode] = @fldProductCode AND [fldProductAltBarcodes] = @fldProductAltBarcodes"

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60

					scCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)
					scCommand.Parameters.AddWithValue("@fldProductAltBarcodes", lngfldProductAltBarcodes)

					' As in the other key delete, a key that matches no row raises no error.
					scCommand.ExecuteNonQuery()
				End Using
			Catch tex As Threading.ThreadAbortException
				objPerformance.Exception(tex)
				Throw
			Catch ex As Exception
				objPerformance.Exception(ex)
				Throw New ApplicationException("clsDbProductBarcodes.Delete: Error deleting data from table ""ProductBarcodes"": " & ex.Message, ex)
			End Try
		End Using

	End Sub

End Class

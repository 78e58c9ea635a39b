' Reads and updates rows of the ProductBarcodes table through SqlClient, using the pair
' fldProductCode and fldProductAltBarcodes as the key in every keyed WHERE clause. The read
' methods build a SELECT over the same four columns. They can add a WHERE built from caller
' SqlParameters, where each column name comes from the parameter name and the Like variants use
' LIKE for string values, and an ORDER BY that ValidateOrderBy screens first. They then fill a new
' clsDtProductBarcodes on a connection they open themselves from g_strConnectionString, and the
' GetDataRow family keeps only the first row or returns Nothing. The Update overloads instead run
' on a connection and transaction the caller owns. All methods but ValidateOrderBy run inside a
' TraceObject, rethrow thread aborts unchanged and wrap other errors in ApplicationException with
' the original as inner exception.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbProductBarcodes

	''' <summary>
	''' Returns the text unchanged when it matches g_strOrderByListPattern, so callers can append it
	''' directly after ORDER BY. A mismatch throws ApplicationException, and because the Sort
	''' methods call this inside their Try, the caller receives that exception wrapped a second
	''' time.
	''' </summary>
	Private Shared Function ValidateOrderBy(ByVal strOrderBy As String) As String
		' Only word characters, whitespace, commas, dots and square brackets pass. So
		' "[fldProductCode] DESC, fldProductAltSupplier" is accepted, while text with quotes,
		' semicolons, dashes or parentheses throws before any SQL runs. Nothing or an empty string
		' gives (SELECT NULL), a sort in no set order.
		If String.IsNullOrEmpty(strOrderBy) Then Return "(SELECT NULL)"
		If (strOrderBy IsNot Nothing AndAlso System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) = False) Then
			Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
		End If

		Return strOrderBy
	End Function

	''' <summary>
	''' Writes the two non-key columns of drRow to the row whose key pair matches drRow's
	''' fldProductCode and fldProductAltBarcodes, and leaves the key columns unchanged. It runs on
	''' the caller's open connection and transaction, so commit, rollback and closing stay with the
	''' caller.
	''' </summary>
	Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, _
					ByVal stTransaction As SqlClient.SqlTransaction, _
					ByVal drRow As clsDbProductBarcodes.clsDrProductBarcodes)
		' The trace object spans the whole call, including the catch blocks, which report to it
		' before rethrowing.
		Using objPerformance As New TraceObject()
			Try
				' The WHERE reads the key from drRow's current values, so if a key was edited in
				' memory, the statement targets the row with the new key, not the old one.
				Dim strSQL As String = "UPDATE [ProductBarcodes] SET " &
				"[fldProductAltSupplier] = @fldProductAltSupplier, " &
				"[fldProductAltSupplierCode] = @fldProductAltSupplierCode " &
				"WHERE [fldProductCode] = @fldProductCode AND [fldProductAltBarcodes] = @fldProductAltBarcodes"

				' Passing stTransaction enlists the command in the caller's transaction; SqlClient
				' refuses to execute a command on a connection with a pending local transaction
				' unless the command carries that transaction.
				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

					scCommand.CommandTimeout = 60

					' Explicit SqlDbType values fix the server types: product code and supplier
					' are sent as varchar, the barcode as bigint and the supplier code as
					' nvarchar. Values are read from drRow through the field-name constants, and a
					' DBNull in the row is sent as SQL NULL.
					scCommand.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCode)
					scCommand.Parameters.Add("@fldProductAltBarcodes", SqlDbType.BigInt).Value = drRow(FieldNamefldProductAltBarcodes)
					scCommand.Parameters.Add("@fldProductAltSupplier", SqlDbType.VarChar).Value = drRow(FieldNamefldProductAltSupplier)
					scCommand.Parameters.Add("@fldProductAltSupplierCode", SqlDbType.NVarChar).Value = drRow(FieldNamefldProductAltSupplierCode)

					' The affected-row count is not read, so a key that matches no row changes
					' nothing and raises no error.
					scCommand.ExecuteNonQuery()

				End Using

			Catch excError As System.Threading.ThreadAbortException
				' Thread aborts are reported and rethrown with a bare Throw, so they keep their
				' type and stack. This catch must come before the general one, or the abort would
				' be wrapped like any other error.
				objPerformance.Exception(excError)
				Throw

			Catch excError As Exception
				objPerformance.Exception(excError)
				' Other errors become an ApplicationException naming the method and table, with
				' the original kept as InnerException for callers that need the SqlException
				' details.
				Throw New ApplicationException("clsDbProductBarcodes.Update: Error updating record in table ""ProductBarcodes"": " & excError.Message, excError)
			End Try

		End Using
	End Sub

	Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, _
					ByVal stTransaction As SqlClient.SqlTransaction, _
					ByVal strfldProductCode As String, _
					ByVal lngfldProductAltBarcodes As Long, _
					ByVal ParamArray aspParams() As SqlParameter)
		Using objPerformance As New TraceObject()
			Dim strSQL As String
			Dim strSet As New System.Collections.Generic.List(Of String)

			Try
				For Each spParam As SqlParameter In aspParams
					' The name check runs before any SQL is built, so a bad name throws
					' ApplicationException, which the catch below wraps once more.
					If (spParam.ParameterName.StartsWith("@") = False) Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If

					' Two parameters @a and @b give "[a] = @a, [b] = @b" after the join below.
					strSet.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
				Next

				' With no aspParams the SET list is empty, so the server rejects the statement and
				' the failure reaches the caller as the wrapped ApplicationException.
				strSQL = "UPDATE [ProductBarcodes] SET " & String.Join(", ", strSet.ToArray()) & " WHERE " &
				"[fldProductCode] = @fldProductCode AND [fldProductAltBarcodes] = @fldProductAltBarcodes"

				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

					scCommand.CommandTimeout = 60

					scCommand.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strfldProductCode
					scCommand.Parameters.Add("@fldProductAltBarcodes", SqlDbType.BigInt).Value = lngfldProductAltBarcodes
					' The caller's parameters are added after the two key parameters, so putting
					' @fldProductCode or @fldProductAltBarcodes in aspParams declares that name
					' twice, which the server rejects. A SqlParameter can belong to only one
					' collection, so each call needs fresh parameter objects.
					scCommand.Parameters.AddRange(aspParams)

					scCommand.ExecuteNonQuery()

				End Using

			Catch excError As System.Threading.ThreadAbortException
				objPerformance.Exception(excError)
				Throw

			Catch excError As Exception
				objPerformance.Exception(excError)
				Throw New ApplicationException("clsDbProductBarcodes.Update: Error updating record in table ""ProductBarcodes"": " & excError.Message, excError)
			End Try

		End Using
	End Sub

	''' <summary>
	''' Returns the first row of an unfiltered SELECT, or Nothing when the table is empty. With no
	''' ORDER BY, the server decides which row comes first.
	''' </summary>
	Friend Shared Function GetDataRow() As clsDbProductBarcodes.clsDrProductBarcodes

		Using objPerformance As New TraceObject()
			Dim rowData As clsDbProductBarcodes.clsDrProductBarcodes = Nothing

			Try
				Dim strSQL As String = "SELECT " &
				"[fldProductCode], " &
				"[fldProductAltBarcodes], " &
				"[fldProductAltSupplier], " &
				"[fldProductAltSupplierCode] " &
				"FROM [ProductBarcodes]"

				' Unlike Update, the read methods open and close their own connection and use no
				' transaction, so they run outside any transaction the caller holds.
				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60

						Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)

							' The typed table gives Fill its column schema. The whole result is
							' filled even though only Rows(0) is kept and returned as the typed
							' row.
							Using dtData As New clsDbProductBarcodes.clsDtProductBarcodes
								sdAdapter.Fill(dtData)
								If (dtData.Rows.Count > 0) Then
									rowData = dtData.Rows(0)
								End If
							End Using
						End Using
					End Using

					scConnection.Close()
				End Using

			Catch excError As System.Threading.ThreadAbortException
				objPerformance.Exception(excError)
				Throw

			Catch excError As Exception
				objPerformance.Exception(excError)
				Throw New ApplicationException("clsDbProductBarcodes.GetDataRow: Error retrieving data from table ""ProductBarcodes"": " & excError.Message, excError)
			End Try

			Return rowData
		End Using
	End Function

	Friend Shared Function GetDataRow( _
				ByVal ParamArray aspParams() As SqlParameter) As clsDbProductBarcodes.clsDrProductBarcodes
		Using objPerformance As New TraceObject()
			Dim rowData As clsDbProductBarcodes.clsDrProductBarcodes = Nothing

			Try
				Dim strSQL As String
				Dim spParam As SqlParameter
				Dim strWhere As New System.Collections.Generic.List(Of String)

				strSQL = "SELECT " &
				"[fldProductCode], " &
				"[fldProductAltBarcodes], " &
				"[fldProductAltSupplier], " &
				"[fldProductAltSupplierCode] " &
				"FROM [ProductBarcodes]"

				For Each spParam In aspParams
					If (spParam.ParameterName.StartsWith("@") = False) Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If

					' Trim("@"c) removes @ from both ends of the name to form the column, while
					' the full name stays as the placeholder, so every parameter name must match a
					' real column.
					strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next

				If (strWhere.Count > 0) Then
					' Join is the Visual Basic string function; with an empty array no WHERE is
					' added and the first row of the whole table is returned.
					strSQL += " WHERE " & Join(strWhere.ToArray, " AND ")
				End If

				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						' The same SqlParameter objects are bound to the command, which is why
						' their names must match the placeholders built above.
						scCommand.Parameters.AddRange(aspParams)

						Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
							Using dtData As New clsDbProductBarcodes.clsDtProductBarcodes
								sdAdapter.Fill(dtData)
								If (dtData.Rows.Count > 0) Then
									rowData = dtData.Rows(0)
								End If
							End Using
						End Using
					End Using

					scConnection.Close()
				End Using

			Catch excError As System.Threading.ThreadAbortException
				objPerformance.Exception(excError)
				Throw

			Catch excError As Exception
				objPerformance.Exception(excError)
				Throw New ApplicationException("clsDbProductBarcodes.GetDataRow: Error retrieving data from table ""ProductBarcodes"": " & excError.Message, excError)
			End Try

			Return rowData
		End Using
	End Function

	Friend Shared Function GetDataRowLike( _
				ByVal ParamArray aspParams() As SqlParameter) As clsDbProductBarcodes.clsDrProductBarcodes
		Using objPerformance As New TraceObject()
			Dim rowData As clsDbProductBarcodes.clsDrProductBarcodes = Nothing

			Try
				Dim strSQL As String
				Dim spParam As SqlParameter
				Dim strWhere As New System.Collections.Generic.List(Of String)

				strSQL = "SELECT " &
				"[fldProductCode], " &
				"[fldProductAltBarcodes], " &
				"[fldProductAltSupplier], " &
				"[fldProductAltSupplierCode] " &
				"FROM [ProductBarcodes]"

				For Each spParam In aspParams
					If (spParam.ParameterName.StartsWith("@") = False) Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If

					' The test is on the runtime type of Value, not on SqlDbType, so digits passed
					' as a String still use LIKE.
					If (TypeOf (spParam.Value) Is String) Then
						strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next

				If (strWhere.Count > 0) Then
					strSQL += " WHERE " & Join(strWhere.ToArray, " AND ")
				End If

				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)

						Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
							Using dtData As New clsDbProductBarcodes.clsDtProductBarcodes
								sdAdapter.Fill(dtData)
								If (dtData.Rows.Count > 0) Then
									rowData = dtData.Rows(0)
								End If
							End Using
						End Using
					End Using

					scConnection.Close()
				End Using

			Catch excError As System.Threading.ThreadAbortException
				objPerformance.Exception(excError)
				Throw

			Catch excError As Exception
				objPerformance.Exception(excError)
				Throw New ApplicationException("clsDbProductBarcodes.GetDataRow: Error retrieving data from table ""ProductBarcodes"": " & excError.Message, excError)
			End Try

			Return rowData
		End Using
	End Function

	''' <summary>
	''' Looks up a single row by its key pair and returns Nothing when no row matches.
	''' </summary>
	Friend Shared Function GetDataRow( _
			ByVal strfldProductCode As String, _
			ByVal lngfldProductAltBarcodes As Long) As clsDbProductBarcodes.clsDrProductBarcodes
		Using objPerformance As New TraceObject()
			Dim rowData As clsDbProductBarcodes.clsDrProductBarcodes = Nothing

			Try

				Dim strSQL As String = "SELECT " &
				"[fldProductCode], " &
				"[fldProductAltBarcodes], " &
				"[fldProductAltSupplier], " &
				"[fldProductAltSupplierCode] " &
				"FROM [ProductBarcodes] " &
				"WHERE [fldProductCode] = @fldProductCode AND " &
				"[fldProductAltBarcodes] = @fldProductAltBarcodes"

				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						' AddWithValue infers the types from the .NET values, sending the String
						' as nvarchar and the Long as bigint. A code of Nothing leaves the
						' parameter without a value, which the server reports as a missing
						' parameter.
						scCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)
						scCommand.Parameters.AddWithValue("@fldProductAltBarcodes", lngfldProductAltBarcodes)

						Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
							Using dtData As New clsDbProductBarcodes.clsDtProductBarcodes
								sdAdapter.Fill(dtData)
								If (dtData.Rows.Count > 0) Then
									rowData = dtData.Rows(0)
								End If
							End Using
						End Using
					End Using

					scConnection.Close()
				End Using

			Catch excError As System.Threading.ThreadAbortException
				objPerformance.Exception(excError)
				Throw

			Catch excError As Exception
				objPerformance.Exception(excError)
				Throw New ApplicationException("clsDbProductBarcodes.GetDataRow: Error retrieving data from table ""ProductBarcodes"": " & excError.Message, excError)
			End Try

			Return rowData
		End Using
	End Function

	''' <summary>
	''' Returns every row of the table in no set order; an empty table gives an empty
	''' clsDtProductBarcodes rather than Nothing.
	''' </summary>
	Friend Shared Function GetDataTable() As clsDbProductBarcodes.clsDtProductBarcodes
		Using objPerformance As New TraceObject()
			Try
				Dim strSQL As String = "SELECT " &
				"[fldProductCode], " &
				"[fldProductAltBarcodes], " &
				"[fldProductAltSupplier], " &
				"[fldProductAltSupplierCode] " &
				"FROM [ProductBarcodes]"

				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60

						Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
							' Assigning to the function name sets the return value. If Fill fails,
							' the catch rethrows, so no partly filled table is returned.
							GetDataTable = New clsDbProductBarcodes.clsDtProductBarcodes
							sdAdapter.Fill(GetDataTable)
						End Using
					End Using

					scConnection.Close()
				End Using
			Catch excError As System.Threading.ThreadAbortException
				objPerformance.Exception(excError)
				Throw

			Catch excError As Exception
				objPerformance.Exception(excError)
				Throw New ApplicationException("clsDbProductBarcodes.GetDataTable: Error retrieving data from table ""ProductBarcodes"": " & excError.Message, excError)
			End Try
		End Using
	End Function

	''' <summary>
	''' Returns all rows sorted by strOrderBy. The sort text is inserted as SQL, not bound as a
	''' parameter, which is why it goes through ValidateOrderBy first.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDbProductBarcodes.clsDtProductBarcodes
		Using objPerformance As New TraceObject()
			Try
				' ValidateOrderBy runs while the string is built, before the connection opens, so
				' a rejected clause never reaches the server.
				Dim strSQL As String = "SELECT " &
				"[fldProductCode], " &
				"[fldProductAltBarcodes], " &
				"[fldProductAltSupplier], " &
				"[fldProductAltSupplierCode] " &
				"FROM [ProductBarcodes] " &
				"ORDER BY " & ValidateOrderBy(strOrderBy)

				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60

						Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
							GetDataTableSort = New clsDbProductBarcodes.clsDtProductBarcodes
							sdAdapter.Fill(GetDataTableSort)
						End Using
					End Using

					scConnection.Close()
				End Using
			Catch excError As System.Threading.ThreadAbortException
				objPerformance.Exception(excError)
				Throw

			Catch excError As Exception
				objPerformance.Exception(excError)
				Throw New ApplicationException("clsDbProductBarcodes.GetDataTable: Error retrieving data from table ""ProductBarcodes"": " & excError.Message, excError)
			End Try
		End Using
	End Function

	''' <summary>
	''' Returns all rows that match every parameter by equality, or the whole table when no
	''' parameters are given.
	''' </summary>
	Friend Shared Function GetDataTable( _
				ByVal ParamArray aspParams() As SqlParameter) As clsDbProductBarcodes.clsDtProductBarcodes
		Using objPerformance As New TraceObject()
			Try
				Dim strSQL As String
				Dim spParam As SqlParameter
				Dim strWhere As New System.Collections.Generic.List(Of String)

				strSQL = "SELECT " &
				"[fldProductCode], " &
				"[fldProductAltBarcodes], " &
				"[fldProductAltSupplier], " &
				"[fldProductAltSupplierCode] " &
				"FROM [ProductBarcodes]"

				For Each spParam In aspParams
					If (spParam.ParameterName.StartsWith("@") = False) Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If

					strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next

				If (strWhere.Count > 0) Then
					strSQL += " WHERE " & Join(strWhere.ToArray, " AND ")
				End If

				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)
						Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
							GetDataTable = New clsDbProductBarcodes.clsDtProductBarcodes
							sdAdapter.Fill(GetDataTable)
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch excError As System.Threading.ThreadAbortException
				objPerformance.Exception(excError)
				Throw

			Catch excError As Exception
				objPerformance.Exception(excError)
				Throw New ApplicationException("clsDbProductBarcodes.GetDataTable: Error retrieving data from table ""ProductBarcodes"": " & excError.Message, excError)
			End Try
		End Using
	End Function

	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDbProductBarcodes.clsDtProductBarcodes
		Using objPerformance As New TraceObject()
			Try
				Dim strSQL As String
				Dim spParam As SqlParameter
				Dim strWhere As New System.Collections.Generic.List(Of String)

				strSQL = "SELECT " &
				"[fldProductCode], " &
				"[fldProductAltBarcodes], " &
				"[fldProductAltSupplier], " &
				"[fldProductAltSupplierCode] " &
				"FROM [ProductBarcodes]"

				For Each spParam In aspParams
					If (spParam.ParameterName.StartsWith("@") = False) Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If

					strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next

				If (strWhere.Count > 0) Then
					strSQL += " WHERE " & Join(strWhere.ToArray, " AND ")
				End If

				' ORDER BY must follow WHERE in the statement, so it is appended only after the
				' filter is complete; an empty filter still gets a valid ORDER BY.
				strSQL += " ORDER BY " & ValidateOrderBy(strOrderBy)

				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)
						Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
							GetDataTableSort = New clsDbProductBarcodes.clsDtProductBarcodes
							sdAdapter.Fill(GetDataTableSort)
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch excError As System.Threading.ThreadAbortException
				objPerformance.Exception(excError)
				Throw

			Catch excError As Exception
				objPerformance.Exception(excError)
				Throw New ApplicationException("clsDbProductBarcodes.GetDataTable: Error retrieving data from table ""ProductBarcodes"": " & excError.Message, excError)
			End Try
		End Using
	End Function

	''' <summary>
	''' Returns all rows that match the parameters, using LIKE for String values and = otherwise, in
	''' no set order.
	''' </summary>
	Friend Shared Function GetDataTableLike( _
				ByVal ParamArray aspParams() As SqlParameter) As clsDbProductBarcodes.clsDtProductBarcodes
		Using objPerformance As New TraceObject()
			Try
				Dim strSQL As String
				Dim spParam As SqlParameter
				Dim strWhere As New System.Collections.Generic.List(Of String)

				strSQL = "SELECT " &
				"[fldProductCode], " &
				"[fldProductAltBarcodes], " &
				"[fldProductAltSupplier], " &
				"[fldProductAltSupplierCode] " &
				"FROM [ProductBarcodes]"

				For Each spParam In aspParams
					If (spParam.ParameterName.StartsWith("@") = False) Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If

					If (TypeOf (spParam.Value) Is String) Then
						strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next

				If (strWhere.Count > 0) Then
					strSQL += " WHERE " & Join(strWhere.ToArray, " AND ")
				End If

				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)
						Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
							GetDataTableLike = New clsDbProductBarcodes.clsDtProductBarcodes
							sdAdapter.Fill(GetDataTableLike)
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch excError As System.Threading.ThreadAbortException
				objPerformance.Exception(excError)
				Throw

			Catch excError As Exception
				objPerformance.Exception(excError)
				Throw New ApplicationException("clsDbProductBarcodes.GetDataTable: Error retrieving data from table ""ProductBarcodes"": " & excError.Message, excError)
			End Try
		End Using
	End Function

	Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDbProductBarcodes.clsDtProductBarcodes
		Using objPerformance As New TraceObject()
			Try
				Dim strSQL As String
				Dim spParam As SqlParameter
				Dim strWhere As New System.Collections.Generic.List(Of String)

				strSQL = "SELECT " &
				"[fldProductCode], " &
				"[fldProductAltBarcodes], " &
				"[fldProductAltSupplier], " &
				"[fldProductAltSupplierCode] " &
				"FROM [ProductBarcodes]"

				For Each spParam In aspParams
					If (spParam.ParameterName.StartsWith("@") = False) Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If

					If (TypeOf (spParam.Value) Is String) Then
						strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next

				If (strWhere.Count > 0) Then
					strSQL += " WHERE " & Join(strWhere.ToArray, " AND ")
				End If

				strSQL += " ORDER BY " & ValidateOrderBy(strOrderBy)

				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)
						Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
							GetDataTableLikeSort = New clsDbProductBarcodes.clsDtProductBarcodes
							sdAdapter.Fill(GetDataTableLikeSort)
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch excError As System.Threading.ThreadAbortException
				objPerformance.Exception(excError)
				Throw

			Catch excError As Exception
				objPerformance.Exception(excError)
				Throw New ApplicationException("clsDbProductBarcodes.GetDataTable: Error retrieving data from table ""ProductBarcodes"": " & excError.Message, excError)
			End Try
		End Using
	End Function

	''' <summary>
	''' Returns the rows with the given key pair as a table, which is empty when none match. Unlike
	''' the GetDataRow overload with the same arguments, every matching row is kept, not only the
	''' first.
	''' </summary>
	Friend Shared Function GetDataTable( _
			ByVal strfldProductCode As String, _
			ByVal lngfldProductAltBarcodes As Long) As clsDbProductBarcodes.clsDtProductBarcodes

		Using objPerformance As New TraceObject()

			Try

				Dim strSQL As String = "SELECT " &
				"[fldProductCode], " &
				"[fldProductAltBarcodes], " &
				"[fldProductAltSupplier], " &
				"[fldProductAltSupplierCode] " &
				"FROM [ProductBarcodes] " &
				"WHERE [fldProductCode] = @fldProductCode AND " &
				"[fldProductAltBarcodes] = @fldProductAltBarcodes"

				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						' Typing follows the keyed GetDataRow: the code is sent as nvarchar and
						' the barcode as bigint.
						scCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)
						scCommand.Parameters.AddWithValue("@fldProductAltBarcodes", lngfldProductAltBarcodes)

						Using sdAdapter As New SqlClient.SqlDataAdapter(scCommand)
							GetDataTable = New clsDbProductBarcodes.clsDtProductBarcodes
							sdAdapter.Fill(GetDataTable)
						End Using
					End Using

					scConnection.Close()
				End Using

			Catch excError As System.Threading.ThreadAbortException
				objPerformance.Exception(excError)
				Throw

			Catch excError As Exception
				objPerformance.Exception(excError)
				Throw New ApplicationException("clsDbProductBarcodes.GetDataTable: Error retrieving data from table ""ProductBarcodes"": " & excError.Message, excError)
			End Try

		End Using
	End Function

End Class

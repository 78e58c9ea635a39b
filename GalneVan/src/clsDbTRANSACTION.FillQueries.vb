Imports System.Data.SqlClient
Imports System.Threading

Partial Public NotInheritable Class clsDbTRANSACTION

#Region "Fill"

	' **********************************************************************************************
	'
	'	The following procedures are used for data retrieval
	'
	' **********************************************************************************************

	' ======================================================================================
	'
	' void FillLike (System.Data.DataSet dsDataSet, params System.Data.SqlClient.SqlParameter[] aspParams)
	' Summary:	Loads a DataSet with records given the provided Sql Parameter(s). If no parameters are
	'			passed in it returns all records. If found, strings get a "LIKE" search performed
	'			against the field, otherwise everything gets a "=" search.
	'
	' ======================================================================================
	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
		' The trace object wraps the whole Try, so both catch blocks can still log through it
		' before it is disposed.
		Using clsTrace As New TraceObject()

			Try
				Dim strCommandText As String
				' Column names come from the parameter names with the '@' trimmed, and the
				' conditions are joined with AND. For example, @fldProductCode = "AB%" and
				' @fldBatchID = 7 give WHERE [fldProductCode] LIKE @fldProductCode AND
				' [fldBatchID] = @fldBatchID. Wildcards come only from the caller's string, so a
				' value without '%' or '_' acts much like an exact match. A DBNull value takes the
				' "=" branch, and "= NULL" matches no row under SQL Server's default ANSI_NULLS
				' setting.
				Dim strbdrCommandText As New List(Of String)

				' Select all of the fields in the table
				strCommandText = _
					"SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] FROM [TRANSACTION]"

				' Check for parameters
				For Each spParam As SqlParameter In aspParams
					' Error if no leading @
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

					' See if the value for the param is a String
					If TypeOf spParam.Value Is String Then
						' Yes, use LIKE search
						strbdrCommandText.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						' Nope, use = search
						strbdrCommandText.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next

				' Check to see if we have a Where clause to add
				If strbdrCommandText.Count > 0 Then strCommandText &= " WHERE " & Join(strbdrCommandText.ToArray, " AND ")

				' Retrieve rows into the DataSet dsDataSet
				Using scConnection As New SqlConnection(g_strConnectionString)
					' This overload opens and owns its connection. The overloads that take a
					' connection leave opening and closing to the caller.
					scConnection.Open()
					Using scCommand As New SqlCommand(strCommandText, scConnection)
						' The timeout is five seconds rather than the 30-second SqlCommand
						' default. A slower query fails with a timeout, which is rethrown below as
						' an ApplicationException.
						scCommand.CommandTimeout = 5
						' The same SqlParameter objects named in the WHERE clause are attached
						' here. A SqlParameter can belong to only one command's collection, so
						' callers should pass new parameter objects on each call rather than reuse
						' them.
						scCommand.Parameters.AddRange(aspParams)
						Using sdaDataAdapter As New SqlDataAdapter(scCommand)
							' Rows go into a table named "TRANSACTION", which is created if the
							' DataSet lacks it. If it already exists, rows are appended. Filling
							' the same DataSet twice therefore duplicates rows, unless the table
							' has a primary key, in which case matching rows are refreshed.
							sdaDataAdapter.Fill(dsDataSet, "TRANSACTION")
						End Using
					End Using
					' The Using block also closes the connection when an exception is thrown. This
					' explicit Close only runs on the success path.
					scConnection.Close()
				End Using
			Catch obE As ThreadAbortException
				' This catch must stay ahead of the general one. That way a thread abort is logged
				' and rethrown as is, not wrapped in an ApplicationException.
				clsTrace.Exception(obE)
				Throw
			Catch ex As Exception
				clsTrace.Exception(ex)
				' This also catches the ApplicationException thrown for a parameter name without a
				' leading '@', so callers receive it nested once. The message says "Fill"
				' whichever overload failed, and the original exception is kept as InnerException.
				Throw New ApplicationException("clsDbTRANSACTION.Fill: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Same filtering as FillLike, with strOrderBy appended as given after the WHERE clause. It
	''' must be a non-empty ORDER BY list such as "[fldTransactionDateTime] DESC". An empty string
	''' leaves a bare ORDER BY, and the query fails.
	''' </summary>
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
		Using clsTrace As New TraceObject()

			Try
				Dim strCommandText As String
				Dim strbdrCommandText As New List(Of String)

				' Select all of the fields in the table
				strCommandText = _
					"SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] FROM [TRANSACTION]"

				' Check for parameters
				For Each spParam As SqlParameter In aspParams
					' Error if no leading @
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

					' See if the value for the param is a String
					If TypeOf spParam.Value Is String Then
						' Yes, use LIKE search
						strbdrCommandText.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						' Nope, use = search
						strbdrCommandText.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next

				' Check to see if we have a Where clause to add
				If strbdrCommandText.Count > 0 Then strCommandText &= " WHERE " & Join(strbdrCommandText.ToArray, " AND ")

				' Add the Order By clause
				strCommandText &= " ORDER BY " & strOrderBy

				' Retrieve rows into the DataSet dsDataSet
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strCommandText, scConnection)
						scCommand.CommandTimeout = 5
						scCommand.Parameters.AddRange(aspParams)
						Using sdaDataAdapter As New SqlDataAdapter(scCommand)
							sdaDataAdapter.Fill(dsDataSet, "TRANSACTION")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch obE As ThreadAbortException
				clsTrace.Exception(obE)
				Throw
			Catch ex As Exception
				clsTrace.Exception(ex)
				Throw New ApplicationException("clsDbTRANSACTION.Fill: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	' ======================================================================================
	'
	' void Fill (System.Data.DataSet dsDataSet, [params in DB field values])
	' Summary:	Loads a DataSet with records matching a WHERE condition based on specific field values
	'
	' ======================================================================================
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal lngfldTransactionID As Int64)
		Using clsTrace As New TraceObject()

			Try
				Dim strCommandText As String

				' Select all of the fields in the table for the unique key
				strCommandText = _
					"SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] FROM [TRANSACTION] " & _
					"WHERE [fldTransactionID] = @fldTransactionID"

				' Retrieve rows into the DataSet dsDataSet
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strCommandText, scConnection)
						scCommand.CommandTimeout = 5
						' AddWithValue with an Int64 sends a bigint parameter. An ID with no
						' matching row adds no rows and raises no error.
						scCommand.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)

						Using sdaDataAdapter As New SqlDataAdapter(scCommand)
							sdaDataAdapter.Fill(dsDataSet, "TRANSACTION")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch obE As ThreadAbortException
				clsTrace.Exception(obE)
				Throw
			Catch ex As Exception
				clsTrace.Exception(ex)
				Throw New ApplicationException("clsDbTRANSACTION.Fill: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Same single-ID lookup as Fill, with strOrderBy appended after the WHERE clause. The same
	''' non-empty ORDER BY rule applies.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal lngfldTransactionID As Int64)
		Using clsTrace As New TraceObject()

			Try
				Dim strCommandText As String

				' Select all of the fields in the table for the unique key
				strCommandText = _
					"SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] FROM [TRANSACTION] " & _
					"WHERE [fldTransactionID] = @fldTransactionID " & _
					"ORDER BY " & strOrderBy

				' Retrieve rows into the DataSet dsDataSet
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strCommandText, scConnection)
						scCommand.CommandTimeout = 5
						scCommand.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)

						Using sdaDataAdapter As New SqlDataAdapter(scCommand)
							sdaDataAdapter.Fill(dsDataSet, "TRANSACTION")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch obE As ThreadAbortException
				clsTrace.Exception(obE)
				Throw
			Catch ex As Exception
				clsTrace.Exception(ex)
				Throw New ApplicationException("clsDbTRANSACTION.Fill: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	' ======================================================================================
	'
	' void Fill (System.Data.DataSet dsDataSet, System.Data.SqlClient.SqlConnection scConnection)
	' Summary:	Loads a DataSet with all records using the given Sql connection
	'
	' ======================================================================================
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)
		Using clsTrace As New TraceObject()

			Try
				Dim strCommandText As String

				' Select all of the fields in the table
				strCommandText = _
					"SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] FROM [TRANSACTION]"

				' Retrieve rows into the DataSet dsDataSet
				Using scCommand As New SqlCommand(strCommandText, scConnection)
					scCommand.CommandTimeout = 5
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						' There is no Open or Close here because the caller owns scConnection. If
						' the connection is passed closed, SqlDataAdapter.Fill opens it and closes
						' it again afterwards; if it is passed open, it is left open.
						sdaDataAdapter.Fill(dsDataSet, "TRANSACTION")
					End Using
				End Using
			Catch obE As ThreadAbortException
				clsTrace.Exception(obE)
				Throw
			Catch ex As Exception
				clsTrace.Exception(ex)
				Throw New ApplicationException("clsDbTRANSACTION.Fill: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Returns every row, ordered by strOrderBy, on the caller's connection. An empty strOrderBy
	''' leaves a bare ORDER BY and the query fails.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)
		Using clsTrace As New TraceObject()

			Try
				Dim strCommandText As String

				' Select all of the fields in the table
				strCommandText = _
					"SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] FROM [TRANSACTION] " & _
					"ORDER BY " & strOrderBy

				' Retrieve rows into the DataSet dsDataSet
				Using scCommand As New SqlCommand(strCommandText, scConnection)
					scCommand.CommandTimeout = 5
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "TRANSACTION")
					End Using
				End Using
			Catch obE As ThreadAbortException
				clsTrace.Exception(obE)
				Throw
			Catch ex As Exception
				clsTrace.Exception(ex)
				Throw New ApplicationException("clsDbTRANSACTION.Fill: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	' ======================================================================================
	'
	' void Fill (System.Data.DataSet dsDataSet, System.Data.SqlClient.SqlConnection scConnection, params System.Data.SqlClient.SqlParameter[] aspParams)
	' Summary:	Loads a DataSet with records given the provided Sql Parameter(s), using the given Sql connection
	'			If no parameters are
	'			passed in it returns all records.
	'
	' ======================================================================================
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
		Using clsTrace As New TraceObject()

			Try
				Dim strCommandText As String
				Dim strbdrCommandText As New List(Of String)

				' Select all of the fields in the table
				strCommandText = _
					"SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] FROM [TRANSACTION]"

				' Check for parameters
				For Each spParam As SqlParameter In aspParams
					' Error if no leading @
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

					' Unlike the FillLike overloads, every parameter here is compared with "=",
					' strings included. A string value containing '%' is therefore matched
					' literally, not as a wildcard.
					strbdrCommandText.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next

				' Check to see if we have a Where clause to add
				If strbdrCommandText.Count > 0 Then strCommandText &= " WHERE " & Join(strbdrCommandText.ToArray, " AND ")

				' Retrieve rows into the DataSet dsDataSet
				Using scCommand As New SqlCommand(strCommandText, scConnection)
					scCommand.CommandTimeout = 5
					' These parameter objects join this command's collection, so they cannot also
					' be in another command's collection at the same time.
					scCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "TRANSACTION")
					End Using
				End Using
			Catch obE As ThreadAbortException
				clsTrace.Exception(obE)
				Throw
			Catch ex As Exception
				clsTrace.Exception(ex)
				Throw New ApplicationException("clsDbTRANSACTION.Fill: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Same "=" filtering as the Fill above on the caller's connection, followed by ORDER BY
	''' strOrderBy. The connection is neither opened nor closed by this method.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
		Using clsTrace As New TraceObject()

			Try
				Dim strCommandText As String
				Dim strbdrCommandText As New List(Of String)

				' Select all of the fields in the table
				strCommandText = _
					"SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] FROM [TRANSACTION]"

				' Check for parameters
				For Each spParam As SqlParameter In aspParams
					' Error if no leading @
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

					strbdrCommandText.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next

				' Check to see if we have a Where clause to add
				If strbdrCommandText.Count > 0 Then strCommandText &= " WHERE " & Join(strbdrCommandText.ToArray, " AND ")

				' Add the Order By clause
				strCommandText &= " ORDER BY " & strOrderBy

				' Retrieve rows into the DataSet dsDataSet
				Using scCommand As New SqlCommand(strCommandText, scConnection)
					scCommand.CommandTimeout = 5
					scCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "TRANSACTION")
					End Using
				End Using
			Catch obE As ThreadAbortException
				clsTrace.Exception(obE)
				Throw
			Catch ex As Exception
				clsTrace.Exception(ex)
				Throw New ApplicationException("clsDbTRANSACTION.Fill: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Same LIKE-for-strings and "=" for other values rules as the first FillLike. The query runs
	''' on the caller's connection, whose open or closed state is left as found.
	''' </summary>
	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
		Using clsTrace As New TraceObject()

			Try
				Dim strCommandText As String
				Dim strbdrCommandText As New List(Of String)

				' Select all of the fields in the table
				strCommandText = _
					"SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] FROM [TRANSACTION]"

				' Check for parameters
				For Each spParam As SqlParameter In aspParams
					' Error if no leading @
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

					' See if the value for the param is a String
					If TypeOf spParam.Value Is String Then
						' Yes, use LIKE search
						strbdrCommandText.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						' Nope, use = search
						strbdrCommandText.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next

				' Check to see if we have a Where clause to add
				If strbdrCommandText.Count > 0 Then strCommandText &= " WHERE " & Join(strbdrCommandText.ToArray, " AND ")

				' Retrieve rows into the DataSet dsDataSet
				Using scCommand As New SqlCommand(strCommandText, scConnection)
					scCommand.CommandTimeout = 5
					scCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "TRANSACTION")
					End Using
				End Using
			Catch obE As ThreadAbortException
				clsTrace.Exception(obE)
				Throw
			Catch ex As Exception
				clsTrace.Exception(ex)
				Throw New ApplicationException("clsDbTRANSACTION.Fill: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Combines the FillLike filtering with an ORDER BY on the caller's connection. strOrderBy must
	''' be non-empty, or the query fails.
	''' </summary>
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
		Using clsTrace As New TraceObject()

			Try
				Dim strCommandText As String
				Dim strbdrCommandText As New List(Of String)

				' Select all of the fields in the table
				strCommandText = _
					"SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] FROM [TRANSACTION]"

				' Check for parameters
				For Each spParam As SqlParameter In aspParams
					' Error if no leading @
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

					' See if the value for the param is a String
					If TypeOf spParam.Value Is String Then
						' Yes, use LIKE search
						strbdrCommandText.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						' Nope, use = search
						strbdrCommandText.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next

				' Check to see if we have a Where clause to add
				If strbdrCommandText.Count > 0 Then strCommandText &= " WHERE " & Join(strbdrCommandText.ToArray, " AND ")

				' Add the Order By clause
				strCommandText &= " ORDER BY " & strOrderBy

				' Retrieve rows into the DataSet dsDataSet
				Using scCommand As New SqlCommand(strCommandText, scConnection)
					scCommand.CommandTimeout = 5
					scCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "TRANSACTION")
					End Using
				End Using
			Catch obE As ThreadAbortException
				clsTrace.Exception(obE)
				Throw
			Catch ex As Exception
				clsTrace.Exception(ex)
				Throw New ApplicationException("clsDbTRANSACTION.Fill: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	' ======================================================================================
	'
	' void Fill (System.Data.DataSet dsDataSet, System.Data.SqlClient.SqlConnection scConnection, [params in DB field values])
	' Summary:	Loads a DataSet with records matching a WHERE condition based on specific field values,
	'			using the given Sql connection
	'
	' ======================================================================================
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal lngfldTransactionID As Int64)
		Using clsTrace As New TraceObject()

			Try
				Dim strCommandText As String

				' Select all of the fields in the table for the unique key
				strCommandText = _
					"SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] FROM [TRANSACTION] " & _
					"WHERE [fldTransactionID] = @fldTransactionID"

				' Retrieve rows into the DataSet dsDataSet
				Using scCommand As New SqlCommand(strCommandText, scConnection)
					scCommand.CommandTimeout = 5
					' The ID is passed as a bigint parameter. A missing ID simply adds no rows to
					' the table.
					scCommand.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)

					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "TRANSACTION")
					End Using
				End Using
			Catch obE As ThreadAbortException
				clsTrace.Exception(obE)
				Throw
			Catch ex As Exception
				clsTrace.Exception(ex)
				Throw New ApplicationException("clsDbTRANSACTION.Fill: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Single-ID lookup on the caller's connection with strOrderBy appended after the WHERE clause.
	''' The same non-empty ORDER BY rule applies.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal lngfldTransactionID As Int64)
		Using clsTrace As New TraceObject()

			Try
				Dim strCommandText As String

				' Select all of the fields in the table for the unique key
				strCommandText = _
					"SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] FROM [TRANSACTION] " & _
					"WHERE [fldTransactionID] = @fldTransactionID " & _
					"ORDER BY " & strOrderBy

				' Retrieve rows into the DataSet dsDataSet
				Using scCommand As New SqlCommand(strCommandText, scConnection)
					scCommand.CommandTimeout = 5
					scCommand.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)

					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "TRANSACTION")
					End Using
				End Using
			Catch obE As ThreadAbortException
				clsTrace.Exception(obE)
				Throw
			Catch ex As Exception
				clsTrace.Exception(ex)
				Throw New ApplicationException("clsDbTRANSACTION.Fill: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
			End Try
		End Using
	End Sub


#End Region


End Class

' Reads rows of the Transaction table through SqlClient, each method building a SELECT over the
' same column list and filling a typed container: a clsDsTransaction data set, a clsDtTransaction
' table, or the first row as a clsDrTransaction. Filters come either from a single transaction ID
' passed as a Long, or from SqlParameter arrays whose names, minus the '@', double as column names
' and are joined with AND. The data-set methods open and dispose their own connection built from
' g_strConnectionString. The row and table methods run on a connection the caller supplies and
' leave its lifetime to the caller. Every method passes any failure to the TraceObject it created
' and rethrows it, wrapping all but thread aborts in an ApplicationException.
Imports System.Data.SqlClient


Partial Public NotInheritable Class clsDbTransaction

#Region "Class Methods"

	Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams As SqlParameter()) As clsDsTransaction
		' The TraceObject is created outside the Try so both Catch blocks can hand it the
		' exception before rethrowing, and it is disposed after the rethrow leaves the Try.
		Using perfmon As New TraceObject()

			Try

				Dim strSQL As String
				Dim prmCurrentParameter As SqlParameter
				Dim lstWhere As New List(Of String)

				strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction]"

				' For Each over an empty ParamArray runs zero times; a Nothing element fails on
				' ParameterName and is wrapped by the general handler like any other error.
				For Each prmCurrentParameter In aspParams
					' The name check runs inside the Try and before any connection is opened, so a
					' missing '@' reaches the caller wrapped in the ApplicationException raised by
					' the general handler.
					If Not prmCurrentParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + prmCurrentParameter.ParameterName)
					End If
					' String values are compared with LIKE, so the caller controls matching
					' through wildcards in the value, for example "AB%" matches every value
					' starting with AB; any other type, including DBNull, takes the = branch, and
					' under SQL Server's default ANSI_NULLS setting a comparison with NULL matches
					' no rows.
					If TypeOf prmCurrentParameter.Value Is String Then
						' Trim strips '@' from both ends of the name, so "@fldProductCode" yields
						' the column [fldProductCode] while the untrimmed name stays as the
						' placeholder; the name must therefore match a column of Transaction or
						' the query fails when it runs.
						lstWhere.Add("[" & prmCurrentParameter.ParameterName.Trim("@"c) & "] LIKE " & prmCurrentParameter.ParameterName)
					Else
						lstWhere.Add("[" & prmCurrentParameter.ParameterName.Trim("@"c) & "] = " & prmCurrentParameter.ParameterName)
					End If
				Next
				' With no parameters the list stays empty and no WHERE is added, so every row of
				' the table is returned.
				If lstWhere.Count > 0 Then
					' Conditions are only ever combined with AND: two parameters give "[a] = @a
					' AND [b] LIKE @b", and there is no OR form.
					strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
				End If

				' strOrderBy is appended as written and must be a valid ORDER BY list, such as
				' "[fldTransactionDateTime] DESC".
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Each call opens its own connection from g_strConnectionString, and the Using
				' blocks release it even when Fill throws.
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						' Sixty seconds, twice the SqlCommand default of 30, is the timeout used
						' by every command in this file.
						scCommand.CommandTimeout = 60
						' The caller's SqlParameter objects are attached to this command as they
						' are, and ADO.NET lets a parameter belong to only one command's
						' collection, so callers need new parameter objects for each call.
						scCommand.Parameters.AddRange(aspParams)

						Using sdAdapter As New SqlDataAdapter(scCommand)
							' Assigning to the function name sets the return value, which VB
							' returns at End Function after the adapter, command and connection
							' have been disposed.
							GetDataSetLikeSort = New clsDsTransaction()
							' Rows go into the data set's table named "Transaction"; when nothing
							' matches, the new data set is still returned, with no rows in that
							' table, rather than Nothing.
							sdAdapter.Fill(GetDataSetLikeSort, "Transaction")
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch ex As Threading.ThreadAbortException
				' ThreadAbortException is caught ahead of the general handler so it is rethrown
				' unchanged instead of being wrapped; placed after the Exception clause it could
				' never be reached.
				perfmon.Exception(ex)
				Throw
			Catch ex As Exception
				perfmon.Exception(ex)
				' Wrapping keeps the original as InnerException and prefixes its message, so
				' callers see a single exception type for connection, query and parameter-name
				' failures alike.
				Throw New ApplicationException("clsDbTransaction.GetDataSet: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
			End Try

		End Using
	End Function

	''' <summary>
	''' Filters on fldTransactionID alone and returns the data set even when no row has that ID.
	''' </summary>
	Friend Shared Function GetDataSet(ByVal lngfldTransactionID As Long) As clsDsTransaction
		Using perfmon As New TraceObject() '-V3008

			Try

				Dim strSQL As String

				strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction] WHERE [fldTransactionID] = @fldTransactionID"

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						' AddWithValue infers the SQL type from the Long, so the ID is sent as a
						' BigInt parameter.
						scCommand.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)

						Using sdAdapter As New SqlDataAdapter(scCommand)
							GetDataSet = New clsDsTransaction()
							sdAdapter.Fill(GetDataSet, "Transaction")
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch ex As Threading.ThreadAbortException
				perfmon.Exception(ex)
				Throw
			Catch ex As Exception
				perfmon.Exception(ex)
				Throw New ApplicationException("clsDbTransaction.GetDataSet: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
			End Try

		End Using
	End Function

	''' <summary>
	''' Applies the same ID filter as GetDataSet and adds an ORDER BY; an empty or Nothing
	''' strOrderBy falls back to ORDER BY (SELECT NULL), which keeps the statement valid but imposes
	''' no order.
	''' </summary>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal lngfldTransactionID As Long) As clsDsTransaction
		Using perfmon As New TraceObject() '-V3008

			Try

				Dim strSQL As String

				' The ORDER BY text is concatenated as written because a query parameter can only
				' supply a value, not column names or a DESC keyword.
				strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction] WHERE [fldTransactionID] = @fldTransactionID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)

						Using sdAdapter As New SqlDataAdapter(scCommand)
							GetDataSetSort = New clsDsTransaction()
							sdAdapter.Fill(GetDataSetSort, "Transaction")
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch ex As Threading.ThreadAbortException
				perfmon.Exception(ex)
				Throw
			Catch ex As Exception
				perfmon.Exception(ex)
				Throw New ApplicationException("clsDbTransaction.GetDataSet: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
			End Try

		End Using
	End Function

	''' <summary>
	''' Runs the same ID query as GetDataSet into a new clsDsTransaction; only the method name in
	''' the error message differs.
	''' </summary>
	Friend Shared Function GetRecord(ByVal lngfldTransactionID As Long) As clsDsTransaction
		Using perfmon As New TraceObject() '-V3008

			Try

				Dim strSQL As String

				strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction] WHERE [fldTransactionID] = @fldTransactionID"

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)

						Using sdAdapter As New SqlDataAdapter(scCommand)
							GetRecord = New clsDsTransaction()
							sdAdapter.Fill(GetRecord, "Transaction")
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch ex As Threading.ThreadAbortException
				perfmon.Exception(ex)
				Throw
			Catch ex As Exception
				perfmon.Exception(ex)
				Throw New ApplicationException("clsDbTransaction.GetRecord: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
			End Try

		End Using
	End Function

	''' <summary>
	''' Exact-match form of the parameter filter: every parameter becomes an = test whatever its
	''' value type, so a string value such as "AB%" matches only that literal text.
	''' </summary>
	Friend Shared Function GetRecord(ByVal ParamArray aspParams As SqlParameter()) As clsDsTransaction
		Using perfmon As New TraceObject()

			Try

				Dim strSQL As String
				Dim prmCurrentParameter As SqlParameter
				Dim lstWhere As New List(Of String)

				strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction]"

				For Each prmCurrentParameter In aspParams
					If Not prmCurrentParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + prmCurrentParameter.ParameterName)
					End If
					lstWhere.Add("[" & prmCurrentParameter.ParameterName.Trim("@"c) & "] = " & prmCurrentParameter.ParameterName)
				Next
				If lstWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
				End If

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)

						Using sdAdapter As New SqlDataAdapter(scCommand)
							GetRecord = New clsDsTransaction()
							sdAdapter.Fill(GetRecord, "Transaction")
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch ex As Threading.ThreadAbortException
				perfmon.Exception(ex)
				Throw
			Catch ex As Exception
				perfmon.Exception(ex)
				Throw New ApplicationException("clsDbTransaction.GetRecord: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
			End Try

		End Using
	End Function

	''' <summary>
	''' Builds the WHERE clause in the same LIKE-or-= way as GetDataSetLikeSort but adds no ORDER
	''' BY, so rows arrive in whatever order SQL Server returns them.
	''' </summary>
	Friend Shared Function GetRecordLike(ByVal ParamArray aspParams As SqlParameter()) As clsDsTransaction
		Using perfmon As New TraceObject()

			Try

				Dim strSQL As String
				Dim prmCurrentParameter As SqlParameter
				Dim lstWhere As New List(Of String)

				strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction]"

				For Each prmCurrentParameter In aspParams
					If Not prmCurrentParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + prmCurrentParameter.ParameterName)
					End If
					If TypeOf prmCurrentParameter.Value Is String Then
						lstWhere.Add("[" & prmCurrentParameter.ParameterName.Trim("@"c) & "] LIKE " & prmCurrentParameter.ParameterName)
					Else
						lstWhere.Add("[" & prmCurrentParameter.ParameterName.Trim("@"c) & "] = " & prmCurrentParameter.ParameterName)
					End If
				Next
				If lstWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
				End If

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)

						Using sdAdapter As New SqlDataAdapter(scCommand)
							GetRecordLike = New clsDsTransaction()
							sdAdapter.Fill(GetRecordLike, "Transaction")
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch ex As Threading.ThreadAbortException
				perfmon.Exception(ex)
				Throw
			Catch ex As Exception
				perfmon.Exception(ex)
				Throw New ApplicationException("clsDbTransaction.GetRecord: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
			End Try

		End Using
	End Function

	''' <summary>
	''' Runs the unfiltered query on the caller's connection and returns only the first row, or
	''' Nothing when the table is empty; with no WHERE or ORDER BY, SQL Server decides which row
	''' comes first.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDrTransaction
		Using perfmon As New TraceObject()
			' Declared outside the Try because the return assignment follows End Try, and that
			' assignment is reached only when no exception was raised.
			Dim drTransaction As clsDrTransaction = Nothing

			Try

				Dim strSQL As String

				strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction]"

				' The command uses scConnection as given and this method neither opens nor closes
				' it; SqlDataAdapter.Fill opens a closed connection only for the fill and closes
				' it again, while an already open one is left open.
				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					Using sdAdapter As New SqlDataAdapter(scCommand)
						Using dtTransaction As New clsDtTransaction()
							sdAdapter.Fill(dtTransaction)
							If dtTransaction.Rows.Count > 0 Then
								drTransaction = dtTransaction.Rows(0)
							End If
						End Using
					End Using
				End Using

			Catch ex As Threading.ThreadAbortException
				perfmon.Exception(ex)
				Throw
			Catch ex As Exception
				perfmon.Exception(ex)
				Throw New ApplicationException("clsDbTransaction.GetDataRow: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
			End Try

			GetDataRow = drTransaction
		End Using
	End Function

	''' <summary>
	''' Exact-match filter run on the caller's connection; when several rows match, only the first
	''' one read is returned and the rest are dropped.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As clsDrTransaction
		Using perfmon As New TraceObject()
			Dim drTransaction As clsDrTransaction = Nothing

			Try

				Dim strSQL As String
				Dim prmCurrentParameter As SqlParameter
				Dim lstWhere As New List(Of String)

				strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction]"

				For Each prmCurrentParameter In aspParams
					If Not prmCurrentParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + prmCurrentParameter.ParameterName)
					End If
					lstWhere.Add("[" & prmCurrentParameter.ParameterName.Trim("@"c) & "] = " & prmCurrentParameter.ParameterName)
				Next
				If lstWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
				End If

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)

					Using sdAdapter As New SqlDataAdapter(scCommand)
						Using dtTransaction As New clsDtTransaction()
							sdAdapter.Fill(dtTransaction)
							If dtTransaction.Rows.Count > 0 Then
								drTransaction = dtTransaction.Rows(0)
							End If
						End Using
					End Using
				End Using

			Catch ex As Threading.ThreadAbortException
				perfmon.Exception(ex)
				Throw
			Catch ex As Exception
				perfmon.Exception(ex)
				Throw New ApplicationException("clsDbTransaction.GetDataRow: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
			End Try

			GetDataRow = drTransaction
		End Using
	End Function

	''' <summary>
	''' Combines the LIKE-or-= WHERE building of GetRecordLike with the first-row return of
	''' GetDataRow, so a pattern such as "AB%" may match many rows but only one comes back, and its
	''' error message carries the GetDataRow name.
	''' </summary>
	Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As clsDrTransaction
		Using perfmon As New TraceObject()
			Dim drTransaction As clsDrTransaction = Nothing

			Try

				Dim strSQL As String
				Dim prmCurrentParameter As SqlParameter
				Dim lstWhere As New List(Of String)

				strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction]"

				For Each prmCurrentParameter In aspParams
					If Not prmCurrentParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + prmCurrentParameter.ParameterName)
					End If
					If TypeOf prmCurrentParameter.Value Is String Then
						lstWhere.Add("[" & prmCurrentParameter.ParameterName.Trim("@"c) & "] LIKE " & prmCurrentParameter.ParameterName)
					Else
						lstWhere.Add("[" & prmCurrentParameter.ParameterName.Trim("@"c) & "] = " & prmCurrentParameter.ParameterName)
					End If
				Next
				If lstWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
				End If

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)

					Using sdAdapter As New SqlDataAdapter(scCommand)
						Using dtTransaction As New clsDtTransaction()
							sdAdapter.Fill(dtTransaction)
							If dtTransaction.Rows.Count > 0 Then
								drTransaction = dtTransaction.Rows(0)
							End If
						End Using
					End Using
				End Using

			Catch ex As Threading.ThreadAbortException
				perfmon.Exception(ex)
				Throw
			Catch ex As Exception
				perfmon.Exception(ex)
				Throw New ApplicationException("clsDbTransaction.GetDataRow: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
			End Try

			GetDataRowLike = drTransaction
		End Using
	End Function

	''' <summary>
	''' Looks up one transaction by ID on the caller's connection, returning Nothing when no row has
	''' that ID.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal lngfldTransactionID As Long) As clsDrTransaction
		Using perfmon As New TraceObject()
			Dim drTransaction As clsDrTransaction = Nothing

			Try

				Dim strSQL As String

				strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction] WHERE [fldTransactionID] = @fldTransactionID"

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)

					Using sdAdapter As New SqlDataAdapter(scCommand)
						Using dtTransaction As New clsDtTransaction()
							sdAdapter.Fill(dtTransaction)
							If dtTransaction.Rows.Count > 0 Then
								drTransaction = dtTransaction.Rows(0)
							End If
						End Using
					End Using
				End Using

			Catch ex As Threading.ThreadAbortException
				perfmon.Exception(ex)
				Throw
			Catch ex As Exception
				perfmon.Exception(ex)
				Throw New ApplicationException("clsDbTransaction.GetDataRow: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
			End Try

			GetDataRow = drTransaction
		End Using
	End Function

	''' <summary>
	''' Loads every row of Transaction into a new clsDtTransaction on the caller's connection,
	''' returning an empty table rather than Nothing when there are no rows.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDtTransaction
		Using perfmon As New TraceObject()
			Try

				Dim strSQL As String

				strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction]"

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					Using sdAdapter As New SqlDataAdapter(scCommand)
						GetDataTable = New clsDtTransaction()
						' Fill without a table name loads straight into the typed table; if it
						' throws, the handlers rethrow, so the caller never receives a partly
						' filled table.
						sdAdapter.Fill(GetDataTable)
					End Using
				End Using

			Catch ex As Threading.ThreadAbortException
				perfmon.Exception(ex)
				Throw
			Catch ex As Exception
				perfmon.Exception(ex)
				Throw New ApplicationException("clsDbTransaction.GetDataTable: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
			End Try

		End Using
	End Function

#End Region

End Class

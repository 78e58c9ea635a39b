' Reads and writes rows of the SQL Server table [Transaction]. The two Update overloads run on a
' connection and transaction that the caller supplies and keeps control of. Every read method
' opens its own connection from g_strConnectionString, fills a clsDtTransaction through a
' SqlDataAdapter, and closes the connection again. The ParamArray overloads build their SET or
' WHERE lists from the parameter names with the leading '@' removed, so each parameter must be
' named after a real column. Every method runs inside a modPerformance.TraceObject and reports any
' exception to it before rethrowing.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbTransaction

#Region "Constants"

#End Region

#Region "CRUD Operations"

	''' <summary>
	''' Update record in database table "Transaction".
	''' </summary>
	Friend Shared Sub Update(scConnection As SqlConnection, stTransaction As SqlTransaction, ByVal drRow As clsDrTransaction)

		' The TraceObject is disposed when the method ends, whether it returns or throws, so its
		' lifetime covers the whole call. The catch blocks below pass exceptions to it before they
		' leave.
		Using objSC As New modPerformance.TraceObject

			Try

				' Every updatable column is written from the row, so the update replaces the whole
				' record and not just the columns that changed. A column that holds DBNull in the
				' row is sent as NULL.
				Dim strSQL As String = "UPDATE [Transaction] SET " &
					"[fldProductCode] = @fldProductCode, " &
					"[fldGradeCode] = @fldGradeCode, " &
					"[fldTransactionFresh] = @fldTransactionFresh, " &
					"[fldPackageCode] = @fldPackageCode, " &
					"[fldTransactionDateTime] = @fldTransactionDateTime, " &
					"[fldTransactionExpiryOffset] = @fldTransactionExpiryOffset, " &
					"[fldTransactionExpiryDate] = @fldTransactionExpiryDate, " &
					"[fldTransactionPieces] = @fldTransactionPieces, " &
					"[fldTransactionNetWeight] = @fldTransactionNetWeight, " &
					"[fldTransactionExport] = @fldTransactionExport, " &
					"[fldOperatorCode] = @fldOperatorCode, " &
					"[fldTransactionCarton] = @fldTransactionCarton, " &
					"[fldProductEAN] = @fldProductEAN, " &
					"[fldTransactionStateID] = @fldTransactionStateID, " &
					"[fldTransactionSold] = @fldTransactionSold, " &
					"[fldTransactionPC] = @fldTransactionPC, " &
					"[fldBatchID] = @fldBatchID, " &
					"[fldTrasnactionMark] = @fldTrasnactionMark, " &
					"[fldTrasnactionNote] = @fldTrasnactionNote, " &
					"[fldTransactionSupplier] = @fldTransactionSupplier, " &
					"[fldTransactionPrice] = @fldTransactionPrice, " &
					"[fldTransactionCustomer] = @fldTransactionCustomer, " &
					"[fldTransactionTareWeight] = @fldTransactionTareWeight, " &
					"[fldExternalSerial] = @fldExternalSerial, " &
					"[fldIsProcessed] = @fldIsProcessed, " &
					"[fldTransactionActualWeight] = @fldTransactionActualWeight " &
					"WHERE [fldTransactionID] = @fldTransactionID"

				' The command joins the caller's connection and transaction. This method never
				' opens, closes, commits or rolls back, so the caller must pass an open connection
				' and decide the outcome of the transaction.
				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

					' The timeout is in seconds: 60 here, where SqlCommand would otherwise wait
					' 30.
					scCommand.CommandTimeout = 60

					' SqlClient binds parameters by name, so these Add calls need not follow the
					' column order in the SQL text. Each type given here is the type sent to the
					' server for that column.
					scCommand.Parameters.Add("@fldTransactionID", SqlDbType.BigInt).Value = drRow(FieldNamefldTransactionID)
					scCommand.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCode)
					scCommand.Parameters.Add("@fldGradeCode", SqlDbType.VarChar).Value = drRow(FieldNamefldGradeCode)
					scCommand.Parameters.Add("@fldTransactionFresh", SqlDbType.Bit).Value = drRow(FieldNamefldTransactionFresh)
					scCommand.Parameters.Add("@fldPackageCode", SqlDbType.VarChar).Value = drRow(FieldNamefldPackageCode)
					scCommand.Parameters.Add("@fldTransactionDateTime", SqlDbType.DateTime).Value = drRow(FieldNamefldTransactionDateTime)
					scCommand.Parameters.Add("@fldTransactionExpiryOffset", SqlDbType.Int).Value = drRow(FieldNamefldTransactionExpiryOffset)
					scCommand.Parameters.Add("@fldTransactionExpiryDate", SqlDbType.DateTime).Value = drRow(FieldNamefldTransactionExpiryDate)
					scCommand.Parameters.Add("@fldTransactionPieces", SqlDbType.Int).Value = drRow(FieldNamefldTransactionPieces)
					scCommand.Parameters.Add("@fldTransactionNetWeight", SqlDbType.Money).Value = drRow(FieldNamefldTransactionNetWeight)
					scCommand.Parameters.Add("@fldTransactionExport", SqlDbType.Bit).Value = drRow(FieldNamefldTransactionExport)
					scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
					scCommand.Parameters.Add("@fldTransactionCarton", SqlDbType.Bit).Value = drRow(FieldNamefldTransactionCarton)
					scCommand.Parameters.Add("@fldProductEAN", SqlDbType.BigInt).Value = drRow(FieldNamefldProductEAN)
					scCommand.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = drRow(FieldNamefldTransactionStateID)
					scCommand.Parameters.Add("@fldTransactionSold", SqlDbType.Bit).Value = drRow(FieldNamefldTransactionSold)
					scCommand.Parameters.Add("@fldTransactionPC", SqlDbType.VarChar).Value = drRow(FieldNamefldTransactionPC)
					scCommand.Parameters.Add("@fldBatchID", SqlDbType.BigInt).Value = drRow(FieldNamefldBatchID)
					scCommand.Parameters.Add("@fldTrasnactionMark", SqlDbType.Bit).Value = drRow(FieldNamefldTrasnactionMark)
					scCommand.Parameters.Add("@fldTrasnactionNote", SqlDbType.VarChar).Value = drRow(FieldNamefldTrasnactionNote)
					scCommand.Parameters.Add("@fldTransactionSupplier", SqlDbType.VarChar).Value = drRow(FieldNamefldTransactionSupplier)
					scCommand.Parameters.Add("@fldTransactionPrice", SqlDbType.Money).Value = drRow(FieldNamefldTransactionPrice)
					scCommand.Parameters.Add("@fldTransactionCustomer", SqlDbType.VarChar).Value = drRow(FieldNamefldTransactionCustomer)
					scCommand.Parameters.Add("@fldTransactionTareWeight", SqlDbType.Money).Value = drRow(FieldNamefldTransactionTareWeight)
					scCommand.Parameters.Add("@fldExternalSerial", SqlDbType.NVarChar).Value = drRow(FieldNamefldExternalSerial)
					scCommand.Parameters.Add("@fldIsProcessed", SqlDbType.Bit).Value = drRow(FieldNamefldIsProcessed)
					scCommand.Parameters.Add("@fldTransactionActualWeight", SqlDbType.Decimal).Value = drRow(FieldNamefldTransactionActualWeight)

					' The count of affected rows is discarded, so an ID that matches no row
					' finishes without any error and changes nothing.
					scCommand.ExecuteNonQuery()

				End Using

			Catch ex As Threading.ThreadAbortException
				' A thread abort is logged and then rethrown unchanged, so it is never wrapped in
				' an ApplicationException like other errors.
				objSC.Exception(ex)
				Throw
			Catch ex As Exception
				objSC.Exception(ex)
				' Any other failure, from the SQL text, a type conversion or the server, reaches
				' the caller as an ApplicationException that keeps the original as its
				' InnerException.
				Throw New ApplicationException("clsDbTransaction.Update: Error updating record in table ""Transaction"": " & ex.Message, ex)
			End Try

		End Using

	End Sub

	''' <summary>
	''' Update record in database table "Transaction".
	''' </summary>
	''' <remarks>
	''' Can be called directly from Reports, Forms and Classes.
	''' </remarks>
	Friend Shared Sub Update(scConnection As SqlConnection, stTransaction As SqlTransaction, lngfldTransactionID As Long, ParamArray aspParams() As SqlParameter)

		' Updates only the columns named by the passed parameters. This lets a caller change one
		' or two fields without loading the row first.
		Using objSC As New modPerformance.TraceObject

			Dim lstSql As New List(Of String)

			Try

				' Each parameter name is taken as a column name. For example, @fldIsProcessed =
				' True and @fldBatchID = 7 produce "UPDATE [Transaction] SET [fldIsProcessed] =
				' @fldIsProcessed, [fldBatchID] = @fldBatchID WHERE [fldTransactionID] =
				' @fldTransactionID".
				For Each spParam As SqlParameter In aspParams
					' Without the '@', the text after "=" would be read as a column name and not
					' as a parameter. The method therefore rejects the call before anything is
					' sent to the server.
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' TrimStart removes only the leading '@' characters, which leaves the rest of
					' the name to be used as the bracketed column name.
					lstSql.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
				Next 'spParam

				' With no parameters the SET list is empty and the statement cannot be parsed. The
				' server error then comes back wrapped in the ApplicationException below.
				Dim strSQL As String = "UPDATE [Transaction] SET " & String.Join(", ", lstSql.ToArray) & " WHERE [fldTransactionID] = @fldTransactionID"

				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

					scCommand.CommandTimeout = 60

					' The row key comes from its own argument and is always typed BigInt. The
					' WHERE clause can only match by fldTransactionID.
					scCommand.Parameters.Add("@fldTransactionID", SqlDbType.BigInt).Value = lngfldTransactionID
					' The passed SqlParameter objects are added to this command's collection. A
					' SqlParameter already held by another collection raises an exception when
					' added, so callers should create fresh parameters for each call.
					scCommand.Parameters.AddRange(aspParams)

					scCommand.ExecuteNonQuery()

				End Using

			Catch ex As Threading.ThreadAbortException
				objSC.Exception(ex)
				Throw
			Catch ex As Exception
				objSC.Exception(ex)
				Throw New ApplicationException("clsDbTransaction.Update: Error updating record in table ""Transaction"": " & ex.Message, ex)
			End Try

		End Using

	End Sub

	''' <summary>
	''' Retrieve the first data row from database table "Transaction".
	''' </summary>
	Friend Shared Function GetDataRow() As clsDrTransaction

		' The single-row lookups share one result: Nothing when no row matches, and otherwise the
		' first row that was filled.
		Using objSC As New modPerformance.TraceObject

			Dim drTransaction As clsDrTransaction = Nothing

			Try

				' There is no WHERE and no ORDER BY, so the row returned is whichever one the
				' server sends first. Which row that is has no fixed order.
				Dim strSQL As String = "SELECT " &
					"[fldTransactionID], " &
					"[fldProductCode], " &
					"[fldGradeCode], " &
					"[fldTransactionFresh], " &
					"[fldPackageCode], " &
					"[fldTransactionDateTime], " &
					"[fldTransactionExpiryOffset], " &
					"[fldTransactionExpiryDate], " &
					"[fldTransactionPieces], " &
					"[fldTransactionNetWeight], " &
					"[fldTransactionExport], " &
					"[fldOperatorCode], " &
					"[fldTransactionCarton], " &
					"[fldProductEAN], " &
					"[fldTransactionStateID], " &
					"[fldTransactionSold], " &
					"[fldTransactionPC], " &
					"[fldBatchID], " &
					"[fldTrasnactionMark], " &
					"[fldTrasnactionNote], " &
					"[fldTransactionSupplier], " &
					"[fldTransactionPrice], " &
					"[fldTransactionCustomer], " &
					"[fldTransactionTareWeight], " &
					"[fldExternalSerial], " &
					"[fldIsProcessed], " &
					"[fldTransactionActualWeight] " &
					"FROM [Transaction]"

				' Read methods do not take part in any caller transaction. They use a separate
				' connection, so they do not see uncommitted changes made through the Update
				' overloads on another connection.
				Using scConnection As New SqlConnection(g_strConnectionString)

					scConnection.Open()

					Using scCommand As New SqlCommand(strSQL, scConnection)

						scCommand.CommandTimeout = 60

						Using sdrAdapter As New SqlDataAdapter(scCommand)

							' The table is created and disposed inside this block, and only the
							' first row is kept after the Using ends.
							Using dtTransaction As New clsDtTransaction
								sdrAdapter.Fill(dtTransaction)

								If dtTransaction.Rows.Count > 0 Then
									' The cast depends on clsDtTransaction creating its rows as
									' clsDrTransaction. The method fills the whole result set but
									' returns only row 0.
									drTransaction = CType(dtTransaction.Rows(0), clsDrTransaction)
								End If

							End Using

						End Using

					End Using

					' Closing here hands the connection back when everything succeeds. If an
					' exception skips this line, the Using block still disposes the connection.
					scConnection.Close()

				End Using

			Catch ex As Threading.ThreadAbortException
				objSC.Exception(ex)
				Throw
			Catch ex As Exception
				objSC.Exception(ex)
				Throw New ApplicationException("clsDbTransaction.GetDataRow: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
			End Try

			' The Return sits outside the Try. An error never reaches it, so a returned Nothing
			' always means no row matched.
			Return drTransaction

		End Using

	End Function

	''' <summary>
	''' Retrieve data row from database table "Transaction".
	''' </summary>
	''' <remarks>
	''' Can be called directly from Reports, Forms and Classes.
	''' </remarks>
	Friend Shared Function GetDataRow(ParamArray aspParams() As SqlParameter) As clsDrTransaction

		' Looks up one row by an equality test on each passed parameter, with the tests joined by
		' AND. If no parameters are passed, the query has no WHERE and returns the first row of
		' the table.
		Using objSC As New modPerformance.TraceObject

			Dim drTransaction As clsDrTransaction = Nothing

			Try

				Dim lstWhere As New List(Of String)

				Dim strSQL As String = "SELECT " &
					"[fldTransactionID], " &
					"[fldProductCode], " &
					"[fldGradeCode], " &
					"[fldTransactionFresh], " &
					"[fldPackageCode], " &
					"[fldTransactionDateTime], " &
					"[fldTransactionExpiryOffset], " &
					"[fldTransactionExpiryDate], " &
					"[fldTransactionPieces], " &
					"[fldTransactionNetWeight], " &
					"[fldTransactionExport], " &
					"[fldOperatorCode], " &
					"[fldTransactionCarton], " &
					"[fldProductEAN], " &
					"[fldTransactionStateID], " &
					"[fldTransactionSold], " &
					"[fldTransactionPC], " &
					"[fldBatchID], " &
					"[fldTrasnactionMark], " &
					"[fldTrasnactionNote], " &
					"[fldTransactionSupplier], " &
					"[fldTransactionPrice], " &
					"[fldTransactionCustomer], " &
					"[fldTransactionTareWeight], " &
					"[fldExternalSerial], " &
					"[fldIsProcessed], " &
					"[fldTransactionActualWeight] " &
					"FROM [Transaction]"

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' Trim removes '@' from both ends of the name. For example, @fldBatchID = 7
					' and @fldGradeCode = "A" give "WHERE [fldBatchID] = @fldBatchID AND
					' [fldGradeCode] = @fldGradeCode".
					lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next 'spParam

				If lstWhere.Count > 0 Then
					' Join is the Visual Basic Strings function, so the joined result matches what
					' String.Join would produce here.
					strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
				End If

				Using scConnection As New SqlConnection(g_strConnectionString)

					scConnection.Open()

					Using scCommand As New SqlCommand(strSQL, scConnection)

						scCommand.CommandTimeout = 60
						' These parameters become part of this command's collection. Reusing the
						' same SqlParameter objects in a second call raises an exception when they
						' are added again.
						scCommand.Parameters.AddRange(aspParams)

						Using sdrAdapter As New SqlDataAdapter(scCommand)

							Using dtTransaction As New clsDtTransaction
								sdrAdapter.Fill(dtTransaction)

								' If several rows match, only the first one filled is returned,
								' and the order of rows has no fixed rule.
								If dtTransaction.Rows.Count > 0 Then
									drTransaction = CType(dtTransaction.Rows(0), clsDrTransaction)
								End If

							End Using

						End Using

					End Using

					scConnection.Close()

				End Using

			Catch ex As Threading.ThreadAbortException
				objSC.Exception(ex)
				Throw
			Catch ex As Exception
				objSC.Exception(ex)
				Throw New ApplicationException("clsDbTransaction.GetDataRow: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
			End Try

			Return drTransaction

		End Using

	End Function

	''' <summary>
	''' Retrieve data row from database table "Transaction".
	''' </summary>
	''' <remarks>
	''' Can be called directly from Reports, Forms and Classes.
	''' </remarks>
	Friend Shared Function GetDataRowLike(ParamArray aspParams() As SqlParameter) As clsDrTransaction

		' Works like the equality lookup, but a parameter whose value is a String is compared with
		' LIKE. This lets the caller's value carry SQL wildcards.
		Using objSC As New modPerformance.TraceObject

			Dim drTransaction As clsDrTransaction = Nothing

			Try

				Dim lstWhere As New List(Of String)

				Dim strSQL As String = "SELECT " &
					"[fldTransactionID], " &
					"[fldProductCode], " &
					"[fldGradeCode], " &
					"[fldTransactionFresh], " &
					"[fldPackageCode], " &
					"[fldTransactionDateTime], " &
					"[fldTransactionExpiryOffset], " &
					"[fldTransactionExpiryDate], " &
					"[fldTransactionPieces], " &
					"[fldTransactionNetWeight], " &
					"[fldTransactionExport], " &
					"[fldOperatorCode], " &
					"[fldTransactionCarton], " &
					"[fldProductEAN], " &
					"[fldTransactionStateID], " &
					"[fldTransactionSold], " &
					"[fldTransactionPC], " &
					"[fldBatchID], " &
					"[fldTrasnactionMark], " &
					"[fldTrasnactionNote], " &
					"[fldTransactionSupplier], " &
					"[fldTransactionPrice], " &
					"[fldTransactionCustomer], " &
					"[fldTransactionTareWeight], " &
					"[fldExternalSerial], " &
					"[fldIsProcessed], " &
					"[fldTransactionActualWeight] " &
					"FROM [Transaction]"

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' The choice depends on the runtime type of Value, not on the SqlDbType. For
					' example, @fldProductCode = "AB%" gives "[fldProductCode] LIKE
					' @fldProductCode", while @fldBatchID = 7 still gives "[fldBatchID] =
					' @fldBatchID".
					If TypeOf spParam.Value Is String Then
						' A string with no % or _ characters matches only its own text, so in
						' practice it acts much like an equality test.
						lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next 'spParam

				' If every parameter is left out, no filter is added and the first row of the
				' whole table comes back.
				If lstWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
				End If

				Using scConnection As New SqlConnection(g_strConnectionString)

					scConnection.Open()

					Using scCommand As New SqlCommand(strSQL, scConnection)

						scCommand.CommandTimeout = 60
						' The parameters keep their given types and values. Any wildcards must
						' already be in the string, because the method adds none.
						scCommand.Parameters.AddRange(aspParams)

						Using sdrAdapter As New SqlDataAdapter(scCommand)

							Using dtTransaction As New clsDtTransaction
								sdrAdapter.Fill(dtTransaction)

								If dtTransaction.Rows.Count > 0 Then
									drTransaction = CType(dtTransaction.Rows(0), clsDrTransaction)
								End If

							End Using

						End Using

					End Using

					scConnection.Close()

				End Using

			Catch ex As Threading.ThreadAbortException
				objSC.Exception(ex)
				Throw
			Catch ex As Exception
				objSC.Exception(ex)
				Throw New ApplicationException("clsDbTransaction.GetDataRow: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
			End Try

			Return drTransaction

		End Using

	End Function

	''' <summary>
	''' Retrieve data row from database table "Transaction".
	''' </summary>
	''' <remarks>
	''' Can be called directly from Reports, Forms and Classes.
	''' </remarks>
	Friend Shared Function GetDataRow(ByVal lngfldTransactionID As Long) As clsDrTransaction

		' Looks up the record by its key. An ID that does not exist gives Nothing and does not
		' raise an exception.
		Using objSC As New modPerformance.TraceObject

			Dim drTransaction As clsDrTransaction = Nothing

			Try

				Dim strSQL As String = "SELECT " &
					"[fldTransactionID], " &
					"[fldProductCode], " &
					"[fldGradeCode], " &
					"[fldTransactionFresh], " &
					"[fldPackageCode], " &
					"[fldTransactionDateTime], " &
					"[fldTransactionExpiryOffset], " &
					"[fldTransactionExpiryDate], " &
					"[fldTransactionPieces], " &
					"[fldTransactionNetWeight], " &
					"[fldTransactionExport], " &
					"[fldOperatorCode], " &
					"[fldTransactionCarton], " &
					"[fldProductEAN], " &
					"[fldTransactionStateID], " &
					"[fldTransactionSold], " &
					"[fldTransactionPC], " &
					"[fldBatchID], " &
					"[fldTrasnactionMark], " &
					"[fldTrasnactionNote], " &
					"[fldTransactionSupplier], " &
					"[fldTransactionPrice], " &
					"[fldTransactionCustomer], " &
					"[fldTransactionTareWeight], " &
					"[fldExternalSerial], " &
					"[fldIsProcessed], " &
					"[fldTransactionActualWeight] " &
					"FROM [Transaction] WHERE [fldTransactionID] = @fldTransactionID"

				Using scConnection As New SqlConnection(g_strConnectionString)

					scConnection.Open()

					Using scCommand As New SqlCommand(strSQL, scConnection)

						scCommand.CommandTimeout = 60
						' AddWithValue works out the SQL type from the Long argument, which gives
						' BigInt and matches the type used for fldTransactionID in the Update
						' overloads.
						scCommand.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)

						Using sdrAdapter As New SqlDataAdapter(scCommand)

							Using dtTransaction As New clsDtTransaction
								sdrAdapter.Fill(dtTransaction)

								' At most one row is expected here, because the filter is on the
								' ID column.
								If dtTransaction.Rows.Count > 0 Then
									drTransaction = CType(dtTransaction.Rows(0), clsDrTransaction)
								End If

							End Using

						End Using

					End Using

					scConnection.Close()

				End Using

			Catch ex As Threading.ThreadAbortException
				objSC.Exception(ex)
				Throw
			Catch ex As Exception
				objSC.Exception(ex)
				Throw New ApplicationException("clsDbTransaction.GetDataRow: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
			End Try

			Return drTransaction

		End Using

	End Function

	''' <summary>
	''' Retrieve the entire contents of database table "Transaction".
	''' </summary>
	''' <remarks>
	''' Can be called directly from Reports, Forms and Classes.
	''' </remarks>
	Friend Shared Function GetDataTable() As clsDtTransaction

		' Loads the whole table into memory in one round trip. Memory use and fill time grow with
		' the number of rows.
		Using objSC As New modPerformance.TraceObject

			Dim dtTransaction As clsDtTransaction

			Try

				Dim strSQL As String = "SELECT " &
					"[fldTransactionID], " &
					"[fldProductCode], " &
					"[fldGradeCode], " &
					"[fldTransactionFresh], " &
					"[fldPackageCode], " &
					"[fldTransactionDateTime], " &
					"[fldTransactionExpiryOffset], " &
					"[fldTransactionExpiryDate], " &
					"[fldTransactionPieces], " &
					"[fldTransactionNetWeight], " &
					"[fldTransactionExport], " &
					"[fldOperatorCode], " &
					"[fldTransactionCarton], " &
					"[fldProductEAN], " &
					"[fldTransactionStateID], " &
					"[fldTransactionSold], " &
					"[fldTransactionPC], " &
					"[fldBatchID], " &
					"[fldTrasnactionMark], " &
					"[fldTrasnactionNote], " &
					"[fldTransactionSupplier], " &
					"[fldTransactionPrice], " &
					"[fldTransactionCustomer], " &
					"[fldTransactionTareWeight], " &
					"[fldExternalSerial], " &
					"[fldIsProcessed], " &
					"[fldTransactionActualWeight] " &
					"FROM [Transaction]"

				Using scConnection As New SqlConnection(g_strConnectionString)

					scConnection.Open()

					Using scCommand As New SqlCommand(strSQL, scConnection)

						scCommand.CommandTimeout = 60

						Using sdrAdapter As New SqlDataAdapter(scCommand)

							' The table is created only after the connection has opened. An
							' earlier failure throws, so the Return below never sees an unassigned
							' variable.
							dtTransaction = New clsDtTransaction
							' When no rows exist the table is returned empty. A successful call
							' never returns Nothing.
							sdrAdapter.Fill(dtTransaction)

						End Using

					End Using

					scConnection.Close()

				End Using

			Catch ex As Threading.ThreadAbortException
				objSC.Exception(ex)
				Throw
			Catch ex As Exception
				objSC.Exception(ex)
				Throw New ApplicationException("clsDbTransaction.GetDataTable: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
			End Try

			Return dtTransaction

		End Using

	End Function

	''' <summary>
	''' Retrieve data from database table "Transaction", with sorting specified by the <paramref name="strOrderBy"/> parameter.
	''' </summary>
	''' <remarks>
	''' Can be called directly from Reports, Forms and Classes.
	''' </remarks>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtTransaction

		' The caller's sort text becomes part of the SQL. The pattern test below controls which
		' sort texts can reach the server.
		Using objSC As New modPerformance.TraceObject

			Dim dtTransaction As clsDtTransaction

			Try

				' The sort text is appended to the statement as it stands, so only a comma-separated
				' list of column names, each optionally followed by ASC or DESC, is accepted.
				' For example, "[fldBatchID] DESC, fldTransactionDateTime" passes, but text
				' containing quotes, parentheses, semicolons or hyphens is rejected before any
				' connection is opened. A Nothing value skips this test and an empty one passes
				' it, yet both leave ORDER BY with no expression, so the server rejects the
				' statement and the caller gets an ApplicationException.
				If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, "^\s*(?:(?:(?:\[[\w ]+\]|\w+)\.)*(?:\[[\w ]+\]|\w+)(?:\s+(?:ASC|DESC))?\s*(?:,\s*(?:(?:\[[\w ]+\]|\w+)\.)*(?:\[[\w ]+\]|\w+)(?:\s+(?:ASC|DESC))?\s*)*)?$", RegexOptions.IgnoreCase) Then
					' This is thrown inside the Try, so the catch below wraps it, and the caller
					' sees an ApplicationException that holds this one as its InnerException.
					Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
				End If

				' When strOrderBy is Nothing or empty, "(SELECT NULL)" is used. The ORDER BY stays
				' valid but puts no particular order on the rows, so "" and Nothing both return
				' the whole table unsorted.
				Dim strSQL As String = "SELECT " &
					"[fldTransactionID], " &
					"[fldProductCode], " &
					"[fldGradeCode], " &
					"[fldTransactionFresh], " &
					"[fldPackageCode], " &
					"[fldTransactionDateTime], " &
					"[fldTransactionExpiryOffset], " &
					"[fldTransactionExpiryDate], " &
					"[fldTransactionPieces], " &
					"[fldTransactionNetWeight], " &
					"[fldTransactionExport], " &
					"[fldOperatorCode], " &
					"[fldTransactionCarton], " &
					"[fldProductEAN], " &
					"[fldTransactionStateID], " &
					"[fldTransactionSold], " &
					"[fldTransactionPC], " &
					"[fldBatchID], " &
					"[fldTrasnactionMark], " &
					"[fldTrasnactionNote], " &
					"[fldTransactionSupplier], " &
					"[fldTransactionPrice], " &
					"[fldTransactionCustomer], " &
					"[fldTransactionTareWeight], " &
					"[fldExternalSerial], " &
					"[fldIsProcessed], " &
					"[fldTransactionActualWeight] " &
					"FROM [Transaction] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scConnection As New SqlConnection(g_strConnectionString)

					scConnection.Open()

					Using scCommand As New SqlCommand(strSQL, scConnection)

						scCommand.CommandTimeout = 60

						Using sdrAdapter As New SqlDataAdapter(scCommand)

							' Rows are added in the order the server returns them, so the sort
							' given in ORDER BY is kept in the filled table.
							dtTransaction = New clsDtTransaction
							sdrAdapter.Fill(dtTransaction)

						End Using

					End Using

					scConnection.Close()

				End Using

			Catch ex As Threading.ThreadAbortException
				objSC.Exception(ex)
				Throw
			Catch ex As Exception
				objSC.Exception(ex)
				Throw New ApplicationException("clsDbTransaction.GetDataTable: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
			End Try

			' The result is empty when the table has no rows, and it is never Nothing on a
			' successful return.
			Return dtTransaction

		End Using

	End Function

	''' <summary>
	''' Retrieve data from database table "Transaction".
	''' </summary>
	''' <remarks>
	''' Can be called directly from Reports, Forms and Classes.
	''' </remarks>
	Friend Shared Function GetDataTable(ParamArray aspParams() As SqlParameter) As clsDtTransaction

		' Returns every row that matches all the passed equality tests. With no parameters it
		' returns the whole table, just like the overload with no arguments.
		Using objSC As New modPerformance.TraceObject

			Dim dtTransaction As clsDtTransaction

			Try

				' Each entry becomes one "[column] = @column" test, and the tests are joined by
				' AND.
				Dim lstWhere As New List(Of String)

				Dim strSQL As String = "SELECT " &
					"[fldTransactionID], " &
					"[fldProductCode], " &
					"[fldGradeCode], " &
					"[fldTransactionFresh], " &
					"[fldPackageCode], " &
					"[fldTransactionDateTime], " &
					"[fldTransactionExpiryOffset], " &
					"[fldTransactionExpiryDate], " &
					"[fldTransactionPieces], " &
					"[fldTransactionNetWeight], " &
					"[fldTransactionExport], " &
					"[fldOperatorCode], " &
					"[fldTransactionCarton], " &
					"[fldProductEAN], " &
					"[fldTransactionStateID], " &
					"[fldTransactionSold], " &
					"[fldTransactionPC], " &
					"[fldBatchID], " &
					"[fldTrasnactionMark], " &
					"[fldTrasnactionNote], " &
					"[fldTransactionSupplier], " &
					"[fldTransactionPrice], " &
					"[fldTransactionCustomer], " &
					"[fldTransactionTareWeight], " &
					"[fldExternalSerial], " &
					"[fldIsProcessed], " &
					"[fldTransactionActualWeight] " &
					"FROM [Transaction]"

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' Each name is used as a column name. For example, @fldTransactionSold = False
					' and @fldBatchID = 12 give "WHERE [fldTransactionSold] = @fldTransactionSold
					' AND [fldBatchID] = @fldBatchID".
					lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next 'spParam

				' With an empty ParamArray, lstWhere stays empty and no WHERE clause is added.
				If lstWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
				End If

				Using scConnection As New SqlConnection(g_strConnectionString)

					scConnection.Open()

					Using scCommand As New SqlCommand(strSQL, scConnection)

						scCommand.CommandTimeout = 60
						' The caller's SqlParameter objects are held by this command from now on,
						' so they cannot be added to another command's collection.
						scCommand.Parameters.AddRange(aspParams)

						Using sdrAdapter As New SqlDataAdapter(scCommand)

							dtTransaction = New clsDtTransaction
							' A filter that matches nothing leaves an empty table, and that empty
							' table is what gets returned.
							sdrAdapter.Fill(dtTransaction)

						End Using

					End Using

					scConnection.Close()

				End Using

			Catch ex As Threading.ThreadAbortException
				objSC.Exception(ex)
				Throw
			Catch ex As Exception
				objSC.Exception(ex)
				Throw New ApplicationException("clsDbTransaction.GetDataTable: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
			End Try

			' Because the Return is outside the Try, it is reached only after a successful fill.
			Return dtTransaction

		End Using

	End Function

#End Region

End Class

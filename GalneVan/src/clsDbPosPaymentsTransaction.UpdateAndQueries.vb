' Reads and writes rows of the PosPaymentsTransaction table through ADO.NET. Rows are updated by
' TransactionGuid, and reads return one row or a whole table, optionally filtered or sorted.
' Update overloads run on the caller's connection and transaction, so they can join a larger unit
' of work. Read methods open and close their own connection from g_strConnectionString. Every
' method runs inside a performance trace object and reports any exception to it. A
' ThreadAbortException is rethrown as it is; any other exception is wrapped in an
' ApplicationException that names the method and the table.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosPaymentsTransaction

#Region " Public Field Names "

#End Region

#Region " Friend Interface "

#Region " Public Methods "

#Region " Update Row "

	''' <summary>
	''' Writes every non-key column of the row whose TransactionGuid matches, using the values
	''' passed in. Nullable arguments with no value are written as SQL NULL. The affected-row count
	''' from ExecuteNonQuery is not checked, so a Guid that matches no row completes without error.
	''' </summary>
	Friend Shared Sub Update(ByVal scConnection As SqlConnection, _
			ByVal stTransaction As SqlTransaction, _
			ByVal guidTransactionGuid As Guid, _
			ByVal lngTransactionSaleID As Long, _
			ByVal lngTransactionPaymentID As Long, _
			ByVal decTransactionAmount As Decimal, _
			ByVal decTransactionAmount2 As Decimal?, _
			ByVal strTransactonReceipt As String, _
			ByVal strTransactionRef As String, _
			ByVal strTransactionAuthNo As String, _
			ByVal dtTransactionTimestamp As Date?, _
			ByVal blnTransactionReversed As Boolean?, _
			ByVal blnTransactionReversal As Boolean?, _
			ByVal guidTransactionReversalOf As Guid?, _
			ByVal decTransactionAmountRounded As Decimal? _
		)

		' The trace object spans the whole call, including both catch blocks, so it can record the
		' exception before it is disposed.
		Using objPerformanceTrace As New modPerformance.TraceObject()

			Try

				' Build SQL statement for updating a data row
				Dim strSql As String = "UPDATE [PosPaymentsTransaction] SET [TransactionSaleID] = @TransactionSaleID, [TransactionPaymentID] = @TransactionPaymentID, [TransactionAmount] = @TransactionAmount, [TransactionAmount2] = @TransactionAmount2, [TransactonReceipt] = @TransactonReceipt, [TransactionRef] = @TransactionRef, [TransactionAuthNo] = @TransactionAuthNo, [TransactionTimestamp] = @TransactionTimestamp, [TransactionReversed] = @TransactionReversed, [TransactionReversal] = @TransactionReversal, [TransactionReversalOf] = @TransactionReversalOf, [TransactionAmountRounded] = @TransactionAmountRounded WHERE [TransactionGuid] = @TransactionGuid"

				' Create DB command
				Using sqCommand As New SqlCommand(strSql, scConnection, stTransaction)
					' Sixty seconds, measured per command execution, before the client raises a
					' timeout; that exception is then wrapped by the general catch below.
					sqCommand.CommandTimeout = 60

					' Add parameters
					sqCommand.Parameters.Add("@TransactionGuid", SqlDbType.UniqueIdentifier).Value = guidTransactionGuid
					' Non-nullable arguments always carry a value, so they go straight into their
					' parameters with no NULL check.
					sqCommand.Parameters.Add("@TransactionSaleID", SqlDbType.BigInt).Value = lngTransactionSaleID
					sqCommand.Parameters.Add("@TransactionPaymentID", SqlDbType.BigInt).Value = lngTransactionPaymentID
					sqCommand.Parameters.Add("@TransactionAmount", SqlDbType.Decimal).Value = decTransactionAmount
					' A parameter whose Value is Nothing is treated by ADO.NET as not supplied and
					' makes the statement fail, so a missing value must be sent as DBNull.Value to
					' store NULL.
					If decTransactionAmount2 Is Nothing Then
						sqCommand.Parameters.Add("@TransactionAmount2", SqlDbType.Decimal).Value = DBNull.Value
					Else
						sqCommand.Parameters.Add("@TransactionAmount2", SqlDbType.Decimal).Value = decTransactionAmount2
					End If
					' Only Nothing becomes NULL; any other string, whatever its length, is written
					' as given.
					If strTransactonReceipt Is Nothing Then
						sqCommand.Parameters.Add("@TransactonReceipt", SqlDbType.VarChar).Value = DBNull.Value
					Else
						sqCommand.Parameters.Add("@TransactonReceipt", SqlDbType.VarChar).Value = strTransactonReceipt
					End If
					If strTransactionRef Is Nothing Then
						sqCommand.Parameters.Add("@TransactionRef", SqlDbType.VarChar).Value = DBNull.Value
					Else
						sqCommand.Parameters.Add("@TransactionRef", SqlDbType.VarChar).Value = strTransactionRef
					End If
					If strTransactionAuthNo Is Nothing Then
						sqCommand.Parameters.Add("@TransactionAuthNo", SqlDbType.VarChar).Value = DBNull.Value
					Else
						sqCommand.Parameters.Add("@TransactionAuthNo", SqlDbType.VarChar).Value = strTransactionAuthNo
					End If
					If dtTransactionTimestamp Is Nothing Then
						sqCommand.Parameters.Add("@TransactionTimestamp", SqlDbType.DateTime).Value = DBNull.Value
					Else
						sqCommand.Parameters.Add("@TransactionTimestamp", SqlDbType.DateTime).Value = dtTransactionTimestamp
					End If
					If blnTransactionReversed Is Nothing Then
						sqCommand.Parameters.Add("@TransactionReversed", SqlDbType.Bit).Value = DBNull.Value
					Else
						sqCommand.Parameters.Add("@TransactionReversed", SqlDbType.Bit).Value = blnTransactionReversed
					End If
					If blnTransactionReversal Is Nothing Then
						sqCommand.Parameters.Add("@TransactionReversal", SqlDbType.Bit).Value = DBNull.Value
					Else
						sqCommand.Parameters.Add("@TransactionReversal", SqlDbType.Bit).Value = blnTransactionReversal
					End If
					' Same pattern for the Guid?: Nothing stores NULL in TransactionReversalOf,
					' and any value is stored as a uniqueidentifier.
					If guidTransactionReversalOf Is Nothing Then
						sqCommand.Parameters.Add("@TransactionReversalOf", SqlDbType.UniqueIdentifier).Value = DBNull.Value
					Else
						sqCommand.Parameters.Add("@TransactionReversalOf", SqlDbType.UniqueIdentifier).Value = guidTransactionReversalOf
					End If
					If decTransactionAmountRounded Is Nothing Then
						sqCommand.Parameters.Add("@TransactionAmountRounded", SqlDbType.Decimal).Value = DBNull.Value
					Else
						sqCommand.Parameters.Add("@TransactionAmountRounded", SqlDbType.Decimal).Value = decTransactionAmountRounded
					End If

					' Run query
					sqCommand.ExecuteNonQuery()

				End Using

			Catch e As Threading.ThreadAbortException
				' Plain Throw keeps the original stack trace; the thread-abort case is not
				' wrapped, so callers still see it as a ThreadAbortException.
				objPerformanceTrace.Exception(e)
				Throw
			Catch e As Exception
				' The original exception becomes InnerException, and its message is appended to
				' the wrapper's message, so the SQL error text is kept.
				objPerformanceTrace.Exception(e)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.Update: Error updating record in table ""PosPaymentsTransaction"": " & e.Message, e)
			End Try

		End Using
	End Sub

	''' <summary>
	''' Same full-column update as the overload above, but the values, including the key, come from
	''' a typed row of this table. The key read from the row chooses which database row is changed.
	''' </summary>
	Friend Shared Sub Update(ByVal scConnection As SqlConnection, _
			ByVal stTransaction As SqlTransaction, _
			ByVal drRow As clsDrPosPaymentsTransaction _
		)

		Using objPerformanceTrace As New modPerformance.TraceObject()

			Try

				' Build SQL statement for updating a data row
				Dim strSql As String = "UPDATE [PosPaymentsTransaction] SET [TransactionSaleID] = @TransactionSaleID, [TransactionPaymentID] = @TransactionPaymentID, [TransactionAmount] = @TransactionAmount, [TransactionAmount2] = @TransactionAmount2, [TransactonReceipt] = @TransactonReceipt, [TransactionRef] = @TransactionRef, [TransactionAuthNo] = @TransactionAuthNo, [TransactionTimestamp] = @TransactionTimestamp, [TransactionReversed] = @TransactionReversed, [TransactionReversal] = @TransactionReversal, [TransactionReversalOf] = @TransactionReversalOf, [TransactionAmountRounded] = @TransactionAmountRounded WHERE [TransactionGuid] = @TransactionGuid"

				' Create DB command
				Using sqCommand As New SqlCommand(strSql, scConnection, stTransaction)
					sqCommand.CommandTimeout = 60

					' Add parameters
					sqCommand.Parameters.Add("@TransactionGuid", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameTransactionGuid)
					' The row indexer returns Object, so a cell holding DBNull passes straight
					' through as SQL NULL and needs no separate Nothing check.
					sqCommand.Parameters.Add("@TransactionSaleID", SqlDbType.BigInt).Value = drRow(FieldNameTransactionSaleID)
					sqCommand.Parameters.Add("@TransactionPaymentID", SqlDbType.BigInt).Value = drRow(FieldNameTransactionPaymentID)
					sqCommand.Parameters.Add("@TransactionAmount", SqlDbType.Decimal).Value = drRow(FieldNameTransactionAmount)
					sqCommand.Parameters.Add("@TransactionAmount2", SqlDbType.Decimal).Value = drRow(FieldNameTransactionAmount2)
					sqCommand.Parameters.Add("@TransactonReceipt", SqlDbType.VarChar).Value = drRow(FieldNameTransactonReceipt)
					sqCommand.Parameters.Add("@TransactionRef", SqlDbType.VarChar).Value = drRow(FieldNameTransactionRef)
					sqCommand.Parameters.Add("@TransactionAuthNo", SqlDbType.VarChar).Value = drRow(FieldNameTransactionAuthNo)
					sqCommand.Parameters.Add("@TransactionTimestamp", SqlDbType.DateTime).Value = drRow(FieldNameTransactionTimestamp)
					sqCommand.Parameters.Add("@TransactionReversed", SqlDbType.Bit).Value = drRow(FieldNameTransactionReversed)
					sqCommand.Parameters.Add("@TransactionReversal", SqlDbType.Bit).Value = drRow(FieldNameTransactionReversal)
					sqCommand.Parameters.Add("@TransactionReversalOf", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameTransactionReversalOf)
					sqCommand.Parameters.Add("@TransactionAmountRounded", SqlDbType.Decimal).Value = drRow(FieldNameTransactionAmountRounded)

					' Run query
					sqCommand.ExecuteNonQuery()

				End Using

			Catch e As Threading.ThreadAbortException
				objPerformanceTrace.Exception(e)
				Throw
			Catch e As Exception
				objPerformanceTrace.Exception(e)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.Update: Error updating record in table ""PosPaymentsTransaction"": " & e.Message, e)
			End Try

		End Using
	End Sub


	Friend Shared Sub Update(ByVal scConnection As SqlConnection, _
			ByVal stTransaction As SqlTransaction, _
			ByVal guidTransactionGuid As Guid, _
			ByVal ParamArray aspParams() As SqlParameter _
		)

		Using objPerformanceTrace As New modPerformance.TraceObject()

			Try

				' Build SQL statement for updating a data row
				Dim lstSqlFragments As New List(Of String)
				For Each spParam As SqlParameter In aspParams
					' This check runs inside the Try, so its ApplicationException is caught by the
					' general catch and rethrown wrapped, with the method prefix added.
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' TrimStart strips every leading '@', so the remaining text must exactly match
					' a column of this table, or the statement fails on execution.
					lstSqlFragments.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
				Next
				Dim strSql As String = "UPDATE [PosPaymentsTransaction] SET " & String.Join(", ", lstSqlFragments.ToArray()) & " WHERE [TransactionGuid] = @TransactionGuid"

				' Create DB command
				Using sqCommand As New SqlCommand(strSql, scConnection, stTransaction)
					sqCommand.CommandTimeout = 60

					' Add parameters
					sqCommand.Parameters.Add("@TransactionGuid", SqlDbType.UniqueIdentifier).Value = guidTransactionGuid
					' The caller's SqlParameter instances themselves are added to this command's
					' collection. A SqlParameter can belong to only one collection at a time.
					sqCommand.Parameters.AddRange(aspParams)

					' Run query
					sqCommand.ExecuteNonQuery()

				End Using

			Catch e As Threading.ThreadAbortException
				objPerformanceTrace.Exception(e)
				Throw
			Catch e As Exception
				objPerformanceTrace.Exception(e)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.Update: Error updating record in table ""PosPaymentsTransaction"": " & e.Message, e)
			End Try

		End Using
	End Sub

#End Region

#Region " Get Data Row "

	' Returns a data row for the given table
	Friend Shared Function GetDataRow() As clsDrPosPaymentsTransaction
		' Loads the whole table and returns its first row in the order the server returns it. With
		' no ORDER BY, that order is not fixed. Returns Nothing when the table is empty.
		Using objPerformanceTrace As New modPerformance.TraceObject()

			' Stays Nothing unless a row is found, which is how callers learn that nothing
			' matched.
			Dim drData As clsDrPosPaymentsTransaction = Nothing
			Try

				' Build SQL statement for retrieving data
				Dim strSql As String = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction]"

				' Create database connection
				Using scConnection As New SqlConnection(g_strConnectionString)
					' Each read opens its own connection, so it never sees uncommitted changes
					' made in a caller's transaction unless the isolation level allows it.
					scConnection.Open()

					' Create DB Command
					Using sqCommand As New SqlCommand(strSql, scConnection)
						sqCommand.CommandTimeout = 60

						' Load data adapter
						Using sdaAdapter As New SqlDataAdapter(sqCommand)
							' The returned row stays linked to this table object after the Using
							' block disposes it.
							Using dtData As New clsDtPosPaymentsTransaction

								' Fill data table
								sdaAdapter.Fill(dtData)
								' DirectCast needs the table to produce rows of
								' clsDrPosPaymentsTransaction; any other row type raises
								' InvalidCastException, which the general catch wraps.
								If dtData.Rows.Count > 0 Then drData = DirectCast(dtData.Rows(0), clsDrPosPaymentsTransaction)

							End Using
						End Using
					End Using

					' Close connection
					scConnection.Close()
				End Using

			Catch e As Threading.ThreadAbortException
				objPerformanceTrace.Exception(e)
				Throw
			Catch e As Exception
				objPerformanceTrace.Exception(e)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataRow: Error retrieving data from table ""PosPaymentsTransaction"": " & e.Message, e)
			End Try

			' Reached only when no exception was raised, since both catch blocks rethrow.
			Return drData
		End Using
	End Function

	' Returns a data row for the given table
	Friend Shared Function GetDataRow( _
			ByVal ParamArray aspParams() As SqlParameter _
		) As clsDrPosPaymentsTransaction
		' Returns the first row where every given parameter equals its column, with the conditions
		' joined by AND. For example, "@TransactionSaleID" = 42 gives "WHERE [TransactionSaleID] =
		' @TransactionSaleID". With no parameters there is no WHERE clause, so it behaves like the
		' overload without arguments.
		Using objPerformanceTrace As New modPerformance.TraceObject()

			Dim drData As clsDrPosPaymentsTransaction = Nothing
			Try

				' Build SQL statement for retrieving data
				Dim strSql As String
				Dim lstSqlFragments As New List(Of String)
				strSql = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction]"
				For Each p As SqlParameter In aspParams
					If Not p.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
					' Trim removes '@' from both ends of the name, unlike the TrimStart used by
					' the partial Update. A parameter whose Value is DBNull produces "= NULL",
					' which matches no rows under default ANSI_NULLS.
					lstSqlFragments.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
				Next
				' Join here is the Visual Basic Strings.Join. Adding WHERE only for a non-empty
				' list keeps the statement valid when there are no parameters.
				If lstSqlFragments.Count > 0 Then strSql &= " WHERE " & Join(lstSqlFragments.ToArray(), " AND ")

				' Create database connection
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					' Create DB Command
					Using sqCommand As New SqlCommand(strSql, scConnection)
						sqCommand.CommandTimeout = 60
						' Parameters are attached after the SQL text is built, so each name
						' appears in both the WHERE clause and the collection.
						sqCommand.Parameters.AddRange(aspParams)

						' Load data adapter
						Using sdaAdapter As New SqlDataAdapter(sqCommand)
							Using dtData As New clsDtPosPaymentsTransaction

								' Fill data table
								sdaAdapter.Fill(dtData)
								If dtData.Rows.Count > 0 Then drData = DirectCast(dtData.Rows(0), clsDrPosPaymentsTransaction)

							End Using
						End Using
					End Using

					' Close connection
					scConnection.Close()
				End Using

			Catch e As Threading.ThreadAbortException
				objPerformanceTrace.Exception(e)
				Throw
			Catch e As Exception
				objPerformanceTrace.Exception(e)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataRow: Error retrieving data from table ""PosPaymentsTransaction"": " & e.Message, e)
			End Try

			Return drData
		End Using
	End Function

	' Returns a data row for the given table
	Friend Shared Function GetDataRowLike( _
			ByVal ParamArray aspParams() As SqlParameter _
		) As clsDrPosPaymentsTransaction
		' Like GetDataRow with parameters, except that string values are matched with LIKE, so the
		' caller puts any wildcards in the value. For example, "@TransactionRef" = "12%" and
		' "@TransactionSaleID" = 7 give "WHERE [TransactionRef] LIKE @TransactionRef AND
		' [TransactionSaleID] = @TransactionSaleID".
		Using objPerformanceTrace As New modPerformance.TraceObject()

			Dim drData As clsDrPosPaymentsTransaction = Nothing
			Try

				' Build SQL statement for retrieving data
				Dim strSql As String
				Dim lstSqlFragments As New List(Of String)
				strSql = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction]"
				For Each p As SqlParameter In aspParams
					If Not p.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
					' The choice is made on the runtime type of Value: DBNull, Nothing, numbers,
					' Guids and dates all fall through to equality.
					If TypeOf p.Value Is String Then
						lstSqlFragments.Add("[" & p.ParameterName.Trim("@"c) & "] LIKE " & p.ParameterName)
					Else
						lstSqlFragments.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
					End If
				Next
				If lstSqlFragments.Count > 0 Then strSql &= " WHERE " & Join(lstSqlFragments.ToArray(), " AND ")

				' Create database connection
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					' Create DB Command
					Using sqCommand As New SqlCommand(strSql, scConnection)
						sqCommand.CommandTimeout = 60
						sqCommand.Parameters.AddRange(aspParams)

						' Load data adapter
						Using sdaAdapter As New SqlDataAdapter(sqCommand)
							Using dtData As New clsDtPosPaymentsTransaction

								' Fill data table
								sdaAdapter.Fill(dtData)
								If dtData.Rows.Count > 0 Then drData = DirectCast(dtData.Rows(0), clsDrPosPaymentsTransaction)

							End Using
						End Using
					End Using

					' Close connection
					scConnection.Close()
				End Using

			Catch e As Threading.ThreadAbortException
				objPerformanceTrace.Exception(e)
				Throw
			Catch e As Exception
				objPerformanceTrace.Exception(e)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataRow: Error retrieving data from table ""PosPaymentsTransaction"": " & e.Message, e)
			End Try

			Return drData
		End Using
	End Function

	' Returns a data row for the given table using a primary key
	Friend Shared Function GetDataRow(ByVal guidTransactionGuid As Guid) As clsDrPosPaymentsTransaction
		' Looks up one row by its primary key and returns Nothing if there is no match.
		Using objPerformanceTrace As New modPerformance.TraceObject()

			Dim drData As clsDrPosPaymentsTransaction = Nothing
			Try

				' Build SQL statement for retrieving data
				Dim strSql As String = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction] WHERE [TransactionGuid] = @TransactionGuid"

				' Create database connection
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					' Create DB Command
					Using sqCommand As New SqlCommand(strSql, scConnection)
						sqCommand.CommandTimeout = 60
						' AddWithValue infers the SQL type from the Guid, which maps to
						' uniqueidentifier.
						sqCommand.Parameters.AddWithValue("@TransactionGuid", guidTransactionGuid)

						' Load data adapter
						Using sdaAdapter As New SqlDataAdapter(sqCommand)
							Using dtData As New clsDtPosPaymentsTransaction

								' Fill data table
								sdaAdapter.Fill(dtData)
								If dtData.Rows.Count > 0 Then drData = DirectCast(dtData.Rows(0), clsDrPosPaymentsTransaction)

							End Using
						End Using
					End Using

					' Close connection
					scConnection.Close()
				End Using

			Catch e As Threading.ThreadAbortException
				objPerformanceTrace.Exception(e)
				Throw
			Catch e As Exception
				objPerformanceTrace.Exception(e)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataRow: Error retrieving data from table ""PosPaymentsTransaction"": " & e.Message, e)
			End Try

			Return drData
		End Using
	End Function

#End Region

#Region " Get Data Table "

	' Returns a data table for the given table
	Friend Shared Function GetDataTable() As clsDtPosPaymentsTransaction
		' Returns every row of the table. When the table is empty the result is an empty table,
		' not Nothing.
		Using objPerformanceTrace As New modPerformance.TraceObject()

			' The table is created here and returned without being disposed, so its lifetime
			' belongs to the caller.
			Dim dtData As clsDtPosPaymentsTransaction
			Try

				' Build SQL statement for retrieving data
				Dim strSql As String = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction]"

				' Create database connection
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					' Create DB Command
					Using sqCommand As New SqlCommand(strSql, scConnection)
						sqCommand.CommandTimeout = 60

						' Load data adapter
						Using sdaAdapter As New SqlDataAdapter(sqCommand)
							dtData = New clsDtPosPaymentsTransaction

							' Fill data table
							sdaAdapter.Fill(dtData)

						End Using
					End Using

					' Close connection
					scConnection.Close()
				End Using

			Catch e As Threading.ThreadAbortException
				objPerformanceTrace.Exception(e)
				Throw
			Catch e As Exception
				objPerformanceTrace.Exception(e)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataTable: Error retrieving data from table ""PosPaymentsTransaction"": " & e.Message, e)
			End Try

			Return dtData
		End Using
	End Function


	' Returns a data table for the given table
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtPosPaymentsTransaction
		' Returns every row sorted by the caller's clause. The clause is concatenated into the SQL
		' text, so it is used only after IsValidPosPaymentsTransactionOrderBy accepts it. For
		' example, "TransactionTimestamp DESC, [TransactionSaleID]" passes the check.
		Using objPerformanceTrace As New modPerformance.TraceObject()

			Dim dtData As clsDtPosPaymentsTransaction
			Try

				' Only columns of this table, optionally with ASC or DESC, may be sorted on
				If Not IsValidPosPaymentsTransactionOrderBy(strOrderBy) Then Throw New ApplicationException("Invalid sort clause: " & strOrderBy)

				' Build SQL statement for retrieving data
				Dim strSql As String = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction] ORDER BY " & strOrderBy

				' Create database connection
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					' Create DB Command
					Using sqCommand As New SqlCommand(strSql, scConnection)
						sqCommand.CommandTimeout = 60

						' Load data adapter
						Using sdaAdapter As New SqlDataAdapter(sqCommand)
							dtData = New clsDtPosPaymentsTransaction

							' Fill data table
							sdaAdapter.Fill(dtData)

						End Using
					End Using

					' Close connection
					scConnection.Close()
				End Using

			Catch e As Threading.ThreadAbortException
				objPerformanceTrace.Exception(e)
				Throw
			Catch e As Exception
				objPerformanceTrace.Exception(e)
				' A rejected clause reaches this catch too, so callers see "Invalid sort clause"
				' inside the wrapped message.
				Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataTable: Error retrieving data from table ""PosPaymentsTransaction"": " & e.Message, e)
			End Try

			Return dtData
		End Using
	End Function


	' Returns a data table for the given table
	Friend Shared Function GetDataTable( _
			ByVal ParamArray aspParams() As SqlParameter _
		) As clsDtPosPaymentsTransaction
		' Returns all rows where every given parameter equals its like-named column, with the
		' conditions joined by AND. With no parameters it returns the whole table.
		Using objPerformanceTrace As New modPerformance.TraceObject()

			Dim dtData As clsDtPosPaymentsTransaction
			Try

				' Build SQL statement for retrieving data
				Dim strSql As String
				Dim lstSqlFragments As New List(Of String)
				strSql = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction]"
				For Each p As SqlParameter In aspParams
					If Not p.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
					lstSqlFragments.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
				Next
				If lstSqlFragments.Count > 0 Then strSql &= " WHERE " & Join(lstSqlFragments.ToArray(), " AND ")

				' Create database connection
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					' Create DB Command
					Using sqCommand As New SqlCommand(strSql, scConnection)
						sqCommand.CommandTimeout = 60
						sqCommand.Parameters.AddRange(aspParams)

						' Load data adapter
						Using sdaAdapter As New SqlDataAdapter(sqCommand)
							dtData = New clsDtPosPaymentsTransaction

							' Fill data table
							sdaAdapter.Fill(dtData)

						End Using
					End Using

					' Close connection
					scConnection.Close()
				End Using

			Catch e As Threading.ThreadAbortException
				objPerformanceTrace.Exception(e)
				Throw
			Catch e As Exception
				objPerformanceTrace.Exception(e)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataTable: Error retrieving data from table ""PosPaymentsTransaction"": " & e.Message, e)
			End Try

			Return dtData
		End Using
	End Function

	' Checks that a sort clause only names columns of this table, each optionally followed by ASC or DESC
	Private Shared Function IsValidPosPaymentsTransactionOrderBy(ByVal strOrderBy As String) As Boolean
		' Nothing, empty or blank input is rejected, so an ORDER BY is never built with an empty
		' clause.
		If strOrderBy Is Nothing OrElse strOrderBy.Trim() = "" Then Return False
		' The allowed names are the table's FieldName constants, so the check follows those
		' constants rather than a separate list.
		Dim astrColumns() As String = {FieldNameTransactionGuid, FieldNameTransactionSaleID, FieldNameTransactionPaymentID, FieldNameTransactionAmount, FieldNameTransactionAmount2, FieldNameTransactonReceipt, FieldNameTransactionRef, FieldNameTransactionAuthNo, FieldNameTransactionTimestamp, FieldNameTransactionReversed, FieldNameTransactionReversal, FieldNameTransactionReversalOf, FieldNameTransactionAmountRounded}
		' Each comma-separated term is checked on its own, and one bad term rejects the whole
		' clause. A trailing comma, as in "TransactionAmount,", leaves an empty term and is
		' rejected.
		For Each strTerm As String In strOrderBy.Split(","c)
			Dim astrWords() As String = strTerm.Trim().Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
			' A term must be one word (a column) or two (a column plus a direction).
			' "TransactionAmount DESC NULLS" has three words and fails.
			If astrWords.Length = 0 OrElse astrWords.Length > 2 Then Return False
			' The direction is matched without regard to case, so "desc" and "Asc" are accepted as
			' written.
			If astrWords.Length = 2 AndAlso Not (String.Equals(astrWords(1), "ASC", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(astrWords(1), "DESC", StringComparison.OrdinalIgnoreCase)) Then Return False
			Dim strColumn As String = astrWords(0)
			' Brackets are stripped only when both are present around at least one character. For
			' example, "[TransactionRef]" becomes "TransactionRef", while "[]" is left as is and
			' then fails the lookup.
			If strColumn.StartsWith("[") AndAlso strColumn.EndsWith("]") AndAlso strColumn.Length > 2 Then strColumn = strColumn.Substring(1, strColumn.Length - 2)
			' Column names are compared ordinally without regard to case, so "transactionref" is
			' accepted and is passed to SQL Server as written.
			If Not astrColumns.Contains(strColumn, StringComparer.OrdinalIgnoreCase) Then Return False
		Next
		Return True
	End Function

#End Region

#End Region

#End Region

End Class

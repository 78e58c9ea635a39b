' Writes rows of the PosPaymentsTransaction table through parameterised SQL commands. One insert
' takes the primary key from the caller's row and runs inside the caller's transaction, and
' several updates find their row by TransactionGuid. The updates come in three shapes: explicit
' arguments, a typed data row, and a caller-chosen list of SqlParameter objects. Each shape exists
' once with a connection it opens itself from g_strConnectionString and once on a connection the
' caller supplies and keeps. Every method builds the SQL text, binds typed parameters, runs
' ExecuteNonQuery with a 60-second timeout and, on failure, passes the exception to
' TraceObject.Exception before rethrowing.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosPaymentsTransaction

	''' <summary>
	''' Inserts the record into the table PosPaymentsTransaction using the existing SQL connection and transaction object. Throws exception on error.
	''' </summary>
	Friend Shared Sub InsertManualKeys(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, drRow As clsDbPosPaymentsTransaction.clsDrPosPaymentsTransaction)
		' The TraceObject lives for the whole call so both catch blocks can hand it the exception
		' before rethrowing.
		Using D As New TraceObject()
			Try
				' TransactionGuid appears in the column list, so the key is never generated by
				' this statement and must already be set in drRow. The column spelled
				' TransactonReceipt and its parameter name must match the table exactly, and the
				' same names recur in every update below.
				Dim strSql As String = "INSERT INTO [PosPaymentsTransaction] ([TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded]) VALUES (@TransactionGuid, @TransactionSaleID, @TransactionPaymentID, @TransactionAmount, @TransactionAmount2, @TransactonReceipt, @TransactionRef, @TransactionAuthNo, @TransactionTimestamp, @TransactionReversed, @TransactionReversal, @TransactionReversalOf, @TransactionAmountRounded)"
				' Passing stTransaction enlists the insert in the caller's transaction, so it
				' commits or rolls back with the caller's other work. The connection is neither
				' opened nor closed here and must already be open.
				Using scInsert As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
					' Sixty seconds replaces the SqlCommand default of thirty.
					scInsert.CommandTimeout = 60
					' Row values go to the parameters as they are, looked up by the class's
					' FieldName constants, with no Nothing-to-DBNull conversion like the one in
					' the argument-based Update. Whatever the row holds for a null column is what
					' gets sent.
					scInsert.Parameters.Add("@TransactionGuid", SqlDbType.UniqueIdentifier).Value = drRow(clsDbPosPaymentsTransaction.FieldNameTransactionGuid)
					scInsert.Parameters.Add("@TransactionSaleID", SqlDbType.BigInt).Value = drRow(clsDbPosPaymentsTransaction.FieldNameTransactionSaleID)
					scInsert.Parameters.Add("@TransactionPaymentID", SqlDbType.BigInt).Value = drRow(clsDbPosPaymentsTransaction.FieldNameTransactionPaymentID)
					scInsert.Parameters.Add("@TransactionAmount", SqlDbType.Decimal).Value = drRow(clsDbPosPaymentsTransaction.FieldNameTransactionAmount)
					scInsert.Parameters.Add("@TransactionAmount2", SqlDbType.Decimal).Value = drRow(clsDbPosPaymentsTransaction.FieldNameTransactionAmount2)
					scInsert.Parameters.Add("@TransactonReceipt", SqlDbType.VarChar).Value = drRow(clsDbPosPaymentsTransaction.FieldNameTransactonReceipt)
					scInsert.Parameters.Add("@TransactionRef", SqlDbType.VarChar).Value = drRow(clsDbPosPaymentsTransaction.FieldNameTransactionRef)
					scInsert.Parameters.Add("@TransactionAuthNo", SqlDbType.VarChar).Value = drRow(clsDbPosPaymentsTransaction.FieldNameTransactionAuthNo)
					scInsert.Parameters.Add("@TransactionTimestamp", SqlDbType.DateTime).Value = drRow(clsDbPosPaymentsTransaction.FieldNameTransactionTimestamp)
					scInsert.Parameters.Add("@TransactionReversed", SqlDbType.Bit).Value = drRow(clsDbPosPaymentsTransaction.FieldNameTransactionReversed)
					scInsert.Parameters.Add("@TransactionReversal", SqlDbType.Bit).Value = drRow(clsDbPosPaymentsTransaction.FieldNameTransactionReversal)
					scInsert.Parameters.Add("@TransactionReversalOf", SqlDbType.UniqueIdentifier).Value = drRow(clsDbPosPaymentsTransaction.FieldNameTransactionReversalOf)
					scInsert.Parameters.Add("@TransactionAmountRounded", SqlDbType.Decimal).Value = drRow(clsDbPosPaymentsTransaction.FieldNameTransactionAmountRounded)
					' The affected-row count is discarded, so success means only that the
					' statement ran without raising an error.
					scInsert.ExecuteNonQuery()
				End Using
			Catch ex As Threading.ThreadAbortException
				' Thread aborts are logged and then rethrown with a bare Throw, which keeps the
				' original exception type and stack. The general catch below would otherwise wrap
				' them.
				D.Exception(ex)
				Throw
			Catch ex As Exception
				D.Exception(ex)
				' Any other failure becomes an ApplicationException whose message carries the
				' table name and the original text, with the original kept as InnerException for
				' callers that need the SQL error number.
				Throw New ApplicationException("clsDbPosPaymentsTransaction.Insert: Error inserting record to table ""PosPaymentsTransaction"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Updates all fields in the record of the table PosPaymentsTransaction for the supplied parameters. Throws exception on error.
	''' </summary>
	Friend Shared Sub Update(guidTransactionGuid As Guid, lngTransactionSaleID As Long, lngTransactionPaymentID As Long, decTransactionAmount As Decimal, decTransactionAmount2 As Decimal?, strTransactonReceipt As String, strTransactionRef As String, strTransactionAuthNo As String, dtTransactionTimestamp As Date?, blnTransactionReversed As Boolean?, blnTransactionReversal As Boolean?, guidTransactionReversalOf As Guid?, decTransactionAmountRounded As Decimal?)
		' The tracing and exception handling match InsertManualKeys, but this overload opens and
		' closes its own connection, so the update is never part of a caller's transaction.
		Using D As New TraceObject()
			Try
				' Every column except the key is overwritten. Passing Nothing for a nullable
				' argument therefore clears that column to NULL rather than leaving it unchanged.
				Dim strSql As String = "UPDATE [PosPaymentsTransaction] SET [TransactionSaleID] = @TransactionSaleID, [TransactionPaymentID] = @TransactionPaymentID, [TransactionAmount] = @TransactionAmount, [TransactionAmount2] = @TransactionAmount2, [TransactonReceipt] = @TransactonReceipt, [TransactionRef] = @TransactionRef, [TransactionAuthNo] = @TransactionAuthNo, [TransactionTimestamp] = @TransactionTimestamp, [TransactionReversed] = @TransactionReversed, [TransactionReversal] = @TransactionReversal, [TransactionReversalOf] = @TransactionReversalOf, [TransactionAmountRounded] = @TransactionAmountRounded WHERE [TransactionGuid] = @TransactionGuid"
				' A new connection is built from the global connection string on each call. The
				' Using block disposes it even when ExecuteNonQuery throws.
				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scUpdate As New SqlClient.SqlCommand(strSql, scConnection)
						scUpdate.CommandTimeout = 60
						' The key parameter feeds only the WHERE clause. If no row has this Guid
						' the update affects zero rows and no error is raised.
						scUpdate.Parameters.Add("@TransactionGuid", SqlDbType.UniqueIdentifier).Value = guidTransactionGuid
						scUpdate.Parameters.Add("@TransactionSaleID", SqlDbType.BigInt).Value = lngTransactionSaleID
						scUpdate.Parameters.Add("@TransactionPaymentID", SqlDbType.BigInt).Value = lngTransactionPaymentID
						scUpdate.Parameters.Add("@TransactionAmount", SqlDbType.Decimal).Value = decTransactionAmount
						' Nullable arguments map to DBNull.Value when empty and to their unwrapped
						' value otherwise. For example, decTransactionAmount2 = Nothing writes
						' NULL, while 12.50 is unwrapped by CDec and written as 12.50.
						If decTransactionAmount2 Is Nothing Then
							scUpdate.Parameters.Add("@TransactionAmount2", SqlDbType.Decimal).Value = DBNull.Value
						Else
							scUpdate.Parameters.Add("@TransactionAmount2", SqlDbType.Decimal).Value = CDec(decTransactionAmount2)
						End If
						' For the string arguments only Nothing becomes NULL. Any other string,
						' including an empty one, is written as given.
						If strTransactonReceipt Is Nothing Then
							scUpdate.Parameters.Add("@TransactonReceipt", SqlDbType.VarChar).Value = DBNull.Value
						Else
							scUpdate.Parameters.Add("@TransactonReceipt", SqlDbType.VarChar).Value = CStr(strTransactonReceipt)
						End If
						If strTransactionRef Is Nothing Then
							scUpdate.Parameters.Add("@TransactionRef", SqlDbType.VarChar).Value = DBNull.Value
						Else
							scUpdate.Parameters.Add("@TransactionRef", SqlDbType.VarChar).Value = CStr(strTransactionRef)
						End If
						If strTransactionAuthNo Is Nothing Then
							scUpdate.Parameters.Add("@TransactionAuthNo", SqlDbType.VarChar).Value = DBNull.Value
						Else
							scUpdate.Parameters.Add("@TransactionAuthNo", SqlDbType.VarChar).Value = CStr(strTransactionAuthNo)
						End If
						' CDate unwraps the Date? after the Nothing test has ruled out an empty
						' value, so the conversion cannot see a null here.
						If dtTransactionTimestamp Is Nothing Then
							scUpdate.Parameters.Add("@TransactionTimestamp", SqlDbType.DateTime).Value = DBNull.Value
						Else
							scUpdate.Parameters.Add("@TransactionTimestamp", SqlDbType.DateTime).Value = CDate(dtTransactionTimestamp)
						End If
						If blnTransactionReversed Is Nothing Then
							scUpdate.Parameters.Add("@TransactionReversed", SqlDbType.Bit).Value = DBNull.Value
						Else
							scUpdate.Parameters.Add("@TransactionReversed", SqlDbType.Bit).Value = CBool(blnTransactionReversed)
						End If
						If blnTransactionReversal Is Nothing Then
							scUpdate.Parameters.Add("@TransactionReversal", SqlDbType.Bit).Value = DBNull.Value
						Else
							scUpdate.Parameters.Add("@TransactionReversal", SqlDbType.Bit).Value = CBool(blnTransactionReversal)
						End If
						' CType(..., Guid) unwraps the Nullable(Of Guid) once the Nothing case has
						' been handled above.
						If guidTransactionReversalOf Is Nothing Then
							scUpdate.Parameters.Add("@TransactionReversalOf", SqlDbType.UniqueIdentifier).Value = DBNull.Value
						Else
							scUpdate.Parameters.Add("@TransactionReversalOf", SqlDbType.UniqueIdentifier).Value = CType(guidTransactionReversalOf, Guid)
						End If
						If decTransactionAmountRounded Is Nothing Then
							scUpdate.Parameters.Add("@TransactionAmountRounded", SqlDbType.Decimal).Value = DBNull.Value
						Else
							scUpdate.Parameters.Add("@TransactionAmountRounded", SqlDbType.Decimal).Value = CDec(decTransactionAmountRounded)
						End If
						' The return value of ExecuteNonQuery is ignored, so a missing row and an
						' updated row look the same to the caller.
						scUpdate.ExecuteNonQuery()
					End Using
					' This close runs only on success. On an exception, disposal at End Using
					' releases the connection instead.
					scConnection.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				D.Exception(ex)
				Throw
			Catch ex As Exception
				D.Exception(ex)
				' The message names Update for every overload, so the inner exception and trace
				' are what tell the overloads apart.
				Throw New ApplicationException("clsDbPosPaymentsTransaction.Update: Error updating record in table ""PosPaymentsTransaction"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Updates all fields in the record of the table PosPaymentsTransaction for the values in the supplied DataRow object. Throws exception on error.
	''' </summary>
	Friend Shared Sub Update(drRow As clsDbPosPaymentsTransaction.clsDrPosPaymentsTransaction)
		' This overload combines the row-based binding of InsertManualKeys with a connection of
		' its own, and it overwrites every non-key column from the row.
		Using D As New TraceObject()
			Try
				Dim strSql As String = "UPDATE [PosPaymentsTransaction] SET [TransactionSaleID] = @TransactionSaleID, [TransactionPaymentID] = @TransactionPaymentID, [TransactionAmount] = @TransactionAmount, [TransactionAmount2] = @TransactionAmount2, [TransactonReceipt] = @TransactonReceipt, [TransactionRef] = @TransactionRef, [TransactionAuthNo] = @TransactionAuthNo, [TransactionTimestamp] = @TransactionTimestamp, [TransactionReversed] = @TransactionReversed, [TransactionReversal] = @TransactionReversal, [TransactionReversalOf] = @TransactionReversalOf, [TransactionAmountRounded] = @TransactionAmountRounded WHERE [TransactionGuid] = @TransactionGuid"
				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scUpdate As New SqlClient.SqlCommand(strSql, scConnection)
						scUpdate.CommandTimeout = 60
						' The row's TransactionGuid picks which record is updated. Changing it in
						' the row redirects the update to another record rather than renaming the
						' key.
						scUpdate.Parameters.Add("@TransactionGuid", SqlDbType.UniqueIdentifier).Value = drRow(clsDbPosPaymentsTransaction.FieldNameTransactionGuid)
						scUpdate.Parameters.Add("@TransactionSaleID", SqlDbType.BigInt).Value = drRow(clsDbPosPaymentsTransaction.FieldNameTransactionSaleID)
						scUpdate.Parameters.Add("@TransactionPaymentID", SqlDbType.BigInt).Value = drRow(clsDbPosPaymentsTransaction.FieldNameTransactionPaymentID)
						scUpdate.Parameters.Add("@TransactionAmount", SqlDbType.Decimal).Value = drRow(clsDbPosPaymentsTransaction.FieldNameTransactionAmount)
						' Nullable columns are copied from the row unchanged, so the row must
						' already hold database-ready values for absent data.
						scUpdate.Parameters.Add("@TransactionAmount2", SqlDbType.Decimal).Value = drRow(clsDbPosPaymentsTransaction.FieldNameTransactionAmount2)
						scUpdate.Parameters.Add("@TransactonReceipt", SqlDbType.VarChar).Value = drRow(clsDbPosPaymentsTransaction.FieldNameTransactonReceipt)
						scUpdate.Parameters.Add("@TransactionRef", SqlDbType.VarChar).Value = drRow(clsDbPosPaymentsTransaction.FieldNameTransactionRef)
						scUpdate.Parameters.Add("@TransactionAuthNo", SqlDbType.VarChar).Value = drRow(clsDbPosPaymentsTransaction.FieldNameTransactionAuthNo)
						scUpdate.Parameters.Add("@TransactionTimestamp", SqlDbType.DateTime).Value = drRow(clsDbPosPaymentsTransaction.FieldNameTransactionTimestamp)
						scUpdate.Parameters.Add("@TransactionReversed", SqlDbType.Bit).Value = drRow(clsDbPosPaymentsTransaction.FieldNameTransactionReversed)
						scUpdate.Parameters.Add("@TransactionReversal", SqlDbType.Bit).Value = drRow(clsDbPosPaymentsTransaction.FieldNameTransactionReversal)
						scUpdate.Parameters.Add("@TransactionReversalOf", SqlDbType.UniqueIdentifier).Value = drRow(clsDbPosPaymentsTransaction.FieldNameTransactionReversalOf)
						scUpdate.Parameters.Add("@TransactionAmountRounded", SqlDbType.Decimal).Value = drRow(clsDbPosPaymentsTransaction.FieldNameTransactionAmountRounded)
						' As with the other updates, zero matching rows is not treated as an
						' error.
						scUpdate.ExecuteNonQuery()
					End Using
					scConnection.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				D.Exception(ex)
				Throw
			Catch ex As Exception
				D.Exception(ex)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.Update: Error updating record in table ""PosPaymentsTransaction"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Updates selected fields in the record in the table PosPaymentsTransaction for the supplied parameters. Throws exception on error.
	''' </summary>
	Friend Shared Sub Update(guidTransactionGuid As Guid, ParamArray aspParams() As SqlClient.SqlParameter)
		' strSql and listFields are declared outside the Try, but they are filled and used only
		' inside it.
		Using D As New TraceObject()
			Dim strSql As String
			Dim listFields As New List(Of String)
			Try
				' The SET clause is built from the parameter names, so each parameter name must
				' equal its column name with a leading '@'. For example, @TransactionRef becomes
				' [TransactionRef] = @TransactionRef.
				For Each spParam As SqlClient.SqlParameter In aspParams
					' This check throws inside the Try, so the general catch below wraps it a
					' second time. The caller sees the missing-'@' message nested inside the
					' table-level message.
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' TrimStart removes every leading '@', not just one. The bracketed column name
					' and the parameter reference come from the same string, so they cannot drift
					' apart.
					listFields.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
				Next
				' The SET list keeps the order of aspParams. With an empty array there are no
				' assignments, SQL Server rejects the statement at execution, and the error comes
				' back as the wrapped ApplicationException.
				strSql = "UPDATE [PosPaymentsTransaction] SET " & String.Join(", ", listFields.ToArray) & " WHERE [TransactionGuid] = @TransactionGuid"
				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scUpdate As New SqlClient.SqlCommand(strSql, scConnection)
						scUpdate.CommandTimeout = 60
						' The key parameter is added before the caller's parameters and is used
						' only by the WHERE clause, so the row's key is not changed by this
						' overload.
						scUpdate.Parameters.Add("@TransactionGuid", SqlDbType.UniqueIdentifier).Value = guidTransactionGuid
						' The caller's SqlParameter objects are attached to this command as they
						' are, so their declared types, sizes and values (including DBNull.Value
						' for clearing a column) decide what is written.
						scUpdate.Parameters.AddRange(aspParams)
						' Only the named columns change. All other columns of the matched row keep
						' their stored values.
						scUpdate.ExecuteNonQuery()
					End Using
					scConnection.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				D.Exception(ex)
				Throw
			Catch ex As Exception
				D.Exception(ex)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.Update: Error updating record in table ""PosPaymentsTransaction"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Updates all fields in the record of the table PosPaymentsTransaction for the supplied parameters. Throws exception on error.
	''' </summary>
	Friend Shared Sub Update(scConnection As SqlClient.SqlConnection, guidTransactionGuid As Guid, lngTransactionSaleID As Long, lngTransactionPaymentID As Long, decTransactionAmount As Decimal, decTransactionAmount2 As Decimal?, strTransactonReceipt As String, strTransactionRef As String, strTransactionAuthNo As String, dtTransactionTimestamp As Date?, blnTransactionReversed As Boolean?, blnTransactionReversal As Boolean?, guidTransactionReversalOf As Guid?, decTransactionAmountRounded As Decimal?)
		' The caller owns the supplied connection. It must already be open, and it is left open
		' here because this method never closes or disposes it.
		Using D As New TraceObject()
			Try
				Dim strSql As String = "UPDATE [PosPaymentsTransaction] SET [TransactionSaleID] = @TransactionSaleID, [TransactionPaymentID] = @TransactionPaymentID, [TransactionAmount] = @TransactionAmount, [TransactionAmount2] = @TransactionAmount2, [TransactonReceipt] = @TransactonReceipt, [TransactionRef] = @TransactionRef, [TransactionAuthNo] = @TransactionAuthNo, [TransactionTimestamp] = @TransactionTimestamp, [TransactionReversed] = @TransactionReversed, [TransactionReversal] = @TransactionReversal, [TransactionReversalOf] = @TransactionReversalOf, [TransactionAmountRounded] = @TransactionAmountRounded WHERE [TransactionGuid] = @TransactionGuid"
				' No transaction is given to the command. If the caller's connection has a pending
				' local transaction, SqlClient refuses to execute a command that is not enlisted
				' in it, so this overload suits connections used without one.
				Using scUpdate As New SqlClient.SqlCommand(strSql, scConnection)
					scUpdate.CommandTimeout = 60
					scUpdate.Parameters.Add("@TransactionGuid", SqlDbType.UniqueIdentifier).Value = guidTransactionGuid
					scUpdate.Parameters.Add("@TransactionSaleID", SqlDbType.BigInt).Value = lngTransactionSaleID
					scUpdate.Parameters.Add("@TransactionPaymentID", SqlDbType.BigInt).Value = lngTransactionPaymentID
					scUpdate.Parameters.Add("@TransactionAmount", SqlDbType.Decimal).Value = decTransactionAmount
					' The Nothing-to-DBNull mapping matches the self-connecting overload, so both
					' write identical column values for the same arguments.
					If decTransactionAmount2 Is Nothing Then
						scUpdate.Parameters.Add("@TransactionAmount2", SqlDbType.Decimal).Value = DBNull.Value
					Else
						scUpdate.Parameters.Add("@TransactionAmount2", SqlDbType.Decimal).Value = CDec(decTransactionAmount2)
					End If
					If strTransactonReceipt Is Nothing Then
						scUpdate.Parameters.Add("@TransactonReceipt", SqlDbType.VarChar).Value = DBNull.Value
					Else
						scUpdate.Parameters.Add("@TransactonReceipt", SqlDbType.VarChar).Value = CStr(strTransactonReceipt)
					End If
					If strTransactionRef Is Nothing Then
						scUpdate.Parameters.Add("@TransactionRef", SqlDbType.VarChar).Value = DBNull.Value
					Else
						scUpdate.Parameters.Add("@TransactionRef", SqlDbType.VarChar).Value = CStr(strTransactionRef)
					End If
					If strTransactionAuthNo Is Nothing Then
						scUpdate.Parameters.Add("@TransactionAuthNo", SqlDbType.VarChar).Value = DBNull.Value
					Else
						scUpdate.Parameters.Add("@TransactionAuthNo", SqlDbType.VarChar).Value = CStr(strTransactionAuthNo)
					End If
					If dtTransactionTimestamp Is Nothing Then
						scUpdate.Parameters.Add("@TransactionTimestamp", SqlDbType.DateTime).Value = DBNull.Value
					Else
						scUpdate.Parameters.Add("@TransactionTimestamp", SqlDbType.DateTime).Value = CDate(dtTransactionTimestamp)
					End If
					If blnTransactionReversed Is Nothing Then
						scUpdate.Parameters.Add("@TransactionReversed", SqlDbType.Bit).Value = DBNull.Value
					Else
						scUpdate.Parameters.Add("@TransactionReversed", SqlDbType.Bit).Value = CBool(blnTransactionReversed)
					End If
					If blnTransactionReversal Is Nothing Then
						scUpdate.Parameters.Add("@TransactionReversal", SqlDbType.Bit).Value = DBNull.Value
					Else
						scUpdate.Parameters.Add("@TransactionReversal", SqlDbType.Bit).Value = CBool(blnTransactionReversal)
					End If
					If guidTransactionReversalOf Is Nothing Then
						scUpdate.Parameters.Add("@TransactionReversalOf", SqlDbType.UniqueIdentifier).Value = DBNull.Value
					Else
						scUpdate.Parameters.Add("@TransactionReversalOf", SqlDbType.UniqueIdentifier).Value = CType(guidTransactionReversalOf, Guid)
					End If
					If decTransactionAmountRounded Is Nothing Then
						scUpdate.Parameters.Add("@TransactionAmountRounded", SqlDbType.Decimal).Value = DBNull.Value
					Else
						scUpdate.Parameters.Add("@TransactionAmountRounded", SqlDbType.Decimal).Value = CDec(decTransactionAmountRounded)
					End If
					' Only the command is disposed at End Using. The connection stays open for the
					' caller's next statement.
					scUpdate.ExecuteNonQuery()
				End Using
			Catch ex As Threading.ThreadAbortException
				D.Exception(ex)
				Throw
			Catch ex As Exception
				D.Exception(ex)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.Update: Error updating record in table ""PosPaymentsTransaction"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Updates all fields in the record of the table PosPaymentsTransaction for the values in the supplied DataRow object. Throws exception on error.
	''' </summary>
	Friend Shared Sub Update(scConnection As SqlClient.SqlConnection, drRow As clsDbPosPaymentsTransaction.clsDrPosPaymentsTransaction)
		' This is the row-based update on a caller-owned connection: values are bound straight
		' from drRow, and the connection's lifetime stays with the caller.
		Using D As New TraceObject()
			Try
				Dim strSql As String = "UPDATE [PosPaymentsTransaction] SET [TransactionSaleID] = @TransactionSaleID, [TransactionPaymentID] = @TransactionPaymentID, [TransactionAmount] = @TransactionAmount, [TransactionAmount2] = @TransactionAmount2, [TransactonReceipt] = @TransactonReceipt, [TransactionRef] = @TransactionRef, [TransactionAuthNo] = @TransactionAuthNo, [TransactionTimestamp] = @TransactionTimestamp, [TransactionReversed] = @TransactionReversed, [TransactionReversal] = @TransactionReversal, [TransactionReversalOf] = @TransactionReversalOf, [TransactionAmountRounded] = @TransactionAmountRounded WHERE [TransactionGuid] = @TransactionGuid"
				' As in the argument overload above, no transaction is attached, so the command
				' runs outside any transaction the caller may have begun.
				Using scUpdate As New SqlClient.SqlCommand(strSql, scConnection)
					scUpdate.CommandTimeout = 60
					' The key and column values are read from the row exactly as the
					' self-connecting row overload reads them, so the two write the same data.
					scUpdate.Parameters.Add("@TransactionGuid", SqlDbType.UniqueIdentifier).Value = drRow(clsDbPosPaymentsTransaction.FieldNameTransactionGuid)
					scUpdate.Parameters.Add("@TransactionSaleID", SqlDbType.BigInt).Value = drRow(clsDbPosPaymentsTransaction.FieldNameTransactionSaleID)
					scUpdate.Parameters.Add("@TransactionPaymentID", SqlDbType.BigInt).Value = drRow(clsDbPosPaymentsTransaction.FieldNameTransactionPaymentID)
					scUpdate.Parameters.Add("@TransactionAmount", SqlDbType.Decimal).Value = drRow(clsDbPosPaymentsTransaction.FieldNameTransactionAmount)
					scUpdate.Parameters.Add("@TransactionAmount2", SqlDbType.Decimal).Value = drRow(clsDbPosPaymentsTransaction.FieldNameTransactionAmount2)
					scUpdate.Parameters.Add("@TransactonReceipt", SqlDbType.VarChar).Value = drRow(clsDbPosPaymentsTransaction.FieldNameTransactonReceipt)
					scUpdate.Parameters.Add("@TransactionRef", SqlDbType.VarChar).Value = drRow(clsDbPosPaymentsTransaction.FieldNameTransactionRef)
					scUpdate.Parameters.Add("@TransactionAuthNo", SqlDbType.VarChar).Value = drRow(clsDbPosPaymentsTransaction.FieldNameTransactionAuthNo)
					scUpdate.Parameters.Add("@TransactionTimestamp", SqlDbType.DateTime).Value = drRow(clsDbPosPaymentsTransaction.FieldNameTransactionTimestamp)
					scUpdate.Parameters.Add("@TransactionReversed", SqlDbType.Bit).Value = drRow(clsDbPosPaymentsTransaction.FieldNameTransactionReversed)
					scUpdate.Parameters.Add("@TransactionReversal", SqlDbType.Bit).Value = drRow(clsDbPosPaymentsTransaction.FieldNameTransactionReversal)
					scUpdate.Parameters.Add("@TransactionReversalOf", SqlDbType.UniqueIdentifier).Value = drRow(clsDbPosPaymentsTransaction.FieldNameTransactionReversalOf)
					scUpdate.Parameters.Add("@TransactionAmountRounded", SqlDbType.Decimal).Value = drRow(clsDbPosPaymentsTransaction.FieldNameTransactionAmountRounded)
					scUpdate.ExecuteNonQuery()
				End Using
			Catch ex As Threading.ThreadAbortException
				D.Exception(ex)
				Throw
			Catch ex As Exception
				D.Exception(ex)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.Update: Error updating record in table ""PosPaymentsTransaction"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Updates selected fields in the record in the table PosPaymentsTransaction for the supplied parameters. Throws exception on error.
	''' </summary>
	Friend Shared Sub Update(scConnection As SqlClient.SqlConnection, guidTransactionGuid As Guid, ParamArray aspParams() As SqlClient.SqlParameter)
		' This overload combines the caller-chosen column list with a caller-owned connection,
		' which must already be open and is not closed here.
		Using D As New TraceObject()
			Dim strSql As String
			Dim listFields As New List(Of String)
			Try
				' The same naming rule applies: each parameter name, minus its leading '@', is
				' used directly as the column name in the SET clause.
				For Each spParam As SqlClient.SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					listFields.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
				Next
				' At least one parameter is needed for a valid statement. The WHERE clause always
				' binds @TransactionGuid, which is added below rather than taken from aspParams.
				strSql = "UPDATE [PosPaymentsTransaction] SET " & String.Join(", ", listFields.ToArray) & " WHERE [TransactionGuid] = @TransactionGuid"
				' Only the command is disposed at End Using. The supplied connection stays open
				' afterwards.
				Using scUpdate As New SqlClient.SqlCommand(strSql, scConnection)
					scUpdate.CommandTimeout = 60
					scUpdate.Parameters.Add("@TransactionGuid", SqlDbType.UniqueIdentifier).Value = guidTransactionGuid
					' The caller's parameters are added after the key parameter, and their values
					' are sent exactly as set on each SqlParameter.
					scUpdate.Parameters.AddRange(aspParams)
					scUpdate.ExecuteNonQuery()
				End Using
			Catch ex As Threading.ThreadAbortException
				D.Exception(ex)
				Throw
			Catch ex As Exception
				D.Exception(ex)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.Update: Error updating record in table ""PosPaymentsTransaction"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

End Class

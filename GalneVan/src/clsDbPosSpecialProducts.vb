' Writes rows of the PosSpecialProducts table through parameterized INSERT and UPDATE statements
' built from fixed SQL text. Each operation comes in overloads that differ in who owns the
' connection. One opens and closes its own connection from g_strConnectionString, one runs on a
' connection the caller has already opened, and one also enlists the command in the caller's
' transaction. Values arrive either as four typed arguments or as a clsDrPosSpecialProducts row
' read column by column, and the ParamArray Update forms set only the columns named by
' caller-built SqlParameters. Every method logs failures through a TraceObject and rethrows them
' wrapped in ApplicationException, except thread aborts, which pass through unchanged.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosSpecialProducts
	''' <summary>
	''' SQL type of the SpecialProductID column; the methods below pass the same SqlDbType literally
	''' when they add the matching parameter, so a change of column type has to be made in both
	''' places.
	''' </summary>
	Public Const FieldTypeSpecialProductID = SqlDbType.UniqueIdentifier

	Public Const FieldTypeSpecialProductSpecialID = SqlDbType.UniqueIdentifier

	''' <summary>
	''' VarChar, so product codes travel as non-Unicode text; the parameters below use the same type
	''' without a size, letting SqlClient size each one from the string it carries.
	''' </summary>
	Public Const FieldTypeSpecialProductProductCode = SqlDbType.VarChar

	''' <summary>
	''' Decimal quantity; parameters of this type are added without precision or scale, so SqlClient
	''' derives both from each value it sends, e.g. 2.50 goes out with scale 2.
	''' </summary>
	Public Const FieldTypeSpecialProductQuantity = SqlDbType.Decimal

	''' <summary>
	''' Inserts a new row in the [PosSpecialProducts] table.
	''' </summary>
	''' <param name="guidSpecialProductID">New value for the [SpecialProductID] field in the table.</param>
	''' <param name="guidSpecialProductSpecialID">New value for the [SpecialProductSpecialID] field in the table.</param>
	''' <param name="strSpecialProductProductCode">New value for the [SpecialProductProductCode] field in the table.</param>
	''' <param name="decSpecialProductQuantity">New value for the [SpecialProductQuantity] field in the table.</param>
	Friend Shared Sub Insert(ByVal guidSpecialProductID As System.Guid, ByVal guidSpecialProductSpecialID As System.Guid, ByVal strSpecialProductProductCode As String, ByVal decSpecialProductQuantity As Decimal)
		' The trace object spans the whole method so both catch blocks below can log through it
		' before the exception leaves.
		Using clsTrace As New TraceObject
			Dim strSql As String
			' Column list and VALUES list pair up by position; adding a column means extending
			' both lists and adding a parameter of the same name below.
			strSql = "INSERT INTO [PosSpecialProducts] " &
				"([SpecialProductID], " &
				"[SpecialProductSpecialID], " &
				"[SpecialProductProductCode], " &
				"[SpecialProductQuantity]) " &
				"VALUES (" &
				"@SpecialProductID, " &
				"@SpecialProductSpecialID, " &
				"@SpecialProductProductCode, " &
				"@SpecialProductQuantity)"

			Try
				' This overload owns its connection: it is created from the global connection
				' string and opened here, and the Using disposes it even when the insert throws.
				Using scConnection = New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand = New SqlClient.SqlCommand(strSql, scConnection)
						' Sixty seconds, double the SqlCommand default of thirty, before the
						' statement is abandoned with a timeout error that the catch below wraps.
						scCommand.CommandTimeout = 60
						scCommand.Parameters.Add("@SpecialProductID", SqlDbType.UniqueIdentifier).Value = guidSpecialProductID
						scCommand.Parameters.Add("@SpecialProductSpecialID", SqlDbType.UniqueIdentifier).Value = guidSpecialProductSpecialID
						' A Nothing string is not turned into NULL here: SqlClient treats a
						' parameter whose Value is Nothing as not supplied, so the server rejects
						' the statement and the error is wrapped below.
						scCommand.Parameters.Add("@SpecialProductProductCode", SqlDbType.VarChar).Value = strSpecialProductProductCode
						scCommand.Parameters.Add("@SpecialProductQuantity", SqlDbType.Decimal).Value = decSpecialProductQuantity
						' The affected-row count is discarded; success is signalled only by
						' returning without an exception.
						scCommand.ExecuteNonQuery()
					End Using
					' The explicit Close runs only on success; on failure the enclosing Using
					' still disposes, and so closes, the connection.
					scConnection.Close()
				End Using
			Catch expThreadAbort As System.Threading.ThreadAbortException
				' Caught first so a thread abort is logged and rethrown as itself rather than
				' being wrapped by the general handler that follows.
				clsTrace.Exception(expThreadAbort)
				Throw
			Catch exp As Exception
				clsTrace.Exception(exp)
				' Every other failure, whether from opening the connection, a timeout or an error
				' raised by the server, is logged and rethrown as ApplicationException carrying
				' the original message and the original exception as inner exception.
				Throw New ApplicationException("clsDbPosSpecialProducts.Insert: Error inserting record to table ""PosSpecialProducts"": " & exp.Message, exp)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Inserts a new row in the [PosSpecialProducts] table.
	''' </summary>
	''' <param name="drRow">Description of a dataset record that is inserted optionally including the primary keys.</param>
	Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrPosSpecialProducts)
		' Same statement as the scalar Insert, but all four values, the SpecialProductID key among
		' them, are taken from a clsDrPosSpecialProducts row; none is generated or defaulted here.
		Using clsTrace As New TraceObject
			Dim strSql As String
			strSql = "INSERT INTO [PosSpecialProducts] " &
				"([SpecialProductID], " &
				"[SpecialProductSpecialID], " &
				"[SpecialProductProductCode], " &
				"[SpecialProductQuantity]) " &
				"VALUES (" &
				"@SpecialProductID, " &
				"@SpecialProductSpecialID, " &
				"@SpecialProductProductCode, " &
				"@SpecialProductQuantity)"

			Try
				Using scConnection = New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand = New SqlClient.SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 60
						' Values are read by column name from the row and assigned as Object, so
						' whatever the row holds reaches the server; DBNull.Value, if present, is
						' sent by SqlClient as SQL NULL.
						scCommand.Parameters.Add("@SpecialProductID", SqlDbType.UniqueIdentifier).Value = drRow.Item(FieldNameSpecialProductID)
						scCommand.Parameters.Add("@SpecialProductSpecialID", SqlDbType.UniqueIdentifier).Value = drRow.Item(FieldNameSpecialProductSpecialID)
						scCommand.Parameters.Add("@SpecialProductProductCode", SqlDbType.VarChar).Value = drRow.Item(FieldNameSpecialProductProductCode)
						scCommand.Parameters.Add("@SpecialProductQuantity", SqlDbType.Decimal).Value = drRow.Item(FieldNameSpecialProductQuantity)
						scCommand.ExecuteNonQuery()
					End Using
					scConnection.Close()
				End Using
			Catch expThreadAbort As System.Threading.ThreadAbortException
				clsTrace.Exception(expThreadAbort)
				Throw
			Catch exp As Exception
				clsTrace.Exception(exp)
				Throw New ApplicationException("clsDbPosSpecialProducts.Insert: Error inserting record to table ""PosSpecialProducts"": " & exp.Message, exp)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Inserts a new row in the [PosSpecialProducts] table.
	''' </summary>
	''' <param name="scConnection">Open and available SqlConnection object.</param>
	''' <param name="guidSpecialProductID">New value for the [SpecialProductID] field in the table.</param>
	''' <param name="guidSpecialProductSpecialID">New value for the [SpecialProductSpecialID] field in the table.</param>
	''' <param name="strSpecialProductProductCode">New value for the [SpecialProductProductCode] field in the table.</param>
	''' <param name="decSpecialProductQuantity">New value for the [SpecialProductQuantity] field in the table.</param>
	Friend Shared Sub Insert(ByVal scConnection As SqlClient.SqlConnection, ByVal guidSpecialProductID As System.Guid, ByVal guidSpecialProductSpecialID As System.Guid, ByVal strSpecialProductProductCode As String, ByVal decSpecialProductQuantity As Decimal)
		' Connection-supplied form: the caller passes an already open connection and keeps
		' ownership of it, so nothing here opens, closes or disposes it, which lets several writes
		' share one connection.
		Using clsTrace As New TraceObject
			Dim strSql As String
			strSql = "INSERT INTO [PosSpecialProducts] " &
				"([SpecialProductID], " &
				"[SpecialProductSpecialID], " &
				"[SpecialProductProductCode], " &
				"[SpecialProductQuantity]) " &
				"VALUES (" &
				"@SpecialProductID, " &
				"@SpecialProductSpecialID, " &
				"@SpecialProductProductCode, " &
				"@SpecialProductQuantity)"

			Try
				' Only the command is disposed at the end; the caller's connection stays open for
				' further statements.
				Using scCommand = New SqlClient.SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.Add("@SpecialProductID", SqlDbType.UniqueIdentifier).Value = guidSpecialProductID
					scCommand.Parameters.Add("@SpecialProductSpecialID", SqlDbType.UniqueIdentifier).Value = guidSpecialProductSpecialID
					scCommand.Parameters.Add("@SpecialProductProductCode", SqlDbType.VarChar).Value = strSpecialProductProductCode
					scCommand.Parameters.Add("@SpecialProductQuantity", SqlDbType.Decimal).Value = decSpecialProductQuantity
					scCommand.ExecuteNonQuery()
				End Using
			Catch expThreadAbort As System.Threading.ThreadAbortException
				clsTrace.Exception(expThreadAbort)
				Throw
			Catch exp As Exception
				' Errors are wrapped the same way as in the self-connecting overload, and closing
				' the connection afterwards is left to the caller.
				clsTrace.Exception(exp)
				Throw New ApplicationException("clsDbPosSpecialProducts.Insert: Error inserting record to table ""PosSpecialProducts"": " & exp.Message, exp)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Inserts a new row in the [PosSpecialProducts] table.
	''' </summary>
	''' <param name="scConnection">Open and available SqlConnection object.</param>
	''' <param name="drRow">Description of a dataset record that is inserted optionally including the primary keys.</param>
	Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlClient.SqlConnection, ByVal drRow As clsDrPosSpecialProducts)
		' Row-based insert on a caller-owned open connection, combining the column reading of the
		' first InsertManualKeys with the connection handling of the overload above.
		Using clsTrace As New TraceObject
			Dim strSql As String
			strSql = "INSERT INTO [PosSpecialProducts] " &
				"([SpecialProductID], " &
				"[SpecialProductSpecialID], " &
				"[SpecialProductProductCode], " &
				"[SpecialProductQuantity]) " &
				"VALUES (" &
				"@SpecialProductID, " &
				"@SpecialProductSpecialID, " &
				"@SpecialProductProductCode, " &
				"@SpecialProductQuantity)"

			Try
				Using scCommand = New SqlClient.SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					' Values go in as whatever objects the row returns, so their conversion to
					' UniqueIdentifier, VarChar and Decimal happens only at execution, where a
					' mismatch fails and is wrapped below.
					scCommand.Parameters.Add("@SpecialProductID", SqlDbType.UniqueIdentifier).Value = drRow.Item(FieldNameSpecialProductID)
					scCommand.Parameters.Add("@SpecialProductSpecialID", SqlDbType.UniqueIdentifier).Value = drRow.Item(FieldNameSpecialProductSpecialID)
					scCommand.Parameters.Add("@SpecialProductProductCode", SqlDbType.VarChar).Value = drRow.Item(FieldNameSpecialProductProductCode)
					scCommand.Parameters.Add("@SpecialProductQuantity", SqlDbType.Decimal).Value = drRow.Item(FieldNameSpecialProductQuantity)
					scCommand.ExecuteNonQuery()
				End Using
			Catch expThreadAbort As System.Threading.ThreadAbortException
				clsTrace.Exception(expThreadAbort)
				Throw
			Catch exp As Exception
				clsTrace.Exception(exp)
				Throw New ApplicationException("clsDbPosSpecialProducts.Insert: Error inserting record to table ""PosSpecialProducts"": " & exp.Message, exp)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Inserts a new row in the [PosSpecialProducts] table.
	''' </summary>
	''' <param name="scConnection">Open and available SqlConnection object.</param>
	''' <param name="stTransaction">An SqlTransaction object to be attached to the command object.</param>
	''' <param name="guidSpecialProductID">New value for the [SpecialProductID] field in the table.</param>
	''' <param name="guidSpecialProductSpecialID">New value for the [SpecialProductSpecialID] field in the table.</param>
	''' <param name="strSpecialProductProductCode">New value for the [SpecialProductProductCode] field in the table.</param>
	''' <param name="decSpecialProductQuantity">New value for the [SpecialProductQuantity] field in the table.</param>
	Friend Shared Sub Insert(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidSpecialProductID As System.Guid, ByVal guidSpecialProductSpecialID As System.Guid, ByVal strSpecialProductProductCode As String, ByVal decSpecialProductQuantity As Decimal)
		' Transactional form: the caller's connection and transaction are both handed to the
		' command, so the insert becomes permanent only when the caller commits and is undone if
		' the caller rolls back.
		Using clsTrace As New TraceObject
			Dim strSql As String
			strSql = "INSERT INTO [PosSpecialProducts] " &
				"([SpecialProductID], " &
				"[SpecialProductSpecialID], " &
				"[SpecialProductProductCode], " &
				"[SpecialProductQuantity]) " &
				"VALUES (" &
				"@SpecialProductID, " &
				"@SpecialProductSpecialID, " &
				"@SpecialProductProductCode, " &
				"@SpecialProductQuantity)"

			Try
				' SqlClient requires a command on a connection with a pending local transaction to
				' carry that transaction; passing stTransaction here satisfies that, and it has to
				' belong to scConnection.
				Using scCommand = New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.Add("@SpecialProductID", SqlDbType.UniqueIdentifier).Value = guidSpecialProductID
					scCommand.Parameters.Add("@SpecialProductSpecialID", SqlDbType.UniqueIdentifier).Value = guidSpecialProductSpecialID
					scCommand.Parameters.Add("@SpecialProductProductCode", SqlDbType.VarChar).Value = strSpecialProductProductCode
					scCommand.Parameters.Add("@SpecialProductQuantity", SqlDbType.Decimal).Value = decSpecialProductQuantity
					scCommand.ExecuteNonQuery()
				End Using
			Catch expThreadAbort As System.Threading.ThreadAbortException
				clsTrace.Exception(expThreadAbort)
				Throw
			Catch exp As Exception
				clsTrace.Exception(exp)
				' A failure is wrapped, but the transaction is neither committed nor rolled back
				' here; deciding that after the exception is the caller's job.
				Throw New ApplicationException("clsDbPosSpecialProducts.Insert: Error inserting record to table ""PosSpecialProducts"": " & exp.Message, exp)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Inserts a new row in the [PosSpecialProducts] table.
	''' </summary>
	''' <param name="scConnection">Open and available SqlConnection object.</param>
	''' <param name="stTransaction">An SqlTransaction object to be attached to the command object.</param>
	''' <param name="drRow">Description of a dataset record that is inserted optionally including the primary keys.</param>
	Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal drRow As clsDrPosSpecialProducts)
		' Transactional row-based insert: values come from the row, connection and transaction
		' from the caller, with the same ownership rules as the overload above.
		Using clsTrace As New TraceObject
			Dim strSql As String
			strSql = "INSERT INTO [PosSpecialProducts] " &
				"([SpecialProductID], " &
				"[SpecialProductSpecialID], " &
				"[SpecialProductProductCode], " &
				"[SpecialProductQuantity]) " &
				"VALUES (" &
				"@SpecialProductID, " &
				"@SpecialProductSpecialID, " &
				"@SpecialProductProductCode, " &
				"@SpecialProductQuantity)"

			Try
				Using scCommand = New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.Add("@SpecialProductID", SqlDbType.UniqueIdentifier).Value = drRow.Item(FieldNameSpecialProductID)
					scCommand.Parameters.Add("@SpecialProductSpecialID", SqlDbType.UniqueIdentifier).Value = drRow.Item(FieldNameSpecialProductSpecialID)
					scCommand.Parameters.Add("@SpecialProductProductCode", SqlDbType.VarChar).Value = drRow.Item(FieldNameSpecialProductProductCode)
					scCommand.Parameters.Add("@SpecialProductQuantity", SqlDbType.Decimal).Value = drRow.Item(FieldNameSpecialProductQuantity)
					scCommand.ExecuteNonQuery()
				End Using
			Catch expThreadAbort As System.Threading.ThreadAbortException
				clsTrace.Exception(expThreadAbort)
				Throw
			Catch exp As Exception
				clsTrace.Exception(exp)
				Throw New ApplicationException("clsDbPosSpecialProducts.Insert: Error inserting record to table ""PosSpecialProducts"": " & exp.Message, exp)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Updates a record in the [PosSpecialProducts] table.
	''' </summary>
	''' <param name="guidSpecialProductID">Primary Key</param>
	''' <param name="guidSpecialProductSpecialID">New value for field SpecialProductSpecialID.</param>
	''' <param name="strSpecialProductProductCode">New value for field SpecialProductProductCode.</param>
	''' <param name="decSpecialProductQuantity">New value for field SpecialProductQuantity.</param>
	Friend Shared Sub Update(ByVal guidSpecialProductID As System.Guid, ByVal guidSpecialProductSpecialID As System.Guid, ByVal strSpecialProductProductCode As String, ByVal decSpecialProductQuantity As Decimal)

		' Self-connecting update of all three non-key columns of one row, located by
		' guidSpecialProductID.
		Using clsTrace As New TraceObject
			Dim strSql As String
			' SpecialProductID appears only in WHERE, so this statement never changes a row's key.
			strSql = "UPDATE [PosSpecialProducts] " &
				"SET [SpecialProductSpecialID] = @SpecialProductSpecialID, " &
				"[SpecialProductProductCode] = @SpecialProductProductCode, " &
				"[SpecialProductQuantity] = @SpecialProductQuantity " &
				"WHERE [SpecialProductID] = @SpecialProductID"
			Try
				Using scConnection = New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand = New SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 60
						' SqlClient matches text-command parameters by name, not position, so the
						' key may be added first even though it appears last in the SQL.
						scCommand.Parameters.Add("@SpecialProductID", SqlDbType.UniqueIdentifier).Value = guidSpecialProductID
						scCommand.Parameters.Add("@SpecialProductSpecialID", SqlDbType.UniqueIdentifier).Value = guidSpecialProductSpecialID
						scCommand.Parameters.Add("@SpecialProductProductCode", SqlDbType.VarChar).Value = strSpecialProductProductCode
						scCommand.Parameters.Add("@SpecialProductQuantity", SqlDbType.Decimal).Value = decSpecialProductQuantity
						' If no row has the given key, ExecuteNonQuery reports zero rows and,
						' since that count is ignored, the call returns normally with nothing
						' changed.
						scCommand.ExecuteNonQuery()
					End Using
					scConnection.Close()
				End Using
			Catch expThreadAbort As System.Threading.ThreadAbortException
				clsTrace.Exception(expThreadAbort)
				Throw
			Catch exp As Exception
				clsTrace.Exception(exp)
				Throw New ApplicationException("clsDbPosSpecialProducts.Update: Error updating record in table ""PosSpecialProducts"": " & exp.Message, exp)
			End Try
		End Using

	End Sub
	''' <summary>
	''' Updates a record in the [PosSpecialProducts] table.
	''' </summary>
	''' <param name="drRow">Description of a dataset record that is updated.</param>
	Friend Shared Sub Update(ByVal drRow As clsDrPosSpecialProducts)

		' Row-based update: the key in the WHERE clause and the new values all come from the same
		' row, so the row's own SpecialProductID decides which record is overwritten.
		Using clsTrace As New TraceObject
			Dim strSql As String
			strSql = "UPDATE [PosSpecialProducts] " &
				"SET [SpecialProductSpecialID] = @SpecialProductSpecialID, " &
				"[SpecialProductProductCode] = @SpecialProductProductCode, " &
				"[SpecialProductQuantity] = @SpecialProductQuantity " &
				"WHERE [SpecialProductID] = @SpecialProductID"
			Try
				Using scConnection = New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand = New SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.Add("@SpecialProductID", SqlDbType.UniqueIdentifier).Value = drRow.Item(FieldNameSpecialProductID)
						scCommand.Parameters.Add("@SpecialProductSpecialID", SqlDbType.UniqueIdentifier).Value = drRow.Item(FieldNameSpecialProductSpecialID)
						scCommand.Parameters.Add("@SpecialProductProductCode", SqlDbType.VarChar).Value = drRow.Item(FieldNameSpecialProductProductCode)
						scCommand.Parameters.Add("@SpecialProductQuantity", SqlDbType.Decimal).Value = drRow.Item(FieldNameSpecialProductQuantity)
						scCommand.ExecuteNonQuery()
					End Using
					scConnection.Close()
				End Using
			Catch expThreadAbort As System.Threading.ThreadAbortException
				clsTrace.Exception(expThreadAbort)
				Throw
			Catch exp As Exception
				clsTrace.Exception(exp)
				Throw New ApplicationException("clsDbPosSpecialProducts.Update: Error updating record in table ""PosSpecialProducts"": " & exp.Message, exp)
			End Try
		End Using

	End Sub
	''' <summary>
	''' Updates a record in the [PosSpecialProducts] table.
	''' </summary>
	''' <param name="guidSpecialProductID">Primary Key.</param>
	''' <param name="aspParams">An array of SQL parameters for all or selected columns.</param>
	Friend Shared Sub Update(ByVal guidSpecialProductID As System.Guid, ByVal ParamArray aspParams() As SqlParameter)

		' Partial update: only the columns for which the caller passes a parameter are set, each
		' column named after its parameter.
		Using clsTrace As New TraceObject
			Dim strSql As String
			' Collects one "column = @parameter" fragment per supplied parameter, in the order
			' given.
			Dim lstriParams As New List(Of String)
			' The loop sits inside Try, so a bad parameter name is also logged and reaches the
			' caller wrapped in ApplicationException.
			Try
				For Each spParam As SqlParameter In aspParams
					' The leading @ is needed because the same name serves both as the SQL
					' parameter reference and, with the @ removed, as the column name.
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' TrimStart strips every leading @, so @SpecialProductQuantity yields
					' [SpecialProductQuantity] = @SpecialProductQuantity; each parameter name
					' therefore has to match a column of the table exactly.
					lstriParams.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
				Next
				' With @SpecialProductProductCode and @SpecialProductQuantity the text becomes
				' UPDATE [PosSpecialProducts] SET [SpecialProductProductCode] =
				' @SpecialProductProductCode, [SpecialProductQuantity] = @SpecialProductQuantity
				' WHERE [SpecialProductID] = @SpecialProductID; with no parameters the SET list is
				' empty and the server rejects the statement, which comes back wrapped.
				strSql = "UPDATE [PosSpecialProducts] " &
					"SET " & String.Join(", ", lstriParams.ToArray) & " " &
					"WHERE [SpecialProductID] = @SpecialProductID"
				Using scConnection = New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand = New SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 60
						' The key parameter is added by this method, so callers pass only the
						' columns to change; a caller-supplied @SpecialProductID would also put
						' the key into the SET list.
						scCommand.Parameters.Add("@SpecialProductID", SqlDbType.UniqueIdentifier).Value = guidSpecialProductID
						' The caller's SqlParameter objects are added as they are, so their own
						' SqlDbType, size and value are what the server receives.
						scCommand.Parameters.AddRange(aspParams)
						scCommand.ExecuteNonQuery()
					End Using
					scConnection.Close()
				End Using
			Catch expThreadAbort As System.Threading.ThreadAbortException
				clsTrace.Exception(expThreadAbort)
				Throw
			Catch exp As Exception
				clsTrace.Exception(exp)
				Throw New ApplicationException("clsDbPosSpecialProducts.Update: Error updating record in table ""PosSpecialProducts"": " & exp.Message, exp)
			End Try
		End Using

	End Sub
	''' <summary>
	''' Updates a record in the [PosSpecialProducts] table.
	''' </summary>
	''' <param name="scConnection">Open and available SqlConnection object.</param>
	''' <param name="guidSpecialProductID">Primary Key</param>
	''' <param name="guidSpecialProductSpecialID">New value for field SpecialProductSpecialID.</param>
	''' <param name="strSpecialProductProductCode">New value for field SpecialProductProductCode.</param>
	''' <param name="decSpecialProductQuantity">New value for field SpecialProductQuantity.</param>
	Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal guidSpecialProductID As System.Guid, ByVal guidSpecialProductSpecialID As System.Guid, ByVal strSpecialProductProductCode As String, ByVal decSpecialProductQuantity As Decimal)

		' Caller-connection update of all three non-key columns; the connection has to be open
		' already and stays open afterwards.
		Using clsTrace As New TraceObject
			Dim strSql As String
			strSql = "UPDATE [PosSpecialProducts] " &
				"SET [SpecialProductSpecialID] = @SpecialProductSpecialID, " &
				"[SpecialProductProductCode] = @SpecialProductProductCode, " &
				"[SpecialProductQuantity] = @SpecialProductQuantity " &
				"WHERE [SpecialProductID] = @SpecialProductID"
			Try
				Using scCommand = New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.Add("@SpecialProductID", SqlDbType.UniqueIdentifier).Value = guidSpecialProductID
					scCommand.Parameters.Add("@SpecialProductSpecialID", SqlDbType.UniqueIdentifier).Value = guidSpecialProductSpecialID
					scCommand.Parameters.Add("@SpecialProductProductCode", SqlDbType.VarChar).Value = strSpecialProductProductCode
					scCommand.Parameters.Add("@SpecialProductQuantity", SqlDbType.Decimal).Value = decSpecialProductQuantity
					scCommand.ExecuteNonQuery()
				End Using
			Catch expThreadAbort As System.Threading.ThreadAbortException
				clsTrace.Exception(expThreadAbort)
				Throw
			Catch exp As Exception
				clsTrace.Exception(exp)
				Throw New ApplicationException("clsDbPosSpecialProducts.Update: Error updating record in table ""PosSpecialProducts"": " & exp.Message, exp)
			End Try
		End Using

	End Sub
	''' <summary>
	''' Updates a record in the [PosSpecialProducts] table.
	''' </summary>
	''' <param name="scConnection">Open and available SqlConnection object.</param>
	''' <param name="drRow">Description of a dataset record that is updated.</param>
	Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal drRow As clsDrPosSpecialProducts)

		' Row-based update on the caller's open connection; the row supplies both the key and the
		' new values.
		Using clsTrace As New TraceObject
			Dim strSql As String
			strSql = "UPDATE [PosSpecialProducts] " &
				"SET [SpecialProductSpecialID] = @SpecialProductSpecialID, " &
				"[SpecialProductProductCode] = @SpecialProductProductCode, " &
				"[SpecialProductQuantity] = @SpecialProductQuantity " &
				"WHERE [SpecialProductID] = @SpecialProductID"
			Try
				Using scCommand = New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.Add("@SpecialProductID", SqlDbType.UniqueIdentifier).Value = drRow.Item(FieldNameSpecialProductID)
					scCommand.Parameters.Add("@SpecialProductSpecialID", SqlDbType.UniqueIdentifier).Value = drRow.Item(FieldNameSpecialProductSpecialID)
					scCommand.Parameters.Add("@SpecialProductProductCode", SqlDbType.VarChar).Value = drRow.Item(FieldNameSpecialProductProductCode)
					scCommand.Parameters.Add("@SpecialProductQuantity", SqlDbType.Decimal).Value = drRow.Item(FieldNameSpecialProductQuantity)
					scCommand.ExecuteNonQuery()
				End Using
			Catch expThreadAbort As System.Threading.ThreadAbortException
				clsTrace.Exception(expThreadAbort)
				Throw
			Catch exp As Exception
				clsTrace.Exception(exp)
				Throw New ApplicationException("clsDbPosSpecialProducts.Update: Error updating record in table ""PosSpecialProducts"": " & exp.Message, exp)
			End Try
		End Using

	End Sub
	''' <summary>
	''' Updates a record in the [PosSpecialProducts] table.
	''' </summary>
	''' <param name="scConnection">Open and available SqlConnection object.</param>
	''' <param name="guidSpecialProductID">Primary Key.</param>
	''' <param name="aspParams">An array of SQL parameters for all or selected columns.</param>
	Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal guidSpecialProductID As System.Guid, ByVal ParamArray aspParams() As SqlParameter)

		' Partial update on the caller's open connection, building its SET list from the parameter
		' names exactly as the self-connecting ParamArray overload does.
		Using clsTrace As New TraceObject
			Dim strSql As String
			Dim lstriParams As New List(Of String)
			Try
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					lstriParams.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
				Next
				strSql = "UPDATE [PosSpecialProducts] " &
					"SET " & String.Join(", ", lstriParams.ToArray) & " " &
					"WHERE [SpecialProductID] = @SpecialProductID"
				Using scCommand = New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.Add("@SpecialProductID", SqlDbType.UniqueIdentifier).Value = guidSpecialProductID
					scCommand.Parameters.AddRange(aspParams)

					' A column name taken from a parameter that is not in the table surfaces here
					' as a server error and is wrapped below.
					scCommand.ExecuteNonQuery()
				End Using
			Catch expThreadAbort As System.Threading.ThreadAbortException
				clsTrace.Exception(expThreadAbort)
				Throw
			Catch exp As Exception
				clsTrace.Exception(exp)
				Throw New ApplicationException("clsDbPosSpecialProducts.Update: Error updating record in table ""PosSpecialProducts"": " & exp.Message, exp)
			End Try
		End Using

	End Sub
	''' <summary>
	''' Updates a record in the [PosSpecialProducts] table.
	''' </summary>
	''' <param name="scConnection">Open and available SqlConnection object.</param>
	''' <param name="stTransaction">An SqlTransaction object to be attached to the command object.</param>
	''' <param name="guidSpecialProductID">Primary Key</param>
	''' <param name="guidSpecialProductSpecialID">New value for field SpecialProductSpecialID.</param>
	''' <param name="strSpecialProductProductCode">New value for field SpecialProductProductCode.</param>
	''' <param name="decSpecialProductQuantity">New value for field SpecialProductQuantity.</param>
	Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidSpecialProductID As System.Guid, ByVal guidSpecialProductSpecialID As System.Guid, ByVal strSpecialProductProductCode As String, ByVal decSpecialProductQuantity As Decimal)

		' Transactional full update on the caller's open connection and pending transaction,
		' overwriting all three non-key columns for the given key.
		Using clsTrace As New TraceObject
			Dim strSql As String
			strSql = "UPDATE [PosSpecialProducts] " &
				"SET [SpecialProductSpecialID] = @SpecialProductSpecialID, " &
				"[SpecialProductProductCode] = @SpecialProductProductCode, " &
				"[SpecialProductQuantity] = @SpecialProductQuantity " &
				"WHERE [SpecialProductID] = @SpecialProductID"
			Try
				' The command joins the caller's transaction, so the change is undone if the
				' caller rolls back; committing is likewise left to the caller.
				Using scCommand = New SqlCommand(strSql, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.Add("@SpecialProductID", SqlDbType.UniqueIdentifier).Value = guidSpecialProductID
					scCommand.Parameters.Add("@SpecialProductSpecialID", SqlDbType.UniqueIdentifier).Value = guidSpecialProductSpecialID
					scCommand.Parameters.Add("@SpecialProductProductCode", SqlDbType.VarChar).Value = strSpecialProductProductCode
					scCommand.Parameters.Add("@SpecialProductQuantity", SqlDbType.Decimal).Value = decSpecialProductQuantity
					scCommand.ExecuteNonQuery()
				End Using
			Catch expThreadAbort As System.Threading.ThreadAbortException
				clsTrace.Exception(expThreadAbort)
				Throw
			Catch exp As Exception
				clsTrace.Exception(exp)
				' On failure the transaction is left pending, and the caller decides whether to
				' roll it back.
				Throw New ApplicationException("clsDbPosSpecialProducts.Update: Error updating record in table ""PosSpecialProducts"": " & exp.Message, exp)
			End Try
		End Using

	End Sub

End Class

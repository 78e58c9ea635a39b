' Inserts rows into the PosMarkdowns table through twelve shared routines. They vary in who
' supplies the connection (one opened here from modGlobals.g_strConnectionString, a caller's open
' connection, or a caller's connection plus transaction), in where the values come from (separate
' arguments or a clsDrPosMarkdowns row read through the field-name constants), and in whether
' POSMarkdownID is sent or left to the database. The auto-key routines follow the insert with
' SELECT @@Identity on the same connection to read back the new key, returning it or storing it in
' the row. Each routine runs inside a TraceObject, passes exceptions to it, rethrows a
' ThreadAbortException as itself and wraps any other failure in an ApplicationException that keeps
' the original as its inner exception.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosMarkdowns
    ''' <summary>
    ''' Column names and SQL types of PosMarkdowns. The row-based routines use the name constants as
    ''' keys into clsDrPosMarkdowns, so each one must match the row's column name. The parameter Add
    ''' calls spell their SqlDbType values directly rather than using the type constants, so a
    ''' column type change has to be made in both places.
    ''' </summary>
    Public Const FieldNamePOSMarkdownID As String = "POSMarkdownID"
    Public Const FieldTypePOSMarkdownID As SqlDbType = SqlDbType.Int
    Public Const FieldNamePOSMarkdownName As String = "POSMarkdownName"
    Public Const FieldTypePOSMarkdownName As SqlDbType = SqlDbType.NVarChar
    Public Const FieldNamePOSMarkdownType As String = "POSMarkdownType"
    Public Const FieldTypePOSMarkdownType As SqlDbType = SqlDbType.Int
    Public Const FieldNamePOSMarkdownAmount As String = "POSMarkdownAmount"
    Public Const FieldTypePOSMarkdownAmount As SqlDbType = SqlDbType.Decimal
    Public Const FieldNamePOSMarkdownEnabled As String = "POSMarkdownEnabled"
    Public Const FieldTypePOSMarkdownEnabled As SqlDbType = SqlDbType.Bit

	Friend Shared Function Insert(ByVal strPOSMarkdownName As String, ByVal intPOSMarkdownType As Integer, ByVal decPOSMarkdownAmount As Decimal, ByVal blnPOSMarkdownEnabled As Boolean) As Integer

		' The TraceObject wraps the whole body, including the Return, so it is disposed on both
		' the normal path and the exception path.
		Using clsTracer As New modPerformance.TraceObject
			Dim strSQL As String
			Dim intIdentity As Integer

			Try
				strSQL = "INSERT INTO [PosMarkdowns] ([POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled]) VALUES (@POSMarkdownName, @POSMarkdownType, @POSMarkdownAmount, @POSMarkdownEnabled)"
				' The connection is opened here and disposed at the end of the Using block, so
				' every call pays for its own open and closes before returning, even on failure.
				Using Connection As New System.Data.SqlClient.SqlConnection(modGlobals.g_strConnectionString)
					Connection.Open()
					Using Command As New System.Data.SqlClient.SqlCommand(strSQL, Connection)
						' SqlCommand timeouts are in seconds, so a statement running past one
						' minute raises a SqlException that the general handler below wraps.
						Command.CommandTimeout = 60
						' A Nothing name leaves this parameter with no value, which SqlClient
						' treats as not supplied, so the INSERT fails and the error surfaces as
						' the wrapped ApplicationException.
						Command.Parameters.Add("@POSMarkdownName", System.Data.SqlDbType.NVarChar).Value = CType(strPOSMarkdownName, String)
						Command.Parameters.Add("@POSMarkdownType", System.Data.SqlDbType.Int).Value = CType(intPOSMarkdownType, Integer)
						Command.Parameters.Add("@POSMarkdownAmount", System.Data.SqlDbType.Decimal).Value = CType(decPOSMarkdownAmount, Decimal)
						Command.Parameters.Add("@POSMarkdownEnabled", System.Data.SqlDbType.Bit).Value = CType(blnPOSMarkdownEnabled, Boolean)
						Command.ExecuteNonQuery()
					End Using
					' @@Identity returns the last identity value produced on this connection, so
					' it has to run on the same open connection, after the INSERT has finished and
					' before the Using block closes it.
					Using cmdCommand As New System.Data.SqlClient.SqlCommand("SELECT @@Identity", Connection)
						cmdCommand.CommandTimeout = 60
						' @@Identity comes back as a numeric value and CType narrows it to Int32.
						' If the INSERT produced no identity, the scalar is DBNull and the cast
						' throws, which the general handler wraps.
						intIdentity = CType(cmdCommand.ExecuteScalar, System.Int32)
					End Using
					Connection.Close()
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				clsTracer.Exception(exThreadAbort)
				Throw
			Catch ex As System.Exception
				clsTracer.Exception(ex)
				Throw New System.ApplicationException("clsDbPosMarkdowns.Insert: Error inserting record to table ""PosMarkdowns"": " & ex.Message, ex)
			End Try

			' Reached only when no exception was thrown, so intIdentity always holds the key read
			' back from @@Identity.
			Return intIdentity

		End Using

	End Function

	''' <summary>
	''' Inserts one row on a private connection with a POSMarkdownID supplied by the caller, and
	''' returns nothing. If POSMarkdownID is an identity column, SQL Server rejects explicit values
	''' unless IDENTITY_INSERT is on for the table in that session.
	''' </summary>
	Friend Shared Sub Insert(ByVal intPOSMarkdownID As Integer, ByVal strPOSMarkdownName As String, ByVal intPOSMarkdownType As Integer, ByVal decPOSMarkdownAmount As Decimal, ByVal blnPOSMarkdownEnabled As Boolean)

		Using clsTracer As New modPerformance.TraceObject
			Dim strSQL As String

			Try
				strSQL = "INSERT INTO [PosMarkdowns] ([POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled]) VALUES (@POSMarkdownID, @POSMarkdownName, @POSMarkdownType, @POSMarkdownAmount, @POSMarkdownEnabled)"
				Using Connection As New System.Data.SqlClient.SqlConnection(modGlobals.g_strConnectionString)
					Connection.Open()
					Using Command As New System.Data.SqlClient.SqlCommand(strSQL, Connection)
						Command.CommandTimeout = 60
						' A POSMarkdownID that is already in use makes the INSERT fail if the
						' column carries a unique or key constraint. That failure reaches the
						' caller as the wrapped ApplicationException.
						Command.Parameters.Add("@POSMarkdownID", System.Data.SqlDbType.Int).Value = CType(intPOSMarkdownID, Integer)
						Command.Parameters.Add("@POSMarkdownName", System.Data.SqlDbType.NVarChar).Value = CType(strPOSMarkdownName, String)
						Command.Parameters.Add("@POSMarkdownType", System.Data.SqlDbType.Int).Value = CType(intPOSMarkdownType, Integer)
						Command.Parameters.Add("@POSMarkdownAmount", System.Data.SqlDbType.Decimal).Value = CType(decPOSMarkdownAmount, Decimal)
						Command.Parameters.Add("@POSMarkdownEnabled", System.Data.SqlDbType.Bit).Value = CType(blnPOSMarkdownEnabled, Boolean)
						Command.ExecuteNonQuery()
					End Using
					Connection.Close()
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				clsTracer.Exception(exThreadAbort)
				Throw
			Catch ex As System.Exception
				clsTracer.Exception(ex)
				Throw New System.ApplicationException("clsDbPosMarkdowns.Insert: Error inserting record to table ""PosMarkdowns"": " & ex.Message, ex)
			End Try

		End Using

	End Sub

	''' <summary>
	''' Row-based counterpart of the auto-key Insert on a private connection. It reads name, type,
	''' amount and enabled flag from drRow, then writes the generated key back into the row's
	''' POSMarkdownID column, so the caller's row object is changed in place.
	''' </summary>
	Friend Shared Sub InsertAutoKeys(ByVal drRow As clsDrPosMarkdowns)

		Using clsTracer As New modPerformance.TraceObject
			Dim strSQL As String

			Try
				strSQL = "INSERT INTO [PosMarkdowns] ([POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled]) VALUES (@POSMarkdownName, @POSMarkdownType, @POSMarkdownAmount, @POSMarkdownEnabled)"
				Using Connection As New System.Data.SqlClient.SqlConnection(modGlobals.g_strConnectionString)
					Connection.Open()
					Using Command As New System.Data.SqlClient.SqlCommand(strSQL, Connection)
						Command.CommandTimeout = 60
						' Values are taken from the row by the field-name constants and assigned
						' to the parameters without conversion, so the row must hold values that
						' SqlClient can convert to the declared SqlDbType.
						Command.Parameters.Add("@POSMarkdownName", System.Data.SqlDbType.NVarChar).Value = drRow(FieldNamePOSMarkdownName)
						Command.Parameters.Add("@POSMarkdownType", System.Data.SqlDbType.Int).Value = drRow(FieldNamePOSMarkdownType)
						Command.Parameters.Add("@POSMarkdownAmount", System.Data.SqlDbType.Decimal).Value = drRow(FieldNamePOSMarkdownAmount)
						Command.Parameters.Add("@POSMarkdownEnabled", System.Data.SqlDbType.Bit).Value = drRow(FieldNamePOSMarkdownEnabled)
						Command.ExecuteNonQuery()
					End Using
					Using cmdCommand As New System.Data.SqlClient.SqlCommand("SELECT @@Identity", Connection)
						cmdCommand.CommandTimeout = 60
						' The scalar is stored as ExecuteScalar returns it, with no cast to
						' Integer as in Insert, so any conversion is left to the row's indexer. No
						' key is stored if the INSERT throws.
						drRow(FieldNamePOSMarkdownID) = cmdCommand.ExecuteScalar
					End Using
					Connection.Close()
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				clsTracer.Exception(exThreadAbort)
				Throw
			Catch ex As System.Exception
				clsTracer.Exception(ex)
				Throw New System.ApplicationException("clsDbPosMarkdowns.InsertAutoKeys: Error inserting record to table ""PosMarkdowns"": " & ex.Message, ex)
			End Try

		End Using

	End Sub

	''' <summary>
	''' Row-based insert on a private connection that sends the row's own POSMarkdownID, so the row
	''' must already hold the key before the call. Nothing is written back to the row.
	''' </summary>
	Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrPosMarkdowns)

		Using clsTracer As New modPerformance.TraceObject
			Dim strSQL As String

			Try
				strSQL = "INSERT INTO [PosMarkdowns] ([POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled]) VALUES (@POSMarkdownID, @POSMarkdownName, @POSMarkdownType, @POSMarkdownAmount, @POSMarkdownEnabled)"
				Using Connection As New System.Data.SqlClient.SqlConnection(modGlobals.g_strConnectionString)
					Connection.Open()
					Using Command As New System.Data.SqlClient.SqlCommand(strSQL, Connection)
						Command.CommandTimeout = 60
						' The key is read from the row as it stands. The same identity-column and
						' duplicate-key rules apply as for the explicit-ID Insert.
						Command.Parameters.Add("@POSMarkdownID", System.Data.SqlDbType.Int).Value = drRow(FieldNamePOSMarkdownID)
						Command.Parameters.Add("@POSMarkdownName", System.Data.SqlDbType.NVarChar).Value = drRow(FieldNamePOSMarkdownName)
						Command.Parameters.Add("@POSMarkdownType", System.Data.SqlDbType.Int).Value = drRow(FieldNamePOSMarkdownType)
						Command.Parameters.Add("@POSMarkdownAmount", System.Data.SqlDbType.Decimal).Value = drRow(FieldNamePOSMarkdownAmount)
						Command.Parameters.Add("@POSMarkdownEnabled", System.Data.SqlDbType.Bit).Value = drRow(FieldNamePOSMarkdownEnabled)
						Command.ExecuteNonQuery()
					End Using
					Connection.Close()
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				clsTracer.Exception(exThreadAbort)
				Throw
			Catch ex As System.Exception
				clsTracer.Exception(ex)
				Throw New System.ApplicationException("clsDbPosMarkdowns.Insert: Error inserting record to table ""PosMarkdowns"": " & ex.Message, ex)
			End Try

		End Using

	End Sub


	''' <summary>
	''' Same insert-and-read-identity sequence as the first Insert, but on a connection the caller
	''' owns. The connection must already be open, because neither command opens it, and it is left
	''' open afterwards.
	''' </summary>
	Friend Shared Function Insert(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal strPOSMarkdownName As String, ByVal intPOSMarkdownType As Integer, ByVal decPOSMarkdownAmount As Decimal, ByVal blnPOSMarkdownEnabled As Boolean) As Integer

		Using clsTracer As New modPerformance.TraceObject
			Dim strSQL As String
			Dim intIdentity As Integer

			Try
				strSQL = "INSERT INTO [PosMarkdowns] ([POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled]) VALUES (@POSMarkdownName, @POSMarkdownType, @POSMarkdownAmount, @POSMarkdownEnabled)"
				' If the caller's connection has a pending local transaction, SqlClient refuses a
				' command that is not enlisted in it; use the overloads that take the transaction
				' in that case.
				Using Command As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
					Command.CommandTimeout = 60
					Command.Parameters.Add("@POSMarkdownName", System.Data.SqlDbType.NVarChar).Value = CType(strPOSMarkdownName, String)
					Command.Parameters.Add("@POSMarkdownType", System.Data.SqlDbType.Int).Value = CType(intPOSMarkdownType, Integer)
					Command.Parameters.Add("@POSMarkdownAmount", System.Data.SqlDbType.Decimal).Value = CType(decPOSMarkdownAmount, Decimal)
					Command.Parameters.Add("@POSMarkdownEnabled", System.Data.SqlDbType.Bit).Value = CType(blnPOSMarkdownEnabled, Boolean)
					Command.ExecuteNonQuery()
				End Using
				' The identity read shares the caller's connection. Any other statement the caller
				' runs on that connection between calls can change what @@Identity reports, so the
				' two commands stay back to back here.
				Using cmdCommand As New System.Data.SqlClient.SqlCommand("SELECT @@Identity", scConnection)
					cmdCommand.CommandTimeout = 60
					intIdentity = CType(cmdCommand.ExecuteScalar, System.Int32)
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				clsTracer.Exception(exThreadAbort)
				Throw
			Catch ex As System.Exception
				clsTracer.Exception(ex)
				Throw New System.ApplicationException("clsDbPosMarkdowns.Insert: Error inserting record to table ""PosMarkdowns"": " & ex.Message, ex)
			End Try

			Return intIdentity

		End Using

	End Function

	''' <summary>
	''' Explicit-ID insert on the caller's open connection. The connection is neither opened nor
	''' closed here, and the identity-column and duplicate-key rules of the private-connection
	''' version apply.
	''' </summary>
	Friend Shared Sub Insert(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal intPOSMarkdownID As Integer, ByVal strPOSMarkdownName As String, ByVal intPOSMarkdownType As Integer, ByVal decPOSMarkdownAmount As Decimal, ByVal blnPOSMarkdownEnabled As Boolean)

		Using clsTracer As New modPerformance.TraceObject
			Dim strSQL As String

			Try
				strSQL = "INSERT INTO [PosMarkdowns] ([POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled]) VALUES (@POSMarkdownID, @POSMarkdownName, @POSMarkdownType, @POSMarkdownAmount, @POSMarkdownEnabled)"
				Using Command As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
					Command.CommandTimeout = 60
					Command.Parameters.Add("@POSMarkdownID", System.Data.SqlDbType.Int).Value = CType(intPOSMarkdownID, Integer)
					Command.Parameters.Add("@POSMarkdownName", System.Data.SqlDbType.NVarChar).Value = CType(strPOSMarkdownName, String)
					Command.Parameters.Add("@POSMarkdownType", System.Data.SqlDbType.Int).Value = CType(intPOSMarkdownType, Integer)
					Command.Parameters.Add("@POSMarkdownAmount", System.Data.SqlDbType.Decimal).Value = CType(decPOSMarkdownAmount, Decimal)
					Command.Parameters.Add("@POSMarkdownEnabled", System.Data.SqlDbType.Bit).Value = CType(blnPOSMarkdownEnabled, Boolean)
					Command.ExecuteNonQuery()
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				clsTracer.Exception(exThreadAbort)
				Throw
			Catch ex As System.Exception
				clsTracer.Exception(ex)
				Throw New System.ApplicationException("clsDbPosMarkdowns.Insert: Error inserting record to table ""PosMarkdowns"": " & ex.Message, ex)
			End Try

		End Using

	End Sub

	Friend Shared Sub InsertAutoKeys(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal drRow As clsDrPosMarkdowns)

		Using clsTracer As New modPerformance.TraceObject
			Dim strSQL As String

			Try
				strSQL = "INSERT INTO [PosMarkdowns] ([POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled]) VALUES (@POSMarkdownName, @POSMarkdownType, @POSMarkdownAmount, @POSMarkdownEnabled)"
				Using Command As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
					Command.CommandTimeout = 60
					Command.Parameters.Add("@POSMarkdownName", System.Data.SqlDbType.NVarChar).Value = drRow(FieldNamePOSMarkdownName)
					Command.Parameters.Add("@POSMarkdownType", System.Data.SqlDbType.Int).Value = drRow(FieldNamePOSMarkdownType)
					Command.Parameters.Add("@POSMarkdownAmount", System.Data.SqlDbType.Decimal).Value = drRow(FieldNamePOSMarkdownAmount)
					Command.Parameters.Add("@POSMarkdownEnabled", System.Data.SqlDbType.Bit).Value = drRow(FieldNamePOSMarkdownEnabled)
					Command.ExecuteNonQuery()
				End Using
				' Runs on the caller's connection right after the INSERT, so the value read is the
				' key that INSERT produced.
				Using cmdCommand As New System.Data.SqlClient.SqlCommand("SELECT @@Identity", scConnection)
					cmdCommand.CommandTimeout = 60
					drRow(FieldNamePOSMarkdownID) = cmdCommand.ExecuteScalar
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				clsTracer.Exception(exThreadAbort)
				Throw
			Catch ex As System.Exception
				clsTracer.Exception(ex)
				Throw New System.ApplicationException("clsDbPosMarkdowns.InsertAutoKeys: Error inserting record to table ""PosMarkdowns"": " & ex.Message, ex)
			End Try

		End Using

	End Sub

	''' <summary>
	''' Row-based explicit-ID insert on the caller's open connection. The row must already carry
	''' POSMarkdownID, and the row is not modified.
	''' </summary>
	Friend Shared Sub InsertManualKeys(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal drRow As clsDrPosMarkdowns)

		Using clsTracer As New modPerformance.TraceObject
			Dim strSQL As String

			Try
				strSQL = "INSERT INTO [PosMarkdowns] ([POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled]) VALUES (@POSMarkdownID, @POSMarkdownName, @POSMarkdownType, @POSMarkdownAmount, @POSMarkdownEnabled)"
				Using Command As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
					Command.CommandTimeout = 60
					Command.Parameters.Add("@POSMarkdownID", System.Data.SqlDbType.Int).Value = drRow(FieldNamePOSMarkdownID)
					Command.Parameters.Add("@POSMarkdownName", System.Data.SqlDbType.NVarChar).Value = drRow(FieldNamePOSMarkdownName)
					Command.Parameters.Add("@POSMarkdownType", System.Data.SqlDbType.Int).Value = drRow(FieldNamePOSMarkdownType)
					Command.Parameters.Add("@POSMarkdownAmount", System.Data.SqlDbType.Decimal).Value = drRow(FieldNamePOSMarkdownAmount)
					Command.Parameters.Add("@POSMarkdownEnabled", System.Data.SqlDbType.Bit).Value = drRow(FieldNamePOSMarkdownEnabled)
					Command.ExecuteNonQuery()
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				clsTracer.Exception(exThreadAbort)
				Throw
			Catch ex As System.Exception
				clsTracer.Exception(ex)
				Throw New System.ApplicationException("clsDbPosMarkdowns.Insert: Error inserting record to table ""PosMarkdowns"": " & ex.Message, ex)
			End Try

		End Using

	End Sub


	''' <summary>
	''' Auto-key insert enlisted in the caller's transaction on the caller's connection. The
	''' returned key is visible to other sessions only after the caller commits, and a rollback
	''' discards the row even though the caller already holds its key.
	''' </summary>
	Friend Shared Function Insert(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal strPOSMarkdownName As String, ByVal intPOSMarkdownType As Integer, ByVal decPOSMarkdownAmount As Decimal, ByVal blnPOSMarkdownEnabled As Boolean) As Integer

		Using clsTracer As New modPerformance.TraceObject
			Dim strSQL As String
			Dim intIdentity As Integer

			Try
				strSQL = "INSERT INTO [PosMarkdowns] ([POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled]) VALUES (@POSMarkdownName, @POSMarkdownType, @POSMarkdownAmount, @POSMarkdownEnabled)"
				' The transaction must belong to scConnection; SqlClient rejects a command whose
				' transaction is tied to a different connection.
				Using Command As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					Command.CommandTimeout = 60
					Command.Parameters.Add("@POSMarkdownName", System.Data.SqlDbType.NVarChar).Value = CType(strPOSMarkdownName, String)
					Command.Parameters.Add("@POSMarkdownType", System.Data.SqlDbType.Int).Value = CType(intPOSMarkdownType, Integer)
					Command.Parameters.Add("@POSMarkdownAmount", System.Data.SqlDbType.Decimal).Value = CType(decPOSMarkdownAmount, Decimal)
					Command.Parameters.Add("@POSMarkdownEnabled", System.Data.SqlDbType.Bit).Value = CType(blnPOSMarkdownEnabled, Boolean)
					Command.ExecuteNonQuery()
				End Using
				' The identity read is enlisted in the same transaction, which SqlClient requires
				' on a connection with a pending transaction. It therefore sees the row just
				' inserted.
				Using cmdCommand As New System.Data.SqlClient.SqlCommand("SELECT @@Identity", scConnection, stTransaction)
					cmdCommand.CommandTimeout = 60
					' Converted to Int32 as in the private-connection version; a DBNull result
					' throws here and is wrapped below, while the caller still decides whether to
					' roll back.
					intIdentity = CType(cmdCommand.ExecuteScalar, System.Int32)
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				clsTracer.Exception(exThreadAbort)
				Throw
			Catch ex As System.Exception
				clsTracer.Exception(ex)
				Throw New System.ApplicationException("clsDbPosMarkdowns.Insert: Error inserting record to table ""PosMarkdowns"": " & ex.Message, ex)
			End Try

			Return intIdentity

		End Using

	End Function

	''' <summary>
	''' Explicit-ID insert inside the caller's transaction. Failures are wrapped and rethrown
	''' without rolling back, so ending the transaction is always left to the caller.
	''' </summary>
	Friend Shared Sub Insert(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal intPOSMarkdownID As Integer, ByVal strPOSMarkdownName As String, ByVal intPOSMarkdownType As Integer, ByVal decPOSMarkdownAmount As Decimal, ByVal blnPOSMarkdownEnabled As Boolean)

		Using clsTracer As New modPerformance.TraceObject
			Dim strSQL As String

			Try
				strSQL = "INSERT INTO [PosMarkdowns] ([POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled]) VALUES (@POSMarkdownID, @POSMarkdownName, @POSMarkdownType, @POSMarkdownAmount, @POSMarkdownEnabled)"
				Using Command As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					Command.CommandTimeout = 60
					Command.Parameters.Add("@POSMarkdownID", System.Data.SqlDbType.Int).Value = CType(intPOSMarkdownID, Integer)
					Command.Parameters.Add("@POSMarkdownName", System.Data.SqlDbType.NVarChar).Value = CType(strPOSMarkdownName, String)
					Command.Parameters.Add("@POSMarkdownType", System.Data.SqlDbType.Int).Value = CType(intPOSMarkdownType, Integer)
					Command.Parameters.Add("@POSMarkdownAmount", System.Data.SqlDbType.Decimal).Value = CType(decPOSMarkdownAmount, Decimal)
					Command.Parameters.Add("@POSMarkdownEnabled", System.Data.SqlDbType.Bit).Value = CType(blnPOSMarkdownEnabled, Boolean)
					Command.ExecuteNonQuery()
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				clsTracer.Exception(exThreadAbort)
				Throw
			Catch ex As System.Exception
				clsTracer.Exception(ex)
				Throw New System.ApplicationException("clsDbPosMarkdowns.Insert: Error inserting record to table ""PosMarkdowns"": " & ex.Message, ex)
			End Try

		End Using

	End Sub

	''' <summary>
	''' Row-based auto-key insert inside the caller's transaction. The generated key is written into
	''' the row before commit, so after a rollback the row object still holds a key that no longer
	''' exists in the table.
	''' </summary>
	Friend Shared Sub InsertAutoKeys(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal drRow As clsDrPosMarkdowns)

		Using clsTracer As New modPerformance.TraceObject
			Dim strSQL As String

			Try
				strSQL = "INSERT INTO [PosMarkdowns] ([POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled]) VALUES (@POSMarkdownName, @POSMarkdownType, @POSMarkdownAmount, @POSMarkdownEnabled)"
				Using Command As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					Command.CommandTimeout = 60
					Command.Parameters.Add("@POSMarkdownName", System.Data.SqlDbType.NVarChar).Value = drRow(FieldNamePOSMarkdownName)
					Command.Parameters.Add("@POSMarkdownType", System.Data.SqlDbType.Int).Value = drRow(FieldNamePOSMarkdownType)
					Command.Parameters.Add("@POSMarkdownAmount", System.Data.SqlDbType.Decimal).Value = drRow(FieldNamePOSMarkdownAmount)
					Command.Parameters.Add("@POSMarkdownEnabled", System.Data.SqlDbType.Bit).Value = drRow(FieldNamePOSMarkdownEnabled)
					Command.ExecuteNonQuery()
				End Using
				Using cmdCommand As New System.Data.SqlClient.SqlCommand("SELECT @@Identity", scConnection, stTransaction)
					cmdCommand.CommandTimeout = 60
					' Stores the scalar read inside the transaction, unconverted, as the other
					' InsertAutoKeys overloads do.
					drRow(FieldNamePOSMarkdownID) = cmdCommand.ExecuteScalar
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				clsTracer.Exception(exThreadAbort)
				Throw
			Catch ex As System.Exception
				clsTracer.Exception(ex)
				Throw New System.ApplicationException("clsDbPosMarkdowns.InsertAutoKeys: Error inserting record to table ""PosMarkdowns"": " & ex.Message, ex)
			End Try

		End Using

	End Sub

	''' <summary>
	''' Row-based explicit-ID insert inside the caller's transaction. It takes the key from the row
	''' and does not modify the row, commit or roll back.
	''' </summary>
	Friend Shared Sub InsertManualKeys(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal drRow As clsDrPosMarkdowns)

		Using clsTracer As New modPerformance.TraceObject
			Dim strSQL As String

			Try
				strSQL = "INSERT INTO [PosMarkdowns] ([POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled]) VALUES (@POSMarkdownID, @POSMarkdownName, @POSMarkdownType, @POSMarkdownAmount, @POSMarkdownEnabled)"
				Using Command As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					Command.CommandTimeout = 60
					' A duplicate or rejected key fails this INSERT only. Whether earlier work in
					' the same transaction survives depends on the caller's handling of the
					' wrapped exception.
					Command.Parameters.Add("@POSMarkdownID", System.Data.SqlDbType.Int).Value = drRow(FieldNamePOSMarkdownID)
					Command.Parameters.Add("@POSMarkdownName", System.Data.SqlDbType.NVarChar).Value = drRow(FieldNamePOSMarkdownName)
					Command.Parameters.Add("@POSMarkdownType", System.Data.SqlDbType.Int).Value = drRow(FieldNamePOSMarkdownType)
					Command.Parameters.Add("@POSMarkdownAmount", System.Data.SqlDbType.Decimal).Value = drRow(FieldNamePOSMarkdownAmount)
					Command.Parameters.Add("@POSMarkdownEnabled", System.Data.SqlDbType.Bit).Value = drRow(FieldNamePOSMarkdownEnabled)
					Command.ExecuteNonQuery()
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				clsTracer.Exception(exThreadAbort)
				Throw
			Catch ex As System.Exception
				clsTracer.Exception(ex)
				Throw New System.ApplicationException("clsDbPosMarkdowns.Insert: Error inserting record to table ""PosMarkdowns"": " & ex.Message, ex)
			End Try

		End Using

	End Sub

End Class

' Writes rows of the PosWastageReason table, which holds a WastageReasonID key, a Text and an
' Enabled flag, through parameterized INSERT and UPDATE statements. Each operation comes in up to
' three forms: one that opens its own connection from modGlobals.g_strConnectionString, one that
' runs on a caller's connection, and one that also enlists the caller's transaction. Values come
' either as separate arguments or from a clsDrPosWastageReason row read through the field-name
' constants. Identity-keyed inserts follow the INSERT with SELECT @@Identity on the same
' connection to read the new key back. Every method hands failures to its trace object and
' rethrows them wrapped in an ApplicationException, except thread aborts, which pass through
' unchanged.
Imports System.Data.SqlClient
Imports Valtatia.Logging

Partial Public NotInheritable Class clsDbPosWastageReason

	''' <summary>
	''' The same string is used as the column name in SQL and as the key for reading and writing
	''' values on clsDrPosWastageReason rows.
	''' </summary>
	Public Const FieldNameWastageReasonID As String = "WastageReasonID"
	''' <summary>
	''' Each name constant is paired with the SqlDbType of its column. The methods below pass the
	''' matching type directly rather than through these constants.
	''' </summary>
	Public Const FieldTypeWastageReasonID As SqlDbType = SqlDbType.Int

	Public Const FieldNameText As String = "Text"
	Public Const FieldTypeText As SqlDbType = SqlDbType.NVarChar

	Public Const FieldNameEnabled As String = "Enabled"
	Public Const FieldTypeEnabled As SqlDbType = SqlDbType.Bit

#Region "Insert"

	Friend Shared Function Insert(strText As String, blnEnabled As Boolean) As Integer
		Using trace As New modPerformance.TraceObject
			Dim intReturn As Integer
			Try
				Dim strSql As String
				' WastageReasonID is left out of the column list so the database assigns it.
				strSql = "INSERT INTO [PosWastageReason] ([Text], [Enabled]) VALUES (@Text, @Enabled)"
				Using scConnection As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
						' A 60-second timeout, used by every command here, is longer than the
						' SqlClient default of 30. A slower statement raises a SqlException that
						' is wrapped below.
						scCommand.CommandTimeout = 60
						' NVarChar without a size lets SqlClient size the parameter from the
						' string's length. A Nothing value is treated as an unsupplied parameter,
						' so the command fails instead of storing NULL.
						scCommand.Parameters.Add("@Text", SqlDbType.NVarChar).Value = strText
						scCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = blnEnabled
						scCommand.ExecuteNonQuery()
					End Using
					Using scCommand As New SqlClient.SqlCommand("SELECT @@Identity", scConnection)
						scCommand.CommandTimeout = 60
						' ExecuteScalar returns the identity as a SQL numeric, which CInt narrows
						' to Integer. If no identity was produced on this connection, the result
						' is DBNull and CInt throws, and the general handler below wraps that
						' error.
						intReturn = CInt(scCommand.ExecuteScalar)
					End Using
					' Close is explicit, although leaving the Using block would also release the
					' connection.
					scConnection.Close()
				End Using
			Catch exThreadAbortException As Threading.ThreadAbortException
				' Thread aborts are logged and rethrown with a bare Throw. This keeps their type
				' and stack instead of letting the next handler turn them into an
				' ApplicationException.
				trace.Exception(exThreadAbortException)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				' Any other failure, including SqlException and cast errors, is rethrown as an
				' ApplicationException whose message names the method and table. Its
				' InnerException keeps the original, for callers that need the SQL error number.
				Throw New ApplicationException("clsDbPosWastageReason.Insert: Error inserting record to table ""PosWastageReason"": " & ex.Message, ex)
			End Try
			' Reached only when the Try block completed, so intReturn then holds the new key.
			Return intReturn
		End Using
	End Function

	'Insert a user-defined WastageReasonID to table PosWastageReason
	Friend Shared Sub Insert(intWastageReasonID As Integer, strText As String, blnEnabled As Boolean)
		' The caller chooses the key here. If WastageReasonID is an identity column, SQL Server
		' rejects the insert unless IDENTITY_INSERT is on for this table, and a duplicate key
		' fails as well. Either error surfaces as the wrapped ApplicationException.
		Using trace As New modPerformance.TraceObject
			Try
				Dim strSql As String
				strSql = "INSERT INTO [PosWastageReason] ([WastageReasonID], [Text], [Enabled]) VALUES (@WastageReasonID, @Text, @Enabled)"
				Using scConnection As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.Add("@WastageReasonID", SqlDbType.Int).Value = intWastageReasonID
						scCommand.Parameters.Add("@Text", SqlDbType.NVarChar).Value = strText
						scCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = blnEnabled
						scCommand.ExecuteNonQuery()
					End Using
					scConnection.Close()
				End Using
			Catch exThreadAbortException As Threading.ThreadAbortException
				trace.Exception(exThreadAbortException)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				Throw New ApplicationException("clsDbPosWastageReason.Insert: Error inserting record to table ""PosWastageReason"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	'Inserts a new row in table PosWastageReason. The database will automatically generate keys (identity) and these will be set in the datarow.
	Friend Shared Sub InsertAutoKeys(drRow As clsDrPosWastageReason)
		' The row's current WastageReasonID is ignored by the INSERT and overwritten afterwards.
		' If anything fails, the row keeps its old value, because the key assignment is the last
		' step.
		Using trace As New modPerformance.TraceObject
			Try
				Dim strSql As String
				strSql = "INSERT INTO [PosWastageReason] ([Text], [Enabled]) VALUES (@Text, @Enabled)"
				Using scConnection As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 60
						' The row value is passed as an Object, so a DBNull in the row is sent as
						' NULL. The string overloads cannot send NULL this way.
						scCommand.Parameters.Add("@Text", SqlDbType.NVarChar).Value = drRow(FieldNameText)
						scCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = drRow(FieldNameEnabled)
						scCommand.ExecuteNonQuery()
					End Using
					Using scCommand As New SqlClient.SqlCommand("SELECT @@Identity", scConnection)
						scCommand.CommandTimeout = 60
						' The ExecuteScalar result is stored without the CInt used in Insert, so
						' the row receives the value exactly as the server returns it for
						' @@Identity.
						drRow(FieldNameWastageReasonID) = scCommand.ExecuteScalar
					End Using
					scConnection.Close()
				End Using
			Catch exThreadAbortException As Threading.ThreadAbortException
				trace.Exception(exThreadAbortException)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				Throw New ApplicationException("clsDbPosWastageReason.InsertAutoKeys: Error inserting record to table ""PosWastageReason"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	'Inserts a new row in table PosWastageReason using manually provided keys.
	Friend Shared Sub InsertManualKeys(drRow As clsDrPosWastageReason)
		' Runs the same statement as the caller-keyed Insert, with all three values read from the
		' row. The row is only read, never changed.
		Using trace As New modPerformance.TraceObject
			Try
				Dim strSql As String
				strSql = "INSERT INTO [PosWastageReason] ([WastageReasonID], [Text], [Enabled]) VALUES (@WastageReasonID, @Text, @Enabled)"
				Using scConnection As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.Add("@WastageReasonID", SqlDbType.Int).Value = drRow(FieldNameWastageReasonID)
						scCommand.Parameters.Add("@Text", SqlDbType.NVarChar).Value = drRow(FieldNameText)
						scCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = drRow(FieldNameEnabled)
						scCommand.ExecuteNonQuery()
					End Using
					scConnection.Close()
				End Using
			Catch exThreadAbortException As Threading.ThreadAbortException
				trace.Exception(exThreadAbortException)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				Throw New ApplicationException("clsDbPosWastageReason.Insert: Error inserting record to table ""PosWastageReason"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

#End Region

#Region "Insert with command"

#Region "Insert on table command"

	Friend Shared Function Insert(scConnection As SqlClient.SqlConnection, strText As String, blnEnabled As Boolean) As Integer
		Using trace As New modPerformance.TraceObject
			Dim intReturn As Integer
			Try
				Dim strSql As String
				strSql = "INSERT INTO [PosWastageReason] ([Text], [Enabled]) VALUES (@Text, @Enabled)"
				' No transaction is set on this command. If the caller has begun one on this
				' connection, SqlClient refuses to execute it, and the transaction overloads must
				' be used instead.
				Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.Add("@Text", SqlDbType.NVarChar).Value = strText
					scCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = blnEnabled
					scCommand.ExecuteNonQuery()
				End Using
				Using scCommand As New SqlClient.SqlCommand("SELECT @@Identity", scConnection)
					scCommand.CommandTimeout = 60
					intReturn = CInt(scCommand.ExecuteScalar)
				End Using
			Catch exThreadAbortException As Threading.ThreadAbortException
				trace.Exception(exThreadAbortException)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				Throw New ApplicationException("clsDbPosWastageReason.Insert: Error inserting record to table ""PosWastageReason"": " & ex.Message, ex)
			End Try
			Return intReturn
		End Using
	End Function

	'Insert a user-defined WastageReasonID to table PosWastageReason
	Friend Shared Sub Insert(scConnection As SqlClient.SqlConnection, intWastageReasonID As Integer, strText As String, blnEnabled As Boolean)
		' Caller-keyed insert on the caller's open connection. The same identity-column and
		' duplicate-key rules apply as in the self-connecting form.
		Using trace As New modPerformance.TraceObject
			Try
				Dim strSql As String
				strSql = "INSERT INTO [PosWastageReason] ([WastageReasonID], [Text], [Enabled]) VALUES (@WastageReasonID, @Text, @Enabled)"
				Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.Add("@WastageReasonID", SqlDbType.Int).Value = intWastageReasonID
					scCommand.Parameters.Add("@Text", SqlDbType.NVarChar).Value = strText
					scCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = blnEnabled
					scCommand.ExecuteNonQuery()
				End Using
			Catch exThreadAbortException As Threading.ThreadAbortException
				trace.Exception(exThreadAbortException)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				Throw New ApplicationException("clsDbPosWastageReason.Insert: Error inserting record to table ""PosWastageReason"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	'Inserts a new row in table PosWastageReason. The database will automatically generate keys (identity) and these will be set in the datarow.
	Friend Shared Sub InsertAutoKeys(scConnection As SqlClient.SqlConnection, drRow As clsDrPosWastageReason)
		' Both commands run on the caller's connection, and the connection stays open afterwards.
		' The key is written into drRow only after both commands succeed.
		Using trace As New modPerformance.TraceObject
			Try
				Dim strSql As String
				strSql = "INSERT INTO [PosWastageReason] ([Text], [Enabled]) VALUES (@Text, @Enabled)"
				Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.Add("@Text", SqlDbType.NVarChar).Value = drRow(FieldNameText)
					scCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = drRow(FieldNameEnabled)
					scCommand.ExecuteNonQuery()
				End Using
				Using scCommand As New SqlClient.SqlCommand("SELECT @@Identity", scConnection)
					scCommand.CommandTimeout = 60
					drRow(FieldNameWastageReasonID) = scCommand.ExecuteScalar
				End Using
			Catch exThreadAbortException As Threading.ThreadAbortException
				trace.Exception(exThreadAbortException)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				Throw New ApplicationException("clsDbPosWastageReason.InsertAutoKeys: Error inserting record to table ""PosWastageReason"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	'Inserts a new row in table PosWastageReason using manually provided keys.
	Friend Shared Sub InsertManualKeys(scConnection As SqlClient.SqlConnection, drRow As clsDrPosWastageReason)
		' Reads the key and both values from drRow and leaves the row unchanged. Opening and
		' closing the connection is left to the caller.
		Using trace As New modPerformance.TraceObject
			Try
				Dim strSql As String
				strSql = "INSERT INTO [PosWastageReason] ([WastageReasonID], [Text], [Enabled]) VALUES (@WastageReasonID, @Text, @Enabled)"
				Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.Add("@WastageReasonID", SqlDbType.Int).Value = drRow(FieldNameWastageReasonID)
					scCommand.Parameters.Add("@Text", SqlDbType.NVarChar).Value = drRow(FieldNameText)
					scCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = drRow(FieldNameEnabled)
					scCommand.ExecuteNonQuery()
				End Using
			Catch exThreadAbortException As Threading.ThreadAbortException
				trace.Exception(exThreadAbortException)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				Throw New ApplicationException("clsDbPosWastageReason.Insert: Error inserting record to table ""PosWastageReason"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

#End Region
#Region "Insert on table command and transaction"

	''' <summary>
	''' Transaction overloads bind both commands to stTransaction. SqlClient requires this whenever
	''' the connection has a pending local transaction, and it makes the insert part of the caller's
	''' commit or rollback. The returned key is usable before commit, but after a rollback the row
	''' is gone and the identity value is not reused.
	''' </summary>
	Friend Shared Function Insert(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, strText As String, blnEnabled As Boolean) As Integer
		Using trace As New modPerformance.TraceObject
			Dim intReturn As Integer
			Try
				Dim strSql As String
				strSql = "INSERT INTO [PosWastageReason] ([Text], [Enabled]) VALUES (@Text, @Enabled)"
				Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.Add("@Text", SqlDbType.NVarChar).Value = strText
					scCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = blnEnabled
					scCommand.ExecuteNonQuery()
				End Using
				' The SELECT must carry the same transaction as the INSERT, or SqlClient throws
				' before running it.
				Using scCommand As New SqlClient.SqlCommand("SELECT @@Identity", scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					intReturn = CInt(scCommand.ExecuteScalar)
				End Using
			Catch exThreadAbortException As Threading.ThreadAbortException
				trace.Exception(exThreadAbortException)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				Throw New ApplicationException("clsDbPosWastageReason.Insert: Error inserting record to table ""PosWastageReason"": " & ex.Message, ex)
			End Try
			Return intReturn
		End Using
	End Function

	'Insert a user-defined WastageReasonID to table PosWastageReason
	Friend Shared Sub Insert(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, intWastageReasonID As Integer, strText As String, blnEnabled As Boolean)
		' Caller-keyed insert inside the caller's transaction. A duplicate key is reported here as
		' the wrapped exception, and the caller still decides whether to commit or roll back.
		Using trace As New modPerformance.TraceObject
			Try
				Dim strSql As String
				strSql = "INSERT INTO [PosWastageReason] ([WastageReasonID], [Text], [Enabled]) VALUES (@WastageReasonID, @Text, @Enabled)"
				Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.Add("@WastageReasonID", SqlDbType.Int).Value = intWastageReasonID
					scCommand.Parameters.Add("@Text", SqlDbType.NVarChar).Value = strText
					scCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = blnEnabled
					scCommand.ExecuteNonQuery()
				End Using
			Catch exThreadAbortException As Threading.ThreadAbortException
				trace.Exception(exThreadAbortException)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				Throw New ApplicationException("clsDbPosWastageReason.Insert: Error inserting record to table ""PosWastageReason"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	'Inserts a new row in table PosWastageReason. The database will automatically generate keys (identity) and these will be set in the datarow.
	Friend Shared Sub InsertAutoKeys(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, drRow As clsDrPosWastageReason)
		' The row's key field is set as soon as the SELECT returns, before the caller commits.
		' After a rollback, the row object still holds the key of a row that no longer exists in
		' the table.
		Using trace As New modPerformance.TraceObject
			Try
				Dim strSql As String
				strSql = "INSERT INTO [PosWastageReason] ([Text], [Enabled]) VALUES (@Text, @Enabled)"
				Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.Add("@Text", SqlDbType.NVarChar).Value = drRow(FieldNameText)
					scCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = drRow(FieldNameEnabled)
					scCommand.ExecuteNonQuery()
				End Using
				Using scCommand As New SqlClient.SqlCommand("SELECT @@Identity", scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					drRow(FieldNameWastageReasonID) = scCommand.ExecuteScalar
				End Using
			Catch exThreadAbortException As Threading.ThreadAbortException
				trace.Exception(exThreadAbortException)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				Throw New ApplicationException("clsDbPosWastageReason.InsertAutoKeys: Error inserting record to table ""PosWastageReason"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	'Inserts a new row in table PosWastageReason using manually provided keys.
	Friend Shared Sub InsertManualKeys(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, drRow As clsDrPosWastageReason)
		' Reads the key and values from drRow inside the caller's transaction. Nothing is
		' committed here.
		Using trace As New modPerformance.TraceObject
			Try
				Dim strSql As String
				strSql = "INSERT INTO [PosWastageReason] ([WastageReasonID], [Text], [Enabled]) VALUES (@WastageReasonID, @Text, @Enabled)"
				Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.Add("@WastageReasonID", SqlDbType.Int).Value = drRow(FieldNameWastageReasonID)
					scCommand.Parameters.Add("@Text", SqlDbType.NVarChar).Value = drRow(FieldNameText)
					scCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = drRow(FieldNameEnabled)
					scCommand.ExecuteNonQuery()
				End Using
			Catch exThreadAbortException As Threading.ThreadAbortException
				trace.Exception(exThreadAbortException)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				Throw New ApplicationException("clsDbPosWastageReason.Insert: Error inserting record to table ""PosWastageReason"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

#End Region

#End Region

#Region "Update"

	''' <summary>
	''' Overwrites Text and Enabled of the row whose WastageReasonID matches, and never changes the
	''' key itself. The affected-row count from ExecuteNonQuery is discarded, so an ID with no
	''' matching row completes without error and without any change.
	''' </summary>
	Friend Shared Sub Update(intWastageReasonID As Integer, strText As String, blnEnabled As Boolean)
		Using trace As New modPerformance.TraceObject
			Try
				Dim strSql As String
				strSql = "UPDATE [PosWastageReason] SET [Text] = @Text, [Enabled] = @Enabled WHERE [WastageReasonID] = @WastageReasonID"
				Using scConnection As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.Add("@WastageReasonID", SqlDbType.Int).Value = intWastageReasonID
						scCommand.Parameters.Add("@Text", SqlDbType.NVarChar).Value = strText
						scCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = blnEnabled
						scCommand.ExecuteNonQuery()
					End Using
					scConnection.Close()
				End Using
			Catch exThreadAbortException As Threading.ThreadAbortException
				trace.Exception(exThreadAbortException)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				Throw New ApplicationException("clsDbPosWastageReason.Update: Error updating record in table ""PosWastageReason"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Same update, with the key and values read from drRow. The row object itself is not modified.
	''' </summary>
	Friend Shared Sub Update(drRow As clsDrPosWastageReason)
		Using trace As New modPerformance.TraceObject
			Try
				Dim strSql As String
				strSql = "UPDATE [PosWastageReason] SET [Text] = @Text, [Enabled] = @Enabled WHERE [WastageReasonID] = @WastageReasonID"
				Using scConnection As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.Add("@WastageReasonID", SqlDbType.Int).Value = drRow(FieldNameWastageReasonID)
						scCommand.Parameters.Add("@Text", SqlDbType.NVarChar).Value = drRow(FieldNameText)
						scCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = drRow(FieldNameEnabled)
						scCommand.ExecuteNonQuery()
					End Using
					scConnection.Close()
				End Using
			Catch exThreadAbortException As Threading.ThreadAbortException
				trace.Exception(exThreadAbortException)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				Throw New ApplicationException("clsDbPosWastageReason.Update: Error updating record in table ""PosWastageReason"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	Friend Shared Sub Update(intWastageReasonID As Integer, ParamArray aspParams() As SqlParameter)
		Using trace As New modPerformance.TraceObject
			Dim strSql As String
			Dim lst As New List(Of String)
			Try
				For Each sp As SqlParameter In aspParams
					' A name without '@' would match no placeholder in the statement, so it is
					' rejected before any connection opens. The thrown ApplicationException is
					' caught by the general handler below and wrapped a second time.
					If Not sp.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					End If
					' TrimStart removes every leading '@', so a name such as "@@x" yields column
					' [x] while the placeholder stays "@@x".
					lst.Add("[" & sp.ParameterName.TrimStart("@"c) & "] = " & sp.ParameterName)
				Next
				' With no parameters the list is empty, so SET is followed directly by WHERE. The
				' server rejects that as a syntax error, which comes back as the wrapped
				' exception.
				strSql = "UPDATE [PosWastageReason] SET " & String.Join(", ", lst.ToArray) & " WHERE [WastageReasonID] = @WastageReasonID"
				Using scConnection As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.Add("@WastageReasonID", SqlDbType.Int).Value = intWastageReasonID
						' The caller's SqlParameter objects are added as they are, keeping their
						' own types, sizes and values. The key parameter is added before them and
						' is not part of the SET list.
						scCommand.Parameters.AddRange(aspParams)
						scCommand.ExecuteNonQuery()
					End Using
					scConnection.Close()
				End Using
			Catch exThreadAbortException As Threading.ThreadAbortException
				trace.Exception(exThreadAbortException)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				Throw New ApplicationException("clsDbPosWastageReason.Update: Error updating record in table ""PosWastageReason"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

#End Region

#Region "Update with command"

#Region "Update on table command"

	''' <summary>
	''' Update on the caller's open connection, without a transaction. The connection is neither
	''' opened nor closed here, and an unmatched ID changes nothing.
	''' </summary>
	Friend Shared Sub Update(scConnection As SqlClient.SqlConnection, intWastageReasonID As Integer, strText As String, blnEnabled As Boolean)
		Using trace As New modPerformance.TraceObject
			Try
				Dim strSql As String
				strSql = "UPDATE [PosWastageReason] SET [Text] = @Text, [Enabled] = @Enabled WHERE [WastageReasonID] = @WastageReasonID"
				Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.Add("@WastageReasonID", SqlDbType.Int).Value = intWastageReasonID
					scCommand.Parameters.Add("@Text", SqlDbType.NVarChar).Value = strText
					scCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = blnEnabled
					scCommand.ExecuteNonQuery()
				End Using
			Catch exThreadAbortException As Threading.ThreadAbortException
				trace.Exception(exThreadAbortException)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				Throw New ApplicationException("clsDbPosWastageReason.Update: Error updating record in table ""PosWastageReason"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Row-based update on the caller's connection. Because no transaction is attached, it cannot
	''' run while that connection has a pending transaction.
	''' </summary>
	Friend Shared Sub Update(scConnection As SqlClient.SqlConnection, drRow As clsDrPosWastageReason)
		Using trace As New modPerformance.TraceObject
			Try
				Dim strSql As String
				strSql = "UPDATE [PosWastageReason] SET [Text] = @Text, [Enabled] = @Enabled WHERE [WastageReasonID] = @WastageReasonID"
				Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.Add("@WastageReasonID", SqlDbType.Int).Value = drRow(FieldNameWastageReasonID)
					scCommand.Parameters.Add("@Text", SqlDbType.NVarChar).Value = drRow(FieldNameText)
					scCommand.Parameters.Add("@Enabled", SqlDbType.Bit).Value = drRow(FieldNameEnabled)
					scCommand.ExecuteNonQuery()
				End Using
			Catch exThreadAbortException As Threading.ThreadAbortException
				trace.Exception(exThreadAbortException)
				Throw
			Catch ex As Exception
				trace.Exception(ex)
				Throw New ApplicationException("clsDbPosWastageReason.Update: Error updating record in table ""PosWastageReason"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

#End Region

#End Region

End Class

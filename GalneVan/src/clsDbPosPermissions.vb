' Writes rows to the SQL Server table PosPermissions through parameterized INSERT and UPDATE
' statements, offered as shared overloads. Each operation comes in three forms: one that opens and
' closes its own connection from modGlobals.g_strConnectionString, one that runs on a connection
' the caller owns, and one that also enlists in a caller-supplied transaction. Values come either
' from separate typed arguments or from a clsDrPosPermissions row read through the column-name
' constants below. Every method runs inside a modPerformance.TraceObject and reports failures to
' it, rethrowing a thread abort unchanged and wrapping any other error in an ApplicationException
' that names the method and table.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosPermissions

	''' <summary>
	''' Column names and SQL types of the table; the name constants are also the keys used to read
	''' values out of a clsDrPosPermissions row, so renaming a column means changing both the
	''' constant and the SQL text below.
	''' </summary>
	Public Const FieldNamePosPermissionID As String = "PosPermissionID"
	Public Const FieldTypePosPermissionID As SqlDbType = SqlDbType.UniqueIdentifier
	Public Const FieldNamePrivilegeID As String = "PrivilegeID"
	Public Const FieldTypePrivilegeID As SqlDbType = SqlDbType.UniqueIdentifier
	Public Const FieldNamePermissionName As String = "PermissionName"
	Public Const FieldTypePermissionName As SqlDbType = SqlDbType.VarChar
	Public Const FieldNamePermissionGranted As String = "PermissionGranted"
	Public Const FieldTypePermissionGranted As SqlDbType = SqlDbType.Bit

	''' <summary>
	''' Opens a new connection for this one statement, so several calls are not atomic with each
	''' other; use the transaction overload when rows must be written together.
	''' </summary>
	Friend Shared Sub Insert(ByVal guidPosPermissionID As System.Guid, ByVal guidPrivilegeID As System.Guid, ByVal strPermissionName As String, ByVal blnPermissionGranted As Boolean)
		' The trace object is disposed on every exit path, and both catch blocks hand it the
		' exception before anything is rethrown.
		Using t As New modPerformance.TraceObject
			Try
				' All four values travel as parameters, so quotes or brackets in the permission
				' name are stored as data and never change the statement.
				Const strQuery As String = "INSERT INTO [PosPermissions] ([PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted]) VALUES (@PosPermissionID, @PrivilegeID, @PermissionName, @PermissionGranted)"
				Using acConnection As New SqlConnection(modGlobals.g_strConnectionString)
					acConnection.Open()
					Using acCommand As New SqlCommand(strQuery, acConnection)
						' Sixty seconds; a timeout raises a SqlException that reaches the general
						' handler below and is wrapped like any other database error.
						acCommand.CommandTimeout = 60
						acCommand.Parameters.Add("@PosPermissionID", SqlDbType.UniqueIdentifier).Value = guidPosPermissionID
						acCommand.Parameters.Add("@PrivilegeID", SqlDbType.UniqueIdentifier).Value = guidPrivilegeID
						' A Nothing name leaves the parameter value null, which ADO.NET treats as
						' a missing parameter, so the command fails instead of storing NULL.
						acCommand.Parameters.Add("@PermissionName", SqlDbType.VarChar).Value = strPermissionName
						acCommand.Parameters.Add("@PermissionGranted", SqlDbType.Bit).Value = blnPermissionGranted

						acCommand.ExecuteNonQuery()
					End Using
					' Disposal at End Using would close the connection too; the explicit call only
					' releases it before the using block ends.
					acConnection.Close()
				End Using
			Catch ex1 As System.Threading.ThreadAbortException
				' Caught ahead of the general handler so a thread abort is traced and rethrown as
				' itself instead of being wrapped; the runtime would re-raise it at the end of the
				' catch in any case.
				t.Exception(ex1)
				Throw
			Catch ex As Exception
				t.Exception(ex)
				' The original exception is kept as InnerException, so callers who need the
				' SqlException details must look there.
				Throw New ApplicationException("clsDbPosPermissions.Insert: Error inserting record to table ""PosPermissions"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Same insert as above, but the values, including the key, are read from the row by column
	''' name, so the caller must have filled PosPermissionID before calling.
	''' </summary>
	Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrPosPermissions)
		Using t As New modPerformance.TraceObject
			Try
				Const strQuery As String = "INSERT INTO [PosPermissions] ([PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted]) VALUES (@PosPermissionID, @PrivilegeID, @PermissionName, @PermissionGranted)"
				Using acConnection As New SqlConnection(modGlobals.g_strConnectionString)
					acConnection.Open()
					Using acCommand As New SqlCommand(strQuery, acConnection)
						acCommand.CommandTimeout = 60
						' Whatever object the row returns is handed to the parameter as is;
						' conversion to the declared SqlDbType happens only when the command
						' executes, so a value of the wrong type fails there.
						acCommand.Parameters.Add("@PosPermissionID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosPermissionID)
						acCommand.Parameters.Add("@PrivilegeID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePrivilegeID)
						acCommand.Parameters.Add("@PermissionName", SqlDbType.VarChar).Value = drRow(FieldNamePermissionName)
						acCommand.Parameters.Add("@PermissionGranted", SqlDbType.Bit).Value = drRow(FieldNamePermissionGranted)

						acCommand.ExecuteNonQuery()
					End Using
					acConnection.Close()
				End Using
			Catch ex1 As System.Threading.ThreadAbortException
				t.Exception(ex1)
				Throw
			Catch ex As Exception
				t.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.Insert: Error inserting record to table ""PosPermissions"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Neither opens nor closes scConnection: the caller owns it, must have it open, and can keep
	''' using it for further calls after this one returns.
	''' </summary>
	Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal guidPosPermissionID As System.Guid, ByVal guidPrivilegeID As System.Guid, ByVal strPermissionName As String, ByVal blnPermissionGranted As Boolean)
		Using t As New modPerformance.TraceObject
			Try
				Const strQuery As String = "INSERT INTO [PosPermissions] ([PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted]) VALUES (@PosPermissionID, @PrivilegeID, @PermissionName, @PermissionGranted)"
				' No transaction is attached; if the connection has a pending local transaction,
				' ADO.NET refuses to execute the command, so use the transaction overload in that
				' case.
				Using acCommand As New SqlCommand(strQuery, scConnection)
					acCommand.CommandTimeout = 60
					acCommand.Parameters.Add("@PosPermissionID", SqlDbType.UniqueIdentifier).Value = guidPosPermissionID
					acCommand.Parameters.Add("@PrivilegeID", SqlDbType.UniqueIdentifier).Value = guidPrivilegeID
					acCommand.Parameters.Add("@PermissionName", SqlDbType.VarChar).Value = strPermissionName
					acCommand.Parameters.Add("@PermissionGranted", SqlDbType.Bit).Value = blnPermissionGranted

					acCommand.ExecuteNonQuery()
				End Using
			Catch ex1 As System.Threading.ThreadAbortException
				t.Exception(ex1)
				Throw
			Catch ex As Exception
				t.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.Insert: Error inserting record to table ""PosPermissions"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Row-based insert on a caller-owned, already open connection; the same column-name reads and
	''' ownership rules as the two overloads above apply.
	''' </summary>
	Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrPosPermissions)
		Using t As New modPerformance.TraceObject
			Try
				Const strQuery As String = "INSERT INTO [PosPermissions] ([PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted]) VALUES (@PosPermissionID, @PrivilegeID, @PermissionName, @PermissionGranted)"
				Using acCommand As New SqlCommand(strQuery, scConnection)
					acCommand.CommandTimeout = 60
					acCommand.Parameters.Add("@PosPermissionID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosPermissionID)
					acCommand.Parameters.Add("@PrivilegeID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePrivilegeID)
					acCommand.Parameters.Add("@PermissionName", SqlDbType.VarChar).Value = drRow(FieldNamePermissionName)
					acCommand.Parameters.Add("@PermissionGranted", SqlDbType.Bit).Value = drRow(FieldNamePermissionGranted)

					acCommand.ExecuteNonQuery()
				End Using
			Catch ex1 As System.Threading.ThreadAbortException
				t.Exception(ex1)
				Throw
			Catch ex As Exception
				t.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.Insert: Error inserting record to table ""PosPermissions"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	''' <summary>
	''' stTransaction must belong to scConnection; commit and rollback stay with the caller, and an
	''' error here is wrapped and rethrown without rolling anything back.
	''' </summary>
	Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPosPermissionID As System.Guid, ByVal guidPrivilegeID As System.Guid, ByVal strPermissionName As String, ByVal blnPermissionGranted As Boolean)
		Using t As New modPerformance.TraceObject
			Try
				Const strQuery As String = "INSERT INTO [PosPermissions] ([PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted]) VALUES (@PosPermissionID, @PrivilegeID, @PermissionName, @PermissionGranted)"
				Using acCommand As New SqlCommand(strQuery, scConnection, stTransaction)
					acCommand.CommandTimeout = 60
					acCommand.Parameters.Add("@PosPermissionID", SqlDbType.UniqueIdentifier).Value = guidPosPermissionID
					acCommand.Parameters.Add("@PrivilegeID", SqlDbType.UniqueIdentifier).Value = guidPrivilegeID
					acCommand.Parameters.Add("@PermissionName", SqlDbType.VarChar).Value = strPermissionName
					acCommand.Parameters.Add("@PermissionGranted", SqlDbType.Bit).Value = blnPermissionGranted

					acCommand.ExecuteNonQuery()
				End Using
			Catch ex1 As System.Threading.ThreadAbortException
				t.Exception(ex1)
				Throw
			Catch ex As Exception
				t.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.Insert: Error inserting record to table ""PosPermissions"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Row-based insert inside the caller's transaction, combining the row reads of
	''' InsertManualKeys with the connection and transaction rules of the overload above.
	''' </summary>
	Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrPosPermissions)
		Using t As New modPerformance.TraceObject
			Try
				Const strQuery As String = "INSERT INTO [PosPermissions] ([PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted]) VALUES (@PosPermissionID, @PrivilegeID, @PermissionName, @PermissionGranted)"
				Using acCommand As New SqlCommand(strQuery, scConnection, stTransaction)
					acCommand.CommandTimeout = 60
					acCommand.Parameters.Add("@PosPermissionID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosPermissionID)
					acCommand.Parameters.Add("@PrivilegeID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePrivilegeID)
					acCommand.Parameters.Add("@PermissionName", SqlDbType.VarChar).Value = drRow(FieldNamePermissionName)
					acCommand.Parameters.Add("@PermissionGranted", SqlDbType.Bit).Value = drRow(FieldNamePermissionGranted)

					acCommand.ExecuteNonQuery()
				End Using
			Catch ex1 As System.Threading.ThreadAbortException
				t.Exception(ex1)
				Throw
			Catch ex As Exception
				t.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.Insert: Error inserting record to table ""PosPermissions"": " & ex.Message, ex)
			End Try
		End Using
	End Sub


	''' <summary>
	''' Overwrites all three non-key columns of the row whose PosPermissionID matches; the key
	''' itself is never changed. The affected-row count from ExecuteNonQuery is discarded, so an ID
	''' that matches no row completes silently.
	''' </summary>
	Friend Shared Sub Update(ByVal guidPosPermissionID As System.Guid, ByVal guidPrivilegeID As System.Guid, ByVal strPermissionName As String, ByVal blnPermissionGranted As Boolean)
		Using t As New modPerformance.TraceObject
			Try
				Const strQuery As String = "UPDATE [PosPermissions] SET [PrivilegeID] = @PrivilegeID, [PermissionName] = @PermissionName, [PermissionGranted] = @PermissionGranted WHERE [PosPermissionID] = @PosPermissionID"
				Using acConnection As New SqlConnection(modGlobals.g_strConnectionString)
					acConnection.Open()
					Using acCommand As New SqlCommand(strQuery, acConnection)
						acCommand.CommandTimeout = 60
						' The key is bound like the other values and only used in the WHERE
						' clause.
						acCommand.Parameters.Add("@PosPermissionID", SqlDbType.UniqueIdentifier).Value = guidPosPermissionID
						acCommand.Parameters.Add("@PrivilegeID", SqlDbType.UniqueIdentifier).Value = guidPrivilegeID
						acCommand.Parameters.Add("@PermissionName", SqlDbType.VarChar).Value = strPermissionName
						acCommand.Parameters.Add("@PermissionGranted", SqlDbType.Bit).Value = blnPermissionGranted

						acCommand.ExecuteNonQuery()
					End Using
					acConnection.Close()
				End Using
			Catch ex1 As System.Threading.ThreadAbortException
				t.Exception(ex1)
				Throw
			Catch ex As Exception
				t.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.Update: Error updating record in table ""PosPermissions"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Full update with its values read from the row by column name; the row's PosPermissionID
	''' selects the record to change.
	''' </summary>
	Friend Shared Sub Update(ByVal drRow As clsDrPosPermissions)
		Using t As New modPerformance.TraceObject
			Try
				Const strQuery As String = "UPDATE [PosPermissions] SET [PrivilegeID] = @PrivilegeID, [PermissionName] = @PermissionName, [PermissionGranted] = @PermissionGranted WHERE [PosPermissionID] = @PosPermissionID"
				Using acConnection As New SqlConnection(modGlobals.g_strConnectionString)
					acConnection.Open()
					Using acCommand As New SqlCommand(strQuery, acConnection)
						acCommand.CommandTimeout = 60
						acCommand.Parameters.Add("@PosPermissionID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosPermissionID)
						acCommand.Parameters.Add("@PrivilegeID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePrivilegeID)
						acCommand.Parameters.Add("@PermissionName", SqlDbType.VarChar).Value = drRow(FieldNamePermissionName)
						acCommand.Parameters.Add("@PermissionGranted", SqlDbType.Bit).Value = drRow(FieldNamePermissionGranted)

						acCommand.ExecuteNonQuery()
					End Using
					acConnection.Close()
				End Using
			Catch ex1 As System.Threading.ThreadAbortException
				t.Exception(ex1)
				Throw
			Catch ex As Exception
				t.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.Update: Error updating record in table ""PosPermissions"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Updates only the columns named by the given parameters, each parameter name being "@"
	''' followed by the column name.
	''' </summary>
	Friend Shared Sub Update(ByVal guidPosPermissionID As System.Guid, ByVal ParamArray aspParams() As SqlParameter)
		Using t As New modPerformance.TraceObject
			Try
				' Builds one "[Column] = @Column" fragment per parameter. For example
				' "@PermissionName" and "@PermissionGranted" give: UPDATE [PosPermissions] SET
				' [PermissionName] = @PermissionName, [PermissionGranted] = @PermissionGranted
				' WHERE [PosPermissionID] = @PosPermissionID.
				Dim liParamNames As New System.Collections.Generic.List(Of String)
				For Each spParam As SqlParameter In aspParams
					' This exception is raised inside the Try, so it reaches the general handler
					' and is wrapped once more with the Update prefix.
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' The column name comes straight from the parameter name, so a name that is
					' not a real column fails at the server; TrimStart removes every leading "@",
					' not just one.
					liParamNames.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
				Next
				' With no parameters the SET list is empty, the statement is not valid SQL, and
				' the server error comes back wrapped.
				Dim strQuery As String = "UPDATE [PosPermissions] SET " & String.Join(", ", liParamNames.ToArray()) & " WHERE [PosPermissionID] = @PosPermissionID"
				Using acConnection As New SqlConnection(modGlobals.g_strConnectionString)
					acConnection.Open()
					Using acCommand As New SqlCommand(strQuery, acConnection)
						acCommand.CommandTimeout = 60
						acCommand.Parameters.Add("@PosPermissionID", SqlDbType.UniqueIdentifier).Value = guidPosPermissionID
						' An SqlParameter can belong to only one parameter collection, so a
						' parameter instance passed here cannot be added to another command
						' afterwards.
						acCommand.Parameters.AddRange(aspParams)

						acCommand.ExecuteNonQuery()
					End Using
					acConnection.Close()
				End Using
			Catch ex1 As System.Threading.ThreadAbortException
				t.Exception(ex1)
				Throw
			Catch ex As Exception
				t.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.Update: Error updating record in table ""PosPermissions"": " & ex.Message, ex)
			End Try
		End Using
	End Sub


	''' <summary>
	''' Full update on a caller-owned open connection, which is neither opened nor closed here and
	''' must have no pending local transaction.
	''' </summary>
	Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal guidPosPermissionID As System.Guid, ByVal guidPrivilegeID As System.Guid, ByVal strPermissionName As String, ByVal blnPermissionGranted As Boolean)
		Using t As New modPerformance.TraceObject
			Try
				Const strQuery As String = "UPDATE [PosPermissions] SET [PrivilegeID] = @PrivilegeID, [PermissionName] = @PermissionName, [PermissionGranted] = @PermissionGranted WHERE [PosPermissionID] = @PosPermissionID"
				Using acCommand As New SqlCommand(strQuery, scConnection)
					acCommand.CommandTimeout = 60
					acCommand.Parameters.Add("@PosPermissionID", SqlDbType.UniqueIdentifier).Value = guidPosPermissionID
					acCommand.Parameters.Add("@PrivilegeID", SqlDbType.UniqueIdentifier).Value = guidPrivilegeID
					acCommand.Parameters.Add("@PermissionName", SqlDbType.VarChar).Value = strPermissionName
					acCommand.Parameters.Add("@PermissionGranted", SqlDbType.Bit).Value = blnPermissionGranted

					acCommand.ExecuteNonQuery()
				End Using
			Catch ex1 As System.Threading.ThreadAbortException
				t.Exception(ex1)
				Throw
			Catch ex As Exception
				t.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.Update: Error updating record in table ""PosPermissions"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Row-based full update on a caller-owned open connection; the row's PosPermissionID selects
	''' the record.
	''' </summary>
	Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal drRow As clsDrPosPermissions)
		Using t As New modPerformance.TraceObject
			Try
				Const strQuery As String = "UPDATE [PosPermissions] SET [PrivilegeID] = @PrivilegeID, [PermissionName] = @PermissionName, [PermissionGranted] = @PermissionGranted WHERE [PosPermissionID] = @PosPermissionID"
				Using acCommand As New SqlCommand(strQuery, scConnection)
					acCommand.CommandTimeout = 60
					acCommand.Parameters.Add("@PosPermissionID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosPermissionID)
					acCommand.Parameters.Add("@PrivilegeID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePrivilegeID)
					acCommand.Parameters.Add("@PermissionName", SqlDbType.VarChar).Value = drRow(FieldNamePermissionName)
					acCommand.Parameters.Add("@PermissionGranted", SqlDbType.Bit).Value = drRow(FieldNamePermissionGranted)

					acCommand.ExecuteNonQuery()
				End Using
			Catch ex1 As System.Threading.ThreadAbortException
				t.Exception(ex1)
				Throw
			Catch ex As Exception
				t.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.Update: Error updating record in table ""PosPermissions"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Partial update on a caller-owned connection; the SET clause is built from the parameter
	''' names exactly as in the self-connecting version above.
	''' </summary>
	Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal guidPosPermissionID As System.Guid, ByVal ParamArray aspParams() As SqlParameter)
		Using t As New modPerformance.TraceObject
			Try
				Dim liParamNames As New System.Collections.Generic.List(Of String)
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					liParamNames.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
				Next
				' The same rules apply here: an empty parameter list produces invalid SQL, and a
				' name that is not a column fails at the server.
				Dim strQuery As String = "UPDATE [PosPermissions] SET " & String.Join(", ", liParamNames.ToArray()) & " WHERE [PosPermissionID] = @PosPermissionID"
				Using acCommand As New SqlCommand(strQuery, scConnection)
					acCommand.CommandTimeout = 60
					acCommand.Parameters.Add("@PosPermissionID", SqlDbType.UniqueIdentifier).Value = guidPosPermissionID
					' Once added here, the caller's parameter instances stay attached to this
					' command's collection and cannot be reused on another command.
					acCommand.Parameters.AddRange(aspParams)

					acCommand.ExecuteNonQuery()
				End Using
			Catch ex1 As System.Threading.ThreadAbortException
				t.Exception(ex1)
				Throw
			Catch ex As Exception
				t.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.Update: Error updating record in table ""PosPermissions"": " & ex.Message, ex)
			End Try
		End Using
	End Sub


	''' <summary>
	''' Full update inside the caller's transaction; stTransaction must belong to scConnection, and
	''' committing or rolling back is left to the caller.
	''' </summary>
	Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPosPermissionID As System.Guid, ByVal guidPrivilegeID As System.Guid, ByVal strPermissionName As String, ByVal blnPermissionGranted As Boolean)
		Using t As New modPerformance.TraceObject
			Try
				Const strQuery As String = "UPDATE [PosPermissions] SET [PrivilegeID] = @PrivilegeID, [PermissionName] = @PermissionName, [PermissionGranted] = @PermissionGranted WHERE [PosPermissionID] = @PosPermissionID"
				Using acCommand As New SqlCommand(strQuery, scConnection, stTransaction)
					acCommand.CommandTimeout = 60
					acCommand.Parameters.Add("@PosPermissionID", SqlDbType.UniqueIdentifier).Value = guidPosPermissionID
					acCommand.Parameters.Add("@PrivilegeID", SqlDbType.UniqueIdentifier).Value = guidPrivilegeID
					acCommand.Parameters.Add("@PermissionName", SqlDbType.VarChar).Value = strPermissionName
					acCommand.Parameters.Add("@PermissionGranted", SqlDbType.Bit).Value = blnPermissionGranted

					acCommand.ExecuteNonQuery()
				End Using
			Catch ex1 As System.Threading.ThreadAbortException
				t.Exception(ex1)
				Throw
			Catch ex As Exception
				t.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.Update: Error updating record in table ""PosPermissions"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Row-based full update inside the caller's transaction; as with the other updates, an ID that
	''' matches no row is not reported.
	''' </summary>
	Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrPosPermissions)
		Using t As New modPerformance.TraceObject
			Try
				Const strQuery As String = "UPDATE [PosPermissions] SET [PrivilegeID] = @PrivilegeID, [PermissionName] = @PermissionName, [PermissionGranted] = @PermissionGranted WHERE [PosPermissionID] = @PosPermissionID"
				Using acCommand As New SqlCommand(strQuery, scConnection, stTransaction)
					acCommand.CommandTimeout = 60
					acCommand.Parameters.Add("@PosPermissionID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosPermissionID)
					acCommand.Parameters.Add("@PrivilegeID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePrivilegeID)
					acCommand.Parameters.Add("@PermissionName", SqlDbType.VarChar).Value = drRow(FieldNamePermissionName)
					acCommand.Parameters.Add("@PermissionGranted", SqlDbType.Bit).Value = drRow(FieldNamePermissionGranted)

					acCommand.ExecuteNonQuery()
				End Using
			Catch ex1 As System.Threading.ThreadAbortException
				t.Exception(ex1)
				Throw
			Catch ex As Exception
				t.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.Update: Error updating record in table ""PosPermissions"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

End Class

' Writes rows of the xPrivilege table through parameterized SQL Server commands. Three Insert
' overloads take each column as a separate argument, three InsertManualKeys overloads read the
' same eight columns from a clsDrxPrivilege row, and two Update overloads rewrite every non-key
' column of the row whose PrivilegeID matches. The overloads differ in who owns the connection:
' some open and dispose their own connection from g_strConnectionString, others run on a
' connection the caller supplies, and one Insert/InsertManualKeys pair also enlists the command in
' a transaction the caller supplies. Every method runs inside a modPerformance.TraceObject,
' reports any failure to it, and then rethrows, so the caller sees every error.
Imports System.Data.SqlClient
Imports System.Threading

Partial Public NotInheritable Class clsDbxPrivilege

#Region "Column Names, Types, and Lengths"
	''' <summary>
	''' Each name constant matches the bracketed column name used in the SQL text below. The
	''' row-based overloads also use it as the key for the row indexer, so renaming a column means
	''' changing both the constant and every SQL string. The paired type constants record the same
	''' SqlDbType that each method passes literally when it adds the matching parameter.
	''' </summary>
	Public Const FieldNamePrivilegeID As String = "PrivilegeID"
	Public Const FieldTypePrivilegeID As SqlDbType = SqlDbType.UniqueIdentifier
	Public Const FieldNameAccessID As String = "AccessID"
	''' <summary>
	''' AccessID is a Decimal column: a value such as 12.5 is sent as decimal 12.5, and an empty
	''' nullable argument becomes SQL NULL.
	''' </summary>
	Public Const FieldTypeAccessID As SqlDbType = SqlDbType.[Decimal]
	Public Const FieldNameAccessDescription As String = "AccessDescription"
	''' <summary>
	''' The NVarChar parameters are added without a size, so SqlClient infers the parameter length
	''' from the string supplied.
	''' </summary>
	Public Const FieldTypeAccessDescription As SqlDbType = SqlDbType.NVarChar
	Public Const FieldNameAccessInsert As String = "AccessInsert"
	''' <summary>
	''' The five Access flags are Bit columns: True is stored as 1, False as 0, and an empty
	''' nullable as NULL.
	''' </summary>
	Public Const FieldTypeAccessInsert As SqlDbType = SqlDbType.Bit
	Public Const FieldNameAccessUpdate As String = "AccessUpdate"
	Public Const FieldTypeAccessUpdate As SqlDbType = SqlDbType.Bit
	Public Const FieldNameAccessDelete As String = "AccessDelete"
	Public Const FieldTypeAccessDelete As SqlDbType = SqlDbType.Bit
	Public Const FieldNameAccessView As String = "AccessView"
	Public Const FieldTypeAccessView As SqlDbType = SqlDbType.Bit
	Public Const FieldNameAccessIsActive As String = "AccessIsActive"
	Public Const FieldTypeAccessIsActive As SqlDbType = SqlDbType.Bit
#End Region
#Region "Insert Methods"

	''' <summary>
	''' Inserts one row on a connection this method opens and disposes itself, so the insert commits
	''' on its own and cannot join a caller's transaction. Any database error, such as a constraint
	''' violation, reaches the caller as an ApplicationException that wraps the original exception.
	''' </summary>
	Friend Shared Sub Insert(guidPrivilegeID As Guid, _
	decAccessID As [Nullable](Of Decimal), _
	strAccessDescription As String, _
	blnAccessInsert As [Nullable](Of Boolean), _
	blnAccessUpdate As [Nullable](Of Boolean), _
	blnAccessDelete As [Nullable](Of Boolean), _
	blnAccessView As [Nullable](Of Boolean), _
	blnAccessIsActive As [Nullable](Of Boolean))
		' The trace object is disposed at End Using on both the success path and the failure path,
		' after the catch blocks have reported any exception to it.
		Using objTrace As New modPerformance.TraceObject()
			Try
				' SqlClient binds parameters by name, so the order of the Add calls below need not
				' follow the column order in this statement; only the @names must match.
				Dim strSQL As String = "INSERT INTO [xPrivilege] ([PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive]) VALUES (@PrivilegeID, @AccessID, @AccessDescription, @AccessInsert, @AccessUpdate, @AccessDelete, @AccessView, @AccessIsActive)"
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						' Sixty seconds replaces the SqlCommand default of thirty. A slower
						' statement raises a timeout SqlException, which the general catch wraps.
						scCommand.CommandTimeout = 60
						' PrivilegeID is a non-nullable Guid and is always sent as given;
						' Guid.Empty is inserted as an ordinary value, not as NULL.
						scCommand.Parameters.Add("@PrivilegeID", SqlDbType.UniqueIdentifier).Value = guidPrivilegeID

						' An empty nullable must be mapped to DBNull.Value explicitly, because a
						' parameter whose Value is Nothing is treated as not supplied and the
						' statement fails. When the nullable has a value, boxing it yields the
						' plain Decimal, so 12.5 is sent as 12.5.
						If Not decAccessID.HasValue Then
							scCommand.Parameters.Add("@AccessID", SqlDbType.[Decimal]).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@AccessID", SqlDbType.[Decimal]).Value = decAccessID
						End If

						' Only Nothing becomes NULL. An empty string is stored as an empty string,
						' so a caller that wants NULL must pass Nothing.
						If strAccessDescription Is Nothing Then
							scCommand.Parameters.Add("@AccessDescription", SqlDbType.NVarChar).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@AccessDescription", SqlDbType.NVarChar).Value = strAccessDescription
						End If

						' Each of the five flag blocks follows the same rule: when HasValue is
						' False the column gets NULL, otherwise the Boolean is sent as a Bit.
						If Not blnAccessInsert.HasValue Then
							scCommand.Parameters.Add("@AccessInsert", SqlDbType.Bit).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@AccessInsert", SqlDbType.Bit).Value = blnAccessInsert
						End If

						If Not blnAccessUpdate.HasValue Then
							scCommand.Parameters.Add("@AccessUpdate", SqlDbType.Bit).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@AccessUpdate", SqlDbType.Bit).Value = blnAccessUpdate
						End If

						If Not blnAccessDelete.HasValue Then
							scCommand.Parameters.Add("@AccessDelete", SqlDbType.Bit).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@AccessDelete", SqlDbType.Bit).Value = blnAccessDelete
						End If

						If Not blnAccessView.HasValue Then
							scCommand.Parameters.Add("@AccessView", SqlDbType.Bit).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@AccessView", SqlDbType.Bit).Value = blnAccessView
						End If

						If Not blnAccessIsActive.HasValue Then
							scCommand.Parameters.Add("@AccessIsActive", SqlDbType.Bit).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@AccessIsActive", SqlDbType.Bit).Value = blnAccessIsActive
						End If

						' The affected-row count is ignored; success means only that the statement
						' ran without error.
						scCommand.ExecuteNonQuery()
					End Using
					scConnection.Close()
				End Using

			Catch ex As ThreadAbortException
				' ThreadAbortException is caught ahead of the general handler, so it is reported
				' and rethrown unchanged instead of being wrapped in ApplicationException. The
				' bare Throw keeps its original stack trace.
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				' The original exception is kept as InnerException, so a caller that catches
				' ApplicationException can still inspect the SqlException. The message gains the
				' method and table name as a prefix.
				Throw New ApplicationException("clsDbxPrivilege.Insert: Error inserting record to table ""xPrivilege"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Inserts the row's current values on a connection this method owns. Unlike Insert, it does no
	''' null mapping of its own: whatever the row's indexer returns for a column, including
	''' DBNull.Value, is sent unchanged.
	''' </summary>
	Friend Shared Sub InsertManualKeys(drRow As clsDbxPrivilege.clsDrxPrivilege)
		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim strSQL As String = "INSERT INTO [xPrivilege] ([PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive]) VALUES (@PrivilegeID, @AccessID, @AccessDescription, @AccessInsert, @AccessUpdate, @AccessDelete, @AccessView, @AccessIsActive)"
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						' The lookups use the same name constants as the SQL column list, which
						' keeps the row keys and the table columns in step.
						scCommand.Parameters.Add("@PrivilegeID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePrivilegeID)
						scCommand.Parameters.Add("@AccessID", SqlDbType.[Decimal]).Value = drRow(FieldNameAccessID)
						scCommand.Parameters.Add("@AccessDescription", SqlDbType.NVarChar).Value = drRow(FieldNameAccessDescription)
						scCommand.Parameters.Add("@AccessInsert", SqlDbType.Bit).Value = drRow(FieldNameAccessInsert)
						scCommand.Parameters.Add("@AccessUpdate", SqlDbType.Bit).Value = drRow(FieldNameAccessUpdate)
						scCommand.Parameters.Add("@AccessDelete", SqlDbType.Bit).Value = drRow(FieldNameAccessDelete)
						scCommand.Parameters.Add("@AccessView", SqlDbType.Bit).Value = drRow(FieldNameAccessView)
						scCommand.Parameters.Add("@AccessIsActive", SqlDbType.Bit).Value = drRow(FieldNameAccessIsActive)
						scCommand.ExecuteNonQuery()
					End Using
					scConnection.Close()
				End Using

			Catch ex As ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbxPrivilege.Insert: Error inserting record to table ""xPrivilege"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Runs the same insert as the first overload, but on a connection the caller owns. The method
	''' neither opens nor closes it, so it must already be open, and it stays open afterwards for
	''' further commands.
	''' </summary>
	Friend Shared Sub Insert(scConnection As SqlConnection, guidPrivilegeID As Guid, _
	decAccessID As [Nullable](Of Decimal), _
	strAccessDescription As String, _
	blnAccessInsert As [Nullable](Of Boolean), _
	blnAccessUpdate As [Nullable](Of Boolean), _
	blnAccessDelete As [Nullable](Of Boolean), _
	blnAccessView As [Nullable](Of Boolean), _
	blnAccessIsActive As [Nullable](Of Boolean))
		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim strSQL As String = "INSERT INTO [xPrivilege] ([PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive]) VALUES (@PrivilegeID, @AccessID, @AccessDescription, @AccessInsert, @AccessUpdate, @AccessDelete, @AccessView, @AccessIsActive)"
				' This command carries no transaction, and SqlClient rejects it while the
				' connection has a pending local transaction. A caller inside a transaction must
				' use the overload that takes one.
				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.Add("@PrivilegeID", SqlDbType.UniqueIdentifier).Value = guidPrivilegeID

					If Not decAccessID.HasValue Then
						scCommand.Parameters.Add("@AccessID", SqlDbType.[Decimal]).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@AccessID", SqlDbType.[Decimal]).Value = decAccessID
					End If

					If strAccessDescription Is Nothing Then
						scCommand.Parameters.Add("@AccessDescription", SqlDbType.NVarChar).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@AccessDescription", SqlDbType.NVarChar).Value = strAccessDescription
					End If

					If Not blnAccessInsert.HasValue Then
						scCommand.Parameters.Add("@AccessInsert", SqlDbType.Bit).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@AccessInsert", SqlDbType.Bit).Value = blnAccessInsert
					End If

					If Not blnAccessUpdate.HasValue Then
						scCommand.Parameters.Add("@AccessUpdate", SqlDbType.Bit).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@AccessUpdate", SqlDbType.Bit).Value = blnAccessUpdate
					End If

					If Not blnAccessDelete.HasValue Then
						scCommand.Parameters.Add("@AccessDelete", SqlDbType.Bit).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@AccessDelete", SqlDbType.Bit).Value = blnAccessDelete
					End If

					If Not blnAccessView.HasValue Then
						scCommand.Parameters.Add("@AccessView", SqlDbType.Bit).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@AccessView", SqlDbType.Bit).Value = blnAccessView
					End If

					If Not blnAccessIsActive.HasValue Then
						scCommand.Parameters.Add("@AccessIsActive", SqlDbType.Bit).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@AccessIsActive", SqlDbType.Bit).Value = blnAccessIsActive
					End If

					' Only the command is disposed, whether or not this throws; the connection
					' stays with the caller.
					scCommand.ExecuteNonQuery()
				End Using

			Catch ex As ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbxPrivilege.Insert: Error inserting record to table ""xPrivilege"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Row-based insert on a connection the caller owns and has already opened. Like the other
	''' row-based overloads, it sends the row's values exactly as the indexer returns them.
	''' </summary>
	Friend Shared Sub InsertManualKeys(scConnection As SqlConnection, drRow As clsDbxPrivilege.clsDrxPrivilege)
		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim strSQL As String = "INSERT INTO [xPrivilege] ([PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive]) VALUES (@PrivilegeID, @AccessID, @AccessDescription, @AccessInsert, @AccessUpdate, @AccessDelete, @AccessView, @AccessIsActive)"
				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.Add("@PrivilegeID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePrivilegeID)
					scCommand.Parameters.Add("@AccessID", SqlDbType.[Decimal]).Value = drRow(FieldNameAccessID)
					scCommand.Parameters.Add("@AccessDescription", SqlDbType.NVarChar).Value = drRow(FieldNameAccessDescription)
					scCommand.Parameters.Add("@AccessInsert", SqlDbType.Bit).Value = drRow(FieldNameAccessInsert)
					scCommand.Parameters.Add("@AccessUpdate", SqlDbType.Bit).Value = drRow(FieldNameAccessUpdate)
					scCommand.Parameters.Add("@AccessDelete", SqlDbType.Bit).Value = drRow(FieldNameAccessDelete)
					scCommand.Parameters.Add("@AccessView", SqlDbType.Bit).Value = drRow(FieldNameAccessView)
					scCommand.Parameters.Add("@AccessIsActive", SqlDbType.Bit).Value = drRow(FieldNameAccessIsActive)
					scCommand.ExecuteNonQuery()
				End Using

			Catch ex As ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbxPrivilege.Insert: Error inserting record to table ""xPrivilege"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Inserts as part of the caller's transaction. stTransaction must belong to scConnection, and
	''' the row becomes permanent only when the caller commits; a rollback removes it. An exception
	''' thrown here does not roll the transaction back, and the caller must decide whether to commit
	''' or roll back.
	''' </summary>
	Friend Shared Sub Insert(scConnection As SqlConnection, stTransaction As SqlTransaction, guidPrivilegeID As Guid, _
	decAccessID As [Nullable](Of Decimal), _
	strAccessDescription As String, _
	blnAccessInsert As [Nullable](Of Boolean), _
	blnAccessUpdate As [Nullable](Of Boolean), _
	blnAccessDelete As [Nullable](Of Boolean), _
	blnAccessView As [Nullable](Of Boolean), _
	blnAccessIsActive As [Nullable](Of Boolean))
		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim strSQL As String = "INSERT INTO [xPrivilege] ([PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive]) VALUES (@PrivilegeID, @AccessID, @AccessDescription, @AccessInsert, @AccessUpdate, @AccessDelete, @AccessView, @AccessIsActive)"
				' Passing the transaction to the constructor sets SqlCommand.Transaction, which
				' SqlClient requires when the connection has an active local transaction.
				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.Add("@PrivilegeID", SqlDbType.UniqueIdentifier).Value = guidPrivilegeID

					If Not decAccessID.HasValue Then
						scCommand.Parameters.Add("@AccessID", SqlDbType.[Decimal]).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@AccessID", SqlDbType.[Decimal]).Value = decAccessID
					End If

					If strAccessDescription Is Nothing Then
						scCommand.Parameters.Add("@AccessDescription", SqlDbType.NVarChar).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@AccessDescription", SqlDbType.NVarChar).Value = strAccessDescription
					End If

					If Not blnAccessInsert.HasValue Then
						scCommand.Parameters.Add("@AccessInsert", SqlDbType.Bit).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@AccessInsert", SqlDbType.Bit).Value = blnAccessInsert
					End If

					If Not blnAccessUpdate.HasValue Then
						scCommand.Parameters.Add("@AccessUpdate", SqlDbType.Bit).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@AccessUpdate", SqlDbType.Bit).Value = blnAccessUpdate
					End If

					If Not blnAccessDelete.HasValue Then
						scCommand.Parameters.Add("@AccessDelete", SqlDbType.Bit).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@AccessDelete", SqlDbType.Bit).Value = blnAccessDelete
					End If

					If Not blnAccessView.HasValue Then
						scCommand.Parameters.Add("@AccessView", SqlDbType.Bit).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@AccessView", SqlDbType.Bit).Value = blnAccessView
					End If

					If Not blnAccessIsActive.HasValue Then
						scCommand.Parameters.Add("@AccessIsActive", SqlDbType.Bit).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@AccessIsActive", SqlDbType.Bit).Value = blnAccessIsActive
					End If

					scCommand.ExecuteNonQuery()
				End Using

			Catch ex As ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbxPrivilege.Insert: Error inserting record to table ""xPrivilege"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Lets a row-based insert share a caller-managed transaction with other commands on the same
	''' connection; commit and rollback stay with the caller.
	''' </summary>
	Friend Shared Sub InsertManualKeys(scConnection As SqlConnection, stTransaction As SqlTransaction, drRow As clsDbxPrivilege.clsDrxPrivilege)
		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim strSQL As String = "INSERT INTO [xPrivilege] ([PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive]) VALUES (@PrivilegeID, @AccessID, @AccessDescription, @AccessInsert, @AccessUpdate, @AccessDelete, @AccessView, @AccessIsActive)"
				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.Add("@PrivilegeID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePrivilegeID)
					scCommand.Parameters.Add("@AccessID", SqlDbType.[Decimal]).Value = drRow(FieldNameAccessID)
					scCommand.Parameters.Add("@AccessDescription", SqlDbType.NVarChar).Value = drRow(FieldNameAccessDescription)
					scCommand.Parameters.Add("@AccessInsert", SqlDbType.Bit).Value = drRow(FieldNameAccessInsert)
					scCommand.Parameters.Add("@AccessUpdate", SqlDbType.Bit).Value = drRow(FieldNameAccessUpdate)
					scCommand.Parameters.Add("@AccessDelete", SqlDbType.Bit).Value = drRow(FieldNameAccessDelete)
					scCommand.Parameters.Add("@AccessView", SqlDbType.Bit).Value = drRow(FieldNameAccessView)
					scCommand.Parameters.Add("@AccessIsActive", SqlDbType.Bit).Value = drRow(FieldNameAccessIsActive)
					scCommand.ExecuteNonQuery()
				End Using

			Catch ex As ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbxPrivilege.Insert: Error inserting record to table ""xPrivilege"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

#End Region
#Region "Update Methods"

	''' <summary>
	''' Overwrites all seven non-key columns of the row whose PrivilegeID equals guidPrivilegeID, on
	''' a connection this method owns. Every column is written, so an empty nullable argument sets
	''' that column to NULL instead of leaving it unchanged; to keep a stored value, pass it back
	''' in.
	''' </summary>
	Friend Shared Sub Update(guidPrivilegeID As Guid, _
	decAccessID As [Nullable](Of Decimal), _
	strAccessDescription As String, _
	blnAccessInsert As [Nullable](Of Boolean), _
	blnAccessUpdate As [Nullable](Of Boolean), _
	blnAccessDelete As [Nullable](Of Boolean), _
	blnAccessView As [Nullable](Of Boolean), _
	blnAccessIsActive As [Nullable](Of Boolean))
		Using objTrace As New modPerformance.TraceObject()
			Try
				' PrivilegeID appears only in the WHERE clause, so it selects the row and is never
				' changed by this statement.
				Dim strSQL As String = "UPDATE [xPrivilege] SET [AccessID] = @AccessID, [AccessDescription] = @AccessDescription, [AccessInsert] = @AccessInsert, [AccessUpdate] = @AccessUpdate, [AccessDelete] = @AccessDelete, [AccessView] = @AccessView, [AccessIsActive] = @AccessIsActive WHERE [PrivilegeID] = @PrivilegeID"
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.Add("@PrivilegeID", SqlDbType.UniqueIdentifier).Value = guidPrivilegeID

						If Not decAccessID.HasValue Then
							scCommand.Parameters.Add("@AccessID", SqlDbType.[Decimal]).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@AccessID", SqlDbType.[Decimal]).Value = decAccessID
						End If

						If strAccessDescription Is Nothing Then
							scCommand.Parameters.Add("@AccessDescription", SqlDbType.NVarChar).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@AccessDescription", SqlDbType.NVarChar).Value = strAccessDescription
						End If

						If Not blnAccessInsert.HasValue Then
							scCommand.Parameters.Add("@AccessInsert", SqlDbType.Bit).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@AccessInsert", SqlDbType.Bit).Value = blnAccessInsert
						End If

						If Not blnAccessUpdate.HasValue Then
							scCommand.Parameters.Add("@AccessUpdate", SqlDbType.Bit).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@AccessUpdate", SqlDbType.Bit).Value = blnAccessUpdate
						End If

						If Not blnAccessDelete.HasValue Then
							scCommand.Parameters.Add("@AccessDelete", SqlDbType.Bit).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@AccessDelete", SqlDbType.Bit).Value = blnAccessDelete
						End If

						If Not blnAccessView.HasValue Then
							scCommand.Parameters.Add("@AccessView", SqlDbType.Bit).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@AccessView", SqlDbType.Bit).Value = blnAccessView
						End If

						If Not blnAccessIsActive.HasValue Then
							scCommand.Parameters.Add("@AccessIsActive", SqlDbType.Bit).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@AccessIsActive", SqlDbType.Bit).Value = blnAccessIsActive
						End If

						' When no row matches, zero rows are affected and no error is raised,
						' because the count is not checked. A caller cannot tell a real update
						' from a no-op.
						scCommand.ExecuteNonQuery()
					End Using
					scConnection.Close()
				End Using

			Catch ex As ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbxPrivilege.Update: Error updating record in table ""xPrivilege"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Update driven by a row object: the row's PrivilegeID picks the target row, and its other
	''' seven values, exactly as the indexer returns them, replace the stored ones.
	''' </summary>
	Friend Shared Sub Update(drRow As clsDbxPrivilege.clsDrxPrivilege)
		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim strSQL As String = "UPDATE [xPrivilege] SET [AccessID] = @AccessID, [AccessDescription] = @AccessDescription, [AccessInsert] = @AccessInsert, [AccessUpdate] = @AccessUpdate, [AccessDelete] = @AccessDelete, [AccessView] = @AccessView, [AccessIsActive] = @AccessIsActive WHERE [PrivilegeID] = @PrivilegeID"
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.Add("@PrivilegeID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePrivilegeID)
						scCommand.Parameters.Add("@AccessID", SqlDbType.[Decimal]).Value = drRow(FieldNameAccessID)
						scCommand.Parameters.Add("@AccessDescription", SqlDbType.NVarChar).Value = drRow(FieldNameAccessDescription)
						scCommand.Parameters.Add("@AccessInsert", SqlDbType.Bit).Value = drRow(FieldNameAccessInsert)
						scCommand.Parameters.Add("@AccessUpdate", SqlDbType.Bit).Value = drRow(FieldNameAccessUpdate)
						scCommand.Parameters.Add("@AccessDelete", SqlDbType.Bit).Value = drRow(FieldNameAccessDelete)
						scCommand.Parameters.Add("@AccessView", SqlDbType.Bit).Value = drRow(FieldNameAccessView)
						scCommand.Parameters.Add("@AccessIsActive", SqlDbType.Bit).Value = drRow(FieldNameAccessIsActive)
						' As with the argument-based update, a PrivilegeID that matches no row
						' updates nothing and raises no error.
						scCommand.ExecuteNonQuery()
					End Using
					scConnection.Close()
				End Using

			Catch ex As ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				' Errors from either update overload carry the same Update prefix and keep the
				' original exception as InnerException.
				Throw New ApplicationException("clsDbxPrivilege.Update: Error updating record in table ""xPrivilege"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

#End Region
End Class

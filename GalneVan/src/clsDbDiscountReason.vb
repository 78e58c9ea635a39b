' Inserts and updates rows of the DiscountReason table through parameterized SqlClient commands.
' Each operation comes in three forms: one that opens its own connection from
' g_strConnectionString, one that runs on an open connection the caller supplies, and one that
' also enlists the caller's SqlTransaction. Auto-key inserts leave out the ID column and then read
' the new key with SELECT @@Identity on the same connection, while manual-key inserts send the ID.
' Row-based overloads read and write clsDrDiscountReason values through the FieldName constants.
' Every failure is passed to TraceObject.Exception, and everything except ThreadAbortException is
' rethrown wrapped in an ApplicationException.
Imports System.Data.SqlClient
Imports System.Threading

Partial Public NotInheritable Class clsDbDiscountReason
	''' <summary>
	''' Each column has a name constant and a type constant; the row-based methods index drRow with
	''' the names, and every parameter below is declared with the SqlDbType that matches its type
	''' constant.
	''' </summary>
	Public Const FieldNamefldDiscountResonID As String = "fldDiscountResonID"
	Public Const FieldTypefldDiscountResonID As SqlDbType = SqlDbType.BigInt
	Public Const FieldNamefldDiscountResonDescription As String = "fldDiscountResonDescription"
	Public Const FieldTypefldDiscountResonDescription As SqlDbType = SqlDbType.VarChar
	Public Const FieldNamefldDiscountResonActive As String = "fldDiscountResonActive"
	Public Const FieldTypefldDiscountResonActive As SqlDbType = SqlDbType.Bit

#Region " Insert methods "
	' Insert method(s) with auto increment keys return auto increment key
	Friend Shared Function Insert(ByVal strfldDiscountResonDescription As String, ByVal blnfldDiscountResonActive As Boolean) As Long
		' The Using block disposes the trace object on every exit path, including the rethrows in
		' the Catch blocks.
		Using TraceObject = New TraceObject
			Try
				Dim strSQL As String = "INSERT INTO [DiscountReason] ([fldDiscountResonDescription], [fldDiscountResonActive]) VALUES (@fldDiscountResonDescription, @fldDiscountResonActive)"
				' Each call opens and disposes its own connection, so this insert cannot join a
				' caller's transaction; use the overloads that take a connection and transaction
				' for that.
				Using clsConnection As New SqlConnection(g_strConnectionString)
					clsConnection.Open()
					Using clsCommand As New SqlCommand(strSQL, clsConnection)
						' Sixty seconds replaces the SqlCommand default of thirty for both
						' commands in this method.
						clsCommand.CommandTimeout = 60
						clsCommand.Parameters.Add("@fldDiscountResonDescription", SqlDbType.VarChar).Value = strfldDiscountResonDescription
						clsCommand.Parameters.Add("@fldDiscountResonActive", SqlDbType.Bit).Value = blnfldDiscountResonActive
						clsCommand.ExecuteNonQuery()
					End Using
					' @@Identity is read in a second command on the same still-open connection,
					' because it only reports the last identity value generated in that session;
					' it must run after the insert and before the connection closes.
					Using clsCommand As New SqlCommand("SELECT @@Identity", clsConnection)
						clsCommand.CommandTimeout = 60
						' ExecuteScalar returns @@Identity as a numeric value that CType converts
						' to Long; if no identity value was generated the result is DBNull, and
						' the cast throws and is reported as an insert error.
						Insert = CType(clsCommand.ExecuteScalar, Long)
					End Using
					clsConnection.Close()
				End Using
			Catch ex As ThreadAbortException
				TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				' The original exception becomes the InnerException, and its message is appended
				' to the table name, so the SQL Server error text stays visible to callers.
				TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbDiscountReason.Insert: Error inserting record to table ""DiscountReason"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' The caller supplies the key. If fldDiscountResonID is an identity column, SQL Server rejects
	''' an explicit value unless IDENTITY_INSERT is on for the table.
	''' </summary>
	Friend Shared Sub Insert(ByVal lngfldDiscountResonID As Long, ByVal strfldDiscountResonDescription As String, ByVal blnfldDiscountResonActive As Boolean)
		Using TraceObject = New TraceObject
			Try
				Dim strSQL As String = "INSERT INTO [DiscountReason] ([fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive]) VALUES (@fldDiscountResonID, @fldDiscountResonDescription, @fldDiscountResonActive)"
				Using clsConnection As New SqlConnection(g_strConnectionString)
					clsConnection.Open()
					Using clsCommand As New SqlCommand(strSQL, clsConnection)
						clsCommand.CommandTimeout = 60
						clsCommand.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = lngfldDiscountResonID
						clsCommand.Parameters.Add("@fldDiscountResonDescription", SqlDbType.VarChar).Value = strfldDiscountResonDescription
						clsCommand.Parameters.Add("@fldDiscountResonActive", SqlDbType.Bit).Value = blnfldDiscountResonActive
						clsCommand.ExecuteNonQuery()
					End Using
					clsConnection.Close()
				End Using
			Catch ex As ThreadAbortException
				TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbDiscountReason.Insert: Error inserting record to table ""DiscountReason"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Only the description and active values are taken from the row; any ID already in the row is
	''' ignored and then overwritten with the generated key.
	''' </summary>
	Friend Shared Sub InsertAutoKeys(ByVal drRow As clsDbDiscountReason.clsDrDiscountReason)
		Using TraceObject = New TraceObject
			Try
				Dim strSQL As String = "INSERT INTO [DiscountReason] ([fldDiscountResonDescription], [fldDiscountResonActive]) VALUES (@fldDiscountResonDescription, @fldDiscountResonActive)"
				Using clsConnection As New SqlConnection(g_strConnectionString)
					clsConnection.Open()
					Using clsCommand As New SqlCommand(strSQL, clsConnection)
						clsCommand.CommandTimeout = 60
						clsCommand.Parameters.Add("@fldDiscountResonDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldDiscountResonDescription)
						clsCommand.Parameters.Add("@fldDiscountResonActive", SqlDbType.Bit).Value = drRow(FieldNamefldDiscountResonActive)
						clsCommand.ExecuteNonQuery()
					End Using
					Using clsCommand As New SqlCommand("SELECT @@Identity", clsConnection)
						clsCommand.CommandTimeout = 60
						' Writing the scalar back into the row is how the caller learns the new
						' key, since this overload returns nothing.
						drRow(FieldNamefldDiscountResonID) = clsCommand.ExecuteScalar
					End Using
					clsConnection.Close()
				End Using
			Catch ex As ThreadAbortException
				TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbDiscountReason.InsertAutoKeys: Error inserting record to table ""DiscountReason"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Sends all three values from the row, including its ID, so the row must already carry the key
	''' to store.
	''' </summary>
	Friend Shared Sub InsertManualKeys(ByVal drRow As clsDbDiscountReason.clsDrDiscountReason)
		Using TraceObject = New TraceObject
			Try
				Dim strSQL As String = "INSERT INTO [DiscountReason] ([fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive]) VALUES (@fldDiscountResonID, @fldDiscountResonDescription, @fldDiscountResonActive)"
				Using clsConnection As New SqlConnection(g_strConnectionString)
					clsConnection.Open()
					Using clsCommand As New SqlCommand(strSQL, clsConnection)
						clsCommand.CommandTimeout = 60
						clsCommand.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountResonID)
						clsCommand.Parameters.Add("@fldDiscountResonDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldDiscountResonDescription)
						clsCommand.Parameters.Add("@fldDiscountResonActive", SqlDbType.Bit).Value = drRow(FieldNamefldDiscountResonActive)
						clsCommand.ExecuteNonQuery()
					End Using
					clsConnection.Close()
				End Using
			Catch ex As ThreadAbortException
				TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbDiscountReason.Insert: Error inserting record to table ""DiscountReason"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	' Insert method(s) with auto increment keys return auto increment key
	Friend Shared Function Insert(ByVal scConnection As SqlConnection, ByVal strfldDiscountResonDescription As String, ByVal blnfldDiscountResonActive As Boolean) As Long
		Using TraceObject = New TraceObject
			Try
				Dim strSQL As String = "INSERT INTO [DiscountReason] ([fldDiscountResonDescription], [fldDiscountResonActive]) VALUES (@fldDiscountResonDescription, @fldDiscountResonActive)"
				' A command built without a transaction fails on a connection that has a pending
				' local transaction; in that case use the overloads that take stTransaction.
				Using clsCommand As New SqlCommand(strSQL, scConnection)
					clsCommand.CommandTimeout = 60
					clsCommand.Parameters.Add("@fldDiscountResonDescription", SqlDbType.VarChar).Value = strfldDiscountResonDescription
					clsCommand.Parameters.Add("@fldDiscountResonActive", SqlDbType.Bit).Value = blnfldDiscountResonActive
					clsCommand.ExecuteNonQuery()
				End Using
				' Because both commands share scConnection, the identity read sees the insert made
				' just above on the same session.
				Using clsCommand As New SqlCommand("SELECT @@Identity", scConnection)
					clsCommand.CommandTimeout = 60
					Insert = CType(clsCommand.ExecuteScalar, Long)
				End Using
			Catch ex As ThreadAbortException
				TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbDiscountReason.Insert: Error inserting record to table ""DiscountReason"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Same as the key-supplying insert above, but run on the caller's open connection, which is
	''' left open afterwards.
	''' </summary>
	Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal lngfldDiscountResonID As Long, ByVal strfldDiscountResonDescription As String, ByVal blnfldDiscountResonActive As Boolean)
		Using TraceObject = New TraceObject
			Try
				Dim strSQL As String = "INSERT INTO [DiscountReason] ([fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive]) VALUES (@fldDiscountResonID, @fldDiscountResonDescription, @fldDiscountResonActive)"
				Using clsCommand As New SqlCommand(strSQL, scConnection)
					clsCommand.CommandTimeout = 60
					clsCommand.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = lngfldDiscountResonID
					clsCommand.Parameters.Add("@fldDiscountResonDescription", SqlDbType.VarChar).Value = strfldDiscountResonDescription
					clsCommand.Parameters.Add("@fldDiscountResonActive", SqlDbType.Bit).Value = blnfldDiscountResonActive
					clsCommand.ExecuteNonQuery()
				End Using
			Catch ex As ThreadAbortException
				TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbDiscountReason.Insert: Error inserting record to table ""DiscountReason"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	''' <summary>
	''' The generated key is written back into drRow on the caller's connection. The row-based and
	''' value-based auto-key overloads differ only in where the values come from and where the key
	''' goes.
	''' </summary>
	Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDbDiscountReason.clsDrDiscountReason)
		Using TraceObject = New TraceObject
			Try
				Dim strSQL As String = "INSERT INTO [DiscountReason] ([fldDiscountResonDescription], [fldDiscountResonActive]) VALUES (@fldDiscountResonDescription, @fldDiscountResonActive)"
				Using clsCommand As New SqlCommand(strSQL, scConnection)
					clsCommand.CommandTimeout = 60
					clsCommand.Parameters.Add("@fldDiscountResonDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldDiscountResonDescription)
					clsCommand.Parameters.Add("@fldDiscountResonActive", SqlDbType.Bit).Value = drRow(FieldNamefldDiscountResonActive)
					clsCommand.ExecuteNonQuery()
				End Using
				Using clsCommand As New SqlCommand("SELECT @@Identity", scConnection)
					clsCommand.CommandTimeout = 60
					' The scalar value is stored as returned, so the column in the row receives
					' whatever type the server sent for @@Identity.
					drRow(FieldNamefldDiscountResonID) = clsCommand.ExecuteScalar
				End Using
			Catch ex As ThreadAbortException
				TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbDiscountReason.InsertAutoKeys: Error inserting record to table ""DiscountReason"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Manual-key row insert on the caller's open connection; the ID parameter comes from the row,
	''' exactly as in the connection-owning version.
	''' </summary>
	Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDbDiscountReason.clsDrDiscountReason)
		Using TraceObject = New TraceObject
			Try
				Dim strSQL As String = "INSERT INTO [DiscountReason] ([fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive]) VALUES (@fldDiscountResonID, @fldDiscountResonDescription, @fldDiscountResonActive)"
				Using clsCommand As New SqlCommand(strSQL, scConnection)
					clsCommand.CommandTimeout = 60
					clsCommand.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountResonID)
					clsCommand.Parameters.Add("@fldDiscountResonDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldDiscountResonDescription)
					clsCommand.Parameters.Add("@fldDiscountResonActive", SqlDbType.Bit).Value = drRow(FieldNamefldDiscountResonActive)
					clsCommand.ExecuteNonQuery()
				End Using
			Catch ex As ThreadAbortException
				TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbDiscountReason.Insert: Error inserting record to table ""DiscountReason"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	' Insert method(s) with auto increment keys return auto increment key
	Friend Shared Function Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal strfldDiscountResonDescription As String, ByVal blnfldDiscountResonActive As Boolean) As Long
		Using TraceObject = New TraceObject
			Try
				Dim strSQL As String = "INSERT INTO [DiscountReason] ([fldDiscountResonDescription], [fldDiscountResonActive]) VALUES (@fldDiscountResonDescription, @fldDiscountResonActive)"
				' The transaction must belong to scConnection; SqlCommand refuses to execute with
				' a transaction from another connection.
				Using clsCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					clsCommand.CommandTimeout = 60
					clsCommand.Parameters.Add("@fldDiscountResonDescription", SqlDbType.VarChar).Value = strfldDiscountResonDescription
					clsCommand.Parameters.Add("@fldDiscountResonActive", SqlDbType.Bit).Value = blnfldDiscountResonActive
					clsCommand.ExecuteNonQuery()
				End Using
				' Reading @@Identity inside the same transaction returns the key even before
				' commit. If the caller later rolls back, the row disappears but the returned
				' value has already been handed out.
				Using clsCommand As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
					clsCommand.CommandTimeout = 60
					Insert = CType(clsCommand.ExecuteScalar, Long)
				End Using
			Catch ex As ThreadAbortException
				TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbDiscountReason.Insert: Error inserting record to table ""DiscountReason"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Explicit-key insert inside the caller's transaction; nothing is committed here, so the row
	''' is only durable once the caller commits.
	''' </summary>
	Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldDiscountResonID As Long, ByVal strfldDiscountResonDescription As String, ByVal blnfldDiscountResonActive As Boolean)
		Using TraceObject = New TraceObject
			Try
				Dim strSQL As String = "INSERT INTO [DiscountReason] ([fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive]) VALUES (@fldDiscountResonID, @fldDiscountResonDescription, @fldDiscountResonActive)"
				Using clsCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					clsCommand.CommandTimeout = 60
					clsCommand.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = lngfldDiscountResonID
					clsCommand.Parameters.Add("@fldDiscountResonDescription", SqlDbType.VarChar).Value = strfldDiscountResonDescription
					clsCommand.Parameters.Add("@fldDiscountResonActive", SqlDbType.Bit).Value = blnfldDiscountResonActive
					clsCommand.ExecuteNonQuery()
				End Using
			Catch ex As ThreadAbortException
				TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbDiscountReason.Insert: Error inserting record to table ""DiscountReason"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Auto-key row insert inside the caller's transaction; the generated key is written into drRow
	''' even though the caller may still roll the insert back.
	''' </summary>
	Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDbDiscountReason.clsDrDiscountReason)
		Using TraceObject = New TraceObject
			Try
				Dim strSQL As String = "INSERT INTO [DiscountReason] ([fldDiscountResonDescription], [fldDiscountResonActive]) VALUES (@fldDiscountResonDescription, @fldDiscountResonActive)"
				Using clsCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					clsCommand.CommandTimeout = 60
					clsCommand.Parameters.Add("@fldDiscountResonDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldDiscountResonDescription)
					clsCommand.Parameters.Add("@fldDiscountResonActive", SqlDbType.Bit).Value = drRow(FieldNamefldDiscountResonActive)
					clsCommand.ExecuteNonQuery()
				End Using
				Using clsCommand As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
					clsCommand.CommandTimeout = 60
					drRow(FieldNamefldDiscountResonID) = clsCommand.ExecuteScalar
				End Using
			Catch ex As ThreadAbortException
				TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbDiscountReason.InsertAutoKeys: Error inserting record to table ""DiscountReason"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Manual-key row insert inside the caller's transaction, sending the row's own ID with its
	''' description and active flag.
	''' </summary>
	Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDbDiscountReason.clsDrDiscountReason)
		Using TraceObject = New TraceObject
			Try
				Dim strSQL As String = "INSERT INTO [DiscountReason] ([fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive]) VALUES (@fldDiscountResonID, @fldDiscountResonDescription, @fldDiscountResonActive)"
				Using clsCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					clsCommand.CommandTimeout = 60
					clsCommand.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountResonID)
					clsCommand.Parameters.Add("@fldDiscountResonDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldDiscountResonDescription)
					clsCommand.Parameters.Add("@fldDiscountResonActive", SqlDbType.Bit).Value = drRow(FieldNamefldDiscountResonActive)
					clsCommand.ExecuteNonQuery()
				End Using
			Catch ex As ThreadAbortException
				TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbDiscountReason.Insert: Error inserting record to table ""DiscountReason"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
#End Region

#Region " Update methods "
	' Update all fields methods
	Friend Shared Sub Update(ByVal lngfldDiscountResonID As Long, ByVal strfldDiscountResonDescription As String, ByVal blnfldDiscountResonActive As Boolean)
		Using TraceObject = New TraceObject
			Try
				' The WHERE clause on the key limits the update to at most one record when IDs are
				' unique, and the key itself is never changed.
				Dim strSQL As String = "UPDATE [DiscountReason] SET [fldDiscountResonDescription] = @fldDiscountResonDescription, [fldDiscountResonActive] = @fldDiscountResonActive WHERE [fldDiscountResonID] = @fldDiscountResonID"
				Using clsConnection As New SqlConnection(g_strConnectionString)
					clsConnection.Open()
					Using clsCommand As New SqlCommand(strSQL, clsConnection)
						clsCommand.CommandTimeout = 60
						clsCommand.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = lngfldDiscountResonID
						clsCommand.Parameters.Add("@fldDiscountResonDescription", SqlDbType.VarChar).Value = strfldDiscountResonDescription
						clsCommand.Parameters.Add("@fldDiscountResonActive", SqlDbType.Bit).Value = blnfldDiscountResonActive
						clsCommand.ExecuteNonQuery()
					End Using
					clsConnection.Close()
				End Using
			Catch ex As ThreadAbortException
				TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbDiscountReason.Update: Error updating record in table ""DiscountReason"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	''' <summary>
	''' The row's ID selects the record and its other two values replace the stored ones; as above,
	''' a missing ID updates nothing without any error.
	''' </summary>
	Friend Shared Sub Update(ByVal drRow As clsDbDiscountReason.clsDrDiscountReason)
		Using TraceObject = New TraceObject
			Try
				Dim strSQL As String = "UPDATE [DiscountReason] SET [fldDiscountResonDescription] = @fldDiscountResonDescription, [fldDiscountResonActive] = @fldDiscountResonActive WHERE [fldDiscountResonID] = @fldDiscountResonID"
				Using clsConnection As New SqlConnection(g_strConnectionString)
					clsConnection.Open()
					Using clsCommand As New SqlCommand(strSQL, clsConnection)
						clsCommand.CommandTimeout = 60
						clsCommand.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountResonID)
						clsCommand.Parameters.Add("@fldDiscountResonDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldDiscountResonDescription)
						clsCommand.Parameters.Add("@fldDiscountResonActive", SqlDbType.Bit).Value = drRow(FieldNamefldDiscountResonActive)
						clsCommand.ExecuteNonQuery()
					End Using
					clsConnection.Close()
				End Using
			Catch ex As ThreadAbortException
				TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbDiscountReason.Update: Error updating record in table ""DiscountReason"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	' Update some field methods
	Friend Shared Sub Update(ByVal lngfldDiscountResonID As Long, ByVal ParamArray aspParams() As SqlParameter)
		Using TraceObject = New TraceObject
			Dim strSQL As String
			Dim lstrParams = New List(Of String)
			Try
				' Example: one parameter named "@fldDiscountResonActive" becomes
				' "[fldDiscountResonActive] = @fldDiscountResonActive", giving "UPDATE
				' [DiscountReason] SET [fldDiscountResonActive] = @fldDiscountResonActive WHERE
				' [fldDiscountResonID] = @fldDiscountResonID".
				For Each spParam As SqlParameter In aspParams
					' The check runs inside the Try, so this exception is caught by the general
					' handler below and arrives at the caller wrapped in a second
					' ApplicationException that carries its message.
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' The column name is bracketed in the SQL text while the value always travels
					' as a parameter. A name that is not a column of DiscountReason fails at the
					' server, not here.
					lstrParams.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
				Next
				' With an empty parameter array the SET list is empty and the statement is invalid
				' SQL, so the server rejects it and the error surfaces as an update failure.
				strSQL = "UPDATE [DiscountReason] SET " & String.Join(", ", lstrParams.ToArray) & " WHERE [fldDiscountResonID] = @fldDiscountResonID"
				Using clsConnection As New SqlConnection(g_strConnectionString)
					clsConnection.Open()
					Using clsCommand As New SqlCommand(strSQL, clsConnection)
						clsCommand.CommandTimeout = 60
						' The key parameter is added here by the method itself, so callers pass
						' only the columns to change.
						clsCommand.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = lngfldDiscountResonID
						' AddRange attaches the caller's SqlParameter objects to this command; a
						' SqlParameter can belong to only one parameter collection, so the same
						' objects cannot be passed to another command while this one holds them.
						clsCommand.Parameters.AddRange(aspParams)
						clsCommand.ExecuteNonQuery()
					End Using
					clsConnection.Close()
				End Using
			Catch ex As ThreadAbortException
				TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbDiscountReason.Update: Error updating record in table ""DiscountReason"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
#End Region

End Class

Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosLoyaltyAppFiles
	' Constant for each field name
	Public Const FieldNamePosLoyaltyAppFileID As String = "PosLoyaltyAppFileID"
	''' <summary>
	''' The commands below spell out column names, parameter names and SqlDbType values literally. A
	''' column change must be made there as well as in these constants.
	''' </summary>
	Public Const FieldTypePosLoyaltyAppFileID As SqlDbType = SqlDbType.UniqueIdentifier
	Public Const FieldNameFileName As String = "FileName"
	Public Const FieldTypeFileName As SqlDbType = SqlDbType.NVarChar
	Public Const FieldNameFileData As String = "FileData"
	Public Const FieldTypeFileData As SqlDbType = SqlDbType.Image


	' Constructor
	Public Sub New()

	End Sub

	''' <summary>
	''' Inserts an instance of <see cref="clsDbPosLoyaltyAppFiles"/> into the database.
	''' </summary>
	''' <param name="guidPosLoyaltyAppFileID">A field of type UniqueIdentifier</param>
	''' <param name="strFileName">A field of type NVarChar</param>
	''' <param name="abytFileData">A field of type Image</param>
	Friend Shared Sub Insert(
		ByVal guidPosLoyaltyAppFileID As Guid,
		ByVal strFileName As String,
		ByVal abytFileData As Byte())

		Using objTraceObject As New TraceObject()
			Try
				' The ID is always supplied by the caller. None is generated or read back here.
				Dim strSql As String = "INSERT INTO [PosLoyaltyAppFiles] ([PosLoyaltyAppFileID], [FileName], [FileData]) " _
				 & "VALUES (@PosLoyaltyAppFileID, @FileName, @FileData)"

				' Each call opens its own connection, so this statement is never part of a
				' caller's transaction and commits on its own.
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSql, scConnection)
						' Sixty seconds is twice the SqlCommand default of 30. Every command in
						' this class uses the same value.
						scCommand.CommandTimeout = 60

						scCommand.Parameters.Add("@PosLoyaltyAppFileID", SqlDbType.UniqueIdentifier).Value = guidPosLoyaltyAppFileID
						' A Nothing file name or data array makes SqlClient treat the parameter as
						' not supplied, and the statement fails. These overloads cannot store
						' NULL.
						scCommand.Parameters.Add("@FileName", SqlDbType.NVarChar).Value = strFileName
						scCommand.Parameters.Add("@FileData", SqlDbType.Image).Value = abytFileData

						scCommand.ExecuteNonQuery()
					End Using

					scConnection.Close()
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				objTraceObject.Exception(exThreadAbort)
				Throw
			Catch exException As Exception
				objTraceObject.Exception(exException)
				' Every other failure, including SqlException, reaches callers as
				' ApplicationException with the original as InnerException and its message
				' appended.
				Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Insert: Error inserting record to table ""PosLoyaltyAppFiles"": " & exException.Message,
					exException)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Inserts an instance of <see cref="clsDrPosLoyaltyAppFiles"/> into the database.
	''' </summary>
	''' <param name="drRow">A <see cref="clsDrPosLoyaltyAppFiles"/> object.</param>
	Friend Shared Sub InsertManualKeys(
	 ByVal drRow As clsDrPosLoyaltyAppFiles)

		Using objTraceObject As New TraceObject()
			Try
				Dim strSql As String = "INSERT INTO [PosLoyaltyAppFiles] ([PosLoyaltyAppFileID], [FileName], [FileData]) " _
				 & "VALUES (@PosLoyaltyAppFileID, @FileName, @FileData)"

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 60

						' Add each parameter
						scCommand.Parameters.Add("@PosLoyaltyAppFileID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosLoyaltyAppFileID)
						scCommand.Parameters.Add("@FileName", SqlDbType.NVarChar).Value = drRow(FieldNameFileName)
						scCommand.Parameters.Add("@FileData", SqlDbType.Image).Value = drRow(FieldNameFileData)

						scCommand.ExecuteNonQuery()
					End Using

					scConnection.Close()
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				objTraceObject.Exception(exThreadAbort)
				Throw
			Catch exException As Exception
				objTraceObject.Exception(exException)
				Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Insert: Error inserting record to table ""PosLoyaltyAppFiles"": " & exException.Message,
					exException)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Inserts an instance of <see cref="clsDbPosLoyaltyAppFiles"/> into the database. Uses the provided connection instance.
	''' </summary>
	''' <param name="guidPosLoyaltyAppFileID">A field of type UniqueIdentifier</param>
	''' <param name="strFileName">A field of type NVarChar</param>
	''' <param name="abytFileData">A field of type Image</param>
	''' <param name="scConnection">An open <see cref="SqlConnection"/> object.</param>
	Friend Shared Sub Insert(
		ByVal scConnection As SqlConnection,
		ByVal guidPosLoyaltyAppFileID As Guid,
		ByVal strFileName As String,
		ByVal abytFileData As Byte())

		Using objTraceObject As New TraceObject()
			Try
				Dim strSql As String = "INSERT INTO [PosLoyaltyAppFiles] ([PosLoyaltyAppFileID], [FileName], [FileData]) " _
				 & "VALUES (@PosLoyaltyAppFileID, @FileName, @FileData)"

				' The caller owns the connection: it must already be open, and it is left open
				' here. If it has a pending local transaction, SqlClient rejects a command without
				' one, so use the overload that takes stTransaction.
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60

					scCommand.Parameters.Add("@PosLoyaltyAppFileID", SqlDbType.UniqueIdentifier).Value = guidPosLoyaltyAppFileID
					scCommand.Parameters.Add("@FileName", SqlDbType.NVarChar).Value = strFileName
					scCommand.Parameters.Add("@FileData", SqlDbType.Image).Value = abytFileData

					scCommand.ExecuteNonQuery()
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				objTraceObject.Exception(exThreadAbort)
				Throw
			Catch exException As Exception
				objTraceObject.Exception(exException)
				Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Insert: Error inserting record to table ""PosLoyaltyAppFiles"": " & exException.Message,
					exException)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Inserts an instance of <see cref="clsDrPosLoyaltyAppFiles"/> into the database. Uses the provided connection instance.
	''' </summary>
	''' <param name="drRow">A <see cref="clsDrPosLoyaltyAppFiles"/> object.</param>
	''' <param name="scConnection">An open <see cref="SqlConnection"/> object.</param>
	Friend Shared Sub InsertManualKeys(
		ByVal scConnection As SqlConnection,
		ByVal drRow As clsDrPosLoyaltyAppFiles)

		Using objTraceObject As New TraceObject()
			Try
				Dim strSql As String = "INSERT INTO [PosLoyaltyAppFiles] ([PosLoyaltyAppFileID], [FileName], [FileData]) " _
				 & "VALUES (@PosLoyaltyAppFileID, @FileName, @FileData)"

				' Same ownership rule as the connection overload of Insert: the connection must be
				' open, is not closed here, and must have no pending transaction.
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60

					' Add each parameter
					scCommand.Parameters.Add("@PosLoyaltyAppFileID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosLoyaltyAppFileID)
					scCommand.Parameters.Add("@FileName", SqlDbType.NVarChar).Value = drRow(FieldNameFileName)
					scCommand.Parameters.Add("@FileData", SqlDbType.Image).Value = drRow(FieldNameFileData)

					scCommand.ExecuteNonQuery()
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				objTraceObject.Exception(exThreadAbort)
				Throw
			Catch exException As Exception
				objTraceObject.Exception(exException)
				Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Insert: Error inserting record to table ""PosLoyaltyAppFiles"": " & exException.Message,
					exException)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Inserts an instance of <see cref="clsDbPosLoyaltyAppFiles"/> into the database. Uses the provided connection and transaction instances.
	''' </summary>
	''' <param name="guidPosLoyaltyAppFileID">A field of type UniqueIdentifier</param>
	''' <param name="strFileName">A field of type NVarChar</param>
	''' <param name="abytFileData">A field of type Image</param>
	''' <param name="scConnection">An open <see cref="SqlConnection"/> object.</param>
	''' <param name="stTransaction">A <see cref="SqlTransaction"/> object.</param>
	Friend Shared Sub Insert(
		ByVal scConnection As SqlConnection,
		ByVal stTransaction As SqlTransaction,
		ByVal guidPosLoyaltyAppFileID As Guid,
		ByVal strFileName As String,
		ByVal abytFileData As Byte())

		Using objTraceObject As New TraceObject()
			Try
				Dim strSql As String = "INSERT INTO [PosLoyaltyAppFiles] ([PosLoyaltyAppFileID], [FileName], [FileData]) " _
				 & "VALUES (@PosLoyaltyAppFileID, @FileName, @FileData)"

				' stTransaction must have been begun on scConnection. Commit or rollback is left
				' to the caller, including after an exception from this method.
				Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
					scCommand.CommandTimeout = 60

					scCommand.Parameters.Add("@PosLoyaltyAppFileID", SqlDbType.UniqueIdentifier).Value = guidPosLoyaltyAppFileID
					scCommand.Parameters.Add("@FileName", SqlDbType.NVarChar).Value = strFileName
					scCommand.Parameters.Add("@FileData", SqlDbType.Image).Value = abytFileData

					scCommand.ExecuteNonQuery()
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				objTraceObject.Exception(exThreadAbort)
				Throw
			Catch exException As Exception
				objTraceObject.Exception(exException)
				Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Insert: Error inserting record to table ""PosLoyaltyAppFiles"": " & exException.Message,
					exException)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Inserts an instance of <see cref="clsDrPosLoyaltyAppFiles"/> into the database. Uses the provided connection and transaction instances.
	''' </summary>
	''' <param name="drRow">A <see cref="clsDrPosLoyaltyAppFiles"/> object.</param>
	''' <param name="scConnection">An open <see cref="SqlConnection"/> object.</param>
	''' <param name="stTransaction">A <see cref="SqlTransaction"/> object.</param>
	Friend Shared Sub InsertManualKeys(
		ByVal scConnection As SqlConnection,
		ByVal stTransaction As SqlTransaction,
		ByVal drRow As clsDrPosLoyaltyAppFiles)

		Using objTraceObject As New TraceObject()
			Try
				Dim strSql As String = "INSERT INTO [PosLoyaltyAppFiles] ([PosLoyaltyAppFileID], [FileName], [FileData]) " _
				 & "VALUES (@PosLoyaltyAppFileID, @FileName, @FileData)"

				' Transaction rules as in the Insert above. The row's key and values are sent
				' unchanged.
				Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
					scCommand.CommandTimeout = 60

					' Add each parameter
					scCommand.Parameters.Add("@PosLoyaltyAppFileID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosLoyaltyAppFileID)
					scCommand.Parameters.Add("@FileName", SqlDbType.NVarChar).Value = drRow(FieldNameFileName)
					scCommand.Parameters.Add("@FileData", SqlDbType.Image).Value = drRow(FieldNameFileData)

					scCommand.ExecuteNonQuery()
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				objTraceObject.Exception(exThreadAbort)
				Throw
			Catch exException As Exception
				objTraceObject.Exception(exException)
				Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Insert: Error inserting record to table ""PosLoyaltyAppFiles"": " & exException.Message,
					exException)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Updates the database table with the values in this row.
	''' </summary>
	''' <param name="guidPosLoyaltyAppFileID">A field of type UniqueIdentifier</param>
	''' <param name="strFileName">A field of type NVarChar</param>
	''' <param name="abytFileData">A field of type Image</param>
	Friend Shared Sub Update(
		ByVal guidPosLoyaltyAppFileID As Guid,
		ByVal strFileName As String,
		ByVal abytFileData As Byte())

		Using objTraceObject As New TraceObject()
			Try
				' Both columns are always overwritten. To change only one, use the ParamArray
				' overload.
				Dim strSql As String = "UPDATE [PosLoyaltyAppFiles] SET " _
				 & "[FileName] = @FileName, " _
				 & "[FileData] = @FileData " _
				 & "WHERE [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID"

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 60

						scCommand.Parameters.Add("@PosLoyaltyAppFileID", SqlDbType.UniqueIdentifier).Value = guidPosLoyaltyAppFileID
						scCommand.Parameters.Add("@FileName", SqlDbType.NVarChar).Value = strFileName
						scCommand.Parameters.Add("@FileData", SqlDbType.Image).Value = abytFileData

						' The affected-row count is ignored. An ID with no matching row completes
						' without error and changes nothing.
						scCommand.ExecuteNonQuery()
					End Using

					scConnection.Close()
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				objTraceObject.Exception(exThreadAbort)
				Throw
			Catch exException As Exception
				objTraceObject.Exception(exException)
				Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Update: Error updating record in table ""PosLoyaltyAppFiles"": " & exException.Message,
					exException)
			End Try
		End Using
	End Sub


	''' <summary>
	''' Updates a record in the database with the values in the <see cref="clsDrPosLoyaltyAppFiles"/> object.
	''' </summary>
	''' <param name="drRow">A <see cref="clsDrPosLoyaltyAppFiles"/> object.</param>
	''' <remarks>The record is located using the the primary key provided by <paramref name="drRow"/>.</remarks>
	Friend Shared Sub Update(ByVal drRow As clsDrPosLoyaltyAppFiles)
		Using objTraceObject As New TraceObject()
			Try
				' The row's key selects the record, and its FileName and FileData replace the
				' stored ones. A key with no match changes nothing and raises no error.
				Dim strSql As String = "UPDATE [PosLoyaltyAppFiles] SET " _
				 & "[FileName] = @FileName, " _
				 & "[FileData] = @FileData " _
				 & "WHERE [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID"

				' A separate connection per call, so this update commits on its own, outside any
				' caller transaction.
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 60

						scCommand.Parameters.Add("@PosLoyaltyAppFileID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosLoyaltyAppFileID)
						scCommand.Parameters.Add("@FileName", SqlDbType.NVarChar).Value = drRow(FieldNameFileName)
						scCommand.Parameters.Add("@FileData", SqlDbType.Image).Value = drRow(FieldNameFileData)

						scCommand.ExecuteNonQuery()
					End Using

					scConnection.Close()
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				objTraceObject.Exception(exThreadAbort)
				Throw
			Catch exException As Exception
				objTraceObject.Exception(exException)
				Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Update: Error updating record in table ""PosLoyaltyAppFiles"": " & exException.Message,
					exException)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Updates the database table with only the provided parameters.
	''' </summary>
	''' <remarks>This method passes parameter names directly into the SQL statement. Parameter names must be a leading '@'
	''' followed by letters, digits or underscores. Always pass user-provided values through an SqlParameter.</remarks>
	Friend Shared Sub Update(ByVal guidPosLoyaltyAppFileID As Guid,
	  ParamArray aspParams As SqlParameter())
		Using objTraceObject As New TraceObject()
			Try
				' Names are checked before any connection is opened, so a bad name throws without
				' reaching the database. That ApplicationException is caught below and wrapped
				' again, so callers see the Update message with it as InnerException.
				Dim astrSqlUpdateList As New List(Of String)

				For Each spParam As SqlParameter In aspParams
					' The pattern below also requires the '@'. This earlier test only gives a more
					' specific message for that case.
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' In .NET, \w also matches non-ASCII letters and digits, so such names pass
					' and reach the SQL as column names.
					If Not Regex.IsMatch(spParam.ParameterName, "^@\w+$") Then
						Throw New ApplicationException("Parameter name contains invalid characters. Parameter: " & spParam.ParameterName)
					End If

					' The column name is the parameter name without its '@', so each parameter
					' must be named after the column it sets. For example, "@FileName" yields
					' "[FileName] = @FileName". The check above keeps ']' out of the name, so the
					' bracketed identifier cannot be closed early.
					astrSqlUpdateList.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
				Next

				' With no parameters the SET list is empty and the statement is invalid, so the
				' call fails at ExecuteNonQuery as an ApplicationException. Two parameters,
				' @FileName and @FileData, give "SET [FileName] = @FileName, [FileData] =
				' @FileData".
				Dim strSql As String = "UPDATE [PosLoyaltyAppFiles] SET " _
						 & String.Join(", ", astrSqlUpdateList.ToArray) _
						 & " WHERE [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID"

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 60

						scCommand.Parameters.Add("@PosLoyaltyAppFileID", SqlDbType.UniqueIdentifier).Value = guidPosLoyaltyAppFileID
						' SqlClient lets a SqlParameter belong to only one command's collection,
						' and disposing the command does not release it. Callers must build new
						' SqlParameter objects for every call rather than reuse ones passed
						' before.
						scCommand.Parameters.AddRange(aspParams)

						scCommand.ExecuteNonQuery()
					End Using

					scConnection.Close()
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				objTraceObject.Exception(exThreadAbort)
				Throw
			Catch exException As Exception
				objTraceObject.Exception(exException)
				Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Update: Error updating record in table ""PosLoyaltyAppFiles"": " & exException.Message,
					exException)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Updates the database table with the values in this row. Uses the provided connection instance.
	''' </summary>
	''' <param name="guidPosLoyaltyAppFileID">A field of type UniqueIdentifier</param>
	''' <param name="strFileName">A field of type NVarChar</param>
	''' <param name="abytFileData">A field of type Image</param>
	''' <param name="scConnection">An open <see cref="SqlConnection"/> object.</param>
	Friend Shared Sub Update(
			ByVal scConnection As SqlConnection,
			ByVal guidPosLoyaltyAppFileID As Guid,
			ByVal strFileName As String,
			ByVal abytFileData As Byte())

		Using objTraceObject As New TraceObject()
			Try
				Dim strSql As String = "UPDATE [PosLoyaltyAppFiles] SET " _
				 & "[FileName] = @FileName, " _
				 & "[FileData] = @FileData " _
				 & "WHERE [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID"

				' The connection must be open and is left open. If it has a pending local
				' transaction, call the overload that takes stTransaction instead.
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60

					scCommand.Parameters.Add("@PosLoyaltyAppFileID", SqlDbType.UniqueIdentifier).Value = guidPosLoyaltyAppFileID
					scCommand.Parameters.Add("@FileName", SqlDbType.NVarChar).Value = strFileName
					scCommand.Parameters.Add("@FileData", SqlDbType.Image).Value = abytFileData

					scCommand.ExecuteNonQuery()
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				objTraceObject.Exception(exThreadAbort)
				Throw
			Catch exException As Exception
				objTraceObject.Exception(exException)
				Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Update: Error updating record in table ""PosLoyaltyAppFiles"": " & exException.Message,
					exException)
			End Try
		End Using
	End Sub


	''' <summary>
	''' Updates a record in the database with the values in the <see cref="clsDrPosLoyaltyAppFiles"/> object. Uses the provided connection instance.
	''' </summary>
	''' <param name="drRow">A <see cref="clsDrPosLoyaltyAppFiles"/> object.</param>
	''' <param name="scConnection">An open <see cref="SqlConnection"/> object.</param>
	''' <remarks>The record is located using the the primary key provided by <paramref name="drRow"/>.</remarks>
	Friend Shared Sub Update(
			ByVal scConnection As SqlConnection,
			ByVal drRow As clsDrPosLoyaltyAppFiles)

		Using objTraceObject As New TraceObject()
			Try
				Dim strSql As String = "UPDATE [PosLoyaltyAppFiles] SET " _
				 & "[FileName] = @FileName, " _
				 & "[FileData] = @FileData " _
				 & "WHERE [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID"

				' Uses the caller's open connection without a transaction. It is rejected if that
				' connection has one pending.
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60

					scCommand.Parameters.Add("@PosLoyaltyAppFileID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosLoyaltyAppFileID)
					scCommand.Parameters.Add("@FileName", SqlDbType.NVarChar).Value = drRow(FieldNameFileName)
					scCommand.Parameters.Add("@FileData", SqlDbType.Image).Value = drRow(FieldNameFileData)

					scCommand.ExecuteNonQuery()
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				objTraceObject.Exception(exThreadAbort)
				Throw
			Catch exException As Exception
				objTraceObject.Exception(exException)
				Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Update: Error updating record in table ""PosLoyaltyAppFiles"": " & exException.Message,
					exException)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Updates the database table with only the provided parameters. Uses the provided connection instance.
	''' </summary>
	''' <param name="scConnection">An open <see cref="SqlConnection"/> object.</param>
	''' <remarks>This method passes parameter names directly into the SQL statement. Parameter names must be a leading '@'
	''' followed by letters, digits or underscores. Always pass user-provided values through an SqlParameter.</remarks>
	Friend Shared Sub Update(
			ByVal scConnection As SqlConnection,
			ByVal guidPosLoyaltyAppFileID As Guid,
			ParamArray aspParams As SqlParameter())

		Using objTraceObject As New TraceObject()
			Try
				Dim astrSqlUpdateList As New List(Of String)

				' Name rules as in the overload above: a leading '@', then word characters only.
				' The name after '@' must be a column of PosLoyaltyAppFiles.
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					If Not Regex.IsMatch(spParam.ParameterName, "^@\w+$") Then
						Throw New ApplicationException("Parameter name contains invalid characters. Parameter: " & spParam.ParameterName)
					End If

					' The parameter name doubles as the column name, so "@FileData" sets
					' [FileData].
					astrSqlUpdateList.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
				Next

				' An empty parameter list leaves the SET clause empty, and the statement fails
				' when executed.
				Dim strSql As String = "UPDATE [PosLoyaltyAppFiles] SET " _
						 & String.Join(", ", astrSqlUpdateList.ToArray) _
						 & " WHERE [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID"

				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60

					scCommand.Parameters.Add("@PosLoyaltyAppFileID", SqlDbType.UniqueIdentifier).Value = guidPosLoyaltyAppFileID
					' Each SqlParameter stays bound to this command's collection; pass new
					' instances on every call.
					scCommand.Parameters.AddRange(aspParams)

					scCommand.ExecuteNonQuery()
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				objTraceObject.Exception(exThreadAbort)
				Throw
			Catch exException As Exception
				objTraceObject.Exception(exException)
				Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Update: Error updating record in table ""PosLoyaltyAppFiles"": " & exException.Message,
					exException)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Updates the database table with the values in this row. Uses the provided connection and transaction instances.
	''' </summary>
	''' <param name="guidPosLoyaltyAppFileID">A field of type UniqueIdentifier</param>
	''' <param name="strFileName">A field of type NVarChar</param>
	''' <param name="abytFileData">A field of type Image</param>
	''' <param name="scConnection">An open <see cref="SqlConnection"/> object.</param>
	''' <param name="stTransaction">A <see cref="SqlTransaction"/> object.</param>
	Friend Shared Sub Update(
		ByVal scConnection As SqlConnection,
		ByVal stTransaction As SqlTransaction,
		ByVal guidPosLoyaltyAppFileID As Guid,
		ByVal strFileName As String,
		ByVal abytFileData As Byte())

		Using objTraceObject As New TraceObject()
			Try
				Dim strSql As String = "UPDATE [PosLoyaltyAppFiles] SET " _
				 & "[FileName] = @FileName, " _
				 & "[FileData] = @FileData " _
				 & "WHERE [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID"

				' stTransaction must belong to scConnection. The caller commits or rolls back;
				' nothing here does either.
				Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
					scCommand.CommandTimeout = 60

					scCommand.Parameters.Add("@PosLoyaltyAppFileID", SqlDbType.UniqueIdentifier).Value = guidPosLoyaltyAppFileID
					scCommand.Parameters.Add("@FileName", SqlDbType.NVarChar).Value = strFileName
					scCommand.Parameters.Add("@FileData", SqlDbType.Image).Value = abytFileData

					scCommand.ExecuteNonQuery()
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				objTraceObject.Exception(exThreadAbort)
				Throw
			Catch exException As Exception
				objTraceObject.Exception(exException)
				Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Update: Error updating record in table ""PosLoyaltyAppFiles"": " & exException.Message,
					exException)
			End Try
		End Using
	End Sub


	''' <summary>
	''' Updates a record in the database with the values in the <see cref="clsDrPosLoyaltyAppFiles"/> object. Uses the provided connection and transaction instances.
	''' </summary>
	''' <param name="drRow">A <see cref="clsDrPosLoyaltyAppFiles"/> object.</param>
	''' <param name="scConnection">An open <see cref="SqlConnection"/> object.</param>
	''' <param name="stTransaction">A <see cref="SqlTransaction"/> object.</param>
	''' <remarks>The record is located using the the primary key provided by <paramref name="drRow"/>.</remarks>
	Friend Shared Sub Update(
		ByVal scConnection As SqlConnection,
		ByVal stTransaction As SqlTransaction,
		ByVal drRow As clsDrPosLoyaltyAppFiles)

		Using objTraceObject As New TraceObject()
			Try
				Dim strSql As String = "UPDATE [PosLoyaltyAppFiles] SET " _
				 & "[FileName] = @FileName, " _
				 & "[FileData] = @FileData " _
				 & "WHERE [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID"

				' Transaction rules as above. The record is found by the row's key, and both
				' columns are replaced.
				Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
					scCommand.CommandTimeout = 60

					scCommand.Parameters.Add("@PosLoyaltyAppFileID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosLoyaltyAppFileID)
					scCommand.Parameters.Add("@FileName", SqlDbType.NVarChar).Value = drRow(FieldNameFileName)
					scCommand.Parameters.Add("@FileData", SqlDbType.Image).Value = drRow(FieldNameFileData)

					scCommand.ExecuteNonQuery()
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				objTraceObject.Exception(exThreadAbort)
				Throw
			Catch exException As Exception
				objTraceObject.Exception(exException)
				Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Update: Error updating record in table ""PosLoyaltyAppFiles"": " & exException.Message,
					exException)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Updates the database table with only the provided parameters. Uses the provided connection and transaction instances.
	''' </summary>
	''' <param name="stTransaction">A <see cref="SqlTransaction"/> object.</param>
	''' <remarks>This method passes parameter names directly into the SQL statement. Parameter names must be a leading '@'
	''' followed by letters, digits or underscores. Always pass user-provided values through an SqlParameter.</remarks>
	Friend Shared Sub Update(
		ByVal scConnection As SqlConnection,
		ByVal stTransaction As SqlTransaction,
		ByVal guidPosLoyaltyAppFileID As Guid,
		ParamArray aspParams As SqlParameter())

		Using objTraceObject As New TraceObject()
			Try
				Dim astrSqlUpdateList As New List(Of String)

				' Names are validated before the statement is built, so no unchecked text reaches
				' the SQL.
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					If Not Regex.IsMatch(spParam.ParameterName, "^@\w+$") Then
						Throw New ApplicationException("Parameter name contains invalid characters. Parameter: " & spParam.ParameterName)
					End If

					' The column is the parameter name without '@'. For example, "@FileName"
					' becomes "[FileName] = @FileName".
					astrSqlUpdateList.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
				Next

				' No parameters means an empty SET list and a failure at execution, which the
				' caller sees as ApplicationException.
				Dim strSql As String = "UPDATE [PosLoyaltyAppFiles] SET " _
						 & String.Join(", ", astrSqlUpdateList.ToArray) _
						 & " WHERE [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID"

				' stTransaction must have been begun on scConnection. A failure here leaves the
				' transaction open for the caller to roll back.
				Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
					scCommand.CommandTimeout = 60

					scCommand.Parameters.Add("@PosLoyaltyAppFileID", SqlDbType.UniqueIdentifier).Value = guidPosLoyaltyAppFileID
					' The SqlParameter objects join this command's collection permanently; do not
					' reuse them in a later call.
					scCommand.Parameters.AddRange(aspParams)

					scCommand.ExecuteNonQuery()
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				objTraceObject.Exception(exThreadAbort)
				Throw
			Catch exException As Exception
				objTraceObject.Exception(exException)
				Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Update: Error updating record in table ""PosLoyaltyAppFiles"": " & exException.Message,
					exException)
			End Try
		End Using
	End Sub

End Class

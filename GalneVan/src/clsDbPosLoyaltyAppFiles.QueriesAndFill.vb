Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosLoyaltyAppFiles

#Region " Fill Methods "

	''' <summary>
	''' Reads the row whose PosLoyaltyAppFileID equals the given Guid into a new
	''' clsDsPosLoyaltyAppFiles, using the caller's connection and transaction. The caller owns both
	''' and must dispose them. If the connection is closed, SqlDataAdapter.Fill opens it and closes
	''' it again afterward. A transaction, though, needs the connection already open. When nothing
	''' matches, the returned dataset holds no rows rather than being Nothing.
	''' </summary>
	Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPosLoyaltyAppFileID As System.Guid) As clsDsPosLoyaltyAppFiles

		' The trace object wraps the whole body, so it is disposed however the method exits, and
		' each Catch hands it the exception before rethrowing.
		Using objPerformance As New modPerformance.TraceObject
			Dim dsDataSet As clsDsPosLoyaltyAppFiles

			Try
				Dim strSQL As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] " & _
					"FROM [PosLoyaltyAppFiles] " & _
					"WHERE [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID"

				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					' Sixty seconds replaces the SqlCommand default of thirty, and every query in
					' this class uses the same limit.
					scCommand.CommandTimeout = 60
					' AddWithValue infers the SQL type from the Guid, so the parameter is sent as
					' a uniqueidentifier.
					scCommand.Parameters.AddWithValue("@PosLoyaltyAppFileID", guidPosLoyaltyAppFileID)

					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						dsDataSet = New clsDsPosLoyaltyAppFiles
						' Results are loaded into the dataset table named PosLoyaltyAppFiles. The
						' same name appears in every method here, so all of them fill the same
						' table.
						sdaDataAdapter.Fill(dsDataSet, "PosLoyaltyAppFiles")
					End Using
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				' ThreadAbortException gets its own Catch so it is rethrown unchanged with Throw.
				' Otherwise the general Catch below would wrap it in an ApplicationException.
				objPerformance.Exception(exThread)
				Throw

			Catch ex As Exception
				objPerformance.Exception(ex)
				' Wraps any other failure with the method name and table prefixed to the original
				' message, and keeps the original as InnerException for the stack trace.
				Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetDataSet: Error retrieving data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)

			End Try

			' dsDataSet is always assigned when the Try completes, because every failure path
			' above throws before reaching this Return.
			Return dsDataSet

		End Using

	End Function


	''' <summary>
	''' Same query, parameters and result as GetDataSet for one ID on the caller's connection and
	''' transaction. Only the error message prefix differs.
	''' </summary>
	Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPosLoyaltyAppFileID As System.Guid) As clsDsPosLoyaltyAppFiles

		Using objPerformance As New modPerformance.TraceObject
			Dim dsDataSet As clsDsPosLoyaltyAppFiles

			Try
				Dim strSQL As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] " & _
					"FROM [PosLoyaltyAppFiles] " & _
					"WHERE [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID"

				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@PosLoyaltyAppFileID", guidPosLoyaltyAppFileID)

					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						dsDataSet = New clsDsPosLoyaltyAppFiles
						sdaDataAdapter.Fill(dsDataSet, "PosLoyaltyAppFiles")
					End Using
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				objPerformance.Exception(exThread)
				Throw

			Catch ex As Exception
				objPerformance.Exception(ex)
				Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetRecord: Error retrieving data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)

			End Try

			Return dsDataSet

		End Using

	End Function


	''' <summary>
	''' Builds an equality filter from the supplied parameters, one clause per parameter, joined
	''' with AND. Each parameter's name, minus its '@', is used as the column name. With no
	''' parameters, no WHERE clause is added and every row of the table is returned.
	''' </summary>
	Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosLoyaltyAppFiles

		Using objPerformance As New modPerformance.TraceObject
			Dim dsDataSet As clsDsPosLoyaltyAppFiles

			Try
				Dim lstrClauses As New List(Of String)
				Dim strSQL As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] " & _
				"FROM [PosLoyaltyAppFiles]"

				' Build the WHERE clause, and check the parameters are appropriately named
				For Each pParam As SqlParameter In aspParams
					' A badly named parameter throws inside the Try, so the general Catch rewraps
					' it. The caller sees a "GetRecord: Error retrieving data" message with this
					' text appended.
					If Not pParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
					Else
						' Trim removes '@' from both ends of the name. For example, @FileName
						' becomes the clause "[FileName] = @FileName", so the parameter name must
						' match a real column.
						lstrClauses.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
					End If
				Next

				If lstrClauses.Count > 0 Then
					' Example: parameters @FileName and @PosLoyaltyAppFileID produce "WHERE
					' [FileName] = @FileName AND [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID", in
					' the order the caller passed them.
					strSQL &= " WHERE " & Join(lstrClauses.ToArray, " AND ")
				End If

				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					' The caller's own SqlParameter objects are attached to this command. ADO.NET
					' does not allow one SqlParameter in two collections at once, so each call
					' needs its own parameter objects.
					scCommand.Parameters.AddRange(aspParams)

					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						dsDataSet = New clsDsPosLoyaltyAppFiles
						sdaDataAdapter.Fill(dsDataSet, "PosLoyaltyAppFiles")
					End Using
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				objPerformance.Exception(exThread)
				Throw

			Catch ex As Exception
				objPerformance.Exception(ex)
				Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetRecord: Error retrieving data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)

			End Try

			Return dsDataSet

		End Using

	End Function


	''' <summary>
	''' Works like the ParamArray GetRecord, except that a parameter whose Value is a String is
	''' compared with LIKE instead of '='. Wildcards are not added here, so the caller must put % or
	''' _ in the value itself.
	''' </summary>
	Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosLoyaltyAppFiles

		Using objPerformance As New modPerformance.TraceObject
			Dim dsDataSet As clsDsPosLoyaltyAppFiles

			Try
				Dim lstrClauses As New List(Of String)
				Dim strSQL As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] " & _
				"FROM [PosLoyaltyAppFiles]"

				' Build the WHERE clause, and check the parameters are appropriately named
				For Each pParam As SqlParameter In aspParams
					If Not pParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
					Else
						' The test is on the runtime type of Value. Nothing, DBNull.Value,
						' numbers, Guids and dates all fall through to '='.
						If TypeOf pParam.Value Is String Then
							' Example: @FileName with value "app%" gives "[FileName] LIKE
							' @FileName", which matches every file name starting with "app".
							lstrClauses.Add("[" & pParam.ParameterName.Trim("@"c) & "] LIKE " & pParam.ParameterName)
						Else
							' A DBNull value here yields "= @Name", which under default ANSI_NULLS
							' matches no rows, including those whose column is NULL.
							lstrClauses.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
						End If
					End If
				Next

				If lstrClauses.Count > 0 Then
					strSQL &= " WHERE " & Join(lstrClauses.ToArray, " AND ")
				End If

				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)

					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						dsDataSet = New clsDsPosLoyaltyAppFiles
						sdaDataAdapter.Fill(dsDataSet, "PosLoyaltyAppFiles")
					End Using
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				objPerformance.Exception(exThread)
				Throw

			Catch ex As Exception
				objPerformance.Exception(ex)
				' The message prefix reads GetRecord, so failures from this method are logged
				' under that name.
				Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetRecord: Error retrieving data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)

			End Try

			Return dsDataSet

		End Using

	End Function


	''' <summary>
	''' Loads every row of the table into the caller's DataSet on a new connection built from
	''' g_strConnectionString, with no transaction. Rows are added to any existing
	''' PosLoyaltyAppFiles table. If that table has a primary key, rows with a matching key are
	''' refreshed instead of being duplicated.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet)

		Using objPerformance As New modPerformance.TraceObject
			Try
				Dim strSQL As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] " & _
				"FROM [PosLoyaltyAppFiles]"

				Using scConnection As New SqlConnection(g_strConnectionString)
					' The connection is opened explicitly, so the adapter finds it open and leaves
					' it open until the explicit Close below.
					scConnection.Open()

					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60

						Using sdaDataAdapter As New SqlDataAdapter(scCommand)
							sdaDataAdapter.Fill(dsDataSet, "PosLoyaltyAppFiles")
						End Using
					End Using

					' Close runs only on success. If an exception is thrown, the enclosing Using
					' still disposes, and so closes, the connection.
					scConnection.Close()
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				objPerformance.Exception(exThread)
				Throw

			Catch ex As Exception
				objPerformance.Exception(ex)
				Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Fill: Error retrieving data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)
			End Try
		End Using

	End Sub


	''' <summary>
	''' Loads the whole table in a chosen order on its own connection. strOrderBy is inserted
	''' verbatim after ORDER BY, for example "[FileName] DESC", so it must be valid SQL for this
	''' table.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)

		Using objPerformance As New modPerformance.TraceObject
			Try
				' When strOrderBy is Nothing or empty, "ORDER BY (SELECT NULL)" keeps the
				' statement valid without imposing any particular row order.
				Dim strSQL As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] " & _
				"FROM [PosLoyaltyAppFiles] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60

						Using sdaDataAdapter As New SqlDataAdapter(scCommand)
							sdaDataAdapter.Fill(dsDataSet, "PosLoyaltyAppFiles")
						End Using
					End Using

					scConnection.Close()
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				objPerformance.Exception(exThread)
				Throw

			Catch ex As Exception
				objPerformance.Exception(ex)
				' Failures here report under the name Fill rather than FillSort.
				Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Fill: Error retrieving data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)
			End Try
		End Using

	End Sub


	''' <summary>
	''' Builds the same AND-joined equality filter as the ParamArray GetRecord, but runs it on a new
	''' connection with no transaction and adds the rows into the caller's DataSet. With no
	''' parameters, it behaves like Fill(DataSet).
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)

		Using objPerformance As New modPerformance.TraceObject
			Try
				Dim lstrClauses As New List(Of String)
				Dim strSQL As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] " & _
				"FROM [PosLoyaltyAppFiles]"

				' Build the WHERE clause, and check the parameters are appropriately named
				For Each pParam As SqlParameter In aspParams
					' The name check runs before any connection is opened, so a bad name fails
					' without touching the database.
					If Not pParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
					Else
						lstrClauses.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
					End If
				Next

				If lstrClauses.Count > 0 Then
					strSQL &= " WHERE " & Join(lstrClauses.ToArray, " AND ")
				End If

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						' The caller's parameter objects become part of this command's collection,
						' as in GetRecord.
						scCommand.Parameters.AddRange(aspParams)

						Using sdaDataAdapter As New SqlDataAdapter(scCommand)
							sdaDataAdapter.Fill(dsDataSet, "PosLoyaltyAppFiles")
						End Using
					End Using

					scConnection.Close()
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				objPerformance.Exception(exThread)
				Throw

			Catch ex As Exception
				objPerformance.Exception(ex)
				Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Fill: Error retrieving data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)
			End Try
		End Using

	End Sub


	''' <summary>
	''' Combines the equality filter with a caller-supplied ORDER BY on its own connection. The
	''' WHERE clause must be built first because SQL requires ORDER BY after it.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)

		Using objPerformance As New modPerformance.TraceObject
			Try
				Dim lstrClauses As New List(Of String)
				Dim strSQL As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] " & _
				"FROM [PosLoyaltyAppFiles]"

				' Build the WHERE clause, and check the parameters are appropriately named
				For Each pParam As SqlParameter In aspParams
					If Not pParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
					Else
						lstrClauses.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
					End If
				Next


				If lstrClauses.Count > 0 Then
					strSQL &= " WHERE " & Join(lstrClauses.ToArray, " AND ")
				End If
				' Example: strOrderBy "[FileName]" with a single @FileName parameter gives "...
				' WHERE [FileName] = @FileName ORDER BY [FileName]". An empty strOrderBy gives
				' "ORDER BY (SELECT NULL)".
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)

						Using sdaDataAdapter As New SqlDataAdapter(scCommand)
							sdaDataAdapter.Fill(dsDataSet, "PosLoyaltyAppFiles")
						End Using
					End Using

					scConnection.Close()
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				objPerformance.Exception(exThread)
				Throw

			Catch ex As Exception
				objPerformance.Exception(ex)
				Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Fill: Error retrieving data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)
			End Try
		End Using

	End Sub


	''' <summary>
	''' Filters like GetRecordLike, using LIKE for String values and '=' for everything else. It
	''' opens its own connection with no transaction and adds the rows into the caller's DataSet.
	''' </summary>
	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)

		Using objPerformance As New modPerformance.TraceObject
			Try
				Dim lstrClauses As New List(Of String)
				Dim strSQL As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] " & _
				"FROM [PosLoyaltyAppFiles]"

				' Build the WHERE clause, and check the parameters are appropriately named
				For Each pParam As SqlParameter In aspParams
					If Not pParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
					Else
						' Only the runtime type of Value chooses the operator. A SqlParameter
						' whose SqlDbType is a string type but whose Value is Nothing still gets
						' '='.
						If TypeOf pParam.Value Is String Then
							lstrClauses.Add("[" & pParam.ParameterName.Trim("@"c) & "] LIKE " & pParam.ParameterName)
						Else
							lstrClauses.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
						End If
					End If
				Next

				If lstrClauses.Count > 0 Then
					strSQL &= " WHERE " & Join(lstrClauses.ToArray, " AND ")
				End If

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)

						Using sdaDataAdapter As New SqlDataAdapter(scCommand)
							sdaDataAdapter.Fill(dsDataSet, "PosLoyaltyAppFiles")
						End Using
					End Using

					scConnection.Close()
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				objPerformance.Exception(exThread)
				Throw

			Catch ex As Exception
				objPerformance.Exception(ex)
				Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Fill: Error retrieving data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)
			End Try
		End Using

	End Sub


	''' <summary>
	''' Same LIKE/equality filter as FillLike, followed by the verbatim ORDER BY rule used by
	''' FillSort. Both are appended in that order to one statement on a new connection.
	''' </summary>
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)

		Using objPerformance As New modPerformance.TraceObject
			Try
				Dim lstrClauses As New List(Of String)
				Dim strSQL As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] " & _
				"FROM [PosLoyaltyAppFiles]"

				' Build the WHERE clause, and check the parameters are appropriately named
				For Each pParam As SqlParameter In aspParams
					If Not pParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
					Else
						If TypeOf pParam.Value Is String Then
							lstrClauses.Add("[" & pParam.ParameterName.Trim("@"c) & "] LIKE " & pParam.ParameterName)
						Else
							lstrClauses.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
						End If
					End If
				Next

				If lstrClauses.Count > 0 Then
					strSQL &= " WHERE " & Join(lstrClauses.ToArray, " AND ")
				End If
				' ORDER BY is appended even when there is no WHERE clause. It then follows the
				' FROM clause directly.
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)

						Using sdaDataAdapter As New SqlDataAdapter(scCommand)
							sdaDataAdapter.Fill(dsDataSet, "PosLoyaltyAppFiles")
						End Using
					End Using

					scConnection.Close()
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				objPerformance.Exception(exThread)
				Throw

			Catch ex As Exception
				objPerformance.Exception(ex)
				Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Fill: Error retrieving data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)
			End Try
		End Using

	End Sub


	''' <summary>
	''' Loads the rows with the given PosLoyaltyAppFileID into the caller's DataSet on a new
	''' connection with no transaction. Unlike GetRecord, the rows are merged into an existing
	''' dataset instead of a fresh one.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal guidPosLoyaltyAppFileID As System.Guid)

		Using objPerformance As New modPerformance.TraceObject
			Try
				Dim strSQL As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] " & _
					"FROM [PosLoyaltyAppFiles] " & _
					"WHERE [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID"

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						' The Guid is bound as a uniqueidentifier parameter, matching the
						' single-ID lookup in GetDataSet.
						scCommand.Parameters.AddWithValue("@PosLoyaltyAppFileID", guidPosLoyaltyAppFileID)

						Using sdaDataAdapter As New SqlDataAdapter(scCommand)
							sdaDataAdapter.Fill(dsDataSet, "PosLoyaltyAppFiles")
						End Using
					End Using

					scConnection.Close()
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				objPerformance.Exception(exThread)
				Throw

			Catch ex As Exception
				objPerformance.Exception(ex)
				Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Fill: Error retrieving data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)
			End Try
		End Using

	End Sub


	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal guidPosLoyaltyAppFileID As System.Guid)

		Using objPerformance As New modPerformance.TraceObject
			Try
				Dim strSQL As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] " & _
					"FROM [PosLoyaltyAppFiles] " & _
					"WHERE [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID " & _
				"ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)


				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddWithValue("@PosLoyaltyAppFileID", guidPosLoyaltyAppFileID)

						Using sdaDataAdapter As New SqlDataAdapter(scCommand)
							sdaDataAdapter.Fill(dsDataSet, "PosLoyaltyAppFiles")
						End Using
					End Using

					scConnection.Close()
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				objPerformance.Exception(exThread)
				Throw

			Catch ex As Exception
				objPerformance.Exception(ex)
				Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Fill: Error retrieving data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)
			End Try
		End Using

	End Sub


	''' <summary>
	''' Loads the whole table on a connection the caller supplies, with no transaction set on the
	''' command. SqlClient rejects a command without the transaction when the connection has a local
	''' transaction open. In that case, the GetRecord overloads that take a transaction apply
	''' instead.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)

		Using objPerformance As New modPerformance.TraceObject
			Try
				Dim strSQL As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] " & _
				"FROM [PosLoyaltyAppFiles]"

				' No Open or Close here. The adapter opens a closed connection for the Fill and
				' closes it again, and an already open connection is left open.
				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60

					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "PosLoyaltyAppFiles")
					End Using
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				objPerformance.Exception(exThread)
				Throw

			Catch ex As Exception
				objPerformance.Exception(ex)
				Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Fill: Error retrieving data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)
			End Try
		End Using

	End Sub


	''' <summary>
	''' Whole-table load in caller-chosen order on the caller's connection, with the same
	''' empty-strOrderBy fallback and the same open-or-closed connection rule as Fill on a supplied
	''' connection.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)

		Using objPerformance As New modPerformance.TraceObject
			Try
				Dim strSQL As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] " & _
				"FROM [PosLoyaltyAppFiles] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60

					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "PosLoyaltyAppFiles")
					End Using
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				objPerformance.Exception(exThread)
				Throw

			Catch ex As Exception
				objPerformance.Exception(ex)
				Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Fill: Error retrieving data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)
			End Try
		End Using

	End Sub


	''' <summary>
	''' Equality filter from the supplied parameters, run on the caller's connection without a
	''' transaction. Rows are added into the caller's DataSet. With no parameters, it matches
	''' Fill(DataSet, SqlConnection).
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

		Using objPerformance As New modPerformance.TraceObject
			Try
				Dim lstrClauses As New List(Of String)
				Dim strSQL As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] " & _
				"FROM [PosLoyaltyAppFiles]"

				' Build the WHERE clause, and check the parameters are appropriately named
				For Each pParam As SqlParameter In aspParams
					If Not pParam.ParameterName.StartsWith("@") Then
						' As in the other overloads, this ApplicationException is caught by the
						' general Catch below and rewrapped with the Fill prefix.
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
					Else
						lstrClauses.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
					End If
				Next

				If lstrClauses.Count > 0 Then
					strSQL &= " WHERE " & Join(lstrClauses.ToArray, " AND ")
				End If

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					' The parameters stay attached to this command, so the same SqlParameter
					' objects cannot be placed in another command's collection at the same time.
					scCommand.Parameters.AddRange(aspParams)

					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "PosLoyaltyAppFiles")
					End Using
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				objPerformance.Exception(exThread)
				Throw

			Catch ex As Exception
				objPerformance.Exception(ex)
				Throw New ApplicationException("clsDbPosLoyaltyAppFiles.Fill: Error retrieving data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)
			End Try
		End Using

	End Sub

#End Region

End Class

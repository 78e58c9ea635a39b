Imports System.Text.RegularExpressions

Imports GalneVan.modGlobals


Partial Public NotInheritable Class clsDbTransactionState

#Region " Query Methods "

	'--------------------------------------------------------------------------------------------------
	' GetRecordLike():
	' Get a dataset containing data based on the columns containing text that matches the supplied parameters.
	'
	Friend Shared Function GetRecordLike(ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDsTransactionState
		' Unlike the other queries, this one opens its own connection from g_strConnectionString.
		' It does not run on any connection the caller holds, and the connection is closed again
		' before returning. The result is a data set whose "TransactionState" table holds the
		' matches.
		Using TO_ = New modPerformance.TraceObject()
			Dim lobjDsTransactionState As clsDsTransactionState
			Try
				' With no parameters the list stays empty, no WHERE is added, and every row is
				' returned. Several parameters are joined with AND, so a row must match all of
				' them.
				Dim lstrParamStatements As New Generic.List(Of String) From {}
				Dim lstrSqlCmd As String = _
					"SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " & _
					"FROM [TransactionState]"

				' Set the parameter statements.
				For Each lspParam As SqlClient.SqlParameter In aspParams
					' The parameter name doubles as the column name: "@fldTransactionStateActive"
					' becomes "[fldTransactionStateActive] = @fldTransactionStateActive". Each
					' name must therefore be a column of TransactionState, or the server rejects
					' the query. This throw is inside the Try, so callers receive it wrapped in a
					' second ApplicationException.
					If (Not lspParam.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lspParam.ParameterName)
					' String values are compared with LIKE, so the caller supplies any wildcards.
					' For example, "Open%" matches descriptions starting with Open. Note that "_"
					' and "[" in the text are pattern characters too. Any other value type, DBNull
					' included, takes the equality branch, and an equality test against NULL
					' matches no rows under SQL Server's default settings.
					If (TypeOf lspParam.Value Is String) Then
						lstrParamStatements.Add("[" & lspParam.ParameterName.Trim("@"c) & "] LIKE " & lspParam.ParameterName)
					Else
						lstrParamStatements.Add("[" & lspParam.ParameterName.Trim("@"c) & "] = " & lspParam.ParameterName)
					End If '_ENDIF For: (TypeOf lspParam.Value Is String) Then
				Next lspParam

				' Add the parameter statements to the command string.
				If (lstrParamStatements.Count > 0) Then lstrSqlCmd &= " WHERE " & Join(lstrParamStatements.ToArray(), " AND ")

				Using lobjSqlConnection As New SqlClient.SqlConnection(g_strConnectionString)
					lobjSqlConnection.Open()
					Using lobjSqlCommand As New SqlClient.SqlCommand(lstrSqlCmd, lobjSqlConnection)
						' Sixty seconds, double the SqlCommand default of thirty. When it expires,
						' the SqlException is wrapped by the handler below.
						lobjSqlCommand.CommandTimeout = 60
						' A SqlParameter can belong to only one command's collection, and these
						' stay attached to this command after it is disposed. Passing the same
						' parameter objects to a second call therefore fails with an
						' ArgumentException, which is wrapped below. Build fresh parameters for
						' each call.
						lobjSqlCommand.Parameters.AddRange(aspParams)
						Using lobjSqlDataAdapter As New SqlClient.SqlDataAdapter(lobjSqlCommand)
							lobjDsTransactionState = New clsDsTransactionState
							' If the data set already has a table named "TransactionState", Fill
							' loads the rows into it; otherwise Fill adds a new table under that
							' name.
							lobjSqlDataAdapter.Fill(lobjDsTransactionState, "TransactionState")
						End Using
					End Using
					lobjSqlConnection.Close()
				End Using

			Catch lexThread As Threading.ThreadAbortException
				TO_.Exception(lexThread)
				Throw
			Catch lexError As Exception
				TO_.Exception(lexError)
				' Every other failure, such as the '@' check, a timeout or a connection error, is
				' wrapped with the original kept as InnerException.
				Throw New ApplicationException("clsDbTransactionState.GetRecord: Error retrieving data from table ""TransactionState"": " & lexError.Message, lexError)
			End Try
			Return lobjDsTransactionState

		End Using
	End Function


#Region " Query Data Rows "

	'--------------------------------------------------------------------------------------------------
	' clsDbTransactionState.GetDataRow():
	' Return a datarow object for the first row in the table.
	'
	Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection) As clsDrTransactionState
		Using TO_ = New modPerformance.TraceObject()
			Dim lobjDrTransactionState As clsDrTransactionState = Nothing
			Try

				Dim lstrSqlCmd As String = _
					"SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " & _
					"FROM [TransactionState]"

				' Uses the caller's connection. Fill opens it if it is closed and closes it again
				' afterwards, and leaves an already open connection open. The same holds for every
				' method below that takes scConnection.
				Using lobjSqlCommand As New SqlClient.SqlCommand(lstrSqlCmd, scConnection)
					lobjSqlCommand.CommandTimeout = 60
					Using lobjSqlDataAdapter As New SqlClient.SqlDataAdapter(lobjSqlCommand)
						Using ldtTransactionState As New clsDtTransactionState
							lobjSqlDataAdapter.Fill(ldtTransactionState)
							' With no ORDER BY the server decides which row comes first, so
							' repeated calls may return different rows. Nothing is returned for an
							' empty table. The cast requires the table to produce
							' clsDrTransactionState rows; otherwise it throws and is wrapped
							' below.
							If (ldtTransactionState.Rows.Count > 0) Then lobjDrTransactionState = DirectCast(ldtTransactionState.Rows(0), clsDrTransactionState)
						End Using '_ENDUSING: ldtTransactionState As New clsDtTransactionState
					End Using '_ENDUSING: lobjSqlDataAdapter As New SqlClient.SqlDataAdapter(lobjSqlCommand)
				End Using '_ENDUSING: lobjSqlCommand As New SqlClient.SqlCommand(lstrSqlCmd, scConnection)

			Catch lexThread As Threading.ThreadAbortException
				TO_.Exception(lexThread)
				Throw
			Catch lexError As Exception
				TO_.Exception(lexError)
				Throw New ApplicationException("clsDbTransactionState.GetDataRow: Error retrieving data from table ""TransactionState"": " & lexError.Message, lexError)
			End Try
			Return lobjDrTransactionState

		End Using '_ENDUSING: TO_ = New modPerformance.TraceObject()
	End Function

	'--------------------------------------------------------------------------------------------------
	' GetDataRow(SqlParameters): 
	' Return a datarow object based on the parameters.
	'
	Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDrTransactionState
		Using TO_ = New modPerformance.TraceObject()
			Dim lobjDrTransactionState As clsDrTransactionState = Nothing
			Try
				Dim lstrParamStatements As New Generic.List(Of String) From {}
				Dim lstrSqlCmd As String = _
					"SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " & _
					"FROM [TransactionState]"

				' Set the parameter statements.
				For Each lspParam As SqlClient.SqlParameter In aspParams
					If (Not lspParam.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lspParam.ParameterName)
					' Unlike GetDataRowLike, every value here, strings included, is compared with
					' "=", so wildcard characters in text are matched literally.
					lstrParamStatements.Add("[" & lspParam.ParameterName.Trim("@"c) & "] = " & lspParam.ParameterName)
				Next lspParam

				' Add the parameter statements to the command string.
				If (lstrParamStatements.Count > 0) Then lstrSqlCmd &= " WHERE " & Join(lstrParamStatements.ToArray(), " AND ")

				Using lobjSqlCommand As New SqlClient.SqlCommand(lstrSqlCmd, scConnection)
					lobjSqlCommand.CommandTimeout = 60
					lobjSqlCommand.Parameters.AddRange(aspParams)
					Using lobjSqlDataAdapter As New SqlClient.SqlDataAdapter(lobjSqlCommand)
						Using ldtTransactionState As New clsDtTransactionState
							lobjSqlDataAdapter.Fill(ldtTransactionState)
							' When several rows match, the one returned is whichever the server
							' sends first. Nothing is returned when none match.
							If (ldtTransactionState.Rows.Count > 0) Then lobjDrTransactionState = DirectCast(ldtTransactionState.Rows(0), clsDrTransactionState)
						End Using '_ENDUSING: ldtTransactionState As New clsDtTransactionState
					End Using '_ENDUSING: lobjSqlDataAdapter As New SqlClient.SqlDataAdapter(lobjSqlCommand)
				End Using '_ENDUSING: Using lobjSqlCommand As New SqlClient.SqlCommand(lstrSqlCmd, scConnection)

			Catch lexThread As Threading.ThreadAbortException
				TO_.Exception(lexThread)
				Throw
			Catch lexError As Exception
				TO_.Exception(lexError)
				Throw New ApplicationException("clsDbTransactionState.GetDataRow: Error retrieving data from table ""TransactionState"": " & lexError.Message, lexError)
			End Try
			Return lobjDrTransactionState

		End Using '_ENDUSING: TO_ = New modPerformance.TraceObject()
	End Function

	'--------------------------------------------------------------------------------------------------
	' GetDataRowLike(SqlParameters): 
	' Return a datarow object based on the parameters that match the text in the columns.
	'
	Friend Shared Function GetDataRowLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDrTransactionState
		Using TO_ = New modPerformance.TraceObject()
			Dim lobjDrTransactionState As clsDrTransactionState = Nothing
			Try
				Dim lstrParamStatements As New Generic.List(Of String) From {}
				Dim lstrSqlCmd As String = _
					"SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " & _
					"FROM [TransactionState]"

				' Set the parameter statements.
				For Each lspParam As SqlClient.SqlParameter In aspParams
					If (Not lspParam.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lspParam.ParameterName)
					' Same LIKE-for-strings rule as GetRecordLike, but this runs on the caller's
					' connection and keeps only the first match in server order.
					If (TypeOf lspParam.Value Is String) Then
						lstrParamStatements.Add("[" & lspParam.ParameterName.Trim("@"c) & "] LIKE " & lspParam.ParameterName)
					Else
						lstrParamStatements.Add("[" & lspParam.ParameterName.Trim("@"c) & "] = " & lspParam.ParameterName)
					End If '_ENDIF For: (TypeOf lspParam.Value Is String) Then
				Next lspParam

				' Add the parameter statements to the command string.
				If (lstrParamStatements.Count > 0) Then lstrSqlCmd &= " WHERE " & Join(lstrParamStatements.ToArray(), " AND ")

				Using lobjSqlCommand As New SqlClient.SqlCommand(lstrSqlCmd, scConnection)
					lobjSqlCommand.CommandTimeout = 60
					lobjSqlCommand.Parameters.AddRange(aspParams)
					Using lobjSqlDataAdapter As New SqlClient.SqlDataAdapter(lobjSqlCommand)
						Using ldtTransactionState As New clsDtTransactionState
							lobjSqlDataAdapter.Fill(ldtTransactionState)
							If (ldtTransactionState.Rows.Count > 0) Then lobjDrTransactionState = DirectCast(ldtTransactionState.Rows(0), clsDrTransactionState)
						End Using '_ENDUSING: ldtTransactionState As New clsDtTransactionState
					End Using '_ENDUSING: lobjSqlDataAdapter As New SqlClient.SqlDataAdapter(lobjSqlCommand)
				End Using '_ENDUSING: Using lobjSqlCommand As New SqlClient.SqlCommand(lstrSqlCmd, scConnection)

			Catch lexThread As Threading.ThreadAbortException
				TO_.Exception(lexThread)
				Throw
			Catch lexError As Exception
				TO_.Exception(lexError)
				Throw New ApplicationException("clsDbTransactionState.GetDataRow: Error retrieving data from table ""TransactionState"": " & lexError.Message, lexError)
			End Try
			Return lobjDrTransactionState

		End Using '_ENDUSING: TO_ = New modPerformance.TraceObject()
	End Function

	'--------------------------------------------------------------------------------------------------
	' clsDbTransactionState.GetDataRow(field): 
	' Return a datarow object for the row with the matching field.
	'
	Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal lngfldTransactionStateID As Long) As clsDrTransactionState
		Using TO_ = New modPerformance.TraceObject()
			Dim lobjDrTransactionState As clsDrTransactionState = Nothing
			Try
				Dim lstrSqlCmd As String = _
					"SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " & _
					"FROM [TransactionState] " & _
					"WHERE [fldTransactionStateID] = @fldTransactionStateID"

				Using lobjSqlCommand As New SqlClient.SqlCommand(lstrSqlCmd, scConnection)
					lobjSqlCommand.CommandTimeout = 60
					' A Long is sent as a bigint parameter, so the ID never appears in the SQL
					' text.
					lobjSqlCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)
					Using lobjSqlDataAdapter As New SqlClient.SqlDataAdapter(lobjSqlCommand)
						Using ldtTransactionState As New clsDtTransactionState
							lobjSqlDataAdapter.Fill(ldtTransactionState)
							' Nothing is returned when no row has this ID; callers must test for
							' it before use.
							If (ldtTransactionState.Rows.Count > 0) Then lobjDrTransactionState = DirectCast(ldtTransactionState.Rows(0), clsDrTransactionState)
						End Using '_ENDUSING: ldtTransactionState As New clsDtTransactionState
					End Using '_ENDUSING: lobjSqlDataAdapter As New SqlClient.SqlDataAdapter(lobjSqlCommand)
				End Using '_ENDUSING: lobjSqlCommand As New SqlClient.SqlCommand(lstrSqlCmd, scConnection)

			Catch lexThread As Threading.ThreadAbortException
				TO_.Exception(lexThread)
				Throw
			Catch lexError As Exception
				TO_.Exception(lexError)
				Throw New ApplicationException("clsDbTransactionState.GetDataRow: Error retrieving data from table ""TransactionState"": " & lexError.Message, lexError)
			End Try
			Return lobjDrTransactionState

		End Using '_ENDUSING: TO_ = New modPerformance.TraceObject()
	End Function

#End Region '_REGION: Query Data Rows

#Region " Query Data Tables "

	'--------------------------------------------------------------------------------------------------
	' clsDbTransactionState.GetDataTable():
	' Return a datatable object containing all the rows.
	'
	Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection) As clsDtTransactionState
		Using TO_ = New modPerformance.TraceObject()
			Dim lobjDtTransactionState As clsDtTransactionState
			Try
				Dim lstrSqlCmd As String = _
					"SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " & _
					"FROM [TransactionState]"

				' Always returns a table, which is empty rather than Nothing when TransactionState
				' has no rows.
				Using lobjSqlCommand As New SqlClient.SqlCommand(lstrSqlCmd, scConnection)
					lobjSqlCommand.CommandTimeout = 60
					Using lobjSqlDataAdapter As New SqlClient.SqlDataAdapter(lobjSqlCommand)
						lobjDtTransactionState = New clsDtTransactionState
						lobjSqlDataAdapter.Fill(lobjDtTransactionState)
					End Using '_ENDUSING: lobjSqlDataAdapter As New SqlClient.SqlDataAdapter(lobjSqlCommand)
				End Using '_ENDUSING: lobjSqlCommand As New SqlClient.SqlCommand(lstrSqlCmd, scConnection)

			Catch lexThread As Threading.ThreadAbortException
				TO_.Exception(lexThread)
				Throw
			Catch lexError As Exception
				TO_.Exception(lexError)
				Throw New ApplicationException("clsDbTransactionState.GetDataTable: Error retrieving data from table ""TransactionState"": " & lexError.Message, lexError)
			End Try
			Return lobjDtTransactionState

		End Using '_ENDUSING: TO_ = New modPerformance.TraceObject()
	End Function

	'--------------------------------------------------------------------------------------------------
	' clsDbTransactionState.GetDataTableSort():
	' Return a datatable object containing all the rows, sorted.
	'
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection) As clsDtTransactionState
		Using TO_ = New modPerformance.TraceObject()
			Dim lobjDtTransactionState As clsDtTransactionState
			Try
				' CheckOrderBy runs while the text is built, inside the Try, so a rejected sort
				' string reaches the caller as an ApplicationException wrapping the
				' ArgumentException.
				Dim lstrSqlCmd As String = _
					"SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " & _
					"FROM [TransactionState] " & _
					"ORDER BY " & CheckOrderBy(strOrderBy)

				Using lobjSqlCommand As New SqlClient.SqlCommand(lstrSqlCmd, scConnection)
					lobjSqlCommand.CommandTimeout = 60
					Using lobjSqlDataAdapter As New SqlClient.SqlDataAdapter(lobjSqlCommand)
						lobjDtTransactionState = New clsDtTransactionState
						lobjSqlDataAdapter.Fill(lobjDtTransactionState)
					End Using '_ENDUSING: lobjSqlDataAdapter As New SqlClient.SqlDataAdapter(lobjSqlCommand)
				End Using '_ENDUSING: lobjSqlCommand As New SqlClient.SqlCommand(lstrSqlCmd, scConnection)

			Catch lexThread As Threading.ThreadAbortException
				TO_.Exception(lexThread)
				Throw
			Catch lexError As Exception
				TO_.Exception(lexError)
				Throw New ApplicationException("clsDbTransactionState.GetDataTable: Error retrieving data from table ""TransactionState"": " & lexError.Message, lexError)
			End Try
			Return lobjDtTransactionState

		End Using '_ENDUSING: TO_ = New modPerformance.TraceObject()
	End Function

	'--------------------------------------------------------------------------------------------------
	' GetDataTable(SqlParameters): 
	' Return a datatable object filled with only the rows that match the parameters.
	'
	Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDtTransactionState
		Using TO_ = New modPerformance.TraceObject()
			Dim lobjDtTransactionState As clsDtTransactionState
			Try
				Dim lstrParamStatements As New Generic.List(Of String) From {}
				Dim lstrSqlCmd As String = _
					"SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " & _
					"FROM [TransactionState]"

				' Set the parameter statements.
				For Each lspParam As SqlClient.SqlParameter In aspParams
					If (Not lspParam.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lspParam.ParameterName)
					' Equality only, as in GetDataRow(SqlParameters): strings are not
					' pattern-matched here.
					lstrParamStatements.Add("[" & lspParam.ParameterName.Trim("@"c) & "] = " & lspParam.ParameterName)
				Next lspParam

				' Add the parameter statements to the command string.
				If (lstrParamStatements.Count > 0) Then lstrSqlCmd &= " WHERE " & Join(lstrParamStatements.ToArray(), " AND ")

				Using lobjSqlCommand As New SqlClient.SqlCommand(lstrSqlCmd, scConnection)
					lobjSqlCommand.CommandTimeout = 60
					' The same rule applies as in GetRecordLike: these parameter objects cannot be
					' reused in another call.
					lobjSqlCommand.Parameters.AddRange(aspParams)
					Using lobjSqlDataAdapter As New SqlClient.SqlDataAdapter(lobjSqlCommand)
						lobjDtTransactionState = New clsDtTransactionState
						lobjSqlDataAdapter.Fill(lobjDtTransactionState)
					End Using '_ENDUSING: lobjSqlDataAdapter As New SqlClient.SqlDataAdapter(lobjSqlCommand)
				End Using '_ENDUSING: Using lobjSqlCommand As New SqlClient.SqlCommand(lstrSqlCmd, scConnection)

			Catch lexThread As Threading.ThreadAbortException
				TO_.Exception(lexThread)
				Throw
			Catch lexError As Exception
				TO_.Exception(lexError)
				Throw New ApplicationException("clsDbTransactionState.GetDataTable: Error retrieving data from table ""TransactionState"": " & lexError.Message, lexError)
			End Try
			Return lobjDtTransactionState

		End Using '_ENDUSING: TO_ = New modPerformance.TraceObject()
	End Function

	'--------------------------------------------------------------------------------------------------
	' GetDataTableSort(SqlParameters): 
	' Return a datatable object filled with only the rows that match the parameters, sorted.
	'
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDtTransactionState
		Using TO_ = New modPerformance.TraceObject()
			Dim lobjDtTransactionState As clsDtTransactionState
			Try
				Dim lstrParamStatements As New Generic.List(Of String) From {}
				Dim lstrSqlCmd As String = _
					"SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " & _
					"FROM [TransactionState]"

				' Set the parameter statements.
				For Each lspParam As SqlClient.SqlParameter In aspParams
					If (Not lspParam.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lspParam.ParameterName)
					lstrParamStatements.Add("[" & lspParam.ParameterName.Trim("@"c) & "] = " & lspParam.ParameterName)
				Next

				' Add the parameter statements to the command string.
				If (lstrParamStatements.Count > 0) Then lstrSqlCmd &= " WHERE " & Join(lstrParamStatements.ToArray(), " AND ")

				' Finally set the sorting, and add parameters to the command...
				lstrSqlCmd &= " ORDER BY " & CheckOrderBy(strOrderBy)

				' WHERE must precede ORDER BY, so the sort is appended only after the filter. The
				' parameters are bound to the finished text.
				Using lobjSqlCommand As New SqlClient.SqlCommand(lstrSqlCmd, scConnection)
					lobjSqlCommand.CommandTimeout = 60
					lobjSqlCommand.Parameters.AddRange(aspParams)
					Using lobjSqlDataAdapter As New SqlClient.SqlDataAdapter(lobjSqlCommand)
						lobjDtTransactionState = New clsDtTransactionState
						lobjSqlDataAdapter.Fill(lobjDtTransactionState)
					End Using '_ENDUSING: lobjSqlDataAdapter As New SqlClient.SqlDataAdapter(lobjSqlCommand)
				End Using '_ENDUSING: Using lobjSqlCommand As New SqlClient.SqlCommand(lstrSqlCmd, scConnection)

			Catch lexThread As Threading.ThreadAbortException
				TO_.Exception(lexThread)
				Throw
			Catch lexError As Exception
				TO_.Exception(lexError)
				Throw New ApplicationException("clsDbTransactionState.GetDataTable: Error retrieving data from table ""TransactionState"": " & lexError.Message, lexError)
			End Try
			Return lobjDtTransactionState

		End Using '_ENDUSING: TO_ = New modPerformance.TraceObject()
	End Function

	'--------------------------------------------------------------------------------------------------
	' GetDataTableLike(SqlParameters): 
	' Return a datatable object filled with only the rows that match the parameters for the columns containing text.
	'
	Friend Shared Function GetDataTableLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDtTransactionState
		Using TO_ = New modPerformance.TraceObject()
			Dim lobjDtTransactionState As clsDtTransactionState
			Try
				Dim lstrParamStatements As New Generic.List(Of String) From {}
				Dim lstrSqlCmd As String = _
					"SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " & _
					"FROM [TransactionState]"

				' Set the parameter statements.
				For Each lspParam As SqlClient.SqlParameter In aspParams
					If (Not lspParam.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lspParam.ParameterName)
					' Strings use LIKE with caller-supplied wildcards; other values, DBNull
					' included, use "=".
					If (TypeOf lspParam.Value Is String) Then
						lstrParamStatements.Add("[" & lspParam.ParameterName.Trim("@"c) & "] LIKE " & lspParam.ParameterName)
					Else
						lstrParamStatements.Add("[" & lspParam.ParameterName.Trim("@"c) & "] = " & lspParam.ParameterName)
					End If '_ENDIF For: (TypeOf lspParam.Value Is String) Then
				Next lspParam

				' Add the parameter statements to the command string.
				If (lstrParamStatements.Count > 0) Then lstrSqlCmd &= " WHERE " & Join(lstrParamStatements.ToArray(), " AND ")

				Using lobjSqlCommand As New SqlClient.SqlCommand(lstrSqlCmd, scConnection)
					lobjSqlCommand.CommandTimeout = 60
					lobjSqlCommand.Parameters.AddRange(aspParams)
					Using lobjSqlDataAdapter As New SqlClient.SqlDataAdapter(lobjSqlCommand)
						lobjDtTransactionState = New clsDtTransactionState
						lobjSqlDataAdapter.Fill(lobjDtTransactionState)
					End Using '_ENDUSING: lobjSqlDataAdapter As New SqlClient.SqlDataAdapter(lobjSqlCommand)
				End Using '_ENDUSING: Using lobjSqlCommand As New SqlClient.SqlCommand(lstrSqlCmd, scConnection)

			Catch lexThread As Threading.ThreadAbortException
				TO_.Exception(lexThread)
				Throw
			Catch lexError As Exception
				TO_.Exception(lexError)
				Throw New ApplicationException("clsDbTransactionState.GetDataTable: Error retrieving data from table ""TransactionState"": " & lexError.Message, lexError)
			End Try
			Return lobjDtTransactionState

		End Using '_ENDUSING: TO_ = New modPerformance.TraceObject()
	End Function

	'--------------------------------------------------------------------------------------------------
	' GetDataTableLikeSort(SqlParameters): 
	' Return a datatable object filled with only the rows that match the parameters for the columns containing text, sorted.
	'
	Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDtTransactionState
		Using TO_ = New modPerformance.TraceObject()
			Dim lobjDtTransactionState As clsDtTransactionState
			Try
				Dim lstrParamStatements As New Generic.List(Of String) From {}
				Dim lstrSqlCmd As String = _
					"SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " & _
					"FROM [TransactionState]"

				' Set the parameter statements.
				For Each lspParam As SqlClient.SqlParameter In aspParams
					If (Not lspParam.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lspParam.ParameterName)
					' Filtering follows the GetDataTableLike rules, and the sort string is checked
					' by CheckOrderBy before it is appended.
					If (TypeOf lspParam.Value Is String) Then
						lstrParamStatements.Add("[" & lspParam.ParameterName.Trim("@"c) & "] LIKE " & lspParam.ParameterName)
					Else
						lstrParamStatements.Add("[" & lspParam.ParameterName.Trim("@"c) & "] = " & lspParam.ParameterName)
					End If '_ENDIF For: (TypeOf lspParam.Value Is String) Then
				Next lspParam

				' Add the parameter statements to the command string.
				If (lstrParamStatements.Count > 0) Then lstrSqlCmd &= " WHERE " & Join(lstrParamStatements.ToArray(), " AND ")

				' Finally set the sorting, and add parameters to the command...
				lstrSqlCmd &= " ORDER BY " & CheckOrderBy(strOrderBy)

				Using lobjSqlCommand As New SqlClient.SqlCommand(lstrSqlCmd, scConnection)
					lobjSqlCommand.CommandTimeout = 60
					lobjSqlCommand.Parameters.AddRange(aspParams)
					Using lobjSqlDataAdapter As New SqlClient.SqlDataAdapter(lobjSqlCommand)
						lobjDtTransactionState = New clsDtTransactionState
						lobjSqlDataAdapter.Fill(lobjDtTransactionState)
					End Using '_ENDUSING: lobjSqlDataAdapter As New SqlClient.SqlDataAdapter(lobjSqlCommand)
				End Using '_ENDUSING: Using lobjSqlCommand As New SqlClient.SqlCommand(lstrSqlCmd, scConnection)

			Catch lexThread As Threading.ThreadAbortException
				TO_.Exception(lexThread)
				Throw
			Catch lexError As Exception
				TO_.Exception(lexError)
				Throw New ApplicationException("clsDbTransactionState.GetDataTable: Error retrieving data from table ""TransactionState"": " & lexError.Message, lexError)
			End Try
			Return lobjDtTransactionState

		End Using '_ENDUSING: TO_ = New modPerformance.TraceObject()
	End Function

	'--------------------------------------------------------------------------------------------------
	' clsDbTransactionState.GetDataTable(field): 
	' Return a datatable object filled with all the rows for and based on the parameter.
	'
	Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal lngfldTransactionStateID As Long) As clsDtTransactionState
		Using TO_ = New modPerformance.TraceObject()
			Dim lobjDtTransactionState As clsDtTransactionState
			Try
				Dim lstrSqlCmd As String = _
					"SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " & _
					"FROM [TransactionState] " & _
					"WHERE [fldTransactionStateID] = @fldTransactionStateID"

				Using lobjSqlCommand As New SqlClient.SqlCommand(lstrSqlCmd, scConnection)
					lobjSqlCommand.CommandTimeout = 60
					' The ID goes in as a bigint parameter, as in GetDataRow(field).
					lobjSqlCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)
					Using lobjSqlDataAdapter As New SqlClient.SqlDataAdapter(lobjSqlCommand)
						lobjDtTransactionState = New clsDtTransactionState
						' Unlike GetDataRow(field), an unknown ID gives an empty table, not
						' Nothing.
						lobjSqlDataAdapter.Fill(lobjDtTransactionState)
					End Using '_ENDUSING: lobjSqlDataAdapter As New SqlClient.SqlDataAdapter(lobjSqlCommand)
				End Using '_ENDUSING: lobjSqlCommand As New SqlClient.SqlCommand(lstrSqlCmd, scConnection)

			Catch lexThread As Threading.ThreadAbortException
				TO_.Exception(lexThread)
				Throw
			Catch lexError As Exception
				TO_.Exception(lexError)
				Throw New ApplicationException("clsDbTransactionState.GetDataTable: Error retrieving data from table ""TransactionState"": " & lexError.Message, lexError)
			End Try
			Return lobjDtTransactionState

		End Using '_ENDUSING: TO_ = New modPerformance.TraceObject()
	End Function

	'--------------------------------------------------------------------------------------------------
	' clsDbTransactionState.GetDataTableSort(field): 
	' Return a datatable object filled with all the rows for and based on the parameter, sorted.
	'
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal lngfldTransactionStateID As Long) As clsDtTransactionState
		Using TO_ = New modPerformance.TraceObject()
			Dim lobjDtTransactionState As clsDtTransactionState
			Try
				' The sort applies only among the rows that carry this one ID.
				Dim lstrSqlCmd As String = _
					"SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " & _
					"FROM [TransactionState] " & _
					"WHERE [fldTransactionStateID] = @fldTransactionStateID " & _
					"ORDER BY " & CheckOrderBy(strOrderBy)

				Using lobjSqlCommand As New SqlClient.SqlCommand(lstrSqlCmd, scConnection)
					lobjSqlCommand.CommandTimeout = 60
					lobjSqlCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)
					Using lobjSqlDataAdapter As New SqlClient.SqlDataAdapter(lobjSqlCommand)
						lobjDtTransactionState = New clsDtTransactionState
						lobjSqlDataAdapter.Fill(lobjDtTransactionState)
					End Using '_ENDUSING: lobjSqlDataAdapter As New SqlClient.SqlDataAdapter(lobjSqlCommand)
				End Using '_ENDUSING: lobjSqlCommand As New SqlClient.SqlCommand(lstrSqlCmd, scConnection)

			Catch lexThread As Threading.ThreadAbortException
				TO_.Exception(lexThread)
				Throw
			Catch lexError As Exception
				TO_.Exception(lexError)
				Throw New ApplicationException("clsDbTransactionState.GetDataTable: Error retrieving data from table ""TransactionState"": " & lexError.Message, lexError)
			End Try
			Return lobjDtTransactionState

		End Using '_ENDUSING: TO_ = New modPerformance.TraceObject()
	End Function

#End Region '_REGION: Query Data Tables

#Region " Query DataSets "

	'--------------------------------------------------------------------------------------------------
	' clsDbTransactionState.GetDataSet():
	' Return a dataset object containing one datatable with all the columns and all the rows.
	'
	Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection) As clsDsTransactionState
		Using TO_ = New modPerformance.TraceObject()
			Dim lobjDsTransactionState As clsDsTransactionState
			Try
				Dim lstrSqlCmd As String = _
					"SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " & _
					"FROM [TransactionState]"

				' Uses the caller's connection with the same open and close behaviour as the other
				' scConnection methods.
				Using lobjSqlCommand As New SqlClient.SqlCommand(lstrSqlCmd, scConnection)
					lobjSqlCommand.CommandTimeout = 60
					Using lobjSqlDataAdapter As New SqlClient.SqlDataAdapter(lobjSqlCommand)
						lobjDsTransactionState = New clsDsTransactionState
						' The rows load into the data set's "TransactionState" table, or a new
						' table of that name if it has none.
						lobjSqlDataAdapter.Fill(lobjDsTransactionState, "TransactionState")
					End Using '_ENDUSING: lobjSqlDataAdapter As New SqlClient.SqlDataAdapter(lobjSqlCommand)
				End Using '_ENDUSING: lobjSqlCommand As New SqlClient.SqlCommand(lstrSqlCmd, scConnection)

			Catch lexThread As Threading.ThreadAbortException
				TO_.Exception(lexThread)
				Throw
			Catch lexError As Exception
				TO_.Exception(lexError)
				Throw New ApplicationException("clsDbTransactionState.GetDataSet: Error retrieving data from table ""TransactionState"": " & lexError.Message, lexError)
			End Try
			Return lobjDsTransactionState

		End Using '_ENDUSING: TO_ = New modPerformance.TraceObject()
	End Function

	'--------------------------------------------------------------------------------------------------
	' clsDbTransactionState.GetDataSetSort():
	' Return a dataset object containing one datatable with all the columns and all the rows, sorted.
	'
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection) As clsDsTransactionState
		Using TO_ = New modPerformance.TraceObject()
			Dim lobjDsTransactionState As clsDsTransactionState
			Try
				' The sort string must pass CheckOrderBy; a rejection is wrapped by the handler
				' below.
				Dim lstrSqlCmd As String = _
					"SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " & _
					"FROM [TransactionState] " & _
					"ORDER BY " & CheckOrderBy(strOrderBy)

				Using lobjSqlCommand As New SqlClient.SqlCommand(lstrSqlCmd, scConnection)
					lobjSqlCommand.CommandTimeout = 60
					Using lobjSqlDataAdapter As New SqlClient.SqlDataAdapter(lobjSqlCommand)
						lobjDsTransactionState = New clsDsTransactionState
						lobjSqlDataAdapter.Fill(lobjDsTransactionState, "TransactionState")
					End Using '_ENDUSING: lobjSqlDataAdapter As New SqlClient.SqlDataAdapter(lobjSqlCommand)
				End Using '_ENDUSING: lobjSqlCommand As New SqlClient.SqlCommand(lstrSqlCmd, scConnection)

			Catch lexThread As Threading.ThreadAbortException
				TO_.Exception(lexThread)
				Throw
			Catch lexError As Exception
				TO_.Exception(lexError)
				Throw New ApplicationException("clsDbTransactionState.GetDataSet: Error retrieving data from table ""TransactionState"": " & lexError.Message, lexError)
			End Try
			Return lobjDsTransactionState

		End Using '_ENDUSING: TO_ = New modPerformance.TraceObject()
	End Function

#End Region '_REGION: Query DataSets

	'--------------------------------------------------------------------------------------------------
	' CheckOrderBy():
	' Only allow column names, optionally bracketed and qualified, with ASC or DESC, separated by commas.
	'
	Private Shared Function CheckOrderBy(ByVal strOrderBy As String) As String
		' Sort text cannot be passed as a SqlParameter, so it is spliced into the SQL and must
		' pass this pattern first. Nothing becomes an empty string because Regex.IsMatch throws on
		' a null input. Blank text fails, since at least one word character is required. Example:
		' "fldTransactionStateDescription DESC, [TransactionState].[fldTransactionStateID]"
		' passes, while "LEN(fldTransactionStateDescription)" or a name containing a space fails.
		' ASC and DESC match in any case, and the text is returned unchanged.
		If (Not Regex.IsMatch(If(strOrderBy, ""), "^\s*(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?(\s*,\s*(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase)) Then Throw New ArgumentException("Invalid sort order: " & strOrderBy)
		Return strOrderBy
	End Function

#End Region '_REGION: Query Methods

End Class '_CLASS: clsDbTransactionState

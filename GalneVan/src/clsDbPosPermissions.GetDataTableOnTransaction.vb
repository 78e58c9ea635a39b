Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosPermissions

#Region "Database Access Methods - Custom"


#End Region

#Region "Database Access Methods - Default"

	''' <summary>
	''' Retrieves data returned from executing the following SQL against the provided 
	''' connection: SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions] WHERE [PosPermissionID] = @PosPermissionID
	''' </summary>
	''' <remarks>Throws an exception if the SQL fails</remarks>
	Friend Shared Function GetDataSet( _
	 ByVal scConnection As SqlConnection, _
		 ByVal guidPosPermissionID As System.Guid) As clsDsPosPermissions
		Using trace As New TraceObject

			Try
				Dim strSQL As String = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions] WHERE [PosPermissionID] = @PosPermissionID"

				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
					' The timeout is in seconds; a query running longer than 60 seconds fails with
					' a timeout, which is wrapped below.
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@PosPermissionID", guidPosPermissionID)
					Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
						Dim dstDataset As New clsDsPosPermissions
						' The table name "PosPermissions" makes the adapter load rows into the
						' typed dataset's table of that name instead of a new default-named table.
						' If the connection is closed, Fill opens it and closes it again
						' afterwards.
						sdaDataAdapter.Fill(dstDataset, "PosPermissions")
						' Returning from inside the Using blocks still disposes the command and
						' adapter. The dataset itself is not disposed and belongs to the caller.
						Return dstDataset
					End Using
				End Using
			Catch objException As System.Threading.ThreadAbortException
				' ThreadAbortException is logged and rethrown unchanged so that a thread abort is
				' not turned into an ApplicationException.
				trace.Exception(objException)
				Throw
			Catch objException As Exception
				' All other failures, including the parameter and sort checks above, are logged
				' and rewrapped. The original exception is kept as InnerException and its message
				' is appended after the method and table name.
				trace.Exception(objException)
				'some error occured. Bubble it to caller and encapsulate Exception object
				Throw New System.ApplicationException("clsDbPosPermissions.GetDataSet: Error retrieving data from table ""PosPermissions"": " & objException.Message, objException)
			End Try

		End Using

	End Function


	''' <summary>
	''' Retrieves data returned from executing the following SQL against the provided
	''' connection: SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions] WHERE [PosPermissionID] = @PosPermissionID
	''' </summary>
	''' <remarks>Throws an exception if the SQL fails</remarks>
	Friend Shared Function GetDataSetSort( _
	 ByVal strOrderBy As String, _
	 ByVal scConnection As SqlConnection, _
		 ByVal guidPosPermissionID As System.Guid) As clsDsPosPermissions
		Using trace As New TraceObject

			Try
				' ORDER BY cannot take a parameter, so the text is checked before it is
				' concatenated. Only word characters, whitespace, square brackets, commas and dots
				' pass. "[PermissionName] DESC, PrivilegeID" passes; quotes, semicolons, hyphens
				' and parentheses are rejected. An empty string matches, and Nothing skips the
				' check entirely.
				If strOrderBy IsNot Nothing AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then _
				 Throw New ApplicationException("Invalid sort expression: " & strOrderBy)

				' The sort text can only be concatenated here, which is why it is checked just
				' above.
				Dim strSQL As String = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions] WHERE [PosPermissionID] = @PosPermissionID"
				If Not String.IsNullOrWhiteSpace(strOrderBy) Then strSQL &= " ORDER BY " & strOrderBy

				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@PosPermissionID", guidPosPermissionID)
					Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
						Dim dstDataset As New clsDsPosPermissions
						sdaDataAdapter.Fill(dstDataset, "PosPermissions")
						Return dstDataset
					End Using
				End Using
			Catch objException As System.Threading.ThreadAbortException
				trace.Exception(objException)
				Throw
			Catch objException As Exception
				trace.Exception(objException)
				'some error occured. Bubble it to caller and encapsulate Exception object
				Throw New System.ApplicationException("clsDbPosPermissions.GetDataSet: Error retrieving data from table ""PosPermissions"": " & objException.Message, objException)
			End Try

		End Using

	End Function


	''' <summary>
	''' Retrieves data returned from executing the following SQL against the provided 
	''' connection: SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions] WHERE [PosPermissionID] = @PosPermissionID
	''' </summary>
	''' <remarks>Throws an exception if the SQL fails</remarks>
	Friend Shared Function GetRecord( _
	 ByVal scConnection As SqlConnection, _
		 ByVal guidPosPermissionID As System.Guid) As clsDsPosPermissions
		Using trace As New TraceObject

			Try
				Dim strSQL As String = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions] WHERE [PosPermissionID] = @PosPermissionID"

				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					' The parameter name must match the placeholder in strSQL exactly, including
					' the '@'.
					scCommand.Parameters.AddWithValue("@PosPermissionID", guidPosPermissionID)
					Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
						Dim dstDataset As New clsDsPosPermissions
						sdaDataAdapter.Fill(dstDataset, "PosPermissions")
						Return dstDataset
					End Using
				End Using
			Catch objException As System.Threading.ThreadAbortException
				trace.Exception(objException)
				Throw
			Catch objException As Exception
				trace.Exception(objException)
				'some error occured. Bubble it to caller and encapsulate Exception object
				Throw New System.ApplicationException("clsDbPosPermissions.GetRecord: Error retrieving data from table ""PosPermissions"": " & objException.Message, objException)
			End Try

		End Using

	End Function

	''' <summary>
	''' Retrieves data by executing SQL similar to: SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions] WHERE field = value
	''' 1 field/value pair is required. More may be passed in to filter the results further.
	''' </summary>
	''' <remarks>Throws an exception if the SQL fails</remarks>
	Friend Shared Function GetRecord(
	 ByVal scConnection As SqlConnection,
	 ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosPermissions
		Using trace As New TraceObject

			Try
				'Build the WHERE clause.  A clause is only added if a paramter is passed in.
				Dim astrWhere As New List(Of String)
				'Build the SQL.
				Dim strSQL As String = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
				Dim _
				 spParam As SqlClient.SqlParameter
				For Each spParam In aspParams
					' The name serves as both the SQL placeholder and the column name, so a
					' missing '@' is rejected before any SQL is built.
					If Not spParam.ParameterName.StartsWith("@") Then _
					 Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " _
					 & spParam.ParameterName)

					' The column name comes from the parameter name with '@' stripped. Trim strips
					' it from both ends, so "@PrivilegeID" gives "[PrivilegeID] = @PrivilegeID".
					' Parameter names must therefore match column names of PosPermissions exactly.
					astrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
				Next

				' With no parameters, no WHERE clause is added and every row in PosPermissions is
				' returned. Two or more parameters are combined with AND, so each one narrows the
				' result.
				If astrWhere.Count > 0 Then strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")

				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					' The caller's SqlParameter objects are attached to this command's collection.
					' A SqlParameter can belong to only one collection at a time, so the same
					' objects cannot also be added to another command while this one holds them.
					scCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
						Dim dstDataset As New clsDsPosPermissions
						sdaDataAdapter.Fill(dstDataset, "PosPermissions")
						Return dstDataset
					End Using
				End Using
			Catch objException As System.Threading.ThreadAbortException
				trace.Exception(objException)
				Throw
			Catch objException As Exception
				trace.Exception(objException)
				'some error occured. Bubble it to caller and encapsulate Exception object
				Throw New System.ApplicationException("clsDbPosPermissions.GetRecord: Error retrieving data from table ""PosPermissions"": " & objException.Message, objException)
			End Try

		End Using
	End Function

	''' <summary>
	''' Retrieves data by executing SQL similar to: SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions] WHERE field LIKE value
	''' 1 field/value pair is required, but you can optionally provide more. The records will be filtered with a SQL condition of AND.
	''' NOTE: This is the same as GetRecord except that a WHERE condition ending with = will become LIKE if it is passed a string.
	''' </summary>
	''' <remarks>Throws an exception if the SQL fails</remarks>
	Friend Shared Function GetRecordLike(
	 ByVal scConnection As SqlConnection,
	 ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosPermissions
		Using trace As New TraceObject

			Try
				'Build the WHERE clause.  A clause is only added if a paramter is passed in.
				Dim astrWhere As New List(Of String)
				'Build the SQL.
				Dim strSQL As String = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
				Dim _
				 spParam As SqlClient.SqlParameter
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then _
					 Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " _
					 & spParam.ParameterName)

					' The choice between LIKE and = depends on the runtime type of Value. Only a
					' String value becomes a pattern, so '%' and '_' inside it act as wildcards. A
					' value of "Void%" on @PermissionName gives "[PermissionName] LIKE
					' @PermissionName". A DBNull, Guid, Boolean or number still gets =.
					If TypeOf (spParam.Value) Is String Then
						astrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
					Else
						astrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
					End If
				Next

				If astrWhere.Count > 0 Then strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")

				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
						Dim dstDataset As New clsDsPosPermissions
						sdaDataAdapter.Fill(dstDataset, "PosPermissions")
						Return dstDataset
					End Using
				End Using
			Catch objException As System.Threading.ThreadAbortException
				trace.Exception(objException)
				Throw
			Catch objException As Exception
				trace.Exception(objException)
				'some error occured. Bubble it to caller and encapsulate Exception object
				Throw New System.ApplicationException("clsDbPosPermissions.GetRecord: Error retrieving data from table ""PosPermissions"": " & objException.Message, objException)
			End Try

		End Using
	End Function


	''' <summary>
	''' Retrieves data returned from executing the following SQL against the provided
	''' connection and transaction: SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]
	''' </summary>
	''' <remarks>Throws an exception if the SQL fails</remarks>
	Friend Shared Function GetDataRow(
	 ByVal scConnection As SqlConnection,
	 ByVal stTransaction As SqlTransaction) As clsDbPosPermissions.clsDrPosPermissions
		Using trace As New TraceObject

			Dim drData As clsDbPosPermissions.clsDrPosPermissions = Nothing

			Try
				Dim strSQL As String = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"

				' A command on a connection with a pending local transaction must be enlisted in
				' it, or SqlClient refuses to execute. Nothing can be passed when no transaction
				' is open.
				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
						Using dtTable As New clsDbPosPermissions.clsDtPosPermissions
							sdaDataAdapter.Fill(dtTable)
							' Only the first row is kept, and Nothing is returned when the query
							' finds no rows. There is no ORDER BY, so SQL Server does not fix
							' which matching row comes first.
							If dtTable.Rows.Count > 0 Then drData = DirectCast(dtTable.Rows(0), clsDbPosPermissions.clsDrPosPermissions)
						End Using
					End Using
				End Using
			Catch objException As System.Threading.ThreadAbortException
				trace.Exception(objException)
				Throw
			Catch objException As Exception
				trace.Exception(objException)
				'Some error occured. Bubble it to caller and encapsulate Exception object
				Throw New System.ApplicationException("clsDbPosPermissions.GetDataRow: Error retrieving data from table ""PosPermissions"": " & objException.Message, objException)
			End Try

			Return drData

		End Using
	End Function

	''' <summary>
	''' Retrieves data returned from executing the following SQL against the provided
	''' connection and transaction: SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]
	''' The filter is passed in as an array of SqlParameter objects.
	''' </summary>
	''' <remarks>Throws an exception if the SQL fails</remarks>
	Friend Shared Function GetDataRow(
	 ByVal scConnection As SqlConnection,
	 ByVal stTransaction As SqlTransaction,
	 ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDbPosPermissions.clsDrPosPermissions
		Using trace As New TraceObject

			Dim drData As clsDbPosPermissions.clsDrPosPermissions = Nothing

			Try
				'Build the WHERE clause.  A clause is only added if a paramter is passed in.
				Dim astrWhere As New List(Of String)
				'Build the SQL.
				Dim strSQL As String = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
				Dim _
				 spParam As SqlClient.SqlParameter
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then _
					 Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " _
					 & spParam.ParameterName)

					astrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
				Next

				' With no parameters there is no filter, and the row returned is simply the first
				' one the unfiltered query yields.
				If astrWhere.Count > 0 Then strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")

				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
						Using dtTable As New clsDbPosPermissions.clsDtPosPermissions
							sdaDataAdapter.Fill(dtTable)
							' When several rows match the filter, only the first is returned, and
							' which one comes first is not fixed. Nothing is returned when none
							' match.
							If dtTable.Rows.Count > 0 Then drData = DirectCast(dtTable.Rows(0), clsDbPosPermissions.clsDrPosPermissions)
						End Using
					End Using
				End Using
			Catch objException As System.Threading.ThreadAbortException
				trace.Exception(objException)
				Throw
			Catch objException As Exception
				trace.Exception(objException)
				'Some error occured. Bubble it to caller and encapsulate Exception object
				Throw New System.ApplicationException("clsDbPosPermissions.GetDataRow: Error retrieving data from table ""PosPermissions"": " & objException.Message, objException)
			End Try

			Return drData

		End Using
	End Function

	''' <summary>
	''' Retrieves data returned from executing the following SQL against the provided
	''' connection and transaction: SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]
	''' The filter is passed in as an array of SqlParameter objects.
	''' NOTE: This is the same as GetDataRow except that a WHERE condition ending with = will become LIKE if it is passed a string.
	''' </summary>
	''' <remarks>Throws an exception if the SQL fails</remarks>
	Friend Shared Function GetDataRowLike(
	 ByVal scConnection As SqlConnection,
	 ByVal stTransaction As SqlTransaction,
	 ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDbPosPermissions.clsDrPosPermissions
		Using trace As New TraceObject

			Dim drData As clsDbPosPermissions.clsDrPosPermissions = Nothing

			Try
				'Build the WHERE clause.  A clause is only added if a paramter is passed in.
				Dim astrWhere As New List(Of String)
				'Build the SQL.
				Dim strSQL As String = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
				Dim _
				 spParam As SqlClient.SqlParameter
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then _
					 Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " _
					 & spParam.ParameterName)

					' Same rule as GetRecordLike: only a String value is compared with LIKE, so
					' any '%' or '_' it holds is a wildcard. Every other value type is compared
					' with =.
					If TypeOf (spParam.Value) Is String Then
						astrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
					Else
						astrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
					End If
				Next

				If astrWhere.Count > 0 Then strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")

				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
						Using dtTable As New clsDbPosPermissions.clsDtPosPermissions
							sdaDataAdapter.Fill(dtTable)
							' When several rows match, only the first is returned, and Nothing is
							' returned when none match.
							If dtTable.Rows.Count > 0 Then drData = DirectCast(dtTable.Rows(0), clsDbPosPermissions.clsDrPosPermissions)
						End Using
					End Using
				End Using
			Catch objException As System.Threading.ThreadAbortException
				trace.Exception(objException)
				Throw
			Catch objException As Exception
				trace.Exception(objException)
				'Some error occured. Bubble it to caller and encapsulate Exception object
				Throw New System.ApplicationException("clsDbPosPermissions.GetDataRow: Error retrieving data from table ""PosPermissions"": " & objException.Message, objException)
			End Try

			Return drData

		End Using
	End Function


	''' <summary>
	''' Retrieves data returned from executing the following SQL against the provided
	''' connection and transaction: SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions] WHERE [PosPermissionID] = @PosPermissionID
	''' </summary>
	''' <remarks>Throws an exception if the SQL fails</remarks>
	Friend Shared Function GetDataRow(
	 ByVal scConnection As SqlConnection,
	 ByVal stTransaction As SqlTransaction,
	 ByVal guidPosPermissionID As System.Guid) As clsDbPosPermissions.clsDrPosPermissions
		Using trace As New TraceObject

			Dim drData As clsDbPosPermissions.clsDrPosPermissions = Nothing

			Try
				Dim strSQL As String = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions] WHERE [PosPermissionID] = @PosPermissionID"

				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					' AddWithValue infers the SQL type from the Guid, so the parameter is sent as
					' uniqueidentifier.
					scCommand.Parameters.AddWithValue("@PosPermissionID", guidPosPermissionID)
					Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
						Using dtTable As New clsDbPosPermissions.clsDtPosPermissions
							sdaDataAdapter.Fill(dtTable)
							' PosPermissionID is used as the row key, so at most one row is
							' expected. Nothing is returned when the ID is not found.
							If dtTable.Rows.Count > 0 Then drData = DirectCast(dtTable.Rows(0), clsDbPosPermissions.clsDrPosPermissions)
						End Using
					End Using
				End Using
			Catch objException As System.Threading.ThreadAbortException
				trace.Exception(objException)
				Throw
			Catch objException As Exception
				trace.Exception(objException)
				'Some error occured. Bubble it to caller and encapsulate Exception object
				Throw New System.ApplicationException("clsDbPosPermissions.GetDataRow: Error retrieving data from table ""PosPermissions"": " & objException.Message, objException)
			End Try

			Return drData

		End Using
	End Function


	''' <summary>
	''' Retrieves data returned from executing the following SQL against the provided
	''' connection and transaction: SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]
	''' </summary>
	''' <remarks>Throws an exception if the SQL fails</remarks>
	Friend Shared Function GetDataTable(
	 ByVal scConnection As SqlConnection,
	 ByVal stTransaction As SqlTransaction) As clsDbPosPermissions.clsDtPosPermissions
		Using trace As New TraceObject

			Try
				Dim strSQL As String = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"

				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
						' The table is returned to the caller, who owns it from here on. Leaving
						' the Using blocks disposes only the command and adapter.
						Dim dtTable As New clsDbPosPermissions.clsDtPosPermissions
						sdaDataAdapter.Fill(dtTable)
						Return dtTable
					End Using
				End Using
			Catch objException As System.Threading.ThreadAbortException
				trace.Exception(objException)
				Throw
			Catch objException As Exception
				trace.Exception(objException)
				'Some error occured. Bubble it to caller and encapsulate Exception object
				Throw New System.ApplicationException("clsDbPosPermissions.GetDataTable: Error retrieving data from table ""PosPermissions"": " & objException.Message, objException)
			End Try

		End Using
	End Function

	''' <summary>
	''' Retrieves data returned from executing the following SQL against the provided
	''' connection and transaction: SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]
	''' </summary>
	''' <remarks>Throws an exception if the SQL fails</remarks>
	Friend Shared Function GetDataTableSort(
	 ByVal strOrderBy As String,
	 ByVal scConnection As SqlConnection,
	 ByVal stTransaction As SqlTransaction) As clsDbPosPermissions.clsDtPosPermissions
		Using trace As New TraceObject

			Try
				' Same check as GetDataSetSort. Only word characters, whitespace, brackets, commas
				' and dots may reach the concatenated ORDER BY.
				If strOrderBy IsNot Nothing AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then _
				 Throw New ApplicationException("Invalid sort expression: " & strOrderBy)

				' The sort text is concatenated directly and depends on the check just above.
				Dim strSQL As String = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
				If Not String.IsNullOrWhiteSpace(strOrderBy) Then strSQL &= " ORDER BY " & strOrderBy

				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
						Dim dtTable As New clsDbPosPermissions.clsDtPosPermissions
						sdaDataAdapter.Fill(dtTable)
						Return dtTable
					End Using
				End Using
			Catch objException As System.Threading.ThreadAbortException
				trace.Exception(objException)
				Throw
			Catch objException As Exception
				trace.Exception(objException)
				'Some error occured. Bubble it to caller and encapsulate Exception object
				Throw New System.ApplicationException("clsDbPosPermissions.GetDataTable: Error retrieving data from table ""PosPermissions"": " & objException.Message, objException)
			End Try

		End Using
	End Function

	''' <summary>
	''' Retrieves data returned from executing the following SQL against the provided
	''' connection and transaction: SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]
	''' The filter is passed in as an array of SqlParameter objects.
	''' </summary>
	''' <remarks>Throws an exception if the SQL fails</remarks>
	Friend Shared Function GetDataTable(
	 ByVal scConnection As SqlConnection,
	 ByVal stTransaction As SqlTransaction,
	 ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDbPosPermissions.clsDtPosPermissions
		Using trace As New TraceObject

			Try
				'Build the WHERE clause.  A clause is only added if a paramter is passed in.
				Dim astrWhere As New List(Of String)
				'Build the SQL.
				Dim strSQL As String = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
				Dim _
				 spParam As SqlClient.SqlParameter
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then _
					 Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " _
					 & spParam.ParameterName)

					astrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
				Next

				If astrWhere.Count > 0 Then strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")

				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
						Dim dtTable As New clsDbPosPermissions.clsDtPosPermissions
						sdaDataAdapter.Fill(dtTable)
						Return dtTable
					End Using
				End Using
			Catch objException As System.Threading.ThreadAbortException
				trace.Exception(objException)
				Throw
			Catch objException As Exception
				trace.Exception(objException)
				'Some error occured. Bubble it to caller and encapsulate Exception object
				Throw New System.ApplicationException("clsDbPosPermissions.GetDataTable: Error retrieving data from table ""PosPermissions"": " & objException.Message, objException)
			End Try

		End Using
	End Function

	''' <summary>
	''' Retrieves data returned from executing the following SQL against the provided
	''' connection and transaction: SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]
	''' The filter is passed in as an array of SqlParameter objects.
	''' </summary>
	''' <remarks>Throws an exception if the SQL fails</remarks>
	Friend Shared Function GetDataTableSort(
	 ByVal strOrderBy As String,
	 ByVal scConnection As SqlConnection,
	 ByVal stTransaction As SqlTransaction,
	 ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDbPosPermissions.clsDtPosPermissions
		Using trace As New TraceObject

			Try
				'Build the WHERE clause.  A clause is only added if a paramter is passed in.
				Dim astrWhere As New List(Of String)
				'Build the SQL.
				Dim strSQL As String = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
				Dim _
				 spParam As SqlClient.SqlParameter
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then _
					 Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " _
					 & spParam.ParameterName)

					astrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
				Next

				If astrWhere.Count > 0 Then strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
				' The sort text is checked after the WHERE clause is built, but still before any
				' command exists. A rejected sort therefore never reaches the database.
				If strOrderBy IsNot Nothing AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then _
				 Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
				' ORDER BY must come after WHERE, so it is appended last.
				If Not String.IsNullOrWhiteSpace(strOrderBy) Then strSQL &= " ORDER BY " & strOrderBy

				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
						Dim dtTable As New clsDbPosPermissions.clsDtPosPermissions
						sdaDataAdapter.Fill(dtTable)
						Return dtTable
					End Using
				End Using
			Catch objException As System.Threading.ThreadAbortException
				trace.Exception(objException)
				Throw
			Catch objException As Exception
				trace.Exception(objException)
				'Some error occured. Bubble it to caller and encapsulate Exception object
				Throw New System.ApplicationException("clsDbPosPermissions.GetDataTable: Error retrieving data from table ""PosPermissions"": " & objException.Message, objException)
			End Try

		End Using
	End Function


	''' <summary>
	''' Retrieves data returned from executing the following SQL against the provided
	''' connection and transaction: SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]
	''' The filter is passed in as an array of SqlParameter objects.
	''' NOTE: This is the same as GetDataTable except that a WHERE condition ending with = will become LIKE if it is passed a string.
	''' </summary>
	''' <remarks>Throws an exception if the SQL fails</remarks>
	Friend Shared Function GetDataTableLike(
	 ByVal scConnection As SqlConnection,
	 ByVal stTransaction As SqlTransaction,
	 ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDbPosPermissions.clsDtPosPermissions
		Using trace As New TraceObject

			Try
				'Build the WHERE clause.  A clause is only added if a paramter is passed in.
				Dim astrWhere As New List(Of String)
				'Build the SQL.
				Dim strSQL As String = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
				Dim _
				 spParam As SqlClient.SqlParameter
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then _
					 Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " _
					 & spParam.ParameterName)

					' Same rule as GetRecordLike: only a String value is compared with LIKE, so
					' its '%' and '_' are wildcards. Every other value type is compared with =.
					If TypeOf (spParam.Value) Is String Then
						astrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
					Else
						astrWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
					End If
				Next

				If astrWhere.Count > 0 Then strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")

				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
						Dim dtTable As New clsDbPosPermissions.clsDtPosPermissions
						sdaDataAdapter.Fill(dtTable)
						Return dtTable
					End Using
				End Using
			Catch objException As System.Threading.ThreadAbortException
				trace.Exception(objException)
				Throw
			Catch objException As Exception
				trace.Exception(objException)
				'Some error occured. Bubble it to caller and encapsulate Exception object
				Throw New System.ApplicationException("clsDbPosPermissions.GetDataTable: Error retrieving data from table ""PosPermissions"": " & objException.Message, objException)
			End Try

		End Using
	End Function

#End Region

End Class

Imports System.Data.SqlClient
Imports Valtatia.Logging

Partial Public NotInheritable Class clsDbTransactionState

#Region "TransactionState Table Selection"
	''' <summary>
	''' Returns records from the database in a sorted manner. Returns all records in the database.
	''' This function accesses the database.
	''' </summary>
	''' <param name="strOrderBy">Columns to order the data by, for example: "[fldColumn1], [fldColumn2]"</param>
	''' <param name="scConnection">Connection to the database to use. Not opened.</param>
	''' <param name="stTransaction">Transaction to be applied to queries. May be null to indicate no transaction.</param>
	''' <returns>Filled clsDtTransactionState object</returns>
	Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDtTransactionState
		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim strCommand As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " _
					 & "FROM [TransactionState] ORDER BY "
				' strOrderBy is appended as raw SQL text, not as a parameter. It must be a valid
				' column list such as "[fldTransactionStateDescription]".
				strCommand = strCommand & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using scCommand As New SqlCommand(strCommand, scConnection, stTransaction)
					' Sixty seconds, twice the ADO.NET default of 30. After that the command fails
					' with a timeout, which is wrapped below.
					scCommand.CommandTimeout = 60

					Using sdaAdapter As New SqlDataAdapter(scCommand)
						Dim dtResults As New clsDtTransactionState
						' Fill opens the connection itself when it is closed and closes it again
						' afterwards; a connection that is already open is left open. No matching
						' rows gives an empty table, never Nothing.
						sdaAdapter.Fill(dtResults)
						Return dtResults
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				' This clause must stay ahead of the general Exception clause, because VB takes
				' the first matching Catch. A thread abort is recorded and rethrown unchanged
				' instead of being wrapped.
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				' Any other failure, such as a bad order list, an unknown column or a timeout,
				' becomes an ApplicationException. Its inner exception keeps the original error
				' and stack.
				Throw New ApplicationException("clsDbTransactionState.GetDataTable: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Returns records from the database matching the supplied criteria.
	''' Note: will only return records matching ALL supplied criteria.
	''' This function accesses the database.
	''' </summary>
	''' <param name="scConnection">Connection to the database to use. Not opened.</param>
	''' <param name="stTransaction">Transaction to be applied to queries. May be null to indicate no transaction.</param>
	''' <param name="aspParams">Column names and values for query</param>
	''' <returns>Filled clsDtTransactionState object</returns>
	Friend Shared Function GetDataTable(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter()) As clsDtTransactionState
		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim aslFilters As New List(Of String)
				Dim strCommand As String
				strCommand = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " _
					 & "FROM [TransactionState]"

				' Each parameter becomes one equality filter. An explicit Nothing array fails in
				' this loop, and the failure is wrapped below.
				For Each spParam As SqlParameter In aspParams
					' This ApplicationException is raised inside the Try, so the general catch
					' below wraps it again; the caller sees this message as the inner exception.
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' Trim strips every leading and trailing '@'. The column name therefore comes
					' from the parameter name and must match a TransactionState column exactly,
					' e.g. "@fldTransactionStateActive" gives "[fldTransactionStateActive] =
					' @fldTransactionStateActive".
					aslFilters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				' With no parameters the WHERE clause is left out and every row is returned.
				If aslFilters.Count > 0 Then
					' With @fldTransactionStateID and @fldTransactionStateActive this appends "
					' WHERE [fldTransactionStateID] = @fldTransactionStateID AND
					' [fldTransactionStateActive] = @fldTransactionStateActive", so a row must
					' match all of them.
					strCommand = strCommand & " WHERE " & Join(aslFilters.ToArray, " AND ")
				End If

				Using scCommand As New SqlCommand(strCommand, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					' The caller's SqlParameter objects are attached to this command directly. An
					' SqlParameter can belong to only one parameter collection at a time, and
					' nothing here removes them, so the same instances cannot be passed to a later
					' call.
					scCommand.Parameters.AddRange(aspParams)

					Using sdaAdapter As New SqlDataAdapter(scCommand)
						Dim dtResults As New clsDtTransactionState
						sdaAdapter.Fill(dtResults)
						Return dtResults
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbTransactionState.GetDataTable: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Returns records from the database matching the supplied criteria.
	''' Note: will only return records matching ALL supplied criteria.
	''' This function accesses the database.
	''' </summary>
	''' <param name="strOrderBy">Columns to order the data by, for example: "[fldColumn1], [fldColumn2]"</param>
	''' <param name="scConnection">Connection to the database to use. Not opened.</param>
	''' <param name="stTransaction">Transaction to be applied to queries. May be null to indicate no transaction.</param>
	''' <param name="aspParams">Column names and values for query</param>
	''' <returns>Filled clsDtTransactionState object</returns>
	Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter()) As clsDtTransactionState
		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim aslFilters As New List(Of String)
				Dim strCommand As String
				strCommand = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " _
					 & "FROM [TransactionState]"

				' The filters are built exactly as in GetDataTable with parameters, including the
				' '@' check.
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					aslFilters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If aslFilters.Count > 0 Then
					strCommand = strCommand & " WHERE " & Join(aslFilters.ToArray, " AND ")
				End If

				' ORDER BY must follow the WHERE clause, so it is added only after the filters.
				' strOrderBy is raw SQL text, as in the unfiltered sort overload.
				strCommand = strCommand & " ORDER BY "
				strCommand = strCommand & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using scCommand As New SqlCommand(strCommand, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					' The same single-collection rule for the caller's parameters applies here.
					scCommand.Parameters.AddRange(aspParams)

					Using sdaAdapter As New SqlDataAdapter(scCommand)
						Dim dtResults As New clsDtTransactionState
						sdaAdapter.Fill(dtResults)
						Return dtResults
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbTransactionState.GetDataTable: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Returns records from the database matching the supplied criteria.
	''' Note: will only return records matching ALL supplied criteria.
	''' In addition this treats string values as LIKE filters.
	''' This function accesses the database.
	''' </summary>
	''' <param name="scConnection">Connection to the database to use. Not opened.</param>
	''' <param name="stTransaction">Transaction to be applied to queries. May be null to indicate no transaction.</param>
	''' <param name="aspParams">Column names and values for query</param>
	''' <returns>Filled clsDtTransactionState object</returns>
	Friend Shared Function GetDataTableLike(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter()) As clsDtTransactionState
		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim aslFilters As New List(Of String)
				Dim strCommand As String
				strCommand = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " _
					 & "FROM [TransactionState]"

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' Only String values are turned into LIKE, so '%' and '_' inside the value act
					' as wildcards; "Open%" matches every value starting with "Open". Numbers,
					' booleans and DBNull are not String and keep the "=" comparison.
					If TypeOf spParam.Value Is String Then
						aslFilters.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						aslFilters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If aslFilters.Count > 0 Then
					strCommand = strCommand & " WHERE " & Join(aslFilters.ToArray, " AND ")
				End If

				Using scCommand As New SqlCommand(strCommand, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					' The string parameters are passed as values. Only their use in LIKE makes
					' them patterns, so the wildcards are read by the server, not by this code.
					scCommand.Parameters.AddRange(aspParams)

					Using sdaAdapter As New SqlDataAdapter(scCommand)
						Dim dtResults As New clsDtTransactionState
						sdaAdapter.Fill(dtResults)
						Return dtResults
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbTransactionState.GetDataTable: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Returns records from the database matching the supplied criteria.
	''' Note: will only return records matching ALL supplied criteria.
	''' In addition this treats string values as LIKE filters.
	''' This function accesses the database.
	''' </summary>
	''' <param name="strOrderBy">Columns to order the data by, for example: "[fldColumn1], [fldColumn2]"</param>
	''' <param name="scConnection">Connection to the database to use. Not opened.</param>
	''' <param name="stTransaction">Transaction to be applied to queries. May be null to indicate no transaction.</param>
	''' <param name="aspParams">Column names and values for query</param>
	''' <returns>Filled clsDtTransactionState object</returns>
	Friend Shared Function GetDataTableLikeSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter()) As clsDtTransactionState
		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim aslFilters As New List(Of String)
				Dim strCommand As String
				strCommand = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " _
					 & "FROM [TransactionState]"

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' The same LIKE rule as GetDataTableLike applies. The order list follows the
					' filters.
					If TypeOf spParam.Value Is String Then
						aslFilters.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						aslFilters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If aslFilters.Count > 0 Then
					strCommand = strCommand & " WHERE " & Join(aslFilters.ToArray, " AND ")
				End If

				strCommand = strCommand & " ORDER BY "
				strCommand = strCommand & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using scCommand As New SqlCommand(strCommand, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					' The same single-collection rule for the caller's parameters applies here.
					scCommand.Parameters.AddRange(aspParams)

					Using sdaAdapter As New SqlDataAdapter(scCommand)
						Dim dtResults As New clsDtTransactionState
						sdaAdapter.Fill(dtResults)
						Return dtResults
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbTransactionState.GetDataTable: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Returns records from the database matching the supplied criteria.
	''' Note: will only return records matching ALL supplied criteria.
	''' This function accesses the database.
	''' </summary>
	''' <param name="scConnection">Connection to the database to use. Not opened.</param>
	''' <param name="stTransaction">Transaction to be applied to queries. May be null to indicate no transaction.</param>
	''' <returns>Filled clsDtTransactionState object</returns>
	Friend Shared Function GetDataTable(scConnection As SqlConnection, stTransaction As SqlTransaction, lngfldTransactionStateID As Long) As clsDtTransactionState
		Using objTrace As New modPerformance.TraceObject()
			Try
				' A Const works here because the ID is sent as a parameter and nothing is
				' concatenated into the text.
				Const strCommand As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " _
					 & "FROM [TransactionState] WHERE [fldTransactionStateID] = @fldTransactionStateID"
				Using scCommand As New SqlCommand(strCommand, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					' AddWithValue infers the type from the Long, so the ID is sent as bigint. An
					' ID with no row gives an empty table.
					scCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)

					Using sdaAdapter As New SqlDataAdapter(scCommand)
						Dim dtResults As New clsDtTransactionState
						sdaAdapter.Fill(dtResults)
						Return dtResults
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbTransactionState.GetDataTable: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Returns records from the database matching the supplied criteria.
	''' Note: will only return records matching ALL supplied criteria.
	''' This function accesses the database.
	''' </summary>
	''' <param name="strOrderBy">Columns to order the data by, for example: "[fldColumn1], [fldColumn2]"</param>
	''' <param name="scConnection">Connection to the database to use. Not opened.</param>
	''' <param name="stTransaction">Transaction to be applied to queries. May be null to indicate no transaction.</param>
	''' <returns>Filled clsDtTransactionState object</returns>
	Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, lngfldTransactionStateID As Long) As clsDtTransactionState
		Using objTrace As New modPerformance.TraceObject()
			Try
				Const strCommand As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " _
					 & "FROM [TransactionState] WHERE [fldTransactionStateID] = @fldTransactionStateID ORDER BY "
				' The order list is joined to the fixed text here because a Const cannot hold it.
				' It is raw SQL, as in the other sort overloads.
				Using scCommand As New SqlCommand(strCommand & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy), scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					' The ID is sent as bigint, as in the unsorted overload.
					scCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)

					Using sdaAdapter As New SqlDataAdapter(scCommand)
						Dim dtResults As New clsDtTransactionState
						sdaAdapter.Fill(dtResults)
						Return dtResults
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbTransactionState.GetDataTable: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Returns all records in the database.
	''' This function accesses the database.
	''' </summary>
	''' <param name="scConnection">Connection to the database to use. Not opened.</param>
	''' <param name="stTransaction">Transaction to be applied to queries. May be null to indicate no transaction.</param>
	''' <returns>Filled clsDsTransactionState object</returns>
	Friend Shared Function GetDataSet(scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDsTransactionState
		Using objTrace As New modPerformance.TraceObject()
			Try
				Const strCommand As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " _
					 & "FROM [TransactionState]"
				Using scCommand As New SqlCommand(strCommand, scConnection, stTransaction)
					scCommand.CommandTimeout = 60

					Using sdaAdapter As New SqlDataAdapter(scCommand)
						Dim dsData As New clsDsTransactionState
						' Rows go into the data set's table named "TransactionState", and Fill
						' creates a table of that name when there is none. If this name and the
						' table name inside clsDsTransactionState differ, the rows land in a
						' separate new table.
						sdaAdapter.Fill(dsData, "TransactionState")
						Return dsData
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				' Every data set variant uses the GetDataSet prefix in this message.
				Throw New ApplicationException("clsDbTransactionState.GetDataSet: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Returns records from the database in a sorted manner. Returns all records in the database.
	''' This function accesses the database.
	''' </summary>
	''' <param name="strOrderBy">Columns to order the data by, for example: "[fldColumn1], [fldColumn2]"</param>
	''' <param name="scConnection">Connection to the database to use. Not opened.</param>
	''' <param name="stTransaction">Transaction to be applied to queries. May be null to indicate no transaction.</param>
	''' <returns>Filled clsDsTransactionState object</returns>
	Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDsTransactionState
		Using objTrace As New modPerformance.TraceObject()
			Try
				Const strCommand As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " _
					 & "FROM [TransactionState] ORDER BY "
				' strOrderBy is appended as raw SQL text, so an invalid list fails on the
				' server and is wrapped below.
				Using scCommand As New SqlCommand(strCommand & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy), scConnection, stTransaction)
					scCommand.CommandTimeout = 60

					Using sdaAdapter As New SqlDataAdapter(scCommand)
						Dim dsData As New clsDsTransactionState
						sdaAdapter.Fill(dsData, "TransactionState")
						Return dsData
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbTransactionState.GetDataSet: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Returns records from the database matching the supplied criteria.
	''' Note: will only return records matching ALL supplied criteria.
	''' This function accesses the database.
	''' </summary>
	''' <param name="scConnection">Connection to the database to use. Not opened.</param>
	''' <param name="stTransaction">Transaction to be applied to queries. May be null to indicate no transaction.</param>
	''' <param name="aspParams">Column names and values for query</param>
	''' <returns>Filled clsDsTransactionState object</returns>
	Friend Shared Function GetDataSet(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter()) As clsDsTransactionState
		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim aslFilters As New List(Of String)
				Dim strCommand As String
				strCommand = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " _
					 & "FROM [TransactionState]"

				' The filters are built as in GetDataTable with parameters. The data set variants
				' differ only in how the results are filled.
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					aslFilters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If aslFilters.Count > 0 Then
					strCommand = strCommand & " WHERE " & Join(aslFilters.ToArray, " AND ")
				End If

				Using scCommand As New SqlCommand(strCommand, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					' The caller's parameters are attached directly and cannot be reused in
					' another call.
					scCommand.Parameters.AddRange(aspParams)

					Using sdaAdapter As New SqlDataAdapter(scCommand)
						Dim dsData As New clsDsTransactionState
						sdaAdapter.Fill(dsData, "TransactionState")
						Return dsData
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbTransactionState.GetDataSet: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Returns records from the database matching the supplied criteria.
	''' Note: will only return records matching ALL supplied criteria.
	''' This function accesses the database.
	''' </summary>
	''' <param name="strOrderBy">Columns to order the data by, for example: "[fldColumn1], [fldColumn2]"</param>
	''' <param name="scConnection">Connection to the database to use. Not opened.</param>
	''' <param name="stTransaction">Transaction to be applied to queries. May be null to indicate no transaction.</param>
	''' <param name="aspParams">Column names and values for query</param>
	''' <returns>Filled clsDsTransactionState object</returns>
	Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter()) As clsDsTransactionState
		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim aslFilters As New List(Of String)
				Dim strCommand As String
				strCommand = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " _
					 & "FROM [TransactionState]"

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					aslFilters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If aslFilters.Count > 0 Then
					strCommand = strCommand & " WHERE " & Join(aslFilters.ToArray, " AND ")
				End If

				' ORDER BY is placed after the WHERE clause, as SQL requires.
				strCommand = strCommand & " ORDER BY "
				strCommand = strCommand & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using scCommand As New SqlCommand(strCommand, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)

					Using sdaAdapter As New SqlDataAdapter(scCommand)
						Dim dsData As New clsDsTransactionState
						sdaAdapter.Fill(dsData, "TransactionState")
						Return dsData
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbTransactionState.GetDataSet: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Returns records from the database matching the supplied criteria.
	''' Note: will only return records matching ALL supplied criteria.
	''' In addition this treats string values as LIKE filters.
	''' This function accesses the database.
	''' </summary>
	''' <param name="scConnection">Connection to the database to use. Not opened.</param>
	''' <param name="stTransaction">Transaction to be applied to queries. May be null to indicate no transaction.</param>
	''' <param name="aspParams">Column names and values for query</param>
	''' <returns>Filled clsDsTransactionState object</returns>
	Friend Shared Function GetDataSetLike(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter()) As clsDsTransactionState
		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim aslFilters As New List(Of String)
				Dim strCommand As String
				strCommand = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " _
					 & "FROM [TransactionState]"

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' Only String values become LIKE patterns. DBNull and other types stay as
					' equality filters.
					If TypeOf spParam.Value Is String Then
						aslFilters.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						aslFilters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If aslFilters.Count > 0 Then
					strCommand = strCommand & " WHERE " & Join(aslFilters.ToArray, " AND ")
				End If

				Using scCommand As New SqlCommand(strCommand, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					' The caller's parameters are attached directly and cannot be reused in
					' another call.
					scCommand.Parameters.AddRange(aspParams)

					Using sdaAdapter As New SqlDataAdapter(scCommand)
						Dim dsData As New clsDsTransactionState
						sdaAdapter.Fill(dsData, "TransactionState")
						Return dsData
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbTransactionState.GetDataSet: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Returns records from the database matching the supplied criteria.
	''' Note: will only return records matching ALL supplied criteria.
	''' In addition this treats string values as LIKE filters.
	''' This function accesses the database.
	''' </summary>
	''' <param name="strOrderBy">Columns to order the data by, for example: "[fldColumn1], [fldColumn2]"</param>
	''' <param name="scConnection">Connection to the database to use. Not opened.</param>
	''' <param name="stTransaction">Transaction to be applied to queries. May be null to indicate no transaction.</param>
	''' <param name="aspParams">Column names and values for query</param>
	''' <returns>Filled clsDsTransactionState object</returns>
	Friend Shared Function GetDataSetLikeSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter()) As clsDsTransactionState
		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim aslFilters As New List(Of String)
				Dim strCommand As String
				strCommand = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " _
					 & "FROM [TransactionState]"

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' The same LIKE rule as GetDataSetLike applies. The order list is appended
					' after the filters.
					If TypeOf spParam.Value Is String Then
						aslFilters.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						aslFilters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If aslFilters.Count > 0 Then
					strCommand = strCommand & " WHERE " & Join(aslFilters.ToArray, " AND ")
				End If

				strCommand = strCommand & " ORDER BY "
				strCommand = strCommand & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using scCommand As New SqlCommand(strCommand, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					' The caller's parameters are attached directly and cannot be reused in
					' another call.
					scCommand.Parameters.AddRange(aspParams)

					Using sdaAdapter As New SqlDataAdapter(scCommand)
						Dim dsData As New clsDsTransactionState
						sdaAdapter.Fill(dsData, "TransactionState")
						Return dsData
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbTransactionState.GetDataSet: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Returns records from the database matching the supplied criteria.
	''' Note: will only return records matching ALL supplied criteria.
	''' This function accesses the database.
	''' </summary>
	''' <param name="scConnection">Connection to the database to use. Not opened.</param>
	''' <param name="stTransaction">Transaction to be applied to queries. May be null to indicate no transaction.</param>
	''' <returns>Filled clsDsTransactionState object</returns>
	Friend Shared Function GetDataSet(scConnection As SqlConnection, stTransaction As SqlTransaction, lngfldTransactionStateID As Long) As clsDsTransactionState
		Using objTrace As New modPerformance.TraceObject()
			Try
				Const strCommand As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " _
					 & "FROM [TransactionState] WHERE [fldTransactionStateID] = @fldTransactionStateID"
				Using scCommand As New SqlCommand(strCommand, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					' The ID is sent as bigint. An unknown ID leaves the "TransactionState" table
					' of the data set empty.
					scCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)

					Using sdaAdapter As New SqlDataAdapter(scCommand)
						Dim dsData As New clsDsTransactionState
						sdaAdapter.Fill(dsData, "TransactionState")
						Return dsData
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbTransactionState.GetDataSet: Error retrieving data from table ""TransactionState"": " & ex.Message, ex)
			End Try
		End Using
	End Function
#End Region

End Class

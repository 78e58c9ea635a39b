Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbGiftCardLog

	' **************************************************************************************
	'
	' Name: GetDataSet()
	'
	' Description: This function gets the rows in the table and returns the results
	'
	' Accepts:  Connection object
	'           Transaction object
	'			(OPTIONAL)  Filter criteria map.  The values in the map are turned into an AND list.
	'						Key / value pair must be passed for each SQL parameter in the list
	'                       Ex: strColumnName1, objValue1
	'						[strColumnName2, objValue2, ...]
	'
	' Returns: A typed dataset/string
	'
	' **************************************************************************************
	Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ParamArray ByVal aspParams() As SqlParameter) As clsDsGiftCardLog
		' Each parameter name serves as both the column name and the placeholder, so "@SiteName"
		' filters on [SiteName] = @SiteName. With no parameters there is no WHERE clause and every
		' row is returned.
		Dim strSelectStatement As String
		Dim aclsDsGiftCardLog As clsDsGiftCardLog

		Using clsTrace As New modPerformance.TraceObject
			Try
				Dim lstrProcessedFields As New List(Of String)

				strSelectStatement = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"

				'	Form WHERE clause
				For Each objParam As SqlParameter In aspParams
					' The name must start with '@' because it is sent as the SQL placeholder. This
					' exception is raised inside the Try, so callers get it wrapped by the general
					' handler below, as the inner exception.
					If Not objParam.ParameterName.StartsWith("@") Then _
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					' Trim removes every '@' at both ends, so only the bare column name goes
					' inside the brackets.
					lstrProcessedFields.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
				Next

				' Conditions are joined with AND, and a row must match all of them. For example,
				' two parameters give "WHERE [a] = @a AND [b] = @b".
				If lstrProcessedFields.Count > 0 Then _
					strSelectStatement &= " WHERE " & Join(lstrProcessedFields.ToArray(), " AND ")

				' If the connection has a pending transaction, the command must carry it or
				' SqlClient throws on execution. Pass Nothing when no transaction is open.
				Using cmdSelect As New SqlCommand(strSelectStatement, scConnection, stTransaction)
					' A query running past 60 seconds raises a timeout, which reaches the general
					' handler below.
					cmdSelect.CommandTimeout = 60
					' AddRange attaches the caller's own SqlParameter objects to this command. A
					' SqlParameter can belong to only one parameter collection at a time, so
					' callers need fresh parameter objects for each call.
					cmdSelect.Parameters.AddRange(aspParams)
					Using daAdapter As New SqlDataAdapter(cmdSelect)
						aclsDsGiftCardLog = New clsDsGiftCardLog
						' The adapter opens a closed connection for the query and closes it again
						' afterwards. An already open connection is left open. The source name
						' "GiftCardLog" routes the rows into the typed dataset's table of that
						' name. No match gives an empty table, not Nothing.
						daAdapter.Fill(aclsDsGiftCardLog, "GiftCardLog")
					End Using
				End Using
			Catch exThread As System.Threading.ThreadAbortException
				clsTrace.Exception(exThread)
				Throw
			Catch exAll As Exception
				clsTrace.Exception(exAll)
				' The original exception stays available as InnerException, and its message is
				' copied into this one for logs.
				Throw New ApplicationException("clsDbGiftCardLog.GetDataSet: Error retrieving data from table ""GiftCardLog"": " & exAll.Message, exAll)
			End Try
			' This line is reached only when the Try block finished, since every handler rethrows.
			' The dataset is therefore always assigned here.
			Return aclsDsGiftCardLog
		End Using
	End Function

	' **************************************************************************************
	'
	' Name: GetDataSetSort()
	'
	' Description: This function gets the rows in the table and returns the results
	'
	' Accepts:  Order by string
	'			Connection object
	'           Transaction object
	'           Filter criteria map.  The values in the map are turned into an AND list.
	'               Key / value pair must be passed for each SQL parameter in the list
	'               Ex: strColumnName1, objValue1
	'                   [strColumnName2, objValue2, ...]
	'
	' Returns: A typed dataset/string
	'
	' **************************************************************************************
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ParamArray ByVal aspParams() As SqlParameter) As clsDsGiftCardLog
		' Filtering is the same as in GetDataSet, followed by an ORDER BY taken verbatim from
		' strOrderBy.
		Dim strSelectStatement As String
		Dim aclsDsGiftCardLog As clsDsGiftCardLog

		Using clsTrace As New modPerformance.TraceObject
			Try
				Dim lstrProcessedFields As New List(Of String)

				strSelectStatement = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"

				'	Form WHERE clause
				For Each objParam As SqlParameter In aspParams
					If Not objParam.ParameterName.StartsWith("@") Then _
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					lstrProcessedFields.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
				Next

				If lstrProcessedFields.Count > 0 Then _
					strSelectStatement &= " WHERE " & Join(lstrProcessedFields.ToArray(), " AND ")

				' strOrderBy must be a valid ORDER BY list, such as "[TimestampUTC] DESC".
				' The clause must come after WHERE, as SQL requires that order.
				strSelectStatement &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using cmdSelect As New SqlCommand(strSelectStatement, scConnection, stTransaction)
					cmdSelect.CommandTimeout = 60
					cmdSelect.Parameters.AddRange(aspParams)
					Using daAdapter As New SqlDataAdapter(cmdSelect)
						aclsDsGiftCardLog = New clsDsGiftCardLog
						daAdapter.Fill(aclsDsGiftCardLog, "GiftCardLog")
					End Using
				End Using
			Catch exThread As System.Threading.ThreadAbortException
				clsTrace.Exception(exThread)
				Throw
			Catch exAll As Exception
				clsTrace.Exception(exAll)
				Throw New ApplicationException("clsDbGiftCardLog.GetDataSet: Error retrieving data from table ""GiftCardLog"": " & exAll.Message, exAll)
			End Try
			Return aclsDsGiftCardLog
		End Using
	End Function

	' **************************************************************************************
	'
	' Name: GetDataSetLike()
	'
	' Description: This function gets the rows in the table and returns the results
	'
	' Accepts:  Connection object
	'           Transaction object
	'			(OPTIONAL)  Filter criteria map.  The values in the map are turned into an AND list.
	'						Key / value pair must be passed for each SQL parameter in the list
	'                       Ex: strColumnName1, objValue1
	'							[strColumnName2, objValue2, ...]
	'			Any strings provided as parameterss will be compared using the SQL LIKE operator,
	'           allowing for wildcards.
	'
	' Returns: A typed dataset/string
	'
	' **************************************************************************************
	Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ParamArray ByVal aspParams() As SqlParameter) As clsDsGiftCardLog
		' Works like GetDataSet, except that string values are matched as LIKE patterns.
		Dim strSelectStatement As String
		Dim aclsDsGiftCardLog As clsDsGiftCardLog

		Using clsTrace As New modPerformance.TraceObject
			Try
				Dim lstrProcessedFields As New List(Of String)

				strSelectStatement = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"

				'	Form WHERE clause
				For Each objParam As SqlParameter In aspParams
					If Not objParam.ParameterName.StartsWith("@") Then _
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					' The test is made on the value as it is now, not on the parameter's declared
					' SqlDbType. A DBNull or Nothing value is not a String and takes the "="
					' branch.
					If TypeOf objParam.Value Is String Then
						' A pattern such as "North%" matches any value starting with "North". A
						' string with no % or _ behaves much like equality. A literal % or _ in a
						' value still acts as a wildcard unless the caller escapes it, for example
						' as "[%]".
						lstrProcessedFields.Add("[" & objParam.ParameterName.Trim("@"c) & "] LIKE " & objParam.ParameterName)
					Else
						lstrProcessedFields.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
					End If
				Next

				If lstrProcessedFields.Count > 0 Then _
					strSelectStatement &= " WHERE " & Join(lstrProcessedFields.ToArray(), " AND ")

				Using cmdSelect As New SqlCommand(strSelectStatement, scConnection, stTransaction)
					cmdSelect.CommandTimeout = 60
					cmdSelect.Parameters.AddRange(aspParams)
					Using daAdapter As New SqlDataAdapter(cmdSelect)
						aclsDsGiftCardLog = New clsDsGiftCardLog
						daAdapter.Fill(aclsDsGiftCardLog, "GiftCardLog")
					End Using
				End Using
			Catch exThread As System.Threading.ThreadAbortException
				clsTrace.Exception(exThread)
				Throw
			Catch exAll As Exception
				clsTrace.Exception(exAll)
				Throw New ApplicationException("clsDbGiftCardLog.GetDataSet: Error retrieving data from table ""GiftCardLog"": " & exAll.Message, exAll)
			End Try
			Return aclsDsGiftCardLog
		End Using
	End Function

	' **************************************************************************************
	'
	' Name: GetDataSetLikeSort()
	'
	' Description: This function gets the rows in the table and returns the results
	'
	' Accepts:  Order by string
	'			Connection object
	'           Transaction object
	'           Filter criteria map.  The values in the map are turned into an AND list.
	'               Key / value pair must be passed for each SQL parameter in the list
	'               Ex: strColumnName1, objValue1
	'                   [strColumnName2, objValue2, ...]
	'           Any strings provided as parameterss will be compared using the SQL LIKE operator,
	'           allowing for wildcards.
	'
	' Returns: A typed dataset/string
	'
	' **************************************************************************************
	Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ParamArray ByVal aspParams() As SqlParameter) As clsDsGiftCardLog
		' Combines the LIKE filtering of GetDataSetLike with the ORDER BY of GetDataSetSort.
		Dim strSelectStatement As String
		Dim aclsDsGiftCardLog As clsDsGiftCardLog

		Using clsTrace As New modPerformance.TraceObject
			Try
				Dim lstrProcessedFields As New List(Of String)

				strSelectStatement = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"

				'	Form WHERE clause
				For Each objParam As SqlParameter In aspParams
					If Not objParam.ParameterName.StartsWith("@") Then _
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					If TypeOf objParam.Value Is String Then
						lstrProcessedFields.Add("[" & objParam.ParameterName.Trim("@"c) & "] LIKE " & objParam.ParameterName)
					Else
						lstrProcessedFields.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
					End If
				Next

				If lstrProcessedFields.Count > 0 Then _
					strSelectStatement &= " WHERE " & Join(lstrProcessedFields.ToArray(), " AND ")

				' The ORDER BY is appended after the WHERE clause, and strOrderBy follows the same
				' rules as in GetDataSetSort.
				strSelectStatement &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using cmdSelect As New SqlCommand(strSelectStatement, scConnection, stTransaction)
					cmdSelect.CommandTimeout = 60
					cmdSelect.Parameters.AddRange(aspParams)
					Using daAdapter As New SqlDataAdapter(cmdSelect)
						aclsDsGiftCardLog = New clsDsGiftCardLog
						daAdapter.Fill(aclsDsGiftCardLog, "GiftCardLog")
					End Using
				End Using
			Catch exThread As System.Threading.ThreadAbortException
				clsTrace.Exception(exThread)
				Throw
			Catch exAll As Exception
				clsTrace.Exception(exAll)
				Throw New ApplicationException("clsDbGiftCardLog.GetDataSet: Error retrieving data from table ""GiftCardLog"": " & exAll.Message, exAll)
			End Try
			Return aclsDsGiftCardLog
		End Using
	End Function

	' **************************************************************************************
	'
	' Name: GetDataSet()
	'
	' Description: This function gets the rows in the table that match the provided
	'   parameters and returns the results
	'
	' Accepts:
	'   
	'           Connection object
	'           Transaction object
	'           
	' Returns: A typed dataset
	'
	' **************************************************************************************
	Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidGiftCardLogID As Guid) As clsDsGiftCardLog
		' Looks up entries by GiftCardLogID alone. No match gives an empty table.
		Dim strSelectStatement As String
		Dim aclsDsGiftCardLog As clsDsGiftCardLog

		Using clsTrace As New modPerformance.TraceObject
			Try
				strSelectStatement = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]" & _
					" WHERE [GiftCardLogID] = @GiftCardLogID"

				Using cmdSelect As New SqlCommand(strSelectStatement, scConnection, stTransaction)
					cmdSelect.CommandTimeout = 60
					' AddWithValue infers the SQL type from the Guid, so the value is sent as
					' uniqueidentifier.
					cmdSelect.Parameters.AddWithValue("@GiftCardLogID", guidGiftCardLogID)
					Using daAdapter As New SqlDataAdapter(cmdSelect)
						aclsDsGiftCardLog = New clsDsGiftCardLog
						daAdapter.Fill(aclsDsGiftCardLog, "GiftCardLog")
					End Using
				End Using
			Catch exThread As System.Threading.ThreadAbortException
				clsTrace.Exception(exThread)
				Throw
			Catch exAll As Exception
				clsTrace.Exception(exAll)
				Throw New ApplicationException("clsDbGiftCardLog.GetDataSet: Error retrieving data from table ""GiftCardLog"": " & exAll.Message, exAll)
			End Try
			Return aclsDsGiftCardLog
		End Using
	End Function

	' **************************************************************************************
	'
	' Name: GetRecord()
	'
	' Description: This function gets the rows in the table that match the provided
	'   parameters and returns the results
	'
	' Accepts:
	'   
	'           Connection object
	'           Transaction object
	'           
	' Returns: A typed dataset
	'
	' **************************************************************************************
	Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidGiftCardLogID As Guid) As clsDsGiftCardLog
		' Runs the same query as the Guid overload of GetDataSet; only the error text differs.
		Dim strSelectStatement As String
		Dim aclsDsGiftCardLog As clsDsGiftCardLog

		Using clsTrace As New modPerformance.TraceObject
			Try
				strSelectStatement = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]" & _
					" WHERE [GiftCardLogID] = @GiftCardLogID"

				Using cmdSelect As New SqlCommand(strSelectStatement, scConnection, stTransaction)
					cmdSelect.CommandTimeout = 60
					cmdSelect.Parameters.AddWithValue("@GiftCardLogID", guidGiftCardLogID)
					Using daAdapter As New SqlDataAdapter(cmdSelect)
						aclsDsGiftCardLog = New clsDsGiftCardLog
						daAdapter.Fill(aclsDsGiftCardLog, "GiftCardLog")
					End Using
				End Using
			Catch exThread As System.Threading.ThreadAbortException
				clsTrace.Exception(exThread)
				Throw
			Catch exAll As Exception
				clsTrace.Exception(exAll)
				Throw New ApplicationException("clsDbGiftCardLog.GetRecord: Error retrieving data from table ""GiftCardLog"": " & exAll.Message, exAll)
			End Try
			Return aclsDsGiftCardLog
		End Using
	End Function

	' **************************************************************************************
	'
	' Name: GetRecord()
	'
	' Description: This function gets the rows in the table and returns the results
	'
	' Accepts:  Connection object
	'           Transaction object
	'           Filter criteria map.  The values in the map are turned into an AND list.
	'               Key / value pair must be passed for each SQL parameter in the list
	'               Ex: strColumnName1, objValue1
	'                   [strColumnName2, objValue2, ...]
	'
	' Returns: A typed dataset
	'
	' **************************************************************************************
	Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ParamArray ByVal aspParams() As SqlParameter) As clsDsGiftCardLog
		' Runs the same query as the parameter overload of GetDataSet; only the error text
		' differs.
		Dim strSelectStatement As String
		Dim aclsDsGiftCardLog As clsDsGiftCardLog

		Using clsTrace As New modPerformance.TraceObject
			Try
				Dim lstrProcessedFields As New List(Of String)

				strSelectStatement = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"

				'	Form WHERE clause
				For Each objParam As SqlParameter In aspParams
					If Not objParam.ParameterName.StartsWith("@") Then _
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					lstrProcessedFields.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
				Next

				If lstrProcessedFields.Count > 0 Then _
					strSelectStatement &= " WHERE " & Join(lstrProcessedFields.ToArray(), " AND ")

				Using cmdSelect As New SqlCommand(strSelectStatement, scConnection, stTransaction)
					cmdSelect.CommandTimeout = 60
					cmdSelect.Parameters.AddRange(aspParams)
					Using daAdapter As New SqlDataAdapter(cmdSelect)
						aclsDsGiftCardLog = New clsDsGiftCardLog
						daAdapter.Fill(aclsDsGiftCardLog, "GiftCardLog")
					End Using
				End Using
			Catch exThread As System.Threading.ThreadAbortException
				clsTrace.Exception(exThread)
				Throw
			Catch exAll As Exception
				clsTrace.Exception(exAll)
				Throw New ApplicationException("clsDbGiftCardLog.GetRecord: Error retrieving data from table ""GiftCardLog"": " & exAll.Message, exAll)
			End Try
			Return aclsDsGiftCardLog
		End Using
	End Function

	' **************************************************************************************
	'
	' Name: GetRecordLike()
	'
	' Description: This function gets the rows in the table and returns the results
	'
	' Accepts:  Connection object
	'           Transaction object
	'           Filter criteria map.  The values in the map are turned into an AND list.
	'               Key / value pair must be passed for each SQL parameter in the list
	'               Ex: strColumnName1, objValue1
	'                   [strColumnName2, objValue2, ...]
	'           Any strings provided as parameterss will be compared using the SQL LIKE operator,
	'           allowing for wildcards.
	'
	' Returns: A typed dataset
	'
	' **************************************************************************************
	Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ParamArray ByVal aspParams() As SqlParameter) As clsDsGiftCardLog
		' Runs the same query as GetDataSetLike; only the error text differs.
		Dim strSelectStatement As String
		Dim aclsDsGiftCardLog As clsDsGiftCardLog

		Using clsTrace As New modPerformance.TraceObject
			Try
				Dim lstrProcessedFields As New List(Of String)

				strSelectStatement = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"

				'	Form WHERE clause
				For Each objParam As SqlParameter In aspParams
					If Not objParam.ParameterName.StartsWith("@") Then _
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					If TypeOf objParam.Value Is String Then
						lstrProcessedFields.Add("[" & objParam.ParameterName.Trim("@"c) & "] LIKE " & objParam.ParameterName)
					Else
						lstrProcessedFields.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
					End If
				Next

				If lstrProcessedFields.Count > 0 Then _
					strSelectStatement &= " WHERE " & Join(lstrProcessedFields.ToArray(), " AND ")

				Using cmdSelect As New SqlCommand(strSelectStatement, scConnection, stTransaction)
					cmdSelect.CommandTimeout = 60
					cmdSelect.Parameters.AddRange(aspParams)
					Using daAdapter As New SqlDataAdapter(cmdSelect)
						aclsDsGiftCardLog = New clsDsGiftCardLog
						daAdapter.Fill(aclsDsGiftCardLog, "GiftCardLog")
					End Using
				End Using
			Catch exThread As System.Threading.ThreadAbortException
				clsTrace.Exception(exThread)
				Throw
			Catch exAll As Exception
				clsTrace.Exception(exAll)
				Throw New ApplicationException("clsDbGiftCardLog.GetRecord: Error retrieving data from table ""GiftCardLog"": " & exAll.Message, exAll)
			End Try
			Return aclsDsGiftCardLog
		End Using
	End Function

	' **************************************************************************************
	'
	' Name: Fill()
	'
	' Description: This function gets all the rows in the table and returns the results
	'
	' Accepts:  Typed dataset to fill
	'
	' Returns: Nothing
	'
	' **************************************************************************************
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet)
		' Loads every row into the caller's dataset on a connection of its own, outside any
		' transaction the caller may hold.
		Dim strSelectStatement As String

		Using clsTrace As New modPerformance.TraceObject
			Try
				strSelectStatement = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"

				' A new connection is built from g_strConnectionString on each call. End Using
				' disposes it, which also closes it when the fill throws.
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using cmdSelect As New SqlCommand(strSelectStatement, scConnection)
						cmdSelect.CommandTimeout = 60
						Using daAdapter As New SqlDataAdapter(cmdSelect)
							' Rows are added to the existing "GiftCardLog" table of dsDataSet,
							' which is not cleared first. If that table has a primary key, rows
							' whose key is already present are refreshed rather than duplicated.
							' Rows no longer in the database stay in the table.
							daAdapter.Fill(dsDataSet, "GiftCardLog")
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				clsTrace.Exception(exThread)
				Throw
			Catch exAll As Exception
				clsTrace.Exception(exAll)
				Throw New ApplicationException("clsDbGiftCardLog.Fill: Error retrieving data from table ""GiftCardLog"": " & exAll.Message, exAll)
			End Try
		End Using
	End Sub

	' **************************************************************************************
	'
	' Name: FillSort()
	'
	' Description: This function gets all the rows in the table and returns the results
	'
	' Accepts:  Typed dataset to fill
	'			Order by string
	'
	' Returns: Nothing
	'
	' **************************************************************************************
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)
		' Loads every row in the order given by strOrderBy, on a connection of its own. strOrderBy
		' is appended verbatim and must be a valid ORDER BY list.
		Dim strSelectStatement As String

		Using clsTrace As New modPerformance.TraceObject
			Try
				strSelectStatement = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]" & _
				" ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using cmdSelect As New SqlCommand(strSelectStatement, scConnection)
						cmdSelect.CommandTimeout = 60
						Using daAdapter As New SqlDataAdapter(cmdSelect)
							daAdapter.Fill(dsDataSet, "GiftCardLog")
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				clsTrace.Exception(exThread)
				Throw
			Catch exAll As Exception
				clsTrace.Exception(exAll)
				Throw New ApplicationException("clsDbGiftCardLog.Fill: Error retrieving data from table ""GiftCardLog"": " & exAll.Message, exAll)
			End Try
		End Using
	End Sub

	' **************************************************************************************
	'
	' Name: Fill()
	'
	' Description: This function gets rows in the table and returns the results
	'
	' Accepts:  Typed dataset to fill
	'			Filter criteria map.  The values in the map are turned into an AND list.
	'               Key / value pair must be passed for each SQL parameter in the list
	'               Ex: strColumnName1, objValue1
	'                   [strColumnName2, objValue2, ...]
	'
	' Returns: Nothing
	'
	' **************************************************************************************
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ParamArray ByVal aspParams() As SqlParameter)
		' Uses the same WHERE rules as GetDataSet, but runs on a new connection with no
		' transaction and adds the rows to the caller's dataset.
		Dim strSelectStatement As String

		Using clsTrace As New modPerformance.TraceObject
			Try
				Dim lstrProcessedFields As New List(Of String)

				strSelectStatement = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"

				'	Form WHERE clause
				For Each objParam As SqlParameter In aspParams
					If Not objParam.ParameterName.StartsWith("@") Then _
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					lstrProcessedFields.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
				Next

				' The filter is checked and built before any connection opens, so a bad parameter
				' name fails without connecting.
				If lstrProcessedFields.Count > 0 Then _
					strSelectStatement &= " WHERE " & Join(lstrProcessedFields.ToArray(), " AND ")

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using cmdSelect As New SqlCommand(strSelectStatement, scConnection)
						cmdSelect.CommandTimeout = 60
						cmdSelect.Parameters.AddRange(aspParams)
						Using daAdapter As New SqlDataAdapter(cmdSelect)
							daAdapter.Fill(dsDataSet, "GiftCardLog")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch exThread As System.Threading.ThreadAbortException
				clsTrace.Exception(exThread)
				Throw
			Catch exAll As Exception
				clsTrace.Exception(exAll)
				Throw New ApplicationException("clsDbGiftCardLog.Fill: Error retrieving data from table ""GiftCardLog"": " & exAll.Message, exAll)
			End Try
		End Using
	End Sub

	' **************************************************************************************
	'
	' Name: FillSort()
	'
	' Description: This function gets rows in the table and returns the results
	'
	' Accepts:  Typed dataset to fill
	'			Order by string
	'			Filter criteria map.  The values in the map are turned into an AND list.
	'               Key / value pair must be passed for each SQL parameter in the list
	'               Ex: strColumnName1, objValue1
	'                   [strColumnName2, objValue2, ...]
	'
	' Returns: Nothing
	'
	' **************************************************************************************
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ParamArray ByVal aspParams() As SqlParameter)
		' Uses the same WHERE rules as Fill, followed by the ORDER BY from strOrderBy, appended
		' verbatim after the WHERE clause.
		Dim strSelectStatement As String

		Using clsTrace As New modPerformance.TraceObject
			Try
				Dim lstrProcessedFields As New List(Of String)

				strSelectStatement = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"

				'	Form WHERE clause
				For Each objParam As SqlParameter In aspParams
					If Not objParam.ParameterName.StartsWith("@") Then _
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					lstrProcessedFields.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
				Next

				If lstrProcessedFields.Count > 0 Then _
					strSelectStatement &= " WHERE " & Join(lstrProcessedFields.ToArray(), " AND ")

				strSelectStatement &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using cmdSelect As New SqlCommand(strSelectStatement, scConnection)
						cmdSelect.CommandTimeout = 60
						cmdSelect.Parameters.AddRange(aspParams)
						Using daAdapter As New SqlDataAdapter(cmdSelect)
							daAdapter.Fill(dsDataSet, "GiftCardLog")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch exThread As System.Threading.ThreadAbortException
				clsTrace.Exception(exThread)
				Throw
			Catch exAll As Exception
				clsTrace.Exception(exAll)
				Throw New ApplicationException("clsDbGiftCardLog.Fill: Error retrieving data from table ""GiftCardLog"": " & exAll.Message, exAll)
			End Try
		End Using
	End Sub

	' **************************************************************************************
	'
	' Name: FillLike()
	'
	' Description: This function gets rows in the table and returns the results
	'
	' Accepts:  Typed dataset to fill
	'			Filter criteria map.  The values in the map are turned into an AND list.
	'               Key / value pair must be passed for each SQL parameter in the list
	'               Ex: strColumnName1, objValue1
	'                   [strColumnName2, objValue2, ...]
	'           Any strings provided as parameterss will be compared using the SQL LIKE operator,
	'           allowing for wildcards.
	'
	' Returns: Nothing
	'
	' **************************************************************************************
	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ParamArray ByVal aspParams() As SqlParameter)
		' Uses the same LIKE rules as GetDataSetLike, but runs on a new connection with no
		' transaction and adds the rows to the caller's dataset.
		Dim strSelectStatement As String

		Using clsTrace As New modPerformance.TraceObject
			Try
				Dim lstrProcessedFields As New List(Of String)

				strSelectStatement = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"

				'	Form WHERE clause
				For Each objParam As SqlParameter In aspParams
					If Not objParam.ParameterName.StartsWith("@") Then _
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					' As in GetDataSetLike, only a String value at this moment gets LIKE. DBNull,
					' Nothing and every other type use "=".
					If TypeOf objParam.Value Is String Then
						lstrProcessedFields.Add("[" & objParam.ParameterName.Trim("@"c) & "] LIKE " & objParam.ParameterName)
					Else
						lstrProcessedFields.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
					End If
				Next

				If lstrProcessedFields.Count > 0 Then _
					strSelectStatement &= " WHERE " & Join(lstrProcessedFields.ToArray(), " AND ")

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using cmdSelect As New SqlCommand(strSelectStatement, scConnection)
						cmdSelect.CommandTimeout = 60
						cmdSelect.Parameters.AddRange(aspParams)
						Using daAdapter As New SqlDataAdapter(cmdSelect)
							daAdapter.Fill(dsDataSet, "GiftCardLog")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch exThread As System.Threading.ThreadAbortException
				clsTrace.Exception(exThread)
				Throw
			Catch exAll As Exception
				clsTrace.Exception(exAll)
				Throw New ApplicationException("clsDbGiftCardLog.Fill: Error retrieving data from table ""GiftCardLog"": " & exAll.Message, exAll)
			End Try
		End Using
	End Sub

End Class

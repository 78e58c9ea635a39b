Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSaleDemographic

	''' <summary>
	''' Fill a DataSet with all the rows from the SaleDemographic table.
	''' </summary>
	''' <param name="dsDataSet">DataSet to be populated with the SaleDemographic data</param>
	''' <param name="strOrderBy">Name of the columns to sort the data by 
	''' (e.g. "[ColumnName1], [ColumnName2]")</param>
	''' <param name="scConnection">SqlConnection to use when accessing the server</param>
	Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection)

		' The strOrderBy text goes into the SQL exactly as given, so it must be a valid column
		' list such as "[SaleID], [Age]".
		Using objTrace As New modPerformance.TraceObject

			Try
				Dim strSql As String
				strSql = "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic] " &
						 "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				' No transaction is attached here. If scConnection has a pending local
				' transaction, SqlClient refuses to run the command, so use the stTransaction
				' overloads in that case.
				Using cmCommand As New SqlCommand(strSql, scConnection)
					cmCommand.CommandTimeout = 60
					Using daAdaptor As New SqlDataAdapter(cmCommand)
						' SqlDataAdapter opens scConnection if it is closed and closes it again
						' afterwards, and it leaves an open connection open. Rows are appended to
						' the "SaleDemographic" table, or merged by primary key if the table
						' defines one. A second call on the same DataSet therefore keeps the
						' earlier rows unless the table was cleared.
						daAdaptor.Fill(dsDataSet, "SaleDemographic")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				' ThreadAbortException is rethrown with its own type rather than wrapped, so
				' handlers up the stack still see the abort.
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				' Every other failure reaches the caller as an ApplicationException, with the
				' original error kept as InnerException.
				Throw New ApplicationException("clsDbSaleDemographic.Fill: Error retrieving data from table ""SaleDemographic"": " & _
					   ex.Message, ex)
			End Try

		End Using
	End Sub

	''' <summary>
	''' Fill a DataSet with all the rows from the SaleDemographic table that match the provided criteria.
	''' </summary>
	''' <param name="dsDataSet">DataSet to be populated with the SaleDemographic data</param>
	''' <param name="scConnection">SqlConnection to use when accessing the server</param>
	Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, ParamArray aspParams As SqlParameter())

		' Each parameter name, minus its "@", is used as a column name, so names must match
		' SaleDemographic columns. Values travel as SQL parameters, never as SQL text.
		Using objTrace As New modPerformance.TraceObject

			Try
				Dim strSql As String
				Dim aValues As New List(Of String)
				Dim spParam As SqlParameter

				strSql = "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic]"

				For Each spParam In aspParams
					' Without the leading "@", a name such as "SaleID" would produce "[SaleID] =
					' SaleID". That compares the column with itself and matches every non-null
					' row, so such names are rejected.
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. " &
														"Parameter: " & spParam.ParameterName)
					End If
					' Trim strips "@" from both ends, so "@Age" becomes [Age]. For example,
					' @SaleID = 12 and @IsGroup = True give "WHERE [SaleID] = @SaleID AND
					' [IsGroup] = @IsGroup".
					aValues.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				' With no parameters no WHERE clause is added, and every row is returned.
				If aValues.Count > 0 Then
					strSql = strSql & " WHERE " & Join(aValues.ToArray(), " AND ")
				End If

				Using cmCommand As New SqlCommand(strSql, scConnection)
					cmCommand.CommandTimeout = 60
					' The same parameter objects named in the clauses are added here, so each
					' placeholder in the text has a matching value. A name passed twice produces
					' two clauses and two declarations of one variable, which the server rejects.
					cmCommand.Parameters.AddRange(aspParams)
					Using daAdaptor As New SqlDataAdapter(cmCommand)
						daAdaptor.Fill(dsDataSet, "SaleDemographic")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				' The missing-"@" check also throws inside this Try, so its message arrives
				' wrapped inside this ApplicationException.
				Throw New ApplicationException("clsDbSaleDemographic.Fill: Error retrieving data from table ""SaleDemographic"": " & _
					   ex.Message, ex)
			End Try

		End Using
	End Sub

	''' <summary>
	''' Fill a DataSet with all the rows from the SaleDemographic table that match the provided criteria.
	''' </summary>
	''' <param name="dsDataSet">DataSet to be populated with the SaleDemographic data</param>
	''' <param name="strOrderBy">Name of the columns to sort the data by 
	''' (e.g. "[ColumnName1], [ColumnName2]")</param>
	''' <param name="scConnection">SqlConnection to use when accessing the server</param>
	Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams As SqlParameter())

		' This overload combines the criteria rules of Fill with the verbatim strOrderBy rule of
		' FillSort.
		Using objTrace As New modPerformance.TraceObject

			Try
				Dim strSql As String
				Dim aValues As New List(Of String)
				Dim spParam As SqlParameter

				strSql = "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic]"

				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. " &
														"Parameter: " & spParam.ParameterName)
					End If
					aValues.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If aValues.Count > 0 Then
					strSql = strSql & " WHERE " & Join(aValues.ToArray(), " AND ")
				End If

				' ORDER BY must follow WHERE in SQL, so it is appended only after the criteria are
				' joined.
				strSql = strSql & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using cmCommand As New SqlCommand(strSql, scConnection)
					cmCommand.CommandTimeout = 60
					cmCommand.Parameters.AddRange(aspParams)
					Using daAdaptor As New SqlDataAdapter(cmCommand)
						daAdaptor.Fill(dsDataSet, "SaleDemographic")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbSaleDemographic.Fill: Error retrieving data from table ""SaleDemographic"": " & _
					   ex.Message, ex)
			End Try

		End Using
	End Sub

	''' <summary>
	''' Fill a DataSet with all the rows from the SaleDemographic table that match the provided 
	''' criteria. All string comparisons use the "Like" keyword.
	''' </summary>
	''' <param name="dsDataSet">DataSet to be populated with the SaleDemographic data</param>
	''' <param name="scConnection">SqlConnection to use when accessing the server</param>
	Friend Shared Sub FillLike(dsDataSet As DataSet, scConnection As SqlConnection, ParamArray aspParams As SqlParameter())

		Using objTrace As New modPerformance.TraceObject

			Try
				Dim strSql As String
				Dim aValues As New List(Of String)
				Dim spParam As SqlParameter

				strSql = "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic]"

				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. " &
														"Parameter: " & spParam.ParameterName)
					End If
					' LIKE is used only when the value is a String, and any wildcards must be in
					' the value itself. For example, @Gender = "F%" gives "[Gender] LIKE @Gender".
					' A string without wildcards behaves much like equality. Every other value,
					' including Nothing or DBNull, takes the "=" branch, and under the default
					' ANSI_NULLS setting "= NULL" matches no row.
					If TypeOf (spParam.Value) Is String Then
						aValues.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						aValues.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If aValues.Count > 0 Then
					strSql = strSql & " WHERE " & Join(aValues.ToArray(), " AND ")
				End If

				Using cmCommand As New SqlCommand(strSql, scConnection)
					cmCommand.CommandTimeout = 60
					cmCommand.Parameters.AddRange(aspParams)
					Using daAdaptor As New SqlDataAdapter(cmCommand)
						daAdaptor.Fill(dsDataSet, "SaleDemographic")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbSaleDemographic.Fill: Error retrieving data from table ""SaleDemographic"": " & _
					   ex.Message, ex)
			End Try

		End Using
	End Sub

	''' <summary>
	''' Fill a DataSet with all the rows from the SaleDemographic table that match the provided 
	''' criteria. All string comparisons use the "Like" keyword.
	''' </summary>
	''' <param name="dsDataSet">DataSet to be populated with the SaleDemographic data</param>
	''' <param name="strOrderBy">Name of the columns to sort the data by 
	''' (e.g. "[ColumnName1], [ColumnName2]")</param>
	''' <param name="scConnection">SqlConnection to use when accessing the server</param>
	Friend Shared Sub FillLikeSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams As SqlParameter())

		' This overload combines the LIKE criteria of FillLike with the verbatim strOrderBy of
		' FillSort. WHERE is built first and ORDER BY appended last.
		Using objTrace As New modPerformance.TraceObject

			Try
				Dim strSql As String
				Dim aValues As New List(Of String)
				Dim spParam As SqlParameter

				strSql = "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic]"

				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. " &
														"Parameter: " & spParam.ParameterName)
					End If
					If TypeOf (spParam.Value) Is String Then
						aValues.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						aValues.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If aValues.Count > 0 Then
					strSql = strSql & " WHERE " & Join(aValues.ToArray(), " AND ")
				End If

				strSql = strSql & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using cmCommand As New SqlCommand(strSql, scConnection)
					cmCommand.CommandTimeout = 60
					cmCommand.Parameters.AddRange(aspParams)
					Using daAdaptor As New SqlDataAdapter(cmCommand)
						daAdaptor.Fill(dsDataSet, "SaleDemographic")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbSaleDemographic.Fill: Error retrieving data from table ""SaleDemographic"": " & _
					   ex.Message, ex)
			End Try

		End Using
	End Sub

	''' <summary>
	''' Fill a DataSet with the specified row from the SaleDemographic table.
	''' </summary>
	''' <param name="dsDataSet">DataSet to be populated with the SaleDemographic data</param>
	''' <param name="scConnection">SqlConnection to use when accessing the server</param>
	Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, _
		intSaleDemographicID As Integer)

		' Loads only rows whose SaleDemographicID equals the argument. If none match, nothing is
		' added and no error is raised.
		Using objTrace As New modPerformance.TraceObject

			Try
				Dim strSql As String
				strSql = "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic] " & _
							 "WHERE [SaleDemographicID] = @SaleDemographicID"
				Using cmCommand As New SqlCommand(strSql, scConnection)
					cmCommand.CommandTimeout = 60
					' AddWithValue infers the SQL type from the Integer argument, so the parameter
					' is sent as int.
					cmCommand.Parameters.AddWithValue("@SaleDemographicID", intSaleDemographicID)
					Using daAdaptor As New SqlDataAdapter(cmCommand)
						daAdaptor.Fill(dsDataSet, "SaleDemographic")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbSaleDemographic.Fill: Error retrieving data from table ""SaleDemographic"": " & _
					   ex.Message, ex)
			End Try

		End Using
	End Sub

	''' <summary>
	''' Fill a DataSet with the specified row from the SaleDemographic table.
	''' </summary>
	''' <param name="dsDataSet">DataSet to be populated with the SaleDemographic data</param>
	''' <param name="strOrderBy">Name of the columns to sort the data by 
	''' (e.g. "[ColumnName1], [ColumnName2]")</param>
	''' <param name="scConnection">SqlConnection to use when accessing the server</param>
	Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, _
		intSaleDemographicID As Integer)

		' The ID filter is parameterized, but strOrderBy is still inserted into the text as-is.
		Using objTrace As New modPerformance.TraceObject

			Try
				Dim strSql As String
				strSql = "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic] " & _
							 "WHERE [SaleDemographicID] = @SaleDemographicID " & _
							 "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using cmCommand As New SqlCommand(strSql, scConnection)
					cmCommand.CommandTimeout = 60
					cmCommand.Parameters.AddWithValue("@SaleDemographicID", intSaleDemographicID)
					Using daAdaptor As New SqlDataAdapter(cmCommand)
						daAdaptor.Fill(dsDataSet, "SaleDemographic")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbSaleDemographic.Fill: Error retrieving data from table ""SaleDemographic"": " & _
					   ex.Message, ex)
			End Try

		End Using
	End Sub

	''' <summary>
	''' Fill a DataSet with all the rows from the SaleDemographic table.
	''' </summary>
	''' <param name="dsDataSet">DataSet to be populated with the SaleDemographic data</param>
	''' <param name="scConnection">SqlConnection to use when accessing the server</param>
	Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction)

		' Same query as the all-rows Fill, but the command carries stTransaction. A connection
		' with a pending local transaction requires this, and the read then sees that
		' transaction's uncommitted changes.
		Using objTrace As New modPerformance.TraceObject

			Try
				Dim strSql As String
				strSql = "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic]"
				' stTransaction must belong to scConnection. SqlClient rejects a command whose
				' transaction is from another connection.
				Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)
					cmCommand.CommandTimeout = 60
					Using daAdaptor As New SqlDataAdapter(cmCommand)
						daAdaptor.Fill(dsDataSet, "SaleDemographic")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbSaleDemographic.Fill: Error retrieving data from table ""SaleDemographic"": " & _
					   ex.Message, ex)
			End Try

		End Using
	End Sub

	''' <summary>
	''' Fill a DataSet with all the rows from the SaleDemographic table.
	''' </summary>
	''' <param name="dsDataSet">DataSet to be populated with the SaleDemographic data</param>
	''' <param name="strOrderBy">Name of the columns to sort the data by 
	''' (e.g. "[ColumnName1], [ColumnName2]")</param>
	''' <param name="scConnection">SqlConnection to use when accessing the server</param>
	Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction)

		Using objTrace As New modPerformance.TraceObject

			Try
				Dim strSql As String
				strSql = "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic] " & _
							 "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)
					cmCommand.CommandTimeout = 60
					Using daAdaptor As New SqlDataAdapter(cmCommand)
						daAdaptor.Fill(dsDataSet, "SaleDemographic")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbSaleDemographic.Fill: Error retrieving data from table ""SaleDemographic"": " & _
					   ex.Message, ex)
			End Try

		End Using
	End Sub

	''' <summary>
	''' Fill a DataSet with all the rows from the SaleDemographic table that match the provided criteria.
	''' </summary>
	''' <param name="dsDataSet">DataSet to be populated with the SaleDemographic data</param>
	''' <param name="scConnection">SqlConnection to use when accessing the server</param>
	Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter())

		' Transaction version of the criteria Fill. The name rules and the all-rows result on
		' empty criteria are the same.
		Using objTrace As New modPerformance.TraceObject

			Try
				Dim strSql As String
				Dim aValues As New List(Of String)
				Dim spParam As SqlParameter

				strSql = "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic]"

				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. " &
														"Parameter: " & spParam.ParameterName)
					End If
					aValues.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If aValues.Count > 0 Then
					strSql = strSql & " WHERE " & Join(aValues.ToArray(), " AND ")
				End If

				' The command carries stTransaction for the same reason as in the transaction
				' all-rows Fill.
				Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)
					cmCommand.CommandTimeout = 60
					cmCommand.Parameters.AddRange(aspParams)
					Using daAdaptor As New SqlDataAdapter(cmCommand)
						daAdaptor.Fill(dsDataSet, "SaleDemographic")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbSaleDemographic.Fill: Error retrieving data from table ""SaleDemographic"": " & _
					   ex.Message, ex)
			End Try

		End Using
	End Sub

	''' <summary>
	''' Fill a DataSet with all the rows from the SaleDemographic table that match the provided criteria.
	''' </summary>
	''' <param name="dsDataSet">DataSet to be populated with the SaleDemographic data</param>
	''' <param name="strOrderBy">Name of the columns to sort the data by 
	''' (e.g. "[ColumnName1], [ColumnName2]")</param>
	''' <param name="scConnection">SqlConnection to use when accessing the server</param>
	Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter())

		' Transaction version of the criteria FillSort. Criteria come first, then the verbatim
		' ORDER BY.
		Using objTrace As New modPerformance.TraceObject

			Try
				Dim strSql As String
				Dim aValues As New List(Of String)
				Dim spParam As SqlParameter

				strSql = "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic]"

				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. " &
														"Parameter: " & spParam.ParameterName)
					End If
					aValues.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If aValues.Count > 0 Then
					strSql = strSql & " WHERE " & Join(aValues.ToArray(), " AND ")
				End If

				strSql = strSql & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)
					cmCommand.CommandTimeout = 60
					cmCommand.Parameters.AddRange(aspParams)
					Using daAdaptor As New SqlDataAdapter(cmCommand)
						daAdaptor.Fill(dsDataSet, "SaleDemographic")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbSaleDemographic.Fill: Error retrieving data from table ""SaleDemographic"": " & _
					   ex.Message, ex)
			End Try

		End Using
	End Sub

	''' <summary>
	''' Fill a DataSet with all the rows from the SaleDemographic table that match the provided 
	''' criteria. All string comparisons use the "Like" keyword.
	''' </summary>
	''' <param name="dsDataSet">DataSet to be populated with the SaleDemographic data</param>
	''' <param name="scConnection">SqlConnection to use when accessing the server</param>
	Friend Shared Sub FillLike(dsDataSet As DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter())

		' Transaction version of FillLike. Only String values use LIKE; all other values use "=".
		Using objTrace As New modPerformance.TraceObject

			Try
				Dim strSql As String
				Dim aValues As New List(Of String)
				Dim spParam As SqlParameter

				strSql = "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic]"

				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. " &
														"Parameter: " & spParam.ParameterName)
					End If
					If TypeOf (spParam.Value) Is String Then
						aValues.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						aValues.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If aValues.Count > 0 Then
					strSql = strSql & " WHERE " & Join(aValues.ToArray(), " AND ")
				End If

				Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)
					cmCommand.CommandTimeout = 60
					cmCommand.Parameters.AddRange(aspParams)
					Using daAdaptor As New SqlDataAdapter(cmCommand)
						daAdaptor.Fill(dsDataSet, "SaleDemographic")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbSaleDemographic.Fill: Error retrieving data from table ""SaleDemographic"": " & _
					   ex.Message, ex)
			End Try

		End Using
	End Sub

	''' <summary>
	''' Fill a DataSet with all the rows from the SaleDemographic table that match the provided 
	''' criteria. All string comparisons use the "Like" keyword.
	''' </summary>
	''' <param name="dsDataSet">DataSet to be populated with the SaleDemographic data</param>
	''' <param name="strOrderBy">Name of the columns to sort the data by 
	''' (e.g. "[ColumnName1], [ColumnName2]")</param>
	''' <param name="scConnection">SqlConnection to use when accessing the server</param>
	Friend Shared Sub FillLikeSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter())

		' Transaction version of FillLikeSort, with the same LIKE and ORDER BY rules.
		Using objTrace As New modPerformance.TraceObject

			Try
				Dim strSql As String
				Dim aValues As New List(Of String)
				Dim spParam As SqlParameter

				strSql = "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic]"

				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. " &
														"Parameter: " & spParam.ParameterName)
					End If
					If TypeOf (spParam.Value) Is String Then
						aValues.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						aValues.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If aValues.Count > 0 Then
					strSql = strSql & " WHERE " & Join(aValues.ToArray(), " AND ")
				End If

				strSql = strSql & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)
					cmCommand.CommandTimeout = 60
					cmCommand.Parameters.AddRange(aspParams)
					Using daAdaptor As New SqlDataAdapter(cmCommand)
						daAdaptor.Fill(dsDataSet, "SaleDemographic")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbSaleDemographic.Fill: Error retrieving data from table ""SaleDemographic"": " & _
					   ex.Message, ex)
			End Try

		End Using
	End Sub

	''' <summary>
	''' Fill a DataSet with the specified row from the SaleDemographic table.
	''' </summary>
	''' <param name="dsDataSet">DataSet to be populated with the SaleDemographic data</param>
	''' <param name="scConnection">SqlConnection to use when accessing the server</param>
	Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction, _
		intSaleDemographicID As Integer)

		' Transaction version of the by-ID Fill. It returns at most the rows with that ID and
		' raises no error when there are none.
		Using objTrace As New modPerformance.TraceObject

			Try
				Dim strSql As String
				strSql = "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic] " & _
							 "WHERE [SaleDemographicID] = @SaleDemographicID"
				Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)
					cmCommand.CommandTimeout = 60
					cmCommand.Parameters.AddWithValue("@SaleDemographicID", intSaleDemographicID)
					Using daAdaptor As New SqlDataAdapter(cmCommand)
						daAdaptor.Fill(dsDataSet, "SaleDemographic")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbSaleDemographic.Fill: Error retrieving data from table ""SaleDemographic"": " & _
					   ex.Message, ex)
			End Try

		End Using
	End Sub

	''' <summary>
	''' Delete the specified row from the SaleDemographic table.
	''' </summary>
	''' <param name="intSaleDemographicID">Value of the SaleDemographicID identifying the row to delete</param>
	Friend Shared Sub Delete(intSaleDemographicID As Integer)

		' Delete opens its own connection from g_strConnectionString and takes no transaction. It
		' therefore runs outside any transaction a caller holds, and SQL Server commits it on its
		' own.
		Using objTrace As New modPerformance.TraceObject

			Try
				Dim strSql As String
				strSql = "DELETE FROM [SaleDemographic] " & _
							 "WHERE [SaleDemographicID] = @SaleDemographicID"
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using cmCommand As New SqlCommand(strSql, scConnection)
						cmCommand.CommandTimeout = 60
						cmCommand.Parameters.AddWithValue("@SaleDemographicID", intSaleDemographicID)
						' The affected-row count is ignored, so deleting an ID that does not exist
						' completes without error.
						cmCommand.ExecuteNonQuery()
					End Using
					scConnection.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbSaleDemographic.Delete: Error deleting data from table ""SaleDemographic"": " & _
					   ex.Message, ex)
			End Try

		End Using
	End Sub

	''' <summary>
	''' Delete the specified row from the SaleDemographic table.
	''' </summary>
	''' <param name="aspParams">Number of SqlParameters Names = Table column names. 
	''' Minimum one paramter must be passed. Values = Values to which column must match.</param>
	''' <remarks>If more than one value is provided, they are "AND"ed together.</remarks>
	Friend Shared Sub Delete(ParamArray aspParams As SqlParameter())

		' If aspParams is empty, no statement is run and an ApplicationException is raised, so no
		' row in SaleDemographic is removed.
		Using objTrace As New modPerformance.TraceObject

			Try
				Dim strSql As String
				Dim aValues As New List(Of String)
				Dim spParam As SqlParameter
				strSql = "DELETE FROM [SaleDemographic]"
				Using scConnection As New SqlConnection(g_strConnectionString)
					' The connection is opened before the names are checked. A rejected name
					' throws inside the Using block, which still disposes the connection.
					scConnection.Open()
					For Each spParam In aspParams
						If Not spParam.ParameterName.StartsWith("@") Then
							Throw New ApplicationException("Parameter name missing leading '@'. " & _
															"Parameter: " & spParam.ParameterName)
						End If
						' For example, @SaleID = 12 gives "DELETE FROM [SaleDemographic] WHERE
						' [SaleID] = @SaleID", which removes every demographic row for that sale.
						aValues.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					Next
					If aValues.Count > 0 Then
						strSql = strSql & " WHERE " & Join(aValues.ToArray(), " AND ")
					Else
						Throw New ApplicationException("Minimum one parameter must be passed.")
					End If

					Using cmCommand As New SqlCommand(strSql, scConnection)
						cmCommand.CommandTimeout = 60
						cmCommand.Parameters.AddRange(aspParams)
						' Values are bound as parameters, and several criteria are joined with
						' AND, so a row is removed only when all of them match.
						cmCommand.ExecuteNonQuery()
					End Using
					scConnection.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				' The missing-"@" error and any server error both reach the caller wrapped in this
				' ApplicationException, with the original kept as InnerException.
				Throw New ApplicationException("clsDbSaleDemographic.Delete: Error deleting data from table ""SaleDemographic"": " & _
					   ex.Message, ex)
			End Try

		End Using
	End Sub

End Class

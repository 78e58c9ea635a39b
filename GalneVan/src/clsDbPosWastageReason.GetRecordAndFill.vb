Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Valtatia
Imports Valtatia.Logging

Partial Public NotInheritable Class clsDbPosWastageReason


	''' <summary>
	''' Fills a DataSet with rows of data matching the supplied params
	''' </summary>
	Friend Shared Function GetRecord(ByVal scConnection As SqlConnection,
		ByVal stTransaction As SqlTransaction,
		ByVal ParamArray aspParams() As SqlParameter) As clsDsPosWastageReason
		' Runs on the caller's connection and transaction. stTransaction must be the transaction
		' open on scConnection, or Nothing when none is open, or SqlCommand refuses to execute.
		' The failure is then wrapped below.
		Using oTrace As New TraceObject

			Try
				' Create the DataSet
				Dim dsDataSet As New clsDsPosWastageReason

' Create the sql query
				Dim strSql As String = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason]"

				' Generate the "where" clause to the query string that is based on any supplied array of
				' SqlParameters
				Dim aWhere As New List(Of String)
				For Each oParam As SqlParameter In aspParams
					' This exception is raised inside the Try, so the caller receives it wrapped
					' again by the ApplicationException in the Catch below.
					If Not oParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
					End If
					' The column name is taken from the parameter name, so "@Text" becomes "[Text]
					' = @Text". Every parameter must therefore be named after a column of
					' PosWastageReason. Trim removes '@' from both ends of the name.
					aWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
				Next
				' With no parameters no WHERE clause is added and every row is returned. Several
				' parameters are joined with AND, so a row must match all of them.
				If aWhere.Count > 0 Then
					strSql &= " WHERE " & Join(aWhere.ToArray, " AND ")
				End If

				' Create the SqlCommand object
				Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
					' Sixty seconds, twice the SqlCommand default of thirty.
					scCommand.CommandTimeout = 60

					' A SqlParameter can belong to only one parameter collection, and it stays in
					' this command's collection. Passing the same parameter objects to a second
					' call throws an ArgumentException.
					scCommand.Parameters.AddRange(aspParams)

					' Execute the query to fill "PosWastageReason"
					Using oDataAdaptor As New SqlDataAdapter(scCommand)
						' The adapter opens the connection if it is closed and closes it again
						' afterwards; an already open connection is left open. Rows go into the
						' DataSet's "PosWastageReason" table, which is created if absent. A second
						' fill of the same DataSet appends rows, unless the table has a primary
						' key, in which case rows with a matching key are refreshed.
						Call oDataAdaptor.Fill(dsDataSet, "PosWastageReason")
					End Using

				End Using

				Return dsDataSet
			Catch EX As ThreadAbortException
				' ThreadAbortException is caught first so it is traced and rethrown unchanged,
				' never wrapped in an ApplicationException.
				oTrace.Exception(EX)
				Throw
			Catch EX As Exception
				oTrace.Exception(EX)
				' Any other failure is traced and rethrown as an ApplicationException carrying the
				' original as InnerException. This includes a bad parameter name, a SQL error or a
				' timeout.
				Throw New ApplicationException("clsDbPosWastageReason.GetRecord: Error retrieving data from table ""PosWastageReason"": " & EX.Message, EX)
			End Try
		End Using
	End Function

	''' <summary>
	''' Works like GetRecord, but string-valued parameters are compared with LIKE, so the caller
	''' supplies any '%' or '_' wildcards. A string without wildcards matches exactly, as with "=".
	''' </summary>
	Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection,
		ByVal stTransaction As SqlTransaction,
		ByVal ParamArray aspParams() As SqlParameter) As clsDsPosWastageReason
		Using oTrace As New TraceObject

			Try
				' Create the DataSet
				Dim dsDataSet As New clsDsPosWastageReason

' Create the sql query
				Dim strSql As String = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason]"

				' Generate the "where" clause to the query string that is based on any supplied array of
				' SqlParameters
				Dim aWhere As New List(Of String)
				For Each oParam As SqlParameter In aspParams
					If Not oParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
					End If
					' Only a value whose type is String uses LIKE. Nothing, DBNull and numeric or
					' boolean values fall back to "=".
					If TypeOf oParam.Value Is String Then
						aWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] LIKE " & oParam.ParameterName)
					Else
						aWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
					End If
				Next
				If aWhere.Count > 0 Then
					strSql &= " WHERE " & Join(aWhere.ToArray, " AND ")
				End If

				' Create the SqlCommand object
				Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
					scCommand.CommandTimeout = 60

					scCommand.Parameters.AddRange(aspParams)

					' Execute the query to fill "PosWastageReason"
					Using oDataAdaptor As New SqlDataAdapter(scCommand)
						Call oDataAdaptor.Fill(dsDataSet, "PosWastageReason")
					End Using

				End Using

				Return dsDataSet
			Catch EX As ThreadAbortException
				oTrace.Exception(EX)
				Throw
			Catch EX As Exception
				oTrace.Exception(EX)
				Throw New ApplicationException("clsDbPosWastageReason.GetRecord: Error retrieving data from table ""PosWastageReason"": " & EX.Message, EX)
			End Try
		End Using
	End Function


	''' <summary>
	''' Fills a DataSet with all records in the table
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet)
		' Opens its own connection from g_strConnectionString, so it cannot share an
		' SqlTransaction held by the caller.
		Using oTrace As New TraceObject

			Try
				' Create the sql query
				Dim strSql As String = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason]"

				' Create the sql connection
				Using scConnection = New SqlClient.SqlConnection(g_strConnectionString)
					' Open the database connection
					scConnection.Open()

					' Create the SqlCommand object
					Using scCommand As New SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 60

						' Execute the query to fill "PosWastageReason"
						Using oDataAdaptor As New SqlDataAdapter(scCommand)
							Call oDataAdaptor.Fill(dsDataSet, "PosWastageReason")
						End Using

					End Using

					' Close the database connection
					scConnection.Close()
				End Using
			Catch EX As ThreadAbortException
				oTrace.Exception(EX)
				Throw
			Catch EX As Exception
				oTrace.Exception(EX)
				Throw New ApplicationException("clsDbPosWastageReason.Fill: Error retrieving data from table ""PosWastageReason"": " & EX.Message, EX)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills all rows ordered by strOrderBy, which SafeOrderBy7 checks before it reaches the SQL.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)
		Using oTrace As New TraceObject

			Try
				' Create the sql query
				Dim strSql As String = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason] ORDER BY " & SafeOrderBy7(strOrderBy)

				' Create the sql connection
				Using scConnection = New SqlClient.SqlConnection(g_strConnectionString)
					' Open the database connection
					scConnection.Open()

					' Create the SqlCommand object
					Using scCommand As New SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 60

						' Execute the query to fill "PosWastageReason"
						Using oDataAdaptor As New SqlDataAdapter(scCommand)
							Call oDataAdaptor.Fill(dsDataSet, "PosWastageReason")
						End Using

					End Using

					' Close the database connection
					scConnection.Close()
				End Using
			Catch EX As ThreadAbortException
				oTrace.Exception(EX)
				Throw
			Catch EX As Exception
				oTrace.Exception(EX)
				Throw New ApplicationException("clsDbPosWastageReason.Fill: Error retrieving data from table ""PosWastageReason"": " & EX.Message, EX)
			End Try
		End Using
	End Sub


	''' <summary>
	''' Fills a DataSet with rows of data matching the supplied params
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
		Using oTrace As New TraceObject

			Try
				' Create the sql query
				Dim strSql As String = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason]"

				' Generate the "where" clause to the query string that is based on any supplied array of
				' SqlParameters
				Dim aWhere As New List(Of String)
				For Each oParam As SqlParameter In aspParams
					If Not oParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
					End If
					aWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
				Next
				If aWhere.Count > 0 Then
					strSql &= " WHERE " & Join(aWhere.ToArray, " AND ")
				End If

				' Create the sql connection
				Using scConnection = New SqlClient.SqlConnection(g_strConnectionString)
					' Open the database connection
					scConnection.Open()

					' Create the SqlCommand object
					Using scCommand As New SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 60

						scCommand.Parameters.AddRange(aspParams)

						' Execute the query to fill "PosWastageReason"
						Using oDataAdaptor As New SqlDataAdapter(scCommand)
							Call oDataAdaptor.Fill(dsDataSet, "PosWastageReason")
						End Using

					End Using

					' Close the database connection
					scConnection.Close()
				End Using
			Catch EX As ThreadAbortException
				oTrace.Exception(EX)
				Throw
			Catch EX As Exception
				oTrace.Exception(EX)
				Throw New ApplicationException("clsDbPosWastageReason.Fill: Error retrieving data from table ""PosWastageReason"": " & EX.Message, EX)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills a DataSet with rows of data matching the supplied params and is sorted
	''' by the order specified.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
		Using oTrace As New TraceObject

			Try
				' Create the sql query
				Dim strSql As String = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason]"

				' Generate the "where" clause to the query string that is based on any supplied array of
				' SqlParameters
				Dim aWhere As New List(Of String)
				For Each oParam As SqlParameter In aspParams
					If Not oParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
					End If
					aWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
				Next
				If aWhere.Count > 0 Then
					strSql &= " WHERE " & Join(aWhere.ToArray, " AND ")
				End If


				' ORDER BY has to follow the WHERE clause, so it is appended only after the loop
				' has finished.
				strSql &= " ORDER BY " & SafeOrderBy7(strOrderBy)
				' Create the sql connection
				Using scConnection = New SqlClient.SqlConnection(g_strConnectionString)
					' Open the database connection
					scConnection.Open()

					' Create the SqlCommand object
					Using scCommand As New SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 60

						scCommand.Parameters.AddRange(aspParams)

						' Execute the query to fill "PosWastageReason"
						Using oDataAdaptor As New SqlDataAdapter(scCommand)
							Call oDataAdaptor.Fill(dsDataSet, "PosWastageReason")
						End Using

					End Using

					' Close the database connection
					scConnection.Close()
				End Using
			Catch EX As ThreadAbortException
				oTrace.Exception(EX)
				Throw
			Catch EX As Exception
				oTrace.Exception(EX)
				Throw New ApplicationException("clsDbPosWastageReason.Fill: Error retrieving data from table ""PosWastageReason"": " & EX.Message, EX)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills a DataSet with rows of data matching the supplied params using the sql LIKE
	''' rather then =. Note: the method will revert to matching with an "=" for params which
	''' are not string fields.
	''' </summary>
	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
		Using oTrace As New TraceObject

			Try
				' Create the sql query
				Dim strSql As String = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason]"

				' Generate the "where" clause to the query string that is based on any supplied array of
				' SqlParameters
				Dim aWhere As New List(Of String)
				For Each oParam As SqlParameter In aspParams
					If Not oParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
					End If
					' Same rule as GetRecordLike: a String value uses LIKE and the caller supplies
					' the wildcards.
					If TypeOf oParam.Value Is String Then
						aWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] LIKE " & oParam.ParameterName)
					Else
						aWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
					End If
				Next
				If aWhere.Count > 0 Then
					strSql &= " WHERE " & Join(aWhere.ToArray, " AND ")
				End If

				' Create the sql connection
				Using scConnection = New SqlClient.SqlConnection(g_strConnectionString)
					' Open the database connection
					scConnection.Open()

					' Create the SqlCommand object
					Using scCommand As New SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 60

						scCommand.Parameters.AddRange(aspParams)

						' Execute the query to fill "PosWastageReason"
						Using oDataAdaptor As New SqlDataAdapter(scCommand)
							Call oDataAdaptor.Fill(dsDataSet, "PosWastageReason")
						End Using

					End Using

					' Close the database connection
					scConnection.Close()
				End Using
			Catch EX As ThreadAbortException
				oTrace.Exception(EX)
				Throw
			Catch EX As Exception
				oTrace.Exception(EX)
				Throw New ApplicationException("clsDbPosWastageReason.Fill: Error retrieving data from table ""PosWastageReason"": " & EX.Message, EX)
			End Try
		End Using
	End Sub


	''' <summary>
	''' Fills a DataSet with rows of data matching the supplied params using the sql LIKE
	''' rather then =. Note: the method will revert to matching with an "=" for params which
	''' are not string fields. Then sorts by the order specified.
	''' </summary>
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
		Using oTrace As New TraceObject

			Try
				' Create the sql query
				Dim strSql As String = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason]"

				' Generate the "where" clause to the query string that is based on any supplied array of
				' SqlParameters
				Dim aWhere As New List(Of String)
				For Each oParam As SqlParameter In aspParams
					If Not oParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
					End If
					' Same LIKE rule: only String values use LIKE, and the wildcards come from the
					' caller.
					If TypeOf oParam.Value Is String Then
						aWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] LIKE " & oParam.ParameterName)
					Else
						aWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
					End If
				Next
				If aWhere.Count > 0 Then
					strSql &= " WHERE " & Join(aWhere.ToArray, " AND ")
				End If

				' Appended after the WHERE clause for the same reason; the LIKE filter does not
				' affect the sort.
				strSql &= " ORDER BY " & SafeOrderBy7(strOrderBy)
				' Create the sql connection
				Using scConnection = New SqlClient.SqlConnection(g_strConnectionString)
					' Open the database connection
					scConnection.Open()

					' Create the SqlCommand object
					Using scCommand As New SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 60

						scCommand.Parameters.AddRange(aspParams)

						' Execute the query to fill "PosWastageReason"
						Using oDataAdaptor As New SqlDataAdapter(scCommand)
							Call oDataAdaptor.Fill(dsDataSet, "PosWastageReason")
						End Using

					End Using

					' Close the database connection
					scConnection.Close()
				End Using
			Catch EX As ThreadAbortException
				oTrace.Exception(EX)
				Throw
			Catch EX As Exception
				oTrace.Exception(EX)
				Throw New ApplicationException("clsDbPosWastageReason.Fill: Error retrieving data from table ""PosWastageReason"": " & EX.Message, EX)
			End Try
		End Using
	End Sub


	''' <summary>
	''' Fills a DataSet with rows of data matching the table's primary key
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal intWastageReasonID As Integer)
		' The filter is fixed to the id, so no column name comes from the caller here. An unknown
		' id adds no rows.
		Using oTrace As New TraceObject

			Try
				' Create the sql query
				Dim strSql As String = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason] WHERE [WastageReasonID] = @WastageReasonID"

				' Create the sql connection
				Using scConnection = New SqlClient.SqlConnection(g_strConnectionString)
					' Open the database connection
					scConnection.Open()

					' Create the SqlCommand object
					Using scCommand As New SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 60

						' AddWithValue infers SqlDbType.Int from the Integer argument.
						scCommand.Parameters.AddWithValue("@WastageReasonID", intWastageReasonID)

						' Execute the query to fill "PosWastageReason"
						Using oDataAdaptor As New SqlDataAdapter(scCommand)
							Call oDataAdaptor.Fill(dsDataSet, "PosWastageReason")
						End Using

					End Using

					' Close the database connection
					scConnection.Close()
				End Using
			Catch EX As ThreadAbortException
				oTrace.Exception(EX)
				Throw
			Catch EX As Exception
				oTrace.Exception(EX)
				Throw New ApplicationException("clsDbPosWastageReason.Fill: Error retrieving data from table ""PosWastageReason"": " & EX.Message, EX)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Same id lookup as Fill, with the checked sort order appended after the WHERE clause.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal intWastageReasonID As Integer)
		Using oTrace As New TraceObject

			Try
				' Create the sql query
				Dim strSql As String = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason] WHERE [WastageReasonID] = @WastageReasonID" & " ORDER BY " & SafeOrderBy7(strOrderBy)

				' Create the sql connection
				Using scConnection = New SqlClient.SqlConnection(g_strConnectionString)
					' Open the database connection
					scConnection.Open()

					' Create the SqlCommand object
					Using scCommand As New SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 60

						scCommand.Parameters.AddWithValue("@WastageReasonID", intWastageReasonID)

						' Execute the query to fill "PosWastageReason"
						Using oDataAdaptor As New SqlDataAdapter(scCommand)
							Call oDataAdaptor.Fill(dsDataSet, "PosWastageReason")
						End Using

					End Using

					' Close the database connection
					scConnection.Close()
				End Using
			Catch EX As ThreadAbortException
				oTrace.Exception(EX)
				Throw
			Catch EX As Exception
				oTrace.Exception(EX)
				Throw New ApplicationException("clsDbPosWastageReason.Fill: Error retrieving data from table ""PosWastageReason"": " & EX.Message, EX)
			End Try
		End Using
	End Sub


	''' <summary>
	''' Runs on the caller's connection without a transaction. If that connection has a transaction
	''' pending, SqlCommand throws and the error is wrapped below.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)
		Using oTrace As New TraceObject

			Try
				' Create the sql query
				Dim strSql As String = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason]"


				' Create the SqlCommand object
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60

					' Execute the query to fill "PosWastageReason"
					Using oDataAdaptor As New SqlDataAdapter(scCommand)
						Call oDataAdaptor.Fill(dsDataSet, "PosWastageReason")
					End Using

				End Using

			Catch EX As ThreadAbortException
				oTrace.Exception(EX)
				Throw
			Catch EX As Exception
				oTrace.Exception(EX)
				Throw New ApplicationException("clsDbPosWastageReason.Fill: Error retrieving data from table ""PosWastageReason"": " & EX.Message, EX)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills a DataSet with all records in the table and sorts returned data
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)
		Using oTrace As New TraceObject

			Try
				' Create the sql query
				Dim strSql As String = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason] ORDER BY " & SafeOrderBy7(strOrderBy)


				' Create the SqlCommand object
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60

					' Execute the query to fill "PosWastageReason"
					Using oDataAdaptor As New SqlDataAdapter(scCommand)
						Call oDataAdaptor.Fill(dsDataSet, "PosWastageReason")
					End Using

				End Using

			Catch EX As ThreadAbortException
				oTrace.Exception(EX)
				Throw
			Catch EX As Exception
				oTrace.Exception(EX)
				Throw New ApplicationException("clsDbPosWastageReason.Fill: Error retrieving data from table ""PosWastageReason"": " & EX.Message, EX)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills a DataSet with rows of data matching the supplied params
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
		' Uses the caller's connection without a transaction, so the same pending-transaction rule
		' as the Fill above applies.
		Using oTrace As New TraceObject

			Try
				' Create the sql query
				Dim strSql As String = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason]"

				' Generate the "where" clause to the query string that is based on any supplied array of
				' SqlParameters
				Dim aWhere As New List(Of String)
				For Each oParam As SqlParameter In aspParams
					If Not oParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
					End If
					aWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
				Next
				If aWhere.Count > 0 Then
					strSql &= " WHERE " & Join(aWhere.ToArray, " AND ")
				End If


				' Create the SqlCommand object
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60

					scCommand.Parameters.AddRange(aspParams)

					' Execute the query to fill "PosWastageReason"
					Using oDataAdaptor As New SqlDataAdapter(scCommand)
						Call oDataAdaptor.Fill(dsDataSet, "PosWastageReason")
					End Using

				End Using

			Catch EX As ThreadAbortException
				oTrace.Exception(EX)
				Throw
			Catch EX As Exception
				oTrace.Exception(EX)
				Throw New ApplicationException("clsDbPosWastageReason.Fill: Error retrieving data from table ""PosWastageReason"": " & EX.Message, EX)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills a DataSet with rows of data matching the supplied params
	''' And sorts by supplied sort order
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
		Using oTrace As New TraceObject

			Try
				' Create the sql query
				Dim strSql As String = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason]"

				' Generate the "where" clause to the query string that is based on any supplied array of
				' SqlParameters
				Dim aWhere As New List(Of String)
				For Each oParam As SqlParameter In aspParams
					If Not oParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
					End If
					aWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
				Next
				If aWhere.Count > 0 Then
					strSql &= " WHERE " & Join(aWhere.ToArray, " AND ")
				End If

				' Appended after the WHERE clause, as SQL requires.
				strSql &= " ORDER BY " & SafeOrderBy7(strOrderBy)
				' Create the SqlCommand object
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60

					scCommand.Parameters.AddRange(aspParams)

					' Execute the query to fill "PosWastageReason"
					Using oDataAdaptor As New SqlDataAdapter(scCommand)
						Call oDataAdaptor.Fill(dsDataSet, "PosWastageReason")
					End Using

				End Using

			Catch EX As ThreadAbortException
				oTrace.Exception(EX)
				Throw
			Catch EX As Exception
				oTrace.Exception(EX)
				Throw New ApplicationException("clsDbPosWastageReason.Fill: Error retrieving data from table ""PosWastageReason"": " & EX.Message, EX)
			End Try
		End Using
	End Sub


	''' <summary>
	''' Like FillLike, but on the caller's connection and without a transaction. String values use
	''' LIKE and all others use "=".
	''' </summary>
	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
		Using oTrace As New TraceObject

			Try
				' Create the sql query
				Dim strSql As String = "SELECT [WastageReasonID], [Text], [Enabled] FROM [PosWastageReason]"

				' Generate the "where" clause to the query string that is based on any supplied array of
				' SqlParameters
				Dim aWhere As New List(Of String)
				For Each oParam As SqlParameter In aspParams
					If Not oParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
					End If
					If TypeOf oParam.Value Is String Then
						aWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] LIKE " & oParam.ParameterName)
					Else
						aWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
					End If
				Next
				If aWhere.Count > 0 Then
					strSql &= " WHERE " & Join(aWhere.ToArray, " AND ")
				End If


				' Create the SqlCommand object
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60

					scCommand.Parameters.AddRange(aspParams)

					' Execute the query to fill "PosWastageReason"
					Using oDataAdaptor As New SqlDataAdapter(scCommand)
						Call oDataAdaptor.Fill(dsDataSet, "PosWastageReason")
					End Using

				End Using

			Catch EX As ThreadAbortException
				oTrace.Exception(EX)
				Throw
			Catch EX As Exception
				oTrace.Exception(EX)
				Throw New ApplicationException("clsDbPosWastageReason.Fill: Error retrieving data from table ""PosWastageReason"": " & EX.Message, EX)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Rejects a sort order that holds anything but column names, brackets, commas and spaces
	''' </summary>
	Private Shared Function SafeOrderBy7(ByVal strOrderBy As String) As String
		' Only letters, digits, underscores, whitespace, square brackets, commas and dots pass. So
		' "[Text] DESC, WastageReasonID" is accepted, while text holding a quote, semicolon, dash
		' or parenthesis is rejected. A sort order cannot be passed as a SqlParameter, which is
		' why the text is checked and then joined into the SQL as is. A null or empty sort order
		' gives (SELECT NULL), a sort in no set order.
		If String.IsNullOrEmpty(strOrderBy) Then Return "(SELECT NULL)"
		If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
			Throw New ApplicationException("Invalid sort order: " & strOrderBy)
		End If
		' Returns the input unchanged. The check can only throw; it never trims or quotes the
		' text.
		Return strOrderBy
	End Function

End Class

' Reads rows of the CUSTOMER table into DataSets. Each query selects the same sixteen columns, and
' its filter is one of three kinds: a fixed match on fldCustomerID, no filter at all, or a WHERE
' clause built from the names of the SqlParameter objects the caller passes in, joined with AND.
' Sort variants add an ORDER BY text that CheckedOrderBy must accept while the SQL is still being
' built. Methods that take a connection or transaction run on it; the others open their own
' connection from g_strConnectionString for one query. A ThreadAbortException is logged and
' rethrown as is; any other failure is logged and rethrown as an ApplicationException that wraps
' the original.
#Region "Imports"

Imports System.Data.SqlClient

#End Region

Partial Public NotInheritable Class clsDbCUSTOMER

#Region "Get Record"

	''' <summary>
	''' Returns a new clsDsCUSTOMER holding the row with the given fldCustomerID, read over the
	''' caller's connection and transaction so it sees that transaction's own uncommitted changes.
	''' An ID with no row gives a data set with no customer rows, not an error. stTransaction may be
	''' Nothing when the connection has no pending transaction.
	''' </summary>
	Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldCustomerID As Long) As clsDsCUSTOMER

		' The trace object lives for the whole call; both catch blocks report to it before End
		' Using disposes it.
		Using objTrace As New TraceObject

			Try
				Dim strSQL As String
				' The same sixteen columns are listed in every query of this file, so a change to
				' the selected columns has to be made in each copy to keep all methods returning
				' the same shape.
				strSQL = "SELECT [fldCustomerID], " _
				 & "[fldCustomerCode], " _
				 & "[fldCustomerName], " _
				 & "[fldCustomerAddress], " _
				 & "[fldCustomerCity], " _
				 & "[fldCustomerState], " _
				 & "[fldCustomerPostcode], " _
				 & "[fldCustomerTel], " _
				 & "[fldCustomerFax], " _
				 & "[fldCustomerEmail], " _
				 & "[fldCustomerWeb], " _
				 & "[fldCustomerABN], " _
				 & "[fldCustomerContact1], " _
				 & "[fldCustomerContact2], " _
				 & "[fldCustomerActive], " _
				 & "[fldCustomerPoints] " _
				 & "FROM [CUSTOMER] " _
				 & "WHERE [fldCustomerID] = @fldCustomerID"

				' Passing the transaction binds the command to it; SqlClient refuses to run a
				' command without it while the connection has a pending local transaction.
				Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					' CommandTimeout is in seconds; a query still running after 5 seconds raises a
					' SqlException, which the general catch wraps.
					cmdSelect.CommandTimeout = 5
					' AddWithValue infers the type from the Long, so the ID is sent as a bigint
					' parameter and is never spliced into the SQL text.
					cmdSelect.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)

					Using dasDataAdaptor As New SqlDataAdapter(cmdSelect)
						Dim dsDataSet As New clsDsCUSTOMER
						' Fill opens a closed connection itself and closes it again afterwards,
						' but leaves an open one open. Rows go into the table named CUSTOMER; if
						' the data set has no table of that name, the adapter creates one.
						dasDataAdaptor.Fill(dsDataSet, "CUSTOMER")
						' Returning from inside the Using blocks still disposes the adapter and
						' the command; the returned data set is not disposed here and belongs to
						' the caller.
						Return dsDataSet
					End Using
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException

				' This catch must stay ahead of the general one: it logs the abort and rethrows it
				' unchanged, so it is never wrapped as an ApplicationException.
				objTrace.Exception(exThreadAbort)
				Throw

			Catch ex As Exception

				objTrace.Exception(ex)
				' The original exception becomes the InnerException and its message is appended,
				' so callers can still reach a SqlException number or a timeout.
				Throw New ApplicationException("clsDbCUSTOMER.GetRecord: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)

			End Try

		End Using

	End Function

	''' <summary>
	''' Filters by equality on each column named by a parameter, with all conditions joined by AND;
	''' with no parameters it returns every row of CUSTOMER. Each parameter name without its @ must
	''' be a CUSTOMER column, or the server rejects the query and the error arrives wrapped.
	''' </summary>
	Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsCUSTOMER

		Using objTrace As New TraceObject

			Try
				Dim strSQL As String
				Dim spParam As SqlParameter
				Dim listFields As New List(Of String)

				strSQL = "SELECT [fldCustomerID], " _
				 & "[fldCustomerCode], " _
				 & "[fldCustomerName], " _
				 & "[fldCustomerAddress], " _
				 & "[fldCustomerCity], " _
				 & "[fldCustomerState], " _
				 & "[fldCustomerPostcode], " _
				 & "[fldCustomerTel], " _
				 & "[fldCustomerFax], " _
				 & "[fldCustomerEmail], " _
				 & "[fldCustomerWeb], " _
				 & "[fldCustomerABN], " _
				 & "[fldCustomerContact1], " _
				 & "[fldCustomerContact2], " _
				 & "[fldCustomerActive], " _
				 & "[fldCustomerPoints] " _
				 & "FROM [CUSTOMER]"

				For Each spParam In aspParams
					' The name check runs before any SQL is built. Because it sits inside Try, a
					' name such as fldCustomerCode without the @ reaches the caller as a wrapped
					' ApplicationException, with this text after the standard prefix.
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' Trim("@"c) strips @ from both ends of the name to get the column. Example:
					' parameters @fldCustomerState and @fldCustomerActive give [fldCustomerState]
					' = @fldCustomerState and [fldCustomerActive] = @fldCustomerActive.
					listFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next

				' WHERE is added only when at least one parameter was passed, so an empty
				' ParamArray returns the whole table.
				If listFields.Count > 0 Then
					' Joining with AND allows only conjunctions, one condition per parameter; OR
					' conditions and ranges cannot be expressed through this method.
					strSQL &= " WHERE " & Join(listFields.ToArray, " AND ")
				End If

				Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					cmdSelect.CommandTimeout = 5
					' The caller's SqlParameter objects are attached to this command. A parameter
					' that already belongs to another command's collection is rejected, so callers
					' must pass new parameter objects on each call.
					cmdSelect.Parameters.AddRange(aspParams)

					Using dasDataAdaptor As New SqlDataAdapter(cmdSelect)
						Dim dsDataSet As New clsDsCUSTOMER
						dasDataAdaptor.Fill(dsDataSet, "CUSTOMER")
						Return dsDataSet
					End Using
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException

				objTrace.Exception(exThreadAbort)
				Throw

			Catch ex As Exception

				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbCUSTOMER.GetRecord: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)

			End Try

		End Using

	End Function

	''' <summary>
	''' Works like the parameter overload of GetRecord, except that String values are compared with
	''' LIKE; the caller puts any % or _ wildcards inside the value. Non-string values, including
	''' DBNull and Nothing, still use =.
	''' </summary>
	Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsCUSTOMER

		Using objTrace As New TraceObject

			Try
				Dim strSQL As String
				Dim spParam As SqlParameter
				Dim listFields As New List(Of String)

				strSQL = "SELECT [fldCustomerID], " _
				 & "[fldCustomerCode], " _
				 & "[fldCustomerName], " _
				 & "[fldCustomerAddress], " _
				 & "[fldCustomerCity], " _
				 & "[fldCustomerState], " _
				 & "[fldCustomerPostcode], " _
				 & "[fldCustomerTel], " _
				 & "[fldCustomerFax], " _
				 & "[fldCustomerEmail], " _
				 & "[fldCustomerWeb], " _
				 & "[fldCustomerABN], " _
				 & "[fldCustomerContact1], " _
				 & "[fldCustomerContact2], " _
				 & "[fldCustomerActive], " _
				 & "[fldCustomerPoints] " _
				 & "FROM [CUSTOMER]"

				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' The operator is chosen from the runtime type of Value, not from DbType.
					' Example: @fldCustomerName set to Sm% gives [fldCustomerName] LIKE
					' @fldCustomerName and matches names starting with Sm, while Sm with no
					' wildcard behaves like an equality test.
					If TypeOf spParam.Value Is String Then
						listFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						listFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If

				Next

				' LIKE and = conditions mix freely under one AND, and an empty parameter list
				' leaves the query unfiltered.
				If listFields.Count > 0 Then
					strSQL &= " WHERE " & Join(listFields.ToArray, " AND ")
				End If

				Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					cmdSelect.CommandTimeout = 5
					cmdSelect.Parameters.AddRange(aspParams)

					Using dasDataAdaptor As New SqlDataAdapter(cmdSelect)
						Dim dsDataSet As New clsDsCUSTOMER
						dasDataAdaptor.Fill(dsDataSet, "CUSTOMER")
						Return dsDataSet
					End Using
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException

				objTrace.Exception(exThreadAbort)
				Throw

			Catch ex As Exception

				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbCUSTOMER.GetRecord: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)

			End Try

		End Using

	End Function

#End Region

#Region "Fill"

#Region "Fill"

	''' <summary>
	''' Appends every CUSTOMER row to the caller's DataSet over a connection opened only for this
	''' call, so the read takes no part in any transaction the caller holds. Rows already in the
	''' DataSet's CUSTOMER table are kept; whether incoming rows replace them depends on that table
	''' having a primary key.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet)

		Using objTrace As New TraceObject

			Try
				Dim strSQL As String
				strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], " _
				 & "[fldCustomerAddress], [fldCustomerCity], [fldCustomerState], " _
				 & "[fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], " _
				 & "[fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], " _
				 & "[fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], " _
				 & "[fldCustomerPoints] FROM [CUSTOMER]"

				' A new connection is made per call; unless the connection string turns pooling
				' off, Open normally reuses a pooled physical connection.
				Using csSqlConnection As New SqlConnection(g_strConnectionString)
					csSqlConnection.Open()

					Using cmdSelect As New SqlClient.SqlCommand(strSQL, csSqlConnection)
						cmdSelect.CommandTimeout = 5

						Using dasDataAdapter = New SqlDataAdapter(cmdSelect)
							dasDataAdapter.Fill(dsDataSet, "CUSTOMER")
						End Using
					End Using

					' If anything above throws, this line is skipped and End Using closes the
					' connection instead.
					csSqlConnection.Close()

				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				objTrace.Exception(exThreadAbort)
				Throw

			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbCUSTOMER.Fill: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
			End Try

		End Using

	End Sub

#End Region

#Region "FillSort"

	''' <summary>
	''' Like the unfiltered Fill, but ordered. The sort text goes through CheckedOrderBy while the
	''' SQL string is built, so an invalid sort throws before any connection is opened.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)

		Using objTrace As New TraceObject

			Try
				Dim strSQL As String
				' CheckedOrderBy either returns the text unchanged or throws. Its result is the
				' only caller-supplied text placed directly into this SQL, since ORDER BY cannot
				' take a parameter.
				strSQL = "SELECT [fldCustomerID], " _
				 & "[fldCustomerCode], " _
				 & "[fldCustomerName], " _
				 & "[fldCustomerAddress], " _
				 & "[fldCustomerCity], " _
				 & "[fldCustomerState], " _
				 & "[fldCustomerPostcode], " _
				 & "[fldCustomerTel], " _
				 & "[fldCustomerFax], " _
				 & "[fldCustomerEmail], " _
				 & "[fldCustomerWeb], " _
				 & "[fldCustomerABN], " _
				 & "[fldCustomerContact1], " _
				 & "[fldCustomerContact2], " _
				 & "[fldCustomerActive], " _
				 & "[fldCustomerPoints] " _
				 & "FROM [CUSTOMER] " _
				 & "ORDER BY " & CheckedOrderBy(strOrderBy)

				Using csSqlConnection As New SqlConnection(g_strConnectionString)
					csSqlConnection.Open()

					Using cmdSelect As New SqlClient.SqlCommand(strSQL, csSqlConnection)
						cmdSelect.CommandTimeout = 5

						Using dasDataAdapter = New SqlDataAdapter(cmdSelect)
							dasDataAdapter.Fill(dsDataSet, "CUSTOMER")
						End Using
					End Using

					csSqlConnection.Close()

				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				objTrace.Exception(exThreadAbort)
				Throw

			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbCUSTOMER.Fill: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
			End Try

		End Using

	End Sub

#End Region

#Region "Fill with multiple parameters"

	''' <summary>
	''' Uses the same equality filter as the parameter overload of GetRecord, but appends the rows
	''' to the caller's DataSet over its own connection instead of returning a new data set.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)

		Using objTrace As New TraceObject

			Try
				Dim strSQL As String
				Dim spParam As SqlParameter
				Dim listFields As New List(Of String)

				strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], " _
				  & "[fldCustomerAddress], [fldCustomerCity], [fldCustomerState], " _
				  & "[fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], " _
				  & "[fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], " _
				  & "[fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], " _
				  & "[fldCustomerPoints] FROM [CUSTOMER]"

				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					listFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next

				If listFields.Count > 0 Then
					strSQL &= " WHERE " & Join(listFields.ToArray, " AND ")
				End If

				Using csSqlConnection As New SqlConnection(g_strConnectionString)
					csSqlConnection.Open()

					Using cmdSelect As New SqlClient.SqlCommand(strSQL, csSqlConnection)
						cmdSelect.CommandTimeout = 5
						' The names in the SQL text and in the parameter collection match because
						' both come from the same ParameterName values.
						cmdSelect.Parameters.AddRange(aspParams)

						Using dasDataAdapter = New SqlDataAdapter(cmdSelect)
							dasDataAdapter.Fill(dsDataSet, "CUSTOMER")
						End Using
					End Using

					csSqlConnection.Close()

				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				objTrace.Exception(exThreadAbort)
				Throw

			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbCUSTOMER.Fill: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)

			End Try

		End Using

	End Sub

#End Region

#Region "FillSort with multiple parameters"

	''' <summary>
	''' Combines the equality filter with a checked sort over a connection opened for this call.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)

		Using objTrace As New TraceObject

			Try
				Dim strSQL As String
				Dim spParam As SqlParameter
				Dim listFields As New List(Of String)

				strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], " _
				  & "[fldCustomerAddress], [fldCustomerCity], [fldCustomerState], " _
				  & "[fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], " _
				  & "[fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], " _
				  & "[fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], " _
				  & "[fldCustomerPoints] FROM [CUSTOMER]"

				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					listFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next

				If listFields.Count > 0 Then
					strSQL &= " WHERE " & Join(listFields.ToArray, " AND ")
				End If

				' ORDER BY is appended last because it must follow WHERE. Example: one parameter
				' @fldCustomerActive and the sort fldCustomerName DESC end the query with WHERE
				' [fldCustomerActive] = @fldCustomerActive ORDER BY fldCustomerName DESC.
				strSQL &= " ORDER BY " & CheckedOrderBy(strOrderBy)

				Using csSqlConnection As New SqlConnection(g_strConnectionString)
					csSqlConnection.Open()

					Using cmdSelect As New SqlClient.SqlCommand(strSQL, csSqlConnection)
						cmdSelect.CommandTimeout = 5
						cmdSelect.Parameters.AddRange(aspParams)

						Using dasDataAdapter = New SqlDataAdapter(cmdSelect)
							dasDataAdapter.Fill(dsDataSet, "CUSTOMER")
						End Using
					End Using

					csSqlConnection.Close()

				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				objTrace.Exception(exThreadAbort)
				Throw

			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbCUSTOMER.Fill: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)

			End Try

		End Using

	End Sub

#End Region

#Region "FillLike with multiple parameters"

	''' <summary>
	''' The LIKE form of the filtered Fill: String-valued parameters use LIKE and all others use =,
	''' and the rows are appended to the caller's DataSet over a connection opened for this call.
	''' </summary>
	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)

		Using objTrace As New TraceObject

			Try
				Dim strSQL As String
				Dim spParam As SqlParameter
				Dim listFields As New List(Of String)

				strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], " _
				  & "[fldCustomerAddress], [fldCustomerCity], [fldCustomerState], " _
				  & "[fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], " _
				  & "[fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], " _
				  & "[fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], " _
				  & "[fldCustomerPoints] FROM [CUSTOMER]"

				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' Value is inspected before the command runs, so a parameter meant for LIKE
					' must already hold a String when it is passed in.
					If TypeOf spParam.Value Is String Then
						listFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						listFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next

				If listFields.Count > 0 Then
					strSQL &= " WHERE " & Join(listFields.ToArray, " AND ")
				End If

				Using csSqlConnection As New SqlConnection(g_strConnectionString)
					csSqlConnection.Open()

					Using cmdSelect As New SqlClient.SqlCommand(strSQL, csSqlConnection)
						cmdSelect.CommandTimeout = 5
						cmdSelect.Parameters.AddRange(aspParams)

						Using dasDataAdapter = New SqlDataAdapter(cmdSelect)
							dasDataAdapter.Fill(dsDataSet, "CUSTOMER")
						End Using
					End Using

					csSqlConnection.Close()

				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				objTrace.Exception(exThreadAbort)
				Throw

			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbCUSTOMER.Fill: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)

			End Try

		End Using

	End Sub

#End Region

#Region "FillLikeSort with multiple parameters"

	''' <summary>
	''' LIKE filter plus checked sort. The sort is checked after the parameter loop, so a bad
	''' parameter name is reported before a bad sort text.
	''' </summary>
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)

		Using objTrace As New TraceObject

			Try
				Dim strSQL As String
				Dim spParam As SqlParameter
				Dim listFields As New List(Of String)

				strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], " _
				  & "[fldCustomerAddress], [fldCustomerCity], [fldCustomerState], " _
				  & "[fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], " _
				  & "[fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], " _
				  & "[fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], " _
				  & "[fldCustomerPoints] FROM [CUSTOMER]"

				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					If TypeOf spParam.Value Is String Then
						listFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						listFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next

				If listFields.Count > 0 Then
					strSQL &= " WHERE " & Join(listFields.ToArray, " AND ")
				End If

				' Example: @fldCustomerCode set to A% with the sort [fldCustomerCode] ASC gives
				' WHERE [fldCustomerCode] LIKE @fldCustomerCode ORDER BY [fldCustomerCode] ASC.
				strSQL &= " ORDER BY " & CheckedOrderBy(strOrderBy)

				Using csSqlConnection As New SqlConnection(g_strConnectionString)
					csSqlConnection.Open()

					Using cmdSelect As New SqlClient.SqlCommand(strSQL, csSqlConnection)
						cmdSelect.CommandTimeout = 5
						cmdSelect.Parameters.AddRange(aspParams)

						Using dasDataAdapter = New SqlDataAdapter(cmdSelect)
							dasDataAdapter.Fill(dsDataSet, "CUSTOMER")
						End Using
					End Using

					csSqlConnection.Close()

				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				objTrace.Exception(exThreadAbort)
				Throw

			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbCUSTOMER.Fill: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)

			End Try

		End Using

	End Sub

#End Region

#End Region

#Region "Fill by Primary Key(s)"

#Region "Fill by fldCustomerID"

	'' <summary>Loads a DataSet from the database table CUSTOMER by fldCustomerID.</summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal lngfldCustomerID As Long)

		' Unlike GetRecord, this appends to an existing DataSet, so calling it for several IDs
		' collects their rows in one CUSTOMER table.
		Using objTrace As New TraceObject

			Try
				Dim strSQL As String
				strSQL = "SELECT [fldCustomerID], " _
				 & "[fldCustomerCode], " _
				 & "[fldCustomerName], " _
				 & "[fldCustomerAddress], " _
				 & "[fldCustomerCity], " _
				 & "[fldCustomerState], " _
				 & "[fldCustomerPostcode], " _
				 & "[fldCustomerTel], " _
				 & "[fldCustomerFax], " _
				 & "[fldCustomerEmail], " _
				 & "[fldCustomerWeb], " _
				 & "[fldCustomerABN], " _
				 & "[fldCustomerContact1], " _
				 & "[fldCustomerContact2], " _
				 & "[fldCustomerActive], " _
				 & "[fldCustomerPoints] " _
				 & "FROM [CUSTOMER] " _
				 & "WHERE [fldCustomerID] = @fldCustomerID"

				Using csSqlConnection As New SqlConnection(g_strConnectionString)
					csSqlConnection.Open()

					Using cmdSelect As New SqlClient.SqlCommand(strSQL, csSqlConnection)
						cmdSelect.CommandTimeout = 5
						' An ID with no matching row adds nothing to the DataSet and raises no
						' error.
						cmdSelect.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)
						Using dasDataAdapter As New SqlDataAdapter(cmdSelect)
							dasDataAdapter.Fill(dsDataSet, "CUSTOMER")
						End Using
					End Using

					csSqlConnection.Close()

				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				objTrace.Exception(exThreadAbort)
				Throw

			Catch ex As Exception

				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbCUSTOMER.Fill: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)

			End Try

		End Using

	End Sub

#End Region

#Region "FillSort by fldCustomerID"

	'' <summary>Loads a DataSet from the database table CUSTOMER by fldCustomerID.</summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal lngfldCustomerID As Long)

		' The sort text is checked while the SQL is built, before the connection opens, and ORDER
		' BY follows the WHERE clause on the bound ID.
		Using objTrace As New TraceObject

			Try
				Dim strSQL As String
				strSQL = "SELECT [fldCustomerID], " _
				 & "[fldCustomerCode], " _
				 & "[fldCustomerName], " _
				 & "[fldCustomerAddress], " _
				 & "[fldCustomerCity], " _
				 & "[fldCustomerState], " _
				 & "[fldCustomerPostcode], " _
				 & "[fldCustomerTel], " _
				 & "[fldCustomerFax], " _
				 & "[fldCustomerEmail], " _
				 & "[fldCustomerWeb], " _
				 & "[fldCustomerABN], " _
				 & "[fldCustomerContact1], " _
				 & "[fldCustomerContact2], " _
				 & "[fldCustomerActive], " _
				 & "[fldCustomerPoints] " _
				 & "FROM [CUSTOMER] " _
				 & "WHERE [fldCustomerID] = @fldCustomerID " _
				 & "ORDER BY " & CheckedOrderBy(strOrderBy)

				Using csSqlConnection As New SqlConnection(g_strConnectionString)
					csSqlConnection.Open()

					Using cmdSelect As New SqlClient.SqlCommand(strSQL, csSqlConnection)
						cmdSelect.CommandTimeout = 5
						cmdSelect.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)
						Using dasDataAdapter As New SqlDataAdapter(cmdSelect)
							dasDataAdapter.Fill(dsDataSet, "CUSTOMER")
						End Using
					End Using

					csSqlConnection.Close()

				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				objTrace.Exception(exThreadAbort)
				Throw

			Catch ex As Exception

				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbCUSTOMER.Fill: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)

			End Try

		End Using

	End Sub

#End Region

#End Region

#Region "Overloads for Use With Transaction"

#Region "Fill Overload"

	''' <summary>
	''' Reads every row over the caller's connection. The command is given no transaction, so the
	''' connection must not have a pending local transaction, or SqlClient refuses to run it. Fill
	''' opens a closed connection and closes it again, and leaves an open one open.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)

		Using objTrace As New TraceObject

			Try
				Dim strSQL As String
				strSQL = "SELECT [fldCustomerID], " _
				 & "[fldCustomerCode], " _
				 & "[fldCustomerName], " _
				 & "[fldCustomerAddress], " _
				 & "[fldCustomerCity], " _
				 & "[fldCustomerState], " _
				 & "[fldCustomerPostcode], " _
				 & "[fldCustomerTel], " _
				 & "[fldCustomerFax], " _
				 & "[fldCustomerEmail], " _
				 & "[fldCustomerWeb], " _
				 & "[fldCustomerABN], " _
				 & "[fldCustomerContact1], " _
				 & "[fldCustomerContact2], " _
				 & "[fldCustomerActive], " _
				 & "[fldCustomerPoints] " _
				 & "FROM [CUSTOMER]"

				Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)
					cmdSelect.CommandTimeout = 5

					Using dasDataAdapter = New SqlDataAdapter(cmdSelect)
						dasDataAdapter.Fill(dsDataSet, "CUSTOMER")
					End Using
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				objTrace.Exception(exThreadAbort)
				Throw

			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbCUSTOMER.Fill: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
			End Try

		End Using

	End Sub

#End Region

#Region "FillSort Overload"

	''' <summary>
	''' Sorted form of the connection overload, with the same connection rules; the sort text is
	''' validated before the command is created.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)

		Using objTrace As New TraceObject

			Try
				Dim strSQL As String
				strSQL = "SELECT [fldCustomerID], " _
				 & "[fldCustomerCode], " _
				 & "[fldCustomerName], " _
				 & "[fldCustomerAddress], " _
				 & "[fldCustomerCity], " _
				 & "[fldCustomerState], " _
				 & "[fldCustomerPostcode], " _
				 & "[fldCustomerTel], " _
				 & "[fldCustomerFax], " _
				 & "[fldCustomerEmail], " _
				 & "[fldCustomerWeb], " _
				 & "[fldCustomerABN], " _
				 & "[fldCustomerContact1], " _
				 & "[fldCustomerContact2], " _
				 & "[fldCustomerActive], " _
				 & "[fldCustomerPoints] " _
				 & "FROM [CUSTOMER] " _
				 & "ORDER BY " & CheckedOrderBy(strOrderBy)

				Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)
					cmdSelect.CommandTimeout = 5

					Using dasDataAdapter = New SqlDataAdapter(cmdSelect)
						dasDataAdapter.Fill(dsDataSet, "CUSTOMER")
					End Using
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				objTrace.Exception(exThreadAbort)
				Throw

			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbCUSTOMER.Fill: Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
			End Try

		End Using

	End Sub

#End Region

#End Region

#Region "Sort Order Check"

	' Accepts only column names, optionally bracketed or table-qualified, each with ASC or DESC.
	Private Shared Function CheckedOrderBy(ByVal strOrderBy As String) As String
		' One sort item: optional spaces, a name made of word characters with optional brackets,
		' an optional dotted second part for a table-qualified name, then optional ASC or DESC.
		Dim strItem As String = "\s*\[?\w+\]?(\.\[?\w+\]?)?(\s+(ASC|DESC))?\s*"
		' The ^ and $ anchors force the whole text to be a comma-separated list of items. Example:
		' CUSTOMER.fldCustomerName ASC, fldCustomerCode passes; fldCustomerName; x fails on the
		' semicolon, and LEN(fldCustomerName) fails on the parentheses. Empty text and Nothing
		' both fail, because each item needs at least one word character, and IgnoreCase lets asc
		' and desc through. Whether the named columns exist is not checked here; an unknown column
		' passes this check and fails at the server.
		If strOrderBy Is Nothing OrElse Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^" & strItem & "(," & strItem & ")*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
			Throw New ApplicationException("Invalid sort order: " & strOrderBy)
		End If
		' The accepted text is returned unchanged, surrounding spaces included, and goes into the
		' SQL exactly as given.
		Return strOrderBy
	End Function

#End Region

End Class

Imports System.Data.SqlClient


Partial Public NotInheritable Class clsDbOperatorLoggedIn

#Region "Table Methods - Fill"

	' Fill methods
	Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction)
		' strOrderBy is appended as SQL text, not as a parameter. It must be a column list such as
		' "[Register], [OperatorCode]".
		Using toTraceObject As New modPerformance.TraceObject()
			Try
				' GENERATE SELECT QUERY

				Dim strSelect As String = "SELECT [OperatorCode], [Register], [LastSeenUTC] FROM [OperatorLoggedIn] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' CREATE COMMAND

				Using scmSelect As New SqlCommand(strSelect, scConnection, stTransaction)
					' A 60 second timeout, which every table method here uses.
					scmSelect.CommandTimeout = 60

					' FILL DATASET

					Using sdaAdapter As New SqlDataAdapter(scmSelect)
						' Rows are added to the DataSet table "OperatorLoggedIn", which is created
						' if absent. Existing rows are not cleared first.
						sdaAdapter.Fill(dsDataSet, "OperatorLoggedIn")
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				' Unfortunately Data Dynamics Active Reports 2 uses a Thread.Abort to terminate processing
				' when it has a serious problem. This then raises a ThreadAbortException which is rethrown
				' here so that it doesn't get caught like other exceptions.
				' Bug first spotted 2011/03/01
				toTraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				' Some other kind of error:

				toTraceObject.Exception(ex)
				' This handler must stay after the ThreadAbortException handler. Other failures
				' are wrapped with the table name, and the original is kept as the inner
				' exception.
				Throw New ApplicationException("clsDbOperatorLoggedIn.Fill: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)
		Using toTraceObject As New modPerformance.TraceObject()
			Try
				' GENERATE SELECT QUERY

				Dim strSelect As String
				Dim aslstWhere As New List(Of String)

				strSelect = "SELECT [OperatorCode], [Register], [LastSeenUTC] FROM [OperatorLoggedIn]"

				' GENERATE WHERE CLAUSE

				For Each spParam As SqlParameter In aspParams
					' A name without the leading '@' is rejected before any SQL is built.
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' The column name is taken from the parameter name with '@' trimmed from both
					' ends, e.g. "@Register" gives "[Register] = @Register". Parameter names must
					' therefore match column names exactly.
					aslstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				' With no parameters no WHERE clause is added, so every row is loaded.
				If aslstWhere.Count > 0 Then
					strSelect &= " WHERE " & Strings.Join(aslstWhere.ToArray(), " AND ")
				End If

				' CREATE COMMAND

				Using scmSelect As New SqlCommand(strSelect, scConnection, stTransaction)
					scmSelect.CommandTimeout = 60
					' The same SqlParameter objects are added to this command's collection. A
					' SqlParameter can belong to only one collection at a time, so each call needs
					' newly built parameters, such as those from the Param functions.
					scmSelect.Parameters.AddRange(aspParams)

					' FILL DATASET

					Using sdaAdapter As New SqlDataAdapter(scmSelect)
						sdaAdapter.Fill(dsDataSet, "OperatorLoggedIn")
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				' Unfortunately Data Dynamics Active Reports 2 uses a Thread.Abort to terminate processing
				' when it has a serious problem. This then raises a ThreadAbortException which is rethrown
				' here so that it doesn't get caught like other exceptions.
				' Bug first spotted 2011/03/01
				toTraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				' Some other kind of error:

				toTraceObject.Exception(ex)
				Throw New ApplicationException("clsDbOperatorLoggedIn.Fill: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Filters like Fill, then appends strOrderBy as SQL text after the WHERE clause.
	''' </summary>
	Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)
		Using toTraceObject As New modPerformance.TraceObject()
			Try
				' GENERATE SELECT QUERY

				Dim strSelect As String
				Dim aslstWhere As New List(Of String)

				strSelect = "SELECT [OperatorCode], [Register], [LastSeenUTC] FROM [OperatorLoggedIn]"

				' GENERATE WHERE CLAUSE

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					aslstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If aslstWhere.Count > 0 Then
					strSelect &= " WHERE " & Strings.Join(aslstWhere.ToArray(), " AND ")
				End If

				' GENERATE ORDERBY CLAUSE

				strSelect &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' CREATE COMMAND

				Using scmSelect As New SqlCommand(strSelect, scConnection, stTransaction)
					scmSelect.CommandTimeout = 60
					scmSelect.Parameters.AddRange(aspParams)

					' FILL DATASET

					Using sdaAdapter As New SqlDataAdapter(scmSelect)
						sdaAdapter.Fill(dsDataSet, "OperatorLoggedIn")
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				' Unfortunately Data Dynamics Active Reports 2 uses a Thread.Abort to terminate processing
				' when it has a serious problem. This then raises a ThreadAbortException which is rethrown
				' here so that it doesn't get caught like other exceptions.
				' Bug first spotted 2011/03/01
				toTraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				' Some other kind of error:

				toTraceObject.Exception(ex)
				Throw New ApplicationException("clsDbOperatorLoggedIn.Fill: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	' FillLike methods
	Friend Shared Sub FillLike(dsDataSet As DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)
		Using toTraceObject As New modPerformance.TraceObject()
			Try
				' GENERATE SELECT QUERY

				Dim strSelect As String
				Dim aslstWhere As New List(Of String)

				strSelect = "SELECT [OperatorCode], [Register], [LastSeenUTC] FROM [OperatorLoggedIn]"

				' GENERATE WHERE CLAUSE

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' Only string values are compared with LIKE; all others use equality. A string
					' from ParamRegister gets no '%' added, so it is used as the pattern exactly
					' as given.
					If TypeOf spParam.Value Is String Then
						aslstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						aslstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If aslstWhere.Count > 0 Then
					strSelect &= " WHERE " & Strings.Join(aslstWhere.ToArray(), " AND ")
				End If

				' CREATE COMMAND

				Using scmSelect As New SqlCommand(strSelect, scConnection, stTransaction)
					scmSelect.CommandTimeout = 60
					scmSelect.Parameters.AddRange(aspParams)

					' FILL DATASET

					Using sdaAdapter As New SqlDataAdapter(scmSelect)
						sdaAdapter.Fill(dsDataSet, "OperatorLoggedIn")
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				' Unfortunately Data Dynamics Active Reports 2 uses a Thread.Abort to terminate processing
				' when it has a serious problem. This then raises a ThreadAbortException which is rethrown
				' here so that it doesn't get caught like other exceptions.
				' Bug first spotted 2011/03/01
				toTraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				' Some other kind of error:

				toTraceObject.Exception(ex)
				Throw New ApplicationException("clsDbOperatorLoggedIn.Fill: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Combines the LIKE filtering of FillLike with the ORDER BY text of FillSort.
	''' </summary>
	Friend Shared Sub FillLikeSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)
		Using toTraceObject As New modPerformance.TraceObject()
			Try
				' GENERATE SELECT QUERY

				Dim strSelect As String
				Dim aslstWhere As New List(Of String)

				strSelect = "SELECT [OperatorCode], [Register], [LastSeenUTC] FROM [OperatorLoggedIn]"

				' GENERATE WHERE CLAUSE

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					If TypeOf spParam.Value Is String Then
						aslstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						aslstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If aslstWhere.Count > 0 Then
					strSelect &= " WHERE " & Strings.Join(aslstWhere.ToArray(), " AND ")
				End If

				' GENERATE ORDERBY CLAUSE

				strSelect &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' CREATE COMMAND

				Using scmSelect As New SqlCommand(strSelect, scConnection, stTransaction)
					scmSelect.CommandTimeout = 60
					scmSelect.Parameters.AddRange(aspParams)

					' FILL DATASET

					Using sdaAdapter As New SqlDataAdapter(scmSelect)
						sdaAdapter.Fill(dsDataSet, "OperatorLoggedIn")
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				' Unfortunately Data Dynamics Active Reports 2 uses a Thread.Abort to terminate processing
				' when it has a serious problem. This then raises a ThreadAbortException which is rethrown
				' here so that it doesn't get caught like other exceptions.
				' Bug first spotted 2011/03/01
				toTraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				' Some other kind of error:

				toTraceObject.Exception(ex)
				Throw New ApplicationException("clsDbOperatorLoggedIn.Fill: Error retrieving data from table ""OperatorLoggedIn"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
#End Region

#Region "Table Methods - Delete"

	''' <summary>
	''' Deletes every row in the table. It opens its own connection from g_strConnectionString and
	''' uses no transaction.
	''' </summary>
	Friend Shared Sub Delete()
		Using toTraceObject As New modPerformance.TraceObject()
			Try
				Dim strDelete As String

				' GENERATE DELETE QUERY

				strDelete = "DELETE FROM [OperatorLoggedIn]" ' no where clause

				' OBTAIN AND OPEN CONNECTION

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					' PERFORM DELETE

					Using scmDelete As New SqlCommand(strDelete, scConnection)
						scmDelete.CommandTimeout = 60
						scmDelete.ExecuteNonQuery()
					End Using

					' CLOSE CONNECTION

					scConnection.Close()
				End Using
			Catch ex As System.Threading.ThreadAbortException
				' Unfortunately Data Dynamics Active Reports 2 uses a Thread.Abort to terminate processing
				' when it has a serious problem. This then raises a ThreadAbortException which is rethrown
				' here so that it doesn't get caught like other exceptions.
				' Bug first spotted 2011/03/01
				toTraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				' Some other kind of error:
				toTraceObject.Exception(ex)
				Throw New ApplicationException("clsDbOperatorLoggedIn.Delete: Error deleting data from table ""OperatorLoggedIn"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	''' <summary>
	''' With no parameters no WHERE clause is built, so this deletes every row, like Delete().
	''' </summary>
	Friend Shared Sub Delete(ParamArray aspParams() As SqlParameter)
		Using toTraceObject As New modPerformance.TraceObject()
			Try
				Dim strDelete As String
				Dim aslstWhere As New List(Of String)

				' GENERATE DELETE QUERY

				strDelete = "DELETE FROM [OperatorLoggedIn]"

				' OBTAIN CONNECTION

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					' GENERATE WHERE CLAUSE

					For Each spParam As SqlParameter In aspParams
						If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
						aslstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					Next
					If aslstWhere.Count > 0 Then
						strDelete &= " WHERE " & Strings.Join(aslstWhere.ToArray(), " AND ")
					End If

					' PERFORM DELETE

					Using scmDelete As New SqlCommand(strDelete, scConnection)
						scmDelete.CommandTimeout = 60
						scmDelete.Parameters.AddRange(aspParams)
						scmDelete.ExecuteNonQuery()
					End Using

					' CLOSE CONNECTION

					scConnection.Close()
				End Using
			Catch ex As System.Threading.ThreadAbortException
				' Unfortunately Data Dynamics Active Reports 2 uses a Thread.Abort to terminate processing
				' when it has a serious problem. This then raises a ThreadAbortException which is rethrown
				' here so that it doesn't get caught like other exceptions.
				' Bug first spotted 2011/03/01
				toTraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				' Some other kind of error
				toTraceObject.Exception(ex)
				Throw New ApplicationException("clsDbOperatorLoggedIn.Delete: Error deleting data from table ""OperatorLoggedIn"": " & ex.Message, ex)
			End Try

		End Using
	End Sub
	''' <summary>
	''' Uses the caller's connection, which must already be open and is left open. If that
	''' connection has a pending transaction, use the overload taking stTransaction, because a
	''' command without it fails on such a connection.
	''' </summary>
	Friend Shared Sub Delete(scConnection As SqlConnection)
		Using toTraceObject As New modPerformance.TraceObject()
			Try
				Dim strDelete As String

				' GENERATE DELETE QUERY

				strDelete = "DELETE FROM [OperatorLoggedIn]" ' no where clause

				' PERFORM DELETE

				Using scmDelete As New SqlCommand(strDelete, scConnection)
					scmDelete.CommandTimeout = 60
					scmDelete.ExecuteNonQuery()
				End Using
			Catch ex As System.Threading.ThreadAbortException
				' Unfortunately Data Dynamics Active Reports 2 uses a Thread.Abort to terminate processing
				' when it has a serious problem. This then raises a ThreadAbortException which is rethrown
				' here so that it doesn't get caught like other exceptions.
				' Bug first spotted 2011/03/01
				toTraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				' Some other kind of error:

				toTraceObject.Exception(ex)
				Throw New ApplicationException("clsDbOperatorLoggedIn.Delete: Error deleting data from table ""OperatorLoggedIn"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Deletes only the rows matching every parameter, or all rows when none are given. The
	''' connection must already be open.
	''' </summary>
	Friend Shared Sub Delete(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)
		Using toTraceObject As New modPerformance.TraceObject()
			Try
				Dim strDelete As String
				Dim aslstWhere As New List(Of String)

				' GENERATE DELETE QUERY

				strDelete = "DELETE FROM [OperatorLoggedIn]"

				' GENERATE WHERE CLAUSE

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					aslstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If aslstWhere.Count > 0 Then
					strDelete &= " WHERE " & Strings.Join(aslstWhere.ToArray(), " AND ")
				End If

				' PERFORM DELETE

				Using scmDelete As New SqlCommand(strDelete, scConnection)
					scmDelete.CommandTimeout = 60
					scmDelete.Parameters.AddRange(aspParams)
					scmDelete.ExecuteNonQuery()
				End Using
			Catch ex As System.Threading.ThreadAbortException
				' Unfortunately Data Dynamics Active Reports 2 uses a Thread.Abort to terminate processing
				' when it has a serious problem. This then raises a ThreadAbortException which is rethrown
				' here so that it doesn't get caught like other exceptions.
				' Bug first spotted 2011/03/01
				toTraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				' Some other kind of error:

				toTraceObject.Exception(ex)
				Throw New ApplicationException("clsDbOperatorLoggedIn.Delete: Error deleting data from table ""OperatorLoggedIn"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	Friend Shared Sub Delete(scConnection As SqlConnection, stTransaction As SqlTransaction)
		Using toTraceObject As New modPerformance.TraceObject()
			Try
				Dim strDelete As String

				' GENERATE DELETE QUERY

				strDelete = "DELETE FROM [OperatorLoggedIn]" ' no where clause

				' PERFORM DELETE

				Using scmDelete As New SqlCommand(strDelete, scConnection, stTransaction)
					scmDelete.CommandTimeout = 60
					scmDelete.ExecuteNonQuery()
				End Using
			Catch ex As System.Threading.ThreadAbortException
				' Unfortunately Data Dynamics Active Reports 2 uses a Thread.Abort to terminate processing
				' when it has a serious problem. This then raises a ThreadAbortException which is rethrown
				' here so that it doesn't get caught like other exceptions.
				' Bug first spotted 2011/03/01
				toTraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				' Some other kind of error:

				toTraceObject.Exception(ex)
				Throw New ApplicationException("clsDbOperatorLoggedIn.Delete: Error deleting data from table ""OperatorLoggedIn"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Runs inside the caller's transaction. The delete becomes permanent only when the caller
	''' commits.
	''' </summary>
	Friend Shared Sub Delete(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)
		Using toTraceObject As New modPerformance.TraceObject()
			Try
				Dim strDelete As String
				Dim aslstWhere As New List(Of String)

				' GENERATE DELETE QUERY

				strDelete = "DELETE FROM [OperatorLoggedIn]"

				' GENERATE WHERE CLAUSE

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					aslstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If aslstWhere.Count > 0 Then
					strDelete &= " WHERE " & Strings.Join(aslstWhere.ToArray(), " AND ")
				End If

				' PERFORM DELETE

				Using scmDelete As New SqlCommand(strDelete, scConnection, stTransaction)
					scmDelete.CommandTimeout = 60
					scmDelete.Parameters.AddRange(aspParams)
					scmDelete.ExecuteNonQuery()
				End Using
			Catch ex As System.Threading.ThreadAbortException
				' Unfortunately Data Dynamics Active Reports 2 uses a Thread.Abort to terminate processing
				' when it has a serious problem. This then raises a ThreadAbortException which is rethrown
				' here so that it doesn't get caught like other exceptions.
				' Bug first spotted 2011/03/01
				toTraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				' Some other kind of error:

				toTraceObject.Exception(ex)
				Throw New ApplicationException("clsDbOperatorLoggedIn.Delete: Error deleting data from table ""OperatorLoggedIn"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
#End Region

#Region "Table Methods - Data Table Filtering"

	''' <summary>
	''' Searches an already loaded table in memory. Returns the first matching row, or Nothing when
	''' none match.
	''' </summary>
	Friend Shared Function LookupDataRowFromTable(dtTable As clsDtOperatorLoggedIn, ParamArray aspParams() As SqlParameter) As clsDrOperatorLoggedIn
		Using toTraceObject As New modPerformance.TraceObject()
			Dim aslstWhere As New List(Of String)

			Try
				' Each parameter becomes a DataTable.Select expression, not SQL. The column name
				' is the parameter name without its first character.
				For Each spParam As SqlParameter In aspParams

					' CHECK FOR LEADING '@'

					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

					' CHECK DATA TYPE

					If TypeOf spParam.Value Is String Then

						' STRING FIELD

						aslstWhere.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
					ElseIf TypeOf spParam.Value Is [Boolean] Then

						' BOOLEAN  FIELD - output value as True or False
						aslstWhere.Add(spParam.ParameterName.Substring(1) & " = " & CBool(spParam.Value))
					ElseIf TypeOf spParam.Value Is DateTime Then

						' DATE/TIME FIELD

						aslstWhere.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
					ElseIf IsNumeric(spParam.Value) Then

						' NUMERIC FIELD

						aslstWhere.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
					ElseIf TypeOf spParam.Value Is Guid Then

						' GLOBALLY UNIQUE IDENTIFIER (GUID) FIELD - note expectation that caller wants to use unquoted Guid.ToString() representation, but for the SQL expression, a single-quoted string representation is used.

						aslstWhere.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString() & "'")
					Else
						' A parameter whose Value is Nothing falls through to here and fails on
						' GetType. The handler below wraps that failure as an
						' ApplicationException.
						Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType().ToString() & "' on field [" & spParam.ParameterName.Substring(1) & "]")
					End If
				Next

				' FILTER DATA IN TABLE

				Dim adrResult() As clsDrOperatorLoggedIn = dtTable.Select(String.Join(" AND ", aslstWhere.ToArray()))
				' With no parameters the filter is an empty string, which selects every row. The
				' first row of the table is then returned.
				If adrResult Is Nothing OrElse adrResult.Length = 0 Then
					Return Nothing
				Else
					' When several rows match, only the first is returned.
					Return adrResult(0)
				End If
			Catch ex As System.Threading.ThreadAbortException
				' Unfortunately Data Dynamics Active Reports 2 uses a Thread.Abort to terminate processing
				' when it has a serious problem. This then raises a ThreadAbortException which is rethrown
				' here so that it doesn't get caught like other exceptions.
				' Bug first spotted 2011/03/01
				Throw
			Catch ex As Exception
				' Some other kind of error:
				toTraceObject.Exception(ex)
				Throw New ApplicationException("clsDbOperatorLoggedIn.LookupDataRowFromTable: Error filtering data in table ""OperatorLoggedIn"": " & ex.Message, ex)
			End Try
		End Using
	End Function
	''' <summary>
	''' Same filtering rules as LookupDataRowFromTable, but every match is copied into a new table.
	''' </summary>
	Friend Shared Function LookupDataTableFromTable(dtTable As clsDtOperatorLoggedIn, ParamArray aspParams() As SqlParameter) As clsDtOperatorLoggedIn
		Using toTraceObject As New modPerformance.TraceObject()
			Dim aslstWhere As New List(Of String)
			Dim spParam As SqlParameter
			Dim adrResult() As clsDrOperatorLoggedIn
			Dim drResult As clsDrOperatorLoggedIn

			Try
				' Created before filtering, so the caller gets an empty table when nothing
				' matches, never Nothing.
				Dim dtReturnTable As New clsDtOperatorLoggedIn

				For Each spParam In aspParams

					' CHECK FOR LEADING '@'

					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

					' CHECK DATA TYPE

					If TypeOf spParam.Value Is String Then

						' STRING FIELD

						aslstWhere.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
					ElseIf TypeOf spParam.Value Is [Boolean] Then

						' BOOLEAN  FIELD - output value as True or False
						aslstWhere.Add(spParam.ParameterName.Substring(1) & " = " & CBool(spParam.Value))
					ElseIf TypeOf spParam.Value Is DateTime Then

						' DATE/TIME FIELD

						aslstWhere.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
					ElseIf IsNumeric(spParam.Value) Then

						' NUMERIC FIELD

						aslstWhere.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
					ElseIf TypeOf spParam.Value Is Guid Then

						' GLOBALLY UNIQUE IDENTIFIER (GUID) FIELD - note expectation that caller wants to use unquoted Guid.ToString() representation, but for the SQL expression, a single-quoted string representation is used.

						aslstWhere.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString() & "'")
					Else
						Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType().ToString() & "' on field [" & spParam.ParameterName.Substring(1) & "]")
					End If
				Next

				' FILTER DATA IN TABLE

				adrResult = dtTable.Select(String.Join(" AND ", aslstWhere.ToArray()))
				If adrResult IsNot Nothing Then
					For Each drResult In adrResult
						' ImportRow copies each row, keeping its values and RowState. Edits to the
						' returned table do not reach dtTable.
						dtReturnTable.ImportRow(drResult)
					Next
				End If

				' RETURN RESULT

				Return dtReturnTable
			Catch ex As System.Threading.ThreadAbortException
				' Unfortunately Data Dynamics Active Reports 2 uses a Thread.Abort to terminate processing
				' when it has a serious problem. This then raises a ThreadAbortException which is rethrown
				' here so that it doesn't get caught like other exceptions.
				' Bug first spotted 2011/03/01
				Throw
			Catch ex As Exception
				' Some other kind of error:

				toTraceObject.Exception(ex)
				Throw New ApplicationException("clsDbOperatorLoggedIn.LookupDataTableFromTable: Error filtering data in table ""OperatorLoggedIn"": " & ex.Message, ex)
			End Try
		End Using
	End Function
#End Region

#Region "Table Methods - Database Parameter Definitions"

	Friend Shared Function ParamOperatorCode(shtOperatorCode As Int16) As SqlParameter
		Return New SqlParameter With {
			.ParameterName = "@OperatorCode",
			.SqlDbType = SqlDbType.SmallInt,
			.Value = shtOperatorCode}
	End Function
	Friend Shared Function ParamRegister(strRegister As String) As SqlParameter
		Return New SqlParameter With {
			.ParameterName = "@Register",
			.SqlDbType = SqlDbType.NVarChar,
			.Value = strRegister}
	End Function
	''' <summary>
	''' Intended for FillLike and FillLikeSort. With Fill or Delete the '%' signs are compared as
	''' plain characters, not wildcards.
	''' </summary>
	Friend Shared Function LikeParamRegister(strRegister As String) As SqlParameter
		Return New SqlParameter With {
			.ParameterName = "@Register",
			.SqlDbType = SqlDbType.NVarChar,
			.Value = "%" & strRegister.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
	End Function
	''' <summary>
	''' Sent as DateTime2. Callers should pass a UTC value to match the times stored by
	''' GETUTCDATE().
	''' </summary>
	Friend Shared Function ParamLastSeenUTC(dtLastSeenUTC As Date) As SqlParameter
		Return New SqlParameter With {
			.ParameterName = "@LastSeenUTC",
			.SqlDbType = SqlDbType.DateTime2,
			.Value = dtLastSeenUTC}
	End Function
#End Region


#Region "Custom Methods"

	''' <summary>
	''' Always inserts a new row and never updates an existing one. There is no Try/Catch, so any
	''' SqlException reaches the caller unwrapped, unlike the table methods.
	''' </summary>
	Public Shared Sub LogInOperator(intOperatorCode As String, strRegister As String)

		Dim strQuery As String

		Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
			scConnection.Open()

			' LastSeenUTC comes from the server clock through GETUTCDATE(), here and in the
			' refresh. The one-minute purge therefore compares server times only, whatever each
			' till's clock says.
			strQuery = "INSERT INTO [OperatorLoggedIn] ([OperatorCode], [Register], [LastSeenUTC]) " &
				"VALUES (@OperatorCode, @Register, GETUTCDATE())"

			Using scmInsert As New SqlClient.SqlCommand(strQuery, scConnection)
				scmInsert.CommandTimeout = 5
				scmInsert.Parameters.Add("@Register", SqlDbType.VarChar).Value = strRegister
				scmInsert.Parameters.Add("@OperatorCode", SqlDbType.Int).Value = intOperatorCode
				scmInsert.ExecuteNonQuery()
			End Using

			scConnection.Close()
		End Using


	End Sub

	''' <summary>
	''' Refreshes the caller's sign-in, then purges every sign-in not refreshed within the last
	''' minute.
	''' </summary>
	Public Shared Function UpdateOperatorLoggedIn(intOperatorCode As Integer, strRegister As String) As Boolean

		Dim strQuery As String
		Dim intResult As Integer

		Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
			scConnection.Open()

			' Refresh and purge share one transaction so they commit together. If either statement
			' throws, Commit is skipped and disposing the transaction rolls both back.
			Dim stTransaction As SqlTransaction = scConnection.BeginTransaction
			Using stTransaction


				' Update the operator to minimize likelihood of needing to login again.

				strQuery = "UPDATE [OperatorLoggedIn] " &
				"SET [LastSeenUTC] = GETUTCDATE() " &
				"WHERE [Register] = @Register " &
					"AND [OperatorCode] = @OperatorCode"

				' The refresh runs before the purge on purpose. A caller whose own row is already
				' older than a minute gets it refreshed here instead of losing it to the DELETE
				' below.
				Using scmInsert As New SqlClient.SqlCommand(strQuery, scConnection, stTransaction)
					' A 5 second timeout, much shorter than the 60 seconds used by the table
					' methods, so a blocked refresh fails fast.
					scmInsert.CommandTimeout = 5
					scmInsert.Parameters.Add("@Register", SqlDbType.VarChar).Value = strRegister
					scmInsert.Parameters.Add("@OperatorCode", SqlDbType.Int).Value = intOperatorCode
					intResult = scmInsert.ExecuteNonQuery
				End Using

				' Purges stale rows for every register, not only the caller's. The comparison is
				' strict: a row last seen 61 seconds ago is deleted, and one seen exactly 60 or 59
				' seconds ago is kept.
				strQuery = "DELETE FROM [OperatorLoggedIn] " &
					"WHERE [LastSeenUTC] < DATEADD(minute, -1, GETUTCDATE())"

				Using scmDelete As New SqlClient.SqlCommand(strQuery, scConnection, stTransaction)
					scmDelete.CommandTimeout = 5
					scmDelete.ExecuteNonQuery()
				End Using

				' Must stay inside the Using block. Without it, disposing the transaction discards
				' both the refresh and the purge.
				stTransaction.Commit()
			End Using

			scConnection.Close()
		End Using
		' True only when the UPDATE matched a row; rows removed by the purge do not count. False
		' means no row existed for this operator and register.
		Return intResult > 0

	End Function

#End Region
End Class
